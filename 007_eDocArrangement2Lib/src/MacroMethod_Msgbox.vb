Imports System.Windows.Forms

''' <summary>
''' MsgBox マクロのメソッドクラスです。
''' </summary>
Public Class MacroMethod_Msgbox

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
        ' In service mode the macro returns at once. This happens before the argument count is
        ' checked, so no box is ever shown and a wrong count passes.
        If mMacroClass.ServiceMode Then
            Return ""
        End If

        ' 引数のチェック
        If aArg.Count <> 1 Then
            Throw New AppException(
                String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        ' MsgBox blocks until the user closes it. The box has only an OK button, so the result
        ' is always an empty string.
        MsgBox(aArg(0), MsgBoxStyle.Information, Nothing)

        Return ""
    End Function

End Class
