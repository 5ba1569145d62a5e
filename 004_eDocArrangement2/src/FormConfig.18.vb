' Builds the QR-code reading settings page of the configuration form. One method creates every
' control on the page, sets its size, docking and Japanese caption, and nests the controls in
' panels and group boxes. From top to bottom the page holds a gray title bar, an open-process
' selector and a page field, followed by a block with output resolution, maximum detection count,
' character encoding, an optional X/Y percentage range, an optional regular-expression search
' string and an optional split mark with split data. Almost all placement comes from docking, so
' the order of the Controls.Add calls decides where each row appears. The method only builds the
' view: it reads and stores no setting values, fills no lists and wires no events. PanelDecodeQr
' and SplitContainer1 must already exist when it runs, because the method uses them without
' creating them.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the children of PanelDecodeQr but not PanelDecodeQr itself, which it only
    ''' reconfigures. Nothing is removed before the adds, so each call puts a new set of child
    ''' panels into PanelDecodeQr next to any that are already there.
    ''' </summary>
    Private Sub CreatePanelDecodeQr()
        ' All controls are created before any property is set, so the later Controls.Add calls can
        ' refer to any control, whatever order the creations are in.
        Me.DecodeQrPanel14 = New System.Windows.Forms.Panel()
        Me.DecodeQrGroupBox12 = New System.Windows.Forms.GroupBox()
        Me.DecodeQrPanel15 = New System.Windows.Forms.Panel()
        Me.txtDecodeQrSplitData = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel14 = New System.Windows.Forms.Label()
        Me.chkDecodeQrSplitMark = New System.Windows.Forms.CheckBox()
        Me.DecodeQrPanel1 = New System.Windows.Forms.Panel()
        Me.DecodeQrPanel12 = New System.Windows.Forms.Panel()
        Me.DecodeQrGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DecodeQrPanel13 = New System.Windows.Forms.Panel()
        Me.txtDecodeQrSearchString = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel11 = New System.Windows.Forms.Label()
        Me.chkDecodeQrSearchString = New System.Windows.Forms.CheckBox()
        Me.DecodeQrPanel7 = New System.Windows.Forms.Panel()
        Me.DecodeQrGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DecodeQrPanel8 = New System.Windows.Forms.Panel()
        Me.DecodeQrPanel10 = New System.Windows.Forms.Panel()
        Me.txtDecodeQrRangeEndY = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel9 = New System.Windows.Forms.Label()
        Me.DecodeQrLabel8 = New System.Windows.Forms.Label()
        Me.txtDecodeQrRangeStartY = New System.Windows.Forms.TextBox()
        Me.DecodeQrPanel9 = New System.Windows.Forms.Panel()
        Me.txtDecodeQrRangeEndX = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel7 = New System.Windows.Forms.Label()
        Me.txtDecodeQrRangeStartX = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel6 = New System.Windows.Forms.Label()
        Me.chkDecodeQrRange = New System.Windows.Forms.CheckBox()
        Me.DecodeQrPanel16 = New System.Windows.Forms.Panel()
        Me.cboDecodeCharSet = New System.Windows.Forms.ComboBox()
        Me.DecodeQrLabel15 = New System.Windows.Forms.Label()
        Me.DecodeQrPanel4 = New System.Windows.Forms.Panel()
        Me.DecodeQrPanel6 = New System.Windows.Forms.Panel()
        Me.txtDecodeQrMaximunDetection = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel5 = New System.Windows.Forms.Label()
        Me.DecodeQrPanel5 = New System.Windows.Forms.Panel()
        Me.DecodeQrLabel10 = New System.Windows.Forms.Label()
        Me.txtDecodeQrResolution = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel4 = New System.Windows.Forms.Label()
        Me.DecodeQrPanel3 = New System.Windows.Forms.Panel()
        Me.txtDecodeQrPage = New System.Windows.Forms.TextBox()
        Me.DecodeQrLabel3 = New System.Windows.Forms.Label()
        Me.DecodeQrPanel2 = New System.Windows.Forms.Panel()
        Me.DecodeQrPanel11 = New System.Windows.Forms.Panel()
        Me.cboDecodeQrOpenReference = New System.Windows.Forms.ComboBox()
        Me.DecodeQrLabel2 = New System.Windows.Forms.Label()
        Me.DecodeQrLabel1 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container that receives children, and on the form itself,
        ' so docking is not recomputed after each Dock, Size or Add below. Each suspension is
        ' matched by a resume at the end of the method. PanelDecodeQr must already be non-Nothing
        ' at this point, or this line throws a NullReferenceException.
        Me.PanelDecodeQr.SuspendLayout()
        Me.DecodeQrPanel14.SuspendLayout()
        Me.DecodeQrGroupBox12.SuspendLayout()
        Me.DecodeQrPanel15.SuspendLayout()
        Me.DecodeQrPanel1.SuspendLayout()
        Me.DecodeQrPanel12.SuspendLayout()
        Me.DecodeQrGroupBox2.SuspendLayout()
        Me.DecodeQrPanel13.SuspendLayout()
        Me.DecodeQrPanel7.SuspendLayout()
        Me.DecodeQrGroupBox1.SuspendLayout()
        Me.DecodeQrPanel8.SuspendLayout()
        Me.DecodeQrPanel10.SuspendLayout()
        Me.DecodeQrPanel9.SuspendLayout()
        Me.DecodeQrPanel16.SuspendLayout()
        Me.DecodeQrPanel4.SuspendLayout()
        Me.DecodeQrPanel6.SuspendLayout()
        Me.DecodeQrPanel5.SuspendLayout()
        Me.DecodeQrPanel3.SuspendLayout()
        Me.DecodeQrPanel2.SuspendLayout()
        Me.DecodeQrPanel11.SuspendLayout()
        ' The form's own suspension is the last one taken and is the last one lifted, at the very
        ' end of the method.
        Me.SuspendLayout()
        '
        'PanelDecodeQr
        '
        Me.PanelDecodeQr.Controls.Add(Me.DecodeQrPanel1)
        ' Siblings docked Top are stacked from the last-added control to the first.
        ' DecodeQrLabel1, added last, sits at y 0 and is 18 high. DecodeQrPanel2 comes next at y
        ' 18 and is 41 high, then DecodeQrPanel3 at 18+41=59, then DecodeQrPanel1 at 59+43=102.
        ' Swapping these Add calls swaps the rows on screen.
        Me.PanelDecodeQr.Controls.Add(Me.DecodeQrPanel3)
        Me.PanelDecodeQr.Controls.Add(Me.DecodeQrPanel2)
        Me.PanelDecodeQr.Controls.Add(Me.DecodeQrLabel1)
        ' PanelDecodeQr is not docked, so it keeps this fixed position and its 564x440 size. The
        ' stacked rows end at 102+308=410, which leaves 30 px empty at the bottom.
        Me.PanelDecodeQr.Location = New System.Drawing.Point(34, 32)
        Me.PanelDecodeQr.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelDecodeQr.Name = "PanelDecodeQr"
        Me.PanelDecodeQr.Size = New System.Drawing.Size(564, 440)
        Me.PanelDecodeQr.TabIndex = 35
        '
        'DecodeQrPanel14
        '
        Me.DecodeQrPanel14.AutoSize = True
        ' With AutoSize, this panel's height follows its group box plus the bottom padding:
        ' 64+8=72. The right padding of 13 makes the docked group box 564-13=551 wide. Because it
        ' was the first control added to DecodeQrPanel1, it is docked last and forms the bottom
        ' row, at y 226.
        Me.DecodeQrPanel14.Controls.Add(Me.DecodeQrGroupBox12)
        Me.DecodeQrPanel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel14.Location = New System.Drawing.Point(0, 226)
        Me.DecodeQrPanel14.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel14.Name = "DecodeQrPanel14"
        Me.DecodeQrPanel14.Padding = New System.Windows.Forms.Padding(0, 0, 13, 8)
        Me.DecodeQrPanel14.Size = New System.Drawing.Size(564, 72)
        Me.DecodeQrPanel14.TabIndex = 12
        '
        'DecodeQrGroupBox12
        '
        Me.DecodeQrGroupBox12.Controls.Add(Me.DecodeQrPanel15)
        ' The group box sets no Text. Instead, the undocked checkbox at (7,0) sits on the top edge
        ' of the frame and acts as its heading. The inner panel, docked Top, starts at y 25, below
        ' that heading and inside the group box's 4 px padding.
        Me.DecodeQrGroupBox12.Controls.Add(Me.chkDecodeQrSplitMark)
        Me.DecodeQrGroupBox12.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrGroupBox12.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrGroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrGroupBox12.Name = "DecodeQrGroupBox12"
        Me.DecodeQrGroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrGroupBox12.Size = New System.Drawing.Size(551, 64)
        Me.DecodeQrGroupBox12.TabIndex = 12
        ' With TabStop False the frame itself never takes focus, so Tab moves straight to the
        ' checkbox and the text box inside it.
        Me.DecodeQrGroupBox12.TabStop = False
        '
        'DecodeQrPanel15
        '
        Me.DecodeQrPanel15.Controls.Add(Me.txtDecodeQrSplitData)
        ' Inside this panel the label, added last, docks Left first and takes 88 px. The text box,
        ' docked Top, then fills the remaining width starting at x 88. Its width is 543 minus the
        ' 6 px right padding minus 88, which is 449.
        Me.DecodeQrPanel15.Controls.Add(Me.DecodeQrLabel14)
        Me.DecodeQrPanel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel15.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQrPanel15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel15.Name = "DecodeQrPanel15"
        Me.DecodeQrPanel15.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.DecodeQrPanel15.Size = New System.Drawing.Size(543, 33)
        ' In GroupBox12 the checkbox has TabIndex 5 and this panel has 6, so Tab reaches the
        ' checkbox before the split-data text box.
        Me.DecodeQrPanel15.TabIndex = 6
        '
        'txtDecodeQrSplitData
        '
        Me.txtDecodeQrSplitData.Dock = System.Windows.Forms.DockStyle.Top
        ' Fonts throughout are 9.75-point, with GDI character set 128 (Shift-JIS) so that the
        ' Japanese captions render with the intended glyph set.
        Me.txtDecodeQrSplitData.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrSplitData.Location = New System.Drawing.Point(88, 0)
        Me.txtDecodeQrSplitData.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrSplitData.Name = "txtDecodeQrSplitData"
        Me.txtDecodeQrSplitData.Size = New System.Drawing.Size(449, 27)
        Me.txtDecodeQrSplitData.TabIndex = 5
        '
        'DecodeQrLabel14
        '
        Me.DecodeQrLabel14.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel14.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel14.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrLabel14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel14.Name = "DecodeQrLabel14"
        ' The 6 px top padding pushes the caption down to line up with the text in the
        ' neighbouring box. The 13 px right padding keeps a gap before the text box. AutoSize is
        ' not set, so the label keeps its fixed 88x33 size.
        Me.DecodeQrLabel14.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQrLabel14.Size = New System.Drawing.Size(88, 33)
        Me.DecodeQrLabel14.TabIndex = 6
        ' The caption reads "split data".
        Me.DecodeQrLabel14.Text = "分割データ"
        '
        'chkDecodeQrSplitMark
        '
        Me.chkDecodeQrSplitMark.AutoSize = True
        ' An explicit Control-coloured background, with visual-style background turned off, paints
        ' an opaque strip behind the checkbox text. This strip covers the group box frame line
        ' that the checkbox sits on.
        Me.chkDecodeQrSplitMark.BackColor = System.Drawing.SystemColors.Control
        ' The checkbox headings use 9-point type, slightly smaller than the 9.75-point used by the
        ' fields below them.
        Me.chkDecodeQrSplitMark.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDecodeQrSplitMark.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQrSplitMark.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDecodeQrSplitMark.Name = "chkDecodeQrSplitMark"
        Me.chkDecodeQrSplitMark.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQrSplitMark.Size = New System.Drawing.Size(139, 22)
        Me.chkDecodeQrSplitMark.TabIndex = 5
        ' The caption reads "add split mark". Nothing in this method links the checkbox to
        ' enabling or disabling the text box beneath it.
        Me.chkDecodeQrSplitMark.Text = "分割マークをつける"
        Me.chkDecodeQrSplitMark.UseVisualStyleBackColor = False
        '
        'DecodeQrPanel1
        '
        Me.DecodeQrPanel1.Controls.Add(Me.DecodeQrPanel14)
        ' DecodeQrPanel1 stacks its rows in reverse order of these adds. DecodeQrPanel4 is at y 0
        ' and 43 high, DecodeQrPanel16 at 43 and 41 high, DecodeQrPanel7 at 84 and 72 high,
        ' DecodeQrPanel12 at 156 and 70 high, and DecodeQrPanel14 at 226.
        Me.DecodeQrPanel1.Controls.Add(Me.DecodeQrPanel12)
        Me.DecodeQrPanel1.Controls.Add(Me.DecodeQrPanel7)
        Me.DecodeQrPanel1.Controls.Add(Me.DecodeQrPanel16)
        Me.DecodeQrPanel1.Controls.Add(Me.DecodeQrPanel4)
        Me.DecodeQrPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel1.Location = New System.Drawing.Point(0, 102)
        Me.DecodeQrPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel1.Name = "DecodeQrPanel1"
        ' The height is fixed, not AutoSize, at 308. The rows total 226+72=298, so 10 px remain
        ' below the last row.
        Me.DecodeQrPanel1.Size = New System.Drawing.Size(564, 308)
        Me.DecodeQrPanel1.TabIndex = 3
        '
        'DecodeQrPanel12
        '
        Me.DecodeQrPanel12.Controls.Add(Me.DecodeQrGroupBox2)
        ' Unlike DecodeQrPanel7 and DecodeQrPanel14, this panel is not AutoSize. Its fixed height
        ' of 70 holds the 62 px group box plus the 4 px bottom padding, with 4 px to spare.
        Me.DecodeQrPanel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel12.Location = New System.Drawing.Point(0, 156)
        Me.DecodeQrPanel12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel12.Name = "DecodeQrPanel12"
        Me.DecodeQrPanel12.Padding = New System.Windows.Forms.Padding(0, 0, 13, 4)
        Me.DecodeQrPanel12.Size = New System.Drawing.Size(564, 70)
        Me.DecodeQrPanel12.TabIndex = 4
        '
        'DecodeQrGroupBox2
        '
        Me.DecodeQrGroupBox2.Controls.Add(Me.DecodeQrPanel13)
        ' This group box follows the same pattern as GroupBox12. The checkbox heading sits on the
        ' frame edge, and the input row is docked below it at y 25.
        Me.DecodeQrGroupBox2.Controls.Add(Me.chkDecodeQrSearchString)
        Me.DecodeQrGroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrGroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrGroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrGroupBox2.Name = "DecodeQrGroupBox2"
        Me.DecodeQrGroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrGroupBox2.Size = New System.Drawing.Size(551, 62)
        Me.DecodeQrGroupBox2.TabIndex = 12
        Me.DecodeQrGroupBox2.TabStop = False
        '
        'DecodeQrPanel13
        '
        Me.DecodeQrPanel13.Controls.Add(Me.txtDecodeQrSearchString)
        ' The label here is 142 px wide to fit the longer caption. That leaves the docked text box
        ' 543-6-142=395 px wide, starting at x 142.
        Me.DecodeQrPanel13.Controls.Add(Me.DecodeQrLabel11)
        Me.DecodeQrPanel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel13.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQrPanel13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel13.Name = "DecodeQrPanel13"
        Me.DecodeQrPanel13.Padding = New System.Windows.Forms.Padding(0, 0, 6, 0)
        Me.DecodeQrPanel13.Size = New System.Drawing.Size(543, 33)
        Me.DecodeQrPanel13.TabIndex = 6
        '
        'txtDecodeQrSearchString
        '
        Me.txtDecodeQrSearchString.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtDecodeQrSearchString.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrSearchString.Location = New System.Drawing.Point(142, 0)
        Me.txtDecodeQrSearchString.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrSearchString.Name = "txtDecodeQrSearchString"
        Me.txtDecodeQrSearchString.Size = New System.Drawing.Size(395, 27)
        Me.txtDecodeQrSearchString.TabIndex = 5
        '
        'DecodeQrLabel11
        '
        Me.DecodeQrLabel11.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel11.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel11.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrLabel11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel11.Name = "DecodeQrLabel11"
        Me.DecodeQrLabel11.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQrLabel11.Size = New System.Drawing.Size(142, 33)
        Me.DecodeQrLabel11.TabIndex = 6
        ' The caption reads "search string (regular expression)". Nothing in this method checks
        ' that the entered text is a valid pattern.
        Me.DecodeQrLabel11.Text = "検索文字(正規表現)"
        '
        'chkDecodeQrSearchString
        '
        Me.chkDecodeQrSearchString.AutoSize = True
        Me.chkDecodeQrSearchString.BackColor = System.Drawing.SystemColors.Control
        Me.chkDecodeQrSearchString.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDecodeQrSearchString.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQrSearchString.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDecodeQrSearchString.Name = "chkDecodeQrSearchString"
        Me.chkDecodeQrSearchString.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQrSearchString.Size = New System.Drawing.Size(139, 22)
        Me.chkDecodeQrSearchString.TabIndex = 5
        ' The caption reads "specify search string". Like the other heading checkboxes, it has
        ' TabIndex 5, below its sibling panel's 6, so it is reached first.
        Me.chkDecodeQrSearchString.Text = "検索文字を指定する"
        Me.chkDecodeQrSearchString.UseVisualStyleBackColor = False
        '
        'DecodeQrPanel7
        '
        Me.DecodeQrPanel7.AutoSize = True
        ' With AutoSize, the height is the group box's 68 plus the bottom padding of 4, giving 72.
        Me.DecodeQrPanel7.Controls.Add(Me.DecodeQrGroupBox1)
        Me.DecodeQrPanel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel7.Location = New System.Drawing.Point(0, 84)
        Me.DecodeQrPanel7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel7.Name = "DecodeQrPanel7"
        Me.DecodeQrPanel7.Padding = New System.Windows.Forms.Padding(0, 0, 13, 4)
        Me.DecodeQrPanel7.Size = New System.Drawing.Size(564, 72)
        Me.DecodeQrPanel7.TabIndex = 3
        '
        'DecodeQrGroupBox1
        '
        Me.DecodeQrGroupBox1.Controls.Add(Me.DecodeQrPanel8)
        ' The group box is 68 high so the 34 px range row, placed at y 25, fits inside with the
        ' padding.
        Me.DecodeQrGroupBox1.Controls.Add(Me.chkDecodeQrRange)
        Me.DecodeQrGroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrGroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrGroupBox1.Name = "DecodeQrGroupBox1"
        Me.DecodeQrGroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrGroupBox1.Size = New System.Drawing.Size(551, 68)
        Me.DecodeQrGroupBox1.TabIndex = 12
        Me.DecodeQrGroupBox1.TabStop = False
        '
        'DecodeQrPanel8
        '
        Me.DecodeQrPanel8.Controls.Add(Me.DecodeQrPanel10)
        ' The range row is split into two Left-docked halves. DecodeQrPanel9, added last, takes x
        ' 0 to 218 and holds the X fields. DecodeQrPanel10 starts at x 218, is 214 wide and holds
        ' the Y fields. Together they use 432 of the 543 px, and the rest stays empty.
        Me.DecodeQrPanel8.Controls.Add(Me.DecodeQrPanel9)
        Me.DecodeQrPanel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel8.Location = New System.Drawing.Point(4, 25)
        Me.DecodeQrPanel8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel8.Name = "DecodeQrPanel8"
        Me.DecodeQrPanel8.Size = New System.Drawing.Size(543, 34)
        Me.DecodeQrPanel8.TabIndex = 20
        '
        'DecodeQrPanel10
        '
        Me.DecodeQrPanel10.Controls.Add(Me.txtDecodeQrRangeEndY)
        ' Only DecodeQrLabel8 is docked in this half. The two boxes and the tilde label are placed
        ' by absolute Location, so they do not move if the label's width changes. The 13 px left
        ' padding puts the label at x 13, ending at 94. The start box follows at 98, the tilde at
        ' 138 and the end box at 163.
        Me.DecodeQrPanel10.Controls.Add(Me.DecodeQrLabel9)
        Me.DecodeQrPanel10.Controls.Add(Me.DecodeQrLabel8)
        Me.DecodeQrPanel10.Controls.Add(Me.txtDecodeQrRangeStartY)
        Me.DecodeQrPanel10.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrPanel10.Location = New System.Drawing.Point(218, 0)
        Me.DecodeQrPanel10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel10.Name = "DecodeQrPanel10"
        Me.DecodeQrPanel10.Padding = New System.Windows.Forms.Padding(13, 0, 0, 8)
        Me.DecodeQrPanel10.Size = New System.Drawing.Size(214, 34)
        Me.DecodeQrPanel10.TabIndex = 3
        '
        'txtDecodeQrRangeEndY
        '
        Me.txtDecodeQrRangeEndY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Tab order inside this half goes start Y (17), then the tilde label (18), then end Y
        ' (19). Labels take no focus, so Tab moves from start to end.
        Me.txtDecodeQrRangeEndY.Location = New System.Drawing.Point(163, 3)
        Me.txtDecodeQrRangeEndY.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrRangeEndY.Name = "txtDecodeQrRangeEndY"
        Me.txtDecodeQrRangeEndY.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQrRangeEndY.TabIndex = 19
        ' Right alignment keeps short numbers flush against the right edge of these narrow 36 px
        ' boxes.
        Me.txtDecodeQrRangeEndY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQrLabel9
        '
        Me.DecodeQrLabel9.AutoSize = True
        Me.DecodeQrLabel9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The y of -1, combined with the 4 px top padding, lines the tilde up with the box text.
        ' This label is not docked, so the value is applied as written.
        Me.DecodeQrLabel9.Location = New System.Drawing.Point(138, -1)
        Me.DecodeQrLabel9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel9.Name = "DecodeQrLabel9"
        Me.DecodeQrLabel9.Padding = New System.Windows.Forms.Padding(0, 4, 7, 0)
        Me.DecodeQrLabel9.Size = New System.Drawing.Size(29, 24)
        Me.DecodeQrLabel9.TabIndex = 18
        Me.DecodeQrLabel9.Text = "～"
        '
        'DecodeQrLabel8
        '
        Me.DecodeQrLabel8.AutoSize = True
        Me.DecodeQrLabel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel8.Location = New System.Drawing.Point(13, 0)
        Me.DecodeQrLabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel8.Name = "DecodeQrLabel8"
        Me.DecodeQrLabel8.Padding = New System.Windows.Forms.Padding(0, 6, 13, 0)
        Me.DecodeQrLabel8.Size = New System.Drawing.Size(81, 26)
        Me.DecodeQrLabel8.TabIndex = 11
        ' The caption reads "Y coordinate (%)".
        Me.DecodeQrLabel8.Text = "Y座標(%)"
        '
        'txtDecodeQrRangeStartY
        '
        Me.txtDecodeQrRangeStartY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrRangeStartY.Location = New System.Drawing.Point(98, 3)
        Me.txtDecodeQrRangeStartY.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrRangeStartY.Name = "txtDecodeQrRangeStartY"
        Me.txtDecodeQrRangeStartY.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQrRangeStartY.TabIndex = 17
        Me.txtDecodeQrRangeStartY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQrPanel9
        '
        Me.DecodeQrPanel9.Controls.Add(Me.txtDecodeQrRangeEndX)
        ' The X half mirrors the Y half but has no left padding. DecodeQrLabel6 is docked at x 0
        ' and is 82 wide. Start X is at 89, the tilde at 130 and end X at 156, all by absolute
        ' position.
        Me.DecodeQrPanel9.Controls.Add(Me.DecodeQrLabel7)
        Me.DecodeQrPanel9.Controls.Add(Me.txtDecodeQrRangeStartX)
        Me.DecodeQrPanel9.Controls.Add(Me.DecodeQrLabel6)
        Me.DecodeQrPanel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrPanel9.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrPanel9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel9.Name = "DecodeQrPanel9"
        Me.DecodeQrPanel9.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.DecodeQrPanel9.Size = New System.Drawing.Size(218, 34)
        Me.DecodeQrPanel9.TabIndex = 2
        '
        'txtDecodeQrRangeEndX
        '
        Me.txtDecodeQrRangeEndX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrRangeEndX.Location = New System.Drawing.Point(156, 3)
        Me.txtDecodeQrRangeEndX.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrRangeEndX.Name = "txtDecodeQrRangeEndX"
        Me.txtDecodeQrRangeEndX.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQrRangeEndX.TabIndex = 16
        ' DecodeQrPanel9 has TabIndex 2 and DecodeQrPanel10 has 3. Inside them the boxes are 14/16
        ' and 17/19. So Tab walks start X, end X, start Y, end Y.
        Me.txtDecodeQrRangeEndX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQrLabel7
        '
        Me.DecodeQrLabel7.AutoSize = True
        Me.DecodeQrLabel7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel7.Location = New System.Drawing.Point(130, -1)
        Me.DecodeQrLabel7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel7.Name = "DecodeQrLabel7"
        Me.DecodeQrLabel7.Padding = New System.Windows.Forms.Padding(0, 4, 7, 0)
        Me.DecodeQrLabel7.Size = New System.Drawing.Size(29, 24)
        Me.DecodeQrLabel7.TabIndex = 15
        Me.DecodeQrLabel7.Text = "～"
        '
        'txtDecodeQrRangeStartX
        '
        Me.txtDecodeQrRangeStartX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrRangeStartX.Location = New System.Drawing.Point(89, 3)
        Me.txtDecodeQrRangeStartX.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrRangeStartX.Name = "txtDecodeQrRangeStartX"
        Me.txtDecodeQrRangeStartX.Size = New System.Drawing.Size(36, 27)
        Me.txtDecodeQrRangeStartX.TabIndex = 14
        Me.txtDecodeQrRangeStartX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQrLabel6
        '
        Me.DecodeQrLabel6.AutoSize = True
        Me.DecodeQrLabel6.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel6.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrLabel6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel6.Name = "DecodeQrLabel6"
        Me.DecodeQrLabel6.Padding = New System.Windows.Forms.Padding(0, 6, 13, 0)
        Me.DecodeQrLabel6.Size = New System.Drawing.Size(82, 26)
        Me.DecodeQrLabel6.TabIndex = 12
        ' The caption reads "X coordinate (%)". Nothing here restricts the boxes to numbers or to
        ' the 0–100 range.
        Me.DecodeQrLabel6.Text = "X座標(%)"
        '
        'chkDecodeQrRange
        '
        Me.chkDecodeQrRange.AutoSize = True
        Me.chkDecodeQrRange.BackColor = System.Drawing.SystemColors.Control
        Me.chkDecodeQrRange.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDecodeQrRange.Location = New System.Drawing.Point(7, 0)
        Me.chkDecodeQrRange.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDecodeQrRange.Name = "chkDecodeQrRange"
        Me.chkDecodeQrRange.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkDecodeQrRange.Size = New System.Drawing.Size(103, 22)
        Me.chkDecodeQrRange.TabIndex = 5
        ' The caption reads "specify range". It heads GroupBox1 the same way the other checkboxes
        ' head their frames.
        Me.chkDecodeQrRange.Text = "範囲指定する"
        Me.chkDecodeQrRange.UseVisualStyleBackColor = False
        '
        'DecodeQrPanel16
        '
        Me.DecodeQrPanel16.Controls.Add(Me.cboDecodeCharSet)
        ' Both controls dock Left. The label, added last, takes x 0 and is 115 wide, and the combo
        ' box follows at x 115 with a width of 112. The 8 px top padding drops both to y 8, and
        ' the row height of 41 is 8 plus the label's 33.
        Me.DecodeQrPanel16.Controls.Add(Me.DecodeQrLabel15)
        Me.DecodeQrPanel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel16.Location = New System.Drawing.Point(0, 43)
        Me.DecodeQrPanel16.Name = "DecodeQrPanel16"
        Me.DecodeQrPanel16.Padding = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me.DecodeQrPanel16.Size = New System.Drawing.Size(564, 41)
        Me.DecodeQrPanel16.TabIndex = 2
        '
        'cboDecodeCharSet
        '
        Me.cboDecodeCharSet.Dock = System.Windows.Forms.DockStyle.Left
        ' DropDownList lets the user pick only from the list. This method adds no items, so the
        ' list is empty until it is filled.
        Me.cboDecodeCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecodeCharSet.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboDecodeCharSet.FormattingEnabled = True
        Me.cboDecodeCharSet.Location = New System.Drawing.Point(115, 8)
        Me.cboDecodeCharSet.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboDecodeCharSet.Name = "cboDecodeCharSet"
        Me.cboDecodeCharSet.Size = New System.Drawing.Size(112, 28)
        Me.cboDecodeCharSet.TabIndex = 7
        '
        'DecodeQrLabel15
        '
        Me.DecodeQrLabel15.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel15.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel15.Location = New System.Drawing.Point(0, 8)
        Me.DecodeQrLabel15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel15.Name = "DecodeQrLabel15"
        Me.DecodeQrLabel15.Padding = New System.Windows.Forms.Padding(0, 4, 13, 8)
        Me.DecodeQrLabel15.Size = New System.Drawing.Size(115, 33)
        Me.DecodeQrLabel15.TabIndex = 8
        ' The caption reads "character code". Its 115 px width matches the labels of the page and
        ' open-process rows, so their fields start at the same x.
        Me.DecodeQrLabel15.Text = "文字コード"
        '
        'DecodeQrPanel4
        '
        Me.DecodeQrPanel4.Controls.Add(Me.DecodeQrPanel6)
        ' This row holds two Left-docked halves. DecodeQrPanel5, added last, sits at x 0 and is
        ' 270 wide. DecodeQrPanel6 sits at x 270 and is 265 wide.
        Me.DecodeQrPanel4.Controls.Add(Me.DecodeQrPanel5)
        Me.DecodeQrPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel4.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrPanel4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel4.Name = "DecodeQrPanel4"
        Me.DecodeQrPanel4.Size = New System.Drawing.Size(564, 43)
        Me.DecodeQrPanel4.TabIndex = 1
        '
        'DecodeQrPanel6
        '
        Me.DecodeQrPanel6.Controls.Add(Me.txtDecodeQrMaximunDetection)
        ' The label docks Left inside the 13 px left padding, so it starts at x 13 and is 100
        ' wide. The text box is not docked and is placed at an absolute (107, 10).
        Me.DecodeQrPanel6.Controls.Add(Me.DecodeQrLabel5)
        Me.DecodeQrPanel6.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrPanel6.Location = New System.Drawing.Point(270, 0)
        Me.DecodeQrPanel6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel6.Name = "DecodeQrPanel6"
        Me.DecodeQrPanel6.Padding = New System.Windows.Forms.Padding(13, 8, 0, 8)
        Me.DecodeQrPanel6.Size = New System.Drawing.Size(265, 43)
        Me.DecodeQrPanel6.TabIndex = 3
        '
        'txtDecodeQrMaximunDetection
        '
        Me.txtDecodeQrMaximunDetection.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrMaximunDetection.Location = New System.Drawing.Point(107, 10)
        Me.txtDecodeQrMaximunDetection.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrMaximunDetection.Name = "txtDecodeQrMaximunDetection"
        Me.txtDecodeQrMaximunDetection.Size = New System.Drawing.Size(57, 27)
        Me.txtDecodeQrMaximunDetection.TabIndex = 13
        ' This box is right-aligned like the other numeric-looking fields. Its 57 px width is
        ' wider than the range boxes.
        Me.txtDecodeQrMaximunDetection.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQrLabel5
        '
        Me.DecodeQrLabel5.AutoSize = True
        Me.DecodeQrLabel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel5.Location = New System.Drawing.Point(13, 8)
        Me.DecodeQrLabel5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel5.Name = "DecodeQrLabel5"
        Me.DecodeQrLabel5.Padding = New System.Windows.Forms.Padding(0, 6, 13, 0)
        Me.DecodeQrLabel5.Size = New System.Drawing.Size(100, 26)
        Me.DecodeQrLabel5.TabIndex = 11
        ' The caption reads "maximum detection count".
        Me.DecodeQrLabel5.Text = "最大検出個数"
        '
        'DecodeQrPanel5
        '
        Me.DecodeQrPanel5.Controls.Add(Me.DecodeQrLabel10)
        ' DecodeQrLabel4 docks Left at x 0 and is 87 wide. DecodeQrLabel10 docks Right, so it
        ' lands at 270-35=235. The undocked text box sits at x 115 and is 112 wide, ending at 227,
        ' which leaves an 8 px gap before the unit label.
        Me.DecodeQrPanel5.Controls.Add(Me.txtDecodeQrResolution)
        Me.DecodeQrPanel5.Controls.Add(Me.DecodeQrLabel4)
        Me.DecodeQrPanel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrPanel5.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrPanel5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel5.Name = "DecodeQrPanel5"
        Me.DecodeQrPanel5.Padding = New System.Windows.Forms.Padding(0, 8, 0, 8)
        Me.DecodeQrPanel5.Size = New System.Drawing.Size(270, 43)
        Me.DecodeQrPanel5.TabIndex = 2
        '
        'DecodeQrLabel10
        '
        Me.DecodeQrLabel10.AutoSize = True
        ' Docking this label Right keeps the "dpi" unit at the panel's right edge, whatever the
        ' other controls' widths are.
        Me.DecodeQrLabel10.Dock = System.Windows.Forms.DockStyle.Right
        Me.DecodeQrLabel10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel10.Location = New System.Drawing.Point(235, 8)
        Me.DecodeQrLabel10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel10.Name = "DecodeQrLabel10"
        Me.DecodeQrLabel10.Padding = New System.Windows.Forms.Padding(0, 6, 7, 0)
        Me.DecodeQrLabel10.Size = New System.Drawing.Size(35, 26)
        Me.DecodeQrLabel10.TabIndex = 15
        Me.DecodeQrLabel10.Text = "dpi"
        '
        'txtDecodeQrResolution
        '
        Me.txtDecodeQrResolution.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrResolution.Location = New System.Drawing.Point(115, 10)
        Me.txtDecodeQrResolution.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrResolution.Name = "txtDecodeQrResolution"
        Me.txtDecodeQrResolution.Size = New System.Drawing.Size(112, 27)
        Me.txtDecodeQrResolution.TabIndex = 14
        Me.txtDecodeQrResolution.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DecodeQrLabel4
        '
        Me.DecodeQrLabel4.AutoSize = True
        Me.DecodeQrLabel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel4.Location = New System.Drawing.Point(0, 8)
        Me.DecodeQrLabel4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel4.Name = "DecodeQrLabel4"
        Me.DecodeQrLabel4.Padding = New System.Windows.Forms.Padding(0, 6, 13, 0)
        Me.DecodeQrLabel4.Size = New System.Drawing.Size(87, 26)
        Me.DecodeQrLabel4.TabIndex = 12
        ' The caption reads "output resolution". The value is entered as free text beside the
        ' "dpi" unit label.
        Me.DecodeQrLabel4.Text = "出力解像度"
        '
        'DecodeQrPanel3
        '
        Me.DecodeQrPanel3.Controls.Add(Me.txtDecodeQrPage)
        ' The label, added last, docks Left and is 115 wide. The text box docks Top in the
        ' remaining space, giving 564-13-115=436 px. The 8 px top padding drops both controls to y
        ' 8.
        Me.DecodeQrPanel3.Controls.Add(Me.DecodeQrLabel3)
        Me.DecodeQrPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel3.Location = New System.Drawing.Point(0, 59)
        Me.DecodeQrPanel3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel3.Name = "DecodeQrPanel3"
        Me.DecodeQrPanel3.Padding = New System.Windows.Forms.Padding(0, 8, 13, 0)
        Me.DecodeQrPanel3.Size = New System.Drawing.Size(564, 43)
        Me.DecodeQrPanel3.TabIndex = 2
        '
        'txtDecodeQrPage
        '
        Me.txtDecodeQrPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtDecodeQrPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecodeQrPage.Location = New System.Drawing.Point(115, 8)
        Me.txtDecodeQrPage.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtDecodeQrPage.Name = "txtDecodeQrPage"
        Me.txtDecodeQrPage.Size = New System.Drawing.Size(436, 27)
        Me.txtDecodeQrPage.TabIndex = 5
        '
        'DecodeQrLabel3
        '
        Me.DecodeQrLabel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel3.Location = New System.Drawing.Point(0, 8)
        Me.DecodeQrLabel3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel3.Name = "DecodeQrLabel3"
        Me.DecodeQrLabel3.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQrLabel3.Size = New System.Drawing.Size(115, 35)
        Me.DecodeQrLabel3.TabIndex = 6
        ' The caption reads "page". The text box accepts free text, and this method enforces no
        ' page-number format.
        Me.DecodeQrLabel3.Text = "ページ"
        '
        'DecodeQrPanel2
        '
        Me.DecodeQrPanel2.AutoSize = True
        ' With AutoSize, the height is the 10 px top padding plus DecodeQrPanel11's 31, giving 41.
        Me.DecodeQrPanel2.Controls.Add(Me.DecodeQrPanel11)
        Me.DecodeQrPanel2.Controls.Add(Me.DecodeQrLabel2)
        Me.DecodeQrPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel2.Location = New System.Drawing.Point(0, 18)
        Me.DecodeQrPanel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel2.Name = "DecodeQrPanel2"
        Me.DecodeQrPanel2.Padding = New System.Windows.Forms.Padding(0, 10, 13, 0)
        Me.DecodeQrPanel2.Size = New System.Drawing.Size(564, 41)
        Me.DecodeQrPanel2.TabIndex = 1
        '
        'DecodeQrPanel11
        '
        Me.DecodeQrPanel11.Controls.Add(Me.cboDecodeQrOpenReference)
        ' This panel docks Top to the right of the 115 px label, which gives it a width of 436.
        ' Its 8 px bottom padding keeps a gap below the combo box that fills it.
        Me.DecodeQrPanel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrPanel11.Location = New System.Drawing.Point(115, 10)
        Me.DecodeQrPanel11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DecodeQrPanel11.Name = "DecodeQrPanel11"
        Me.DecodeQrPanel11.Padding = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.DecodeQrPanel11.Size = New System.Drawing.Size(436, 31)
        Me.DecodeQrPanel11.TabIndex = 5
        '
        'cboDecodeQrOpenReference
        '
        Me.cboDecodeQrOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList allows only listed entries, and no items are added in this method.
        Me.cboDecodeQrOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDecodeQrOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboDecodeQrOpenReference.FormattingEnabled = True
        Me.cboDecodeQrOpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboDecodeQrOpenReference.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboDecodeQrOpenReference.Name = "cboDecodeQrOpenReference"
        Me.cboDecodeQrOpenReference.Size = New System.Drawing.Size(436, 28)
        Me.cboDecodeQrOpenReference.TabIndex = 2
        '
        'DecodeQrLabel2
        '
        Me.DecodeQrLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.DecodeQrLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel2.Location = New System.Drawing.Point(0, 10)
        Me.DecodeQrLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel2.Name = "DecodeQrLabel2"
        Me.DecodeQrLabel2.Padding = New System.Windows.Forms.Padding(0, 6, 13, 8)
        Me.DecodeQrLabel2.Size = New System.Drawing.Size(115, 31)
        Me.DecodeQrLabel2.TabIndex = 4
        ' The caption reads "open process name".
        Me.DecodeQrLabel2.Text = "オープン処理名"
        '
        'DecodeQrLabel1
        '
        Me.DecodeQrLabel1.BackColor = System.Drawing.Color.Gray
        Me.DecodeQrLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DecodeQrLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DecodeQrLabel1.Location = New System.Drawing.Point(0, 0)
        Me.DecodeQrLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DecodeQrLabel1.Name = "DecodeQrLabel1"
        Me.DecodeQrLabel1.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.DecodeQrLabel1.Size = New System.Drawing.Size(564, 18)
        Me.DecodeQrLabel1.TabIndex = 11
        Me.DecodeQrLabel1.Text = "QRコード読み取り"
        ' The text is centred vertically and starts 7 px in from the left, because of the left
        ' padding.
        Me.DecodeQrLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelDecodeQr)
        ' Every container suspended at the start is resumed here. ResumeLayout(False) only lifts
        ' the suspension without laying out immediately. The paired PerformLayout calls then run a
        ' layout pass on those containers at once.
        Me.PanelDecodeQr.ResumeLayout(False)
        Me.PanelDecodeQr.PerformLayout()
        Me.DecodeQrPanel14.ResumeLayout(False)
        Me.DecodeQrGroupBox12.ResumeLayout(False)
        Me.DecodeQrGroupBox12.PerformLayout()
        Me.DecodeQrPanel15.ResumeLayout(False)
        Me.DecodeQrPanel15.PerformLayout()
        Me.DecodeQrPanel1.ResumeLayout(False)
        Me.DecodeQrPanel1.PerformLayout()
        Me.DecodeQrPanel12.ResumeLayout(False)
        Me.DecodeQrGroupBox2.ResumeLayout(False)
        Me.DecodeQrGroupBox2.PerformLayout()
        Me.DecodeQrPanel13.ResumeLayout(False)
        Me.DecodeQrPanel13.PerformLayout()
        Me.DecodeQrPanel7.ResumeLayout(False)
        Me.DecodeQrGroupBox1.ResumeLayout(False)
        Me.DecodeQrGroupBox1.PerformLayout()
        Me.DecodeQrPanel8.ResumeLayout(False)
        Me.DecodeQrPanel10.ResumeLayout(False)
        Me.DecodeQrPanel10.PerformLayout()
        Me.DecodeQrPanel9.ResumeLayout(False)
        Me.DecodeQrPanel9.PerformLayout()
        Me.DecodeQrPanel16.ResumeLayout(False)
        Me.DecodeQrPanel4.ResumeLayout(False)
        Me.DecodeQrPanel6.ResumeLayout(False)
        Me.DecodeQrPanel6.PerformLayout()
        Me.DecodeQrPanel5.ResumeLayout(False)
        Me.DecodeQrPanel5.PerformLayout()
        Me.DecodeQrPanel3.ResumeLayout(False)
        Me.DecodeQrPanel3.PerformLayout()
        Me.DecodeQrPanel2.ResumeLayout(False)
        Me.DecodeQrPanel11.ResumeLayout(False)
        ' The form's suspension is lifted last, after all nested containers have been resumed, so
        ' the form-level layout sees the final tree.
        Me.ResumeLayout(False)

    End Sub

End Class
