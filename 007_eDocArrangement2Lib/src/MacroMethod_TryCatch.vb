''' <summary>
''' Runs the first argument as a macro and returns its result. If that throws, the error text is
''' recorded in the macro class's ErrorMessage: AppExec.GetErrorMessage formats it for an
''' AppException, and other exceptions use the raw message. Then the optional second argument runs
''' as the handler and its result is returned; without one, "" is returned. An exception from the
''' handler itself propagates.
''' </summary>
Public Class MacroMethod_TryCatch
    Inherits BaseMacroMethodClass

    Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Dim mMacroClass As AppMacroClass

    Public Overrides Function Method(aArg As List(Of String)) As String
        If aArg.Count < 1 OrElse 2 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は1～2個指定してください。", mMacroName))
        End If

        Try
            Return mMacroClass.ParseMacro(aArg(0))
        Catch ex As Exception
            Dim lErrorMessage As String
            If TypeOf ex Is AppException Then
                lErrorMessage = mMacroClass.AppExec.GetErrorMessage(ex)
            Else
                lErrorMessage = ex.Message
            End If

            ' エラーメッセージを記録
            mMacroClass.ErrorMessage = lErrorMessage

            If aArg.Count >= 2 Then
                Return mMacroClass.ParseMacro(aArg(1))
            End If

            Return ""
        End Try
    End Function

End Class
