' Builds and drives the folder-settings editor inside FormConfig: two checkboxes and a
' three-column list of entries, each with a name, a single-line or multi-line mode and a string.
' CreatePanelFolder creates the controls and attaches the finished panel to
' SplitContainer1.Panel2, so it has to run before the other methods, which all use those controls.
' InitializeControlOnFolderType resets the checkboxes and edit fields and rebuilds the list
' columns. Selecting a row copies it into the edit fields. The add and change buttons check the
' name against the list's item keys, then pass the entry to eDocArrangement2Lib's message classes,
' which write it to the list. Delete and up/down act on the list rows directly, and the list
' itself is the only store of entries.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblFolder2 As System.Windows.Forms.Label
    Friend WithEvents pnlFolder3 As System.Windows.Forms.Panel
    Friend WithEvents txtFolderDataName As System.Windows.Forms.TextBox
    Friend WithEvents chkFolderDataMultiLine As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFolder5 As System.Windows.Forms.Panel
    Friend WithEvents txtFolderDataString As System.Windows.Forms.TextBox
    Friend WithEvents pnlFolder6 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The click handler identifies this button by its caption "追加", which is set in
    ''' CreatePanelFolder, so changing that caption changes how the handler treats the button.
    ''' </summary>
    Friend WithEvents btnFolderDataAdd As System.Windows.Forms.Button
    ''' <summary>
    ''' Shares the add button's click handler, which identifies it by its caption "変更".
    ''' </summary>
    Friend WithEvents btnFolderDataUpdate As System.Windows.Forms.Button
    Friend WithEvents btnFolderDataDelete As System.Windows.Forms.Button

    ''' <summary>
    ''' Puts the folder controls back to an empty state. The node argument is not read here, so
    ''' every folder starts from the same blank list and cleared fields.
    ''' </summary>
    Private Sub InitializeControlOnFolderType( _
        ByVal vNode As TreeNode)

        With chkFolderHiddenToolbar
            .Checked = False
        End With

        With chkFolderHiddenSchedule
            .Checked = False
        End With

        With livFolderDataList
            ' ListView.Clear removes columns as well as items. Without it, each call would add
            ' another set of three columns.
            .Clear()
            With .Columns.Add("名前")
                ' The column Names "MultiLine" and "String" are the same keys the add handler
                ' passes to SetSubItemMessage and the selection handler looks up with
                ' SubItems(key).
                .Name = "Name"
                .Width = 160
                .TextAlign = HorizontalAlignment.Left
            End With

            With .Columns.Add("行")
                .Name = "MultiLine"
                .Width = 80
                .TextAlign = HorizontalAlignment.Left
            End With

            With .Columns.Add("文字列")
                .Name = "String"
                .Width = 200
                .TextAlign = HorizontalAlignment.Left
            End With
        End With

        With txtFolderDataName
            .Text = ""
        End With
        With chkFolderDataMultiLine
            .Checked = False
        End With
        With txtFolderDataString
            .Text = ""
        End With

    End Sub

    ''' <summary>
    ''' Copies the selected row back into the edit fields so it can be changed or used as a
    ''' template. The loop writes the fields once per selected row, so with several rows selected
    ''' the last one enumerated wins. With none selected, nothing changes.
    ''' </summary>
    Private Sub livFolderDataList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles livFolderDataList.SelectedIndexChanged
        Try
            With livFolderDataList
                For Each x As ListViewItem In .SelectedItems
                    txtFolderDataName.Text = x.Text
                    ' SubItems(key) returns Nothing when no subitem has that name. A row lacking
                    ' it throws here, and the exception is reported through ErrorMessage instead
                    ' of leaving the handler.
                    txtFolderDataString.Text = x.SubItems("String").Text
                    ' The mode is stored as the display text "複数行" or "1行". Only an exact match of
                    ' "複数行" checks the box, so any other text reads as single-line.
                    If x.SubItems("MultiLine").Text = "複数行" Then
                        ' Changing Checked raises CheckedChanged, which switches the string box's
                        ' Multiline mode. The text was already assigned above, before the mode
                        ' changes.
                        chkFolderDataMultiLine.Checked = True
                    Else
                        chkFolderDataMultiLine.Checked = False
                    End If
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the string box in step with the checkbox: multi-line mode gets a vertical scrollbar,
    ''' and single-line mode gets none.
    ''' </summary>
    Private Sub chkFolderDataMultiLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFolderDataMultiLine.CheckedChanged
        With txtFolderDataString
            .Multiline = chkFolderDataMultiLine.Checked
            If .Multiline = True Then
                .ScrollBars = ScrollBars.Vertical
            Else
                .ScrollBars = ScrollBars.None
            End If
        End With
    End Sub

    ''' <summary>
    ''' Handles both the add and the change button, chosen by the sender's caption. An empty name is
    ''' rejected. Add rejects a name already used as an item key, and change rejects a name that is
    ''' not there. Both then go through the same library calls.
    ''' </summary>
    Private Sub btnFolderDataAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFolderDataAdd.Click, btnFolderDataUpdate.Click
        Dim vListMessage As eDocArrangement2Lib.ListViewMessage


        Try
            Dim vMessage As New eDocArrangement2Lib.MessageControlClass
            ' Validation errors go out through mMsg. The MessageControlClass created above is only
            ' used to write the entry.
            If txtFolderDataName.Text = "" Then
                mMsg.MessageOut("名前を入力してください。", "Err", "")
                Exit Sub
            End If
            ' ContainsKey matches ListViewItem.Name, not the visible text, so this test only works
            ' if rows are keyed by the entered name.
            If DirectCast(sender, Button).Text = "追加" AndAlso _
                livFolderDataList.Items.ContainsKey(txtFolderDataName.Text) = True Then
                mMsg.MessageOut("既に使用されている名前です。", "Err", "")
                Exit Sub
            End If
            ' If the caption matches neither "追加" nor "変更", both checks are skipped and the entry
            ' is written with no duplicate check.
            If DirectCast(sender, Button).Text = "変更" AndAlso _
                livFolderDataList.Items.ContainsKey(txtFolderDataName.Text) = False Then
                mMsg.MessageOut("名前が見つかりません。追加してください。", "Err", "")
                Exit Sub
            End If


            vMessage.Form = Me
            With vMessage
                ' A new message object is built for this list on each click, using an empty
                ' string, the Tail sequence and -1. Nothing here decides whether a row is appended
                ' or replaced; that happens inside the library classes.
                vListMessage = New eDocArrangement2Lib.ListViewMessage( _
                                livFolderDataList, _
                                "", _
                                eDocArrangement2Lib.ListViewMessage.eListSequence.Tail, _
                                -1)
                ' Tells the list message which column the entry name belongs to, matching the
                ' "Name" column key set in InitializeControlOnFolderType.
                vListMessage.NameOfMessage = "Name"
                .RegisterObject("FolderData", _
                                livFolderDataList.Name, _
                                vListMessage)

                ' The handler reads the object back under the same "FolderData" and list-name key
                ' it was registered with. Whatever GetObject returns is the object that receives
                ' the subitems below.
                vListMessage = DirectCast(.GetObject("FolderData", _
                                                    livFolderDataList.Name), eDocArrangement2Lib.ListViewMessage)
            End With

            ' The mode is written as the same display text that the selection handler later
            ' compares against "複数行".
            If chkFolderDataMultiLine.Checked = True Then
                vListMessage.SetSubItemMessage("MultiLine", "複数行")
            Else
                vListMessage.SetSubItemMessage("MultiLine", "1行")
            End If
            vListMessage.SetSubItemMessage("String", txtFolderDataString.Text)

            ' The entered name goes in both as the message text and as the third argument, under
            ' the "FolderData" registration used above.
            vMessage.MessageOut(txtFolderDataName.Text, _
                                "FolderData", _
                                txtFolderDataName.Text)

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected rows from the list. The edit fields keep whatever they last showed.
    ''' </summary>
    Private Sub btnFolderDataDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFolderDataDelete.Click
        Try
            With livFolderDataList

                For Each x As ListViewItem In .SelectedItems
                    .Items.Remove(x)
                Next x
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Row reordering is handed to mTreeCtrl, and any exception it raises is shown through
    ''' ErrorMessage.
    ''' </summary>
    Private Sub btnFolderDataListUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFolderDataListUp.Click

        Try
            mTreeCtrl.ListViewItemUp(livFolderDataList)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub btnFolderDataListDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFolderDataListDown.Click

        Try
            mTreeCtrl.ListViewItemDown(livFolderDataList)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Creates the folder panel's controls, sets their layout and adds PanelFolder to
    ''' SplitContainer1.Panel2. PanelFolder and SplitContainer1 are not created here, so they must
    ''' already exist when this runs.
    ''' </summary>
    Private Sub CreatePanelFolder()

        Me.pnlFolder7 = New System.Windows.Forms.Panel
        Me.splFolderData = New System.Windows.Forms.SplitContainer
        Me.livFolderDataList = New System.Windows.Forms.ListView
        Me.pnlFolder5 = New System.Windows.Forms.Panel
        Me.txtFolderDataString = New System.Windows.Forms.TextBox
        Me.chkFolderDataMultiLine = New System.Windows.Forms.CheckBox
        Me.pnlFolder3 = New System.Windows.Forms.Panel
        Me.txtFolderDataName = New System.Windows.Forms.TextBox
        Me.pnlFolder4 = New System.Windows.Forms.Panel
        Me.lblFolder3 = New System.Windows.Forms.Label
        Me.lblFolder2 = New System.Windows.Forms.Label
        Me.pnlFolder2 = New System.Windows.Forms.Panel
        Me.btnFolderDataListUp = New System.Windows.Forms.Button
        Me.btnFolderDataListDown = New System.Windows.Forms.Button
        Me.lblFolder1 = New System.Windows.Forms.Label
        Me.pnlFolder1 = New System.Windows.Forms.Panel
        Me.chkFolderHiddenSchedule = New System.Windows.Forms.CheckBox
        Me.chkFolderHiddenToolbar = New System.Windows.Forms.CheckBox
        Me.Label124 = New System.Windows.Forms.Label
        Me.pnlFolder6 = New System.Windows.Forms.Panel
        Me.btnFolderDataAdd = New System.Windows.Forms.Button
        Me.btnFolderDataUpdate = New System.Windows.Forms.Button
        Me.btnFolderDataDelete = New System.Windows.Forms.Button
        ' Layout is suspended on every container before children are added and docked, then
        ' resumed at the end, so docking is worked out once instead of after each change.
        Me.PanelFolder.SuspendLayout()
        Me.pnlFolder7.SuspendLayout()
        ' BeginInit on the SplitContainer, matched by EndInit below, postpones its checks of the
        ' minimum sizes and splitter distance against its current size until all of them are set.
        CType(Me.splFolderData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splFolderData.Panel1.SuspendLayout()
        Me.splFolderData.Panel2.SuspendLayout()
        Me.splFolderData.SuspendLayout()
        Me.pnlFolder5.SuspendLayout()
        Me.pnlFolder3.SuspendLayout()
        Me.pnlFolder4.SuspendLayout()
        Me.pnlFolder2.SuspendLayout()
        Me.pnlFolder1.SuspendLayout()
        Me.pnlFolder6.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFolder
        '
        Me.PanelFolder.Controls.Add(Me.pnlFolder7)
        Me.PanelFolder.Controls.Add(Me.pnlFolder1)
        Me.PanelFolder.Controls.Add(Me.Label124)
        Me.PanelFolder.Location = New System.Drawing.Point(30, 25)
        Me.PanelFolder.Name = "PanelFolder"
        Me.PanelFolder.Size = New System.Drawing.Size(725, 413)
        Me.PanelFolder.TabIndex = 31
        '
        'pnlFolder7
        '
        Me.pnlFolder7.Controls.Add(Me.splFolderData)
        Me.pnlFolder7.Controls.Add(Me.pnlFolder2)
        Me.pnlFolder7.Controls.Add(Me.pnlFolder6)
        Me.pnlFolder7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFolder7.Location = New System.Drawing.Point(0, 98)
        Me.pnlFolder7.Name = "pnlFolder7"
        Me.pnlFolder7.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.pnlFolder7.Size = New System.Drawing.Size(725, 315)
        Me.pnlFolder7.TabIndex = 13
        '
        'splFolderData
        '
        Me.splFolderData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splFolderData.Location = New System.Drawing.Point(0, 35)
        Me.splFolderData.Name = "splFolderData"
        ' Horizontal orientation stacks the panels vertically, with the list on top and the edit
        ' fields below.
        Me.splFolderData.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splFolderData.Panel1
        '
        Me.splFolderData.Panel1.Controls.Add(Me.livFolderDataList)
        ' The 5-pixel bottom padding leaves the list at 100-5=95 high, matching its size below.
        Me.splFolderData.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.splFolderData.Panel1MinSize = 50
        '
        'splFolderData.Panel2
        '
        Me.splFolderData.Panel2.Controls.Add(Me.pnlFolder5)
        Me.splFolderData.Panel2.Controls.Add(Me.chkFolderDataMultiLine)
        Me.splFolderData.Panel2.Controls.Add(Me.pnlFolder3)
        Me.splFolderData.Panel2.Controls.Add(Me.pnlFolder4)
        Me.splFolderData.Panel2MinSize = 100
        Me.splFolderData.Size = New System.Drawing.Size(715, 242)
        Me.splFolderData.SplitterDistance = 100
        Me.splFolderData.TabIndex = 1
        '
        'livFolderDataList
        '
        Me.livFolderDataList.Dock = System.Windows.Forms.DockStyle.Fill
        ' FullRowSelect lets a click anywhere on a row select it. HideSelection False keeps the
        ' selected row highlighted while focus is in the edit fields.
        Me.livFolderDataList.FullRowSelect = True
        Me.livFolderDataList.HideSelection = False
        Me.livFolderDataList.Location = New System.Drawing.Point(0, 0)
        Me.livFolderDataList.Name = "livFolderDataList"
        Me.livFolderDataList.Size = New System.Drawing.Size(715, 95)
        Me.livFolderDataList.TabIndex = 0
        Me.livFolderDataList.UseCompatibleStateImageBehavior = False
        Me.livFolderDataList.View = System.Windows.Forms.View.Details
        '
        'pnlFolder5
        '
        Me.pnlFolder5.Controls.Add(Me.txtFolderDataString)
        Me.pnlFolder5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFolder5.Location = New System.Drawing.Point(50, 60)
        Me.pnlFolder5.Name = "pnlFolder5"
        Me.pnlFolder5.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.pnlFolder5.Size = New System.Drawing.Size(665, 78)
        Me.pnlFolder5.TabIndex = 3
        '
        'txtFolderDataString
        '
        Me.txtFolderDataString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFolderDataString.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFolderDataString.Location = New System.Drawing.Point(10, 5)
        Me.txtFolderDataString.Name = "txtFolderDataString"
        Me.txtFolderDataString.Size = New System.Drawing.Size(655, 27)
        Me.txtFolderDataString.TabIndex = 0
        '
        'chkFolderDataMultiLine
        '
        Me.chkFolderDataMultiLine.AutoSize = True
        Me.chkFolderDataMultiLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkFolderDataMultiLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFolderDataMultiLine.Location = New System.Drawing.Point(50, 36)
        Me.chkFolderDataMultiLine.Name = "chkFolderDataMultiLine"
        Me.chkFolderDataMultiLine.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkFolderDataMultiLine.Size = New System.Drawing.Size(665, 24)
        Me.chkFolderDataMultiLine.TabIndex = 2
        Me.chkFolderDataMultiLine.Text = "複数行入力"
        Me.chkFolderDataMultiLine.UseVisualStyleBackColor = True
        '
        'pnlFolder3
        '
        Me.pnlFolder3.Controls.Add(Me.txtFolderDataName)
        Me.pnlFolder3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFolder3.Location = New System.Drawing.Point(50, 0)
        Me.pnlFolder3.Name = "pnlFolder3"
        Me.pnlFolder3.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.pnlFolder3.Size = New System.Drawing.Size(665, 36)
        Me.pnlFolder3.TabIndex = 1
        '
        'txtFolderDataName
        '
        Me.txtFolderDataName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFolderDataName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFolderDataName.Location = New System.Drawing.Point(10, 5)
        Me.txtFolderDataName.Name = "txtFolderDataName"
        Me.txtFolderDataName.Size = New System.Drawing.Size(655, 27)
        Me.txtFolderDataName.TabIndex = 0
        '
        'pnlFolder4
        '
        Me.pnlFolder4.Controls.Add(Me.lblFolder3)
        Me.pnlFolder4.Controls.Add(Me.lblFolder2)
        Me.pnlFolder4.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlFolder4.Location = New System.Drawing.Point(0, 0)
        Me.pnlFolder4.Name = "pnlFolder4"
        Me.pnlFolder4.Size = New System.Drawing.Size(50, 138)
        Me.pnlFolder4.TabIndex = 0
        '
        'lblFolder3
        '
        Me.lblFolder3.AutoSize = True
        Me.lblFolder3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFolder3.Location = New System.Drawing.Point(0, 59)
        Me.lblFolder3.Name = "lblFolder3"
        Me.lblFolder3.Padding = New System.Windows.Forms.Padding(0, 8, 10, 5)
        Me.lblFolder3.Size = New System.Drawing.Size(58, 33)
        Me.lblFolder3.TabIndex = 1
        Me.lblFolder3.Text = "文字列"
        '
        'lblFolder2
        '
        Me.lblFolder2.AutoSize = True
        Me.lblFolder2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFolder2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFolder2.Location = New System.Drawing.Point(0, 0)
        Me.lblFolder2.Name = "lblFolder2"
        Me.lblFolder2.Padding = New System.Windows.Forms.Padding(0, 8, 10, 5)
        Me.lblFolder2.Size = New System.Drawing.Size(45, 33)
        Me.lblFolder2.TabIndex = 0
        Me.lblFolder2.Text = "名前"
        '
        'pnlFolder2
        '
        Me.pnlFolder2.Controls.Add(Me.btnFolderDataListUp)
        Me.pnlFolder2.Controls.Add(Me.btnFolderDataListDown)
        Me.pnlFolder2.Controls.Add(Me.lblFolder1)
        Me.pnlFolder2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFolder2.Location = New System.Drawing.Point(0, 0)
        Me.pnlFolder2.Name = "pnlFolder2"
        Me.pnlFolder2.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.pnlFolder2.Size = New System.Drawing.Size(715, 35)
        Me.pnlFolder2.TabIndex = 0
        '
        'btnFolderDataListUp
        '
        Me.btnFolderDataListUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFolderDataListUp.Location = New System.Drawing.Point(563, 0)
        Me.btnFolderDataListUp.Name = "btnFolderDataListUp"
        Me.btnFolderDataListUp.Size = New System.Drawing.Size(76, 30)
        Me.btnFolderDataListUp.TabIndex = 1
        Me.btnFolderDataListUp.Text = "上へ"
        Me.btnFolderDataListUp.UseVisualStyleBackColor = True
        '
        'btnFolderDataListDown
        '
        Me.btnFolderDataListDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFolderDataListDown.Location = New System.Drawing.Point(639, 0)
        Me.btnFolderDataListDown.Name = "btnFolderDataListDown"
        Me.btnFolderDataListDown.Size = New System.Drawing.Size(76, 30)
        Me.btnFolderDataListDown.TabIndex = 2
        Me.btnFolderDataListDown.Text = "下へ"
        Me.btnFolderDataListDown.UseVisualStyleBackColor = True
        '
        'lblFolder1
        '
        Me.lblFolder1.AutoSize = True
        Me.lblFolder1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblFolder1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFolder1.Location = New System.Drawing.Point(0, 0)
        Me.lblFolder1.Name = "lblFolder1"
        Me.lblFolder1.Padding = New System.Windows.Forms.Padding(0, 8, 0, 5)
        Me.lblFolder1.Size = New System.Drawing.Size(126, 33)
        Me.lblFolder1.TabIndex = 0
        Me.lblFolder1.Text = "設定フォルダデータ"
        '
        'pnlFolder1
        '
        Me.pnlFolder1.Controls.Add(Me.chkFolderHiddenSchedule)
        Me.pnlFolder1.Controls.Add(Me.chkFolderHiddenToolbar)
        Me.pnlFolder1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFolder1.Location = New System.Drawing.Point(0, 18)
        Me.pnlFolder1.Name = "pnlFolder1"
        Me.pnlFolder1.Size = New System.Drawing.Size(725, 80)
        Me.pnlFolder1.TabIndex = 12
        '
        'chkFolderHiddenSchedule
        '
        Me.chkFolderHiddenSchedule.AutoSize = True
        Me.chkFolderHiddenSchedule.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFolderHiddenSchedule.Location = New System.Drawing.Point(13, 46)
        Me.chkFolderHiddenSchedule.Name = "chkFolderHiddenSchedule"
        Me.chkFolderHiddenSchedule.Size = New System.Drawing.Size(405, 24)
        Me.chkFolderHiddenSchedule.TabIndex = 1
        Me.chkFolderHiddenSchedule.Text = "このフォルダの設定をスケジュール設定の実行対象に表示しない"
        Me.chkFolderHiddenSchedule.UseVisualStyleBackColor = True
        '
        'chkFolderHiddenToolbar
        '
        Me.chkFolderHiddenToolbar.AutoSize = True
        Me.chkFolderHiddenToolbar.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkFolderHiddenToolbar.Location = New System.Drawing.Point(13, 16)
        Me.chkFolderHiddenToolbar.Name = "chkFolderHiddenToolbar"
        Me.chkFolderHiddenToolbar.Size = New System.Drawing.Size(366, 24)
        Me.chkFolderHiddenToolbar.TabIndex = 0
        Me.chkFolderHiddenToolbar.Text = "このフォルダの設定をツールバーの設定一覧に表示しない"
        Me.chkFolderHiddenToolbar.UseVisualStyleBackColor = True
        '
        'Label124
        '
        Me.Label124.BackColor = System.Drawing.Color.Gray
        Me.Label124.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label124.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label124.Location = New System.Drawing.Point(0, 0)
        Me.Label124.Name = "Label124"
        Me.Label124.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label124.Size = New System.Drawing.Size(725, 18)
        Me.Label124.TabIndex = 11
        Me.Label124.Text = "設定フォルダ"
        Me.Label124.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFolder6
        '
        Me.pnlFolder6.Controls.Add(Me.btnFolderDataAdd)
        Me.pnlFolder6.Controls.Add(Me.btnFolderDataUpdate)
        Me.pnlFolder6.Controls.Add(Me.btnFolderDataDelete)
        Me.pnlFolder6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFolder6.Location = New System.Drawing.Point(0, 277)
        Me.pnlFolder6.Name = "pnlFolder6"
        Me.pnlFolder6.Padding = New System.Windows.Forms.Padding(10, 0, 0, 12)
        Me.pnlFolder6.Size = New System.Drawing.Size(715, 38)
        Me.pnlFolder6.TabIndex = 2
        '
        'btnFolderDataAdd
        '
        Me.btnFolderDataAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFolderDataAdd.Location = New System.Drawing.Point(527, 6)
        Me.btnFolderDataAdd.Name = "btnFolderDataAdd"
        Me.btnFolderDataAdd.Size = New System.Drawing.Size(57, 29)
        Me.btnFolderDataAdd.TabIndex = 0
        Me.btnFolderDataAdd.Text = "追加"
        Me.btnFolderDataAdd.UseVisualStyleBackColor = True
        '
        'btnFolderDataUpdate
        '
        Me.btnFolderDataUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFolderDataUpdate.Location = New System.Drawing.Point(592, 6)
        Me.btnFolderDataUpdate.Name = "btnFolderDataUpdate"
        Me.btnFolderDataUpdate.Size = New System.Drawing.Size(57, 29)
        Me.btnFolderDataUpdate.TabIndex = 1
        Me.btnFolderDataUpdate.Text = "変更"
        Me.btnFolderDataUpdate.UseVisualStyleBackColor = True
        '
        'btnFolderDataDelete
        '
        Me.btnFolderDataDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFolderDataDelete.Location = New System.Drawing.Point(655, 6)
        Me.btnFolderDataDelete.Name = "btnFolderDataDelete"
        Me.btnFolderDataDelete.Size = New System.Drawing.Size(57, 29)
        Me.btnFolderDataDelete.TabIndex = 2
        Me.btnFolderDataDelete.Text = "削除"
        Me.btnFolderDataDelete.UseVisualStyleBackColor = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelFolder)
        Me.PanelFolder.ResumeLayout(False)
        Me.pnlFolder7.ResumeLayout(False)
        Me.splFolderData.Panel1.ResumeLayout(False)
        Me.splFolderData.Panel2.ResumeLayout(False)
        Me.splFolderData.Panel2.PerformLayout()
        ' EndInit applies the splitter distance and minimum sizes that were set while
        ' initialization was open.
        CType(Me.splFolderData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splFolderData.ResumeLayout(False)
        Me.pnlFolder5.ResumeLayout(False)
        Me.pnlFolder5.PerformLayout()
        Me.pnlFolder3.ResumeLayout(False)
        Me.pnlFolder3.PerformLayout()
        Me.pnlFolder4.ResumeLayout(False)
        Me.pnlFolder4.PerformLayout()
        Me.pnlFolder2.ResumeLayout(False)
        Me.pnlFolder2.PerformLayout()
        Me.pnlFolder1.ResumeLayout(False)
        Me.pnlFolder1.PerformLayout()
        Me.pnlFolder6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelToolFolder As System.Windows.Forms.Panel
    Friend WithEvents ToolFolderLabel1 As System.Windows.Forms.Label

    Private Sub InitializeControlOnToolFolderType( _
        ByVal vNode As TreeNode)

    End Sub

End Class
