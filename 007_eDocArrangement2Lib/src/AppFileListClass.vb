' Keeps a SQLite-backed list of files queued under named jobs, and checks those files before they
' are processed. Each job name maps to an integer id in ProcNo, and every FileList row is keyed by
' that id plus path and file name. Rows also carry an insertion number taken from a counter shared
' by all jobs, and reads return rows in that order. OpenCheckAndSizeCheck reads the list
' repeatedly, reports each file that is missing, locked or still changing size through caller
' callbacks, and deletes it from the list. FileListAfterEdit and FileListGroup have the same shape
' but add Level and group columns; this class only clears them, deletes from them and reads them
' back.
Imports System.Data.SQLite
Imports BelvoRo.Data
Imports BelvoRo.Text

Public Class AppFileListClass

Private Const TABLE_FILE_LIST As String = "FileList"
Private Const TABLE_FILE_LIST_AFTER_EDIT As String = "FileListAfterEdit"
Private Const TABLE_FILE_LIST_GROUP As String = "FileListGroup"
Private Const TABLE_PROC_NO As String = "ProcNo"

#Region "プロパティ"

Private WithEvents mSQL As SQLiteClass '既存SQL（データベースとの接続中かどうかをチェック）

Private mDbFilePath As String 'DBファイルのパス
''' <summary>
''' Holds the No value the next FileList insert receives. It is shared across all job names, starts
''' at 0 even when the database already holds rows, and is reset only by ClearAll(False) or by
''' RemoveFileAll once FileList is empty.
''' </summary>
Private mFileCount As Long

Public Property SQL As SQLiteClass
  Get
    Return mSQL
  End Get
  Set(value As SQLiteClass)
    mSQL = value
  End Set
End Property

Public Property FileCount As Long
  Get
    Return mFileCount
  End Get
  Set(value As Long)
    mFileCount = value
  End Set
End Property
#End Region

''' <summary>
''' The constructor opens the database at the given path and creates any missing tables, so every
''' other method can assume the schema exists.
''' </summary>
Public Sub New(ByVal aDbFilePath As String)
  mDbFilePath = aDbFilePath
  mFileCount = 0
  CreateDatabase()
End Sub


#Region "データベース関連"

''' <summary>
''' Registers this comparer under the name NATURAL as a collation, so SQL can use it in ordering
''' once gp has registered the class.
''' </summary>
<SQLiteFunction(Name:="NATURAL", FuncType:=FunctionType.Collation)>
Public Class SQLiteNaturalComparer
  Inherits SQLiteFunction

  Public Overrides Function Compare(ByVal value1 As String, ByVal value2 As String) As Integer
    ' Ordering is delegated entirely to NaturalSortOrder.CompareOriginal; the sign of its result
    ' decides which string sorts first.
    Return NaturalSortOrder.CompareOriginal(value1, value2)
  End Function
End Class

Public Shared Sub gp()
  ' Registration goes through the System.Data.SQLite function registry rather than through this
  ' instance, so one shared call covers the class.
  SQLiteFunction.RegisterFunction(GetType(SQLiteNaturalComparer))
End Sub

Private Sub CreateDatabase()

  mSQL = New SQLiteClass(mDbFilePath)

  '■必要なテーブル（ProcNo）が無ければ作成
  If Not mSQL.ExistsTable(TABLE_PROC_NO) Then
    ' ProcName is UNIQUE, so each job name gets exactly one id, and AUTOINCREMENT gives ids that
    ' are never reused.
    mSQL.ExecuteNonQuery("create table ProcNo (ProcNo integer primary key AUTOINCREMENT, ProcName TEXT NOT NULL UNIQUE)")
    mSQL.ExecuteNonQuery("create index ProcNoIdx on ProcNo(ProcNo)")
  End If

  '■必要なテーブル（FileList）が無ければ作成
  If Not mSQL.ExistsTable(TABLE_FILE_LIST) Then
    ' Path and FileName have no declared type. Because the primary key is (ProcNo, Path,
    ' FileName), a second insert of the same file under the same job fails with a UNIQUE
    ' constraint error, which AddFileList relies on.
    mSQL.ExecuteNonQuery("create table FileList (ProcNo integer,Path , FileName, No integer, primary key (ProcNo, Path, FileName))")
  End If


  '■必要なテーブル（FileListAfterEdit）が無ければ作成
  If Not mSQL.ExistsTable(TABLE_FILE_LIST_AFTER_EDIT) Then
    ' Level is part of the key here, so the same file may appear once per level for each job; No,
    ' Group1 and Group2 are indexed for ordering and grouping queries.
    mSQL.ExecuteNonQuery("create table FileListAfterEdit (Level, ProcNo integer, Path , FileName, No integer, Group1, Group2, primary key (Level, ProcNo, Path , FileName))")
    mSQL.ExecuteNonQuery("create index FileListAfterEditNo on FileListAfterEdit(No)")
    mSQL.ExecuteNonQuery("create index FileListAfterEditGroup1Index on FileListAfterEdit(Group1)")
    mSQL.ExecuteNonQuery("create index FileListAfterEditGroup2Index on FileListAfterEdit(Group2)")
  End If

  '■必要なテーブル（FileListGroup）が無ければ作成
  If Not mSQL.ExistsTable(TABLE_FILE_LIST_GROUP) Then
    ' Same layout as FileListAfterEdit; ReadCurrentLoopFileList and GetFileListGroupRecordCount
    ' read it one Level at a time.
    mSQL.ExecuteNonQuery("create table FileListGroup (Level, ProcNo integer, Path , FileName, No integer, Group1, Group2, primary key (Level, ProcNo, Path , FileName))")
    mSQL.ExecuteNonQuery("create index FileListGroupNo on FileListGroup(No)")
    mSQL.ExecuteNonQuery("create index FileListGroupGroup1Index on FileListGroup(Group1)")
    mSQL.ExecuteNonQuery("create index FileListGroupGroup2Index on FileListGroup(Group2)")
  End If
End Sub


Public Sub DisConnect()
  mSQL.Disconnect()
End Sub

Public Sub BeginTransaction()
  mSQL.BeginTransaction()
End Sub

Public Sub Commit()
  mSQL.Commit()
End Sub

''' <summary>
''' When aNotClearFileList is False, every row of all four tables is deleted and the No counter
''' restarts at 0. When it is True, only the two edit and group tables are emptied, and the queued
''' files and job ids are kept.
''' </summary>
Public Sub ClearAll(ByVal aNotClearFileList As Boolean)
  If Not aNotClearFileList Then
    With New SqlCreateClass(New SqlModuleSQLite, mSQL)
      .AddTable(TABLE_FILE_LIST)

      mSQL.ExecuteNonQuery(.CreateDelete)
    End With

    Me.mFileCount = 0
  End If

  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_FILE_LIST_AFTER_EDIT)

    mSQL.ExecuteNonQuery(.CreateDelete)
  End With

  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_FILE_LIST_GROUP)

    mSQL.ExecuteNonQuery(.CreateDelete)
  End With

  If Not aNotClearFileList Then
    With New SqlCreateClass(New SqlModuleSQLite, mSQL)
      .AddTable(TABLE_PROC_NO)

      mSQL.ExecuteNonQuery(.CreateDelete)
    End With
  End If
End Sub

Public Sub RemoveFile(ByVal vProcName As String, ByVal vPath As String, ByVal vFile As String)
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    ' Uses the lookup that never inserts, so an unknown job name yields -1 and the delete matches
    ' no row instead of registering the name.
    Dim mProcNo As Integer = GetProcNoSub(vProcName)

    .AddTable(TABLE_FILE_LIST)
    With .Block("and", "条件")
      .AddOperator(TABLE_PROC_NO, "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC)
      .AddOperator("Path", "=", vPath, SqlCreateClass.enumDataType.T_STRING)
      .AddOperator("FileName", "=", vFile, SqlCreateClass.enumDataType.T_STRING)
    End With

    ' The "and" block joins the three conditions, so only the one row matching job, path and file
    ' name is deleted.
    .Where = .Block("条件").CreateWhere

    mSQL.ExecuteNonQuery(.CreateDelete)
  End With
End Sub

Public Sub RemoveFileAll(ByVal vProcName As String)
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    Dim mProcNo As Integer = GetProcNoSub(vProcName)

    .AddTable(TABLE_FILE_LIST)
    .Block("and", "条件").AddOperator(TABLE_PROC_NO, "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC)

    .Where = .Block("条件").CreateWhere

    mSQL.ExecuteNonQuery(.CreateDelete)
  End With

  ' No numbering restarts from 0 for later inserts once no job has queued files.
  If GetFileListRecordCount() = 0 Then Me.mFileCount = 0
End Sub


''' <summary>
''' Deletes every edited row for the job across all levels; unlike RemoveFileAll it leaves the No
''' counter unchanged.
''' </summary>
Public Sub RemoveFileAfterEditAll(ByVal vProcName As String)

  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    Dim mProcNo As Integer = GetProcNoSub(vProcName)

    .AddTable(TABLE_FILE_LIST_AFTER_EDIT)
    .Block("and", "条件").AddOperator(TABLE_PROC_NO, "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC)

    .Where = .Block("条件").CreateWhere

    mSQL.ExecuteNonQuery(.CreateDelete)
  End With

End Sub

''' <summary>
''' Looks the name up, inserts it if absent, then looks it up again so the id comes from the
''' database's AUTOINCREMENT. Example: an unseen name "jobA" gives -1, is inserted, and the second
''' lookup returns its new id.
''' </summary>
Public Function GetProcNo(ByVal vProcName As String) As Integer
  Dim mProcNo As Integer = GetProcNoSub(vProcName)

  If mProcNo = -1 Then
    AddProcName(vProcName)

    mProcNo = GetProcNoSub(vProcName)
  End If

  Return mProcNo
End Function

''' <summary>
''' Returns the id for the name, or -1 when no row matches, because res keeps its initial value if
''' ReadOnce never calls the callback.
''' </summary>
Private Function GetProcNoSub(ByVal vProcName As String) As Integer
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    Dim res As Integer = -1

    .AddTable(TABLE_PROC_NO)
    .PushItem(TABLE_PROC_NO)

    .Block("and", "条件").AddOperator("ProcName", "=", vProcName, SqlCreateClass.enumDataType.T_STRING)

    .Where = .Block("条件").CreateWhere

    ' ReadOnce hands the first matching row to the callback; with ProcName UNIQUE there is at most
    ' one row.
    mSQL.ReadOnce(.CreateSelect, Sub(args As BaseDatabase.EventArgsRead)
                                   res = args.Field.GetInt32(TABLE_PROC_NO)
                                 End Sub)

    Return res
  End With

End Function

''' <summary>
''' Only ProcName is given; ProcNo is filled by AUTOINCREMENT. Inserting a name that already exists
''' fails on the UNIQUE constraint, which is why GetProcNo checks first.
''' </summary>
Private Sub AddProcName(ByVal vProcName As String)
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_PROC_NO)

    .PushItemAndValue("ProcName", vProcName, SqlCreateClass.enumDataType.T_STRING)

    mSQL.ExecuteNonQuery(.CreateInsert)
  End With
End Sub

Public Sub AddFileList(ByVal aProcName As String, ByVal aPath As String, ByVal aFileName As String, Optional ByVal aCheck As Func(Of Boolean) = Nothing)
  ' The optional aCheck predicate is evaluated only here, and a False result skips the insert and
  ' leaves the job id unregistered.
  If aCheck Is Nothing OrElse aCheck.Invoke Then
    Dim mProcNo As Integer = GetProcNo(aProcName)

    With mSQL
      Dim sqlCreate As New SqlCreateClass(New SqlModuleSQLite, mSQL)
      sqlCreate.AddTable(TABLE_FILE_LIST)
      sqlCreate.PushItemAndValue(TABLE_PROC_NO, mProcNo, SqlCreateClass.enumDataType.T_STRING)
      sqlCreate.PushItemAndValue("Path", aPath, SqlCreateClass.enumDataType.T_STRING)
      sqlCreate.PushItemAndValue("FileName", aFileName, SqlCreateClass.enumDataType.T_STRING)
      ' No is the counter's value before the insert. Example: with mFileCount at 5 the row gets No
      ' 5 and the counter becomes 6.
      sqlCreate.PushItemAndValue("No", mFileCount, SqlCreateClass.enumDataType.T_STRING)

      Try
        .ExecuteNonQuery(sqlCreate.CreateInsert)

        ' The counter advances only after a successful insert, so a rejected duplicate does not
        ' consume a number.
        mFileCount += 1
      Catch ex As Exception
        ' A duplicate of (job, path, file name) is silently ignored; any other database error is
        ' rethrown.
        If ex.Message.IndexOf("UNIQUE constraint failed") < 0 Then
          Throw ex
        End If
      End Try
    End With
  End If
End Sub

Public Sub ReadFileList(ByVal procName As String, ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)
  ' GetProcNo registers the job name if it is unknown, so reading a list for a new name creates
  ' its ProcNo row and then returns no files.
  Dim mProcNo As Integer = GetProcNo(procName)

  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_FILE_LIST)
    .PushItem("*")

    .Block("and", "条件").AddOperator(TABLE_PROC_NO, "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC)

    .Where = .Block("条件").CreateWhere

    ' Ordering by No returns files in the order they were added across all jobs.
    .OtherOption = "order by No asc"

    mSQL.Read(.CreateSelect, readLoopBlock)
  End With
End Sub

''' <summary>
''' Streams every FileListGroup row of the given level to readLoopBlock in No order; no job filter
''' is applied.
''' </summary>
Public Sub ReadCurrentLoopFileList(ByVal vLevel As Integer, ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_FILE_LIST_GROUP)
    .PushItem("*")

    .Block("and", "条件").AddOperator("Level", "=", vLevel, SqlCreateClass.enumDataType.T_STRING)

    .Where = .Block("条件").CreateWhere
    .OtherOption = "order by No asc"

    mSQL.Read(.CreateSelect, readLoopBlock)
  End With
End Sub

''' <summary>
''' Counts FileListGroup rows of one level, across all jobs.
''' </summary>
Public Function GetFileListGroupRecordCount(ByVal vLevel As Integer) As Integer
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_FILE_LIST_GROUP)
    .PushItem("count(*)")

    .Block("and", "条件").AddOperator("Level", "=", vLevel, SqlCreateClass.enumDataType.T_STRING)
    .Where = .Block("条件").CreateWhere

    Return mSQL.GetRecordCount(.CreateSelect)
  End With
End Function

''' <summary>
''' Counts FileList rows of every job, with no filter; RemoveFileAll uses it to decide whether to
''' reset the counter.
''' </summary>
Public Function GetFileListRecordCount() As Integer
  With New SqlCreateClass(New SqlModuleSQLite, mSQL)
    .AddTable(TABLE_FILE_LIST)
    .PushItem("count(*)")

    Return mSQL.GetRecordCount(.CreateSelect)
  End With
End Function

#End Region


#Region "データベース関連（ファイルチェック）"

''' <summary>
''' Runs an optional lock check and then an optional size-stability check on the job's queued files,
''' with time limits in seconds. Each failing file is passed to the matching error callback, with
''' the full path and a situation of "notExists", "locked" or "differentSize", and is removed from
''' FileList. Files that pass stay queued.
''' </summary>
Public Sub OpenCheckAndSizeCheck(ByVal fileListProcName As String, _
                                 Optional ByVal openCheck As Boolean = False, Optional ByVal openCheckTime As Integer = 3, _
                                 Optional ByVal openCheckMessageNotice As Action(Of String) = Nothing, Optional ByVal openCheckMessageError As Action(Of String, String) = Nothing, _
                                 Optional ByVal sizeCheck As Boolean = False, Optional ByVal sizeCheckTime As Integer = 3, _
                                 Optional ByVal sizeCheckMessageNotice As Action(Of String) = Nothing, Optional ByVal sizeCheckMessageError As Action(Of String, String) = Nothing, _
                                 Optional ByVal cancelInstruction As Func(Of Boolean) = Nothing)

  ' FileCount is a Long used as a condition, so any nonzero counter runs the checks and 0 skips
  ' everything, including the cancel cleanup at the end.
  If FileCount Then
    '■進捗チェック用設定

    '各巡の間に置くインターバル
    Dim interval As Long = 200 'ミリ秒

    '空のイベントで初期化
    With Me
      ' Missing callbacks are replaced with no-op delegates so the loops below can invoke them
      ' without null checks.
      If openCheckMessageNotice Is Nothing Then openCheckMessageNotice = Sub(fileName As String)
                                                                         End Sub
      If openCheckMessageError Is Nothing Then openCheckMessageError = Sub(fileName As String, situation As String)
                                                                       End Sub

      If sizeCheckMessageNotice Is Nothing Then sizeCheckMessageNotice = Sub(fileName As String)
                                                                         End Sub
      If sizeCheckMessageError Is Nothing Then sizeCheckMessageError = Sub(fileName As String, situation As String)
                                                                       End Sub
      ' The default cancel predicate never cancels.
      If cancelInstruction Is Nothing Then cancelInstruction = Function() False
    End With


    ' progressTimer runs across both checks, and both deadlines are measured against it.
    Dim progressTimer As Stopwatch = Stopwatch.StartNew()


    '■ファイルオープンチェック
    If openCheck Then
      ' The deadline counts from the start of the whole method. Example: openCheckTime 3 gives
      ' 3000 ms.
      Dim openCheckTimeMax As Long = openCheckTime * 1000  '開始からopenCheckTime[秒]以内に処理を完了する
      Dim openCheckError As New List(Of Dictionary(Of String, String))
      Dim openCheckErrorNumbers As Integer


      Dim openCheckLoop As Integer = 0
      Dim openCheckTimer As Stopwatch = Stopwatch.StartNew

      '●１巡目：オープン確認
      ReadFileList(fileListProcName,
                   Sub(args As BaseDatabase.EventArgsRead)
                     ' Cancellation is polled only when the counter is a multiple of 10, that is
                     ' before rows 0, 10, 20 and so on, to limit calls to the predicate.
                     If openCheckErrorNumbers Mod 10 = 0 AndAlso cancelInstruction() Then
                       args.Cancel = True
                       Exit Sub
                     End If

                     Dim fileInfo As New Dictionary(Of String, String) From {
                       {"Path", args.Field.GetString("Path")},
                       {"FileName", args.Field.GetString("FileName")}
                     }
                     Dim filePath As String = IO.Path.Combine(fileInfo("Path"), fileInfo("FileName"))

                     openCheckMessageNotice.Invoke(filePath)

                     If IO.File.Exists(filePath) Then
                       Try
                         ' An exclusive read-write open fails while another handle holds the file,
                         ' and any failure here puts the file on the retry list.
                         Using fs = New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                           ' On platforms where the exclusive open succeeds despite another
                           ' process's handle, the /proc scan supplies the same lock signal by
                           ' throwing.
                           If IsOpenInOtherProcess(filePath) Then Throw New IO.IOException(filePath)
                         End Using
                       Catch ex As Exception
                         openCheckError.Add(fileInfo)
                       End Try
                     Else
                       ' Missing files are reported and dropped at once rather than retried.
                       openCheckMessageError.Invoke(filePath, "notExists")
                       RemoveFile(fileListProcName, fileInfo("Path"), fileInfo("FileName"))
                     End If

                     openCheckErrorNumbers += 1
                   End Sub)
      openCheckLoop += 1

      '残りがある場合はタイムアウトまでチェック
      While openCheckError.Count > 0 AndAlso progressTimer.ElapsedMilliseconds < openCheckTimeMax
        Dim newCheck As List(Of Dictionary(Of String, String))
        ' The failures are copied and the list cleared, so each retry pass refills openCheckError
        ' only with files that are still locked.
        With openCheckError
          newCheck = .ToList
          .Clear()
        End With

        'インターバル中は待機
        Dim openCheckTimerWait As Long = (interval - openCheckTimer.ElapsedMilliseconds)
        If openCheckTimerWait > 0 Then Task.Delay(TimeSpan.FromMilliseconds(openCheckTimerWait)).Wait()

        openCheckErrorNumbers = 0
        openCheckTimer.Restart()

        '●２巡目以降：オープン確認
        For Each fileInfo As Dictionary(Of String, String) In newCheck
          ' On cancel, control jumps to the final report. Files of this pass not yet reached are
          ' in neither list, so they are not reported.
          If openCheckErrorNumbers Mod 10 = 0 AndAlso cancelInstruction() Then GoTo stp_ReadFileList

          Dim filePath As String = IO.Path.Combine(fileInfo("Path"), fileInfo("FileName"))

          If IO.File.Exists(filePath) Then
            Try
              Using fs = New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                If IsOpenInOtherProcess(filePath) Then Throw New IO.IOException(filePath)
              End Using
            Catch ex As Exception
              openCheckError.Add(fileInfo)
            End Try
          Else
            openCheckMessageError.Invoke(filePath, "notExists")
            RemoveFile(fileListProcName, fileInfo("Path"), fileInfo("FileName"))
          End If

          openCheckErrorNumbers += 1
        Next

        openCheckLoop += 1
      End While

      '●タイムアウト時処理（残りはエラーとして報知）
stp_ReadFileList:
      ' Whatever is still in openCheckError after the deadline or a cancel is reported as "locked"
      ' and removed.
      openCheckErrorNumbers = 0

      For Each fileInfo As Dictionary(Of String, String) In openCheckError
        If openCheckErrorNumbers Mod 10 = 0 AndAlso cancelInstruction() Then Exit For

        Dim filePath As String = IO.Path.Combine(fileInfo("Path"), fileInfo("FileName"))

        openCheckMessageError(filePath, "locked")
        RemoveFile(fileListProcName, fileInfo("Path"), fileInfo("FileName"))

        openCheckErrorNumbers += 1
      Next
    End If

    '■ファイルサイズチェック
    If sizeCheck Then
      '処理の流れ：
      '　1）開始からsizeCheckTime[秒]の間（最低2巡）ファイルサイズを取得し、sizeList(ファイル順)に追加：初回のみsizeCheckMessageNotice
      '　2）取得したサイズが初回と異なるファイルを報知：sizeCheckMessageError(保存フォルダへのフルパス, "differentSize")
      Dim sizeCheckTimeMax As Long = progressTimer.ElapsedMilliseconds + sizeCheckTime * 1000  '開始からsizeCheckTime[秒]以内に処理を完了
      Dim sizeCheckErrorNumbers As Integer
      Dim sizeList As New Dictionary(Of String, List(Of Long))
      Dim lockedFile As New List(Of Dictionary(Of String, String))
      Dim alreadyError As New Dictionary(Of String, Boolean)
      Dim timeCheckLoop As Integer = 0
      ' The size window begins when the open check ends, because sizeCheckTimeMax adds
      ' sizeCheckTime seconds to the elapsed time already on progressTimer. sizeList collects one
      ' length per pass for each full path.
      Dim sizeCheckTimer As Stopwatch = Stopwatch.StartNew

      '●各巡：ファイルサイズ一覧作成
      While progressTimer.ElapsedMilliseconds < sizeCheckTimeMax OrElse timeCheckLoop < 2
        ' The wait is skipped before the first pass and otherwise keeps passes interval ms apart,
        ' as in the open check.
        Dim waitTime As Long = interval - sizeCheckTimer.ElapsedMilliseconds

        'インターバル内ならば待機
        If 0 < timeCheckLoop AndAlso 0 < waitTime Then Task.Delay(TimeSpan.FromMilliseconds(waitTime)).Wait()

        sizeCheckErrorNumbers = 0
        sizeCheckTimer.Restart()

        ReadFileList(fileListProcName,
                     Sub(args As BaseDatabase.EventArgsRead)
                       If sizeCheckErrorNumbers Mod 10 = 0 AndAlso cancelInstruction() Then
                         args.Cancel = True
                         Exit Sub
                       End If


                       Dim fileInfo As New Dictionary(Of String, String) From {
                         {"Path", args.Field.GetString("Path")},
                         {"FileName", args.Field.GetString("FileName")}
                      }
                       Dim filePath As String = IO.Path.Combine(fileInfo("Path"), fileInfo("FileName"))

                       ' The notice callback fires once per file, only during the first pass.
                       If timeCheckLoop = 0 Then
                         sizeCheckMessageNotice.Invoke(filePath)
                       End If

                       '一覧作成
                       If Not sizeList.ContainsKey(filePath) Then  'sizeと一覧の整合性担保
                         sizeList.Add(filePath, New List(Of Long))
                       End If

                       Try
                         ' If the length cannot be read, no size is appended for that pass.
                         sizeList(filePath).Add(New IO.FileInfo(filePath).Length)
                       Catch ex As Exception
                         ' A failed size read counts as an error only when the file no longer
                         ' exists; alreadyError keeps the report and removal to one per file.
                         ' Other failures just leave a gap in that file's size list.
                         If Not alreadyError.ContainsKey(filePath) AndAlso Not IO.File.Exists(filePath) Then
                           alreadyError(filePath) = True
                           sizeCheckMessageError(filePath, "notExists")
                           RemoveFile(fileListProcName, fileInfo("Path"), fileInfo("FileName"))
                         End If
                       End Try

                       sizeCheckErrorNumbers += 1
                     End Sub)

        timeCheckLoop += 1
      End While

      '●サイズ差分確認
      sizeCheckErrorNumbers = 0

      ReadFileList(fileListProcName,
                   Sub(args As BaseDatabase.EventArgsRead)
                     If sizeCheckErrorNumbers Mod 10 = 0 AndAlso cancelInstruction() Then
                       args.Cancel = True
                       Exit Sub
                     End If

                     Dim fileInfo As New Dictionary(Of String, String) From {
                       {"Path", args.Field.GetString("Path")},
                       {"FileName", args.Field.GetString("FileName")}
                     }
                     Dim filePath As String = IO.Path.Combine(fileInfo("Path"), fileInfo("FileName"))

                     ' Files already reported missing are skipped and do not advance the cancel
                     ' counter.
                     If Not alreadyError.ContainsKey(filePath) Then
                       If sizeList.ContainsKey(filePath) Then
                         Dim items = sizeList(filePath)

                         If items IsNot Nothing AndAlso 0 < items.Count Then
                           Dim isSame As Boolean = True

                           ' Every recorded size is compared with the first. Example: sizes 100,
                           ' 100, 150 mark the file as changing, while 100, 100, 100 keep it.
                           For Each item In items
                             If items(0) <> item Then
                               isSame = False
                               Exit For
                             End If
                           Next

                           ' lockedFile is filled during the read and acted on afterwards, so
                           ' removals do not happen while this read is in progress.
                           If Not isSame Then lockedFile.Add(fileInfo)
                         End If
                       End If

                       sizeCheckErrorNumbers += 1
                     End If
                   End Sub)


      '●サイズが変化したファイルをエラーとして報知

      sizeCheckErrorNumbers = 0

      ' Files whose size changed are reported as "differentSize" and removed; the cancel predicate
      ' can stop this partway through.
      For Each fileInfo As Dictionary(Of String, String) In lockedFile
        If sizeCheckErrorNumbers Mod 10 = 0 AndAlso cancelInstruction() Then Exit For

        Dim filePath As String = IO.Path.Combine(fileInfo("Path"), fileInfo("FileName"))

        sizeCheckMessageError(filePath, "differentSize")
        RemoveFile(fileListProcName, fileInfo("Path"), fileInfo("FileName"))

        sizeCheckErrorNumbers += 1
      Next
    End If


    '■キャンセル指示時処理
    If cancelInstruction() Then
      RemoveFileAll(fileListProcName)  '該当ファイルに関する追加処理は新規に行うため、ファイルリストからは全て削除
    End If
  End If
End Sub

''' <summary>
''' Binds the C library readlink. It writes the link target into the buffer without a terminator and
''' returns its byte length, or -1 on failure.
''' </summary>
<Runtime.InteropServices.DllImport("libc")>
Private Shared Function readlink(ByVal aPath As String, ByVal aBuffer As Byte(), ByVal aSize As Integer) As Integer
End Function

''' <summary>
''' Off Windows, FileShare.None binds only inside one process: there a file counts as open while a link
''' in another process's /proc/&lt;pid&gt;/fd points to it.
''' </summary>
Private Shared Function IsOpenInOtherProcess(ByVal aPath As String) As Boolean
  ' Without /proc/self/fd, as on Windows, the scan is skipped and the file is treated as not held
  ' elsewhere.
  If Not IO.Directory.Exists("/proc/self/fd") Then Return False
  ' The target is made absolute because fd links in /proc resolve to absolute paths; 4096 bytes
  ' bound each link read.
  Dim target As String = IO.Path.GetFullPath(aPath), self As String = CStr(Diagnostics.Process.GetCurrentProcess().Id), buffer(4095) As Byte
  For Each pidFolder As String In IO.Directory.GetDirectories("/proc")
    ' Only numeric directories under /proc are processes, and this process's own descriptors are
    ' skipped because the caller's own FileStream would otherwise match.
    If Not IsNumeric(IO.Path.GetFileName(pidFolder)) OrElse IO.Path.GetFileName(pidFolder) = self Then Continue For
    Try
      ' A process that cannot be inspected or has exited throws here, and it is skipped by the
      ' empty Catch.
      For Each fd As String In IO.Directory.GetFiles(pidFolder & "/fd")
        Dim length As Integer = readlink(fd, buffer, buffer.Length)
        ' The first descriptor in any other process whose target bytes, decoded as UTF-8, equal
        ' the path ends the scan with True.
        If length > 0 AndAlso Text.Encoding.UTF8.GetString(buffer, 0, length) = target Then Return True
      Next
    Catch ex As Exception
    End Try
  Next
  ' Reached only when no readable descriptor of another process points to the file.
  Return False
End Function

#End Region

End Class
