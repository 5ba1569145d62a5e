''' <summary>
''' Reports whether the AI server is usable. It loads the client settings and GETs BaseUrl +
''' "/health" with a 5-second timeout. It returns "ok" only when status is "ok" in any case and
''' model_loaded is non-empty and is neither "false" in any case nor "0". Every other outcome
''' returns "ng", including a missing root object, an HTTP error status or any exception.
''' </summary>
Public Class MacroMethod_AiHealth
    Inherits BaseMacroMethodClass

    Sub New(aMacroName As String)
        MyBase.New(aMacroName)
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        Try
            Dim lSettings As AppAiMacroClass.ClientSettings = AppAiMacroClass.LoadClientSettings()
            Dim lResponse As String = AppAiMacroClass.HttpGet(lSettings.BaseUrl & "/health", lSettings.ApiKey, 5000)

            Dim lJson As New JsonClass
            lJson.Parse(lResponse)
            Dim lRoot As DataClass = AppAiMacroClass.GetRootHash(lJson)

            If lRoot Is Nothing Then Return "ng"

            Dim lStatus As String = AppAiMacroClass.GetScalar(lRoot, "status")
            Dim lModelLoaded As String = AppAiMacroClass.GetScalar(lRoot, "model_loaded")

            If lStatus.ToLower() = "ok" AndAlso lModelLoaded <> "" AndAlso lModelLoaded.ToLower() <> "false" AndAlso lModelLoaded <> "0" Then
                Return "ok"
            End If
            Return "ng"
        Catch
            Return "ng"
        End Try
    End Function

End Class
