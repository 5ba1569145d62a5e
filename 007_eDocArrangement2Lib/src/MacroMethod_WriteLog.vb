''' <summary>
''' Joins the arguments with commas and writes them through OutputMessage. When LogFormat is set, it
''' is expanded and applied, so "[{0}]" with arguments a and b gives "[a,b]". Any expansion or
''' format failure keeps the plain text.
''' </summary>
Public Class MacroMethod_WriteLog
    Inherits BaseMacroMethodClass

    Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Dim mMacroClass As AppMacroClass

    Public Overrides Function Method(aArg As List(Of String)) As String
        Method = ""

        Dim lLog As String = String.Join(",", aArg)

        Try
            If gProcessScopeVariables.ContainsKey("LogFormat") Then
                lLog = String.Format(mMacroClass.ParseMacro(gProcessScopeVariables("LogFormat")), lLog)
            End If
        Catch ex As Exception
        End Try

        mMacroClass.OutputMessage(lLog)
    End Function

End Class
