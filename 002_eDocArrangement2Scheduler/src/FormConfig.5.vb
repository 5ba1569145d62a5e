' Backs the settings dialog's tree view and the panels behind it, over two settings trees:
' mSetting for the common-settings branch and mSettingTool for the tool branch. Selecting a node
' routes it by its Tag to mTreeCtrl or mTreeCtrlOfTool, which swap panels and save the panel being
' left. It also rebuilds mContextMenu for that node. Panel controls are reset to defaults through
' the eInitializePanel event. OK writes the tree and the visible panel back into both trees, runs
' two visitor passes over mSetting and commits; Cancel rolls both back. The schedule panel's time
' and exclusion-interval lists are edited and checked here.
Option Explicit On
Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib
Imports BelvoRo.Control
Imports BelvoRo.DocuWorks

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "メニューのコマンド処理関連"
    ''' <summary>
    ''' Inserts the serialized setting text into aSetting and mirrors the new subtree into
    ''' TreeView1. Position 2 appends it as the last child of the right-clicked node; any other
    ''' position is added to that node's data number in its parent. For example, a node numbered 3
    ''' with position 1 inserts at number 4.
    ''' </summary>
    Private Sub PasteProc(ByVal setting As String, ByVal position As Integer, ByVal label As String, ByVal aSetting As TreeDBClass, ByVal aTreeCtrl As TreeAndPanelContorlForTreeDBClass)
        Dim tmpThread As TreeDBClass = aSetting.ThreadOfPath(aTreeCtrl.GetFullPathOfKey(mContextMenu.TreeNode))
        Dim tmpView As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)

        ' Writes the panel of the selected node into aSetting first, so its edits are already in
        ' the tree before the insert and reload change it.
        aTreeCtrl.SavePanelOfSelectedNode(Me, aSetting, TreeView1.SelectedNode)

        'データベースから読み込む
        Dim aThread As TreeDBClass
        Dim targetNode As TreeNode = Nothing
        Dim SaveLoadData As New DataSaveLoadForTreeDBClass

        If position = 2 Then
            ' Appends after the last child; the new entry is then read back with
            ' ThreadOfNumber(Count), because the count has grown by one. With 3 children it
            ' inserts at 4 and reads number 4.
            SaveLoadData.InsertLoadString(tmpThread, setting, label, tmpThread.Count + 1)
            aThread = tmpThread.ThreadOfNumber(tmpThread.Count)
            ' A childless node becomes the load target itself; otherwise its last child is the
            ' anchor for Add mode.
            If mContextMenu.TreeNode.GetNodeCount(False) = 0 Then
                targetNode = mContextMenu.TreeNode
            Else
                targetNode = mContextMenu.TreeNode.LastNode
            End If
        Else
            Dim targetNo As Integer = CInt(tmpThread.Parent.DataNo(tmpThread.Name) + position)
            SaveLoadData.InsertLoadString(tmpThread.Parent, setting, label, CInt(tmpThread.Parent.DataNo(tmpThread.Name) + position))
            aThread = tmpThread.Parent.ThreadOfNumber(targetNo)
            targetNode = mContextMenu.TreeNode
        End If

        'TreeViewに反映する
        tmpView.TreeData = aThread
        ' Only position 0 loads in Insert mode at the target node; every other position loads in
        ' Add mode.
        If position = 0 Then
            tmpView.Load(targetNode, TreeViewSaveLoadForTreeDBClass.eCreateMode.Insert, True, "")
        ElseIf position = 1 Then
            tmpView.Load(targetNode, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, True, "")
        ElseIf mContextMenu.TreeNode.GetNodeCount(False) = 0 Then
            tmpView.Load(targetNode, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, True, "")
        Else
            tmpView.Load(targetNode, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, True, "")
        End If
        ' パネル情報を更新
        RenameNodeText(aTreeCtrl.GetNode(aThread.GetPathOfKey))
    End Sub
#End Region

    ''' <summary>
    ''' Selects the node under the cursor for any mouse button, so a right-click also changes the
    ''' selection and raises AfterSelect before the menu appears.
    ''' </summary>
    Private Sub TreeView1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseClick
        Try
            ' クリックした位置のノードを選択する
            TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)

            ' Clicks on empty space leave SelectedNode Nothing and show no menu.
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso TreeView1.SelectedNode IsNot Nothing Then
                '右クリックの位置でコンテキストメニューの表示
                If mContextMenu Is Nothing Or (mContextMenu IsNot Nothing AndAlso mContextMenu.IsShowing = False) Then
                    ' コンテキストメニュー形成
                    CreateContextMenu(TreeView1.SelectedNode)

                    If mContextMenu IsNot Nothing Then
                        TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip
                        mContextMenu.ContextMenuStrip.Show(TreeView1, New Point(e.X, e.Y))
                    End If
                End If
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces mContextMenu with a fresh menu on every call and fills it according to the node's
    ''' Tag. ToolHomeType and any unlisted tag get no custom items after MenuItemClear.
    ''' </summary>
    Private Sub CreateContextMenu(ByVal vNode As TreeNode)
        Dim aMenuClick As New BaseContextMenuClass.dClick(AddressOf ContextMenu_Click)
        mContextMenu = New AppConfigMenuClass(Me, vNode, ImageList1)

        With mContextMenu
            .MenuItemClear()
            'カレントタイプ別
            Select Case vNode.Tag
                Case "HomeType"
                    .AddCustomMenuOfHomeNode(aMenuClick)
                Case "ScheduleType"
                    .AddCustomMenuOfScheduleNode(aMenuClick)
                Case "ToolHomeType"
                Case "ToolReplaceListType"
                    .AddCustomMenuOfToolReplaceListNode(aMenuClick)
                Case "ToolReplaceType"
                    .AddCustomMenuOfToolReplaceNode(aMenuClick)
                Case "ToolFolderType"
                    .AddCustomMenuOfToolFolderNode(aMenuClick)
            End Select
        End With
    End Sub

#Region " コンテキストメニュー関連 "
    ''' <summary>
    ''' Rejects a new label that ExistsUniqueNameInAllNode finds among the nodes returned by
    ''' GetNode(e.Node, 1); cancelling restores the old text.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        Try
            '変更後の名前が既存の名前と重複するか調べる
            If mTreeCtrl.ExistsUniqueNameInAllNode(mTreeCtrl.GetNode(e.Node, 1).Nodes, e.Label, "") Then
                '元に戻す
                mMsg.MessageOut("既に使用されている名前です。", "Err", "")
                e.CancelEdit = True
            End If
            ' Label editing is switched off after every edit, accepted or not, so it stays off
            ' until something sets LabelEdit to True again.
            Me.TreeView1.LabelEdit = False
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Routes by the first four characters of the node's Tag: "ToolFolderType" goes to the tool
    ''' controller with mSettingTool, and "HomeType" goes to the main controller with mSetting. The
    ''' other controller then saves its previous panel and disables all of its panels, so only one
    ''' tree's panels are active. A Tag shorter than four characters throws and is reported through
    ''' ErrorMessage.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Try
            If e.Node.Tag.ToString.Substring(0, 4) = "Tool" Then
                mTreeCtrlOfTool.ChangePanel(Me, e.Node, mSettingTool)
                If mTreeCtrl IsNot Nothing Then
                    mTreeCtrl.PerviousPanelSave(mSetting)
                    mTreeCtrl.DisableAllPanel()
                End If
            Else
                mTreeCtrl.ChangePanel(Me, e.Node, mSetting)
                If mTreeCtrlOfTool IsNot Nothing Then
                    mTreeCtrlOfTool.PerviousPanelSave(mSettingTool)
                    mTreeCtrlOfTool.DisableAllPanel()
                End If
            End If
            ' Keeps TreeView1's context menu matched to the new selection unless a menu is
            ' showing; the strip is cleared when no menu object exists.
            If mContextMenu Is Nothing Or (mContextMenu IsNot Nothing AndAlso mContextMenu.IsShowing = False) Then
                ' コンテキストメニュー形成
                CreateContextMenu(TreeView1.SelectedNode)
                If mContextMenu IsNot Nothing Then
                    TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip
                Else
                    TreeView1.ContextMenuStrip = Nothing
                End If
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by mTreeCtrl to reset a panel to defaults; only HomeType and ScheduleType panels have
    ''' initializers here, so other names do nothing.
    ''' </summary>
    Private Sub mTreeCtrl_eInitializePanel(ByVal vName As String, ByVal vNode As System.Windows.Forms.TreeNode, ByVal vCurrentPath As eDocArrangement2Lib.TreeDBClass) Handles mTreeCtrl.eInitializePanel
        Select Case vName
            Case "HomeType"
                InitializeControlOnHomeType(vNode)
            Case "ScheduleType"
                InitializeControlOnScheduleType(vNode)
        End Select
    End Sub

    Private Sub InitializeControlOnHomeType(ByVal vNode As TreeNode)
        'パネルの初期化
        chkCommonCopyAllUser.Checked = False
        chkCommonStopAfterProcessing.Checked = False
        chkCommonTimerStart.Checked = False
        chkCommonMinimized.Checked = False
        ' Event log output is suppressed by default, unlike the other options, which start
        ' unchecked.
        chkDoNotOutputEventLog.Checked = True
        txtStartMacro.Text = ""
        txtEndMacro.Text = ""
    End Sub

    Private Sub InitializeControlOnScheduleType(ByVal vNode As TreeNode)
        'パネルの初期化
        lstTime.Items.Clear()
        txtTime.Text = ""
        lstOutInterval.Items.Clear()
        txtOutEndTime.Text = ""
        txtOutStartTime.Text = ""

        ' The default schedule runs on an interval of 00:00:10, and interval mode is selected
        ' rather than fixed times.
        txtIntervalSecond.Text = "10"
        txtIntervalMinute.Text = "00"
        txtIntervalHour.Text = "00"
        rdoScheduleTime.Checked = False
        rdoScheduleInterval.Checked = True

        ' 監視ディレクトリリスト
        txtWatchFolderSearchFile.Text = "*.*"
        chkWatchUnderFolder.Checked = False
        txtWatchFolderRegexp.Text = ""
        txtWatchFolder.Text = ""
        chkWriteLogNoFile.Checked = False
        chkRunIfFileExists.Checked = False
        txtExecCondition.Text = ""
        txtFileSearchErrorMacro.Text = ""
        chkOpenCheck.Checked = False
        txtOpenCheckTime.Text = "3"
        chkSizeCheck.Checked = False
        txtSizeCheckTime.Text = "3"
        chkMaximumNumberOfFile.Checked = False
        txtMaximumNumberOfFile.Text = ""
        ' Setting Checked raises CheckedChanged only when the value actually changes, so the
        ' handlers are called directly to bring dependent controls in line with the reset values.
        chkWatchUnderFolder_CheckedChanged(Nothing, Nothing)
        chkOpenCheck_CheckedChanged(Nothing, Nothing)
        chkSizeCheck_CheckedChanged(Nothing, Nothing)
        chkMaximumNumberOfFile_CheckedChanged(Nothing, Nothing)

        ' ListView.Clear removes columns as well as items, so the four columns are recreated on
        ' every reset. The File and FolderRegexp names match keys that
        ' ReplaceUnicodeYenToBackSlash converts.
        livWatchFolder.Clear()
        With livWatchFolder
            Dim rowHeader As System.Windows.Forms.ColumnHeader

            rowHeader = .Columns.Add("フォルダ名")
            rowHeader.Name = "Folder"
            rowHeader.Width = 220
            rowHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Left

            rowHeader = .Columns.Add("ファイル名")
            rowHeader.Name = "File"
            rowHeader.Width = 120
            rowHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Left

            rowHeader = .Columns.Add("下位フォルダ検索")
            rowHeader.Name = "UnderFolder"
            rowHeader.Width = 120
            rowHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Left

            rowHeader = .Columns.Add("フォルダ正規表現")
            rowHeader.Name = "FolderRegexp"
            rowHeader.Width = 200
            rowHeader.TextAlign = System.Windows.Forms.HorizontalAlignment.Left

        End With

        ' 対象プロセス
        If gConfig.Exists("Home") Then
            Dim aList As New ArrayList
            SetProcList(gConfig.Thread("Home").Thread("BatchList"), aList)
            If aList.Count > 0 Then
                With cmbTargetProc
                    .DataSource = aList
                    .DisplayMember = "Value"
                    .ValueMember = "Key"
                End With
            End If
        End If
        ' Clears the selection and copies the resulting text into the label.
        cmbTargetProc.SelectedValue = ""
        lblTargetProc.Text = cmbTargetProc.Text

        chkWriteLog.Checked = False
        ' Log defaults are append mode with a cyclic limit of 500, SJIS encoding and daily append
        ' files.
        txtScheduleLogCyclicMax.Text = "500"
        rdoScheduleLogCyclic.Checked = False
        rdoScheduleLogAppend.Checked = True
        rdoCommonLogCyclic_CheckedChanged(Nothing, Nothing)
        txtScheduleErrLogFile.Text = ""
        txtScheduleLogFile.Text = ""

        Dim cmbox As New ComboBoxClass(cboScheduleLogCharSet)
        cmbox.AddItem("SJIS")
        cmbox.AddItem("UTF-8")
        cmbox.BindData("SJIS", ComboBoxClass.SelectType.text)

        Dim SourceList = New ArrayList
        With SourceList
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Day", "日単位"))
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Month", "月単位"))
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Year", "年単位"))
        End With
        With cboScheduleLogAppendType
            .DataSource = SourceList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "Day"
        End With

        ' Syncs the log-related controls with chkWriteLog, which was reset above.
        chkWriteLog_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Walks aThread's child threads depth-first, adding every BatchType node and recursing into
    ''' FolderType nodes. Children with any other Tag are skipped along with everything below them.
    ''' A batch is left out when its containing thread is a FolderType whose chkFolderHiddenSchedule
    ''' Checked value is "True". For example, batch "X" inside a hidden folder is skipped, while
    ''' batch "Y" in a normal folder adds ("Y","Y").
    ''' </summary>
    Private Sub SetProcList(ByVal aThread As TreeDBClass, ByVal aItem As ArrayList)
        With aThread
            For Each aKey As String In .Keys
                If .DataType(aKey) = TreeDBClass.eDataType.Thread Then
                    Dim aP As TreeDBClass = .Thread(aKey)
                    If aP.Exists("Tag") AndAlso aP.DataValue("Tag") = "BatchType" Then
                        Dim bIns As Boolean = True
                        Dim aPF As TreeDBClass = aP.Parent
                        If aPF.Exists("Tag") AndAlso aPF.DataValue("Tag") = "FolderType" Then
                            If aPF.Exists("FolderType") Then
                                Dim aFT As TreeDBClass = aPF.Thread("FolderType")
                                If aFT.Exists("chkFolderHiddenSchedule") AndAlso aFT.Thread("chkFolderHiddenSchedule").DataValue("Checked") = "True" Then
                                    ' スケジュール非表示フォルダ内のアクションは対象外
                                    bIns = False
                                End If
                            End If
                        End If
                        If bIns Then
                            aItem.Add(New System.Collections.Generic.KeyValuePair(Of String, String)(aP.DataValue("Text"), aP.DataValue("Text")))
                        End If
                    ElseIf aP.Exists("Tag") AndAlso aP.DataValue("Tag") = "FolderType" Then
                        SetProcList(aThread.Thread(aKey), aItem)
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' The order matters. The tree structure is saved first, then the visible panel, so the visitor
    ''' passes that follow see the final data. Commit runs only after those passes have changed
    ''' mSetting.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' When CompareLaunchDateTime returns False, both trees are rolled back and the form
            ' closes without DialogResult OK.
            If AppCommonClass.CompareLaunchDateTime() = False Then
                ' フォームが開かれてから更新があった場合は更新しない
                mSetting.Rollback()
                If mSettingTool IsNot Nothing Then
                    mSettingTool.Rollback()
                End If
                mClickedCloseButton = True
                Me.Close()
                Exit Sub
            End If

            Dim SaveLoadData As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
            SaveLoadData.TreeData = mSetting
            SaveLoadData.Save(TreeView1.Nodes("Home"))  'データベースに保存
            SaveLoadData.TreeData = mSettingTool
            SaveLoadData.Save(TreeView1.Nodes("ToolHome"))  'データベースに保存
            ' A selected path that begins with 共通設定 belongs to the main tree; every other path is
            ' saved through the tool controller. A selection of Nothing throws and is reported
            ' through ErrorMessage.
            If CommonLibClass.GetStringWithRegEx(TreeView1.SelectedNode.FullPath, "^(共通設定)", RegexOptions.None) <> "" Then
                mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, TreeView1.SelectedNode)
            Else
                mTreeCtrlOfTool.SavePanelOfSelectedNode(Me, mSettingTool, TreeView1.SelectedNode)
            End If

            ' chkCommonReplaceYenがチェックされていない場合、パス区切り文字を\に置換する
            Dim chkCommonReplaceYenPath As String = "\Home\HomeType\chkCommonReplaceYen\"

            Dim bChkChecked As Boolean = False
            ' bChkChecked becomes True only when the Checked value exists as string data and
            ' equals "True"; a missing node or any other value leads to the conversion below.
            If mSetting.ExistsOfPath(chkCommonReplaceYenPath) Then
                Dim aChecked As TreeDBClass = mSetting.ThreadOfPath(chkCommonReplaceYenPath)
                If aChecked.Exists("Checked") Then
                    If aChecked.DataType("Checked") = TreeDBClass.eDataType.StringData AndAlso aChecked.DataValue("Checked") = "True" Then
                        bChkChecked = True
                    End If
                End If
            End If

            If Not bChkChecked Then
                mSetting.Accept(AddressOf ReplaceUnicodeYenToBackSlash)
            End If

            ' Runs on every OK, regardless of the yen setting.
            mSetting.Accept(AddressOf AdjustTargetProcComboBox)

            mSetting.Commit()
            If mSettingTool IsNot Nothing Then
                mSettingTool.Commit()
            End If

            AppCommonClass.WriteUpdateDateAndCopyToAllUsers(mSetting, False)

            ' The prompt appears only when gConfigSchedule has HomeType, its copy-to-AllUsers
            ' Checked value is "False", and gIni reports a database in AllUsers.
            If gConfigSchedule.ExistsOfPath("\Home\HomeType\") AndAlso
                    gConfigSchedule.Thread("Home").Thread("HomeType").Thread("chkCommonCopyAllUser").DataValue("Checked") = "False" AndAlso
                    gIni.ExistsDbInAllUsers = True Then

                mMsg.MessageOut("「設定ファイルをAllUsersフォルダにコピーする」の設定がオフになりました。" & Chr(13) & Chr(10) & "AllUsersフォルダの設定ファイルを削除しますか？", "MsgBoxYesNo", "")
                ' Yes deletes the AllUsers database; No only shows a warning and leaves the file
                ' in place.
                If mMsg.MessageBoxResult = MsgBoxResult.Yes Then
                    gIni.DeleteDbInAllUsers()

                Else
                    mMsg.MessageOut("AllUsersフォルダの設定ファイルを削除せず、" & Chr(13) & Chr(10) & "設定ファイルをAllUsersフォルダにコピーしない場合は、" & Chr(13) & Chr(10) &
                                    "サービスの実行時に設定が正しく適用されない可能性があります。", "Info", "")
                End If
            End If

            ' Set before Close so the closing path can tell that the dialog was closed by a
            ' button.
            mClickedCloseButton = True
            Me.DialogResult = Windows.Forms.DialogResult.OK

            Me.Close()
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Visitor applied through Accept that recurses into every child thread. It converts three
    ''' kinds of values: the Text of a TextBox entry (the thread has Type "TextBox"); Text values
    ''' whose grandparent is livWatchFolder, except under ColumnHeader; and File or FolderRegexp
    ''' values whose great-grandparent is livWatchFolder.
    ''' </summary>
    Private Sub ReplaceUnicodeYenToBackSlash(ByVal aData As TreeDBClass)
        With aData
            For Each aKey As String In .Keys
                If .DataType(aKey) = TreeDBClass.eDataType.StringData Then
                    If aKey = "Type" AndAlso .DataValue(aKey) = "TextBox" Then
                        .DataValue("Text") = GetStringWithBackSlash(.DataValue("Text"))
                    End If
                    If aKey = "Text" AndAlso .Parent IsNot Nothing AndAlso .Parent.Parent IsNot Nothing AndAlso .Parent.Parent.Name = "livWatchFolder" AndAlso .Parent.Name <> "ColumnHeader" Then
                        .DataValue(aKey) = GetStringWithBackSlash(.DataValue(aKey))
                    End If
                    If (aKey = "File" OrElse aKey = "FolderRegexp") AndAlso (.Parent IsNot Nothing AndAlso .Parent.Parent IsNot Nothing AndAlso .Parent.Parent.Parent IsNot Nothing AndAlso .Parent.Parent.Parent.Name = "livWatchFolder") Then
                        .DataValue(aKey) = GetStringWithBackSlash(.DataValue(aKey))
                    End If
                ElseIf .DataType(aKey) = TreeDBClass.eDataType.Thread Then
                    .Thread(aKey).Accept(AddressOf ReplaceUnicodeYenToBackSlash)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' 円記号（U+00A5）をパス区切り文字の \ に置き換えた文字列を返す。
    ''' </summary>
    Private Function GetStringWithBackSlash(ByVal aText As String) As String
        Return mReUnicodeYen.Replace(aText, mBackSlash)
    End Function

    ''' <summary>
    ''' Visitor that stops descending at threads whose CurrentPath matches mReTargetProcComboBox. On
    ''' such a thread, SelectedIndex is removed when it is "-1" while SelectedValue holds a
    ''' non-empty string. For example, SelectedValue "Y" with SelectedIndex "-1" loses the index,
    ''' but an empty SelectedValue keeps it.
    ''' </summary>
    Private Sub AdjustTargetProcComboBox(ByVal thread As TreeDBClass)
        If mReTargetProcComboBox.IsMatch(thread.CurrentPath) Then
            If thread.Exists("SelectedValue") AndAlso
                    thread.DataType("SelectedValue") = TreeDBClass.eDataType.StringData AndAlso thread.DataValue("SelectedValue") <> "" AndAlso
                    thread.Exists("SelectedIndex") AndAlso
                    thread.DataType("SelectedIndex") = TreeDBClass.eDataType.StringData AndAlso thread.DataValue("SelectedIndex") = "-1" Then
                thread.RemoveData("SelectedIndex")
            End If
        Else
            For Each key As String In thread.Keys
                If thread.DataType(key) = TreeDBClass.eDataType.Thread Then
                    thread.Thread(key).Accept(AddressOf AdjustTargetProcComboBox)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets DialogResult to Cancel and closes, then rolls back mSetting and, if one exists,
    ''' mSettingTool, discarding every uncommitted change from this session.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Try
            mClickedCloseButton = True
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            mSetting.Rollback()
            If mSettingTool IsNot Nothing Then
                mSettingTool.Rollback()
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both radio buttons, so either change updates the view; the interval panel is shown
    ''' only while rdoScheduleInterval is checked.
    ''' </summary>
    Private Sub rdoScheduleInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoScheduleTime.CheckedChanged, rdoScheduleInterval.CheckedChanged
        Try
            If rdoScheduleInterval.Checked Then
                '動作間隔
                Me.PanelInterval.Visible = True
                Me.PanelTime.Visible = False
            Else
                '動作時刻
                Me.PanelInterval.Visible = False
                Me.PanelTime.Visible = True
            End If

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Validates a HH:MM time by appending it to today's date plus ":00" before IsDate: "15:08"
    ''' parses and "25:00" fails. Duplicates are rejected by exact text, so "9:05" and "09:05" are
    ''' both accepted.
    ''' </summary>
    Private Sub btnTimeAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTimeAdd.Click
        Try
            With txtTime
                '時刻が入力されていない場合
                If .Text = "" Then
                    mMsg.MessageOut("時刻が入力されていません。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                '日付を現在に設定した時刻が指定された書式で解釈できない場合
                If IsDate(Format(Today, "yyyy/MM/dd ") & .Text & ":00") = False Then
                    mMsg.MessageOut("HH:MMの形式で時分を入力して下さい。(例 15:08)", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                '既にリストに含まれる時刻の場合
                If lstTime.Items.Contains(txtTime.Text) Then
                    mMsg.MessageOut("既に同じ時刻が追加されています。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If

            End With

            lstTime.Items.Add(txtTime.Text)

            txtTime.Focus()
            txtTime.SelectAll()

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected time and selects the first remaining entry, if any.
    ''' </summary>
    Private Sub btnTimeDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTimeDel.Click
        Try
            With lstTime
                '未選択の場合はリターン
                If .SelectedIndex = -1 Then
                    Exit Sub
                End If
                '選択されているアイテムの削除
                .Items.RemoveAt(.SelectedIndex)
                'アイテムが存在する場合には、アイテムの先頭アイテムを選択
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
            End With

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a "start～end" exclusion interval. The start time is checked first (empty, format,
    ''' duplicate pair, equal to end, after end), then the end time. End "24:00" is allowed although
    ''' it fails IsDate; the order check is skipped for it, so "22:00～24:00" is accepted.
    ''' </summary>
    Private Sub btnOutAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutAdd.Click
        Try
            With txtOutStartTime
                '時刻が入力されていない場合
                If .Text = "" Then
                    mMsg.MessageOut("時刻が入力されていません。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                '日付を現在に設定した時刻が指定された書式で解釈できない場合
                If IsDate(Format(Today, "yyyy/MM/dd ") & .Text & ":00") = False And .Text <> "00:00" Then
                    mMsg.MessageOut("HH:MMの形式で時分を入力して下さい。(例 15:08)", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                '既にリストに含まれる時刻の場合
                If lstOutInterval.Items.Contains(txtOutStartTime.Text & "～" & txtOutEndTime.Text) Then
                    mMsg.MessageOut("既に同じ時刻が追加されています。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                '開始時刻と終了時刻が同じ場合
                If txtOutStartTime.Text = txtOutEndTime.Text Then
                    mMsg.MessageOut("開始時刻と終了時刻が同じです。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                '開始時刻が終了時刻より後の場合
                If IsDate(Format(Today, "yyyy/MM/dd ") & txtOutEndTime.Text & ":00") AndAlso
                        CDate(Format(Today, "yyyy/MM/dd ") & txtOutStartTime.Text & ":00") > CDate(Format(Today, "yyyy/MM/dd ") & txtOutEndTime.Text & ":00") Then
                    mMsg.MessageOut("終了時刻は開始時刻以後の時刻を入力してください。" & vbCrLf &
                        "24:00をまたがる場合は、以下の様に設定を2つ追加します。" & vbCrLf &
                        "22:00～24:00" & vbCrLf &
                        "00:00～06:00", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
            End With
            With txtOutEndTime
                If .Text = "" Then
                    mMsg.MessageOut("時刻が入力されていません。", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
                ' An empty end time reaches this point because the checks above do not catch it;
                ' it is rejected here.
                If IsDate(Format(Today, "yyyy/MM/dd ") & .Text & ":00") = False And .Text <> "24:00" Then
                    mMsg.MessageOut("HH:MMの形式で時分を入力して下さい。(例 15:08)", "Err", "")
                    .Focus()
                    .SelectAll()
                    Exit Sub
                End If
            End With

            lstOutInterval.Items.Add(txtOutStartTime.Text & "～" & txtOutEndTime.Text)

            txtOutStartTime.Focus()

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same removal rule as btnTimeDel, applied to the interval list.
    ''' </summary>
    Private Sub btnOutDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutDel.Click
        Try
            With lstOutInterval
                '未選択の場合はリターン
                If .SelectedIndex = -1 Then
                    Exit Sub
                End If
                '選択されているアイテムの削除
                .Items.RemoveAt(.SelectedIndex)
                'アイテムが存在する場合には、アイテムの先頭アイテムを選択
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
            End With

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces the previous time.
    ''' </summary>
    Private Sub txtOutStartTime_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutStartTime.Enter
        Try
            txtOutStartTime.SelectAll()
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub txtOutEndTime_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutEndTime.Enter
        Try
            txtOutEndTime.SelectAll()

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

End Class
