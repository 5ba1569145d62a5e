''' <summary>
''' Stores the arguments joined by commas as the process-wide "LogFormat" value, unexpanded.
''' WriteLog and WriteErrorLog run it through ParseMacro on every write and use it as a
''' String.Format pattern. Always returns an empty string.
''' </summary>
Public Class MacroMethod_SetLogFormat
    Inherits BaseMacroMethodClass

    Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Dim mMacroClass As AppMacroClass

    Public Overrides Function Method(aArg As List(Of String)) As String
        Method = ""

        Dim lLogFormat As String = String.Join(",", aArg)
        gProcessScopeVariables("LogFormat") = lLogFormat
    End Function

End Class
