' Reads and writes text files in two modes. In the buffered mode, Read, ReadToEnd or ReadCsv
' append file contents to the shared Data list, and Write or WriteToEnd write that list to a file.
' In the streaming mode, the constructor that takes a file name opens a writer kept in
' mWriterHandle; WriteNow and WriteLineNow use it until CloseWriterHandle or Dispose. Both modes
' use the instance's encoding, which is Shift_JIS unless set otherwise. When a newline string has
' been given, both modes can convert CR, LF and CRLF in outgoing text to that one style.
' GetEncodeingFromFile, GetEncodeingFromByteArray and GetNewLineType guess a file's encoding and a
' string's line-ending style, and their results fit the Encoding and NewLine properties.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' ファイルをストリームで読み書きするクラス
''' </summary>
Public Class FileStreamClass
    Implements IDisposable

    ''' <summary>
    ''' エンコーディング
    ''' </summary>
    Private mEncoding As System.Text.Encoding

    ''' <summary>
    ''' ファイル名
    ''' </summary>
    Private mFileName As String

    ''' <summary>
    ''' 書き込みのストリームハンドル
    ''' </summary>
    Private mWriterHandle As StreamWriter

    ''' <summary>
    ''' 読み込んだデータ
    ''' </summary>
    Private mData As ArrayList

    ''' <summary>
    ''' 読み込んだデータ
    ''' </summary>
    Public Property Data As ArrayList
        Get
            ' The list is created on first access, so callers can add lines without assigning one;
            ' the read methods also create it if it is missing.
            If mData Is Nothing Then
                mData = New ArrayList
            End If
            Return mData
        End Get
        Set(ByVal vData As ArrayList)
            ' The old list is cleared before it is replaced, so a list a caller got earlier
            ' from this property is emptied too; assigning Data its own value keeps it.
            If mData IsNot Nothing AndAlso mData IsNot vData Then
                mData.Clear()
            End If
            mData = vData
        End Set
    End Property

    ''' <summary>
    ''' エンコーディング
    ''' </summary>
    Public Property Encoding() As System.Text.Encoding
        Get
            Return mEncoding
        End Get
        Set(ByVal vEncoa As System.Text.Encoding)
            ' A Nothing value is ignored, so mEncoding keeps the constructor's value and is never
            ' left Nothing.
            If vEncoa IsNot Nothing Then
                mEncoding = vEncoa
            End If
        End Set
    End Property

    ''' <summary>
    ''' 改行コード
    ''' </summary>
    Private mNewLine As String = ""

    ''' <summary>
    ''' BOM
    ''' </summary>
    Private mBom As Boolean

    ''' <summary>
    ''' 改行コード
    ''' </summary>
    Public WriteOnly Property NewLine() As String
        Set(ByVal vNewLine As String)
            ' Nothing is ignored. An empty string, the default, turns off line-ending conversion.
            ' Only vbCr, vbLf and vbCrLf trigger conversion; any other non-empty value is used
            ' only as the terminator in Write.
            If vNewLine IsNot Nothing Then
                mNewLine = vNewLine
            End If
        End Set
    End Property

    ''' <summary>
    ''' データを読み込む
    ''' </summary>
    Public Sub Read(vFileName As String)

        ' Lines are appended to whatever Data already holds, so two reads in a row give both
        ' files' lines in one list; assign a new list to Data first to start fresh.
        If mData Is Nothing Then
            mData = New ArrayList
        End If

        ' FileShare.Read lets other readers open the file meanwhile. ReadLine strips the CR, LF or
        ' CRLF terminator, so each element is the bare line text.
        Using Fs As New FileStream(vFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using Sr As StreamReader = New StreamReader(Fs, mEncoding)
                While True

                    Dim Lin As String

                    Lin = Sr.ReadLine

                    ' Exit Sub leaves from inside both Using blocks, which still dispose the
                    ' reader and the stream.
                    If Lin Is Nothing Then
                        Exit Sub
                    End If

                    mData.Add(Lin)

                End While
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' ファイルを読み込む
    ''' </summary>
    Public Sub ReadToEnd(vFileName As String)

        ' ReadToEnd adds the whole file as a single element with its line breaks intact, which
        ' WriteToEnd writes back without adding separators.
        If mData Is Nothing Then
            mData = New ArrayList
        End If

        Dim Fs As New FileStream(vFileName, FileMode.Open, FileAccess.Read, FileShare.Read)

        Using Sr As StreamReader = New StreamReader(Fs, mEncoding)

            Try
                Dim Lin As String

                Lin = Sr.ReadToEnd

                ' StreamReader.ReadToEnd returns an empty string at end of stream, so an empty
                ' file still adds one empty element.
                If Lin IsNot Nothing Then
                    mData.Add(Lin)
                End If

            Finally
                If Sr IsNot Nothing Then
                    Sr.Close()
                End If
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' CSVファイルを読み込む
    ''' </summary>
    Public Sub ReadCsv(vFileName As String)

        If mData Is Nothing Then
            mData = New ArrayList
        End If

        ' TextFieldParser keeps a quoted field that contains commas as one field. Each record is
        ' added to Data as a String() array rather than as a String.
        Dim tfp As New Microsoft.VisualBasic.FileIO.TextFieldParser(vFileName, mEncoding)
        tfp.Delimiters = New String() {","}
        ' With trimming off, spaces around field values are kept as read.
        tfp.TrimWhiteSpace = False

        Try
            While Not tfp.EndOfData
                Dim fields() As String = tfp.ReadFields
                mData.Add(fields)
            End While
        Finally
            tfp.Close()
        End Try

    End Sub

    ''' <summary>
    ''' ファイルを書き込む
    ''' </summary>
    ''' <param name="vFileName">ファイル名</param>
    ''' <param name="vAppend">追記フラグ</param>
    Public Sub Write(vFileName As String, Optional vAppend As Boolean = False)

        ' If mData is Nothing, no file is created or touched. An empty list still creates the
        ' file, or truncates it when vAppend is False.
        If mData IsNot Nothing Then
            Using Sw As StreamWriter = New StreamWriter(vFileName, vAppend, mEncoding)
                Try

                    ' Each element becomes one line. WriteLine adds mNewLine, or the writer's
                    ' default when it is empty, after every element including the last. Each
                    ' element is converted to String.
                    If mNewLine <> "" Then
                        Sw.NewLine = mNewLine
                    End If

                    For Each Lin As String In mData
                        Sw.WriteLine(Lin)
                    Next

                Finally
                    If Sw IsNot Nothing Then
                        Sw.Close()
                    End If
                End Try
            End Using
        End If

    End Sub

    ''' <summary>
    ''' ファイルを書き込む
    ''' </summary>
    ''' <param name="vFileName">ファイル名</param>
    ''' <param name="vAppend">追記フラグ</param>
    Public Sub WriteToEnd(vFileName As String, Optional vAppend As Boolean = False)

        ' Unlike Write, elements are written back to back with no separator. Line breaks come only
        ' from the text inside each element, such as a whole file read by ReadToEnd.
        If mData IsNot Nothing Then
            Using Sw As StreamWriter = New StreamWriter(vFileName, vAppend, mEncoding)
                Try

                    If mNewLine <> "" Then
                        Sw.NewLine = mNewLine
                    End If

                    For Each Lin As String In mData

                        If mNewLine <> "" Then

                            ' Each branch rewrites every CR, LF and CRLF in the element to the
                            ' chosen style. CRLF pairs are collapsed first so that one pair never
                            ' becomes two breaks.
                            If mNewLine = vbCr Then

                                Dim t As String

                                t = Regex.Replace(Lin, "\r\n", vbCr)
                                Sw.Write(Regex.Replace(t, "\n", vbCr))

                            ElseIf mNewLine = vbLf Then

                                Dim t As String

                                t = Regex.Replace(Lin, "\r\n", vbLf)
                                Sw.Write(Regex.Replace(t, "\r", vbLf))

                            ElseIf mNewLine = vbCrLf Then

                                Dim t As String

                                ' CRLF output is reached through CR. For "a\nb\r\nc", the first
                                ' step gives "a\nb\rc", the second gives "a\rb\rc", and the last
                                ' gives "a\r\nb\r\nc". Expanding LF directly would turn existing
                                ' CRLF pairs into CR CR LF.
                                t = Regex.Replace(Lin, "\r\n", vbCr)
                                t = Regex.Replace(t, "\n", vbCr)

                                Sw.Write(Regex.Replace(t, "\r", vbCrLf))

                            Else
                                ' Any other non-empty mNewLine leaves the text unchanged.
                                Sw.Write(Lin)
                            End If

                        Else
                            Sw.Write(Lin)
                        End If

                    Next

                Finally
                    If Sw IsNot Nothing Then
                        Sw.Close()
                    End If
                End Try
            End Using
        End If

    End Sub

    ''' <summary>
    ''' コンストラクター
    ''' </summary>
    Public Sub New()

        ' Shift_JIS stays the encoding until Encoding is set. This constructor opens no writer, so
        ' WriteNow and WriteLineNow need the file-name constructor.
        mEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vFileName">ファイル名</param>
    ''' <param name="vAppend">追記フラグ</param>
    ''' <param name="vEncoding">エンコーディング</param>
    Public Sub New(vFileName As String, Optional vAppend As Boolean = False, Optional vEncoding As System.Text.Encoding = Nothing, Optional vNewLine As String = "")

        Dim cnt As Integer
        Dim msg As String = ""

        ' Without an encoding, the same Shift_JIS default as the parameterless constructor
        ' applies.
        If vEncoding Is Nothing Then
            mEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Else
            mEncoding = vEncoding
        End If

        mNewLine = vNewLine
        mFileName = vFileName

        ' Opening is tried up to 50 times, with a 100 ms wait after each failure, about five
        ' seconds in all. A file held briefly elsewhere can therefore still be opened.
        For cnt = 1 To 50
            Try
                mWriterHandle = New StreamWriter(vFileName, vAppend, mEncoding)

                If mNewLine <> "" Then
                    ' The terminator is fixed here. Setting NewLine later changes the conversion
                    ' in WriteNow and WriteLineNow, but not the terminator WriteLineNow appends.
                    mWriterHandle.NewLine = mNewLine
                End If

                Exit For
            Catch ex As Exception
                msg = ex.Message()
                System.Threading.Tasks.Task.Delay(100).Wait()
            End Try
        Next

        ' Exit For leaves cnt at the successful attempt, 1 to 50. Only when all 50 attempts fail
        ' does the loop run out with cnt = 51. msg then holds the last failure's message.
        If cnt = 51 Then
            Throw New Exception("ファイルのオープンに失敗しました。File=" & mFileName & " " & msg)
        End If

    End Sub

    ''' <summary>
    ''' ファイルを書き込む
    ''' </summary>
    ''' <param name="vString">書込みデータ</param>
    Public Sub WriteNow(vString As String)
        Try

            ' This is the same conversion as WriteToEnd, applied to one string. No terminator is
            ' added, so text can be written in pieces or with its breaks already inside.
            If mNewLine <> "" Then

                If mNewLine = vbCr Then

                    Dim t As String

                    t = Regex.Replace(vString, "\r\n", vbCr)
                    mWriterHandle.Write(Regex.Replace(t, "\n", vbCr))

                ElseIf mNewLine = vbLf Then

                    Dim t As String

                    t = Regex.Replace(vString, "\r\n", vbLf)
                    mWriterHandle.Write(Regex.Replace(t, "\r", vbLf))

                ElseIf mNewLine = vbCrLf Then

                    Dim t As String

                    t = Regex.Replace(vString, "\r\n", vbCr)
                    t = Regex.Replace(t, "\n", vbCr)

                    mWriterHandle.Write(Regex.Replace(t, "\r", vbCrLf))

                Else
                    mWriterHandle.Write(vString)
                End If

            Else

                mWriterHandle.Write(vString)

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ファイルを書き込む
    ''' </summary>
    ''' <param name="vString">書込みデータ</param>
    Public Sub WriteLineNow(vString As String)
        Try

            ' Conversion is done as in WriteNow, then WriteLine appends the writer's terminator.
            ' For example, with vbLf given to the constructor, "x\r\ny" is written as x, LF, y,
            ' LF.
            If mNewLine <> "" Then

                If mNewLine = vbCr Then

                    Dim t As String

                    t = Regex.Replace(vString, "\r\n", vbCr)
                    mWriterHandle.WriteLine(Regex.Replace(t, "\n", vbCr))

                ElseIf mNewLine = vbLf Then

                    Dim t As String

                    t = Regex.Replace(vString, "\r\n", vbLf)
                    mWriterHandle.WriteLine(Regex.Replace(t, "\r", vbLf))

                ElseIf mNewLine = vbCrLf Then

                    Dim t As String

                    t = Regex.Replace(vString, "\r\n", vbCr)
                    t = Regex.Replace(t, "\n", vbCr)

                    mWriterHandle.WriteLine(Regex.Replace(t, "\r", vbCrLf))

                Else
                    mWriterHandle.WriteLine(vString)
                End If

            Else

                mWriterHandle.WriteLine(vString)

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ストリームをクローズする
    ''' </summary>
    Public Sub CloseWriterHandle()
        ' The writer is not reopened, so WriteNow and WriteLineNow cannot be used on this instance
        ' afterwards.
        If mWriterHandle IsNot Nothing Then
            mWriterHandle.Close()
            mWriterHandle.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' 改行コードの種類を返す
    ''' </summary>
    ''' <param name="vString">取得する文字列</param>
    ''' <returns>改行コード</returns>
    Public Function GetNewLineType(vString As String) As String
        ' CRLF is tested first because text containing a CRLF pair would also match the CR and LF
        ' tests. For "a\rb\nc" there is no pair, so vbCr is returned. Text with no break gives
        ' vbCrLf.
        If Regex.Match(vString, "\r\n").Success = True Then
            Return vbCrLf
        ElseIf Regex.Match(vString, "\r").Success = True Then
            Return vbCr
        ElseIf Regex.Match(vString, "\n").Success = True Then
            Return vbLf
        End If

        Return vbCrLf
    End Function

    ''' <summary>
    ''' ファイルのエンコードを取得する
    ''' </summary>
    ''' <param name="vFileName">ファイル名</param>
    ''' <returns>エンコーディング</returns>
    Public Function GetEncodeingFromFile(vFileName As String) As System.Text.Encoding

        Dim fs As New FileStream(vFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        ' The whole file is loaded into memory. For an empty file the upper bound is -1, which
        ' gives an empty array; GetEncodeingFromByteArray returns Nothing for it.
        Dim byts(CInt(fs.Length - 1)) As Byte

        fs.Read(byts, 0, byts.Length)
        fs.Close()

        Return GetEncodeingFromByteArray(byts)

    End Function

    ''' <summary>
    ''' ファイルのエンコードを取得する
    ''' </summary>
    ''' <param name="byts">取得する文字列</param>
    ''' <returns>エンコーディング</returns>
    Public Shadows Function GetEncodeingFromByteArray(byts As Byte()) As System.Text.Encoding

        ' Checks run in order and return early: control bytes, then escape sequences, then
        ' byte-pattern scores for Shift_JIS, EUC and UTF-8, where the highest score wins. Nothing
        ' means binary or undecided.
        Dim size As Integer = byts.Length
        Dim countCr, countLf As Integer
        Dim b1, b2 As Byte
        Dim i As Integer
        Dim cJis, cSjis, cUtf8 As Integer
        Dim bom As Boolean

        '制御コードチェック
        For i = 0 To size - 1
            ' countCr counts control-range bytes, and any one means the data is not plain
            ' single-byte text. countLf counts zero bytes that are neither first nor last and
            ' follow a byte of 0x7F or less, as ASCII looks in UTF-16 little-endian. For 41 00 42
            ' 00, the zero at index 1 counts and Unicode is returned.
            If byts(i) <= &H6 OrElse byts(i) = &H7F OrElse byts(i) = &HFF Then
                countCr += 1
                If size - 1 > i AndAlso byts(i) = 0 AndAlso i > 0 Then
                    If byts(i - 1) <= &H7F Then
                        countLf += 1
                    End If
                End If
            End If
        Next

        'バイナリファイルかどうか判定
        If countCr > 0 Then
            ' Control bytes without that zero pattern are treated as binary and reported as
            ' Nothing.
            If countLf > 0 Then
                Return System.Text.Encoding.Unicode
            End If
            Return Nothing
        End If

        'JIS判定
        '0x1b 0x28 0x42 で構成されるエスケープシーケンスが存在すればJIS
        '0x1b 0x24 0x40 または 0x1b 0x24 0x42 で構成されるエスケープシーケンスが存在すればJIS
        For i = 0 To size - 2
            b1 = byts(i)
            b2 = byts(i + 1)
            If b1 = &H1B Then
                ' An ESC followed by a byte of 128 or more returns ASCII. The size checks below
                ' make sure the following bytes exist before they are read.
                If 128 <= b2 Then
                    Return System.Text.Encoding.ASCII
                ElseIf size - 2 > i AndAlso b2 = &H24 AndAlso byts(i + 2) = &H40 Then
                    '漢字
                    '0x1b 0x24 0x40 JIS X 0208-1978
                    Return System.Text.Encoding.GetEncoding(50220)
                ElseIf size - 2 > i AndAlso b2 = &H24 AndAlso byts(i + 2) = &H42 Then
                    '0x1b 0x24 0x42 JIS X 0208-1983
                    Return System.Text.Encoding.GetEncoding(50220)
                ElseIf size - 5 > i AndAlso b2 = &H26 AndAlso byts(i + 2) = &H40 AndAlso byts(i + 3) = &H1B AndAlso byts(i + 4) = &H24 AndAlso byts(i + 5) = &H42 Then
                    '0x 1b 26 40 1b 24(2) 42 JIS X 0208-1990
                    Return System.Text.Encoding.GetEncoding(50220)
                ElseIf size - 3 > i AndAlso b2 = &H24 AndAlso byts(i + 2) = &H28 AndAlso byts(i + 3) = &H44 Then
                    '0x 1b 24 28 44 JIS X 0212-1990
                    Return System.Text.Encoding.GetEncoding(50220)
                ElseIf size - 2 > i AndAlso b2 = &H28 AndAlso (byts(i + 2) = &H42 OrElse byts(i + 2) = &H4A) Then
                    '半角カタカナ
                    '0x 1b 28 42 ANSI X3.4-1968, ISO646-US, ECMA-6
                    '0x 1b 28 4a JIS X 0201-1976 Roman
                    Return System.Text.Encoding.GetEncoding(50220)
                ElseIf size - 2 > i AndAlso b2 = &H28 AndAlso byts(i + 2) = &H49 Then
                    '0x1b 0x28 0x49 で構成されるエスケープシーケンスが存在すればJIS
                    Return System.Text.Encoding.GetEncoding(50220)
                End If
            End If
        Next

        'SJIS判定
        'Shift_JIS 0x81-0x9f, 0xe0-0xfc ＋ 0x40-0xfc で構成される文字が存在すればShift-jisとみなす
        cSjis = 0
        For i = 0 To size - 2
            b1 = byts(i)
            b2 = byts(i + 1)
            ' Each scan adds the byte count of every matching pair or triple to its own score.
            If (129 <= b1 AndAlso b1 <= 159) OrElse (224 <= b1 AndAlso b1 <= 252) Then
                If (64 <= b2 AndAlso b2 <= 126) OrElse (128 <= b2 AndAlso b2 <= 252) Then
                    cSjis += 2
                    ' Advancing i past the matched bytes counts one character once and keeps its
                    ' trailing byte from being read as a new lead byte.
                    i += 1
                End If
            End If
        Next

        'EUC
        cJis = 0
        For i = 0 To size - 2
            b1 = byts(i)
            b2 = byts(i + 1)
            ' The byte ranges overlap between scans, so the same bytes can score for more than one
            ' encoding; only the largest total decides.
            If ((161 <= b1 AndAlso b1 <= 254) AndAlso (161 <= b2 AndAlso b2 <= 254)) OrElse b1 = &H8E AndAlso (161 <= b2 AndAlso b2 <= 223) Then
                cJis += 2
                i += 1
            ElseIf size - 2 > i AndAlso b1 = &H8F AndAlso (161 <= b2 AndAlso b2 <= 254) AndAlso (161 <= byts(i + 2) AndAlso byts(i + 2) <= 254) Then
                cJis += 3
                i += 2
            End If
        Next

        'UTF-8
        cUtf8 = 0
        For i = 0 To size - 2
            b1 = byts(i)
            b2 = byts(i + 1)
            ' Only 2- and 3-byte UTF-8 sequences are scored; 4-byte sequences add nothing.
            If (192 <= b1 AndAlso b1 <= 223) AndAlso (128 <= b2 AndAlso b2 <= 191) Then
                cUtf8 += 2
                i += 1
            ElseIf size - 2 > i AndAlso (224 <= b1 AndAlso b1 <= 239) AndAlso 128 <= b2 AndAlso b2 <= 191 AndAlso (128 <= byts(i + 2) AndAlso byts(i + 2) <= 191) Then
                cUtf8 += 3
                i += 2
            End If
        Next

        '多い方
        If cJis > cSjis AndAlso cJis > cUtf8 Then
            'EUC
            Return System.Text.Encoding.GetEncoding(51932)
        ElseIf cSjis > cJis AndAlso cSjis > cUtf8 Then
            'SJIS
            Return System.Text.Encoding.GetEncoding(932)
        ElseIf cUtf8 > cJis AndAlso cUtf8 > cSjis Then
            'UTF-8
            bom = False
            ' Whether the first three bytes are the UTF-8 BOM sets the returned encoding's BOM
            ' flag.
            If size >= 3 AndAlso byts(0) = &HEF AndAlso byts(1) = &HBB AndAlso byts(2) = &HBF Then bom = True
            Return New System.Text.UTF8Encoding(bom)
        End If

        ' This is reached on a tie for the highest score, or when every score is zero, as with
        ' pure 7-bit ASCII text.
        Return Nothing

    End Function

    ''' <summary>
    ''' リソース解放を行う
    ''' </summary>
    Public Sub Dispose() _
    Implements System.IDisposable.Dispose

        ' Only the writer is released; Data and the other settings stay usable.
        If mWriterHandle IsNot Nothing Then
            mWriterHandle.Dispose()
        End If

    End Sub
End Class
