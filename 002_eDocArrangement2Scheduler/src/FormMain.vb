' Main window of a scheduler that watches configured schedules and runs the chosen processing when
' they come due. On load it registers the log list, message boxes, status label and progress bars
' in a MessageControlClass, so all later code reports through mMsg.MessageOut with a target name;
' the StartProc, EndProc and ExecStop targets have no control and only drive menu and button
' states in mMsg_eMessageOut. Starting monitoring (ToggleTimer, CheckStart, StartProc) takes a
' lock on a shared lock database, builds gSchedule from the schedule configuration and starts a
' one-second timer. Each tick runs TimerProc on a pool thread, which test-and-sets mIsRunning
' under mLockForTimer so runs never overlap, and calls Execute once for each due, enabled job.
' EndProc stops the timer and releases the lock on a background task only after mIsRunning clears,
' while CompareLaunchDateTime guards config edits and runs, stopping monitoring or closing the
' form when the settings database has changed.
Imports System.IO
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.AppCommonClass
Imports System.Threading
Imports eDocArrangement2ServiceLib
Imports System.Threading.Tasks

Public Class FormMain
    ''' <summary>
    ''' Restores and saves control layout through the tree database; created in FormMain_Load and
    ''' used by LoadFormSetting and SaveFormSetting.
    ''' </summary>
    Private WithEvents mCtrl As CtrlSaveLoadForTreeDBClass
    ''' <summary>
    ''' Central message router for every status, log and error output; its eMessageOut event is
    ''' handled by mMsg_eMessageOut, which switches menu and toolbar states.
    ''' </summary>
    Private WithEvents mMsg As MessageControlClass

    Private mScheduleState As DataClass

    ''' <summary>
    ''' Set in Execute to the AppExecClass of the current run so the cancel menu items and the
    ''' shutdown path of FormClosing can flag it.
    ''' </summary>
    Private mAppExec As AppExecClass
    ''' <summary>
    ''' Batch name and schedule key of the job about to run; TimerProc sets both just before calling
    ''' Execute, which hands them to AppExecClass and AppExecScheduleClass.
    ''' </summary>
    Private mRunBatchName As String
    Private mRunScheduleKey As String

    Private mFileList As AppFileListClass
    ''' <summary>
    ''' Per-run file list database inside a fresh temp folder; Execute's Finally deletes the file
    ''' and its folder.
    ''' </summary>
    Private mDbFilePath As String
    ''' <summary>
    ''' True while TimerProc is working through due jobs; EndProc's background task and FormClosing
    ''' wait on it, and the log list reads it through IsRunning.
    ''' </summary>
    Private mIsRunning As Boolean = False
    ''' <summary>
    ''' When True, TimerProc leaves its job loop before starting the next due job; StartProc clears
    ''' it and EndProc may set it depending on configuration.
    ''' </summary>
    Private mStopFlag As Boolean = False
    ''' <summary>
    ''' Makes TimerProc return at once, covering ticks already queued on the thread pool when the
    ''' timer is stopped; set by EndProc, cleared by StartProc.
    ''' </summary>
    Private mTimerStopFlag As Boolean = False

    Private mServiceCtrl As ServiceControlClass

    ''' <summary>
    ''' True while monitoring is switched on; FormClosing and mnuConfig_Click refuse to proceed
    ''' while it is set.
    ''' </summary>
    Private mTimerEnabled As Boolean
    ''' <summary>
    ''' Lock on watching.db in the all-users common data folder; it is held for the whole monitoring
    ''' period and while the config dialog is open, so neither can start while the other holds it,
    ''' even from another instance.
    ''' </summary>
    Private mLockWatching As LockDbClass
    ''' <summary>
    ''' Makes the check and set of mIsRunning in TimerProc atomic when ticks overlap.
    ''' </summary>
    Private mLockForTimer As New Object
    ''' <summary>
    ''' Serialises the launch date check in ToggleTimer with the temporary database close at the end
    ''' of TimerProc.
    ''' </summary>
    Private mLockForCompareLaunchDateTime As New Object
    ''' <summary>
    ''' Resize ignores events until loading has finished, so window changes during startup do not
    ''' hide the form into the tray.
    ''' </summary>
    Private mCanBeResizedFlag As Boolean = False
    ''' <summary>
    ''' True from StartProc until EndProc's background task has run the end-of-monitoring macro; the
    ''' shutdown path of FormClosing polls it before closing.
    ''' </summary>
    Private mStartedMonitoring As Boolean = False

    ''' <summary>
    ''' Runs the macros configured for the start and end of monitoring.
    ''' </summary>
    Private mAppMacroWhenNotExecuting As AppMacroWhenNotExecutingClass

    Private Const WindowTitle As String = "eDocArrangement2 Scheduler"
    ''' <summary>
    ''' Title shown while monitoring; ExecStop restores WindowTitle.
    ''' </summary>
    Private Const WindowTitleWatching As String = "eDocArrangement2 Scheduler [実行中]"

    ''' <summary>
    ''' スレッドセーフなフィールドアクセス用デリゲート
    ''' </summary>
    Private Delegate Function mIsRunningDelegate() As Boolean
    Private Delegate Sub mRunningDelegate(ByVal vState As Boolean)

    ''' <summary>
    ''' Rebuilt on every right-click in the log list; LogListContextMenu_Click reads the item it was
    ''' built for.
    ''' </summary>
    Private mLogListContextMenu As AppLogListMenuClass

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Grid rows use a larger font and fixed row height.
            With Me.gridScheduleList
                .Font = New Font("メイリオ", 10)
                .RowTemplate.Height = 32
            End With
            mCtrl = New CtrlSaveLoadForTreeDBClass(Me)

            mMsg = New MessageControlClass
            With mMsg
                .Form = Me

                ' Messages for target "正常" are inserted at the front of livLogList with a fixed
                ' status text and formatted date and time columns; RefDispControlFlag lets the
                ' list ask whether a run is active through IsRunning.
                Dim mlst As New ListViewMessage(Me, Me.livLogList, "Info", ListViewMessage.eListSequence.Front, 100)
                mlst.SetSubItemMessage("Status", "正常")
                mlst.SetSubItemDateFormat("Date", "yyyy/MM/dd")
                mlst.SetSubItemDateFormat("Time", "HH:mm:ss")
                mlst.RefDispControlFlag = AddressOf Me.IsRunning
                .RegisterObject("正常", Me.livLogList.Name, mlst)

                ' Target "エラー" writes into the same list with an error status text; it is used for
                ' errors during unattended runs and at startup.
                mlst = New ListViewMessage(Me.livLogList, "Err", ListViewMessage.eListSequence.Front, 100)
                mlst.SetSubItemMessage("Status", "エラー")
                mlst.SetSubItemDateFormat("Date", "yyyy/MM/dd")
                mlst.SetSubItemDateFormat("Time", "HH:mm:ss")
                .RegisterObject("エラー", Me.livLogList.Name, mlst)

                ' Target "Err" pops an error message box and "Info" an information box; these are
                ' used for errors raised by user actions.
                Dim mMsgBox As New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me)
                .RegisterObject("Err", "MsgBox1", mMsgBox)

                mMsgBox = New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Information, Me)
                .RegisterObject("Info", "MsgBox2", mMsgBox)

                ' Target "SBar" writes to the status label, used by Exec and the cancel handlers.
                Dim msgBar As New StatusLabelMessage(Me.StatusLabel1)
                .RegisterObject("SBar", Me.StatusLabel1.Name, msgBar)

                Dim pg1 As New ProgressBarMessage(Me.ToolStripProgressBar1, 10)
                .RegisterObject("プログレスバー1", Me.ToolStripProgressBar1.Name, pg1)

                Dim pg2 As New ProgressBarMessage(Me.ToolStripProgressBar2, 10)
                .RegisterObject("プログレスバー2", Me.ToolStripProgressBar2.Name, pg2)

                ' These three targets have no control; they only raise eMessageOut, where
                ' mMsg_eMessageOut toggles menus and buttons.
                .RegisterObject("StartProc", "", Nothing)
                .RegisterObject("EndProc", "", Nothing)
                .RegisterObject("ExecStop", "", Nothing)
            End With

            ' DispScheduleList runs while tsBtnTimer is still unchecked, so enabled schedules
            ' first show the not-monitoring label.
            SetIcon()
            DispScheduleList()
            SetLogListHeader()

            mServiceCtrl = New ServiceControlClass

            ' The lock database lives in a common folder for all users, so the lock also applies
            ' across user sessions.
            mLockWatching = New LockDbClass(Path.Combine(CreateTempFolderInAllusers(TempFolderName.CommonData), "watching.db"))

            Dim _mCancelDb As New TreeDBClass(GetCancelStateDatabaseFileName(), 65536)

            ' Restores the saved layout of the log list, splitter and grid.
            LoadFormSetting()

            mCanBeResizedFlag = True
            mStartedMonitoring = False

            ' The macro runner is created before EndProc, whose background task may call it.
            mAppMacroWhenNotExecuting = New AppMacroWhenNotExecutingClass(Me.mMsg, False)
            ' EndProc puts the toolbar into its stopped state; because mStartedMonitoring is False
            ' its background task only releases the lock and sends ExecStop, without running the
            ' end macro.
            EndProc()
            NotifyIcon1.Visible = False
            ' The EndProc message enables all menus and toolbar buttons as the idle state.
            mMsg.MessageOut("", "EndProc", "")
            ' Auto-start: when the start option is checked and CheckStart(True) succeeds (startup
            ' errors go to the log list, not a message box), monitoring begins without user
            ' action.
            If gConfigSchedule.ExistsOfPath("\Home\HomeType\chkCommonTimerStart\") Then
                If gConfigSchedule.ThreadOfPath("\Home\HomeType\chkCommonTimerStart\").DataValue("Checked") = "True" AndAlso CheckStart(True) Then
                    Me.mTimerEnabled = True
                    StartProc()
                End If
            End If
        Catch err As Exception
            ErrorMessage(err)
        Finally
            ' Set again in Finally so resizing to the tray works even if loading failed partway.
            mCanBeResizedFlag = True
        End Try
    End Sub

    Private Sub FormMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' Clears the selection the grid makes by default when first shown, so no schedule row
            ' looks selected.
            Me.gridScheduleList.ClearSelection()
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    ''' <summary>
    ''' ツールバー等のアイコン設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetIcon()
        ' Images are stored under keys and then read back by the same keys for the toolbar buttons
        ' and menu items.
        With Me.ImageList1.Images
            .Add("Service16", My.Resources.Service16)
            .Add("Setting16", My.Resources.Setting16)
            .Add("Timer16", My.Resources.Timer16)
            .Add("TimerGray16", My.Resources.TimerGray16)
            .Add("MsgClear16", My.Resources.MsgClear16)
            Me.tsBtnServiceControl.Image = .Item("Service16")
            Me.tsBtnSetting.Image = .Item("Setting16")
            Me.tsBtnTimer.Image = .Item("Timer16")
            Me.tsBtnMsgClear.Image = .Item("MsgClear16")
            Me.mnuServiceControl.Image = .Item("Service16")
            Me.mnuConfig.Image = .Item("Setting16")
            Me.mnuExecClear.Image = .Item("MsgClear16")
        End With
        With Me.ImageList2.Images
            .Add("Err", My.Resources.Error16)
            .Add("Info", My.Resources.Info16)
            .Add("Warning", My.Resources.Warning16)
        End With
    End Sub

    Private Sub FormMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Closing proceeds only when monitoring is off and no run is in progress; every other
            ' case cancels this close attempt.
            If Not Me.mTimerEnabled AndAlso Not Me.mIsRunning Then
                Return
            End If
            e.Cancel = True
            ' On Windows shutdown the current file loop is cancelled and monitoring is switched
            ' off; a background task then waits until EndProc's task clears mStartedMonitoring,
            ' after which mTimerEnabled and mIsRunning are both False and the second Close passes
            ' the check above.
            If e.CloseReason = CloseReason.WindowsShutDown Then
                ' スケジュール処理実行中なら中断
                If Me.IsRunning() Then
                    If Me.mAppExec IsNot Nothing Then Me.mAppExec.FileLoopCancel = True
                End If
                ' スケジュール監視終了
                Me.ToggleTimer()
                Task.Run(
                    Sub()
                        Do While Me.mStartedMonitoring
                            Task.Delay(100).Wait()
                        Loop

                        ' Close must run on the UI thread; an exception from a form that is
                        ' already closed is swallowed.
                        Me.Invoke(
                            CType(
                                Sub()
                                    Try
                                        Me.Close()
                                    Catch ex As Exception
                                        'Do Nothing
                                        '閉じていると例外起こる
                                    End Try
                                End Sub,
                            System.Action)
                        )
                    End Sub
                )
            Else
                ' For a normal close the user is told either to stop the schedule (monitoring on)
                ' or that the stop is still pending (run still finishing).
                mMsg.MessageOut(If(Me.mTimerEnabled, "スケジュール実行中です。スケジュールを停止してください。", "スケジュール実行停止待機中です。"), "Err", "")
            End If
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub FormMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' When the minimize option is set, the window state is set to Minimized before
            ' SaveFormSetting stores the form's settings.
            If gConfigSchedule.ExistsOfPath("\Home\HomeType\chkCommonMinimized\") Then
                If gConfigSchedule.ThreadOfPath("\Home\HomeType\chkCommonMinimized\").DataValue("Checked") = "True" Then
                    Me.WindowState = FormWindowState.Minimized
                End If
            End If
            SaveFormSetting()
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    ''' <summary>
    ''' リストビューのヘッダーを設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetLogListHeader()
        ' Column Names Status, Date, Time and Message are the keys used by the ListViewMessage
        ' sub-item settings and by the double-click and copy handlers.
        Dim ch As ColumnHeader = Me.livLogList.Columns.Add("種類")
        ch.Name = "Status"
        ch.Width = 60
        ch.TextAlign = HorizontalAlignment.Left

        ch = Me.livLogList.Columns.Add("日付")
        ch.Name = "Date"
        ch.Width = 100
        ch.TextAlign = HorizontalAlignment.Left

        ch = Me.livLogList.Columns.Add("時刻")
        ch.Name = "Time"
        ch.Width = 80
        ch.TextAlign = HorizontalAlignment.Left

        ch = Me.livLogList.Columns.Add("内容")
        ch.Name = "Message"
        ch.Width = 400
        ch.TextAlign = HorizontalAlignment.Left
    End Sub

    ''' <summary>
    ''' スケジュール一覧を表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispScheduleList()
        ' Rebuilds the grid from the Node children of Home: column 0 holds the schedule text,
        ' column 1 its state and column 2 the toggle button caption; if Home is missing the grid
        ' keeps its old rows.
        Dim rowIdx As Integer = 0
        If gConfigSchedule.Exists("Home") Then
            Me.gridScheduleList.Rows.Clear()

            Dim workConfig As TreeDBClass
            workConfig = gConfigSchedule.Thread("Home")
            With workConfig
                For Each key As String In workConfig.Keys
                    If .DataType(key) = TreeDBClass.eDataType.Thread Then
                        Dim work As TreeDBClass
                        work = .Thread(key)
                        If work.DataValue("ThreadType") = "Node" Then
                            ' Rows are inserted at an index that only grows, so rows keep the
                            ' order of the configuration keys.
                            Me.gridScheduleList.Rows.Insert(rowIdx)
                            Me.gridScheduleList.Item(0, rowIdx).Value = work.DataValue("Text")

                            ' State comes from the common config, keyed by display text; for
                            ' example an enabled schedule while monitoring is off shows the label
                            ' with 監視停止中 on dark green and the button offers 無効にする.
                            If GetSchedeleState(work.DataValue("Text")) = "有効" Then
                                If Me.tsBtnTimer.Checked Then
                                    Me.gridScheduleList.Item(1, rowIdx).Value = "有効"
                                    Me.gridScheduleList.Item(1, rowIdx).Style.BackColor = Color.GreenYellow
                                    Me.gridScheduleList.Item(1, rowIdx).Style.ForeColor = Color.Black
                                Else
                                    Me.gridScheduleList.Item(1, rowIdx).Value = "有効(監視停止中)"
                                    Me.gridScheduleList.Item(1, rowIdx).Style.BackColor = Color.DarkGreen
                                    Me.gridScheduleList.Item(1, rowIdx).Style.ForeColor = Color.White
                                End If
                                Me.gridScheduleList.Item(2, rowIdx).Value = "無効にする"
                            Else
                                Me.gridScheduleList.Item(1, rowIdx).Value = "無効"
                                Me.gridScheduleList.Item(1, rowIdx).Style.BackColor = Color.Gray
                                Me.gridScheduleList.Item(1, rowIdx).Style.ForeColor = Color.White
                                Me.gridScheduleList.Item(2, rowIdx).Value = "有効にする"
                            End If
                            rowIdx += 1
                        End If
                    End If

                Next
            End With
            Me.gridScheduleList.ClearSelection()
        End If
    End Sub

    Private Sub mnuConfig_Click(sender As Object, e As EventArgs) Handles mnuConfig.Click
        Try
            ' Stops at once if the settings database changed since launch; that check may itself
            ' close the form.
            If Not CompareLaunchDateTime() Then Return
            ' The config dialog cannot open while monitoring is on.
            If Me.mTimerEnabled Then
                mMsg.MessageOut("スケジュール実行中です。スケジュールを停止してください。", "Err", "")
                Return
            End If
            ' With monitoring off, editing is still refused if a controller for the service can be
            ' created and the service reports running.
            If Not Me.tsBtnTimer.Checked Then
                With Me.mServiceCtrl
                    If .CreateContoller("eDocArrangement2 Service") Then
                        If .Status = ServiceControlClass.enStatus.eStatus_Running Then
                            mMsg.MessageOut("eDocArrangement2Serviceサービスが実行中です。サービスを停止してください。", "Err", "")
                            Return
                        End If
                    End If
                End With
            End If

            ' The same lock used for monitoring; failing to take it means another config dialog,
            ' another scheduler or monitoring in another session holds it.
            If Not Me.mLockWatching.DoLock() Then
                mMsg.MessageOut(
                    "・eDocArrangement2の設定画面が開かれている" & vbCrLf &
                    "・eDocArrangement2 Schedulerのスケジュール設定画面を開いている" & vbCrLf &
                    "・eDocArrangement2 Schedulerがスケジュール実行中" & vbCrLf & vbCrLf &
                    "などの可能性があります。" & vbCrLf &
                    "複数ユーザーがログオンしている環境では、他のユーザーが上記の操作を行っている可能性があります。" & vbCrLf & vbCrLf &
                    "eDocArrangement2の設定画面を開いている場合は設定画面を閉じてください。" & vbCrLf &
                    "eDocArrangement2 Schedulerのスケジュール設定画面を開いている場合はスケジュール設定画面を閉じてください。" & vbCrLf &
                    "eDocArrangement2 Schedulerがスケジュール実行中の場合はスケジュール実行を終了してください。",
                    "Err", ""
                )
                Return
            End If

            ' Finally releases the lock even if the dialog throws.
            Try
                SetIniFile(False, False)
                ' The dialog instance is created once and reused on later openings.
                If gFormConfig Is Nothing Then gFormConfig = New FormConfig
                gFormConfig.ShowDialog(Me)
            Finally
                mLockWatching.DoUnlock()
            End Try

            ' Rechecked with type "config" so the message says unsaved changes were discarded
            ' before the form closes.
            If Not CompareLaunchDateTime("config") Then Return

            DispScheduleList()
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub gridScheduleList_MouseDown(sender As Object, e As MouseEventArgs) Handles gridScheduleList.MouseDown
        Try
            ' Only a click on empty grid space clears the selection; clicks on cells keep the
            ' normal selection behaviour.
            Dim vCell As DataGridView.HitTestInfo = DirectCast(sender, DataGridView).HitTest(e.X, e.Y)

            If vCell.Type = DataGridViewHitTestType.None Then
                ' セルが何もない部分を直接クリックした時のみ選択が解除されるようにする
                Me.gridScheduleList.ClearSelection()
            End If
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub gridScheduleList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridScheduleList.CellContentClick
        Try
            ' Header clicks arrive with row index -1 and are ignored.
            If e.RowIndex < 0 Then Return
            ' Only the button column toggles state; the column type is compared by full name.
            If DirectCast(sender, DataGridView).Columns(e.ColumnIndex).GetType().FullName = GetType(DataGridViewButtonColumn).FullName Then
                Dim nextState As String
                ' The next state follows the button caption: 無効にする disables the schedule, any
                ' other caption enables it.
                If Me.gridScheduleList.Item(2, e.RowIndex).Value = "無効にする" Then
                    nextState = "無効"
                Else
                    nextState = "有効"
                End If
                ' The state is stored before the cells change, so if UpdateState throws the grid
                ' still matches the stored state.
                Me.UpdateState(CStr(Me.gridScheduleList.Item(0, e.RowIndex).Value), nextState)

                ' The caption is still the old one here, so this test picks the same branch as the
                ' one above.
                If Me.gridScheduleList.Item(2, e.RowIndex).Value = "無効にする" Then
                    Me.gridScheduleList.Item(1, e.RowIndex).Value = "無効"
                    Me.gridScheduleList.Item(1, e.RowIndex).Style.BackColor = Color.Gray
                    Me.gridScheduleList.Item(1, e.RowIndex).Style.ForeColor = Color.White
                    Me.gridScheduleList.Item(2, e.RowIndex).Value = "有効にする"
                Else
                    If Me.tsBtnTimer.Checked Then
                        Me.gridScheduleList.Item(1, e.RowIndex).Value = "有効"
                        Me.gridScheduleList.Item(1, e.RowIndex).Style.BackColor = Color.GreenYellow
                        Me.gridScheduleList.Item(1, e.RowIndex).Style.ForeColor = Color.Black
                    Else
                        Me.gridScheduleList.Item(1, e.RowIndex).Value = "有効(監視停止中)"
                        Me.gridScheduleList.Item(1, e.RowIndex).Style.BackColor = Color.DarkGreen
                        Me.gridScheduleList.Item(1, e.RowIndex).Style.ForeColor = Color.White
                    End If
                    Me.gridScheduleList.Item(2, e.RowIndex).Value = "無効にする"
                End If
                Me.gridScheduleList.ClearSelection()
            End If
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the state under SchedeleState, keyed by schedule display name, inside a transaction,
    ''' then records the update and copies the config to all users before closing the database
    ''' temporarily; schedules sharing a display name share one state.
    ''' </summary>
    Private Sub UpdateState(ByVal vName As String, ByVal vState As String)
        Dim work As TreeDBClass
        work = gConfigCommon
        work.BeginTransaction()
        work.CreateThread("SchedeleState").CreateThread(vName).AddData(vState, "状態")

        work.Commit()

        WriteUpdateDateAndCopyToAllUsers(gConfigCommon, False)
        gConfigCommon.CloseTemporarily()
    End Sub

    ''' <summary>
    ''' A schedule with no stored state counts as disabled, so a new schedule starts as 無効.
    ''' </summary>
    Private Function GetSchedeleState(ByVal vName As String) As String
        Dim work As TreeDBClass
        work = gConfigCommon.CreateThread("SchedeleState").CreateThread(vName)
        If work.Exists("状態") Then
            Return work.DataValue("状態")
        Else
            Return "無効"
        End If
    End Function

    Private Sub mnuOpenConfigFolder_ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuOpenConfigFolder.Click
        Try
            ' Starting a process on a folder path opens that folder in the shell.
            System.Diagnostics.Process.Start(Path.GetDirectoryName(gIni.IniFileName))
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub mnuOpenAllUsersFolder_Click(sender As Object, e As EventArgs) Handles mnuOpenAllUsersFolder.Click
        Try
            System.Diagnostics.Process.Start(Path.GetDirectoryName(gIni.IniFileNameInAllUsers))
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        Try
            Dim f As New FormAboutBox
            f.ShowDialog(Me)
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub mnuHelpIndex_Click(sender As Object, e As EventArgs) Handles mnuHelpIndex.Click
        Try
            System.Diagnostics.Process.Start("https://www.vendor.example/help/")
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Restores the window from the tray; Resize then hides the tray icon.
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub FormMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Minimizing hides the window into the tray only while monitoring is on; restoring to
        ' normal or maximized shows the window and hides the tray icon.
        If mCanBeResizedFlag Then
            If Me.WindowState = FormWindowState.Minimized Then
                If tsBtnTimer.Checked Then
                    Me.Visible = False
                    NotifyIcon1.Visible = True
                End If
            ElseIf Me.WindowState = FormWindowState.Normal OrElse Me.WindowState = FormWindowState.Maximized Then
                Me.Visible = True
                NotifyIcon1.Visible = False
            End If
        End If
    End Sub

    Private Sub mnuServiceControl_Click(sender As Object, e As EventArgs) Handles mnuServiceControl.Click
        ' The service control tool is expected beside the application executable; a missing file
        ' is reported before any start attempt.
        Dim toolPath As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "eDocArrangement2ServiceControler.exe")
        If Not System.IO.File.Exists(toolPath) Then
            ErrorMessage(toolPath + "が見つかりません。")
            Return
        End If
        Try
            System.Diagnostics.Process.Start(toolPath)
        Catch ex As System.ComponentModel.Win32Exception
            ' Only Win32Exception is caught here; other start failures propagate to the caller.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the lock has been taken; that lock stays held until EndProc's
    ''' background task releases it, so a True result must be followed by StartProc or the lock
    ''' stays taken.
    ''' </summary>
    Private Function CheckStart(Optional startup As Boolean = False) As Boolean
        ' The service check applies only when monitoring is off; a running service blocks
        ' starting.
        If Not Me.tsBtnTimer.Checked Then
            With Me.mServiceCtrl
                If .CreateContoller("eDocArrangement2 Service") Then
                    If .Status = ServiceControlClass.enStatus.eStatus_Running Then
                        Dim Type As String
                        ' startup True routes the message to the log list (エラー) so auto-start does
                        ' not pop a box; otherwise the error message box (Err) is used.
                        If startup Then
                            Type = "エラー"
                        Else
                            Type = "Err"
                        End If
                        mMsg.MessageOut("eDocArrangement2サービスが実行中のためスケジュールを開始できません。eDocArrangement2スケジューラーでスケジュールを開始する場合はサービスを停止してください。", Type, "")
                        Return False
                    End If
                End If
            End With
        End If

        If Not Me.mLockWatching.DoLock() Then
            Dim Type As String
            If startup Then
                Type = "エラー"
            Else
                Type = "Err"
            End If
            mMsg.MessageOut("eDocArrangement2スケジューラーが実行中などの理由のためスケジュールを開始できません。他のユーザーがeDocArrangement2スケジューラーのスケジュール実行を行っているか、eDocArrangement2の設定画面を開いている可能性があります。", Type, "")
            Return False
        End If
        Return True
    End Function

    Private Sub tsBtnTimer_Click(sender As Object, e As EventArgs) Handles tsBtnTimer.Click
        Try
            ToggleTimer()
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub ToggleTimer()
        ' The launch date check is serialised with the database close at the end of TimerProc.
        SyncLock Me.mLockForCompareLaunchDateTime
            If Not CompareLaunchDateTime() Then Return
        End SyncLock
        With Me.tsBtnTimer
            ' Starting requires CheckStart to succeed, stopping never does; for example unchecked
            ' with CheckStart returning False leaves everything unchanged.
            If (Not .Checked AndAlso CheckStart()) OrElse .Checked Then
                .Checked = Not .Checked
                Me.mTimerEnabled = .Checked
                ' The grid is redrawn after Checked changes so enabled rows show the monitoring or
                ' not-monitoring label.
                DispScheduleList()
                If .Checked Then
                    StartProc()
                Else
                    EndProc()
                End If
            End If
        End With

    End Sub

    Private Sub StartProc()
        Try
            ' 無効な場合はスケジュール実行中に監視フォルダ内のファイルを全て処理後スケジュールを停止
            ' 有効な場合はスケジュール実行中に監視フォルダ内のファイルを全て処理してもスケジュールを停止せず新しいファイルを処理
            Me.mStopFlag = False
            ' Clearing both flags lets ticks and job loops run again after an earlier stop.
            Me.mTimerStopFlag = False
            ' Caches are cleared so the schedule built below reflects the current configuration
            ' files.
            gConfig.ClearCache()
            gConfigSchedule.ClearCache()
        Catch err As Exception
            ErrorMessage(err)
            Return
        End Try
        With Me.tsBtnTimer
            .Image = Me.ImageList1.Images("Timer16")
            .Text = "実行中"
            .Checked = True
        End With
        Me.Text = WindowTitleWatching
        ' Config, service control and About stay disabled for the whole monitoring period.
        mnuServiceControl.Enabled = False
        mnuConfig.Enabled = False
        mnuAbout.Enabled = False
        Me.tsBtnServiceControl.Enabled = False
        Me.tsBtnSetting.Enabled = False
        ' Set before the start macro runs so EndProc's task later runs the matching end macro.
        Me.mStartedMonitoring = True
        mAppMacroWhenNotExecuting.ExecuteMacroWhenMonitoringStarts()
        SetSchedule()
        With Me.Timer1
            ' The timer ticks every 1000 ms; each tick only queues TimerProc.
            .Interval = 1000
            .Enabled = True
            .Start()
        End With
    End Sub

    Private Sub EndProc()
        Try
            ' Only when the stop-after-processing option reads "False", or the value cannot be
            ' read, is mStopFlag set; otherwise it keeps its current value and an active run goes
            ' on through its remaining due jobs.
            If gConfigSchedule.Thread("Home").Thread("HomeType").Thread("chkCommonStopAfterProcessing").DataValue("Checked") = "False" Then
                Me.mStopFlag = True
            End If
        Catch ex As Exception
            Me.mStopFlag = True
        End Try

        ' Ticks already queued on the thread pool see this flag and return without working.
        Me.mTimerStopFlag = True
        With Me.Timer1
            .Stop()
            .Enabled = False
        End With
        Me.mTimerEnabled = False
        ' The button is disabled in the pending-stop state until the ExecStop message enables it
        ' again.
        With Me.tsBtnTimer
            .Image = Me.ImageList1.Images("TimerGray16")
            .Text = "停止待機中"
            .Enabled = False
            .Checked = False
        End With

        Task.Run(
            Sub()

                ' Waits for the active run to finish before releasing the lock, so no other
                ' instance can start monitoring or open config while a job is still running.
                Do While Me.mIsRunning
                    eDocArrangement2Lib.CommonLibClass.Sleep(1000)
                Loop

                Me.mLockWatching.DoUnlock()

                ' ExecStop restores title, button and menus; the end macro runs once per StartProc
                ' because mStartedMonitoring is cleared here.
                mMsg.MessageOut("", "ExecStop", "")
                If Me.mStartedMonitoring Then
                    mAppMacroWhenNotExecuting.ExecuteMacroWhenMonitoringEnds()
                    Me.mStartedMonitoring = False
                End If
            End Sub
        )
    End Sub

    Private Sub SetSchedule()
        Dim intervalString As String
        If gConfigSchedule.Exists("Home") Then
            ' A new ScheduleClass replaces gSchedule on each start; if Home is missing the
            ' previous gSchedule stays in place.
            gSchedule = New ScheduleClass
            Dim mRunScheduler As TreeDBClass = gConfigSchedule.Thread("Home")
            With mRunScheduler
                For Each key As String In mRunScheduler.Keys
                    If .DataType(key) = TreeDBClass.eDataType.Thread Then
                        Dim work As TreeDBClass = .Thread(key)
                        If work.Exists("Tag") Then
                            ' Only Home children tagged ScheduleType become jobs, each keyed by
                            ' its configuration key.
                            If work.DataValue("Tag") = "ScheduleType" Then
                                Dim workConfig As TreeDBClass = work.Thread("ScheduleType")
                                If workConfig.Thread("rdoScheduleInterval").DataValue("Checked") = "True" Then
                                    ' Hour, minute and second texts are joined with colons, for
                                    ' example 1, 30 and 0 give "1:30:0", which ChangeSecond
                                    ' converts before the job is entered as an interval.
                                    intervalString = workConfig.Thread("txtIntervalHour").DataValue("Text") &
                                                     ":" & workConfig.Thread("txtIntervalMinute").DataValue("Text") &
                                                     ":" & workConfig.Thread("txtIntervalSecond").DataValue("Text")
                                    ' エントリー
                                    Dim mData As DataClass = gSchedule.EntryJob(key, ScheduleClass.enumTimerType.Interval,
                                                                                CStr(gSchedule.ChangeSecond(intervalString)))
                                    Dim outList As TreeDBClass
                                    outList = workConfig.Thread("lstOutInterval")
                                    ' Each entry in the interval's exclusion list is added to that
                                    ' job with AddNoExec.
                                    If outList.Exists("List") Then
                                        With outList.Thread("List")
                                            For Each outKey As String In .Keys
                                                gSchedule.AddNoExec(mData, .DataValue(outKey))
                                            Next
                                        End With
                                    End If
                                ElseIf workConfig.Thread("rdoScheduleTime").DataValue("Checked") = "True" Then
                                    Dim work2 As TreeDBClass
                                    work2 = workConfig.Thread("lstTime")
                                    If work2.Exists("List") Then
                                        With work2.Thread("List")
                                            For Each key2 As String In .Keys
                                                ' One fixed-time job per listed time, with ":00"
                                                ' appended as seconds, so "09:30" becomes
                                                ' "09:30:00"; if neither mode is checked the
                                                ' schedule gets no job.
                                                gSchedule.EntryJob(key, ScheduleClass.enumTimerType.FixedTime, .DataValue(key2) & ":00")
                                            Next
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End With
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The tick handler only queues work on the thread pool and returns at once.
        Task.Run(AddressOf TimerProc)
    End Sub
    Private Sub TimerProc()
        Try
            ' 一時停止中の場合は何もしない
            If Me.mTimerStopFlag Then Exit Sub
            ' Nothing is done until SetSchedule has built a schedule.
            If gSchedule Is Nothing Then Exit Sub
            With gSchedule
                ' NextTime is called on every tick, even when the running check below then exits.
                .NextTime()
                ' Check and set happen under one lock so two overlapping ticks cannot both start a
                ' run.
                SyncLock Me.mLockForTimer
                    ' 実行中なら終了
                    If Me.mIsRunning = True Then Exit Sub
                    Me.mIsRunning = True
                End SyncLock

                Try
                    ' Tells the "正常" log list output, found through the control registry, that a
                    ' run is starting.
                    CType(Me.mMsg.ControlReference.Thread("正常").Thread("livLogList").DataReference("Ref"), ListViewMessage).StartDispControl()
                    ' CheckSchedule returns the key of a due job or an empty string; the loop runs
                    ' until it returns empty, calling EndJob after each job whether it ran, was
                    ' skipped or failed.
                    Dim mBatchKey As String = .CheckSchedule
                    Do While mBatchKey <> ""
                        Try
                            ' Exit Do still runs the Finally below, so EndJob is called for the
                            ' job being skipped.
                            If Me.mStopFlag Then Exit Do
                            Dim batchName As String
                            ' The processing to run is the SelectedValue of the schedule's target
                            ' combo box.
                            batchName = gConfigSchedule.Thread("Home").Thread(mBatchKey).Thread("ScheduleType").Thread("cmbTargetProc").DataValue("SelectedValue")
                            Dim scheduleName As String = gConfigSchedule.Thread("Home").Thread(mBatchKey).DataValue("Text")
                            ' Disabled schedules are skipped without a message.
                            If GetSchedeleState(scheduleName) = "有効" Then
                                If ExistsSettingName(batchName) Then
                                    ' ファイル監視開始時にメニュー設定を変更した場合、途中で不明なエラーが起こることを防ぐため処理終了
                                    If Not CompareLaunchDateTime() Then Exit Sub
                                    Me.mRunBatchName = batchName
                                    Me.mRunScheduleKey = mBatchKey
                                    Execute()
                                Else
                                    ' 同じエラーを表示しないようにする
                                    Me.mMsg.RemoveControl("エラー", "Log1")
                                    ' An empty target and a target missing from the processing
                                    ' settings get different messages.
                                    If String.IsNullOrEmpty(batchName) Then
                                        mMsg.MessageOut($"{scheduleName} の実行対象が指定されていません。スケジュール設定で実行対象を指定してください。", "エラー", "")
                                    Else
                                        mMsg.MessageOut("スケジュール設定で設定された実行対象の処理が処理設定に見つかりません。処理名=" & batchName, "エラー", "")
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' A failing job is logged to the list and the loop moves on; if
                            ' logging itself fails the error goes to the event log.
                            Try
                                mMsg.MessageOut(ex.Message & vbCrLf & ex.StackTrace, "エラー", "")
                            Catch ex_ As Exception
                                WriteEventLogError(ex_)
                            End Try
                        Finally
                            .EndJob()
                        End Try
                        mBatchKey = .CheckSchedule
                    Loop
                Finally
                    ' Cleared in Finally so a stop, an exception or Exit Sub never leaves the flag
                    ' set, which would block every later tick and EndProc's waiting task.
                    Me.mIsRunning = False

                    SyncLock Me.mLockForCompareLaunchDateTime
                        CloseDatabaseTemporarilyAtEndOfScheduleRunning()
                    End SyncLock
                End Try
            End With
        Catch ex As Exception
            Try
                mMsg.MessageOut(ex.Message & vbCrLf & ex.StackTrace, "エラー", "")
            Catch ex_ As Exception
                WriteEventLogError(ex_)
            End Try
            ' On an outer failure the current job is still ended on the schedule.
            gSchedule.EndJob()
        End Try
    End Sub

    Private Function GetBatchKey(ByVal vName As String) As String
        With gConfig.Thread("Home").Thread("BatchList")
            For Each key As String In .Keys
                If .DataType(key) = TreeDBClass.eDataType.Thread Then
                    Dim work As TreeDBClass
                    work = .Thread(key)
                    If work.DataValue("ThreadType") = "Node" Then
                        If vName = work.DataValue("Text") Then
                            Return key
                        End If
                    End If
                End If
            Next
        End With
        Return ""
    End Function

    Private Sub Execute()
        Try
            ' The StartProc message disables menus and toolbar, leaving the Tool menu and both
            ' cancel items usable during the run.
            Me.mMsg.MessageOut("", "StartProc", "")

            Dim mTempFolder As String = CreateTempFolder(TempFolderName.FileList)
            ' The file list database takes its name from the ini file, for example app.ini gives
            ' app_FileList.db inside the new temp folder.
            Me.mDbFilePath = Path.Combine(mTempFolder, Path.GetFileNameWithoutExtension(gIni.IniFileName) & "_FileList.db")

            ' The Using block disposes the executor when the run ends; storing it in mAppExec lets
            ' the cancel menu items reach it meanwhile.
            Using mAppExec As New AppExecClass(Me.mRunBatchName, Me.mRunScheduleKey, Me.mMsg, Me.mDbFilePath, gConfig, gIni, False, "")
                Me.mAppExec = mAppExec
                Dim ScheduleExecProc As New AppExecScheduleClass(Me.mMsg, Me.mFileList, mAppExec, Me.mDbFilePath, Me.mRunBatchName, Me.mRunScheduleKey, mAppMacroWhenNotExecuting)
                Try
                    ' A pre-processing failure is logged and the run abandoned; Exit Sub still
                    ' disposes the executor and runs the Finally cleanup.
                    ScheduleExecProc.BeforeExecProc()
                Catch ex As Exception
                    mAppExec.Msg.MessageOut("前処理でエラーが発生しました。 " & ex.Message, "エラー", "")
                    Exit Sub
                End Try
                Me.Exec()
            End Using
        Catch ex As Exception
            Me.mMsg.MessageOut(ex.Message & vbCrLf & ex.StackTrace, "エラー", "")
        Finally
            ' EndProc re-enables the menus, then the temp database and its folder are deleted,
            ' ignoring any failure.
            Me.mMsg.MessageOut("", "EndProc", "")

            ' テンポラリ削除
            Try
                If File.Exists(Me.mDbFilePath) Then
                    FileSystemClass.DeleteFile(Me.mDbFilePath, 5)
                    FileSystemClass.DeleteFolder(Path.GetDirectoryName(Me.mDbFilePath), 5)
                End If
            Catch ex As Exception
                'Do Nothing
            End Try

        End Try
    End Sub

    Private Sub Exec()
        Try
            Me.mMsg.MessageOut("処理中", "SBar", "")
            ' The progress bar stack is cleared so the bars start fresh for this run.
            Me.mMsg.ProgressBarStack.Clear()
            Me.mAppExec.Exec(False)
            Me.mMsg.MessageOut("", "SBar", "")
        Catch ex As Exception
            Me.mMsg.MessageOut(ex.Message & vbCrLf & ex.StackTrace, "Err", "")
        End Try
    End Sub

    Private Sub livLogList_DoubleClick(sender As Object, e As EventArgs) Handles livLogList.DoubleClick
        ' Shows the Message column of the first selected log line in an information box.
        Me.mMsg.MessageOut(Me.livLogList.SelectedItems(0).SubItems("Message").Text, "Info", "")
    End Sub

    Private Sub mnuFileLoopCancel_Click(sender As Object, e As EventArgs) Handles mnuFileLoopCancel.Click
        Try
            ' Stops monitoring first so no further jobs start, then tells the current run to
            ' abandon its file loop; the item is only enabled between the StartProc and EndProc
            ' messages.
            EndProc()
            Me.mAppExec.FileLoopCancel = True
            Me.mMsg.MessageOut("ファイルの繰り返し処理をキャンセルしています。", "SBar", "")
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub
    Private Sub mnuCancel_Click(sender As Object, e As EventArgs) Handles mnuCancel.Click
        Try
            EndProc()
            ' Same as the file loop cancel, but requests cancellation of the whole run.
            Me.mAppExec.Cancel = True
            Me.mMsg.MessageOut("処理をキャンセルしています。", "SBar", "")
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub
    Private Sub ChangeEnableDisable(ByVal vFlag As Boolean)
        Me.tsBtnServiceControl.Enabled = vFlag
        Me.tsBtnSetting.Enabled = vFlag
        Me.tsBtnMsgClear.Enabled = vFlag
    End Sub

    ''' <summary>
    ''' フォームの設定を読み込む
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadFormSetting()
        ' TreeDBから読込
        Dim mCtrl As New CtrlSaveLoadForTreeDBClass(Me)
        ' Registers the log list, splitter and grid under the form's group and restores their
        ' saved settings from gConfigInfo.
        With Me.mCtrl
            With .Group(Me.Name)
                .AddControlName("livLogList")
                .AddControlName("SplitContainer1")
                .AddControlName("gridScheduleList")
            End With
            .Load(gConfigInfo, Me.Name, Me.Controls)
        End With
    End Sub

    ''' <summary>
    ''' フォームの設定を保存する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveFormSetting()
        Dim mCtrl As New CtrlSaveLoadForTreeDBClass(Me)
        With Me.mCtrl
            ' The list view and grid are saved with the HeaderOnly option; unlike loading, the
            ' form itself is also registered, and the save runs inside a transaction.
            .AddListViewOption("livLogList").HeaderOnly = True
            .AddDataGridViewOption("gridScheduleList").HeaderOnly = True
            With .Group(Me.Name)
                .AddControlName("livLogList")
                .AddControlName(Me.Name)
                .AddControlName("SplitContainer1")
                .AddControlName("gridScheduleList")
            End With
            gConfigInfo.BeginTransaction()
            .Save(gConfigInfo, Me.Name, Me.Controls)
            gConfigInfo.Commit()
        End With
    End Sub

    Private Sub mnuExecClear_Click(sender As Object, e As EventArgs) Handles mnuExecClear.Click
        Try
            ' Clears the log list, then the status label and both progress bars through their
            ' message targets.
            Me.livLogList.Items.Clear()
            mMsg.Clear("SBar")
            mMsg.Clear("プログレスバー1")
            mMsg.Clear("プログレスバー2")
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub tsBtnMsgClear_Click(sender As Object, e As EventArgs) Handles tsBtnMsgClear.Click
        ' The toolbar buttons reuse the menu handlers, which never read their sender.
        Me.mnuExecClear_Click(Nothing, Nothing)
    End Sub

    Private Sub tsBtnServiceControl_Click(sender As Object, e As EventArgs) Handles tsBtnServiceControl.Click
        mnuServiceControl_Click(Nothing, Nothing)
    End Sub

    Private Sub tsBtnSetting_Click(sender As Object, e As EventArgs) Handles tsBtnSetting.Click
        Me.mnuConfig_Click(Nothing, Nothing)
    End Sub

    Private Sub mMsg_eMessageOut(vName As String, vContorlName As String, vMessage As String) Handles mMsg.eMessageOut
        ' StartProc disables all toolbar buttons and every menu and sub item, then re-enables only
        ' the Tool menu and the two cancel items; EndProc reverses this and disables the cancel
        ' items.
        If vName = "StartProc" Then
            ChangeEnableDisable(False)
            With Me.MenuStrip1
                For Each mMenuStrip As ToolStripMenuItem In .Items
                    mMenuStrip.Enabled = False
                    For Each mSub As ToolStripItem In mMenuStrip.DropDownItems
                        mSub.Enabled = False
                    Next
                Next
            End With
            Me.mnuTool.Enabled = True
            Me.mnuFileLoopCancel.Enabled = True
            Me.mnuCancel.Enabled = True
        ElseIf vName = "EndProc" Then
            ChangeEnableDisable(True)
            With Me.MenuStrip1
                For Each mMenuStrip As ToolStripMenuItem In .Items
                    mMenuStrip.Enabled = True
                    For Each mSub As ToolStripItem In mMenuStrip.DropDownItems
                        mSub.Enabled = True
                    Next
                Next
            End With
            Me.mnuFileLoopCancel.Enabled = False
            Me.mnuCancel.Enabled = False
        ElseIf vName = "ExecStop" Then
            With Me.tsBtnTimer
                .Text = "停止"
                .Enabled = True
            End With
            Me.Text = WindowTitle
            mnuServiceControl.Enabled = True
            mnuConfig.Enabled = True
            mnuAbout.Enabled = True
            Me.tsBtnServiceControl.Enabled = True
            Me.tsBtnSetting.Enabled = True
        End If
        ' スケジュール監視中の場合
        If Me.tsBtnTimer.Checked Then
            mnuServiceControl.Enabled = False
            mnuConfig.Enabled = False
            mnuAbout.Enabled = False
            Me.tsBtnServiceControl.Enabled = False
            Me.tsBtnSetting.Enabled = False
        End If
    End Sub

    Private Function IsRunning() As Boolean
        ' Passed as a delegate to the log list in FormMain_Load and used by the shutdown path of
        ' FormClosing.
        Return Me.mIsRunning
    End Function

    Private Sub mnuOpenService_Click(sender As Object, e As EventArgs) Handles mnuOpenService.Click
        Try
            System.Diagnostics.Process.Start("services.msc")
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub livLogList_MouseClick(sender As Object, e As MouseEventArgs) Handles livLogList.MouseClick
        Try
            ' Only right-clicks rebuild the menu, for the item under the cursor, and show it at
            ' the click point.
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                Me.CreateLogListContext(Me.livLogList.GetItemAt(e.X, e.Y))
                Me.mLogListContextMenu.ContextMenuStrip.Show(Me.livLogList, New Point(e.X, e.Y))
            End If
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    ''' <summary>
    ''' ログリストビューのコンテキストメニュー作成
    ''' </summary>
    ''' <param name="vListViewItem">メッセージ内容</param>
    ''' <remarks></remarks>
    Private Sub CreateLogListContext(ByVal vListViewItem As ListViewItem)
        ' A fresh menu is built on each call with its items cleared, then the log list items are
        ' added and wired to LogListContextMenu_Click.
        Dim mEvent As New BaseContextMenuClass.dClick(AddressOf LogListContextMenu_Click)
        Me.mLogListContextMenu = New AppLogListMenuClass(Me, vListViewItem)
        With Me.mLogListContextMenu
            .MenuItemClear()
            .AddCustomMenuOfLogList(mEvent)
        End With
    End Sub

    ''' <summary>
    ''' ログコンテキストメニューをクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LogListContextMenu_Click(sender As Object, e As EventArgs)
        Try
            Dim li As ListViewItem = Me.mLogListContextMenu.ListViewItem
            ' The item's tag is read late-bound; only "CopyMessage" acts, copying the Message
            ' column of the clicked line, and a click on empty space fails and is reported through
            ' ErrorMessage.
            If sender.tag = "CopyMessage" Then
                System.Windows.Forms.Clipboard.SetText(li.SubItems("Message").Text)
            End If
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub mnuOtherCancel_Click(sender As Object, e As EventArgs) Handles mnuOtherCancel.Click
        Try
            Dim f As New FormSendCancel
            f.ShowDialog(Me)
        Catch err As Exception
            ErrorMessage(err)
        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Function CompareLaunchDateTime(Optional type As String = "main")
        ' The comparison runs inside CatchDatabaseLockStatus; if that reports the database locked,
        ' an error is shown and False returned without comparing.
        Dim done As Boolean = False
        If Not CatchDatabaseLockStatus(New Action(
                                       Sub()
                                           done = AppCommonClass.CompareLaunchDateTime()
                                       End Sub)
                                       ) Then
            ErrorMessage("eDocArrangement2の設定画面が開かれている可能性があります。設定画面を閉じてください。")
            Return False
        End If

        ' Any value other than True from the comparison means the settings database changed since
        ' launch.
        If done Then
            Return True
        End If

        Dim messageBase As String() = {"設定データベースファイルが書き換えられた事を検出しました。",
                                       "eDocArrangement2 Scheduler を終了します。",
                                       "eDocArrangement2 が立ち上がっていたら終了してください。"}
        Dim messageBaseConfig As String() = {"設定データベースファイルが書き換えられた事を検出しました。",
                                             "変更された設定は保存せず破棄されました。",
                                             "eDocArrangement2 Scheduler を終了します。",
                                             "eDocArrangement2 が立ち上がっていたら終了してください。"}
        Dim messageBase_continueMonitoring As String() = {"設定データベースファイルが書き換えられた事を検出しました。",
                                                             "監視を停止します。"}
        ' "config" selects the text saying changes were discarded; any other type selects the exit
        ' text.
        Dim message As String() = If(type = "config", messageBaseConfig, messageBase)


        ' Read through Invoke because TimerProc calls this from a pool thread; while monitoring is
        ' on, the stop-monitoring text replaces either exit text.
        Dim cancelTimer As Boolean = CType(Me.Invoke(New Func(Of Boolean)(Function() Me.tsBtnTimer.Checked)), Boolean)
        If cancelTimer Then
            message = messageBase_continueMonitoring
        End If

        mMsg.MessageOut(String.Join(vbCrLf & vbCrLf, message), "Err", "")

        ' On the UI thread: with monitoring on, monitoring stops and the grid refreshes; otherwise
        ' the form closes, which FormClosing allows only when monitoring is off and nothing is
        ' running.
        Me.Invoke(
            CType(
                Sub()
                    If cancelTimer Then
                        Me.EndProc()
                        Me.DispScheduleList()
                    Else
                        Me.Close()
                    End If
                End Sub,
            Action)
        )

        ' False is returned after any detected change, so callers return without touching
        ' configuration.
        Return False
    End Function

End Class
