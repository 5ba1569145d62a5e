' Implements EXCEL_GET_ALL_SHEET_NAMES by asking the Excel component for a workbook's sheet names
' and storing them as a thread in user data under the key given as the last argument. The workbook
' is named by a leading "#Key", key pair or otherwise defaults to ExcelMacroClass.BookKey. The
' resultCode is checked as in the other Excel macros. Any exception other than AppException is
' wrapped once with the macro name.
Imports BelvoRo.Data
Imports BelvoRo.Excel

Public Class MacroMethod_ExcelGetAllSheetNames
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
	''' 書式: &amp;EXCEL_GET_ALL_SHEET_NAMES(["#Key", ブック識別子,] ユーザデータキー)
	''' 注記: シート名の一覧がユーザデータキーに格納される。
	''' </remarks>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim macroArg As New List(Of String)(aArg)
		' Normalises the arguments to three slots. With "#Key" the call gives ("#Key", book,
		' udKey); otherwise the single argument udKey is padded to ("", "", udKey). Either way,
		' index 2 holds the user data key.
		If (0 < macroArg.Count) AndAlso (macroArg(0) = "#Key") Then
			If macroArg.Count <> 3 Then
				Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3個指定してください。", mMacroName))
			End If
		Else
			If macroArg.Count <> 1 Then
				Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1個指定してください。", mMacroName))
			End If
			macroArg.InsertRange(0, {String.Empty, String.Empty})
		End If

		Dim resultCode As Integer = 0

		Try
			Dim bookKey As String
			If macroArg(0) = "#Key" Then
				bookKey = macroArg(1)
			Else
				bookKey = mMacroClass.BookKey
			End If
			' Holds the user data key from the last argument.
			Dim sheetName As String = macroArg(2)

			Dim dataSave As New DataSaveLoadClass
			Dim saveLoadData As New DataSaveLoadClass
			Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()
			Dim resultDataSheetNames As New BelvoRo.Data.DataClass
			resultDataSheetNames = excel.GetSheetNames(bookKey)

			' 結果コードと結果メッセージの取得
			Dim resultCodeExecute As String = If(resultDataSheetNames.Exists("resultCode"), resultDataSheetNames.DataValue("resultCode"), String.Empty)
			If (Integer.TryParse(resultCodeExecute, resultCode) = False) Then
				Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeExecute}")
			End If
			Dim resultMessage As String = If(resultDataSheetNames.Exists("message"), resultDataSheetNames.DataValue("message"), String.Empty)
			Dim resultMessageEx As String = If(resultDataSheetNames.Exists("ex"), resultDataSheetNames.DataValue("ex"), String.Empty)

			resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

			If 0 < resultCode Then
				Throw New Exception(resultMessage)
			ElseIf resultCode < 0 Then
				Throw New Exception($"{resultMessage}{vbCrLf}{resultMessageEx}")
			End If

			' シート名リスト　取得
			If (resultDataSheetNames.Exists("sheetNames") = True) AndAlso (resultDataSheetNames.DataType("sheetNames") = BelvoRo.Data.DataClass.eDataType.THREAD) Then
				' ユーザーデータに追加
				Dim uds As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
				Dim saveData As New DataClass
				' The result is serialised to its save string and loaded into a fresh DataClass,
				' and the stored thread is taken from that object rather than from the component's
				' result.
				dataSave.LoadString(saveData, saveLoadData.GetSaveString(resultDataSheetNames, ""), "")
				uds.SetThread(sheetName, saveData.Thread("sheetNames"))
			Else
				Throw New Exception("内部モジュールの結果データにセル値のキーが存在しません。")
			End If

			mMacroClass.OutputMessage($"シート名を取得しました。")
		Catch ex As Exception When ex.GetType IsNot GetType(AppException)
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try

		Return String.Empty
	End Function
End Class
