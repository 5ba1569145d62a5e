' Builds a zip archive from the target folders listed in the current settings node. Exec runs a
' FileSystemClass search over each target, and its eFindFile events record every found folder
' (type 1) and file (type 2) in a temporary SQLite table, together with the path the item will
' have inside the archive. Exec then reads that table back into ordered entry lists keyed by entry
' name. SaveArchive writes all folders first and then all files to a ZipOutputStream.
' mSearchFolder and mAchiveFolder are shared between SearchFiles and the event handler, so both
' must be set before each search starts. Progress, optional logging and cancellation checks run
' around each entry write, and the temporary database is deleted in Exec's Finally.
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports BelvoRo.Data
Imports BelvoRo.Data.Database
Imports BelvoRo.File

Imports System.IO
Imports System.Text

Public Class AppArchiveClass
    Inherits AppBaseFunctionClass

#Region "enum"


#End Region
#Region "定数・変数定義"
    ''' <summary>
    ''' Key passed to CryptRc4Class.DecryptString to turn the stored txtArchivePassword text into
    ''' the plain zip password.
    ''' </summary>
    Public Const ZIP_PASS As String = "<ZIP_PASSWORD>"

    ''' <summary>
    ''' Passed to SetLevel on the output stream, so it applies to every deflated file entry.
    ''' </summary>
    Private Const COMPRESSION_LEVEL As Integer = 6  ' Set the compression level (0-9), 6 is default
    ''' <summary>
    ''' Read buffer size in WriteFileEntry. Byte progress is reported once per chunk, so a 1 MB file
    ''' gives 16 updates.
    ''' </summary>
    Private Const WRITE_BUFFER_SIZE As Integer = 1024 * 64 ' 64Kb


    ''' <summary>
    ''' Temporary SQLite file that holds the search results. It sits in the application database's
    ''' folder and is deleted at the end of every Exec run.
    ''' </summary>
    Private mDbFilePath As String

    ''' <summary>
    ''' Created anew in each Exec run and disconnected in Exec's Finally, so it is only valid while
    ''' Exec is running.
    ''' </summary>
    Private WithEvents mSQL As SQLiteClass
    ''' <summary>
    ''' Declared WithEvents so eFindFile reaches mFileSys_eFindFile. SearchFiles assigns a new
    ''' instance per target, and the WithEvents assignment moves the handler to that instance.
    ''' </summary>
    Private WithEvents mFileSys As New FileSystemClass

    ''' <summary>
    ''' Last folder name of the current target, used as the top folder inside the archive. It is
    ''' empty when the row asks to leave the search folder out, and the contents then go to the
    ''' archive root.
    ''' </summary>
    Private mAchiveFolder As String
    ''' <summary>
    ''' Target folder as passed through DelYen. The event handler cuts its length off each found
    ''' path to get the relative part.
    ''' </summary>
    Private mSearchFolder As String
    ''' <summary>
    ''' True only when cboArchiveEncoding selects UTF-8. Entry names are then flagged as Unicode;
    ''' otherwise SaveArchive switches names to Shift_JIS.
    ''' </summary>
    Private mUseUnicodeName As Boolean = False
    ''' <summary>
    ''' 0 means no AES (None, PkzipWeak or an unknown choice); 128 or 256 applies WinZip AES to file
    ''' entries.
    ''' </summary>
    Private mAesKeySize As Integer = 0
    ''' <summary>
    ''' Folder entries plus file entries, set before writing starts. It is used as the maximum of
    ''' the outer progress bar.
    ''' </summary>
    Private mEntriesTotal As Integer = 0

    Private Const PROC_TYPE As String = "アーカイブ"
#End Region

#Region "初期処理"
    Public Sub New(
                  ByVal vAppExec As AppExecClass,
                  ByVal vBatchKey As String,
                  ByVal vCurrent As TreeDBClass,
                  ByVal vData As AppDataManagerClass,
                  ByVal vFileList As AppFileListClass,
                  ByVal vMsg As MessageControlClass,
                  ByVal vProcLevel As Integer,
                  ByVal vParent As Object
              )
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)

        mProcType = PROC_TYPE

        ' GetDirectoryName returns the folder without a trailing separator, so one is added before
        ' the generated file name.
        mDbFilePath = System.IO.Path.GetDirectoryName(vAppExec.DbFilePath) & "\" &
                      FileSystemClass.CreateFileName("temp_archive.db", System.IO.Path.GetDirectoryName(vAppExec.DbFilePath))
    End Sub
#End Region

#Region "実行"
    Public Overrides Sub Exec()
        Dim lErrMsg As String = Nothing
        Dim lTitle As String = Nothing

        ' Text of the parent node. The run's success or failure is recorded in mData under this
        ' key.
        Dim lMethodName As String = mCurrent.Parent.DataValue("Text")

        lTitle = "アーカイブ処理のプロパティ設定" : lErrMsg = ""

        Dim lProcWatch As New Stopwatch
        lProcWatch.Start()
        Dim lProcResult As Boolean = True

        Try

            Dim lFolderEntries As List(Of String()) = Nothing
            Dim lFileEntries As List(Of String()) = Nothing
            Dim lFolderInList As Dictionary(Of String, Integer) = Nothing
            Dim lFileInList As Dictionary(Of String, Integer) = Nothing

            mMsg.MessageOut(FormatMessage("処理開始"), "正常")

            mSQL = New SQLiteClass(mDbFilePath)
            ' The primary key on (FullPath, RelativePath) rejects a second insert of the same
            ' pair, which is why every AddList call is preceded by an ExistList check.
            If mSQL.ExistsTable("FileList") = False Then
                mSQL.ExecuteNonQuery("create table FileList " &
                                    "(FullPath, " &
                                    "RelativePath, " &
                                    "FileOrFolder integer, " &
                                    "primary key (FullPath, RelativePath))")
                mSQL.ExecuteNonQuery("create index FileListIdx on FileList" &
                                    "(FullPath, RelativePath, FileOrFolder)")
            End If
            ' All inserts made during the searches fall inside this transaction; it is committed
            ' once the folder list has been read.
            mSQL.BeginTransaction()

            ' Each nested level pushes its own number. This run uses bar N for the entry count and
            ' bar N+1 for the current file's bytes. With an empty stack it pushes 1 and uses bars
            ' 1 and 2; if a caller already holds 1, it pushes 2 and uses bars 2 and 3.
            If mMsg.ProgressBarStack.Count = 0 Then
                mMsg.ProgressBarStack.Push(1)
            Else : With mMsg.ProgressBarStack
                    .Push(CInt(.Peek) + 1)
                End With
            End If

            ' プログレスバー初期化
            With mMsg.ProgressBarStack
                mMsg.Clear("プログレスバー" & .Peek)
                mMsg.Clear("プログレスバー" & .Peek + 1)
            End With

            If mCurrent.Exists("cboArchiveEncoding") Then
                If mCurrent.Thread("cboArchiveEncoding").DataValue("SelectedValue") = "UTF-8" Then
                    mUseUnicodeName = True
                Else
                    mUseUnicodeName = False
                End If
            Else
                mUseUnicodeName = False
            End If

            lFolderEntries = New List(Of String())
            lFileEntries = New List(Of String())
            lFolderInList = New Dictionary(Of String, Integer)
            lFileInList = New Dictionary(Of String, Integer)

            Dim lZipPassword As String = Nothing

            ' Reset here because the field keeps its value from an earlier run.
            mAesKeySize = 0
            With mCurrent.Thread("cboArchiveEncryption")
                ' A password is decrypted for any choice except None. For PkzipWeak the key size
                ' stays 0 while a password is set, which gives SharpZipLib's traditional zip
                ' encryption.
                If .DataValue("SelectedValue") <> "None" Then
                    Select Case .DataValue("SelectedValue")
                        Case "PkzipWeak" : mAesKeySize = 0
                        Case "WinZipAes128" : mAesKeySize = 128
                        Case "WinZipAes256" : mAesKeySize = 256
                    End Select

                    lZipPassword = CryptRc4Class.DecryptString(mCurrent.Thread("txtArchivePassword").DataValue("Text"), ZIP_PASS)
                End If
            End With

            ' Each ListViewItem row is one target: Text is the folder and SubItem.File the file
            ' pattern, both macro-expanded.
            With mCurrent.Thread("livArchiveTarget").Thread("ListViewItem")
                Dim lFullPath As String
                Dim lFileKey As String

                For Each lKey As String In .Keys
                    lFullPath = ParseMacro(.Thread(lKey).DataValue("Text"))
                    lFileKey = ParseMacro(.Thread(lKey).Thread("SubItem").DataValue("File"))
                    Dim lSearchSubFolder As Boolean = False
                    Dim lSearchFolder As Boolean = False
                    Dim lWithOutFile As Boolean = False
                    Dim lWithOutSearchFolder As Boolean = False

                    ' 追加オプション
                    If .Thread(lKey).Thread("SubItem").Exists("WithOutSearchFolder") Then
                        If .Thread(lKey).Thread("SubItem").DataValue("WithOutSearchFolder") = "含めない" Then
                            lWithOutSearchFolder = True
                        End If
                    End If

                    ' The folder goes through DelYen before GetFileName, so C:\data\docs yields
                    ' docs as the archive's top folder name.
                    mAchiveFolder = FileSystemClass.DelYen(lFullPath)
                    mAchiveFolder = Path.GetFileName(mAchiveFolder)
                    If lWithOutSearchFolder = True Then
                        mAchiveFolder = ""
                    End If

                    ' サブフォルダを含めるか
                    If .Thread(lKey).Thread("SubItem").DataValue("UnderFolder") = "する" Then
                        lSearchSubFolder = True
                    End If
                    ' 検索対象フォルダが存在しない場合
                    If Not Directory.Exists(lFullPath) Then
                        mMsg.MessageOut(FormatMessage("フォルダが存在しません。フォルダ名=" & lFullPath), "エラー")

                        Return

                    End If
                    ' With this checked, the search also reports folders, so empty folders get
                    ' their own entries.
                    If mCurrent.Thread("chkArchiveEmptyFolder").DataValue("Checked") = "True" Then
                        lSearchFolder = True
                    End If

                    With .Thread(lKey).Thread("SubItem")
                        ' アーカイブ元のファイルを含めない
                        If .Exists("WithOutFile") Then
                            ' When source files are excluded, the target folder itself is recorded
                            ' as folder "/docs", so the archive still holds an entry for its top
                            ' folder. This is skipped when that folder is omitted from the
                            ' archive.
                            If .DataValue("WithOutFile") = "する" Then
                                lWithOutFile = True

                                ' 検索対象のフォルダがArchiveルート化するか確認する
                                Dim lWithOutSearchFolderRootPath As String = ""
                                If mAchiveFolder.Length > 0 Then
                                    lWithOutSearchFolderRootPath = "/" & mAchiveFolder

                                    If ExistList(lFullPath, lWithOutSearchFolderRootPath, "1") = False Then
                                        AddList(lFullPath, lWithOutSearchFolderRootPath, "1")
                                    End If
                                End If
                            End If
                        End If
                    End With

                    ' アーカイブファイルの格納リストの作成
                    SearchFiles(lFullPath, lFileKey, lSearchFolder, lSearchSubFolder, lWithOutFile)
                Next
            End With

            lTitle = "アーカイブ対象のフォルダの追加処理"
            ' Turns each distinct folder row into a name such as "docs/sub/". Empty names, such as
            ' a target root placed at the archive root, are dropped. The first row for a name wins
            ' and keeps its place. A failing row is logged and skipped, so it does not stop the
            ' run.
            ReadFolderList(Sub(args)
                               Try
                                   lErrMsg = "フォルダ名=" & args.Field.GetValue("RelativePath")

                                   Dim lEntryName As String = MakeFolderEntryName(args.Field.GetValue("RelativePath"))
                                   If lEntryName.Length > 0 AndAlso lFolderInList.ContainsKey(lEntryName) = False Then
                                       ' 格納フォルダリストへの移送
                                       lFolderInList.Add(lEntryName, lFolderEntries.Count)
                                       lFolderEntries.Add(New String() {lEntryName, args.Field.GetValue("FullPath")})
                                   End If
                               Catch ex As Exception
                                   mMsg.MessageOut(FormatMessage(lTitle & "でエラーが発生したためスキップしました。 " & lErrMsg & " " & ex.Message), "正常")
                               End Try
                           End Sub)

            ' Commits the inserts before the file pass reads the same table.
            mSQL.Commit()

            lTitle = "アーカイブ対象のファイルの追加処理"
            ' Builds the file list. A later row with the same entry name replaces the earlier path
            ' in place, keeping its position. If two targets both yield docs/a.txt, the file found
            ' second is archived, at the first one's index.
            ReadList("2", Sub(args)

                              Dim lFullPath As String = args.Field.GetValue("FullPath")

                              ' For example, RelativePath "/docs/sub" and file a.txt give
                              ' "docs/sub/a.txt" after CleanName removes the leading slash.
                              Dim lEntryName As String = MakeFileEntryName(args.Field.GetValue("RelativePath"),
                                                                           Path.GetFileName(lFullPath))
                              Dim lNo As Integer
                              If lFileInList.TryGetValue(lEntryName, lNo) = True Then
                                  ' リストに同名の書庫ファイル名が存在する場合上書き
                                  lFileEntries(lNo) = New String() {lEntryName, lFullPath}

                              Else
                                  ' 存在しない場合追加
                                  lFileInList.Add(lEntryName, lFileEntries.Count)
                                  lFileEntries.Add(New String() {lEntryName, lFullPath})
                              End If

                          End Sub)

            ' 保存するアーカイブ名
            lTitle = "アーカイブ処理"

            Dim lSaveFile As String = ParseMacro(mCurrent.Thread("txtArchiveSaveFile").DataValue("Text"))

            ' Creates the output folder if it is missing and does nothing if it exists.
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(lSaveFile))

            ' Computed before writing so ReportAfterWriteEntry can set the outer bar's maximum.
            mEntriesTotal = lFolderEntries.Count + lFileEntries.Count

            SaveArchive(lSaveFile, lFolderEntries, lFileEntries, lZipPassword)

            Return

        Catch ex As Exception
            ' On any failure the run is marked failed and uncommitted inserts are rolled back. The
            ' error is then rethrown as an AppException carrying the current step title and the
            ' last detail text.
            lProcResult = False
            mData.AddBooleanByName(lMethodName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)

            If mSQL IsNot Nothing Then
                mSQL.Rollback()
            End If
            Throw New AppException(ex.Message) With {.TitleMessage = lTitle & "でエラーが発生しました。", .DetailMessage = lErrMsg}

        Finally
            ' Runs on every exit path. It pops the level pushed above, closes and deletes the
            ' temporary database, logs the elapsed time and records the result.
            If mMsg.ProgressBarStack.Count > 0 Then
                mMsg.ProgressBarStack.Pop()
            End If

            If mSQL IsNot Nothing Then
                mSQL.Disconnect()
            End If
            FileSystemClass.DeleteFile(mDbFilePath, 5)

            lProcWatch.Stop()
            mMsg.MessageOut(FormatMessage("処理終了 処理時間:" & lProcWatch.Elapsed.ToString), "正常")

            mData.AddBooleanByName(lMethodName, lProcResult, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        End Try
    End Sub
#End Region

#Region "関数"
    ''' <summary>
    ''' Logs a failed entry as skipped, so one unreadable item does not stop the archive.
    ''' </summary>
    Private Sub MyZipError(ByVal vEntryName As String, ByVal vException As Exception)
        Dim lMethodName As String = mCurrent.Parent.DataValue("Text")

        mMsg.MessageOut(FormatMessage("アーカイブ処理中にエラーが発生したためスキップしました。 " &
                                      vException.Message & " File=""" & vEntryName & """"), "エラー")
    End Sub

    ''' <summary>
    ''' Sets mSearchFolder before the search because the event handler measures relative paths
    ''' against it. A new FileSystemClass per target keeps options from the previous target from
    ''' carrying over.
    ''' </summary>
    Private Sub SearchFiles(ByVal vFolder As String, ByVal vFile As String, ByVal vSearchFolder As Boolean, ByVal vSearchSubFolder As Boolean, ByVal vWithOutFile As Boolean)

        If mAppExec.Cancel = True Then
            Return
        End If

        mSearchFolder = FileSystemClass.DelYen(vFolder)

        mFileSys = New FileSystemClass
        With mFileSys
            ' サブフォルダを含める取得
            If vSearchSubFolder = True Then
                .FindOption = FileSystemClass.eFindOption.SearchSubFolder
            End If
            .WithOutFile = vWithOutFile

            ' フォルダを含める
            If vSearchFolder = True Then
                ' Or keeps the SearchSubFolder bit that may have been set above.
                .FindOption = .FindOption Or FileSystemClass.eFindOption.Folder
            End If

            ' Always requested, because the event handler reads mFileSys.Attribute to tell folders
            ' from files.
            .FindOption = .FindOption Or FileSystemClass.eFindOption.Attribute

            .GetFilesWithEvents(vFolder, vFile)
        End With
    End Sub

    Private Sub SaveArchive(ByVal vSaveFilePath As String, ByVal vFolderEntries As List(Of String()), ByVal vFileEntries As List(Of String()),
                            ByVal vPassword As String)
        ' ZipStrings.CodePage is shared static state, so it is saved here and restored in Finally
        ' even if writing fails.
        Dim lCodePageBackup As Integer = ZipStrings.CodePage
        Try
            If mUseUnicodeName = False Then
                ZipStrings.CodePage = System.Text.Encoding.GetEncoding("shift_jis").CodePage
            End If

            Using lFileStream As FileStream = New FileStream(vSaveFilePath, FileMode.Create, FileAccess.Write)
                Using lZipStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(lFileStream)
                    lZipStream.SetLevel(COMPRESSION_LEVEL)
                    lZipStream.UseZip64 = ICSharpCode.SharpZipLib.Zip.UseZip64.Dynamic
                    ' Folder entries are written with no password. The password is set only before
                    ' the file loop, so encryption applies to file data alone.
                    lZipStream.Password = Nothing

                    For Each lEntry As String() In vFolderEntries
                        If mAppExec.Cancel = True Then
                            Exit For
                        End If

                        WriteFolderEntry(lZipStream, lEntry(0), lEntry(1))
                    Next

                    If vPassword IsNot Nothing Then
                        lZipStream.Password = vPassword
                    End If
                    For Each lEntry As String() In vFileEntries
                        If mAppExec.Cancel = True Then
                            Exit For
                        End If

                        WriteFileEntry(lZipStream, lEntry(0), lEntry(1))
                    Next

                    ' If Finish fails after the user has cancelled, the error is ignored and the
                    ' partial file is left; otherwise it is rethrown to Exec.
                    Try
                        lZipStream.Finish()
                    Catch ex As Exception
                        If mAppExec.Cancel = True Then
                            Return
                        End If
                        Throw
                    End Try
                End Using
            End Using
        Finally
            ZipStrings.CodePage = lCodePageBackup
        End Try
    End Sub

    ''' <summary>
    ''' Writes one directory entry. If the folder no longer exists, it falls back to the current
    ''' time and attributes 0. A failure inside the Try is logged, and the after-report is skipped,
    ''' so the entry counter does not advance. ReportBeforeWriteEntry sits outside the Try, so its
    ''' exceptions reach Exec.
    ''' </summary>
    Private Sub WriteFolderEntry(ByVal vZip As ZipOutputStream, ByVal vEntryName As String, ByVal vFolderPath As String)
        ReportBeforeWriteEntry(vEntryName)

        Try
            Dim lZipEntry As ZipEntry = New ZipEntry(vEntryName)

            Dim lWriteTime As DateTime = DateTime.Now
            Dim lAccessTime As DateTime = lWriteTime
            Dim lCreationTime As DateTime = lWriteTime

            Dim lAttributes As Integer = 0

            Dim lDirInfo As DirectoryInfo = New DirectoryInfo(vFolderPath)
            If lDirInfo.Exists = True Then
                lWriteTime = lDirInfo.LastWriteTime
                lAccessTime = lDirInfo.LastAccessTime
                lCreationTime = lDirInfo.CreationTime
                lAttributes = lDirInfo.Attributes
            End If

            lZipEntry.DateTime = lWriteTime
            lZipEntry.Size = 0
            ' Stored with size 0, as a directory entry carries no data.
            lZipEntry.CompressionMethod = CompressionMethod.Stored
            lZipEntry.ExternalFileAttributes = lAttributes
            lZipEntry.IsUnicodeText = mUseUnicodeName
            ' DateTime alone keeps only the DOS modification time. The NTFS extra field also
            ' carries access and creation times at full precision.
            lZipEntry.ExtraData = MakeNtfsTimeExtraData(lWriteTime, lAccessTime, lCreationTime)

            vZip.PutNextEntry(lZipEntry)
            vZip.CloseEntry()

        Catch ex As Exception
            MyZipError(vEntryName, ex)
            Return
        End Try

        ReportAfterWriteEntry(vEntryName)

    End Sub

    ''' <summary>
    ''' Writes one file entry. Opening with FileShare.ReadWrite lets it read files that other
    ''' processes have open for writing. An open failure is logged and the entry is skipped.
    ''' </summary>
    Private Sub WriteFileEntry(ByVal vZip As ZipOutputStream, ByVal vEntryName As String, ByVal vFullPath As String)

        ReportBeforeWriteEntry(vEntryName)

        Dim lFileInfo As FileInfo
        Dim lReadStream As FileStream = Nothing ' open when we find out it is OK
        Try
            lFileInfo = New FileInfo(vFullPath)
            lReadStream = New FileStream(vFullPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Catch ex As Exception
            If lReadStream IsNot Nothing Then
                lReadStream.Dispose()
            End If
            MyZipError(vEntryName, ex)
            Return
        End Try

        Try

            Dim lZipEntry As ZipEntry = New ZipEntry(vEntryName)
            lZipEntry.DateTime = lFileInfo.LastWriteTime
            lZipEntry.ExternalFileAttributes = lFileInfo.Attributes
            lZipEntry.IsUnicodeText = mUseUnicodeName
            ' The size is known before writing because the whole file is copied.
            lZipEntry.Size = lFileInfo.Length
            lZipEntry.ExtraData = MakeNtfsTimeExtraData(lFileInfo.LastWriteTime,
                                                        lFileInfo.LastAccessTime,
                                                        lFileInfo.CreationTime)

            ' AES is applied only when a key size was chosen; otherwise the stream's password, if
            ' any, uses traditional encryption.
            If mAesKeySize > 0 Then
                lZipEntry.AESKeySize = mAesKeySize
            End If

            vZip.PutNextEntry(lZipEntry)

            Dim lFilebuf(WRITE_BUFFER_SIZE - 1) As Byte
            Dim lBytesTransferred As Long = 0
            Dim lByteCount As Integer
            Dim lCancel As Boolean = False
            ' Copies in 64 KB chunks and reports progress after each one. A True result means the
            ' user cancelled, and the loop stops without closing the entry or counting it.
            Do
                lByteCount = lReadStream.Read(lFilebuf, 0, lFilebuf.Length)
                If lByteCount <= 0 Then
                    Exit Do
                End If
                vZip.Write(lFilebuf, 0, lByteCount)
                lBytesTransferred += lByteCount

                If ReportEntryBytesRead(lBytesTransferred, lFileInfo.Length) Then
                    lCancel = True
                    Exit Do
                End If
            Loop

            If lCancel Then
                Return
            End If

            vZip.CloseEntry()
        Finally
            ' The read stream is disposed on every path, including cancellation.
            lReadStream.Dispose()
        End Try

        ReportAfterWriteEntry(vEntryName)
    End Sub

    ''' <summary>
    ''' A null path or one that CleanName reduces to nothing returns "", which Exec skips. The
    ''' trailing slash marks a directory entry, so "/docs" becomes "docs/".
    ''' </summary>
    Private Shared Function MakeFolderEntryName(ByVal vFolderPath As String) As String
        If vFolderPath Is Nothing Then
            Return ""
        End If

        Dim lFullPath As String = ZipEntry.CleanName(vFolderPath)

        If lFullPath.Length = 0 Then
            Return ""
        End If

        If Not lFullPath.EndsWith("/") Then
            lFullPath = lFullPath & "/"
        End If

        Return lFullPath
    End Function


    ''' <summary>
    ''' Backslashes are converted and trailing slashes trimmed before joining, so "/docs/" plus
    ''' a.txt gives "docs/a.txt". An empty folder yields just the file name.
    ''' </summary>
    Private Shared Function MakeFileEntryName(ByVal vFolderInZip As String, ByVal vFileName As String) As String
        Dim lRcInner As String

        If String.IsNullOrEmpty(vFolderInZip) Then
            lRcInner = vFileName
        Else
            lRcInner = vFolderInZip.Replace("\", "/").TrimEnd("/"c) & "/" & vFileName
        End If

        Return ZipEntry.CleanName(lRcInner)
    End Function
    Private Shared Function MakeNtfsTimeExtraData(ByVal vLastWriteTime As DateTime,
                                                  ByVal vLastAccessTime As DateTime,
                                                  ByVal vCreationTime As DateTime) As Byte()
        ' NTTaggedData is the NTFS timestamp tag. It is packed into a ZipExtraData block whose
        ' bytes become the entry's extra field.
        Dim lNtfsTimeTag As NTTaggedData = New NTTaggedData
        lNtfsTimeTag.LastModificationTime = vLastWriteTime
        lNtfsTimeTag.LastAccessTime = vLastAccessTime
        lNtfsTimeTag.CreateTime = vCreationTime

        Dim lRc As ZipExtraData = New ZipExtraData
        lRc.AddEntry(lNtfsTimeTag)
        Return lRc.GetEntryData
    End Function

    Private Sub ReportBeforeWriteEntry(ByVal vEntryName As String)
        Try
            ' Logs only when chkArchiveFileWriteLog is checked. Any failure, including a missing
            ' node, is rethrown with the original text and aborts the run.
            If mCurrent.Thread("chkArchiveFileWriteLog").DataValue("Checked") = "True" Then
                mMsg.MessageOut(FormatMessage(vEntryName & "の書き込み開始"), "正常")
            End If
        Catch ex As Exception
            Throw New Exception("ZIPアーカイブの処理中にエラーが発生しました。" & ex.ToString)
        End Try
    End Sub

    Private Function ReportEntryBytesRead(ByVal vBytesTransferred As Long, ByVal vTotalBytes As Long) As Boolean

        Try
            Try
                Dim lTotalBytes As Long = vTotalBytes
                Dim lBytesTransferred As Long = vBytesTransferred

                ' The progress bar takes Integer values, so larger sizes are scaled down. For
                ' 5,000,000,000 bytes, 5e9 / 2147483647 + 1 is about 3.33, which rounds to 3, so
                ' the maximum becomes 1,666,666,667.
                Dim lDiGit2GB As Long = CLng(vTotalBytes / Integer.MaxValue + 1)
                If vTotalBytes > Integer.MaxValue Then
                    lTotalBytes = CLng(vTotalBytes / lDiGit2GB)
                    lBytesTransferred = CLng(vBytesTransferred / lDiGit2GB)
                End If

                With mMsg.ProgressBarStack
                    mMsg.SetMax("プログレスバー" & .Peek + 1, CInt(lTotalBytes))
                    mMsg.SetValue("プログレスバー" & .Peek + 1, CInt(lBytesTransferred))
                End With
            Catch ex As Exception

            End Try

            ' True tells WriteFileEntry to stop. The cancel is logged to the status bar and as an
            ' error.
            If mAppExec.Cancel = True Then
                mMsg.MessageOut(FormatMessage("処理をキャンセルしました。"), "SBar")
                mMsg.MessageOut(FormatMessage("ユーザーによりキャンセルされました。"), "エラー")
                Return True
            End If
        Catch ex As Exception
            Throw New Exception("ZIPアーカイブの処理中にエラーが発生しました。" & ex.ToString)
        End Try

        Return False
    End Function

    Private Sub ReportAfterWriteEntry(ByVal vEntryName As String)
        Try
            If mCurrent.Thread("chkArchiveFileWriteLog").DataValue("Checked") = "True" Then
                mMsg.MessageOut(FormatMessage(vEntryName & "の書き込み終了"), "正常")
            End If

            ' The maximum is set again before each count-up, so the outer bar advances by one for
            ' each successfully written entry, up to mEntriesTotal.
            With mMsg.ProgressBarStack
                mMsg.SetMax("プログレスバー" & .Peek, mEntriesTotal)
            End With
            With mMsg.ProgressBarStack
                mMsg.CountUp("プログレスバー" & .Peek, 1)
            End With


        Catch ex As Exception
            Throw New Exception("ZIPアーカイブの処理中にエラーが発生しました。" & ex.ToString)
        End Try
    End Sub

#Region "SQLite操作"
    ''' <summary>
    ''' SQLiteのリストへの追加
    ''' </summary>
    ''' <param name="vFullPath"></param>
    ''' <param name="vRelativePath"></param>
    ''' <param name="vFileOrFolder"></param>
    Public Sub AddList(ByVal vFullPath As String, ByVal vRelativePath As String, ByVal vFileOrFolder As String)
        ' 未処理リストに追加
        With New SqlCreateClass(New SqlModuleSQLite, mSQL)
            .AddTable("FileList")
            .PushItemAndValue("FullPath", vFullPath, SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("RelativePath", vRelativePath, SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("FileOrFolder", vFileOrFolder, SqlCreateClass.enumDataType.T_NUMERIC)
            ' Inserting a pair that already exists breaks the primary key, so callers check
            ' ExistList first.
            mSQL.ExecuteNonQuery(.CreateInsert)
        End With
    End Sub

    ''' <summary>
    ''' SQLiteのリストの検索
    ''' </summary>
    ''' <param name="vFullPath"></param>
    ''' <param name="vRelativePath"></param>
    ''' <param name="vFileOrFolder"></param>
    ''' <returns></returns>
    Public Function ExistList(ByVal vFullPath As String, ByVal vRelativePath As String, ByVal vFileOrFolder As String) As Object
        Dim lCount As Integer
        ' Counts rows matching all three values. lCount stays 0 if nothing is read, and the result
        ' is a Boolean returned as Object.
        With New SqlCreateClass(New SqlModuleSQLite, mSQL)
            .AddTable("FileList")
            .AddItemOfCheckItemList("count(*) as count", "")
            .PushItem("count(*) as count")
            With .Block("and", "条件")
                .AddOperator("FullPath", "=", vFullPath)
                .AddOperator("RelativePath", "=", vRelativePath)
                .AddOperator("FileOrFolder", "=", vFileOrFolder)
            End With
            .Where = .Block("条件").CreateWhere
            mSQL.ReadOnce(.CreateSelect, Sub(args)
                                             lCount = args.Field.GetValue("count")
                                         End Sub)
        End With
        If lCount > 0 Then
            ExistList = True
        Else
            ExistList = False
        End If
    End Function

    ''' <summary>
    ''' SQLiteのリストの読み込み
    ''' </summary>
    ''' <param name="readLoopBlock"></param>
    Public Sub ReadFolderList(ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)
        ' Returns distinct RelativePath and FullPath pairs for folder rows only (FileOrFolder 1).
        ' The callback runs once per row.
        With New SqlCreateClass(New SqlModuleSQLite, mSQL)
            .AddTable("FileList")
            .AddItemOfCheckItemList("distinct RelativePath, FullPath", "")
            .PushItem("distinct RelativePath, FullPath")
            With .Block("and", "条件")
                .AddOperator("FileOrFolder", "=", "1")
            End With
            .Where = .Block("条件").CreateWhere
            mSQL.Read(.CreateSelect, readLoopBlock)
        End With
    End Sub

    Public Sub ReadList(ByVal vFileOrFolder As String, ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)
        ' Returns all columns of the rows of the given type; Exec calls it with "2" for files.
        With New SqlCreateClass(New SqlModuleSQLite, mSQL)
            .AddTable("FileList")
            .PushItem("*")
            With .Block("and", "条件")
                .AddOperator("FileOrFolder", "=", vFileOrFolder)
            End With
            .Where = .Block("条件").CreateWhere
            mSQL.Read(.CreateSelect, readLoopBlock)
        End With
    End Sub
#End Region
#End Region

#Region "mFileSysイベント"
    Private Sub mFileSys_eFindFile(ByVal vFileName As String, ByVal vFolderName As String) Handles mFileSys.eFindFile
        Dim lFullPath As String = Path.Combine(vFolderName, vFileName)
        ' Sets the search's own cancel flag so the search stops producing events.
        If mAppExec.Cancel = True Then
            mFileSys.CancelGetFilesWithEvents = True
            Return
        End If

        ' Attribute describes the item just found, and it is filled because SearchFiles requested
        ' the Attribute option.
        If (mFileSys.Attribute And FileAttributes.Directory) = FileAttributes.Directory Then
            ' フォルダ追加

            Dim lRelativePath As String
            ' With mSearchFolder C:\data\docs and a found folder C:\data\docs\sub, this gives
            ' "\sub", then "/sub", and "/docs/sub" once the archive folder is prefixed.
            lRelativePath = Right(lFullPath, lFullPath.Length - mSearchFolder.Length)
            lRelativePath = lRelativePath.Replace("\", "/")

            If mAchiveFolder.Length > 0 Then
                lRelativePath = "/" & mAchiveFolder & lRelativePath
            End If

            If ExistList(lFullPath, lRelativePath, "1") = False Then
                ' 未処理リストに追加
                AddList(lFullPath, lRelativePath, "1")
            End If
        Else
            ' 親フォルダの追加
            Dim lFolderName As String = Path.GetDirectoryName(lFullPath)
            Dim lRelativePath As String = Right(lFolderName, lFolderName.Length - mSearchFolder.Length)
            If mAchiveFolder <> "" Then
                lRelativePath = "\" & mAchiveFolder & lRelativePath
            End If
            lRelativePath = lRelativePath.Replace("\", "/")

            ' File rows keep the file's full path, and MakeFileEntryName later joins the relative
            ' path with the file name.
            If ExistList(lFullPath, lRelativePath, "2") = False Then
                ' 未処理リストに追加
                AddList(lFullPath, lRelativePath, "2")
            End If
        End If
    End Sub
#End Region
End Class
