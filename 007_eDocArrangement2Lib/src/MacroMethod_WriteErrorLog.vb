''' <summary>
''' Joins the arguments with commas, appends the macro name in brackets, and writes the text through
''' Msg.MessageOut under the "エラー" category. When LogFormat is set, it is macro-expanded and its {0}
''' receives that text. Any failure in expansion or formatting silently keeps the unformatted text.
''' </summary>
Public Class MacroMethod_WriteErrorLog
    Inherits BaseMacroMethodClass

    Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Dim mMacroClass As AppMacroClass

    Public Overrides Function Method(aArg As List(Of String)) As String
        Method = ""

        Dim lLog As String = $"{String.Join(",", aArg)} マクロ名[{mMacroName}]"

        Try
            If gProcessScopeVariables.ContainsKey("LogFormat") Then
                lLog = String.Format(mMacroClass.ParseMacro(gProcessScopeVariables("LogFormat")), lLog)
            End If
        Catch ex As Exception
        End Try

        mMacroClass.Msg.MessageOut(lLog, "エラー", "")
    End Function

End Class
