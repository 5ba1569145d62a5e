' Builds the batch settings screen in code, in the same style the forms designer writes. First,
' every child control is created and stored in its form field. Then layout is suspended on each
' container and the split containers are put into initialisation. Next each control's docking,
' size, caption and tab index are set, and each control is placed in its parent. Finally the
' finished PanelBatch is put into SplitContainer1.Panel2 and layout is resumed from the inside
' out. The result is a header strip above a tab control with three pages: batch description and
' error handling, a local string list editor, and log file options. PanelBatch and SplitContainer1
' are not created here, so both must already exist when this method is called.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "バッチパネル"

    ''' <summary>
    ''' バッチパネルの作成
    ''' </summary>
    Private Sub CreatePanelBatch()
        ' Each field is given a new instance here before any property is set, because the property
        ' section below uses these fields through Me. Calling the method again would build and
        ' attach a second set of controls.
        tabBatch = New TabControl
        tabBatchMain = New TabPage
        splitBatch = New SplitContainer
        Panel116 = New Panel
        txtBatchDescription = New TextBox
        Label11 = New Label
        Panel127 = New Panel
        txtBatchErrorProc = New TextBox
        Label94 = New Label
        tabBatchLog = New TabPage
        PanelBatchLogMain = New Panel
        BatchPanel2 = New Panel
        BatchLabel1 = New Label
        cboBatchLogCharSet = New ComboBox
        Panel21 = New Panel
        txtBatchErrLogFile = New TextBox
        Panel22 = New Panel
        btnBatchRefErrLogFile = New Button
        txtBatchLogCyclicMax = New TextBox
        Label22 = New Label
        lblBatchLogCyclicMax = New Label
        Panel19 = New Panel
        txtBatchLogFile = New TextBox
        Panel20 = New Panel
        btnBatchRefLogFile = New Button
        cboBatchLogAppendType = New ComboBox
        lblBatchLogAppendType = New Label
        rdoBatchLogAppend = New RadioButton
        rdoBatchLogCyclic = New RadioButton
        Label23 = New Label
        PanelBatchLogTop = New Panel
        Label15 = New Label
        cboBatchLog = New ComboBox
        Panel2 = New Panel
        Label32 = New Label
        tabLocalData = New TabPage()
        splLocalData = New SplitContainer()
        livLocalDataList = New ListView()
        pnlLocalData3 = New Panel()
        txtLocalDataString = New TextBox()
        chkLocalDataMultiLine = New CheckBox()
        pnlLocalData2 = New Panel()
        txtLocalDataName = New TextBox()
        pnlLocalData4 = New Panel()
        lblLocalData3 = New Label()
        lblLocalData2 = New Label()
        pnlLocalData1 = New Panel()
        btnLocalDataListUp = New Button()
        btnLocalDataListDown = New Button()
        lblLocalData1 = New Label()
        pnlLocalData5 = New Panel()
        btnLocalDataAdd = New Button()
        btnLocalDataUpdate = New Button()
        btnLocalDataDelete = New Button()
        ' Layout is suspended on every container that gets children before any Dock, Size or
        ' Controls.Add call. Without this, each assignment could trigger its own layout pass with
        ' half-configured siblings. Every SuspendLayout here is matched by a ResumeLayout in the
        ' closing block.
        PanelBatch.SuspendLayout()
        tabBatch.SuspendLayout()
        tabBatchMain.SuspendLayout()
        ' BeginInit tells the split container that SplitterDistance and the panel minimum sizes
        ' are being set as a group, so they are not checked against a size that is not yet final.
        ' The matching EndInit comes after its panels resume.
        CType(splitBatch, ComponentModel.ISupportInitialize).BeginInit()
        splitBatch.Panel1.SuspendLayout()
        splitBatch.Panel2.SuspendLayout()
        splitBatch.SuspendLayout()
        Panel116.SuspendLayout()
        Panel127.SuspendLayout()
        tabBatchLog.SuspendLayout()
        PanelBatchLogMain.SuspendLayout()
        BatchPanel2.SuspendLayout()
        Panel21.SuspendLayout()
        Panel22.SuspendLayout()
        Panel19.SuspendLayout()
        Panel20.SuspendLayout()
        PanelBatchLogTop.SuspendLayout()
        Panel2.SuspendLayout()
        ' The local data tab repeats the same suspend and BeginInit pattern for its own split
        ' container and panels.
        tabLocalData.SuspendLayout
        CType(splLocalData, ComponentModel.ISupportInitialize).BeginInit
        splLocalData.Panel1.SuspendLayout
        splLocalData.Panel2.SuspendLayout
        splLocalData.SuspendLayout
        pnlLocalData3.SuspendLayout
        pnlLocalData2.SuspendLayout
        pnlLocalData4.SuspendLayout
        pnlLocalData1.SuspendLayout
        pnlLocalData5.SuspendLayout
        ' The form itself is suspended last, so that adding PanelBatch to SplitContainer1 near the
        ' end causes no layout until the final ResumeLayout.
        Me.SuspendLayout
        '
        'PanelBatch
        '
        Me.PanelBatch.Controls.Add(Me.tabBatch)
        ' WinForms docks controls in reverse order of addition, so Panel2 (Top, 31 high) is placed
        ' first and tabBatch (Fill) takes what remains. That puts the tab control at y = 31 with
        ' height 413 − 31 = 382, matching the values recorded below.
        Me.PanelBatch.Controls.Add(Me.Panel2)
        ' PanelBatch is not docked, so it keeps this fixed offset and size inside
        ' SplitContainer1.Panel2 and does not stretch with its host.
        Me.PanelBatch.Location = New System.Drawing.Point(30, 25)
        Me.PanelBatch.Name = "PanelBatch"
        Me.PanelBatch.Size = New System.Drawing.Size(725, 413)
        Me.PanelBatch.TabIndex = 3
        '
        'tabBatch
        '
        Me.tabBatch.Controls.Add(Me.tabBatchMain)
        ' Tab pages appear in the order they are added to Controls, not by TabIndex. The local
        ' data page therefore shows between the batch and log pages, even though its TabIndex is
        ' 4.
        Me.tabBatch.Controls.Add(Me.tabLocalData)
        Me.tabBatch.Controls.Add(Me.tabBatchLog)
        Me.tabBatch.Dock = System.Windows.Forms.DockStyle.Fill
        ' The last argument is the GDI character set passed as a byte. Many children below set the
        ' same font explicitly instead of inheriting it, so a font change made only here would not
        ' reach them.
        Me.tabBatch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabBatch.Location = New System.Drawing.Point(0, 31)
        Me.tabBatch.Name = "tabBatch"
        Me.tabBatch.SelectedIndex = 0
        Me.tabBatch.Size = New System.Drawing.Size(725, 382)
        Me.tabBatch.TabIndex = 0
        '
        'tabBatchMain
        '
        Me.tabBatchMain.Controls.Add(Me.splitBatch)
        ' The page area is the tab control minus its header and border: 725 − 8 = 717 wide and 382
        ' − 29 − 4 = 349 high.
        Me.tabBatchMain.Location = New System.Drawing.Point(4, 29)
        Me.tabBatchMain.Name = "tabBatchMain"
        Me.tabBatchMain.Padding = New System.Windows.Forms.Padding(5)
        Me.tabBatchMain.Size = New System.Drawing.Size(717, 349)
        Me.tabBatchMain.TabIndex = 0
        Me.tabBatchMain.Text = "バッチ設定"
        Me.tabBatchMain.UseVisualStyleBackColor = True
        '
        'splitBatch
        '
        Me.splitBatch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitBatch.Location = New System.Drawing.Point(5, 5)
        Me.splitBatch.Name = "splitBatch"
        ' Horizontal orientation stacks Panel1 above Panel2, so the description area sits over the
        ' error handling area.
        Me.splitBatch.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitBatch.Panel1
        '
        Me.splitBatch.Panel1.Controls.Add(Me.Panel116)
        '
        'splitBatch.Panel2
        '
        Me.splitBatch.Panel2.Controls.Add(Me.Panel127)
        Me.splitBatch.Size = New System.Drawing.Size(707, 339)
        ' SplitterDistance is Panel1's height: 155 px for the description. Panel2 gets 339 − 155 −
        ' 4 (default splitter width) = 180, which is the height recorded for Panel127.
        Me.splitBatch.SplitterDistance = 155
        Me.splitBatch.TabIndex = 18
        '
        'Panel116
        '
        Me.Panel116.Controls.Add(Me.txtBatchDescription)
        ' Label11 is added after the text box, so it is docked Left first and the Fill text box
        ' takes the rest. That gives x = 5 + 95 = 100 and width 707 − 10 − 95 = 602.
        Me.Panel116.Controls.Add(Me.Label11)
        Me.Panel116.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel116.Location = New System.Drawing.Point(0, 0)
        Me.Panel116.Name = "Panel116"
        Me.Panel116.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel116.Size = New System.Drawing.Size(707, 155)
        Me.Panel116.TabIndex = 10
        '
        'txtBatchDescription
        '
        Me.txtBatchDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBatchDescription.Location = New System.Drawing.Point(100, 5)
        ' Multiline plus scroll bars in both directions lets the description hold free text of any
        ' length. Without Multiline, the Fill dock could not make the box taller than one line.
        Me.txtBatchDescription.Multiline = True
        Me.txtBatchDescription.Name = "txtBatchDescription"
        Me.txtBatchDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtBatchDescription.Size = New System.Drawing.Size(602, 145)
        Me.txtBatchDescription.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11.Location = New System.Drawing.Point(5, 5)
        Me.Label11.Name = "Label11"
        ' The 60 px right padding widens this short caption to the recorded 95 px, the same width
        ' as Label94. At these sizes both text boxes start at x = 100, so the two areas line up.
        Me.Label11.Padding = New System.Windows.Forms.Padding(0, 0, 60, 0)
        Me.Label11.Size = New System.Drawing.Size(95, 20)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "説明"
        '
        'Panel127
        '
        Me.Panel127.Controls.Add(Me.txtBatchErrorProc)
        ' Same dock pattern as Panel116: Label94 takes the left 95 px and the error handling text
        ' box fills 602 × 170 inside the 5 px padding.
        Me.Panel127.Controls.Add(Me.Label94)
        Me.Panel127.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel127.Location = New System.Drawing.Point(0, 0)
        Me.Panel127.Name = "Panel127"
        Me.Panel127.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel127.Size = New System.Drawing.Size(707, 180)
        Me.Panel127.TabIndex = 17
        '
        'txtBatchErrorProc
        '
        Me.txtBatchErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBatchErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBatchErrorProc.Location = New System.Drawing.Point(100, 5)
        Me.txtBatchErrorProc.Multiline = True
        Me.txtBatchErrorProc.Name = "txtBatchErrorProc"
        Me.txtBatchErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtBatchErrorProc.Size = New System.Drawing.Size(602, 170)
        Me.txtBatchErrorProc.TabIndex = 11
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Dock = System.Windows.Forms.DockStyle.Left
        ' This label alone uses the 9 pt size, and only 3 px of padding, to reach the same 95 px
        ' width with its longer caption.
        Me.Label94.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label94.Location = New System.Drawing.Point(5, 5)
        Me.Label94.Name = "Label94"
        Me.Label94.Padding = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.Label94.Size = New System.Drawing.Size(95, 18)
        Me.Label94.TabIndex = 10
        Me.Label94.Text = "エラー時の処理"
        '
        'tabBatchLog
        '
        Me.tabBatchLog.Controls.Add(Me.PanelBatchLogMain)
        ' PanelBatchLogTop is added last, so it is docked Top first (42 high below the 3 px
        ' padding). PanelBatchLogMain then fills from y = 45 with height 349 − 6 − 42 = 301.
        Me.tabBatchLog.Controls.Add(Me.PanelBatchLogTop)
        Me.tabBatchLog.Location = New System.Drawing.Point(4, 29)
        Me.tabBatchLog.Name = "tabBatchLog"
        Me.tabBatchLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBatchLog.Size = New System.Drawing.Size(717, 349)
        Me.tabBatchLog.TabIndex = 1
        Me.tabBatchLog.Text = "ログ設定"
        Me.tabBatchLog.UseVisualStyleBackColor = True
        '
        'PanelBatchLogMain
        '
        Me.PanelBatchLogMain.Controls.Add(Me.BatchPanel2)
        Me.PanelBatchLogMain.Controls.Add(Me.Panel21)
        Me.PanelBatchLogMain.Controls.Add(Me.txtBatchLogCyclicMax)
        Me.PanelBatchLogMain.Controls.Add(Me.Label22)
        Me.PanelBatchLogMain.Controls.Add(Me.lblBatchLogCyclicMax)
        Me.PanelBatchLogMain.Controls.Add(Me.Panel19)
        Me.PanelBatchLogMain.Controls.Add(Me.cboBatchLogAppendType)
        Me.PanelBatchLogMain.Controls.Add(Me.lblBatchLogAppendType)
        Me.PanelBatchLogMain.Controls.Add(Me.rdoBatchLogAppend)
        Me.PanelBatchLogMain.Controls.Add(Me.rdoBatchLogCyclic)
        ' Of the controls in this panel, only Label23, Panel19, Label22 and Panel21 are docked
        ' Top. Because Label23 is added last, it is placed first. The stack runs Label23 at 0 (35
        ' high), Panel19 at 35 (27), Label22 at 62 (29), Panel21 at 91 (27), ending at y = 118.
        ' The remaining controls use fixed locations below that.
        Me.PanelBatchLogMain.Controls.Add(Me.Label23)
        Me.PanelBatchLogMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBatchLogMain.Location = New System.Drawing.Point(3, 45)
        Me.PanelBatchLogMain.Name = "PanelBatchLogMain"
        Me.PanelBatchLogMain.Size = New System.Drawing.Size(711, 301)
        Me.PanelBatchLogMain.TabIndex = 1
        '
        'BatchPanel2
        '
        Me.BatchPanel2.Controls.Add(Me.BatchLabel1)
        Me.BatchPanel2.Controls.Add(Me.cboBatchLogCharSet)
        ' BatchPanel2 has no Dock, so its position is absolute. y = 123 leaves 5 px below the
        ' docked stack's bottom at 118. A taller docked row would overlap it unless this location
        ' is moved too.
        Me.BatchPanel2.Location = New System.Drawing.Point(6, 123)
        Me.BatchPanel2.Name = "BatchPanel2"
        Me.BatchPanel2.Size = New System.Drawing.Size(296, 37)
        Me.BatchPanel2.TabIndex = 23
        '
        'BatchLabel1
        '
        Me.BatchLabel1.AutoSize = True
        Me.BatchLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BatchLabel1.Location = New System.Drawing.Point(4, 7)
        Me.BatchLabel1.Name = "BatchLabel1"
        Me.BatchLabel1.Size = New System.Drawing.Size(74, 20)
        Me.BatchLabel1.TabIndex = 5
        Me.BatchLabel1.Text = "文字コード"
        '
        'cboBatchLogCharSet
        '
        Me.cboBatchLogCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBatchLogCharSet.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboBatchLogCharSet.FormattingEnabled = True
        Me.cboBatchLogCharSet.Location = New System.Drawing.Point(91, 4)
        Me.cboBatchLogCharSet.Name = "cboBatchLogCharSet"
        Me.cboBatchLogCharSet.Size = New System.Drawing.Size(103, 28)
        Me.cboBatchLogCharSet.TabIndex = 6
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.txtBatchErrLogFile)
        ' Panel22 is added after the text box, so the 71 px button panel is docked Right first.
        ' The text box fills 711 − 10 − 71 = 630 px from x = 10.
        Me.Panel21.Controls.Add(Me.Panel22)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 91)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel21.Size = New System.Drawing.Size(711, 27)
        Me.Panel21.TabIndex = 22
        '
        'txtBatchErrLogFile
        '
        Me.txtBatchErrLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBatchErrLogFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBatchErrLogFile.Location = New System.Drawing.Point(10, 0)
        Me.txtBatchErrLogFile.Name = "txtBatchErrLogFile"
        Me.txtBatchErrLogFile.Size = New System.Drawing.Size(630, 27)
        Me.txtBatchErrLogFile.TabIndex = 24
        '
        'Panel22
        '
        Me.Panel22.Controls.Add(Me.btnBatchRefErrLogFile)
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel22.Location = New System.Drawing.Point(640, 0)
        Me.Panel22.Name = "Panel22"
        ' The 10 px padding on each side of the 71 px panel leaves the Fill-docked browse button
        ' 51 px wide, with a gap between it and the path box.
        Me.Panel22.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel22.Size = New System.Drawing.Size(71, 27)
        Me.Panel22.TabIndex = 30
        '
        'btnBatchRefErrLogFile
        '
        Me.btnBatchRefErrLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBatchRefErrLogFile.Location = New System.Drawing.Point(10, 0)
        Me.btnBatchRefErrLogFile.Name = "btnBatchRefErrLogFile"
        Me.btnBatchRefErrLogFile.Size = New System.Drawing.Size(51, 27)
        Me.btnBatchRefErrLogFile.TabIndex = 25
        Me.btnBatchRefErrLogFile.Text = "参照"
        Me.btnBatchRefErrLogFile.UseVisualStyleBackColor = True
        '
        'txtBatchLogCyclicMax
        '
        Me.txtBatchLogCyclicMax.Location = New System.Drawing.Point(250, 166)
        Me.txtBatchLogCyclicMax.Name = "txtBatchLogCyclicMax"
        Me.txtBatchLogCyclicMax.Size = New System.Drawing.Size(42, 27)
        Me.txtBatchLogCyclicMax.TabIndex = 26
        Me.txtBatchLogCyclicMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label22.Location = New System.Drawing.Point(0, 62)
        Me.Label22.Name = "Label22"
        Me.Label22.Padding = New System.Windows.Forms.Padding(10, 4, 10, 5)
        Me.Label22.Size = New System.Drawing.Size(159, 29)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "エラーログファイル名"
        '
        'lblBatchLogCyclicMax
        '
        Me.lblBatchLogCyclicMax.AutoSize = True
        Me.lblBatchLogCyclicMax.Location = New System.Drawing.Point(183, 170)
        Me.lblBatchLogCyclicMax.Name = "lblBatchLogCyclicMax"
        Me.lblBatchLogCyclicMax.Size = New System.Drawing.Size(61, 20)
        Me.lblBatchLogCyclicMax.TabIndex = 28
        Me.lblBatchLogCyclicMax.Text = "最大行数"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.txtBatchLogFile)
        ' The execution log path row repeats the error log row's layout: a 630 px path box and a
        ' 71 px button panel docked Right.
        Me.Panel19.Controls.Add(Me.Panel20)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 35)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel19.Size = New System.Drawing.Size(711, 27)
        Me.Panel19.TabIndex = 21
        '
        'txtBatchLogFile
        '
        Me.txtBatchLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBatchLogFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBatchLogFile.Location = New System.Drawing.Point(10, 0)
        Me.txtBatchLogFile.Name = "txtBatchLogFile"
        Me.txtBatchLogFile.Size = New System.Drawing.Size(630, 27)
        Me.txtBatchLogFile.TabIndex = 21
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.btnBatchRefLogFile)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel20.Location = New System.Drawing.Point(640, 0)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel20.Size = New System.Drawing.Size(71, 27)
        Me.Panel20.TabIndex = 22
        '
        'btnBatchRefLogFile
        '
        Me.btnBatchRefLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnBatchRefLogFile.Location = New System.Drawing.Point(10, 0)
        Me.btnBatchRefLogFile.Name = "btnBatchRefLogFile"
        Me.btnBatchRefLogFile.Size = New System.Drawing.Size(51, 27)
        Me.btnBatchRefLogFile.TabIndex = 22
        Me.btnBatchRefLogFile.Text = "参照"
        Me.btnBatchRefLogFile.UseVisualStyleBackColor = True
        '
        'cboBatchLogAppendType
        '
        Me.cboBatchLogAppendType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBatchLogAppendType.FormattingEnabled = True
        ' The output-unit list and its label at x 147 share the append radio button's row around y
        ' = 200. Like the character set list, it is a DropDownList with no items added here.
        Me.cboBatchLogAppendType.Location = New System.Drawing.Point(212, 200)
        Me.cboBatchLogAppendType.Name = "cboBatchLogAppendType"
        Me.cboBatchLogAppendType.Size = New System.Drawing.Size(94, 28)
        Me.cboBatchLogAppendType.TabIndex = 27
        '
        'lblBatchLogAppendType
        '
        Me.lblBatchLogAppendType.AutoSize = True
        Me.lblBatchLogAppendType.Location = New System.Drawing.Point(147, 204)
        Me.lblBatchLogAppendType.Name = "lblBatchLogAppendType"
        Me.lblBatchLogAppendType.Size = New System.Drawing.Size(61, 20)
        Me.lblBatchLogAppendType.TabIndex = 30
        Me.lblBatchLogAppendType.Text = "出力単位"
        '
        'rdoBatchLogAppend
        '
        Me.rdoBatchLogAppend.AutoSize = True
        ' The append option starts checked. Both radio buttons sit directly in PanelBatchLogMain,
        ' so WinForms treats them as one group, and checking either one clears the other.
        Me.rdoBatchLogAppend.Checked = True
        Me.rdoBatchLogAppend.Location = New System.Drawing.Point(10, 202)
        Me.rdoBatchLogAppend.Name = "rdoBatchLogAppend"
        Me.rdoBatchLogAppend.Size = New System.Drawing.Size(105, 24)
        Me.rdoBatchLogAppend.TabIndex = 25
        ' TabStop is set only on the checked radio button. Tab then lands on the group's current
        ' choice, and the arrow keys move between the two options.
        Me.rdoBatchLogAppend.TabStop = True
        Me.rdoBatchLogAppend.Text = "追加書き込み"
        Me.rdoBatchLogAppend.UseVisualStyleBackColor = True
        '
        'rdoBatchLogCyclic
        '
        Me.rdoBatchLogCyclic.AutoSize = True
        ' The cyclic option is placed above the append option (y 168 vs 202), even though it has
        ' the lower TabIndex, 24 against 25.
        Me.rdoBatchLogCyclic.Location = New System.Drawing.Point(10, 168)
        Me.rdoBatchLogCyclic.Name = "rdoBatchLogCyclic"
        Me.rdoBatchLogCyclic.Size = New System.Drawing.Size(157, 24)
        Me.rdoBatchLogCyclic.TabIndex = 24
        Me.rdoBatchLogCyclic.Text = "サイクリック書き込み"
        Me.rdoBatchLogCyclic.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label23.Location = New System.Drawing.Point(0, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Label23.Size = New System.Drawing.Size(146, 35)
        Me.Label23.TabIndex = 20
        Me.Label23.Text = "実行ログファイル名"
        '
        'PanelBatchLogTop
        '
        Me.PanelBatchLogTop.Controls.Add(Me.Label15)
        ' Label15 and cboBatchLog are positioned absolutely inside the 42 px top strip rather than
        ' docked. The combo box starts at x = 40, just after the caption.
        Me.PanelBatchLogTop.Controls.Add(Me.cboBatchLog)
        Me.PanelBatchLogTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelBatchLogTop.Location = New System.Drawing.Point(3, 3)
        Me.PanelBatchLogTop.Name = "PanelBatchLogTop"
        Me.PanelBatchLogTop.Size = New System.Drawing.Size(711, 42)
        Me.PanelBatchLogTop.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(5, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(35, 20)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = "動作"
        '
        'cboBatchLog
        '
        Me.cboBatchLog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBatchLog.FormattingEnabled = True
        Me.cboBatchLog.Location = New System.Drawing.Point(40, 6)
        Me.cboBatchLog.Name = "cboBatchLog"
        Me.cboBatchLog.Size = New System.Drawing.Size(163, 28)
        Me.cboBatchLog.TabIndex = 8
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label32)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        ' The strip's font is set explicitly here, and Label32 inherits it because Label32 sets no
        ' font of its own.
        Me.Panel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(725, 31)
        Me.Panel2.TabIndex = 2
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.Gray
        ' Label32 is docked Top with height 18 inside the 31 px Panel2, leaving a 13 px gap
        ' between the gray title bar and the tab headers.
        Me.Label32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label32.Location = New System.Drawing.Point(0, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label32.Size = New System.Drawing.Size(725, 18)
        Me.Label32.TabIndex = 12
        Me.Label32.Text = "バッチ設定"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tabLocalData
        '
        Me.tabLocalData.Controls.Add(Me.splLocalData)
        ' Of the three children, pnlLocalData5 (Bottom) is added last and placed first at y = 349
        ' − 3 − 38 = 308. pnlLocalData1 (Top) takes y 3 to 38. splLocalData fills the rest: 349 −
        ' 6 − 35 − 38 = 270 high, starting at y = 38.
        Me.tabLocalData.Controls.Add(Me.pnlLocalData1)
        Me.tabLocalData.Controls.Add(Me.pnlLocalData5)
        Me.tabLocalData.Location = New System.Drawing.Point(4, 29)
        Me.tabLocalData.Name = "tabLocalData"
        Me.tabLocalData.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLocalData.Size = New System.Drawing.Size(717, 349)
        Me.tabLocalData.TabIndex = 4
        Me.tabLocalData.Text = "ローカルデータ"
        Me.tabLocalData.UseVisualStyleBackColor = True
        '
        'splLocalData
        '
        Me.splLocalData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splLocalData.Location = New System.Drawing.Point(3, 38)
        Me.splLocalData.Name = "splLocalData"
        Me.splLocalData.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splLocalData.Panel1
        '
        Me.splLocalData.Panel1.Controls.Add(Me.livLocalDataList)
        Me.splLocalData.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        ' The minimum sizes stop the splitter from shrinking the list below 50 px or the editing
        ' area below 100 px. Any SplitterDistance set later must stay within 50 and 270 − 100 − 4
        ' = 166.
        Me.splLocalData.Panel1MinSize = 50
        '
        'splLocalData.Panel2
        '
        Me.splLocalData.Panel2.Controls.Add(Me.pnlLocalData3)
        ' Docking runs from the last child added: pnlLocalData4 takes the left 50 px at full
        ' height, pnlLocalData2 goes on top (y 0, 36 high), and the check box goes below it (y 36,
        ' 24 high). pnlLocalData3 fills the remainder: x 50, y 60, 661 × 95.
        Me.splLocalData.Panel2.Controls.Add(Me.chkLocalDataMultiLine)
        Me.splLocalData.Panel2.Controls.Add(Me.pnlLocalData2)
        Me.splLocalData.Panel2.Controls.Add(Me.pnlLocalData4)
        Me.splLocalData.Panel2MinSize = 100
        Me.splLocalData.Size = New System.Drawing.Size(711, 270)
        ' A distance of 111 makes Panel2 270 − 111 − 4 = 155 high, the height recorded for
        ' pnlLocalData4. Panel1's 5 px bottom padding leaves the list 106 px.
        Me.splLocalData.SplitterDistance = 111
        Me.splLocalData.TabIndex = 1
        '
        'livLocalDataList
        '
        Me.livLocalDataList.Dock = System.Windows.Forms.DockStyle.Fill
        ' Details view with full-row selection lets a click anywhere on a row select the whole
        ' entry. No columns are added here, so this method shows no column headers.
        Me.livLocalDataList.FullRowSelect = True
        ' With HideSelection off, the selected row stays highlighted while focus is in the name or
        ' string boxes, or on the buttons below.
        Me.livLocalDataList.HideSelection = False
        Me.livLocalDataList.Location = New System.Drawing.Point(0, 0)
        Me.livLocalDataList.Name = "livLocalDataList"
        Me.livLocalDataList.Size = New System.Drawing.Size(711, 106)
        Me.livLocalDataList.TabIndex = 0
        Me.livLocalDataList.UseCompatibleStateImageBehavior = False
        Me.livLocalDataList.View = System.Windows.Forms.View.Details
        '
        'pnlLocalData3
        '
        Me.pnlLocalData3.Controls.Add(Me.txtLocalDataString)
        Me.pnlLocalData3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLocalData3.Location = New System.Drawing.Point(50, 60)
        Me.pnlLocalData3.Name = "pnlLocalData3"
        Me.pnlLocalData3.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.pnlLocalData3.Size = New System.Drawing.Size(661, 95)
        Me.pnlLocalData3.TabIndex = 4
        '
        'txtLocalDataString
        '
        Me.txtLocalDataString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLocalDataString.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLocalDataString.Location = New System.Drawing.Point(10, 5)
        Me.txtLocalDataString.Name = "txtLocalDataString"
        ' Multiline is not set, so the string box starts as a single line even though its panel is
        ' 95 px tall. Nothing in this method links it to the multi-line check box.
        Me.txtLocalDataString.Size = New System.Drawing.Size(651, 27)
        Me.txtLocalDataString.TabIndex = 2
        '
        'chkLocalDataMultiLine
        '
        Me.chkLocalDataMultiLine.AutoSize = True
        Me.chkLocalDataMultiLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLocalDataMultiLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkLocalDataMultiLine.Location = New System.Drawing.Point(50, 36)
        Me.chkLocalDataMultiLine.Name = "chkLocalDataMultiLine"
        Me.chkLocalDataMultiLine.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkLocalDataMultiLine.Size = New System.Drawing.Size(661, 24)
        Me.chkLocalDataMultiLine.TabIndex = 3
        Me.chkLocalDataMultiLine.Text = "複数行入力"
        Me.chkLocalDataMultiLine.UseVisualStyleBackColor = True
        '
        'pnlLocalData2
        '
        Me.pnlLocalData2.Controls.Add(Me.txtLocalDataName)
        Me.pnlLocalData2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLocalData2.Location = New System.Drawing.Point(50, 0)
        Me.pnlLocalData2.Name = "pnlLocalData2"
        Me.pnlLocalData2.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.pnlLocalData2.Size = New System.Drawing.Size(661, 36)
        Me.pnlLocalData2.TabIndex = 2
        '
        'txtLocalDataName
        '
        Me.txtLocalDataName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLocalDataName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLocalDataName.Location = New System.Drawing.Point(10, 5)
        Me.txtLocalDataName.Name = "txtLocalDataName"
        Me.txtLocalDataName.Size = New System.Drawing.Size(651, 27)
        Me.txtLocalDataName.TabIndex = 2
        '
        'pnlLocalData4
        '
        Me.pnlLocalData4.Controls.Add(Me.lblLocalData3)
        Me.pnlLocalData4.Controls.Add(Me.lblLocalData2)
        Me.pnlLocalData4.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLocalData4.Location = New System.Drawing.Point(0, 0)
        Me.pnlLocalData4.Name = "pnlLocalData4"
        Me.pnlLocalData4.Size = New System.Drawing.Size(50, 155)
        Me.pnlLocalData4.TabIndex = 1
        '
        'lblLocalData3
        '
        Me.lblLocalData3.AutoSize = True
        Me.lblLocalData3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Unlike lblLocalData2, this label is not docked. It is placed at y = 59 so that it lines
        ' up with the string panel starting at y 60 rather than directly under the name label.
        Me.lblLocalData3.Location = New System.Drawing.Point(0, 59)
        Me.lblLocalData3.Name = "lblLocalData3"
        Me.lblLocalData3.Padding = New System.Windows.Forms.Padding(0, 8, 10, 5)
        Me.lblLocalData3.Size = New System.Drawing.Size(58, 33)
        Me.lblLocalData3.TabIndex = 4
        Me.lblLocalData3.Text = "文字列"
        '
        'lblLocalData2
        '
        Me.lblLocalData2.AutoSize = True
        Me.lblLocalData2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblLocalData2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLocalData2.Location = New System.Drawing.Point(0, 0)
        Me.lblLocalData2.Name = "lblLocalData2"
        Me.lblLocalData2.Padding = New System.Windows.Forms.Padding(0, 8, 10, 5)
        Me.lblLocalData2.Size = New System.Drawing.Size(45, 33)
        Me.lblLocalData2.TabIndex = 3
        Me.lblLocalData2.Text = "名前"
        '
        'pnlLocalData1
        '
        Me.pnlLocalData1.Controls.Add(Me.btnLocalDataListUp)
        ' Both move buttons are docked Right, and the later-added down button is placed first.
        ' That puts it at 711 − 76 = 635 and the up button at 559. The panel's 5 px bottom padding
        ' leaves each button 30 high.
        Me.pnlLocalData1.Controls.Add(Me.btnLocalDataListDown)
        Me.pnlLocalData1.Controls.Add(Me.lblLocalData1)
        Me.pnlLocalData1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLocalData1.Location = New System.Drawing.Point(3, 3)
        Me.pnlLocalData1.Name = "pnlLocalData1"
        Me.pnlLocalData1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.pnlLocalData1.Size = New System.Drawing.Size(711, 35)
        Me.pnlLocalData1.TabIndex = 0
        '
        'btnLocalDataListUp
        '
        Me.btnLocalDataListUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnLocalDataListUp.Location = New System.Drawing.Point(559, 0)
        Me.btnLocalDataListUp.Name = "btnLocalDataListUp"
        Me.btnLocalDataListUp.Size = New System.Drawing.Size(76, 30)
        Me.btnLocalDataListUp.TabIndex = 0
        Me.btnLocalDataListUp.Text = "上へ"
        Me.btnLocalDataListUp.UseVisualStyleBackColor = True
        '
        'btnLocalDataListDown
        '
        Me.btnLocalDataListDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnLocalDataListDown.Location = New System.Drawing.Point(635, 0)
        Me.btnLocalDataListDown.Name = "btnLocalDataListDown"
        Me.btnLocalDataListDown.Size = New System.Drawing.Size(76, 30)
        Me.btnLocalDataListDown.TabIndex = 1
        Me.btnLocalDataListDown.Text = "下へ"
        Me.btnLocalDataListDown.UseVisualStyleBackColor = True
        '
        'lblLocalData1
        '
        Me.lblLocalData1.AutoSize = True
        ' The caption is docked Left, so it stays at the left edge while the move buttons stay at
        ' the right when the page is resized.
        Me.lblLocalData1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLocalData1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLocalData1.Location = New System.Drawing.Point(0, 0)
        Me.lblLocalData1.Name = "lblLocalData1"
        Me.lblLocalData1.Padding = New System.Windows.Forms.Padding(0, 8, 0, 5)
        Me.lblLocalData1.Size = New System.Drawing.Size(87, 33)
        Me.lblLocalData1.TabIndex = 8
        Me.lblLocalData1.Text = "文字列リスト"
        '
        'pnlLocalData5
        '
        Me.pnlLocalData5.Controls.Add(Me.btnLocalDataAdd)
        Me.pnlLocalData5.Controls.Add(Me.btnLocalDataUpdate)
        Me.pnlLocalData5.Controls.Add(Me.btnLocalDataDelete)
        ' Docked Bottom so the add, change and delete row stays under the split container. The 12
        ' px bottom padding has no effect on the anchored buttons inside.
        Me.pnlLocalData5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLocalData5.Location = New System.Drawing.Point(3, 308)
        Me.pnlLocalData5.Name = "pnlLocalData5"
        Me.pnlLocalData5.Padding = New System.Windows.Forms.Padding(10, 0, 0, 12)
        Me.pnlLocalData5.Size = New System.Drawing.Size(711, 38)
        Me.pnlLocalData5.TabIndex = 5
        '
        'btnLocalDataAdd
        '
        Me.btnLocalDataAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLocalDataAdd.Location = New System.Drawing.Point(523, 6)
        Me.btnLocalDataAdd.Name = "btnLocalDataAdd"
        Me.btnLocalDataAdd.Size = New System.Drawing.Size(57, 29)
        Me.btnLocalDataAdd.TabIndex = 6
        Me.btnLocalDataAdd.Text = "追加"
        Me.btnLocalDataAdd.UseVisualStyleBackColor = True
        '
        'btnLocalDataUpdate
        '
        Me.btnLocalDataUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLocalDataUpdate.Location = New System.Drawing.Point(588, 6)
        Me.btnLocalDataUpdate.Name = "btnLocalDataUpdate"
        Me.btnLocalDataUpdate.Size = New System.Drawing.Size(57, 29)
        Me.btnLocalDataUpdate.TabIndex = 7
        Me.btnLocalDataUpdate.Text = "変更"
        Me.btnLocalDataUpdate.UseVisualStyleBackColor = True
        '
        'btnLocalDataDelete
        '
        Me.btnLocalDataDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnLocalDataDelete.Location = New System.Drawing.Point(651, 6)
        Me.btnLocalDataDelete.Name = "btnLocalDataDelete"
        Me.btnLocalDataDelete.Size = New System.Drawing.Size(57, 29)
        Me.btnLocalDataDelete.TabIndex = 8
        Me.btnLocalDataDelete.Text = "削除"
        Me.btnLocalDataDelete.UseVisualStyleBackColor = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBatch)
        ' Each container is resumed with False, which skips an immediate layout. The explicit
        ' PerformLayout calls that follow some of them then lay out the containers that hold
        ' auto-sized or docked children.
        Me.PanelBatch.ResumeLayout(False)
        Me.tabBatch.ResumeLayout(False)
        Me.tabBatchMain.ResumeLayout(False)
        Me.splitBatch.Panel1.ResumeLayout(False)
        Me.splitBatch.Panel2.ResumeLayout(False)
        ' EndInit follows the panels' resume and comes before the container's own ResumeLayout.
        ' The deferred SplitterDistance and minimum sizes are then applied once the panels are
        ' ready.
        CType(Me.splitBatch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitBatch.ResumeLayout(False)
        Me.Panel116.ResumeLayout(False)
        ' The auto-sized labels inside need a layout pass to settle their real widths, and the
        ' Fill-docked text boxes depend on those widths.
        Me.Panel116.PerformLayout()
        Me.Panel127.ResumeLayout(False)
        Me.Panel127.PerformLayout()
        Me.tabBatchLog.ResumeLayout(False)
        Me.PanelBatchLogMain.ResumeLayout(False)
        Me.PanelBatchLogMain.PerformLayout()
        Me.BatchPanel2.ResumeLayout(False)
        Me.BatchPanel2.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.PanelBatchLogTop.ResumeLayout(False)
        Me.PanelBatchLogTop.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.tabLocalData.ResumeLayout(False)
        Me.splLocalData.Panel1.ResumeLayout(False)
        Me.splLocalData.Panel2.ResumeLayout(False)
        Me.splLocalData.Panel2.PerformLayout
        ' The local data split container ends initialisation in the same order as splitBatch:
        ' panels first, then EndInit, then its own ResumeLayout.
        CType(Me.splLocalData,System.ComponentModel.ISupportInitialize).EndInit
        Me.splLocalData.ResumeLayout(false)
        Me.pnlLocalData3.ResumeLayout(false)
        Me.pnlLocalData3.PerformLayout
        Me.pnlLocalData2.ResumeLayout(false)
        Me.pnlLocalData2.PerformLayout
        Me.pnlLocalData4.ResumeLayout(false)
        Me.pnlLocalData4.PerformLayout
        Me.pnlLocalData1.ResumeLayout(false)
        Me.pnlLocalData1.PerformLayout
        Me.pnlLocalData5.ResumeLayout(false)
        ' The form is resumed last without forcing layout, so PanelBatch's new position in
        ' SplitContainer1.Panel2 takes effect on the next layout pass.
        Me.ResumeLayout(false)

    End Sub


#End Region
End Class
