' Waits for a given number of milliseconds while still letting the run be cancelled. The wait
' reuses CommonLibClass.Retry with a condition that never succeeds. It therefore lasts until
' Retry's time limit of aSleepMsc milliseconds passes or AppExec.Cancel reports cancellation.
Imports BelvoRo

''' <summary>
''' Sleepマクロ
''' </summary>
Public Class MacroMethod_Sleep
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
			Dim aSleepMsc_arg As String = aArg(0)

			Dim aSleepMsc As Integer = 0
			If Integer.TryParse(aSleepMsc_arg, aSleepMsc) = False Then
				Throw New AppException(String.Format("{0}マクロのスリープミリ秒は整数を指定してください。 {1}", mMacroName, aSleepMsc_arg))
			End If

			' Zero or negative values such as "0" or "-500" skip the wait and return at once.
			If 0 < aSleepMsc Then
				CommonLibClass.Retry(Function() As Boolean
										 Return False
									 End Function, Function() mMacroClass.AppExec.Cancel, aSleepMsc)
			End If

			'戻り値を設定
			Return ""

		Catch ex As AppException
			' AppExceptions pass through unchanged, so the integer-check message is not wrapped a
			' second time.
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try
	End Function

End Class
