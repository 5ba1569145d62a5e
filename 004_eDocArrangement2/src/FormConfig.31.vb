' Builds the panel for the file-loop settings and hangs it in the right pane of the split
' container, with a loop-target combo at the top and a two-page tab control below. The first page
' holds file sorting, user-data clearing and error handling; the second holds grouping and a stop
' condition. Every new control is stored in a class field, so other code in the partial class
' reaches the settings through those fields. Layout is suspended on each container before children
' are added and resumed only at the end. Screen placement comes from docking order rather than
' from the Location values written here.
Imports BelvoRo.Data

Imports eDocArrangement2Lib
Imports eDocArrangement2ServiceLib
Imports BelvoRo.Pdf

Partial Public Class FormConfig
    Inherits Form

#Region " フォームデザイナで生成されたコード "

    ''' <summary>
    ''' Creates all child controls of PanelLoopFile but not PanelLoopFile itself, which must already
    ''' exist because SuspendLayout is called on it below. SplitContainer1 must also exist before
    ''' the final Add. Calling this twice would replace the fields with new controls and add a
    ''' second panel to the pane.
    ''' </summary>
    Private Sub CreatePanelLoopFile()
        tabLoopFile = New TabControl()
        TabPage1 = New TabPage()
        panelLoopFile1 = New Panel()
        txtLoopFileErrorProc = New TextBox()
        Label86 = New Label()
        chkLoopFileErrCatch = New CheckBox()
        groupLoopFile2 = New GroupBox()
        panelLoopFile2 = New Panel()
        txtLoopFileUserDataNotCleared = New TextBox()
        labelPanelLoop1 = New Label()
        chkLoopFileClearUserData = New CheckBox()
        groupLoopFile1 = New GroupBox()
        Panel41 = New Panel()
        txtLoopFileSortRegEx = New TextBox()
        Panel42 = New Panel()
        btnLoopFileSortRegExTest = New Button()
        lblLoopFileSortRegEx = New Label()
        Panel40 = New Panel()
        cboLoopFileSortOrder = New ComboBox()
        Label10 = New Label()
        cboLoopFileSortTarget = New ComboBox()
        Label9 = New Label()
        chkLoopFileSort = New CheckBox()
        TabPage2 = New TabPage()
        Panel155 = New Panel()
        txtLoopFileUntil = New TextBox()
        Label123 = New Label()
        GroupBox3 = New GroupBox()
        Panel38 = New Panel()
        txtLoopFileGroupRegEx = New TextBox()
        Panel39 = New Panel()
        btnLoopFileGroupRegExpTest = New Button()
        lblLoopFileGroupRegEx = New Label()
        Panel37 = New Panel()
        cboLoopFileGroupSortOrder = New ComboBox()
        Label28 = New Label()
        cboLoopFileGroup = New ComboBox()
        Label3 = New Label()
        Panel43 = New Panel()
        cboLoopTarget = New ComboBox()
        Label12 = New Label()
        Label24 = New Label()
        ' Each container stops layout before its children are added, so docking is not
        ' recalculated after every Add. Each call is paired with a ResumeLayout at the end of the
        ' method; a missing pair would leave that container frozen.
        PanelLoopFile.SuspendLayout()
        tabLoopFile.SuspendLayout()
        TabPage1.SuspendLayout()
        panelLoopFile1.SuspendLayout()
        groupLoopFile2.SuspendLayout()
        panelLoopFile2.SuspendLayout()
        groupLoopFile1.SuspendLayout()
        Panel41.SuspendLayout()
        Panel42.SuspendLayout()
        Panel40.SuspendLayout()
        TabPage2.SuspendLayout()
        Panel155.SuspendLayout()
        GroupBox3.SuspendLayout()
        Panel38.SuspendLayout()
        Panel39.SuspendLayout()
        Panel37.SuspendLayout()
        Panel43.SuspendLayout()
        ' The form's own layout is suspended as well and resumed as the very last step.
        SuspendLayout()
        ' 
        ' PanelLoopFile
        ' 
        PanelLoopFile.Controls.Add(tabLoopFile)
        PanelLoopFile.Controls.Add(Panel43)
        PanelLoopFile.Controls.Add(Label24)
        ' Font is ambient, so children that set no Font of their own take this one, including the
        ' combo boxes, buttons and most labels.
        PanelLoopFile.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        PanelLoopFile.Location = New Point(100, 29)
        PanelLoopFile.Name = "PanelLoopFile"
        PanelLoopFile.Size = New Size(600, 498)
        PanelLoopFile.TabIndex = 5
        ' 
        ' tabLoopFile
        ' 
        tabLoopFile.Controls.Add(TabPage1)
        tabLoopFile.Controls.Add(TabPage2)
        ' With Dock Fill, the Location and Size below are recomputed by layout. Editing them alone
        ' has no lasting effect; resize the parent or its siblings instead.
        tabLoopFile.Dock = DockStyle.Fill
        tabLoopFile.Location = New Point(0, 60)
        tabLoopFile.Name = "tabLoopFile"
        ' Index 0 makes the first page, 設定1, the one shown when the panel first appears.
        tabLoopFile.SelectedIndex = 0
        tabLoopFile.Size = New Size(600, 438)
        tabLoopFile.TabIndex = 13
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(panelLoopFile1)
        TabPage1.Controls.Add(chkLoopFileErrCatch)
        TabPage1.Controls.Add(groupLoopFile2)
        TabPage1.Controls.Add(groupLoopFile1)
        TabPage1.Location = New Point(4, 29)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(592, 405)
        TabPage1.TabIndex = 0
        TabPage1.Text = "設定1"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' panelLoopFile1
        ' 
        panelLoopFile1.Controls.Add(txtLoopFileErrorProc)
        panelLoopFile1.Controls.Add(Label86)
        panelLoopFile1.Dock = DockStyle.Fill
        panelLoopFile1.Location = New Point(3, 193)
        panelLoopFile1.Name = "panelLoopFile1"
        panelLoopFile1.Padding = New Padding(5)
        panelLoopFile1.Size = New Size(586, 209)
        panelLoopFile1.TabIndex = 10
        ' 
        ' txtLoopFileErrorProc
        ' 
        txtLoopFileErrorProc.Dock = DockStyle.Fill
        txtLoopFileErrorProc.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtLoopFileErrorProc.Location = New Point(110, 5)
        ' The multiline box is the only control on this page that grows with the form, since it is
        ' the one filling the lowest panel.
        txtLoopFileErrorProc.Multiline = True
        txtLoopFileErrorProc.Name = "txtLoopFileErrorProc"
        txtLoopFileErrorProc.ScrollBars = ScrollBars.Both
        txtLoopFileErrorProc.Size = New Size(471, 199)
        txtLoopFileErrorProc.TabIndex = 11
        ' 
        ' Label86
        ' 
        Label86.AutoSize = True
        Label86.Dock = DockStyle.Left
        Label86.Location = New Point(5, 5)
        Label86.Name = "Label86"
        Label86.Padding = New Padding(0, 0, 5, 0)
        Label86.Size = New Size(105, 20)
        Label86.TabIndex = 10
        Label86.Text = "エラー時の処理"
        ' 
        ' chkLoopFileErrCatch
        ' 
        chkLoopFileErrCatch.AutoSize = True
        ' An AutoSize check box docked Top is stretched to the full 586 width, but its height
        ' stays at 24.
        chkLoopFileErrCatch.Dock = DockStyle.Top
        chkLoopFileErrCatch.Location = New Point(3, 169)
        chkLoopFileErrCatch.Name = "chkLoopFileErrCatch"
        chkLoopFileErrCatch.Padding = New Padding(8, 0, 0, 0)
        chkLoopFileErrCatch.Size = New Size(586, 24)
        chkLoopFileErrCatch.TabIndex = 9
        chkLoopFileErrCatch.Text = "エラー発生時にループを中止する"
        chkLoopFileErrCatch.UseVisualStyleBackColor = True
        ' 
        ' groupLoopFile2
        ' 
        groupLoopFile2.Controls.Add(panelLoopFile2)
        groupLoopFile2.Controls.Add(chkLoopFileClearUserData)
        groupLoopFile2.Dock = DockStyle.Top
        groupLoopFile2.Location = New Point(3, 103)
        groupLoopFile2.Name = "groupLoopFile2"
        groupLoopFile2.Size = New Size(586, 66)
        groupLoopFile2.TabIndex = 8
        groupLoopFile2.TabStop = False
        ' The caption is only full-width spaces, so the group border is broken for their width.
        ' The undocked check box placed at (8,0) fills that gap and serves as the group's heading.
        groupLoopFile2.Text = "　　　　　　　　　　　　　　　　　　　　"
        ' 
        ' panelLoopFile2
        ' 
        panelLoopFile2.Controls.Add(txtLoopFileUserDataNotCleared)
        panelLoopFile2.Controls.Add(labelPanelLoop1)
        ' This panel starts at y 23, below the group's caption band, and is 580 wide, which is the
        ' group's 586 less its 3-pixel borders on each side.
        panelLoopFile2.Dock = DockStyle.Top
        panelLoopFile2.Location = New Point(3, 23)
        panelLoopFile2.Name = "panelLoopFile2"
        panelLoopFile2.Padding = New Padding(10, 5, 10, 5)
        panelLoopFile2.Size = New Size(580, 36)
        panelLoopFile2.TabIndex = 15
        ' 
        ' txtLoopFileUserDataNotCleared
        ' 
        txtLoopFileUserDataNotCleared.Dock = DockStyle.Fill
        txtLoopFileUserDataNotCleared.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtLoopFileUserDataNotCleared.Location = New Point(136, 5)
        txtLoopFileUserDataNotCleared.Name = "txtLoopFileUserDataNotCleared"
        txtLoopFileUserDataNotCleared.Size = New Size(434, 27)
        txtLoopFileUserDataNotCleared.TabIndex = 10
        ' 
        ' labelPanelLoop1
        ' 
        labelPanelLoop1.AutoSize = True
        labelPanelLoop1.Dock = DockStyle.Left
        labelPanelLoop1.Location = New Point(10, 5)
        labelPanelLoop1.Name = "labelPanelLoop1"
        labelPanelLoop1.Padding = New Padding(0, 4, 0, 0)
        labelPanelLoop1.Size = New Size(126, 24)
        labelPanelLoop1.TabIndex = 12
        labelPanelLoop1.Text = "クリアしないデータ"
        ' 
        ' chkLoopFileClearUserData
        ' 
        chkLoopFileClearUserData.AutoSize = True
        chkLoopFileClearUserData.BackColor = Color.Transparent
        ' The fixed Location (8,0) puts this check box on the caption line of groupLoopFile2.
        ' Moving it or turning on Dock would take it off that line.
        chkLoopFileClearUserData.Location = New Point(8, 0)
        chkLoopFileClearUserData.Name = "chkLoopFileClearUserData"
        chkLoopFileClearUserData.Size = New Size(262, 24)
        chkLoopFileClearUserData.TabIndex = 7
        chkLoopFileClearUserData.Text = "ループ毎にユーザーデータをクリアする"
        chkLoopFileClearUserData.UseVisualStyleBackColor = False
        ' 
        ' groupLoopFile1
        ' 
        groupLoopFile1.Controls.Add(Panel41)
        groupLoopFile1.Controls.Add(Panel40)
        ' This check box acts as a heading in the same way as chkLoopFileClearUserData, sitting
        ' over the blank caption of groupLoopFile1.
        groupLoopFile1.Controls.Add(chkLoopFileSort)
        groupLoopFile1.Dock = DockStyle.Top
        groupLoopFile1.Location = New Point(3, 3)
        groupLoopFile1.Name = "groupLoopFile1"
        groupLoopFile1.Size = New Size(586, 100)
        groupLoopFile1.TabIndex = 7
        groupLoopFile1.TabStop = False
        groupLoopFile1.Text = "　　　　　　　　　　　　　　"
        ' 
        ' Panel41
        ' 
        Panel41.Controls.Add(txtLoopFileSortRegEx)
        Panel41.Controls.Add(Panel42)
        Panel41.Controls.Add(lblLoopFileSortRegEx)
        Panel41.Dock = DockStyle.Top
        Panel41.Location = New Point(3, 59)
        Panel41.Name = "Panel41"
        Panel41.Padding = New Padding(10, 5, 10, 5)
        Panel41.Size = New Size(580, 36)
        Panel41.TabIndex = 15
        ' 
        ' txtLoopFileSortRegEx
        ' 
        txtLoopFileSortRegEx.Dock = DockStyle.Fill
        txtLoopFileSortRegEx.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtLoopFileSortRegEx.Location = New Point(71, 5)
        txtLoopFileSortRegEx.Name = "txtLoopFileSortRegEx"
        txtLoopFileSortRegEx.Size = New Size(422, 27)
        txtLoopFileSortRegEx.TabIndex = 10
        ' 
        ' Panel42
        ' 
        Panel42.Controls.Add(btnLoopFileSortRegExTest)
        Panel42.Dock = DockStyle.Right
        Panel42.Location = New Point(493, 5)
        Panel42.Name = "Panel42"
        Panel42.Padding = New Padding(10, 0, 0, 0)
        Panel42.Size = New Size(77, 26)
        Panel42.TabIndex = 14
        ' 
        ' btnLoopFileSortRegExTest
        ' 
        btnLoopFileSortRegExTest.Dock = DockStyle.Right
        btnLoopFileSortRegExTest.Location = New Point(8, 0)
        btnLoopFileSortRegExTest.Name = "btnLoopFileSortRegExTest"
        btnLoopFileSortRegExTest.Size = New Size(69, 26)
        btnLoopFileSortRegExTest.TabIndex = 11
        btnLoopFileSortRegExTest.Text = "テスト"
        btnLoopFileSortRegExTest.UseVisualStyleBackColor = True
        ' 
        ' lblLoopFileSortRegEx
        ' 
        lblLoopFileSortRegEx.AutoSize = True
        lblLoopFileSortRegEx.Dock = DockStyle.Left
        lblLoopFileSortRegEx.Location = New Point(10, 5)
        lblLoopFileSortRegEx.Name = "lblLoopFileSortRegEx"
        lblLoopFileSortRegEx.Padding = New Padding(0, 4, 0, 0)
        lblLoopFileSortRegEx.Size = New Size(61, 24)
        lblLoopFileSortRegEx.TabIndex = 12
        lblLoopFileSortRegEx.Text = "正規表現"
        ' 
        ' Panel40
        ' 
        Panel40.Controls.Add(cboLoopFileSortOrder)
        Panel40.Controls.Add(Label10)
        Panel40.Controls.Add(cboLoopFileSortTarget)
        Panel40.Controls.Add(Label9)
        Panel40.Dock = DockStyle.Top
        Panel40.Location = New Point(3, 23)
        Panel40.Name = "Panel40"
        Panel40.Padding = New Padding(10, 5, 10, 5)
        Panel40.Size = New Size(580, 36)
        Panel40.TabIndex = 14
        ' 
        ' cboLoopFileSortOrder
        ' 
        cboLoopFileSortOrder.Dock = DockStyle.Left
        ' DropDownList lets the user pick only existing items and allows no typed text. No items
        ' are added in this method, so the selection stays at −1 until items exist and one is
        ' chosen.
        cboLoopFileSortOrder.DropDownStyle = ComboBoxStyle.DropDownList
        cboLoopFileSortOrder.FormattingEnabled = True
        cboLoopFileSortOrder.Location = New Point(299, 5)
        cboLoopFileSortOrder.Name = "cboLoopFileSortOrder"
        cboLoopFileSortOrder.Size = New Size(120, 28)
        cboLoopFileSortOrder.TabIndex = 9
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Dock = DockStyle.Left
        Label10.Location = New Point(233, 5)
        Label10.Name = "Label10"
        Label10.Padding = New Padding(5, 4, 0, 0)
        Label10.Size = New Size(66, 24)
        Label10.TabIndex = 8
        Label10.Text = "並び変え"
        ' 
        ' cboLoopFileSortTarget
        ' 
        cboLoopFileSortTarget.Dock = DockStyle.Left
        cboLoopFileSortTarget.DropDownStyle = ComboBoxStyle.DropDownList
        cboLoopFileSortTarget.FormattingEnabled = True
        cboLoopFileSortTarget.Location = New Point(45, 5)
        cboLoopFileSortTarget.Name = "cboLoopFileSortTarget"
        cboLoopFileSortTarget.Size = New Size(188, 28)
        cboLoopFileSortTarget.TabIndex = 8
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Dock = DockStyle.Left
        Label9.Location = New Point(10, 5)
        Label9.Name = "Label9"
        Label9.Padding = New Padding(0, 4, 0, 0)
        Label9.Size = New Size(35, 24)
        Label9.TabIndex = 1
        Label9.Text = "対象"
        ' 
        ' chkLoopFileSort
        ' 
        chkLoopFileSort.AutoSize = True
        chkLoopFileSort.BackColor = Color.Transparent
        chkLoopFileSort.Location = New Point(8, 0)
        chkLoopFileSort.Name = "chkLoopFileSort"
        chkLoopFileSort.Size = New Size(184, 24)
        chkLoopFileSort.TabIndex = 7
        chkLoopFileSort.Text = "ファイルの並び替えを行う"
        chkLoopFileSort.UseVisualStyleBackColor = False
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(Panel155)
        TabPage2.Controls.Add(GroupBox3)
        TabPage2.Location = New Point(4, 29)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(592, 405)
        TabPage2.TabIndex = 1
        TabPage2.Text = "設定2"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' Panel155
        ' 
        Panel155.Controls.Add(txtLoopFileUntil)
        Panel155.Controls.Add(Label123)
        Panel155.Dock = DockStyle.Top
        Panel155.Location = New Point(3, 103)
        Panel155.Name = "Panel155"
        Panel155.Padding = New Padding(5)
        Panel155.Size = New Size(586, 39)
        Panel155.TabIndex = 8
        ' 
        ' txtLoopFileUntil
        ' 
        txtLoopFileUntil.Dock = DockStyle.Fill
        txtLoopFileUntil.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtLoopFileUntil.Location = New Point(69, 5)
        txtLoopFileUntil.Name = "txtLoopFileUntil"
        txtLoopFileUntil.Size = New Size(512, 27)
        txtLoopFileUntil.TabIndex = 3
        ' 
        ' Label123
        ' 
        Label123.AutoSize = True
        Label123.Dock = DockStyle.Left
        Label123.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Label123.Location = New Point(5, 5)
        Label123.Name = "Label123"
        Label123.Padding = New Padding(0, 4, 3, 0)
        Label123.Size = New Size(64, 24)
        Label123.TabIndex = 5
        Label123.Text = "中断条件"
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(Panel38)
        GroupBox3.Controls.Add(Panel37)
        GroupBox3.Dock = DockStyle.Top
        GroupBox3.Location = New Point(3, 3)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(586, 100)
        GroupBox3.TabIndex = 3
        GroupBox3.TabStop = False
        GroupBox3.Text = "グルーピング"
        ' 
        ' Panel38
        ' 
        Panel38.Controls.Add(txtLoopFileGroupRegEx)
        Panel38.Controls.Add(Panel39)
        Panel38.Controls.Add(lblLoopFileGroupRegEx)
        Panel38.Dock = DockStyle.Top
        Panel38.Location = New Point(3, 59)
        Panel38.Name = "Panel38"
        Panel38.Padding = New Padding(10, 5, 10, 5)
        Panel38.Size = New Size(580, 36)
        Panel38.TabIndex = 14
        ' 
        ' txtLoopFileGroupRegEx
        ' 
        txtLoopFileGroupRegEx.Dock = DockStyle.Fill
        txtLoopFileGroupRegEx.Font = New Font("メイリオ", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtLoopFileGroupRegEx.Location = New Point(71, 5)
        txtLoopFileGroupRegEx.Name = "txtLoopFileGroupRegEx"
        txtLoopFileGroupRegEx.Size = New Size(422, 27)
        txtLoopFileGroupRegEx.TabIndex = 4
        ' 
        ' Panel39
        ' 
        Panel39.Controls.Add(btnLoopFileGroupRegExpTest)
        Panel39.Dock = DockStyle.Right
        Panel39.Location = New Point(493, 5)
        Panel39.Name = "Panel39"
        Panel39.Padding = New Padding(10, 0, 0, 0)
        Panel39.Size = New Size(77, 26)
        Panel39.TabIndex = 11
        ' 
        ' btnLoopFileGroupRegExpTest
        ' 
        btnLoopFileGroupRegExpTest.Dock = DockStyle.Right
        btnLoopFileGroupRegExpTest.Location = New Point(8, 0)
        btnLoopFileGroupRegExpTest.Name = "btnLoopFileGroupRegExpTest"
        btnLoopFileGroupRegExpTest.Size = New Size(69, 26)
        btnLoopFileGroupRegExpTest.TabIndex = 5
        btnLoopFileGroupRegExpTest.Text = "テスト"
        btnLoopFileGroupRegExpTest.UseVisualStyleBackColor = True
        ' 
        ' lblLoopFileGroupRegEx
        ' 
        lblLoopFileGroupRegEx.AutoSize = True
        lblLoopFileGroupRegEx.Dock = DockStyle.Left
        lblLoopFileGroupRegEx.Location = New Point(10, 5)
        lblLoopFileGroupRegEx.Name = "lblLoopFileGroupRegEx"
        lblLoopFileGroupRegEx.Padding = New Padding(0, 4, 0, 0)
        lblLoopFileGroupRegEx.Size = New Size(61, 24)
        lblLoopFileGroupRegEx.TabIndex = 10
        lblLoopFileGroupRegEx.Text = "正規表現"
        ' 
        ' Panel37
        ' 
        Panel37.Controls.Add(cboLoopFileGroupSortOrder)
        Panel37.Controls.Add(Label28)
        Panel37.Controls.Add(cboLoopFileGroup)
        Panel37.Controls.Add(Label3)
        Panel37.Dock = DockStyle.Top
        Panel37.Location = New Point(3, 23)
        Panel37.Name = "Panel37"
        Panel37.Padding = New Padding(10, 5, 10, 5)
        Panel37.Size = New Size(580, 36)
        Panel37.TabIndex = 13
        ' 
        ' cboLoopFileGroupSortOrder
        ' 
        cboLoopFileGroupSortOrder.Dock = DockStyle.Left
        cboLoopFileGroupSortOrder.DropDownStyle = ComboBoxStyle.DropDownList
        cboLoopFileGroupSortOrder.FormattingEnabled = True
        cboLoopFileGroupSortOrder.Location = New Point(346, 5)
        cboLoopFileGroupSortOrder.Name = "cboLoopFileGroupSortOrder"
        cboLoopFileGroupSortOrder.Size = New Size(120, 28)
        cboLoopFileGroupSortOrder.TabIndex = 3
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Dock = DockStyle.Left
        Label28.Location = New Point(285, 5)
        Label28.Name = "Label28"
        Label28.Padding = New Padding(0, 4, 0, 0)
        Label28.Size = New Size(61, 24)
        Label28.TabIndex = 10
        Label28.Text = "並び替え"
        ' 
        ' cboLoopFileGroup
        ' 
        cboLoopFileGroup.Dock = DockStyle.Left
        cboLoopFileGroup.DropDownStyle = ComboBoxStyle.DropDownList
        cboLoopFileGroup.FormattingEnabled = True
        cboLoopFileGroup.Location = New Point(97, 5)
        cboLoopFileGroup.Name = "cboLoopFileGroup"
        cboLoopFileGroup.Size = New Size(188, 28)
        cboLoopFileGroup.TabIndex = 2
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Dock = DockStyle.Left
        Label3.Location = New Point(10, 5)
        Label3.Name = "Label3"
        Label3.Padding = New Padding(0, 4, 0, 0)
        Label3.Size = New Size(87, 24)
        Label3.TabIndex = 7
        Label3.Text = "グループ単位"
        ' 
        ' Panel43
        ' 
        Panel43.Controls.Add(cboLoopTarget)
        Panel43.Controls.Add(Label12)
        Panel43.Dock = DockStyle.Top
        Panel43.Location = New Point(0, 18)
        Panel43.Name = "Panel43"
        Panel43.Padding = New Padding(10, 10, 10, 5)
        Panel43.Size = New Size(600, 42)
        Panel43.TabIndex = 12
        ' 
        ' cboLoopTarget
        ' 
        cboLoopTarget.Dock = DockStyle.Fill
        cboLoopTarget.DropDownStyle = ComboBoxStyle.DropDownList
        cboLoopTarget.FormattingEnabled = True
        cboLoopTarget.Location = New Point(97, 10)
        cboLoopTarget.Name = "cboLoopTarget"
        cboLoopTarget.Size = New Size(493, 28)
        cboLoopTarget.TabIndex = 1
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Dock = DockStyle.Left
        Label12.Location = New Point(10, 10)
        Label12.Name = "Label12"
        Label12.Padding = New Padding(0, 4, 0, 0)
        Label12.Size = New Size(87, 24)
        Label12.TabIndex = 9
        Label12.Text = "繰り返し対象"
        ' 
        ' Label24
        ' 
        Label24.BackColor = Color.Gray
        Label24.Dock = DockStyle.Top
        Label24.Location = New Point(0, 0)
        Label24.Name = "Label24"
        Label24.Padding = New Padding(5, 0, 0, 0)
        Label24.Size = New Size(600, 18)
        Label24.TabIndex = 11
        Label24.Text = "ファイルの繰り返し処理"
        Label24.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' FormConfig
        ' 
        SplitContainer1.Panel2.Controls.Add(PanelLoopFile)
        ' ResumeLayout(False) re-enables layout without running it immediately. PerformLayout then
        ' follows only for containers with an AutoSize direct child, which checks out case by
        ' case: Panel42, Panel39, tabLoopFile, TabPage2, GroupBox3 and PanelLoopFile have none and
        ' are only resumed.
        PanelLoopFile.ResumeLayout(False)
        tabLoopFile.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        panelLoopFile1.ResumeLayout(False)
        panelLoopFile1.PerformLayout()
        groupLoopFile2.ResumeLayout(False)
        groupLoopFile2.PerformLayout()
        panelLoopFile2.ResumeLayout(False)
        panelLoopFile2.PerformLayout()
        groupLoopFile1.ResumeLayout(False)
        groupLoopFile1.PerformLayout()
        Panel41.ResumeLayout(False)
        Panel41.PerformLayout()
        Panel42.ResumeLayout(False)
        Panel40.ResumeLayout(False)
        Panel40.PerformLayout()
        TabPage2.ResumeLayout(False)
        Panel155.ResumeLayout(False)
        Panel155.PerformLayout()
        GroupBox3.ResumeLayout(False)
        Panel38.ResumeLayout(False)
        Panel38.PerformLayout()
        Panel39.ResumeLayout(False)
        Panel37.ResumeLayout(False)
        Panel37.PerformLayout()
        Panel43.ResumeLayout(False)
        Panel43.PerformLayout()
        ' The form resumes last with False, so the whole form is laid out on its next layout pass
        ' rather than here.
        ResumeLayout(False)
    End Sub

#End Region

End Class
