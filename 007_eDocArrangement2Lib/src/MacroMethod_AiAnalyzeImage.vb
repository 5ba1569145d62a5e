' Runs a macro that sends one image to an analysis service and waits for the answer. It takes
' three to five arguments: image path, profile name and thread key, then an optional instruction
' and custom prompt. It loads the client settings, builds a single image entry and a request JSON,
' and posts them to the "/analyze" endpoint with a limit of 120000. The response is stored in the
' user data under the thread key, and that call's return value becomes the macro result.
Imports System.IO

''' <summary>
''' AiAnalyzeImageマクロクラスです。
''' </summary>
Public Class MacroMethod_AiAnalyzeImage
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As System.Collections.Generic.List(Of String)) As String
        ' Out-of-range argument counts fail before any settings or network work.
        If (aArg.Count < 3) OrElse (5 < aArg.Count) Then
            Throw New AppException(String.Format("{0}マクロの引数は3～5個指定してください。", mMacroName))
        End If

        Dim aImagePath As String = aArg(0)
        Dim aProfileName As String = aArg(1)
        Dim aThreadKey As String = aArg(2)
        ' Missing optional arguments become empty strings.
        Dim aInstruction As String = If(3 < aArg.Count, aArg(3), "")
        Dim aCustomPrompt As String = If(4 < aArg.Count, aArg(4), "")

        Dim aUserData As DataClass = mMacroClass.UserDataMacro.UserData

        Try
            Dim aSettings As AppAiMacroClass.ClientSettings = AppAiMacroClass.LoadClientSettings()

            '画像エントリを作成
            Dim aImageList As New List(Of String) From {AppAiMacroClass.BuildImageEntry(aImagePath, aSettings.IsRemote)}

            ' For an image path C:\in\scan01.png, only "scan01.png" follows the macro name here.
            Dim aPager As String = mMacroName & " " & Path.GetFileName(aImagePath)
            Dim aRequestJson As String = AppAiMacroClass.BuildRequestJson(aProfileName, aImageList, True, "", aThreadKey, aCustomPrompt, aInstruction, "", "", Nothing, aPager)
            Dim aResponseJson As String = AppAiMacroClass.HttpPostJson(aSettings.BaseUrl & "/analyze", aRequestJson, aSettings.ApiKey, 120000)

            Return AppAiMacroClass.StoreResultToUserData(aResponseJson, aThreadKey, aUserData)
        Catch ex As Net.WebException
            Return AppAiMacroClass.StoreConnectError(ex, aThreadKey, aUserData)
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            ' Any other failure is wrapped with the macro name, while AppException passes through
            ' unchanged.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
