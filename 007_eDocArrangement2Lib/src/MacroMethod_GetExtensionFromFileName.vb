Imports System.IO

''' <summary>
''' GetExtensionFromFileName マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_GetExtensionFromFileName

    Inherits BaseMacroMethodClass

    '-----------------------------------------------------------------------
    ' メンバー変数群
    '-----------------------------------------------------------------------

    ''' <summary>
    ''' マクロクラスです。
    ''' </summary>
    Private mMacroClass As BasicMacroClass

    '-----------------------------------------------------------------------
    ' 関数名 : New
    ' 機能 : コンストラクタ
    ' 引数 : aMacroClass     I - マクロクラスのインスタンス
    ' 返り値 : なし
    ' 機能説明 : 
    ' 備考 :
    '-----------------------------------------------------------------------
    Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    '-----------------------------------------------------------------------
    ' 関数名 : Method
    ' 機能 : マクロメソッドの実装を行う。
    ' 引数 : aArg I - マクロの引数
    ' 返り値 : マクロの実行結果
    ' 機能説明 : 
    ' 備考 : 
    '-----------------------------------------------------------------------
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' 引数のチェック
        If aArg.Count <> 1 Then
            ' Exactly one argument: the path. The file need not exist.
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        ' The extension keeps its leading dot: "report.pdf" gives ".pdf", "a.tar.gz" gives
        ' only ".gz", and a name without a dot gives an empty string. Invalid path characters
        ' throw an ArgumentException, which is not wrapped here.
        Return Path.GetExtension(aArg(0))
    End Function

End Class
