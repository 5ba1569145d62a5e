' Submits one image as a background job to the analysis service instead of waiting for the result.
' Besides the image path, profile name and thread key, it requires a thread name and a client
' name, and accepts an optional instruction and custom prompt, five to seven arguments in all. The
' thread name is looked up in the user data and sent with the request, which goes to "/jobs" with
' a limit of 15000. The macro returns the job id taken from the response.
Imports System.IO

''' <summary>
''' AiAnalyzeImageAsyncマクロクラスです。（非同期実行）
''' </summary>
Public Class MacroMethod_AiAnalyzeImageAsync
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As System.Collections.Generic.List(Of String)) As String
        If (aArg.Count < 5) OrElse (7 < aArg.Count) Then
            Throw New AppException(String.Format("{0}マクロの引数は5～7個指定してください。", mMacroName))
        End If

        Dim aImagePath As String = aArg(0)
        Dim aProfileName As String = aArg(1)
        Dim aThreadKey As String = aArg(2)
        Dim aThreadName As String = aArg(3)
        Dim aClientName As String = aArg(4)
        Dim aInstruction As String = If(5 < aArg.Count, aArg(5), "")
        Dim aCustomPrompt As String = If(6 < aArg.Count, aArg(6), "")

        Dim aUserData As DataClass = mMacroClass.UserDataMacro.UserData

        Try
            Dim aSettings As AppAiMacroClass.ClientSettings = AppAiMacroClass.LoadClientSettings()
            ' Looked up before the request is built, so the result travels with the job.
            Dim aThreadInfo As DataClass = AppAiMacroClass.GetThreadOrNothing(aUserData, aThreadName)

            '画像エントリを作成
            Dim aImageList As New List(Of String) From {AppAiMacroClass.BuildImageEntry(aImagePath, aSettings.IsRemote)}

            Dim aPager As String = mMacroName & " " & Path.GetFileName(aImagePath)
            Dim aRequestJson As String = AppAiMacroClass.BuildRequestJson(aProfileName, aImageList, True, "", aThreadKey, aCustomPrompt, aInstruction, aClientName, aThreadName, aThreadInfo, aPager)
            Dim aResponseJson As String = AppAiMacroClass.HttpPostJson(aSettings.BaseUrl & "/jobs", aRequestJson, aSettings.ApiKey, 15000)

            Return AppAiMacroClass.ExtractJobId(aResponseJson)
        Catch ex As Net.WebException
            ' Unlike the waiting variant, a connection failure stores nothing and yields an empty
            ' string, so an empty result means no job id was obtained.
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
