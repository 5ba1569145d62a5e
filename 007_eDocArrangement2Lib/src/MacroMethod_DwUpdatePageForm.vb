' Updates the page forms of a document that is already open in the macro's data manager.
' ExistsXdwOpenProc checks the path first, and the same path is then the key into the open
' documents.
Imports BelvoRo.DocuWorksAPI

Public Class MacroMethod_DwUpdatePageForm
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String

        '引数個数チェック
        If (1 > aArg.Count) OrElse (aArg.Count > 2) Then
            Throw New AppException(String.Format("{0}マクロの引数は1～2個指定してください。", mMacroName))
        End If

        Dim lFullName As String = aArg.Item(0)
        ' Defaults to "REMOVE" when only the path is given. PropertyOtherPageForm turns this text
        ' into the value passed to PageForms.Update.
        Dim lEncryptAfter As String = If(1 < aArg.Count, aArg.Item(1), "REMOVE")

        mMacroClass.ExistsXdwOpenProc(lFullName)

        Try
            Dim lType As New PropertyOtherPageForm(lEncryptAfter)

            mMacroClass.AppMacro.DataManager.GetDocuWorks.Documents.Item(lFullName).PageForms.Update(lType.Value)

            '成功メッセージ
            mMacroClass.OutputMessage(String.Format("ページフォームを更新しました。"))

            Return ""
        Catch lExcept As BelvoRo.DocuWorksException
            ' If the DocuWorks error handler returns, the method returns an empty string.
            mMacroClass.DocuWorksExceptionProc(lExcept, "")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

End Class
