' Builds and fills the form's settings panel for opening a document: an input file, an open mode,
' an extract option, and a size and colour used when a new binder is created. CreatePanelOpenXdw
' creates the child controls, stacks them inside PanelOpenXdw and adds that panel to
' SplitContainer1.Panel2. PanelOpenXdw and SplitContainer1 must already be assigned, because the
' method uses them but does not create them. InitializeControlOnOpenXdwType then loads the combo
' box lists and default values. It writes to controls that CreatePanelOpenXdw creates, so it must
' run after that method. The two methods share state only through the form's WithEvents control
' fields.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; when CreatePanelOpenXdw assigns a
    ''' new instance to one of these fields, VB moves any such handlers to the new control.
    ''' </summary>
    Friend WithEvents PanelOpenXdw As Panel
    Friend WithEvents Panel132 As Panel
    Friend WithEvents cboOpenXdwOpenMode As ComboBox
    Friend WithEvents Label100 As Label
    Friend WithEvents Panel131 As Panel
    Friend WithEvents txtOpenXdwInputFile As TextBox
    Friend WithEvents Label97 As Label
    Friend WithEvents Label98 As Label
    Friend WithEvents OpenXdwPanel1 As Panel
    Friend WithEvents chkOpenXdwExtract As CheckBox
    Friend WithEvents OpenXdwPanel2 As Panel
    Friend WithEvents OpenXdwGroupBox1 As GroupBox
    Friend WithEvents OpenXdwPanel3 As Panel
    Friend WithEvents cboOpenXdwOpenBinderColor As ComboBox
    Friend WithEvents OpenXdwLabel2 As Label
    Friend WithEvents cboOpenXdwOpenBinderSize As ComboBox
    Friend WithEvents OpenXdwLabel1 As Label

    ''' <summary>
    ''' Resets every control on the panel to its default and does not read the current values, so
    ''' calling it again discards the user's edits and rebinds freshly built lists.
    ''' </summary>
    Private Sub InitializeControlOnOpenXdwType(ByVal vNode As TreeNode)
        ' The placeholder token is stored as literal text; nothing in this method expands it.
        txtOpenXdwInputFile.Text = "{%GET(FullPathFileName)}"

        ' Each entry pairs a stored key ("ReadOnly" or "ReadWrite") with the Japanese caption the
        ' user sees.
        Dim list As New ArrayList
        With list
            .Add(New KeyValuePair(Of String, String)("ReadOnly", "読み込み専用"))
            .Add(New KeyValuePair(Of String, String)("ReadWrite", "読み書き可能"))
        End With
        With cboOpenXdwOpenMode
            .DataSource = list
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' DisplayMember and ValueMember must be set before this line, because WinForms cannot
            ' set SelectedValue while ValueMember is empty; the match is made against Key, which
            ' selects the read-write entry.
            .SelectedValue = "ReadWrite"
        End With

        ' The extract option starts unchecked on every reset.
        chkOpenXdwExtract.Checked = False

        ' Keys 1 to 10 cover A3, A4, A5, B4 and B5, with portrait and landscape alternating (odd
        ' keys portrait, even keys landscape); key 0, for the largest page size, is added last.
        With New eDocArrangement2Lib.ComboBoxClass(cboOpenXdwOpenBinderSize)
            .AddItem(1, "A3縦")
            .AddItem(2, "A3横")
            .AddItem(3, "A4縦")
            .AddItem(4, "A4横")
            .AddItem(5, "A5縦")
            .AddItem(6, "A5横")
            .AddItem(7, "B4縦")
            .AddItem(8, "B4横")
            .AddItem(9, "B5縦")
            .AddItem(10, "B5横")
            .AddItem(0, "ページ最大サイズ")
            ' The value 0 is passed with the selectedValue mode, and 0 is the key of the
            ' largest-page-size entry, which is last in the list, so keys and list positions do
            ' not line up here.
            .BindData(0, eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        End With

        ' Sixteen colours use keys 0 to 15 in the order they are added, so here each key equals
        ' its list position.
        With New eDocArrangement2Lib.ComboBoxClass(cboOpenXdwOpenBinderColor)
            .AddItem(0, "紺")
            .AddItem(1, "緑")
            .AddItem(2, "青")
            .AddItem(3, "黄")
            .AddItem(4, "オレンジ")
            .AddItem(5, "赤")
            .AddItem(6, "赤紫")
            .AddItem(7, "ピンク")
            .AddItem(8, "紫")
            .AddItem(9, "茶")
            .AddItem(10, "オリーブ")
            .AddItem(11, "黄緑")
            .AddItem(12, "水")
            .AddItem(13, "クリーム")
            .AddItem(14, "灰")
            .AddItem(15, "白")
            ' Key 2 is blue, the third entry; because keys match positions in this list, it is the
            ' same entry by either key or index.
            .BindData(2, eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        End With
    End Sub

    ''' <summary>
    ''' Creates all child controls first, then suspends layout on every container, sets properties,
    ''' and resumes layout at the end, so docking is worked out in one pass rather than after each
    ''' property change.
    ''' </summary>
    Private Sub CreatePanelOpenXdw()
        Me.OpenXdwPanel2 = New System.Windows.Forms.Panel()
        Me.OpenXdwGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.OpenXdwPanel3 = New System.Windows.Forms.Panel()
        Me.cboOpenXdwOpenBinderColor = New System.Windows.Forms.ComboBox()
        Me.OpenXdwLabel2 = New System.Windows.Forms.Label()
        Me.cboOpenXdwOpenBinderSize = New System.Windows.Forms.ComboBox()
        Me.OpenXdwLabel1 = New System.Windows.Forms.Label()
        Me.OpenXdwPanel1 = New System.Windows.Forms.Panel()
        Me.chkOpenXdwExtract = New System.Windows.Forms.CheckBox()
        Me.Panel132 = New System.Windows.Forms.Panel()
        Me.cboOpenXdwOpenMode = New System.Windows.Forms.ComboBox()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Panel131 = New System.Windows.Forms.Panel()
        Me.txtOpenXdwInputFile = New System.Windows.Forms.TextBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        ' Every container that gets children is suspended here and resumed below; a container left
        ' out would re-layout on each Add and Dock change.
        Me.PanelOpenXdw.SuspendLayout()
        Me.OpenXdwPanel2.SuspendLayout()
        Me.OpenXdwGroupBox1.SuspendLayout()
        Me.OpenXdwPanel3.SuspendLayout()
        Me.OpenXdwPanel1.SuspendLayout()
        Me.Panel132.SuspendLayout()
        Me.Panel131.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelOpenXdw
        '
        Me.PanelOpenXdw.Controls.Add(Me.OpenXdwPanel2)
        ' Top-docked children stack in reverse of the order they are added. Label98, added last,
        ' sits at y 0; then come Panel131 at 18, Panel132 at 60 (18+42), OpenXdwPanel1 at 105
        ' (60+45) and OpenXdwPanel2 at 143 (105+38). Reordering these Add calls reorders the rows.
        Me.PanelOpenXdw.Controls.Add(Me.OpenXdwPanel1)
        Me.PanelOpenXdw.Controls.Add(Me.Panel132)
        Me.PanelOpenXdw.Controls.Add(Me.Panel131)
        Me.PanelOpenXdw.Controls.Add(Me.Label98)
        Me.PanelOpenXdw.Location = New System.Drawing.Point(158, 68)
        Me.PanelOpenXdw.Name = "PanelOpenXdw"
        Me.PanelOpenXdw.Size = New System.Drawing.Size(485, 314)
        Me.PanelOpenXdw.TabIndex = 25
        '
        'OpenXdwPanel2
        '
        Me.OpenXdwPanel2.Controls.Add(Me.OpenXdwGroupBox1)
        Me.OpenXdwPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.OpenXdwPanel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpenXdwPanel2.Location = New System.Drawing.Point(0, 143)
        Me.OpenXdwPanel2.Name = "OpenXdwPanel2"
        ' With 10 px padding on the left, right and bottom, the filled group box comes out at (10,
        ' 0) and 465 by 80, since 485-20=465 and 90-10=80.
        Me.OpenXdwPanel2.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.OpenXdwPanel2.Size = New System.Drawing.Size(485, 90)
        Me.OpenXdwPanel2.TabIndex = 8
        '
        'OpenXdwGroupBox1
        '
        Me.OpenXdwGroupBox1.Controls.Add(Me.OpenXdwPanel3)
        ' Fill makes the group box track the panel's size minus its padding rather than keep a
        ' fixed size.
        Me.OpenXdwGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpenXdwGroupBox1.Location = New System.Drawing.Point(10, 0)
        Me.OpenXdwGroupBox1.Name = "OpenXdwGroupBox1"
        Me.OpenXdwGroupBox1.Size = New System.Drawing.Size(465, 80)
        Me.OpenXdwGroupBox1.TabIndex = 0
        Me.OpenXdwGroupBox1.TabStop = False
        ' The caption reads "when creating a new binder", so the size and colour combos below are
        ' grouped under that case.
        Me.OpenXdwGroupBox1.Text = "バインダーを新規作成する場合"
        '
        'OpenXdwPanel3
        '
        Me.OpenXdwPanel3.AutoSize = True
        Me.OpenXdwPanel3.Controls.Add(Me.cboOpenXdwOpenBinderColor)
        Me.OpenXdwPanel3.Controls.Add(Me.OpenXdwLabel2)
        Me.OpenXdwPanel3.Controls.Add(Me.cboOpenXdwOpenBinderSize)
        Me.OpenXdwPanel3.Controls.Add(Me.OpenXdwLabel1)
        Me.OpenXdwPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.OpenXdwPanel3.Location = New System.Drawing.Point(3, 23)
        Me.OpenXdwPanel3.Name = "OpenXdwPanel3"
        Me.OpenXdwPanel3.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        ' The width 459 is the group box width 465 minus 6 for its border.
        Me.OpenXdwPanel3.Size = New System.Drawing.Size(459, 45)
        Me.OpenXdwPanel3.TabIndex = 7
        '
        'cboOpenXdwOpenBinderColor
        '
        Me.cboOpenXdwOpenBinderColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOpenXdwOpenBinderColor.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOpenXdwOpenBinderColor.FormattingEnabled = True
        ' The size and colour combos and the colour label use fixed positions rather than docking.
        ' OpenXdwLabel1 ends at x 58 (10+48), the size combo spans 64 to 203 and the colour label
        ' starts at 225. They do not move when the panel is resized.
        Me.cboOpenXdwOpenBinderColor.Location = New System.Drawing.Point(279, 9)
        Me.cboOpenXdwOpenBinderColor.Name = "cboOpenXdwOpenBinderColor"
        Me.cboOpenXdwOpenBinderColor.Size = New System.Drawing.Size(122, 28)
        Me.cboOpenXdwOpenBinderColor.TabIndex = 13
        '
        'OpenXdwLabel2
        '
        Me.OpenXdwLabel2.AutoSize = True
        Me.OpenXdwLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpenXdwLabel2.Location = New System.Drawing.Point(225, 10)
        Me.OpenXdwLabel2.Name = "OpenXdwLabel2"
        Me.OpenXdwLabel2.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OpenXdwLabel2.Size = New System.Drawing.Size(48, 24)
        Me.OpenXdwLabel2.TabIndex = 12
        Me.OpenXdwLabel2.Text = "カラー"
        '
        'cboOpenXdwOpenBinderSize
        '
        Me.cboOpenXdwOpenBinderSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOpenXdwOpenBinderSize.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOpenXdwOpenBinderSize.FormattingEnabled = True
        Me.cboOpenXdwOpenBinderSize.Location = New System.Drawing.Point(64, 9)
        Me.cboOpenXdwOpenBinderSize.Name = "cboOpenXdwOpenBinderSize"
        Me.cboOpenXdwOpenBinderSize.Size = New System.Drawing.Size(139, 28)
        Me.cboOpenXdwOpenBinderSize.TabIndex = 11
        '
        'OpenXdwLabel1
        '
        Me.OpenXdwLabel1.AutoSize = True
        ' Left docking pins the label at the row's 10 px padding, so its x position follows the
        ' padding rather than the Location set below.
        Me.OpenXdwLabel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.OpenXdwLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OpenXdwLabel1.Location = New System.Drawing.Point(10, 10)
        Me.OpenXdwLabel1.Name = "OpenXdwLabel1"
        Me.OpenXdwLabel1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.OpenXdwLabel1.Size = New System.Drawing.Size(48, 24)
        Me.OpenXdwLabel1.TabIndex = 4
        Me.OpenXdwLabel1.Text = "サイズ"
        '
        'OpenXdwPanel1
        '
        Me.OpenXdwPanel1.Controls.Add(Me.chkOpenXdwExtract)
        Me.OpenXdwPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.OpenXdwPanel1.Location = New System.Drawing.Point(0, 105)
        Me.OpenXdwPanel1.Name = "OpenXdwPanel1"
        Me.OpenXdwPanel1.Size = New System.Drawing.Size(485, 38)
        Me.OpenXdwPanel1.TabIndex = 7
        '
        'chkOpenXdwExtract
        '
        Me.chkOpenXdwExtract.AutoSize = True
        Me.chkOpenXdwExtract.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOpenXdwExtract.Location = New System.Drawing.Point(14, 6)
        Me.chkOpenXdwExtract.Name = "chkOpenXdwExtract"
        Me.chkOpenXdwExtract.Size = New System.Drawing.Size(327, 24)
        Me.chkOpenXdwExtract.TabIndex = 0
        ' The caption means "extract the document or original data";
        ' InitializeControlOnOpenXdwType resets it to unchecked.
        Me.chkOpenXdwExtract.Text = "文書またはオリジナルデータを展開する"
        Me.chkOpenXdwExtract.UseVisualStyleBackColor = True
        '
        'Panel132
        '
        Me.Panel132.AutoSize = True
        Me.Panel132.Controls.Add(Me.cboOpenXdwOpenMode)
        Me.Panel132.Controls.Add(Me.Label100)
        Me.Panel132.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel132.Location = New System.Drawing.Point(0, 60)
        Me.Panel132.Name = "Panel132"
        Me.Panel132.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel132.Size = New System.Drawing.Size(485, 45)
        Me.Panel132.TabIndex = 6
        '
        'cboOpenXdwOpenMode
        '
        Me.cboOpenXdwOpenMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOpenXdwOpenMode.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboOpenXdwOpenMode.FormattingEnabled = True
        ' The open-mode combo starts at x 117, which is 7 px past the end of Label100 (10 padding
        ' + 100 width).
        Me.cboOpenXdwOpenMode.Location = New System.Drawing.Point(117, 9)
        Me.cboOpenXdwOpenMode.Name = "cboOpenXdwOpenMode"
        Me.cboOpenXdwOpenMode.Size = New System.Drawing.Size(122, 28)
        Me.cboOpenXdwOpenMode.TabIndex = 11
        '
        'Label100
        '
        Me.Label100.AutoSize = True
        Me.Label100.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label100.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label100.Location = New System.Drawing.Point(10, 10)
        Me.Label100.Name = "Label100"
        Me.Label100.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label100.Size = New System.Drawing.Size(100, 24)
        Me.Label100.TabIndex = 4
        Me.Label100.Text = "オープンモード"
        '
        'Panel131
        '
        Me.Panel131.AutoSize = True
        Me.Panel131.Controls.Add(Me.txtOpenXdwInputFile)
        Me.Panel131.Controls.Add(Me.Label97)
        Me.Panel131.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel131.Location = New System.Drawing.Point(0, 18)
        Me.Panel131.Name = "Panel131"
        Me.Panel131.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel131.Size = New System.Drawing.Size(485, 42)
        Me.Panel131.TabIndex = 5
        '
        'txtOpenXdwInputFile
        '
        Me.txtOpenXdwInputFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtOpenXdwInputFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOpenXdwInputFile.Location = New System.Drawing.Point(81, 10)
        Me.txtOpenXdwInputFile.Name = "txtOpenXdwInputFile"
        Me.txtOpenXdwInputFile.Size = New System.Drawing.Size(394, 27)
        Me.txtOpenXdwInputFile.TabIndex = 0
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label97.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label97.Location = New System.Drawing.Point(10, 10)
        Me.Label97.Name = "Label97"
        ' The 10 px right padding is what separates the label text from the text box, since the
        ' two controls touch.
        Me.Label97.Padding = New System.Windows.Forms.Padding(0, 4, 10, 0)
        Me.Label97.Size = New System.Drawing.Size(71, 24)
        Me.Label97.TabIndex = 4
        Me.Label97.Text = "ファイル"
        '
        'Label98
        '
        Me.Label98.BackColor = System.Drawing.Color.Gray
        Me.Label98.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label98.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label98.Location = New System.Drawing.Point(0, 0)
        Me.Label98.Name = "Label98"
        Me.Label98.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label98.Size = New System.Drawing.Size(485, 18)
        Me.Label98.TabIndex = 3
        Me.Label98.Text = "DocuWorks文書オープン"
        Me.Label98.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        ' The panel is attached to the form's split container here; if SplitContainer1 were not
        ' assigned, this line would fail.
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelOpenXdw)
        ' ResumeLayout(False) lifts the suspension without laying out at once; the PerformLayout
        ' that follows then lays out each container a single time.
        Me.PanelOpenXdw.ResumeLayout(False)
        Me.PanelOpenXdw.PerformLayout()
        Me.OpenXdwPanel2.ResumeLayout(False)
        Me.OpenXdwGroupBox1.ResumeLayout(False)
        Me.OpenXdwGroupBox1.PerformLayout()
        Me.OpenXdwPanel3.ResumeLayout(False)
        Me.OpenXdwPanel3.PerformLayout()
        Me.OpenXdwPanel1.ResumeLayout(False)
        Me.OpenXdwPanel1.PerformLayout()
        Me.Panel132.ResumeLayout(False)
        Me.Panel132.PerformLayout()
        Me.Panel131.ResumeLayout(False)
        Me.Panel131.PerformLayout()
        ' The form itself was suspended at the start of the method, so it is resumed last, after
        ' all its nested containers.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Neither method above assigns these fields, so they stay Nothing until some other code
    ''' creates the controls.
    ''' </summary>
    Friend WithEvents PanelPasteAnnoImage As Panel
    Friend WithEvents Panel166 As Panel
    Friend WithEvents Panel171 As Panel
    Friend WithEvents txtPasteAnnoImageY As TextBox
    Friend WithEvents Label126 As Label
    Friend WithEvents Panel172 As Panel
    Friend WithEvents txtPasteAnnoImageX As TextBox
    Friend WithEvents Label127 As Label
    Friend WithEvents Panel162 As Panel
    Friend WithEvents txtPasteAnnoImageFile As TextBox
    Friend WithEvents Panel30000 As Panel
End Class
