Imports System.IO

''' <summary>
''' ExistsFile マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_ExistsFile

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
    ' 引数 : aMacroClass     I - マクロクラスのオブジェクト
    '        aMacroName      I - マクロ名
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
            ' Exactly one argument: the path to test.
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        ' Results are strings, so the macro returns the text "True" or "False". A folder path
        ' gives "False". File.Exists also returns False, with no exception, for empty or
        ' invalid paths and when access is denied.
        If File.Exists(aArg(0)) Then
            Return "True"
        Else
            Return "False"
        End If
    End Function

End Class
