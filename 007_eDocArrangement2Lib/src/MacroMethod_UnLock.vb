' Releases a lock taken by the Lock macro. It fetches the FileStream that Lock registered under
' the same file path, disposes it, and removes the registration. The path must match the one given
' to Lock, otherwise no stream is found and an AppException is thrown.
Imports BelvoRo

''' <summary>
''' UnLockマクロ
''' </summary>
Public Class MacroMethod_UnLock
	Inherits BaseMacroMethodClass

	Private mMacroClass As AppMacroClass

#Region "コンストラクタ"
	Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub
#End Region

	''' <summary>
	''' マクロの処理を行う
	''' </summary>
	''' <param name="aArg">マクロの入力値</param>
	''' <returns>マクロの出力値</returns>
	''' <remarks></remarks>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		Const ARG_COUNT As Integer = 1

		'引数の数はARG_COUNTでなければエラー
		If aArg.Count <> ARG_COUNT Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個指定してください。", mMacroName, ARG_COUNT))
		End If

		Try
			'----------------------------------------
			'引数を取得
			'----------------------------------------
			Dim aLockFilePath_arg As String = aArg(0)

			Dim aLockStream As IO.FileStream = mMacroClass.DataManager.GetLockFileData(aLockFilePath_arg)
			If aLockStream Is Nothing Then
				Throw New AppException(String.Format("{0}マクロで指定されたファイルのロックファイルデータが見つかりません。 {1}", mMacroName, aLockFilePath_arg))
			End If

			Try
				' Disposing the stream closes the file and drops its exclusive share and
				' byte-range lock. The Finally removes the registration even if Dispose throws.
				aLockStream.Dispose()
			Finally
				mMacroClass.DataManager.DeleteLockFileData(aLockFilePath_arg)
			End Try

			'戻り値を設定
			Return ""

		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try
	End Function

End Class
