Imports BelvoRo

''' <summary>
''' Lockマクロ
''' </summary>
Public Class MacroMethod_Lock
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
		' Takes one or two arguments: the lock file path and an optional retry time in seconds.
		Const ARG_COUNT1 As Integer = 1
		Const ARG_COUNT2 As Integer = 2

		'引数の数はARG_COUNT1～ARG_COUNT2の間でなければエラー
		If aArg.Count < ARG_COUNT1 OrElse ARG_COUNT2 < aArg.Count Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}～{2}個指定してください。", mMacroName, ARG_COUNT1, ARG_COUNT2))
		End If

		Try
			'----------------------------------------
			'引数を取得
			'----------------------------------------
			Dim aLockFilePath_arg As String = aArg(0)
			Dim aRetrySocMode_arg As String
			If 1 < aArg.Count Then
				aRetrySocMode_arg = aArg(1)
			Else
				' When the second argument is omitted, the retry time is 3 seconds.
				aRetrySocMode_arg = "3"
			End If

			Dim aRetrySec As Integer = 0
			' Any integer is accepted here and is multiplied by 1000 for Retry, so "3" becomes
			' 3000 ms.
			If Integer.TryParse(aRetrySocMode_arg, aRetrySec) = False Then
				Throw New AppException(String.Format("{0}マクロのリトライ秒数は数値を指定してください。 {1}", mMacroName, aRetrySocMode_arg))
			End If

			If IO.File.Exists(aLockFilePath_arg) = False Then
				' Create the parent folder so that OpenOrCreate can create the lock file inside
				' it.
				Dim aDir As String = IO.Path.GetDirectoryName(aLockFilePath_arg)
				If String.IsNullOrEmpty(aDir) = False AndAlso IO.Directory.Exists(aDir) = False Then
					IO.Directory.CreateDirectory(aDir)
				End If
			End If

			Dim lockStream As IO.FileStream = Nothing
			Dim aAns As Boolean = CommonLibClass.Retry(Function()
														   Try
															   ' FileShare.None makes the open fail while anyone
															   ' else has the file open, which is what makes this a
															   ' lock; Mono enforces it only within one process, so a
															   ' byte-range lock keeps other programs out too. A failed
															   ' open or lock returns False, so Retry tries again until
															   ' timeout or cancel.
															   lockStream = New IO.FileStream(aLockFilePath_arg, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.None)
															   lockStream.Lock(0, 1)
														   Catch
															   lockStream?.Dispose()
															   Return False
														   End Try

														   Return True
													   End Function, Function() mMacroClass.AppExec.Cancel, aRetrySec * 1000)
			If aAns Then
				' DataManager keeps the open stream under the path, and the lock lasts until
				' UnLock disposes it.
				mMacroClass.DataManager.AddLockFileData(aLockFilePath_arg, lockStream)
			Else
				mMacroClass.OutputMessage(String.Format("{0}マクロでロックに失敗しました。", mMacroName))
			End If

			'戻り値を設定
			Return If(aAns, "True", "False")

		Catch ex As AppException
			' AppExceptions from the checks are passed on as they are, so their message is not
			' wrapped a second time.
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try
	End Function

End Class
