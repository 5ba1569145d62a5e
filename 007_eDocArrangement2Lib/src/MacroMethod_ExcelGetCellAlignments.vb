' Implements EXCEL_GET_CELL_ALIGNMENTS by reading alignment values for a cell range on one sheet
' from the Excel component. It stores them as a thread in user data under a key the caller
' chooses. Arguments are normalised to six slots before use, and the workbook defaults to
' ExcelMacroClass.BookKey. The resultCode is validated before the cellAlignments thread is copied
' into user data.
Imports BelvoRo.Data
Imports BelvoRo.Excel

''' <summary>
''' EXCEL_GET_CELL_ALIGNMENTS ( ブック識別子 , シート名 , セル範囲 , 行列方向 , ユーザデータキー )
''' 指定したセル範囲から、指定した行列順でセル寄せ方向値を取得します 。
''' </summary>
''' <remarks></remarks>
Public Class MacroMethod_ExcelGetCellAlignments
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
	''' 書式: &amp;EXCEL_GET_CELL_ALIGNMENTS("#Key", "Excelブックのキー名", "処理対象のシート名", "処理する範囲", "左詰め", "ユーザーデータキー")
	''' </remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim macroArg As New List(Of String)(aArg)
		' With "#Key", six arguments are expected: ("#Key", book, sheet, range, order, udKey).
		' Without it, four are expected and padded with two empty strings, so
		' ("Sheet1","A1:C3","左詰め","ud") becomes ("","","Sheet1","A1:C3","左詰め","ud") and indexes 2
		' to 5 line up in both forms.
		If (0 < macroArg.Count) AndAlso (macroArg(0) = "#Key") Then
			If macroArg.Count <> 6 Then
				Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は6個指定してください。", mMacroName))
			End If
		Else
			If macroArg.Count <> 4 Then
				Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は4個指定してください。", mMacroName))
			End If
			macroArg.InsertRange(0, {String.Empty, String.Empty})
		End If

		Dim resultCode As Integer = 0
		Try
			Dim bookKey As String
			' The padded first slot is empty, never "#Key", so the short form always uses the
			' current BookKey.
			If macroArg(0) = "#Key" Then
				bookKey = macroArg(1)
			Else
				bookKey = mMacroClass.BookKey
			End If
			Dim sheetName As String = macroArg(2)
			Dim cellRange As String = macroArg(3)
			' Only the exact text 左詰め gives True; any other value, including an empty string,
			' gives False.
			Dim isAlignToLeft As Boolean = (macroArg(4) = "左詰め")
			Dim userDataCellAlignmentKey As String = macroArg(5)

			Dim dataSave As New DataSaveLoadClass
			Dim saveLoadData As New DataSaveLoadClass
			Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()
			Dim resultDataCellAlignments As New BelvoRo.Data.DataClass
			resultDataCellAlignments = excel.GetCellAlignments(bookKey, sheetName, cellRange, isAlignToLeft)

			' 結果コードと結果メッセージの取得
			Dim resultCodeExecute As String = If(resultDataCellAlignments.Exists("resultCode"), resultDataCellAlignments.DataValue("resultCode"), String.Empty)
			If (Integer.TryParse(resultCodeExecute, resultCode) = False) Then
				Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeExecute}")
			End If
			Dim resultMessage As String = If(resultDataCellAlignments.Exists("message"), resultDataCellAlignments.DataValue("message"), String.Empty)
			Dim resultMessageEx As String = If(resultDataCellAlignments.Exists("ex"), resultDataCellAlignments.DataValue("ex"), String.Empty)

			resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

			If 0 < resultCode Then
				Throw New Exception(resultMessage)
			ElseIf resultCode < 0 Then
				Throw New Exception($"{resultMessage}{vbCrLf}{resultMessageEx}")
			End If

			' セル寄せ方向　取得
			If (resultDataCellAlignments.Exists("cellAlignments") = True) AndAlso (resultDataCellAlignments.DataType("cellAlignments") = BelvoRo.Data.DataClass.eDataType.THREAD) Then
				' ユーザーデータキーに追加
				Dim uds As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
				Dim saveData As New DataClass
				' The result is round-tripped through its save string into a new DataClass, and
				' the cellAlignments thread from that copy is stored under the caller's user data
				' key.
				dataSave.LoadString(saveData, saveLoadData.GetSaveString(resultDataCellAlignments, ""), "")
				uds.SetThread(userDataCellAlignmentKey, saveData.Thread("cellAlignments"))
			Else
				Throw New Exception("内部モジュールの結果データにセル寄せ方向のキーが存在しません。")
			End If

			mMacroClass.OutputMessage($"セル寄せ方向を取得しました。 Excelブック識別子: {bookKey}  シート名: {sheetName}  セル範囲: {cellRange}")

		Catch ex As Exception When ex.GetType IsNot GetType(AppException)
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try
		Return String.Empty
	End Function
End Class
