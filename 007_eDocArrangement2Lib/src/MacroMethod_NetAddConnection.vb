''' <summary>
''' Connects to a shared folder given by its UNC path, using a user name and a password read from an
''' encrypted file. It then reports the connection through the macro class and returns an empty
''' string. The password file must exist and is decrypted by CryptString.DecryptFileToString before
''' the Win32 network calls.
''' </summary>
Public Class MacroMethod_NetAddConnection
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (3 <> aArg.Count) Then
			Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
		End If

		Dim lUNCPath As String = aArg(0)
		Dim lUserName As String = aArg(1)
		Dim lPasswordFilePath As String = aArg(2) '暗号化

		Try
			If (System.IO.File.Exists(lPasswordFilePath) = False) Then
				Throw New AppException(String.Format("{0}マクロのオプションに指定されたパスワードファイル ""{1}"" が見つかりません。", mMacroName, lPasswordFilePath))
			End If
			Dim lPassword As String = CryptString.DecryptFileToString(lPasswordFilePath)

			Dim lNetResouce As New Network.NETRESOURCE
			lNetResouce.dwScope = Network.ResourceScope.GLOBALNET
			lNetResouce.dwType = Network.ResourceType.RESOURCETYPE_DISK
			lNetResouce.dwDisplayType = Network.DisplayType.GENERIC
			lNetResouce.dwUsage = Network.ResourceUsage.CONNECTABLE
			' An empty local name means no drive letter is mapped; the connection is made to the
			' UNC path itself.
			lNetResouce.lpLocalName = String.Empty
			lNetResouce.lpRemoteName = lUNCPath
			lNetResouce.lpProvider = String.Empty
			'パスワードの変更かもしれないので一旦消しておく
			Network.WNetCancelConnection2(lUNCPath, Network.ConnectionOption.NONE, True)
			Dim lResult As Network.ErrorCode = Network.WNetAddConnection2(lNetResouce, lPassword, lUserName, Network.ConnectionOption.NONE)
			' Any non-zero Win32 result becomes an AppException that names the error code.
			If (CInt(lResult) <> 0) Then
				Throw New AppException(String.Format("{0}マクロで共有フォルダへの接続に失敗しました。 {1}", mMacroName, lResult.ToString))
			End If
			mMacroClass.OutputMessage(String.Format("共有フォルダ「{0}」にユーザー「{1}」でパスワードを設定しました。", lUNCPath, lUserName))
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try

		Return ""
	End Function

End Class
