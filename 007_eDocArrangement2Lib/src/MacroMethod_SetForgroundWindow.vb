''' <summary>
''' 指定したタイトルのウインドウを前面に表示するマクロ。見つかればTrue、無ければFalseを返す。サービスモードでは何もしない。
''' </summary>
Public Class MacroMethod_SetForgroundWindow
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
            XDesktop.Interaction.AppActivate(aArg(0))
            Return "True"
        Catch ex As ArgumentException
            Return "False"
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
