' Builds the archive page of the settings form out of nested panels, relying on docking rather
' than fixed coordinates for most rows. CreatePanelArchive constructs every control first and then
' suspends layout on each container. It then sets properties and parent-child links, hangs
' PanelArchive on SplitContainer1.Panel2, and finally resumes layout. From the top, the page
' stacks a gray title band and a group box with the target list, folder, file-name and option rows
' plus add and delete buttons. Below that come the save-file, encryption and password,
' character-encoding and two option check-box rows. The trailing fields are declared WithEvents so
' that Handles clauses can bind to them.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the archive settings page inside PanelArchive and attaches it to
    ''' SplitContainer1.Panel2. PanelArchive and SplitContainer1 must already exist before this
    ''' runs, because they are used here but not created here. Every SuspendLayout below is matched
    ''' by a ResumeLayout at the end. If a pair is removed, that container's layout stays suspended
    ''' and its docked children stop rearranging.
    ''' </summary>
    Private Sub CreatePanelArchive()
        ' Every control is constructed before any property is set, so the Controls.Add calls below
        ' can link any pair regardless of where each control's own block sits. Panel129, for
        ' example, adds chkArchiveWithOutSearchFolder long before that check box's properties are
        ' set near the end.
        Me.Panel117 = New System.Windows.Forms.Panel
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Panel122 = New System.Windows.Forms.Panel()
        Me.livArchiveTarget = New System.Windows.Forms.ListView()
        Me.Panel119 = New System.Windows.Forms.Panel()
        Me.Panel120 = New System.Windows.Forms.Panel()
        Me.txtArchiveTargetFolder = New System.Windows.Forms.TextBox()
        Me.Panel121 = New System.Windows.Forms.Panel()
        Me.btnArchiveTargetFolderRef = New System.Windows.Forms.Button()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.Panel118 = New System.Windows.Forms.Panel()
        Me.txtArchiveTargetFile = New System.Windows.Forms.TextBox()
        Me.lblArchiveTargetFile = New System.Windows.Forms.Label()
        Me.Panel129 = New System.Windows.Forms.Panel()
        Me.chkArchiveWithOutFile = New System.Windows.Forms.CheckBox()
        Me.chkArchiveTargetLowerFolder = New System.Windows.Forms.CheckBox()
        Me.Panel123 = New System.Windows.Forms.Panel()
        Me.btnArchiveTargetDel = New System.Windows.Forms.Button()
        Me.btnArchiveTargetAdd = New System.Windows.Forms.Button()
        Me.Panel124 = New System.Windows.Forms.Panel()
        Me.Panel125 = New System.Windows.Forms.Panel()
        Me.txtArchiveSaveFile = New System.Windows.Forms.TextBox()
        Me.Panel126 = New System.Windows.Forms.Panel()
        Me.btnArchiveSaveFileRef = New System.Windows.Forms.Button()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Panel106 = New System.Windows.Forms.Panel()
        Me.Panel110 = New System.Windows.Forms.Panel()
        Me.txtArchivePassword = New System.Windows.Forms.TextBox()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Panel109 = New System.Windows.Forms.Panel()
        Me.cboArchiveEncryption = New System.Windows.Forms.ComboBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.ArchivePanel1 = New System.Windows.Forms.Panel()
        Me.cboArchiveEncoding = New System.Windows.Forms.ComboBox()
        Me.ArchiveLabel1 = New System.Windows.Forms.Label()
        Me.chkArchiveEmptyFolder = New System.Windows.Forms.CheckBox()
        Me.chkArchiveFileWriteLog = New System.Windows.Forms.CheckBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.chkArchiveWithOutSearchFolder = New System.Windows.Forms.CheckBox()
        ' Layout is suspended before any property is set. This stops each Dock, Size or
        ' Controls.Add from triggering a relayout of half-built containers.
        Me.PanelArchive.SuspendLayout()
        Me.Panel117.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.Panel122.SuspendLayout()
        Me.Panel119.SuspendLayout()
        Me.Panel120.SuspendLayout()
        Me.Panel121.SuspendLayout()
        Me.Panel118.SuspendLayout()
        Me.Panel129.SuspendLayout()
        Me.Panel123.SuspendLayout()
        Me.Panel124.SuspendLayout()
        Me.Panel125.SuspendLayout()
        Me.Panel126.SuspendLayout()
        Me.Panel106.SuspendLayout()
        Me.Panel110.SuspendLayout()
        Me.Panel109.SuspendLayout()
        Me.ArchivePanel1.SuspendLayout()
        ' The form itself is suspended too, because SplitContainer1.Panel2 gains a child further
        ' down; it is resumed last.
        Me.SuspendLayout()
        'PanelArchive
        Me.PanelArchive.Controls.Add(Me.Panel117)
        Me.PanelArchive.Controls.Add(Me.Label89)
        Me.PanelArchive.Location = New System.Drawing.Point(144, 12)
        Me.PanelArchive.Name = "PanelArchive"
        Me.PanelArchive.Size = New System.Drawing.Size(514, 411)
        Me.PanelArchive.TabIndex = 24
        'Panel117
        Me.Panel117.Controls.Add(Me.GroupBox10)
        Me.Panel117.Controls.Add(Me.Panel124)
        Me.Panel117.Controls.Add(Me.Panel106)
        Me.Panel117.Controls.Add(Me.ArchivePanel1)
        Me.Panel117.Controls.Add(Me.chkArchiveEmptyFolder)
        Me.Panel117.Controls.Add(Me.chkArchiveFileWriteLog)
        Me.Panel117.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel117.Location = New System.Drawing.Point(0, 18)
        Me.Panel117.Name = "Panel117"
        ' The 10 px left and right padding narrows every docked child to 514 − 20 = 494 px, the
        ' width shared by GroupBox10 and all the bottom rows.
        Me.Panel117.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel117.Size = New System.Drawing.Size(514, 393)
        Me.Panel117.TabIndex = 0
        'GroupBox10
        Me.GroupBox10.Controls.Add(Me.Panel122)
        Me.GroupBox10.Controls.Add(Me.Panel119)
        Me.GroupBox10.Controls.Add(Me.Panel118)
        Me.GroupBox10.Controls.Add(Me.Panel129)
        Me.GroupBox10.Controls.Add(Me.Panel123)
        ' Because of Fill, the group box, and with it the list view, absorbs any height change of
        ' Panel117, while the rows docked below it keep fixed heights.
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Fill
        ' Children that set no Font of their own inherit this one: the list view, the file-name
        ' label and the add/delete buttons. Changing it here resizes all of them. Charset 128 is
        ' the GDI Shift-JIS character set, paired with the Meiryo face for the Japanese captions.
        Me.GroupBox10.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(10, 5)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(494, 220)
        Me.GroupBox10.TabIndex = 3
        ' A group box takes no focus itself. Tab moves straight into its children in TabIndex
        ' order.
        Me.GroupBox10.TabStop = False
        ' The caption occupies a band across the top of the box, which is why the docked children
        ' start at y = 23 while the side border is only 3 px.
        Me.GroupBox10.Text = "アーカイブ対象"
        'Panel122
        Me.Panel122.Controls.Add(Me.livArchiveTarget)
        Me.Panel122.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel122.Location = New System.Drawing.Point(3, 23)
        Me.Panel122.Name = "Panel122"
        ' The 5 px padding leaves a margin around the list view: 425 − 10 = 415 px wide and 71 −
        ' 10 = 61 px high.
        Me.Panel122.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel122.Size = New System.Drawing.Size(425, 71)
        Me.Panel122.TabIndex = 0
        'livArchiveTarget
        Me.livArchiveTarget.Dock = System.Windows.Forms.DockStyle.Fill
        ' In Details view, a click on any column selects the whole row rather than only the
        ' first-column text.
        Me.livArchiveTarget.FullRowSelect = True
        ' Selected rows stay highlighted after focus moves to the delete button, so the user still
        ' sees which entries will be acted on.
        Me.livArchiveTarget.HideSelection = False
        Me.livArchiveTarget.Location = New System.Drawing.Point(5, 5)
        Me.livArchiveTarget.Name = "livArchiveTarget"
        Me.livArchiveTarget.Size = New System.Drawing.Size(415, 61)
        Me.livArchiveTarget.TabIndex = 0
        Me.livArchiveTarget.UseCompatibleStateImageBehavior = False
        ' Details view draws items only under columns, so column headers have to be added before
        ' any rows become visible.
        Me.livArchiveTarget.View = System.Windows.Forms.View.Details
        'Panel119
        Me.Panel119.Controls.Add(Me.Panel120)
        Me.Panel119.Controls.Add(Me.Label88)
        Me.Panel119.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel119.Location = New System.Drawing.Point(3, 94)
        Me.Panel119.Name = "Panel119"
        Me.Panel119.Size = New System.Drawing.Size(425, 41)
        Me.Panel119.TabIndex = 1
        'Panel120
        Me.Panel120.Controls.Add(Me.txtArchiveTargetFolder)
        ' Panel121 (Right) docks before the text box fills. Width works out as 318 minus 10+10
        ' padding minus 66 for the button panel, which is 232 for the text box.
        Me.Panel120.Controls.Add(Me.Panel121)
        ' This panel is docked Top rather than Fill, so its 41 px height stays fixed even if
        ' Panel119 grows.
        Me.Panel120.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel120.Location = New System.Drawing.Point(107, 0)
        Me.Panel120.Name = "Panel120"
        ' The 10 px top and 5 px bottom padding leave 41 − 15 = 26 px, which is the height
        ' Panel121 and its button receive.
        Me.Panel120.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel120.Size = New System.Drawing.Size(318, 41)
        Me.Panel120.TabIndex = 14
        'txtArchiveTargetFolder
        Me.txtArchiveTargetFolder.Dock = System.Windows.Forms.DockStyle.Fill
        ' The font is set explicitly to the same face as GroupBox10, so this text box keeps it
        ' even if the group box font is changed. The same holds for every control on the page that
        ' sets its own Font.
        Me.txtArchiveTargetFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtArchiveTargetFolder.Location = New System.Drawing.Point(10, 10)
        Me.txtArchiveTargetFolder.Name = "txtArchiveTargetFolder"
        Me.txtArchiveTargetFolder.Size = New System.Drawing.Size(232, 27)
        Me.txtArchiveTargetFolder.TabIndex = 0
        'Panel121
        Me.Panel121.Controls.Add(Me.btnArchiveTargetFolderRef)
        Me.Panel121.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel121.Location = New System.Drawing.Point(242, 10)
        Me.Panel121.Name = "Panel121"
        ' The 10 px left padding is the gap between the text box and the button, leaving the
        ' button 66 − 10 = 56 px wide.
        Me.Panel121.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel121.Size = New System.Drawing.Size(66, 26)
        Me.Panel121.TabIndex = 2
        'btnArchiveTargetFolderRef
        Me.btnArchiveTargetFolderRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnArchiveTargetFolderRef.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnArchiveTargetFolderRef.Location = New System.Drawing.Point(10, 0)
        Me.btnArchiveTargetFolderRef.Name = "btnArchiveTargetFolderRef"
        Me.btnArchiveTargetFolderRef.Size = New System.Drawing.Size(56, 26)
        Me.btnArchiveTargetFolderRef.TabIndex = 1
        Me.btnArchiveTargetFolderRef.Text = "参照"
        Me.btnArchiveTargetFolderRef.UseVisualStyleBackColor = True
        'Label88
        Me.Label88.AutoSize = True
        ' AutoSize combined with Dock Left means the label's width follows its text plus padding.
        ' Longer text pushes the text box to the right.
        Me.Label88.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label88.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label88.Location = New System.Drawing.Point(0, 0)
        Me.Label88.Name = "Label88"
        ' The 13 px top padding lowers the caption toward the level of the text box, which starts
        ' 10 px down inside Panel120's padding.
        Me.Label88.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.Label88.Size = New System.Drawing.Size(107, 38)
        Me.Label88.TabIndex = 3
        Me.Label88.Text = "対象フォルダ"
        'Panel118
        Me.Panel118.Controls.Add(Me.txtArchiveTargetFile)
        Me.Panel118.Controls.Add(Me.lblArchiveTargetFile)
        Me.Panel118.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel118.Location = New System.Drawing.Point(3, 135)
        Me.Panel118.Name = "Panel118"
        Me.Panel118.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel118.Size = New System.Drawing.Size(425, 36)
        Me.Panel118.TabIndex = 2
        'txtArchiveTargetFile
        Me.txtArchiveTargetFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtArchiveTargetFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtArchiveTargetFile.Location = New System.Drawing.Point(117, 5)
        Me.txtArchiveTargetFile.Name = "txtArchiveTargetFile"
        Me.txtArchiveTargetFile.Size = New System.Drawing.Size(298, 27)
        Me.txtArchiveTargetFile.TabIndex = 2
        'lblArchiveTargetFile
        Me.lblArchiveTargetFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblArchiveTargetFile.Location = New System.Drawing.Point(10, 5)
        Me.lblArchiveTargetFile.Name = "lblArchiveTargetFile"
        Me.lblArchiveTargetFile.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.lblArchiveTargetFile.Size = New System.Drawing.Size(107, 26)
        Me.lblArchiveTargetFile.TabIndex = 12
        Me.lblArchiveTargetFile.Text = "ファイル名"
        'Panel129
        Me.Panel129.Controls.Add(Me.chkArchiveWithOutSearchFolder)
        Me.Panel129.Controls.Add(Me.chkArchiveWithOutFile)
        Me.Panel129.Controls.Add(Me.chkArchiveTargetLowerFolder)
        Me.Panel129.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel129.Location = New System.Drawing.Point(3, 171)
        Me.Panel129.Name = "Panel129"
        ' The height of 46 is the second row's y of 22 plus the check box height of 24.
        Me.Panel129.Size = New System.Drawing.Size(425, 46)
        Me.Panel129.TabIndex = 3
        'chkArchiveWithOutFile
        Me.chkArchiveWithOutFile.AutoSize = True
        Me.chkArchiveWithOutFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' x = 186 is the width of chkArchiveTargetLowerFolder, which places this box directly to
        ' its right on the first row. The coordinate is fixed, so it does not follow that box if
        ' its AutoSize width changes.
        Me.chkArchiveWithOutFile.Location = New System.Drawing.Point(186, 0)
        Me.chkArchiveWithOutFile.Name = "chkArchiveWithOutFile"
        ' The 15 px left padding indents the box and its caption inside the control's own bounds.
        ' Every check box on this page uses the same indent.
        Me.chkArchiveWithOutFile.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkArchiveWithOutFile.Size = New System.Drawing.Size(199, 24)
        Me.chkArchiveWithOutFile.TabIndex = 4
        Me.chkArchiveWithOutFile.Text = "フォルダのみを対象にする"
        Me.chkArchiveWithOutFile.UseVisualStyleBackColor = True
        'chkArchiveTargetLowerFolder
        Me.chkArchiveTargetLowerFolder.AutoSize = True
        Me.chkArchiveTargetLowerFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkArchiveTargetLowerFolder.Location = New System.Drawing.Point(0, 0)
        Me.chkArchiveTargetLowerFolder.Name = "chkArchiveTargetLowerFolder"
        Me.chkArchiveTargetLowerFolder.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkArchiveTargetLowerFolder.Size = New System.Drawing.Size(186, 24)
        ' TabIndex 3, 4 and 5 on the three boxes in Panel129 make Tab visit the first row left to
        ' right, then the second row.
        Me.chkArchiveTargetLowerFolder.TabIndex = 3
        Me.chkArchiveTargetLowerFolder.Text = "下位フォルダを検索する"
        Me.chkArchiveTargetLowerFolder.UseVisualStyleBackColor = True
        'Panel123
        Me.Panel123.Controls.Add(Me.btnArchiveTargetDel)
        Me.Panel123.Controls.Add(Me.btnArchiveTargetAdd)
        Me.Panel123.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel123.Location = New System.Drawing.Point(428, 23)
        Me.Panel123.Name = "Panel123"
        Me.Panel123.Padding = New System.Windows.Forms.Padding(5, 0, 5, 5)
        Me.Panel123.Size = New System.Drawing.Size(63, 194)
        Me.Panel123.TabIndex = 4
        'btnArchiveTargetDel
        Me.btnArchiveTargetDel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnArchiveTargetDel.Location = New System.Drawing.Point(5, 0)
        Me.btnArchiveTargetDel.Name = "btnArchiveTargetDel"
        Me.btnArchiveTargetDel.Size = New System.Drawing.Size(53, 25)
        Me.btnArchiveTargetDel.TabIndex = 1
        Me.btnArchiveTargetDel.Text = "削除"
        Me.btnArchiveTargetDel.UseVisualStyleBackColor = True
        'btnArchiveTargetAdd
        Me.btnArchiveTargetAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnArchiveTargetAdd.Location = New System.Drawing.Point(5, 164)
        Me.btnArchiveTargetAdd.Name = "btnArchiveTargetAdd"
        Me.btnArchiveTargetAdd.Size = New System.Drawing.Size(53, 25)
        Me.btnArchiveTargetAdd.TabIndex = 4
        Me.btnArchiveTargetAdd.Text = "追加"
        Me.btnArchiveTargetAdd.UseVisualStyleBackColor = True
        'Panel124
        Me.Panel124.Controls.Add(Me.Panel125)
        Me.Panel124.Controls.Add(Me.Label90)
        Me.Panel124.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel124.Location = New System.Drawing.Point(10, 225)
        Me.Panel124.Name = "Panel124"
        Me.Panel124.Size = New System.Drawing.Size(494, 41)
        Me.Panel124.TabIndex = 4
        'Panel125
        Me.Panel125.Controls.Add(Me.txtArchiveSaveFile)
        Me.Panel125.Controls.Add(Me.Panel126)
        Me.Panel125.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel125.Location = New System.Drawing.Point(107, 0)
        Me.Panel125.Name = "Panel125"
        Me.Panel125.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        ' The text box width works out as 387 − 20 padding − 66 for Panel126 = 301, and Panel126
        ' begins at 387 − 10 − 66 = 311.
        Me.Panel125.Size = New System.Drawing.Size(387, 41)
        Me.Panel125.TabIndex = 14
        'txtArchiveSaveFile
        Me.txtArchiveSaveFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtArchiveSaveFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtArchiveSaveFile.Location = New System.Drawing.Point(10, 10)
        Me.txtArchiveSaveFile.Name = "txtArchiveSaveFile"
        Me.txtArchiveSaveFile.Size = New System.Drawing.Size(301, 27)
        Me.txtArchiveSaveFile.TabIndex = 0
        'Panel126
        Me.Panel126.Controls.Add(Me.btnArchiveSaveFileRef)
        Me.Panel126.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel126.Location = New System.Drawing.Point(311, 10)
        Me.Panel126.Name = "Panel126"
        Me.Panel126.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel126.Size = New System.Drawing.Size(66, 26)
        Me.Panel126.TabIndex = 2
        'btnArchiveSaveFileRef
        Me.btnArchiveSaveFileRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnArchiveSaveFileRef.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnArchiveSaveFileRef.Location = New System.Drawing.Point(10, 0)
        Me.btnArchiveSaveFileRef.Name = "btnArchiveSaveFileRef"
        Me.btnArchiveSaveFileRef.Size = New System.Drawing.Size(56, 26)
        Me.btnArchiveSaveFileRef.TabIndex = 1
        Me.btnArchiveSaveFileRef.Text = "参照"
        Me.btnArchiveSaveFileRef.UseVisualStyleBackColor = True
        'Label90
        Me.Label90.AutoSize = True
        Me.Label90.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label90.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label90.Location = New System.Drawing.Point(0, 0)
        Me.Label90.Name = "Label90"
        Me.Label90.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.Label90.Size = New System.Drawing.Size(107, 38)
        Me.Label90.TabIndex = 3
        Me.Label90.Text = "保存ファイル"
        'Panel106
        Me.Panel106.Controls.Add(Me.Panel110)
        Me.Panel106.Controls.Add(Me.Label85)
        Me.Panel106.Controls.Add(Me.Panel109)
        Me.Panel106.Controls.Add(Me.Label84)
        Me.Panel106.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel106.Location = New System.Drawing.Point(10, 266)
        Me.Panel106.Name = "Panel106"
        Me.Panel106.Size = New System.Drawing.Size(494, 38)
        Me.Panel106.TabIndex = 5
        'Panel110
        Me.Panel110.Controls.Add(Me.txtArchivePassword)
        Me.Panel110.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel110.Location = New System.Drawing.Point(288, 0)
        Me.Panel110.Name = "Panel110"
        ' The padding leaves the password text box 206 − 1 − 10 = 195 px wide. Its 5 px top offset
        ' matches the top padding of Panel109, which holds the encryption combo box.
        Me.Panel110.Padding = New System.Windows.Forms.Padding(1, 5, 10, 0)
        Me.Panel110.Size = New System.Drawing.Size(206, 38)
        Me.Panel110.TabIndex = 7
        'txtArchivePassword
        Me.txtArchivePassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtArchivePassword.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtArchivePassword.Location = New System.Drawing.Point(1, 5)
        Me.txtArchivePassword.Name = "txtArchivePassword"
        Me.txtArchivePassword.Size = New System.Drawing.Size(195, 27)
        Me.txtArchivePassword.TabIndex = 1
        ' Only the display is masked. The Text property still returns the typed characters as
        ' entered.
        Me.txtArchivePassword.UseSystemPasswordChar = True
        'Label85
        Me.Label85.AutoSize = True
        Me.Label85.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label85.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label85.Location = New System.Drawing.Point(194, 0)
        Me.Label85.Name = "Label85"
        Me.Label85.Padding = New System.Windows.Forms.Padding(10, 11, 10, 5)
        Me.Label85.Size = New System.Drawing.Size(94, 36)
        Me.Label85.TabIndex = 6
        Me.Label85.Text = "パスワード"
        'Panel109
        Me.Panel109.Controls.Add(Me.cboArchiveEncryption)
        ' Docked Left with a fixed 126 px width, so the encryption combo box never widens with the
        ' page. Its 28 px height, set by the font, sits below the 5 px top padding within the 38
        ' px row.
        Me.Panel109.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel109.Location = New System.Drawing.Point(68, 0)
        Me.Panel109.Name = "Panel109"
        Me.Panel109.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel109.Size = New System.Drawing.Size(126, 38)
        Me.Panel109.TabIndex = 5
        'cboArchiveEncryption
        Me.cboArchiveEncryption.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList lets the user pick only from Items, never free text. SelectedIndex stays -1
        ' until an item is selected in code or by the user.
        Me.cboArchiveEncryption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArchiveEncryption.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboArchiveEncryption.FormattingEnabled = True
        Me.cboArchiveEncryption.Location = New System.Drawing.Point(0, 5)
        Me.cboArchiveEncryption.Name = "cboArchiveEncryption"
        Me.cboArchiveEncryption.Size = New System.Drawing.Size(126, 28)
        Me.cboArchiveEncryption.TabIndex = 2
        'Label84
        Me.Label84.AutoSize = True
        Me.Label84.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label84.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label84.Location = New System.Drawing.Point(0, 0)
        Me.Label84.Name = "Label84"
        Me.Label84.Padding = New System.Windows.Forms.Padding(10, 11, 10, 5)
        Me.Label84.Size = New System.Drawing.Size(68, 36)
        Me.Label84.TabIndex = 4
        Me.Label84.Text = "暗号化"
        'ArchivePanel1
        Me.ArchivePanel1.Controls.Add(Me.cboArchiveEncoding)
        Me.ArchivePanel1.Controls.Add(Me.ArchiveLabel1)
        Me.ArchivePanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ArchivePanel1.Location = New System.Drawing.Point(10, 304)
        Me.ArchivePanel1.Name = "ArchivePanel1"
        Me.ArchivePanel1.Size = New System.Drawing.Size(494, 36)
        Me.ArchivePanel1.TabIndex = 7
        'cboArchiveEncoding
        Me.cboArchiveEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArchiveEncoding.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboArchiveEncoding.FormattingEnabled = True
        Me.cboArchiveEncoding.Location = New System.Drawing.Point(89, 4)
        Me.cboArchiveEncoding.Name = "cboArchiveEncoding"
        Me.cboArchiveEncoding.Size = New System.Drawing.Size(93, 28)
        Me.cboArchiveEncoding.TabIndex = 9
        'ArchiveLabel1
        Me.ArchiveLabel1.AutoSize = True
        Me.ArchiveLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArchiveLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ArchiveLabel1.Name = "ArchiveLabel1"
        Me.ArchiveLabel1.Padding = New System.Windows.Forms.Padding(10, 7, 10, 5)
        Me.ArchiveLabel1.Size = New System.Drawing.Size(94, 32)
        Me.ArchiveLabel1.TabIndex = 8
        Me.ArchiveLabel1.Text = "文字コード"
        'chkArchiveEmptyFolder
        Me.chkArchiveEmptyFolder.AutoSize = True
        ' Docked Bottom with AutoSize, so its height follows the font. The rows above it shift if
        ' the font changes.
        Me.chkArchiveEmptyFolder.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.chkArchiveEmptyFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkArchiveEmptyFolder.Location = New System.Drawing.Point(10, 340)
        Me.chkArchiveEmptyFolder.Name = "chkArchiveEmptyFolder"
        Me.chkArchiveEmptyFolder.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        ' The 494 px width comes from Dock Bottom inside Panel117's padding, not from AutoSize, so
        ' the clickable area spans the whole row.
        Me.chkArchiveEmptyFolder.Size = New System.Drawing.Size(494, 24)
        Me.chkArchiveEmptyFolder.TabIndex = 8
        Me.chkArchiveEmptyFolder.Text = "空フォルダをアーカイブファイルに含める"
        Me.chkArchiveEmptyFolder.UseVisualStyleBackColor = True
        'chkArchiveFileWriteLog
        Me.chkArchiveFileWriteLog.AutoSize = True
        ' Added to Panel117 after chkArchiveEmptyFolder, so it docks first and ends up as the
        ' lowest row on the page.
        Me.chkArchiveFileWriteLog.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.chkArchiveFileWriteLog.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkArchiveFileWriteLog.Location = New System.Drawing.Point(10, 364)
        Me.chkArchiveFileWriteLog.Name = "chkArchiveFileWriteLog"
        Me.chkArchiveFileWriteLog.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkArchiveFileWriteLog.Size = New System.Drawing.Size(494, 24)
        Me.chkArchiveFileWriteLog.TabIndex = 9
        Me.chkArchiveFileWriteLog.Text = "アーカイブしたファイル名をログに出力する"
        Me.chkArchiveFileWriteLog.UseVisualStyleBackColor = True
        'Label89
        Me.Label89.BackColor = System.Drawing.Color.Gray
        Me.Label89.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label89.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label89.Location = New System.Drawing.Point(0, 0)
        Me.Label89.Name = "Label89"
        ' The 5 px left padding insets the section title from the gray band's edge.
        Me.Label89.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label89.Size = New System.Drawing.Size(514, 18)
        Me.Label89.TabIndex = 2
        Me.Label89.Text = "アーカイブ"
        Me.Label89.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'chkArchiveWithOutSearchFolder
        Me.chkArchiveWithOutSearchFolder.AutoSize = True
        Me.chkArchiveWithOutSearchFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' y = 22 places this box on a second row under the other two check boxes in Panel129.
        Me.chkArchiveWithOutSearchFolder.Location = New System.Drawing.Point(0, 22)
        Me.chkArchiveWithOutSearchFolder.Name = "chkArchiveWithOutSearchFolder"
        Me.chkArchiveWithOutSearchFolder.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkArchiveWithOutSearchFolder.Size = New System.Drawing.Size(264, 24)
        Me.chkArchiveWithOutSearchFolder.TabIndex = 5
        Me.chkArchiveWithOutSearchFolder.Text = "対象フォルダをアーカイブに含めない"
        Me.chkArchiveWithOutSearchFolder.UseVisualStyleBackColor = True
        'SplitContainer1.Panel2
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelArchive)
        'FormConfig
        Me.PanelArchive.ResumeLayout(False)
        ' ResumeLayout(False) re-enables layout without running it. PerformLayout is called only
        ' on containers holding AutoSize children, so their sizes are measured before the parent
        ' arranges them.
        Me.Panel117.ResumeLayout(False)
        Me.Panel117.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.Panel122.ResumeLayout(False)
        Me.Panel119.ResumeLayout(False)
        Me.Panel119.PerformLayout()
        Me.Panel120.ResumeLayout(False)
        Me.Panel120.PerformLayout()
        Me.Panel121.ResumeLayout(False)
        Me.Panel118.ResumeLayout(False)
        Me.Panel118.PerformLayout()
        Me.Panel129.ResumeLayout(False)
        Me.Panel129.PerformLayout()
        Me.Panel123.ResumeLayout(False)
        Me.Panel124.ResumeLayout(False)
        Me.Panel124.PerformLayout()
        Me.Panel125.ResumeLayout(False)
        Me.Panel125.PerformLayout()
        Me.Panel126.ResumeLayout(False)
        Me.Panel106.ResumeLayout(False)
        Me.Panel106.PerformLayout()
        Me.Panel110.ResumeLayout(False)
        Me.Panel110.PerformLayout()
        Me.Panel109.ResumeLayout(False)
        Me.ArchivePanel1.ResumeLayout(False)
        Me.ArchivePanel1.PerformLayout()
        ' The form's own layout is resumed without an immediate pass. The next layout event
        ' arranges the newly added page.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses on event methods bind to these fields. Assigning a new
    ''' control to a field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents PanelBatch As System.Windows.Forms.Panel
    ''' <summary>
    ''' CreatePanelArchive neither assigns nor reads these fields, so they stay Nothing until a
    ''' control is assigned. A Handles clause on one of them only takes effect from that assignment.
    ''' </summary>
    Friend WithEvents tabBatch As System.Windows.Forms.TabControl
    Friend WithEvents tabBatchMain As System.Windows.Forms.TabPage
    Friend WithEvents splitBatch As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel116 As System.Windows.Forms.Panel

End Class
