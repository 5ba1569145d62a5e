' Builds, in code, the QR reading settings panel on FormConfig. It has a gray heading, four
' label-and-input rows, and a tab control with two pages: a basic page with region, search and
' split-mark groups, and an advanced page with five text-box rows under a check box. Every control
' is kept in a form field, and this method reads or stores no setting value; it only builds and
' arranges the controls. It creates all controls first, then suspends layout on each container,
' sets properties while wiring children into parents, and attaches the finished tree to the
' splitter's second pane before resuming layout. Placement rests mostly on docking, so the order
' of Controls.Add calls, not the stored Location values, decides where each docked row ends up.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the QR reading panel and hangs it on SplitContainer1.Panel2. PanelDecodeQr2 and
    ''' SplitContainer1 are not created here, so both must exist before this runs; otherwise the
    ''' first SuspendLayout on PanelDecodeQr2 throws a NullReferenceException. Each call creates a
    ''' fresh set of child controls and points the fields at the new ones.
    ''' </summary>
    Private Sub CreatePanelDecodeQr2()
        ' Every field gets its new control before any property is touched, so the property
        ' sections below can add a child to its parent before that child's own section appears.
        ' The order of these New calls has no effect on layout or focus order; only the
        ' Controls.Add order and the TabIndex values decide those. The references stay in the
        ' form's fields after the method returns, so the controls remain reachable through them.
        Me.TabDecodeQr2 = New System.Windows.Forms.TabControl()
        Me.TabDecodeQr2Basic = New System.Windows.Forms.TabPage()
        Me.DecodeQr2PanelMode = New System.Windows.Forms.Panel()
        Me.cboDecodeQr2Mode = New System.Windows.Forms.ComboBox()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.DecodeQr2Panel14 = New System.Windows.Forms.Panel()
        Me.DecodeQr2GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.DecodeQr2Panel15 = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2SplitData = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Label14 = New System.Windows.Forms.Label()
        Me.chkDecodeQr2SplitMark = New System.Windows.Forms.CheckBox()
        Me.DecodeQr2Panel1 = New System.Windows.Forms.Panel()
        Me.DecodeQr2Panel12 = New System.Windows.Forms.Panel()
        Me.DecodeQr2GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DecodeQr2Panel13 = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2SearchString = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Label11 = New System.Windows.Forms.Label()
        Me.chkDecodeQr2SearchString = New System.Windows.Forms.CheckBox()
        Me.DecodeQr2Panel7 = New System.Windows.Forms.Panel()
        Me.DecodeQr2GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DecodeQr2Panel8 = New System.Windows.Forms.Panel()
        Me.DecodeQr2Panel10 = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2RangeEndY = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Label9 = New System.Windows.Forms.Label()
        Me.DecodeQr2Label8 = New System.Windows.Forms.Label()
        Me.txtDecodeQr2RangeStartY = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Panel9 = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2RangeEndX = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Label7 = New System.Windows.Forms.Label()
        Me.txtDecodeQr2RangeStartX = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Label6 = New System.Windows.Forms.Label()
        Me.chkDecodeQr2Range = New System.Windows.Forms.CheckBox()
        ' The advanced page's controls start here: one group box and five row panels, each row
        ' with a text box and a caption label. Only two rows have unit labels, the first and the
        ' fourth in visual order.
        Me.TabDecodeQr2Advanced = New System.Windows.Forms.TabPage()
        Me.DecodeQr2AdvancedGroupBox = New System.Windows.Forms.GroupBox()
        Me.DecodeQr2PanelTimeBudgetMs = New System.Windows.Forms.Panel()
        Me.lblTimeBudgetMsUnit = New System.Windows.Forms.Label()
        Me.txtDecodeQr2TimeBudgetMs = New System.Windows.Forms.TextBox()
        Me.lblTimeBudgetMs = New System.Windows.Forms.Label()
        Me.DecodeQr2PanelBrightnessBorder = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2BrightnessBorder = New System.Windows.Forms.TextBox()
        Me.lblBrightnessBorder = New System.Windows.Forms.Label()
        Me.DecodeQr2PanelMinimumModuleSize = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2MinimumModuleSize = New System.Windows.Forms.TextBox()
        Me.lblMinimumModuleSize = New System.Windows.Forms.Label()
        Me.DecodeQr2PanelMinFinderModuleSize = New System.Windows.Forms.Panel()
        Me.lblMinFinderModuleSizeUnit = New System.Windows.Forms.Label()
        Me.txtDecodeQr2MinFinderModuleSize = New System.Windows.Forms.TextBox()
        Me.lblMinFinderModuleSize = New System.Windows.Forms.Label()
        Me.DecodeQr2PanelMaxSymbols = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2MaxSymbols = New System.Windows.Forms.TextBox()
        Me.lblMaxSymbols = New System.Windows.Forms.Label()
        ' Panel16 and its two controls form the character set row in the top area, not part of the
        ' advanced page. The check box created next is the advanced group's caption, and the page
        ' row, source row and header follow it.
        Me.DecodeQr2Panel16 = New System.Windows.Forms.Panel()
        Me.cboDecodeQr2CharSet = New System.Windows.Forms.ComboBox()
        Me.DecodeQr2Label15 = New System.Windows.Forms.Label()
        Me.chkDecodeQr2AdvancedSettings = New System.Windows.Forms.CheckBox()
        Me.DecodeQr2Panel3 = New System.Windows.Forms.Panel()
        Me.txtDecodeQr2Page = New System.Windows.Forms.TextBox()
        Me.DecodeQr2Label3 = New System.Windows.Forms.Label()
        Me.DecodeQr2Panel2 = New System.Windows.Forms.Panel()
        Me.DecodeQr2Panel11 = New System.Windows.Forms.Panel()
        Me.cboDecodeQr2OpenReference = New System.Windows.Forms.ComboBox()
        Me.DecodeQr2Label2 = New System.Windows.Forms.Label()
        Me.DecodeQr2Label1 = New System.Windows.Forms.Label()
        ' Layout is suspended before any property is set, so that each Dock, Size and Controls.Add
        ' does not trigger its own layout pass. The order of these calls does not matter; the
        ' pairing with the resumes below does.
        Me.PanelDecodeQr2.SuspendLayout()
        Me.TabDecodeQr2.SuspendLayout()
        Me.TabDecodeQr2Basic.SuspendLayout()
        Me.DecodeQr2PanelMode.SuspendLayout()
        Me.DecodeQr2Panel14.SuspendLayout()
        Me.DecodeQr2GroupBox12.SuspendLayout()
        Me.DecodeQr2Panel15.SuspendLayout()
        Me.DecodeQr2Panel1.SuspendLayout()
        Me.DecodeQr2Panel12.SuspendLayout()
        Me.DecodeQr2GroupBox2.SuspendLayout()
        Me.DecodeQr2Panel13.SuspendLayout()
        Me.DecodeQr2Panel7.SuspendLayout()
        Me.DecodeQr2GroupBox1.SuspendLayout()
        Me.DecodeQr2Panel8.SuspendLayout()
        Me.DecodeQr2Panel10.SuspendLayout()
        Me.DecodeQr2Panel9.SuspendLayout()
        Me.TabDecodeQr2Advanced.SuspendLayout()
        Me.DecodeQr2AdvancedGroupBox.SuspendLayout()
        Me.DecodeQr2PanelTimeBudgetMs.SuspendLayout()
        Me.DecodeQr2PanelBrightnessBorder.SuspendLayout()
        Me.DecodeQr2PanelMinimumModuleSize.SuspendLayout()
        Me.DecodeQr2PanelMinFinderModuleSize.SuspendLayout()
        Me.DecodeQr2PanelMaxSymbols.SuspendLayout()
        Me.DecodeQr2Panel16.SuspendLayout()
        Me.DecodeQr2Panel3.SuspendLayout()
        Me.DecodeQr2Panel2.SuspendLayout()
        Me.DecodeQr2Panel11.SuspendLayout()
        ' The form is suspended as well, although this method adds nothing directly to it.
        ' SplitContainer1 and its Panel2, which receive the finished tree, are not suspended here.
        Me.SuspendLayout()
        '
        'PanelDecodeQr2
        '
        Me.PanelDecodeQr2.Controls.Add(Me.TabDecodeQr2)
        Me.PanelDecodeQr2.Controls.Add(Me.DecodeQr2Panel16)
        Me.PanelDecodeQr2.Controls.Add(Me.DecodeQr2PanelMode)
        Me.PanelDecodeQr2.Controls.Add(Me.DecodeQr2Panel3)
        Me.PanelDecodeQr2.Controls.Add(Me.DecodeQr2Panel2)
        Me.PanelDecodeQr2.Controls.Add(Me.DecodeQr2Label1)
        ' The panel gets a fixed position and size, with no Dock set in this method, so it does
        ' not take its size from the splitter pane. Every row width below derives from this 564.
        ' The 473 height is split between the 188 px of top rows and the tab control.
        Me.PanelDecodeQr2.Location = New System.Drawing.Point(34, 32)
        ' Margin does not affect docking or fixed Location placement, which are the only layouts
        ' these containers use, so the Margin values throughout move nothing. Padding, by
        ' contrast, shrinks the area that docked children share.
        Me.PanelDecodeQr2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelDecodeQr2.Name = "PanelDecodeQr2"
        Me.PanelDecodeQr2.Size = New System.Drawing.Size(564, 473)
        Me.PanelDecodeQr2.TabIndex = 35
        '
        'TabDecodeQr2
        '
        Me.TabDecodeQr2.Controls.Add(Me.TabDecodeQr2Basic)
        Me.TabDecodeQr2.Controls.Add(Me.TabDecodeQr2Advanced)
        ' Fill takes whatever height the Top rows leave, so the tab control alone absorbs any
        ' change in the panel's height or in a row's height. Because it is docked last, it never
        ' overlaps those rows.
        Me.TabDecodeQr2.Dock = System.Windows.Forms.DockStyle.Fill
        ' This Location is only the stored result of docking. The header is 18, the source row 41,
        ' and page, mode and character set are 43 each: 18 + 41 + 43 + 43 + 43 = 188. The tab
        ' control starts at y 188 and fills 473 - 188 = 285. Changing any row height moves it on
        ' the next layout pass.
        Me.TabDecodeQr2.Location = New System.Drawing.Point(0, 188)
        Me.TabDecodeQr2.Name = "TabDecodeQr2"
        ' The basic tab is shown first; the advanced tab appears only when the user switches to
        ' it.
        Me.TabDecodeQr2.SelectedIndex = 0
        Me.TabDecodeQr2.Size = New System.Drawing.Size(564, 285)
        Me.TabDecodeQr2.TabIndex = 4
        '
        'TabDecodeQr2Basic
        '
        Me.TabDecodeQr2Basic.Controls.Add(Me.DecodeQr2Panel1)
        ' TabControl positions its pages itself. It gives each page 564 - 2 * 4 = 556 in width and
        ' 285 - 29 - 4 = 252 in height, so these Location and Size values are replaced at layout
        ' time.
        Me.TabDecodeQr2Basic.Location = New System.Drawing.Point(4, 29)
        Me.TabDecodeQr2Basic.Name = "TabDecodeQr2Basic"
        ' The page's 3 px padding places Panel1 at 3,3 and makes it 556 - 3 - 3 = 550 wide. The
        ' advanced page uses the same padding for its group box, which gets the same 550 width.
        Me.TabDecodeQr2Basic.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDecodeQr2Basic.Size = New System.Drawing.Size(556, 252)
        Me.TabDecodeQr2Basic.TabIndex = 0
        Me.TabDecodeQr2Basic.Text = "基本設定"
        ' UseVisualStyleBackColor draws the themed tab page background. The transparent check
        ' boxes on this page pick that background up rather than a flat control color.
        Me.TabDecodeQr2Basic.UseVisualStyleBackColor = True
        '
        'DecodeQr2PanelMode
        '
        Me.DecodeQr2PanelMode.Controls.Add(Me.cboDecodeQr2Mode)
        Me.DecodeQr2PanelMode.Controls.Add(Me.lblMode)
        Me.DecodeQr2PanelMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2PanelMode.Location = New System.Drawing.Point(0, 102)
        Me.DecodeQr2PanelMode.Name = "DecodeQr2PanelMode"
        Me.DecodeQr2PanelMode.Padding = New System.Windows.Forms.Padding(0, 8, 13, 0)
        Me.DecodeQr2PanelMode.Size = New System.Drawing.Size(564, 43)
        ' Top-level TabIndex runs 0 for source, 1 for page, 2 for mode, 3 for character set and 4
        ' for the tabs. Keyboard order therefore follows the visual top-to-bottom order. Keep both
        ' in step when reordering rows.
        Me.DecodeQr2PanelMode.TabIndex = 2
        '
        'cboDecodeQr2Mode
        '
        Me.cboDecodeQr2Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecodeQr2Mode.FormattingEnabled = True
        Me.cboDecodeQr2Mode.Location = New System.Drawing.Point(115, 8)
        Me.cboDecodeQr2Mode.Name = "cboDecodeQr2Mode"
        Me.cboDecodeQr2Mode.Size = New System.Drawing.Size(150, 28)
        Me.cboDecodeQr2Mode.TabIndex = 1
        '
        'lblMode
        '
        Me.lblMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMode.Location = New System.Drawing.Point(0, 8)
        Me.lblMode.Name = "lblMode"
        ' The 6 px top padding lowers the caption inside the 35 px label, and the 13 px right
        ' padding keeps it clear of the input. The same 0,6,13,8 padding recurs on the row labels,
        ' so captions share one vertical offset across rows.
        Me.lblMode.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.lblMode.Size = New System.Drawing.Size(115, 35)
        ' Labels cannot take focus, so their TabIndex values here and elsewhere never change which
        ' control the Tab key lands on.
        Me.lblMode.TabIndex = 0
        Me.lblMode.Text = "モード"
        '
        'DecodeQr2Panel14
        '
        Me.DecodeQr2Panel14.AutoSize = True
        Me.DecodeQr2Panel14.Controls.Add(Me.DecodeQr2GroupBox12)
        Me.DecodeQr2Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel14.Location = New System.Drawing.Point(0, 226)
        Me.DecodeQr2Panel14.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel14.Name = "DecodeQr2Panel14"
        Me.DecodeQr2Panel14.Padding = New System.Windows.Forms.Padding(0, 0, 13, 8)
        Me.DecodeQr2Panel14.Size = New System.Drawing.Size(564, 72)
        Me.DecodeQr2Panel14.TabIndex = 12
        '
        'DecodeQr2GroupBox12
        '
        Me.DecodeQr2GroupBox12.Controls.Add(Me.DecodeQr2Panel15)
        Me.DecodeQr2GroupBox12.Controls.Add(Me.chkDecodeQr2SplitMark)
        ' The group box is docked Top but not AutoSize, so its 64 px height is fixed. A second
        ' input row inside it would be clipped unless this height and the Size below are raised
        ' together.
        Me.DecodeQr2GroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2GroupBox12.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2GroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2GroupBox12.Name = "DecodeQr2GroupBox12"
        Me.DecodeQr2GroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        ' The group box is 564 - 13 = 551 wide. The row's right padding of 13 keeps it off the
        ' panel's right edge, as with the other rows.
        Me.DecodeQr2GroupBox12.Size = New System.Drawing.Size(551, 64)
        Me.DecodeQr2GroupBox12.TabIndex = 12
        Me.DecodeQr2GroupBox12.TabStop = False
        '
        'DecodeQr2Panel15
        '
        Me.DecodeQr2Panel15.Controls.Add(Me.txtDecodeQr2SplitData)
        Me.DecodeQr2Panel15.Controls.Add(Me.DecodeQr2Label14)
        Me.DecodeQr2Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel15.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQr2Panel15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel15.Name = "DecodeQr2Panel15"
        Me.DecodeQr2Panel15.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.DecodeQr2Panel15.Size = New System.Drawing.Size(543, 33)
        Me.DecodeQr2Panel15.TabIndex = 6
        '
        'txtDecodeQr2SplitData
        '
        Me.txtDecodeQr2SplitData.Dock = System.Windows.Forms.DockStyle.Top
        ' GdiCharSet 128 is the Windows Shift-JIS charset, which pairs the Meiryo font with
        ' Japanese text. Every basic-tab field repeats this font explicitly.
        Me.txtDecodeQr2SplitData.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2SplitData.Location = New System.Drawing.Point(88, 0)
        Me.txtDecodeQr2SplitData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2SplitData.Name = "txtDecodeQr2SplitData"
        Me.txtDecodeQr2SplitData.Size = New System.Drawing.Size(449, 27)
        Me.txtDecodeQr2SplitData.TabIndex = 5
        '
        'DecodeQr2Label14
        '
        Me.DecodeQr2Label14.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label14.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label14.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label14.Name = "DecodeQr2Label14"
        Me.DecodeQr2Label14.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQr2Label14.Size = New System.Drawing.Size(88, 33)
        Me.DecodeQr2Label14.TabIndex = 6
        Me.DecodeQr2Label14.Text = "分割データ"
        '
        'chkDecodeQr2SplitMark
        '
        Me.chkDecodeQr2SplitMark.AutoSize = True
        Me.chkDecodeQr2SplitMark.BackColor = System.Drawing.Color.Transparent
        ' Caption check boxes use 9 pt, a quarter point smaller than the 9.75 pt fields. AutoSize
        ' recomputes their stored sizes from the text, this font and the 4 px left padding.
        Me.chkDecodeQr2SplitMark.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The check box is not docked. It sits at 7,0 on the group box's caption line, taking the
        ' place of a caption, since the group box Text is never set. Its transparent back color
        ' lets the group box background show behind it. It is 22 high and the docked input panel
        ' starts at 25, so they do not overlap.
        Me.chkDecodeQr2SplitMark.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQr2SplitMark.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDecodeQr2SplitMark.Name = "chkDecodeQr2SplitMark"
        Me.chkDecodeQr2SplitMark.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQr2SplitMark.Size = New System.Drawing.Size(139, 22)
        Me.chkDecodeQr2SplitMark.TabIndex = 5
        Me.chkDecodeQr2SplitMark.Text = "分割マークをつける"
        ' UseVisualStyleBackColor False lets BackColor, rather than the visual-style background,
        ' paint the check box. The Transparent color set above is therefore the one used, and the
        ' group box shows through.
        Me.chkDecodeQr2SplitMark.UseVisualStyleBackColor = False
        '
        'DecodeQr2Panel1
        '
        Me.DecodeQr2Panel1.Controls.Add(Me.DecodeQr2Panel14)
        Me.DecodeQr2Panel1.Controls.Add(Me.DecodeQr2Panel12)
        Me.DecodeQr2Panel1.Controls.Add(Me.DecodeQr2Panel7)
        ' Panel1 is docked Top with a fixed 214 px height, not filled. On the 252 px page it
        ' leaves 252 - 3 - 214 - 3 = 32 px empty at the bottom, which is the room available for
        ' growing any of the three groups.
        Me.DecodeQr2Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel1.Location = New System.Drawing.Point(3, 3)
        Me.DecodeQr2Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel1.Name = "DecodeQr2Panel1"
        Me.DecodeQr2Panel1.Size = New System.Drawing.Size(550, 214)
        Me.DecodeQr2Panel1.TabIndex = 3
        '
        'DecodeQr2Panel12
        '
        Me.DecodeQr2Panel12.Controls.Add(Me.DecodeQr2GroupBox2)
        ' Unlike Panel7 and Panel14, this panel is not AutoSize, so its 70 px height stays fixed.
        ' The group box 62 plus bottom padding 4 uses 66, leaving 4 px spare below the search
        ' group.
        Me.DecodeQr2Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel12.Location = New System.Drawing.Point(0, 156)
        Me.DecodeQr2Panel12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel12.Name = "DecodeQr2Panel12"
        Me.DecodeQr2Panel12.Padding = New System.Windows.Forms.Padding(0, 0, 13, 4)
        Me.DecodeQr2Panel12.Size = New System.Drawing.Size(564, 70)
        Me.DecodeQr2Panel12.TabIndex = 4
        '
        'DecodeQr2GroupBox2
        '
        Me.DecodeQr2GroupBox2.Controls.Add(Me.DecodeQr2Panel13)
        Me.DecodeQr2GroupBox2.Controls.Add(Me.chkDecodeQr2SearchString)
        Me.DecodeQr2GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2GroupBox2.Name = "DecodeQr2GroupBox2"
        Me.DecodeQr2GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2GroupBox2.Size = New System.Drawing.Size(551, 62)
        Me.DecodeQr2GroupBox2.TabIndex = 12
        Me.DecodeQr2GroupBox2.TabStop = False
        '
        'DecodeQr2Panel13
        '
        Me.DecodeQr2Panel13.Controls.Add(Me.txtDecodeQr2SearchString)
        Me.DecodeQr2Panel13.Controls.Add(Me.DecodeQr2Label11)
        Me.DecodeQr2Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel13.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQr2Panel13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel13.Name = "DecodeQr2Panel13"
        Me.DecodeQr2Panel13.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.DecodeQr2Panel13.Size = New System.Drawing.Size(543, 33)
        Me.DecodeQr2Panel13.TabIndex = 6
        '
        'txtDecodeQr2SearchString
        '
        Me.txtDecodeQr2SearchString.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtDecodeQr2SearchString.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2SearchString.Location = New System.Drawing.Point(142, 0)
        Me.txtDecodeQr2SearchString.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2SearchString.Name = "txtDecodeQr2SearchString"
        Me.txtDecodeQr2SearchString.Size = New System.Drawing.Size(395, 27)
        Me.txtDecodeQr2SearchString.TabIndex = 5
        '
        'DecodeQr2Label11
        '
        Me.DecodeQr2Label11.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label11.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label11.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label11.Name = "DecodeQr2Label11"
        Me.DecodeQr2Label11.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQr2Label11.Size = New System.Drawing.Size(142, 33)
        Me.DecodeQr2Label11.TabIndex = 6
        ' The label marks the search text as a regular expression, so characters such as a dot or
        ' a parenthesis carry pattern meaning rather than literal meaning.
        Me.DecodeQr2Label11.Text = "検索文字(正規表現)"
        '
        'chkDecodeQr2SearchString
        '
        Me.chkDecodeQr2SearchString.AutoSize = True
        Me.chkDecodeQr2SearchString.BackColor = System.Drawing.Color.Transparent
        Me.chkDecodeQr2SearchString.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Same caption arrangement as the split mark box: the check box sits undocked at 7,0 and
        ' the input row docks below it at y 25.
        Me.chkDecodeQr2SearchString.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQr2SearchString.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDecodeQr2SearchString.Name = "chkDecodeQr2SearchString"
        Me.chkDecodeQr2SearchString.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQr2SearchString.Size = New System.Drawing.Size(139, 22)
        Me.chkDecodeQr2SearchString.TabIndex = 5
        ' TabIndex 5 on the check box and 6 on the input panel make Tab reach the check box before
        ' the field it governs.
        Me.chkDecodeQr2SearchString.Text = "検索文字を指定する"
        Me.chkDecodeQr2SearchString.UseVisualStyleBackColor = False
        '
        'DecodeQr2Panel7
        '
        Me.DecodeQr2Panel7.AutoSize = True
        Me.DecodeQr2Panel7.Controls.Add(Me.DecodeQr2GroupBox1)
        Me.DecodeQr2Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel7.Location = New System.Drawing.Point(0, 84)
        Me.DecodeQr2Panel7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel7.Name = "DecodeQr2Panel7"
        Me.DecodeQr2Panel7.Padding = New System.Windows.Forms.Padding(0, 0, 13, 4)
        Me.DecodeQr2Panel7.Size = New System.Drawing.Size(564, 72)
        Me.DecodeQr2Panel7.TabIndex = 3
        '
        'DecodeQr2GroupBox1
        '
        Me.DecodeQr2GroupBox1.Controls.Add(Me.DecodeQr2Panel8)
        Me.DecodeQr2GroupBox1.Controls.Add(Me.chkDecodeQr2Range)
        Me.DecodeQr2GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2GroupBox1.Name = "DecodeQr2GroupBox1"
        Me.DecodeQr2GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2GroupBox1.Size = New System.Drawing.Size(551, 68)
        Me.DecodeQr2GroupBox1.TabIndex = 12
        Me.DecodeQr2GroupBox1.TabStop = False
        '
        'DecodeQr2Panel8
        '
        Me.DecodeQr2Panel8.Controls.Add(Me.DecodeQr2Panel10)
        Me.DecodeQr2Panel8.Controls.Add(Me.DecodeQr2Panel9)
        Me.DecodeQr2Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel8.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQr2Panel8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel8.Name = "DecodeQr2Panel8"
        Me.DecodeQr2Panel8.Size = New System.Drawing.Size(543, 34)
        ' TabIndex 20 here is higher than the check box's 5, so the range check box is reached
        ' before the coordinates.
        Me.DecodeQr2Panel8.TabIndex = 20
        '
        'DecodeQr2Panel10
        '
        Me.DecodeQr2Panel10.Controls.Add(Me.txtDecodeQr2RangeEndY)
        Me.DecodeQr2Panel10.Controls.Add(Me.DecodeQr2Label9)
        Me.DecodeQr2Panel10.Controls.Add(Me.DecodeQr2Label8)
        Me.DecodeQr2Panel10.Controls.Add(Me.txtDecodeQr2RangeStartY)
        Me.DecodeQr2Panel10.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Panel10.Location = New System.Drawing.Point(218, 0)
        Me.DecodeQr2Panel10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel10.Name = "DecodeQr2Panel10"
        ' The 13 px left padding is the gap between the X and Y halves. The 8 px bottom padding
        ' applies only to the docked label, which is why it is 34 - 8 = 26 high.
        Me.DecodeQr2Panel10.Padding = New System.Windows.Forms.Padding(13, 0, 0, 8)
        Me.DecodeQr2Panel10.Size = New System.Drawing.Size(214, 34)
        Me.DecodeQr2Panel10.TabIndex = 3
        '
        'txtDecodeQr2RangeEndY
        '
        Me.txtDecodeQr2RangeEndY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2RangeEndY.Location = New System.Drawing.Point(163, 3)
        Me.txtDecodeQr2RangeEndY.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2RangeEndY.Name = "txtDecodeQr2RangeEndY"
        Me.txtDecodeQr2RangeEndY.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQr2RangeEndY.TabIndex = 19
        Me.txtDecodeQr2RangeEndY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQr2Label9
        '
        Me.DecodeQr2Label9.AutoSize = True
        Me.DecodeQr2Label9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Placed at y -1 with 4 px top padding, the separator's text starts at y 3, level with the
        ' text boxes. AutoSize changes only its size; its position stays fixed.
        Me.DecodeQr2Label9.Location = New System.Drawing.Point(138, -1)
        Me.DecodeQr2Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label9.Name = "DecodeQr2Label9"
        Me.DecodeQr2Label9.Padding = New System.Windows.Forms.Padding(0, 4, 7, 0)
        Me.DecodeQr2Label9.Size = New System.Drawing.Size(29, 24)
        Me.DecodeQr2Label9.TabIndex = 18
        Me.DecodeQr2Label9.Text = "～"
        '
        'DecodeQr2Label8
        '
        Me.DecodeQr2Label8.AutoSize = True
        Me.DecodeQr2Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label8.Location = New System.Drawing.Point(13, 0)
        Me.DecodeQr2Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label8.Name = "DecodeQr2Label8"
        Me.DecodeQr2Label8.Padding = New System.Windows.Forms.Padding(0, 6, 13, 0)
        Me.DecodeQr2Label8.Size = New System.Drawing.Size(81, 26)
        Me.DecodeQr2Label8.TabIndex = 11
        ' The label presents the Y range as a percentage of the page height, as the X label does
        ' for width, rather than as pixels.
        Me.DecodeQr2Label8.Text = "Y座標(%)"
        '
        'txtDecodeQr2RangeStartY
        '
        Me.txtDecodeQr2RangeStartY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2RangeStartY.Location = New System.Drawing.Point(98, 3)
        Me.txtDecodeQr2RangeStartY.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2RangeStartY.Name = "txtDecodeQr2RangeStartY"
        Me.txtDecodeQr2RangeStartY.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQr2RangeStartY.TabIndex = 17
        Me.txtDecodeQr2RangeStartY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQr2Panel9
        '
        Me.DecodeQr2Panel9.Controls.Add(Me.txtDecodeQr2RangeEndX)
        Me.DecodeQr2Panel9.Controls.Add(Me.DecodeQr2Label7)
        Me.DecodeQr2Panel9.Controls.Add(Me.txtDecodeQr2RangeStartX)
        Me.DecodeQr2Panel9.Controls.Add(Me.DecodeQr2Label6)
        Me.DecodeQr2Panel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Panel9.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2Panel9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel9.Name = "DecodeQr2Panel9"
        ' As in the Y half, only the bottom padding of 8 affects the docked label, giving it 34 -
        ' 8 = 26 in height.
        Me.DecodeQr2Panel9.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.DecodeQr2Panel9.Size = New System.Drawing.Size(218, 34)
        ' Panel9 (TabIndex 2) comes before Panel10 (3), and the boxes inside are 14 and 16 for X
        ' and 17 and 19 for Y. Tab therefore runs X start, X end, Y start, Y end.
        Me.DecodeQr2Panel9.TabIndex = 2
        '
        'txtDecodeQr2RangeEndX
        '
        Me.txtDecodeQr2RangeEndX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2RangeEndX.Location = New System.Drawing.Point(156, 3)
        Me.txtDecodeQr2RangeEndX.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2RangeEndX.Name = "txtDecodeQr2RangeEndX"
        Me.txtDecodeQr2RangeEndX.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQr2RangeEndX.TabIndex = 16
        Me.txtDecodeQr2RangeEndX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQr2Label7
        '
        Me.DecodeQr2Label7.AutoSize = True
        Me.DecodeQr2Label7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label7.Location = New System.Drawing.Point(130, -1)
        Me.DecodeQr2Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label7.Name = "DecodeQr2Label7"
        Me.DecodeQr2Label7.Padding = New System.Windows.Forms.Padding(0, 4, 7, 0)
        Me.DecodeQr2Label7.Size = New System.Drawing.Size(29, 24)
        Me.DecodeQr2Label7.TabIndex = 15
        Me.DecodeQr2Label7.Text = "～"
        '
        'txtDecodeQr2RangeStartX
        '
        Me.txtDecodeQr2RangeStartX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2RangeStartX.Location = New System.Drawing.Point(89, 3)
        Me.txtDecodeQr2RangeStartX.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2RangeStartX.Name = "txtDecodeQr2RangeStartX"
        Me.txtDecodeQr2RangeStartX.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQr2RangeStartX.TabIndex = 14
        Me.txtDecodeQr2RangeStartX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQr2Label6
        '
        Me.DecodeQr2Label6.AutoSize = True
        Me.DecodeQr2Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label6.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label6.Name = "DecodeQr2Label6"
        Me.DecodeQr2Label6.Padding = New System.Windows.Forms.Padding(0, 6, 13, 0)
        Me.DecodeQr2Label6.Size = New System.Drawing.Size(82, 26)
        Me.DecodeQr2Label6.TabIndex = 12
        Me.DecodeQr2Label6.Text = "X座標(%)"
        '
        'chkDecodeQr2Range
        '
        Me.chkDecodeQr2Range.AutoSize = True
        Me.chkDecodeQr2Range.BackColor = System.Drawing.Color.Transparent
        Me.chkDecodeQr2Range.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Same caption arrangement for the region group: the check box is undocked on the caption
        ' line, above the coordinate row.
        Me.chkDecodeQr2Range.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQr2Range.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDecodeQr2Range.Name = "chkDecodeQr2Range"
        Me.chkDecodeQr2Range.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQr2Range.Size = New System.Drawing.Size(103, 22)
        Me.chkDecodeQr2Range.TabIndex = 5
        Me.chkDecodeQr2Range.Text = "範囲指定する"
        Me.chkDecodeQr2Range.UseVisualStyleBackColor = False
        '
        'TabDecodeQr2Advanced
        '
        Me.TabDecodeQr2Advanced.Controls.Add(Me.DecodeQr2AdvancedGroupBox)
        Me.TabDecodeQr2Advanced.Location = New System.Drawing.Point(4, 29)
        Me.TabDecodeQr2Advanced.Name = "TabDecodeQr2Advanced"
        Me.TabDecodeQr2Advanced.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDecodeQr2Advanced.Size = New System.Drawing.Size(556, 252)
        ' The advanced page gets the same 556 x 252 area as the basic page, which is what bounds
        ' the five 43 px rows above.
        Me.TabDecodeQr2Advanced.TabIndex = 1
        Me.TabDecodeQr2Advanced.Text = "詳細設定"
        Me.TabDecodeQr2Advanced.UseVisualStyleBackColor = True
        '
        'DecodeQr2AdvancedGroupBox
        '
        Me.DecodeQr2AdvancedGroupBox.Controls.Add(Me.DecodeQr2PanelMaxSymbols)
        Me.DecodeQr2AdvancedGroupBox.Controls.Add(Me.DecodeQr2PanelMinFinderModuleSize)
        Me.DecodeQr2AdvancedGroupBox.Controls.Add(Me.DecodeQr2PanelMinimumModuleSize)
        Me.DecodeQr2AdvancedGroupBox.Controls.Add(Me.DecodeQr2PanelBrightnessBorder)
        Me.DecodeQr2AdvancedGroupBox.Controls.Add(Me.DecodeQr2PanelTimeBudgetMs)
        ' The check box has no Dock, so it is left out of the row stacking and stays at 7,0 on the
        ' caption line. It is 24 high and the first row starts at 25, so the two do not overlap.
        Me.DecodeQr2AdvancedGroupBox.Controls.Add(Me.chkDecodeQr2AdvancedSettings)
        ' Docked Top inside the page's 3 px padding, the group box is 556 - 3 - 3 = 550 wide. Its
        ' rows are 550 - 4 - 4 = 542 inside its own padding.
        Me.DecodeQr2AdvancedGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2AdvancedGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.DecodeQr2AdvancedGroupBox.Name = "DecodeQr2AdvancedGroupBox"
        Me.DecodeQr2AdvancedGroupBox.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        ' The group box is 246 high against the page's 252, inside the page padding of 3 on each
        ' side.
        Me.DecodeQr2AdvancedGroupBox.Size = New System.Drawing.Size(550, 246)
        Me.DecodeQr2AdvancedGroupBox.TabIndex = 0
        Me.DecodeQr2AdvancedGroupBox.TabStop = False
        '
        'DecodeQr2PanelTimeBudgetMs
        '
        Me.DecodeQr2PanelTimeBudgetMs.Controls.Add(Me.lblTimeBudgetMsUnit)
        Me.DecodeQr2PanelTimeBudgetMs.Controls.Add(Me.txtDecodeQr2TimeBudgetMs)
        Me.DecodeQr2PanelTimeBudgetMs.Controls.Add(Me.lblTimeBudgetMs)
        Me.DecodeQr2PanelTimeBudgetMs.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2PanelTimeBudgetMs.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQr2PanelTimeBudgetMs.Name = "DecodeQr2PanelTimeBudgetMs"
        Me.DecodeQr2PanelTimeBudgetMs.Size = New System.Drawing.Size(542, 43)
        Me.DecodeQr2PanelTimeBudgetMs.TabIndex = 0
        '
        'lblTimeBudgetMsUnit
        '
        Me.lblTimeBudgetMsUnit.AutoSize = True
        ' The unit label sits at 357 = text box 240 + width 112 + a 5 px gap. All five advanced
        ' rows share x 240 for their input and 240 for the label width, so they line up in a
        ' column. Moving one means moving all.
        Me.lblTimeBudgetMsUnit.Location = New System.Drawing.Point(357, 8)
        Me.lblTimeBudgetMsUnit.Name = "lblTimeBudgetMsUnit"
        Me.lblTimeBudgetMsUnit.Padding = New System.Windows.Forms.Padding(5, 4, 0, 0)
        Me.lblTimeBudgetMsUnit.Size = New System.Drawing.Size(31, 24)
        Me.lblTimeBudgetMsUnit.TabIndex = 2
        Me.lblTimeBudgetMsUnit.Text = "ms"
        '
        'txtDecodeQr2TimeBudgetMs
        '
        Me.txtDecodeQr2TimeBudgetMs.Location = New System.Drawing.Point(240, 8)
        Me.txtDecodeQr2TimeBudgetMs.Name = "txtDecodeQr2TimeBudgetMs"
        Me.txtDecodeQr2TimeBudgetMs.Size = New System.Drawing.Size(112, 27)
        Me.txtDecodeQr2TimeBudgetMs.TabIndex = 1
        ' Each advanced value is a plain TextBox, so it reaches any reader as text and must be
        ' parsed there. Right alignment only affects display.
        Me.txtDecodeQr2TimeBudgetMs.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTimeBudgetMs
        '
        Me.lblTimeBudgetMs.Location = New System.Drawing.Point(0, 8)
        Me.lblTimeBudgetMs.Name = "lblTimeBudgetMs"
        Me.lblTimeBudgetMs.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.lblTimeBudgetMs.Size = New System.Drawing.Size(240, 35)
        Me.lblTimeBudgetMs.TabIndex = 0
        Me.lblTimeBudgetMs.Text = "処理時間の上限"
        '
        'DecodeQr2PanelBrightnessBorder
        '
        Me.DecodeQr2PanelBrightnessBorder.Controls.Add(Me.txtDecodeQr2BrightnessBorder)
        Me.DecodeQr2PanelBrightnessBorder.Controls.Add(Me.lblBrightnessBorder)
        Me.DecodeQr2PanelBrightnessBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2PanelBrightnessBorder.Location = New System.Drawing.Point(4, 68)
        Me.DecodeQr2PanelBrightnessBorder.Name = "DecodeQr2PanelBrightnessBorder"
        Me.DecodeQr2PanelBrightnessBorder.Size = New System.Drawing.Size(542, 43)
        Me.DecodeQr2PanelBrightnessBorder.TabIndex = 1
        '
        'txtDecodeQr2BrightnessBorder
        '
        Me.txtDecodeQr2BrightnessBorder.Location = New System.Drawing.Point(240, 8)
        Me.txtDecodeQr2BrightnessBorder.Name = "txtDecodeQr2BrightnessBorder"
        Me.txtDecodeQr2BrightnessBorder.Size = New System.Drawing.Size(112, 27)
        Me.txtDecodeQr2BrightnessBorder.TabIndex = 1
        Me.txtDecodeQr2BrightnessBorder.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblBrightnessBorder
        '
        Me.lblBrightnessBorder.Location = New System.Drawing.Point(0, 8)
        Me.lblBrightnessBorder.Name = "lblBrightnessBorder"
        Me.lblBrightnessBorder.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.lblBrightnessBorder.Size = New System.Drawing.Size(240, 35)
        Me.lblBrightnessBorder.TabIndex = 0
        Me.lblBrightnessBorder.Text = "固定2値化しきい値"
        '
        'DecodeQr2PanelMinimumModuleSize
        '
        Me.DecodeQr2PanelMinimumModuleSize.Controls.Add(Me.txtDecodeQr2MinimumModuleSize)
        Me.DecodeQr2PanelMinimumModuleSize.Controls.Add(Me.lblMinimumModuleSize)
        Me.DecodeQr2PanelMinimumModuleSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2PanelMinimumModuleSize.Location = New System.Drawing.Point(4, 111)
        Me.DecodeQr2PanelMinimumModuleSize.Name = "DecodeQr2PanelMinimumModuleSize"
        Me.DecodeQr2PanelMinimumModuleSize.Size = New System.Drawing.Size(542, 43)
        Me.DecodeQr2PanelMinimumModuleSize.TabIndex = 2
        '
        'txtDecodeQr2MinimumModuleSize
        '
        Me.txtDecodeQr2MinimumModuleSize.Location = New System.Drawing.Point(240, 8)
        Me.txtDecodeQr2MinimumModuleSize.Name = "txtDecodeQr2MinimumModuleSize"
        Me.txtDecodeQr2MinimumModuleSize.Size = New System.Drawing.Size(112, 27)
        Me.txtDecodeQr2MinimumModuleSize.TabIndex = 1
        Me.txtDecodeQr2MinimumModuleSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMinimumModuleSize
        '
        Me.lblMinimumModuleSize.Location = New System.Drawing.Point(0, 8)
        Me.lblMinimumModuleSize.Name = "lblMinimumModuleSize"
        Me.lblMinimumModuleSize.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.lblMinimumModuleSize.Size = New System.Drawing.Size(240, 35)
        Me.lblMinimumModuleSize.TabIndex = 0
        Me.lblMinimumModuleSize.Text = "最小モジュールサイズ"
        '
        'DecodeQr2PanelMinFinderModuleSize
        '
        Me.DecodeQr2PanelMinFinderModuleSize.Controls.Add(Me.lblMinFinderModuleSizeUnit)
        Me.DecodeQr2PanelMinFinderModuleSize.Controls.Add(Me.txtDecodeQr2MinFinderModuleSize)
        Me.DecodeQr2PanelMinFinderModuleSize.Controls.Add(Me.lblMinFinderModuleSize)
        Me.DecodeQr2PanelMinFinderModuleSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2PanelMinFinderModuleSize.Location = New System.Drawing.Point(4, 154)
        Me.DecodeQr2PanelMinFinderModuleSize.Name = "DecodeQr2PanelMinFinderModuleSize"
        Me.DecodeQr2PanelMinFinderModuleSize.Size = New System.Drawing.Size(542, 43)
        Me.DecodeQr2PanelMinFinderModuleSize.TabIndex = 3
        '
        'lblMinFinderModuleSizeUnit
        '
        Me.lblMinFinderModuleSizeUnit.AutoSize = True
        Me.lblMinFinderModuleSizeUnit.Location = New System.Drawing.Point(357, 8)
        Me.lblMinFinderModuleSizeUnit.Name = "lblMinFinderModuleSizeUnit"
        Me.lblMinFinderModuleSizeUnit.Padding = New System.Windows.Forms.Padding(5, 4, 0, 0)
        ' The px unit label applies only to the finder row. The minimum module size row has no
        ' unit label, so its value shows without a unit.
        Me.lblMinFinderModuleSizeUnit.Size = New System.Drawing.Size(29, 24)
        Me.lblMinFinderModuleSizeUnit.TabIndex = 2
        Me.lblMinFinderModuleSizeUnit.Text = "px"
        '
        'txtDecodeQr2MinFinderModuleSize
        '
        Me.txtDecodeQr2MinFinderModuleSize.Location = New System.Drawing.Point(240, 8)
        Me.txtDecodeQr2MinFinderModuleSize.Name = "txtDecodeQr2MinFinderModuleSize"
        Me.txtDecodeQr2MinFinderModuleSize.Size = New System.Drawing.Size(112, 27)
        Me.txtDecodeQr2MinFinderModuleSize.TabIndex = 1
        Me.txtDecodeQr2MinFinderModuleSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMinFinderModuleSize
        '
        Me.lblMinFinderModuleSize.Location = New System.Drawing.Point(0, 8)
        Me.lblMinFinderModuleSize.Name = "lblMinFinderModuleSize"
        Me.lblMinFinderModuleSize.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.lblMinFinderModuleSize.Size = New System.Drawing.Size(240, 35)
        Me.lblMinFinderModuleSize.TabIndex = 0
        Me.lblMinFinderModuleSize.Text = "ファインダー検出の最小モジュール"
        '
        'DecodeQr2PanelMaxSymbols
        '
        Me.DecodeQr2PanelMaxSymbols.Controls.Add(Me.txtDecodeQr2MaxSymbols)
        Me.DecodeQr2PanelMaxSymbols.Controls.Add(Me.lblMaxSymbols)
        Me.DecodeQr2PanelMaxSymbols.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2PanelMaxSymbols.Location = New System.Drawing.Point(4, 197)
        Me.DecodeQr2PanelMaxSymbols.Name = "DecodeQr2PanelMaxSymbols"
        Me.DecodeQr2PanelMaxSymbols.Size = New System.Drawing.Size(542, 43)
        Me.DecodeQr2PanelMaxSymbols.TabIndex = 4
        '
        'txtDecodeQr2MaxSymbols
        '
        Me.txtDecodeQr2MaxSymbols.Location = New System.Drawing.Point(240, 8)
        Me.txtDecodeQr2MaxSymbols.Name = "txtDecodeQr2MaxSymbols"
        Me.txtDecodeQr2MaxSymbols.Size = New System.Drawing.Size(112, 27)
        Me.txtDecodeQr2MaxSymbols.TabIndex = 1
        Me.txtDecodeQr2MaxSymbols.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMaxSymbols
        '
        Me.lblMaxSymbols.Location = New System.Drawing.Point(0, 8)
        Me.lblMaxSymbols.Name = "lblMaxSymbols"
        Me.lblMaxSymbols.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.lblMaxSymbols.Size = New System.Drawing.Size(240, 35)
        Me.lblMaxSymbols.TabIndex = 0
        Me.lblMaxSymbols.Text = "検出最大数"
        '
        'DecodeQr2Panel16
        '
        Me.DecodeQr2Panel16.Controls.Add(Me.cboDecodeQr2CharSet)
        Me.DecodeQr2Panel16.Controls.Add(Me.DecodeQr2Label15)
        Me.DecodeQr2Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel16.Location = New System.Drawing.Point(0, 145)
        Me.DecodeQr2Panel16.Name = "DecodeQr2Panel16"
        Me.DecodeQr2Panel16.Padding = New System.Windows.Forms.Padding(0, 8, 13, 0)
        Me.DecodeQr2Panel16.Size = New System.Drawing.Size(564, 43)
        Me.DecodeQr2Panel16.TabIndex = 3
        '
        'cboDecodeQr2CharSet
        '
        Me.cboDecodeQr2CharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecodeQr2CharSet.FormattingEnabled = True
        Me.cboDecodeQr2CharSet.Location = New System.Drawing.Point(115, 8)
        Me.cboDecodeQr2CharSet.Name = "cboDecodeQr2CharSet"
        Me.cboDecodeQr2CharSet.Size = New System.Drawing.Size(150, 28)
        Me.cboDecodeQr2CharSet.TabIndex = 1
        '
        'DecodeQr2Label15
        '
        Me.DecodeQr2Label15.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label15.Location = New System.Drawing.Point(0, 8)
        Me.DecodeQr2Label15.Name = "DecodeQr2Label15"
        Me.DecodeQr2Label15.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQr2Label15.Size = New System.Drawing.Size(115, 35)
        Me.DecodeQr2Label15.TabIndex = 0
        Me.DecodeQr2Label15.Text = "文字コード"
        '
        'chkDecodeQr2AdvancedSettings
        '
        Me.chkDecodeQr2AdvancedSettings.AutoSize = True
        Me.chkDecodeQr2AdvancedSettings.BackColor = System.Drawing.Color.Transparent
        Me.chkDecodeQr2AdvancedSettings.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQr2AdvancedSettings.Name = "chkDecodeQr2AdvancedSettings"
        Me.chkDecodeQr2AdvancedSettings.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQr2AdvancedSettings.Size = New System.Drawing.Size(95, 24)
        Me.chkDecodeQr2AdvancedSettings.TabIndex = 6
        Me.chkDecodeQr2AdvancedSettings.Text = "詳細設定"
        Me.chkDecodeQr2AdvancedSettings.UseVisualStyleBackColor = False
        '
        'DecodeQr2Panel3
        '
        Me.DecodeQr2Panel3.Controls.Add(Me.txtDecodeQr2Page)
        Me.DecodeQr2Panel3.Controls.Add(Me.DecodeQr2Label3)
        Me.DecodeQr2Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel3.Location = New System.Drawing.Point(0, 59)
        Me.DecodeQr2Panel3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel3.Name = "DecodeQr2Panel3"
        Me.DecodeQr2Panel3.Padding = New System.Windows.Forms.Padding(0, 8, 13, 0)
        Me.DecodeQr2Panel3.Size = New System.Drawing.Size(564, 43)
        Me.DecodeQr2Panel3.TabIndex = 1
        '
        'txtDecodeQr2Page
        '
        Me.txtDecodeQr2Page.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtDecodeQr2Page.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQr2Page.Location = New System.Drawing.Point(115, 8)
        Me.txtDecodeQr2Page.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQr2Page.Name = "txtDecodeQr2Page"
        Me.txtDecodeQr2Page.Size = New System.Drawing.Size(436, 27)
        Me.txtDecodeQr2Page.TabIndex = 5
        '
        'DecodeQr2Label3
        '
        Me.DecodeQr2Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label3.Location = New System.Drawing.Point(0, 8)
        Me.DecodeQr2Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label3.Name = "DecodeQr2Label3"
        Me.DecodeQr2Label3.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQr2Label3.Size = New System.Drawing.Size(115, 35)
        Me.DecodeQr2Label3.TabIndex = 6
        Me.DecodeQr2Label3.Text = "ページ"
        '
        'DecodeQr2Panel2
        '
        Me.DecodeQr2Panel2.AutoSize = True
        Me.DecodeQr2Panel2.Controls.Add(Me.DecodeQr2Panel11)
        Me.DecodeQr2Panel2.Controls.Add(Me.DecodeQr2Label2)
        Me.DecodeQr2Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel2.Location = New System.Drawing.Point(0, 18)
        Me.DecodeQr2Panel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel2.Name = "DecodeQr2Panel2"
        Me.DecodeQr2Panel2.Padding = New System.Windows.Forms.Padding(0, 10, 13, 0)
        Me.DecodeQr2Panel2.Size = New System.Drawing.Size(564, 41)
        Me.DecodeQr2Panel2.TabIndex = 0
        '
        'DecodeQr2Panel11
        '
        Me.DecodeQr2Panel11.Controls.Add(Me.cboDecodeQr2OpenReference)
        Me.DecodeQr2Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Panel11.Location = New System.Drawing.Point(115, 10)
        Me.DecodeQr2Panel11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQr2Panel11.Name = "DecodeQr2Panel11"
        Me.DecodeQr2Panel11.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.DecodeQr2Panel11.Size = New System.Drawing.Size(436, 31)
        Me.DecodeQr2Panel11.TabIndex = 5
        '
        'cboDecodeQr2OpenReference
        '
        Me.cboDecodeQr2OpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' This is a DropDownList, so only listed items can be selected. Dock Fill makes its width
        ' track Panel11, 436 here.
        Me.cboDecodeQr2OpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecodeQr2OpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboDecodeQr2OpenReference.FormattingEnabled = True
        Me.cboDecodeQr2OpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboDecodeQr2OpenReference.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboDecodeQr2OpenReference.Name = "cboDecodeQr2OpenReference"
        Me.cboDecodeQr2OpenReference.Size = New System.Drawing.Size(436, 28)
        Me.cboDecodeQr2OpenReference.TabIndex = 2
        '
        'DecodeQr2Label2
        '
        Me.DecodeQr2Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQr2Label2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label2.Location = New System.Drawing.Point(0, 10)
        Me.DecodeQr2Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label2.Name = "DecodeQr2Label2"
        Me.DecodeQr2Label2.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQr2Label2.Size = New System.Drawing.Size(115, 31)
        Me.DecodeQr2Label2.TabIndex = 4
        Me.DecodeQr2Label2.Text = "オープン処理名"
        '
        'DecodeQr2Label1
        '
        Me.DecodeQr2Label1.BackColor = System.Drawing.Color.Gray
        Me.DecodeQr2Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQr2Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQr2Label1.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQr2Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQr2Label1.Name = "DecodeQr2Label1"
        Me.DecodeQr2Label1.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.DecodeQr2Label1.Size = New System.Drawing.Size(564, 18)
        Me.DecodeQr2Label1.TabIndex = 11
        Me.DecodeQr2Label1.Text = "QRコード読み取り(v2)"
        Me.DecodeQr2Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelDecodeQr2)
        ' Every SuspendLayout above has its ResumeLayout here. A control left suspended stops
        ' laying out its children. ResumeLayout(False) resumes without an immediate pass. The
        ' PerformLayout calls then make the AutoSize panels and the docked rows measure themselves
        ' once, now that every property is set.
        Me.PanelDecodeQr2.ResumeLayout(False)
        ' This pass runs the docking traced at the panel's Add calls, placing the rows at 0, 18,
        ' 59, 102 and 145 and the tab control below them.
        Me.PanelDecodeQr2.PerformLayout()
        Me.TabDecodeQr2.ResumeLayout(False)
        Me.TabDecodeQr2Basic.ResumeLayout(False)
        Me.DecodeQr2PanelMode.ResumeLayout(False)
        Me.DecodeQr2Panel14.ResumeLayout(False)
        Me.DecodeQr2GroupBox12.ResumeLayout(False)
        Me.DecodeQr2GroupBox12.PerformLayout()
        Me.DecodeQr2Panel15.ResumeLayout(False)
        Me.DecodeQr2Panel15.PerformLayout()
        Me.DecodeQr2Panel1.ResumeLayout(False)
        ' Panel1's pass stacks the three basic groups at 0, 72 and 142.
        Me.DecodeQr2Panel1.PerformLayout()
        Me.DecodeQr2Panel12.ResumeLayout(False)
        Me.DecodeQr2GroupBox2.ResumeLayout(False)
        Me.DecodeQr2GroupBox2.PerformLayout()
        Me.DecodeQr2Panel13.ResumeLayout(False)
        Me.DecodeQr2Panel13.PerformLayout()
        Me.DecodeQr2Panel7.ResumeLayout(False)
        Me.DecodeQr2GroupBox1.ResumeLayout(False)
        Me.DecodeQr2GroupBox1.PerformLayout()
        Me.DecodeQr2Panel8.ResumeLayout(False)
        Me.DecodeQr2Panel10.ResumeLayout(False)
        Me.DecodeQr2Panel10.PerformLayout()
        Me.DecodeQr2Panel9.ResumeLayout(False)
        Me.DecodeQr2Panel9.PerformLayout()
        Me.TabDecodeQr2Advanced.ResumeLayout(False)
        Me.DecodeQr2AdvancedGroupBox.ResumeLayout(False)
        ' The group box's pass stacks the five advanced rows at 25, 68, 111, 154 and 197.
        Me.DecodeQr2AdvancedGroupBox.PerformLayout()
        Me.DecodeQr2PanelTimeBudgetMs.ResumeLayout(False)
        Me.DecodeQr2PanelTimeBudgetMs.PerformLayout()
        Me.DecodeQr2PanelBrightnessBorder.ResumeLayout(False)
        Me.DecodeQr2PanelBrightnessBorder.PerformLayout()
        Me.DecodeQr2PanelMinimumModuleSize.ResumeLayout(False)
        Me.DecodeQr2PanelMinimumModuleSize.PerformLayout()
        Me.DecodeQr2PanelMinFinderModuleSize.ResumeLayout(False)
        Me.DecodeQr2PanelMinFinderModuleSize.PerformLayout()
        Me.DecodeQr2PanelMaxSymbols.ResumeLayout(False)
        Me.DecodeQr2PanelMaxSymbols.PerformLayout()
        Me.DecodeQr2Panel16.ResumeLayout(False)
        Me.DecodeQr2Panel16.PerformLayout()
        Me.DecodeQr2Panel3.ResumeLayout(False)
        Me.DecodeQr2Panel3.PerformLayout()
        Me.DecodeQr2Panel2.ResumeLayout(False)
        Me.DecodeQr2Panel11.ResumeLayout(False)
        ' The form's own layout is resumed without a pass; the form lays itself out on its next
        ' layout event.
        Me.ResumeLayout(False)

    End Sub

End Class
