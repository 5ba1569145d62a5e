' Sends several images in one request to the analysis service and waits for the answer. The first
' argument names an image list that is read through the user data. The fourth argument chooses how
' the images are combined, "each" or "together", and is checked before any settings or network
' work. The request goes to "/analyze" with a limit of 120000, and the result is stored in the
' user data under the thread key, as in the single-image macro.
Imports BelvoRo.InOut

''' <summary>
''' AiAnalyzeImagesマクロクラスです。
''' </summary>
Public Class MacroMethod_AiAnalyzeImages
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As System.Collections.Generic.List(Of String)) As String
        If (aArg.Count < 4) OrElse (6 < aArg.Count) Then
            Throw New AppException(String.Format("{0}マクロの引数は4～6個指定してください。", mMacroName))
        End If

        Dim aImagePathList As String = aArg(0)
        Dim aProfileName As String = aArg(1)
        Dim aThreadKey As String = aArg(2)
        ' Lower-cased first, so "Each" or "TOGETHER" pass the check below.
        Dim aCombinationMode As String = aArg(3).ToLower()
        Dim aInstruction As String = If(4 < aArg.Count, aArg(4), "")
        Dim aCustomPrompt As String = If(5 < aArg.Count, aArg(5), "")

        If (aCombinationMode <> "each") AndAlso (aCombinationMode <> "together") Then
            Throw New AppException(String.Format("{0}マクロの結合(第4引数)は each 又は together を指定してください。", mMacroName))
        End If

        Dim aUserData As DataClass = mMacroClass.UserDataMacro.UserData

        Try
            Dim aSettings As AppAiMacroClass.ClientSettings = AppAiMacroClass.LoadClientSettings()
            ' The list is read with the remote flag from the settings, so the entries are built
            ' the same way as the single-image entry.
            Dim aImageList As List(Of String) = AppAiMacroClass.ReadImageList(aUserData, aImagePathList, aSettings.IsRemote, mMacroName)

            ' The pager string records the list name and how many images were read, e.g.
            ' "AiAnalyzeImages scans(3枚)" for three images.
            Dim aPager As String = mMacroName & " " & aImagePathList & "(" & aImageList.Count & "枚)"
            Dim aRequestJson As String = AppAiMacroClass.BuildRequestJson(aProfileName, aImageList, False, aCombinationMode, aThreadKey, aCustomPrompt, aInstruction, "", "", Nothing, aPager)
            Dim aResponseJson As String = AppAiMacroClass.HttpPostJson(aSettings.BaseUrl & "/analyze", aRequestJson, aSettings.ApiKey, 120000)

            Return AppAiMacroClass.StoreResultToUserData(aResponseJson, aThreadKey, aUserData)
        Catch ex As Net.WebException
            ' A connection failure is recorded in the user data under the thread key rather than
            ' raised.
            Return AppAiMacroClass.StoreConnectError(ex, aThreadKey, aUserData)
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

End Class
