' Implements a macro that writes one formula, given directly as an argument, into a cell range of
' an Excel workbook. Method pads the arguments to five entries and picks the workbook from "#Key"
' or the macro class's BookKey. It then calls SetCellFormula on the application's Excel object. A
' nonzero result code becomes an exception, and success is reported through OutputMessage with an
' empty string returned.
Option Explicit On
Imports BelvoRo.Data


''' <summary>「$ExcelSetCellFormulas()」マクロ。</summary>
Public Class MacroMethod_ExcelSetCellFormulas
    Inherits BaseMacroMethodClass

    ''' <summary>マクロで実行するアプリケーション動作</summary>
    Private mMacroClass As ExcelMacroClass


    ''' <summary>コンストラクタ。</summary>
    ''' <param name="aMacroClass">マクロで実行するアプリケーション動作</param>
    ''' <param name="aMacroName">マクロ名。</param>
    Public Sub New(ByVal aMacroClass As ExcelMacroClass, ByVal aMacroName As String)
        ' VB requires the base constructor call to be the first statement of the constructor.
        MyBase.New(aMacroName)
        '
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>マクロで実行する動作。</summary>
    ''' <param name="aArg">引数。</param>
    ''' <returns>マクロの結果を返します。エラーの場合は例外を発生してください。</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' The list is copied so that inserting blanks does not affect the caller's list.
        Dim args As New List(Of String)(aArg)
        ' Five arguments are needed with "#Key" and three without it. A wrong count fails with an
        ' AppException before the Try.
        If (0 < args.Count) AndAlso (args.Item(0) = "#Key") Then
            '「#Key」が指定された。
            If args.Count <> 5 Then
                '引数の数が5個ではない場合。
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は5個指定してください。", mMacroName))
            End If
        Else
            '「#Key」が指定されていない。
            If args.Count = 3 Then
                '引数の数が3個の場合。
                args.InsertRange(0, New String() {"", ""})
            Else
                '引数の数が3個ではない場合。
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は3個指定してください。", mMacroName))
            End If
        End If
        Dim resultCode As Integer = 0
        Try
            ' For example, Sheet1, D2:D20, =A2*2 becomes "", "", Sheet1, D2:D20, =A2*2, so the
            ' workbook is BookKey and the formula is =A2*2.
            Dim key As String = If(args.Item(0) = "#Key", args.Item(1), mMacroClass.BookKey)
            Dim sheetName As String = args.Item(2)
            Dim rangeName As String = args.Item(3)
            ' The formula text is forwarded unchanged, and it is not validated here.
            Dim formula As String = args.Item(4)
            '
            Dim appSaveLoad As New DataSaveLoadClass
            Dim dataSaveLoad As New DataSaveLoadClass
            '
            Dim excel As BelvoRo.Excel.Object = mMacroClass.AppMacro.DataManager.GetExcel
            Dim resultData As New BelvoRo.Data.DataClass
            ' Only resultCode, message and ex are read from the result, since this macro stores
            ' nothing in the user data.
            resultData = excel.SetCellFormula(key, sheetName, rangeName, formula)
            '
            Dim resultCodeText As String = If(resultData.Exists("resultCode"), resultData.DataValue("resultCode"), String.Empty)
            ' A missing or non-numeric resultCode stops the macro with an error.
            If Integer.TryParse(resultCodeText, resultCode) = False Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", resultCodeText))
            End If
            Dim message As String = If(resultData.Exists("message"), resultData.DataValue("message"), String.Empty)
            Dim ex As String = If(resultData.Exists("ex"), resultData.DataValue("ex"), String.Empty)
            '
            message = message.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")

            ' Only 0 continues. A positive code throws its message, and a negative code adds the
            ' ex detail on a new line.
            If resultCode > 0 Then
                '警告の場合は例外。
                Throw New Exception(message)
            ElseIf resultCode < 0 Then
                'エラーの場合は例外。
                Throw New Exception(String.Format("{0}{1}{2}", message, vbNewLine, ex))
            End If
            '
            mMacroClass.OutputMessage(String.Format("式を設定しました。 Excelブック識別子: {0}  シート名: {1}  セル範囲: {2}  書式文字列: {3}", key, sheetName, rangeName, formula))
        Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
            ' Exceptions that are not exactly AppException are rewrapped with the macro name.
            ' Argument-count errors raised before the Try are not affected.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try
        '
        Return String.Empty
    End Function

End Class
