' Builds the text-file reading settings page of the configuration form and attaches it to the
' second panel of SplitContainer1. CreatePanelReadText first creates every control and assigns it
' to a form field. It then suspends layout, sets docking, sizes, fonts and captions, and nests the
' controls. Last, it adds PanelReadText to SplitContainer1.Panel2 and resumes layout from the
' outer containers inward. The layout depends on WinForms docking order: within each container,
' the control added last is docked first. Every Location and Size value is a design-time result
' that docking recomputes at run time.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in four phases: create controls, suspend layout, configure and nest, then attach and
    ''' resume. PanelReadText and SplitContainer1 are used but never created here, so both fields
    ''' must already hold instances before this runs, or the SuspendLayout and Controls.Add calls
    ''' throw NullReferenceException. Calling it again would replace every child field with a new
    ''' control while the old ones stay inside PanelReadText.
    ''' </summary>
    Private Sub CreatePanelReadText()
        ' Every child control is constructed before any configuration, because the Controls.Add
        ' calls below read these fields and would add Nothing if a field were still unassigned.
        Me.TabReadText = New System.Windows.Forms.TabControl()
        Me.TabReadTextMain = New System.Windows.Forms.TabPage()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.txtReadTextSeparateCount = New System.Windows.Forms.TextBox()
        Me.lblReadTextSeparateCount = New System.Windows.Forms.Label()
        Me.chkReadTextSeparateCheck = New System.Windows.Forms.CheckBox()
        Me.cboReadTextQuartProcType = New System.Windows.Forms.ComboBox()
        Me.lblReadTextQuartProcType = New System.Windows.Forms.Label()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.txtReadTextDataLine = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtReadTextHeaderLine = New System.Windows.Forms.TextBox()
        Me.lblReadTextHeaderLine = New System.Windows.Forms.Label()
        Me.TabReadTextSkip = New System.Windows.Forms.TabPage()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.livReadTextSkipList = New System.Windows.Forms.ListView()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.txtReadTextSkipItemValue = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.cboReadTextSkipSign = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.txtReadTextSkipItemName = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.cboReadTextSkipOperation = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.cboReadTextSkipItemType = New System.Windows.Forms.ComboBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.btnReadTextSkipDown = New System.Windows.Forms.Button()
        Me.btnReadTextSkipUp = New System.Windows.Forms.Button()
        Me.btnReadTextSkipDelete = New System.Windows.Forms.Button()
        Me.btnReadTextSkipAdd = New System.Windows.Forms.Button()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.cboReadTextSkipBehavior = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.cboReadTextEncoding = New System.Windows.Forms.ComboBox()
        Me.cboReadTextFileType = New System.Windows.Forms.ComboBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Panel61 = New System.Windows.Forms.Panel()
        Me.Panel62 = New System.Windows.Forms.Panel()
        Me.txtReadTextInputFile = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container that receives children, and on the form itself.
        ' Each Controls.Add and Dock change below then skips an immediate relayout, and all
        ' docking is resolved once when ResumeLayout runs.
        Me.PanelReadText.SuspendLayout()
        Me.TabReadText.SuspendLayout()
        Me.TabReadTextMain.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.TabReadTextSkip.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel61.SuspendLayout()
        Me.Panel62.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelReadText
        '
        Me.PanelReadText.Controls.Add(Me.TabReadText)
        ' Docking is applied in reverse order of addition. Label36, added last, takes the top
        ' strip first (y 0, height 18), then Panel61 (y 18, height 41), then Panel28 (y 59, height
        ' 46). TabReadText, added first, fills what is left. Reordering these Add calls reorders
        ' the stacked strips.
        Me.PanelReadText.Controls.Add(Me.Panel28)
        Me.PanelReadText.Controls.Add(Me.Panel61)
        Me.PanelReadText.Controls.Add(Me.Label36)
        ' PanelReadText has no Dock set here, so it sits at this fixed offset inside
        ' SplitContainer1.Panel2 and keeps its 545 by 350 size when the split panel is resized.
        Me.PanelReadText.Location = New System.Drawing.Point(128, 50)
        Me.PanelReadText.Name = "PanelReadText"
        Me.PanelReadText.Size = New System.Drawing.Size(545, 350)
        Me.PanelReadText.TabIndex = 8
        '
        'TabReadText
        '
        Me.TabReadText.Controls.Add(Me.TabReadTextMain)
        Me.TabReadText.Controls.Add(Me.TabReadTextSkip)
        ' Fill takes the area left after the three top strips: 350 minus 105 leaves the 245 height
        ' recorded below, starting at y 105.
        Me.TabReadText.Dock = System.Windows.Forms.DockStyle.Fill
        ' Child controls that set no Font of their own inherit this one through the ambient font.
        ' Label43, Label41, Label42, Label44, Label45, Label46, the check box and the buttons all
        ' pick it up this way.
        Me.TabReadText.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabReadText.Location = New System.Drawing.Point(0, 105)
        Me.TabReadText.Name = "TabReadText"
        Me.TabReadText.SelectedIndex = 0
        Me.TabReadText.Size = New System.Drawing.Size(545, 245)
        Me.TabReadText.TabIndex = 3
        '
        'TabReadTextMain
        '
        Me.TabReadTextMain.Controls.Add(Me.Panel29)
        ' Panel27 is added after Panel29, so Panel27 docks to the top first at y 3, inside the
        ' 3-pixel page padding. With its height of 37, Panel29 then lands at y 40.
        Me.TabReadTextMain.Controls.Add(Me.Panel27)
        Me.TabReadTextMain.Location = New System.Drawing.Point(4, 29)
        Me.TabReadTextMain.Name = "TabReadTextMain"
        Me.TabReadTextMain.Padding = New System.Windows.Forms.Padding(3)
        ' The page size is the tab control's 545 by 245 less its borders and tab header row, which
        ' is why pages start at (4, 29).
        Me.TabReadTextMain.Size = New System.Drawing.Size(537, 212)
        Me.TabReadTextMain.TabIndex = 0
        Me.TabReadTextMain.Text = "処理内容"
        Me.TabReadTextMain.UseVisualStyleBackColor = True
        '
        'Panel29
        '
        Me.Panel29.Controls.Add(Me.txtReadTextSeparateCount)
        Me.Panel29.Controls.Add(Me.lblReadTextSeparateCount)
        Me.Panel29.Controls.Add(Me.chkReadTextSeparateCheck)
        Me.Panel29.Controls.Add(Me.cboReadTextQuartProcType)
        Me.Panel29.Controls.Add(Me.lblReadTextQuartProcType)
        ' Panel29 is the second row of the main tab. Its five children are docked left in a chain,
        ' so their x positions depend on the order in which they were added.
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel29.Location = New System.Drawing.Point(3, 40)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel29.Size = New System.Drawing.Size(531, 38)
        Me.Panel29.TabIndex = 7
        '
        'txtReadTextSeparateCount
        '
        Me.txtReadTextSeparateCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtReadTextSeparateCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadTextSeparateCount.Location = New System.Drawing.Point(386, 5)
        Me.txtReadTextSeparateCount.Name = "txtReadTextSeparateCount"
        Me.txtReadTextSeparateCount.Size = New System.Drawing.Size(47, 27)
        Me.txtReadTextSeparateCount.TabIndex = 10
        ' The count field starts as the text "0". Nothing here restricts it to digits, so any text
        ' can be typed into it.
        Me.txtReadTextSeparateCount.Text = "0"
        Me.txtReadTextSeparateCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblReadTextSeparateCount
        '
        Me.lblReadTextSeparateCount.AutoSize = True
        Me.lblReadTextSeparateCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReadTextSeparateCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReadTextSeparateCount.Location = New System.Drawing.Point(338, 5)
        Me.lblReadTextSeparateCount.Name = "lblReadTextSeparateCount"
        ' The 4-pixel top padding pushes the label text down so it lines up with the taller text
        ' box and combo boxes in the same row.
        Me.lblReadTextSeparateCount.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.lblReadTextSeparateCount.Size = New System.Drawing.Size(48, 24)
        Me.lblReadTextSeparateCount.TabIndex = 14
        Me.lblReadTextSeparateCount.Text = "分割数"
        '
        'chkReadTextSeparateCheck
        '
        Me.chkReadTextSeparateCheck.AutoSize = True
        Me.chkReadTextSeparateCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkReadTextSeparateCheck.Location = New System.Drawing.Point(170, 5)
        Me.chkReadTextSeparateCheck.Name = "chkReadTextSeparateCheck"
        ' The 10-pixel left padding separates the check box from the combo box before it, since
        ' docked neighbours touch edge to edge.
        Me.chkReadTextSeparateCheck.Padding = New System.Windows.Forms.Padding(10, 2, 0, 0)
        Me.chkReadTextSeparateCheck.Size = New System.Drawing.Size(168, 28)
        Me.chkReadTextSeparateCheck.TabIndex = 9
        Me.chkReadTextSeparateCheck.Text = "分割数チェックを行う"
        Me.chkReadTextSeparateCheck.UseVisualStyleBackColor = True
        '
        'cboReadTextQuartProcType
        '
        Me.cboReadTextQuartProcType.Dock = System.Windows.Forms.DockStyle.Left
        ' DropDownList stops free typing, so this setting can only take a value from the combo's
        ' item list. The list is empty as built here, so it has to be filled before anything can
        ' be selected.
        Me.cboReadTextQuartProcType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextQuartProcType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextQuartProcType.FormattingEnabled = True
        Me.cboReadTextQuartProcType.Location = New System.Drawing.Point(71, 5)
        Me.cboReadTextQuartProcType.Name = "cboReadTextQuartProcType"
        Me.cboReadTextQuartProcType.Size = New System.Drawing.Size(99, 28)
        Me.cboReadTextQuartProcType.TabIndex = 8
        '
        'lblReadTextQuartProcType
        '
        Me.lblReadTextQuartProcType.AutoSize = True
        Me.lblReadTextQuartProcType.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReadTextQuartProcType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReadTextQuartProcType.Location = New System.Drawing.Point(10, 5)
        Me.lblReadTextQuartProcType.Name = "lblReadTextQuartProcType"
        Me.lblReadTextQuartProcType.Padding = New System.Windows.Forms.Padding(0, 4, 1, 0)
        Me.lblReadTextQuartProcType.Size = New System.Drawing.Size(61, 24)
        Me.lblReadTextQuartProcType.TabIndex = 6
        ' In a VB string literal each doubled quote stands for one quote character. The four inner
        ' quotes therefore produce a caption that begins with two double-quote characters.
        Me.lblReadTextQuartProcType.Text = """""の処理"
        '
        'Panel27
        '
        Me.Panel27.Controls.Add(Me.txtReadTextDataLine)
        Me.Panel27.Controls.Add(Me.Label38)
        Me.Panel27.Controls.Add(Me.txtReadTextHeaderLine)
        Me.Panel27.Controls.Add(Me.lblReadTextHeaderLine)
        ' Panel27 is the first row of the main tab. Its left-docked chain runs from
        ' lblReadTextHeaderLine, added last, to txtReadTextDataLine, added first.
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel27.Location = New System.Drawing.Point(3, 3)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel27.Size = New System.Drawing.Size(531, 37)
        Me.Panel27.TabIndex = 6
        '
        'txtReadTextDataLine
        '
        Me.txtReadTextDataLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtReadTextDataLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Chain: lblReadTextHeaderLine at x 10 with width 61, txtReadTextHeaderLine at 71 with
        ' width 99, then Label38 at 170 with width 107, leaving this box at 277.
        Me.txtReadTextDataLine.Location = New System.Drawing.Point(277, 5)
        Me.txtReadTextDataLine.Name = "txtReadTextDataLine"
        Me.txtReadTextDataLine.Size = New System.Drawing.Size(93, 27)
        Me.txtReadTextDataLine.TabIndex = 7
        Me.txtReadTextDataLine.Text = "0"
        Me.txtReadTextDataLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label38.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label38.Location = New System.Drawing.Point(170, 5)
        Me.Label38.Name = "Label38"
        ' The 20-pixel left padding is what spaces the second label-and-box pair away from the
        ' first. The label is a docked AutoSize control, so it has no margin of its own.
        Me.Label38.Padding = New System.Windows.Forms.Padding(20, 4, 0, 0)
        Me.Label38.Size = New System.Drawing.Size(107, 24)
        Me.Label38.TabIndex = 7
        Me.Label38.Text = "データ開始行"
        '
        'txtReadTextHeaderLine
        '
        Me.txtReadTextHeaderLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtReadTextHeaderLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadTextHeaderLine.Location = New System.Drawing.Point(71, 5)
        Me.txtReadTextHeaderLine.Name = "txtReadTextHeaderLine"
        Me.txtReadTextHeaderLine.Size = New System.Drawing.Size(99, 27)
        Me.txtReadTextHeaderLine.TabIndex = 6
        ' Header and data lines both default to "0". These are plain text boxes, so the fields
        ' themselves place no numeric range or ordering rule on the values.
        Me.txtReadTextHeaderLine.Text = "0"
        Me.txtReadTextHeaderLine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblReadTextHeaderLine
        '
        Me.lblReadTextHeaderLine.AutoSize = True
        Me.lblReadTextHeaderLine.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblReadTextHeaderLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReadTextHeaderLine.Location = New System.Drawing.Point(10, 5)
        Me.lblReadTextHeaderLine.Name = "lblReadTextHeaderLine"
        Me.lblReadTextHeaderLine.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.lblReadTextHeaderLine.Size = New System.Drawing.Size(61, 24)
        Me.lblReadTextHeaderLine.TabIndex = 5
        Me.lblReadTextHeaderLine.Text = "ヘッダ行"
        '
        'TabReadTextSkip
        '
        Me.TabReadTextSkip.Controls.Add(Me.Panel30)
        ' Panel44 is added last, so it claims the bottom strip first. With the page's inner bottom
        ' edge at 209 and a height of 38, it sits at y 171. Panel30 then fills y 3 to 171, which
        ' gives the 168 height below.
        Me.TabReadTextSkip.Controls.Add(Me.Panel44)
        Me.TabReadTextSkip.Location = New System.Drawing.Point(4, 29)
        Me.TabReadTextSkip.Name = "TabReadTextSkip"
        Me.TabReadTextSkip.Padding = New System.Windows.Forms.Padding(3)
        Me.TabReadTextSkip.Size = New System.Drawing.Size(537, 212)
        Me.TabReadTextSkip.TabIndex = 1
        Me.TabReadTextSkip.Text = "読み飛ばし"
        Me.TabReadTextSkip.UseVisualStyleBackColor = True
        '
        'Panel30
        '
        Me.Panel30.Controls.Add(Me.GroupBox6)
        Me.Panel30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel30.Location = New System.Drawing.Point(3, 3)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(531, 168)
        Me.Panel30.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.livReadTextSkipList)
        ' GroupBox6 docks its children in reverse order. Panel32 takes the right edge first, then
        ' Panel36 and Panel31 stack up from the bottom, and the list view fills the rest.
        Me.GroupBox6.Controls.Add(Me.Panel31)
        Me.GroupBox6.Controls.Add(Me.Panel36)
        Me.GroupBox6.Controls.Add(Me.Panel32)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(531, 168)
        Me.GroupBox6.TabIndex = 12
        ' A GroupBox only frames its children, so TabStop is off and tabbing goes straight to the
        ' controls inside.
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "条件"
        '
        'livReadTextSkipList
        '
        Me.livReadTextSkipList.Dock = System.Windows.Forms.DockStyle.Fill
        ' FullRowSelect makes a click anywhere on a row select the whole entry, rather than only
        ' the first column's text.
        Me.livReadTextSkipList.FullRowSelect = True
        ' With HideSelection off, the selected row stays highlighted when focus moves to the Up,
        ' Down or Delete buttons, so the user can see which entry those buttons act on.
        Me.livReadTextSkipList.HideSelection = False
        Me.livReadTextSkipList.Location = New System.Drawing.Point(3, 23)
        Me.livReadTextSkipList.Name = "livReadTextSkipList"
        Me.livReadTextSkipList.Size = New System.Drawing.Size(462, 40)
        Me.livReadTextSkipList.TabIndex = 0
        Me.livReadTextSkipList.UseCompatibleStateImageBehavior = False
        ' Details view shows items as rows under column headers. The list shows no columns until
        ' headers are added to it.
        Me.livReadTextSkipList.View = System.Windows.Forms.View.Details
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.Panel35)
        ' Within Panel31, Panel34 (added last) docks left first at x 0 with width 135. Panel33
        ' follows at 135 with width 88, and Panel35 is added first and set to Fill, so it takes
        ' the remaining width.
        Me.Panel31.Controls.Add(Me.Panel33)
        Me.Panel31.Controls.Add(Me.Panel34)
        Me.Panel31.Dock = System.Windows.Forms.DockStyle.Bottom
        ' Panel31 is docked Bottom but added before Panel36, so Panel36 takes the lowest strip
        ' first (y 129, height 36). Panel31 then sits directly above it at y 63.
        Me.Panel31.Location = New System.Drawing.Point(3, 63)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel31.Size = New System.Drawing.Size(462, 66)
        Me.Panel31.TabIndex = 15
        '
        'Panel35
        '
        Me.Panel35.Controls.Add(Me.txtReadTextSkipItemValue)
        Me.Panel35.Controls.Add(Me.Label43)
        ' Fill gives Panel35 the width Panel31 leaves after the two left panels: 462 minus 223 is
        ' 239.
        Me.Panel35.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel35.Location = New System.Drawing.Point(223, 5)
        Me.Panel35.Name = "Panel35"
        Me.Panel35.Size = New System.Drawing.Size(239, 56)
        Me.Panel35.TabIndex = 18
        '
        'txtReadTextSkipItemValue
        '
        Me.txtReadTextSkipItemValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtReadTextSkipItemValue.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadTextSkipItemValue.Location = New System.Drawing.Point(0, 24)
        Me.txtReadTextSkipItemValue.Name = "txtReadTextSkipItemValue"
        Me.txtReadTextSkipItemValue.Size = New System.Drawing.Size(239, 27)
        Me.txtReadTextSkipItemValue.TabIndex = 0
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label43.Location = New System.Drawing.Point(0, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label43.Size = New System.Drawing.Size(22, 24)
        Me.Label43.TabIndex = 15
        Me.Label43.Text = "値"
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.cboReadTextSkipSign)
        Me.Panel33.Controls.Add(Me.Label41)
        Me.Panel33.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel33.Location = New System.Drawing.Point(135, 5)
        Me.Panel33.Name = "Panel33"
        ' The horizontal padding of 10 on each side narrows the top-docked combo to 88 minus 20,
        ' which is 68 wide. The bottom padding of 10 leaves the strip under it empty.
        Me.Panel33.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.Panel33.Size = New System.Drawing.Size(88, 56)
        Me.Panel33.TabIndex = 17
        '
        'cboReadTextSkipSign
        '
        Me.cboReadTextSkipSign.Dock = System.Windows.Forms.DockStyle.Top
        ' The comparison operator can only be chosen from the combo's items, so no operator text
        ' is typed freely.
        Me.cboReadTextSkipSign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextSkipSign.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextSkipSign.FormattingEnabled = True
        Me.cboReadTextSkipSign.Location = New System.Drawing.Point(10, 24)
        Me.cboReadTextSkipSign.Name = "cboReadTextSkipSign"
        Me.cboReadTextSkipSign.Size = New System.Drawing.Size(68, 28)
        Me.cboReadTextSkipSign.TabIndex = 0
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label41.Location = New System.Drawing.Point(10, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label41.Size = New System.Drawing.Size(48, 24)
        Me.Label41.TabIndex = 13
        Me.Label41.Text = "比較式"
        '
        'Panel34
        '
        Me.Panel34.Controls.Add(Me.txtReadTextSkipItemName)
        Me.Panel34.Controls.Add(Me.Label42)
        ' Panel34 has no padding, so its label and name box span its full 135-pixel width from x
        ' 0.
        Me.Panel34.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel34.Location = New System.Drawing.Point(0, 5)
        Me.Panel34.Name = "Panel34"
        Me.Panel34.Size = New System.Drawing.Size(135, 56)
        Me.Panel34.TabIndex = 16
        '
        'txtReadTextSkipItemName
        '
        Me.txtReadTextSkipItemName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtReadTextSkipItemName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadTextSkipItemName.Location = New System.Drawing.Point(0, 24)
        Me.txtReadTextSkipItemName.Name = "txtReadTextSkipItemName"
        Me.txtReadTextSkipItemName.Size = New System.Drawing.Size(135, 27)
        Me.txtReadTextSkipItemName.TabIndex = 0
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label42.Location = New System.Drawing.Point(0, 0)
        Me.Label42.Name = "Label42"
        Me.Label42.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label42.Size = New System.Drawing.Size(100, 24)
        Me.Label42.TabIndex = 12
        Me.Label42.Text = "項目名又は番号"
        '
        'Panel36
        '
        Me.Panel36.Controls.Add(Me.cboReadTextSkipOperation)
        ' Left chain in Panel36: Label45 at x 0 with width 74, cboReadTextSkipItemType at 74 with
        ' width 139, then Label44 at 213 with width 45, leaving cboReadTextSkipOperation at 258.
        Me.Panel36.Controls.Add(Me.Label44)
        Me.Panel36.Controls.Add(Me.cboReadTextSkipItemType)
        Me.Panel36.Controls.Add(Me.Label45)
        ' Panel36 is the lowest row of the group box. The 5-pixel top and bottom padding leaves 26
        ' pixels inside its 36-pixel height for the 28-pixel combos.
        Me.Panel36.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel36.Location = New System.Drawing.Point(3, 129)
        Me.Panel36.Name = "Panel36"
        Me.Panel36.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel36.Size = New System.Drawing.Size(462, 36)
        Me.Panel36.TabIndex = 19
        '
        'cboReadTextSkipOperation
        '
        Me.cboReadTextSkipOperation.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboReadTextSkipOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextSkipOperation.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextSkipOperation.FormattingEnabled = True
        Me.cboReadTextSkipOperation.Location = New System.Drawing.Point(258, 5)
        Me.cboReadTextSkipOperation.Name = "cboReadTextSkipOperation"
        Me.cboReadTextSkipOperation.Size = New System.Drawing.Size(68, 28)
        Me.cboReadTextSkipOperation.TabIndex = 1
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label44.Location = New System.Drawing.Point(213, 5)
        Me.Label44.Name = "Label44"
        ' The 10-pixel left padding spaces this caption away from the item-type combo, which it
        ' otherwise touches.
        Me.Label44.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
        Me.Label44.Size = New System.Drawing.Size(45, 24)
        Me.Label44.TabIndex = 13
        Me.Label44.Text = "条件"
        '
        'cboReadTextSkipItemType
        '
        Me.cboReadTextSkipItemType.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboReadTextSkipItemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextSkipItemType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextSkipItemType.FormattingEnabled = True
        Me.cboReadTextSkipItemType.Location = New System.Drawing.Point(74, 5)
        Me.cboReadTextSkipItemType.Name = "cboReadTextSkipItemType"
        Me.cboReadTextSkipItemType.Size = New System.Drawing.Size(139, 28)
        Me.cboReadTextSkipItemType.TabIndex = 0
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label45.Location = New System.Drawing.Point(0, 5)
        Me.Label45.Name = "Label45"
        Me.Label45.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label45.Size = New System.Drawing.Size(74, 24)
        Me.Label45.TabIndex = 12
        Me.Label45.Text = "項目タイプ"
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.btnReadTextSkipDown)
        ' Three buttons dock Top in reverse order of addition. Delete, added third, is at y 0, Up
        ' at 30 and Down at 60. Add is added last and docks first, to the bottom, so it stays
        ' apart from the three list-editing buttons.
        Me.Panel32.Controls.Add(Me.btnReadTextSkipUp)
        Me.Panel32.Controls.Add(Me.btnReadTextSkipDelete)
        Me.Panel32.Controls.Add(Me.btnReadTextSkipAdd)
        ' Docked right, Panel32 spans the group box's whole inner height of 142 from y 23. This is
        ' why the list view and both bottom rows stop at x 465.
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel32.Location = New System.Drawing.Point(465, 23)
        Me.Panel32.Name = "Panel32"
        ' The 10-pixel left padding leaves a gap between the list view and the buttons. The
        ' 2-pixel bottom padding lifts the Add button off the panel's edge.
        Me.Panel32.Padding = New System.Windows.Forms.Padding(10, 0, 0, 2)
        Me.Panel32.Size = New System.Drawing.Size(63, 142)
        Me.Panel32.TabIndex = 20
        '
        'btnReadTextSkipDown
        '
        Me.btnReadTextSkipDown.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnReadTextSkipDown.Location = New System.Drawing.Point(10, 60)
        Me.btnReadTextSkipDown.Name = "btnReadTextSkipDown"
        Me.btnReadTextSkipDown.Size = New System.Drawing.Size(53, 30)
        Me.btnReadTextSkipDown.TabIndex = 3
        Me.btnReadTextSkipDown.Text = "下へ"
        Me.btnReadTextSkipDown.UseVisualStyleBackColor = True
        '
        'btnReadTextSkipUp
        '
        Me.btnReadTextSkipUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnReadTextSkipUp.Location = New System.Drawing.Point(10, 30)
        Me.btnReadTextSkipUp.Name = "btnReadTextSkipUp"
        Me.btnReadTextSkipUp.Size = New System.Drawing.Size(53, 30)
        Me.btnReadTextSkipUp.TabIndex = 2
        Me.btnReadTextSkipUp.Text = "上へ"
        Me.btnReadTextSkipUp.UseVisualStyleBackColor = True
        '
        'btnReadTextSkipDelete
        '
        Me.btnReadTextSkipDelete.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnReadTextSkipDelete.Location = New System.Drawing.Point(10, 0)
        Me.btnReadTextSkipDelete.Name = "btnReadTextSkipDelete"
        Me.btnReadTextSkipDelete.Size = New System.Drawing.Size(53, 30)
        Me.btnReadTextSkipDelete.TabIndex = 0
        Me.btnReadTextSkipDelete.Text = "削除"
        Me.btnReadTextSkipDelete.UseVisualStyleBackColor = True
        '
        'btnReadTextSkipAdd
        '
        Me.btnReadTextSkipAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        ' The bottom-docked button sits at the panel height of 142 minus the 2-pixel padding minus
        ' its own 30 pixels, which gives y 110.
        Me.btnReadTextSkipAdd.Location = New System.Drawing.Point(10, 110)
        Me.btnReadTextSkipAdd.Name = "btnReadTextSkipAdd"
        Me.btnReadTextSkipAdd.Size = New System.Drawing.Size(53, 30)
        ' TabIndex 1 puts Add second in tab order, right after Delete, even though it is drawn
        ' lowest. Up and Down follow as 2 and 3.
        Me.btnReadTextSkipAdd.TabIndex = 1
        Me.btnReadTextSkipAdd.Text = "追加"
        Me.btnReadTextSkipAdd.UseVisualStyleBackColor = True
        '
        'Panel44
        '
        Me.Panel44.Controls.Add(Me.cboReadTextSkipBehavior)
        Me.Panel44.Controls.Add(Me.Label46)
        ' Panel44 is the behaviour row under the condition group. Its caption reads as the start
        ' of a sentence that the combo to its right completes.
        Me.Panel44.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel44.Location = New System.Drawing.Point(3, 171)
        Me.Panel44.Name = "Panel44"
        Me.Panel44.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel44.Size = New System.Drawing.Size(531, 38)
        Me.Panel44.TabIndex = 17
        '
        'cboReadTextSkipBehavior
        '
        Me.cboReadTextSkipBehavior.Dock = System.Windows.Forms.DockStyle.Left
        ' The action taken on matching rows is chosen from a fixed item list, so no other value
        ' can be entered here.
        Me.cboReadTextSkipBehavior.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextSkipBehavior.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextSkipBehavior.FormattingEnabled = True
        Me.cboReadTextSkipBehavior.Location = New System.Drawing.Point(162, 5)
        Me.cboReadTextSkipBehavior.Name = "cboReadTextSkipBehavior"
        Me.cboReadTextSkipBehavior.Size = New System.Drawing.Size(124, 28)
        Me.cboReadTextSkipBehavior.TabIndex = 0
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        ' Label46 is added last, so it docks left first at x 10, inside the padding. Its AutoSize
        ' width of 152 places cboReadTextSkipBehavior at 162.
        Me.Label46.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label46.Location = New System.Drawing.Point(10, 5)
        Me.Label46.Name = "Label46"
        Me.Label46.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label46.Size = New System.Drawing.Size(152, 24)
        Me.Label46.TabIndex = 13
        Me.Label46.Text = "上記の条件を満たす行を"
        '
        'Panel28
        '
        Me.Panel28.AutoSize = True
        Me.Panel28.Controls.Add(Me.cboReadTextEncoding)
        Me.Panel28.Controls.Add(Me.cboReadTextFileType)
        Me.Panel28.Controls.Add(Me.Label87)
        Me.Panel28.Controls.Add(Me.Label35)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 59)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel28.Size = New System.Drawing.Size(545, 46)
        Me.Panel28.TabIndex = 1
        '
        'cboReadTextEncoding
        '
        Me.cboReadTextEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextEncoding.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextEncoding.FormattingEnabled = True
        ' The encoding combo, the file-type combo and Label87 are not docked. They keep these
        ' fixed x positions, so widening the panel does not move them.
        Me.cboReadTextEncoding.Location = New System.Drawing.Point(368, 10)
        Me.cboReadTextEncoding.Name = "cboReadTextEncoding"
        Me.cboReadTextEncoding.Size = New System.Drawing.Size(86, 28)
        Me.cboReadTextEncoding.TabIndex = 11
        '
        'cboReadTextFileType
        '
        Me.cboReadTextFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReadTextFileType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboReadTextFileType.FormattingEnabled = True
        Me.cboReadTextFileType.Location = New System.Drawing.Point(100, 10)
        Me.cboReadTextFileType.Name = "cboReadTextFileType"
        Me.cboReadTextFileType.Size = New System.Drawing.Size(184, 28)
        Me.cboReadTextFileType.TabIndex = 11
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Label87 is placed by absolute coordinates at x 289, 5 pixels past the file-type combo's
        ' right edge (100 plus 184 is 284).
        Me.Label87.Location = New System.Drawing.Point(289, 10)
        Me.Label87.Name = "Label87"
        Me.Label87.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label87.Size = New System.Drawing.Size(74, 24)
        Me.Label87.TabIndex = 4
        Me.Label87.Text = "文字コード"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        ' Only Label35 is docked in this row. At x 10 with width 87, it ends just before the
        ' file-type combo at x 100.
        Me.Label35.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label35.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label35.Location = New System.Drawing.Point(10, 10)
        Me.Label35.Name = "Label35"
        Me.Label35.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label35.Size = New System.Drawing.Size(87, 24)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "ファイル形式"
        '
        'Panel61
        '
        Me.Panel61.Controls.Add(Me.Panel62)
        Me.Panel61.Controls.Add(Me.Label52)
        ' Panel61 is added before Panel28 in PanelReadText, so it docks to the top earlier and
        ' sits higher, at y 18, directly below the Label36 title bar.
        Me.Panel61.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel61.Location = New System.Drawing.Point(0, 18)
        Me.Panel61.Name = "Panel61"
        Me.Panel61.Size = New System.Drawing.Size(545, 41)
        Me.Panel61.TabIndex = 0
        '
        'Panel62
        '
        Me.Panel62.Controls.Add(Me.txtReadTextInputFile)
        ' Label52 is added after Panel62, so Label52 docks left first with width 104. Panel62,
        ' docked Top, then spans the remaining width, 545 minus 104, which is 441, starting at x
        ' 104.
        Me.Panel62.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel62.Location = New System.Drawing.Point(104, 0)
        Me.Panel62.Name = "Panel62"
        Me.Panel62.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel62.Size = New System.Drawing.Size(441, 41)
        Me.Panel62.TabIndex = 14
        '
        'txtReadTextInputFile
        '
        Me.txtReadTextInputFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtReadTextInputFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReadTextInputFile.Location = New System.Drawing.Point(10, 10)
        Me.txtReadTextInputFile.Name = "txtReadTextInputFile"
        ' Filling Panel62 inside its 10-pixel side padding leaves the input path box 441 minus 20,
        ' which is 421 wide.
        Me.txtReadTextInputFile.Size = New System.Drawing.Size(421, 27)
        Me.txtReadTextInputFile.TabIndex = 0
        '
        'Label52
        '
        Me.Label52.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label52.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label52.Location = New System.Drawing.Point(0, 0)
        Me.Label52.Name = "Label52"
        ' The 13-pixel top padding drops the caption so it lines up with the text box, which
        ' starts 10 pixels down inside Panel62.
        Me.Label52.Padding = New System.Windows.Forms.Padding(10, 13, 5, 5)
        Me.Label52.Size = New System.Drawing.Size(104, 41)
        Me.Label52.TabIndex = 3
        Me.Label52.Text = "入力ファイル"
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.Gray
        Me.Label36.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label36.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label36.Location = New System.Drawing.Point(0, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label36.Size = New System.Drawing.Size(545, 18)
        Me.Label36.TabIndex = 3
        Me.Label36.Text = "テキストファイル読み込み"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelReadText)
        ' Layout resumes with False, so no immediate relayout runs. The PerformLayout calls that
        ' follow are applied to the containers that hold AutoSize children, or are AutoSize
        ' themselves, so their sizes are recalculated.
        Me.PanelReadText.ResumeLayout(False)
        ' PerformLayout here settles PanelReadText's docking stack, which includes the AutoSize
        ' Panel28 whose height decides where TabReadText begins.
        Me.PanelReadText.PerformLayout()
        Me.TabReadText.ResumeLayout(False)
        Me.TabReadTextMain.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.TabReadTextSkip.ResumeLayout(False)
        Me.Panel30.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.Panel31.ResumeLayout(False)
        Me.Panel35.ResumeLayout(False)
        Me.Panel35.PerformLayout()
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.Panel36.ResumeLayout(False)
        Me.Panel36.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel44.ResumeLayout(False)
        Me.Panel44.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel61.ResumeLayout(False)
        Me.Panel62.ResumeLayout(False)
        Me.Panel62.PerformLayout()
        ' The form resumes without forcing layout. Pending layout for the form runs in the normal
        ' course, once PanelReadText is already in place inside SplitContainer1.Panel2.
        Me.ResumeLayout(False)

    End Sub

End Class
