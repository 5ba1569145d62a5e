' Builds the text-annotation paste settings section of the form in one method and hangs it on
' SplitContainer1.Panel2. Nearly every position comes from nested panels docked Top, Left, Right
' or Fill, so what appears where is decided by Add order, padding and the widths of AutoSize
' labels. The Location and Size values are mostly just the results of that docking.
' PanelPasteAnnoText and SplitContainer1 are used but not created here, so both must exist before
' the method runs. The method only creates and arranges controls: it fills no combo box or list,
' attaches no event handler, and the only starting values are the two swatch colors.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the text-annotation paste settings section. A gray header label sits above a
    ''' three-tab control (basic, font, detail), and the whole section is attached to
    ''' SplitContainer1.Panel2. It follows the designer pattern: create every control, suspend
    ''' layout, set properties and parents, then resume layout.
    ''' </summary>
    Private Sub CreatePanelPasteAnnoText()
        ' Every control is constructed before any property or parent is set. This lets the
        ' Controls.Add calls below reference any control in any order without hitting a null
        ' field.
        Me.Panel10000 = New System.Windows.Forms.Panel()
        ' Controls are created roughly in the order they nest on screen: the tab control, then
        ' each page followed by its panels, labels and inputs. Creating a control does not show
        ' it; each becomes visible only once it is added to a parent below.
        Me.TabPasteAnnoText = New System.Windows.Forms.TabControl()
        Me.TabPagePasteAnnoTextBasic = New System.Windows.Forms.TabPage()
        ' The panel numbers follow page order. Panel10001 to Panel10015 belong to the basic tab,
        ' Panel10016 and Panel10017 to the font tab, and Panel10018 to Panel10033 to the detail
        ' tab. Panel10000 is the outer holder of the tab control.
        Me.Panel10001 = New System.Windows.Forms.Panel()
        ' SplitContainer3 is the only split container created here. SplitContainer1, whose Panel2
        ' receives the finished section at the end, is referenced but not created in this method.
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        ' Of the thirteen text boxes built here, only this one is later made multiline. Every
        ' other text box stays single-line and keeps the 27 px height its font gives it.
        Me.txtPasteAnnoTextFormat = New System.Windows.Forms.TextBox()
        Me.Panel10002 = New System.Windows.Forms.Panel()
        Me.chkPasteAnnoTextFontDisp = New System.Windows.Forms.CheckBox()
        ' Label10000 to Label10007 are captions on the basic tab, Label10008 to Label10017 are
        ' captions on the detail tab, and Label10018 is the gray section header.
        Me.Label10000 = New System.Windows.Forms.Label()
        Me.Panel10003 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextPage = New System.Windows.Forms.TextBox()
        Me.Label10001 = New System.Windows.Forms.Label()
        Me.Panel10004 = New System.Windows.Forms.Panel()
        Me.Panel10005 = New System.Windows.Forms.Panel()
        ' There are five combo boxes in total: four on the basic tab (open reference, background
        ' color, text color, origin) and one on the detail tab (direction). All five are set to
        ' DropDownList further down.
        Me.cboPasteAnnoTextOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label10002 = New System.Windows.Forms.Label()
        Me.Panel10006 = New System.Windows.Forms.Panel()
        Me.Panel10007 = New System.Windows.Forms.Panel()
        Me.Panel10008 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoTextBackColor = New System.Windows.Forms.ComboBox()
        Me.PanelPasteAnnoTextBackColor = New System.Windows.Forms.Panel()
        Me.Label10003 = New System.Windows.Forms.Label()
        Me.Panel10009 = New System.Windows.Forms.Panel()
        Me.Panel10010 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoTextForeColor = New System.Windows.Forms.ComboBox()
        Me.panelPasteAnnoTextForeColor = New System.Windows.Forms.Panel()
        Me.Label10004 = New System.Windows.Forms.Label()
        Me.Panel10011 = New System.Windows.Forms.Panel()
        ' None of the five checkboxes in this section is docked. Each is AutoSize and placed by
        ' its Location, with a transparent background.
        Me.chkPasteAnnoTextInside = New System.Windows.Forms.CheckBox()
        Me.chkPasteAnnoTextHold = New System.Windows.Forms.CheckBox()
        Me.Panel10012 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoTextBasePoint = New System.Windows.Forms.ComboBox()
        Me.Label10005 = New System.Windows.Forms.Label()
        Me.Panel10013 = New System.Windows.Forms.Panel()
        Me.Panel10014 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextY = New System.Windows.Forms.TextBox()
        Me.Label10006 = New System.Windows.Forms.Label()
        Me.Panel10015 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextX = New System.Windows.Forms.TextBox()
        Me.Label10007 = New System.Windows.Forms.Label()
        ' The font page is the simplest of the three: one padded panel holding the list, with a
        ' single-button column docked to its right.
        Me.TabPagePasteAnnoTextFont = New System.Windows.Forms.TabPage()
        Me.Panel10016 = New System.Windows.Forms.Panel()
        Me.livPasteAnnoTextFont = New System.Windows.Forms.ListView()
        Me.Panel10017 = New System.Windows.Forms.Panel()
        Me.btnPasteAnnoTextFont = New System.Windows.Forms.Button()
        Me.TabPagePasteAnnoTextDetail = New System.Windows.Forms.TabPage()
        Me.Panel10018 = New System.Windows.Forms.Panel()
        ' Each detail-tab row is a Top-docked panel holding two Left-docked groups, and each group
        ' holds a label and an input. The creation calls here walk through those rows one after
        ' another.
        Me.Panel10019 = New System.Windows.Forms.Panel()
        Me.Panel10020 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextLeftMargin = New System.Windows.Forms.TextBox()
        Me.Label10008 = New System.Windows.Forms.Label()
        Me.Panel10021 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextBottomMargin = New System.Windows.Forms.TextBox()
        Me.Label10009 = New System.Windows.Forms.Label()
        Me.Panel10022 = New System.Windows.Forms.Panel()
        Me.Panel10023 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextRightMargin = New System.Windows.Forms.TextBox()
        Me.Label10010 = New System.Windows.Forms.Label()
        Me.Panel10024 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextTopMargin = New System.Windows.Forms.TextBox()
        Me.Label10011 = New System.Windows.Forms.Label()
        Me.Panel10025 = New System.Windows.Forms.Panel()
        Me.Panel10026 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextSpacing = New System.Windows.Forms.TextBox()
        Me.Label10012 = New System.Windows.Forms.Label()
        Me.Panel10027 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextLineSpace = New System.Windows.Forms.TextBox()
        Me.Label10013 = New System.Windows.Forms.Label()
        Me.Panel10028 = New System.Windows.Forms.Panel()
        Me.Panel10029 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextOrientation = New System.Windows.Forms.TextBox()
        Me.Label10014 = New System.Windows.Forms.Label()
        Me.Panel10030 = New System.Windows.Forms.Panel()
        Me.cboPasteAnnoTextDirection = New System.Windows.Forms.ComboBox()
        Me.Label10015 = New System.Windows.Forms.Label()
        ' The group box frames the word-wrap inputs. Its visible heading is
        ' chkPasteAnnoTextWordWrap rather than its own caption.
        Me.GroupBox10000 = New System.Windows.Forms.GroupBox()
        Me.chkPasteAnnoTextWordWrapAutoHeight = New System.Windows.Forms.CheckBox()
        Me.Panel10031 = New System.Windows.Forms.Panel()
        Me.Panel10032 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextWordWrapHeight = New System.Windows.Forms.TextBox()
        Me.Label10016 = New System.Windows.Forms.Label()
        Me.Panel10033 = New System.Windows.Forms.Panel()
        Me.txtPasteAnnoTextWordWrapWidth = New System.Windows.Forms.TextBox()
        Me.Label10017 = New System.Windows.Forms.Label()
        Me.chkPasteAnnoTextWordWrap = New System.Windows.Forms.CheckBox()
        Me.Label10018 = New System.Windows.Forms.Label()
        ' PanelPasteAnnoText is used but not constructed in this method, so it must already exist
        ' when this runs or this call throws NullReferenceException. Every container suspended
        ' here must be resumed at the end; one left suspended never re-runs its dock layout.
        Me.PanelPasteAnnoText.SuspendLayout()
        ' Suspension runs from the outside in, parent before children. The ResumeLayout calls at
        ' the end follow the same order.
        Me.Panel10000.SuspendLayout()
        Me.TabPasteAnnoText.SuspendLayout()
        Me.TabPagePasteAnnoTextBasic.SuspendLayout()
        Me.Panel10001.SuspendLayout()
        ' SplitContainer implements ISupportInitialize. Between BeginInit and EndInit, its min
        ' sizes and SplitterDistance are stored without being checked against each other or
        ' against the container size.
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        ' The two panels of SplitContainer3 are suspended separately. Each is a container with its
        ' own docked rows, and suspending SplitContainer3 alone does not stop layout inside its
        ' child panels.
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        ' Each panel that has children is suspended, as is the group box. The two childless swatch
        ' panels and all leaf controls (labels, text boxes, combo boxes, checkboxes, the list and
        ' the button) are not suspended, since nothing is docked inside them.
        Me.Panel10002.SuspendLayout()
        Me.Panel10003.SuspendLayout()
        Me.Panel10004.SuspendLayout()
        Me.Panel10005.SuspendLayout()
        Me.Panel10006.SuspendLayout()
        Me.Panel10007.SuspendLayout()
        Me.Panel10008.SuspendLayout()
        Me.Panel10009.SuspendLayout()
        Me.Panel10010.SuspendLayout()
        Me.Panel10011.SuspendLayout()
        Me.Panel10012.SuspendLayout()
        Me.Panel10013.SuspendLayout()
        Me.Panel10014.SuspendLayout()
        Me.Panel10015.SuspendLayout()
        ' A TabPage is itself a container, so the font and detail pages are suspended here just as
        ' the basic page was earlier.
        Me.TabPagePasteAnnoTextFont.SuspendLayout()
        Me.Panel10016.SuspendLayout()
        Me.Panel10017.SuspendLayout()
        Me.TabPagePasteAnnoTextDetail.SuspendLayout()
        Me.Panel10018.SuspendLayout()
        Me.Panel10019.SuspendLayout()
        Me.Panel10020.SuspendLayout()
        Me.Panel10021.SuspendLayout()
        Me.Panel10022.SuspendLayout()
        Me.Panel10023.SuspendLayout()
        Me.Panel10024.SuspendLayout()
        Me.Panel10025.SuspendLayout()
        Me.Panel10026.SuspendLayout()
        Me.Panel10027.SuspendLayout()
        Me.Panel10028.SuspendLayout()
        Me.Panel10029.SuspendLayout()
        Me.Panel10030.SuspendLayout()
        ' The group box is suspended before the three panels inside it, keeping
        ' parent-before-child order for the word-wrap block.
        Me.GroupBox10000.SuspendLayout()
        Me.Panel10031.SuspendLayout()
        Me.Panel10032.SuspendLayout()
        Me.Panel10033.SuspendLayout()
        ' The form itself is suspended last and resumed last, so the whole section is laid out in
        ' one pass.
        Me.SuspendLayout()
        '
        'PanelPasteAnnoText
        '
        Me.PanelPasteAnnoText.Controls.Add(Me.Panel10000)
        ' Docking runs from the last-added control to the first. Label10018 (Top) is placed first
        ' and takes the top 18 px, and Panel10000 (Fill) gets the rest, which is why it sits at y
        ' = 18. Swapping these two Add calls would put the fill panel under the header.
        Me.PanelPasteAnnoText.Controls.Add(Me.Label10018)
        ' This panel is not docked, so its position and size inside SplitContainer1.Panel2 are
        ' fixed pixels. 612 x 458 is the header (18) plus Panel10000 (440).
        Me.PanelPasteAnnoText.Location = New System.Drawing.Point(57, 34)
        ' The Name strings match the field names. They are what Controls.Find and name-keyed
        ' lookups use, while this method works through the fields directly.
        Me.PanelPasteAnnoText.Name = "PanelPasteAnnoText"
        Me.PanelPasteAnnoText.Size = New System.Drawing.Size(612, 458)
        ' TabIndex 43 orders this section among the other children of SplitContainer1.Panel2 when
        ' the user tabs between them.
        Me.PanelPasteAnnoText.TabIndex = 43
        '
        'Panel10000
        '
        Me.Panel10000.Controls.Add(Me.TabPasteAnnoText)
        ' Fills what the header leaves: 458 - 18 = 440 px high.
        Me.Panel10000.Dock = System.Windows.Forms.DockStyle.Fill
        ' This Location is simply what Fill docking produces, just below the 18 px header. Layout
        ' overwrites it, so editing it here has no lasting effect.
        Me.Panel10000.Location = New System.Drawing.Point(0, 18)
        Me.Panel10000.Name = "Panel10000"
        ' The 10 px top padding is the gap between the gray header and the tab strip, so the tab
        ' control is 440 - 10 = 430 px high.
        Me.Panel10000.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        ' The stored 612 x 440 is the Fill result. If PanelPasteAnnoText is resized, docking
        ' recomputes it and this figure no longer matches.
        Me.Panel10000.Size = New System.Drawing.Size(612, 440)
        Me.Panel10000.TabIndex = 15
        '
        'TabPasteAnnoText
        '
        Me.TabPasteAnnoText.Controls.Add(Me.TabPagePasteAnnoTextBasic)
        ' Pages appear in the strip in Add order: basic, font, detail. The page TabIndex values
        ' (0, 2, 1) do not reorder them.
        Me.TabPasteAnnoText.Controls.Add(Me.TabPagePasteAnnoTextFont)
        Me.TabPasteAnnoText.Controls.Add(Me.TabPagePasteAnnoTextDetail)
        ' Fill respects Panel10000's 10 px top padding. That is why the Location set below is (0,
        ' 10) rather than the panel's origin.
        Me.TabPasteAnnoText.Dock = System.Windows.Forms.DockStyle.Fill
        ' 9.75 pt regular in the named font. The last argument is the GDI character set; 128 is
        ' the Windows Shift-JIS charset constant, which the Japanese captions rely on when the
        ' font is matched. Most child controls repeat this same font explicitly instead of
        ' inheriting it.
        Me.TabPasteAnnoText.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabPasteAnnoText.Location = New System.Drawing.Point(0, 10)
        Me.TabPasteAnnoText.Name = "TabPasteAnnoText"
        ' The basic tab (index 0) is the first page shown when the section opens.
        Me.TabPasteAnnoText.SelectedIndex = 0
        Me.TabPasteAnnoText.Size = New System.Drawing.Size(612, 430)
        Me.TabPasteAnnoText.TabIndex = 15
        '
        'TabPagePasteAnnoTextBasic
        '
        Me.TabPagePasteAnnoTextBasic.Controls.Add(Me.Panel10001)
        ' Location and size are the client area left inside the tab control: 612 - 2*4 = 604 wide
        ' and 430 - 29 - 4 = 397 high. The tab control recomputes these from the header height, so
        ' they only describe the design-time look.
        Me.TabPagePasteAnnoTextBasic.Location = New System.Drawing.Point(4, 29)
        Me.TabPagePasteAnnoTextBasic.Name = "TabPagePasteAnnoTextBasic"
        ' The 3 px page padding plus Panel10001's 10 px padding place SplitContainer3 13 px in
        ' from each edge of the page.
        Me.TabPagePasteAnnoTextBasic.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePasteAnnoTextBasic.Size = New System.Drawing.Size(604, 397)
        Me.TabPagePasteAnnoTextBasic.TabIndex = 0
        Me.TabPagePasteAnnoTextBasic.Text = "基本"
        ' With UseVisualStyleBackColor True, the page is painted with the themed tab background
        ' when visual styles are active, instead of its BackColor.
        Me.TabPagePasteAnnoTextBasic.UseVisualStyleBackColor = True
        '
        'Panel10001
        '
        Me.Panel10001.Controls.Add(Me.SplitContainer3)
        Me.Panel10001.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10001.Location = New System.Drawing.Point(3, 3)
        Me.Panel10001.Name = "Panel10001"
        ' Padding of 10 on every side is the margin around SplitContainer3, giving 598 - 20 = 578
        ' wide by 391 - 20 = 371 high.
        Me.Panel10001.Padding = New System.Windows.Forms.Padding(10)
        ' 598 x 391 is the page's 604 x 397 minus its 3 px padding on each side.
        Me.Panel10001.Size = New System.Drawing.Size(598, 391)
        Me.Panel10001.TabIndex = 13
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        ' (10, 10) follows directly from Panel10001's padding. Fill docking recomputes it in any
        ' case.
        Me.SplitContainer3.Location = New System.Drawing.Point(10, 10)
        Me.SplitContainer3.Name = "SplitContainer3"
        ' Horizontal orientation stacks Panel1 above Panel2, so the splitter moves up and down
        ' between the text-entry area and the position/color rows.
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.txtPasteAnnoTextFormat)
        ' txtPasteAnnoTextFormat, added just above, is first in the collection, so it is docked
        ' last and gets only what the three Top rows leave. Among the rows, Panel10004 is added
        ' last and docks first at y = 0, followed by Panel10003 at 34 and Panel10002 at 75. A new
        ' row must be slotted into this reversed Add order.
        Me.SplitContainer3.Panel1.Controls.Add(Me.Panel10002)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Panel10003)
        Me.SplitContainer3.Panel1.Controls.Add(Me.Panel10004)
        ' The three Top rows in Panel1 take 34 + 41 + 35 = 110 px. A minimum of 140 keeps at least
        ' 30 px for the multiline text box when the splitter is dragged up.
        Me.SplitContainer3.Panel1MinSize = 140
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.Panel10006)
        ' Panel2 uses the same reversal. Panel10013 (X and Y) is added last and docks at y = 0,
        ' Panel10011 (origin and checkboxes) at 38, and Panel10006 (colors) at 76. The 171 px
        ' panel leaves 171 - 114 = 57 px empty below the last row.
        Me.SplitContainer3.Panel2.Controls.Add(Me.Panel10011)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Panel10013)
        ' The three 38 px rows in Panel2 total 114 px, so a 120 px minimum keeps all of them
        ' visible. Panel1MinSize + Panel2MinSize + the splitter width must fit in the container
        ' height (140 + 120 + 4 <= 371). Otherwise setting SplitterDistance after initialization
        ' fails.
        Me.SplitContainer3.Panel2MinSize = 120
        ' Because the orientation is horizontal, the splitter moves along the 371 px height. The
        ' 578 px width only sets how wide both panels are.
        Me.SplitContainer3.Size = New System.Drawing.Size(578, 371)
        ' Set after Size because the distance is validated against the size. With the default 4 px
        ' splitter, Panel2 gets 371 - 196 - 4 = 171 px and Panel1 gets 196, of which 196 - 110 =
        ' 86 px go to the text box.
        Me.SplitContainer3.SplitterDistance = 196
        ' TabIndex on the rows follows their visual top-to-bottom order (1, 2, 3, 4 in Panel1; 5,
        ' 6, 7 in Panel2), not the Add order, which is reversed for docking.
        Me.SplitContainer3.TabIndex = 0
        '
        'txtPasteAnnoTextFormat
        '
        Me.txtPasteAnnoTextFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextFormat.Location = New System.Drawing.Point(0, 110)
        ' Multiline is what lets Fill set the height. A single-line TextBox keeps the height its
        ' font dictates and would leave the rest of Panel1 empty.
        Me.txtPasteAnnoTextFormat.Multiline = True
        Me.txtPasteAnnoTextFormat.Name = "txtPasteAnnoTextFormat"
        Me.txtPasteAnnoTextFormat.Size = New System.Drawing.Size(578, 86)
        Me.txtPasteAnnoTextFormat.TabIndex = 4
        '
        'Panel10002
        '
        Me.Panel10002.Controls.Add(Me.chkPasteAnnoTextFontDisp)
        ' The checkbox is added before the label, so it comes earlier in the collection and is
        ' drawn on top of the label where the two overlap.
        Me.Panel10002.Controls.Add(Me.Label10000)
        Me.Panel10002.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10002.Location = New System.Drawing.Point(0, 75)
        Me.Panel10002.Name = "Panel10002"
        ' The 5 px top and bottom padding positions only the docked label, at y = 5. The checkbox
        ' is not docked, so it ignores padding and uses its own Location.
        Me.Panel10002.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel10002.Size = New System.Drawing.Size(578, 35)
        Me.Panel10002.TabIndex = 3
        '
        'chkPasteAnnoTextFontDisp
        '
        Me.chkPasteAnnoTextFontDisp.AutoSize = True
        ' Transparent back color lets the label's row show through where the checkbox overlaps it.
        ' It only takes effect because UseVisualStyleBackColor is False.
        Me.chkPasteAnnoTextFontDisp.BackColor = System.Drawing.Color.Transparent
        ' Not docked: x = 80 places it just right of the 61 px wide label text. A longer label
        ' text would run under the checkbox.
        Me.chkPasteAnnoTextFontDisp.Location = New System.Drawing.Point(80, 4)
        Me.chkPasteAnnoTextFontDisp.Name = "chkPasteAnnoTextFontDisp"
        ' The checkbox sets no Font of its own, so it inherits the tab control's font through its
        ' parents. AutoSize measures the caption in that font at run time, so 171 x 24 is only the
        ' design-time result.
        Me.chkPasteAnnoTextFontDisp.Size = New System.Drawing.Size(171, 24)
        Me.chkPasteAnnoTextFontDisp.TabIndex = 2
        Me.chkPasteAnnoTextFontDisp.Text = "指定フォントで表示する"
        Me.chkPasteAnnoTextFontDisp.UseVisualStyleBackColor = False
        '
        'Label10000
        '
        Me.Label10000.AutoSize = True
        ' Docked Top, the label starts at the panel's 5 px top padding. AutoSize sets its height
        ' from the font, here 20 px.
        Me.Label10000.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10000.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10000.Location = New System.Drawing.Point(0, 5)
        Me.Label10000.Name = "Label10000"
        Me.Label10000.Size = New System.Drawing.Size(61, 20)
        Me.Label10000.TabIndex = 1
        Me.Label10000.Text = "テキスト"
        '
        'Panel10003
        '
        Me.Panel10003.Controls.Add(Me.txtPasteAnnoTextPage)
        ' The page text box is added before its label. The label therefore docks Left first, and
        ' the text box docks Top in the remaining width, starting at x = 110.
        Me.Panel10003.Controls.Add(Me.Label10001)
        Me.Panel10003.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10003.Location = New System.Drawing.Point(0, 34)
        Me.Panel10003.Name = "Panel10003"
        Me.Panel10003.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' 41 px is 5 px of padding above and below the 29 px label, with 2 px to spare.
        Me.Panel10003.Size = New System.Drawing.Size(578, 41)
        Me.Panel10003.TabIndex = 2
        '
        'txtPasteAnnoTextPage
        '
        Me.txtPasteAnnoTextPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtPasteAnnoTextPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 110 is the width of Label10001 docked on its left, and y = 5 is the panel's top
        ' padding.
        Me.txtPasteAnnoTextPage.Location = New System.Drawing.Point(110, 5)
        Me.txtPasteAnnoTextPage.Name = "txtPasteAnnoTextPage"
        ' Docked Top, the single-line text box keeps its 27 px height and only its width is
        ' stretched, to 578 - 110 = 468.
        Me.txtPasteAnnoTextPage.Size = New System.Drawing.Size(468, 27)
        Me.txtPasteAnnoTextPage.TabIndex = 5
        '
        'Label10001
        '
        Me.Label10001.AutoSize = True
        ' AutoSize width is the text width plus the 62 px right padding, giving 110 px. That
        ' matches the fixed 110 px width of Label10002 so both input fields start at the same x.
        ' Changing this text or font shifts the page field.
        Me.Label10001.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10001.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10001.Location = New System.Drawing.Point(0, 5)
        Me.Label10001.Name = "Label10001"
        ' The 4 px top and 5 px bottom padding make the AutoSize height 20 + 9 = 29 px. That is
        ' why this row is taller than the others in Panel1.
        Me.Label10001.Padding = New System.Windows.Forms.Padding(0, 4, 62, 5)
        Me.Label10001.Size = New System.Drawing.Size(110, 29)
        Me.Label10001.TabIndex = 6
        Me.Label10001.Text = "ページ"
        '
        'Panel10004
        '
        Me.Panel10004.AutoSize = True
        ' Panel10005 is added before Label10002, so the fixed 110 px label docks Left first and
        ' the combo panel docks Top beside it from x = 110.
        Me.Panel10004.Controls.Add(Me.Panel10005)
        Me.Panel10004.Controls.Add(Me.Label10002)
        Me.Panel10004.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10004.Location = New System.Drawing.Point(0, 0)
        Me.Panel10004.Name = "Panel10004"
        Me.Panel10004.Size = New System.Drawing.Size(578, 34)
        Me.Panel10004.TabIndex = 1
        '
        'Panel10005
        '
        Me.Panel10005.Controls.Add(Me.cboPasteAnnoTextOpenReference)
        Me.Panel10005.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10005.Location = New System.Drawing.Point(110, 0)
        Me.Panel10005.Name = "Panel10005"
        ' The 5 px bottom padding is the gap between this combo box and the page row beneath it.
        Me.Panel10005.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Panel10005.Size = New System.Drawing.Size(468, 34)
        Me.Panel10005.TabIndex = 5
        '
        'cboPasteAnnoTextOpenReference
        '
        Me.cboPasteAnnoTextOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList allows only listed items, so no free text can be typed. SelectedIndex stays
        ' -1 until items exist and one is chosen.
        Me.cboPasteAnnoTextOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoTextOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' FormattingEnabled lets the combo box's Format and FormatString settings shape how items
        ' are shown. No items are added in this method.
        Me.cboPasteAnnoTextOpenReference.FormattingEnabled = True
        Me.cboPasteAnnoTextOpenReference.Location = New System.Drawing.Point(0, 0)
        Me.cboPasteAnnoTextOpenReference.Name = "cboPasteAnnoTextOpenReference"
        ' A ComboBox's height comes from its font (28 px here). Fill docking changes only its
        ' width, to 468.
        Me.cboPasteAnnoTextOpenReference.Size = New System.Drawing.Size(468, 28)
        Me.cboPasteAnnoTextOpenReference.TabIndex = 2
        '
        'Label10002
        '
        Me.Label10002.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10002.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10002.Location = New System.Drawing.Point(0, 0)
        Me.Label10002.Name = "Label10002"
        ' Unlike the other captions, this label is not AutoSize. Its width stays 110 whatever the
        ' caption, so a longer caption wraps or is cut off inside that width instead of pushing
        ' the combo box to the right.
        Me.Label10002.Padding = New System.Windows.Forms.Padding(0, 4, 10, 5)
        Me.Label10002.Size = New System.Drawing.Size(110, 34)
        Me.Label10002.TabIndex = 4
        Me.Label10002.Text = "オープン処理名"
        '
        'Panel10006
        '
        Me.Panel10006.Controls.Add(Me.Panel10007)
        ' Panel10007 is added before Panel10009, so the text color group docks Left first at x = 0
        ' and the background group follows at x = 200. The remaining 578 - 410 = 168 px of the row
        ' stay empty.
        Me.Panel10006.Controls.Add(Me.Panel10009)
        Me.Panel10006.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10006.Location = New System.Drawing.Point(0, 76)
        Me.Panel10006.Name = "Panel10006"
        Me.Panel10006.Size = New System.Drawing.Size(578, 38)
        Me.Panel10006.TabIndex = 7
        '
        'Panel10007
        '
        Me.Panel10007.Controls.Add(Me.Panel10008)
        ' Inside each color group the Add order is reversed again. The label docks Left first,
        ' then the 38 px swatch, and the combo panel fills whatever is left.
        Me.Panel10007.Controls.Add(Me.PanelPasteAnnoTextBackColor)
        Me.Panel10007.Controls.Add(Me.Label10003)
        Me.Panel10007.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10007.Location = New System.Drawing.Point(200, 0)
        Me.Panel10007.Name = "Panel10007"
        ' The 10 px left padding separates this group from the text color group to its left.
        Me.Panel10007.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        ' 210 = 10 px left padding + 58 px label + 38 px swatch + 104 px combo panel.
        Me.Panel10007.Size = New System.Drawing.Size(210, 38)
        Me.Panel10007.TabIndex = 1
        '
        'Panel10008
        '
        Me.Panel10008.Controls.Add(Me.cboPasteAnnoTextBackColor)
        ' The 10 px left padding inside this fill panel is the gap between the color swatch and
        ' the combo box.
        Me.Panel10008.Dock = System.Windows.Forms.DockStyle.Fill
        ' x = 106 is the group's 10 px left padding plus the 58 px label and the 38 px swatch.
        Me.Panel10008.Location = New System.Drawing.Point(106, 5)
        Me.Panel10008.Name = "Panel10008"
        Me.Panel10008.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        ' 104 x 28 is what the group leaves: 210 - 106 = 104 wide, and 38 minus 5 px of padding
        ' above and below = 28 high.
        Me.Panel10008.Size = New System.Drawing.Size(104, 28)
        Me.Panel10008.TabIndex = 13
        '
        'cboPasteAnnoTextBackColor
        '
        Me.cboPasteAnnoTextBackColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoTextBackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoTextBackColor.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoTextBackColor.FormattingEnabled = True
        ' (10, 0) comes from Panel10008's 10 px left padding, which leaves the combo box 104 - 10
        ' = 94 px wide.
        Me.cboPasteAnnoTextBackColor.Location = New System.Drawing.Point(10, 0)
        Me.cboPasteAnnoTextBackColor.Name = "cboPasteAnnoTextBackColor"
        Me.cboPasteAnnoTextBackColor.Size = New System.Drawing.Size(94, 28)
        Me.cboPasteAnnoTextBackColor.TabIndex = 12
        '
        'PanelPasteAnnoTextBackColor
        '
        Me.PanelPasteAnnoTextBackColor.BackColor = System.Drawing.Color.White
        ' The swatch is a panel with no children. Its BackColor, white to start, is the only thing
        ' it shows. Docked Left after the label, it sits at x = 68.
        Me.PanelPasteAnnoTextBackColor.Dock = System.Windows.Forms.DockStyle.Left
        ' A panel draws no text of its own, and this one has no children, so this ForeColor has no
        ' visible effect.
        Me.PanelPasteAnnoTextBackColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PanelPasteAnnoTextBackColor.Location = New System.Drawing.Point(68, 5)
        Me.PanelPasteAnnoTextBackColor.Name = "PanelPasteAnnoTextBackColor"
        ' The 38 px width is fixed. The 28 px height is the row's 38 px minus 5 px of padding
        ' above and below.
        Me.PanelPasteAnnoTextBackColor.Size = New System.Drawing.Size(38, 28)
        Me.PanelPasteAnnoTextBackColor.TabIndex = 12
        '
        'Label10003
        '
        Me.Label10003.AutoSize = True
        ' x = 10 is the group's left padding. The AutoSize width of 58 includes the label's 10 px
        ' right padding, which is the gap before the swatch.
        Me.Label10003.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10003.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10003.Location = New System.Drawing.Point(10, 5)
        Me.Label10003.Name = "Label10003"
        ' The 5 px top padding moves the caption down. With 20 px of text, the label is 25 px
        ' tall.
        Me.Label10003.Padding = New System.Windows.Forms.Padding(0, 5, 10, 0)
        Me.Label10003.Size = New System.Drawing.Size(58, 25)
        Me.Label10003.TabIndex = 11
        Me.Label10003.Text = "背景色"
        '
        'Panel10009
        '
        Me.Panel10009.Controls.Add(Me.Panel10010)
        ' This group has the same structure as the background group, but without the 10 px left
        ' padding, because it starts at the row's left edge.
        Me.Panel10009.Controls.Add(Me.panelPasteAnnoTextForeColor)
        Me.Panel10009.Controls.Add(Me.Label10004)
        Me.Panel10009.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10009.Location = New System.Drawing.Point(0, 0)
        Me.Panel10009.Name = "Panel10009"
        Me.Panel10009.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' 200 = 59 px label + 38 px swatch + 103 px combo panel.
        Me.Panel10009.Size = New System.Drawing.Size(200, 38)
        Me.Panel10009.TabIndex = 0
        '
        'Panel10010
        '
        Me.Panel10010.Controls.Add(Me.cboPasteAnnoTextForeColor)
        Me.Panel10010.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10010.Location = New System.Drawing.Point(97, 5)
        Me.Panel10010.Name = "Panel10010"
        ' The 10 px left padding is the gap after the swatch, so the combo box is 103 - 10 = 93
        ' wide. That is 1 px narrower than the background combo, because Label10004 is 1 px wider.
        Me.Panel10010.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel10010.Size = New System.Drawing.Size(103, 28)
        Me.Panel10010.TabIndex = 13
        '
        'cboPasteAnnoTextForeColor
        '
        Me.cboPasteAnnoTextForeColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoTextForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoTextForeColor.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoTextForeColor.FormattingEnabled = True
        Me.cboPasteAnnoTextForeColor.Location = New System.Drawing.Point(10, 0)
        Me.cboPasteAnnoTextForeColor.Name = "cboPasteAnnoTextForeColor"
        Me.cboPasteAnnoTextForeColor.Size = New System.Drawing.Size(93, 28)
        Me.cboPasteAnnoTextForeColor.TabIndex = 12
        '
        'panelPasteAnnoTextForeColor
        '
        Me.panelPasteAnnoTextForeColor.BackColor = System.Drawing.Color.Black
        Me.panelPasteAnnoTextForeColor.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelPasteAnnoTextForeColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.panelPasteAnnoTextForeColor.Location = New System.Drawing.Point(59, 5)
        Me.panelPasteAnnoTextForeColor.Name = "panelPasteAnnoTextForeColor"
        Me.panelPasteAnnoTextForeColor.Size = New System.Drawing.Size(38, 28)
        Me.panelPasteAnnoTextForeColor.TabIndex = 12
        '
        'Label10004
        '
        Me.Label10004.AutoSize = True
        Me.Label10004.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10004.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10004.Location = New System.Drawing.Point(0, 5)
        Me.Label10004.Name = "Label10004"
        ' Both color labels measure 48 px of text. The right padding of 11 here versus 10 on
        ' Label10003 is the only reason this label is 59 px wide instead of 58.
        Me.Label10004.Padding = New System.Windows.Forms.Padding(0, 5, 11, 0)
        Me.Label10004.Size = New System.Drawing.Size(59, 25)
        Me.Label10004.TabIndex = 11
        Me.Label10004.Text = "文字色"
        '
        'Panel10011
        '
        Me.Panel10011.Controls.Add(Me.chkPasteAnnoTextInside)
        ' Only Panel10012 is docked in this row. The two checkboxes are placed by Location, so
        ' they do not move if the origin group changes width.
        Me.Panel10011.Controls.Add(Me.chkPasteAnnoTextHold)
        Me.Panel10011.Controls.Add(Me.Panel10012)
        Me.Panel10011.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10011.Location = New System.Drawing.Point(0, 38)
        Me.Panel10011.Name = "Panel10011"
        Me.Panel10011.Size = New System.Drawing.Size(578, 38)
        Me.Panel10011.TabIndex = 6
        '
        'chkPasteAnnoTextInside
        '
        Me.chkPasteAnnoTextInside.AutoSize = True
        ' x = 272 leaves 16 px after the hold checkbox, which ends at 137 + 119 = 256. Because
        ' both checkboxes are AutoSize, a longer hold caption can reach into this one.
        Me.chkPasteAnnoTextInside.BackColor = System.Drawing.Color.Transparent
        ' y = 8 with a height of 24 leaves 8 px above and 6 px below within the 38 px row.
        Me.chkPasteAnnoTextInside.Location = New System.Drawing.Point(272, 8)
        Me.chkPasteAnnoTextInside.Name = "chkPasteAnnoTextInside"
        Me.chkPasteAnnoTextInside.Size = New System.Drawing.Size(132, 24)
        Me.chkPasteAnnoTextInside.TabIndex = 21
        Me.chkPasteAnnoTextInside.Text = "ページ内に収める"
        Me.chkPasteAnnoTextInside.UseVisualStyleBackColor = False
        '
        'chkPasteAnnoTextHold
        '
        Me.chkPasteAnnoTextHold.AutoSize = True
        Me.chkPasteAnnoTextHold.BackColor = System.Drawing.Color.Transparent
        ' x = 137 is 19 px to the right of the 118 px origin group.
        Me.chkPasteAnnoTextHold.Location = New System.Drawing.Point(137, 8)
        Me.chkPasteAnnoTextHold.Name = "chkPasteAnnoTextHold"
        Me.chkPasteAnnoTextHold.Size = New System.Drawing.Size(119, 24)
        Me.chkPasteAnnoTextHold.TabIndex = 20
        Me.chkPasteAnnoTextHold.Text = "位置を固定する"
        Me.chkPasteAnnoTextHold.UseVisualStyleBackColor = False
        '
        'Panel10012
        '
        Me.Panel10012.Controls.Add(Me.cboPasteAnnoTextBasePoint)
        ' Label10005 docks Left first and takes 59 px. The combo box fills the remaining 118 - 59
        ' = 59 px.
        Me.Panel10012.Controls.Add(Me.Label10005)
        Me.Panel10012.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10012.Location = New System.Drawing.Point(0, 0)
        Me.Panel10012.Name = "Panel10012"
        Me.Panel10012.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' At 118 px this group is much narrower than the 200 px groups in the other rows; the two
        ' checkboxes occupy the space to its right.
        Me.Panel10012.Size = New System.Drawing.Size(118, 38)
        Me.Panel10012.TabIndex = 0
        '
        'cboPasteAnnoTextBasePoint
        '
        Me.cboPasteAnnoTextBasePoint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoTextBasePoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoTextBasePoint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoTextBasePoint.FormattingEnabled = True
        ' (59, 5) comes from the label's width and the panel's 5 px top padding.
        Me.cboPasteAnnoTextBasePoint.Location = New System.Drawing.Point(59, 5)
        Me.cboPasteAnnoTextBasePoint.Name = "cboPasteAnnoTextBasePoint"
        Me.cboPasteAnnoTextBasePoint.Size = New System.Drawing.Size(59, 28)
        Me.cboPasteAnnoTextBasePoint.TabIndex = 13
        '
        'Label10005
        '
        Me.Label10005.AutoSize = True
        Me.Label10005.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10005.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10005.Location = New System.Drawing.Point(0, 5)
        Me.Label10005.Name = "Label10005"
        ' The 24 px right padding brings 35 px of text up to a 59 px label, and that width decides
        ' where the origin combo box starts.
        Me.Label10005.Padding = New System.Windows.Forms.Padding(0, 5, 24, 0)
        Me.Label10005.Size = New System.Drawing.Size(59, 25)
        Me.Label10005.TabIndex = 11
        Me.Label10005.Text = "原点"
        '
        'Panel10013
        '
        Me.Panel10013.Controls.Add(Me.Panel10014)
        ' Panel10014 is added before Panel10015, so the X group docks Left first at x = 0 and the
        ' Y group follows at x = 200.
        Me.Panel10013.Controls.Add(Me.Panel10015)
        Me.Panel10013.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10013.Location = New System.Drawing.Point(0, 0)
        Me.Panel10013.Name = "Panel10013"
        Me.Panel10013.Size = New System.Drawing.Size(578, 38)
        Me.Panel10013.TabIndex = 5
        '
        'Panel10014
        '
        Me.Panel10014.Controls.Add(Me.txtPasteAnnoTextY)
        Me.Panel10014.Controls.Add(Me.Label10006)
        Me.Panel10014.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10014.Location = New System.Drawing.Point(200, 0)
        Me.Panel10014.Name = "Panel10014"
        ' The 10 px left padding separates Y from X. The 5 px above and below frame the 27 px text
        ' box within the 38 px row.
        Me.Panel10014.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel10014.Size = New System.Drawing.Size(210, 38)
        Me.Panel10014.TabIndex = 1
        '
        'txtPasteAnnoTextY
        '
        Me.txtPasteAnnoTextY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextY.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 104 is the 10 px padding plus the 94 px label, and the width of 106 is the rest of
        ' the 210 px group.
        Me.txtPasteAnnoTextY.Location = New System.Drawing.Point(104, 5)
        Me.txtPasteAnnoTextY.Name = "txtPasteAnnoTextY"
        Me.txtPasteAnnoTextY.Size = New System.Drawing.Size(106, 27)
        Me.txtPasteAnnoTextY.TabIndex = 12
        '
        'Label10006
        '
        Me.Label10006.AutoSize = True
        Me.Label10006.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10006.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10006.Location = New System.Drawing.Point(10, 5)
        Me.Label10006.Name = "Label10006"
        ' The X and Y labels both use 15 px of right padding. Their text widths differ by 1 px (79
        ' versus 80), which gives 94 and 95.
        Me.Label10006.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10006.Size = New System.Drawing.Size(94, 25)
        Me.Label10006.TabIndex = 11
        Me.Label10006.Text = "Y座標(mm)"
        '
        'Panel10015
        '
        Me.Panel10015.Controls.Add(Me.txtPasteAnnoTextX)
        Me.Panel10015.Controls.Add(Me.Label10007)
        Me.Panel10015.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10015.Location = New System.Drawing.Point(0, 0)
        Me.Panel10015.Name = "Panel10015"
        Me.Panel10015.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' 200 = 95 px label + 105 px X field.
        Me.Panel10015.Size = New System.Drawing.Size(200, 38)
        Me.Panel10015.TabIndex = 0
        '
        'txtPasteAnnoTextX
        '
        Me.txtPasteAnnoTextX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextX.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoTextX.Location = New System.Drawing.Point(95, 5)
        Me.txtPasteAnnoTextX.Name = "txtPasteAnnoTextX"
        Me.txtPasteAnnoTextX.Size = New System.Drawing.Size(105, 27)
        Me.txtPasteAnnoTextX.TabIndex = 12
        '
        'Label10007
        '
        Me.Label10007.AutoSize = True
        Me.Label10007.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10007.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10007.Location = New System.Drawing.Point(0, 5)
        Me.Label10007.Name = "Label10007"
        Me.Label10007.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10007.Size = New System.Drawing.Size(95, 25)
        Me.Label10007.TabIndex = 11
        Me.Label10007.Text = "X座標(mm)"
        '
        'TabPagePasteAnnoTextFont
        '
        Me.TabPagePasteAnnoTextFont.Controls.Add(Me.Panel10016)
        ' Location and Size match the basic page, because every page shares the tab control's
        ' display area.
        Me.TabPagePasteAnnoTextFont.Location = New System.Drawing.Point(4, 29)
        Me.TabPagePasteAnnoTextFont.Name = "TabPagePasteAnnoTextFont"
        ' Unlike the other two pages, this one sets no padding, so Panel10016 fills it from (0, 0)
        ' at the full 604 x 397.
        Me.TabPagePasteAnnoTextFont.Size = New System.Drawing.Size(604, 397)
        Me.TabPagePasteAnnoTextFont.TabIndex = 2
        Me.TabPagePasteAnnoTextFont.Text = "フォント"
        Me.TabPagePasteAnnoTextFont.UseVisualStyleBackColor = True
        '
        'Panel10016
        '
        Me.Panel10016.Controls.Add(Me.livPasteAnnoTextFont)
        ' The list is added before Panel10017, so the 70 px button column docks Right first and
        ' the list fills the space to its left.
        Me.Panel10016.Controls.Add(Me.Panel10017)
        Me.Panel10016.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10016.Location = New System.Drawing.Point(0, 0)
        Me.Panel10016.Name = "Panel10016"
        ' Padding of 10 on all sides insets both the list and the button column. The list
        ' therefore gets 604 - 20 - 70 = 514 by 397 - 20 = 377.
        Me.Panel10016.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel10016.Size = New System.Drawing.Size(604, 397)
        Me.Panel10016.TabIndex = 0
        '
        'livPasteAnnoTextFont
        '
        Me.livPasteAnnoTextFont.Dock = System.Windows.Forms.DockStyle.Fill
        ' FullRowSelect highlights the whole row, so clicking in any column selects the item.
        Me.livPasteAnnoTextFont.FullRowSelect = True
        ' Grid lines are drawn between rows and columns only in Details view, which is set below.
        Me.livPasteAnnoTextFont.GridLines = True
        ' HideSelection False keeps the selected row highlighted when focus moves to the select
        ' button.
        Me.livPasteAnnoTextFont.HideSelection = False
        Me.livPasteAnnoTextFont.Location = New System.Drawing.Point(10, 10)
        Me.livPasteAnnoTextFont.Name = "livPasteAnnoTextFont"
        Me.livPasteAnnoTextFont.Size = New System.Drawing.Size(514, 377)
        Me.livPasteAnnoTextFont.TabIndex = 7
        ' With False, the list uses the current state-image drawing rather than the older
        ' compatible behavior. This only matters if a StateImageList is assigned.
        Me.livPasteAnnoTextFont.UseCompatibleStateImageBehavior = False
        ' In Details view items are shown only in columns, so rows appear only after columns are
        ' added to this list.
        Me.livPasteAnnoTextFont.View = System.Windows.Forms.View.Details
        '
        'Panel10017
        '
        Me.Panel10017.Controls.Add(Me.btnPasteAnnoTextFont)
        Me.Panel10017.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel10017.Location = New System.Drawing.Point(524, 10)
        Me.Panel10017.Name = "Panel10017"
        ' The column has a fixed 70 px width and spans the full 377 px height inside the padding.
        Me.Panel10017.Size = New System.Drawing.Size(70, 377)
        Me.Panel10017.TabIndex = 8
        '
        'btnPasteAnnoTextFont
        '
        Me.btnPasteAnnoTextFont.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The button is not docked. It keeps a fixed spot in the top left of the 70 px column.
        Me.btnPasteAnnoTextFont.Location = New System.Drawing.Point(9, 3)
        Me.btnPasteAnnoTextFont.Name = "btnPasteAnnoTextFont"
        ' A 58 px button starting at x = 9 in the 70 px column leaves 3 px on its right.
        Me.btnPasteAnnoTextFont.Size = New System.Drawing.Size(58, 32)
        Me.btnPasteAnnoTextFont.TabIndex = 8
        Me.btnPasteAnnoTextFont.Text = "選択"
        Me.btnPasteAnnoTextFont.UseVisualStyleBackColor = True
        '
        'TabPagePasteAnnoTextDetail
        '
        Me.TabPagePasteAnnoTextDetail.Controls.Add(Me.Panel10018)
        Me.TabPagePasteAnnoTextDetail.Location = New System.Drawing.Point(4, 29)
        Me.TabPagePasteAnnoTextDetail.Name = "TabPagePasteAnnoTextDetail"
        ' The detail page has the same 3 px padding as the basic page, so Panel10018 inside it is
        ' 598 x 391.
        Me.TabPagePasteAnnoTextDetail.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPagePasteAnnoTextDetail.Size = New System.Drawing.Size(604, 397)
        Me.TabPagePasteAnnoTextDetail.TabIndex = 1
        Me.TabPagePasteAnnoTextDetail.Text = "詳細"
        Me.TabPagePasteAnnoTextDetail.UseVisualStyleBackColor = True
        '
        'Panel10018
        '
        Me.Panel10018.Controls.Add(Me.Panel10019)
        ' Five Top rows are added in reverse. The group box is added last and docks at y = 0 with
        ' 98 px, then Panel10028 at 98, Panel10025 at 136, Panel10022 at 174 and Panel10019 at
        ' 212. The rows end at 250, leaving 391 - 250 = 141 px empty below.
        Me.Panel10018.Controls.Add(Me.Panel10022)
        Me.Panel10018.Controls.Add(Me.Panel10025)
        Me.Panel10018.Controls.Add(Me.Panel10028)
        Me.Panel10018.Controls.Add(Me.GroupBox10000)
        ' Unlike Panel10001, this panel has no padding, so the detail rows run edge to edge across
        ' the page.
        Me.Panel10018.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10018.Location = New System.Drawing.Point(3, 3)
        Me.Panel10018.Name = "Panel10018"
        Me.Panel10018.Size = New System.Drawing.Size(598, 391)
        Me.Panel10018.TabIndex = 0
        '
        'Panel10019
        '
        Me.Panel10019.Controls.Add(Me.Panel10020)
        ' In each detail row, the second group added (Panel10021 here) docks Left first at x = 0
        ' with 200 px, and the first one follows at x = 200 with 210 px. That leaves 598 - 410 =
        ' 188 px unused.
        Me.Panel10019.Controls.Add(Me.Panel10021)
        Me.Panel10019.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10019.Location = New System.Drawing.Point(0, 212)
        Me.Panel10019.Name = "Panel10019"
        Me.Panel10019.Size = New System.Drawing.Size(598, 38)
        ' TabIndex 13 is the highest of the five rows, matching this row's place at the bottom.
        Me.Panel10019.TabIndex = 13
        '
        'Panel10020
        '
        Me.Panel10020.Controls.Add(Me.txtPasteAnnoTextLeftMargin)
        Me.Panel10020.Controls.Add(Me.Label10008)
        Me.Panel10020.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10020.Location = New System.Drawing.Point(200, 0)
        Me.Panel10020.Name = "Panel10020"
        ' The 10 px left padding is the gap between the two groups of the row, the same as in the
        ' basic tab's right-hand groups.
        Me.Panel10020.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel10020.Size = New System.Drawing.Size(210, 38)
        Me.Panel10020.TabIndex = 1
        '
        'txtPasteAnnoTextLeftMargin
        '
        Me.txtPasteAnnoTextLeftMargin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextLeftMargin.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 135 is the 10 px padding plus the 125 px label. The field is 210 - 135 = 75 wide,
        ' the same as the bottom margin field in the left group (200 - 125).
        Me.txtPasteAnnoTextLeftMargin.Location = New System.Drawing.Point(135, 5)
        Me.txtPasteAnnoTextLeftMargin.Name = "txtPasteAnnoTextLeftMargin"
        Me.txtPasteAnnoTextLeftMargin.Size = New System.Drawing.Size(75, 27)
        Me.txtPasteAnnoTextLeftMargin.TabIndex = 12
        '
        'Label10008
        '
        Me.Label10008.AutoSize = True
        Me.Label10008.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10008.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10008.Location = New System.Drawing.Point(10, 5)
        Me.Label10008.Name = "Label10008"
        ' All four margin labels use 15 px of right padding and measure 125 px, so all four margin
        ' fields end up 75 px wide.
        Me.Label10008.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10008.Size = New System.Drawing.Size(125, 25)
        Me.Label10008.TabIndex = 11
        Me.Label10008.Text = "左マージン(mm)"
        '
        'Panel10021
        '
        Me.Panel10021.Controls.Add(Me.txtPasteAnnoTextBottomMargin)
        ' As in the row above, the field is added before its label so that the label docks Left
        ' first and the field fills the rest.
        Me.Panel10021.Controls.Add(Me.Label10009)
        Me.Panel10021.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10021.Location = New System.Drawing.Point(0, 0)
        Me.Panel10021.Name = "Panel10021"
        Me.Panel10021.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel10021.Size = New System.Drawing.Size(200, 38)
        Me.Panel10021.TabIndex = 0
        '
        'txtPasteAnnoTextBottomMargin
        '
        Me.txtPasteAnnoTextBottomMargin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextBottomMargin.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoTextBottomMargin.Location = New System.Drawing.Point(125, 5)
        Me.txtPasteAnnoTextBottomMargin.Name = "txtPasteAnnoTextBottomMargin"
        Me.txtPasteAnnoTextBottomMargin.Size = New System.Drawing.Size(75, 27)
        Me.txtPasteAnnoTextBottomMargin.TabIndex = 12
        '
        'Label10009
        '
        Me.Label10009.AutoSize = True
        Me.Label10009.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10009.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10009.Location = New System.Drawing.Point(0, 5)
        Me.Label10009.Name = "Label10009"
        Me.Label10009.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10009.Size = New System.Drawing.Size(125, 25)
        Me.Label10009.TabIndex = 11
        Me.Label10009.Text = "下マージン(mm)"
        '
        'Panel10022
        '
        Me.Panel10022.Controls.Add(Me.Panel10023)
        ' The top margin goes in the left group and the right margin in the right group, the same
        ' arrangement as the bottom and left margins one row below.
        Me.Panel10022.Controls.Add(Me.Panel10024)
        Me.Panel10022.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10022.Location = New System.Drawing.Point(0, 174)
        Me.Panel10022.Name = "Panel10022"
        Me.Panel10022.Size = New System.Drawing.Size(598, 38)
        Me.Panel10022.TabIndex = 12
        '
        'Panel10023
        '
        Me.Panel10023.Controls.Add(Me.txtPasteAnnoTextRightMargin)
        Me.Panel10023.Controls.Add(Me.Label10010)
        Me.Panel10023.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10023.Location = New System.Drawing.Point(200, 0)
        Me.Panel10023.Name = "Panel10023"
        Me.Panel10023.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel10023.Size = New System.Drawing.Size(210, 38)
        Me.Panel10023.TabIndex = 1
        '
        'txtPasteAnnoTextRightMargin
        '
        Me.txtPasteAnnoTextRightMargin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextRightMargin.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoTextRightMargin.Location = New System.Drawing.Point(135, 5)
        Me.txtPasteAnnoTextRightMargin.Name = "txtPasteAnnoTextRightMargin"
        Me.txtPasteAnnoTextRightMargin.Size = New System.Drawing.Size(75, 27)
        Me.txtPasteAnnoTextRightMargin.TabIndex = 12
        '
        'Label10010
        '
        Me.Label10010.AutoSize = True
        Me.Label10010.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10010.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10010.Location = New System.Drawing.Point(10, 5)
        Me.Label10010.Name = "Label10010"
        Me.Label10010.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10010.Size = New System.Drawing.Size(125, 25)
        Me.Label10010.TabIndex = 11
        Me.Label10010.Text = "右マージン(mm)"
        '
        'Panel10024
        '
        Me.Panel10024.Controls.Add(Me.txtPasteAnnoTextTopMargin)
        Me.Panel10024.Controls.Add(Me.Label10011)
        Me.Panel10024.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10024.Location = New System.Drawing.Point(0, 0)
        Me.Panel10024.Name = "Panel10024"
        Me.Panel10024.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel10024.Size = New System.Drawing.Size(200, 38)
        Me.Panel10024.TabIndex = 0
        '
        'txtPasteAnnoTextTopMargin
        '
        Me.txtPasteAnnoTextTopMargin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextTopMargin.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoTextTopMargin.Location = New System.Drawing.Point(125, 5)
        Me.txtPasteAnnoTextTopMargin.Name = "txtPasteAnnoTextTopMargin"
        Me.txtPasteAnnoTextTopMargin.Size = New System.Drawing.Size(75, 27)
        Me.txtPasteAnnoTextTopMargin.TabIndex = 12
        '
        'Label10011
        '
        Me.Label10011.AutoSize = True
        Me.Label10011.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10011.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10011.Location = New System.Drawing.Point(0, 5)
        Me.Label10011.Name = "Label10011"
        Me.Label10011.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10011.Size = New System.Drawing.Size(125, 25)
        Me.Label10011.TabIndex = 11
        Me.Label10011.Text = "上マージン(mm)"
        '
        'Panel10025
        '
        Me.Panel10025.Controls.Add(Me.Panel10026)
        ' Line spacing goes in the left group (x = 0) and character spacing in the right group (x
        ' = 200).
        Me.Panel10025.Controls.Add(Me.Panel10027)
        Me.Panel10025.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10025.Location = New System.Drawing.Point(0, 136)
        Me.Panel10025.Name = "Panel10025"
        Me.Panel10025.Size = New System.Drawing.Size(598, 38)
        Me.Panel10025.TabIndex = 11
        '
        'Panel10026
        '
        Me.Panel10026.Controls.Add(Me.txtPasteAnnoTextSpacing)
        Me.Panel10026.Controls.Add(Me.Label10012)
        Me.Panel10026.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10026.Location = New System.Drawing.Point(200, 0)
        Me.Panel10026.Name = "Panel10026"
        Me.Panel10026.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel10026.Size = New System.Drawing.Size(210, 38)
        Me.Panel10026.TabIndex = 1
        '
        'txtPasteAnnoTextSpacing
        '
        Me.txtPasteAnnoTextSpacing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextSpacing.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 130 is the 10 px padding plus the 120 px label. The field is 80 wide, 5 px wider
        ' than the margin fields because this label is 5 px narrower.
        Me.txtPasteAnnoTextSpacing.Location = New System.Drawing.Point(130, 5)
        Me.txtPasteAnnoTextSpacing.Name = "txtPasteAnnoTextSpacing"
        Me.txtPasteAnnoTextSpacing.Size = New System.Drawing.Size(80, 27)
        Me.txtPasteAnnoTextSpacing.TabIndex = 12
        '
        'Label10012
        '
        Me.Label10012.AutoSize = True
        Me.Label10012.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10012.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10012.Location = New System.Drawing.Point(10, 5)
        Me.Label10012.Name = "Label10012"
        Me.Label10012.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10012.Size = New System.Drawing.Size(120, 25)
        Me.Label10012.TabIndex = 11
        Me.Label10012.Text = "文字間隔(Point)"
        '
        'Panel10027
        '
        Me.Panel10027.Controls.Add(Me.txtPasteAnnoTextLineSpace)
        Me.Panel10027.Controls.Add(Me.Label10013)
        Me.Panel10027.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10027.Location = New System.Drawing.Point(0, 0)
        Me.Panel10027.Name = "Panel10027"
        Me.Panel10027.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel10027.Size = New System.Drawing.Size(200, 38)
        Me.Panel10027.TabIndex = 0
        '
        'txtPasteAnnoTextLineSpace
        '
        Me.txtPasteAnnoTextLineSpace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextLineSpace.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 101 is the label's width, and the field takes the other 99 px of the 200 px group.
        Me.txtPasteAnnoTextLineSpace.Location = New System.Drawing.Point(101, 5)
        Me.txtPasteAnnoTextLineSpace.Name = "txtPasteAnnoTextLineSpace"
        Me.txtPasteAnnoTextLineSpace.Size = New System.Drawing.Size(99, 27)
        Me.txtPasteAnnoTextLineSpace.TabIndex = 12
        '
        'Label10013
        '
        Me.Label10013.AutoSize = True
        Me.Label10013.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10013.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10013.Location = New System.Drawing.Point(0, 5)
        Me.Label10013.Name = "Label10013"
        ' The 28 px right padding brings 73 px of text to a 101 px label.
        Me.Label10013.Padding = New System.Windows.Forms.Padding(0, 5, 28, 0)
        Me.Label10013.Size = New System.Drawing.Size(101, 25)
        Me.Label10013.TabIndex = 11
        Me.Label10013.Text = "行間隔(行)"
        '
        'Panel10028
        '
        Me.Panel10028.Controls.Add(Me.Panel10029)
        Me.Panel10028.Controls.Add(Me.Panel10030)
        Me.Panel10028.Dock = System.Windows.Forms.DockStyle.Top
        ' y = 98 is the full height of the group box docked above it.
        Me.Panel10028.Location = New System.Drawing.Point(0, 98)
        Me.Panel10028.Name = "Panel10028"
        Me.Panel10028.Size = New System.Drawing.Size(598, 38)
        Me.Panel10028.TabIndex = 10
        '
        'Panel10029
        '
        Me.Panel10029.Controls.Add(Me.txtPasteAnnoTextOrientation)
        Me.Panel10029.Controls.Add(Me.Label10014)
        Me.Panel10029.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10029.Location = New System.Drawing.Point(200, 0)
        Me.Panel10029.Name = "Panel10029"
        Me.Panel10029.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel10029.Size = New System.Drawing.Size(210, 38)
        Me.Panel10029.TabIndex = 2
        '
        'txtPasteAnnoTextOrientation
        '
        Me.txtPasteAnnoTextOrientation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextOrientation.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 111 is the 10 px padding plus the 101 px label, which leaves the angle field 99 px
        ' wide.
        Me.txtPasteAnnoTextOrientation.Location = New System.Drawing.Point(111, 5)
        Me.txtPasteAnnoTextOrientation.Name = "txtPasteAnnoTextOrientation"
        Me.txtPasteAnnoTextOrientation.Size = New System.Drawing.Size(99, 27)
        Me.txtPasteAnnoTextOrientation.TabIndex = 12
        '
        'Label10014
        '
        Me.Label10014.AutoSize = True
        Me.Label10014.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10014.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10014.Location = New System.Drawing.Point(10, 5)
        Me.Label10014.Name = "Label10014"
        Me.Label10014.Padding = New System.Windows.Forms.Padding(0, 5, 15, 0)
        Me.Label10014.Size = New System.Drawing.Size(101, 25)
        Me.Label10014.TabIndex = 11
        Me.Label10014.Text = "回転角度(度)"
        '
        'Panel10030
        '
        Me.Panel10030.Controls.Add(Me.cboPasteAnnoTextDirection)
        Me.Panel10030.Controls.Add(Me.Label10015)
        Me.Panel10030.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10030.Location = New System.Drawing.Point(0, 0)
        Me.Panel10030.Name = "Panel10030"
        Me.Panel10030.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel10030.Size = New System.Drawing.Size(200, 38)
        Me.Panel10030.TabIndex = 0
        '
        'cboPasteAnnoTextDirection
        '
        Me.cboPasteAnnoTextDirection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboPasteAnnoTextDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPasteAnnoTextDirection.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboPasteAnnoTextDirection.FormattingEnabled = True
        ' x = 76 is Label10015's width. At 124 px, the direction combo is the widest input in the
        ' left column of the detail tab.
        Me.cboPasteAnnoTextDirection.Location = New System.Drawing.Point(76, 5)
        Me.cboPasteAnnoTextDirection.Name = "cboPasteAnnoTextDirection"
        ' The 28 px height comes from the font and also equals the row's 38 px minus 5 px of
        ' padding above and below.
        Me.cboPasteAnnoTextDirection.Size = New System.Drawing.Size(124, 28)
        Me.cboPasteAnnoTextDirection.TabIndex = 13
        '
        'Label10015
        '
        Me.Label10015.AutoSize = True
        Me.Label10015.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10015.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10015.Location = New System.Drawing.Point(0, 5)
        Me.Label10015.Name = "Label10015"
        ' The 41 px right padding turns 35 px of text into a 76 px label, and the direction combo
        ' starts where the label ends.
        Me.Label10015.Padding = New System.Windows.Forms.Padding(0, 5, 41, 0)
        Me.Label10015.Size = New System.Drawing.Size(76, 25)
        Me.Label10015.TabIndex = 11
        Me.Label10015.Text = "向き"
        '
        'GroupBox10000
        '
        Me.GroupBox10000.Controls.Add(Me.chkPasteAnnoTextWordWrapAutoHeight)
        ' Panel10031 is the only docked child of the group box. Both checkboxes use fixed
        ' Locations. chkPasteAnnoTextWordWrap, added last, is last in the collection and so lowest
        ' in z-order.
        Me.GroupBox10000.Controls.Add(Me.Panel10031)
        Me.GroupBox10000.Controls.Add(Me.chkPasteAnnoTextWordWrap)
        Me.GroupBox10000.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox10000.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox10000.Name = "GroupBox10000"
        ' 98 px covers the 23 px caption band, Panel10031 ending at 61, and the auto-height
        ' checkbox from 67 to 91, leaving 7 px for the frame below.
        Me.GroupBox10000.Size = New System.Drawing.Size(598, 98)
        Me.GroupBox10000.TabIndex = 9
        ' TabStop False is the group box default. Tabbing moves straight to the controls inside
        ' it.
        Me.GroupBox10000.TabStop = False
        ' The caption is only full-width spaces. It reserves a gap in the frame line where
        ' chkPasteAnnoTextWordWrap sits at y = 0, so the checkbox acts as the group's heading.
        ' Shortening this caption lets the frame line run through the checkbox.
        Me.GroupBox10000.Text = "　　　　　　　　　"
        '
        'chkPasteAnnoTextWordWrapAutoHeight
        '
        Me.chkPasteAnnoTextWordWrapAutoHeight.AutoSize = True
        Me.chkPasteAnnoTextWordWrapAutoHeight.BackColor = System.Drawing.Color.Transparent
        ' (7, 67) places this checkbox below Panel10031, which ends at 23 + 38 = 61.
        Me.chkPasteAnnoTextWordWrapAutoHeight.Location = New System.Drawing.Point(7, 67)
        Me.chkPasteAnnoTextWordWrapAutoHeight.Name = "chkPasteAnnoTextWordWrapAutoHeight"
        Me.chkPasteAnnoTextWordWrapAutoHeight.Size = New System.Drawing.Size(106, 24)
        ' TabIndex 19 follows Panel10031's 18, so the auto-height box comes after the width and
        ' height fields in tab order.
        Me.chkPasteAnnoTextWordWrapAutoHeight.TabIndex = 19
        Me.chkPasteAnnoTextWordWrapAutoHeight.Text = "高さ自動調整"
        Me.chkPasteAnnoTextWordWrapAutoHeight.UseVisualStyleBackColor = False
        '
        'Panel10031
        '
        Me.Panel10031.Controls.Add(Me.Panel10032)
        ' Panel10032 is added before Panel10033, so the width group docks Left first at x = 0 (197
        ' px) and the height group follows at x = 197 (210 px).
        Me.Panel10031.Controls.Add(Me.Panel10033)
        Me.Panel10031.Dock = System.Windows.Forms.DockStyle.Top
        ' y = 23 is where the group box's display area starts below the caption. Width is 598 -
        ' 2*3 = 592.
        Me.Panel10031.Location = New System.Drawing.Point(3, 23)
        Me.Panel10031.Name = "Panel10031"
        Me.Panel10031.Size = New System.Drawing.Size(592, 38)
        Me.Panel10031.TabIndex = 18
        '
        'Panel10032
        '
        Me.Panel10032.Controls.Add(Me.txtPasteAnnoTextWordWrapHeight)
        Me.Panel10032.Controls.Add(Me.Label10016)
        Me.Panel10032.Dock = System.Windows.Forms.DockStyle.Left
        ' x = 197, inside a panel that itself starts at x = 3, puts the height group 200 px from
        ' the detail panel's edge. That matches the right-hand groups in the rows below, and it is
        ' why the width group is 197 rather than 200 wide.
        Me.Panel10032.Location = New System.Drawing.Point(197, 0)
        Me.Panel10032.Name = "Panel10032"
        Me.Panel10032.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel10032.Size = New System.Drawing.Size(210, 38)
        Me.Panel10032.TabIndex = 1
        '
        'txtPasteAnnoTextWordWrapHeight
        '
        Me.txtPasteAnnoTextWordWrapHeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextWordWrapHeight.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 107 is the 10 px padding plus the 97 px label, which leaves the height field 210 -
        ' 107 = 103 wide.
        Me.txtPasteAnnoTextWordWrapHeight.Location = New System.Drawing.Point(107, 5)
        Me.txtPasteAnnoTextWordWrapHeight.Name = "txtPasteAnnoTextWordWrapHeight"
        Me.txtPasteAnnoTextWordWrapHeight.Size = New System.Drawing.Size(103, 27)
        Me.txtPasteAnnoTextWordWrapHeight.TabIndex = 12
        '
        'Label10016
        '
        Me.Label10016.AutoSize = True
        Me.Label10016.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10016.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10016.Location = New System.Drawing.Point(10, 5)
        Me.Label10016.Name = "Label10016"
        ' The 26 px right padding brings 71 px of text to a 97 px label.
        Me.Label10016.Padding = New System.Windows.Forms.Padding(0, 5, 26, 0)
        Me.Label10016.Size = New System.Drawing.Size(97, 25)
        Me.Label10016.TabIndex = 11
        Me.Label10016.Text = "高さ(mm)"
        '
        'Panel10033
        '
        Me.Panel10033.Controls.Add(Me.txtPasteAnnoTextWordWrapWidth)
        Me.Panel10033.Controls.Add(Me.Label10017)
        Me.Panel10033.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10033.Location = New System.Drawing.Point(0, 0)
        Me.Panel10033.Name = "Panel10033"
        Me.Panel10033.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        ' 197 = 94 px label + 103 px width field, so both word-wrap fields are 103 px wide.
        Me.Panel10033.Size = New System.Drawing.Size(197, 38)
        Me.Panel10033.TabIndex = 0
        '
        'txtPasteAnnoTextWordWrapWidth
        '
        Me.txtPasteAnnoTextWordWrapWidth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPasteAnnoTextWordWrapWidth.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasteAnnoTextWordWrapWidth.Location = New System.Drawing.Point(94, 5)
        Me.txtPasteAnnoTextWordWrapWidth.Name = "txtPasteAnnoTextWordWrapWidth"
        Me.txtPasteAnnoTextWordWrapWidth.Size = New System.Drawing.Size(103, 27)
        Me.txtPasteAnnoTextWordWrapWidth.TabIndex = 12
        '
        'Label10017
        '
        Me.Label10017.AutoSize = True
        Me.Label10017.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10017.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10017.Location = New System.Drawing.Point(0, 5)
        Me.Label10017.Name = "Label10017"
        ' The 36 px right padding brings 58 px of text to a 94 px label.
        Me.Label10017.Padding = New System.Windows.Forms.Padding(0, 5, 36, 0)
        Me.Label10017.Size = New System.Drawing.Size(94, 25)
        Me.Label10017.TabIndex = 11
        Me.Label10017.Text = "幅(mm)"
        '
        'chkPasteAnnoTextWordWrap
        '
        Me.chkPasteAnnoTextWordWrap.AutoSize = True
        ' Transparent, with UseVisualStyleBackColor False, so the checkbox over the frame caption
        ' shows the group box background around it.
        Me.chkPasteAnnoTextWordWrap.BackColor = System.Drawing.Color.Transparent
        Me.chkPasteAnnoTextWordWrap.Location = New System.Drawing.Point(8, 0)
        Me.chkPasteAnnoTextWordWrap.Name = "chkPasteAnnoTextWordWrap"
        Me.chkPasteAnnoTextWordWrap.Size = New System.Drawing.Size(119, 24)
        ' TabIndex 0 makes this checkbox the first stop inside the group box, ahead of the width
        ' and height fields.
        Me.chkPasteAnnoTextWordWrap.TabIndex = 0
        Me.chkPasteAnnoTextWordWrap.Text = "折り返しを行う"
        Me.chkPasteAnnoTextWordWrap.UseVisualStyleBackColor = False
        '
        'Label10018
        '
        Me.Label10018.BackColor = System.Drawing.Color.Gray
        ' Added last to PanelPasteAnnoText, so it docks Top before the tab area and stays 18 px
        ' high across the full 612 px width.
        Me.Label10018.Dock = System.Windows.Forms.DockStyle.Top
        ' This header is outside the tab control, so it cannot inherit the tab control's font.
        ' Without this line it would take whatever font PanelPasteAnnoText has.
        Me.Label10018.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10018.Location = New System.Drawing.Point(0, 0)
        Me.Label10018.Name = "Label10018"
        ' The 5 px left padding indents the caption. MiddleLeft centers it vertically within the
        ' 18 px height.
        Me.Label10018.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        ' AutoSize is not set, so the height stays 18 px whatever the font. The y = 18 offset of
        ' the whole tab area depends on this figure.
        Me.Label10018.Size = New System.Drawing.Size(612, 18)
        Me.Label10018.TabIndex = 11
        Me.Label10018.Text = "アノテーション貼り付け(テキスト)"
        Me.Label10018.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelPasteAnnoText)
        ' ResumeLayout(False) only lifts the suspension without running layout. Containers with
        ' AutoSize children are followed by PerformLayout so those sizes are recalculated.
        Me.PanelPasteAnnoText.ResumeLayout(False)
        Me.Panel10000.ResumeLayout(False)
        Me.TabPasteAnnoText.ResumeLayout(False)
        Me.TabPagePasteAnnoTextBasic.ResumeLayout(False)
        Me.Panel10001.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        ' Panel10004 is the AutoSize child that calls for this PerformLayout. None of Panel2's
        ' rows is AutoSize, so Panel2 is only resumed.
        Me.SplitContainer3.Panel1.PerformLayout()
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        ' EndInit comes after both panels are resumed and before the container itself. This
        ' applies the stored min sizes and SplitterDistance once against the final 578 x 371 size.
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.Panel10002.ResumeLayout(False)
        Me.Panel10002.PerformLayout()
        Me.Panel10003.ResumeLayout(False)
        Me.Panel10003.PerformLayout()
        Me.Panel10004.ResumeLayout(False)
        ' Panel10004 and Panel10005 get no PerformLayout, because neither Label10002 nor the combo
        ' box inside them is AutoSize.
        Me.Panel10005.ResumeLayout(False)
        ' Panel10006 holds only the two fixed-width color groups. Those groups each hold an
        ' AutoSize label, so they do get a PerformLayout.
        Me.Panel10006.ResumeLayout(False)
        Me.Panel10007.ResumeLayout(False)
        Me.Panel10007.PerformLayout()
        Me.Panel10008.ResumeLayout(False)
        Me.Panel10009.ResumeLayout(False)
        Me.Panel10009.PerformLayout()
        Me.Panel10010.ResumeLayout(False)
        Me.Panel10011.ResumeLayout(False)
        ' Panel10011 gets a layout pass for its two AutoSize checkboxes, and Panel10012 for its
        ' AutoSize origin label.
        Me.Panel10011.PerformLayout()
        Me.Panel10012.ResumeLayout(False)
        Me.Panel10012.PerformLayout()
        Me.Panel10013.ResumeLayout(False)
        Me.Panel10014.ResumeLayout(False)
        Me.Panel10014.PerformLayout()
        Me.Panel10015.ResumeLayout(False)
        Me.Panel10015.PerformLayout()
        Me.TabPagePasteAnnoTextFont.ResumeLayout(False)
        ' Neither the list nor the button on the font tab is AutoSize, so both font-tab panels are
        ' only resumed.
        Me.Panel10016.ResumeLayout(False)
        Me.Panel10017.ResumeLayout(False)
        Me.TabPagePasteAnnoTextDetail.ResumeLayout(False)
        ' The detail rows Panel10019, Panel10022, Panel10025 and Panel10028 hold only fixed panels
        ' and skip PerformLayout. Each inner group holds an AutoSize label and gets one.
        Me.Panel10018.ResumeLayout(False)
        Me.Panel10019.ResumeLayout(False)
        Me.Panel10020.ResumeLayout(False)
        Me.Panel10020.PerformLayout()
        Me.Panel10021.ResumeLayout(False)
        Me.Panel10021.PerformLayout()
        Me.Panel10022.ResumeLayout(False)
        Me.Panel10023.ResumeLayout(False)
        Me.Panel10023.PerformLayout()
        Me.Panel10024.ResumeLayout(False)
        Me.Panel10024.PerformLayout()
        Me.Panel10025.ResumeLayout(False)
        Me.Panel10026.ResumeLayout(False)
        Me.Panel10026.PerformLayout()
        Me.Panel10027.ResumeLayout(False)
        Me.Panel10027.PerformLayout()
        Me.Panel10028.ResumeLayout(False)
        Me.Panel10029.ResumeLayout(False)
        Me.Panel10029.PerformLayout()
        Me.Panel10030.ResumeLayout(False)
        Me.Panel10030.PerformLayout()
        Me.GroupBox10000.ResumeLayout(False)
        ' The group box gets a layout pass because both of its checkboxes are AutoSize. Panel10031
        ' holds only fixed panels and is only resumed.
        Me.GroupBox10000.PerformLayout()
        Me.Panel10031.ResumeLayout(False)
        Me.Panel10032.ResumeLayout(False)
        Me.Panel10032.PerformLayout()
        Me.Panel10033.ResumeLayout(False)
        Me.Panel10033.PerformLayout()
        ' The form is resumed without an immediate layout pass. Its pending layout runs the next
        ' time the form lays out, such as when it is shown.
        Me.ResumeLayout(False)

    End Sub

End Class
