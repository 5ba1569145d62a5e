' Builds the settings page for pasting a rectangle annotation: it creates the page's controls,
' nests them in docked panels inside PanelPasteAnnoRect, and attaches that panel to
' SplitContainer1.Panel2. The work runs in phases that must stay in order: create every control,
' suspend layout on each container, set properties and parent-child links, then resume layout.
' Docking decides where each control ends up; the stored Location values equal what docking
' computes, so they can be used to check edits to sizes. The page holds rows for an open-process
' choice, a page, X/Y position, origin and flags, width/height, and border and fill styles.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls are stored in class fields, so other members of the form can read them once
    ''' this has run. This method does not create PanelPasteAnnoRect or SplitContainer1; both are
    ''' reached through Me and must already hold instances when it is called, or the first use
    ''' raises a NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelPasteAnnoRect()
        ' Every New comes before any SuspendLayout, because a control must exist before its layout
        ' can be suspended or its properties set.
        Panel173 = New System.Windows.Forms.Panel()
        GroupBoxPasteAnnoRect1 = New System.Windows.Forms.GroupBox()
        Panel187 = New System.Windows.Forms.Panel()
        Panel188 = New System.Windows.Forms.Panel()
        txtPasteAnnoRectBorderWidth = New System.Windows.Forms.TextBox()
        Label138 = New System.Windows.Forms.Label()
        Panel189 = New System.Windows.Forms.Panel()
        Panel190 = New System.Windows.Forms.Panel()
        cboPasteAnnoRectBorderColor = New System.Windows.Forms.ComboBox()
        panelPasteAnnoRectBorderColor = New System.Windows.Forms.Panel()
        Label139 = New System.Windows.Forms.Label()
        chkPasteAnnoRectBorder = New System.Windows.Forms.CheckBox()
        GroupBoxPasteAnnoRect2 = New System.Windows.Forms.GroupBox()
        Panel185 = New System.Windows.Forms.Panel()
        Panel186 = New System.Windows.Forms.Panel()
        chkPasteAnnoRectFillTransparent = New System.Windows.Forms.CheckBox()
        Panel192 = New System.Windows.Forms.Panel()
        Panel193 = New System.Windows.Forms.Panel()
        cboPasteAnnoRectFillColor = New System.Windows.Forms.ComboBox()
        panelPasteAnnoRectFillColor = New System.Windows.Forms.Panel()
        Label140 = New System.Windows.Forms.Label()
        chkPasteAnnoRectFill = New System.Windows.Forms.CheckBox()
        Panel179 = New System.Windows.Forms.Panel()
        Panel180 = New System.Windows.Forms.Panel()
        txtPasteAnnoRectHeight = New System.Windows.Forms.TextBox()
        Label131 = New System.Windows.Forms.Label()
        Panel184 = New System.Windows.Forms.Panel()
        txtPasteAnnoRectWidth = New System.Windows.Forms.TextBox()
        Label136 = New System.Windows.Forms.Label()
        Panel174 = New System.Windows.Forms.Panel()
        chkPasteAnnoRectInside = New System.Windows.Forms.CheckBox()
        chkPasteAnnoRectHold = New System.Windows.Forms.CheckBox()
        Panel175 = New System.Windows.Forms.Panel()
        cboPasteAnnoRectBasePoint = New System.Windows.Forms.ComboBox()
        Label128 = New System.Windows.Forms.Label()
        Panel176 = New System.Windows.Forms.Panel()
        Panel177 = New System.Windows.Forms.Panel()
        txtPasteAnnoRectY = New System.Windows.Forms.TextBox()
        Label129 = New System.Windows.Forms.Label()
        Panel178 = New System.Windows.Forms.Panel()
        txtPasteAnnoRectX = New System.Windows.Forms.TextBox()
        Label130 = New System.Windows.Forms.Label()
        Panel181 = New System.Windows.Forms.Panel()
        txtPasteAnnoRectPage = New System.Windows.Forms.TextBox()
        Label132 = New System.Windows.Forms.Label()
        Panel182 = New System.Windows.Forms.Panel()
        Panel183 = New System.Windows.Forms.Panel()
        cboPasteAnnoRectOpenReference = New System.Windows.Forms.ComboBox()
        Label133 = New System.Windows.Forms.Label()
        Label134 = New System.Windows.Forms.Label()
        ' Layout is suspended on each container that will receive children, so adding controls and
        ' changing Dock, Padding and Size does not re-run docking after every line; the tree is
        ' laid out when layout resumes at the end.
        Me.PanelPasteAnnoRect.SuspendLayout()
        Panel173.SuspendLayout()
        GroupBoxPasteAnnoRect1.SuspendLayout()
        Panel187.SuspendLayout()
        Panel188.SuspendLayout()
        Panel189.SuspendLayout()
        Panel190.SuspendLayout()
        GroupBoxPasteAnnoRect2.SuspendLayout()
        Panel185.SuspendLayout()
        Panel186.SuspendLayout()
        Panel192.SuspendLayout()
        Panel193.SuspendLayout()
        Panel179.SuspendLayout()
        Panel180.SuspendLayout()
        Panel184.SuspendLayout()
        Panel174.SuspendLayout()
        Panel175.SuspendLayout()
        Panel176.SuspendLayout()
        Panel177.SuspendLayout()
        Panel178.SuspendLayout()
        Panel181.SuspendLayout()
        Panel182.SuspendLayout()
        Panel183.SuspendLayout()
        ' The form itself is suspended last and resumed last, so its suspension brackets all the
        ' nested work.
        Me.SuspendLayout()
        '
        'PanelPasteAnnoRect
        '
        Me.PanelPasteAnnoRect.Controls.Add(Panel173)
        Me.PanelPasteAnnoRect.Controls.Add(Panel179)
        Me.PanelPasteAnnoRect.Controls.Add(Panel174)
        Me.PanelPasteAnnoRect.Controls.Add(Panel176)
        Me.PanelPasteAnnoRect.Controls.Add(Panel181)
        Me.PanelPasteAnnoRect.Controls.Add(Panel182)
        Me.PanelPasteAnnoRect.Controls.Add(Label134)
        ' Font is set here and again on most children; the explicit value on each child keeps it
        ' fixed even if a parent's font later changes. The last argument is the character-set byte
        ' the Font constructor takes.
        Me.PanelPasteAnnoRect.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The panel is placed at a fixed point inside SplitContainer1.Panel2, not docked, so its
        ' size does not follow the splitter.
        Me.PanelPasteAnnoRect.Location = New System.Drawing.Point(52, 42)
        Me.PanelPasteAnnoRect.Name = "PanelPasteAnnoRect"
        ' Stacked row heights sum to 18+44+37+38+38+38+151 = 364, which leaves 46 of the 410
        ' pixels empty at the bottom.
        Me.PanelPasteAnnoRect.Size = New System.Drawing.Size(569, 410)
        Me.PanelPasteAnnoRect.TabIndex = 50
        '
        'Panel173
        '
        Panel173.Controls.Add(GroupBoxPasteAnnoRect2)
        Panel173.Controls.Add(GroupBoxPasteAnnoRect1)
        Panel173.Dock = System.Windows.Forms.DockStyle.Top
        ' y=213 is the sum of the six rows docked above: 18+44+37+38+38+38.
        Panel173.Location = New System.Drawing.Point(0, 213)
        Panel173.Name = "Panel173"
        ' Padding of 5 on the left and 10 on the right narrows the docked group boxes to 569-5-10
        ' = 554 pixels, starting at x=5.
        Panel173.Padding = New System.Windows.Forms.Padding(5, 0, 10, 0)
        ' Height 151 holds both 72-pixel group boxes (144) plus 7 pixels of slack.
        Panel173.Size = New System.Drawing.Size(569, 151)
        Panel173.TabIndex = 23
        '
        'GroupBoxPasteAnnoRect1
        '
        GroupBoxPasteAnnoRect1.Controls.Add(Panel187)
        GroupBoxPasteAnnoRect1.Controls.Add(chkPasteAnnoRectBorder)
        GroupBoxPasteAnnoRect1.Dock = System.Windows.Forms.DockStyle.Top
        GroupBoxPasteAnnoRect1.Location = New System.Drawing.Point(5, 0)
        GroupBoxPasteAnnoRect1.Name = "GroupBoxPasteAnnoRect1"
        GroupBoxPasteAnnoRect1.Size = New System.Drawing.Size(554, 72)
        GroupBoxPasteAnnoRect1.TabIndex = 21
        GroupBoxPasteAnnoRect1.TabStop = False
        '
        'Panel187
        '
        Panel187.Controls.Add(Panel188)
        Panel187.Controls.Add(Panel189)
        Panel187.Dock = System.Windows.Forms.DockStyle.Top
        Panel187.Location = New System.Drawing.Point(3, 23)
        Panel187.Name = "Panel187"
        Panel187.Size = New System.Drawing.Size(548, 38)
        Panel187.TabIndex = 18
        '
        'Panel188
        '
        Panel188.Controls.Add(txtPasteAnnoRectBorderWidth)
        Panel188.Controls.Add(Label138)
        Panel188.Dock = System.Windows.Forms.DockStyle.Left
        Panel188.Location = New System.Drawing.Point(200, 0)
        Panel188.Name = "Panel188"
        ' A vertical padding of 5 on a 38-pixel row leaves 28 pixels of height, enough for the
        ' 27-pixel text box.
        Panel188.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Panel188.Size = New System.Drawing.Size(210, 38)
        Panel188.TabIndex = 3
        '
        'txtPasteAnnoRectBorderWidth
        '
        txtPasteAnnoRectBorderWidth.Dock = System.Windows.Forms.DockStyle.Fill
        txtPasteAnnoRectBorderWidth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        txtPasteAnnoRectBorderWidth.Location = New System.Drawing.Point(115, 5)
        txtPasteAnnoRectBorderWidth.Name = "txtPasteAnnoRectBorderWidth"
        txtPasteAnnoRectBorderWidth.Size = New System.Drawing.Size(95, 27)
        txtPasteAnnoRectBorderWidth.TabIndex = 12
        '
        'Label138
        '
        Label138.AutoSize = True
        Label138.Dock = System.Windows.Forms.DockStyle.Left
        Label138.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label138.Location = New System.Drawing.Point(10, 5)
        Label138.Name = "Label138"
        Label138.Padding = New System.Windows.Forms.Padding(0, 5, 26, 0)
        Label138.Size = New System.Drawing.Size(105, 25)
        Label138.TabIndex = 11
        ' The caption gives this width in points, while the size and position rows on this page
        ' are labelled in millimetres.
        Label138.Text = "線幅(Point)"
        '
        'Panel189
        '
        Panel189.Controls.Add(Panel190)
        Panel189.Controls.Add(panelPasteAnnoRectBorderColor)
        Panel189.Controls.Add(Label139)
        Panel189.Dock = System.Windows.Forms.DockStyle.Left
        Panel189.Location = New System.Drawing.Point(0, 0)
        Panel189.Name = "Panel189"
        Panel189.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Panel189.Size = New System.Drawing.Size(200, 38)
        Panel189.TabIndex = 2
        '
        'Panel190
        '
        Panel190.Controls.Add(cboPasteAnnoRectBorderColor)
        Panel190.Dock = System.Windows.Forms.DockStyle.Fill
        Panel190.Location = New System.Drawing.Point(97, 5)
        Panel190.Name = "Panel190"
        Panel190.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Panel190.Size = New System.Drawing.Size(103, 28)
        Panel190.TabIndex = 13
        '
        'cboPasteAnnoRectBorderColor
        '
        cboPasteAnnoRectBorderColor.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList lets the user choose only from the list and never type a value; no items
        ' are added in this method, so the list is empty until it is filled.
        cboPasteAnnoRectBorderColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboPasteAnnoRectBorderColor.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        cboPasteAnnoRectBorderColor.FormattingEnabled = True
        cboPasteAnnoRectBorderColor.Location = New System.Drawing.Point(10, 0)
        cboPasteAnnoRectBorderColor.Name = "cboPasteAnnoRectBorderColor"
        cboPasteAnnoRectBorderColor.Size = New System.Drawing.Size(93, 28)
        cboPasteAnnoRectBorderColor.TabIndex = 12
        '
        'panelPasteAnnoRectBorderColor
        '
        panelPasteAnnoRectBorderColor.BackColor = System.Drawing.Color.Black
        panelPasteAnnoRectBorderColor.Dock = System.Windows.Forms.DockStyle.Left
        panelPasteAnnoRectBorderColor.ForeColor = System.Drawing.SystemColors.ControlText
        panelPasteAnnoRectBorderColor.Location = New System.Drawing.Point(59, 5)
        panelPasteAnnoRectBorderColor.Name = "panelPasteAnnoRectBorderColor"
        panelPasteAnnoRectBorderColor.Size = New System.Drawing.Size(38, 28)
        panelPasteAnnoRectBorderColor.TabIndex = 12
        '
        'Label139
        '
        Label139.Dock = System.Windows.Forms.DockStyle.Left
        Label139.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label139.Location = New System.Drawing.Point(0, 5)
        Label139.Name = "Label139"
        Label139.Padding = New System.Windows.Forms.Padding(0, 5, 11, 0)
        Label139.Size = New System.Drawing.Size(59, 28)
        Label139.TabIndex = 11
        Label139.Text = "線色"
        '
        'chkPasteAnnoRectBorder
        '
        chkPasteAnnoRectBorder.AutoSize = True
        chkPasteAnnoRectBorder.BackColor = System.Drawing.SystemColors.Control
        chkPasteAnnoRectBorder.Location = New System.Drawing.Point(8, 0)
        chkPasteAnnoRectBorder.Name = "chkPasteAnnoRectBorder"
        chkPasteAnnoRectBorder.Size = New System.Drawing.Size(119, 24)
        chkPasteAnnoRectBorder.TabIndex = 0
        chkPasteAnnoRectBorder.Text = "枠線を表示する"
        chkPasteAnnoRectBorder.UseVisualStyleBackColor = False
        '
        'GroupBoxPasteAnnoRect2
        '
        GroupBoxPasteAnnoRect2.Controls.Add(Panel185)
        GroupBoxPasteAnnoRect2.Controls.Add(chkPasteAnnoRectFill)
        GroupBoxPasteAnnoRect2.Dock = System.Windows.Forms.DockStyle.Top
        ' y=72 is the height of GroupBoxPasteAnnoRect1, which docked above it.
        GroupBoxPasteAnnoRect2.Location = New System.Drawing.Point(5, 72)
        GroupBoxPasteAnnoRect2.Name = "GroupBoxPasteAnnoRect2"
        GroupBoxPasteAnnoRect2.Size = New System.Drawing.Size(554, 72)
        GroupBoxPasteAnnoRect2.TabIndex = 22
        GroupBoxPasteAnnoRect2.TabStop = False
        '
        'Panel185
        '
        Panel185.Controls.Add(Panel186)
        Panel185.Controls.Add(Panel192)
        Panel185.Dock = System.Windows.Forms.DockStyle.Top
        Panel185.Location = New System.Drawing.Point(3, 23)
        Panel185.Name = "Panel185"
        Panel185.Size = New System.Drawing.Size(548, 38)
        Panel185.TabIndex = 18
        '
        'Panel186
        '
        Panel186.Controls.Add(chkPasteAnnoRectFillTransparent)
        Panel186.Dock = System.Windows.Forms.DockStyle.Left
        Panel186.Location = New System.Drawing.Point(200, 0)
        Panel186.Name = "Panel186"
        Panel186.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Panel186.Size = New System.Drawing.Size(210, 38)
        Panel186.TabIndex = 3
        '
        'chkPasteAnnoRectFillTransparent
        '
        chkPasteAnnoRectFillTransparent.AutoSize = True
        chkPasteAnnoRectFillTransparent.BackColor = System.Drawing.SystemColors.Control
        chkPasteAnnoRectFillTransparent.Location = New System.Drawing.Point(14, 7)
        chkPasteAnnoRectFillTransparent.Name = "chkPasteAnnoRectFillTransparent"
        chkPasteAnnoRectFillTransparent.Size = New System.Drawing.Size(106, 24)
        chkPasteAnnoRectFillTransparent.TabIndex = 21
        chkPasteAnnoRectFillTransparent.Text = "透過色にする"
        chkPasteAnnoRectFillTransparent.UseVisualStyleBackColor = False
        '
        'Panel192
        '
        Panel192.Controls.Add(Panel193)
        Panel192.Controls.Add(panelPasteAnnoRectFillColor)
        Panel192.Controls.Add(Label140)
        Panel192.Dock = System.Windows.Forms.DockStyle.Left
        Panel192.Location = New System.Drawing.Point(0, 0)
        Panel192.Name = "Panel192"
        Panel192.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Panel192.Size = New System.Drawing.Size(200, 38)
        Panel192.TabIndex = 2
        '
        'Panel193
        '
        Panel193.Controls.Add(cboPasteAnnoRectFillColor)
        Panel193.Dock = System.Windows.Forms.DockStyle.Fill
        Panel193.Location = New System.Drawing.Point(97, 5)
        Panel193.Name = "Panel193"
        Panel193.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Panel193.Size = New System.Drawing.Size(103, 28)
        Panel193.TabIndex = 13
        '
        'cboPasteAnnoRectFillColor
        '
        cboPasteAnnoRectFillColor.Dock = System.Windows.Forms.DockStyle.Fill
        cboPasteAnnoRectFillColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboPasteAnnoRectFillColor.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        cboPasteAnnoRectFillColor.FormattingEnabled = True
        cboPasteAnnoRectFillColor.Location = New System.Drawing.Point(10, 0)
        cboPasteAnnoRectFillColor.Name = "cboPasteAnnoRectFillColor"
        cboPasteAnnoRectFillColor.Size = New System.Drawing.Size(93, 28)
        cboPasteAnnoRectFillColor.TabIndex = 12
        '
        'panelPasteAnnoRectFillColor
        '
        panelPasteAnnoRectFillColor.BackColor = System.Drawing.Color.Black
        panelPasteAnnoRectFillColor.Dock = System.Windows.Forms.DockStyle.Left
        panelPasteAnnoRectFillColor.ForeColor = System.Drawing.SystemColors.ControlText
        panelPasteAnnoRectFillColor.Location = New System.Drawing.Point(59, 5)
        panelPasteAnnoRectFillColor.Name = "panelPasteAnnoRectFillColor"
        panelPasteAnnoRectFillColor.Size = New System.Drawing.Size(38, 28)
        panelPasteAnnoRectFillColor.TabIndex = 12
        '
        'Label140
        '
        Label140.AutoSize = True
        Label140.Dock = System.Windows.Forms.DockStyle.Left
        Label140.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label140.Location = New System.Drawing.Point(0, 5)
        Label140.Name = "Label140"
        Label140.Padding = New System.Windows.Forms.Padding(0, 5, 11, 0)
        Label140.Size = New System.Drawing.Size(59, 25)
        Label140.TabIndex = 11
        Label140.Text = "内部色"
        '
        'chkPasteAnnoRectFill
        '
        chkPasteAnnoRectFill.AutoSize = True
        chkPasteAnnoRectFill.BackColor = System.Drawing.SystemColors.Control
        chkPasteAnnoRectFill.Location = New System.Drawing.Point(8, 0)
        chkPasteAnnoRectFill.Name = "chkPasteAnnoRectFill"
        chkPasteAnnoRectFill.Size = New System.Drawing.Size(119, 24)
        chkPasteAnnoRectFill.TabIndex = 0
        chkPasteAnnoRectFill.Text = "塗りつぶしする"
        chkPasteAnnoRectFill.UseVisualStyleBackColor = False
        '
        'Panel179
        '
        Panel179.Controls.Add(Panel180)
        Panel179.Controls.Add(Panel184)
        Panel179.Dock = System.Windows.Forms.DockStyle.Top
        Panel179.Location = New System.Drawing.Point(0, 175)
        Panel179.Name = "Panel179"
        Panel179.Size = New System.Drawing.Size(569, 38)
        Panel179.TabIndex = 19
        '
        'Panel180
        '
        Panel180.Controls.Add(txtPasteAnnoRectHeight)
        Panel180.Controls.Add(Label131)
        Panel180.Dock = System.Windows.Forms.DockStyle.Left
        Panel180.Location = New System.Drawing.Point(203, 0)
        Panel180.Name = "Panel180"
        Panel180.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Panel180.Size = New System.Drawing.Size(210, 38)
        Panel180.TabIndex = 1
        '
        'txtPasteAnnoRectHeight
        '
        txtPasteAnnoRectHeight.Dock = System.Windows.Forms.DockStyle.Fill
        txtPasteAnnoRectHeight.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        txtPasteAnnoRectHeight.Location = New System.Drawing.Point(115, 5)
        txtPasteAnnoRectHeight.Name = "txtPasteAnnoRectHeight"
        txtPasteAnnoRectHeight.Size = New System.Drawing.Size(95, 27)
        txtPasteAnnoRectHeight.TabIndex = 12
        '
        'Label131
        '
        Label131.Dock = System.Windows.Forms.DockStyle.Left
        Label131.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label131.Location = New System.Drawing.Point(10, 5)
        Label131.Name = "Label131"
        Label131.Padding = New System.Windows.Forms.Padding(0, 5, 26, 0)
        Label131.Size = New System.Drawing.Size(105, 28)
        Label131.TabIndex = 11
        Label131.Text = "高さ(mm)"
        '
        'Panel184
        '
        Panel184.Controls.Add(txtPasteAnnoRectWidth)
        Panel184.Controls.Add(Label136)
        Panel184.Dock = System.Windows.Forms.DockStyle.Left
        Panel184.Location = New System.Drawing.Point(0, 0)
        Panel184.Name = "Panel184"
        Panel184.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Panel184.Size = New System.Drawing.Size(203, 38)
        Panel184.TabIndex = 0
        '
        'txtPasteAnnoRectWidth
        '
        txtPasteAnnoRectWidth.Dock = System.Windows.Forms.DockStyle.Fill
        txtPasteAnnoRectWidth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        txtPasteAnnoRectWidth.Location = New System.Drawing.Point(100, 5)
        txtPasteAnnoRectWidth.Name = "txtPasteAnnoRectWidth"
        txtPasteAnnoRectWidth.Size = New System.Drawing.Size(103, 27)
        txtPasteAnnoRectWidth.TabIndex = 12
        '
        'Label136
        '
        Label136.Dock = System.Windows.Forms.DockStyle.Left
        Label136.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label136.Location = New System.Drawing.Point(0, 5)
        Label136.Name = "Label136"
        Label136.Padding = New System.Windows.Forms.Padding(0, 5, 36, 0)
        Label136.Size = New System.Drawing.Size(100, 28)
        Label136.TabIndex = 11
        Label136.Text = "幅(mm)"
        '
        'Panel174
        '
        Panel174.Controls.Add(chkPasteAnnoRectInside)
        Panel174.Controls.Add(chkPasteAnnoRectHold)
        Panel174.Controls.Add(Panel175)
        Panel174.Dock = System.Windows.Forms.DockStyle.Top
        Panel174.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Panel174.Location = New System.Drawing.Point(0, 137)
        Panel174.Name = "Panel174"
        Panel174.Size = New System.Drawing.Size(569, 38)
        Panel174.TabIndex = 16
        '
        'chkPasteAnnoRectInside
        '
        chkPasteAnnoRectInside.AutoSize = True
        chkPasteAnnoRectInside.BackColor = System.Drawing.SystemColors.Control
        ' x=315 is just past the hold check box, which starts at 191 and is 119 wide, ending at
        ' 310. Neither box is docked, so a longer caption on the hold box would run into this one.
        chkPasteAnnoRectInside.Location = New System.Drawing.Point(315, 8)
        chkPasteAnnoRectInside.Name = "chkPasteAnnoRectInside"
        chkPasteAnnoRectInside.Size = New System.Drawing.Size(132, 24)
        chkPasteAnnoRectInside.TabIndex = 21
        chkPasteAnnoRectInside.Text = "ページ内に収める"
        chkPasteAnnoRectInside.UseVisualStyleBackColor = False
        '
        'chkPasteAnnoRectHold
        '
        chkPasteAnnoRectHold.AutoSize = True
        chkPasteAnnoRectHold.BackColor = System.Drawing.SystemColors.Control
        chkPasteAnnoRectHold.Location = New System.Drawing.Point(191, 8)
        chkPasteAnnoRectHold.Name = "chkPasteAnnoRectHold"
        chkPasteAnnoRectHold.Size = New System.Drawing.Size(119, 24)
        chkPasteAnnoRectHold.TabIndex = 20
        chkPasteAnnoRectHold.Text = "位置を固定する"
        chkPasteAnnoRectHold.UseVisualStyleBackColor = False
        '
        'Panel175
        '
        Panel175.Controls.Add(cboPasteAnnoRectBasePoint)
        Panel175.Controls.Add(Label128)
        Panel175.Dock = System.Windows.Forms.DockStyle.Left
        Panel175.Location = New System.Drawing.Point(0, 0)
        Panel175.Name = "Panel175"
        Panel175.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Panel175.Size = New System.Drawing.Size(171, 38)
        Panel175.TabIndex = 0
        '
        'cboPasteAnnoRectBasePoint
        '
        cboPasteAnnoRectBasePoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboPasteAnnoRectBasePoint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        cboPasteAnnoRectBasePoint.FormattingEnabled = True
        cboPasteAnnoRectBasePoint.Location = New System.Drawing.Point(101, 5)
        cboPasteAnnoRectBasePoint.Name = "cboPasteAnnoRectBasePoint"
        cboPasteAnnoRectBasePoint.Size = New System.Drawing.Size(70, 28)
        cboPasteAnnoRectBasePoint.TabIndex = 13
        '
        'Label128
        '
        Label128.AutoSize = True
        Label128.Dock = System.Windows.Forms.DockStyle.Left
        Label128.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label128.Location = New System.Drawing.Point(0, 5)
        Label128.Name = "Label128"
        Label128.Padding = New System.Windows.Forms.Padding(0, 5, 60, 0)
        Label128.Size = New System.Drawing.Size(95, 25)
        Label128.TabIndex = 11
        Label128.Text = "原点"
        '
        'Panel176
        '
        Panel176.Controls.Add(Panel177)
        Panel176.Controls.Add(Panel178)
        Panel176.Dock = System.Windows.Forms.DockStyle.Top
        Panel176.Location = New System.Drawing.Point(0, 99)
        Panel176.Name = "Panel176"
        Panel176.Size = New System.Drawing.Size(569, 38)
        Panel176.TabIndex = 15
        '
        'Panel177
        '
        Panel177.Controls.Add(txtPasteAnnoRectY)
        Panel177.Controls.Add(Label129)
        Panel177.Dock = System.Windows.Forms.DockStyle.Left
        Panel177.Location = New System.Drawing.Point(210, 0)
        Panel177.Name = "Panel177"
        Panel177.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Panel177.Size = New System.Drawing.Size(236, 38)
        Panel177.TabIndex = 2
        '
        'txtPasteAnnoRectY
        '
        txtPasteAnnoRectY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        txtPasteAnnoRectY.Location = New System.Drawing.Point(121, 5)
        txtPasteAnnoRectY.Name = "txtPasteAnnoRectY"
        txtPasteAnnoRectY.Size = New System.Drawing.Size(109, 27)
        txtPasteAnnoRectY.TabIndex = 12
        '
        'Label129
        '
        Label129.AutoSize = True
        Label129.Dock = System.Windows.Forms.DockStyle.Left
        Label129.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label129.Location = New System.Drawing.Point(10, 5)
        Label129.Name = "Label129"
        Label129.Padding = New System.Windows.Forms.Padding(0, 5, 32, 0)
        Label129.Size = New System.Drawing.Size(111, 25)
        Label129.TabIndex = 11
        Label129.Text = "Y座標(mm)"
        '
        'Panel178
        '
        Panel178.Controls.Add(txtPasteAnnoRectX)
        Panel178.Controls.Add(Label130)
        Panel178.Dock = System.Windows.Forms.DockStyle.Left
        Panel178.Location = New System.Drawing.Point(0, 0)
        Panel178.Name = "Panel178"
        Panel178.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Panel178.Size = New System.Drawing.Size(210, 38)
        Panel178.TabIndex = 1
        '
        'txtPasteAnnoRectX
        '
        txtPasteAnnoRectX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' X starts at 101, 6 pixels past Label130's right edge at 95, and ends at 101+109 = 210,
        ' exactly the width of the panel.
        txtPasteAnnoRectX.Location = New System.Drawing.Point(101, 5)
        txtPasteAnnoRectX.Name = "txtPasteAnnoRectX"
        txtPasteAnnoRectX.Size = New System.Drawing.Size(109, 27)
        txtPasteAnnoRectX.TabIndex = 12
        '
        'Label130
        '
        Label130.AutoSize = True
        Label130.Dock = System.Windows.Forms.DockStyle.Left
        Label130.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label130.Location = New System.Drawing.Point(0, 5)
        Label130.Name = "Label130"
        Label130.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Label130.Size = New System.Drawing.Size(95, 25)
        Label130.TabIndex = 11
        Label130.Text = "X座標(mm)"
        '
        'Panel181
        '
        Panel181.Controls.Add(txtPasteAnnoRectPage)
        Panel181.Controls.Add(Label132)
        Panel181.Dock = System.Windows.Forms.DockStyle.Top
        Panel181.Location = New System.Drawing.Point(0, 62)
        Panel181.Name = "Panel181"
        ' y=62 is 18 (header) plus 44 (Panel182); the height 37 is 5+27+5, the padding plus the
        ' text box.
        Panel181.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Panel181.Size = New System.Drawing.Size(569, 37)
        Panel181.TabIndex = 13
        '
        'txtPasteAnnoRectPage
        '
        txtPasteAnnoRectPage.Dock = System.Windows.Forms.DockStyle.Top
        txtPasteAnnoRectPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        txtPasteAnnoRectPage.Location = New System.Drawing.Point(110, 5)
        txtPasteAnnoRectPage.Name = "txtPasteAnnoRectPage"
        txtPasteAnnoRectPage.Size = New System.Drawing.Size(449, 27)
        txtPasteAnnoRectPage.TabIndex = 5
        '
        'Label132
        '
        Label132.AutoSize = True
        Label132.Dock = System.Windows.Forms.DockStyle.Left
        Label132.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label132.Location = New System.Drawing.Point(0, 5)
        Label132.Name = "Label132"
        Label132.Padding = New System.Windows.Forms.Padding(0, 4, 62, 5)
        Label132.Size = New System.Drawing.Size(110, 29)
        Label132.TabIndex = 6
        Label132.Text = "ページ"
        '
        'Panel182
        '
        Panel182.AutoSize = True
        Panel182.Controls.Add(Panel183)
        Panel182.Controls.Add(Label133)
        Panel182.Dock = System.Windows.Forms.DockStyle.Top
        Panel182.Location = New System.Drawing.Point(0, 18)
        Panel182.Name = "Panel182"
        Panel182.Padding = New System.Windows.Forms.Padding(0, 10, 10, 0)
        Panel182.Size = New System.Drawing.Size(569, 44)
        Panel182.TabIndex = 12
        '
        'Panel183
        '
        Panel183.Controls.Add(cboPasteAnnoRectOpenReference)
        Panel183.Dock = System.Windows.Forms.DockStyle.Top
        Panel183.Location = New System.Drawing.Point(110, 10)
        Panel183.Name = "Panel183"
        Panel183.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Panel183.Size = New System.Drawing.Size(449, 34)
        Panel183.TabIndex = 5
        '
        'cboPasteAnnoRectOpenReference
        '
        cboPasteAnnoRectOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        cboPasteAnnoRectOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        cboPasteAnnoRectOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        cboPasteAnnoRectOpenReference.FormattingEnabled = True
        cboPasteAnnoRectOpenReference.Location = New System.Drawing.Point(0, 0)
        cboPasteAnnoRectOpenReference.Name = "cboPasteAnnoRectOpenReference"
        cboPasteAnnoRectOpenReference.Size = New System.Drawing.Size(449, 28)
        cboPasteAnnoRectOpenReference.TabIndex = 2
        '
        'Label133
        '
        Label133.Dock = System.Windows.Forms.DockStyle.Left
        Label133.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label133.Location = New System.Drawing.Point(0, 10)
        Label133.Name = "Label133"
        Label133.Padding = New System.Windows.Forms.Padding(0, 4, 10, 5)
        Label133.Size = New System.Drawing.Size(110, 34)
        Label133.TabIndex = 4
        Label133.Text = "オープン処理名"
        '
        'Label134
        '
        Label134.BackColor = System.Drawing.Color.Gray
        Label134.Dock = System.Windows.Forms.DockStyle.Top
        Label134.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label134.Location = New System.Drawing.Point(0, 0)
        Label134.Name = "Label134"
        Label134.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Label134.Size = New System.Drawing.Size(569, 18)
        Label134.TabIndex = 11
        Label134.Text = "アノテーション貼り付け(矩形)"
        Label134.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelPasteAnnoRect)
        ' ResumeLayout(False) turns layout back on without running it. PerformLayout then runs
        ' docking once for the containers that hold auto-sized controls (AutoSize labels and check
        ' boxes, text boxes, or the AutoSize Panel182), so those sizes are settled. Containers
        ' whose children all have fixed sizes resume without PerformLayout.
        Me.PanelPasteAnnoRect.ResumeLayout(False)
        Me.PanelPasteAnnoRect.PerformLayout()
        Panel173.ResumeLayout(False)
        GroupBoxPasteAnnoRect1.ResumeLayout(False)
        GroupBoxPasteAnnoRect1.PerformLayout()
        Panel187.ResumeLayout(False)
        Panel188.ResumeLayout(False)
        Panel188.PerformLayout()
        Panel189.ResumeLayout(False)
        Panel190.ResumeLayout(False)
        GroupBoxPasteAnnoRect2.ResumeLayout(False)
        GroupBoxPasteAnnoRect2.PerformLayout()
        Panel185.ResumeLayout(False)
        Panel186.ResumeLayout(False)
        Panel186.PerformLayout()
        Panel192.ResumeLayout(False)
        Panel192.PerformLayout()
        Panel193.ResumeLayout(False)
        Panel179.ResumeLayout(False)
        Panel180.ResumeLayout(False)
        Panel180.PerformLayout()
        Panel184.ResumeLayout(False)
        Panel184.PerformLayout()
        Panel174.ResumeLayout(False)
        Panel174.PerformLayout()
        Panel175.ResumeLayout(False)
        Panel175.PerformLayout()
        Panel176.ResumeLayout(False)
        Panel177.ResumeLayout(False)
        Panel177.PerformLayout()
        Panel178.ResumeLayout(False)
        Panel178.PerformLayout()
        Panel181.ResumeLayout(False)
        Panel181.PerformLayout()
        Panel182.ResumeLayout(False)
        Panel183.ResumeLayout(False)
        ' The form's layout is resumed without PerformLayout, so the form is not laid out again at
        ' this point.
        Me.ResumeLayout(False)

    End Sub
End Class
