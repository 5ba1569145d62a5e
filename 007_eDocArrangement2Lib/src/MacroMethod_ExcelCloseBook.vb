' Implements EXCEL_CLOSE_BOOK by closing a workbook held by the Excel component. The workbook key
' comes from the argument or, when that is absent or blank, from ExcelMacroClass.BookKey. The
' component's result data must carry a numeric resultCode, and any non-zero code becomes an error.
Imports BelvoRo.Data
Imports BelvoRo.Excel

Public Class MacroMethod_ExcelCloseBook
	Inherits BaseMacroMethodClass

	Private mMacroClass As ExcelMacroClass

	Sub New(aMacroClass As ExcelMacroClass, aMacroName As String)
		MyBase.new(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' マクロを実行する
	''' </summary>
	''' <param name="aArg">マクロに渡す引数の一覧</param>
	''' <returns>マクロの結果を示す文字列</returns>
	''' <remarks>
	''' 書式: &amp;EXCEL_CLOSE_BOOK([ブック識別子])
	''' </remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		' Zero or one argument is accepted; with zero, the current BookKey is used.
		If (aArg.Count <> 0) AndAlso (aArg.Count <> 1) Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		Dim resultCode As Integer = 0
		' Every exception inside this block, including result-code failures, is caught and
		' rethrown as an AppException, so the macro returns an empty string only on success.
		Try
			Dim bookKey As String
			If (aArg.Count = 0) OrElse String.IsNullOrWhiteSpace(aArg(0)) Then
				bookKey = mMacroClass.BookKey
			Else
				bookKey = aArg(0)
			End If

			Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()
			Dim resultExcelClose As New BelvoRo.Data.DataClass
			resultExcelClose = excel.Close(bookKey, True)

			' 結果コードと結果メッセージの取得
			Dim resultCodeExcelClose As String = If(resultExcelClose.Exists("resultCode"), resultExcelClose.DataValue("resultCode"), String.Empty)
			' A missing resultCode becomes an empty string, which fails TryParse and is reported
			' as an error rather than treated as success.
			If (Integer.TryParse(resultCodeExcelClose, resultCode) = False) Then
				Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeExcelClose}")
			End If
			Dim resultMessage As String = If(resultExcelClose.Exists("message"), resultExcelClose.DataValue("message"), String.Empty)
			Dim resultMessageEx As String = If(resultExcelClose.Exists("ex"), resultExcelClose.DataValue("ex"), String.Empty)

			resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

			' Positive codes report only the message; negative codes also append the "ex" text on
			' a new line.
			If 0 < resultCode Then
				Throw New Exception(resultMessage)
			ElseIf resultCode < 0 Then
				Throw New Exception($"{resultMessage}{vbCrLf}{resultMessageEx}")
			End If

			mMacroClass.OutputMessage($"Excelファイルをクローズしました。 キー: {bookKey}")
		Catch ex As Exception
			Throw New AppException(ex.Message)
		End Try
		Return String.Empty
	End Function
End Class
