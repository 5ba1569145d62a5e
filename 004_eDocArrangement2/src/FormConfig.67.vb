' Builds the settings panel for opening a text file for writing: an output path box with a browse
' button, encoding and newline pickers, a BOM checkbox and an overwrite-or-append choice.
' CreatePanelWriteTextOpen creates the child controls, suspends layout on each container, sets
' every control's properties, then places the finished panel in SplitContainer1.Panel2 and resumes
' layout. The rows are Top-docked panels stacked under a grey caption label, so their vertical
' order comes from the order they are added to their parent, not from their Location values. The
' class also declares WithEvents fields for the controls of an annotation-fetch panel, which this
' method does not touch.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PanelWriteTextOpen and SplitContainer1 are used here but never created, so both must already
    ''' exist, or the first SuspendLayout or Controls.Add on them throws NullReferenceException. A
    ''' second call would replace the child fields with new controls and add a second set of rows to
    ''' the same panel.
    ''' </summary>
    Private Sub CreatePanelWriteTextOpen()

        ' Every child is created before any property is set, so the Controls.Add calls below can
        ' refer to siblings that are configured later, such as cboWriteTextOpenEncoding, which is
        ' added to Panel57 long before its own properties are set.
        Me.Panel60 = New System.Windows.Forms.Panel()
        Me.rdoWriteTextOpenWriteModeOverwrite = New System.Windows.Forms.RadioButton()
        Me.rdoWriteTextOpenWriteModeAppend = New System.Windows.Forms.RadioButton()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Panel57 = New System.Windows.Forms.Panel()
        Me.cboWriteTextNewLine = New System.Windows.Forms.ComboBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.chkWriteTextBom = New System.Windows.Forms.CheckBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.txtWriteTextOpenFilePath = New System.Windows.Forms.TextBox()
        Me.Panel56 = New System.Windows.Forms.Panel()
        Me.btnWriteTextFilePathRef = New System.Windows.Forms.Button()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.cboWriteTextOpenEncoding = New System.Windows.Forms.ComboBox()
        ' Layout is suspended on each container that receives children, so docking is computed
        ' once per container when layout resumes, not after every property change.
        Me.PanelWriteTextOpen.SuspendLayout()
        Me.Panel60.SuspendLayout()
        Me.Panel57.SuspendLayout()
        Me.Panel48.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel56.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelWriteTextOpen
        '
        Me.PanelWriteTextOpen.Controls.Add(Me.Panel60)
        Me.PanelWriteTextOpen.Controls.Add(Me.Panel57)
        Me.PanelWriteTextOpen.Controls.Add(Me.Panel48)
        ' WinForms docks the last-added control first, so Label60 takes the top 18 pixels, Panel48
        ' goes at y=18, Panel57 at 18+41=59 and Panel60 at 59+47=106, which matches their Location
        ' values; reordering these Add calls reorders the rows.
        Me.PanelWriteTextOpen.Controls.Add(Me.Label60)
        ' No Dock or Anchor is set on this panel, so once it sits in SplitContainer1.Panel2 these
        ' coordinates are relative to that panel and stay fixed when it resizes.
        Me.PanelWriteTextOpen.Location = New System.Drawing.Point(122, 42)
        Me.PanelWriteTextOpen.Name = "PanelWriteTextOpen"
        Me.PanelWriteTextOpen.Size = New System.Drawing.Size(556, 366)
        Me.PanelWriteTextOpen.TabIndex = 1
        '
        'Panel60
        '
        Me.Panel60.AutoSize = True
        Me.Panel60.Controls.Add(Me.rdoWriteTextOpenWriteModeOverwrite)
        Me.Panel60.Controls.Add(Me.rdoWriteTextOpenWriteModeAppend)
        Me.Panel60.Controls.Add(Me.Label51)
        ' With AutoSize on, the row's height follows its children plus the 5-pixel bottom padding,
        ' so 43 is only the starting height and can grow if the radio buttons get larger.
        Me.Panel60.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel60.Location = New System.Drawing.Point(0, 106)
        Me.Panel60.Name = "Panel60"
        Me.Panel60.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel60.Size = New System.Drawing.Size(556, 43)
        Me.Panel60.TabIndex = 3
        '
        'rdoWriteTextOpenWriteModeOverwrite
        '
        Me.rdoWriteTextOpenWriteModeOverwrite.AutoSize = True
        ' Overwrite starts checked, so a fresh setting replaces an existing file unless the user
        ' picks append; the two buttons are mutually exclusive because Panel60 is their shared
        ' parent.
        Me.rdoWriteTextOpenWriteModeOverwrite.Checked = True
        ' The last Font argument is the GDI character set, and 128 is the Windows Shift-JIS set
        ' used for the Japanese captions.
        Me.rdoWriteTextOpenWriteModeOverwrite.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoWriteTextOpenWriteModeOverwrite.Location = New System.Drawing.Point(235, 13)
        Me.rdoWriteTextOpenWriteModeOverwrite.Name = "rdoWriteTextOpenWriteModeOverwrite"
        Me.rdoWriteTextOpenWriteModeOverwrite.Size = New System.Drawing.Size(62, 22)
        ' Append has TabIndex 12 and overwrite 13, so Tab reaches the left-hand append button at
        ' x=121 before overwrite at x=235.
        Me.rdoWriteTextOpenWriteModeOverwrite.TabIndex = 13
        Me.rdoWriteTextOpenWriteModeOverwrite.TabStop = True
        Me.rdoWriteTextOpenWriteModeOverwrite.Text = "上書き"
        Me.rdoWriteTextOpenWriteModeOverwrite.UseVisualStyleBackColor = True
        '
        'rdoWriteTextOpenWriteModeAppend
        '
        Me.rdoWriteTextOpenWriteModeAppend.AutoSize = True
        Me.rdoWriteTextOpenWriteModeAppend.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoWriteTextOpenWriteModeAppend.Location = New System.Drawing.Point(121, 13)
        Me.rdoWriteTextOpenWriteModeAppend.Name = "rdoWriteTextOpenWriteModeAppend"
        Me.rdoWriteTextOpenWriteModeAppend.Size = New System.Drawing.Size(98, 22)
        Me.rdoWriteTextOpenWriteModeAppend.TabIndex = 12
        Me.rdoWriteTextOpenWriteModeAppend.Text = "追加書き込み"
        Me.rdoWriteTextOpenWriteModeAppend.UseVisualStyleBackColor = True
        '
        'Label51
        '
        Me.Label51.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label51.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Docked Left inside Panel60's 10-pixel padding, the label spans x=10 to 120, which is why
        ' the first radio button starts at x=121.
        Me.Label51.Location = New System.Drawing.Point(10, 10)
        Me.Label51.Name = "Label51"
        Me.Label51.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label51.Size = New System.Drawing.Size(110, 28)
        Me.Label51.TabIndex = 4
        Me.Label51.Text = "書き込みモード"
        '
        'Panel57
        '
        Me.Panel57.AutoSize = True
        Me.Panel57.Controls.Add(Me.chkWriteTextBom)
        Me.Panel57.Controls.Add(Me.cboWriteTextNewLine)
        Me.Panel57.Controls.Add(Me.cboWriteTextOpenEncoding)
        Me.Panel57.Controls.Add(Me.Label96)
        Me.Panel57.Controls.Add(Me.Label49)
        ' Only Label49 in this row is docked; the encoding combo at x=119, the BOM box at 223, the
        ' newline label at 316 and the newline combo at 396 keep fixed positions, so widening the
        ' label overlaps them instead of pushing them right.
        Me.Panel57.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel57.Location = New System.Drawing.Point(0, 59)
        Me.Panel57.Name = "Panel57"
        Me.Panel57.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel57.Size = New System.Drawing.Size(556, 47)
        Me.Panel57.TabIndex = 2
        '
        'cboWriteTextNewLine
        '
        Me.cboWriteTextNewLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWriteTextNewLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' DropDownList blocks free typing, so the selection is always one of the combo's items or
        ' none; this method loads no items into either combo.
        Me.cboWriteTextNewLine.FormattingEnabled = True
        Me.cboWriteTextNewLine.Location = New System.Drawing.Point(396, 11)
        Me.cboWriteTextNewLine.Name = "cboWriteTextNewLine"
        Me.cboWriteTextNewLine.Size = New System.Drawing.Size(69, 28)
        Me.cboWriteTextNewLine.TabIndex = 3
        '
        'Label96
        '
        Me.Label96.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label96.Location = New System.Drawing.Point(316, 10)
        Me.Label96.Name = "Label96"
        Me.Label96.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label96.Size = New System.Drawing.Size(80, 32)
        Me.Label96.TabIndex = 13
        Me.Label96.Text = "改行コード"
        '
        'chkWriteTextBom
        '
        Me.chkWriteTextBom.AutoSize = True
        ' The BOM box is left unchecked, so the BOM option starts off until the setting is loaded
        ' or changed.
        Me.chkWriteTextBom.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkWriteTextBom.Location = New System.Drawing.Point(223, 14)
        Me.chkWriteTextBom.Name = "chkWriteTextBom"
        Me.chkWriteTextBom.Size = New System.Drawing.Size(78, 22)
        Me.chkWriteTextBom.TabIndex = 2
        Me.chkWriteTextBom.Text = "BOM有り"
        Me.chkWriteTextBom.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label49.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label49.Location = New System.Drawing.Point(10, 10)
        Me.Label49.Name = "Label49"
        Me.Label49.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label49.Size = New System.Drawing.Size(110, 32)
        Me.Label49.TabIndex = 4
        Me.Label49.Text = "文字コード"
        '
        'Panel48
        '
        Me.Panel48.Controls.Add(Me.Panel51)
        Me.Panel48.Controls.Add(Me.Label48)
        Me.Panel48.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel48.Location = New System.Drawing.Point(0, 18)
        Me.Panel48.Name = "Panel48"
        Me.Panel48.Size = New System.Drawing.Size(556, 41)
        Me.Panel48.TabIndex = 1
        '
        'Panel51
        '
        Me.Panel51.Controls.Add(Me.txtWriteTextOpenFilePath)
        ' Panel56 is added after the text box, so it is docked Right first: with Panel51's
        ' 10-pixel side padding it sits at 447-10-66=371, and the Fill text box takes what
        ' remains, x=10 to 371, width 361.
        Me.Panel51.Controls.Add(Me.Panel56)
        Me.Panel51.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel51.Location = New System.Drawing.Point(109, 0)
        Me.Panel51.Name = "Panel51"
        Me.Panel51.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel51.Size = New System.Drawing.Size(447, 41)
        Me.Panel51.TabIndex = 14
        '
        'txtWriteTextOpenFilePath
        '
        Me.txtWriteTextOpenFilePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWriteTextOpenFilePath.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWriteTextOpenFilePath.Location = New System.Drawing.Point(10, 10)
        Me.txtWriteTextOpenFilePath.Name = "txtWriteTextOpenFilePath"
        Me.txtWriteTextOpenFilePath.Size = New System.Drawing.Size(361, 27)
        Me.txtWriteTextOpenFilePath.TabIndex = 0
        '
        'Panel56
        '
        Me.Panel56.Controls.Add(Me.btnWriteTextFilePathRef)
        Me.Panel56.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel56.Location = New System.Drawing.Point(371, 10)
        Me.Panel56.Name = "Panel56"
        ' The 10-pixel left padding leaves a gap between the path box and the browse button, and
        ' the button fills the remaining 66-10=56 pixels.
        Me.Panel56.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel56.Size = New System.Drawing.Size(66, 26)
        Me.Panel56.TabIndex = 2
        '
        'btnWriteTextFilePathRef
        '
        Me.btnWriteTextFilePathRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWriteTextFilePathRef.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnWriteTextFilePathRef.Location = New System.Drawing.Point(10, 0)
        Me.btnWriteTextFilePathRef.Name = "btnWriteTextFilePathRef"
        Me.btnWriteTextFilePathRef.Size = New System.Drawing.Size(56, 26)
        Me.btnWriteTextFilePathRef.TabIndex = 1
        Me.btnWriteTextFilePathRef.Text = "参照"
        Me.btnWriteTextFilePathRef.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label48.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label48.Location = New System.Drawing.Point(0, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Padding = New System.Windows.Forms.Padding(10, 13, 5, 5)
        Me.Label48.Size = New System.Drawing.Size(109, 41)
        Me.Label48.TabIndex = 3
        Me.Label48.Text = "出力ファイル"
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.Color.Gray
        Me.Label60.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label60.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label60.Location = New System.Drawing.Point(0, 0)
        Me.Label60.Name = "Label60"
        Me.Label60.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label60.Size = New System.Drawing.Size(556, 18)
        Me.Label60.TabIndex = 3
        Me.Label60.Text = "テキストファイル書き込みオープン"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboWriteTextOpenEncoding
        '
        Me.cboWriteTextOpenEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWriteTextOpenEncoding.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboWriteTextOpenEncoding.FormattingEnabled = True
        ' This combo was added to Panel57 earlier, and its absolute x=119 places it beside
        ' Label49, which spans x=10 to 120 when docked.
        Me.cboWriteTextOpenEncoding.Location = New System.Drawing.Point(119, 10)
        Me.cboWriteTextOpenEncoding.Name = "cboWriteTextOpenEncoding"
        Me.cboWriteTextOpenEncoding.Size = New System.Drawing.Size(98, 28)
        Me.cboWriteTextOpenEncoding.TabIndex = 1
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelWriteTextOpen)

        ' Layout resumes only after the panel is inside SplitContainer1.Panel2, so the docked rows
        ' are arranged once against their final parent; ResumeLayout(False) skips the immediate
        ' pass, and PerformLayout then runs it.
        Me.PanelWriteTextOpen.ResumeLayout(False)
        Me.PanelWriteTextOpen.PerformLayout()
        Me.Panel60.ResumeLayout(False)
        Me.Panel60.PerformLayout()
        Me.Panel57.ResumeLayout(False)
        Me.Panel57.PerformLayout()
        Me.Panel48.ResumeLayout(False)
        Me.Panel51.ResumeLayout(False)
        Me.Panel51.PerformLayout()
        Me.Panel56.ResumeLayout(False)
        ' The form's own layout resumes last, which pairs with the SuspendLayout on the form at
        ' the start.
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' These fields hold the controls of the annotation-fetch panel. WithEvents lets handlers
    ''' attach through Handles clauses, and assigning a new control to one of these fields moves
    ''' those handlers to it.
    ''' </summary>
    Friend WithEvents PanelXdwGetAnnotation As Panel
    Friend WithEvents Panel146 As Panel
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents livXdwGetAnnotationList As ListView
    Friend WithEvents Panel152 As Panel
    Friend WithEvents btnXdwGetAnnotationDelete As Button
    Friend WithEvents btnXdwGetAnnotationAdd As Button
    Friend WithEvents Panel139 As Panel
    Friend WithEvents txtXdwGetAnnotationPage As TextBox
    Friend WithEvents Label113 As Label
    Friend WithEvents Panel141 As Panel
    Friend WithEvents Panel142 As Panel
    Friend WithEvents cboXdwGetAnnotationOpenReference As ComboBox
    Friend WithEvents Label108 As Label
    Friend WithEvents Label109 As Label
    Friend WithEvents XdwGetAnnotationPanel20 As Panel
    Friend WithEvents XdwGetAnnotationGroupBox12 As GroupBox
    Friend WithEvents XdwGetAnnotationPanel21 As Panel
    Friend WithEvents txtXdwGetAnnotationSplitData As TextBox
    Friend WithEvents XdwGetAnnotationLabel30 As Label
    Friend WithEvents chkXdwGetAnnotationSplitMark As CheckBox
    Friend WithEvents PanelGetXdwAnnotation2 As Panel
    Friend WithEvents Panel147 As Panel
    Friend WithEvents XdwAnnoPanel2 As Panel
    Friend WithEvents Label117 As Label
    Friend WithEvents cboXdwGetAnnotationOperation As ComboBox
    Friend WithEvents XdwAnnoPanelCondition As Panel
    Friend WithEvents XdwAnnoPanel1 As Panel
    Friend WithEvents Panel148 As Panel
    Friend WithEvents txtXdwGetAnnotationValue As TextBox
    Friend WithEvents Label114 As Label
    Friend WithEvents Panel149 As Panel
    Friend WithEvents cboXdwGetAnnotationSign As ComboBox
    Friend WithEvents Label115 As Label
    Friend WithEvents Panel150 As Panel
    Friend WithEvents cboXdwGetAnnotationAttribute As ComboBox
End Class
