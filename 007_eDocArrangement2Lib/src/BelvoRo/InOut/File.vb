' Shared file utilities: counting lines by splitting a file into byte ranges that are scanned in
' parallel tasks, finding the line-break sequence after skipping any byte-order mark, reading
' shell type and display names, and copying or moving files under a chosen policy for an existing
' destination. Copy and move follow the same order: validate and normalise the arguments, resolve
' the destination path, create its folder, then pick a free sequence-numbered name or rename an
' existing file aside. They then transfer with retries through Standard.Retry, and a Finally block
' deletes or restores the renamed file. The string overloads only translate option strings into
' enum values before calling the enum overloads. Other members read lines lazily from a reader,
' delete or recycle a file, and grant an account rights on a file, a file pattern or a whole
' folder tree.
Option Explicit On
Imports eDocArrangement2Lib
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices

Imports BelvoRo.Common
Imports BelvoRo.Data

Namespace Global.BelvoRo.InOut

    ''' <summary>
    ''' Holds only shared members and nested types, so every method works from its arguments and the
    ''' file system alone, with no instance state.
    ''' </summary>
    Public Class File
        Inherits [Base]

        ''' <summary>
        ''' Milliseconds allowed for each search for a free sequence-numbered or backup file name.
        ''' Once a Task.Delay of this length has completed, the search stops and the copy or move
        ''' throws.
        ''' </summary>
        Private Shared ReadOnly MAX_TIMEOUT As Integer = 3000
        ''' <summary>
        ''' Suffix used when the caller gives no suffix format, or appended when the caller's format
        ''' has no brace group. {1} is where the sequence number goes in the final format
        ''' "{0}&lt;suffix&gt;{2}", so a.txt becomes "a (1).txt".
        ''' </summary>
        Private Shared ReadOnly DefaultSequenceNoSuffixFormatWhenFileExists As String = " ({1})"

        ''' <summary>
        ''' Matches any brace group and captures what follows its leading digits, e.g. ":D3" in
        ''' "{0:D3}". It renumbers every group in a caller's suffix format to argument 1, and checks
        ''' that at least one group remains.
        ''' </summary>
        Private Shared ReadOnly mReBrace As New Regex("\{\d*([^\}]*)\}")

        ''' <summary>
        ''' ファイルの改行数を取得
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <returns>改行数</returns>
        Public Shared Function NumberOfLines(
                                fileName As String,
                                Optional threadCount As Integer = 4,
                                Optional bufferSize As Integer = 4) As Integer

            ' Values below one are raised to one, so a zero or negative thread count gives a
            ' single area and a zero or negative buffer size still reads in 1 KB chunks.
            If threadCount < 1 Then
                threadCount = 1
            End If
            If bufferSize < 1 Then
                bufferSize = 1
            End If

            ' エリア情報
            Dim info = New System.IO.FileInfo(fileName)
            Dim fileSize = info.Length
            ' The division here is floating point and the result is rounded into a Long after
            ' adding one. For example, 10 bytes and 4 threads give 10 / 4 + 1 = 3.5, which rounds
            ' to 4. The added one keeps areaSize at least 1, so the Step of the loop below is
            ' never zero.
            Dim areaSize As Long = fileSize / threadCount + 1
            Dim sum As Long = 0
            ' bufferSize is given in kilobytes and from here on is a byte count, e.g. the default
            ' 4 becomes 4096.
            bufferSize *= 1024

            ' エリア情報を設定
            Dim fileAreaList = New List(Of FileAreaInfo)
            ' Areas are laid out back to back from offset 0, each areaSize long. With 10 bytes and
            ' an area size of 4, areas start at 0, 4 and 8, and sum reaches 12. An empty file
            ' produces no areas and no tasks, and the method returns 0.
            For areaStart = 0 To fileSize - 1 Step areaSize
                fileAreaList.Add(
                    New FileAreaInfo With {
                        .Start = areaStart,
                        .Size = areaSize,
                        .LastByte = 0,
                        .LineCount = 0
                    }
                )
                sum += areaSize
            Next
            ' The last area usually runs past the end of the file, so it is shortened by the
            ' excess. In the 10-byte example its size drops from 4 to 4 + (10 - 12) = 2. The
            ' excess is always smaller than one area, so the last size stays positive.
            If Not (fileSize = sum) Then
                fileAreaList(fileAreaList.Count - 1).Size += fileSize - sum
            End If

            ' 改行数を得る
            Dim exceptions = New List(Of Exception)
            Dim taskList = New List(Of Task)
            For Each areaInfo In fileAreaList
                ' A separate local per iteration gives each task lambda its own reference to one
                ' FileAreaInfo. The task fills that record in, and the summing loop reads it after
                ' all tasks have finished.
                Dim _areaInfo = areaInfo
                taskList.Add(Task.Run(
                    Sub()
                        Try
                            _areaInfo.LineCount = 0
                            ' The array has bufferSize + 1 elements, because Visual Basic array
                            ' bounds are upper indexes, but each read asks for at most bufferSize
                            ' bytes.
                            Dim readByte = New Byte(bufferSize) {}
                            ' Each task opens its own read-only stream that allows shared reading,
                            ' so the tasks seek and read independently and never share a stream
                            ' position.
                            Using readStream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                                readStream.Seek(_areaInfo.Start, SeekOrigin.Begin)
                                Dim sizeRemaining = _areaInfo.Size
                                Do While 0 < sizeRemaining
                                    ' Reads never go past the end of this area, so each byte of
                                    ' the file is counted by exactly one task. Only bytes equal to
                                    ' 10 (LF) are counted, whatever the text encoding, so lines
                                    ' ended by a lone CR are not counted.
                                    Dim readSize = readStream.Read(readByte, 0, CInt(Math.Min(bufferSize, sizeRemaining)))
                                    For i As Integer = 0 To readSize - 1
                                        If readByte(i) = 10 Then
                                            _areaInfo.LineCount += 1
                                        End If
                                    Next
                                    ' Keeps the last byte read so far in this area. After the loop
                                    ' it is the area's final byte, which the summing code uses to
                                    ' tell whether the file ends with LF.
                                    _areaInfo.LastByte = If(0 < readSize, readByte(readSize - 1), 0)
                                    ' Subtracting the bytes actually read, rather than the size
                                    ' requested, advances the loop to the next chunk of the same
                                    ' area.
                                    sizeRemaining -= readSize
                                Loop
                            End Using
                        Catch ex As Exception
                            Dim e = ex
                            ' Tasks run concurrently, so the lock serialises additions to the
                            ' shared exception list.
                            SyncLock exceptions
                                exceptions.Add(e)
                            End SyncLock
                        End Try
                    End Sub))
            Next

            ' すべてのタスクが終了するのをまつ
            Task.WhenAll(taskList).Wait()

            ' エラーがあれば例外発生
            If 0 < exceptions.Count Then
                ' Checked only after every task has finished. When several areas failed, only the
                ' first exception in the list is thrown, and which one comes first depends on task
                ' timing.
                Throw exceptions(0)
            End If

            ' 改行数を計算
            Dim lineCount = 0
            ' Areas are summed in list order, which is file order, so lastByte ends as the last
            ' area's final byte, which is the last byte of the file.
            Dim lastByte As Byte = 0
            For Each areaInfo In fileAreaList
                lineCount += areaInfo.LineCount
                lastByte = areaInfo.LastByte
            Next

            ' 最終行が改行で終わっていない場合、その行を加算
            If 0 < info.Length AndAlso lastByte <> 10 Then
                ' A non-empty file whose last byte is not LF has an unterminated final line, so
                ' one is added. "a\nb" has one LF and gives 2, and "a\nb\n" has two LFs and also
                ' gives 2.
                lineCount += 1
            End If

            Return lineCount
        End Function

        ''' <summary>
        ''' Per-task working record for NumberOfLines: the byte range to scan, the number of LF
        ''' bytes found in it, and the last byte read.
        ''' </summary>
        Private Class FileAreaInfo
            Public Start As Long
            Public Size As Long
            Public LastByte As Byte
            Public LineCount As Integer
        End Class

        ''' <summary>
        ''' 改行コードの取得
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <returns>改行コード</returns>
        Public Shared Function DetectLineFeedCode(
                                fileName As String,
                                Optional bufferSize As Integer = 4) As String

            ' bufferSize is in kilobytes, raised to at least one and converted to bytes, so each
            ' chunk is a multiple of 1024 and therefore of 2 and 4. Whole chunks then keep the
            ' same position within each 2- or 4-byte code unit, which the stepping loop below
            ' relies on.
            If bufferSize < 1 Then
                bufferSize = 1
            End If
            bufferSize *= 1024

            Dim readByte = New Byte(bufferSize - 1) {}
            ' Byte(4) has five elements. Up to five leading bytes are read to look for a
            ' byte-order mark, which needs at least four bytes for UTF-32 and two for UTF-16.
            Dim preReadByteField = New Byte(4) {}
            ' Only these two byte values count as line-break characters. The dictionary both tests
            ' membership and maps each byte to the character appended to the result.
            Dim lineFeedCodeByteDic As New Dictionary(Of Byte, Char) From {
                {13, vbCr},
                {10, vbLf}
            }
            Dim result = New StringBuilder
            ' Zero is not a line-break byte, so until the first CR or LF is seen, the scan skips
            ' every other byte.
            Dim prevLineFeedByte As Byte = 0
            Using readStream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim preReadSize = readStream.Read(preReadByteField, 0, preReadByteField.Length)
                Dim readSize As Integer
                ' offset is the index within each code unit of the byte that is compared, and
                ' lineFeedOffset is the unit width used as the loop step. -1 means no byte-order
                ' mark has matched yet, and each later check is skipped once one has.
                Dim offset As Integer = -1
                Dim lineFeedOffset As Integer = -1
                ' UTF-32 marks are tested before UTF-16 ones because the UTF-32 little-endian mark
                ' FF FE 00 00 begins with the UTF-16 little-endian mark FF FE. In the other order,
                ' UTF-32 text would be read as UTF-16.
                If 3 < preReadSize Then
                    If Not (offset >= 0) AndAlso
                       preReadByteField(0) = &HFF AndAlso
                       preReadByteField(1) = &HFE AndAlso
                       preReadByteField(2) = &H0 AndAlso
                       preReadByteField(3) = &H0 Then
                        offset = 0
                        lineFeedOffset = 4
                        ' UTF-32 little-endian puts the low byte first in each four-byte unit, so
                        ' offset 0 with step 4, and reading resumes after the four-byte mark.
                        readStream.Seek(4, SeekOrigin.Begin)
                    ElseIf Not (offset >= 0) AndAlso
                       preReadByteField(0) = &H0 AndAlso
                       preReadByteField(1) = &H0 AndAlso
                       preReadByteField(2) = &HFE AndAlso
                       preReadByteField(3) = &HFF Then
                        ' UTF-32 big-endian puts the low byte last in each unit, so offset 3 with
                        ' step 4.
                        offset = 3
                        lineFeedOffset = 4
                        readStream.Seek(4, SeekOrigin.Begin)
                    End If
                End If
                ' UTF-8 mark EF BB BF: bytes are stepped one at a time from just after the
                ' three-byte mark.
                If Not (offset >= 0) AndAlso
                   2 < preReadSize AndAlso
                   preReadByteField(0) = &HEF AndAlso
                   preReadByteField(1) = &HBB AndAlso
                   preReadByteField(2) = &HBF Then
                    offset = 0
                    lineFeedOffset = 1
                    readStream.Seek(3, SeekOrigin.Begin)
                End If
                If Not (offset >= 0) AndAlso
                   1 < preReadSize Then
                    If Not (offset >= 0) AndAlso
                       preReadByteField(0) = &HFF AndAlso
                       preReadByteField(1) = &HFE Then
                        ' UTF-16 little-endian has the low byte of each two-byte unit at offset 0,
                        ' stepped by 2.
                        offset = 0
                        lineFeedOffset = 2
                        readStream.Seek(2, SeekOrigin.Begin)
                    ElseIf Not (offset >= 0) AndAlso
                       preReadByteField(0) = &HFE AndAlso
                       preReadByteField(1) = &HFF Then
                        ' UTF-16 big-endian has the low byte second, so offset 1, stepped by 2.
                        offset = 1
                        lineFeedOffset = 2
                        readStream.Seek(2, SeekOrigin.Begin)
                    End If
                End If
                ' No mark matched, so the file is scanned byte by byte from the start. This also
                ' covers files shorter than two bytes.
                If Not (offset >= 0) Then
                    offset = 0
                    lineFeedOffset = 1
                    readStream.Seek(0, SeekOrigin.Begin)
                End If

                Dim isEof = False
                Do While Not (isEof)
                    readSize = readStream.Read(readByte, 0, readByte.Length)
                    If readSize = 0 Then
                        Exit Do
                    End If
                    ' Only one byte of each code unit is examined, the one that would hold CR or
                    ' LF. For "ab\r\ncd" with no mark, i = 2 appends CR, then i = 3 sees LF after
                    ' CR, appends it and stops, returning CRLF.
                    For i As Integer = offset To readSize - 1 Step lineFeedOffset
                        If Not (lineFeedCodeByteDic.ContainsKey(readByte(i))) Then
                            ' A non-break byte right after a break ends the scan, so a lone CR or
                            ' LF is returned as it is. Non-break bytes before any break are simply
                            ' skipped.
                            If lineFeedCodeByteDic.ContainsKey(prevLineFeedByte) Then
                                isEof = True
                                Exit For
                            End If
                            Continue For
                        End If
                        If lineFeedCodeByteDic.ContainsKey(prevLineFeedByte) Then
                            ' Two different break bytes in a row form a pair (CRLF or LFCR), and
                            ' both are kept. The same byte twice, as in an empty line "\n\n",
                            ' keeps only the first, giving LF.
                            If prevLineFeedByte <> readByte(i) Then
                                result.Append(lineFeedCodeByteDic(readByte(i)))
                            End If
                            isEof = True
                            Exit For
                        End If
                        result.Append(lineFeedCodeByteDic(readByte(i)))
                        ' Remembering the appended byte lets the next examined byte decide whether
                        ' the sequence continues or ends.
                        prevLineFeedByte = readByte(i)
                    Next i
                Loop
            End Using

            ' The result is empty when no CR or LF byte was found, including for an empty file. If
            ' the file ends right after one break byte, the loop exits on a zero-length read and
            ' that single break is returned.
            Return result.ToString
        End Function

        ''' <summary>
        ''' Outcome of a copy or move: the destination path actually used, after any folder or
        ''' sequence-number change, and a message saying what was done or why nothing was done.
        ''' DestinationFileName is empty when the source name was empty.
        ''' </summary>
        Public Class Result
            Public ReadOnly Property DestinationFileName As String
            Public ReadOnly Property Message As String
            Public Sub New(destinationFileName As String, message As String)
                _DestinationFileName = destinationFileName
                _Message = message
            End Sub
        End Class

        ''' <summary>
        ''' ファイルタイプ名を取得します。
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <returns>ファイルタイプ名</returns>
        Public Shared Function GetTypeName(
                                    fileName As String
                                ) As String
            ' The structure's string fields are preallocated with 260 and 80 NUL characters before
            ' the call. The flag asks for the type name, which is then read from szTypeName.
            Dim info As New SHFILEINFO With {
                .szDisplayName = New String(ChrW(0), 260),
                .szTypeName = New String(ChrW(0), 80)
            }
            Dim handle = SHGetFileInfo(
                            fileName,
                            0UI,
                            info,
                            CUInt(Marshal.SizeOf(info)),
                            SHGFI.SHGFI_TYPENAME)
            ' Any return value other than 1 is treated as failure and reported with the file name.
            ' The returned value is not used otherwise.
            If handle.ToInt64 <> 1 Then
                Throw New Exception(String.Format("Windows API SHGetFileInfo でエラーが発生しました。指定されたファイルが存在しない。指定されたファイルに対するアクセス権が無い。などが考えられます。 {0}", fileName))
            End If
            Return info.szTypeName
        End Function

        ''' <summary>
        ''' ファイル表示名を取得します。
        ''' </summary>
        ''' <param name="fileName">ファイル名</param>
        ''' <returns>ファイル表示名</returns>
        Public Shared Function GetDisplayName(
                                    fileName As String
                                ) As String
            ' Same call as GetTypeName, but the flag asks for the display name, which is read from
            ' szDisplayName.
            Dim info As New SHFILEINFO With {
                .szDisplayName = New String(ChrW(0), 260),
                .szTypeName = New String(ChrW(0), 80)
            }
            Dim handle = SHGetFileInfo(
                            fileName,
                            0UI,
                            info,
                            CUInt(Marshal.SizeOf(info)),
                            SHGFI.SHGFI_DISPLAYNAME)
            If handle.ToInt64 <> 1 Then
                Throw New Exception(String.Format("Windows API SHGetFileInfo でエラーが発生しました。指定されたファイルが存在しない。指定されたファイルに対するアクセス権が無い。などが考えられます。 {0}", fileName))
            End If
            Return info.szDisplayName
        End Function

        ''' <summary>
        ''' ファイルをコピーします。
        ''' </summary>
        ''' <param name="sourceFileName">コピー元ファイル名</param>
        ''' <param name="destinationFileName">コピー先ファイル名</param>
        ''' <param name="behaviorWhenFileExists">コピー先ファイル既存時の挙動</param>
        ''' <param name="destinationType">コピー先タイプ</param>
        ''' <param name="sequenceNoSuffixFormatWhenFileExists">コピー先ファイル既存時の連番接尾辞書式</param>
        ''' <returns>結果オブジェクト</returns>
        ''' <remarks>
        ''' コピー先ファイルのフォルダーが存在しない場合は作成されます。
        ''' </remarks>
        Public Shared Function CopyFile(
                                sourceFileName As String,
                                destinationFileName As String,
                                behaviorWhenFileExists As String,
                                destinationType As String,
                                Optional sequenceNoSuffixFormatWhenFileExists As String = Nothing
                            ) As Result
            ' These starting values are always replaced or an exception is thrown, because every
            ' Case assigns a value and Case Else throws.
            Dim _behaviorWhenFileExists = File.BehaviorWhenFileExists.SeqNo
            Dim _destinationType = File.DestinationType.File

            ' Matching is case-insensitive through ToLower, and an empty string selects the
            ' default. For example, "Overwrite" maps to Overwrite, "" maps to SeqNo, and an
            ' unknown word throws before the file system is touched.
            Select Case behaviorWhenFileExists.ToLower
                Case "seqno", ""
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.SeqNo
                Case "overwrite"
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.Overwrite
                Case "donothing"
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.DoNothing
                Case "error"
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.Error
                Case Else
                    Throw New Exception(String.Format("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {0}", behaviorWhenFileExists))
            End Select

            ' Same mapping for the destination type. "file" or an empty string means
            ' destinationFileName is the full target path, and "folder" means it names the folder
            ' to copy into.
            Select Case destinationType.ToLower
                Case "file", ""
                    _destinationType = File.DestinationType.File
                Case "folder"
                    _destinationType = File.DestinationType.Folder
                Case Else
                    Throw New Exception(String.Format("「移動先タイプ」に使用できない値が指定されています。 {0}", destinationType))
            End Select

            ' Delegates to the enum overload with the parsed options. The suffix format is passed
            ' on unchanged and normalised there.
            Return CopyFile(sourceFileName, destinationFileName, _behaviorWhenFileExists, _destinationType, sequenceNoSuffixFormatWhenFileExists)

        End Function
        ''' <summary>
        ''' Copies sourceFileName to a destination chosen by destinationType and
        ''' behaviorWhenFileExists, creating the destination folder if needed. With Overwrite, the
        ''' existing file is first renamed to a backup. The backup is deleted after a successful
        ''' copy, or moved back after a failed one, so when the restore succeeds a failed overwrite
        ''' leaves the previous file in place.
        ''' </summary>
        Public Shared Function CopyFile(
                                sourceFileName As String,
                                destinationFileName As String,
                                Optional behaviorWhenFileExists As BehaviorWhenFileExists = File.BehaviorWhenFileExists.SeqNo,
                                Optional destinationType As DestinationType = File.DestinationType.File,
                                Optional sequenceNoSuffixFormatWhenFileExists As String = Nothing
                            ) As Result

            ' lastError is shared by every retried lambda, and each lambda assigns it on failure.
            ' So an exception message built after a failed Standard.Retry reports the last
            ' exception caught in that step.
            Dim lastError As Exception = Nothing
            Dim destinationFolder As String = ""
            Dim destinationFileNameOntheWay As String = ""

            ' An enum argument can carry an undefined integer value through a cast, so both enums
            ' are checked before use, and an undefined value throws.
            If Not ([Enum].IsDefined(GetType(BehaviorWhenFileExists), behaviorWhenFileExists)) Then
                Throw New Exception(
                    String.Format("「コピー先ファイル既存時の挙動」に使用できない値が指定されています。 {0}",
                        behaviorWhenFileExists.ToString))
            End If
            If Not ([Enum].IsDefined(GetType(DestinationType), destinationType)) Then
                Throw New Exception(
                    String.Format("「コピー先タイプ」に使用できない値が指定されています。 {0}",
                        destinationType.ToString))
            End If
            ' Nothing or an empty format takes the default. Otherwise every brace group is
            ' rewritten to argument 1 with its format kept, e.g. "_{0:D3}" becomes "_{1:D3}" and
            ' "-{}" becomes "-{1}".
            If String.IsNullOrEmpty(sequenceNoSuffixFormatWhenFileExists) Then
                sequenceNoSuffixFormatWhenFileExists = DefaultSequenceNoSuffixFormatWhenFileExists
            Else
                sequenceNoSuffixFormatWhenFileExists = mReBrace.Replace(
                                                            sequenceNoSuffixFormatWhenFileExists,
                                                            Function(m) String.Format("{{1{0}}}", m.Groups(1).Value))
            End If
            ' A format with no brace group would give the same name for every number, so the
            ' default suffix is appended: "-copy" becomes "-copy ({1})".
            If Not (mReBrace.IsMatch(sequenceNoSuffixFormatWhenFileExists)) Then
                sequenceNoSuffixFormatWhenFileExists &= DefaultSequenceNoSuffixFormatWhenFileExists
            End If

            ' An empty source name is not treated as an error. A Result with an empty destination
            ' is returned and nothing is copied.
            If sourceFileName.Length = 0 Then
                Return New Result("", "コピー元ファイル名が空文字列だった為、ファイルコピーは行いません。")
            End If

            If Not (System.IO.File.Exists(sourceFileName)) Then
                Throw New Exception(String.Format("コピー元ファイルが存在しません。 {0}", sourceFileName))
            End If

            ' For a folder destination, the source's file name is appended. For example, source
            ' "C:\in\a.txt" with destination "D:\out" gives "D:\out\a.txt".
            If destinationType = File.DestinationType.Folder Then
                destinationFileName = Path.Combine(destinationFileName, System.IO.Path.GetFileName(sourceFileName))
            End If

            ' A bare file name has an empty directory part. In that case no folder is created and
            ' the relative name is used as it is.
            destinationFolder = System.IO.Path.GetDirectoryName(destinationFileName)

            ' コピー先フォルダーが無かったらつくる
            If (0 < destinationFolder.Length) AndAlso
               Not (Directory.Exists(destinationFolder)) AndAlso
               Not (Standard.Retry(
                    Function()
                        Try
                            ' Directory.CreateDirectory also creates any missing parent folders. A
                            ' failure is recorded and reported as False so Standard.Retry can try
                            ' again, and if Standard.Retry ends with False, the exception names
                            ' the last cause.
                            Directory.CreateDirectory(destinationFolder)
                        Catch e As Exception
                            lastError = e
                            Return False
                        End Try
                        Return True
                    End Function
               )) Then
                Throw New Exception(String.Format("コピー先フォルダの作成に失敗しました。 {0} ({1}: {2})", destinationFolder, lastError?.GetType.FullName, lastError?.Message))
            End If

            ' Set only for Overwrite. It triggers the backup step after the Select, which must
            ' move the existing destination aside because the two-argument File.Copy does not
            ' overwrite.
            Dim isForceExistFileBackupMade = False

            Select Case behaviorWhenFileExists
                Case File.BehaviorWhenFileExists.SeqNo
                    ' The name is split into a folder-qualified stem and an extension, so the
                    ' sequence suffix goes before the extension.
                    Dim nodirDestinationFileNamePart = System.IO.Path.GetFileNameWithoutExtension(destinationFileName)
                    Dim extensionPart = System.IO.Path.GetExtension(destinationFileName)

                    Dim seqDestinationFileName = ""
                    nodirDestinationFileNamePart = Path.Combine(destinationFolder, nodirDestinationFileNamePart)
                    ' The normalised suffix sits between argument 0 (the stem) and argument 2 (the
                    ' extension). With the default suffix the format is "{0} ({1}){2}", which
                    ' gives "D:\out\a (1).txt" for number 1. The braces in the inserted suffix are
                    ' kept as they are, because this outer call inserts its argument literally.
                    Dim format = String.Format("{{0}}{0}{{2}}", sequenceNoSuffixFormatWhenFileExists)
                    Dim newFileFound = False

                    ' Starts the time limit for the search below. The loop stops testing names
                    ' once this delay has completed.
                    Dim timeoutTask = Task.Delay(MAX_TIMEOUT)

                    ' Candidates are tried in the order Standard.Range yields them. A number that
                    ' is not positive stands for the unchanged destination name, so a free
                    ' original name is used without a suffix.
                    For Each sequenceNo In Standard.Range(Int32.MaxValue)
                        If timeoutTask.IsCompleted Then
                            Exit For
                        End If
                        Try
                            seqDestinationFileName = If(0 < sequenceNo,
                                                            String.Format(format, nodirDestinationFileNamePart, sequenceNo, extensionPart),
                                                            destinationFileName
                                                        )
                        Catch
                            ' A suffix format that String.Format rejects, such as an invalid
                            ' specifier for the number, ends the search, and the check below then
                            ' throws.
                            Exit For
                        End Try
                        If Not (System.IO.File.Exists(seqDestinationFileName)) Then
                            newFileFound = True
                            Exit For
                        End If
                    Next

                    ' Reached when the time limit ran out or the format failed. No file has been
                    ' copied or renamed at this point.
                    If Not (newFileFound) Then
                        Throw New Exception(String.Format("コピー先ファイル名の作成に失敗しました。 {0}", sequenceNoSuffixFormatWhenFileExists))
                    End If

                    ' From here on, destinationFileName is a path that did not exist when it was
                    ' tested.
                    destinationFileName = seqDestinationFileName

                Case File.BehaviorWhenFileExists.Overwrite
                    isForceExistFileBackupMade = True

                Case File.BehaviorWhenFileExists.DoNothing
                    ' DoNothing returns the existing destination name with an explanatory message
                    ' and leaves both files untouched.
                    If System.IO.File.Exists(destinationFileName) Then
                        Return New Result(destinationFileName, String.Format("コピー先ファイルが存在する為、ファイルコピーは行いません。 {0} → {1}", sourceFileName, destinationFileName))
                    End If

                Case File.BehaviorWhenFileExists.Error
                    If System.IO.File.Exists(destinationFileName) Then
                        Throw New Exception(String.Format("コピー先ファイルが存在します。 {0} → {1}", sourceFileName, destinationFileName))
                    End If

            End Select

            ' Runs only for Overwrite, and only if the destination really exists. Otherwise the
            ' copy below goes straight to the free destination.
            If isForceExistFileBackupMade AndAlso
               System.IO.File.Exists(destinationFileName) Then
                Dim nodirDestinationFileNamePart = System.IO.Path.GetFileNameWithoutExtension(destinationFileName)
                Dim extensionPart = System.IO.Path.GetExtension(destinationFileName)

                Dim backupFileName = ""
                If 0 < destinationFolder.Length Then
                    nodirDestinationFileNamePart = Path.Combine(destinationFolder, nodirDestinationFileNamePart)
                End If
                Dim newFileFound = False

                Dim timeoutTask = Task.Delay(MAX_TIMEOUT)

                For Each sequenceNo In Standard.Range(Int32.MaxValue)
                    If timeoutTask.IsCompleted Then
                        Exit For
                    End If
                    Try
                        ' Backup names add "_copy_" and a four-digit number before the extension,
                        ' e.g. "D:\out\a_copy_0001.txt". A non-positive number again stands for
                        ' the destination name itself, which exists here and so is passed over.
                        backupFileName = If(0 < sequenceNo,
                                            $"{nodirDestinationFileNamePart}_copy_{sequenceNo:D4}{extensionPart}",
                                            destinationFileName
                                           )
                    Catch
                        Exit For
                    End Try
                    If Not (System.IO.File.Exists(backupFileName)) Then
                        newFileFound = True
                        Exit For
                    End If
                Next

                If Not (newFileFound) Then
                    Throw New Exception(String.Format("コピー先ファイルの退避ファイル名の作成に失敗しました。 {0}", backupFileName))
                End If

                ' Recording the backup name here is what lets the Finally block below delete or
                ' restore the backup.
                destinationFileNameOntheWay = backupFileName

                ' 既存の退避用ファイルを退避
                If Not (Standard.Retry(
                    Function()
                        Try
                            ' Renaming moves the existing destination aside so its path is free
                            ' for the copy. If every retry fails, nothing has been renamed, and
                            ' the exception is thrown before the Try, so the Finally cleanup does
                            ' not run.
                            System.IO.File.Move(destinationFileName, destinationFileNameOntheWay)
                        Catch e As Exception
                            lastError = e
                            Return False
                        End Try
                        Return True
                    End Function
                )) Then
                    ' The message reports the source and the destination whose backup could not be
                    ' made; nothing has been copied yet.
                    Throw New Exception(String.Format("コピー先ファイルの退避リトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, lastError?.GetType.FullName, lastError?.Message))
                End If

            End If

            ' success stays False unless the transfer completes, and the Finally block uses it to
            ' choose between deleting the backup and rolling back.
            Dim success = False
            Try
                ' コピーする
                ' NOTICE: 転送元が見つからない・フォルダーだった
                ' NOTICE: リトライ
                success = Standard.Retry(
                    Function()
                        Try
                            ' The two-argument File.Copy fails if the destination exists. Each
                            ' path that reaches this point has checked that the destination did
                            ' not exist, or has renamed it away.
                            System.IO.File.Copy(sourceFileName, destinationFileName)
                        Catch e As Exception
                            lastError = e
                            Return False
                        End Try
                        Return True
                    End Function
                )
                If Not (success) Then
                    Throw New Exception(
                        String.Format(
                        "ファイルのコピーリトライに失敗しました。 {0} → {1} ({2}: {3})",
                        sourceFileName,
                        destinationFileName,
                        lastError?.GetType.FullName,
                        lastError?.Message)
                    )
                End If
                ' Returning from inside the Try still runs the Finally block, which deletes the
                ' backup now that success is True.
                Return New Result(destinationFileName, String.Format("{0} から {1} へコピーしました。", sourceFileName, destinationFileName))
            Finally
                ' コピー成功を受け、退避したファイルを削除する
                Try
                    ' All cleanup is wrapped in a Try with an empty Catch, so a cleanup failure
                    ' never replaces the result or the exception from the copy. The Standard.Retry
                    ' results here are ignored.
                    If success Then
                        If 0 < destinationFileNameOntheWay.Length AndAlso
                           System.IO.File.Exists(destinationFileNameOntheWay) Then
                            ' 退避したファイルを削除
                            Standard.Retry(
                                Function()
                                    Try
                                        System.IO.File.Delete(destinationFileNameOntheWay)
                                    Catch e As Exception
                                        lastError = e
                                        Return False
                                    End Try
                                    Return True
                                End Function
                            )
                        End If
                    Else
                        ' 失敗した場合で、退避したファイルの復元時に
                        ' コピー失敗して残ったときは
                        ' 削除する
                        If System.IO.File.Exists(destinationFileName) Then
                            ' 残骸ファイルを削除
                            Standard.Retry(
                                Function()
                                    Try
                                        ' On failure, any file left at the destination path is
                                        ' deleted first, so that the backup can be moved back to
                                        ' that name.
                                        System.IO.File.Delete(destinationFileName)
                                    Catch
                                        Return False
                                    End Try
                                    Return True
                                End Function
                            )
                        End If
                        ' すでに退避されていた場合でコピー先が残っていなかった場合は
                        ' 復元
                        If 0 < destinationFileNameOntheWay.Length AndAlso
                           System.IO.File.Exists(destinationFileNameOntheWay) AndAlso
                           Not (System.IO.File.Exists(destinationFileName)) Then
                            ' The backup is restored only when the destination path is now free.
                            ' If the leftover file could not be deleted, the backup stays under
                            ' its _copy_ name.
                            Standard.Retry(
                                Function()
                                    Try
                                        System.IO.File.Move(destinationFileNameOntheWay, destinationFileName)
                                    Catch e As Exception
                                        lastError = e
                                        Return False
                                    End Try
                                    Return True
                                End Function
                            )
                        End If
                    End If
                Catch
                End Try
            End Try
        End Function

        ''' <summary>
        ''' ファイルを移動します。
        ''' </summary>
        ''' <param name="sourceFileName">移動元ファイル名</param>
        ''' <param name="destinationFileName">移動先ファイル名</param>
        ''' <param name="behaviorWhenFileExists">移動先ファイル既存時の挙動</param>
        ''' <param name="destinationType">移動先タイプ</param>
        ''' <param name="moveMethod">移動方式</param>
        ''' <param name="sequenceNoSuffixFormatWhenFileExists">移動先ファイル既存時の連番接尾辞書式</param>
        ''' <returns>結果オブジェクト</returns>
        Public Shared Function MoveFile(
                                sourceFileName As String,
                                destinationFileName As String,
                                behaviorWhenFileExists As String,
                                destinationType As String,
                                moveMethod As String,
                                Optional sequenceNoSuffixFormatWhenFileExists As String = Nothing
                            ) As Result
            ' As in CopyFile's string overload, each starting value is always replaced or an
            ' exception is thrown.
            Dim _behaviorWhenFileExists = File.BehaviorWhenFileExists.SeqNo
            Dim _destinationType = File.DestinationType.File
            Dim _moveMethod = File.MoveMethod.Move

            Select Case behaviorWhenFileExists.ToLower
                Case "seqno", ""
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.SeqNo
                Case "overwrite"
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.Overwrite
                Case "donothing"
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.DoNothing
                Case "error"
                    _behaviorWhenFileExists = File.BehaviorWhenFileExists.Error
                Case Else
                    Throw New Exception(String.Format("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {0}", behaviorWhenFileExists))
            End Select

            Select Case destinationType.ToLower
                Case "file", ""
                    _destinationType = File.DestinationType.File
                Case "folder"
                    _destinationType = File.DestinationType.Folder
                Case Else
                    Throw New Exception(String.Format("「移動先タイプ」に使用できない値が指定されています。 {0}", destinationType))
            End Select

            ' An empty method string selects CopyDelete, which matches the enum overload's
            ' default, while "move" selects a rename through File.Move.
            Select Case moveMethod.ToLower
                Case "copydelete", ""
                    _moveMethod = File.MoveMethod.CopyDelete
                Case "move"
                    _moveMethod = File.MoveMethod.Move
                Case Else
                    Throw New Exception(String.Format("「移動方式」に使用できない値が指定されています。 {0}", moveMethod))
            End Select

            ' Delegates with the parsed options; the suffix format is normalised in the enum
            ' overload.
            Return MoveFile(sourceFileName, destinationFileName, _behaviorWhenFileExists, _destinationType, _moveMethod, sequenceNoSuffixFormatWhenFileExists)

        End Function
        ''' <summary>
        ''' Follows the same steps as the enum CopyFile: validate, normalise the suffix, resolve and
        ''' create the destination folder, and apply the existing-file policy, with a "_move_"
        ''' backup for Overwrite. It then transfers the file and cleans up or rolls back in Finally.
        ''' The transfer is either File.Move, or a copy followed by deleting the source.
        ''' </summary>
        Public Shared Function MoveFile(
                                sourceFileName As String,
                                destinationFileName As String,
                                Optional behaviorWhenFileExists As BehaviorWhenFileExists = File.BehaviorWhenFileExists.SeqNo,
                                Optional destinationType As DestinationType = File.DestinationType.File,
                                Optional moveMethod As MoveMethod = File.MoveMethod.CopyDelete,
                                Optional sequenceNoSuffixFormatWhenFileExists As String = Nothing
                            ) As Result

            Dim lastError As Exception = Nothing
            Dim destinationFolder As String = ""
            Dim destinationFileNameOntheWay As String = ""

            If Not ([Enum].IsDefined(GetType(BehaviorWhenFileExists), behaviorWhenFileExists)) Then
                Throw New Exception(
                    String.Format("「移動先ファイル既存時の挙動」に使用できない値が指定されています。 {0}",
                        behaviorWhenFileExists.ToString))
            End If
            If Not ([Enum].IsDefined(GetType(DestinationType), destinationType)) Then
                Throw New Exception(
                    String.Format("「移動先タイプ」に使用できない値が指定されています。 {0}",
                        destinationType.ToString))
            End If
            ' The move method is validated in the same way as the other two enums.
            If Not ([Enum].IsDefined(GetType(MoveMethod), moveMethod)) Then
                Throw New Exception(
                    String.Format("「移動方式」に使用できない値が指定されています。 {0}",
                        moveMethod.ToString))
            End If
            If String.IsNullOrEmpty(sequenceNoSuffixFormatWhenFileExists) Then
                sequenceNoSuffixFormatWhenFileExists = DefaultSequenceNoSuffixFormatWhenFileExists
            Else
                sequenceNoSuffixFormatWhenFileExists = mReBrace.Replace(
                                                            sequenceNoSuffixFormatWhenFileExists,
                                                            Function(m) String.Format("{{1{0}}}", m.Groups(1).Value))
            End If
            If Not (mReBrace.IsMatch(sequenceNoSuffixFormatWhenFileExists)) Then
                sequenceNoSuffixFormatWhenFileExists &= DefaultSequenceNoSuffixFormatWhenFileExists
            End If

            If sourceFileName.Length = 0 Then
                Return New Result("", "移動元ファイル名が空文字列だった為、ファイル移動は行いません。")
            End If

            If Not (System.IO.File.Exists(sourceFileName)) Then
                Throw New Exception(String.Format("移動元ファイルが存在しません。 {0}", sourceFileName))
            End If

            If destinationType = File.DestinationType.Folder Then
                destinationFileName = Path.Combine(destinationFileName, System.IO.Path.GetFileName(sourceFileName))
            End If

            destinationFolder = System.IO.Path.GetDirectoryName(destinationFileName)

            ' 移動先フォルダーが無かったらつくる
            If (0 < destinationFolder.Length) AndAlso
               Not (Directory.Exists(destinationFolder)) AndAlso
               Not (Standard.Retry(
                    Function()
                        Try
                            Directory.CreateDirectory(destinationFolder)
                        Catch e As Exception
                            lastError = e
                            Return False
                        End Try
                        Return True
                    End Function
               )) Then
                Throw New Exception(String.Format("移動先フォルダの作成に失敗しました。 {0} ({1}: {2})", destinationFolder, lastError?.GetType.FullName, lastError?.Message))
            End If

            ' Same role as the Overwrite backup flag in CopyFile; it is set only for Overwrite.
            Dim isSudgeFileBackupMade = False

            Select Case behaviorWhenFileExists
                Case File.BehaviorWhenFileExists.SeqNo
                    Dim nodirDestinationFileNamePart = System.IO.Path.GetFileNameWithoutExtension(destinationFileName)
                    Dim extensionPart = System.IO.Path.GetExtension(destinationFileName)

                    Dim seqDestinationFileName = ""
                    nodirDestinationFileNamePart = Path.Combine(destinationFolder, nodirDestinationFileNamePart)
                    Dim format = String.Format("{{0}}{0}{{2}}", sequenceNoSuffixFormatWhenFileExists)
                    Dim newFileFound = False

                    Dim timeoutTask As Task = Task.Delay(MAX_TIMEOUT)

                    For Each sequenceNo In Standard.Range(Int32.MaxValue)
                        If timeoutTask.IsCompleted Then
                            Exit For
                        End If
                        Try
                            seqDestinationFileName = If(0 < sequenceNo,
                                                            String.Format(format, nodirDestinationFileNamePart, sequenceNo, extensionPart),
                                                            destinationFileName
                                                        )
                        Catch
                            Exit For
                        End Try
                        If Not (System.IO.File.Exists(seqDestinationFileName)) Then
                            newFileFound = True
                            Exit For
                        End If
                    Next

                    If Not (newFileFound) Then
                        Throw New Exception(String.Format("移動先ファイル名の作成に失敗しました。 {0}", sequenceNoSuffixFormatWhenFileExists))
                    End If
                    ' Later steps, including the transfer and the returned Result, use this free
                    ' name.
                    destinationFileName = seqDestinationFileName

                Case File.BehaviorWhenFileExists.Overwrite
                    isSudgeFileBackupMade = True

                Case File.BehaviorWhenFileExists.DoNothing
                    If System.IO.File.Exists(destinationFileName) Then
                        Return New Result(destinationFileName, String.Format("移動先ファイルが存在する為、ファイル移動は行いません。 {0} → {1}", sourceFileName, destinationFileName))
                    End If

                Case File.BehaviorWhenFileExists.Error
                    If System.IO.File.Exists(destinationFileName) Then
                        Throw New Exception(String.Format("移動先ファイルが存在します。 {0} → {1}", sourceFileName, destinationFileName))
                    End If

            End Select

            If isSudgeFileBackupMade AndAlso
               System.IO.File.Exists(destinationFileName) Then
                Dim nodirDestinationFileNamePart = System.IO.Path.GetFileNameWithoutExtension(destinationFileName)
                Dim extensionPart = System.IO.Path.GetExtension(destinationFileName)

                Dim backupFileName = ""
                If 0 < destinationFolder.Length Then
                    nodirDestinationFileNamePart = Path.Combine(destinationFolder, nodirDestinationFileNamePart)
                End If
                Dim newFileFound = False

                Dim timeoutTask As Task = Task.Delay(MAX_TIMEOUT)

                For Each sequenceNo In Standard.Range(Int32.MaxValue)
                    If timeoutTask.IsCompleted Then
                        Exit For
                    End If
                    Try
                        ' Backup names use "_move_" and a four-digit number, e.g.
                        ' "a_move_0001.txt", which keeps them apart from CopyFile's "_copy_"
                        ' backups of the same file.
                        backupFileName = If(0 < sequenceNo,
                                            $"{nodirDestinationFileNamePart}_move_{sequenceNo:D4}{extensionPart}",
                                            destinationFileName
                                           )
                    Catch
                        Exit For
                    End Try
                    If Not (System.IO.File.Exists(backupFileName)) Then
                        newFileFound = True
                        Exit For
                    End If
                Next

                If Not (newFileFound) Then
                    Throw New Exception(String.Format("移動先ファイルの退避ファイル名の作成に失敗しました。 {0}", backupFileName))
                End If

                destinationFileNameOntheWay = backupFileName

                ' 既存の退避用ファイルを退避
                If Not (Standard.Retry(
                    Function()
                        Try
                            System.IO.File.Move(destinationFileName, destinationFileNameOntheWay)
                        Catch e As Exception
                            lastError = e
                            Return False
                        End Try
                        Return True
                    End Function
                )) Then
                    Throw New Exception(String.Format("移動先ファイルの退避リトライに失敗しました。 {0} → {1} ({2}: {3})", sourceFileName, destinationFileName, lastError?.GetType.FullName, lastError?.Message))
                End If

            End If

            Dim success = False
            Try
                ' With Move, File.Move renames the source. The two-argument File.Move does not
                ' overwrite, which is why the destination was freed above.
                If moveMethod = File.MoveMethod.Move Then

                    ' 移動する
                    ' NOTICE: 転送元が見つからない・フォルダーだった
                    ' NOTICE: リトライ
                    success = Standard.Retry(
                        Function()
                            Try
                                System.IO.File.Move(sourceFileName, destinationFileName)
                            Catch e As Exception
                                lastError = e
                                Return False
                            End Try
                            Return True
                        End Function
                    )
                    If Not (success) Then
                        Throw New Exception(
                            String.Format(
                            "ファイルの移動リトライに失敗しました。 {0} → {1} ({2}: {3})",
                            sourceFileName,
                            destinationFileName,
                            lastError?.GetType.FullName,
                            lastError?.Message)
                        )
                    End If

                Else

                    ' コピーする
                    ' NOTICE: 転送元が見つからない・フォルダーだった
                    ' NOTICE: リトライ
                    success = Standard.Retry(
                        Function()
                            Try
                                ' With CopyDelete, the source is copied first and is deleted only
                                ' after the copy has succeeded.
                                System.IO.File.Copy(sourceFileName, destinationFileName)
                            Catch e As Exception
                                lastError = e
                                Return False
                            End Try
                            Return True
                        End Function
                    )
                    If Not (success) Then
                        Throw New Exception(
                            String.Format(
                            "ファイルのコピーリトライに失敗しました。 {0} → {1} ({2}: {3})",
                            sourceFileName,
                            destinationFileName,
                            lastError?.GetType.FullName,
                            lastError?.Message)
                        )
                    End If

                    ' 削除する
                    success = Standard.Retry(
                        Function()
                            ' If deleting the source fails after a successful copy, success
                            ' becomes False again. The Finally block then deletes the new copy and
                            ' restores any backup, so the source stays where it was and the
                            ' destination returns to its earlier state.
                            Try
                                System.IO.File.Delete(sourceFileName)
                            Catch e As Exception
                                lastError = e
                                Return False
                            End Try
                            Return True
                        End Function
                    )
                    If Not (success) Then
                        Throw New Exception(
                            String.Format(
                            "ファイルの削除リトライに失敗しました。 {0} → {1} ({2}: {3})",
                            sourceFileName,
                            destinationFileName,
                            lastError?.GetType.FullName,
                            lastError?.Message)
                        )
                    End If

                End If

                ' Reached, for either method, only when every step succeeded, so success is True
                ' when the Finally block runs.
                Return New Result(destinationFileName, String.Format("{0} から {1} へ移動しました。", sourceFileName, destinationFileName))
            Finally
                ' Move成功を受け、退避したファイルを削除する
                Try
                    ' Cleanup mirrors CopyFile. On success the backup is deleted. On failure a
                    ' leftover destination is deleted and the backup is moved back if the name is
                    ' free. Every cleanup error is swallowed.
                    If success Then
                        If 0 < destinationFileNameOntheWay.Length AndAlso
                           System.IO.File.Exists(destinationFileNameOntheWay) Then
                            ' 退避したファイルを削除
                            Standard.Retry(
                                Function()
                                    Try
                                        System.IO.File.Delete(destinationFileNameOntheWay)
                                    Catch e As Exception
                                        lastError = e
                                        Return False
                                    End Try
                                    Return True
                                End Function
                            )
                        End If
                    Else
                        ' 失敗した場合で、退避したファイルの復元時に
                        ' 移動失敗して残ったときは
                        ' 削除する
                        If System.IO.File.Exists(destinationFileName) Then
                            ' 残骸ファイルを削除
                            Standard.Retry(
                                Function()
                                    Try
                                        System.IO.File.Delete(destinationFileName)
                                    Catch
                                        Return False
                                    End Try
                                    Return True
                                End Function
                            )
                        End If
                        ' すでに退避されていた場合で移動先が残っていなかった場合は
                        ' 復元
                        If 0 < destinationFileNameOntheWay.Length AndAlso
                           System.IO.File.Exists(destinationFileNameOntheWay) AndAlso
                           Not (System.IO.File.Exists(destinationFileName)) Then
                            Standard.Retry(
                                Function()
                                    Try
                                        System.IO.File.Move(destinationFileNameOntheWay, destinationFileName)
                                    Catch e As Exception
                                        lastError = e
                                        Return False
                                    End Try
                                    Return True
                                End Function
                            )
                        End If
                    End If
                Catch
                End Try
            End Try
        End Function

        ''' <summary>
        ''' 行単位の読み込み
        ''' </summary>
        ''' <param name="reader">StreamReader</param>
        ''' <returns>行</returns>
        Public Shared Iterator Function Iterate(
                                            reader As System.IO.TextReader
                                        ) As IEnumerable(Of String)
            ' Lines are produced lazily, with one ReadLine per item requested, and come without
            ' their terminators. The loop ends at the first Nothing, and the reader is not
            ' disposed here.
            Do
                Dim line = reader.ReadLine
                If line Is Nothing Then
                    Exit Do
                End If
                Yield line
            Loop
        End Function

        ''' <summary>
        ''' 行単位の読み込み
        ''' </summary>
        ''' <param name="reader">StreamReader</param>
        ''' <returns>行</returns>
        Public Shared Iterator Function Iterate(
                                            reader As System.IO.StreamReader
                                        ) As IEnumerable(Of String)
            ' Stops on EndOfStream instead of a Nothing check. A StreamReader argument binds to
            ' this more specific overload rather than the TextReader one.
            Do While Not (reader.EndOfStream)
                Dim line = reader.ReadLine
                Yield line
            Loop
        End Function

        ''' <summary>
        ''' ファイルを削除します。
        ''' </summary>
        ''' <param name="sourceFileName">削除対象のファイル名</param>
        Public Shared Sub Delete(
                    sourceFileName As String
                )
            Dim lastError As Exception = Nothing

            If Not (Standard.Retry(
                Function()
                    ' Inside the retried lambda, a missing file counts as success. Deleting a file
                    ' that does not exist, or one that vanishes between attempts, is therefore not
                    ' an error; only a failing delete is retried and reported.
                    If Not (System.IO.File.Exists(sourceFileName)) Then
                        Return True
                    End If
                    Try
                        System.IO.File.Delete(sourceFileName)
                    Catch e As Exception
                        lastError = e
                        Return False
                    End Try
                    Return True
                End Function
            )) Then
                Throw New Exception(String.Format("ファイルの削除リトライに失敗しました。 {0} ({1}: {2})", sourceFileName, lastError?.GetType.FullName, lastError?.Message))
            End If
        End Sub

        ''' <summary>
        ''' ファイルをごみ箱に移動します。
        ''' </summary>
        ''' <param name="handle">親ウィンドウのハンドル</param>
        ''' <param name="sourceFileName">削除対象のファイル名</param>
        ''' <param name="allowUndo">ごみ箱に入れるならtrue,完全削除ならfalse</param>
        Public Shared Sub Remove(
                        handle As IntPtr,
                        sourceFileName As String,
                        Optional allowUndo As Boolean = True
                    )
            ' These flags suppress confirmation, progress and error dialogs and limit wildcard
            ' matches to files, so the shell call runs without user interaction.
            Dim flags As FOFlags = FOFlags.FOF_SILENT Or FOFlags.FOF_NOCONFIRMATION Or FOFlags.FOF_FILESONLY Or FOFlags.FOF_NOCONFIRMMKDIR Or FOFlags.FOF_NOERRORUI

            If allowUndo Then
                ' FOF_ALLOWUNDO sends the file to the Recycle Bin; without it, the file is deleted
                ' permanently.
                flags = flags Or FOFlags.FOF_ALLOWUNDO
            End If

            ' pFrom must end with two NUL characters. One is appended here, and the marshaled
            ' string's own terminator supplies the second.
            Dim shfo As New SHFILEOPSTRUCT With {
                .hwnd = handle,
                .wFunc = FOFunc.FO_DELETE,
                .pFrom = sourceFileName & vbNullChar,
                .pTo = vbNullString,
                .fFlags = flags,
                .fAnyOperationsAborted = False,
                .hNameMappings = IntPtr.Zero,
                .lpszProgressTitle = "Remove File"
            }

            ' SHFileOperation returns zero on success; any other value is reported as an exception
            ' naming the file.
            If SHFileOperation(shfo) <> 0 Then
                Throw New Exception(String.Format("Windows API SHFileOperation でエラーが発生しました。指定されたファイルやフォルダーが存在しない。指定されたファイルやフォルダーに対するアクセス権が無い。指定されたフォルダーをカレントフォルダーにしているプロセスが存在する。指定されたファイルをオープンしているプロセスが存在する。などが考えられます。 {0}", sourceFileName))
            End If
        End Sub
        ''' <summary>
        ''' ファイルをごみ箱に移動します。
        ''' </summary>
        ''' <param name="sourceFileName">削除対象のファイル名</param>
        ''' <param name="allowUndo">ごみ箱に入れるならtrue,完全削除ならfalse</param>
        Public Shared Sub Remove(
                        sourceFileName As String,
                        Optional allowUndo As Boolean = True
                    )
            ' Passes a zero window handle, so the operation has no owner window.
            Remove(IntPtr.Zero, sourceFileName, allowUndo)
        End Sub

        ''' <summary>
        ''' 指定したユーザーに権限を付与する
        ''' </summary>
        ''' <param name="userOrGroup">権限を与えたいユーザー名</param>
        ''' <param name="rights">付与する権限（ビットOK）</param>
        ''' <param name="fileName"></param>
        Public Shared Sub AddRightsToAccessControl(userOrGroup As String,
                                                   rights As FileSystemRights,
                                                   fileName As String)
            ' ユーザー
            Dim targetAccount = userOrGroup

            ' 権限
            Dim targetRights = rights

            ' ファイル及びフォルダアクセスルール作成
            Dim fileAccessRule As New FileSystemAccessRule(
                targetAccount,
                targetRights,
                InheritanceFlags.None,
                PropagationFlags.None,
                AccessControlType.Allow)
            ' Both rules use the same account and rights. The file rule has no inheritance, while
            ' this folder rule is inherited by subfolders and files, so items later created inside
            ' a processed folder also receive the rights.
            Dim dirAccessRule As New FileSystemAccessRule(
                targetAccount,
                targetRights,
                InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit,
                PropagationFlags.None,
                AccessControlType.Allow)

            ' 対象のファイルのセキュリティ情報を取得
            Dim mAddRightToAccessControl =
                Sub(_fileName As String)
                    ' 対象のファイル及びフォルダのセキュリティ情報を取得
                    Dim fileSecurity As FileSecurity = Nothing
                    Dim dirSecurity As DirectorySecurity = Nothing
                    ' Works on one path, which may be a file or a folder. A path that no longer
                    ' exists is skipped silently; otherwise exactly one of the two security
                    ' objects is loaded.
                    If System.IO.File.Exists(_fileName) Then
                        fileSecurity = System.IO.File.GetAccessControl(_fileName)
                    ElseIf Directory.Exists(_fileName) Then
                        dirSecurity = Directory.GetAccessControl(_fileName)
                    Else
                        Return
                    End If

                    ' 対象のユーザー or グループはすでに設定されている？ or すでに権限がある？
                    Dim hasKey As Boolean = False
                    Dim hasRights As Boolean = False
                    ' Rules are read with both explicit and inherited entries, and their
                    ' identities are returned as account names.
                    Dim rules = If(fileSecurity IsNot Nothing,
                        fileSecurity.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount)),
                        dirSecurity.GetAccessRules(True, True, GetType(System.Security.Principal.NTAccount)))
                    For Each accessRule As FileSystemAccessRule In rules
                        Try
                            ' Account names are compared with userOrGroup, as given, without
                            ' regard to case. A rule whose identity cannot be read as an NTAccount
                            ' throws inside the Try and is skipped.
                            If CType(accessRule.IdentityReference, System.Security.Principal.NTAccount).Value.ToLower = targetAccount.ToLower Then
                                hasKey = True
                                ' An Allow rule counts only if it holds every requested bit. For
                                ' example, asking for Read passes when a rule grants
                                ' ReadAndExecute, because all of Read's bits are in
                                ' ReadAndExecute. Inherited rules count too, so an inherited grant
                                ' means no explicit rule is added.
                                If accessRule.AccessControlType = AccessControlType.Allow AndAlso (accessRule.FileSystemRights And targetRights) = targetRights Then
                                    hasRights = True
                                    Exit For
                                End If
                            End If
                        Catch
                        End Try
                    Next

                    ' The ACL is written back only when a rule was added, so paths that already
                    ' grant the rights are not rewritten.
                    Dim modified As Boolean = False
                    ' If the account already has entries but lacks the rights, AddAccessRule
                    ' merges this rule into its explicit Allow entries, so rights already
                    ' granted are kept.
                    If hasKey Then
                        If Not (hasRights) Then
                            If fileSecurity IsNot Nothing Then
                                fileSecurity.AddAccessRule(fileAccessRule)
                            End If
                            If dirSecurity IsNot Nothing Then
                                dirSecurity.AddAccessRule(dirAccessRule)
                            End If
                            modified = True
                        End If
                    Else
                        If fileSecurity IsNot Nothing Then
                            fileSecurity.AddAccessRule(fileAccessRule)
                        End If
                        If dirSecurity IsNot Nothing Then
                            dirSecurity.AddAccessRule(dirAccessRule)
                        End If
                        modified = True
                    End If

                    ' 設定を更新
                    If modified Then
                        If fileSecurity IsNot Nothing Then
                            System.IO.File.SetAccessControl(_fileName, fileSecurity)
                        End If
                        If dirSecurity IsNot Nothing Then
                            Directory.SetAccessControl(_fileName, dirSecurity)
                        End If
                    End If
                End Sub

            ' 対象のファイル及びフォルダを取得
            If Directory.Exists(fileName) Then
                mAddRightToAccessControl(fileName)
                ' For a folder, the rights go to the folder itself, then to every subfolder and
                ' every file at any depth. Each item gets the rule that matches whether it is a
                ' file or a folder.
                For Each item In Directory.EnumerateDirectories(fileName, "*", SearchOption.AllDirectories)
                    mAddRightToAccessControl(item)
                Next
                For Each item In Directory.EnumerateFiles(fileName, "*", SearchOption.AllDirectories)
                    mAddRightToAccessControl(item)
                Next
            Else
                ' フォルダ指定で"."を使用する場合、パスの初めの"."は取得できないので、パスの取得だけを行う
                Dim directoryName = System.IO.Path.GetDirectoryName(fileName)
                Dim fileNameOnly = System.IO.Path.GetFileName(fileName)
                If directoryName.Length = 0 Then
                    directoryName = "."
                End If
                ' For a path that is not a folder, the last segment is used as a search pattern in
                ' its folder, at the top level only. "logs\*.txt" covers every .txt file directly
                ' in logs, a plain name covers just that file, and a name with no match changes
                ' nothing.
                For Each item In Directory.EnumerateFiles(directoryName, fileNameOnly, SearchOption.TopDirectoryOnly)
                    mAddRightToAccessControl(item)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Policy for an existing destination in CopyFile and MoveFile. The string overloads map
        ''' "seqno", "overwrite", "donothing" and "error" onto these values.
        ''' </summary>
        Public Enum BehaviorWhenFileExists As Integer
            ''' <summary>
            ''' Uses the first free sequence-numbered name, and keeps the original name if it is
            ''' free.
            ''' </summary>
            SeqNo = 0
            ''' <summary>
            ''' Renames the existing file to a backup and transfers, then deletes the backup, or
            ''' restores it if the transfer failed.
            ''' </summary>
            Overwrite = 1
            ''' <summary>
            ''' Leaves both files alone and returns a Result naming the existing destination.
            ''' </summary>
            DoNothing = 2
            ''' <summary>
            ''' Throws without touching either file.
            ''' </summary>
            [Error] = 3
        End Enum

        ''' <summary>
        ''' Says whether the destination argument is the full target path, or the folder that
        ''' receives the source's file name.
        ''' </summary>
        Public Enum DestinationType As Integer
            File = 0
            Folder = 1
        End Enum

        ''' <summary>
        ''' Transfer method for MoveFile: a rename through File.Move, or a copy followed by deleting
        ''' the source.
        ''' </summary>
        Public Enum MoveMethod As Integer
            Move = 0
            CopyDelete = 1
        End Enum

    End Class

End Namespace
