' Builds, in code, the form's QR-code annotation paste section: a 580 by 420 panel of stacked Dock
' Top rows. The rows hold, from the top, an open-processing-name combo, page, text, X/Y in mm,
' origin with fix-position and fit-in-page check boxes, cell size with error-correction level,
' margin with dpi, and an empty spacer row. CreatePanelPasteAnnoQr creates every control first and
' suspends layout on each container. It then sets docking, padding, fonts and tab order, attaches
' the panel to SplitContainer1.Panel2 and resumes layout in one pass. It fills no combo lists and
' sets no input values. The class also declares WithEvents Panel and GroupBox fields.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the QR-code annotation paste section inside SplitContainer1.Panel2. PanelPasteAnnoQr
    ''' and SplitContainer1 are not created here, so both must exist before this runs; otherwise the
    ''' first use throws NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelPasteAnnoQr()
        ' Panel11000 gets no child controls here. It only reserves a 38-pixel row below the
        ' margin/dpi row.
        Me.Panel11000 = New System.Windows.Forms.Panel()
        ' Every control is created in this one block before any is configured. The later
        ' Controls.Add and property lines read these fields, so moving a configuration block above
        ' its New line would act on whatever the field held before this call.
        Me.Panel11001 = New System.Windows.Forms.Panel()
        Me.Panel160 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrDpi = New System.Windows.Forms.TextBox()
        Me.Label11000 = New System.Windows.Forms.Label()
        Me.Panel11002 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrMargin = New System.Windows.Forms.TextBox()
        Me.Label11001 = New System.Windows.Forms.Label()
        Me.Panel163 = New System.Windows.Forms.Panel()
        Me.Panel11003 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoQrLevel = New System.Windows.Forms.ComboBox()
        Me.Label11002 = New System.Windows.Forms.Label()
        Me.Panel11004 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrCellSize = New System.Windows.Forms.TextBox()
        Me.Label11003 = New System.Windows.Forms.Label()
        Me.Panel11005 = New System.Windows.Forms.Panel()
        Me.chkPasteAnnoQrInside = New System.Windows.Forms.CheckBox()
        Me.chkPasteAnnoQrHold = New System.Windows.Forms.CheckBox()
        Me.Panel11006 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoQrBasePoint = New System.Windows.Forms.ComboBox()
        Me.Label11004 = New System.Windows.Forms.Label()
        Me.Panel11007 = New System.Windows.Forms.Panel()
        Me.Panel11008 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrY = New System.Windows.Forms.TextBox()
        Me.Label11005 = New System.Windows.Forms.Label()
        Me.Panel11009 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrX = New System.Windows.Forms.TextBox()
        Me.Label11006 = New System.Windows.Forms.Label()
        Me.Panel11010 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrText = New System.Windows.Forms.TextBox()
        Me.Label11007 = New System.Windows.Forms.Label()
        Me.Panel11011 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoQrPage = New System.Windows.Forms.TextBox()
        Me.Label11008 = New System.Windows.Forms.Label()
        Me.Panel11012 = New System.Windows.Forms.Panel()
        Me.Panel11013 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoQrOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label11009 = New System.Windows.Forms.Label()
        Me.Label11010 = New System.Windows.Forms.Label()
        ' Panel170 gets no children, and with AutoSize it ends up 0 high. It takes a slot in the
        ' docking order without taking any height.
        Me.Panel170 = New System.Windows.Forms.Panel()
        ' Each container is suspended before its children and docking are set, so layout runs once
        ' at the end rather than after every property. Every SuspendLayout here needs a matching
        ' ResumeLayout below, or that container stops re-laying out.
        Me.PanelPasteAnnoQr.SuspendLayout()
        ' Panel11000 and Panel170 are left out of the suspended set. Neither gets child controls,
        ' so nothing inside them needs laying out.
        Me.Panel11001.SuspendLayout()
        Me.Panel160.SuspendLayout()
        Me.Panel11002.SuspendLayout()
        Me.Panel163.SuspendLayout()
        Me.Panel11003.SuspendLayout()
        Me.Panel11004.SuspendLayout()
        Me.Panel11005.SuspendLayout()
        Me.Panel11006.SuspendLayout()
        Me.Panel11007.SuspendLayout()
        Me.Panel11008.SuspendLayout()
        Me.Panel11009.SuspendLayout()
        Me.Panel11010.SuspendLayout()
        Me.Panel11011.SuspendLayout()
        Me.Panel11012.SuspendLayout()
        Me.Panel11013.SuspendLayout()
        ' The form is suspended last and resumed last, so its layout brackets every nested
        ' container's suspend/resume pair.
        Me.SuspendLayout()
        '
        'PanelPasteAnnoQr
        '
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11000)
        ' Dock Top places the last-added control at the top, so the rows stack in reverse of this
        ' Add order: Panel170 (0 high), header 18, open-reference row 44, page 38, text 96, X/Y
        ' 38, origin 38, cell size 40, margin/dpi 38, Panel11000 38. That gives y = 0, 0, 18, 62,
        ' 100, 196, 234, 272, 312, 350, ending at 388 of the 420-pixel panel. Moving an Add line
        ' reorders the rows on screen.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11001)
        ' Panel163 is the cell size and error-correction level row. It docks just above the
        ' margin/dpi row.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel163)
        ' Panel11005 is the origin row with the two check boxes, docked above the cell size row.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11005)
        ' Panel11007 is the X/Y coordinate row.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11007)
        ' Panel11010 is the 96-high text row, the tallest in the section.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11010)
        ' Panel11011 is the page row.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11011)
        ' Panel11012 is the open-processing-name row. It is the only row besides Panel170 with
        ' AutoSize, so its height can grow with its content.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel11012)
        ' Label11010 is the gray header strip. Being added second to last, it docks directly under
        ' the 0-high Panel170.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Label11010)
        ' Added last, so Panel170 docks first at y 0. Because it is 0 high, the header below it
        ' also starts at y 0.
        Me.PanelPasteAnnoQr.Controls.Add(Me.Panel170)
        ' Children without their own Font (the text box and both check boxes) inherit this one.
        ' 128 is the Shift-JIS GDI character set for the Japanese font.
        Me.PanelPasteAnnoQr.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The panel is not docked, so this Location and Size are its real bounds inside Panel2.
        ' The rows use 388 of the 420 pixels, leaving 32 empty at the bottom. A new row taller
        ' than 32 would run past the bottom edge and be cut off.
        Me.PanelPasteAnnoQr.Location = New System.Drawing.Point(28, 26)
        Me.PanelPasteAnnoQr.Name = "PanelPasteAnnoQr"
        Me.PanelPasteAnnoQr.Size = New System.Drawing.Size(580, 420)
        ' TabIndex 46 orders this section among its siblings in Panel2. Inside it, the rows'
        ' TabIndex values run from 1 (open processing name) to 8 (Panel11000), top to bottom. Tab
        ' order therefore follows the screen order even though the Add order is reversed.
        Me.PanelPasteAnnoQr.TabIndex = 46
        '
        'Panel11000
        '
        Me.Panel11000.Dock = System.Windows.Forms.DockStyle.Top
        ' Location values on docked controls are only what docking works out. Changing them has no
        ' effect while Dock is set.
        Me.Panel11000.Location = New System.Drawing.Point(0, 350)
        Me.Panel11000.Name = "Panel11000"
        Me.Panel11000.Size = New System.Drawing.Size(580, 38)
        Me.Panel11000.TabIndex = 8
        '
        'Panel11001
        '
        Me.Panel11001.Controls.Add(Me.Panel160)
        ' Panel11002 is added second, so it docks left first: margin at x 0-210, then dpi at
        ' 210-446. Tab order follows TabIndex (1 then 2), not this Add order.
        Me.Panel11001.Controls.Add(Me.Panel11002)
        ' With Dock Top, the row's width follows the 580-pixel parent while its 38 height stays as
        ' set.
        Me.Panel11001.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11001.Location = New System.Drawing.Point(0, 312)
        Me.Panel11001.Name = "Panel11001"
        Me.Panel11001.Size = New System.Drawing.Size(580, 38)
        Me.Panel11001.TabIndex = 7
        '
        'Panel160
        '
        Me.Panel160.Controls.Add(Me.txtPasteAnnoQrDpi)
        Me.Panel160.Controls.Add(Me.Label11000)
        Me.Panel160.Dock = System.Windows.Forms.DockStyle.Left
        ' Docking works out this x from Panel11002's 210-pixel width.
        Me.Panel160.Location = New System.Drawing.Point(210, 0)
        Me.Panel160.Name = "Panel160"
        ' The 10-pixel left padding separates this column from the margin column. It is also why
        ' Label11000 starts at x = 10, not 0.
        Me.Panel160.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        ' 210 + 236 = 446, so both columns stop 134 pixels short of the 580-pixel row. The cell
        ' size/level and X/Y rows use the same 210/236 split.
        Me.Panel160.Size = New System.Drawing.Size(236, 38)
        Me.Panel160.TabIndex = 2
        '
        'txtPasteAnnoQrDpi
        '
        Me.txtPasteAnnoQrDpi.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Unlike the margin box, this box is not docked. x = 121 lines it up with the level combo
        ' and the Y box in the right-hand column. Its position does not follow Label11000's
        ' AutoSize width, so a longer label text can run under it.
        Me.txtPasteAnnoQrDpi.Location = New System.Drawing.Point(121, 5)
        Me.txtPasteAnnoQrDpi.Name = "txtPasteAnnoQrDpi"
        ' The 109 by 27 size matches the margin box, but here it is set by hand rather than worked
        ' out by Fill.
        Me.txtPasteAnnoQrDpi.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoQrDpi.TabIndex = 12
        '
        'Label11000
        '
        Me.Label11000.AutoSize = True
        Me.Label11000.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11000.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11000.Location = New System.Drawing.Point(10, 5)
        Me.Label11000.Name = "Label11000"
        Me.Label11000.Padding = New System.Windows.Forms.Padding(0, 5, 19, 0)
        Me.Label11000.Size = New System.Drawing.Size(47, 25)
        Me.Label11000.TabIndex = 11
        Me.Label11000.Text = "dpi"
        '
        'Panel11002
        '
        Me.Panel11002.Controls.Add(Me.txtPasteAnnoQrMargin)
        ' Label11001 is added second, so it docks Left first at x 0. The margin text box, docked
        ' Fill, then takes whatever width is left.
        Me.Panel11002.Controls.Add(Me.Label11001)
        Me.Panel11002.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11002.Location = New System.Drawing.Point(0, 0)
        Me.Panel11002.Name = "Panel11002"
        ' Top and bottom padding of 5 leave 28 pixels of the 38-high row for content.
        Me.Panel11002.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel11002.Size = New System.Drawing.Size(210, 38)
        Me.Panel11002.TabIndex = 1
        '
        'txtPasteAnnoQrMargin
        '
        Me.txtPasteAnnoQrMargin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoQrMargin.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoQrMargin.Location = New System.Drawing.Point(101, 5)
        Me.txtPasteAnnoQrMargin.Name = "txtPasteAnnoQrMargin"
        Me.txtPasteAnnoQrMargin.Size = New System.Drawing.Size(109, 27)
        ' This box and the dpi box both use TabIndex 12, and every label uses 11. TabIndex is only
        ' compared among siblings in the same container, so these repeated values do not clash.
        Me.txtPasteAnnoQrMargin.TabIndex = 12
        '
        'Label11001
        '
        Me.Label11001.AutoSize = True
        Me.Label11001.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11001.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11001.Location = New System.Drawing.Point(0, 5)
        Me.Label11001.Name = "Label11001"
        Me.Label11001.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        ' 101 is the text width plus 5 right padding, ending exactly where the Fill box begins at
        ' x 101.
        Me.Label11001.Size = New System.Drawing.Size(101, 25)
        Me.Label11001.TabIndex = 11
        Me.Label11001.Text = "余白(CellSize)"
        '
        'Panel163
        '
        Me.Panel163.Controls.Add(Me.Panel11003)
        Me.Panel163.Controls.Add(Me.Panel11004)
        Me.Panel163.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel163.Location = New System.Drawing.Point(0, 272)
        Me.Panel163.Name = "Panel163"
        ' This row is 40 high instead of 38. The extra 2 pixels move the margin/dpi row and
        ' Panel11000 down to y 312 and 350.
        Me.Panel163.Size = New System.Drawing.Size(580, 40)
        Me.Panel163.TabIndex = 6
        '
        'Panel11003
        '
        Me.Panel11003.Controls.Add(Me.cboPasteAnnoQrLevel)
        Me.Panel11003.Controls.Add(Me.Label11002)
        ' This follows the same right-column pattern as Panel160. It docks second, at x 210 after
        ' Panel11004's 210 pixels, with 10 left padding before its label.
        Me.Panel11003.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11003.Location = New System.Drawing.Point(210, 0)
        Me.Panel11003.Name = "Panel11003"
        Me.Panel11003.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel11003.Size = New System.Drawing.Size(236, 40)
        Me.Panel11003.TabIndex = 2
        '
        'cboPasteAnnoQrLevel
        '
        Me.cboPasteAnnoQrLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoQrLevel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoQrLevel.FormattingEnabled = True
        Me.cboPasteAnnoQrLevel.Location = New System.Drawing.Point(121, 5)
        Me.cboPasteAnnoQrLevel.Name = "cboPasteAnnoQrLevel"
        ' A combo's height is set by its font, giving 28 where the text boxes get 27.
        Me.cboPasteAnnoQrLevel.Size = New System.Drawing.Size(109, 28)
        ' Only the order within Panel11003 matters for this TabIndex, and the combo is the only
        ' child there that can take focus.
        Me.cboPasteAnnoQrLevel.TabIndex = 17
        '
        'Label11002
        '
        Me.Label11002.AutoSize = True
        Me.Label11002.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11002.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11002.Location = New System.Drawing.Point(10, 5)
        Me.Label11002.Name = "Label11002"
        ' The label is 111 wide with 11 right padding, leaving 100 for the text. 10 left padding +
        ' 111 = 121, the combo's fixed x, so the label and combo meet with no gap. Since the combo
        ' was added first and sits in front, wider text would run under it.
        Me.Label11002.Padding = New System.Windows.Forms.Padding(0, 5, 11, 0)
        Me.Label11002.Size = New System.Drawing.Size(111, 25)
        Me.Label11002.TabIndex = 11
        Me.Label11002.Text = "誤り訂正レベル"
        '
        'Panel11004
        '
        Me.Panel11004.Controls.Add(Me.txtPasteAnnoQrCellSize)
        Me.Panel11004.Controls.Add(Me.Label11003)
        Me.Panel11004.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11004.Location = New System.Drawing.Point(0, 0)
        Me.Panel11004.Name = "Panel11004"
        Me.Panel11004.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel11004.Size = New System.Drawing.Size(210, 40)
        Me.Panel11004.TabIndex = 1
        '
        'txtPasteAnnoQrCellSize
        '
        Me.txtPasteAnnoQrCellSize.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' y is 7 here, while the matching boxes use 5. The row is 40 high, not 38, so the box is
        ' not lined up with the other rows.
        Me.txtPasteAnnoQrCellSize.Location = New System.Drawing.Point(101, 7)
        Me.txtPasteAnnoQrCellSize.Name = "txtPasteAnnoQrCellSize"
        Me.txtPasteAnnoQrCellSize.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoQrCellSize.TabIndex = 13
        '
        'Label11003
        '
        Me.Label11003.AutoSize = True
        Me.Label11003.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11003.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11003.Location = New System.Drawing.Point(0, 5)
        Me.Label11003.Name = "Label11003"
        ' The label is 95 wide with 21 right padding, leaving 74 for the text. The box at the
        ' fixed x 101 leaves a 6-pixel gap that does not change if the text changes.
        Me.Label11003.Padding = New System.Windows.Forms.Padding(0, 5, 21, 0)
        Me.Label11003.Size = New System.Drawing.Size(95, 25)
        Me.Label11003.TabIndex = 11
        Me.Label11003.Text = "セルサイズ"
        '
        'Panel11005
        '
        Me.Panel11005.Controls.Add(Me.chkPasteAnnoQrInside)
        Me.Panel11005.Controls.Add(Me.chkPasteAnnoQrHold)
        Me.Panel11005.Controls.Add(Me.Panel11006)
        Me.Panel11005.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11005.Location = New System.Drawing.Point(0, 234)
        Me.Panel11005.Name = "Panel11005"
        Me.Panel11005.Size = New System.Drawing.Size(580, 38)
        Me.Panel11005.TabIndex = 5
        '
        'chkPasteAnnoQrInside
        '
        Me.chkPasteAnnoQrInside.AutoSize = True
        ' With UseVisualStyleBackColor False, the check box paints SystemColors.Control behind
        ' itself instead of the visual-style background.
        Me.chkPasteAnnoQrInside.BackColor = System.Drawing.SystemColors.Control
        ' Not docked. Placed after the origin column (Panel11006, 171 wide) and the Hold box: 191
        ' + 119 + 5 = 315. If either width changes, these x values must move by hand.
        Me.chkPasteAnnoQrInside.Location = New System.Drawing.Point(315, 8)
        Me.chkPasteAnnoQrInside.Name = "chkPasteAnnoQrInside"
        ' AutoSize gives 132 by 24 from the text, so this box ends at 315 + 132 = 447. That is one
        ' pixel past the 446 where the two-column rows end.
        Me.chkPasteAnnoQrInside.Size = New System.Drawing.Size(132, 24)
        Me.chkPasteAnnoQrInside.TabIndex = 21
        Me.chkPasteAnnoQrInside.Text = "ページ内に収める"
        Me.chkPasteAnnoQrInside.UseVisualStyleBackColor = False
        '
        'chkPasteAnnoQrHold
        '
        Me.chkPasteAnnoQrHold.AutoSize = True
        Me.chkPasteAnnoQrHold.BackColor = System.Drawing.SystemColors.Control
        ' 191 = Panel11006 width 171 + 20 gap. Tab order in this row is the origin combo
        ' (container TabIndex 0), then Hold (20), then Inside (21).
        Me.chkPasteAnnoQrHold.Location = New System.Drawing.Point(191, 8)
        Me.chkPasteAnnoQrHold.Name = "chkPasteAnnoQrHold"
        Me.chkPasteAnnoQrHold.Size = New System.Drawing.Size(119, 24)
        Me.chkPasteAnnoQrHold.TabIndex = 20
        Me.chkPasteAnnoQrHold.Text = "位置を固定する"
        Me.chkPasteAnnoQrHold.UseVisualStyleBackColor = False
        '
        'Panel11006
        '
        Me.Panel11006.Controls.Add(Me.cboPasteAnnoQrBasePoint)
        Me.Panel11006.Controls.Add(Me.Label11004)
        Me.Panel11006.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11006.Location = New System.Drawing.Point(0, 0)
        Me.Panel11006.Name = "Panel11006"
        Me.Panel11006.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' 171 = the combo's x of 101 plus its 70-pixel width, so the column ends exactly at the
        ' combo's right edge.
        Me.Panel11006.Size = New System.Drawing.Size(171, 38)
        Me.Panel11006.TabIndex = 0
        '
        'cboPasteAnnoQrBasePoint
        '
        Me.cboPasteAnnoQrBasePoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoQrBasePoint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoQrBasePoint.FormattingEnabled = True
        Me.cboPasteAnnoQrBasePoint.Location = New System.Drawing.Point(101, 5)
        Me.cboPasteAnnoQrBasePoint.Name = "cboPasteAnnoQrBasePoint"
        ' At 70 wide, this combo is narrower than the 109 of the other inputs. At 109 it would end
        ' at 210 and overlap the Hold check box at x 191.
        Me.cboPasteAnnoQrBasePoint.Size = New System.Drawing.Size(70, 28)
        Me.cboPasteAnnoQrBasePoint.TabIndex = 13
        '
        'Label11004
        '
        Me.Label11004.AutoSize = True
        Me.Label11004.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11004.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11004.Location = New System.Drawing.Point(0, 5)
        Me.Label11004.Name = "Label11004"
        ' The right padding pads the AutoSize label to 95 so it matches the other left-column
        ' labels. The combo still uses its own fixed x = 101.
        Me.Label11004.Padding = New System.Windows.Forms.Padding(0, 5, 60, 0)
        Me.Label11004.Size = New System.Drawing.Size(95, 25)
        Me.Label11004.TabIndex = 11
        Me.Label11004.Text = "原点"
        '
        'Panel11007
        '
        Me.Panel11007.Controls.Add(Me.Panel11008)
        Me.Panel11007.Controls.Add(Me.Panel11009)
        Me.Panel11007.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11007.Location = New System.Drawing.Point(0, 196)
        Me.Panel11007.Name = "Panel11007"
        Me.Panel11007.Size = New System.Drawing.Size(580, 38)
        Me.Panel11007.TabIndex = 4
        '
        'Panel11008
        '
        Me.Panel11008.Controls.Add(Me.txtPasteAnnoQrY)
        Me.Panel11008.Controls.Add(Me.Label11005)
        Me.Panel11008.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11008.Location = New System.Drawing.Point(210, 0)
        Me.Panel11008.Name = "Panel11008"
        ' The 10-pixel left padding puts Label11005 at x 10, and is the gap from the X column.
        Me.Panel11008.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel11008.Size = New System.Drawing.Size(236, 38)
        Me.Panel11008.TabIndex = 2
        '
        'txtPasteAnnoQrY
        '
        Me.txtPasteAnnoQrY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoQrY.Location = New System.Drawing.Point(121, 5)
        Me.txtPasteAnnoQrY.Name = "txtPasteAnnoQrY"
        Me.txtPasteAnnoQrY.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoQrY.TabIndex = 12
        '
        'Label11005
        '
        Me.Label11005.AutoSize = True
        Me.Label11005.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11005.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11005.Location = New System.Drawing.Point(10, 5)
        Me.Label11005.Name = "Label11005"
        ' The label is 111 wide with 32 right padding. 10 left padding + 111 = 121, which is where
        ' the Y box starts.
        Me.Label11005.Padding = New System.Windows.Forms.Padding(0, 5, 32, 0)
        Me.Label11005.Size = New System.Drawing.Size(111, 25)
        Me.Label11005.TabIndex = 11
        Me.Label11005.Text = "Y座標(mm)"
        '
        'Panel11009
        '
        Me.Panel11009.Controls.Add(Me.txtPasteAnnoQrX)
        Me.Panel11009.Controls.Add(Me.Label11006)
        Me.Panel11009.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11009.Location = New System.Drawing.Point(0, 0)
        Me.Panel11009.Name = "Panel11009"
        Me.Panel11009.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel11009.Size = New System.Drawing.Size(210, 38)
        Me.Panel11009.TabIndex = 1
        '
        'txtPasteAnnoQrX
        '
        Me.txtPasteAnnoQrX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoQrX.Location = New System.Drawing.Point(101, 5)
        Me.txtPasteAnnoQrX.Name = "txtPasteAnnoQrX"
        Me.txtPasteAnnoQrX.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoQrX.TabIndex = 12
        '
        'Label11006
        '
        Me.Label11006.AutoSize = True
        Me.Label11006.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11006.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11006.Location = New System.Drawing.Point(0, 5)
        Me.Label11006.Name = "Label11006"
        ' The label is 95 wide with 15 right padding. The X box at x 101 is fixed rather than
        ' docked, so it does not follow this width.
        Me.Label11006.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label11006.Size = New System.Drawing.Size(95, 25)
        Me.Label11006.TabIndex = 11
        Me.Label11006.Text = "X座標(mm)"
        '
        'Panel11010
        '
        Me.Panel11010.Controls.Add(Me.txtPasteAnnoQrText)
        Me.Panel11010.Controls.Add(Me.Label11007)
        Me.Panel11010.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11010.Location = New System.Drawing.Point(0, 100)
        Me.Panel11010.Name = "Panel11010"
        Me.Panel11010.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.Panel11010.Size = New System.Drawing.Size(580, 96)
        Me.Panel11010.TabIndex = 3
        '
        'txtPasteAnnoQrText
        '
        Me.txtPasteAnnoQrText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoQrText.Location = New System.Drawing.Point(0, 25)
        ' Multiline lets Fill set the box's height. A single-line TextBox would keep its font
        ' height and not fill the 66 pixels.
        Me.txtPasteAnnoQrText.Multiline = True
        Me.txtPasteAnnoQrText.Name = "txtPasteAnnoQrText"
        Me.txtPasteAnnoQrText.Size = New System.Drawing.Size(570, 66)
        ' TabIndex 4 is only compared with Label11007's 1 inside Panel11010. Across rows, the
        ' container's TabIndex 3 decides the order.
        Me.txtPasteAnnoQrText.TabIndex = 4
        '
        'Label11007
        '
        Me.Label11007.AutoSize = True
        Me.Label11007.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11007.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11007.Location = New System.Drawing.Point(0, 5)
        Me.Label11007.Name = "Label11007"
        Me.Label11007.Size = New System.Drawing.Size(61, 20)
        Me.Label11007.TabIndex = 1
        Me.Label11007.Text = "テキスト"
        '
        'Panel11011
        '
        Me.Panel11011.Controls.Add(Me.txtPasteAnnoQrPage)
        Me.Panel11011.Controls.Add(Me.Label11008)
        Me.Panel11011.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11011.Location = New System.Drawing.Point(0, 62)
        Me.Panel11011.Name = "Panel11011"
        Me.Panel11011.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        Me.Panel11011.Size = New System.Drawing.Size(580, 38)
        Me.Panel11011.TabIndex = 2
        '
        'txtPasteAnnoQrPage
        '
        Me.txtPasteAnnoQrPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPasteAnnoQrPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoQrPage.Location = New System.Drawing.Point(110, 5)
        Me.txtPasteAnnoQrPage.Name = "txtPasteAnnoQrPage"
        Me.txtPasteAnnoQrPage.Size = New System.Drawing.Size(460, 27)
        Me.txtPasteAnnoQrPage.TabIndex = 5
        '
        'Label11008
        '
        Me.Label11008.AutoSize = True
        Me.Label11008.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11008.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11008.Location = New System.Drawing.Point(0, 5)
        Me.Label11008.Name = "Label11008"
        ' AutoSize with 62 right padding brings this label to 110 wide. That is the same as the
        ' fixed-width Label11009, so the page box and the open-reference combo start at the same
        ' x.
        Me.Label11008.Padding = New System.Windows.Forms.Padding(0, 4, 62, 5)
        ' 29 = 4 top padding + 20 text line + 5 bottom padding.
        Me.Label11008.Size = New System.Drawing.Size(110, 29)
        Me.Label11008.TabIndex = 6
        Me.Label11008.Text = "ページ"
        '
        'Panel11012
        '
        Me.Panel11012.AutoSize = True
        ' Label11009 is added second and docks Left first at x 0-110, y 10. Panel11013 then docks
        ' Top in the rest, giving x 110 and width 580 - 10 - 110 = 460.
        Me.Panel11012.Controls.Add(Me.Panel11013)
        Me.Panel11012.Controls.Add(Me.Label11009)
        Me.Panel11012.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11012.Location = New System.Drawing.Point(0, 18)
        Me.Panel11012.Name = "Panel11012"
        ' The 10-pixel top padding is the gap between the header strip and this row's label and
        ' combo.
        Me.Panel11012.Padding = New System.Windows.Forms.Padding(0, 10, 10, 0)
        Me.Panel11012.Size = New System.Drawing.Size(580, 44)
        Me.Panel11012.TabIndex = 1
        '
        'Panel11013
        '
        Me.Panel11013.Controls.Add(Me.cboPasteAnnoQrOpenReference)
        Me.Panel11013.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11013.Location = New System.Drawing.Point(110, 10)
        Me.Panel11013.Name = "Panel11013"
        ' The 5-pixel bottom padding sits under the 28-high combo, which is why Panel11013 is 34
        ' high rather than 28.
        Me.Panel11013.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Panel11013.Size = New System.Drawing.Size(460, 34)
        Me.Panel11013.TabIndex = 5
        '
        'cboPasteAnnoQrOpenReference
        '
        Me.cboPasteAnnoQrOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoQrOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoQrOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoQrOpenReference.FormattingEnabled = True
        Me.cboPasteAnnoQrOpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboPasteAnnoQrOpenReference.Name = "cboPasteAnnoQrOpenReference"
        Me.cboPasteAnnoQrOpenReference.Size = New System.Drawing.Size(460, 28)
        Me.cboPasteAnnoQrOpenReference.TabIndex = 2
        '
        'Label11009
        '
        Me.Label11009.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label11009.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11009.Location = New System.Drawing.Point(0, 10)
        Me.Label11009.Name = "Label11009"
        Me.Label11009.Padding = New System.Windows.Forms.Padding(0, 4, 10, 5)
        Me.Label11009.Size = New System.Drawing.Size(110, 34)
        Me.Label11009.TabIndex = 4
        Me.Label11009.Text = "オープン処理名"
        '
        'Label11010
        '
        Me.Label11010.BackColor = System.Drawing.Color.Gray
        Me.Label11010.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11010.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11010.Location = New System.Drawing.Point(0, 0)
        Me.Label11010.Name = "Label11010"
        Me.Label11010.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label11010.Size = New System.Drawing.Size(580, 18)
        Me.Label11010.TabIndex = 11
        Me.Label11010.Text = "アノテーション貼り付け(QRコード)"
        Me.Label11010.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel170
        '
        Me.Panel170.AutoSize = True
        Me.Panel170.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel170.Location = New System.Drawing.Point(0, 0)
        Me.Panel170.Name = "Panel170"
        Me.Panel170.Size = New System.Drawing.Size(580, 0)
        Me.Panel170.TabIndex = 12
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelPasteAnnoQr)
        ' ResumeLayout(False) re-enables layout without running it immediately. PerformLayout then
        ' lays out the containers whose AutoSize labels or docked children need sizing now.
        Me.PanelPasteAnnoQr.ResumeLayout(False)
        Me.PanelPasteAnnoQr.PerformLayout()
        ' PerformLayout follows only the containers that have an AutoSize direct child: a label, a
        ' check box, Panel11012 or Panel170. Panel11001, Panel163, Panel11007, Panel11012 and
        ' Panel11013 have no AutoSize child and only get ResumeLayout(False). An AutoSize control
        ' added to one of those would get no immediate layout pass here.
        Me.Panel11001.ResumeLayout(False)
        Me.Panel160.ResumeLayout(False)
        Me.Panel160.PerformLayout()
        Me.Panel11002.ResumeLayout(False)
        Me.Panel11002.PerformLayout()
        Me.Panel163.ResumeLayout(False)
        Me.Panel11003.ResumeLayout(False)
        Me.Panel11003.PerformLayout()
        Me.Panel11004.ResumeLayout(False)
        Me.Panel11004.PerformLayout()
        Me.Panel11005.ResumeLayout(False)
        Me.Panel11005.PerformLayout()
        Me.Panel11006.ResumeLayout(False)
        Me.Panel11006.PerformLayout()
        Me.Panel11007.ResumeLayout(False)
        Me.Panel11008.ResumeLayout(False)
        Me.Panel11008.PerformLayout()
        Me.Panel11009.ResumeLayout(False)
        Me.Panel11009.PerformLayout()
        Me.Panel11010.ResumeLayout(False)
        Me.Panel11010.PerformLayout()
        Me.Panel11011.ResumeLayout(False)
        Me.Panel11011.PerformLayout()
        Me.Panel11012.ResumeLayout(False)
        ' Panel11013 holds only the docked combo, so it is resumed without an immediate layout
        ' pass.
        Me.Panel11013.ResumeLayout(False)
        ' This resumes layout for the form itself, which was suspended at the start of this
        ' method.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' With WithEvents, Handles clauses bind to whatever control the field holds. Assigning a new
    ''' control to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents PanelPasteAnnoRect As Panel
    ''' <summary>
    ''' Friend makes each of these fields reachable from any code in the same assembly, not only
    ''' from FormConfig.
    ''' </summary>
    Friend WithEvents Panel173 As Panel
    Friend WithEvents GroupBoxPasteAnnoRect1 As GroupBox
    Friend WithEvents Panel187 As Panel
    Friend WithEvents Panel188 As Panel
End Class
