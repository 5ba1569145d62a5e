''' <summary>
''' Deletes the junction at the given path and returns that path. When no directory exists there, it
''' returns an empty string instead, so callers can tell a deletion from a no-op.
''' </summary>
Public Class MacroMethod_DeleteJunction
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (1 <> aArg.Count) Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		Dim lLinkPath As String = aArg(0)

		If (Not System.IO.Directory.Exists(lLinkPath)) Then
			Return ""
		End If

		' An existing directory that is not a junction raises an error rather than being deleted.
		If (JunctionHelper.Exists(lLinkPath) = False) Then
			Throw New AppException(String.Format("{0}マクロ : {1} はジャンクションではありません。", mMacroName, lLinkPath))
		End If

		Try
			JunctionHelper.Delete(lLinkPath)
		Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1} リンク {2}", mMacroName, ex.Message, lLinkPath))
		End Try

		mMacroClass.OutputMessage(String.Format("{0} を削除しました。", lLinkPath))

		Return lLinkPath
	End Function

End Class
