' Downloads the resource at a URI into memory, decodes it to text with a chosen or detected
' encoding, and stores the text as a "Data" entry in the user-data thread named by the third
' argument. A wrong argument count throws. Failures during download or decoding are not thrown:
' the exception message is stored under the same key instead and "-1" is returned, so callers must
' check for "0".
Imports BelvoRo
Imports System.Text

''' <summary>
''' MacroMethod_DownloadDataマクロ
''' </summary>
Public Class MacroMethod_DownloadData
	Inherits BaseMacroMethodClass

	Private mMacroClass As AppMacroClass

	Sub New(ByVal aMacroClass As AppMacroClass, _
			ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロのメソッド
	''' </summary>
	''' <param name="aArg">マクロからの入力値</param>
	''' <returns>マクロの出力値</returns>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 3 Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個指定してください。", Me.mMacroName, 3))
		End If

		Dim aUri_arg As String = aArg(0)
		Dim aOutKey_arg As String = aArg(2)

		Dim aClient As New System.Net.WebClient()
		Try
			Dim data As Byte() = aClient.DownloadData(aUri_arg)

			Dim encode As Encoding
			' ToUpper makes the choice case-insensitive, so "sjis" selects Shift_JIS. The download
			' has already happened at this point, so an unknown name still makes the request, and
			' its AppException is caught below and becomes "-1".
			Select Case aArg(1).ToUpper
				Case "AUTO"
					Dim aFile As New FileStreamClass
					encode = aFile.GetEncodeingFromByteArray(data)
					If encode Is Nothing Then
						encode = Encoding.GetEncoding("utf-8")
					End If
				Case "UTF8"
					encode = Encoding.GetEncoding("utf-8")
				Case "SJIS"
					encode = Encoding.GetEncoding("Shift_JIS")
				Case "EUC"
					encode = Encoding.GetEncoding("euc-jp")
				Case "JIS"
					encode = Encoding.GetEncoding("iso-2022-jp")
				Case Else
					Throw New AppException(String.Format("{0}マクロの2番目の引数はAUTO,UTF8,SJIS,EUC,JISの何れかを指定してください。", Me.mMacroName))
			End Select


			Dim aText As String = encode.GetString(data)

			'データを追加
			mMacroClass.UserDataMacro.UserData.CreateThread(aOutKey_arg).AddData(aText, "Data")

			Return "0"

		Catch ex As Exception
			mMacroClass.UserDataMacro.UserData.CreateThread(aOutKey_arg).AddData(ex.Message, "Data")
			Return "-1"
		Finally
			aClient.Dispose()
		End Try
	End Function

End Class
