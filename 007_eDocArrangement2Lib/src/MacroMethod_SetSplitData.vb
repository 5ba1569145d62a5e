' Validates a split request for one page of an existing file and records it through the data
' manager's AddSplitPageData, together with the output key and output file name. The arguments are
' file path, output key, page number and output file name. The macro returns an empty string.
Imports BelvoRo

''' <summary>
''' Method_SetSplitDataマクロ
''' </summary>
Public Class MacroMethod_SetSplitData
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
		Const ARG_COUNT As Integer = 4

		'引数の数はARG_COUNTでなければエラー
		If aArg.Count <> ARG_COUNT Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個指定してください。", mMacroName, ARG_COUNT))
		End If

		Try
			'----------------------------------------
			'引数を取得
			'----------------------------------------
			Dim aFilePath_arg As String = aArg(0)
			Dim aOutKey_arg As String = aArg(1)
			Dim aPage_arg As String = aArg(2)
			Dim aOutFileName_arg As String = aArg(3)

			'----------------------------------------
			'チェック
			'----------------------------------------
			If IO.File.Exists(aFilePath_arg) = False Then
				Throw New AppException(String.Format("{0}マクロで指定されたファイルが見つかりません。 {1}", mMacroName, aFilePath_arg))
			End If

			Dim aPage As Integer = 0
			' The page must parse as an integer of 1 or more: "3" passes, while "0", "-1" or "abc"
			' throw.
			If Integer.TryParse(aPage_arg, aPage) = False OrElse aPage <= 0 Then
				Throw New AppException(String.Format("{0}マクロで指定するページは1以上の数値を指定してください。 {1}", mMacroName, aPage_arg))
			End If

			'所定の列に追加
			mMacroClass.DataManager.AddSplitPageData(aFilePath_arg, aPage, aOutKey_arg, aOutFileName_arg)

			'----------------------------------------
			'戻り値を設定
			'----------------------------------------
			Return ""

		Catch ex As Exception
			' Failures of the checks above are wrapped too, so their messages appear after this
			' macro's generic error prefix.
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try
	End Function

End Class
