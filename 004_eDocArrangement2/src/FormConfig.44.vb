' Builds one settings section of FormConfig for pasting an image annotation, then hangs it under
' SplitContainer1.Panel2. The section is a stack of rows, each a panel docked to the top of
' PanelPasteAnnoImage. From the top they hold a header, the open-reference combo box, the page,
' the image file with its browse button, X and Y, width and height, dpi handling with a dpi value,
' and the origin with two check boxes. The method first creates every child, then suspends layout,
' sets properties and nests the controls, and finally resumes layout. No items, values or event
' handlers are set here, so the combo boxes start empty and the text boxes blank.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the image-annotation paste section and attaches it to SplitContainer1.Panel2.
    ''' PanelPasteAnnoImage and SplitContainer1 are not constructed here, so both must already exist
    ''' before this runs, or the first call on them throws a NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelPasteAnnoImage()
        ' Every child is created before any property is set or any Controls.Add runs, because the
        ' nesting code below refers to controls that may be configured further down.
        Me.Panel164 = New System.Windows.Forms.Panel()
        Me.chkPasteAnnoImageInside = New System.Windows.Forms.CheckBox()
        Me.chkPasteAnnoImageHold = New System.Windows.Forms.CheckBox()
        Me.Panel165 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoImageBasePoint = New System.Windows.Forms.ComboBox()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.PanelPasteAnnoImage21 = New System.Windows.Forms.Panel()
        Me.PanelPasteAnnoImage22 = New System.Windows.Forms.Panel()
        Me.LabelPasteAnnoImage104 = New System.Windows.Forms.Label()
        Me.txtPasteAnnoImageDpi = New System.Windows.Forms.TextBox()
        Me.cboPasteAnnoImageDpiHandling = New System.Windows.Forms.ComboBox()
        Me.LabelPasteAnnoImage103 = New System.Windows.Forms.Label()
        Me.PanelPasteAnnoImage11 = New System.Windows.Forms.Panel()
        Me.PanelPasteAnnoImage13 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoImageHeight = New System.Windows.Forms.TextBox()
        Me.LabelPasteAnnoImage102 = New System.Windows.Forms.Label()
        Me.PanelPasteAnnoImage12 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoImageWidth = New System.Windows.Forms.TextBox()
        Me.LabelPasteAnnoImage101 = New System.Windows.Forms.Label()
        Me.Panel166 = New System.Windows.Forms.Panel()
        Me.Panel171 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoImageY = New System.Windows.Forms.TextBox()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Panel172 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoImageX = New System.Windows.Forms.TextBox()
        Me.Label127 = New System.Windows.Forms.Label()
        Me.Panel162 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoImageFile = New System.Windows.Forms.TextBox()
        Me.Panel30000 = New System.Windows.Forms.Panel()
        Me.btnPasteAnnoImageFileRef = New System.Windows.Forms.Button()
        Me.Label30000 = New System.Windows.Forms.Label()
        Me.Panel30001 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoImagePage = New System.Windows.Forms.TextBox()
        Me.Label30001 = New System.Windows.Forms.Label()
        Me.Panel30002 = New System.Windows.Forms.Panel()
        Me.Panel161 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoImageOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label30002 = New System.Windows.Forms.Label()
        Me.Label30003 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container before children are added, so docking is worked
        ' out once at the end rather than after each Add and property change.
        Me.PanelPasteAnnoImage.SuspendLayout()
        Me.Panel164.SuspendLayout()
        Me.Panel165.SuspendLayout()
        Me.PanelPasteAnnoImage21.SuspendLayout()
        Me.PanelPasteAnnoImage22.SuspendLayout()
        Me.PanelPasteAnnoImage11.SuspendLayout()
        Me.PanelPasteAnnoImage13.SuspendLayout()
        Me.PanelPasteAnnoImage12.SuspendLayout()
        Me.Panel166.SuspendLayout()
        Me.Panel171.SuspendLayout()
        Me.Panel172.SuspendLayout()
        Me.Panel162.SuspendLayout()
        Me.Panel30000.SuspendLayout()
        Me.Panel30001.SuspendLayout()
        Me.Panel30002.SuspendLayout()
        Me.Panel161.SuspendLayout()
        ' The form itself is also suspended. Each of the 17 SuspendLayout calls here, for 16
        ' panels and the form, is matched by a ResumeLayout at the end, so no container is left
        ' with layout switched off.
        Me.SuspendLayout()
        '
        'PanelPasteAnnoImage
        '
        Me.PanelPasteAnnoImage.Controls.Add(Me.Panel164)
        Me.PanelPasteAnnoImage.Controls.Add(Me.PanelPasteAnnoImage21)
        Me.PanelPasteAnnoImage.Controls.Add(Me.PanelPasteAnnoImage11)
        Me.PanelPasteAnnoImage.Controls.Add(Me.Panel166)
        Me.PanelPasteAnnoImage.Controls.Add(Me.Panel162)
        Me.PanelPasteAnnoImage.Controls.Add(Me.Panel30001)
        Me.PanelPasteAnnoImage.Controls.Add(Me.Panel30002)
        Me.PanelPasteAnnoImage.Controls.Add(Me.Label30003)
        ' The section itself is not docked, so it keeps this fixed offset and size inside Panel2.
        Me.PanelPasteAnnoImage.Location = New System.Drawing.Point(34, 32)
        Me.PanelPasteAnnoImage.Name = "PanelPasteAnnoImage"
        ' The eight docked rows sum to 18 + 44 + 37 + 37 + 38 + 38 + 38 + 38 = 288, so the rows
        ' fill the upper 288 of the 403 height and the rest stays empty. Each top-docked row takes
        ' the full 589 width.
        Me.PanelPasteAnnoImage.Size = New System.Drawing.Size(589, 403)
        ' This TabIndex orders the whole section among its siblings in Panel2. Inside the section,
        ' the rows' TabIndex values run 11, 12, 13, 14, 15, 20, 27, 33 from top to bottom, so Tab
        ' moves down the rows in screen order.
        Me.PanelPasteAnnoImage.TabIndex = 49
        '
        'Panel164
        '
        Me.Panel164.Controls.Add(Me.chkPasteAnnoImageInside)
        Me.Panel164.Controls.Add(Me.chkPasteAnnoImageHold)
        Me.Panel164.Controls.Add(Me.Panel165)
        Me.Panel164.Dock = System.Windows.Forms.DockStyle.Top
        ' The check boxes in this row set no font of their own and inherit this one, so removing
        ' it changes their look. The CType(128, Byte) argument is the GDI character set, and 128
        ' is the Japanese Shift JIS set.
        Me.Panel164.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' For docked controls the stored Location is just what docking produces. Here 250 comes
        ' from the stacking worked out at the first Controls.Add, and the next layout pass
        ' overwrites it, so editing it alone moves nothing.
        Me.Panel164.Location = New System.Drawing.Point(0, 250)
        Me.Panel164.Name = "Panel164"
        Me.Panel164.Size = New System.Drawing.Size(589, 38)
        Me.Panel164.TabIndex = 33
        '
        'chkPasteAnnoImageInside
        '
        Me.chkPasteAnnoImageInside.AutoSize = True
        ' With UseVisualStyleBackColor False, the explicit SystemColors.Control background is
        ' painted instead of the visual-style background.
        Me.chkPasteAnnoImageInside.BackColor = System.Drawing.SystemColors.Control
        ' AutoSize lets the box grow with its caption from this fixed start at x 315. Together
        ' with the 38-high row, Size below is the measured result, not a limit.
        Me.chkPasteAnnoImageInside.Location = New System.Drawing.Point(315, 8)
        Me.chkPasteAnnoImageInside.Name = "chkPasteAnnoImageInside"
        Me.chkPasteAnnoImageInside.Size = New System.Drawing.Size(132, 24)
        Me.chkPasteAnnoImageInside.TabIndex = 38
        Me.chkPasteAnnoImageInside.Text = "ページ内に収める"
        Me.chkPasteAnnoImageInside.UseVisualStyleBackColor = False
        '
        'chkPasteAnnoImageHold
        '
        Me.chkPasteAnnoImageHold.AutoSize = True
        Me.chkPasteAnnoImageHold.BackColor = System.Drawing.SystemColors.Control
        ' 191 plus a width of 119 ends at 310, which leaves a 5 px gap before
        ' chkPasteAnnoImageInside at 315. Neither box is docked, so a wider caption here overlaps
        ' its neighbor.
        Me.chkPasteAnnoImageHold.Location = New System.Drawing.Point(191, 8)
        Me.chkPasteAnnoImageHold.Name = "chkPasteAnnoImageHold"
        Me.chkPasteAnnoImageHold.Size = New System.Drawing.Size(119, 24)
        ' Tab order within Panel164 follows TabIndex: the origin combo box (36), then this box
        ' (37), then the Inside box (38).
        Me.chkPasteAnnoImageHold.TabIndex = 37
        Me.chkPasteAnnoImageHold.Text = "位置を固定する"
        Me.chkPasteAnnoImageHold.UseVisualStyleBackColor = False
        '
        'Panel165
        '
        Me.Panel165.Controls.Add(Me.cboPasteAnnoImageBasePoint)
        Me.Panel165.Controls.Add(Me.Label125)
        ' Docked left and 171 wide, so its right edge sits where cboPasteAnnoImageBasePoint ends
        ' (101 + 70 = 171). The check boxes at 191 and 315 are placed absolutely to its right.
        Me.Panel165.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel165.Location = New System.Drawing.Point(0, 0)
        Me.Panel165.Name = "Panel165"
        ' The 5 px top and bottom padding centres the 28-high combo box in the 38-high row.
        Me.Panel165.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel165.Size = New System.Drawing.Size(171, 38)
        Me.Panel165.TabIndex = 34
        '
        'cboPasteAnnoImageBasePoint
        '
        Me.cboPasteAnnoImageBasePoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoImageBasePoint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoImageBasePoint.FormattingEnabled = True
        ' A fixed x of 101 lines this combo box up with the input column at x 101 in the rows
        ' above (dpi handling, width, X).
        Me.cboPasteAnnoImageBasePoint.Location = New System.Drawing.Point(101, 5)
        Me.cboPasteAnnoImageBasePoint.Name = "cboPasteAnnoImageBasePoint"
        Me.cboPasteAnnoImageBasePoint.Size = New System.Drawing.Size(70, 28)
        Me.cboPasteAnnoImageBasePoint.TabIndex = 36
        '
        'Label125
        '
        Me.Label125.AutoSize = True
        ' Label125 is added after the combo box, so it docks left first and takes x 0. Because the
        ' combo box is not docked, it keeps its own x of 101 however wide the label grows.
        Me.Label125.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label125.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label125.Location = New System.Drawing.Point(0, 5)
        Me.Label125.Name = "Label125"
        ' The 60 px right padding widens the AutoSize label to 95, so the docked label reserves
        ' room before the combo box at 101.
        Me.Label125.Padding = New System.Windows.Forms.Padding(0, 5, 60, 0)
        Me.Label125.Size = New System.Drawing.Size(95, 25)
        Me.Label125.TabIndex = 35
        Me.Label125.Text = "原点"
        '
        'PanelPasteAnnoImage21
        '
        Me.PanelPasteAnnoImage21.Controls.Add(Me.PanelPasteAnnoImage22)
        Me.PanelPasteAnnoImage21.Controls.Add(Me.cboPasteAnnoImageDpiHandling)
        Me.PanelPasteAnnoImage21.Controls.Add(Me.LabelPasteAnnoImage103)
        Me.PanelPasteAnnoImage21.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPasteAnnoImage21.Location = New System.Drawing.Point(0, 212)
        Me.PanelPasteAnnoImage21.Name = "PanelPasteAnnoImage21"
        ' With 5 px top and bottom padding in a 38-high row, every left-docked child starts at y 5
        ' and gets a height of 38 - 5 - 5 = 28. That matches the 28 heights recorded for the combo
        ' box, label and inner panel.
        Me.PanelPasteAnnoImage21.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.PanelPasteAnnoImage21.Size = New System.Drawing.Size(589, 38)
        Me.PanelPasteAnnoImage21.TabIndex = 27
        '
        'PanelPasteAnnoImage22
        '
        Me.PanelPasteAnnoImage22.Controls.Add(Me.LabelPasteAnnoImage104)
        Me.PanelPasteAnnoImage22.Controls.Add(Me.txtPasteAnnoImageDpi)
        Me.PanelPasteAnnoImage22.Dock = System.Windows.Forms.DockStyle.Left
        ' This 261 follows from the two left-docked controls before it, so widening the label or
        ' the dpi-handling combo box shifts this panel right by the same amount.
        Me.PanelPasteAnnoImage22.Location = New System.Drawing.Point(261, 5)
        Me.PanelPasteAnnoImage22.Name = "PanelPasteAnnoImage22"
        Me.PanelPasteAnnoImage22.Size = New System.Drawing.Size(104, 28)
        Me.PanelPasteAnnoImage22.TabIndex = 30
        '
        'LabelPasteAnnoImage104
        '
        Me.LabelPasteAnnoImage104.AutoSize = True
        Me.LabelPasteAnnoImage104.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The unit label is not docked. It sits at a fixed x 66 inside the 104-wide
        ' PanelPasteAnnoImage22, so moving the text box or widening it past 66 would make the two
        ' overlap.
        Me.LabelPasteAnnoImage104.Location = New System.Drawing.Point(66, 4)
        Me.LabelPasteAnnoImage104.Name = "LabelPasteAnnoImage104"
        Me.LabelPasteAnnoImage104.Size = New System.Drawing.Size(28, 20)
        Me.LabelPasteAnnoImage104.TabIndex = 32
        Me.LabelPasteAnnoImage104.Text = "dpi"
        '
        'txtPasteAnnoImageDpi
        '
        Me.txtPasteAnnoImageDpi.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The text box starts at x 10 and is 48 wide, so it ends at 58. That leaves 8 px before
        ' the "dpi" unit label at 66 inside the 104-wide panel.
        Me.txtPasteAnnoImageDpi.Location = New System.Drawing.Point(10, 0)
        Me.txtPasteAnnoImageDpi.Name = "txtPasteAnnoImageDpi"
        Me.txtPasteAnnoImageDpi.Size = New System.Drawing.Size(48, 27)
        Me.txtPasteAnnoImageDpi.TabIndex = 31
        '
        'cboPasteAnnoImageDpiHandling
        '
        Me.cboPasteAnnoImageDpiHandling.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboPasteAnnoImageDpiHandling.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoImageDpiHandling.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoImageDpiHandling.FormattingEnabled = True
        Me.cboPasteAnnoImageDpiHandling.Location = New System.Drawing.Point(101, 5)
        Me.cboPasteAnnoImageDpiHandling.Name = "cboPasteAnnoImageDpiHandling"
        Me.cboPasteAnnoImageDpiHandling.Size = New System.Drawing.Size(160, 28)
        Me.cboPasteAnnoImageDpiHandling.TabIndex = 29
        '
        'LabelPasteAnnoImage103
        '
        Me.LabelPasteAnnoImage103.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelPasteAnnoImage103.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPasteAnnoImage103.Location = New System.Drawing.Point(0, 5)
        Me.LabelPasteAnnoImage103.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelPasteAnnoImage103.Name = "LabelPasteAnnoImage103"
        ' The 5 px top padding pushes this fixed-size label's text down to line up with the combo
        ' box text.
        Me.LabelPasteAnnoImage103.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.LabelPasteAnnoImage103.Size = New System.Drawing.Size(101, 28)
        Me.LabelPasteAnnoImage103.TabIndex = 28
        Me.LabelPasteAnnoImage103.Text = "画像のdpi"
        '
        'PanelPasteAnnoImage11
        '
        Me.PanelPasteAnnoImage11.Controls.Add(Me.PanelPasteAnnoImage13)
        Me.PanelPasteAnnoImage11.Controls.Add(Me.PanelPasteAnnoImage12)
        Me.PanelPasteAnnoImage11.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPasteAnnoImage11.Location = New System.Drawing.Point(0, 174)
        Me.PanelPasteAnnoImage11.Name = "PanelPasteAnnoImage11"
        Me.PanelPasteAnnoImage11.Size = New System.Drawing.Size(589, 38)
        Me.PanelPasteAnnoImage11.TabIndex = 20
        '
        'PanelPasteAnnoImage13
        '
        Me.PanelPasteAnnoImage13.Controls.Add(Me.txtPasteAnnoImageHeight)
        Me.PanelPasteAnnoImage13.Controls.Add(Me.LabelPasteAnnoImage102)
        Me.PanelPasteAnnoImage13.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelPasteAnnoImage13.Location = New System.Drawing.Point(210, 0)
        Me.PanelPasteAnnoImage13.Name = "PanelPasteAnnoImage13"
        ' The 10 px left padding puts the label at x 10. The text box is placed absolutely at 121,
        ' so it lines up with the Y text box in the row above rather than with this label's right
        ' edge.
        Me.PanelPasteAnnoImage13.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.PanelPasteAnnoImage13.Size = New System.Drawing.Size(236, 38)
        Me.PanelPasteAnnoImage13.TabIndex = 24
        '
        'txtPasteAnnoImageHeight
        '
        Me.txtPasteAnnoImageHeight.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' At x 121 with width 109 the text box ends at 230, 6 px inside the 236-wide panel. It is
        ' not docked, so it ignores the 10 px left padding that moves the label.
        Me.txtPasteAnnoImageHeight.Location = New System.Drawing.Point(121, 5)
        Me.txtPasteAnnoImageHeight.Name = "txtPasteAnnoImageHeight"
        Me.txtPasteAnnoImageHeight.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoImageHeight.TabIndex = 26
        '
        'LabelPasteAnnoImage102
        '
        Me.LabelPasteAnnoImage102.AutoSize = True
        Me.LabelPasteAnnoImage102.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelPasteAnnoImage102.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPasteAnnoImage102.Location = New System.Drawing.Point(10, 5)
        Me.LabelPasteAnnoImage102.Name = "LabelPasteAnnoImage102"
        Me.LabelPasteAnnoImage102.Padding = New System.Windows.Forms.Padding(0, 5, 32, 0)
        Me.LabelPasteAnnoImage102.Size = New System.Drawing.Size(103, 25)
        Me.LabelPasteAnnoImage102.TabIndex = 25
        Me.LabelPasteAnnoImage102.Text = "高さ(mm)"
        '
        'PanelPasteAnnoImage12
        '
        Me.PanelPasteAnnoImage12.Controls.Add(Me.txtPasteAnnoImageWidth)
        Me.PanelPasteAnnoImage12.Controls.Add(Me.LabelPasteAnnoImage101)
        Me.PanelPasteAnnoImage12.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelPasteAnnoImage12.Location = New System.Drawing.Point(0, 0)
        Me.PanelPasteAnnoImage12.Name = "PanelPasteAnnoImage12"
        Me.PanelPasteAnnoImage12.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.PanelPasteAnnoImage12.Size = New System.Drawing.Size(210, 38)
        Me.PanelPasteAnnoImage12.TabIndex = 21
        '
        'txtPasteAnnoImageWidth
        '
        Me.txtPasteAnnoImageWidth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Starting at 101 with width 109, the text box ends at 210, exactly the right edge of
        ' PanelPasteAnnoImage12.
        Me.txtPasteAnnoImageWidth.Location = New System.Drawing.Point(101, 5)
        Me.txtPasteAnnoImageWidth.Name = "txtPasteAnnoImageWidth"
        Me.txtPasteAnnoImageWidth.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoImageWidth.TabIndex = 23
        '
        'LabelPasteAnnoImage101
        '
        Me.LabelPasteAnnoImage101.AutoSize = True
        Me.LabelPasteAnnoImage101.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelPasteAnnoImage101.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPasteAnnoImage101.Location = New System.Drawing.Point(0, 5)
        Me.LabelPasteAnnoImage101.Name = "LabelPasteAnnoImage101"
        Me.LabelPasteAnnoImage101.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.LabelPasteAnnoImage101.Size = New System.Drawing.Size(73, 25)
        Me.LabelPasteAnnoImage101.TabIndex = 22
        Me.LabelPasteAnnoImage101.Text = "幅(mm)"
        '
        'Panel166
        '
        Me.Panel166.Controls.Add(Me.Panel171)
        Me.Panel166.Controls.Add(Me.Panel172)
        Me.Panel166.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel166.Location = New System.Drawing.Point(0, 136)
        Me.Panel166.Name = "Panel166"
        Me.Panel166.Size = New System.Drawing.Size(589, 38)
        Me.Panel166.TabIndex = 15
        '
        'Panel171
        '
        Me.Panel171.Controls.Add(Me.txtPasteAnnoImageY)
        Me.Panel171.Controls.Add(Me.Label126)
        ' Location 210 equals Panel172's width, because Panel172 docks first and Panel171 takes
        ' the next strip to its right.
        Me.Panel171.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel171.Location = New System.Drawing.Point(210, 0)
        Me.Panel171.Name = "Panel171"
        Me.Panel171.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel171.Size = New System.Drawing.Size(236, 38)
        Me.Panel171.TabIndex = 2
        '
        'txtPasteAnnoImageY
        '
        Me.txtPasteAnnoImageY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Both Y and height text boxes use x 121 and width 109, so the two rows line up
        ' vertically. Moving one without the other breaks the column.
        Me.txtPasteAnnoImageY.Location = New System.Drawing.Point(121, 5)
        Me.txtPasteAnnoImageY.Name = "txtPasteAnnoImageY"
        Me.txtPasteAnnoImageY.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoImageY.TabIndex = 14
        '
        'Label126
        '
        Me.Label126.AutoSize = True
        Me.Label126.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label126.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label126.Location = New System.Drawing.Point(10, 5)
        Me.Label126.Name = "Label126"
        ' The label starts at 10 and is 111 wide, so it ends at 121, where txtPasteAnnoImageY
        ' begins.
        Me.Label126.Padding = New System.Windows.Forms.Padding(0, 5, 32, 0)
        Me.Label126.Size = New System.Drawing.Size(111, 25)
        Me.Label126.TabIndex = 11
        Me.Label126.Text = "Y座標(mm)"
        '
        'Panel172
        '
        Me.Panel172.Controls.Add(Me.txtPasteAnnoImageX)
        Me.Panel172.Controls.Add(Me.Label127)
        Me.Panel172.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel172.Location = New System.Drawing.Point(0, 0)
        Me.Panel172.Name = "Panel172"
        Me.Panel172.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel172.Size = New System.Drawing.Size(210, 38)
        Me.Panel172.TabIndex = 1
        '
        'txtPasteAnnoImageX
        '
        Me.txtPasteAnnoImageX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' X and width text boxes both sit at 101 with width 109 and end at 210, the right edge of
        ' their 210-wide panels.
        Me.txtPasteAnnoImageX.Location = New System.Drawing.Point(101, 5)
        Me.txtPasteAnnoImageX.Name = "txtPasteAnnoImageX"
        Me.txtPasteAnnoImageX.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoImageX.TabIndex = 12
        '
        'Label127
        '
        Me.Label127.AutoSize = True
        ' The 15 px right padding gives this label a width of 95, ending 6 px before the X text
        ' box at 101.
        Me.Label127.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label127.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label127.Location = New System.Drawing.Point(0, 5)
        Me.Label127.Name = "Label127"
        Me.Label127.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label127.Size = New System.Drawing.Size(95, 25)
        Me.Label127.TabIndex = 11
        Me.Label127.Text = "X座標(mm)"
        '
        'Panel162
        '
        Me.Panel162.Controls.Add(Me.txtPasteAnnoImageFile)
        Me.Panel162.Controls.Add(Me.Panel30000)
        Me.Panel162.Controls.Add(Me.Label30000)
        Me.Panel162.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel162.Location = New System.Drawing.Point(0, 99)
        Me.Panel162.Name = "Panel162"
        ' The 10 px right padding pulls the right-docked button panel in from the edge. 589 - 10 -
        ' 68 = 511 is where Panel30000 starts.
        Me.Panel162.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.Panel162.Size = New System.Drawing.Size(589, 37)
        Me.Panel162.TabIndex = 14
        '
        'txtPasteAnnoImageFile
        '
        Me.txtPasteAnnoImageFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoImageFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoImageFile.Location = New System.Drawing.Point(110, 5)
        Me.txtPasteAnnoImageFile.Name = "txtPasteAnnoImageFile"
        ' The filled width is the space between the label and the button panel: 511 - 110 = 401.
        ' Resizing the row changes this width, while label and button keep theirs.
        Me.txtPasteAnnoImageFile.Size = New System.Drawing.Size(401, 27)
        Me.txtPasteAnnoImageFile.TabIndex = 5
        '
        'Panel30000
        '
        Me.Panel30000.Controls.Add(Me.btnPasteAnnoImageFileRef)
        ' Right-docked, so the button keeps its 68 px strip at the right edge when the row width
        ' changes.
        Me.Panel30000.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel30000.Location = New System.Drawing.Point(511, 5)
        Me.Panel30000.Name = "Panel30000"
        ' The 10 px left padding keeps a gap between the file text box and the button, which is 58
        ' wide (68 - 10).
        Me.Panel30000.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel30000.Size = New System.Drawing.Size(68, 27)
        Me.Panel30000.TabIndex = 7
        '
        'btnPasteAnnoImageFileRef
        '
        Me.btnPasteAnnoImageFileRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPasteAnnoImageFileRef.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPasteAnnoImageFileRef.Location = New System.Drawing.Point(10, 0)
        Me.btnPasteAnnoImageFileRef.Name = "btnPasteAnnoImageFileRef"
        Me.btnPasteAnnoImageFileRef.Size = New System.Drawing.Size(58, 27)
        ' TabIndex 0 is relative to Panel30000, which itself has TabIndex 7 inside Panel162. So
        ' Tab reaches the file text box (5) before the button.
        Me.btnPasteAnnoImageFileRef.TabIndex = 0
        Me.btnPasteAnnoImageFileRef.Text = "参照..."
        Me.btnPasteAnnoImageFileRef.UseVisualStyleBackColor = True
        '
        'Label30000
        '
        Me.Label30000.AutoSize = True
        Me.Label30000.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label30000.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30000.Location = New System.Drawing.Point(0, 5)
        Me.Label30000.Name = "Label30000"
        ' The label's width comes from its padding: the AutoSize text plus the 23 px right padding
        ' gives 110. That matches the other row labels, so the inputs start at x 110.
        Me.Label30000.Padding = New System.Windows.Forms.Padding(0, 4, 23, 5)
        Me.Label30000.Size = New System.Drawing.Size(110, 29)
        Me.Label30000.TabIndex = 6
        Me.Label30000.Text = "画像ファイル"
        '
        'Panel30001
        '
        Me.Panel30001.Controls.Add(Me.txtPasteAnnoImagePage)
        Me.Panel30001.Controls.Add(Me.Label30001)
        Me.Panel30001.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel30001.Location = New System.Drawing.Point(0, 62)
        Me.Panel30001.Name = "Panel30001"
        Me.Panel30001.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.Panel30001.Size = New System.Drawing.Size(589, 37)
        Me.Panel30001.TabIndex = 13
        '
        'txtPasteAnnoImagePage
        '
        Me.txtPasteAnnoImagePage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPasteAnnoImagePage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoImagePage.Location = New System.Drawing.Point(110, 5)
        Me.txtPasteAnnoImagePage.Name = "txtPasteAnnoImagePage"
        Me.txtPasteAnnoImagePage.Size = New System.Drawing.Size(469, 27)
        Me.txtPasteAnnoImagePage.TabIndex = 5
        '
        'Label30001
        '
        Me.Label30001.AutoSize = True
        Me.Label30001.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label30001.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30001.Location = New System.Drawing.Point(0, 5)
        Me.Label30001.Name = "Label30001"
        ' The 62 px right padding brings this shorter caption to the same 110 width as the file
        ' label, which keeps the text boxes aligned.
        Me.Label30001.Padding = New System.Windows.Forms.Padding(0, 4, 62, 5)
        Me.Label30001.Size = New System.Drawing.Size(110, 29)
        Me.Label30001.TabIndex = 6
        Me.Label30001.Text = "ページ"
        '
        'Panel30002
        '
        Me.Panel30002.AutoSize = True
        Me.Panel30002.Controls.Add(Me.Panel161)
        Me.Panel30002.Controls.Add(Me.Label30002)
        Me.Panel30002.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel30002.Location = New System.Drawing.Point(0, 18)
        Me.Panel30002.Name = "Panel30002"
        Me.Panel30002.Padding = New System.Windows.Forms.Padding(0, 10, 10, 0)
        Me.Panel30002.Size = New System.Drawing.Size(589, 44)
        Me.Panel30002.TabIndex = 12
        '
        'Panel161
        '
        Me.Panel161.Controls.Add(Me.cboPasteAnnoImageOpenReference)
        ' Docked Top inside Panel30002 after Label30002 took the left 110, so it starts at x 110
        ' and is 589 - 110 - 10 = 469 wide, matching the page text box below.
        Me.Panel161.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel161.Location = New System.Drawing.Point(110, 10)
        Me.Panel161.Name = "Panel161"
        ' The 5 px bottom padding separates the combo box from the row below.
        Me.Panel161.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Panel161.Size = New System.Drawing.Size(469, 34)
        Me.Panel161.TabIndex = 5
        '
        'cboPasteAnnoImageOpenReference
        '
        Me.cboPasteAnnoImageOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoImageOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoImageOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoImageOpenReference.FormattingEnabled = True
        Me.cboPasteAnnoImageOpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboPasteAnnoImageOpenReference.Name = "cboPasteAnnoImageOpenReference"
        Me.cboPasteAnnoImageOpenReference.Size = New System.Drawing.Size(469, 28)
        Me.cboPasteAnnoImageOpenReference.TabIndex = 2
        '
        'Label30002
        '
        Me.Label30002.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label30002.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30002.Location = New System.Drawing.Point(0, 10)
        Me.Label30002.Name = "Label30002"
        Me.Label30002.Padding = New System.Windows.Forms.Padding(0, 4, 10, 5)
        Me.Label30002.Size = New System.Drawing.Size(110, 34)
        Me.Label30002.TabIndex = 4
        Me.Label30002.Text = "オープン処理名"
        '
        'Label30003
        '
        Me.Label30003.BackColor = System.Drawing.Color.Gray
        Me.Label30003.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label30003.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label30003.Location = New System.Drawing.Point(0, 0)
        Me.Label30003.Name = "Label30003"
        Me.Label30003.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label30003.Size = New System.Drawing.Size(589, 18)
        Me.Label30003.TabIndex = 11
        Me.Label30003.Text = "アノテーション貼り付け(画像)"
        Me.Label30003.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelPasteAnnoImage)
        ' ResumeLayout(False) re-enables layout without running it, and PerformLayout then runs it
        ' once. Containers that get no PerformLayout call here are laid out on the next layout
        ' pass.
        Me.PanelPasteAnnoImage.ResumeLayout(False)
        Me.PanelPasteAnnoImage.PerformLayout()
        Me.Panel164.ResumeLayout(False)
        Me.Panel164.PerformLayout()
        Me.Panel165.ResumeLayout(False)
        Me.Panel165.PerformLayout()
        Me.PanelPasteAnnoImage21.ResumeLayout(False)
        Me.PanelPasteAnnoImage22.ResumeLayout(False)
        Me.PanelPasteAnnoImage22.PerformLayout()
        Me.PanelPasteAnnoImage11.ResumeLayout(False)
        Me.PanelPasteAnnoImage13.ResumeLayout(False)
        Me.PanelPasteAnnoImage13.PerformLayout()
        Me.PanelPasteAnnoImage12.ResumeLayout(False)
        Me.PanelPasteAnnoImage12.PerformLayout()
        Me.Panel166.ResumeLayout(False)
        Me.Panel171.ResumeLayout(False)
        Me.Panel171.PerformLayout()
        Me.Panel172.ResumeLayout(False)
        Me.Panel172.PerformLayout()
        Me.Panel162.ResumeLayout(False)
        Me.Panel162.PerformLayout()
        Me.Panel30000.ResumeLayout(False)
        Me.Panel30001.ResumeLayout(False)
        Me.Panel30001.PerformLayout()
        Me.Panel30002.ResumeLayout(False)
        Me.Panel161.ResumeLayout(False)
        ' The form's layout resumes without an immediate pass, so the form lays itself out on the
        ' next layout event.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets handlers bind to these fields through Handles clauses. Assigning a new
    ''' object to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents PanelPasteAnnoQr As Panel
    ''' <summary>
    ''' Like PanelPasteAnnoImage11000's neighbor above, it is a Friend WithEvents field visible
    ''' across the assembly. This method neither creates nor adds it, so it holds Nothing until
    ''' other code assigns it.
    ''' </summary>
    Friend WithEvents Panel11000 As Panel
End Class
