' Submits several images as one background job to the analysis service. It takes six to eight
' arguments: image list, profile name, thread key, thread name, client name and combination mode,
' then an optional instruction and custom prompt. The mode must be "each" or "together" in any
' casing and is checked before settings are loaded. The thread is looked up, the list is read, and
' the request is posted to "/jobs" with a limit of 15000. The macro returns the job id from the
' response, or an empty string on a connection failure.
Imports BelvoRo.InOut

''' <summary>
''' AiAnalyzeImagesAsyncマクロクラスです。（非同期実行）
''' </summary>
Public Class MacroMethod_AiAnalyzeImagesAsync
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As System.Collections.Generic.List(Of String)) As String
        If (aArg.Count < 6) OrElse (8 < aArg.Count) Then
            Throw New AppException(String.Format("{0}マクロの引数は6～8個指定してください。", mMacroName))
        End If

        Dim aImagePathList As String = aArg(0)
        Dim aProfileName As String = aArg(1)
        Dim aThreadKey As String = aArg(2)
        Dim aThreadName As String = aArg(3)
        Dim aClientName As String = aArg(4)
        ' The mode is the sixth argument here, after the thread and client names; lower-casing
        ' accepts any casing of each or together.
        Dim aCombinationMode As String = aArg(5).ToLower()
        Dim aInstruction As String = If(6 < aArg.Count, aArg(6), "")
        Dim aCustomPrompt As String = If(7 < aArg.Count, aArg(7), "")

        If (aCombinationMode <> "each") AndAlso (aCombinationMode <> "together") Then
            Throw New AppException(String.Format("{0}マクロの結合(第6引数)は each 又は together を指定してください。", mMacroName))
        End If

        Dim aUserData As DataClass = mMacroClass.UserDataMacro.UserData

        Try
            Dim aSettings As AppAiMacroClass.ClientSettings = AppAiMacroClass.LoadClientSettings()
            Dim aThreadInfo As DataClass = AppAiMacroClass.GetThreadOrNothing(aUserData, aThreadName)
            ' The thread lookup and the list reading both happen before the request is built, so
            ' both go into it.
            Dim aImageList As List(Of String) = AppAiMacroClass.ReadImageList(aUserData, aImagePathList, aSettings.IsRemote, mMacroName)

            Dim aPager As String = mMacroName & " " & aImagePathList & "(" & aImageList.Count & "枚)"
            Dim aRequestJson As String = AppAiMacroClass.BuildRequestJson(aProfileName, aImageList, False, aCombinationMode, aThreadKey, aCustomPrompt, aInstruction, aClientName, aThreadName, aThreadInfo, aPager)
            Dim aResponseJson As String = AppAiMacroClass.HttpPostJson(aSettings.BaseUrl & "/jobs", aRequestJson, aSettings.ApiKey, 15000)

            Return AppAiMacroClass.ExtractJobId(aResponseJson)
        Catch ex As Net.WebException
            ' A connection failure stores nothing and returns an empty string in place of a job
            ' id.
            Return ""
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            ' Other failures are wrapped with the macro name, while AppException passes through
            ' unchanged.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
