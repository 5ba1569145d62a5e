''' <summary>
''' アクティブなウインドウにキーを送信するマクロ。サービスモードでは何もしない。
''' </summary>
Public Class MacroMethod_SendKeys
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If
        If mMacroClass.ServiceMode Then
            Return ""
        End If

        Try
            XDesktop.SendKeys.SendWait(aArg(0))
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
        Return ""
    End Function

End Class
