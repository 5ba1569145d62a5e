' Builds the sequential-number settings page of the configuration form. A grey header strip sits
' above a two-tab control. The first tab holds the number, increment, initial value, upper limit,
' digit count, zero-padding and shared-file options. The second tab holds a reset-condition list
' with add and delete buttons, a last-reset-date box, and yearly, monthly, daily or specified-date
' choices. CreatePanelSequentialNumber creates each child control, suspends layout on the
' containers, sets docking, padding, sizes and captions, nests the controls, then resumes layout
' and hangs the finished page into Panel2 of SplitContainer1. It configures PanelSequentialNumber,
' SplitContainer1 and ToolTip1 but never creates them, so they must be assigned before the call.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Run this once per form instance. A second call assigns fresh controls to the same fields,
    ''' but the old children stay inside PanelSequentialNumber, so both sets would be nested side by
    ''' side. No values, list columns or combo items are loaded here.
    ''' </summary>
    Private Sub CreatePanelSequentialNumber()
        ' All controls are created before any property is set. This lets the nesting code further
        ' down refer to any of them in any order without meeting a Nothing field.
        Me.SeqNumPanel53 = New System.Windows.Forms.Panel()
        Me.tabSeqNumber = New System.Windows.Forms.TabControl()
        Me.TabSeqNumberBasic = New System.Windows.Forms.TabPage()
        Me.SeqNumPanel100 = New System.Windows.Forms.Panel()
        Me.SeqNumLabel100 = New System.Windows.Forms.Label()
        Me.SeqNumGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.SeqNumLabel91 = New System.Windows.Forms.Label()
        Me.SeqNumPanel14 = New System.Windows.Forms.Panel()
        Me.SeqNumPanel15 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberShareFilePath = New System.Windows.Forms.TextBox()
        Me.SeqNumPanel16 = New System.Windows.Forms.Panel()
        Me.btnSeqNumberRefFileTo = New System.Windows.Forms.Button()
        Me.SeqNumLabel48 = New System.Windows.Forms.Label()
        Me.chkSeqNumberShare = New System.Windows.Forms.CheckBox()
        Me.SeqNumGroupBox4 = New System.Windows.Forms.GroupBox()
        Me.SeqNumPanel48 = New System.Windows.Forms.Panel()
        Me.SeqNumPanel50 = New System.Windows.Forms.Panel()
        Me.SeqNumLabel85 = New System.Windows.Forms.Label()
        Me.txtSeqNumberLength = New System.Windows.Forms.TextBox()
        Me.chkSeqNumberZeroPadding = New System.Windows.Forms.CheckBox()
        Me.SeqNumPanel18 = New System.Windows.Forms.Panel()
        Me.SeqNumPanel31 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberLimit = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel83 = New System.Windows.Forms.Label()
        Me.SeqNumPanel47 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberInit = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel84 = New System.Windows.Forms.Label()
        Me.SeqNumPanel6 = New System.Windows.Forms.Panel()
        Me.SeqNumPanel52 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberStep = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel60 = New System.Windows.Forms.Label()
        Me.SeqNumPanel8 = New System.Windows.Forms.Panel()
        Me.txtSeqNumber = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel47 = New System.Windows.Forms.Label()
        Me.TabSeqNumberReset = New System.Windows.Forms.TabPage()
        Me.splitSeqNumber = New System.Windows.Forms.SplitContainer()
        Me.livSeqNumberReset = New System.Windows.Forms.ListView()
        Me.SeqNumLabel28 = New System.Windows.Forms.Label()
        Me.SeqNumPanel4 = New System.Windows.Forms.Panel()
        Me.SeqNumPanel5 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberLastResetDay = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel90 = New System.Windows.Forms.Label()
        Me.SeqNumPanel51 = New System.Windows.Forms.Panel()
        Me.btnSeqNumberAdd = New System.Windows.Forms.Button()
        Me.btnSeqNumberDelete = New System.Windows.Forms.Button()
        Me.SeqNumPanel17 = New System.Windows.Forms.Panel()
        Me.SeqNumPanel57 = New System.Windows.Forms.Panel()
        Me.PanelSeqNumberResetYear = New System.Windows.Forms.Panel()
        Me.SeqNumPanel54 = New System.Windows.Forms.Panel()
        Me.cboSeqNumberResetYearInMonth = New System.Windows.Forms.ComboBox()
        Me.SeqNumLabel87 = New System.Windows.Forms.Label()
        Me.PanelSeqNumberResetMonth = New System.Windows.Forms.Panel()
        Me.SeqNumPanel55 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberResetMonthInDay = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel88 = New System.Windows.Forms.Label()
        Me.PanelSeqNumberResetDesignation = New System.Windows.Forms.Panel()
        Me.SeqNumPanel56 = New System.Windows.Forms.Panel()
        Me.txtSeqNumberResetDesignationInDay = New System.Windows.Forms.TextBox()
        Me.SeqNumLabel89 = New System.Windows.Forms.Label()
        Me.SeqNumPanel7 = New System.Windows.Forms.Panel()
        Me.rdoSeqNumberDesignation = New System.Windows.Forms.RadioButton()
        Me.rdoSeqNumberResetDay = New System.Windows.Forms.RadioButton()
        Me.rdoSeqNumberResetMonth = New System.Windows.Forms.RadioButton()
        Me.rdoSeqNumberResetYear = New System.Windows.Forms.RadioButton()
        Me.SeqNumLabel46 = New System.Windows.Forms.Label()
        ' PanelSequentialNumber is not created in this method; if it is still Nothing, this call
        ' throws a NullReferenceException. Suspending each container first means the dock and size
        ' assignments below queue up instead of each forcing a layout pass. The layout then runs
        ' once, with every child already in place.
        Me.PanelSequentialNumber.SuspendLayout()
        Me.SeqNumPanel53.SuspendLayout()
        Me.tabSeqNumber.SuspendLayout()
        Me.TabSeqNumberBasic.SuspendLayout()
        Me.SeqNumPanel100.SuspendLayout()
        Me.SeqNumGroupBox3.SuspendLayout()
        Me.SeqNumPanel14.SuspendLayout()
        Me.SeqNumPanel15.SuspendLayout()
        Me.SeqNumPanel16.SuspendLayout()
        Me.SeqNumGroupBox4.SuspendLayout()
        Me.SeqNumPanel48.SuspendLayout()
        Me.SeqNumPanel50.SuspendLayout()
        Me.SeqNumPanel18.SuspendLayout()
        Me.SeqNumPanel31.SuspendLayout()
        Me.SeqNumPanel47.SuspendLayout()
        Me.SeqNumPanel6.SuspendLayout()
        Me.SeqNumPanel52.SuspendLayout()
        Me.SeqNumPanel8.SuspendLayout()
        Me.TabSeqNumberReset.SuspendLayout()
        ' BeginInit puts the SplitContainer into initialization mode, which defers its min-size
        ' and splitter-distance checks. Panel2MinSize is set to 150 before Size is raised to 400.
        ' Against the default smaller height, that pair of values would be rejected outside of
        ' initialization.
        CType(Me.splitSeqNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitSeqNumber.Panel1.SuspendLayout()
        Me.splitSeqNumber.Panel2.SuspendLayout()
        Me.splitSeqNumber.SuspendLayout()
        Me.SeqNumPanel4.SuspendLayout()
        Me.SeqNumPanel5.SuspendLayout()
        Me.SeqNumPanel51.SuspendLayout()
        Me.SeqNumPanel17.SuspendLayout()
        Me.SeqNumPanel57.SuspendLayout()
        Me.PanelSeqNumberResetYear.SuspendLayout()
        Me.SeqNumPanel54.SuspendLayout()
        Me.PanelSeqNumberResetMonth.SuspendLayout()
        Me.SeqNumPanel55.SuspendLayout()
        Me.PanelSeqNumberResetDesignation.SuspendLayout()
        Me.SeqNumPanel56.SuspendLayout()
        Me.SeqNumPanel7.SuspendLayout()
        ' The form's own layout is suspended as well. Adding the finished page to SplitContainer1
        ' near the end therefore does not trigger a layout of the whole form before ResumeLayout.
        Me.SuspendLayout()
        '
        'PanelSequentialNumber
        '
        Me.PanelSequentialNumber.Controls.Add(Me.SeqNumPanel53)
        ' Docked children are laid out in reverse order of addition, so SeqNumLabel46, added last,
        ' claims its space first. It takes the top 18 pixels. SeqNumPanel53, docked Fill, then
        ' gets the rest: 467 - 18 = 449 high, starting at y = 18, which matches the sizes set
        ' below.
        Me.PanelSequentialNumber.Controls.Add(Me.SeqNumLabel46)
        ' The last argument is the GDI character-set byte handed to the Font constructor. The same
        ' font and character set are repeated on most controls on the page, so the page renders
        ' consistently even where a control does not inherit from its parent.
        Me.PanelSequentialNumber.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PanelSequentialNumber.Location = New System.Drawing.Point(36, 51)
        Me.PanelSequentialNumber.Name = "PanelSequentialNumber"
        Me.PanelSequentialNumber.Size = New System.Drawing.Size(648, 467)
        Me.PanelSequentialNumber.TabIndex = 45
        '
        'SeqNumPanel53
        '
        Me.SeqNumPanel53.Controls.Add(Me.tabSeqNumber)
        Me.SeqNumPanel53.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumPanel53.Location = New System.Drawing.Point(0, 18)
        Me.SeqNumPanel53.Name = "SeqNumPanel53"
        ' The 10-pixel top padding is what pushes the docked tab control to y = 10. It also
        ' shrinks the tab control to 449 - 10 = 439 high, leaving a gap below the grey header
        ' strip.
        Me.SeqNumPanel53.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.SeqNumPanel53.Size = New System.Drawing.Size(648, 449)
        Me.SeqNumPanel53.TabIndex = 14
        '
        'tabSeqNumber
        '
        Me.tabSeqNumber.Controls.Add(Me.TabSeqNumberBasic)
        Me.tabSeqNumber.Controls.Add(Me.TabSeqNumberReset)
        Me.tabSeqNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSeqNumber.Location = New System.Drawing.Point(0, 10)
        Me.tabSeqNumber.Name = "tabSeqNumber"
        Me.tabSeqNumber.SelectedIndex = 0
        Me.tabSeqNumber.Size = New System.Drawing.Size(648, 439)
        Me.tabSeqNumber.TabIndex = 13
        '
        'TabSeqNumberBasic
        '
        Me.TabSeqNumberBasic.Controls.Add(Me.SeqNumPanel100)
        Me.TabSeqNumberBasic.Controls.Add(Me.SeqNumGroupBox3)
        Me.TabSeqNumberBasic.Controls.Add(Me.SeqNumGroupBox4)
        Me.TabSeqNumberBasic.Controls.Add(Me.SeqNumPanel18)
        Me.TabSeqNumberBasic.Controls.Add(Me.SeqNumPanel6)
        Me.TabSeqNumberBasic.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The tab page's location and size come from the tab control's header and border: 648 x
        ' 439 outer becomes 640 x 406 inner at offset (4, 29). Docking recomputes these values at
        ' run time anyway.
        Me.TabSeqNumberBasic.Location = New System.Drawing.Point(4, 29)
        Me.TabSeqNumberBasic.Name = "TabSeqNumberBasic"
        Me.TabSeqNumberBasic.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSeqNumberBasic.Size = New System.Drawing.Size(640, 406)
        Me.TabSeqNumberBasic.TabIndex = 0
        Me.TabSeqNumberBasic.Text = "基本"
        Me.TabSeqNumberBasic.UseVisualStyleBackColor = True
        '
        'SeqNumPanel100
        '
        Me.SeqNumPanel100.Controls.Add(Me.SeqNumLabel100)
        Me.SeqNumPanel100.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel100.Location = New System.Drawing.Point(3, 247)
        Me.SeqNumPanel100.Name = "SeqNumPanel100"
        Me.SeqNumPanel100.Size = New System.Drawing.Size(634, 69)
        Me.SeqNumPanel100.TabIndex = 7
        '
        'SeqNumLabel100
        '
        Me.SeqNumLabel100.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SeqNumLabel100.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumLabel100.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel100.Name = "SeqNumLabel100"
        Me.SeqNumLabel100.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.SeqNumLabel100.Size = New System.Drawing.Size(634, 69)
        Me.SeqNumLabel100.TabIndex = 6
        ' The notice tells users that when the program runs from a service or a command, they must
        ' enable sequential-number sharing so the number information is saved to the shared file.
        ' The two string pieces are joined at compile time into one caption.
        Me.SeqNumLabel100.Text = "サービス、またはコマンドから実行する場合は、連番の共有を行う設定にして、連番情報を共有ファイルに保存するよう" &
    "にしてください。"
        '
        'SeqNumGroupBox3
        '
        Me.SeqNumGroupBox3.Controls.Add(Me.SeqNumLabel91)
        Me.SeqNumGroupBox3.Controls.Add(Me.SeqNumPanel14)
        Me.SeqNumGroupBox3.Controls.Add(Me.chkSeqNumberShare)
        Me.SeqNumGroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumGroupBox3.Location = New System.Drawing.Point(3, 153)
        Me.SeqNumGroupBox3.Name = "SeqNumGroupBox3"
        Me.SeqNumGroupBox3.Size = New System.Drawing.Size(634, 94)
        Me.SeqNumGroupBox3.TabIndex = 5
        Me.SeqNumGroupBox3.TabStop = False
        ' The caption is a run of full-width spaces rather than words. The group box still leaves
        ' a gap in its top frame of that width, and chkSeqNumberShare, placed at (8, 0), sits in
        ' that gap and acts as the group's title.
        Me.SeqNumGroupBox3.Text = "　　　　　　　　　　"
        '
        'SeqNumLabel91
        '
        Me.SeqNumLabel91.AutoSize = True
        ' This label uses a 9-point font, smaller than the 9.75-point font used elsewhere. It
        ' states that only the number and the last reset date are stored in the shared file. It is
        ' not docked, so its fixed location (13, 68) keeps it below SeqNumPanel14, which ends at
        ' 23 + 41 = 64.
        Me.SeqNumLabel91.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel91.Location = New System.Drawing.Point(13, 68)
        Me.SeqNumLabel91.Name = "SeqNumLabel91"
        Me.SeqNumLabel91.Size = New System.Drawing.Size(392, 18)
        Me.SeqNumLabel91.TabIndex = 4
        Me.SeqNumLabel91.Text = "共有ファイルに保存されるのは番号と最終リセット日のみとなります。"
        '
        'SeqNumPanel14
        '
        Me.SeqNumPanel14.Controls.Add(Me.SeqNumPanel15)
        Me.SeqNumPanel14.Controls.Add(Me.SeqNumPanel16)
        Me.SeqNumPanel14.Controls.Add(Me.SeqNumLabel48)
        Me.SeqNumPanel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel14.Location = New System.Drawing.Point(3, 23)
        Me.SeqNumPanel14.Name = "SeqNumPanel14"
        Me.SeqNumPanel14.Size = New System.Drawing.Size(628, 41)
        Me.SeqNumPanel14.TabIndex = 3
        '
        'SeqNumPanel15
        '
        Me.SeqNumPanel15.Controls.Add(Me.txtSeqNumberShareFilePath)
        Me.SeqNumPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumPanel15.Location = New System.Drawing.Point(130, 0)
        Me.SeqNumPanel15.Name = "SeqNumPanel15"
        ' With padding (10, 10, 5, 5), the filled text box starts at (10, 10) and is 419 - 10 - 5
        ' = 404 wide, matching the size set on txtSeqNumberShareFilePath below.
        Me.SeqNumPanel15.Padding = New System.Windows.Forms.Padding(10, 10, 5, 5)
        Me.SeqNumPanel15.Size = New System.Drawing.Size(419, 41)
        Me.SeqNumPanel15.TabIndex = 14
        '
        'txtSeqNumberShareFilePath
        '
        Me.txtSeqNumberShareFilePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumberShareFilePath.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberShareFilePath.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumberShareFilePath.Name = "txtSeqNumberShareFilePath"
        Me.txtSeqNumberShareFilePath.Size = New System.Drawing.Size(404, 27)
        Me.txtSeqNumberShareFilePath.TabIndex = 0
        '
        'SeqNumPanel16
        '
        Me.SeqNumPanel16.Controls.Add(Me.btnSeqNumberRefFileTo)
        Me.SeqNumPanel16.Dock = System.Windows.Forms.DockStyle.Right
        Me.SeqNumPanel16.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumPanel16.Location = New System.Drawing.Point(549, 0)
        Me.SeqNumPanel16.Name = "SeqNumPanel16"
        ' The padding alone sets the browse button's size, because the button is docked Fill. It
        ' is 79 - 5 - 10 = 64 wide and 41 - 8 - 4 = 29 high. Widening this panel widens the button
        ' rather than moving it.
        Me.SeqNumPanel16.Padding = New System.Windows.Forms.Padding(5, 8, 10, 4)
        Me.SeqNumPanel16.Size = New System.Drawing.Size(79, 41)
        Me.SeqNumPanel16.TabIndex = 15
        '
        'btnSeqNumberRefFileTo
        '
        Me.btnSeqNumberRefFileTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSeqNumberRefFileTo.Location = New System.Drawing.Point(5, 8)
        Me.btnSeqNumberRefFileTo.Name = "btnSeqNumberRefFileTo"
        Me.btnSeqNumberRefFileTo.Size = New System.Drawing.Size(64, 29)
        Me.btnSeqNumberRefFileTo.TabIndex = 3
        Me.btnSeqNumberRefFileTo.Text = "参照..."
        Me.btnSeqNumberRefFileTo.UseVisualStyleBackColor = True
        '
        'SeqNumLabel48
        '
        Me.SeqNumLabel48.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel48.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel48.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel48.Name = "SeqNumLabel48"
        ' A left-docked label has no vertical alignment of its own here. The 13-pixel top padding
        ' lowers its caption so it lines up with the text in the neighbouring text box, which
        ' starts 10 pixels down.
        Me.SeqNumLabel48.Padding = New System.Windows.Forms.Padding(10, 13, 5, 5)
        Me.SeqNumLabel48.Size = New System.Drawing.Size(130, 41)
        Me.SeqNumLabel48.TabIndex = 3
        Me.SeqNumLabel48.Text = "連番共有ファイル名"
        '
        'chkSeqNumberShare
        '
        Me.chkSeqNumberShare.AutoSize = True
        ' A transparent background lets the group box's frame line show on either side of the
        ' check box where it overlaps the caption gap. It stays transparent because
        ' UseVisualStyleBackColor is False below.
        Me.chkSeqNumberShare.BackColor = System.Drawing.Color.Transparent
        ' Position (8, 0) places the check box exactly over the blank caption of SeqNumGroupBox3.
        ' Moving it down would leave an empty gap in the frame and separate the option from the
        ' group it titles.
        Me.chkSeqNumberShare.Location = New System.Drawing.Point(8, 0)
        Me.chkSeqNumberShare.Name = "chkSeqNumberShare"
        Me.chkSeqNumberShare.Size = New System.Drawing.Size(132, 24)
        Me.chkSeqNumberShare.TabIndex = 0
        Me.chkSeqNumberShare.Text = "連番の共有を行う"
        Me.chkSeqNumberShare.UseVisualStyleBackColor = False
        '
        'SeqNumGroupBox4
        '
        Me.SeqNumGroupBox4.Controls.Add(Me.SeqNumPanel48)
        ' This group follows the same pattern as SeqNumGroupBox3. chkSeqNumberZeroPadding sits at
        ' (8, 0) over a blank full-width-space caption. SeqNumPanel48 docks Top below it at y = 23
        ' and holds the digit-count row.
        Me.SeqNumGroupBox4.Controls.Add(Me.chkSeqNumberZeroPadding)
        Me.SeqNumGroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumGroupBox4.Location = New System.Drawing.Point(3, 85)
        Me.SeqNumGroupBox4.Name = "SeqNumGroupBox4"
        Me.SeqNumGroupBox4.Size = New System.Drawing.Size(634, 68)
        Me.SeqNumGroupBox4.TabIndex = 4
        Me.SeqNumGroupBox4.TabStop = False
        Me.SeqNumGroupBox4.Text = "　　　　　　　　　"
        '
        'SeqNumPanel48
        '
        Me.SeqNumPanel48.Controls.Add(Me.SeqNumPanel50)
        Me.SeqNumPanel48.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel48.Location = New System.Drawing.Point(3, 23)
        Me.SeqNumPanel48.Name = "SeqNumPanel48"
        Me.SeqNumPanel48.Size = New System.Drawing.Size(628, 41)
        Me.SeqNumPanel48.TabIndex = 3
        '
        'SeqNumPanel50
        '
        Me.SeqNumPanel50.Controls.Add(Me.SeqNumLabel85)
        Me.SeqNumPanel50.Controls.Add(Me.txtSeqNumberLength)
        Me.SeqNumPanel50.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumPanel50.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumPanel50.Name = "SeqNumPanel50"
        ' Unlike most rows on this page, the panel's padding has no effect on the digit-count box
        ' or its label. Neither is docked, so both keep the fixed locations set below.
        Me.SeqNumPanel50.Padding = New System.Windows.Forms.Padding(10, 10, 5, 5)
        Me.SeqNumPanel50.Size = New System.Drawing.Size(628, 41)
        Me.SeqNumPanel50.TabIndex = 14
        '
        'SeqNumLabel85
        '
        Me.SeqNumLabel85.AutoSize = True
        Me.SeqNumLabel85.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel85.Location = New System.Drawing.Point(3, 3)
        Me.SeqNumLabel85.Name = "SeqNumLabel85"
        Me.SeqNumLabel85.Padding = New System.Windows.Forms.Padding(5, 7, 5, 5)
        Me.SeqNumLabel85.Size = New System.Drawing.Size(45, 32)
        Me.SeqNumLabel85.TabIndex = 4
        Me.SeqNumLabel85.Text = "桁数"
        '
        'txtSeqNumberLength
        '
        Me.txtSeqNumberLength.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' This text box is placed at (50, 6) and is not docked. It does not resize with the page,
        ' and its label ("桁数", the digit count) must keep fitting in the 50 pixels to its left.
        Me.txtSeqNumberLength.Location = New System.Drawing.Point(50, 6)
        Me.txtSeqNumberLength.Name = "txtSeqNumberLength"
        Me.txtSeqNumberLength.Size = New System.Drawing.Size(125, 27)
        Me.txtSeqNumberLength.TabIndex = 0
        '
        'chkSeqNumberZeroPadding
        '
        Me.chkSeqNumberZeroPadding.AutoSize = True
        Me.chkSeqNumberZeroPadding.BackColor = System.Drawing.Color.Transparent
        Me.chkSeqNumberZeroPadding.Location = New System.Drawing.Point(8, 0)
        Me.chkSeqNumberZeroPadding.Name = "chkSeqNumberZeroPadding"
        Me.chkSeqNumberZeroPadding.Size = New System.Drawing.Size(119, 24)
        Me.chkSeqNumberZeroPadding.TabIndex = 0
        Me.chkSeqNumberZeroPadding.Text = "ゼロ埋めを行う"
        Me.chkSeqNumberZeroPadding.UseVisualStyleBackColor = False
        '
        'SeqNumPanel18
        '
        Me.SeqNumPanel18.Controls.Add(Me.SeqNumPanel31)
        Me.SeqNumPanel18.Controls.Add(Me.SeqNumLabel83)
        Me.SeqNumPanel18.Controls.Add(Me.SeqNumPanel47)
        Me.SeqNumPanel18.Controls.Add(Me.SeqNumLabel84)
        Me.SeqNumPanel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel18.Location = New System.Drawing.Point(3, 44)
        Me.SeqNumPanel18.Name = "SeqNumPanel18"
        Me.SeqNumPanel18.Size = New System.Drawing.Size(634, 41)
        Me.SeqNumPanel18.TabIndex = 3
        '
        'SeqNumPanel31
        '
        Me.SeqNumPanel31.Controls.Add(Me.txtSeqNumberLimit)
        Me.SeqNumPanel31.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumPanel31.Location = New System.Drawing.Point(281, 0)
        Me.SeqNumPanel31.Name = "SeqNumPanel31"
        ' Padding of 10 on the left and right leaves the filled upper-limit box 156 - 20 = 136
        ' wide. The 10 on top and 5 at the bottom fit the 27-pixel box into the 41-pixel row.
        Me.SeqNumPanel31.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel31.Size = New System.Drawing.Size(156, 41)
        Me.SeqNumPanel31.TabIndex = 5
        '
        'txtSeqNumberLimit
        '
        Me.txtSeqNumberLimit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumberLimit.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberLimit.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumberLimit.Name = "txtSeqNumberLimit"
        Me.txtSeqNumberLimit.Size = New System.Drawing.Size(136, 27)
        Me.txtSeqNumberLimit.TabIndex = 0
        '
        'SeqNumLabel83
        '
        Me.SeqNumLabel83.AutoSize = True
        ' AutoSize together with Dock Left means the label's width comes from its caption plus
        ' padding. The x positions of every panel to its right follow from that measured width.
        Me.SeqNumLabel83.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel83.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel83.Location = New System.Drawing.Point(213, 0)
        Me.SeqNumLabel83.Name = "SeqNumLabel83"
        Me.SeqNumLabel83.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.SeqNumLabel83.Size = New System.Drawing.Size(68, 38)
        Me.SeqNumLabel83.TabIndex = 4
        Me.SeqNumLabel83.Text = "上限値"
        '
        'SeqNumPanel47
        '
        Me.SeqNumPanel47.Controls.Add(Me.txtSeqNumberInit)
        Me.SeqNumPanel47.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumPanel47.Location = New System.Drawing.Point(68, 0)
        Me.SeqNumPanel47.Name = "SeqNumPanel47"
        Me.SeqNumPanel47.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel47.Size = New System.Drawing.Size(145, 41)
        Me.SeqNumPanel47.TabIndex = 1
        '
        'txtSeqNumberInit
        '
        Me.txtSeqNumberInit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumberInit.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberInit.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumberInit.Name = "txtSeqNumberInit"
        Me.txtSeqNumberInit.Size = New System.Drawing.Size(125, 27)
        Me.txtSeqNumberInit.TabIndex = 0
        '
        'SeqNumLabel84
        '
        Me.SeqNumLabel84.AutoSize = True
        Me.SeqNumLabel84.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel84.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel84.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel84.Name = "SeqNumLabel84"
        Me.SeqNumLabel84.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.SeqNumLabel84.Size = New System.Drawing.Size(68, 38)
        Me.SeqNumLabel84.TabIndex = 3
        Me.SeqNumLabel84.Text = "初期値"
        '
        'SeqNumPanel6
        '
        Me.SeqNumPanel6.Controls.Add(Me.SeqNumPanel52)
        Me.SeqNumPanel6.Controls.Add(Me.SeqNumLabel60)
        Me.SeqNumPanel6.Controls.Add(Me.SeqNumPanel8)
        Me.SeqNumPanel6.Controls.Add(Me.SeqNumLabel47)
        Me.SeqNumPanel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel6.Location = New System.Drawing.Point(3, 3)
        Me.SeqNumPanel6.Name = "SeqNumPanel6"
        Me.SeqNumPanel6.Size = New System.Drawing.Size(634, 41)
        Me.SeqNumPanel6.TabIndex = 2
        '
        'SeqNumPanel52
        '
        Me.SeqNumPanel52.Controls.Add(Me.txtSeqNumberStep)
        Me.SeqNumPanel52.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumPanel52.Location = New System.Drawing.Point(243, 0)
        Me.SeqNumPanel52.Name = "SeqNumPanel52"
        Me.SeqNumPanel52.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel52.Size = New System.Drawing.Size(150, 41)
        Me.SeqNumPanel52.TabIndex = 18
        '
        'txtSeqNumberStep
        '
        Me.txtSeqNumberStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumberStep.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberStep.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumberStep.Name = "txtSeqNumberStep"
        Me.txtSeqNumberStep.Size = New System.Drawing.Size(130, 27)
        Me.txtSeqNumberStep.TabIndex = 0
        '
        'SeqNumLabel60
        '
        Me.SeqNumLabel60.AutoSize = True
        Me.SeqNumLabel60.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel60.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel60.Location = New System.Drawing.Point(188, 0)
        Me.SeqNumLabel60.Name = "SeqNumLabel60"
        Me.SeqNumLabel60.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.SeqNumLabel60.Size = New System.Drawing.Size(55, 38)
        Me.SeqNumLabel60.TabIndex = 17
        Me.SeqNumLabel60.Text = "増分"
        '
        'SeqNumPanel8
        '
        Me.SeqNumPanel8.Controls.Add(Me.txtSeqNumber)
        Me.SeqNumPanel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumPanel8.Location = New System.Drawing.Point(55, 0)
        Me.SeqNumPanel8.Name = "SeqNumPanel8"
        Me.SeqNumPanel8.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel8.Size = New System.Drawing.Size(133, 41)
        Me.SeqNumPanel8.TabIndex = 1
        '
        'txtSeqNumber
        '
        Me.txtSeqNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumber.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumber.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumber.Name = "txtSeqNumber"
        Me.txtSeqNumber.Size = New System.Drawing.Size(113, 27)
        Me.txtSeqNumber.TabIndex = 0
        '
        'SeqNumLabel47
        '
        Me.SeqNumLabel47.AutoSize = True
        Me.SeqNumLabel47.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel47.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel47.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel47.Name = "SeqNumLabel47"
        Me.SeqNumLabel47.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.SeqNumLabel47.Size = New System.Drawing.Size(55, 38)
        Me.SeqNumLabel47.TabIndex = 3
        Me.SeqNumLabel47.Text = "番号"
        '
        'TabSeqNumberReset
        '
        Me.TabSeqNumberReset.Controls.Add(Me.splitSeqNumber)
        Me.TabSeqNumberReset.Location = New System.Drawing.Point(4, 29)
        Me.TabSeqNumberReset.Name = "TabSeqNumberReset"
        Me.TabSeqNumberReset.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSeqNumberReset.Size = New System.Drawing.Size(640, 406)
        Me.TabSeqNumberReset.TabIndex = 1
        Me.TabSeqNumberReset.Text = "リセット"
        Me.TabSeqNumberReset.UseVisualStyleBackColor = True
        '
        'splitSeqNumber
        '
        Me.splitSeqNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitSeqNumber.Location = New System.Drawing.Point(3, 3)
        Me.splitSeqNumber.Name = "splitSeqNumber"
        ' With horizontal orientation the panes are stacked top and bottom. SplitterDistance then
        ' measures the height of Panel1, the list pane, not its width.
        Me.splitSeqNumber.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitSeqNumber.Panel1
        '
        Me.splitSeqNumber.Panel1.Controls.Add(Me.livSeqNumberReset)
        Me.splitSeqNumber.Panel1.Controls.Add(Me.SeqNumLabel28)
        ' Panel1MinSize keeps the condition list pane at least 100 pixels tall. Dragging the
        ' splitter cannot collapse the list below that height.
        Me.splitSeqNumber.Panel1MinSize = 100
        '
        'splitSeqNumber.Panel2
        '
        Me.splitSeqNumber.Panel2.Controls.Add(Me.SeqNumPanel4)
        Me.splitSeqNumber.Panel2.Controls.Add(Me.SeqNumPanel51)
        Me.splitSeqNumber.Panel2.Controls.Add(Me.SeqNumPanel17)
        ' The lower pane can shrink no further than 150 pixels. Checked against the values below:
        ' 400 total - 133 splitter distance - 4 splitter width = 263, which is at least 150, and
        ' 133 is at least 100. Both limits hold once initialization ends.
        Me.splitSeqNumber.Panel2MinSize = 150
        Me.splitSeqNumber.Size = New System.Drawing.Size(634, 400)
        ' At a distance of 133, Panel1 is 133 high. The label above the list takes 33 of those
        ' pixels, which leaves the 100-pixel list height set on livSeqNumberReset.
        Me.splitSeqNumber.SplitterDistance = 133
        Me.splitSeqNumber.TabIndex = 0
        '
        'livSeqNumberReset
        '
        Me.livSeqNumberReset.Dock = System.Windows.Forms.DockStyle.Fill
        ' FullRowSelect highlights whole rows. HideSelection False keeps the selected condition
        ' highlighted while focus moves to the edit fields or the buttons in the lower pane.
        Me.livSeqNumberReset.FullRowSelect = True
        Me.livSeqNumberReset.HideSelection = False
        Me.livSeqNumberReset.Location = New System.Drawing.Point(0, 33)
        Me.livSeqNumberReset.Name = "livSeqNumberReset"
        Me.livSeqNumberReset.Size = New System.Drawing.Size(634, 100)
        Me.livSeqNumberReset.TabIndex = 10
        Me.livSeqNumberReset.UseCompatibleStateImageBehavior = False
        ' Details view shows rows under column headers. No columns or items are created in this
        ' method, so until something else adds them the list shows nothing.
        Me.livSeqNumberReset.View = System.Windows.Forms.View.Details
        '
        'SeqNumLabel28
        '
        Me.SeqNumLabel28.AutoSize = True
        Me.SeqNumLabel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumLabel28.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel28.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel28.Name = "SeqNumLabel28"
        Me.SeqNumLabel28.Padding = New System.Windows.Forms.Padding(0, 8, 0, 5)
        Me.SeqNumLabel28.Size = New System.Drawing.Size(74, 33)
        Me.SeqNumLabel28.TabIndex = 9
        Me.SeqNumLabel28.Text = "条件リスト"
        '
        'SeqNumPanel4
        '
        Me.SeqNumPanel4.Controls.Add(Me.SeqNumPanel5)
        Me.SeqNumPanel4.Controls.Add(Me.SeqNumLabel90)
        Me.SeqNumPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel4.Location = New System.Drawing.Point(0, 108)
        Me.SeqNumPanel4.Name = "SeqNumPanel4"
        Me.SeqNumPanel4.Size = New System.Drawing.Size(634, 35)
        Me.SeqNumPanel4.TabIndex = 12
        '
        'SeqNumPanel5
        '
        Me.SeqNumPanel5.Controls.Add(Me.txtSeqNumberLastResetDay)
        Me.SeqNumPanel5.Dock = System.Windows.Forms.DockStyle.Top
        ' SeqNumLabel90 is added after this panel, so it docks Left first with its measured width
        ' of 213. This panel, docked Top, then starts at x = 213 and is 634 - 213 = 421 wide.
        Me.SeqNumPanel5.Location = New System.Drawing.Point(213, 0)
        Me.SeqNumPanel5.Name = "SeqNumPanel5"
        Me.SeqNumPanel5.Padding = New System.Windows.Forms.Padding(5)
        Me.SeqNumPanel5.Size = New System.Drawing.Size(421, 39)
        Me.SeqNumPanel5.TabIndex = 8
        '
        'txtSeqNumberLastResetDay
        '
        Me.txtSeqNumberLastResetDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumberLastResetDay.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberLastResetDay.Location = New System.Drawing.Point(5, 5)
        Me.txtSeqNumberLastResetDay.Name = "txtSeqNumberLastResetDay"
        Me.txtSeqNumberLastResetDay.Size = New System.Drawing.Size(411, 27)
        Me.txtSeqNumberLastResetDay.TabIndex = 1
        '
        'SeqNumLabel90
        '
        Me.SeqNumLabel90.AutoSize = True
        Me.SeqNumLabel90.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel90.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel90.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel90.Name = "SeqNumLabel90"
        Me.SeqNumLabel90.Padding = New System.Windows.Forms.Padding(10, 9, 10, 5)
        Me.SeqNumLabel90.Size = New System.Drawing.Size(213, 34)
        Me.SeqNumLabel90.TabIndex = 9
        ' The caption gives the expected date format, yyyy/mm/dd. The text box itself has no mask
        ' or format set here, so any text can be typed into it.
        Me.SeqNumLabel90.Text = "最終リセット日(yyyy/mm/dd)"
        '
        'SeqNumPanel51
        '
        Me.SeqNumPanel51.Controls.Add(Me.btnSeqNumberAdd)
        Me.SeqNumPanel51.Controls.Add(Me.btnSeqNumberDelete)
        Me.SeqNumPanel51.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SeqNumPanel51.Location = New System.Drawing.Point(0, 225)
        Me.SeqNumPanel51.Name = "SeqNumPanel51"
        ' Bottom padding of 12 keeps a margin under the buttons. The 10-pixel left padding has no
        ' effect on them because they are anchored rather than docked.
        Me.SeqNumPanel51.Padding = New System.Windows.Forms.Padding(10, 0, 0, 12)
        Me.SeqNumPanel51.Size = New System.Drawing.Size(634, 38)
        Me.SeqNumPanel51.TabIndex = 13
        '
        'btnSeqNumberAdd
        '
        Me.btnSeqNumberAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSeqNumberAdd.Location = New System.Drawing.Point(512, 6)
        Me.btnSeqNumberAdd.Name = "btnSeqNumberAdd"
        Me.btnSeqNumberAdd.Size = New System.Drawing.Size(57, 29)
        Me.btnSeqNumberAdd.TabIndex = 13
        Me.btnSeqNumberAdd.Text = "追加"
        Me.btnSeqNumberAdd.UseVisualStyleBackColor = True
        '
        'btnSeqNumberDelete
        '
        Me.btnSeqNumberDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSeqNumberDelete.Location = New System.Drawing.Point(574, 6)
        Me.btnSeqNumberDelete.Name = "btnSeqNumberDelete"
        Me.btnSeqNumberDelete.Size = New System.Drawing.Size(57, 29)
        Me.btnSeqNumberDelete.TabIndex = 14
        Me.btnSeqNumberDelete.Text = "削除"
        Me.btnSeqNumberDelete.UseVisualStyleBackColor = True
        '
        'SeqNumPanel17
        '
        Me.SeqNumPanel17.Controls.Add(Me.SeqNumPanel57)
        Me.SeqNumPanel17.Controls.Add(Me.SeqNumPanel7)
        Me.SeqNumPanel17.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel17.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumPanel17.Name = "SeqNumPanel17"
        Me.SeqNumPanel17.Size = New System.Drawing.Size(634, 108)
        Me.SeqNumPanel17.TabIndex = 11
        '
        'SeqNumPanel57
        '
        Me.SeqNumPanel57.Controls.Add(Me.PanelSeqNumberResetYear)
        Me.SeqNumPanel57.Controls.Add(Me.PanelSeqNumberResetMonth)
        Me.SeqNumPanel57.Controls.Add(Me.PanelSeqNumberResetDesignation)
        Me.SeqNumPanel57.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SeqNumPanel57.Location = New System.Drawing.Point(77, 0)
        Me.SeqNumPanel57.Name = "SeqNumPanel57"
        Me.SeqNumPanel57.Size = New System.Drawing.Size(557, 108)
        Me.SeqNumPanel57.TabIndex = 2
        '
        'PanelSeqNumberResetYear
        '
        Me.PanelSeqNumberResetYear.Controls.Add(Me.SeqNumPanel54)
        Me.PanelSeqNumberResetYear.Controls.Add(Me.SeqNumLabel87)
        Me.PanelSeqNumberResetYear.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSeqNumberResetYear.Location = New System.Drawing.Point(0, 96)
        Me.PanelSeqNumberResetYear.Name = "PanelSeqNumberResetYear"
        Me.PanelSeqNumberResetYear.Size = New System.Drawing.Size(557, 49)
        Me.PanelSeqNumberResetYear.TabIndex = 7
        '
        'SeqNumPanel54
        '
        Me.SeqNumPanel54.Controls.Add(Me.cboSeqNumberResetYearInMonth)
        Me.SeqNumPanel54.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel54.Location = New System.Drawing.Point(68, 0)
        Me.SeqNumPanel54.Name = "SeqNumPanel54"
        Me.SeqNumPanel54.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel54.Size = New System.Drawing.Size(489, 45)
        Me.SeqNumPanel54.TabIndex = 6
        '
        'cboSeqNumberResetYearInMonth
        '
        Me.cboSeqNumberResetYearInMonth.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList lets the user pick only from the combo's items, with no free typing. Since
        ' no items are added here, the list stays empty until they are added elsewhere.
        Me.cboSeqNumberResetYearInMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSeqNumberResetYearInMonth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboSeqNumberResetYearInMonth.FormattingEnabled = True
        Me.cboSeqNumberResetYearInMonth.Location = New System.Drawing.Point(10, 10)
        Me.cboSeqNumberResetYearInMonth.Name = "cboSeqNumberResetYearInMonth"
        Me.cboSeqNumberResetYearInMonth.Size = New System.Drawing.Size(469, 28)
        Me.cboSeqNumberResetYearInMonth.TabIndex = 0
        '
        'SeqNumLabel87
        '
        Me.SeqNumLabel87.AutoSize = True
        Me.SeqNumLabel87.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel87.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel87.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel87.Name = "SeqNumLabel87"
        Me.SeqNumLabel87.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.SeqNumLabel87.Size = New System.Drawing.Size(68, 39)
        Me.SeqNumLabel87.TabIndex = 5
        ' The label reads "実行月", the month in which the yearly reset runs, and pairs with the
        ' combo box beside it.
        Me.SeqNumLabel87.Text = "実行月"
        '
        'PanelSeqNumberResetMonth
        '
        Me.PanelSeqNumberResetMonth.Controls.Add(Me.SeqNumPanel55)
        Me.PanelSeqNumberResetMonth.Controls.Add(Me.SeqNumLabel88)
        Me.PanelSeqNumberResetMonth.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSeqNumberResetMonth.Location = New System.Drawing.Point(0, 47)
        Me.PanelSeqNumberResetMonth.Name = "PanelSeqNumberResetMonth"
        Me.PanelSeqNumberResetMonth.Size = New System.Drawing.Size(557, 49)
        Me.PanelSeqNumberResetMonth.TabIndex = 8
        '
        'SeqNumPanel55
        '
        Me.SeqNumPanel55.Controls.Add(Me.txtSeqNumberResetMonthInDay)
        Me.SeqNumPanel55.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumPanel55.Location = New System.Drawing.Point(68, 0)
        Me.SeqNumPanel55.Name = "SeqNumPanel55"
        Me.SeqNumPanel55.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel55.Size = New System.Drawing.Size(489, 45)
        Me.SeqNumPanel55.TabIndex = 6
        '
        'txtSeqNumberResetMonthInDay
        '
        Me.txtSeqNumberResetMonthInDay.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtSeqNumberResetMonthInDay.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberResetMonthInDay.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumberResetMonthInDay.Name = "txtSeqNumberResetMonthInDay"
        Me.txtSeqNumberResetMonthInDay.Size = New System.Drawing.Size(128, 27)
        Me.txtSeqNumberResetMonthInDay.TabIndex = 1
        Me.txtSeqNumberResetMonthInDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SeqNumLabel88
        '
        Me.SeqNumLabel88.AutoSize = True
        Me.SeqNumLabel88.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel88.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel88.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel88.Name = "SeqNumLabel88"
        Me.SeqNumLabel88.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.SeqNumLabel88.Size = New System.Drawing.Size(68, 39)
        Me.SeqNumLabel88.TabIndex = 5
        ' The label reads "実行日", the day on which the monthly reset runs. Its 14-pixel top padding
        ' aligns the caption with the text box's text at a 10-pixel offset.
        Me.SeqNumLabel88.Text = "実行日"
        '
        'PanelSeqNumberResetDesignation
        '
        Me.PanelSeqNumberResetDesignation.Controls.Add(Me.SeqNumPanel56)
        Me.PanelSeqNumberResetDesignation.Controls.Add(Me.SeqNumLabel89)
        Me.PanelSeqNumberResetDesignation.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSeqNumberResetDesignation.Location = New System.Drawing.Point(0, 0)
        Me.PanelSeqNumberResetDesignation.Name = "PanelSeqNumberResetDesignation"
        Me.PanelSeqNumberResetDesignation.Size = New System.Drawing.Size(557, 47)
        Me.PanelSeqNumberResetDesignation.TabIndex = 9
        '
        'SeqNumPanel56
        '
        Me.SeqNumPanel56.Controls.Add(Me.txtSeqNumberResetDesignationInDay)
        Me.SeqNumPanel56.Dock = System.Windows.Forms.DockStyle.Top
        ' The label "実行年月日(yyyy/mm/dd)" (run date) docks Left at a measured width of 187. This
        ' panel therefore starts at x = 187 and is 557 - 187 = 370 wide, and after its 10-pixel
        ' side padding the date box inside is 350 wide.
        Me.SeqNumPanel56.Location = New System.Drawing.Point(187, 0)
        Me.SeqNumPanel56.Name = "SeqNumPanel56"
        Me.SeqNumPanel56.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.SeqNumPanel56.Size = New System.Drawing.Size(370, 45)
        Me.SeqNumPanel56.TabIndex = 8
        '
        'txtSeqNumberResetDesignationInDay
        '
        Me.txtSeqNumberResetDesignationInDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSeqNumberResetDesignationInDay.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeqNumberResetDesignationInDay.Location = New System.Drawing.Point(10, 10)
        Me.txtSeqNumberResetDesignationInDay.Name = "txtSeqNumberResetDesignationInDay"
        Me.txtSeqNumberResetDesignationInDay.Size = New System.Drawing.Size(350, 27)
        Me.txtSeqNumberResetDesignationInDay.TabIndex = 1
        '
        'SeqNumLabel89
        '
        Me.SeqNumLabel89.AutoSize = True
        Me.SeqNumLabel89.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumLabel89.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel89.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel89.Name = "SeqNumLabel89"
        Me.SeqNumLabel89.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.SeqNumLabel89.Size = New System.Drawing.Size(187, 39)
        Me.SeqNumLabel89.TabIndex = 9
        ' The caption is split across two source lines but joined at compile time into one string.
        ' The string names the date format expected in the specified-date box.
        Me.SeqNumLabel89.Text = "実行年月日(yyyy/mm/d" &
    "d)"
        '
        'SeqNumPanel7
        '
        Me.SeqNumPanel7.Controls.Add(Me.rdoSeqNumberDesignation)
        Me.SeqNumPanel7.Controls.Add(Me.rdoSeqNumberResetDay)
        Me.SeqNumPanel7.Controls.Add(Me.rdoSeqNumberResetMonth)
        Me.SeqNumPanel7.Controls.Add(Me.rdoSeqNumberResetYear)
        Me.SeqNumPanel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.SeqNumPanel7.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumPanel7.Name = "SeqNumPanel7"
        Me.SeqNumPanel7.Padding = New System.Windows.Forms.Padding(10, 12, 0, 0)
        Me.SeqNumPanel7.Size = New System.Drawing.Size(77, 108)
        Me.SeqNumPanel7.TabIndex = 1
        '
        'rdoSeqNumberDesignation
        '
        Me.rdoSeqNumberDesignation.AutoSize = True
        ' The radio buttons dock Top in reverse order of addition, starting below the panel's
        ' 12-pixel top padding. "年毎" (yearly) is at y = 12, "月毎" (monthly) at 36, "日毎" (daily) at
        ' 60 and "指定日" (specified date) at 84, each 24 high. Their TabIndex values 0 to 3 follow
        ' the same top-to-bottom order.
        Me.rdoSeqNumberDesignation.Dock = System.Windows.Forms.DockStyle.Top
        Me.rdoSeqNumberDesignation.Location = New System.Drawing.Point(10, 84)
        Me.rdoSeqNumberDesignation.Name = "rdoSeqNumberDesignation"
        Me.rdoSeqNumberDesignation.Size = New System.Drawing.Size(67, 24)
        Me.rdoSeqNumberDesignation.TabIndex = 3
        ' TabStop True on each radio button lets keyboard focus reach the group. Once focus is
        ' inside, arrow keys move between the options of the shared parent.
        Me.rdoSeqNumberDesignation.TabStop = True
        Me.rdoSeqNumberDesignation.Text = "指定日"
        Me.rdoSeqNumberDesignation.UseVisualStyleBackColor = True
        '
        'rdoSeqNumberResetDay
        '
        Me.rdoSeqNumberResetDay.AutoSize = True
        Me.rdoSeqNumberResetDay.Dock = System.Windows.Forms.DockStyle.Top
        Me.rdoSeqNumberResetDay.Location = New System.Drawing.Point(10, 60)
        Me.rdoSeqNumberResetDay.Name = "rdoSeqNumberResetDay"
        Me.rdoSeqNumberResetDay.Size = New System.Drawing.Size(67, 24)
        Me.rdoSeqNumberResetDay.TabIndex = 2
        Me.rdoSeqNumberResetDay.TabStop = True
        Me.rdoSeqNumberResetDay.Text = "日毎"
        Me.rdoSeqNumberResetDay.UseVisualStyleBackColor = True
        '
        'rdoSeqNumberResetMonth
        '
        Me.rdoSeqNumberResetMonth.AutoSize = True
        Me.rdoSeqNumberResetMonth.Dock = System.Windows.Forms.DockStyle.Top
        Me.rdoSeqNumberResetMonth.Location = New System.Drawing.Point(10, 36)
        Me.rdoSeqNumberResetMonth.Name = "rdoSeqNumberResetMonth"
        Me.rdoSeqNumberResetMonth.Size = New System.Drawing.Size(67, 24)
        Me.rdoSeqNumberResetMonth.TabIndex = 1
        Me.rdoSeqNumberResetMonth.TabStop = True
        Me.rdoSeqNumberResetMonth.Text = "月毎"
        Me.rdoSeqNumberResetMonth.UseVisualStyleBackColor = True
        '
        'rdoSeqNumberResetYear
        '
        Me.rdoSeqNumberResetYear.AutoSize = True
        Me.rdoSeqNumberResetYear.Dock = System.Windows.Forms.DockStyle.Top
        Me.rdoSeqNumberResetYear.Location = New System.Drawing.Point(10, 12)
        Me.rdoSeqNumberResetYear.Name = "rdoSeqNumberResetYear"
        Me.rdoSeqNumberResetYear.Size = New System.Drawing.Size(67, 24)
        Me.rdoSeqNumberResetYear.TabIndex = 0
        Me.rdoSeqNumberResetYear.TabStop = True
        Me.rdoSeqNumberResetYear.Text = "年毎"
        Me.rdoSeqNumberResetYear.UseVisualStyleBackColor = True
        '
        'SeqNumLabel46
        '
        Me.SeqNumLabel46.BackColor = System.Drawing.Color.Gray
        Me.SeqNumLabel46.Dock = System.Windows.Forms.DockStyle.Top
        Me.SeqNumLabel46.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SeqNumLabel46.Location = New System.Drawing.Point(0, 0)
        Me.SeqNumLabel46.Name = "SeqNumLabel46"
        Me.SeqNumLabel46.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.SeqNumLabel46.Size = New System.Drawing.Size(648, 18)
        Me.SeqNumLabel46.TabIndex = 11
        Me.SeqNumLabel46.Text = "連番"
        Me.SeqNumLabel46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSequentialNumber)
        ' ResumeLayout(False) lifts each suspension without running the queued layout.
        ' PerformLayout is then called only on containers that hold auto-sizing children or text
        ' boxes, so their measured sizes and docked positions are worked out once, now that every
        ' property is final.
        Me.PanelSequentialNumber.ResumeLayout(False)
        Me.SeqNumPanel53.ResumeLayout(False)
        Me.tabSeqNumber.ResumeLayout(False)
        Me.TabSeqNumberBasic.ResumeLayout(False)
        Me.SeqNumPanel100.ResumeLayout(False)
        Me.SeqNumGroupBox3.ResumeLayout(False)
        Me.SeqNumGroupBox3.PerformLayout()
        Me.SeqNumPanel14.ResumeLayout(False)
        Me.SeqNumPanel15.ResumeLayout(False)
        Me.SeqNumPanel15.PerformLayout()
        Me.SeqNumPanel16.ResumeLayout(False)
        Me.SeqNumGroupBox4.ResumeLayout(False)
        Me.SeqNumGroupBox4.PerformLayout()
        Me.SeqNumPanel48.ResumeLayout(False)
        Me.SeqNumPanel50.ResumeLayout(False)
        Me.SeqNumPanel50.PerformLayout()
        Me.SeqNumPanel18.ResumeLayout(False)
        Me.SeqNumPanel18.PerformLayout()
        Me.SeqNumPanel31.ResumeLayout(False)
        Me.SeqNumPanel31.PerformLayout()
        Me.SeqNumPanel47.ResumeLayout(False)
        Me.SeqNumPanel47.PerformLayout()
        Me.SeqNumPanel6.ResumeLayout(False)
        Me.SeqNumPanel6.PerformLayout()
        Me.SeqNumPanel52.ResumeLayout(False)
        Me.SeqNumPanel52.PerformLayout()
        Me.SeqNumPanel8.ResumeLayout(False)
        Me.SeqNumPanel8.PerformLayout()
        Me.TabSeqNumberReset.ResumeLayout(False)
        Me.splitSeqNumber.Panel1.ResumeLayout(False)
        Me.splitSeqNumber.Panel1.PerformLayout()
        Me.splitSeqNumber.Panel2.ResumeLayout(False)
        ' EndInit comes before the split container's ResumeLayout. This way the min-size and
        ' distance checks deferred by BeginInit run against the final 634 x 400 size, and the pane
        ' layout that follows uses a validated splitter distance.
        CType(Me.splitSeqNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitSeqNumber.ResumeLayout(False)
        Me.SeqNumPanel4.ResumeLayout(False)
        Me.SeqNumPanel4.PerformLayout()
        Me.SeqNumPanel5.ResumeLayout(False)
        Me.SeqNumPanel5.PerformLayout()
        Me.SeqNumPanel51.ResumeLayout(False)
        Me.SeqNumPanel17.ResumeLayout(False)
        Me.SeqNumPanel57.ResumeLayout(False)
        Me.PanelSeqNumberResetYear.ResumeLayout(False)
        Me.PanelSeqNumberResetYear.PerformLayout()
        Me.SeqNumPanel54.ResumeLayout(False)
        Me.PanelSeqNumberResetMonth.ResumeLayout(False)
        Me.PanelSeqNumberResetMonth.PerformLayout()
        Me.SeqNumPanel55.ResumeLayout(False)
        Me.SeqNumPanel55.PerformLayout()
        Me.PanelSeqNumberResetDesignation.ResumeLayout(False)
        Me.PanelSeqNumberResetDesignation.PerformLayout()
        Me.SeqNumPanel56.ResumeLayout(False)
        Me.SeqNumPanel56.PerformLayout()
        Me.SeqNumPanel7.ResumeLayout(False)
        Me.SeqNumPanel7.PerformLayout()
        ' Resuming the form last means the form lays itself out only after every nested container
        ' has finished, so the new page is not measured with half-built children.
        Me.ResumeLayout(False)

        ' The tooltip on the shared-file-path box tells the user that only GET_GLOBAL_DATA and
        ' GET_G may be used there. ToolTip1 must already exist on the form, because this method
        ' does not create it.
        Me.ToolTip1.SetToolTip(Me.txtSeqNumberShareFilePath, "GET_GLOBAL_DATA,GET_Gのみ使用可")
    End Sub

End Class
