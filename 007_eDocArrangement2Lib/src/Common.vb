' Reads and writes delimited text records whose delimiter and enclosers may each be several
' characters long, and saves and restores the nodes of a Windows Forms TreeView through nested
' DataClass entries. SvCommon holds the shared logic: CreateSv joins fields into one escaped
' record for SvWriter.WriteLineSv and SvReader.GetRecordStringSv, and GetFieldSpecifiedColumn
' picks 1-based columns. SvReader extends StreamReader with a character-by-character parser that
' can join several physical lines into one record. It keeps the last record's raw text and fields
' for its getters and setters, while ReadEventSv and ReadAllSv drive it over the rest of the
' stream. TreeViewSaveLoadClass writes nodes into DataClass entries keyed by node Name and
' rebuilds nodes from them, holding back expansion until all nodes exist.
Option Explicit On

Imports System.Windows.Forms

''' <summary>
''' Separated-Value共通モジュール
''' </summary>
Public Class SvCommon
    ''' <summary>
    ''' デフォルトの区切り文字
    ''' </summary>
    Public Const TAB As String = ControlChars.Tab
    ''' <summary>
    ''' デフォルトの区切り文字
    ''' </summary>
    Public Const COMMA As String = ","
    ''' <summary>
    ''' デフォルトの囲み文字
    ''' </summary>
    Public Const DOUBLE_QUOTE As String = """"
    ''' <summary>
    ''' デフォルトの囲み文字
    ''' </summary>
    Public Const SINGLE_QUOTE As String = "'"
    ''' <summary>
    ''' フィールドデータからSVレコードを作成する
    ''' </summary>
    ''' <param name="field">フィールドデータ</param>
    ''' <param name="Delimiter">区切り文字。2文字以上も可</param>
    ''' <param name="Escape">囲み文字による囲み処理を行なうかどうか</param>
    ''' <param name="EncloserBegin">囲み文字の開始文字列。1文字や2文字等</param>
    ''' <param name="EncloserEnd">囲み文字の終了文字列。1文字や2文字等</param>
    ''' <param name="EncloseAll">すべてのフィールドを囲うのか</param>
    ''' <returns>SVレコード</returns>
    Public Shared Function CreateSv(ByVal field() As String, ByVal Delimiter As String, ByVal Escape As Boolean, ByVal EncloserBegin As String, ByVal EncloserEnd As String, ByVal EncloseAll As Boolean) As String
        ' Each field is appended with a delimiter after it, and the last delimiter is cut once
        ' after the loop. With comma and double quote and Escape on, the fields {a, b"c, d,e} give
        ' a,"b""c","d,e". With Escape off the fields are joined unchanged, and enclosers are added
        ' only when EncloseAll is set. An empty field array returns an empty string.
        Dim record As New System.Text.StringBuilder
        Dim countField As Integer = 0

        For Each fld As String In field
            Dim doEnclose As Boolean = EncloseAll
            If Escape Then
                ' An end encloser inside the field is doubled so the reader turns the pair back
                ' into one. This also forces enclosure, because the reader only undoes the
                ' doubling inside an enclosure; unenclosed, b""c would read back as written.
                If fld.IndexOf(EncloserEnd) > -1 Then
                    fld = fld.Replace(EncloserEnd, EncloserEnd + EncloserEnd)
                    doEnclose = True
                End If
                ' A field that holds the delimiter has to be enclosed, or the reader would split
                ' it there.
                If fld.IndexOf(Delimiter) > -1 Then
                    doEnclose = True
                End If
                ' Any CR or LF forces enclosure here, because the reader splits lines on either.
                ' The reader rejoins continued lines with the CR LF pair.
                If fld.IndexOf(ControlChars.Cr) > -1 OrElse fld.IndexOf(ControlChars.Lf) > -1 Then
                    doEnclose = True
                End If
            End If
            If doEnclose Then
                record.Append(EncloserBegin)
                record.Append(fld)
                record.Append(EncloserEnd)
            Else
                record.Append(fld)
            End If
            record.Append(Delimiter)
            countField = countField + 1
        Next
        ' The trailing delimiter is removed by its full length, so a multi-character delimiter
        ' such as || is cut whole. With no fields nothing was appended, and nothing is removed.
        If 0 < countField Then record.Remove(record.Length - Delimiter.Length, Delimiter.Length)

        Return record.ToString
    End Function
    ''' <summary>
    ''' フィールドデータを指定列のみに変換する
    ''' </summary>
    ''' <param name="field">フィールドデータ</param>
    ''' <param name="Column">指定する列番号</param>
    ''' <returns>指定列のフィールドデータ</returns>
    Public Shared Function GetFieldSpecifiedColumn(ByVal field() As String, ByVal Column As List(Of String)) As String()
        ' Each entry of Column is either a single 1-based column number or a range from-to with
        ' either end optional. Results follow the order of Column, so repeats and reordering are
        ' kept: for a five-field row, {"3", "-2", "4-"} gives fields 3, 1, 2, 4, 5.
        Dim reOne As New System.Text.RegularExpressions.Regex("^(?<single>\d+)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim reRange As New System.Text.RegularExpressions.Regex("^(?<from>\d*)-(?<to>\d*)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim result As New List(Of String)
        For Each c As Object In Column
            Dim m As System.Text.RegularExpressions.Match = reOne.Match(c)
            Dim intNum As Integer
            If m.Success Then
                ' A number too large for Integer fails TryParse, and that entry is skipped without
                ' error. A 0, or a number above field.Length, makes the array index throw.
                If Integer.TryParse(m.Groups("single").Value, intNum) Then
                    result.Add(field(intNum - 1))
                End If
            Else
                m = reRange.Match(c)
                If m.Success Then
                    Dim intFrom As Integer = 0
                    Dim intTo As Integer = 0
                    ' An empty or unparsable end becomes 0, which below means open-ended.
                    If Not (m.Groups("from").Value.Length > 0 And Integer.TryParse(m.Groups("from").Value, intFrom)) Then
                        intFrom = 0
                    End If
                    If Not (m.Groups("to").Value.Length > 0 And Integer.TryParse(m.Groups("to").Value, intTo)) Then
                        intTo = 0
                    End If
                    ' A bare "-" leaves both ends at 0 and adds nothing. A range whose from is
                    ' above its to, as in "5-2", runs the For loop zero times and also adds
                    ' nothing.
                    If intFrom > 0 Or intTo > 0 Then
                        If intFrom = 0 Then
                            intFrom = 1
                        End If
                        If intTo = 0 Then
                            intTo = field.Length
                        End If
                        For i As Integer = intFrom To intTo
                            result.Add(field(i - 1))
                        Next
                    End If
                Else
                    ' Any other form, such as "a" or "1,2", aborts the whole call instead of being
                    ' skipped.
                    Throw New Exception("列指定の構文が誤っています。数字単独の指定か、1-5のように範囲の指定をしてください。")
                End If
            End If
        Next
        Return result.ToArray
    End Function
End Class

''' <summary>
''' SV読込クラス
''' </summary>
Public Class SvReader
    Inherits System.IO.StreamReader
    ''' <summary>
    ''' 区切り文字。2文字以上も可
    ''' </summary>
    ''' <remarks>デフォルトは、カンマ</remarks>
    Private mDelimiter As String = SvCommon.COMMA
    ''' <summary>
    ''' 囲み文字による囲み処理を行なうかどうか
    ''' </summary>
    ''' <remarks>デフォルトは行なう</remarks>
    Private mEscape As Boolean = True
    ''' <summary>
    ''' 囲み文字の開始文字列。1文字や2文字等
    ''' </summary>
    ''' <remarks>デフォルトは、ダブルクォーテーション</remarks>
    Private mEncloserBegin As String = SvCommon.DOUBLE_QUOTE
    ''' <summary>
    ''' 囲み文字の終了文字列。1文字や2文字等
    ''' </summary>
    ''' <remarks>デフォルトは、ダブルクォーテーション</remarks>
    Private mEncloserEnd As String = SvCommon.DOUBLE_QUOTE
    ''' <summary>
    ''' 最後に読み込んだレコード
    ''' </summary>
    Private mRecord As String
    ''' <summary>
    ''' 最後に読み込んだフィールドデータ
    ''' </summary>
    Dim mField() As String
    ''' <summary>
    ''' 解析状態
    ''' </summary>
    Private Enum eStatusParseSv
        ''' <summary>
        ''' 通常
        ''' </summary>
        NORMAL = 0
        ''' <summary>
        ''' 文字列囲み中
        ''' </summary>
        STRING_ENCLOSER = 1
    End Enum
    ''' <summary>
    ''' Raised once per record by ReadEventSv through EventRecord. A derived class can override
    ''' EventRecord to act before raising the event, or instead of it.
    ''' </summary>
    Public Delegate Sub SvEventHandler(ByVal sender As Object, ByVal e As SvEventArgs)
    Public Event svEvent As SvEventHandler
    Protected Overridable Sub EventRecord(ByVal e As SvEventArgs)
        RaiseEvent svEvent(Me, e)
    End Sub
    ''' <summary>
    ''' All constructors only pass through to StreamReader. The settings keep their defaults of
    ''' comma, double quote and escaping on until the properties are set.
    ''' </summary>
    Public Sub New(ByVal stream As System.IO.Stream)
        MyBase.New(stream)
    End Sub
    Public Sub New(ByVal path As String)
        MyBase.New(path)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream, ByVal detectEncodingFromByteOrderMarks As Boolean)
        MyBase.New(stream, detectEncodingFromByteOrderMarks)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream, ByVal encoding As System.Text.Encoding)
        MyBase.New(stream, encoding)
    End Sub
    Public Sub New(ByVal path As String, ByVal detectEncodingFromByteOrderMarks As Boolean)
        MyBase.New(path, detectEncodingFromByteOrderMarks)
    End Sub
    Public Sub New(ByVal path As String, ByVal encoding As System.Text.Encoding)
        MyBase.New(path, encoding)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream, ByVal encoding As System.Text.Encoding, ByVal detectEncodingFromByteOrderMarks As Boolean)
        MyBase.New(stream, encoding, detectEncodingFromByteOrderMarks)
    End Sub
    Public Sub New(ByVal path As String, ByVal encoding As System.Text.Encoding, ByVal detectEncodingFromByteOrderMarks As Boolean)
        MyBase.New(path, encoding, detectEncodingFromByteOrderMarks)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream, ByVal encoding As System.Text.Encoding, ByVal detectEncodingFromByteOrderMarks As Boolean, ByVal bufferSize As Integer)
        MyBase.New(stream, encoding, detectEncodingFromByteOrderMarks, bufferSize)
    End Sub
    Public Sub New(ByVal path As String, ByVal encoding As System.Text.Encoding, ByVal detectEncodingFromByteOrderMarks As Boolean, ByVal bufferSize As Integer)
        MyBase.New(path, encoding, detectEncodingFromByteOrderMarks, bufferSize)
    End Sub

    Public Property Delimiter As String
        Get
            Return mDelimiter
        End Get
        Set(value As String)
            mDelimiter = value
        End Set
    End Property
    Public Property Escape As Boolean
        Get
            Return mEscape
        End Get
        Set(value As Boolean)
            mEscape = value
        End Set
    End Property
    ''' <summary>
    ''' Setting uses one string for both begin and end, but reading returns the two joined, so after
    ''' setting a double quote the getter returns two double quotes.
    ''' </summary>
    Public Property Encloser As String
        Get
            Return mEncloserBegin & mEncloserEnd
        End Get
        Set(value As String)
            mEncloserBegin = value
            mEncloserEnd = value
        End Set
    End Property
    Public Property EncloserBegin As String
        Get
            Return mEncloserBegin
        End Get
        Set(value As String)
            mEncloserBegin = value
        End Set
    End Property
    Public Property EncloserEnd As String
        Get
            Return mEncloserEnd
        End Get
        Set(value As String)
            mEncloserEnd = value
        End Set
    End Property
    ''' <summary>
    ''' Reads one record, returns its fields and keeps them in mField, with the raw text in mRecord.
    ''' With Escape on it reads physical lines until the record ends outside an enclosure; with
    ''' Escape off it reads exactly one line. At end of stream both modes return an empty array and
    ''' set mRecord to an empty string.
    ''' </summary>
    Public Function ReadLineSv() As String()
        If mEscape Then
            Dim resultField As New List(Of String)
            Dim statusParse As eStatusParseSv = eStatusParseSv.NORMAL
            Dim sbuf As New System.Text.StringBuilder
            ' A zero-length delimiter or encloser leaves its first character as the null char.
            ' Every match below also checks the length, so an empty delimiter never splits and an
            ' empty begin encloser never opens an enclosure.
            Dim lenDelimiter As Integer = mDelimiter.Length
            Dim firstDelimiter As Char = ControlChars.NullChar
            If 0 < lenDelimiter Then firstDelimiter = mDelimiter.Chars(0)
            Dim lenEncloserBegin As Integer = mEncloserBegin.Length
            Dim firstEncloserBegin As Char = ControlChars.NullChar
            If 0 < lenEncloserBegin Then firstEncloserBegin = mEncloserBegin.Chars(0)
            Dim lenEncloserEnd As Integer = mEncloserEnd.Length
            Dim firstEncloserEnd As Char = ControlChars.NullChar
            If 0 < lenEncloserEnd Then firstEncloserEnd = mEncloserEnd.Chars(0)
            Dim line As String
            Dim currentChar As Char
            Dim nextChar As Char
            Dim walkChar As Integer
            Dim i As Integer
            mRecord = ""
            i = 0
            ' Each pass handles one physical line; i counts the lines already joined into this
            ' record.
            Do While Peek() > -1
                ' The null char is a sentinel so the lookahead nextChar always has something to
                ' read. The walk keeps currentChar one position behind nextChar, so every real
                ' character is handled as currentChar and the sentinel never is.
                line = ReadLine() + ControlChars.NullChar
                If 0 < i Then
                    mRecord += ControlChars.CrLf
                End If
                ' mRecord takes the line without the sentinel, joined to the earlier lines of the
                ' same record by CR LF.
                mRecord += line.Substring(0, line.Length - 1)
                currentChar = line.Chars(0)
                If 0 < i Then
                    sbuf.Append(ControlChars.CrLf)
                End If
                For walkChar = 1 To line.Length - 1
                    nextChar = line.Chars(walkChar)
                    If statusParse = eStatusParseSv.NORMAL Then
                        ' A one-character begin encloser opens an enclosure only as the first
                        ' character of a field; elsewhere, as in a"b, it stays as text. After an
                        ' enclosure closes, text up to the next delimiter goes into the same
                        ' field, so "ab"cd reads as abcd.
                        If lenEncloserBegin = 1 AndAlso currentChar = firstEncloserBegin AndAlso sbuf.Length = 0 Then
                            statusParse = eStatusParseSv.STRING_ENCLOSER
                        ElseIf lenEncloserBegin > 1 AndAlso walkChar > lenEncloserBegin - 1 AndAlso line.Substring(walkChar - lenEncloserBegin, lenEncloserBegin) = mEncloserBegin AndAlso sbuf.Length = lenEncloserBegin - 1 Then
                            statusParse = eStatusParseSv.STRING_ENCLOSER
                            sbuf.Remove(sbuf.Length - (lenEncloserBegin - 1), lenEncloserBegin - 1)
                        ElseIf lenDelimiter = 1 AndAlso currentChar = firstDelimiter Then
                            resultField.Add(sbuf.ToString)
                            sbuf.Length = 0
                        ElseIf lenDelimiter > 1 AndAlso walkChar > lenDelimiter - 1 AndAlso line.Substring(walkChar - lenDelimiter, lenDelimiter) = mDelimiter Then
                            sbuf.Remove(sbuf.Length - (lenDelimiter - 1), lenDelimiter - 1)
                            resultField.Add(sbuf.ToString)
                            sbuf.Length = 0
                        Else
                            sbuf.Append(currentChar)
                        End If
                    Else
                        ' Inside an enclosure, a one-character end encloser followed by another is
                        ' a doubled literal: one copy is kept and the loop steps past the second.
                        ' Otherwise it closes the enclosure and is dropped, so with double quotes
                        ' "a""b" reads as a"b.
                        If lenEncloserEnd = 1 AndAlso currentChar = firstEncloserEnd Then
                            If nextChar = firstEncloserEnd Then
                                sbuf.Append(firstEncloserEnd)
                                walkChar += 1
                                nextChar = line.Chars(walkChar)
                            Else
                                statusParse = eStatusParseSv.NORMAL
                            End If
                        ElseIf lenEncloserEnd > 1 AndAlso walkChar > lenEncloserEnd - 1 AndAlso line.Substring(walkChar - lenEncloserEnd, lenEncloserEnd) = mEncloserEnd Then
                            sbuf.Remove(sbuf.Length - (lenEncloserEnd - 1), lenEncloserEnd - 1)
                            If line.Length > walkChar + lenEncloserEnd AndAlso line.Substring(walkChar, lenEncloserEnd) = mEncloserEnd Then
                                sbuf.Append(mEncloserEnd)
                                walkChar += lenEncloserEnd
                                nextChar = line.Chars(walkChar)
                            Else
                                statusParse = eStatusParseSv.NORMAL
                            End If
                        Else
                            sbuf.Append(currentChar)
                        End If
                    End If
                    currentChar = nextChar
                Next
                ' A line that ends outside an enclosure completes the record. A line ending inside
                ' one sends the loop on to the next line, which is how an enclosed field spans
                ' lines. An empty line never enters the walk loop and gives one empty field.
                If statusParse = eStatusParseSv.NORMAL Then
                    resultField.Add(sbuf.ToString)
                    sbuf.Length = 0
                    Exit Do
                End If
                i += 1
            Loop
            ' This adds a field only when the stream ended inside an enclosure. The unfinished
            ' field is kept if it holds any text; an empty one is dropped.
            If 0 < sbuf.Length Then resultField.Add(sbuf.ToString)
            mField = resultField.ToArray
        Else
            ' Without escaping, one line is one record and enclosers are ignored.
            If Peek() < 0 Then
                mRecord = ""
                mField = New String() {}
            Else
                mRecord = ReadLine()
                ' An empty delimiter keeps the whole line as one field. String.Split given only an
                ' empty separator would split on white space instead.
                If mDelimiter.Length = 0 Then
                    mField = {mRecord}
                Else
                    ' StringSplitOptions.None keeps empty fields, so a,,b gives three fields.
                    mField = mRecord.Split({mDelimiter}, StringSplitOptions.None)
                End If
            End If
        End If
        Return mField
    End Function
    ''' <summary>
    ''' Reads every remaining record, raising svEvent for each one with countRecord starting at 0,
    ''' and returns how many were read. One SvEventArgs object is reused for all records, so a
    ''' handler that keeps e must copy its values. Each field array, though, is a new array from
    ''' ReadLineSv.
    ''' </summary>
    Public Function ReadEventSv() As Integer
        Dim e As New SvEventArgs
        Dim i As Integer = 0
        Do While Peek() > -1
            e.field = ReadLineSv()
            e.countRecord = i
            EventRecord(e)
            i = i + 1
        Loop
        Return i
    End Function

    ''' <summary>
    ''' Collects the remaining records by subscribing to svEvent for the length of the read; any
    ''' other svEvent handlers still see each record. Keeping e.field is enough because each
    ''' record's array is distinct.
    ''' </summary>
    Public Function ReadAllSv() As String()()
        Dim vResultData As New List(Of String())
        Dim vHandler As SvEventHandler =
            Sub(sender As Object, e As SvEventArgs)
                vResultData.Add(e.field)
            End Sub
        AddHandler svEvent, vHandler
        ReadEventSv()
        RemoveHandler svEvent, vHandler
        Return vResultData.ToArray()
    End Function

    ''' <summary>
    ''' 最後に読み込んだレコードデータを返す
    ''' </summary>
    ''' <returns>最後に読み込んだレコードデータ</returns>
    Public Function GetRecord() As String
        ' The raw text of the last record, joined by CR LF when it spanned lines; SetItem does not
        ' change it.
        Return mRecord
    End Function
    ''' <summary>
    ''' 現在のフィールドデータを返す
    ''' </summary>
    ''' <returns>現在のフィールドデータ</returns>
    Public Function GetItem() As String()
        ' Returns the stored array itself, so changes to its elements show in later GetItem and
        ' GetRecordStringSv calls.
        Return mField
    End Function
    ''' <summary>
    ''' 現在のフィールドデータの、指定された位置のフィールドデータを返す
    ''' </summary>
    ''' <param name="i">フィールドデータの位置</param>
    ''' <returns>フィールドデータ</returns>
    Public Function GetItem(ByVal i As Integer) As String
        ' Positions are 1-based; 0, or a position past the last field, throws.
        Return mField(i - 1)
    End Function
    ''' <summary>
    ''' 現在のフィールドデータを書き換える
    ''' </summary>
    ''' <param name="field">書き換えて設定したいデータ</param>
    Public Sub SetItem(ByVal field() As String)
        mField = field
    End Sub
    ''' <summary>
    ''' 現在のフィールドデータの、指定された位置を書き換える
    ''' </summary>
    ''' <param name="i">書き換えたいフィールドの位置</param>
    ''' <param name="value">新しいデータの値</param>
    Public Sub SetItem(ByVal i As Integer, ByVal value As String)
        ' 1-based, like GetItem.
        mField(i - 1) = value
    End Sub
    ''' <summary>
    ''' 現在のフィールドデータを指定列のみ書き出す
    ''' </summary>
    ''' <param name="Column">指定する列番号</param>
    ''' <param name="Separator">区切り文字。2文字以上も可</param>
    ''' <param name="Escape">囲み文字による囲み処理を行なうかどうか</param>
    ''' <param name="EncloserBegin">囲み文字の開始文字列。1文字や2文字等</param>
    ''' <param name="EncloserEnd">囲み文字の終了文字列。1文字や2文字等</param>
    ''' <param name="EncloseAll">すべてのフィールドを囲うのか</param>
    ''' <returns>列を指定したSVレコード</returns>
    Public Function GetRecordStringSv(ByVal Column As List(Of String), ByVal Separator As String, ByVal Escape As Boolean, ByVal EncloserBegin As String, ByVal EncloserEnd As String, ByVal EncloseAll As Boolean) As String
        ' Works on the current fields, including any SetItem changes, and uses the delimiter and
        ' enclosers passed in, not the reader's own settings.
        Return SvCommon.CreateSv(SvCommon.GetFieldSpecifiedColumn(mField, Column), Separator, Escape, EncloserBegin, EncloserEnd, EncloseAll)
    End Function

End Class
''' <summary>
''' SV書込クラス
''' </summary>
Public Class SvWriter
    Inherits System.IO.StreamWriter

    ''' <summary>
    ''' 区切り文字。2文字以上も可
    ''' </summary>
    ''' <remarks>デフォルトは、カンマ</remarks>
    Private mDelimiter As String = SvCommon.COMMA
    ''' <summary>
    ''' 囲み文字による囲み処理を行なうかどうか
    ''' </summary>
    ''' <remarks>デフォルトは行なう</remarks>
    Private mEscape As Boolean = True
    ''' <summary>
    ''' 囲み文字の開始文字列。1文字や2文字等
    ''' </summary>
    ''' <remarks>デフォルトは、ダブルクォーテーション</remarks>
    Private mEncloserBegin As String = SvCommon.DOUBLE_QUOTE
    ''' <summary>
    ''' 囲み文字の終了文字列。1文字や2文字等
    ''' </summary>
    ''' <remarks>デフォルトは、ダブルクォーテーション</remarks>
    Private mEncloserEnd As String = SvCommon.DOUBLE_QUOTE
    ''' <summary>
    ''' すべてのフィールドを囲うのか
    ''' </summary>
    Private mEncloseAll As Boolean = False

    ''' <summary>
    ''' The constructors only pass through to StreamWriter. Settings default to comma, double quote,
    ''' escaping on and EncloseAll off.
    ''' </summary>
    Public Sub New(ByVal stream As System.IO.Stream)
        MyBase.New(stream)
    End Sub
    Public Sub New(ByVal path As String)
        MyBase.New(path)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream, ByVal encoding As System.Text.Encoding)
        MyBase.New(stream, encoding)
    End Sub
    Public Sub New(ByVal path As String, ByVal append As Boolean)
        MyBase.New(path, append)
    End Sub
    Public Sub New(ByVal stream As System.IO.Stream, ByVal encoding As System.Text.Encoding, ByVal bufferSize As Integer)
        MyBase.New(stream, encoding, bufferSize)
    End Sub
    Public Sub New(ByVal path As String, ByVal append As Boolean, ByVal encoding As System.Text.Encoding)
        MyBase.New(path, append, encoding)
    End Sub
    Public Sub New(ByVal path As String, ByVal append As Boolean, ByVal encoding As System.Text.Encoding, ByVal bufferSize As Integer)
        MyBase.New(path, append, encoding, bufferSize)
    End Sub

    Public Property Delimiter As String
        Get
            Return mDelimiter
        End Get
        Set(value As String)
            mDelimiter = value
        End Set
    End Property
    Public Property Escape As Boolean
        Get
            Return mEscape
        End Get
        Set(value As Boolean)
            mEscape = value
        End Set
    End Property
    ''' <summary>
    ''' Like SvReader.Encloser: setting fills both begin and end, and reading returns them joined.
    ''' </summary>
    Public Property Encloser As String
        Get
            Return mEncloserBegin & mEncloserEnd
        End Get
        Set(value As String)
            mEncloserBegin = value
            mEncloserEnd = value
        End Set
    End Property
    Public Property EncloserBegin As String
        Get
            Return mEncloserBegin
        End Get
        Set(value As String)
            mEncloserBegin = value
        End Set
    End Property
    Public Property EncloserEnd As String
        Get
            Return mEncloserEnd
        End Get
        Set(value As String)
            mEncloserEnd = value
        End Set
    End Property
    Public Property EncloseAll As Boolean
        Get
            Return mEncloseAll
        End Get
        Set(value As Boolean)
            mEncloseAll = value
        End Set
    End Property

    ''' <summary>
    ''' フィールドデータを書き込む
    ''' </summary>
    ''' <param name="field">フィールドデータ</param>
    Public Sub WriteLineSv(ByVal field() As String)
        ' Each call writes one record followed by the writer's line terminator. With escaping on,
        ' a field holding a line break is enclosed, so SvReader reads it back as one field.
        WriteLine(SvCommon.CreateSv(field, mDelimiter, mEscape, mEncloserBegin, mEncloserEnd, mEncloseAll))
    End Sub

End Class

''' <summary>
''' TreeView選択行Expand,保存読込クラス
''' </summary>
Public Class TreeViewSaveLoadClass
    ''' <summary>
    ''' Created on first read when unset. _Load, Load and LoadSelectedNode use mTreeData directly,
    ''' so TreeData must be set or read before them.
    ''' </summary>
    Public Property TreeData As DataClass
        Get
            If mTreeData Is Nothing Then mTreeData = New DataClass
            TreeData = mTreeData
        End Get
        Set(value As DataClass)
            mTreeData = value
        End Set
    End Property
    ''' <summary>
    ''' TreeView情報
    ''' </summary>
    Public WriteOnly Property TreeView As TreeView
        Set(value As TreeView)
            mTreeView = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the whole tree from TreeData, discarding the existing nodes, by handing LoadSub to
    ''' the data's Accept. Nodes saved as expanded are only collected while nodes are added, and are
    ''' expanded at the end inside the same BeginUpdate and EndUpdate pair.
    ''' </summary>
    Sub _Load()
        Dim mLoadS As DataClass.DelegateVisit = AddressOf LoadSub
        With mTreeView
            .Nodes.Clear()
            .BeginUpdate()
            mNodeExpand = New Collection
            .CollapseAll()
            mTreeData.Accept(mLoadS)
            For Each vItem As TreeNode In mNodeExpand
                vItem.Expand()
            Next
            .EndUpdate()
        End With
    End Sub
    ''' <summary>
    ''' TreeView内選択行復元
    ''' </summary>
    Sub LoadSelectedNode()
        ' Selects the node at the key path saved under SelectedNode. It falls back to the first
        ' root node when that path no longer resolves, including the empty path saved for an empty
        ' tree. With no saved entry, the selection is left as it is.
        Dim cNode As TreeNode
        If mTreeData.Exists("SelectedNode") Then
            cNode = GetNodeFromPath(mTreeData.DataValue("SelectedNode"))
            If cNode Is Nothing Then
                If mTreeView.Nodes.Count > 0 Then
                    mTreeView.SelectedNode = mTreeView.Nodes(0)
                End If
            Else
                mTreeView.SelectedNode = cNode
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only entries whose ThreadType is Node become tree nodes. At level 1 they are added at the
    ''' root; deeper, the parent is found by passing this entry's GetPath to GetNodeFromPath. The
    ''' parent must therefore already be in the tree, under a backslash-separated path of node keys.
    ''' </summary>
    Private Sub LoadSub(ByVal vObj As DataClass)
        Dim cNode As TreeNode
        Dim mLoadS As DataClass.DelegateVisit = AddressOf LoadSub
        With vObj
            For Each vKey As String In .Key
                If .DataType(vKey) = DataClass.eDataType.Thread AndAlso .Thread(vKey).DataValue("ThreadType") = "Node" Then
                    If vObj.LevelNo = 1 Then
                        cNode = mTreeView.Nodes.Add(vKey, .Thread(vKey).DataValue("Text"))
                        SetNodeProperty(cNode, .Thread(vKey))
                    Else
                        cNode = GetNodeFromPath(.GetPath()).Nodes.Add(vKey, .Thread(vKey).DataValue("Text"))
                        SetNodeProperty(cNode, .Thread(vKey))
                    End If
                    .Thread(vKey).Accept(mLoadS)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' TreeView情報復元
    ''' </summary>
    Sub Load(Optional ByVal vTreeNode As TreeNode = Nothing, Optional ByVal vCreateMode As eCreateMode = eCreateMode.Add)
        ' Adds nodes from TreeData without clearing the tree: at the root when vTreeNode is
        ' Nothing, otherwise as children of vTreeNode, or, in Insert mode, as siblings placed
        ' before it.
        mTreeView.BeginUpdate()
        mNodeExpand = New Collection
        LoadSub2(vTreeNode, mTreeData, vCreateMode)
        For Each vItem As TreeNode In mNodeExpand
            vItem.Expand()
        Next
        mTreeView.EndUpdate()
    End Sub
    ''' <summary>
    ''' Only the top level of a Load follows this mode; deeper levels always use Add.
    ''' </summary>
    Public Enum eCreateMode
        Add = 0
        Insert = 1
    End Enum
    Private Sub LoadSub2(ByVal vTreeNode As TreeNode, ByVal vData As DataClass, ByVal vCreateMode As eCreateMode)
        Dim cNode As TreeNode
        With vData
            For Each vKey As String In .Key
                If .DataType(vKey) = DataClass.eDataType.Thread AndAlso .Thread(vKey).Exists("ThreadType") AndAlso .Thread(vKey).DataValue("ThreadType") = "Node" Then
                    If vTreeNode Is Nothing Then
                        cNode = mTreeView.Nodes.Add(vKey, .Thread(vKey).DataValue("Text"))
                        SetNodeProperty(cNode, .Thread(vKey))
                    Else
                        If vCreateMode = eCreateMode.Add Then
                            cNode = vTreeNode.Nodes.Add(vKey, .Thread(vKey).DataValue("Text"))
                        Else
                            If vTreeNode.Parent Is Nothing Then
                                ' Each insert goes to vTreeNode's current Index, which grows by
                                ' one after every insert. Entries A and B loaded before a node at
                                ' index 2 end up at 2 and 3 in data order, and vTreeNode moves to
                                ' 4.
                                cNode = mTreeView.Nodes.Insert(vTreeNode.Index, vKey, .Thread(vKey).DataValue("Text"))
                            Else
                                cNode = vTreeNode.Parent.Nodes.Insert(vTreeNode.Index, vKey, .Thread(vKey).DataValue("Text"))
                            End If
                        End If
                        SetNodeProperty(cNode, .Thread(vKey))
                    End If
                    LoadSub2(cNode, .Thread(vKey), eCreateMode.Add)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Text is set by the caller when the node is added, and Tag comes back as the stored string,
    ''' not the original object. The "True" test matches the CStr form of a Boolean written by
    ''' SaveNode. mNodeExpand exists only once Load or _Load has created it.
    ''' </summary>
    Private Sub SetNodeProperty(ByVal vNode As TreeNode, ByVal vData As DataClass)
        With vData
            vNode.ImageKey = .DataValue("ImageKey")
            vNode.SelectedImageKey = .DataValue("SelectedImageKey")
            vNode.Tag = .DataValue("Tag")
            vNode.StateImageKey = .DataValue("StateImageKey")
            If .DataValue("IsExpanded") = "True" Then
                mNodeExpand.Add(vNode)
            End If
        End With
    End Sub
    ''' <summary>
    ''' 指定したパスのノードオブジェクトを取得
    ''' </summary>
    ''' <param name="vPath">検索するパス</param>
    ''' <returns>ノードオブジェクト</returns>
    Private Function GetNodeFromPath(ByVal vPath As String) As TreeNode
        ' Walks down from the root one path piece at a time, matching TreeNode.Name through the
        ' key lookup of each child collection, and skips empty pieces. It returns Nothing as soon
        ' as a piece has no match, and also when no piece is non-empty.
        Dim vSplit As New SplitClass
        Dim c As TreeNode = Nothing
        vSplit.SplitD(vPath, "\")
        With vSplit.Data
            For Each vKey As String In .Key
                If .DataValue(vKey).Length <> 0 Then
                    If c Is Nothing Then
                        c = mTreeView.Nodes.Item(.DataValue(vKey))
                    Else
                        c = c.Nodes.Item(.DataValue(vKey))
                    End If
                    If c Is Nothing Then Return Nothing
                End If
            Next
        End With
        Return c
    End Function
    ''' <summary>
    ''' キー情報を取得する
    ''' </summary>
    ''' <param name="vNode">キー情報を取得したいノードオブジェクト</param>
    ''' <returns>キー情報</returns>
    Function GetFullPathOfKey(ByVal vNode As TreeNode) As String
        ' Builds the path from Name values, not Text, with a backslash before each: a node b under
        ' root a gives \a\b, and Nothing gives an empty string. The SelectedNode entry and the
        ' expansion keys use this form.
        If vNode Is Nothing Then
            Return ""
        Else
            With vNode
                If .Parent Is Nothing Then
                    Return "\" & .Name
                Else
                    Return GetFullPathOfKey(.Parent) & "\" & .Name
                End If
            End With
        End If
    End Function
    ''' <summary>
    ''' TreeView情報保存
    ''' </summary>
    Sub Save(Optional ByVal vTreeNode As TreeNode = Nothing)
        ' With no node given, every root node and its descendants are written into TreeData. With
        ' a node, that node becomes a top-level entry whatever its depth in the tree, with its
        ' descendants under it. Existing TreeData content is not cleared first.
        Dim vTreeNodeCollection As TreeNodeCollection
        Dim vTreeData As DataClass
        If vTreeNode Is Nothing Then
            vTreeNodeCollection = mTreeView.Nodes
            vTreeData = TreeData
        Else
            vTreeNodeCollection = vTreeNode.Nodes
            vTreeData = SaveNode(vTreeNode, TreeData)
        End If
        For Each vNode As TreeNode In vTreeNodeCollection
            SaveSub(vNode, vTreeData)
        Next
        If Not mTreeView.SelectedNode Is Nothing Then
            ' mTreeData is set by now because the TreeData reads above create it when needed.
            mTreeData.AddData(GetFullPathOfKey(mTreeView.SelectedNode), "SelectedNode")
        ElseIf mTreeView.Nodes.Count = 0 Then
            mTreeData.AddData("", "SelectedNode")
        Else
            mTreeData.AddData(GetFullPathOfKey(mTreeView.Nodes(0)), "SelectedNode")
        End If
    End Sub
    ''' <summary>
    ''' 指定ノード自体は保存せず、その子ノードのTree情報を保存
    ''' </summary>
    Sub SaveWithOutTarget(ByVal vTreeNode As TreeNode)
        ' The target's children become top-level entries of TreeData, so a later Load places them
        ' at the root or under whatever node is passed.
        For Each vNode As TreeNode In vTreeNode.Nodes
            SaveSub(vNode, TreeData)
        Next
        If Not mTreeView.SelectedNode Is Nothing Then
            TreeData.AddData(GetFullPathOfKey(mTreeView.SelectedNode), "SelectedNode")
        ElseIf mTreeView.Nodes.Count = 0 Then
            TreeData.AddData("", "SelectedNode")
        Else
            TreeData.AddData(GetFullPathOfKey(mTreeView.Nodes(0)), "SelectedNode")
        End If
    End Sub
    ''' <summary>
    ''' ノードオブジェクトを保存情報に設定する
    ''' </summary>
    ''' <param name="vNode">設定対象ノードオブジェクト</param>
    ''' <param name="vTreeData">設定先保存情報コレクションオブジェクト</param>
    ''' <param name="NodeDirect">vTreeDataを直接ノードとする場合はTrue</param>
    ''' <returns>作成したノードのコレクションオブジェクト</returns>
    Function SaveNode(ByVal vNode As TreeNode, ByVal vTreeData As DataClass, Optional ByVal NodeDirect As Boolean = False) As DataClass
        ' Entries are keyed by node Name, so siblings with the same Name share one entry. An entry
        ' that already exists goes through MoveThread with position Count + 1 instead of being
        ' created again. With NodeDirect the values are written into vTreeData itself. IsExpanded
        ' is stored as True or False text.
        Dim vTreeDataNode As DataClass
        If NodeDirect Then
            vTreeDataNode = vTreeData
        ElseIf vTreeData.Exists(vNode.Name) Then
            vTreeDataNode = vTreeData.MoveThread(vNode.Name, vTreeData.Count + 1)
        Else
            vTreeDataNode = vTreeData.CreateThread(vNode.Name)
        End If
        With vTreeDataNode
            .AddData("Node", "ThreadType")
            .AddData(vNode.Text, "Text")
            .AddData(vNode.ImageKey, "ImageKey")
            .AddData(vNode.SelectedImageKey, "SelectedImageKey")
            .AddData(vNode.StateImageKey, "StateImageKey")
            .AddData(CStr(vNode.IsExpanded), "IsExpanded")
            ' A Tag of Nothing writes no "Tag" entry. Any other Tag is stored in its CStr
            ' form, or its ToString form when CStr cannot convert it.
            If Not vNode.Tag Is Nothing Then .AddData(If(TypeOf vNode.Tag Is IConvertible OrElse TypeOf vNode.Tag Is Char(), CStr(vNode.Tag), vNode.Tag.ToString()), "Tag")
        End With
        Return vTreeDataNode
    End Function
    Private Sub SaveSub(ByVal vNode As TreeNode, ByVal vTreeData As DataClass)
        ' Each node's entry is made before its children are written inside it.
        Dim vTreeDataNode As DataClass = SaveNode(vNode, vTreeData)
        For Each vNodeChild As TreeNode In vNode.Nodes
            SaveSub(vNodeChild, vTreeDataNode)
        Next
    End Sub
    ''' <summary>
    ''' TreeView Expand情報保存
    ''' </summary>
    ''' <param name="vNodes">保存対象のノードコレクション</param>
    Sub SaveTreeViewExpanded(Optional ByVal vNodes As TreeNodeCollection = Nothing)
        ' Records True or False for each node into mExpanded, keyed by its full key path; this
        ' store is separate from TreeData and is read back by LoadTreeViewExpanded. With vNodes
        ' given, only those nodes and their descendants are recorded, but their keys are still
        ' full paths from the root.
        Dim vTargetNodes As TreeNodeCollection

        If Not mTreeView Is Nothing Then
            mTreeView.PathSeparator = "\"
        End If
        If vNodes Is Nothing Then
            vTargetNodes = mTreeView.Nodes
        Else
            vTargetNodes = vNodes
        End If
        For Each vNode As TreeNode In GetAllNodes(vTargetNodes)
            mExpanded.AddData(CStr(vNode.IsExpanded), GetFullPathOfKey(vNode))
        Next
    End Sub
    Sub LoadTreeViewExpanded()
        ' A path that no longer matches a node makes GetNodeFromPath return Nothing. The error
        ' from calling Expand or Collapse on it is skipped, and the loop goes on with the next
        ' key.
        On Error Resume Next
        With mExpanded
            For Each vKey As String In .Key
                If .DataValue(vKey) = "True" Then
                    GetNodeFromPath(vKey).Expand()
                Else
                    GetNodeFromPath(vKey).Collapse()
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' 全ノードを配列で返す
    ''' </summary>
    Private Function GetAllNodes(ByVal vNodes As TreeNodeCollection) As ArrayList
        ' Returns the nodes with each parent before its children. GetNodeCount(False) counts only
        ' direct children, and the recursion reaches the deeper levels.
        Dim mReturn As New ArrayList
        For Each vNode As TreeNode In vNodes
            mReturn.Add(vNode)
            If vNode.GetNodeCount(False) > 0 Then
                mReturn.AddRange(GetAllNodes(vNode.Nodes))
            End If
        Next
        Return mReturn
    End Function
    ''' <summary>
    ''' mTreeData is not created here; the TreeData property creates it on first read.
    ''' </summary>
    Public Sub New(ByVal vTreeView As TreeView)
        mTreeView = vTreeView
        mExpanded = New DataClass
    End Sub
    Private mTreeData As DataClass
    Private mTreeView As TreeView
    Private mExpanded As DataClass
    ''' <summary>
    ''' Rebuilt by each Load and _Load call and filled by SetNodeProperty with the nodes to expand
    ''' once building ends.
    ''' </summary>
    Private mNodeExpand As Collection
End Class
