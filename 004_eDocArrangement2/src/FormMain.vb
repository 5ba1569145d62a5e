Imports System.IO
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.AppCommonClass

''' <summary>
''' メイン画面。ファイル一覧（ドラッグ＆ドロップまたはファイル選択）に対してバッチを実行し、結果をログ一覧に出す
''' </summary>
Public Class FormMain
    Private WithEvents mMsg As MessageControlClass

    Private mAppExec As AppExecClass
    Private mIsRunning As Boolean = False
    Private mLockWatching As LockDbClass

    Private mFileListContextMenu As AppFileListMenuClass
    Private mLogListContextMenu As AppLogListMenuClass

    ''' <summary>
    ''' 実行するバッチ名。FormBatchSelectorが設定する（選ばずに閉じると空）
    ''' </summary>
    Public Property RunBatchKey As String = ""

    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.Icon = My.Resources.eDocArrangement
            With Me.ImageList1.Images
                .Add("DefaultDocument", My.Resources.DefaultDocument)
            End With
            With Me.ImageList2.Images
                .Add("Err", My.Resources.Error16)
                .Add("Info", My.Resources.Info16)
                .Add("Warning", My.Resources.Warning16)
            End With
            Me.tsBtnRun.Image = My.Resources.Run
            Me.tsBtnSetting.Image = My.Resources.Setting
            Me.tsBtnFileClear.Image = My.Resources.FileClear
            Me.tsBtnMsgClear.Image = My.Resources.MsgClear

            SetListHeader()

            mMsg = New MessageControlClass
            With mMsg
                .Form = Me

                ' 画面のログの最大表示行数は共通設定から
                Dim maxLine As Integer
                If Not Integer.TryParse(GetHomeSetting("cboCommonLogMaxLine", "SelectedValue"), maxLine) Then maxLine = 500

                Dim lst As New ListViewMessage(Me, Me.livLogList, "Info", ListViewMessage.eListSequence.Front, maxLine)
                lst.SetSubItemMessage("Status", "正常")
                lst.SetSubItemDateFormat("Date", "yyyy/MM/dd")
                lst.SetSubItemDateFormat("Time", "HH:mm:ss")
                .RegisterObject("正常", Me.livLogList.Name, lst)

                ' エラーはログファイルにも出るが、エラー画面のみは画面だけに出す
                lst = New ListViewMessage(Me, Me.livLogList, "Err", ListViewMessage.eListSequence.Front, maxLine)
                lst.SetSubItemMessage("Status", "エラー")
                lst.SetSubItemDateFormat("Date", "yyyy/MM/dd")
                lst.SetSubItemDateFormat("Time", "HH:mm:ss")
                .RegisterObject("エラー", Me.livLogList.Name, lst)
                .RegisterObject("エラー画面のみ", Me.livLogList.Name, lst)

                ' ファイル一覧の状態列。キーはファイルのフルパス（項目のName）
                lst = New ListViewMessage(Me, Me.livFileList, "", ListViewMessage.eListSequence.Tail, -1)
                lst.NameOfMessage = "Status"
                .RegisterObject("状態", Me.livFileList.Name, lst)

                .RegisterObject("Err", "MsgBox1", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me))
                .RegisterObject("Info", "MsgBox2", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Information, Me))

                .RegisterObject("SBar", Me.StatusLabel1.Name, New StatusLabelMessage(Me.StatusLabel1))
                .RegisterObject("プログレスバー1", Me.ToolStripProgressBar1.Name, New ProgressBarMessage(Me.ToolStripProgressBar1, 10))
                .RegisterObject("プログレスバー2", Me.ToolStripProgressBar2.Name, New ProgressBarMessage(Me.ToolStripProgressBar2, 10))

                ' 出力先のない名前。mMsg_eMessageOutで画面の状態を切り替える合図
                .RegisterObject("StartProc", "", Nothing)
                .RegisterObject("EndProc", "", Nothing)
            End With

            ' スケジューラーと同じロックで、設定画面の同時編集を防ぐ
            mLockWatching = New LockDbClass(Path.Combine(CreateTempFolderInAllusers(TempFolderName.CommonData), "watching.db"))

            LoadFormSetting()
            mMsg.MessageOut("", "EndProc", "")
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub FormMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If mIsRunning Then
                e.Cancel = True
                mMsg.MessageOut("処理中です。処理をキャンセルしてから終了してください。", "Err", "")
                Return
            End If
            SaveFormSetting()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub SetListHeader()
        ' 列のNameはListViewMessageのサブアイテム名と合わせる
        For Each col As String() In {New String() {"ファイル名", "FileName", "200"}, New String() {"フォルダ", "Folder", "300"}, New String() {"状態", "Status", "100"}}
            With Me.livFileList.Columns.Add(col(0))
                .Name = col(1)
                .Width = CInt(col(2))
            End With
        Next
        For Each col As String() In {New String() {"種類", "Status", "70"}, New String() {"日付", "Date", "100"}, New String() {"時刻", "Time", "80"}, New String() {"内容", "Message", "400"}}
            With Me.livLogList.Columns.Add(col(0))
                .Name = col(1)
                .Width = CInt(col(2))
            End With
        Next
    End Sub

    ''' <summary>
    ''' 共通設定（\Home\HomeType\）の値。無ければ空
    ''' </summary>
    Private Function GetHomeSetting(ByVal aControlName As String, ByVal aValueName As String) As String
        Dim path As String = "\Home\HomeType\" & aControlName & "\"
        If gConfig.ExistsOfPath(path) AndAlso gConfig.ThreadOfPath(path).Exists(aValueName) Then
            Return gConfig.ThreadOfPath(path).DataValue(aValueName)
        End If
        Return ""
    End Function

#Region "ファイル一覧"
    Private Sub AddFiles(ByVal aPaths As IEnumerable(Of String))
        Dim iconKey As String = If(GetHomeSetting("chkCommonIconDisable", "Checked") = "True", "", "DefaultDocument")
        livFileList.BeginUpdate()
        Try
            For Each p As String In aPaths
                ' フォルダはその中のファイルを追加する
                Dim files As String() = If(Directory.Exists(p), Directory.GetFiles(p), New String() {p})
                For Each f As String In files
                    Dim fullPath As String = Path.GetFullPath(f)
                    If Not livFileList.Items.ContainsKey(fullPath) Then
                        Dim item As ListViewItem = livFileList.Items.Add(fullPath, Path.GetFileName(fullPath), iconKey)
                        item.SubItems.Add(New ListViewItem.ListViewSubItem(item, Path.GetDirectoryName(fullPath)) With {.Name = "Folder"})
                        item.SubItems.Add(New ListViewItem.ListViewSubItem(item, "") With {.Name = "Status"})
                    End If
                Next
            Next
        Finally
            livFileList.EndUpdate()
        End Try
    End Sub

    Private Sub livFileList_DragEnter(sender As Object, e As DragEventArgs) Handles livFileList.DragEnter
        If Not mIsRunning AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub livFileList_DragDrop(sender As Object, e As DragEventArgs) Handles livFileList.DragDrop
        Try
            AddFiles(CType(e.Data.GetData(DataFormats.FileDrop, False), String()))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuAddFile_Click(sender As Object, e As EventArgs) Handles mnuAddFile.Click
        Try
            Using dlg As New OpenFileDialog With {.Multiselect = True, .Title = "処理するファイルを選択してください", .RestoreDirectory = True}
                If dlg.ShowDialog(Me) = DialogResult.OK Then AddFiles(dlg.FileNames)
            End Using
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub tsBtnFileClear_Click(sender As Object, e As EventArgs) Handles tsBtnFileClear.Click
        livFileList.Items.Clear()
    End Sub

    Private Sub livFileList_MouseClick(sender As Object, e As MouseEventArgs) Handles livFileList.MouseClick
        Try
            If e.Button = MouseButtons.Right AndAlso Not mIsRunning Then
                mFileListContextMenu = New AppFileListMenuClass(Me, livFileList.GetItemAt(e.X, e.Y))
                With mFileListContextMenu
                    .MenuItemClear()
                    .AddCustomMenuOfFileList(AddressOf FileListContextMenu_Click)
                    .ContextMenuStrip.Show(livFileList, New Point(e.X, e.Y))
                End With
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub FileListContextMenu_Click(sender As Object, e As EventArgs)
        Try
            Dim li As ListViewItem = mFileListContextMenu.ListViewItem
            If li Is Nothing Then Return
            Select Case sender.tag
                Case "OpenFolder"
                    Process.Start(li.SubItems("Folder").Text)
                Case "Eexception"
                    For Each item As ListViewItem In livFileList.SelectedItems
                        livFileList.Items.Remove(item)
                    Next
                    If li.ListView IsNot Nothing Then livFileList.Items.Remove(li)
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "ログ一覧"
    Private Sub tsBtnMsgClear_Click(sender As Object, e As EventArgs) Handles tsBtnMsgClear.Click
        Try
            livLogList.Items.Clear()
            mMsg.Clear("SBar")
            mMsg.Clear("プログレスバー1")
            mMsg.Clear("プログレスバー2")
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub livLogList_DoubleClick(sender As Object, e As EventArgs) Handles livLogList.DoubleClick
        If livLogList.SelectedItems.Count > 0 Then mMsg.MessageOut(livLogList.SelectedItems(0).SubItems("Message").Text, "Info", "")
    End Sub

    Private Sub livLogList_MouseClick(sender As Object, e As MouseEventArgs) Handles livLogList.MouseClick
        Try
            If e.Button = MouseButtons.Right Then
                mLogListContextMenu = New AppLogListMenuClass(Me, livLogList.GetItemAt(e.X, e.Y))
                With mLogListContextMenu
                    .MenuItemClear()
                    .AddCustomMenuOfLogList(AddressOf LogListContextMenu_Click)
                    .ContextMenuStrip.Show(livLogList, New Point(e.X, e.Y))
                End With
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub LogListContextMenu_Click(sender As Object, e As EventArgs)
        Try
            Dim li As ListViewItem = mLogListContextMenu.ListViewItem
            If sender.tag = "CopyMessage" AndAlso li IsNot Nothing Then Clipboard.SetText(li.SubItems("Message").Text)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "実行"
    ''' <summary>
    ''' バッチを選んで、ファイル一覧を入力に別スレッドで実行する
    ''' </summary>
    Private Sub mnuRun_Click(sender As Object, e As EventArgs) Handles mnuRun.Click, tsBtnRun.Click
        Try
            If mIsRunning Then Return
            RunBatchKey = ""
            Using f As New FormBatchSelector
                f.ShowDialog(Me)
            End Using
            If RunBatchKey = "" Then Return

            Dim batchName As String = RunBatchKey
            Dim files As New List(Of String)
            For Each item As ListViewItem In livFileList.Items
                item.SubItems("Status").Text = ""
                files.Add(item.Name)
            Next
            mIsRunning = True
            Task.Run(Sub() Execute(batchName, files))
        Catch ex As Exception
            mIsRunning = False
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub Execute(ByVal aBatchName As String, ByVal aFiles As List(Of String))
        Dim dbFilePath As String = ""
        Try
            mMsg.MessageOut("", "StartProc", "")

            ' ファイル一覧を一時DBのInputFileListに書いて、バッチのメイン画面ファイル一覧にする
            dbFilePath = Path.Combine(CreateTempFolder(TempFolderName.FileList), Path.GetFileNameWithoutExtension(gIni.IniFileName) & "_FileList.db")
            Dim fileList As New AppFileListClass(dbFilePath)
            fileList.BeginTransaction()
            Try
                For Each f As String In aFiles
                    fileList.AddFileList("InputFileList", Path.GetDirectoryName(f), Path.GetFileName(f))
                Next
            Finally
                fileList.Commit()
                fileList.DisConnect()
            End Try

            Using exec As New AppExecClass(aBatchName, "", mMsg, dbFilePath, gConfig, gIni, False)
                mAppExec = exec
                mMsg.MessageOut("処理中", "SBar", "")
                mMsg.ProgressBarStack.Clear()
                exec.Exec(False)
                mMsg.MessageOut("", "SBar", "")
            End Using
        Catch ex As Exception
            mMsg.MessageOut(ex.Message, "エラー画面のみ", "")
        Finally
            mAppExec = Nothing
            mMsg.MessageOut("", "EndProc", "")
            Try
                If File.Exists(dbFilePath) Then
                    FileSystemClass.DeleteFile(dbFilePath, 5)
                    FileSystemClass.DeleteFolder(Path.GetDirectoryName(dbFilePath), 5)
                End If
            Catch ex As Exception
                'Do Nothing
            End Try
        End Try
    End Sub

    Private Sub mnuFileLoopCancel_Click(sender As Object, e As EventArgs) Handles mnuFileLoopCancel.Click
        If mAppExec IsNot Nothing Then
            mAppExec.FileLoopCancel = True
            mMsg.MessageOut("ファイルの繰り返し処理をキャンセルしています。", "SBar", "")
        End If
    End Sub

    Private Sub mnuCancel_Click(sender As Object, e As EventArgs) Handles mnuCancel.Click
        If mAppExec IsNot Nothing Then
            mAppExec.Cancel = True
            mMsg.MessageOut("処理をキャンセルしています。", "SBar", "")
        End If
    End Sub

    ''' <summary>
    ''' 実行中はキャンセル以外の操作を止める
    ''' </summary>
    Private Sub mMsg_eMessageOut(vName As String, vContorlName As String, vMessage As String) Handles mMsg.eMessageOut
        If vName = "StartProc" OrElse vName = "EndProc" Then
            mIsRunning = (vName = "StartProc")
            For Each item As ToolStripItem In New ToolStripItem() {mnuAddFile, mnuExit, mnuRun, mnuConfig, mnuPdfHelper, tsBtnRun, tsBtnSetting, tsBtnFileClear}
                item.Enabled = Not mIsRunning
            Next
            mnuFileLoopCancel.Enabled = mIsRunning
            mnuCancel.Enabled = mIsRunning
        End If
    End Sub
#End Region

#Region "ツール"
    Private Sub mnuConfig_Click(sender As Object, e As EventArgs) Handles mnuConfig.Click, tsBtnSetting.Click
        Try
            If mIsRunning Then Return
            If Not mLockWatching.DoLock() Then
                mMsg.MessageOut("eDocArrangement2 Schedulerがスケジュール実行中か、設定画面を開いている可能性があります。" & vbCrLf &
                                "複数ユーザーがログオンしている環境では、他のユーザーが操作している可能性があります。", "Err", "")
                Return
            End If
            Try
                ' 保存後のファイルを開き直してから設定画面を出す
                SetIniFile(False, False)
                gFormConfig = New FormConfig With {.AllowSaveSetting = True}
                gFormConfig.ShowDialog(Me)
            Finally
                gFormConfig.Dispose()
                gFormConfig = Nothing
                mLockWatching.DoUnlock()
            End Try
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuPdfHelper_Click(sender As Object, e As EventArgs) Handles mnuPdfHelper.Click
        Try
            Using f As New FormPdfHelper
                f.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
#End Region

#Region "FormSetting"
    Private Sub LoadFormSetting()
        Dim ctrl As New CtrlSaveLoadForTreeDBClass(Me)
        With ctrl.Group(Me.Name)
            .AddControlName(Me.Name)
            .AddControlName("SplitContainer1")
            .AddControlName("livFileList")
            .AddControlName("livLogList")
        End With
        ctrl.AddListViewOption("livFileList").HeaderOnly = True
        ctrl.AddListViewOption("livLogList").HeaderOnly = True
        ctrl.Load(gConfigInfo, Me.Name, Me.Controls)
    End Sub

    Private Sub SaveFormSetting()
        Dim ctrl As New CtrlSaveLoadForTreeDBClass(Me)
        With ctrl.Group(Me.Name)
            .AddControlName(Me.Name)
            .AddControlName("SplitContainer1")
            .AddControlName("livFileList")
            .AddControlName("livLogList")
        End With
        ctrl.AddListViewOption("livFileList").HeaderOnly = True
        ctrl.AddListViewOption("livLogList").HeaderOnly = True
        gConfigInfo.BeginTransaction()
        ctrl.Save(gConfigInfo, Me.Name, Me.Controls)
        gConfigInfo.Commit()
    End Sub
#End Region

End Class
