' Builds, in code, the settings pane for pasting a straight-line annotation: it creates the pane's
' child controls, nests them, and attaches the finished PanelPasteAnnoStraightLine to
' SplitContainer1.Panel2. The pane is a stack of Dock=Top rows. Several rows are split into
' Dock=Left sub-panels, and most of those pair a caption label with one input. Where a control
' ends up therefore depends on Add order, padding and widths, not on the Location values written
' here. The work runs in a fixed order: create the controls, suspend layout, set properties and
' add children, attach the pane, then resume layout. The method only builds the pane: it sets no
' input values and attaches no event handlers.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    '''<summary>
    ''' アノテーション貼り付け(直線)
    ''' </summary>
    Private Sub CreatePanelPasteAnnoStraightLine()
        ' PanelPasteAnnoStraightLine and SplitContainer1 are used here without being created, so
        ' both must exist before this runs. Each call creates a new set of child controls and adds
        ' them again, so the method must run only once per form instance.
        Me.Panel195 = New System.Windows.Forms.Panel()
        ' The order of these New calls has no effect on layout or on tab order. Only the
        ' Controls.Add order and the TabIndex values set further down decide those, so new
        ' controls can be created anywhere in this list.
        Me.Panel197 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoStraightLineArrowheadStyle = New System.Windows.Forms.ComboBox()
        Me.Label141 = New System.Windows.Forms.Label()
        Me.Panel196 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoStraightLineArrowheadType = New System.Windows.Forms.ComboBox()
        Me.Label137 = New System.Windows.Forms.Label()
        Me.Panel200 = New System.Windows.Forms.Panel()
        Me.Panel201 = New System.Windows.Forms.Panel()
        ' This check box is the only control in Panel201, which forms the right half of the colour
        ' row (y 251–289).
        Me.chkPasteAnnoStraightLineBorderTransparent = New System.Windows.Forms.CheckBox()
        Me.Panel202 = New System.Windows.Forms.Panel()
        Me.Panel203 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoStraightLineBorderColor = New System.Windows.Forms.ComboBox()
        ' This is a plain Panel with no children, so it shows nothing but its BackColor. It sits
        ' beside the colour combo box and acts as a colour swatch for that row.
        Me.panelPasteAnnoStraightLineBorderColor = New System.Windows.Forms.Panel()
        Me.Label142 = New System.Windows.Forms.Label()
        Me.Panel191 = New System.Windows.Forms.Panel()
        Me.Panel198 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoStraightLineBorderType = New System.Windows.Forms.ComboBox()
        Me.Label152 = New System.Windows.Forms.Label()
        Me.Panel194 = New System.Windows.Forms.Panel()
        ' This holds the line-width value. It is the only input in the left half of the line-type
        ' row (Panel191).
        Me.txtPasteAnnoStraightLineBorderWidth = New System.Windows.Forms.TextBox()
        Me.Label151 = New System.Windows.Forms.Label()
        Me.Panel205 = New System.Windows.Forms.Panel()
        Me.Panel206 = New System.Windows.Forms.Panel()
        ' The vertical and horizontal shift inputs share one row (Panel205): horizontal on the
        ' left, vertical on the right.
        Me.txtPasteAnnoStraightLineVerVec = New System.Windows.Forms.TextBox()
        Me.Label143 = New System.Windows.Forms.Label()
        Me.Panel207 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoStraightLineHorVec = New System.Windows.Forms.TextBox()
        Me.Label144 = New System.Windows.Forms.Label()
        Me.Panel208 = New System.Windows.Forms.Panel()
        ' These two check boxes are placed straight into Panel208 and are not docked. The
        ' base-point sub-panel beside them is docked, so the check boxes depend on it keeping its
        ' width.
        Me.chkPasteAnnoStraightLineInside = New System.Windows.Forms.CheckBox()
        Me.chkPasteAnnoStraightLineHold = New System.Windows.Forms.CheckBox()
        Me.Panel209 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoStraightLineBasePoint = New System.Windows.Forms.ComboBox()
        Me.Label145 = New System.Windows.Forms.Label()
        Me.Panel210 = New System.Windows.Forms.Panel()
        Me.Panel211 = New System.Windows.Forms.Panel()
        ' X and Y share one row (Panel210). Neither text box is docked, so each keeps the width of
        ' 109 set below.
        Me.txtPasteAnnoStraightLineY = New System.Windows.Forms.TextBox()
        Me.Label146 = New System.Windows.Forms.Label()
        Me.Panel212 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoStraightLineX = New System.Windows.Forms.TextBox()
        Me.Label147 = New System.Windows.Forms.Label()
        Me.Panel213 = New System.Windows.Forms.Panel()
        ' The page input fills the whole width that is left after its label, unlike the half-row
        ' inputs further down.
        Me.txtPasteAnnoStraightLinePage = New System.Windows.Forms.TextBox()
        Me.Label148 = New System.Windows.Forms.Label()
        Me.Panel214 = New System.Windows.Forms.Panel()
        Me.Panel215 = New System.Windows.Forms.Panel()
        ' This combo box spans the full width beside its caption in the first row under the header
        ' strip.
        Me.cboPasteAnnoStraightLineOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label149 = New System.Windows.Forms.Label()
        ' Label150 is the grey header strip at the top of the pane. It is not AutoSize, so its
        ' 18-pixel height stays fixed.
        Me.Label150 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container before any child is added, so docking is worked
        ' out once at the end instead of after each Add. Every SuspendLayout here has a matching
        ' ResumeLayout below.
        Me.PanelPasteAnnoStraightLine.SuspendLayout()
        Me.Panel195.SuspendLayout()
        Me.Panel197.SuspendLayout()
        Me.Panel196.SuspendLayout()
        Me.Panel200.SuspendLayout()
        Me.Panel201.SuspendLayout()
        Me.Panel202.SuspendLayout()
        Me.Panel203.SuspendLayout()
        Me.Panel191.SuspendLayout()
        Me.Panel198.SuspendLayout()
        Me.Panel194.SuspendLayout()
        Me.Panel205.SuspendLayout()
        Me.Panel206.SuspendLayout()
        Me.Panel207.SuspendLayout()
        Me.Panel208.SuspendLayout()
        Me.Panel209.SuspendLayout()
        Me.Panel210.SuspendLayout()
        Me.Panel211.SuspendLayout()
        Me.Panel212.SuspendLayout()
        Me.Panel213.SuspendLayout()
        Me.Panel214.SuspendLayout()
        Me.Panel215.SuspendLayout()
        ' The form itself is suspended as well, because the pane is added to
        ' SplitContainer1.Panel2 below. That Add would otherwise lay out the form before
        ' everything is resumed.
        Me.SuspendLayout()
        '
        'PanelPasteAnnoStraightLine
        '
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel195)
        ' Dock=Top controls are laid out from the last entry in this Add list back to the first.
        ' Label150, added last, takes the top strip, and Panel195, added first, ends up lowest. To
        ' insert a row, put its Add where it should appear, counting from the bottom.
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel200)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel191)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel205)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel208)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel210)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel213)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Panel214)
        Me.PanelPasteAnnoStraightLine.Controls.Add(Me.Label150)
        ' Character set 128 is the GDI Japanese (Shift-JIS) set. Every child sets this same font
        ' itself, so changing it here alone does not change the children.
        Me.PanelPasteAnnoStraightLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The panel is not docked, so it stays at this fixed point inside SplitContainer1.Panel2
        ' and does not stretch when that pane is resized.
        Me.PanelPasteAnnoStraightLine.Location = New System.Drawing.Point(30, 42)
        Me.PanelPasteAnnoStraightLine.Name = "PanelPasteAnnoStraightLine"
        ' The rows use 327 of the 422 pixels of height. That leaves 95 free, enough for two more
        ' 38-pixel rows (76).
        Me.PanelPasteAnnoStraightLine.Size = New System.Drawing.Size(563, 422)
        ' This value orders the pane among the other children of SplitContainer1.Panel2. It does
        ' not affect the rows inside the pane.
        Me.PanelPasteAnnoStraightLine.TabIndex = 51
        '
        'Panel195
        '
        Me.Panel195.Controls.Add(Me.Panel197)
        ' The reverse order also applies to Dock=Left. Panel196, added last, takes x 0–220 and
        ' Panel197 follows at 220–453, so arrowhead type sits to the left of arrowhead style.
        Me.Panel195.Controls.Add(Me.Panel196)
        Me.Panel195.Dock = System.Windows.Forms.DockStyle.Top
        ' Resulting stack in pixels: Label150 0–18, Panel214 18–62, Panel213 62–99, Panel210
        ' 99–137, Panel208 137–175, Panel205 175–213, Panel191 213–251, Panel200 251–289, this row
        ' 289–327. Docking recomputes these Locations, so the values written here only record that
        ' result.
        Me.Panel195.Location = New System.Drawing.Point(0, 289)
        Me.Panel195.Name = "Panel195"
        ' With Dock=Top the parent sets the width, so the 563 here is overwritten. The height of
        ' 38 is kept, and that height is the row's height in the stack.
        Me.Panel195.Size = New System.Drawing.Size(563, 38)
        ' Row TabIndex values rise from 12 on the top row to 21 on this bottom row, so Tab moves
        ' through the rows top to bottom. A new row needs a value that keeps that order.
        Me.Panel195.TabIndex = 21
        '
        'Panel197
        '
        Me.Panel197.Controls.Add(Me.cboPasteAnnoStraightLineArrowheadStyle)
        Me.Panel197.Controls.Add(Me.Label141)
        ' Panel197 has no left padding, so Label141, docked Left inside it, starts at x 0 of this
        ' sub-panel.
        Me.Panel197.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel197.Location = New System.Drawing.Point(220, 0)
        Me.Panel197.Name = "Panel197"
        ' Top and bottom padding of 5 centres the 28-pixel combo box in the 38-pixel row: 5 + 28 +
        ' 5 = 38.
        Me.Panel197.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' The combo box ends at 118 + 108 = 226, which leaves 7 pixels free at the right of this
        ' 233-wide sub-panel.
        Me.Panel197.Size = New System.Drawing.Size(233, 38)
        Me.Panel197.TabIndex = 2
        '
        'cboPasteAnnoStraightLineArrowheadStyle
        '
        Me.cboPasteAnnoStraightLineArrowheadStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoStraightLineArrowheadStyle.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoStraightLineArrowheadStyle.FormattingEnabled = True
        ' The combo box is not docked, so its x of 118 is fixed. Label141 ends at 87, which leaves
        ' a 31-pixel gap. A longer caption would reach the combo box rather than push it right.
        Me.cboPasteAnnoStraightLineArrowheadStyle.Location = New System.Drawing.Point(118, 5)
        Me.cboPasteAnnoStraightLineArrowheadStyle.Name = "cboPasteAnnoStraightLineArrowheadStyle"
        Me.cboPasteAnnoStraightLineArrowheadStyle.Size = New System.Drawing.Size(108, 28)
        ' Labels are not tab stops, so the combo box is the only Tab stop in this sub-panel. The
        ' 11 on the label and the 13 here only need to stay in that order within Panel197.
        Me.cboPasteAnnoStraightLineArrowheadStyle.TabIndex = 13
        '
        'Label141
        '
        Me.Label141.AutoSize = True
        Me.Label141.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label141.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label141.Location = New System.Drawing.Point(0, 5)
        Me.Label141.Name = "Label141"
        ' The 5-pixel top padding lowers the label text to line up with the text inside the combo
        ' box next to it.
        Me.Label141.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        ' The label is AutoSize, so this recorded size is recalculated from the caption and
        ' padding. The 87 is that result, and Panel197 uses it to place the label's right edge.
        Me.Label141.Size = New System.Drawing.Size(87, 25)
        Me.Label141.TabIndex = 11
        ' The caption reads "arrow style".
        Me.Label141.Text = "矢印スタイル"
        '
        'Panel196
        '
        Me.Panel196.Controls.Add(Me.cboPasteAnnoStraightLineArrowheadType)
        Me.Panel196.Controls.Add(Me.Label137)
        Me.Panel196.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel196.Location = New System.Drawing.Point(0, 0)
        Me.Panel196.Name = "Panel196"
        Me.Panel196.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' The 220 here is what puts Panel197 at x 220. Widening this sub-panel shifts the whole
        ' arrowhead-style half to the right.
        Me.Panel196.Size = New System.Drawing.Size(220, 38)
        Me.Panel196.TabIndex = 1
        '
        'cboPasteAnnoStraightLineArrowheadType
        '
        Me.cboPasteAnnoStraightLineArrowheadType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoStraightLineArrowheadType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoStraightLineArrowheadType.FormattingEnabled = True
        ' 101 + 109 = 210, which leaves 10 pixels before Panel197 starts at 220. The same x of 101
        ' is used by the base-point list and the X text box.
        Me.cboPasteAnnoStraightLineArrowheadType.Location = New System.Drawing.Point(101, 5)
        Me.cboPasteAnnoStraightLineArrowheadType.Name = "cboPasteAnnoStraightLineArrowheadType"
        Me.cboPasteAnnoStraightLineArrowheadType.Size = New System.Drawing.Size(109, 28)
        Me.cboPasteAnnoStraightLineArrowheadType.TabIndex = 13
        '
        'Label137
        '
        Me.Label137.AutoSize = True
        Me.Label137.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label137.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label137.Location = New System.Drawing.Point(0, 5)
        Me.Label137.Name = "Label137"
        Me.Label137.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        ' The AutoSize width of 74 comes from the caption alone, because this padding adds nothing
        ' on the right. The undocked combo box at 101 leaves 27 pixels of slack.
        Me.Label137.Size = New System.Drawing.Size(74, 25)
        Me.Label137.TabIndex = 11
        ' The caption reads "arrowhead type".
        Me.Label137.Text = "矢印の種類"
        '
        'Panel200
        '
        Me.Panel200.Controls.Add(Me.Panel201)
        ' Panel202 is added after Panel201, so it is docked first and takes x 0–236. The
        ' transparency sub-panel then follows at 236–378.
        Me.Panel200.Controls.Add(Me.Panel202)
        Me.Panel200.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel200.Location = New System.Drawing.Point(0, 251)
        Me.Panel200.Name = "Panel200"
        Me.Panel200.Size = New System.Drawing.Size(563, 38)
        Me.Panel200.TabIndex = 20
        '
        'Panel201
        '
        Me.Panel201.Controls.Add(Me.chkPasteAnnoStraightLineBorderTransparent)
        Me.Panel201.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel201.Location = New System.Drawing.Point(236, 0)
        Me.Panel201.Name = "Panel201"
        ' The check box inside is not docked, so this left padding of 10 does not move it. Only
        ' its own fixed Location of (14, 7) places it.
        Me.Panel201.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel201.Size = New System.Drawing.Size(142, 38)
        ' Panel202 has TabIndex 2 and this sub-panel has 3, so Tab reaches the colour list before
        ' the transparency check box.
        Me.Panel201.TabIndex = 3
        '
        'chkPasteAnnoStraightLineBorderTransparent
        '
        Me.chkPasteAnnoStraightLineBorderTransparent.AutoSize = True
        Me.chkPasteAnnoStraightLineBorderTransparent.BackColor = System.Drawing.SystemColors.Control
        Me.chkPasteAnnoStraightLineBorderTransparent.Location = New System.Drawing.Point(14, 7)
        Me.chkPasteAnnoStraightLineBorderTransparent.Name = "chkPasteAnnoStraightLineBorderTransparent"
        Me.chkPasteAnnoStraightLineBorderTransparent.Size = New System.Drawing.Size(106, 24)
        Me.chkPasteAnnoStraightLineBorderTransparent.TabIndex = 21
        ' The caption reads "make it a transparent colour". This check box has no Font of its own,
        ' so it takes the font inherited through Panel201 and Panel200.
        Me.chkPasteAnnoStraightLineBorderTransparent.Text = "透過色にする"
        ' UseVisualStyleBackColor is False, so the BackColor set above is the one drawn instead of
        ' the visual-style default.
        Me.chkPasteAnnoStraightLineBorderTransparent.UseVisualStyleBackColor = False
        '
        'Panel202
        '
        Me.Panel202.Controls.Add(Me.Panel203)
        ' Panel203 is Fill and is added first, so it is docked last and gets the space that
        ' remains. Label142 takes 0–85, the swatch 85–123, and Panel203 the remaining 236 − 123 =
        ' 113 pixels. If the Fill control were added after the Left ones, it would be laid out
        ' first and the Left controls would overlap it.
        Me.Panel202.Controls.Add(Me.panelPasteAnnoStraightLineBorderColor)
        Me.Panel202.Controls.Add(Me.Label142)
        Me.Panel202.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel202.Location = New System.Drawing.Point(0, 0)
        Me.Panel202.Name = "Panel202"
        Me.Panel202.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' The width of 236 matches the left sub-panels of the line-type and shift rows (Panel194
        ' and Panel207). Their right-hand sub-panels therefore all start at x 236.
        Me.Panel202.Size = New System.Drawing.Size(236, 38)
        Me.Panel202.TabIndex = 2
        '
        'Panel203
        '
        Me.Panel203.Controls.Add(Me.cboPasteAnnoStraightLineBorderColor)
        Me.Panel203.Dock = System.Windows.Forms.DockStyle.Fill
        ' The y of 5 comes from Panel202's top padding. The x of 123 is where the label (0–85) and
        ' the swatch (85–123) end.
        Me.Panel203.Location = New System.Drawing.Point(123, 5)
        Me.Panel203.Name = "Panel203"
        ' The 10-pixel left padding is the gap between the swatch and the colour list. The list is
        ' Fill, so its width is 113 − 10 = 103.
        Me.Panel203.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel203.Size = New System.Drawing.Size(113, 28)
        Me.Panel203.TabIndex = 13
        '
        'cboPasteAnnoStraightLineBorderColor
        '
        Me.cboPasteAnnoStraightLineBorderColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoStraightLineBorderColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoStraightLineBorderColor.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoStraightLineBorderColor.FormattingEnabled = True
        Me.cboPasteAnnoStraightLineBorderColor.Location = New System.Drawing.Point(10, 0)
        Me.cboPasteAnnoStraightLineBorderColor.Name = "cboPasteAnnoStraightLineBorderColor"
        Me.cboPasteAnnoStraightLineBorderColor.Size = New System.Drawing.Size(103, 28)
        Me.cboPasteAnnoStraightLineBorderColor.TabIndex = 12
        '
        'panelPasteAnnoStraightLineBorderColor
        '
        Me.panelPasteAnnoStraightLineBorderColor.BackColor = System.Drawing.Color.Black
        Me.panelPasteAnnoStraightLineBorderColor.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelPasteAnnoStraightLineBorderColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panelPasteAnnoStraightLineBorderColor.Location = New System.Drawing.Point(85, 5)
        Me.panelPasteAnnoStraightLineBorderColor.Name = "panelPasteAnnoStraightLineBorderColor"
        ' Dock=Left keeps the width of 38. The height comes from Panel202's display area: 38 − 5 −
        ' 5 = 28.
        Me.panelPasteAnnoStraightLineBorderColor.Size = New System.Drawing.Size(38, 28)
        ' A Panel with no children cannot take focus. Tab goes from this row's start straight to
        ' the colour list (Panel203, TabIndex 13).
        Me.panelPasteAnnoStraightLineBorderColor.TabIndex = 12
        '
        'Label142
        '
        Me.Label142.AutoSize = True
        Me.Label142.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label142.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label142.Location = New System.Drawing.Point(0, 5)
        Me.Label142.Name = "Label142"
        ' The 50-pixel right padding widens this AutoSize label to 85, and that width is what
        ' places the swatch at x=85. Changing the padding or the text moves the swatch and the
        ' colour list.
        Me.Label142.Padding = New System.Windows.Forms.Padding(0, 5, 50, 0)
        Me.Label142.Size = New System.Drawing.Size(85, 25)
        Me.Label142.TabIndex = 11
        ' The caption reads "line colour".
        Me.Label142.Text = "線色"
        '
        'Panel191
        '
        Me.Panel191.Controls.Add(Me.Panel198)
        ' Panel194 is added last, so it is docked first at x 0–236. Panel198 then takes 236–481,
        ' leaving 82 pixels of the 563-wide row unused.
        Me.Panel191.Controls.Add(Me.Panel194)
        Me.Panel191.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel191.Location = New System.Drawing.Point(0, 213)
        Me.Panel191.Name = "Panel191"
        Me.Panel191.Size = New System.Drawing.Size(563, 38)
        Me.Panel191.TabIndex = 19
        '
        'Panel198
        '
        Me.Panel198.Controls.Add(Me.cboPasteAnnoStraightLineBorderType)
        Me.Panel198.Controls.Add(Me.Label152)
        Me.Panel198.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel198.Location = New System.Drawing.Point(236, 0)
        Me.Panel198.Name = "Panel198"
        ' The left padding of 10 moves the docked Label152 to x 10. The undocked combo box keeps
        ' its own x of 118 either way.
        Me.Panel198.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel198.Size = New System.Drawing.Size(245, 38)
        Me.Panel198.TabIndex = 3
        '
        'cboPasteAnnoStraightLineBorderType
        '
        Me.cboPasteAnnoStraightLineBorderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoStraightLineBorderType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoStraightLineBorderType.FormattingEnabled = True
        ' The combo box spans 118–235 inside this 245-wide sub-panel. Label152 ends at 10 + 61 =
        ' 71, which leaves 47 pixels between caption and list.
        Me.cboPasteAnnoStraightLineBorderType.Location = New System.Drawing.Point(118, 5)
        Me.cboPasteAnnoStraightLineBorderType.Name = "cboPasteAnnoStraightLineBorderType"
        Me.cboPasteAnnoStraightLineBorderType.Size = New System.Drawing.Size(117, 28)
        Me.cboPasteAnnoStraightLineBorderType.TabIndex = 13
        '
        'Label152
        '
        Me.Label152.AutoSize = True
        Me.Label152.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label152.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label152.Location = New System.Drawing.Point(10, 5)
        Me.Label152.Name = "Label152"
        Me.Label152.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label152.Size = New System.Drawing.Size(61, 25)
        Me.Label152.TabIndex = 11
        ' The caption reads "line type".
        Me.Label152.Text = "線の種類"
        '
        'Panel194
        '
        Me.Panel194.Controls.Add(Me.txtPasteAnnoStraightLineBorderWidth)
        Me.Panel194.Controls.Add(Me.Label151)
        Me.Panel194.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel194.Location = New System.Drawing.Point(0, 0)
        Me.Panel194.Name = "Panel194"
        Me.Panel194.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel194.Size = New System.Drawing.Size(236, 38)
        Me.Panel194.TabIndex = 1
        '
        'txtPasteAnnoStraightLineBorderWidth
        '
        Me.txtPasteAnnoStraightLineBorderWidth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoStraightLineBorderWidth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoStraightLineBorderWidth.Location = New System.Drawing.Point(132, 5)
        Me.txtPasteAnnoStraightLineBorderWidth.Name = "txtPasteAnnoStraightLineBorderWidth"
        Me.txtPasteAnnoStraightLineBorderWidth.Size = New System.Drawing.Size(104, 27)
        Me.txtPasteAnnoStraightLineBorderWidth.TabIndex = 12
        '
        'Label151
        '
        Me.Label151.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label151.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label151.Location = New System.Drawing.Point(0, 5)
        Me.Label151.Name = "Label151"
        Me.Label151.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label151.Size = New System.Drawing.Size(132, 28)
        Me.Label151.TabIndex = 11
        ' The caption reads "line width (Point)", so the unit is stated only in the caption.
        Me.Label151.Text = "線幅(Point)"
        '
        'Panel205
        '
        Me.Panel205.Controls.Add(Me.Panel206)
        ' Panel207, added last, takes x 0–236 for the horizontal shift. Panel206 follows at
        ' 236–471 for the vertical shift.
        Me.Panel205.Controls.Add(Me.Panel207)
        Me.Panel205.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel205.Location = New System.Drawing.Point(0, 175)
        Me.Panel205.Name = "Panel205"
        Me.Panel205.Size = New System.Drawing.Size(563, 38)
        Me.Panel205.TabIndex = 18
        '
        'Panel206
        '
        Me.Panel206.Controls.Add(Me.txtPasteAnnoStraightLineVerVec)
        Me.Panel206.Controls.Add(Me.Label143)
        Me.Panel206.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel206.Location = New System.Drawing.Point(236, 0)
        Me.Panel206.Name = "Panel206"
        Me.Panel206.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel206.Size = New System.Drawing.Size(235, 38)
        ' Panel207 has TabIndex 0 and this sub-panel has 1, so Tab visits horizontal before
        ' vertical.
        Me.Panel206.TabIndex = 1
        '
        'txtPasteAnnoStraightLineVerVec
        '
        Me.txtPasteAnnoStraightLineVerVec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoStraightLineVerVec.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoStraightLineVerVec.Location = New System.Drawing.Point(139, 5)
        Me.txtPasteAnnoStraightLineVerVec.Name = "txtPasteAnnoStraightLineVerVec"
        ' Fill gives the text box what is left after the 10-pixel padding and the 129-wide label:
        ' 235 − 139 = 96, starting at x 139.
        Me.txtPasteAnnoStraightLineVerVec.Size = New System.Drawing.Size(96, 27)
        Me.txtPasteAnnoStraightLineVerVec.TabIndex = 12
        '
        'Label143
        '
        Me.Label143.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label143.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label143.Location = New System.Drawing.Point(10, 5)
        Me.Label143.Name = "Label143"
        Me.Label143.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        ' The fixed width of 129, plus the panel's 10-pixel left padding, ends at 139. That is the
        ' start of the vertical-shift text box.
        Me.Label143.Size = New System.Drawing.Size(129, 28)
        Me.Label143.TabIndex = 11
        ' The caption reads "vertical shift (mm)".
        Me.Label143.Text = "垂直移動量(mm)"
        '
        'Panel207
        '
        Me.Panel207.Controls.Add(Me.txtPasteAnnoStraightLineHorVec)
        Me.Panel207.Controls.Add(Me.Label144)
        Me.Panel207.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel207.Location = New System.Drawing.Point(0, 0)
        Me.Panel207.Name = "Panel207"
        Me.Panel207.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel207.Size = New System.Drawing.Size(236, 38)
        Me.Panel207.TabIndex = 0
        '
        'txtPasteAnnoStraightLineHorVec
        '
        Me.txtPasteAnnoStraightLineHorVec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoStraightLineHorVec.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoStraightLineHorVec.Location = New System.Drawing.Point(132, 5)
        Me.txtPasteAnnoStraightLineHorVec.Name = "txtPasteAnnoStraightLineHorVec"
        Me.txtPasteAnnoStraightLineHorVec.Size = New System.Drawing.Size(104, 27)
        ' Fill gives 236 − 132 = 104, starting at x 132. This matches the line-width text box
        ' above it, because both labels are a fixed 132 wide.
        Me.txtPasteAnnoStraightLineHorVec.TabIndex = 12
        '
        'Label144
        '
        Me.Label144.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label144.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label144.Location = New System.Drawing.Point(0, 5)
        Me.Label144.Name = "Label144"
        Me.Label144.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label144.Size = New System.Drawing.Size(132, 28)
        Me.Label144.TabIndex = 11
        ' The caption reads "horizontal shift (mm)".
        Me.Label144.Text = "水平移動量(mm)"
        '
        'Panel208
        '
        Me.Panel208.Controls.Add(Me.chkPasteAnnoStraightLineInside)
        Me.Panel208.Controls.Add(Me.chkPasteAnnoStraightLineHold)
        ' The two check boxes are not docked. Their fixed x of 191 and 315 assume Panel209 stays
        ' 171 wide, which leaves a 20-pixel gap. If Panel209 grows past 191, it runs under the
        ' check boxes.
        Me.Panel208.Controls.Add(Me.Panel209)
        Me.Panel208.Dock = System.Windows.Forms.DockStyle.Top
        ' Neither check box in this row sets its own Font, so both take this one.
        Me.Panel208.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel208.Location = New System.Drawing.Point(0, 137)
        Me.Panel208.Name = "Panel208"
        Me.Panel208.Size = New System.Drawing.Size(563, 38)
        Me.Panel208.TabIndex = 16
        '
        'chkPasteAnnoStraightLineInside
        '
        Me.chkPasteAnnoStraightLineInside.AutoSize = True
        Me.chkPasteAnnoStraightLineInside.BackColor = System.Drawing.SystemColors.Control
        ' Hold spans 191 + 119 = 310, which leaves a 5-pixel gap before this box at 315. Both are
        ' AutoSize, so a longer Hold caption would overlap this one.
        Me.chkPasteAnnoStraightLineInside.Location = New System.Drawing.Point(315, 8)
        Me.chkPasteAnnoStraightLineInside.Name = "chkPasteAnnoStraightLineInside"
        Me.chkPasteAnnoStraightLineInside.Size = New System.Drawing.Size(132, 24)
        ' Tab visits Panel209 (TabIndex 0) first, then Hold (20), then this box (21).
        Me.chkPasteAnnoStraightLineInside.TabIndex = 21
        ' The caption reads "fit within the page".
        Me.chkPasteAnnoStraightLineInside.Text = "ページ内に収める"
        Me.chkPasteAnnoStraightLineInside.UseVisualStyleBackColor = False
        '
        'chkPasteAnnoStraightLineHold
        '
        Me.chkPasteAnnoStraightLineHold.AutoSize = True
        Me.chkPasteAnnoStraightLineHold.BackColor = System.Drawing.SystemColors.Control
        Me.chkPasteAnnoStraightLineHold.Location = New System.Drawing.Point(191, 8)
        Me.chkPasteAnnoStraightLineHold.Name = "chkPasteAnnoStraightLineHold"
        Me.chkPasteAnnoStraightLineHold.Size = New System.Drawing.Size(119, 24)
        Me.chkPasteAnnoStraightLineHold.TabIndex = 20
        ' The caption reads "fix the position".
        Me.chkPasteAnnoStraightLineHold.Text = "位置を固定する"
        Me.chkPasteAnnoStraightLineHold.UseVisualStyleBackColor = False
        '
        'Panel209
        '
        Me.Panel209.Controls.Add(Me.cboPasteAnnoStraightLineBasePoint)
        Me.Panel209.Controls.Add(Me.Label145)
        Me.Panel209.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel209.Location = New System.Drawing.Point(0, 0)
        Me.Panel209.Name = "Panel209"
        Me.Panel209.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' The width of 171 is exactly the combo box's 101 + 70, so the list runs to this
        ' sub-panel's right edge.
        Me.Panel209.Size = New System.Drawing.Size(171, 38)
        Me.Panel209.TabIndex = 0
        '
        'cboPasteAnnoStraightLineBasePoint
        '
        Me.cboPasteAnnoStraightLineBasePoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoStraightLineBasePoint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoStraightLineBasePoint.FormattingEnabled = True
        Me.cboPasteAnnoStraightLineBasePoint.Location = New System.Drawing.Point(101, 5)
        Me.cboPasteAnnoStraightLineBasePoint.Name = "cboPasteAnnoStraightLineBasePoint"
        Me.cboPasteAnnoStraightLineBasePoint.Size = New System.Drawing.Size(70, 28)
        Me.cboPasteAnnoStraightLineBasePoint.TabIndex = 13
        '
        'Label145
        '
        Me.Label145.AutoSize = True
        Me.Label145.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label145.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label145.Location = New System.Drawing.Point(0, 5)
        Me.Label145.Name = "Label145"
        ' The 60-pixel right padding gives this label a width of 95. The base-point list is not
        ' docked and keeps its fixed x of 101, so the label must stay narrower than that.
        Me.Label145.Padding = New System.Windows.Forms.Padding(0, 5, 60, 0)
        Me.Label145.Size = New System.Drawing.Size(95, 25)
        Me.Label145.TabIndex = 11
        ' The caption reads "origin".
        Me.Label145.Text = "原点"
        '
        'Panel210
        '
        Me.Panel210.Controls.Add(Me.Panel211)
        ' Panel212, added last, takes x 0–210 for X. Panel211 follows at 210–446 for Y.
        Me.Panel210.Controls.Add(Me.Panel212)
        Me.Panel210.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel210.Location = New System.Drawing.Point(0, 99)
        Me.Panel210.Name = "Panel210"
        Me.Panel210.Size = New System.Drawing.Size(563, 38)
        Me.Panel210.TabIndex = 15
        '
        'Panel211
        '
        Me.Panel211.Controls.Add(Me.txtPasteAnnoStraightLineY)
        Me.Panel211.Controls.Add(Me.Label146)
        Me.Panel211.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel211.Location = New System.Drawing.Point(210, 0)
        Me.Panel211.Name = "Panel211"
        ' The 10-pixel left padding moves the docked Label146 to x 10. It does not move the
        ' undocked Y text box.
        Me.Panel211.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel211.Size = New System.Drawing.Size(236, 38)
        Me.Panel211.TabIndex = 2
        '
        'txtPasteAnnoStraightLineY
        '
        Me.txtPasteAnnoStraightLineY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' This text box is not docked. Its x of 121 is Panel211's 10-pixel left padding plus
        ' Label146's width of 111, which is its text plus 32 pixels of right padding.
        Me.txtPasteAnnoStraightLineY.Location = New System.Drawing.Point(121, 5)
        Me.txtPasteAnnoStraightLineY.Name = "txtPasteAnnoStraightLineY"
        ' The width of 109 ends the Y box at 230, 6 pixels short of the sub-panel's 236.
        Me.txtPasteAnnoStraightLineY.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoStraightLineY.TabIndex = 12
        '
        'Label146
        '
        Me.Label146.AutoSize = True
        Me.Label146.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label146.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label146.Location = New System.Drawing.Point(10, 5)
        Me.Label146.Name = "Label146"
        Me.Label146.Padding = New System.Windows.Forms.Padding(0, 5, 32, 0)
        Me.Label146.Size = New System.Drawing.Size(111, 25)
        Me.Label146.TabIndex = 11
        Me.Label146.Text = "Y座標(mm)"
        '
        'Panel212
        '
        Me.Panel212.Controls.Add(Me.txtPasteAnnoStraightLineX)
        Me.Panel212.Controls.Add(Me.Label147)
        Me.Panel212.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel212.Location = New System.Drawing.Point(0, 0)
        Me.Panel212.Name = "Panel212"
        Me.Panel212.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' The width of 210 ends exactly where the X box does: 101 + 109 = 210.
        Me.Panel212.Size = New System.Drawing.Size(210, 38)
        Me.Panel212.TabIndex = 1
        '
        'txtPasteAnnoStraightLineX
        '
        Me.txtPasteAnnoStraightLineX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' This text box is not docked either. Its x of 101 leaves six pixels after Label147's
        ' width of 95, and it matches the x of the base-point and arrowhead-type lists, so that
        ' column lines up.
        Me.txtPasteAnnoStraightLineX.Location = New System.Drawing.Point(101, 5)
        Me.txtPasteAnnoStraightLineX.Name = "txtPasteAnnoStraightLineX"
        Me.txtPasteAnnoStraightLineX.Size = New System.Drawing.Size(109, 27)
        Me.txtPasteAnnoStraightLineX.TabIndex = 12
        '
        'Label147
        '
        Me.Label147.AutoSize = True
        Me.Label147.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label147.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label147.Location = New System.Drawing.Point(0, 5)
        Me.Label147.Name = "Label147"
        Me.Label147.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label147.Size = New System.Drawing.Size(95, 25)
        Me.Label147.TabIndex = 11
        ' The caption reads "X coordinate (mm)". Label146 reads "Y coordinate (mm)".
        Me.Label147.Text = "X座標(mm)"
        '
        'Panel213
        '
        Me.Panel213.Controls.Add(Me.txtPasteAnnoStraightLinePage)
        Me.Panel213.Controls.Add(Me.Label148)
        Me.Panel213.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel213.Location = New System.Drawing.Point(0, 62)
        Me.Panel213.Name = "Panel213"
        ' The right padding of 10 stops the page text box at x 553. Panel214 does the same for the
        ' list above it, so both full-width inputs end at the same edge.
        Me.Panel213.Padding = New System.Windows.Forms.Padding(0, 5, 10, 5)
        ' The height of 37 is 5 + 27 + 5: the text box height between the top and bottom padding.
        ' This row is 1 pixel shorter than the 38-pixel rows below.
        Me.Panel213.Size = New System.Drawing.Size(563, 37)
        Me.Panel213.TabIndex = 13
        '
        'txtPasteAnnoStraightLinePage
        '
        Me.txtPasteAnnoStraightLinePage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPasteAnnoStraightLinePage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoStraightLinePage.Location = New System.Drawing.Point(110, 5)
        Me.txtPasteAnnoStraightLinePage.Name = "txtPasteAnnoStraightLinePage"
        Me.txtPasteAnnoStraightLinePage.Size = New System.Drawing.Size(443, 27)
        Me.txtPasteAnnoStraightLinePage.TabIndex = 5
        '
        'Label148
        '
        Me.Label148.AutoSize = True
        Me.Label148.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label148.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label148.Location = New System.Drawing.Point(0, 5)
        Me.Label148.Name = "Label148"
        ' The 62-pixel right padding makes this AutoSize label 110 wide, the same as Label149's
        ' fixed width. The page box and the list above therefore both start at x 110.
        Me.Label148.Padding = New System.Windows.Forms.Padding(0, 4, 62, 5)
        Me.Label148.Size = New System.Drawing.Size(110, 29)
        Me.Label148.TabIndex = 6
        ' The caption reads "page".
        Me.Label148.Text = "ページ"
        '
        'Panel214
        '
        Me.Panel214.AutoSize = True
        Me.Panel214.Controls.Add(Me.Panel215)
        ' Label149 is added last, so it is docked first as the Left strip at 0–110. Panel215,
        ' docked Top, then spans x 110 to 553.
        Me.Panel214.Controls.Add(Me.Label149)
        Me.Panel214.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel214.Location = New System.Drawing.Point(0, 18)
        Me.Panel214.Name = "Panel214"
        Me.Panel214.Padding = New System.Windows.Forms.Padding(0, 10, 10, 0)
        Me.Panel214.Size = New System.Drawing.Size(563, 44)
        Me.Panel214.TabIndex = 12
        '
        'Panel215
        '
        Me.Panel215.Controls.Add(Me.cboPasteAnnoStraightLineOpenReference)
        Me.Panel215.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel215.Location = New System.Drawing.Point(110, 10)
        Me.Panel215.Name = "Panel215"
        ' The bottom padding of 5 keeps a gap under the list inside the 34-pixel Panel215.
        Me.Panel215.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Panel215.Size = New System.Drawing.Size(443, 34)
        Me.Panel215.TabIndex = 5
        '
        'cboPasteAnnoStraightLineOpenReference
        '
        Me.cboPasteAnnoStraightLineOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' With DropDownList the user can only pick an entry already in Items and cannot type a
        ' value. No items are added in this method, so every combo box in this panel is empty
        ' until its Items are filled.
        Me.cboPasteAnnoStraightLineOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoStraightLineOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoStraightLineOpenReference.FormattingEnabled = True
        Me.cboPasteAnnoStraightLineOpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboPasteAnnoStraightLineOpenReference.Name = "cboPasteAnnoStraightLineOpenReference"
        Me.cboPasteAnnoStraightLineOpenReference.Size = New System.Drawing.Size(443, 28)
        ' TabIndex 2 matters only inside Panel215, because the list is the only control there.
        Me.cboPasteAnnoStraightLineOpenReference.TabIndex = 2
        '
        'Label149
        '
        Me.Label149.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label149.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label149.Location = New System.Drawing.Point(0, 10)
        Me.Label149.Name = "Label149"
        Me.Label149.Padding = New System.Windows.Forms.Padding(0, 4, 10, 5)
        Me.Label149.Size = New System.Drawing.Size(110, 34)
        Me.Label149.TabIndex = 4
        ' The caption reads "open process name".
        Me.Label149.Text = "オープン処理名"
        '
        'Label150
        '
        Me.Label150.BackColor = System.Drawing.Color.Gray
        Me.Label150.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label150.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label150.Location = New System.Drawing.Point(0, 0)
        Me.Label150.Name = "Label150"
        Me.Label150.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label150.Size = New System.Drawing.Size(563, 18)
        Me.Label150.TabIndex = 11
        Me.Label150.Text = "アノテーション貼り付け(直線)"
        ' MiddleLeft centres the text in the 18-pixel strip, and the 5-pixel left padding keeps it
        ' off the edge.
        Me.Label150.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelPasteAnnoStraightLine)
        ' ResumeLayout(False) does not lay out at once. PerformLayout follows only on containers
        ' that directly hold an AutoSize control (labels, check boxes, text boxes, or the AutoSize
        ' Panel214), so those sizes get recomputed. A container that gains an AutoSize child needs
        ' a PerformLayout here as well.
        Me.PanelPasteAnnoStraightLine.ResumeLayout(False)
        Me.PanelPasteAnnoStraightLine.PerformLayout()
        Me.Panel195.ResumeLayout(False)
        Me.Panel197.ResumeLayout(False)
        Me.Panel197.PerformLayout()
        Me.Panel196.ResumeLayout(False)
        Me.Panel196.PerformLayout()
        Me.Panel200.ResumeLayout(False)
        Me.Panel201.ResumeLayout(False)
        Me.Panel201.PerformLayout()
        Me.Panel202.ResumeLayout(False)
        Me.Panel202.PerformLayout()
        ' Panel203 holds only the Fill colour list, which is not AutoSize, so it is resumed
        ' without a PerformLayout.
        Me.Panel203.ResumeLayout(False)
        Me.Panel191.ResumeLayout(False)
        Me.Panel198.ResumeLayout(False)
        Me.Panel198.PerformLayout()
        Me.Panel194.ResumeLayout(False)
        Me.Panel194.PerformLayout()
        Me.Panel205.ResumeLayout(False)
        Me.Panel206.ResumeLayout(False)
        Me.Panel206.PerformLayout()
        Me.Panel207.ResumeLayout(False)
        Me.Panel207.PerformLayout()
        Me.Panel208.ResumeLayout(False)
        Me.Panel208.PerformLayout()
        Me.Panel209.ResumeLayout(False)
        Me.Panel209.PerformLayout()
        Me.Panel210.ResumeLayout(False)
        Me.Panel211.ResumeLayout(False)
        Me.Panel211.PerformLayout()
        Me.Panel212.ResumeLayout(False)
        Me.Panel212.PerformLayout()
        Me.Panel213.ResumeLayout(False)
        Me.Panel213.PerformLayout()
        ' Panel214 is AutoSize, but its own children (Panel215 and Label149) are not, so it gets
        ' no PerformLayout of its own here.
        Me.Panel214.ResumeLayout(False)
        Me.Panel215.ResumeLayout(False)
        ' Resuming the form with False leaves its own layout to the next pending pass instead of
        ' running it here.
        Me.ResumeLayout(False)

    End Sub

End Class
