' Implements EXCEL_OPEN_BOOK by opening an Excel file in the Excel component under a newly
' generated workbook key and returning that key. It first reads the existing book infos to pick
' the smallest unused numeric key, then calls Open. It then stores the key as
' ExcelMacroClass.BookKey and records it with the data manager under the current processing name.
' Each component call is followed by the same resultCode check.
Imports BelvoRo.Data
Imports BelvoRo.Excel

Public Class MacroMethod_ExcelOpenBook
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
	''' 書式: &amp;EXCEL_OPEN_BOOK(Excelファイル名)
	''' 注記: 返す文字列はブック識別子である。
	''' </remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		If (aArg.Count <> 0) AndAlso (aArg.Count <> 1) Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		Dim resultCode As Integer = 0
		Dim bookKey As String = String.Empty

		Try
			Dim excelFileName As String = aArg(0)

			Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()
			Dim resultDataOpen As New BelvoRo.Data.DataClass
			' Book infos are read only to learn which keys are already taken.
			resultDataOpen = excel.GetBookInfos()

			' 結果コードと結果メッセージの取得
			Dim resultCodeExecute As String = If(resultDataOpen.Exists("resultCode"), resultDataOpen.DataValue("resultCode"), String.Empty)
			If (Integer.TryParse(resultCodeExecute, resultCode) = False) Then
				Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeExecute}")
			End If
			Dim resultMessage As String = If(resultDataOpen.Exists("message"), resultDataOpen.DataValue("message"), String.Empty)
			Dim resultMessageEx As String = If(resultDataOpen.Exists("ex"), resultDataOpen.DataValue("ex"), String.Empty)

			If 0 < resultCode Then
				Throw New Exception(resultMessage)
			ElseIf resultCode < 0 Then
				Throw New Exception($"{resultMessage}{vbCrLf}{resultMessageEx}")
			End If

			If (resultDataOpen.Exists("bookInfos") = False) OrElse (resultDataOpen.DataType("bookInfos") <> BelvoRo.Data.DataClass.eDataType.THREAD) Then
				Throw New Exception("ブック情報のキーが見つかりません。")
			End If
			Dim bookInfosData As BelvoRo.Data.DataClass = resultDataOpen.Thread("bookInfos")
			Dim bookInfoKeys As New Dictionary(Of String, Boolean)
			' Collecting the existing keys into a dictionary makes each candidate lookup below a
			' constant-time check.
			For Each key As String In bookInfosData.Key
				bookInfoKeys(key) = True
			Next
			' Tries "0", "1", "2" and so on in order and takes the first one not in use. With
			' existing keys "0", "1" and "3" the new key is "2"; with none it is "0".
			For index As Integer = 0 To Integer.MaxValue - 1
				Dim keyCandidate As String = index.ToString
				If bookInfoKeys.ContainsKey(keyCandidate) = False Then
					bookKey = keyCandidate
					Exit For
				End If
			Next
			' Reached only if the loop finds no free key, which leaves bookKey empty.
			If String.IsNullOrWhiteSpace(bookKey) Then
				Throw New Exception("ブック情報のキー生成に失敗しました。")
			End If

			' The new key is passed to Open, so the workbook is held by the component under it.
			resultDataOpen = excel.Open(bookKey, excelFileName, "Open")

			' 結果コードと結果メッセージの取得
			resultCodeExecute = If(resultDataOpen.Exists("resultCode"), resultDataOpen.DataValue("resultCode"), String.Empty)
			If (Integer.TryParse(resultCodeExecute, resultCode) = False) Then
				Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeExecute}")
			End If
			resultMessage = If(resultDataOpen.Exists("message"), resultDataOpen.DataValue("message"), String.Empty)
			resultMessageEx = If(resultDataOpen.Exists("ex"), resultDataOpen.DataValue("ex"), String.Empty)

			resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

			If 0 < resultCode Then
				Throw New Exception(resultMessage)
			ElseIf resultCode < 0 Then
				Throw New Exception($"{resultMessage}{vbCrLf}{resultMessageEx}")
			End If

			mMacroClass.OutputMessage($"Excelファイルをオープンしました。 キー: {bookKey}")
			' Later Excel macros that omit the workbook key will use this one.
			mMacroClass.BookKey = bookKey

			' Records the key in the data manager under the current processing name, tagged as
			' ExcelOpenKey.
			mMacroClass.AppMacro.DataManager.AddStringByName(mMacroClass.AppMacro.GetProcName(), bookKey, AppDataManagerClass.enumObjectTypeByName.ExcelOpenKey)
		Catch ex As Exception When ex.GetType IsNot GetType(AppException)
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try

		' The key is returned only after Open succeeded; every failure above leaves through the
		' Catch as an AppException.
		Return bookKey
	End Function
End Class
