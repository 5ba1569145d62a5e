' Builds the DocuWorks conversion settings panel of the configuration form in code. It constructs
' every child control, nests them into panels, group boxes and a two-page tab control, and sets
' their docking, fonts, sizes and captions. Finally it attaches the finished panel to the second
' pane of SplitContainer1. Layout is suspended on each container before children are added and
' resumed at the end, so positions are worked out in a few passes rather than after every Add.
' Most rows are stacked with DockStyle.Top, and the control added last is docked first, so the
' top-to-bottom order on screen is the reverse of the Add calls. The method sets no initial
' values, adds no combo items and attaches no event handlers.
Imports eDocArrangement2Lib.FileSearch
Imports BelvoRo.Control
Imports BelvoRo.Control.MultiComboSearch
Imports BelvoRo.Data
Imports BelvoRo.DocuWorks
Imports BelvoRo.QrUtility
Imports BelvoRo.DocuWorks.Windows8Api

Partial Public Class FormConfig
    Inherits Form

    ''' <summary>
    ''' [DW変換]設定パネルを作成します
    ''' </summary>
    Private Sub CreatePanelConvertXdw()
        ' Every control below is a new instance assigned to a form field. PanelConvertXdw and
        ' SplitContainer1 are not constructed here, so they must already exist before this method
        ' runs, because the panel is suspended and filled below and then attached to the split
        ' container.
        TabConvertXdw = New TabControl()
        TabConvertXdwFileName = New TabPage()
        ConvertXdwGroupBox1 = New GroupBox()
        ConvertXdwGroupBox2 = New GroupBox()
        chkConvertXdwBeforePdfToImageAntiAliasingPath = New CheckBox()
        chkConvertXdwBeforePdfToImageAntiAliasingImage = New CheckBox()
        chkConvertXdwBeforePdfToImageAntiAliasingText = New CheckBox()
        chkConvertXdwSetFileNameToUserData = New CheckBox()
        ConvertXdwPanel12 = New Panel()
        cboConvertXdwOverlap = New ComboBox()
        ConvertXdwLabel11 = New Label()
        ConvertXdwGroupBox3 = New GroupBox()
        txtConvertXdwRename = New TextBox()
        ConvertXdwLabel28 = New Label()
        chkConvertXdwRename = New CheckBox()
        TabConvertXdwOption = New TabPage()
        ConvertXdwGroupBox6 = New GroupBox()
        ConvertXdwGroupBox9 = New GroupBox()
        txtConvertXdwSizeFile = New TextBox()
        lblConvertXdwSizeFile = New Label()
        chkConvertXdwSizeFile = New CheckBox()
        ConvertXdwPanel30 = New Panel()
        cboConvertXdwSizeSelect = New ComboBox()
        lblConvertXdwSizeSelect = New Label()
        cboConvertXdwSizePattern = New ComboBox()
        ConvertXdwPanel29 = New Panel()
        cboConvertXdwCompress = New ComboBox()
        ConvertXdwLabel35 = New Label()
        chkConvertXdwAutoRotation = New CheckBox()
        ConvertXdwPanel13 = New Panel()
        ConvertXdwPanel27 = New Panel()
        ConvertXdwPanel28 = New Panel()
        txtConvertXdwToFolder = New TextBox()
        ConvertXdwPanel78 = New Panel()
        btnConvertXdwRefToFolder = New Button()
        ConvertXdwLabel33 = New Label()
        ConvertXdwPanel1 = New Panel()
        ConvertXdwPanel2 = New Panel()
        txtConvertXdwTargetFile = New TextBox()
        ConvertXdwPanel3 = New Panel()
        cboConvertXdwTargetFile = New ComboBox()
        ConvertXdwPanel4 = New Panel()
        ConvertXdwPanel5 = New Panel()
        ConvertXdwLabel1 = New Label()
        ConvertXdwLabel34 = New Label()
        chkConvertXdwBeforePdfToImage = New CheckBox()
        txtConvertXdwBeforePdfToImageDpi = New TextBox()
        ConvertXdwLabel41 = New Label()
        ConvertXdwLabel40 = New Label()
        ' Layout is suspended on the outer panel, on every container that receives children, and
        ' on the form: 21 calls in all. Each has a matching ResumeLayout at the end. A container
        ' added here later needs both calls, or its layout stays suspended.
        PanelConvertXdw.SuspendLayout()
        TabConvertXdw.SuspendLayout()
        TabConvertXdwFileName.SuspendLayout()
        ConvertXdwGroupBox1.SuspendLayout()
        ConvertXdwGroupBox2.SuspendLayout()
        ConvertXdwPanel12.SuspendLayout()
        ConvertXdwGroupBox3.SuspendLayout()
        TabConvertXdwOption.SuspendLayout()
        ConvertXdwGroupBox6.SuspendLayout()
        ConvertXdwGroupBox9.SuspendLayout()
        ConvertXdwPanel30.SuspendLayout()
        ConvertXdwPanel29.SuspendLayout()
        ConvertXdwPanel27.SuspendLayout()
        ConvertXdwPanel28.SuspendLayout()
        ConvertXdwPanel78.SuspendLayout()
        ConvertXdwPanel1.SuspendLayout()
        ConvertXdwPanel2.SuspendLayout()
        ConvertXdwPanel3.SuspendLayout()
        ConvertXdwPanel4.SuspendLayout()
        ConvertXdwPanel5.SuspendLayout()
        ' The form itself is suspended last and resumed last. It owns SplitContainer1, whose pane
        ' receives the finished panel.
        SuspendLayout()
        '
        'PanelConvertXdw
        '
        PanelConvertXdw.Controls.Add(TabConvertXdw)
        ' Docking runs from the last-added control back to the first, so the four Top controls
        ' stack in reverse. The header label sits at y 0 (18 high), ConvertXdwPanel1 at 18 (79),
        ' ConvertXdwPanel27 at 97 (41) and the spacer ConvertXdwPanel13 at 138 (5). The Fill tab
        ' control, added first, takes the rest: 425 − 143 = 282 high, which matches its stored
        ' Location and Size.
        PanelConvertXdw.Controls.Add(ConvertXdwPanel13)
        PanelConvertXdw.Controls.Add(ConvertXdwPanel27)
        PanelConvertXdw.Controls.Add(ConvertXdwPanel1)
        PanelConvertXdw.Controls.Add(ConvertXdwLabel34)
        ' PanelConvertXdw is not docked, so this fixed point and its 587 by 425 size decide where
        ' it sits in SplitContainer1.Panel2. The size also decides how much height is left over
        ' for the tab control.
        PanelConvertXdw.Location = New Point(66, 36)
        PanelConvertXdw.Name = "PanelConvertXdw"
        PanelConvertXdw.Size = New Size(587, 425)
        PanelConvertXdw.TabIndex = 31
        '
        'TabConvertXdw
        '
        TabConvertXdw.Controls.Add(TabConvertXdwFileName)
        TabConvertXdw.Controls.Add(TabConvertXdwOption)
        ' With Fill, the tab control's Location and Size below are only what layout produces.
        ' Making any Top row above it taller or shorter shrinks or grows the tabs by the same
        ' amount.
        TabConvertXdw.Dock = DockStyle.Fill
        ' Font is ambient in WinForms. The tab pages, and any descendant that sets no Font of its
        ' own (such as the three anti-aliasing checkboxes), draw with this 9.75-point font.
        TabConvertXdw.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        TabConvertXdw.Location = New Point(0, 143)
        TabConvertXdw.Name = "TabConvertXdw"
        ' Index 0 is the file-name page, because it is the first page added to the tab control.
        TabConvertXdw.SelectedIndex = 0
        TabConvertXdw.Size = New Size(587, 282)
        TabConvertXdw.TabIndex = 3
        '
        'TabConvertXdwFileName
        '
        TabConvertXdwFileName.Controls.Add(ConvertXdwGroupBox1)
        ' The same reverse docking applies here. ConvertXdwGroupBox3 is placed first at y 3 (the
        ' page padding) and is 75 high. ConvertXdwPanel12 follows at 78 (41), the user-data
        ' checkbox at 119 (25) and ConvertXdwGroupBox1 at 144 (103), ending at 247. So the rename
        ' box shows at the top and the PDF image options at the bottom.
        TabConvertXdwFileName.Controls.Add(chkConvertXdwSetFileNameToUserData)
        TabConvertXdwFileName.Controls.Add(ConvertXdwPanel12)
        TabConvertXdwFileName.Controls.Add(ConvertXdwGroupBox3)
        ' Tab page bounds are assigned by the tab control from its own display area. The two pages
        ' store different heights (249 and 235), but both end up with the size the tab control
        ' gives them.
        TabConvertXdwFileName.Location = New Point(4, 29)
        TabConvertXdwFileName.Name = "TabConvertXdwFileName"
        TabConvertXdwFileName.Padding = New Padding(3)
        TabConvertXdwFileName.Size = New Size(579, 249)
        TabConvertXdwFileName.TabIndex = 0
        TabConvertXdwFileName.Text = "ファイル名"
        TabConvertXdwFileName.UseVisualStyleBackColor = True
        '
        'chkConvertXdwSetFileNameToUserData
        '
        chkConvertXdwSetFileNameToUserData.AutoSize = True
        chkConvertXdwSetFileNameToUserData.Dock = DockStyle.Top
        chkConvertXdwSetFileNameToUserData.Font = New Font("メイリオ", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        chkConvertXdwSetFileNameToUserData.Location = New Point(3, 119)
        chkConvertXdwSetFileNameToUserData.Name = "chkConvertXdwSetFileNameToUserData"
        chkConvertXdwSetFileNameToUserData.Padding = New Padding(7, 3, 0, 0)
        chkConvertXdwSetFileNameToUserData.Size = New Size(573, 25)
        chkConvertXdwSetFileNameToUserData.TabIndex = 7
        chkConvertXdwSetFileNameToUserData.Text = "変換後のファイル名をユーザーデータにセットする"
        chkConvertXdwSetFileNameToUserData.UseVisualStyleBackColor = True
        '
        'ConvertXdwPanel12
        '
        ConvertXdwPanel12.Controls.Add(cboConvertXdwOverlap)
        ConvertXdwPanel12.Controls.Add(ConvertXdwLabel11)
        ConvertXdwPanel12.Dock = DockStyle.Top
        ConvertXdwPanel12.Location = New Point(3, 78)
        ConvertXdwPanel12.Name = "ConvertXdwPanel12"
        ConvertXdwPanel12.Padding = New Padding(5, 6, 10, 5)
        ConvertXdwPanel12.Size = New Size(573, 41)
        ConvertXdwPanel12.TabIndex = 6
        '
        'cboConvertXdwOverlap
        '
        cboConvertXdwOverlap.Dock = DockStyle.Fill
        ' DropDownList lets the user pick only listed entries, and no typing is allowed. No items
        ' are added in this method, so the combo shows nothing until items are put into it.
        cboConvertXdwOverlap.DropDownStyle = ComboBoxStyle.DropDownList
        cboConvertXdwOverlap.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        cboConvertXdwOverlap.FormattingEnabled = True
        cboConvertXdwOverlap.Location = New Point(234, 6)
        cboConvertXdwOverlap.Name = "cboConvertXdwOverlap"
        cboConvertXdwOverlap.Size = New Size(329, 28)
        cboConvertXdwOverlap.TabIndex = 2
        '
        'ConvertXdwLabel11
        '
        ConvertXdwLabel11.Dock = DockStyle.Left
        ConvertXdwLabel11.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel11.Location = New Point(5, 6)
        ConvertXdwLabel11.Margin = New Padding(0)
        ConvertXdwLabel11.Name = "ConvertXdwLabel11"
        ConvertXdwLabel11.Padding = New Padding(0, 5, 0, 0)
        ConvertXdwLabel11.Size = New Size(229, 30)
        ConvertXdwLabel11.TabIndex = 4
        ConvertXdwLabel11.Text = "変換先に同名のファイルがある場合"
        '
        'ConvertXdwGroupBox3
        '
        ConvertXdwGroupBox3.Controls.Add(txtConvertXdwRename)
        ConvertXdwGroupBox3.Controls.Add(ConvertXdwLabel28)
        ConvertXdwGroupBox3.Controls.Add(chkConvertXdwRename)
        ConvertXdwGroupBox3.Dock = DockStyle.Top
        ConvertXdwGroupBox3.Location = New Point(3, 3)
        ConvertXdwGroupBox3.Name = "ConvertXdwGroupBox3"
        ConvertXdwGroupBox3.Padding = New Padding(3, 0, 3, 3)
        ConvertXdwGroupBox3.Size = New Size(573, 75)
        ConvertXdwGroupBox3.TabIndex = 5
        ' TabStop False on the group box lets focus pass straight to its children. The rename
        ' checkbox (TabIndex 5) comes before the text box (6) in tab order, even though the text
        ' box was added first.
        ConvertXdwGroupBox3.TabStop = False
        '
        'txtConvertXdwRename
        '
        txtConvertXdwRename.Dock = DockStyle.Fill
        txtConvertXdwRename.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtConvertXdwRename.Location = New Point(82, 42)
        txtConvertXdwRename.Name = "txtConvertXdwRename"
        txtConvertXdwRename.Size = New Size(488, 27)
        txtConvertXdwRename.TabIndex = 6
        '
        'ConvertXdwLabel28
        '
        ConvertXdwLabel28.AutoSize = True
        ConvertXdwLabel28.Dock = DockStyle.Left
        ConvertXdwLabel28.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel28.Location = New Point(3, 42)
        ConvertXdwLabel28.Name = "ConvertXdwLabel28"
        ConvertXdwLabel28.Padding = New Padding(0, 4, 5, 0)
        ConvertXdwLabel28.Size = New Size(79, 24)
        ConvertXdwLabel28.TabIndex = 4
        ConvertXdwLabel28.Text = "ファイル名"
        '
        'chkConvertXdwRename
        '
        chkConvertXdwRename.AutoSize = True
        ' A transparent BackColor with UseVisualStyleBackColor False lets the tab page background
        ' show through the checkbox.
        chkConvertXdwRename.BackColor = Color.Transparent
        chkConvertXdwRename.Dock = DockStyle.Top
        chkConvertXdwRename.Font = New Font("メイリオ", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        chkConvertXdwRename.Location = New Point(3, 20)
        chkConvertXdwRename.Name = "chkConvertXdwRename"
        chkConvertXdwRename.Padding = New Padding(5, 0, 0, 0)
        chkConvertXdwRename.Size = New Size(567, 22)
        chkConvertXdwRename.TabIndex = 5
        chkConvertXdwRename.Text = "ファイル名をリネームする"
        chkConvertXdwRename.UseVisualStyleBackColor = False
        '
        'TabConvertXdwOption
        '
        TabConvertXdwOption.Controls.Add(ConvertXdwGroupBox6)
        ' Only the first two controls are docked. ConvertXdwPanel29 is placed first at y 3 (41
        ' high), then ConvertXdwGroupBox6 at 44 (134 high), ending at 178. The auto-rotation
        ' checkbox is not docked and stays at the fixed point (6, 184), so making the group box
        ' more than 6 pixels taller would run it under the checkbox.
        TabConvertXdwOption.Controls.Add(ConvertXdwPanel29)
        TabConvertXdwOption.Controls.Add(chkConvertXdwAutoRotation)
        TabConvertXdwOption.Location = New Point(4, 29)
        TabConvertXdwOption.Name = "TabConvertXdwOption"
        TabConvertXdwOption.Padding = New Padding(3)
        TabConvertXdwOption.Size = New Size(579, 235)
        TabConvertXdwOption.TabIndex = 1
        TabConvertXdwOption.Text = "オプション"
        TabConvertXdwOption.UseVisualStyleBackColor = True
        '
        'ConvertXdwGroupBox6
        '
        ConvertXdwGroupBox6.Controls.Add(ConvertXdwGroupBox9)
        ' ConvertXdwPanel30, with the paper-size choices, is docked first at y 20 below the
        ' caption band and is 44 high. ConvertXdwGroupBox9 follows at 64 and is 62 high, ending at
        ' 126 inside the 134-pixel group box.
        ConvertXdwGroupBox6.Controls.Add(ConvertXdwPanel30)
        ConvertXdwGroupBox6.Dock = DockStyle.Top
        ConvertXdwGroupBox6.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwGroupBox6.Location = New Point(3, 44)
        ConvertXdwGroupBox6.Name = "ConvertXdwGroupBox6"
        ConvertXdwGroupBox6.Padding = New Padding(5, 0, 5, 3)
        ConvertXdwGroupBox6.Size = New Size(573, 134)
        ConvertXdwGroupBox6.TabIndex = 6
        ConvertXdwGroupBox6.TabStop = False
        ConvertXdwGroupBox6.Text = "変換後の用紙サイズ"
        '
        'ConvertXdwGroupBox9
        '
        ConvertXdwGroupBox9.Controls.Add(txtConvertXdwSizeFile)
        ConvertXdwGroupBox9.Controls.Add(lblConvertXdwSizeFile)
        ConvertXdwGroupBox9.Controls.Add(chkConvertXdwSizeFile)
        ConvertXdwGroupBox9.Dock = DockStyle.Top
        ConvertXdwGroupBox9.Location = New Point(5, 64)
        ConvertXdwGroupBox9.Name = "ConvertXdwGroupBox9"
        ConvertXdwGroupBox9.Padding = New Padding(3, 8, 3, 3)
        ConvertXdwGroupBox9.Size = New Size(563, 62)
        ConvertXdwGroupBox9.TabIndex = 15
        ConvertXdwGroupBox9.TabStop = False
        ' The caption is made only of full-width spaces. The group box therefore leaves a
        ' caption-sized gap in its top border with no visible text, and the undocked checkbox at
        ' (6, 2) is drawn over that gap.
        ConvertXdwGroupBox9.Text = "　　　　　　　　　　　　　　　　　"
        '
        'txtConvertXdwSizeFile
        '
        txtConvertXdwSizeFile.Dock = DockStyle.Fill
        txtConvertXdwSizeFile.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtConvertXdwSizeFile.Location = New Point(95, 28)
        txtConvertXdwSizeFile.Name = "txtConvertXdwSizeFile"
        txtConvertXdwSizeFile.Size = New Size(465, 27)
        txtConvertXdwSizeFile.TabIndex = 6
        '
        'lblConvertXdwSizeFile
        '
        lblConvertXdwSizeFile.AutoSize = True
        lblConvertXdwSizeFile.Dock = DockStyle.Left
        lblConvertXdwSizeFile.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        lblConvertXdwSizeFile.Location = New Point(3, 28)
        lblConvertXdwSizeFile.Name = "lblConvertXdwSizeFile"
        lblConvertXdwSizeFile.Padding = New Padding(0, 4, 5, 0)
        lblConvertXdwSizeFile.Size = New Size(92, 24)
        lblConvertXdwSizeFile.TabIndex = 4
        lblConvertXdwSizeFile.Text = "ファイルパス"
        '
        'chkConvertXdwSizeFile
        '
        chkConvertXdwSizeFile.AutoSize = True
        ' The checkbox is AutoSize and not docked. Changing its text changes its width from 224
        ' pixels, while its Location stays exactly as written.
        chkConvertXdwSizeFile.BackColor = Color.Transparent
        chkConvertXdwSizeFile.Font = New Font("メイリオ", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        chkConvertXdwSizeFile.Location = New Point(6, 2)
        chkConvertXdwSizeFile.Name = "chkConvertXdwSizeFile"
        chkConvertXdwSizeFile.Padding = New Padding(5, 0, 0, 0)
        chkConvertXdwSizeFile.Size = New Size(224, 22)
        chkConvertXdwSizeFile.TabIndex = 5
        chkConvertXdwSizeFile.Text = "用紙サイズ定義ファイルを指定する"
        chkConvertXdwSizeFile.UseVisualStyleBackColor = False
        '
        'ConvertXdwPanel30
        '
        ConvertXdwPanel30.Controls.Add(cboConvertXdwSizeSelect)
        ConvertXdwPanel30.Controls.Add(lblConvertXdwSizeSelect)
        ConvertXdwPanel30.Controls.Add(cboConvertXdwSizePattern)
        ConvertXdwPanel30.Dock = DockStyle.Top
        ' This 9-point panel font reaches none of the three children, because each one sets 9.75
        ' points itself.
        ConvertXdwPanel30.Font = New Font("メイリオ", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwPanel30.Location = New Point(5, 20)
        ConvertXdwPanel30.Name = "ConvertXdwPanel30"
        ConvertXdwPanel30.Padding = New Padding(10, 7, 10, 5)
        ConvertXdwPanel30.Size = New Size(563, 44)
        ConvertXdwPanel30.TabIndex = 14
        '
        'cboConvertXdwSizeSelect
        '
        cboConvertXdwSizeSelect.Dock = DockStyle.Left
        cboConvertXdwSizeSelect.DropDownStyle = ComboBoxStyle.DropDownList
        cboConvertXdwSizeSelect.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        cboConvertXdwSizeSelect.FormattingEnabled = True
        cboConvertXdwSizeSelect.Location = New Point(368, 7)
        cboConvertXdwSizeSelect.Name = "cboConvertXdwSizeSelect"
        cboConvertXdwSizeSelect.Size = New Size(74, 28)
        cboConvertXdwSizeSelect.TabIndex = 9
        '
        'lblConvertXdwSizeSelect
        '
        lblConvertXdwSizeSelect.AutoSize = True
        lblConvertXdwSizeSelect.Dock = DockStyle.Left
        lblConvertXdwSizeSelect.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        lblConvertXdwSizeSelect.Location = New Point(315, 7)
        lblConvertXdwSizeSelect.Name = "lblConvertXdwSizeSelect"
        lblConvertXdwSizeSelect.Padding = New Padding(5, 4, 0, 0)
        lblConvertXdwSizeSelect.Size = New Size(53, 24)
        lblConvertXdwSizeSelect.TabIndex = 8
        lblConvertXdwSizeSelect.Text = "サイズ"
        '
        'cboConvertXdwSizePattern
        '
        cboConvertXdwSizePattern.Dock = DockStyle.Left
        cboConvertXdwSizePattern.DropDownStyle = ComboBoxStyle.DropDownList
        cboConvertXdwSizePattern.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        cboConvertXdwSizePattern.FormattingEnabled = True
        cboConvertXdwSizePattern.Location = New Point(10, 7)
        cboConvertXdwSizePattern.Name = "cboConvertXdwSizePattern"
        cboConvertXdwSizePattern.Size = New Size(305, 28)
        cboConvertXdwSizePattern.TabIndex = 8
        '
        'ConvertXdwPanel29
        '
        ConvertXdwPanel29.Controls.Add(cboConvertXdwCompress)
        ConvertXdwPanel29.Controls.Add(ConvertXdwLabel35)
        ConvertXdwPanel29.Dock = DockStyle.Top
        ConvertXdwPanel29.Location = New Point(3, 3)
        ConvertXdwPanel29.Name = "ConvertXdwPanel29"
        ConvertXdwPanel29.Padding = New Padding(10, 6, 10, 5)
        ConvertXdwPanel29.Size = New Size(573, 41)
        ConvertXdwPanel29.TabIndex = 5
        '
        'cboConvertXdwCompress
        '
        cboConvertXdwCompress.Dock = DockStyle.Fill
        cboConvertXdwCompress.DropDownStyle = ComboBoxStyle.DropDownList
        cboConvertXdwCompress.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        cboConvertXdwCompress.FormattingEnabled = True
        cboConvertXdwCompress.Location = New Point(120, 6)
        cboConvertXdwCompress.Name = "cboConvertXdwCompress"
        cboConvertXdwCompress.Size = New Size(443, 28)
        cboConvertXdwCompress.TabIndex = 2
        '
        'ConvertXdwLabel35
        '
        ConvertXdwLabel35.Dock = DockStyle.Left
        ConvertXdwLabel35.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel35.Location = New Point(10, 6)
        ConvertXdwLabel35.Margin = New Padding(0)
        ConvertXdwLabel35.Name = "ConvertXdwLabel35"
        ConvertXdwLabel35.Padding = New Padding(5, 5, 0, 0)
        ConvertXdwLabel35.Size = New Size(110, 30)
        ConvertXdwLabel35.TabIndex = 4
        ConvertXdwLabel35.Text = "圧縮方式"
        '
        'chkConvertXdwAutoRotation
        '
        chkConvertXdwAutoRotation.AutoSize = True
        chkConvertXdwAutoRotation.BackColor = Color.Transparent
        chkConvertXdwAutoRotation.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        chkConvertXdwAutoRotation.Location = New Point(6, 184)
        chkConvertXdwAutoRotation.Name = "chkConvertXdwAutoRotation"
        chkConvertXdwAutoRotation.Padding = New Padding(10, 0, 0, 0)
        chkConvertXdwAutoRotation.Size = New Size(168, 24)
        chkConvertXdwAutoRotation.TabIndex = 7
        chkConvertXdwAutoRotation.Text = "変換後に自動正立する"
        chkConvertXdwAutoRotation.UseVisualStyleBackColor = False
        '
        'ConvertXdwPanel13
        '
        ConvertXdwPanel13.AutoSize = True
        ConvertXdwPanel13.Dock = DockStyle.Top
        ConvertXdwPanel13.Location = New Point(0, 138)
        ConvertXdwPanel13.Name = "ConvertXdwPanel13"
        ConvertXdwPanel13.Padding = New Padding(10, 0, 10, 5)
        ConvertXdwPanel13.Size = New Size(587, 5)
        ConvertXdwPanel13.TabIndex = 3
        '
        'ConvertXdwPanel27
        '
        ConvertXdwPanel27.Controls.Add(ConvertXdwPanel28)
        ConvertXdwPanel27.Controls.Add(ConvertXdwPanel78)
        ConvertXdwPanel27.Controls.Add(ConvertXdwLabel33)
        ConvertXdwPanel27.Dock = DockStyle.Top
        ConvertXdwPanel27.Location = New Point(0, 97)
        ConvertXdwPanel27.Name = "ConvertXdwPanel27"
        ConvertXdwPanel27.Size = New Size(587, 41)
        ConvertXdwPanel27.TabIndex = 2
        '
        'ConvertXdwPanel28
        '
        ConvertXdwPanel28.Controls.Add(txtConvertXdwToFolder)
        ConvertXdwPanel28.Dock = DockStyle.Fill
        ConvertXdwPanel28.Location = New Point(117, 0)
        ConvertXdwPanel28.Name = "ConvertXdwPanel28"
        ConvertXdwPanel28.Padding = New Padding(10, 10, 5, 5)
        ConvertXdwPanel28.Size = New Size(391, 41)
        ConvertXdwPanel28.TabIndex = 14
        '
        'txtConvertXdwToFolder
        '
        txtConvertXdwToFolder.Dock = DockStyle.Fill
        txtConvertXdwToFolder.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtConvertXdwToFolder.Location = New Point(10, 10)
        txtConvertXdwToFolder.Name = "txtConvertXdwToFolder"
        txtConvertXdwToFolder.Size = New Size(376, 27)
        txtConvertXdwToFolder.TabIndex = 0
        '
        'ConvertXdwPanel78
        '
        ConvertXdwPanel78.Controls.Add(btnConvertXdwRefToFolder)
        ConvertXdwPanel78.Dock = DockStyle.Right
        ConvertXdwPanel78.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwPanel78.Location = New Point(508, 0)
        ConvertXdwPanel78.Name = "ConvertXdwPanel78"
        ConvertXdwPanel78.Padding = New Padding(5, 8, 10, 4)
        ConvertXdwPanel78.Size = New Size(79, 41)
        ConvertXdwPanel78.TabIndex = 16
        '
        'btnConvertXdwRefToFolder
        '
        btnConvertXdwRefToFolder.Dock = DockStyle.Fill
        btnConvertXdwRefToFolder.Location = New Point(5, 8)
        btnConvertXdwRefToFolder.Name = "btnConvertXdwRefToFolder"
        btnConvertXdwRefToFolder.Size = New Size(64, 29)
        btnConvertXdwRefToFolder.TabIndex = 3
        btnConvertXdwRefToFolder.Text = "参照..."
        btnConvertXdwRefToFolder.UseVisualStyleBackColor = True
        '
        'ConvertXdwLabel33
        '
        ConvertXdwLabel33.Dock = DockStyle.Left
        ConvertXdwLabel33.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel33.Location = New Point(0, 0)
        ConvertXdwLabel33.Name = "ConvertXdwLabel33"
        ConvertXdwLabel33.Padding = New Padding(10, 13, 5, 5)
        ConvertXdwLabel33.Size = New Size(117, 41)
        ConvertXdwLabel33.TabIndex = 3
        ConvertXdwLabel33.Text = "変換先フォルダ"
        '
        'ConvertXdwPanel1
        '
        ConvertXdwPanel1.Controls.Add(ConvertXdwPanel2)
        ConvertXdwPanel1.Controls.Add(ConvertXdwPanel3)
        ConvertXdwPanel1.Controls.Add(ConvertXdwPanel4)
        ConvertXdwPanel1.Dock = DockStyle.Top
        ConvertXdwPanel1.Location = New Point(0, 18)
        ConvertXdwPanel1.Name = "ConvertXdwPanel1"
        ConvertXdwPanel1.Padding = New Padding(10)
        ConvertXdwPanel1.Size = New Size(587, 79)
        ConvertXdwPanel1.TabIndex = 1
        '
        'ConvertXdwPanel2
        '
        ConvertXdwPanel2.Controls.Add(txtConvertXdwTargetFile)
        ConvertXdwPanel2.Dock = DockStyle.Top
        ConvertXdwPanel2.Location = New Point(127, 43)
        ConvertXdwPanel2.Name = "ConvertXdwPanel2"
        ConvertXdwPanel2.Padding = New Padding(0, 5, 0, 5)
        ConvertXdwPanel2.Size = New Size(450, 38)
        ConvertXdwPanel2.TabIndex = 2
        '
        'txtConvertXdwTargetFile
        '
        txtConvertXdwTargetFile.Dock = DockStyle.Fill
        txtConvertXdwTargetFile.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        txtConvertXdwTargetFile.Location = New Point(0, 5)
        txtConvertXdwTargetFile.Name = "txtConvertXdwTargetFile"
        txtConvertXdwTargetFile.Size = New Size(450, 27)
        txtConvertXdwTargetFile.TabIndex = 0
        '
        'ConvertXdwPanel3
        '
        ConvertXdwPanel3.Controls.Add(cboConvertXdwTargetFile)
        ConvertXdwPanel3.Dock = DockStyle.Top
        ConvertXdwPanel3.Location = New Point(127, 10)
        ConvertXdwPanel3.Name = "ConvertXdwPanel3"
        ConvertXdwPanel3.Padding = New Padding(0, 0, 5, 0)
        ConvertXdwPanel3.Size = New Size(450, 33)
        ConvertXdwPanel3.TabIndex = 1
        '
        'cboConvertXdwTargetFile
        '
        cboConvertXdwTargetFile.Dock = DockStyle.Left
        cboConvertXdwTargetFile.DropDownStyle = ComboBoxStyle.DropDownList
        cboConvertXdwTargetFile.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        cboConvertXdwTargetFile.FormattingEnabled = True
        cboConvertXdwTargetFile.Location = New Point(0, 0)
        cboConvertXdwTargetFile.Name = "cboConvertXdwTargetFile"
        cboConvertXdwTargetFile.Size = New Size(163, 28)
        cboConvertXdwTargetFile.TabIndex = 10
        '
        'ConvertXdwPanel4
        '
        ConvertXdwPanel4.Controls.Add(ConvertXdwLabel1)
        ConvertXdwPanel4.Dock = DockStyle.Left
        ConvertXdwPanel4.Location = New Point(10, 10)
        ConvertXdwPanel4.Name = "ConvertXdwPanel4"
        ConvertXdwPanel4.Size = New Size(117, 59)
        ConvertXdwPanel4.TabIndex = 0
        '
        'ConvertXdwLabel1
        '
        ConvertXdwLabel1.AutoSize = True
        ' Docked Top in the 117-pixel caption column, the label stays level with the combo row at
        ' the top of ConvertXdwPanel1.
        ConvertXdwLabel1.Dock = DockStyle.Top
        ConvertXdwLabel1.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel1.Location = New Point(0, 0)
        ConvertXdwLabel1.Name = "ConvertXdwLabel1"
        ConvertXdwLabel1.Padding = New Padding(0, 4, 0, 0)
        ConvertXdwLabel1.Size = New Size(87, 24)
        ConvertXdwLabel1.TabIndex = 9
        ConvertXdwLabel1.Text = "対象ファイル"
        '
        'ConvertXdwLabel34
        '
        ConvertXdwLabel34.BackColor = Color.Gray
        ConvertXdwLabel34.Dock = DockStyle.Top
        ConvertXdwLabel34.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel34.Location = New Point(0, 0)
        ConvertXdwLabel34.Name = "ConvertXdwLabel34"
        ConvertXdwLabel34.Padding = New Padding(5, 0, 0, 0)
        ConvertXdwLabel34.Size = New Size(587, 18)
        ConvertXdwLabel34.TabIndex = 3
        ConvertXdwLabel34.Text = "DocuWork文書変換"
        ConvertXdwLabel34.TextAlign = ContentAlignment.MiddleLeft
        '
        'ConvertXdwGroupBox1
        '
        ConvertXdwGroupBox1.Controls.Add(ConvertXdwGroupBox2)
        ConvertXdwGroupBox1.Controls.Add(ConvertXdwPanel5)
        ConvertXdwGroupBox1.Dock = DockStyle.Top
        ConvertXdwGroupBox1.Location = New Point(3, 144)
        ConvertXdwGroupBox1.Name = "ConvertXdwGroupBox1"
        ConvertXdwGroupBox1.Padding = New Padding(5, 0, 5, 3)
        ConvertXdwGroupBox1.Size = New Size(573, 103)
        ConvertXdwGroupBox1.TabIndex = 9
        ConvertXdwGroupBox1.TabStop = False
        '
        'ConvertXdwPanel5
        '
        ConvertXdwPanel5.Controls.Add(ConvertXdwLabel40)
        ConvertXdwPanel5.Controls.Add(ConvertXdwLabel41)
        ConvertXdwPanel5.Controls.Add(txtConvertXdwBeforePdfToImageDpi)
        ConvertXdwPanel5.Controls.Add(chkConvertXdwBeforePdfToImage)
        ConvertXdwPanel5.Dock = DockStyle.Top
        ConvertXdwPanel5.Location = New Point(3, 20)
        ConvertXdwPanel5.Name = "ConvertXdwPanel5"
        ConvertXdwPanel5.Padding = New Padding(5, 0, 10, 5)
        ConvertXdwPanel5.Size = New Size(567, 28)
        ConvertXdwPanel5.TabIndex = 6
        '
        'chkConvertXdwBeforePdfToImage
        '
        chkConvertXdwBeforePdfToImage.AutoSize = True
        chkConvertXdwBeforePdfToImage.Font = New Font("メイリオ", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ' The control starts at (−4, −3), but its padding of 7 left and 3 top places the check box
        ' glyph at about x 3 and y 0 within the panel.
        chkConvertXdwBeforePdfToImage.Location = New Point(-4, -3)
        chkConvertXdwBeforePdfToImage.Name = "chkConvertXdwBeforePdfToImage"
        chkConvertXdwBeforePdfToImage.Padding = New Padding(7, 3, 0, 5)
        chkConvertXdwBeforePdfToImage.Size = New Size(270, 30)
        chkConvertXdwBeforePdfToImage.TabIndex = 8
        chkConvertXdwBeforePdfToImage.Text = "PDFをイメージ変換してからDW変換を行う"
        chkConvertXdwBeforePdfToImage.UseVisualStyleBackColor = True
        '
        'txtConvertXdwBeforePdfToImageDpi
        '
        txtConvertXdwBeforePdfToImageDpi.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ' A 48-pixel box with right-aligned text, ending at 397 + 48 = 445. The unit label starts
        ' 3 pixels later at 448. The box takes whatever text the user types, since nothing here
        ' restricts it.
        txtConvertXdwBeforePdfToImageDpi.Location = New Point(397, -3)
        txtConvertXdwBeforePdfToImageDpi.Name = "txtConvertXdwBeforePdfToImageDpi"
        txtConvertXdwBeforePdfToImageDpi.Size = New Size(48, 27)
        txtConvertXdwBeforePdfToImageDpi.TabIndex = 9
        txtConvertXdwBeforePdfToImageDpi.TextAlign = HorizontalAlignment.Right
        '
        'ConvertXdwLabel41
        '
        ConvertXdwLabel41.AutoSize = True
        ConvertXdwLabel41.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel41.Location = New Point(448, -1)
        ConvertXdwLabel41.Name = "ConvertXdwLabel41"
        ConvertXdwLabel41.Size = New Size(28, 20)
        ConvertXdwLabel41.TabIndex = 10
        ConvertXdwLabel41.Text = "dpi"
        '
        'ConvertXdwLabel40
        '
        ConvertXdwLabel40.AutoSize = True
        ConvertXdwLabel40.Font = New Font("メイリオ", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        ConvertXdwLabel40.Location = New Point(296, -1)
        ConvertXdwLabel40.Name = "ConvertXdwLabel40"
        ConvertXdwLabel40.Size = New Size(100, 20)
        ConvertXdwLabel40.TabIndex = 11
        ConvertXdwLabel40.Text = "イメージ解像度"
        '
        'ConvertXdwGroupBox2
        '
        ConvertXdwGroupBox2.Controls.Add(chkConvertXdwBeforePdfToImageAntiAliasingPath)
        ConvertXdwGroupBox2.Controls.Add(chkConvertXdwBeforePdfToImageAntiAliasingImage)
        ConvertXdwGroupBox2.Controls.Add(chkConvertXdwBeforePdfToImageAntiAliasingText)
        ConvertXdwGroupBox2.Dock = DockStyle.Top
        ConvertXdwGroupBox2.Location = New Point(3, 52)
        ConvertXdwGroupBox2.Name = "ConvertXdwGroupBox2"
        ConvertXdwGroupBox2.Padding = New Padding(3, 8, 3, 3)
        ConvertXdwGroupBox2.Size = New Size(567, 50)
        ConvertXdwGroupBox2.TabIndex = 9
        ConvertXdwGroupBox2.TabStop = False
        ConvertXdwGroupBox2.Text = "アンチエイリアス"
        '
        'chkConvertXdwBeforePdfToImageAntiAliasingPath
        '
        chkConvertXdwBeforePdfToImageAntiAliasingPath.AutoSize = True
        chkConvertXdwBeforePdfToImageAntiAliasingPath.Location = New Point(224, 20)
        chkConvertXdwBeforePdfToImageAntiAliasingPath.Name = "chkConvertXdwBeforePdfToImageAntiAliasingPath"
        chkConvertXdwBeforePdfToImageAntiAliasingPath.Size = New Size(54, 24)
        chkConvertXdwBeforePdfToImageAntiAliasingPath.TabIndex = 2
        chkConvertXdwBeforePdfToImageAntiAliasingPath.Text = "パス"
        chkConvertXdwBeforePdfToImageAntiAliasingPath.UseVisualStyleBackColor = True
        '
        'chkConvertXdwBeforePdfToImageAntiAliasingImage
        '
        chkConvertXdwBeforePdfToImageAntiAliasingImage.AutoSize = True
        chkConvertXdwBeforePdfToImageAntiAliasingImage.Location = New Point(120, 20)
        chkConvertXdwBeforePdfToImageAntiAliasingImage.Name = "chkConvertXdwBeforePdfToImageAntiAliasingImage"
        chkConvertXdwBeforePdfToImageAntiAliasingImage.Size = New Size(80, 24)
        chkConvertXdwBeforePdfToImageAntiAliasingImage.TabIndex = 1
        chkConvertXdwBeforePdfToImageAntiAliasingImage.Text = "イメージ"
        chkConvertXdwBeforePdfToImageAntiAliasingImage.UseVisualStyleBackColor = True
        '
        'chkConvertXdwBeforePdfToImageAntiAliasingText
        '
        chkConvertXdwBeforePdfToImageAntiAliasingText.AutoSize = True
        chkConvertXdwBeforePdfToImageAntiAliasingText.Location = New Point(20, 20)
        chkConvertXdwBeforePdfToImageAntiAliasingText.Name = "chkConvertXdwBeforePdfToImageAntiAliasingText"
        chkConvertXdwBeforePdfToImageAntiAliasingText.Size = New Size(80, 24)
        chkConvertXdwBeforePdfToImageAntiAliasingText.TabIndex = 0
        chkConvertXdwBeforePdfToImageAntiAliasingText.Text = "テキスト"
        chkConvertXdwBeforePdfToImageAntiAliasingText.UseVisualStyleBackColor = True
        '
        'SplitContainer1.Panel2
        '
        SplitContainer1.Panel2.Controls.Add(PanelConvertXdw)
        ' ResumeLayout(False) ends each suspension without laying out at once. Where PerformLayout
        ' follows, that container is laid out immediately, so its AutoSize children and docked
        ' neighbours get their sizes.
        PanelConvertXdw.ResumeLayout(False)
        PanelConvertXdw.PerformLayout()
        TabConvertXdw.ResumeLayout(False)
        TabConvertXdwFileName.ResumeLayout(False)
        TabConvertXdwFileName.PerformLayout()
        ConvertXdwGroupBox2.ResumeLayout(False)
        ConvertXdwGroupBox2.PerformLayout()
        ConvertXdwGroupBox1.ResumeLayout(False)
        ConvertXdwGroupBox1.PerformLayout()
        ConvertXdwPanel12.ResumeLayout(False)
        ConvertXdwGroupBox3.ResumeLayout(False)
        ConvertXdwGroupBox3.PerformLayout()
        TabConvertXdwOption.ResumeLayout(False)
        TabConvertXdwOption.PerformLayout()
        ConvertXdwGroupBox6.ResumeLayout(False)
        ConvertXdwGroupBox9.ResumeLayout(False)
        ConvertXdwGroupBox9.PerformLayout()
        ConvertXdwPanel30.ResumeLayout(False)
        ConvertXdwPanel30.PerformLayout()
        ConvertXdwPanel29.ResumeLayout(False)
        ConvertXdwPanel27.ResumeLayout(False)
        ConvertXdwPanel28.ResumeLayout(False)
        ConvertXdwPanel28.PerformLayout()
        ConvertXdwPanel78.ResumeLayout(False)
        ConvertXdwPanel1.ResumeLayout(False)
        ConvertXdwPanel2.ResumeLayout(False)
        ConvertXdwPanel2.PerformLayout()
        ConvertXdwPanel3.ResumeLayout(False)
        ConvertXdwPanel4.ResumeLayout(False)
        ConvertXdwPanel4.PerformLayout()
        ConvertXdwPanel5.ResumeLayout(False)
        ConvertXdwPanel5.PerformLayout()
        ' The form is resumed last, matching the SuspendLayout before any controls were added.
        ' Passing False forces no layout pass here.
        ResumeLayout(False)
    End Sub

End Class
