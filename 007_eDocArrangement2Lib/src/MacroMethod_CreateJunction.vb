''' <summary>
''' Creates a directory junction from the first argument (the link path) to the second (the target
''' path) through JunctionHelper.Create, and returns the link path. Through the macro class it
''' reports whether the target had to be created and that the link was made.
''' </summary>
Public Class MacroMethod_CreateJunction
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (2 <> aArg.Count) Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If

		Dim lLinkPath As String = aArg(0)
		Dim lTargetPath As String = aArg(1)

		Try
			Dim lTargetNotFound As Boolean = False
			JunctionHelper.Create(lLinkPath, lTargetPath, lTargetNotFound)

			If (True = lTargetNotFound) Then
				mMacroClass.OutputMessage(String.Format("ターゲット {0} が存在しなかったため作成しました。", lTargetPath))
			End If
			mMacroClass.OutputMessage(String.Format("{0} から {1} へのジャンクションを作成しました。", lLinkPath, lTargetPath))
		Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1} リンク {2} ターゲット {3}", mMacroName, ex.Message, lLinkPath, lTargetPath))
		End Try

		Return lLinkPath
	End Function

End Class
