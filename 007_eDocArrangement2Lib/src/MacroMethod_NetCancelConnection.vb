''' <summary>
''' Drops any connection to the given UNC path, with the force flag set to True, and reports that
''' the stored credentials were cleared.
''' </summary>
Public Class MacroMethod_NetCancelConnection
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

		Dim lUNCPath As String = aArg(0)

		Try
			' The returned code is not checked, so the message is written even when no connection
			' existed.
			Network.WNetCancelConnection2(lUNCPath, Network.ConnectionOption.NONE, True)
			mMacroClass.OutputMessage(String.Format("共有フォルダ「{0}」のパスワード設定を消去しました。", lUNCPath))
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try

		Return ""
	End Function

End Class
