' Exposes the Excel macros to the macro engine through a shared table. The table maps each
' reserved macro word to a function that builds the matching MacroMethod_* object for this
' ExcelMacroClass and runs Execute with the parsed arguments. The constructor hands the table to
' the base class and adds it to the tokenizer's reserved word list. Individual macros reach the
' Excel component and user data through AppMacro. They share the current workbook through BookKey:
' EXCEL_OPEN_BOOK sets it, and the close and get macros fall back to it when no key is given.
Imports BelvoRo.Data
Imports BelvoRo.Excel

Public Class ExcelMacroClass
	Inherits BaseMacroClass

	''' <summary>
	''' Public field that AppMacro also returns; the macro methods use it to reach
	''' DataManager.GetExcel and UserDataMacro.UserData.
	''' </summary>
	Public mAppMacro As AppMacroClass
	''' <summary>
	''' Key of the workbook most recently opened by EXCEL_OPEN_BOOK; the close, sheet-name and
	''' alignment macros use it when no key argument is given.
	''' </summary>
	Public Property BookKey As String

	''' <summary>
	''' Shared by every instance. Each lambda receives a BaseMacroClass, but the target functions
	''' take an ExcelMacroClass, so the first argument is narrowed implicitly and must be an
	''' ExcelMacroClass at run time or the call fails with an invalid cast. Keys are the words
	''' written after &amp; in a macro, e.g. &amp;EXCEL_CLOSE_BOOK(...).
	''' </summary>
	Private Shared mReservedWord As New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) From {
		{"EXCEL_SAVE_CSV", Function(a0, a1, a2) ExcelSaveCsv(a0, a1, a2)},
		{"EXCEL_OPEN_BOOK", Function(a0, a1, a2) ExcelOpenBook(a0, a1, a2)},
		{"EXCEL_CLOSE_BOOK", Function(a0, a1, a2) ExcelCloseBook(a0, a1, a2)},
		{"EXCEL_GET_ALL_SHEET_NAMES", Function(a0, a1, a2) ExcelGetAllSheetNames(a0, a1, a2)},
		{"EXCEL_SET_ACTIVE_SHEET", Function(a0, a1, a2) ExcelSetActiveSheet(a0, a1, a2)},
		{"EXCEL_GET_CELL_ALIGNMENTS", Function(a0, a1, a2) ExcelGetCellAlignments(a0, a1, a2)},
		{"EXCEL_GET_CELL_FORMULAS", Function(a0, a1, a2) ExcelGetCellFormulas(a0, a1, a2)},
		{"EXCEL_GET_CELL_VALUES", Function(a0, a1, a2) ExcelGetCellValues(a0, a1, a2)},
		{"EXCEL_SET_CELL_FORMATS", Function(a0, a1, a2) ExcelSetCellFormats(a0, a1, a2)},
		{"EXCEL_SET_CELL_FORMATS_UD", Function(a0, a1, a2) ExcelSetCellFormatsUserData(a0, a1, a2)},
		{"EXCEL_SET_CELL_ALIGNMENTS", Function(a0, a1, a2) ExcelSetCellAlignments(a0, a1, a2)},
		{"EXCEL_SET_CELL_ALIGNMENTS_UD", Function(a0, a1, a2) ExcelSetCellAlignmentsUserData(a0, a1, a2)},
		{"EXCEL_SET_CELL_FORMULAS", Function(a0, a1, a2) ExcelSetCellFormulas(a0, a1, a2)},
		{"EXCEL_SET_CELL_FORMULAS_UD", Function(a0, a1, a2) ExcelSetCellFormulasUserData(a0, a1, a2)},
		{"EXCEL_SET_CELL_VALUES", Function(a0, a1, a2) ExcelSetCellValues(a0, a1, a2)},
		{"EXCEL_SET_CELL_VALUES_UD", Function(a0, a1, a2) ExcelSetCellValuesUserData(a0, a1, a2)},
		{"EXCEL_FIND_FIRST_EMPTY_ROW", Function(a0, a1, a2) ExcelFindFirstEmptyRow(a0, a1, a2)}
		}

	Public ReadOnly Property ReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))
		Get
			Return mReservedWord
		End Get
	End Property

	Public ReadOnly Property AppMacro As AppMacroClass
		Get
			Return mAppMacro
		End Get
	End Property


	''' <summary>
	''' aAppMacro is stored for the macro methods, which dereference AppMacro.DataManager and
	''' AppMacro.UserDataMacro, so it must be set before any macro runs.
	''' </summary>
	Public Sub New(aStringTokens As StringTokenizerOfeDocArrangementClass, aMsg As MessageControlClass, aServiceMode As Boolean, aAppMacro As AppMacroClass)
		MyBase.New(aStringTokens, aMsg, aServiceMode, mReservedWord)
		mAppMacro = aAppMacro
		' Adding the table to the tokenizer's reserved word list lets it recognise these words;
		' the base constructor has already received the same shared dictionary.
		mStringTokenizer.ReservedWordList.Add(mReservedWord)
	End Sub

	''' <summary>
	''' Every wrapper follows this pattern: a new method object is built per call with the owning
	''' ExcelMacroClass and the macro name, which the method objects put into their error messages,
	''' and its Execute result is returned unchanged.
	''' </summary>
	Private Shared Function ExcelSaveCsv(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSaveCsv(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	''' <summary>
	''' The result string is the newly generated workbook key, so a macro script can capture it and
	''' pass it back as the "#Key" argument of other Excel macros.
	''' </summary>
	Private Shared Function ExcelOpenBook(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelOpenBook(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	''' <summary>
	''' Returns an empty string on success; any failure reaches the caller as an AppException.
	''' </summary>
	Private Shared Function ExcelCloseBook(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelCloseBook(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	''' <summary>
	''' Writes the sheet names into user data under the given key instead of returning them; the
	''' result string is empty.
	''' </summary>
	Private Shared Function ExcelGetAllSheetNames(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelGetAllSheetNames(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetActiveSheet(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetActiveSheet(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	''' <summary>
	''' Like the sheet-name macro, this stores its result in user data and returns an empty string.
	''' </summary>
	Private Shared Function ExcelGetCellAlignments(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelGetCellAlignments(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelGetCellFormulas(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelGetCellFormulas(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelGetCellValues(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelGetCellValues(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellFormats(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellFormats(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellFormatsUserData(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellFormatsUserData(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellAlignments(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellAlignments(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellAlignmentsUserData(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellAlignmentsUserData(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellFormulas(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellFormulas(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellFormulasUserData(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellFormulasUserData(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellValues(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellValues(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelSetCellValuesUserData(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelSetCellValuesUserData(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function

	Private Shared Function ExcelFindFirstEmptyRow(excelMacro As ExcelMacroClass, aMacroName As String, aArg As List(Of String)) As String
		Dim macro As New MacroMethod_ExcelFindFirstEmptyRow(excelMacro, aMacroName)
		Return macro.Execute(aArg)
	End Function
End Class
