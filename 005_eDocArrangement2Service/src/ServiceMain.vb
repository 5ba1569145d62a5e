' Runs as a Windows service that checks a schedule once a second and runs configured batch
' processes when they come due. StartProc loads the settings databases, takes a lock file, checks
' the licence and temp folder, and initialises the document library and the cancel thread. It then
' builds the shared gSchedule from the settings tree and starts the timer; any failure is logged
' and the service stops itself shortly after. Each tick hands TimerProc to a pool task, and
' mIsRunning, guarded by mLockForTimer, lets only one pass work through due jobs, each run by
' Execute. OnStop waits for that pass before running the end macro and releasing the lock.
Imports eDocArrangement2Lib
Imports BelvoRo.DocuWorks
Imports System.Threading
Imports System.Configuration.Install
Imports System.ServiceProcess
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class ServiceMain
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Raises Elapsed every 1000 ms once StartProc has finished; OnStart adds the handler and
    ''' EndProc removes it.
    ''' </summary>
    Private Timer1 As New System.Timers.Timer
    ''' <summary>
    ''' Declared WithEvents so its eMessageOut reaches mMsg_eMessageOut; Execute replaces it with a
    ''' new object for each run.
    ''' </summary>
    Private WithEvents mMsg As MessageControlClass
    ''' <summary>
    ''' Holds the exec of the current or last run so the cancel callbacks can set its flags; the
    ''' null-conditional checks cover the time before any run.
    ''' </summary>
    Private mAppExec As AppExecClass
    Private mRunBatchName As String
    Private mRunScheduleKey As String
    Private mFileList As AppFileListClass
    ''' <summary>
    ''' Path of the per-run file-list database; Execute deletes it after each run and EndProc
    ''' deletes it again if it was left behind.
    ''' </summary>
    Private mDbFilePath As String
    ''' <summary>
    ''' True while a TimerProc pass is working through due jobs; EndProc polls it before tearing
    ''' down.
    ''' </summary>
    Private mIsRunning As Boolean = False
    ''' <summary>
    ''' Once set, a running pass stops before its next job and later ticks return at once.
    ''' </summary>
    Private mStopFlag As Boolean = False
    Private mLockWatching As LockDbClass
    ''' <summary>
    ''' Guards only the check-and-set of mIsRunning in TimerProc.
    ''' </summary>
    Private mLockForTimer As New Object
    Private mWriteRunTimeErrorToEventLog As Boolean = False
    Private mAppMacroWhenNotExecuting As AppMacroWhenNotExecutingClass
    ''' <summary>
    ''' Stays True unless StartProc lands in its catch; OnStop reads it to decide whether there is
    ''' anything to tear down.
    ''' </summary>
    Private mStartProcSuccess As Boolean = True

    Protected Overrides Sub OnStart(ByVal args() As String)
        Try
            Call CommonLibClass.SetGregorianCalendar()
            ' The handler is attached before StartProc because StartProc starts the timer as its
            ' last step.
            AddHandler Timer1.Elapsed, AddressOf Timer1_Elapsed
            Call StartProc()
        Catch ex As Exception
            WriteEventLogError(ex)
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        ' After a failed start the lock and resident threads may not exist, so EndProc is skipped;
        ' this stop was requested from StartProc's catch.
        If mStartProcSuccess = False Then
            Return
        End If

        Try
            Call EndProc()
        Catch ex As Exception
            WriteEventLogError(ex)
        End Try
    End Sub
    Private Sub StartProc()
        Try
            Dim vAct = Sub()
                           Call AppCommonClass.SetIniFile(True, False)
                           Call AppCommonClass.SetScheduleIniFile(True)
                       End Sub
            ' The settings are loaded inside CatchDatabaseLockStatus; False means the database was
            ' locked, and the message blames an open settings screen.
            If AppCommonClass.CatchDatabaseLockStatus(vAct) = False Then
                Throw New Exception("eDocArrangement2の設定画面が開かれている可能性があります。設定画面を閉じてください。")
            End If

            ' An empty settings tree after loading is taken to mean the database file is missing.
            If gConfig.Count = 0 Then
                Throw New Exception("eDocArrangement2.dbが見つかりません。eDocArrangement2 Schedulerの設定の共通設定から「設定ファイルをAllUsersフォルダにコピーする」にチェックをいれてOKを押してください。")
            End If
            If gConfigSchedule.Count = 0 Then
                Throw New Exception("eDocArrangement2Schedule.dbが見つかりません。eDocArrangement2 Schedulerの設定の共通設定から「設定ファイルをAllUsersフォルダにコピーする」にチェックをいれてOKを押してください。")
            End If

            ' Every level must exist with the expected type and the value must be exactly "False"
            ' (the box unticked). Otherwise runtime errors stay out of the event log.
            If gConfigSchedule.Exists("Home") Then
                If gConfigSchedule.DataType("Home") = TreeDBClass.eDataType.Thread Then
                    Dim vTH_Home As TreeDBClass = gConfigSchedule.Thread("Home")
                    If vTH_Home.Exists("HomeType") Then
                        If vTH_Home.DataType("HomeType") = TreeDBClass.eDataType.Thread Then
                            Dim vTH_HomeType As TreeDBClass = vTH_Home.Thread("HomeType")
                            If vTH_HomeType.Exists("chkDoNotOutputEventLog") Then
                                If vTH_HomeType.DataType("chkDoNotOutputEventLog") = TreeDBClass.eDataType.Thread Then
                                    Dim vTH_CheckBox As TreeDBClass = vTH_HomeType.Thread("chkDoNotOutputEventLog")
                                    If vTH_CheckBox.Exists("Checked") Then
                                        If vTH_CheckBox.DataType("Checked") = TreeDBClass.eDataType.StringData Then
                                            If vTH_CheckBox.DataValue("Checked") = "False" Then
                                                mWriteRunTimeErrorToEventLog = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The watching.db file in the common data folder is locked for the whole life of the
            ' service and unlocked only at the end of EndProc, so other processes that use it are
            ' held off.
            Dim vWatchingFilePath As String = IO.Path.Combine(AppCommonClass.CreateTempFolderInAllusers(AppCommonClass.TempFolderName.CommonData), "watching.db")
            mLockWatching = New LockDbClass(vWatchingFilePath)
            If mLockWatching.DoLock() = False Then
                Throw New Exception("・eDocArrangement2の設定画面が開かれている" & vbCrLf &
                    "・eDocArrangement2で設定を実行している" & vbCrLf &
                    "・eDocArrangement2 Schedulerがスケジュール実行中" & vbCrLf &
                    "・eDocArrangement2 Schedulerのスケジュール設定画面を開いている" & vbCrLf &
                    vbCrLf &
                    "などの可能性があります。" & vbCrLf &
                    "複数ユーザーがログオンしている環境では、他のユーザーが上記の操作を行っている可能性があります。" & vbCrLf &
                    vbCrLf &
                    "eDocArrangement2の設定画面を開いている場合は設定画面を閉じてください。" & vbCrLf &
                    "eDocArrangement2で設定を実行している場合は実行を終了してください。" & vbCrLf &
                    "eDocArrangement2 Schedulerのスケジュール設定画面を開いている場合はスケジュール設定画面を閉じてください。" & vbCrLf &
                    "eDocArrangement2 Schedulerがスケジュール実行中の場合はスケジュール実行を終了してください。")
            End If

            ' An empty result means the licence check passed; a message containing the
            ' trial-period text is only logged and start-up goes on, and any other message aborts
            ' the start.
            Dim vLicenseResult As String = AppCommonClass.CheckProductID()
            If vLicenseResult <> "" Then
                If 0 <= vLicenseResult.IndexOf("試用期間中です。") Then
                    WriteEventLogError(vLicenseResult)
                Else
                    Throw New Exception(vLicenseResult)
                End If
            End If

            ' TimerProc later calls CompareLaunchDateTime before each job and shuts the service
            ' down when it returns False.
            If AppCommonClass.WriteLaunchDateTimeForScheduler() = False Then
                Throw New Exception("eDocArrangement2、または、eDocArrangement2 Schedulerの設定画面が開かれている可能性があります。設定画面を閉じてください。")
            End If

            'ワーク一時フォルダーが無効な場合は、初期化処理中に警告する
            Call AppCommonClass.GetTempFolder("", False)
            ' The GetTempFolder call above evaluates the configured folder; the flag it leaves
            ' decides whether start-up fails here.
            If AppCommonClass.InvalidTemporaryFolderHasBeenSpecified = True Then
                Dim vAppTempFolder As String = AppCommonClass.GetSpecifiedTempFolder()
                Throw New Exception("指定されている一時フォルダー """ & vAppTempFolder & """ が無効な為、" &
                                                "eDocArrangement2 Service の起動に失敗しました。" & vbCrLf &
                                                vbCrLf &
                                                "使用可能な一時フォルダーは、ローカルドライブを絶対パスで指定したフォルダーです。" & vbCrLf &
                                                vbCrLf &
                                                "設定画面の共通設定で指定した一時フォルダーを確認してください。")
            End If

            'DW関連の初期化
            Try
                'DWVersionチェック
                BelvoRo.DocuWorks.CheckVersionExceptionOnlyUnexpectedErrors()
            Catch ex As Exception
                ' Each document-library step has its own Try, so a failure is logged and the
                ' remaining steps and start-up still go ahead.
                WriteEventLogError(ex)
            End Try
            Try
                'DocuWorks.WorkFolder設定
                BelvoRo.DocuWorks.WorkFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.DocuWorksWorkFolder)
            Catch ex As Exception
                WriteEventLogError(ex)
            End Try
            Try
                'STAスレッド
                BelvoRo.DocuWorks.InitializeResidentStaThread()
            Catch ex As Exception
                WriteEventLogError(ex)
            End Try
            Try
                '注釈削除エラー対策
                BelvoRo.DocuWorks.CountermeasuresForAnnotationDeletionError()
            Catch ex As Exception
                WriteEventLogError(ex)
            End Try

            '「中止」対応
            AppCommonClass.ManagingCancel.InitializeResidentThread(AppCommonClass.ManagingCancel.ApplicationType.Service)
            ' The first callback sets FileLoopCancel and the second sets Cancel, each only while
            ' an exec is running; Execute checks both flags after Exec returns and stops the
            ' service if either is set.
            AppCommonClass.ManagingCancel.RegisterCancelMethod(
                Sub()
                    If mAppExec?.IsRunning Then
                        mAppExec.FileLoopCancel = True
                    End If
                End Sub,
                Sub()
                    If mAppExec?.IsRunning Then
                        'ユーザーが中止した場合に実行される処理
                        mAppExec.Cancel = True
                    End If
                End Sub)

            'スケジュール実行中実行されないマクロ
            mAppMacroWhenNotExecuting = New AppMacroWhenNotExecutingClass(Nothing, True) With {
                .OutputErrorExceptionMethod = AddressOf WriteEventLogError
            }

            'スレッド起動前に1回実行
            Call mAppMacroWhenNotExecuting.ExecuteMacroWhenMonitoringStarts()

            ' The schedule is built before the timer starts, so the first tick already finds
            ' gSchedule set.
            Call SetSchedule()
            With Timer1
                .Interval = 1000
                .Start()
            End With
        Catch ex As Exception
            ' The service is stopped from a separate task after a 100 ms delay so OnStart can
            ' return first; OnStop then sees mStartProcSuccess False and returns without EndProc.
            WriteEventLogError(ex)
            'スレッドが準備ができてないのでStopに処理を戻す
            mStartProcSuccess = False

            Task.Run(Sub()
                         Task.Delay(100).Wait()
                         Me.Stop()
                     End Sub)
        End Try

    End Sub
    Private Sub EndProc()
        Try
            ' If the box is unticked ("False") the flag makes a running pass quit before its next
            ' job. If it is ticked, the pass finishes its remaining due jobs, because only the
            ' timer is stopped. A missing node throws and is treated like the unticked case.
            If gConfigSchedule.Thread("Home").Thread("HomeType").Thread("chkCommonStopAfterProcessing").DataValue("Checked") = "False" Then
                mStopFlag = True
            End If
        Catch ex As Exception
            mStopFlag = True
        End Try
        With Timer1
            .Stop()
            .Enabled = False
        End With
        RemoveHandler Timer1.Elapsed, AddressOf Timer1_Elapsed
        ' Waits for the current TimerProc pass; mIsRunning is cleared in TimerProc's Finally or by
        ' Execute on cancel.
        Do While mIsRunning
            CommonLibClass.Sleep(1000)
        Loop
        '終了時は最後にのみ一度実行する
        mAppMacroWhenNotExecuting.ExecuteMacroWhenMonitoringEnds()
        AppCommonClass.ManagingCancel.FinalizeResidentThread()
        Try
            'STAスレッドの終了
            BelvoRo.DocuWorks.FinalizeResidentStaThread()
        Catch ex As Exception
            WriteEventLogError(ex)
        End Try
        Try
            ' Covers a file-list database left by a run that was interrupted; delete errors are
            ' swallowed so shutdown continues.
            If mDbFilePath <> "" AndAlso File.Exists(mDbFilePath) = True Then
                FileSystemClass.DeleteFile(mDbFilePath, 5)
                FileSystemClass.DeleteFolder(Path.GetDirectoryName(mDbFilePath), 5)
            End If
        Catch ex As Exception
        End Try
        ' Released last, after everything that used the settings has finished.
        mLockWatching.DoUnlock()
        mLockWatching.Dispose()
    End Sub
    Private Sub SetSchedule()
        ' Rebuilt from scratch, so only schedules present in the settings tree at start-up are
        ' registered.
        gSchedule = New ScheduleClass
        Dim vSchedule As String
        With gConfigSchedule.Thread("Home")
            For Each vKey In .Keys
                If .DataType(vKey) = TreeDBClass.eDataType.Thread Then
                    If .Thread(vKey).Exists("Tag") = True Then
                        ' Only child threads of Home tagged "ScheduleType" are schedules; a
                        ' schedule with neither radio button checked registers no job.
                        If .Thread(vKey).DataValue("Tag") = "ScheduleType" Then
                            With .Thread(vKey).Thread("ScheduleType")
                                If .Thread("rdoScheduleInterval").DataValue("Checked") = "True" Then
                                    ' Hour, minute and second texts are joined with colons, so
                                    ' "1", "30" and "0" give "1:30:0", which ChangeSecond converts
                                    ' before the interval job is entered.
                                    vSchedule = .Thread("txtIntervalHour").DataValue("Text") & ":" & .Thread("txtIntervalMinute").DataValue("Text") & ":" & .Thread("txtIntervalSecond").DataValue("Text")
                                    Dim vJobName As DataClass = gSchedule.EntryJob(vKey, ScheduleClass.enumTimerType.Interval, gSchedule.ChangeSecond(vSchedule))
                                    With .Thread("lstOutInterval")
                                        If .Exists("List") Then
                                            With .Thread("List")
                                                For Each vKey0 In .Keys
                                                    ' Each entry of lstOutInterval is attached to the
                                                    ' interval job just entered through AddNoExec.
                                                    gSchedule.AddNoExec(vJobName, .DataValue(vKey0))
                                                Next
                                            End With
                                        End If
                                    End With
                                ElseIf .Thread("rdoScheduleTime").DataValue("Checked") = "True" Then
                                    With .Thread("lstTime")
                                        If .Exists("List") Then
                                            With .Thread("List")
                                                For Each vKey1 In .Keys
                                                    ' One fixed-time job is entered per list entry under
                                                    ' the same schedule key, with ":00" appended, so an
                                                    ' entry stored as 09:30 becomes 09:30:00.
                                                    gSchedule.EntryJob(vKey, ScheduleClass.enumTimerType.FixedTime, .DataValue(vKey1) & ":00")
                                                Next
                                            End With
                                        End If
                                    End With
                                End If
                            End With
                        End If
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Returns the key of the first Node under BatchList whose Text equals the name, or "" when
    ''' none matches.
    ''' </summary>
    Private Function GetBatchKey(ByVal vName As String) As String
        With gConfig.Thread("Home").Thread("BatchList")
            For Each vKey In .Keys
                If .DataType(vKey) = TreeDBClass.eDataType.Thread Then
                    With .Thread(vKey)
                        If .DataValue("ThreadType") = "Node" Then
                            If vName = .DataValue("Text") Then
                                Return vKey
                            End If
                        End If
                    End With
                End If
            Next
        End With
        Return ""
    End Function
    Private Function GetSchedeleState(ByVal vName As String) As String
        Try
            ' A missing SchedeleState branch or a missing 状態 value both count as "無効", so the
            ' schedule does not run.
            If gConfigCommon.Exists("SchedeleState") = False Then
                Return "無効"
            End If
            With gConfigCommon.CreateThread("SchedeleState").CreateThread(vName)
                ' The cached value is dropped first so the check reads the stored state.
                .RemoveCache("状態")
                If .Exists("状態") Then
                    Return .DataValue("状態")
                Else
                    Return "無効"
                End If
            End With
        Finally
            ' Runs on every return path, releasing the common database after each lookup.
            gConfigCommon.CloseTemporarily()
        End Try
    End Function
    Private Sub mMsg_eMessageOut(ByVal vName As String, ByVal vContorlName As String, ByVal vMessage As String) Handles mMsg.eMessageOut
        ' Only error messages addressed to the event log are forwarded, prefixed with the time to
        ' hundredths of a second (the ff part).
        If vName = "エラー" AndAlso vContorlName = "EventLog" Then
            WriteEventLogError(Format(Now(), "yyyy/MM/dd HH:mm:ss ff") & " " & vName & " " & vMessage)
        End If
    End Sub
    Private Sub Timer1_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Runs on a pool task so Elapsed returns at once; overlapping ticks are screened by
        ' mIsRunning in TimerProc.
        System.Threading.Tasks.Task.Run(AddressOf TimerProc)
    End Sub
    Private Sub TimerProc()
        Try
            If mStopFlag = True Then
                Exit Sub
            End If
            If gSchedule Is Nothing Then
                Exit Sub
            End If
            With gSchedule
                Dim vFlag As Boolean = False
                ' NextTime is called on every tick, even when a pass is already running and the
                ' tick returns just below.
                .NextTime()
                ' Check-and-set under the lock, so two ticks cannot both start a pass.
                SyncLock mLockForTimer
                    If mIsRunning Then Exit Sub
                    mIsRunning = True
                End SyncLock
                Try
                    ' CheckSchedule yields the key of a due job or "" when none is due; the loop
                    ' takes them one at a time and calls EndJob after each, whatever happened.
                    Dim vStr As String = .CheckSchedule
                    Do While vStr <> ""
                        Try
                            If mStopFlag = True Then
                                Exit Do
                            End If
                            Dim vProcName As String
                            Dim vFileName As String
                            vProcName = gConfigSchedule.Thread("Home").Thread(vStr).Thread("ScheduleType").Thread("cmbTargetProc").DataValue("SelectedValue")
                            vFileName = gConfigSchedule.Thread("Home").Thread(vStr).DataValue("Text")
                            ' Only schedules whose stored state is "有効" run; others are skipped
                            ' but still get EndJob.
                            If GetSchedeleState(vFileName) = "有効" Then
                                If AppCommonClass.ExistsSettingName(vProcName) = True Then
                                    ' A mismatch sets vFlag and leaves the loop; the Finally then
                                    ' stops the service instead of closing the databases.
                                    If AppCommonClass.CompareLaunchDateTime() = False Then
                                        vFlag = True
                                        Exit Do
                                    End If

                                    ' Kept in fields because Execute passes them to
                                    ' AppExecScheduleClass.
                                    mRunBatchName = vProcName
                                    mRunScheduleKey = vStr
                                    Call Execute(vProcName)
                                Else
                                    If String.IsNullOrEmpty(vProcName) Then
                                        WriteEventLogError(String.Format("{0} の実行対象が指定されていません。スケジュール設定で実行対象を指定してください。", vFileName))
                                    Else
                                        WriteEventLogError("スケジュール設定で設定された実行対象の処理が処理設定に見つかりません。処理名=" & vProcName)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            WriteEventLogError(ex)
                        Finally
                            Call .EndJob()
                        End Try
                        vStr = .CheckSchedule
                    Loop
                Finally
                    ' Cleared before Stop, because Stop leads to EndProc, which loops while
                    ' mIsRunning is True and would never return on this thread.
                    mIsRunning = False
                    If vFlag = True Then
                        WriteEventLogError(String.Join(vbCrLf, {
                            "設定データベースファイルが書き換えられた事を検出しました。",
                            "eDocArrangement2 Service を終了します。"
                        }))
                        ' Stop runs EndProc through OnStop.
                        Me.Stop()
                    Else
                        Call AppCommonClass.CloseDatabaseTemporarilyAtEndOfScheduleRunning()
                    End If
                End Try
            End With
        Catch ex As Exception
            WriteEventLogError(ex)
            ' Also ends the current job when the failure happened outside the inner Try.
            gSchedule.EndJob()
        End Try
    End Sub
    Private Sub Execute(ByVal vBatchName As String)
        Dim vTempFolder As String

        Try
            ' A new message object for each run. "正常" always goes to the event log, "エラー" only
            ' when the option read at start-up was "False".
            mMsg = New MessageControlClass
            With mMsg
                .RegisterObject("正常", "EventLog", Nothing)
                If mWriteRunTimeErrorToEventLog Then
                    .RegisterObject("エラー", "EventLog", Nothing)
                End If
            End With


            ' The file-list database is named after the ini file, so an ini called abc.ini gives
            ' abc_FileList.db in a fresh temp folder.
            vTempFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.FileList)
            mDbFilePath = Path.Combine(vTempFolder, Path.GetFileNameWithoutExtension(gIni.IniFileName) & "_FileList.db")

            Using vExec As New AppExecClass(vBatchName, mRunScheduleKey, mMsg, mDbFilePath, gConfig, gIni, True, "")
                ' Published for the cancel callbacks registered in StartProc.
                mAppExec = vExec

                'スケジュール実行でも個別実行でも同じ
                Dim vS As New AppExecScheduleClass(mMsg, mFileList, vExec, mDbFilePath, mRunBatchName, mRunScheduleKey, mAppMacroWhenNotExecuting)

                Try
                    'スケジュール実行でも個別実行でも同じ
                    Call vS.BeforeExecProc()
                Catch ex As Exception
                    ' A failure before execution is reported through the run's message object and
                    ' the run is skipped; the Finally still removes the file-list database.
                    vExec.Msg.MessageOut("前処理でエラーが発生しました。 " & ex.Message, "エラー", "")
                    Exit Sub
                End Try

                ' The run is registered with the cancel thread only for the span of Exec and
                ' removed straight after.
                AppCommonClass.ManagingCancel.RegisterExecInfo(vBatchName, "実行中")
                vExec.Exec(False)

                AppCommonClass.ManagingCancel.RemoveExecInfo()

                ' A cancelled run stops the whole service; mIsRunning is cleared first for the
                ' same reason as in TimerProc's Finally.
                If vExec.Cancel OrElse vExec.FileLoopCancel Then
                    mStopFlag = True
                    mIsRunning = False
                    Me.Stop()
                End If
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            Try
                ' Removes the per-run database and its folder after every run, with errors
                ' swallowed so the schedule loop goes on.
                If File.Exists(mDbFilePath) = True Then
                    FileSystemClass.DeleteFile(mDbFilePath, 5)
                    FileSystemClass.DeleteFolder(Path.GetDirectoryName(mDbFilePath), 5)
                End If
            Catch ex As Exception
            End Try
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        ' この呼び出しはコンポーネント デザイナで必要です。
        InitializeComponent()
    End Sub

    'UserService はコンポーネント コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Shared Sub Main()
        ' Hands the single service instance to the service control manager, which then calls
        ' OnStart and OnStop.
        System.ServiceProcess.ServiceBase.Run(New System.ServiceProcess.ServiceBase() {New ServiceMain})
    End Sub

    ' この呼び出しはコンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ' メモ: 以下のプロシージャはコンポーネント デザイナで必要です。
    ' コンポーネント デザイナを使用して変更できます。  
    ' コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'ServiceMain
        '
        Me.ServiceName = "eDocArrangement2Service"

    End Sub

End Class
