' Builds the settings panel for the image XDW conversion step and attaches it to
' SplitContainer1.Panel2 of FormConfig. CreatePanelImagingXdw creates the child controls, suspends
' layout on every container, and sets each control's docking, padding, position and text while
' nesting them. It then resumes layout on each container and resumes the form last. From top to
' bottom the panel holds a gray header, a file-path row, two group boxes (application XDW targets
' and image XDW targets) that each have a color drop-down, a DPI-type drop-down and a DPI text
' box, and a multi-line note. The field declarations after the method are for loop-related
' controls and are not touched by this method.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Before this is called, PanelImagingXdw and SplitContainer1 must already refer to live
    ''' controls, because the method configures them and adds to them but never creates them. A
    ''' second call would create a fresh set of child controls and add them next to the earlier ones
    ''' inside PanelImagingXdw.
    ''' </summary>
    Private Sub CreatePanelImagingXdw()
        ' The order in which these fields are created does not affect layout. The order of the
        ' Controls.Add calls further down is what decides docking order.
        Me.ImagingXdwPanel3 = New System.Windows.Forms.Panel()
        Me.ImagingXdwLabel9 = New System.Windows.Forms.Label()
        Me.ImagingXdwPanel2 = New System.Windows.Forms.Panel()
        Me.ImagingXdwGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ImagingXdwPanel5 = New System.Windows.Forms.Panel()
        Me.ImagingXdwPanel8 = New System.Windows.Forms.Panel()
        Me.ImagingXdwPanel13 = New System.Windows.Forms.Panel()
        Me.cboImagingXdwDpiTypeForImageXdw = New System.Windows.Forms.ComboBox()
        Me.ImagingXdwLabel13 = New System.Windows.Forms.Label()
        Me.txtImagingXdwDpiForImageXdw = New System.Windows.Forms.TextBox()
        Me.ImagingXdwLabel8 = New System.Windows.Forms.Label()
        Me.ImagingXdwPanel9 = New System.Windows.Forms.Panel()
        Me.ImagingXdwPanel7 = New System.Windows.Forms.Panel()
        Me.cboImagingXdwColorForImageXdw = New System.Windows.Forms.ComboBox()
        Me.ImagingXdwLabel7 = New System.Windows.Forms.Label()
        Me.ImagingXdwLabel6 = New System.Windows.Forms.Label()
        Me.ImagingXdwGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ImagingXdwPanel4 = New System.Windows.Forms.Panel()
        Me.ImagingXdwPanel11 = New System.Windows.Forms.Panel()
        Me.ImagingXdwLabel12 = New System.Windows.Forms.Label()
        Me.ImagingXdwPanel12 = New System.Windows.Forms.Panel()
        Me.cboImagingXdwDpiTypeForAppXdw = New System.Windows.Forms.ComboBox()
        Me.txtImagingXdwDpiForAppXdw = New System.Windows.Forms.TextBox()
        Me.ImagingXdwLabel5 = New System.Windows.Forms.Label()
        Me.ImagingXdwPanel10 = New System.Windows.Forms.Panel()
        Me.ImagingXdwPanel6 = New System.Windows.Forms.Panel()
        Me.cboImagingXdwColorForAppXdw = New System.Windows.Forms.ComboBox()
        Me.ImagingXdwLabel4 = New System.Windows.Forms.Label()
        Me.ImagingXdwLabel3 = New System.Windows.Forms.Label()
        Me.ImagingXdwPanel1 = New System.Windows.Forms.Panel()
        Me.txtImagingXdwInputFile = New System.Windows.Forms.TextBox()
        Me.ImagingXdwLabel2 = New System.Windows.Forms.Label()
        Me.ImagingXdwLabel1 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container before any Dock or Size is changed, so WinForms
        ' does not recalculate layout after each property set. Each SuspendLayout here has exactly
        ' one matching ResumeLayout at the end of the method.
        Me.PanelImagingXdw.SuspendLayout()
        Me.ImagingXdwPanel3.SuspendLayout()
        Me.ImagingXdwPanel2.SuspendLayout()
        Me.ImagingXdwGroupBox2.SuspendLayout()
        Me.ImagingXdwPanel5.SuspendLayout()
        Me.ImagingXdwPanel8.SuspendLayout()
        Me.ImagingXdwPanel13.SuspendLayout()
        Me.ImagingXdwPanel9.SuspendLayout()
        Me.ImagingXdwPanel7.SuspendLayout()
        Me.ImagingXdwGroupBox1.SuspendLayout()
        Me.ImagingXdwPanel4.SuspendLayout()
        Me.ImagingXdwPanel11.SuspendLayout()
        Me.ImagingXdwPanel12.SuspendLayout()
        Me.ImagingXdwPanel10.SuspendLayout()
        Me.ImagingXdwPanel6.SuspendLayout()
        Me.ImagingXdwPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelImagingXdw
        '
        Me.PanelImagingXdw.Controls.Add(Me.ImagingXdwPanel3)
        Me.PanelImagingXdw.Controls.Add(Me.ImagingXdwPanel2)
        Me.PanelImagingXdw.Controls.Add(Me.ImagingXdwPanel1)
        Me.PanelImagingXdw.Controls.Add(Me.ImagingXdwLabel1)
        ' The absolute Location and Size fix the panel inside Panel2. Its 475-pixel width becomes
        ' the width of every Top-docked child below.
        Me.PanelImagingXdw.Location = New System.Drawing.Point(24, 21)
        Me.PanelImagingXdw.Name = "PanelImagingXdw"
        Me.PanelImagingXdw.Size = New System.Drawing.Size(475, 347)
        Me.PanelImagingXdw.TabIndex = 34
        '
        'ImagingXdwPanel3
        '
        Me.ImagingXdwPanel3.Controls.Add(Me.ImagingXdwLabel9)
        ' Panel3 holds only the note label. Its 97-pixel height fits the 80-pixel label placed at
        ' y 13 (13+80=93).
        Me.ImagingXdwPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwPanel3.Location = New System.Drawing.Point(0, 241)
        Me.ImagingXdwPanel3.Name = "ImagingXdwPanel3"
        Me.ImagingXdwPanel3.Size = New System.Drawing.Size(475, 97)
        Me.ImagingXdwPanel3.TabIndex = 25
        '
        'ImagingXdwLabel9
        '
        Me.ImagingXdwLabel9.AutoSize = True
        ' Every text control in the panel uses this same Japanese font at 9.75 points. The final
        ' argument is the GDI character-set byte that the Font constructor passes through.
        Me.ImagingXdwLabel9.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel9.Location = New System.Drawing.Point(9, 13)
        Me.ImagingXdwLabel9.Name = "ImagingXdwLabel9"
        Me.ImagingXdwLabel9.Size = New System.Drawing.Size(379, 80)
        Me.ImagingXdwLabel9.TabIndex = 12
        ' ChrW(13) & ChrW(10) insert CR LF breaks, which split the note into four lines. The note
        ' says the image conversion and XDW conversion run at execution time, producing an image
        ' XDW that includes annotations. It also says the feature cannot be used while an XDW
        ' document is open and should be placed after closing it. The text ends with one more CR
        ' LF.
        Me.ImagingXdwLabel9.Text = "実行時に画像変換→XDW変換を行い、アノテーションを含めた" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "イメージXDWに変換します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "XDW文書のオープン中は使用できませんので、クローズの後に" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "配置してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ImagingXdwPanel2
        '
        Me.ImagingXdwPanel2.Controls.Add(Me.ImagingXdwGroupBox2)
        Me.ImagingXdwPanel2.Controls.Add(Me.ImagingXdwGroupBox1)
        Me.ImagingXdwPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwPanel2.Location = New System.Drawing.Point(0, 60)
        Me.ImagingXdwPanel2.Name = "ImagingXdwPanel2"
        ' A left padding of 5 and a right padding of 10 make each docked group box 475-5-10=460
        ' wide.
        Me.ImagingXdwPanel2.Padding = New System.Windows.Forms.Padding(5, 0, 10, 0)
        Me.ImagingXdwPanel2.Size = New System.Drawing.Size(475, 181)
        Me.ImagingXdwPanel2.TabIndex = 26
        '
        'ImagingXdwGroupBox2
        '
        Me.ImagingXdwGroupBox2.Controls.Add(Me.ImagingXdwPanel5)
        Me.ImagingXdwGroupBox2.Controls.Add(Me.ImagingXdwLabel6)
        Me.ImagingXdwGroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwGroupBox2.Location = New System.Drawing.Point(5, 85)
        Me.ImagingXdwGroupBox2.Name = "ImagingXdwGroupBox2"
        ' Each group box is 85 high, and its row ends at 35+38=73, which leaves 12 pixels below.
        ' The two boxes together use 170 of Panel2's 181 pixels.
        Me.ImagingXdwGroupBox2.Size = New System.Drawing.Size(460, 85)
        Me.ImagingXdwGroupBox2.TabIndex = 22
        ' With TabStop off, the group box itself is skipped in Tab navigation, and focus goes
        ' straight to its child controls.
        Me.ImagingXdwGroupBox2.TabStop = False
        '
        'ImagingXdwPanel5
        '
        Me.ImagingXdwPanel5.Controls.Add(Me.ImagingXdwPanel8)
        Me.ImagingXdwPanel5.Controls.Add(Me.ImagingXdwPanel9)
        Me.ImagingXdwPanel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwPanel5.Location = New System.Drawing.Point(3, 35)
        Me.ImagingXdwPanel5.Name = "ImagingXdwPanel5"
        Me.ImagingXdwPanel5.Size = New System.Drawing.Size(454, 38)
        Me.ImagingXdwPanel5.TabIndex = 18
        '
        'ImagingXdwPanel8
        '
        Me.ImagingXdwPanel8.Controls.Add(Me.ImagingXdwPanel13)
        Me.ImagingXdwPanel8.Controls.Add(Me.ImagingXdwLabel13)
        Me.ImagingXdwPanel8.Controls.Add(Me.txtImagingXdwDpiForImageXdw)
        Me.ImagingXdwPanel8.Controls.Add(Me.ImagingXdwLabel8)
        ' The row is 38 high, and the padding of 5 at top and bottom leaves a 28-pixel band for
        ' children. That matches the combo box height.
        Me.ImagingXdwPanel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwPanel8.Location = New System.Drawing.Point(171, 0)
        Me.ImagingXdwPanel8.Name = "ImagingXdwPanel8"
        Me.ImagingXdwPanel8.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.ImagingXdwPanel8.Size = New System.Drawing.Size(272, 38)
        Me.ImagingXdwPanel8.TabIndex = 3
        '
        'ImagingXdwPanel13
        '
        Me.ImagingXdwPanel13.Controls.Add(Me.cboImagingXdwDpiTypeForImageXdw)
        ' Panel13 is not docked, so Location (54,0) places it just right of Label8, which covers x
        ' 10 to 48 inside Panel8's 10-pixel left padding. Its padding (0,5,10,0) puts the filled
        ' combo at (0,5) and makes it 116-10=106 wide.
        Me.ImagingXdwPanel13.Location = New System.Drawing.Point(54, 0)
        Me.ImagingXdwPanel13.Name = "ImagingXdwPanel13"
        Me.ImagingXdwPanel13.Padding = New System.Windows.Forms.Padding(0, 5, 10, 0)
        Me.ImagingXdwPanel13.Size = New System.Drawing.Size(116, 35)
        Me.ImagingXdwPanel13.TabIndex = 12
        '
        'cboImagingXdwDpiTypeForImageXdw
        '
        Me.cboImagingXdwDpiTypeForImageXdw.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList restricts the value to one of the combo's Items. The user cannot type a
        ' value.
        Me.cboImagingXdwDpiTypeForImageXdw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImagingXdwDpiTypeForImageXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboImagingXdwDpiTypeForImageXdw.FormattingEnabled = True
        Me.cboImagingXdwDpiTypeForImageXdw.Location = New System.Drawing.Point(0, 5)
        Me.cboImagingXdwDpiTypeForImageXdw.Name = "cboImagingXdwDpiTypeForImageXdw"
        Me.cboImagingXdwDpiTypeForImageXdw.Size = New System.Drawing.Size(106, 28)
        Me.cboImagingXdwDpiTypeForImageXdw.TabIndex = 13
        '
        'ImagingXdwLabel13
        '
        Me.ImagingXdwLabel13.AutoSize = True
        ' The label is docked Right inside Panel8, so its x is 272-33=239. It stays on the right
        ' edge even if Panel8 widens.
        Me.ImagingXdwLabel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.ImagingXdwLabel13.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel13.Location = New System.Drawing.Point(239, 5)
        Me.ImagingXdwLabel13.Name = "ImagingXdwLabel13"
        Me.ImagingXdwLabel13.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.ImagingXdwLabel13.Size = New System.Drawing.Size(33, 25)
        Me.ImagingXdwLabel13.TabIndex = 15
        Me.ImagingXdwLabel13.Text = "dpi"
        '
        'txtImagingXdwDpiForImageXdw
        '
        Me.txtImagingXdwDpiForImageXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The DPI box is placed absolutely from x 176 to 229. That puts it between the DPI-type
        ' combo, which ends at 170, and the right-docked unit label at 239. A TextBox accepts any
        ' text, and nothing here restricts it to digits.
        Me.txtImagingXdwDpiForImageXdw.Location = New System.Drawing.Point(176, 6)
        Me.txtImagingXdwDpiForImageXdw.Name = "txtImagingXdwDpiForImageXdw"
        Me.txtImagingXdwDpiForImageXdw.Size = New System.Drawing.Size(53, 27)
        Me.txtImagingXdwDpiForImageXdw.TabIndex = 13
        '
        'ImagingXdwLabel8
        '
        Me.ImagingXdwLabel8.AutoSize = True
        ' Label8 is added last in Panel8, so it is the first Left-docked control and sits at
        ' Panel8's padding origin (10,5).
        Me.ImagingXdwLabel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwLabel8.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel8.Location = New System.Drawing.Point(10, 5)
        Me.ImagingXdwLabel8.Name = "ImagingXdwLabel8"
        Me.ImagingXdwLabel8.Padding = New System.Windows.Forms.Padding(0, 5, 10, 0)
        Me.ImagingXdwLabel8.Size = New System.Drawing.Size(38, 25)
        Me.ImagingXdwLabel8.TabIndex = 11
        Me.ImagingXdwLabel8.Text = "dpi"
        '
        'ImagingXdwPanel9
        '
        Me.ImagingXdwPanel9.Controls.Add(Me.ImagingXdwPanel7)
        Me.ImagingXdwPanel9.Controls.Add(Me.ImagingXdwLabel7)
        Me.ImagingXdwPanel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwPanel9.Location = New System.Drawing.Point(0, 0)
        Me.ImagingXdwPanel9.Name = "ImagingXdwPanel9"
        Me.ImagingXdwPanel9.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.ImagingXdwPanel9.Size = New System.Drawing.Size(171, 38)
        Me.ImagingXdwPanel9.TabIndex = 2
        '
        'ImagingXdwPanel7
        '
        Me.ImagingXdwPanel7.Controls.Add(Me.cboImagingXdwColorForImageXdw)
        Me.ImagingXdwPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImagingXdwPanel7.Location = New System.Drawing.Point(59, 5)
        Me.ImagingXdwPanel7.Name = "ImagingXdwPanel7"
        ' The left padding of 10 moves the filled color combo to x 10 and narrows it to
        ' 112-10=102.
        Me.ImagingXdwPanel7.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ImagingXdwPanel7.Size = New System.Drawing.Size(112, 28)
        Me.ImagingXdwPanel7.TabIndex = 13
        '
        'cboImagingXdwColorForImageXdw
        '
        Me.cboImagingXdwColorForImageXdw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboImagingXdwColorForImageXdw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImagingXdwColorForImageXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboImagingXdwColorForImageXdw.FormattingEnabled = True
        Me.cboImagingXdwColorForImageXdw.Location = New System.Drawing.Point(10, 0)
        Me.cboImagingXdwColorForImageXdw.Name = "cboImagingXdwColorForImageXdw"
        Me.cboImagingXdwColorForImageXdw.Size = New System.Drawing.Size(102, 28)
        Me.cboImagingXdwColorForImageXdw.TabIndex = 12
        '
        'ImagingXdwLabel7
        '
        Me.ImagingXdwLabel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwLabel7.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel7.Location = New System.Drawing.Point(0, 5)
        Me.ImagingXdwLabel7.Name = "ImagingXdwLabel7"
        Me.ImagingXdwLabel7.Padding = New System.Windows.Forms.Padding(0, 5, 11, 0)
        Me.ImagingXdwLabel7.Size = New System.Drawing.Size(59, 28)
        Me.ImagingXdwLabel7.TabIndex = 11
        Me.ImagingXdwLabel7.Text = "カラー"
        '
        'ImagingXdwLabel6
        '
        Me.ImagingXdwLabel6.AutoSize = True
        Me.ImagingXdwLabel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwLabel6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel6.Location = New System.Drawing.Point(3, 15)
        Me.ImagingXdwLabel6.Name = "ImagingXdwLabel6"
        Me.ImagingXdwLabel6.Size = New System.Drawing.Size(171, 20)
        Me.ImagingXdwLabel6.TabIndex = 19
        Me.ImagingXdwLabel6.Text = "対象がイメージXDWの場合"
        '
        'ImagingXdwGroupBox1
        '
        Me.ImagingXdwGroupBox1.Controls.Add(Me.ImagingXdwPanel4)
        Me.ImagingXdwGroupBox1.Controls.Add(Me.ImagingXdwLabel3)
        Me.ImagingXdwGroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwGroupBox1.Location = New System.Drawing.Point(5, 0)
        Me.ImagingXdwGroupBox1.Name = "ImagingXdwGroupBox1"
        Me.ImagingXdwGroupBox1.Size = New System.Drawing.Size(460, 85)
        Me.ImagingXdwGroupBox1.TabIndex = 21
        Me.ImagingXdwGroupBox1.TabStop = False
        '
        'ImagingXdwPanel4
        '
        Me.ImagingXdwPanel4.Controls.Add(Me.ImagingXdwPanel11)
        Me.ImagingXdwPanel4.Controls.Add(Me.ImagingXdwPanel10)
        Me.ImagingXdwPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwPanel4.Location = New System.Drawing.Point(3, 35)
        Me.ImagingXdwPanel4.Name = "ImagingXdwPanel4"
        Me.ImagingXdwPanel4.Size = New System.Drawing.Size(454, 38)
        Me.ImagingXdwPanel4.TabIndex = 18
        '
        'ImagingXdwPanel11
        '
        Me.ImagingXdwPanel11.Controls.Add(Me.ImagingXdwLabel12)
        ' Only the two docked labels depend on Add order here, because Panel12 and the text box
        ' are positioned absolutely. Label12 docks against the right edge and Label5 against the
        ' left padding.
        Me.ImagingXdwPanel11.Controls.Add(Me.ImagingXdwPanel12)
        Me.ImagingXdwPanel11.Controls.Add(Me.txtImagingXdwDpiForAppXdw)
        Me.ImagingXdwPanel11.Controls.Add(Me.ImagingXdwLabel5)
        Me.ImagingXdwPanel11.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwPanel11.Location = New System.Drawing.Point(171, 0)
        Me.ImagingXdwPanel11.Name = "ImagingXdwPanel11"
        Me.ImagingXdwPanel11.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.ImagingXdwPanel11.Size = New System.Drawing.Size(272, 38)
        Me.ImagingXdwPanel11.TabIndex = 3
        '
        'ImagingXdwLabel12
        '
        Me.ImagingXdwLabel12.AutoSize = True
        Me.ImagingXdwLabel12.Dock = System.Windows.Forms.DockStyle.Right
        Me.ImagingXdwLabel12.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel12.Location = New System.Drawing.Point(239, 5)
        Me.ImagingXdwLabel12.Name = "ImagingXdwLabel12"
        Me.ImagingXdwLabel12.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.ImagingXdwLabel12.Size = New System.Drawing.Size(33, 25)
        Me.ImagingXdwLabel12.TabIndex = 14
        Me.ImagingXdwLabel12.Text = "dpi"
        '
        'ImagingXdwPanel12
        '
        Me.ImagingXdwPanel12.Controls.Add(Me.cboImagingXdwDpiTypeForAppXdw)
        Me.ImagingXdwPanel12.Location = New System.Drawing.Point(54, 0)
        Me.ImagingXdwPanel12.Name = "ImagingXdwPanel12"
        Me.ImagingXdwPanel12.Padding = New System.Windows.Forms.Padding(0, 5, 10, 0)
        Me.ImagingXdwPanel12.Size = New System.Drawing.Size(116, 37)
        Me.ImagingXdwPanel12.TabIndex = 12
        '
        'cboImagingXdwDpiTypeForAppXdw
        '
        Me.cboImagingXdwDpiTypeForAppXdw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboImagingXdwDpiTypeForAppXdw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImagingXdwDpiTypeForAppXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboImagingXdwDpiTypeForAppXdw.FormattingEnabled = True
        Me.cboImagingXdwDpiTypeForAppXdw.Location = New System.Drawing.Point(0, 5)
        Me.cboImagingXdwDpiTypeForAppXdw.Name = "cboImagingXdwDpiTypeForAppXdw"
        Me.cboImagingXdwDpiTypeForAppXdw.Size = New System.Drawing.Size(106, 28)
        Me.cboImagingXdwDpiTypeForAppXdw.TabIndex = 13
        '
        'txtImagingXdwDpiForAppXdw
        '
        Me.txtImagingXdwDpiForAppXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtImagingXdwDpiForAppXdw.Location = New System.Drawing.Point(176, 6)
        Me.txtImagingXdwDpiForAppXdw.Name = "txtImagingXdwDpiForAppXdw"
        Me.txtImagingXdwDpiForAppXdw.Size = New System.Drawing.Size(53, 27)
        Me.txtImagingXdwDpiForAppXdw.TabIndex = 13
        '
        'ImagingXdwLabel5
        '
        Me.ImagingXdwLabel5.AutoSize = True
        Me.ImagingXdwLabel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwLabel5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel5.Location = New System.Drawing.Point(10, 5)
        Me.ImagingXdwLabel5.Name = "ImagingXdwLabel5"
        Me.ImagingXdwLabel5.Padding = New System.Windows.Forms.Padding(0, 5, 10, 0)
        Me.ImagingXdwLabel5.Size = New System.Drawing.Size(38, 25)
        Me.ImagingXdwLabel5.TabIndex = 11
        Me.ImagingXdwLabel5.Text = "dpi"
        '
        'ImagingXdwPanel10
        '
        Me.ImagingXdwPanel10.Controls.Add(Me.ImagingXdwPanel6)
        Me.ImagingXdwPanel10.Controls.Add(Me.ImagingXdwLabel4)
        Me.ImagingXdwPanel10.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwPanel10.Location = New System.Drawing.Point(0, 0)
        Me.ImagingXdwPanel10.Name = "ImagingXdwPanel10"
        Me.ImagingXdwPanel10.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.ImagingXdwPanel10.Size = New System.Drawing.Size(171, 38)
        Me.ImagingXdwPanel10.TabIndex = 2
        '
        'ImagingXdwPanel6
        '
        Me.ImagingXdwPanel6.Controls.Add(Me.cboImagingXdwColorForAppXdw)
        Me.ImagingXdwPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImagingXdwPanel6.Location = New System.Drawing.Point(59, 5)
        Me.ImagingXdwPanel6.Name = "ImagingXdwPanel6"
        Me.ImagingXdwPanel6.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.ImagingXdwPanel6.Size = New System.Drawing.Size(112, 28)
        Me.ImagingXdwPanel6.TabIndex = 13
        '
        'cboImagingXdwColorForAppXdw
        '
        Me.cboImagingXdwColorForAppXdw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboImagingXdwColorForAppXdw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImagingXdwColorForAppXdw.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboImagingXdwColorForAppXdw.FormattingEnabled = True
        Me.cboImagingXdwColorForAppXdw.Location = New System.Drawing.Point(10, 0)
        Me.cboImagingXdwColorForAppXdw.Name = "cboImagingXdwColorForAppXdw"
        Me.cboImagingXdwColorForAppXdw.Size = New System.Drawing.Size(102, 28)
        Me.cboImagingXdwColorForAppXdw.TabIndex = 12
        '
        'ImagingXdwLabel4
        '
        Me.ImagingXdwLabel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwLabel4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel4.Location = New System.Drawing.Point(0, 5)
        Me.ImagingXdwLabel4.Name = "ImagingXdwLabel4"
        Me.ImagingXdwLabel4.Padding = New System.Windows.Forms.Padding(0, 5, 11, 0)
        Me.ImagingXdwLabel4.Size = New System.Drawing.Size(59, 28)
        Me.ImagingXdwLabel4.TabIndex = 11
        Me.ImagingXdwLabel4.Text = "カラー"
        '
        'ImagingXdwLabel3
        '
        Me.ImagingXdwLabel3.AutoSize = True
        Me.ImagingXdwLabel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel3.Location = New System.Drawing.Point(3, 15)
        Me.ImagingXdwLabel3.Name = "ImagingXdwLabel3"
        Me.ImagingXdwLabel3.Size = New System.Drawing.Size(223, 20)
        Me.ImagingXdwLabel3.TabIndex = 19
        Me.ImagingXdwLabel3.Text = "対象がアプリケーションXDWの場合"
        '
        'ImagingXdwPanel1
        '
        Me.ImagingXdwPanel1.AutoSize = True
        ' The text box is added before Label2, so Label2 docks Left first at (10,10) with width
        ' 71. The Top-docked text box then takes the rest of the row: x 81 and width
        ' 475-10-10-71=384.
        Me.ImagingXdwPanel1.Controls.Add(Me.txtImagingXdwInputFile)
        Me.ImagingXdwPanel1.Controls.Add(Me.ImagingXdwLabel2)
        Me.ImagingXdwPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwPanel1.Location = New System.Drawing.Point(0, 18)
        Me.ImagingXdwPanel1.Name = "ImagingXdwPanel1"
        Me.ImagingXdwPanel1.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.ImagingXdwPanel1.Size = New System.Drawing.Size(475, 42)
        Me.ImagingXdwPanel1.TabIndex = 24
        '
        'txtImagingXdwInputFile
        '
        Me.txtImagingXdwInputFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtImagingXdwInputFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtImagingXdwInputFile.Location = New System.Drawing.Point(81, 10)
        Me.txtImagingXdwInputFile.Name = "txtImagingXdwInputFile"
        Me.txtImagingXdwInputFile.Size = New System.Drawing.Size(384, 27)
        ' TabIndex 0 makes the path box the first Tab stop within Panel1.
        Me.txtImagingXdwInputFile.TabIndex = 0
        '
        'ImagingXdwLabel2
        '
        Me.ImagingXdwLabel2.AutoSize = True
        Me.ImagingXdwLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.ImagingXdwLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel2.Location = New System.Drawing.Point(10, 10)
        Me.ImagingXdwLabel2.Name = "ImagingXdwLabel2"
        Me.ImagingXdwLabel2.Padding = New System.Windows.Forms.Padding(0, 4, 10, 0)
        Me.ImagingXdwLabel2.Size = New System.Drawing.Size(71, 24)
        Me.ImagingXdwLabel2.TabIndex = 4
        Me.ImagingXdwLabel2.Text = "ファイル"
        '
        'ImagingXdwLabel1
        '
        Me.ImagingXdwLabel1.BackColor = System.Drawing.Color.Gray
        Me.ImagingXdwLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImagingXdwLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ImagingXdwLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ImagingXdwLabel1.Name = "ImagingXdwLabel1"
        Me.ImagingXdwLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ImagingXdwLabel1.Size = New System.Drawing.Size(475, 18)
        Me.ImagingXdwLabel1.TabIndex = 11
        Me.ImagingXdwLabel1.Text = "イメージXdw変換"
        Me.ImagingXdwLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelImagingXdw)
        ' ResumeLayout(False) re-enables layout without running it. PerformLayout is then called
        ' only on the containers that have AutoSize children (labels, or Panel1 itself), which
        ' forces their sizes to be recalculated.
        Me.PanelImagingXdw.ResumeLayout(False)
        Me.PanelImagingXdw.PerformLayout()
        Me.ImagingXdwPanel3.ResumeLayout(False)
        Me.ImagingXdwPanel3.PerformLayout()
        Me.ImagingXdwPanel2.ResumeLayout(False)
        Me.ImagingXdwGroupBox2.ResumeLayout(False)
        Me.ImagingXdwGroupBox2.PerformLayout()
        Me.ImagingXdwPanel5.ResumeLayout(False)
        Me.ImagingXdwPanel8.ResumeLayout(False)
        Me.ImagingXdwPanel8.PerformLayout()
        Me.ImagingXdwPanel13.ResumeLayout(False)
        Me.ImagingXdwPanel9.ResumeLayout(False)
        Me.ImagingXdwPanel7.ResumeLayout(False)
        Me.ImagingXdwGroupBox1.ResumeLayout(False)
        Me.ImagingXdwGroupBox1.PerformLayout()
        Me.ImagingXdwPanel4.ResumeLayout(False)
        Me.ImagingXdwPanel11.ResumeLayout(False)
        Me.ImagingXdwPanel11.PerformLayout()
        Me.ImagingXdwPanel12.ResumeLayout(False)
        Me.ImagingXdwPanel10.ResumeLayout(False)
        Me.ImagingXdwPanel6.ResumeLayout(False)
        Me.ImagingXdwPanel1.ResumeLayout(False)
        Me.ImagingXdwPanel1.PerformLayout()
        ' The form is resumed last, again without forcing a pass, so the final arrangement happens
        ' on the next layout of the form.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets FormConfig methods handle these controls' events through Handles clauses.
    ''' Friend makes the fields reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents PanelLoop As Panel
    Friend WithEvents LoopPanel3 As Panel
    Friend WithEvents txtLoopErrorProc As TextBox
    Friend WithEvents LoopLabel3 As Label
    ''' <summary>
    ''' Unlike the fields above, this checkbox is Private, so only FormConfig code can reach it. Its
    ''' events can still be handled through Handles.
    ''' </summary>
    Private WithEvents chkLoopErrCatch As CheckBox
End Class
