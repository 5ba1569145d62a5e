''' <summary>
''' Encrypts the first argument into the file named by the second, using
''' CryptString.EncryptStringToFile, and returns an empty string. NetAddConnection reads password
''' files through the matching CryptString.DecryptFileToString.
''' </summary>
Public Class MacroMethod_StringEncryption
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

		Dim lSrcText As String = aArg(0)
		Dim lResultFilePath As String = aArg(1)

		' An existing output file is never overwritten; the macro fails instead.
		If (System.IO.File.Exists(lResultFilePath) = True) Then
			Throw New AppException(String.Format("{0}マクロの引数の暗号ファイル ""{1}"" は既に存在します。", mMacroName, lResultFilePath))
		End If

		Try
			CryptString.EncryptStringToFile(lSrcText, lResultFilePath)
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try

		mMacroClass.OutputMessage(String.Format("文字列を暗号化しました。"))

		Return ""
	End Function

End Class
