' Downloads the resource at the first argument's URI straight to the file path given in the second
' argument. Success returns "0" and writes nothing to user data. Any failure stores the exception
' message as "Data" under the third argument's key and returns "-1".
Imports BelvoRo

''' <summary>
''' MacroMethod_DownloadFileマクロ
''' </summary>
Public Class MacroMethod_DownloadFile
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
			aClient.DownloadFile(aUri_arg, aArg(1))

			Return "0"

		Catch ex As Exception
			mMacroClass.UserDataMacro.UserData.CreateThread(aOutKey_arg).AddData(ex.Message, "Data")
			Return "-1"
		End Try
	End Function

End Class
