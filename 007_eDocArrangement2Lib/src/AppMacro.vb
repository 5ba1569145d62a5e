' Macro commands that read files into the user-data store, count business days, convert dates to
' Japanese eras, strip control bytes from a file, pick the oldest matching file and collect regex
' captures. Each class inherits BaseMacroMethodClass, takes the shared AppMacroClass and its macro
' name in the constructor, and does its work in Method, which receives the macro's string
' arguments and returns a string result. Every Method first checks the argument count and reports
' bad input as an AppException that includes the macro name. Macros that produce structured output
' write it into a thread obtained from UserDataMacro.UserData.CreateThread under a caller-supplied
' key, and other macros can then read it from there.
Option Strict Off
Imports System.Text

''' <summary>
''' ファイル内容を行ごとに分割しデータクラスに格納するマクロ。
''' </summary>
Public Class MacroMethod_ReadFile
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Shared macro context; through it the classes reach the user-data store, the separated-value
    ''' reader and the message output.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As System.Collections.Generic.List(Of String)) As String
        ' Arguments in order: file name, data key, encoding name, open mode.
        If aArg.Count <> 4 Then
            Throw New AppException(String.Format("{0}マクロの引数は4個指定してください。", mMacroName))
        End If

        Dim FileName As String = aArg(0)
        Dim DataKey As String = aArg(1)
        ' Uppercasing makes the encoding and mode case-insensitive, so "utf-8" matches "UTF-8" and
        ' "all" matches "ALL"; "自動" has no case and is unaffected.
        Dim EncodeStr As String = aArg(2).ToUpper()
        Dim OpenMode As String = aArg(3).ToUpper()

        Try
            Dim ud = mMacroClass.UserDataMacro.UserData

            ' A missing file returns "False" before the data thread is created, so nothing is
            ' stored under DataKey in that case.
            If False = IO.File.Exists(FileName) Then
                Return "False"
            End If

            Dim Encode As Encoding = Nothing

            If EncodeStr = "SJIS" Then
                Encode = Encoding.GetEncoding("shift_jis")
            ElseIf EncodeStr = "UTF-8" Then
                Encode = Encoding.GetEncoding("utf-8")
            ElseIf EncodeStr = "UTF-16" Then
                Encode = Encoding.Unicode
            ElseIf EncodeStr = "UTF-16BE" Then
                Encode = Encoding.BigEndianUnicode
            ElseIf EncodeStr = "EUC" Then
                Encode = Encoding.GetEncoding("euc-jp")
            ElseIf EncodeStr = "JIS" Then
                Encode = Encoding.GetEncoding("iso-2022-jp")
            ElseIf EncodeStr = "自動" Then
                ' Auto mode asks Ude to detect the encoding from the file bytes and uses
                ' Encoding.Default when detection yields Nothing.
                Encode = BelvoRo.Text.Ude.DetectEncoding(FileName)
                If Encode Is Nothing Then
                    Encode = Encoding.Default
                End If
            Else
                '指定に誤りがあった場合はシフトｊISで開く。
                Encode = Encoding.GetEncoding("shift_jis")
            End If

            ' The thread is only created once the file is known to exist and the encoding is
            ' resolved.
            Dim dc As DataClass = mMacroClass.UserDataMacro.UserData.CreateThread(DataKey)

            Dim fsc As New FileStreamClass()
            fsc.Encoding = Encode

            ' "ALL" stores the whole content as one entry keyed "1"; any other mode stores one
            ' entry per line keyed by its 1-based line number, so a three-line file gives keys
            ' "1", "2", "3".
            If OpenMode = "ALL" Then
                fsc.ReadToEnd(FileName)
                dc.AddData(fsc.Data(0).ToString(), "1")
            Else
                fsc.Read(FileName)

                Dim LineNum As Integer = 0
                For Each LineData As String In fsc.Data
                    LineNum += 1
                    dc.AddData(LineData, LineNum.ToString())
                Next
            End If

            Return "True"
        Catch ex As Exception
            ' Every failure, AppException included, is rewrapped here so the message is prefixed
            ' with the macro name.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

    End Function

End Class

''' <summary>
''' フィールドの区切りが一定の文字列のファイルを読み込み、データクラスに格納するマクロ。
''' </summary>
Public Class MacroMethod_ReadCsvFile
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments: file name, data key, field separator, record head, record tail, field head, field
    ''' tail and an optional encoding. There is no Try block, so errors from ReadSvFileToDataClass
    ''' reach the caller unwrapped.
    ''' </summary>
    Public Overrides Function Method(aArg As System.Collections.Generic.List(Of String)) As String
        '7個の場合と8個の場合がある。
        If aArg.Count < 7 OrElse 8 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は7個または8個指定してください。", mMacroName))
        End If

        '引数を取り出し
        Dim FileName As String = aArg(0)
        Dim DataKey As String = aArg(1)
        Dim FieldSplitter As String = aArg(2)
        Dim RecordHead As String = aArg(3)
        Dim RecordTail As String = aArg(4)
        Dim FieldHead As String = aArg(5)
        Dim FieldTail As String = aArg(6)
        ' With only seven arguments an empty encoding string is passed on, leaving its
        ' interpretation to ReadSvFileToDataClass.
        Dim Encode As String
        If 8 <= aArg.Count Then
            Encode = aArg(7)
        Else
            Encode = ""
        End If

        'データクラス作成
        Dim dc As DataClass = mMacroClass.UserDataMacro.UserData.CreateThread(DataKey)

        ' All parsing is delegated; this macro only picks the target thread and always returns an
        ' empty string.
        mMacroClass.ReadSvFileToDataClass(dc, FileName, FieldSplitter, RecordHead, RecordTail, FieldHead, FieldTail, Encode)

        Return ""
    End Function

End Class

''' <summary>
''' Finds the business day a given distance from a base date, skipping weekdays listed in one
''' user-data thread and dates listed in another, and returns it as yyyy/MM/dd.
''' </summary>
Public Class MacroMethod_BusinessDate
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        '引数は4個必須
        If aArg.Count <> 4 Then
            Throw New AppException(String.Format("{0}マクロの引数は4個指定してください。", mMacroName))
        End If

        Try
            '引数を取り出し
            Dim dateString As String = aArg(0)
            Dim count As String = aArg(1)
            Dim dcHoliday As String = aArg(2)
            Dim dcSaturday As String = aArg(3)

            '引数の日付けが正しい形式かどうかをチェックし年月日を取得
            Dim oMt As System.Text.RegularExpressions.Match
            ' The compact eight-digit form is tried first, then a form separated by "/" or "-"
            ' with unpadded month and day, so both "yyyyMMdd" and "yyyy/M/d" are accepted.
            oMt = System.Text.RegularExpressions.Regex.Match(dateString, "^(\d{4})(\d{2})(\d{2})$")
            If oMt.Success = False Then
                oMt = System.Text.RegularExpressions.Regex.Match(dateString, "^(\d{1,4})[/-](\d{1,2})[/-](\d{1,2})$")
                If oMt.Success = False Then
                    Throw New AppException(String.Format("{0}マクロの引数の日付はyyyy/MM/ddやyyyy/M/dの形式で指定してください。 {1}", mMacroName, dateString))
                End If
            End If

            Dim y, m, d As Integer
            y = Integer.Parse(oMt.Groups(1).Value)
            m = Integer.Parse(oMt.Groups(2).Value)
            d = Integer.Parse(oMt.Groups(3).Value)

            '引数で指定された営業日が0の場合、開始日は基準日そのもの。
            '営業日が0より大きい場合、開始日を1進める。
            '営業日が0より小さい場合、開始日を1戻す。
            Dim startAdd, add As Integer
            ' Before/After keep startAdd at 0, which makes the loop stop at the first business day
            ' found, counting the base date itself.
            startAdd = 0
            add = 0

            Dim s As String
            s = count.ToLower()
            If s = "before" Then
                startAdd = 0
                add = -1
            ElseIf s = "after" Then
                startAdd = 0
                add = 1
            Else
                ' TryParse writes the number straight into startAdd; the sign picks the stepping
                ' direction, and "0" behaves like After because add becomes 1.
                If Integer.TryParse(count, startAdd) = False Then
                    Throw New AppException(String.Format("{0}マクロの引数の営業日は Before, After または数値で指定してください。 {1}", mMacroName, count))
                End If
                add = If(0 <= startAdd, 1, -1)
            End If

            '引数の祝祭日ユーザーデータや休日ユーザーデータがが存在するかをチェック
            If mMacroClass.UserDataMacro.UserData.Exists(dcHoliday) = False Then
                Throw New AppException(String.Format("{0}マクロの引数の祝祭日ユーザーデータ名が存在しません。 {1}", mMacroName, dcHoliday))
            End If
            If mMacroClass.UserDataMacro.UserData.Exists(dcSaturday) = False Then
                Throw New AppException(String.Format("{0}マクロの引数の休日ユーザーデータ名が存在しません。 {1}", mMacroName, dcSaturday))
            End If
            ' Both threads must already exist; only their keys are consulted below, never their
            ' values.
            Dim dcH As DataClass
            Dim dcS As DataClass
            dcH = mMacroClass.UserDataMacro.UserData.Thread(dcHoliday)
            dcS = mMacroClass.UserDataMacro.UserData.Thread(dcSaturday)

            '休日を表す文字と曜日の関連付け
            Dim keyToDayOfWeek As New System.Collections.Generic.Dictionary(Of String, System.DayOfWeek)() From {{"日", System.DayOfWeek.Sunday}, {"月", System.DayOfWeek.Monday}, {"火", System.DayOfWeek.Tuesday}, {"水", System.DayOfWeek.Wednesday}, {"木", System.DayOfWeek.Thursday}, {"金", System.DayOfWeek.Friday}, {"土", System.DayOfWeek.Saturday}}
            '休日ユーザーデータに存在する「日」「月」「火」「水」「木」「金」「土」の文字を曜日に変換
            Dim hash As New System.Collections.Generic.Dictionary(Of System.DayOfWeek, Boolean)()
            ' A weekday counts as a day off when the weekday thread has a key equal to its kanji,
            ' for example a key "土" marks every Saturday.
            For Each kv As KeyValuePair(Of String, System.DayOfWeek) In keyToDayOfWeek
                If dcS.Exists(kv.Key) Then
                    hash(kv.Value) = True
                End If
            Next

            ' An impossible date such as month 13 makes the DateTime constructor throw, which is
            ' wrapped by the general handler at the end.
            Dim dt As New DateTime(y, m, d)

            ' For a numeric offset the base date itself is never counted, because counting starts
            ' one day away in the chosen direction.
            If startAdd <> 0 Then
                dt = dt.AddDays(add)
            End If

            Dim businessCount As Integer = 0
            Do
                '曜日が休日ユーザーデータに存在せず、祝祭日ユーザーデータにも存在しなければ、それは営業日。
                If Not hash.ContainsKey(dt.DayOfWeek) AndAlso Not dcH.Exists(dt.ToString("yyyy/M/d")) Then
                    ' Holiday keys must be written as yyyy/M/d without zero padding to match.
                    ' businessCount moves by add, so it runs 1, 2, 3 forward or -1, -2, -3
                    ' backward and can equal a negative startAdd.
                    businessCount += add

                    ' Example with Saturday and Sunday off and count -2 from a Monday: the loop
                    ' starts on Sunday, skips Sunday and Saturday, counts Friday as -1 and
                    ' Thursday as -2, and stops on Thursday.
                    If startAdd = 0 OrElse startAdd = businessCount Then
                        Exit Do
                    End If
                End If

                dt = dt.AddDays(add)
            Loop

            ' The output is always zero-padded, whatever form the input date used.
            Return dt.ToString("yyyy/MM/dd")
        Catch ex As AppException
            ' AppExceptions already carry a message for the user and pass through unchanged;
            ' anything else is wrapped below.
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

Public Class MacroMethod_CalendarJp
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments: the date, the data key for the result and an optional path to the era definition
    ''' file.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        '引数は2個または3個必須
        If aArg.Count < 2 OrElse 3 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個または3個指定してください。", mMacroName))
        End If

        Try
            '引数を取り出し
            Dim dateString As String = aArg(0)
            Dim datakey As String = aArg(1)

            '引数の日付が正しい形式かどうかをチェックし年月日を取得
            Dim oMt As System.Text.RegularExpressions.Match
            oMt = System.Text.RegularExpressions.Regex.Match(dateString, "^(\d{4})(\d{2})(\d{2})$")
            If oMt.Success = False Then
                oMt = System.Text.RegularExpressions.Regex.Match(dateString, "^(\d{1,4})[/-](\d{1,2})[/-](\d{1,2})$")
                If oMt.Success = False Then
                    Throw New AppException(String.Format("{0}マクロの引数の年月日はyyyyMMddの形式で指定してください。 {1}", mMacroName, dateString))
                End If
            End If
            Dim y, m, d As Integer
            y = Integer.Parse(oMt.Groups(1).Value)
            m = Integer.Parse(oMt.Groups(2).Value)
            d = Integer.Parse(oMt.Groups(3).Value)

            ' Packing the date as one integer lets plain comparison order dates, because month and
            ' day are below 100; 1234/5/6 becomes 12340506.
            Dim ymd = y * 10000 + m * 100 + d

            '和暦定義ファイルを読み込む
            Dim dc1 As New DataClass()
            ' The default definition file is Wareki.ini in the application startup folder; a third
            ' argument replaces it.
            Dim fileName As String = System.Windows.Forms.Application.StartupPath + "\Wareki.ini"
            If 3 <= aArg.Count Then
                fileName = aArg(2)
            End If
            ' Each record read here becomes a child thread of dc1 whose fields are looked up below
            ' by the keys "1", "2" and "3": start date, era name and era symbol.
            mMacroClass.ReadSvFileToDataClass(dc1, fileName, "", "0", "1", "", "", "")

            Dim year As Integer = 0
            Dim month As Integer = 0
            Dim day As Integer = 0
            Dim eraName As String = ""
            Dim eraSymbol As String = ""

            '和暦のデータを探す。1行目から順に検索。年月日が「以上」なら採用。
            '最新の和暦を先頭に記述することにより、最新の元号を採用。
            For Each k As String In dc1.Key
                ' dc1.Key is walked in its stored order, so the order of rows in the definition
                ' file decides which era is tried first.
                Dim dc2 As DataClass = dc1.Thread(k)
                ' The record key k is reported as the row in the error message, so a malformed row
                ' can be found.
                If dc2.DataCount < 3 Then
                    Throw New AppException(String.Format("{0}マクロの和暦定義ファイルの項目数が不足しています。 {1} {2}行目 {3}", mMacroName, fileName, k, dc2.DataCount))
                End If

                ' 1.ToString() produces "1", the key under which the first field of the record is
                ' stored.
                Dim sYmd = dc2.DataValue(1.ToString())
                Dim sKengo = dc2.DataValue(2.ToString())
                Dim sKigou = dc2.DataValue(3.ToString())

                Dim oMt2 As System.Text.RegularExpressions.Match
                oMt2 = System.Text.RegularExpressions.Regex.Match(sYmd, "^(\d{4})(\d{2})(\d{2})$")
                If oMt2.Success = False Then
                    oMt2 = System.Text.RegularExpressions.Regex.Match(sYmd, "^(\d{1,4})[/-](\d{1,2})[/-](\d{1,2})$")
                    If oMt2.Success = False Then
                        Throw New AppException(String.Format("{0}マクロの和暦定義ファイルの年月日はyyyyMMddの形式で指定してください。 {1} {2}行目 {3}", mMacroName, fileName, k, sYmd))
                    End If
                End If

                Dim y2, m2, d2 As Integer
                y2 = Integer.Parse(oMt2.Groups(1).Value)
                m2 = Integer.Parse(oMt2.Groups(2).Value)
                d2 = Integer.Parse(oMt2.Groups(3).Value)

                Dim ymd2 = y2 * 10000 + m2 * 100 + d2

                ' A date equal to an era's start date already belongs to that era, because the
                ' comparison is "less than or equal".
                If ymd2 <= ymd Then
                    year = y2
                    month = m2
                    day = d2
                    eraName = sKengo
                    eraSymbol = sKigou
                    Exit For
                End If
            Next

            ' This fires when every row starts after the given date or the file has no records.
            If year = 0 OrElse month = 0 OrElse day = 0 Then
                Throw New AppException(String.Format("{0}マクロで対応する元号が見つかりませんでした。 {1}", mMacroName, dateString))
            End If

            '結果をデータクラスに記録
            Dim dcResult As DataClass = mMacroClass.UserDataMacro.UserData.CreateThread(datakey)
            ' The result thread gets five entries keyed 元号, 元号記号, 年, 月 and 日.
            dcResult.AddData(eraName, "元号")
            dcResult.AddData(eraSymbol, "元号記号")
            ' The era's starting year counts as year 1: with a start year Y0, a date in year Y0+2
            ' gives 3. Month and day are stored without padding.
            dcResult.AddData((y - year + 1).ToString(), "年")
            dcResult.AddData(m.ToString(), "月")
            dcResult.AddData(d.ToString(), "日")

            Return ""
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

Public Class MacroMethod_RemoveControlCharacter
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments: input file and output file. The output is a byte copy of the input with control
    ''' bytes removed, except tab, LF and CR.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        '引数は2個必須
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Try
            '引数を取り出し
            Dim inputFile As String = aArg(0)
            Dim outputFile As String = aArg(1)

            ' A missing input file is reported as an error rather than returning a status string.
            If IO.File.Exists(inputFile) = False Then
                Throw New AppException(String.Format("{0}マクロで指定された入力ファイル名は存在しません。 {1}", mMacroName, inputFile))
            End If

            ' GetDirectoryName is empty for a bare file name, so folder creation is skipped in
            ' that case.
            Dim DirName As String = IO.Path.GetDirectoryName(outputFile)
            If 0 < DirName.Length AndAlso IO.Directory.Exists(DirName) = False Then
                IO.Directory.CreateDirectory(DirName)
            End If
            ' An existing output file is deleted first because it is opened below with CreateNew,
            ' which fails if the file already exists.
            If IO.File.Exists(outputFile) = True Then
                IO.File.Delete(outputFile)
            End If

            '入出力のバッファサイズ
            Dim bufferSize As Integer = 4096
            ' In VB these arrays have bufferSize + 1 elements; only the first bufferSize are ever
            ' used.
            Dim inputBuffer(bufferSize) As Byte
            Dim outputBuffer(bufferSize) As Byte

            Dim fsIn As System.IO.FileStream
            fsIn = Nothing
            ' The lambda returns False only for an exception whose exact type is IOException,
            ' which Retry treats as a reason to try again; subclasses such as
            ' FileNotFoundException escape at once. If no attempt succeeds, fsIn stays Nothing.
            CommonLibClass.Retry(Function()
                                     Try
                                         fsIn = New IO.FileStream(inputFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                                     Catch ex As System.IO.IOException When ex.GetType() Is GetType(IO.IOException)
                                         Return False
                                     End Try
                                     Return True
                                 End Function)
            If fsIn Is Nothing Then
                Throw New AppException(String.Format("{0}マクロに指定されたファイルのオープンリトライに失敗しました。 {1}", mMacroName, inputFile))
            End If

            '入力
            Using fsIn

                ' The loop is driven by this initial length, counting down by each read, instead
                ' of by Read returning 0.
                Dim fileSize As Long = fsIn.Length

                Dim fsOut As System.IO.FileStream
                fsOut = Nothing
                ' The output is opened with the same retry scheme and without sharing, so no other
                ' process can open it while it is written.
                CommonLibClass.Retry(Function()
                                         Try
                                             fsOut = New IO.FileStream(outputFile, IO.FileMode.CreateNew, IO.FileAccess.Write, IO.FileShare.None)
                                         Catch ex As System.IO.IOException When ex.GetType() Is GetType(IO.IOException)
                                             Return False
                                         End Try
                                         Return True
                                     End Function)
                If fsOut Is Nothing Then
                    Throw New AppException(String.Format("{0}マクロに指定されたファイルのオープンリトライに失敗しました。 {1}", mMacroName, outputFile))
                End If

                '出力
                Using fsOut

                    Dim totalReadSize As Long = fileSize

                    '改行と横タブ以外の制御コードを除去する
                    Dim sJIS As Integer = 0
                    ' sJIS lives outside the read loop, so a lead byte at the end of one 4096-byte
                    ' chunk still protects the trail byte at the start of the next.
                    Dim outputIndex As Integer = 0
                    Do While 0 < totalReadSize
                        '読み込み
                        Dim readSize As Integer = fsIn.Read(inputBuffer, 0, bufferSize)

                        'バッファ分ループ
                        For inputIndex As Integer = 0 To readSize - 1
                            ' Each byte is decided alone; sJIS records whether the previous byte
                            ' was a Shift_JIS lead byte.
                            Dim cd As Byte = inputBuffer(inputIndex)
                            Dim valid As Boolean = False

                            'SJIS判定しながら制御コードを削除
                            If sJIS = 0 Then
                                ' AndAlso binds tighter than OrElse, so this reads as 0–31 or 127;
                                ' the test cd >= 0 is always true for a Byte.
                                If cd >= 0 AndAlso cd <= 31 OrElse cd = 127 Then
                                    '改行、横タブは出力
                                    If cd = 9 OrElse cd = 10 OrElse cd = 13 Then
                                        valid = True
                                    End If
                                Else
                                    valid = True
                                End If

                                ' Bytes 129–159 and 224–239 are treated as Shift_JIS lead bytes,
                                ' and the byte after one of them is kept without checking, even if
                                ' it falls in the control range.
                                If cd >= 129 AndAlso cd <= 159 OrElse cd >= 224 AndAlso cd <= 239 Then
                                    sJIS = 1
                                End If
                            Else
                                ' This branch handles the trail byte: it is always written and the
                                ' state goes back to single-byte mode.
                                valid = True
                                sJIS = 0
                            End If

                            If valid Then
                                ' outputIndex counts pending bytes across all reads, so the output
                                ' is written in full 4096-byte blocks whatever the input chunk
                                ' boundaries are.
                                outputBuffer(outputIndex) = cd
                                outputIndex = outputIndex + 1
                                '出力バッファサイズになったら書き込み
                                If outputIndex >= bufferSize Then
                                    fsOut.Write(outputBuffer, 0, bufferSize)
                                    outputIndex = 0
                                End If
                            End If
                        Next

                        ' Subtracting the actual readSize copes with a final partial chunk, such
                        ' as 10000 bytes read as 4096, 4096 and 1808.
                        totalReadSize = totalReadSize - readSize
                    Loop

                    '制御コードを除去した残りの書き込み
                    If 0 < outputIndex Then
                        ' Any partial block left after the last read is written here before the
                        ' stream is closed.
                        fsOut.Write(outputBuffer, 0, outputIndex)
                    End If
                End Using
            End Using

            ' A success message naming the output file is sent through the shared message output.
            mMacroClass.Msg.MessageOut(String.Format("制御コードを除去したファイルを出力しました。 {0}", outputFile), "正常", "")

            Return ""
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

Public Class MacroMethod_GetAnyFile
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments: a file name pattern and a folder. Returns the full path of the least recently
    ''' written matching file in that folder only, or an empty string when nothing matches.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        '引数は2個必須
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Try
            '引数を取り出し
            Dim pattern As String = aArg(0)
            Dim dir As String = aArg(1)

            ' A missing folder is an error, while an existing folder with no match simply returns
            ' an empty string.
            If System.IO.Directory.Exists(dir) = False Then
                Throw New AppException(String.Format("{0}マクロで指定されたフォルダは存在しません。 {1}", mMacroName, dir))
            End If

            Dim fileName As String = ""
            ' Starting from DateTime.MaxValue guarantees that the first file enumerated replaces
            ' the initial value.
            Dim dt As DateTime = DateTime.MaxValue
            ' The strict "<" keeps the file enumerated earlier when two files have the same write
            ' time.
            For Each f As String In System.IO.Directory.EnumerateFiles(dir, pattern, System.IO.SearchOption.TopDirectoryOnly)
                Dim dt2 = System.IO.File.GetLastWriteTime(f)
                If dt2 < dt Then
                    dt = dt2
                    fileName = f
                End If
            Next

            Return fileName
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

    End Function
End Class

Public Class MacroMethod_RegexMatch
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    'eDocArrangement.Macro.$RegexMatch("^(\d{8}).+$", $CurrentFile.FileName, "番号", "日付")

    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String
        '引数は4個以上必須
        If aArg.Count < 4 Then
            ' Arguments: pattern, input text, key prefix for group captures, key for whole matches
            ' and optional flags; extra arguments beyond five are accepted but ignored.
            Throw New AppException(String.Format("{0}マクロの引数は4個以上指定してください。", mMacroName))
        End If

        '引数を取り出し
        Dim pattern As String = aArg(0)
        Dim filename As String = aArg(1)
        Dim dataKey1 As String = aArg(2)
        Dim dataKey2 As String = aArg(3)
        Dim options As String = ""

        Dim regexOptions As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.None

        ' Flags are read only when exactly five arguments are given: "i" adds IgnoreCase, "m" adds
        ' Multiline and other letters are ignored.
        If aArg.Count = 5 Then
            options = aArg(4)
            '追加のオプション
            If options.IndexOf("i") >= 0 Then
                'Ignoreは大文字と小文字を区別しない
                regexOptions = regexOptions Or System.Text.RegularExpressions.RegexOptions.IgnoreCase
            End If
            If options.IndexOf("m") >= 0 Then
                'Multiline はマルチラインモード
                regexOptions = regexOptions Or System.Text.RegularExpressions.RegexOptions.Multiline

            End If
        End If

        ' The second argument is matched as text, not opened as a file. There is no Try block, so
        ' an invalid pattern's exception reaches the caller unwrapped.
        Dim matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(filename, pattern, regexOptions)

        ' count numbers the matches from 1 and becomes the suffix of the group-capture key.
        Dim count As Integer = 1

        ' For every match, its whole value is added with an empty key to the thread from
        ' CreateThread(dataKey2).
        For Each m As System.Text.RegularExpressions.Match In matches
            mMacroClass.UserDataMacro.UserData.CreateThread(dataKey2).AddData(m.Value, "")
            ' Group 0 (the whole match) is skipped; each numbered group goes to dataKey1 plus the
            ' match number. With the pattern "^(\d{8}).+$" and prefix "番号", the eight digits of
            ' the first match go to "番号1". A pattern without groups adds nothing here.
            For i As Integer = 1 To m.Groups.Count - 1
                mMacroClass.UserDataMacro.UserData.CreateThread(dataKey1 & count.ToString()).AddData(m.Groups(i).Value, "")
            Next
            count += 1
        Next

        Return ""
    End Function


End Class
