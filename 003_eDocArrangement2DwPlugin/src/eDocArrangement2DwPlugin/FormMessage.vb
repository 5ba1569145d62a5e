' Hosts a plugin run: it shows the progress and log output of one AppExecClass run for each entry
' in gExecuteSettings, then closes itself when the plugin configuration asks for that. On Load the
' form registers named message targets with MessageControlClass: list view rows, message boxes,
' the status label, two progress bars and three event-only names. Shown then starts Execute on a
' worker thread, and the lib code reports back through those names. The cancel callbacks, the
' close button state and the final close all depend on mAppExec and on the StartProc and EndProc
' messages that Execute sends.
Imports eDocArrangement2Lib

Namespace eDocArrangement2DwPlugin
Public Class FormMessage

    Private WithEvents mCtrl As CtrlSaveLoadForTreeDBClass
    Private WithEvents mMsg As MessageControlClass
    Private mAppExec As AppExecClass
    Private mIsRunning As Boolean = False
    Private mFileList As AppFileListClass
    Private mDbFilePath As String
    Private mLogListContextMenu As AppLogListMenuClass

    Public ReadOnly Property FileList() As AppFileListClass
        Get
            Return mFileList
        End Get
    End Property

    ''' <summary>
    ''' Stores the path that Execute later passes to every AppExecClass, creates the list on that
    ''' path, and leaves a transaction open on it before returning it to the caller.
    ''' </summary>
    Public Function CreateFileList(ByVal dbFilePath As String) As AppFileListClass
        mDbFilePath = dbFilePath
        mFileList = New AppFileListClass(mDbFilePath)
        mFileList.BeginTransaction()
        Return mFileList
    End Function


    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Try
            ' When the result view is disabled, the form still loads and runs Execute, but it
            ' stays invisible and off the taskbar, and Execute closes it as soon as the run ends.
            If IsNotShowResult() Then
                Me.ShowInTaskbar = False
                Me.Opacity = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            With ImageList1.Images
                .Add("Err", My.Resources.Resources.Error16)
                .Add("Info", My.Resources.Resources.Info16)
                .Add("Warning", My.Resources.Resources.Warning16)
            End With

            mCtrl = New CtrlSaveLoadForTreeDBClass(Me)
            mMsg = New eDocArrangement2Lib.MessageControlClass
            With mMsg
                .Form = Me

                Dim lReg As ListViewMessage

                ' Rows sent to "正常" carry the Info icon and Status text, and are kept to 100
                ' entries by the final argument. Their display is gated by IsRunning through
                ' RefDispControlFlag.
                lReg = New ListViewMessage(Me, livLogList, "Info", ListViewMessage.eListSequence.Front, 100)
                lReg.SetSubItemMessage("Status", "正常")
                lReg.SetSubItemDateFormat("Date", "yyyy/MM/dd")
                lReg.SetSubItemDateFormat("Time", "HH:mm:ss")
                lReg.RefDispControlFlag = AddressOf IsRunning
                .RegisterObject("正常", livLogList.Name, lReg)

                ' Built without the form reference and without a display flag, unlike the "正常"
                ' entry above.
                lReg = New ListViewMessage(livLogList, "Err", ListViewMessage.eListSequence.Front, 100)
                lReg.SetSubItemMessage("Status", "エラー")
                lReg.SetSubItemDateFormat("Date", "yyyy/MM/dd")
                lReg.SetSubItemDateFormat("Time", "HH:mm:ss")
                .RegisterObject("エラー", livLogList.Name, lReg)

                Dim lMsgReg As MsgboxMessage
                lMsgReg = New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me)
                .RegisterObject("Err", "MsgBox1", lMsgReg)
                lMsgReg = New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Information, Me)
                .RegisterObject("Info", "MsgBox2", lMsgReg)

                Dim sReg As StatusLabelMessage
                sReg = New StatusLabelMessage(StatusLabel1)
                .RegisterObject("SBar", StatusLabel1.Name, sReg)

                Dim bReg As ProgressBarMessage
                bReg = New ProgressBarMessage(ToolStripProgressBar1, 10)
                .RegisterObject("プログレスバー1", ToolStripProgressBar1.Name, bReg)

                bReg = New ProgressBarMessage(ToolStripProgressBar2, 10)
                .RegisterObject("プログレスバー2", ToolStripProgressBar2.Name, bReg)

                ' Registered with no target, so these names only raise eMessageOut, which
                ' mMsg_eMessageOut uses to toggle the close button.
                .RegisterObject("StartProc", "", Nothing)
                .RegisterObject("EndProc", "", Nothing)
                .RegisterObject("ExecStop", "", Nothing)
            End With

            ' The columns must exist before LoadFormSetting restores their saved layout.
            SetLogListHeader()

            ' The first callback stops the file loop and the second sets a full cancel. Each acts
            ' only while a run is active; when mAppExec is Nothing, the ?. yields Nothing, which
            ' If treats as False.
            AppCommonClass.ManagingCancel.RegisterCancelMethod(
                Sub()
                    If mAppExec?.IsRunning Then
                        mAppExec.FileLoopCancel = True
                    End If
                End Sub,
                Sub()
                    If mAppExec?.IsRunning Then
                        mAppExec.Cancel = True
                    End If
                End Sub)

            LoadFormSetting()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Function IsRunning() As Boolean
        Return mIsRunning
    End Function
    ''' <summary>
    ''' The Name values (Status, Date, Time, Message) are the subitem keys used by the
    ''' ListViewMessage registrations and by the copy menu.
    ''' </summary>
    Private Sub SetLogListHeader()
        Dim lVeader As ColumnHeader

        lVeader = livLogList.Columns.Add("種類")
        lVeader.Name = "Status"
        lVeader.Width = 70
        lVeader.TextAlign = HorizontalAlignment.Left

        lVeader = livLogList.Columns.Add("日付")
        lVeader.Name = "Date"
        lVeader.Width = 100
        lVeader.TextAlign = HorizontalAlignment.Left

        lVeader = livLogList.Columns.Add("時刻")
        lVeader.Name = "Time"
        lVeader.Width = 80
        lVeader.TextAlign = HorizontalAlignment.Left

        lVeader = livLogList.Columns.Add("内容")
        lVeader.Name = "Message"
        lVeader.Width = 400
        lVeader.TextAlign = HorizontalAlignment.Left
    End Sub

    Private Sub FormMessage_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Dim lReference As ListViewMessage
            ' Fetches the list view target registered on Load under "正常" and "livLogList", then
            ' starts its display control before any messages arrive.
            lReference = CType(mMsg.ControlReference.Thread("正常").Thread("livLogList").DataReference("Ref"), ListViewMessage)
            lReference.StartDispControl()

            ' Runs on the thread pool so the UI keeps pumping while the lib code posts messages,
            ' and so closing later needs Invoke.
            Task.Run(Sub() Execute())

        Catch ex As Exception
            mMsg.MessageOut(ex.Message & vbNewLine & ex.StackTrace, "Err", "")
        End Try
    End Sub
    Private Sub CreateLogListContext(ByVal vListViewItem As System.Windows.Forms.ListViewItem)
        Dim lClickEvent As BaseContextMenuClass.dClick
        lClickEvent = AddressOf LogListContextMenu_Click
        ' A new menu is built on every right click, bound to the item under the cursor, which is
        ' Nothing when the click lands on empty space.
        mLogListContextMenu = New AppLogListMenuClass(Me, vListViewItem)
        With mLogListContextMenu
            .MenuItemClear()
            .AddCustomMenuOfLogList(lClickEvent)
        End With
    End Sub

    Private Sub livLogList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles livLogList.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                CreateLogListContext(livLogList.GetItemAt(e.X, e.Y))
                mLogListContextMenu.ContextMenuStrip.Show(livLogList, New System.Drawing.Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
    Private Sub LogListContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim lItem As System.Windows.Forms.ListViewItem
            lItem = mLogListContextMenu.ListViewItem

            ' The menu item's Tag selects the action, and only "CopyMessage" is handled: it copies
            ' the Message subitem of the clicked row.
            Select Case sender.tag
                Case "CopyMessage"
                    Clipboard.SetText(lItem.SubItems("Message").Text)
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub Exec(ByVal aNotClearFileList As Boolean)
        Try
            mMsg.MessageOut("処理中", "SBar", "")

            ' Clears the progress bar stack so that nested progress from the previous setting does
            ' not carry over.
            mMsg.ProgressBarStack.Clear()

            mAppExec.Exec(aNotClearFileList)

            mMsg.MessageOut("", "SBar", "")
        Catch ex As Exception
            mMsg.MessageOut(ex.Message & vbNewLine & ex.StackTrace, "Err", "")
        End Try
    End Sub

    Private Sub Execute()
        Try

            ' Disables the close button for the whole run through mMsg_eMessageOut.
            mMsg.MessageOut("", "StartProc", "")

            Dim lExecCount As Integer = 1
            Dim lOptStr As String = ""
            With gConfigPlugin
                If .Exists("PluginConfigForm_" & gPluginID) AndAlso
                    .Thread("PluginConfigForm_" & gPluginID).Exists("txtOptionString") Then

                    ' The option string typed in the plugin config form, or an empty string if it
                    ' was never saved, goes to every AppExecClass.
                    lOptStr = gConfigPlugin.Thread("PluginConfigForm_" & gPluginID).Thread("txtOptionString").DataValue("Text")

                End If
            End With
            For Each lSetting As String In gExecuteSettings
                Try
                    Using lExecClass As New AppExecClass(lSetting, "", mMsg, mDbFilePath, gConfig, gIni, False, lOptStr)

                        ' Published so the cancel callbacks registered on Load can reach the run
                        ' that is currently executing.
                        mAppExec = lExecClass

                        AppCommonClass.ManagingCancel.RegisterExecInfo(lSetting, "実行中")

                        ' True for every setting except the last. With 3 settings, the counts 1, 2
                        ' and 3 give True, True, False, so only the final run may clear the file
                        ' list.
                        Exec(lExecCount <> gExecuteSettings.Count)

                        AppCommonClass.ManagingCancel.RemoveExecInfo()

                        ' Either cancel flag ends the whole sequence, so any remaining settings
                        ' are skipped.
                        If lExecClass.Cancel OrElse lExecClass.FileLoopCancel Then Exit For

                        lExecCount += 1

                    End Using
                Catch ex As Exception
                    Throw ex
                End Try
            Next

        Catch ex As Exception
            mMsg.MessageOut(ex.Message & vbNewLine & ex.StackTrace, "Err", "")
        Finally
            ' Always re-enables the close button, even after an error or a cancel.
            mMsg.MessageOut("", "EndProc", "")

            mFileList = Nothing

            Dim lMsec As Integer = 0
            With gConfigPlugin
                If .Exists("PluginConfigForm_" & gPluginID) Then
                    With .Thread("PluginConfigForm_" & gPluginID)

                        ' A hidden form closes at once. Invoke marshals the close onto the UI
                        ' thread, and its exceptions are swallowed, for example if the form is
                        ' already closing.
                        If IsNotShowResult() Then
                            Try
                                Me.Invoke(New CloseDelegate(AddressOf CloseForm))
                            Catch ex As Exception

                            End Try

                        Else
                            ' Auto close waits the configured number of seconds on this worker
                            ' thread, then closes. If the time text does not parse as an integer,
                            ' the form stays open.
                            If .Thread("chkAutoCloseForm").DataValue("Checked") = "True" AndAlso
                                Integer.TryParse(.Thread("txtAutoCloseFormTime").DataValue("Text"), lMsec) Then

                                CommonLibClass.Sleep(lMsec * 1000)

                                Try
                                    Me.Invoke(New CloseDelegate(AddressOf CloseForm))
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End With
                End If
            End With

        End Try
    End Sub

    Delegate Sub CloseDelegate()
    Private Sub CloseForm()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Returns True only when the plugin group and chkNotShowResult both exist and the stored value
    ''' is exactly "True". A missing entry or any exception yields False.
    ''' </summary>
    Private Function IsNotShowResult() As Boolean

        Try
            With gConfigPlugin
                If .Exists("PluginConfigForm_" & gPluginID) Then
                    With .Thread("PluginConfigForm_" & gPluginID)

                        If .Exists("chkNotShowResult") Then
                            Return .Thread("chkNotShowResult").DataValue("Checked") = "True"
                        End If

                    End With
                End If
            End With
        Catch ex As Exception

        End Try

        Return False

    End Function

    Private Sub mMsg_eMessageOut(ByVal vName As String, ByVal vContorlName As String, ByVal vMessage As String) Handles mMsg.eMessageOut

        ' Driven by the event-only names registered on Load. StartProc locks the close button, and
        ' EndProc or ExecStop unlocks it.
        If vName = "StartProc" Then
            btnClose.Enabled = False

        ElseIf vName = "EndProc" Then
            btnClose.Enabled = True

        ElseIf vName = "ExecStop" Then
            btnClose.Enabled = True

        End If

    End Sub

#Region "FormSetting"
    ''' <summary>
    ''' Restores the form and the list view under a key unique to this plugin. HeaderOnly limits the
    ''' list view part to its column headers, so past log rows are not reloaded.
    ''' </summary>
    Private Sub LoadFormSetting()
        Dim lCS = New CtrlSaveLoadForTreeDBClass(Me)
        Dim lGrp As CtrlSaveLoadGroupClass

        lGrp = lCS.Group("PluginMessageForm_" & gPluginID)

        lGrp.AddControlName(Me.Name)
        lGrp.AddControlName("livLogList")

        Dim lLoadOpt = lCS.AddListViewOption("livLogList")
        lLoadOpt.HeaderOnly = True

        lCS.Load(gConfigPlugin, "PluginMessageForm_" & gPluginID, Me.Controls)
    End Sub
    ''' <summary>
    ''' Must use the same group key, control names and options as LoadFormSetting, or saved values
    ''' will not be found on the next load. The save runs inside a transaction on gConfigPlugin.
    ''' </summary>
    Private Sub SaveFormSetting()
        Dim lCS = New CtrlSaveLoadForTreeDBClass(Me)
        Dim lGrp As CtrlSaveLoadGroupClass

        lGrp = lCS.Group("PluginMessageForm_" & gPluginID)
        lGrp.AddControlName(Me.Name)
        lGrp.AddControlName("livLogList")

        Dim lSaveOpt = lCS.AddListViewOption("livLogList")
        lSaveOpt.HeaderOnly = True

        gConfigPlugin.BeginTransaction()
        lCS.Save(gConfigPlugin, "PluginMessageForm_" & gPluginID, Me.Controls)
        gConfigPlugin.Commit()
    End Sub
#End Region

    ''' <summary>
    ''' Errors while saving are swallowed so that they can never block the form from closing.
    ''' </summary>
    Private Sub FormMessage_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            SaveFormSetting()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
End Namespace
