' Searches folders for files and subfolders and wraps common file operations. GetFilesWithEvents
' walks a folder with the Win32 FindFirstFile/FindNextFile calls. For each entry it refreshes the
' shared date, size and attribute fields and raises eFindFile, so a handler reads them during the
' callback. GetFiles and GetFolders instead add one record per path to the DataClass held in Data.
' Every search reads the FindOption flags to decide which extra values to fetch, so FindOption
' must be set first. The shared helpers retry moves, copies and deletes every 0.1 second up to a
' time limit, build unique names and strip unusable characters.
Imports System.Runtime.InteropServices
Imports System.Text
Imports BelvoRo.Data


Public Class FileSystemClass

    Const MAX_PATH As Integer = 260
    Const INVALID_HANDLE_VALUE As Integer = -1
    ''' <summary>
    ''' Raised by GetFilesWithEvents with the entry name and the folder holding it. Handlers must
    ''' read CreationTime, LastWriteTime, Size and Attribute inside the callback, because the next
    ''' entry overwrites them.
    ''' </summary>
    Public Event eFindFile(ByVal vFileName As String, ByVal vFolderName As String)

    ''' <summary>
    ''' Result store for GetFiles and GetFolders, which add one thread record per found path to this
    ''' field and return it.
    ''' </summary>
    Private mData As New DataClass
    Private mLastWriteTime As Date
    Private mCreationTime As Date
    Private mSize As Long
    ''' <summary>
    ''' Stream opened by LockFile with no sharing allowed, which keeps other openers out until
    ''' UnLockFile closes it.
    ''' </summary>
    Private mFs As IO.FileStream
    ''' <summary>
    ''' Bitwise combination of eFindOption flags. Each search tests a flag by And-ing it with this
    ''' value and comparing the result to the flag.
    ''' </summary>
    Private mFindOption As Long
    Private mAttribute As eAttribute
    ''' <summary>
    ''' Checked after each raised event and each recursive call, and GetFilesWithEvents stops once
    ''' it is set. Nothing shown sets it back to False, so the caller must clear it before the next
    ''' search.
    ''' </summary>
    Private mCancelGetFilesWithEvents As Boolean = False
    ''' <summary>
    ''' When True, GetFilesWithEvents skips file entries entirely and can report only folders.
    ''' </summary>
    Private mWithOutFile As Boolean = False

    Public Property WithOutFile() As Boolean
        Get
            Return mWithOutFile
        End Get
        Set(ByVal value As Boolean)
            mWithOutFile = value
        End Set
    End Property

    Public Property CreationTime As Date
        Get
            Return mCreationTime
        End Get
        Set(ByVal value As Date)
            mCreationTime = value
        End Set
    End Property

    Public Property LastWriteTime As Date
        Get
            Return mLastWriteTime
        End Get
        Set(ByVal value As Date)
            mLastWriteTime = value
        End Set
    End Property

    Public Property Size As Long
        Get
            Return mSize
        End Get
        Set(ByVal value As Long)
            mSize = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the raw Win32 attribute bits of the current entry as eAttribute values combined. For
    ''' example, a hidden directory gives &amp;H12 (Hidden &amp;H2 plus Directory &amp;H10).
    ''' </summary>
    Public Property Attribute As Long
        Get
            Return mAttribute
        End Get
        Set(ByVal value As Long)
            mAttribute = value
        End Set
    End Property

    Public Property FindOption As eFindOption
        Get
            Return mFindOption
        End Get
        Set(value As eFindOption)
            mFindOption = value
        End Set
    End Property

    Public ReadOnly Property Data As DataClass
        Get
            Return mData
        End Get
    End Property

    Public Property CancelGetFilesWithEvents As Boolean
        Get
            Return mCancelGetFilesWithEvents
        End Get
        Set(ByVal value As Boolean)
            mCancelGetFilesWithEvents = value
        End Set
    End Property

    ''' <summary>
    ''' Flags for FormatMessage. Only FromSystem is used here, to fetch the system text for an error
    ''' code.
    ''' </summary>
    <Flags()>
    Enum FormatMessageOptions
        MaxWidthMask = 255
        AllocateBuffer = 256
        IgnoreInserts = 512
        FromString = 1024
        FromHModule = 2048
        FromSystem = 4096
        ArgumentArray = 8192
    End Enum

    ''' <summary>
    ''' Keys under which GetFiles and GetFolders store each value in a thread record.
    ''' </summary>
    Public Enum eProperty
        FullPath
        FileSize
        FolderSize
        Attribute
        CreationTime
        LastWriteTime
    End Enum

    ''' <summary>
    ''' Managed layout of the record that FindFirstFile and FindNextFile fill in. The field order
    ''' must match the native structure. The name fields are fixed-length buffers, which is why
    ''' TrimNull is applied to fileName.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure WIN32_FIND_DATA
        Dim sfileAttributes As Integer
        Dim creationTime_lowDateTime As Integer
        Dim creationTime_highDateTime As Integer
        Dim lastAccessTime_lowDateTime As Integer
        Dim lastAccessTime_highDateTime As Integer
        Dim lastWriteTime_lowDateTime As Integer
        Dim lastWriteTime_highDateTime As Integer
        ''' <summary>
        ''' The file size arrives split into two 32-bit halves; the searches here read lengths
        ''' through FileInfo instead.
        ''' </summary>
        Dim nFileSizeHigh As Integer
        Dim nFileSizeLow As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public fileName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> Public alternateFileName As String
    End Structure

    Enum eAttribute As Long
        _ReadOnly = &H1
        Hidden = &H2
        System = &H4
        Directory = &H10
        Archive = &H20
        [Normal] = &H80
    End Enum

    ''' <summary>
    ''' Values for FindOption, combined with Or. For example, SearchSubFolder Or FileSize gives
    ''' &amp;H5, which recurses and fetches file sizes.
    ''' </summary>
    Enum eFindOption As Long
        None = 0
        SearchSubFolder = &H1
        Folder = &H2
        FileSize = &H4
        FolderSize = &H10
        Attribute = &H20
        CreationTime = &H40
        LastWriteTime = &H100
    End Enum

    Private Declare Auto Function FindFirstFile Lib "kernel32.dll" (ByVal lpFileName As String, _
                                                           ByRef lpFindData As WIN32_FIND_DATA) As IntPtr
    Private Declare Auto Function FindNextFile Lib "kernel32.dll" (ByVal hFindFile As IntPtr, _
                                                           ByRef lpFindData As WIN32_FIND_DATA) As Boolean
    Private Declare Function FindClose Lib "kernel32.dll" (ByVal hFindFile As IntPtr) As Boolean

    <DllImport("Kernel32.dll", EntryPoint:="FormatMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function FormatMessage( _
        ByVal dwFlags As FormatMessageOptions, _
        ByRef lpSource As IntPtr, _
        ByVal dwMessageId As Int32, _
        ByVal dwLanguageId As Int32, _
        ByVal lpBuffer As Text.StringBuilder, _
        ByVal nSize As Int32, _
        ByRef Arguments As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' ファイル検索（イベント経由）
    ''' </summary>
    ''' <param name="vFolder"></param>
    ''' <param name="vFile"></param>
    Public Sub GetFilesWithEvents(ByVal vFolder As String, ByVal vFile As String)

        Dim fd As New WIN32_FIND_DATA
        Dim handle As Long

        ' The "*" mask returns every entry, including folders and the "." and ".." entries. Name
        ' filtering happens below with Like, so the vFile patterns never reach the Win32 call.
        handle = FindFirstFile(IO.Path.Combine(vFolder, "*"), fd)
        If handle <> INVALID_HANDLE_VALUE Then
            Try
                Do

                    ' Resets both dates to 1900/01/01 and the size to 0, so a handler sees these
                    ' defaults instead of the previous entry's values when an option is off.
                    ' Attribute is not reset.
                    ClearProperty()

                    If (mFindOption And eFindOption.Attribute) = eFindOption.Attribute Then
                        mAttribute = fd.sfileAttributes
                    End If

                    If (fd.sfileAttributes And eAttribute.Directory) = eAttribute.Directory Then

                        ' Skips the current-folder and parent-folder entries; following them would
                        ' make the recursion loop back on itself.
                        If Not ((fd.fileName <> ".") And (fd.fileName <> "..")) Then
                            Continue Do
                        End If

                        Dim jFolder As String = TrimNull(fd.fileName)

                        SetOptionOfDate(vFolder, jFolder)

                        ' The folder size walks the whole subtree through GetDirectorySize for
                        ' every folder reported.
                        If (mFindOption And eFindOption.FolderSize) = eFindOption.FolderSize Then
                            Dim DirInfo As New IO.DirectoryInfo(IO.Path.Combine(vFolder, jFolder))
                            mSize = GetDirectorySize(DirInfo)
                        End If

                        ' Folders raise the event only with the Folder option. Without it they are
                        ' still descended into when SearchSubFolder is set.
                        If (mFindOption And eFindOption.Folder) = eFindOption.Folder Then
                            RaiseEvent eFindFile(jFolder, vFolder)

                            If mCancelGetFilesWithEvents Then
                                Exit Do
                            End If

                        End If

                        ' The recursive call shares this instance's fields. A cancel set by a
                        ' handler deep in the tree therefore ends each level in turn as the calls
                        ' return.
                        If (mFindOption And eFindOption.SearchSubFolder) = eFindOption.SearchSubFolder Then
                            GetFilesWithEvents(IO.Path.Combine(vFolder, fd.fileName), vFile)
                            If mCancelGetFilesWithEvents Then
                                Exit Do
                            End If
                        End If

                    Else
                        If mWithOutFile = False Then

                            Dim jFolder As String = TrimNull(fd.fileName)

                            ' vFile holds ";"-separated patterns such as "*.pdf;*.xls". Both sides
                            ' are upper-cased so the VB Like match ignores case; for example,
                            ' "Report.PDF" matches "*.pdf".
                            For Each jFile As String In vFile.Split(";")
                                If jFolder.ToUpper Like jFile.ToUpper Then

                                    SetOptionOfDate(vFolder, jFolder)

                                    If (mFindOption And eFindOption.FileSize) = eFindOption.FileSize Then
                                        Dim lengthFi As New IO.FileInfo(IO.Path.Combine(vFolder, jFolder))
                                        mSize = lengthFi.Length
                                    End If

                                    RaiseEvent eFindFile(jFolder, vFolder)
                                    If mCancelGetFilesWithEvents Then
                                        ' Returning from inside the Try still runs the Finally
                                        ' block, so the find handle is closed.
                                        Return
                                    End If

                                    ' Stops at the first matching pattern, so a file raises one
                                    ' event even when several patterns match it.
                                    Exit For
                                End If
                            Next

                        End If
                    End If

                Loop While (FindNextFile(handle, fd))
            Catch ex As Exception
                Throw New Exception(ex.Message)
            Finally
                ' Closes the find handle on every way out of the loop: normal end, cancel and
                ' exception.
                FindClose(handle)
            End Try

        Else
            Dim ErrTextBuffer As New StringBuilder(255)
            Dim ErrCode As Integer
            ' Reads the code of the failed FindFirstFile call. When the code is non-zero, fetches
            ' its system text into a 255-character buffer. The exception message also names the
            ' searched mask.
            ErrCode = Marshal.GetLastWin32Error
            If ErrCode <> 0 Then
                FormatMessage(FormatMessageOptions.FromSystem, IntPtr.Zero, ErrCode, 0, ErrTextBuffer, ErrTextBuffer.Capacity, IntPtr.Zero)
            End If
            Throw New Exception("ファイル検索でエラーが発生しました。" & ErrTextBuffer.ToString & "Path=""" & IO.Path.Combine(vFolder, "*") & """")
        End If
    End Sub

    ''' <summary>
    ''' Stores the entry's creation and last write times in the fields that event handlers read,
    ''' only for the date flags set in FindOption.
    ''' </summary>
    Private Sub SetOptionOfDate(vFolderName As String, vFileName As String)

        If (mFindOption And eFindOption.CreationTime) = eFindOption.CreationTime Then
            mCreationTime = IO.File.GetCreationTime(IO.Path.Combine(vFolderName, vFileName))
        End If

        If (mFindOption And eFindOption.LastWriteTime) = eFindOption.LastWriteTime Then
            mLastWriteTime = IO.File.GetLastWriteTime(IO.Path.Combine(vFolderName, vFileName))
        End If

    End Sub

    ''' <summary>
    ''' Same date lookup as SetOptionOfDate, but adds each date to the given record as text in
    ''' "yyyy/MM/dd HH:mm:ss" form under its eProperty key.
    ''' </summary>
    Private Sub SetOptionOfDate2(vThread As DataClass, vFullPath As String)

        If (mFindOption And eFindOption.CreationTime) = eFindOption.CreationTime Then
            vThread.AddData(
            Format(IO.File.GetCreationTime(vFullPath), "yyyy/MM/dd HH:mm:ss"), eProperty.CreationTime)
        End If

        If (mFindOption And eFindOption.LastWriteTime) = eFindOption.LastWriteTime Then
            vThread.AddData(
            Format(IO.File.GetLastWriteTime(vFullPath), "yyyy/MM/dd HH:mm:ss"), eProperty.LastWriteTime)
        End If

    End Sub

    Private Sub ClearProperty()

        ' The string literals convert to Date through VB's implicit conversion, giving 1 January
        ' 1900 as the "not fetched" value.
        mCreationTime = "1900/01/01"
        mLastWriteTime = "1900/01/01"
        mSize = 0

    End Sub

    ''' <summary>
    ''' ファイル検索
    ''' </summary>
    ''' <param name="vFolder"></param>
    ''' <param name="vFile"></param>
    ''' <returns></returns>
    Public Function GetFiles(ByVal vFolder As String, ByVal vFile As String) As DataClass
        ' This overload always clears earlier results before searching.
        Return Me.GetFilesSub(vFolder, vFile, True)
    End Function

    Public Function GetFiles(ByVal vFolder As String, ByVal vFile As String, ByVal vClear As Boolean) As DataClass
        Return Me.GetFilesSub(vFolder, vFile, vClear)
    End Function

    ''' <summary>
    ''' With vClear False, results are appended to mData, so several folders can be gathered into
    ''' one result. A file matched by two patterns in vFile is added once per pattern.
    ''' </summary>
    Public Function GetFilesSub(ByVal vFolder As String, ByVal vFile As String, ByVal vClear As Boolean) As DataClass

        If vClear Then
            mData.Clear()
        End If

        Dim SearchOption As IO.SearchOption
        ' SearchSubFolder maps onto the .NET search option, so Directory.GetFiles does the
        ' recursion here instead of this class.
        If (mFindOption And eFindOption.SearchSubFolder) = eFindOption.SearchSubFolder Then
            SearchOption = IO.SearchOption.AllDirectories
        Else
            SearchOption = IO.SearchOption.TopDirectoryOnly
        End If

        For Each jFile As String In vFile.Split(";")
            ' Matching here uses the Directory.GetFiles wildcard rules, which differ from the Like
            ' match in GetFilesWithEvents.
            For Each jPath As String In IO.Directory.GetFiles(vFolder, jFile, SearchOption)

                ' Each path gets its own record. FullPath is always stored; the other keys are
                ' stored only when their option is set.
                Dim jThread As DataClass = mData.CreateThread(String.Empty)
                With jThread
                    .AddData(jPath, FileSystemClass.eProperty.FullPath)

                    SetOptionOfDate2(jThread, jPath)

                    If (mFindOption And eFindOption.FileSize) = eFindOption.FileSize Then
                        Dim lengthFi As New IO.FileInfo(jPath)
                        .AddData(lengthFi.Length, eProperty.FileSize)
                    End If

                    If (mFindOption And eFindOption.Attribute) = eFindOption.Attribute Then
                        Dim jFi As New IO.FileInfo(jPath)
                        .AddData(jFi.Attributes, eProperty.Attribute)
                    End If

                End With
            Next
        Next

        Return mData

    End Function

    ''' <summary>
    ''' フォルダ検索
    ''' </summary>
    ''' <param name="vFolder"></param>
    ''' <returns></returns>
    Public Function GetFolders(ByVal vFolder As String, Optional ByVal vFolderName As String = "*", Optional ByVal vSort As Boolean = False) As DataClass

        ' Always clears earlier results; unlike GetFiles there is no append mode.
        mData.Clear()

        Dim searchOption As IO.SearchOption
        If (mFindOption And eFindOption.SearchSubFolder) = eFindOption.SearchSubFolder Then
            searchOption = IO.SearchOption.AllDirectories
        Else
            searchOption = IO.SearchOption.TopDirectoryOnly
        End If

        ' vFolderName filters only the top-level folders; the folders below them are collected
        ' with "*".
        If vSort = True Then

            ' Case-insensitive ordering by Japanese culture rules.
            Dim comparer = StringComparer.Create(New Globalization.CultureInfo("ja-JP"), True)

            ' Each top-level folder is followed by all its descendants, sorted as one flat list of
            ' full paths. For example: A, A\x, A\x\y, then B.
            Dim list As New ArrayList(IO.Directory.GetDirectories(vFolder, vFolderName))
            list.Sort(comparer)

            For Each jFolder As String In list
                GetFoldersSub(jFolder)

                If searchOption = IO.SearchOption.AllDirectories Then
                    Dim list2 As New ArrayList(IO.Directory.GetDirectories(jFolder, "*", searchOption))
                    list2.Sort(comparer)
                    For Each jFolder2 As String In list2
                        GetFoldersSub(jFolder2)
                    Next
                End If

            Next

        Else

            ' Keeps the order Directory.GetDirectories returns, with the same layout of each
            ' folder followed by its descendants.
            For Each jFolder As String In IO.Directory.GetDirectories(vFolder, vFolderName)
                GetFoldersSub(jFolder)

                If searchOption = IO.SearchOption.AllDirectories Then
                    For Each jFolder2 As String In IO.Directory.GetDirectories(jFolder, "*", searchOption)
                        GetFoldersSub(jFolder2)
                    Next
                End If

            Next

        End If

        Return mData

    End Function

    ''' <summary>
    ''' フォルダ検索つかさぶる
    ''' </summary>
    ''' <param name="vPath"></param>
    Private Sub GetFoldersSub(ByVal vPath As String)

        ' One record per folder. FullPath is always stored, plus the optional dates, size and
        ' attributes.
        Dim jThread As DataClass = mData.CreateThread(String.Empty)
        With jThread
            .AddData(vPath, eProperty.FullPath)

            SetOptionOfDate2(jThread, vPath)

            ' With SearchSubFolder, a nested file is counted again in the size of each listed
            ' ancestor, because every folder's subtree is summed separately.
            If (mFindOption And eFindOption.FolderSize) = eFindOption.FolderSize Then
                Dim DirInfo As New IO.DirectoryInfo(vPath)
                .AddData(GetDirectorySize(DirInfo), eProperty.FolderSize)
            End If

            If (mFindOption And eFindOption.Attribute) = eFindOption.Attribute Then
                Dim jFi As New IO.FileInfo(vPath)
                .AddData(jFi.Attributes, eProperty.Attribute)
            End If
        End With

    End Sub

    ''' <summary>
    ''' フォルダのサイズを取得する
    ''' </summary>
    ''' <param name="vDirInfo"></param>
    ''' <returns></returns>
    Private Function GetDirectorySize(ByVal vDirInfo As System.IO.DirectoryInfo) As Long
        ' Sums the files directly in the folder, then adds each subfolder's total by recursion.
        ' For example, files of 100 and 250 bytes plus a subfolder holding 50 bytes give 400. An
        ' exception from any folder ends the whole sum.
        Dim filesize As Long = 0

        Dim jFi As IO.FileInfo
        For Each jFi In vDirInfo.GetFiles()
            filesize += jFi.Length
        Next jFi

        Dim jDi As IO.DirectoryInfo
        For Each jDi In vDirInfo.GetDirectories()
            filesize += GetDirectorySize(jDi)
        Next jDi

        Return filesize
    End Function

    ''' <summary>
    ''' ファイルの移動
    ''' </summary>
    ''' <param name="vSource">移動元のファイル名</param>
    ''' <param name="vDestination">移動先のファイル名</param>
    ''' <param name="vSecond">待ち時間秒</param>
    Public Shared Sub MoveFile(ByVal vSource As String, ByVal vDestination As String, Optional ByVal vSecond As Double = 5)

        ' Any exception retries the whole step, including creating the destination folder.
        Dim jResult As Boolean = False
        Dim jCount As Integer
        Dim jErrMessage As String = ""
        Dim jDirPath As String = IO.Path.GetDirectoryName(vDestination)

        ' Each failed try waits 0.1 second, and tries stop when jCount reaches vSecond*10; the
        ' default 5 seconds allows 50 tries. Only the last error message is kept for the thrown
        ' exception.
        Do
            Try
                If IO.Directory.Exists(jDirPath) = False Then
                    IO.Directory.CreateDirectory(jDirPath)
                End If
                ' File.Move fails when the destination already exists, so in that case every try
                ' fails until the limit is reached.
                IO.File.Move(vSource, vDestination)
                jResult = True
            Catch ex As Exception
                jCount += 1
                Task.Delay(100).Wait() '0.1秒待つ
                jErrMessage = ex.Message
            End Try
        Loop While jResult = False And jCount < (vSecond * 10)

        If jResult = False Then
            Throw New Exception("MoveFile( " & jErrMessage & " )  SourceFileName = """ & vSource & """ DestinationFileName = """ & vDestination & """")
        End If

    End Sub

    ''' <summary>
    ''' ファイルのコピー
    ''' </summary>
    ''' <param name="vSource">コピー元のファイル名</param>
    ''' <param name="vDestination">コピー先のファイル名</param>
    ''' <param name="vSecond">待ち時間秒</param>
    Public Shared Sub CopyFile(ByVal vSource As String, ByVal vDestination As String, Optional ByVal vSecond As Double = 5)

        Dim jResult As Boolean = False
        Dim jCount As Integer
        Dim jErrMessage As String = ""
        Dim jDirPath As String = IO.Path.GetDirectoryName(vDestination)

        Do
            Try
                If IO.Directory.Exists(jDirPath) = False Then
                    IO.Directory.CreateDirectory(jDirPath)
                End If
                ' File.Copy without overwrite fails when the destination exists, so every try
                ' fails and the exception follows after the time limit.
                IO.File.Copy(vSource, vDestination)
                jResult = True
            Catch ex As Exception
                jCount += 1
                Task.Delay(100).Wait() '0.1秒待つ
                jErrMessage = ex.Message
            End Try
        Loop While jResult = False And jCount < (vSecond * 10)

        If jResult = False Then
            Throw New Exception("CopyFile( " & jErrMessage & " )  SourceFileName = """ & vSource & """ DestinationFileName = """ & vDestination & """")
        End If

    End Sub

    ''' <summary>
    ''' ファイルの削除
    ''' </summary>
    ''' <param name="vTarget">消したいファイル名</param>
    ''' <param name="vSecond">待ち時間秒</param>
    Public Shared Sub DeleteFile(ByVal vTarget As String, Optional ByVal vSecond As Double = 5)

        Dim jResult As Boolean = False
        Dim jCount As Integer
        Dim jErrMessage As String = ""

        Do
            Try
                ' File.Delete does not throw for a missing file, so that case succeeds on the
                ' first try.
                IO.File.Delete(vTarget)
                jResult = True
            Catch ex As Exception
                jCount += 1
                Task.Delay(100).Wait() '0.1秒待つ
                jErrMessage = ex.Message
            End Try
        Loop While jResult = False And jCount < (vSecond * 10)

        If jResult = False Then
            Throw New Exception("DeleteFile( " & jErrMessage & " )")
        End If

    End Sub

    ''' <summary>
    ''' フォルダの削除（中にファイルがある場合は消せない）
    ''' </summary>
    ''' <param name="vTarget">消したいフォルダー</param>
    ''' <param name="vSecond">待ち時間秒</param>
    Public Shared Sub DeleteFolder(ByVal vTarget As String, Optional ByVal vSecond As Double = 5)

        Dim jResult As Boolean = False
        Dim jCount As Integer
        Dim jErrMessage As String = ""

        Do
            Try
                ' Directory.Delete without the recursive flag fails on a folder that is not empty;
                ' that failure is retried until the limit.
                IO.Directory.Delete(vTarget)
                jResult = True
            Catch ex As Exception
                jCount += 1
                Task.Delay(100).Wait() '0.1秒待つ
                jErrMessage = ex.Message
            End Try
        Loop While jResult = False And jCount < (vSecond * 10)

        If jResult = False Then
            Throw New Exception("DeleteFolder( " & jErrMessage & " )")
        End If

    End Sub

    ''' <summary>
    ''' フォルダの削除
    ''' </summary>
    ''' <param name="vTarget">消したいフォルダー</param>
    ''' <param name="vSecond">待ち時間秒</param>
    Public Shared Sub DeleteFolderAllContents(ByVal vTarget As String, Optional ByVal vSecond As Double = 5)

        Dim jResult As Boolean = False
        Dim jCount As Integer
        Dim jErrMessage As String = ""

        Do
            Try
                ' Removes the folder together with all files and subfolders inside it.
                My.Computer.FileSystem.DeleteDirectory(vTarget, FileIO.DeleteDirectoryOption.DeleteAllContents)
                jResult = True
            Catch ex As Exception
                jCount += 1
                Task.Delay(100).Wait() '0.1秒待つ
                jErrMessage = ex.Message
            End Try
        Loop While jResult = False And jCount < (vSecond * 10)

        If jResult = False Then
            Throw New Exception("DeleteFolder( " & jErrMessage & " )")
        End If

    End Sub

    ''' <summary>
    ''' ファイルサイズの変化を調べる
    ''' </summary>
    ''' <param name="vFileName"></param>
    ''' <param name="vSecond"></param>
    ''' <returns></returns>
    Public Shared Function FileSizeCheck(ByVal vFileName As String, Optional ByVal vSecond As Integer = 5) As Boolean
        ' Samples the file length vSecond*5 times at 0.2-second intervals, which is 25 samples
        ' over about 5 seconds by default. Returns True only when every sample equals the first. A
        ' vSecond of 0 or less takes no samples and returns True.
        Dim jData As New List(Of Long)

        For i As Integer = 1 To vSecond * 5
            ' FileLen throws when the file does not exist, and that exception leaves this method.
            jData.Add(FileLen(vFileName))
            Task.Delay(200).Wait()  '0.2秒待つ
        Next

        For i As Integer = 1 To jData.Count - 1
            If jData(0) <> jData(i) Then
                Return False
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Opening for read/write with no sharing succeeds only when no other handle has the file open.
    ''' The default 3 seconds gives 30 tries at 0.1-second intervals; the first success returns True
    ''' at once.
    ''' </summary>
    Public Shared Function OpenCheck(ByVal aFilePath As String, Optional ByVal aSecond As Integer = 3) As Boolean

        Dim jCount As Integer
        Do
            Try
                Using iWebinfoFs As New IO.FileStream(aFilePath, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                End Using
                Return True
            Catch ex As Exception
                jCount += 1
                Task.Delay(100).Wait() '0.1秒待つ
            End Try
        Loop While jCount < (aSecond * 10)

        Return False

    End Function

    ''' <summary>
    '''  特殊フォルダーのフルパス取得
    ''' </summary>
    ''' <param name="vName">フォルダーの種類</param>
    ''' <returns></returns>
    Public Shared Function GetSpecialFolder(ByVal vName As System.Environment.SpecialFolder) As String

        GetSpecialFolder = System.Environment.GetFolderPath(vName)

    End Function

    ''' <summary>
    ''' ファイル名に使えない文字の削除
    ''' </summary>
    ''' <param name="vName">ファイル名</param>
    ''' <returns></returns>
    Public Shared Function DeleteCanNotUseFileName(ByVal vName As String) As String

        ' Removes the characters Windows forbids in names, plus tabs and line breaks. For example,
        ' "a:b?.txt " becomes "ab.txt" once Trim drops the trailing space.
        Dim jStr As New System.Text.StringBuilder(vName)

        jStr.Replace("\", "")
        jStr.Replace("/", "")
        jStr.Replace(":", "")
        jStr.Replace("*", "")
        jStr.Replace("?", "")
        jStr.Replace("""", "")
        jStr.Replace("<", "")
        jStr.Replace(">", "")
        jStr.Replace("|", "")
        jStr.Replace(System.Environment.NewLine, "")
        jStr.Replace(vbTab, "")
        jStr.Replace(vbCr, "")
        jStr.Replace(vbLf, "")

        Return Trim(jStr.ToString)

    End Function

    ''' <summary>
    ''' ファイルパスに使えない文字の削除
    ''' </summary>
    ''' <param name="vPath">ファイルパス</param>
    ''' <returns></returns>
    Public Shared Function DeleteCanNotUseFilePath(ByVal vPath As String) As String

        Dim jStr As System.Text.StringBuilder
        ' A leading drive prefix such as "C:" is set aside so its colon survives the removal.
        ' Backslashes are kept as separators. For example, "C:\a:b\c?.txt" becomes "C:\ab\c.txt".
        If vPath.Length > 1 AndAlso vPath.Substring(1, 1) = ":" Then
            jStr = New System.Text.StringBuilder(vPath.Substring(2))
        Else
            jStr = New System.Text.StringBuilder(vPath)
        End If

        jStr.Replace("/", "")
        jStr.Replace(":", "")
        jStr.Replace("*", "")
        jStr.Replace("?", "")
        jStr.Replace("""", "")
        jStr.Replace("<", "")
        jStr.Replace(">", "")
        jStr.Replace("|", "")
        jStr.Replace(System.Environment.NewLine, "")
        jStr.Replace(vbTab, "")
        jStr.Replace(vbCr, "")
        jStr.Replace(vbLf, "")

        If vPath.Length > 1 AndAlso vPath.Substring(1, 1) = ":" Then
            jStr.Insert(0, vPath.Substring(0, 2))
        End If

        Return Trim(jStr.ToString)

    End Function

    Public Sub LockFile(ByVal vTarget As String)

        ' UnLockFile must follow to release the file, since only closing mFs ends the exclusive
        ' open.
        mFs = New IO.FileStream(vTarget, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)

    End Sub

    Public Sub UnLockFile()

        ' mFs is Nothing until LockFile has run, so calling this first throws a
        ' NullReferenceException.
        mFs.Close()

    End Sub

#Region "  ファイル名生成"

    Public Shared Function CreateFileName(ByVal aFullPath As String) As String

        Dim jPath As String = IO.Path.GetDirectoryName(aFullPath)
        Dim jName As String = IO.Path.GetFileName(aFullPath)

        ' Splits the path so the unique-name search runs in the file's own folder, then rejoins
        ' the folder and the chosen name.
        Return IO.Path.Combine(jPath, CreateFileName(jName, jPath))

    End Function

    Public Shared Function CreateFileName(ByVal aFileName As String, ByVal aPathName As String) As String

        Dim iPath As String = aPathName
        Dim iName As String = aFileName
        Dim iNameWithOutExtension As String = IO.Path.GetFileNameWithoutExtension(aFileName)
        Dim iExtension As String = IO.Path.GetExtension(iName)

        Dim i As Long = 1
        ' If "report.txt" and "report_0001.txt" exist, this returns "report_0002.txt". The suffix
        ' is always added to the original base name, and only the name is returned, not the path.
        Do While IO.File.Exists(IO.Path.Combine(iPath, iName))
            iName = iNameWithOutExtension + "_" & Format(i, "0000") & iExtension
            i = i + 1
        Loop

        Return iName

    End Function

    Public Shared Function CreateFolderName(ByVal aFolderName As String) As String

        Dim iFolderName As String = aFolderName
        Dim i As Long = 1
        ' Checks only for folders, so a file with the candidate name does not count. For example,
        ' "C:\work\out" becomes "C:\work\out_0001" and is returned as a full path.
        Do While IO.Directory.Exists(iFolderName)
            iFolderName = aFolderName + "_" + Format(i, "0000")
            i = i + 1
        Loop

        Return iFolderName

    End Function

#End Region

    ''' <summary>
    ''' フォルダーパス末尾に\を追加
    ''' </summary>
    ''' <param name="vPathName"></param>
    ''' <returns></returns>
    Public Shared Function AddYen(ByVal vPathName As String) As String

        ' Appends a backslash only when the path does not already end with one.
        If Right(vPathName, 1) <> "\" Then
            AddYen = vPathName & "\"
        Else
            AddYen = vPathName
        End If

    End Function

    ''' <summary>
    ''' フォルダーパス末尾の\を削除
    ''' </summary>
    ''' <param name="vPathName"></param>
    ''' <returns></returns>
    Public Shared Function DelYen(ByVal vPathName As String) As String

        DelYen = vPathName

        ' Strips every trailing backslash, so "C:\a\\" becomes "C:\a". An empty string is returned
        ' unchanged.
        Do While Right(DelYen, 1) = "\"
            DelYen = Left(DelYen, Len(DelYen) - 1)
        Loop

        Return DelYen

    End Function

    ''' <summary>
    ''' KB単位のサイズ取得
    ''' </summary>
    ''' <param name="vSize"></param>
    ''' <returns></returns>
    Public Shared Function ChangeKbSize(ByVal vSize As Integer) As String

        ' Values under 1000, including 0 and negatives, give "1KB". Otherwise integer division by
        ' 1000 truncates: 1999 gives "1KB" and 1234567 gives "1,234KB".
        If vSize < 1000 Then
            ChangeKbSize = "1KB"
        Else
            ChangeKbSize = Format(vSize \ 1000, "#,##0") & "KB"
        End If

    End Function

    Public Function TrimNull(ByVal sFileName As String) As String
        'Null文字までの文字列をもとめて戻す(FIND_DATAは固定長)

        Dim pos As Long

        ' InStr is 1-based, so pos-1 is the number of characters before the first null. For "abc"
        ' followed by nulls, pos is 4 and the result is "abc".
        pos = InStr(1, sFileName, vbNullChar)

        If pos = 0 Then
            TrimNull = sFileName
        Else
            Dim tmp As String = sFileName
            If pos - 1 > tmp.Length Then
                TrimNull = tmp.Substring(0, tmp.Length)
            Else
                TrimNull = tmp.Substring(0, pos - 1)
            End If
        End If

    End Function

    ''' <summary>
    ''' 文字列を左から指定バイト数文字列抽出
    ''' </summary>
    ''' <param name="sText">文字列</param>
    ''' <param name="nLen">長さ</param>
    ''' <returns>指定文字数の文字列</returns>
    Public Function tLeft(ByVal sText As String, ByVal nLen As Integer) As String
        ' Counts characters of the string and clamps to its length, so ("abc", 5) returns "abc". A
        ' negative nLen makes Substring throw.
        If nLen > sText.Length Then
            nLen = sText.Length
        End If
        Return sText.Substring(0, nLen)
    End Function


End Class
