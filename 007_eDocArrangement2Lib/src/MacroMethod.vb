' Implements the Excel and CSV macro commands. Each class is bound to an ExcelMacroClass instance
' and a macro name, checks and normalizes its string arguments, and calls one operation on the
' Excel object taken from the application's data manager. It then turns the returned result data
' into a returned string, a status message or an exception. All classes read the same reply
' protocol: a resultCode that must parse as an integer (0 success, positive a plain error,
' negative an error with extra detail), plus optional message and ex entries. Exceptions that are
' not already AppException are rewrapped as AppException with the macro name, so callers see one
' exception type.
Imports System.IO

''' <summary>
''' Writes a literal value into a sheet range. The book is the one named after #Key, or else the
''' BookKey of the bound ExcelMacroClass.
''' </summary>
Public Class MacroMethod_ExcelSetCellValues
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Supplies the default book key, the application macro used to reach the Excel object, and
    ''' message output. It is set once in the constructor.
    ''' </summary>
    Private mMacroClass As ExcelMacroClass
    Public Sub New(aMacroClass As ExcelMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Works on a copy so that the padding below never changes the caller's list.
        Dim args As List(Of String) = New List(Of String)(aArg)
        ' Two call forms are accepted: with #Key first, five arguments (#Key, book key, sheet,
        ' range, value); without it, three (sheet, range, value).
        If 0 < args.Count AndAlso args(0) = "#Key" Then
            If args.Count <> 5 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は5個指定してください。", mMacroName))
            End If
        ElseIf args.Count = 3 Then
            ' Pads the short form with two empty entries so both forms share positions. For
            ' example sheet1, A1, 100 becomes "", "", sheet1, A1, 100, and args(2) to args(4) are
            ' read the same way below.
            args.InsertRange(0, New String() {"", ""})
        Else
            Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は3個指定してください。", mMacroName))
        End If
        Dim result As Integer = 0

        Try
            ' args(0) equals #Key only in the long form; in the padded form it is empty, so the
            ' book key falls back to the macro class's BookKey.
            Dim bookKey As String = If(args(0) = "#Key", args(1), mMacroClass.BookKey)
            Dim sheetName As String = args(2)
            Dim range As String = args(3)
            Dim value As String = args(4)

            Dim saveLoad As eDocArrangement2Lib.DataSaveLoadClass = New eDocArrangement2Lib.DataSaveLoadClass()
            Dim saveLoad2 As DataSaveLoadClass = New DataSaveLoadClass()
            ' Excelオブジェクトを取得する
            Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()

            Dim retThread As BelvoRo.Data.DataClass = New BelvoRo.Data.DataClass()
            retThread = excel.SetCellValue(bookKey, sheetName, range, value)
            ' A missing resultCode yields an empty string, which fails TryParse below and is
            ' reported as an unreadable result code, so a reply without a code never counts as
            ' success.
            Dim strValue As String = If(retThread.Exists("resultCode"), retThread.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(strValue, result) Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", strValue))
            End If
            Dim resultMessage As String = If(retThread.Exists("message"), retThread.DataValue("message"), String.Empty)
            Dim resultEx As String = If(retThread.Exists("ex"), retThread.DataValue("ex"), String.Empty)
            ' Normalizes two wordings in the returned message before it is shown to the user.
            resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")
            ' A result code of 0 is success. A positive code raises only the message. A negative
            ' code also appends the ex detail on a new line.
            If 0 < result Then
                Throw New Exception(resultMessage)
            ElseIf 0 > result Then
                Throw New Exception(String.Format("{0}{1}{2}", resultMessage, vbCrLf, resultEx))
            End If

            ' Reached only on result code 0; the message echoes the value that was written.
            mMacroClass.OutputMessage(String.Format("セル値を設定しました。 Excelブック識別子: {0}  シート名: {1}  セル範囲: {2}  セル値: {3}", bookKey, sheetName, range, value))

        Catch ex As Exception When ex.GetType IsNot GetType(AppException)
            ' The filter lets AppException, such as the argument-count errors above, pass
            ' unchanged, and rewraps every other exception with the macro name. It compares exact
            ' types, so a subclass of AppException would also be rewrapped.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        ' Setting a value yields no macro result, so success returns an empty string.
        Return String.Empty
    End Function

End Class


''' <summary>
''' Like the literal-value class, except the values come from a Thread entry in user data named by
''' the last argument. That entry is converted and passed whole to SetCellValues, and timings are
''' appended to a performance log.
''' </summary>
Public Class MacroMethod_ExcelSetCellValuesUserData
    Inherits BaseMacroMethodClass

    Private mMacroClass As ExcelMacroClass
    Public Sub New(aMacroClass As ExcelMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim args As List(Of String) = New List(Of String)(aArg)
        ' Same two call forms as the literal variant, but after padding args(4) is a user data key
        ' rather than a value.
        If 0 < args.Count AndAlso args(0) = "#Key" Then
            If args.Count <> 5 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は5個指定してください。", mMacroName))
            End If
        ElseIf args.Count = 3 Then
            args.InsertRange(0, New String() {"", ""})
        Else
            Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は3個指定してください。", mMacroName))
        End If
        Dim result As Integer = 0

        ' === 性能計測用ストップウォッチとデータ変換時間計測フィールド ===
        ' 計測対象: VB内のユーザーデータ→Threadデータ変換(SaveString→LoadString)の時間
        Dim sw = Stopwatch.StartNew()
        ' ud_convert and ud_save_len stay 0 unless the conversion ran, and ipc_call stays 0 unless
        ' the Excel call ran. total comes from the stopwatch started just before these fields.
        Dim udConvertMs As Long = 0       ' ユーザーデータ→Thread変換時間(ms)
        Dim udSaveLoadLen As Integer = 0  ' ユーザーデータシリアライズ後の文字列長
        Dim ipcCallMs As Long = 0         ' SetCellValues呼び出し時間(ms)

        Try
            Dim bookKey As String = If(args(0) = "#Key", args(1), mMacroClass.BookKey)
            Dim sheetName As String = args(2)
            Dim range As String = args(3)
            Dim udKey As String = args(4)

            Dim saveLoad As DataSaveLoadClass = New DataSaveLoadClass()
            Dim saveLoad2 As DataSaveLoadClass = New DataSaveLoadClass()
            ' ユーザーデータをThreadデータに変換する
            Dim thread As BelvoRo.Data.DataClass = Nothing
            ' A blank key is rejected before user data is read.
            If String.IsNullOrWhiteSpace(udKey) Then
                Throw New Exception("設定値が格納されたユーザーデータ名が指定されていません。")
            End If
            Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
            ' Only a key holding a Thread (nested data) can supply cell values; a plain Data entry
            ' or a missing key is reported as not found.
            If userData.Exists(udKey) AndAlso userData.DataType(udKey) = DataClass.eDataType.Thread Then
                thread = New BelvoRo.Data.DataClass()
                ' --- ユーザーデータオブジェクトをThreadデータに変換する時間を計測 ---
                Dim convSw = Stopwatch.StartNew()
                ' The conversion goes through text. The whole user data tree, not just the
                ' requested entry, is serialized and loaded into a fresh object of the other
                ' DataClass type, so its cost and the logged length grow with all user data held.
                Dim save As String = saveLoad.GetSaveString(userData)
                udSaveLoadLen = save.Length  ' シリアライズ後のデータサイズを記録
                saveLoad2.LoadString(thread, save)
                ' Replaces the loaded root with the subtree under udKey; that subtree is what
                ' SetCellValues receives.
                thread = thread.Thread(udKey)
                ' --- 変換時間を記録 ---
                udConvertMs = convSw.ElapsedMilliseconds
            Else
                Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", udKey))
            End If

            ' Excelオブジェクトを取得する
            Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()

            Dim retThread As BelvoRo.Data.DataClass = New BelvoRo.Data.DataClass()
            ' --- SetCellValues呼び出し時間を計測 ---
            Dim ipcSw = Stopwatch.StartNew()
            retThread = excel.SetCellValues(bookKey, sheetName, range, thread)
            ' ipc_call covers only the Excel call, so the log separates conversion time from time
            ' spent in the Excel operation.
            ipcCallMs = ipcSw.ElapsedMilliseconds

            ' --- 性能ログ書出し ---
            Try
                Const logDir As String = "D:\Home\temp\claude\Claude_Work"
                ' The log is written before the result code is checked, so failed calls are logged
                ' too. The empty Catch keeps any directory or file error from changing the macro's
                ' outcome.
                System.IO.Directory.CreateDirectory(logDir)
                System.IO.File.AppendAllText(logDir & "\excel_perf.log", $"{System.DateTime.Now:HH:mm:ss.fff} [VB ] SET_CELL_VALUES_UD ud_convert={udConvertMs}ms ud_save_len={udSaveLoadLen} ipc_call={ipcCallMs}ms total={sw.ElapsedMilliseconds}ms{vbCrLf}")
            Catch
            End Try

            ' Same result code protocol as the literal variant.
            Dim strValue As String = If(retThread.Exists("resultCode"), retThread.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(strValue, result) Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", strValue))
            End If
            Dim resultMessage As String = If(retThread.Exists("message"), retThread.DataValue("message"), String.Empty)
            Dim resultEx As String = If(retThread.Exists("ex"), retThread.DataValue("ex"), String.Empty)
            resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")
            If 0 < result Then
                Throw New Exception(resultMessage)
            ElseIf 0 > result Then
                Throw New Exception(String.Format("{0}{1}{2}", resultMessage, vbCrLf, resultEx))
            End If

            ' The message names the user data key instead of listing the values.
            mMacroClass.OutputMessage(String.Format("セル値を設定しました。 Excelブック識別子: {0}  シート名: {1}  セル範囲: {2}  セル値ユーザーデータ名: {3}", bookKey, sheetName, range, udKey))

        Catch ex As Exception When ex.GetType IsNot GetType(AppException)
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function

End Class

' Excelファイルの空白行を検索する
Public Class MacroMethod_ExcelFindFirstEmptyRow
    Inherits BaseMacroMethodClass

    Private mMacroClass As ExcelMacroClass
    Public Sub New(aMacroClass As ExcelMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    ''' <summary>
    ''' Returns the row number reported by the Excel object as a string, which becomes the macro's
    ''' result.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim args As List(Of String) = New List(Of String)(aArg)
        ' Accepts four or five arguments with #Key and two or three without; the optional last one
        ' is the start row.
        If 0 < args.Count AndAlso args(0) = "#Key" Then
            If 4 > args.Count OrElse args.Count > 5 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は4～5個指定してください。", mMacroName))
            End If
        ElseIf 2 <= args.Count AndAlso args.Count <= 3 Then
            ' After padding both forms have four or five entries: sheet at 2, range at 3 and an
            ' optional start row at 4.
            args.InsertRange(0, New String() {"", ""})
        Else
            Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は2～3個指定してください。", mMacroName))
        End If
        Dim ret As String = String.Empty
        Dim result As Integer = 0

        Try
            Dim bookKey As String = If(args(0) = "#Key", args(1), mMacroClass.BookKey)
            Dim sheetName As String = args(2)
            Dim range As String = args(3)
            ' A count of 4 means the start row was omitted, so it defaults to 1. For example
            ' sheet1, A:A pads to four entries and searches from row 1, while sheet1, A:A, 10
            ' searches from row 10.
            Dim strStartRow As String = If(4 >= args.Count, 1.ToString, args(4))
            Dim startRow As Integer = 1
            ' Text that is not an integer, such as abc, is rejected here before the Excel object
            ' is called.
            If Not Integer.TryParse(strStartRow, startRow) Then
                Throw New Exception(String.Format("開始行は1以上の整数を指定してください。 {0}", strStartRow))
            End If
            Dim saveLoad As DataSaveLoadClass = New DataSaveLoadClass()
            Dim saveLoad2 As DataSaveLoadClass = New DataSaveLoadClass()
            ' Excelオブジェクトを取得する
            Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()

            Dim retThread As BelvoRo.Data.DataClass = New BelvoRo.Data.DataClass()
            retThread = excel.FindFirstEmptyRow(bookKey, sheetName, range, startRow)
            Dim strValue As String = If(retThread.Exists("resultCode"), retThread.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(strValue, result) Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", strValue))
            End If
            Dim resultMessage As String = If(retThread.Exists("message"), retThread.DataValue("message"), String.Empty)
            Dim resultEx As String = If(retThread.Exists("ex"), retThread.DataValue("ex"), String.Empty)
            resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")
            If 0 < result Then
                Throw New Exception(resultMessage)
            ElseIf 0 > result Then
                Throw New Exception(String.Format("{0}{1}{2}", resultMessage, vbCrLf, resultEx))
            End If
            ' emptyRowNo must be present as a plain value. A missing key, or a nested Thread under
            ' that name, is an error even when the result code was 0.
            If retThread.Exists("emptyRowNo") AndAlso retThread.DataType("emptyRowNo") = BelvoRo.Data.DataClass.eDataType.Data Then
                ret = retThread.DataValue("emptyRowNo")
            Else
                Throw New Exception("内部モジュールの結果データにセル値のキーが存在しません。")
            End If

            mMacroClass.OutputMessage(String.Format("空行を検索しました。 Excelブック識別子: {0}  シート名: {1}  セル範囲: {2}", bookKey, sheetName, range))

        Catch ex As Exception When ex.GetType IsNot GetType(AppException)
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        ' On success this always holds the emptyRowNo text, because every other path throws.
        Return ret
    End Function

End Class


' Excelのアクティブシートを変更する
Public Class MacroMethod_ExcelSetActiveSheet
    Inherits BaseMacroMethodClass

    Private mMacroClass As ExcelMacroClass
    Public Sub New(aMacroClass As ExcelMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    ''' <summary>
    ''' Activates a sheet in a book. It takes #Key, book key and sheet name, or the sheet name
    ''' alone.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim args As List(Of String) = New List(Of String)(aArg)
        If 0 < args.Count AndAlso args(0) = "#Key" Then
            If args.Count = 0 OrElse args.Count <> 3 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は3個指定してください。", mMacroName))
            End If
        ElseIf args.Count <> 0 AndAlso args.Count = 1 Then
            ' Padding puts the single sheet name at args(2), the same position as in the #Key
            ' form.
            args.InsertRange(0, New String() {"", ""})
        Else
            Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は1個指定してください。", mMacroName))
        End If
        Dim result As Integer = 0

        Try
            Dim bookKey As String = If(args(0) = "#Key", args(1), mMacroClass.BookKey)
            Dim sheetName As String = args(2)
            Dim saveLoad As DataSaveLoadClass = New DataSaveLoadClass()
            Dim saveLoad2 As DataSaveLoadClass = New DataSaveLoadClass()
            ' Excelオブジェクトを取得する
            Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()

            Dim retThread As BelvoRo.Data.DataClass = New BelvoRo.Data.DataClass()
            ' Only the result code and message are read from this reply; no value is returned to
            ' the macro.
            retThread = excel.SetActiveSheet(bookKey, sheetName)
            Dim strValue As String = If(retThread.Exists("resultCode"), retThread.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(strValue, result) Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", strValue))
            End If
            Dim resultMessage As String = If(retThread.Exists("message"), retThread.DataValue("message"), String.Empty)
            Dim resultEx As String = If(retThread.Exists("ex"), retThread.DataValue("ex"), String.Empty)
            resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")
            If 0 < result Then
                Throw New Exception(resultMessage)
            ElseIf 0 > result Then
                Throw New Exception(String.Format("{0}{1}{2}", resultMessage, vbCrLf, resultEx))
            End If

            mMacroClass.OutputMessage(String.Format("アクティブシートを変更しました。 Excelブック識別子: {0}  シート名: {1}", bookKey, sheetName))

        Catch ex As Exception When ex.GetType IsNot GetType(AppException)
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function

End Class


' Excelファイルにメモリ上のデータをCSVファイルとして書き出す
Public Class MacroMethod_ExcelSaveCsv
    Inherits BaseMacroMethodClass

    Private mMacroClass As ExcelMacroClass
    Public Sub New(aMacroClass As ExcelMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    ''' <summary>
    ''' Writes CSV output through WriteCsvFile. There is no #Key form: the Excel file path, sheet
    ''' name and CSV key are required, followed by an optional user data key, start position,
    ''' encoding and offset, all by position.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        If 3 > aArg.Count OrElse aArg.Count > 7 Then
            Throw New AppException(String.Format("{0}マクロの引数は3～7個指定してください。", mMacroName))
        End If
        Dim result As Integer = 0
        Try
            Dim excelFullPath As String = aArg(0)
            Dim sheetName As String = aArg(1)
            Dim csvKey As String = aArg(2)
            ' Omitted optional arguments become empty strings and are passed on unchanged;
            ' WriteCsvFile decides what they mean.
            Dim udKey As String = If(3 < aArg.Count, aArg(3), String.Empty)
            Dim startPosition As String = If(4 < aArg.Count, aArg(4), String.Empty)
            Dim encoding As String = If(5 < aArg.Count, aArg(5), String.Empty)
            Dim offSet As String = If(6 < aArg.Count, aArg(6), String.Empty)

            Dim saveLoad As DataSaveLoadClass = New DataSaveLoadClass()
            Dim saveLoad2 As DataSaveLoadClass = New DataSaveLoadClass()
            ' ユーザーデータをThreadデータに変換する
            Dim thread As BelvoRo.Data.DataClass = Nothing
            ' With no user data key the thread stays Nothing and WriteCsvFile gets no user data. A
            ' key that is given must name a Thread entry, or the macro fails.
            If Not String.IsNullOrWhiteSpace(udKey) Then
                Dim userData As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData
                If userData.Exists(udKey) AndAlso userData.DataType(udKey) = DataClass.eDataType.Thread Then
                    thread = New BelvoRo.Data.DataClass()
                    ' Same text round trip as the user-data cell class: all user data is
                    ' serialized and loaded into the other DataClass type, and only the subtree
                    ' under udKey is kept.
                    Dim save As String = saveLoad.GetSaveString(userData)
                    saveLoad2.LoadString(thread, save)
                    thread = thread.Thread(udKey)
                Else
                    Throw New Exception(String.Format("ユーザーデータに指定されたキーが存在しません。 {0}", udKey))
                End If
            End If
            ' Excelオブジェクトを取得する
            Dim excel As BelvoRo.Excel.[Object] = mMacroClass.AppMacro.DataManager.GetExcel()

            Dim retThread As BelvoRo.Data.DataClass = New BelvoRo.Data.DataClass()
            retThread = excel.WriteCsvFile(excelFullPath, sheetName, csvKey, thread, startPosition, encoding, offSet)
            Dim strValue As String = If(retThread.Exists("resultCode"), retThread.DataValue("resultCode"), String.Empty)
            If Not Integer.TryParse(strValue, result) Then
                Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", strValue))
            End If
            Dim resultMessage As String = If(retThread.Exists("message"), retThread.DataValue("message"), String.Empty)
            Dim resultEx As String = If(retThread.Exists("ex"), retThread.DataValue("ex"), String.Empty)
            resultMessage = resultMessage.Replace("csvファイル", "CSVファイル").Replace("フォルダー", "フォルダ")
            If 0 < result Then
                Throw New Exception(resultMessage)
            ElseIf 0 > result Then
                Throw New Exception(String.Format("{0}{1}{2}", resultMessage, vbCrLf, resultEx))
            End If

            Dim actualOutputCsvCount As Integer = 0
            ' The reply may list the CSV files actually written. Each child Thread with sheetName
            ' and csvFileName as plain values yields one message and is counted; children lacking
            ' either are skipped silently.
            If retThread.Exists("actualOutputCsvFileInfos") AndAlso retThread.DataType("actualOutputCsvFileInfos") = BelvoRo.Data.DataClass.eDataType.Thread Then
                Dim thr As BelvoRo.Data.DataClass = retThread.Thread("actualOutputCsvFileInfos")
                For Each csvKey2 As String In thr.Key
                    If thr.DataType(csvKey2) = BelvoRo.Data.DataClass.eDataType.Thread Then
                        Dim csvInfo As BelvoRo.Data.DataClass = thr.Thread(csvKey2)
                        If csvInfo.Exists("sheetName") AndAlso csvInfo.DataType("sheetName") = BelvoRo.Data.DataClass.eDataType.Data AndAlso _
                           csvInfo.Exists("csvFileName") AndAlso csvInfo.DataType("csvFileName") = BelvoRo.Data.DataClass.eDataType.Data Then
                            mMacroClass.OutputMessage(String.Format("CSVファイルを出力しました。 Excelファイル名: {0}  シート名: {1}  CSVファイル名: {2}", excelFullPath, csvInfo.DataValue("sheetName"), csvInfo.DataValue("csvFileName")))
                            actualOutputCsvCount += 1
                        End If
                    End If
                Next
            End If
            ' If nothing countable was reported, one message built from the requested sheet name
            ' and CSV key is written instead, so success always logs at least one message.
            If actualOutputCsvCount = 0 Then
                mMacroClass.OutputMessage(String.Format("CSVファイルを出力しました。 Excelファイル名: {0}  シート名: {1}  CSVファイル名: {2}", excelFullPath, sheetName, csvKey))
            End If
        Catch ex As AppException
            ' AppException passes through so its message is not wrapped twice; any other exception
            ' gets the macro name prefix.
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function
End Class
