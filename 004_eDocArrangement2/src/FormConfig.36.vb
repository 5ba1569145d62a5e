' Builds the mail-server page of the settings form: it creates every control on the page, nests
' them in docked and fixed-position panels, and attaches the finished page to the second pane of
' SplitContainer1. The page stacks three bands from top to bottom. The first holds a gray header
' and the SMTP server, port and security rows. The second is a group box of SMTP-authentication
' fields. The third is a test-send section with To, From, Subject and Body fields and a send
' button. The method runs in three phases: it creates all controls, suspends layout on each
' container while properties and child lists are set, then resumes layout at the end so docking is
' computed once every size is known.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects PanelMailServer and SplitContainer1 to exist before it runs, because it calls
    ''' SuspendLayout on the first and adds to the second without creating either; a field still
    ''' Nothing would throw a NullReferenceException. It attaches no event handlers, loads no saved
    ''' values, and adds no items to either combo box.
    ''' </summary>
    Private Sub CreatePanelMailServer()
        ' All controls are instantiated before any property is set because the property blocks
        ' below reach controls in an order unrelated to creation. For example, Panel99 adds
        ' Panel122 long before Panel122's own block, and setting a property on a field that is
        ' still Nothing would throw.
        Me.MailServerPanel66 = New System.Windows.Forms.Panel()
        Me.MailServerPanel74 = New System.Windows.Forms.Panel()
        Me.MailServerPanel75 = New System.Windows.Forms.Panel()
        Me.txtMailServerTestBody = New System.Windows.Forms.TextBox()
        Me.MailServerLabel52 = New System.Windows.Forms.Label()
        Me.MailServerPanel76 = New System.Windows.Forms.Panel()
        Me.btnMailServerTestSend = New System.Windows.Forms.Button()
        Me.MailServerPanel72 = New System.Windows.Forms.Panel()
        Me.MailServerPanel73 = New System.Windows.Forms.Panel()
        Me.txtMailServerTestSubject = New System.Windows.Forms.TextBox()
        Me.MailServerLabel51 = New System.Windows.Forms.Label()
        Me.MailServerPanel70 = New System.Windows.Forms.Panel()
        Me.MailServerPanel71 = New System.Windows.Forms.Panel()
        Me.txtMailServerTestFrom = New System.Windows.Forms.TextBox()
        Me.MailServerLabel50 = New System.Windows.Forms.Label()
        Me.MailServerPanel68 = New System.Windows.Forms.Panel()
        Me.MailServerPanel69 = New System.Windows.Forms.Panel()
        Me.txtMailServerTestTo = New System.Windows.Forms.TextBox()
        Me.MailServerLabel49 = New System.Windows.Forms.Label()
        Me.MailServerPanel67 = New System.Windows.Forms.Panel()
        Me.MailServerLabel30 = New System.Windows.Forms.Label()
        Me.MailServerPanel95 = New System.Windows.Forms.Panel()
        Me.MailServerGroupBox8 = New System.Windows.Forms.GroupBox()
        Me.MailServerPanel99 = New System.Windows.Forms.Panel()
        Me.MailServerPanel100 = New System.Windows.Forms.Panel()
        Me.cboMailServerSmtpAuthMode = New System.Windows.Forms.ComboBox()
        Me.MailServerPanel96 = New System.Windows.Forms.Panel()
        Me.MailServerPanel98 = New System.Windows.Forms.Panel()
        Me.txtMailServerSmtpAuthPassword = New System.Windows.Forms.TextBox()
        Me.MailServerPanel97 = New System.Windows.Forms.Panel()
        Me.txtMailServerSmtpAuthUser = New System.Windows.Forms.TextBox()
        Me.lblMailServerSmtpAuthUser = New System.Windows.Forms.Label()
        Me.chkMailServerSmtpAuth = New System.Windows.Forms.CheckBox()
        Me.MailServerPanel1 = New System.Windows.Forms.Panel()
        Me.chkMailServerNoCheckHost = New System.Windows.Forms.CheckBox()
        Me.cboMailServerSecureType = New System.Windows.Forms.ComboBox()
        Me.MailServerLabel53 = New System.Windows.Forms.Label()
        Me.MailServerPanel94 = New System.Windows.Forms.Panel()
        Me.txtMailServerSmtpPort = New System.Windows.Forms.TextBox()
        Me.MailServerLabel72 = New System.Windows.Forms.Label()
        Me.MailServerPanel82 = New System.Windows.Forms.Panel()
        Me.MailServerPanel91 = New System.Windows.Forms.Panel()
        Me.txtMailServerSmtpServer = New System.Windows.Forms.TextBox()
        Me.MailServerLabel40 = New System.Windows.Forms.Label()
        Me.MailServerPanel83 = New System.Windows.Forms.Panel()
        Me.MailServerLabel39 = New System.Windows.Forms.Label()
        Me.btnMailServerRefCryptoFile = New System.Windows.Forms.Button()
        Me.chkMailServerUseCryptFile = New System.Windows.Forms.CheckBox()
        Me.txtMailServerSmtpAuthPasswordFile = New System.Windows.Forms.TextBox()
        Me.MailServerPanel120 = New System.Windows.Forms.Panel()
        Me.lblMailServerSmtpAuthMode = New System.Windows.Forms.Label()
        Me.lblMailServerSmtpAuthPassword = New System.Windows.Forms.Label()
        Me.MailServerPanel121 = New System.Windows.Forms.Panel()
        Me.MailServerPanelRefCryptoFile = New System.Windows.Forms.Panel()
        Me.MailServerPanel122 = New System.Windows.Forms.Panel()
        ' Layout is suspended on every container before children are added and docked, so WinForms
        ' does not redo docking after each Add or size change. Each suspension here is matched by
        ' a ResumeLayout at the end of the method.
        Me.PanelMailServer.SuspendLayout()
        Me.MailServerPanel66.SuspendLayout()
        Me.MailServerPanel74.SuspendLayout()
        Me.MailServerPanel75.SuspendLayout()
        Me.MailServerPanel76.SuspendLayout()
        Me.MailServerPanel72.SuspendLayout()
        Me.MailServerPanel73.SuspendLayout()
        Me.MailServerPanel70.SuspendLayout()
        Me.MailServerPanel71.SuspendLayout()
        Me.MailServerPanel68.SuspendLayout()
        Me.MailServerPanel69.SuspendLayout()
        Me.MailServerPanel67.SuspendLayout()
        Me.MailServerPanel95.SuspendLayout()
        Me.MailServerGroupBox8.SuspendLayout()
        Me.MailServerPanel99.SuspendLayout()
        Me.MailServerPanel100.SuspendLayout()
        Me.MailServerPanel96.SuspendLayout()
        Me.MailServerPanel98.SuspendLayout()
        Me.MailServerPanel97.SuspendLayout()
        Me.MailServerPanel1.SuspendLayout()
        Me.MailServerPanel94.SuspendLayout()
        Me.MailServerPanel82.SuspendLayout()
        Me.MailServerPanel91.SuspendLayout()
        Me.MailServerPanel120.SuspendLayout()
        Me.MailServerPanel121.SuspendLayout()
        Me.MailServerPanelRefCryptoFile.SuspendLayout()
        Me.MailServerPanel122.SuspendLayout()
        ' Suspends the form itself too; this pairs with the final Me.ResumeLayout.
        Me.SuspendLayout()
        '
        'PanelMailServer
        '
        Me.PanelMailServer.Controls.Add(Me.MailServerPanel66)
        ' Docked children are laid out from the last one added back to the first, so the order of
        ' these Add calls sets the vertical stacking. Label39, added last, takes y=0..18. Panel83
        ' collapses to 0 high at 18, Panel82 takes 18..54, Panel1 takes 54..111, and Panel95 takes
        ' 111..242. Panel66, docked Fill, gets the remaining 454-242=212. These are exactly the
        ' Location values written below, and reordering these lines moves the bands.
        Me.PanelMailServer.Controls.Add(Me.MailServerPanel95)
        Me.PanelMailServer.Controls.Add(Me.MailServerPanel1)
        Me.PanelMailServer.Controls.Add(Me.MailServerPanel82)
        Me.PanelMailServer.Controls.Add(Me.MailServerPanel83)
        Me.PanelMailServer.Controls.Add(Me.MailServerLabel39)
        ' The page gets a fixed location and size inside Panel2 and no Dock or Anchor setting in
        ' this method.
        Me.PanelMailServer.Location = New System.Drawing.Point(114, 12)
        Me.PanelMailServer.Name = "PanelMailServer"
        Me.PanelMailServer.Size = New System.Drawing.Size(572, 454)
        Me.PanelMailServer.TabIndex = 20
        '
        'MailServerPanel66
        '
        Me.MailServerPanel66.Controls.Add(Me.MailServerPanel74)
        ' Test-send section. Its 10-pixel left and right padding narrows every child to
        ' 572-20=552. By the reverse-Add rule, Panel67 takes 0..21, the To row 21..56, From 56..91
        ' and Subject 91..126. The button row docks Bottom at 212-31=181, and the Body row fills
        ' the 55 pixels left between 126 and 181.
        Me.MailServerPanel66.Controls.Add(Me.MailServerPanel76)
        Me.MailServerPanel66.Controls.Add(Me.MailServerPanel72)
        Me.MailServerPanel66.Controls.Add(Me.MailServerPanel70)
        Me.MailServerPanel66.Controls.Add(Me.MailServerPanel68)
        Me.MailServerPanel66.Controls.Add(Me.MailServerPanel67)
        Me.MailServerPanel66.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerPanel66.Location = New System.Drawing.Point(0, 242)
        Me.MailServerPanel66.Name = "MailServerPanel66"
        Me.MailServerPanel66.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.MailServerPanel66.Size = New System.Drawing.Size(572, 212)
        Me.MailServerPanel66.TabIndex = 19
        '
        'MailServerPanel74
        '
        Me.MailServerPanel74.Controls.Add(Me.MailServerPanel75)
        ' Body row: the label docks Left at 73 pixels and the Fill panel takes the rest,
        ' 552-73=479 wide. Being Fill, this is the only row of the section whose height changes
        ' when Panel66's height changes.
        Me.MailServerPanel74.Controls.Add(Me.MailServerLabel52)
        Me.MailServerPanel74.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerPanel74.Location = New System.Drawing.Point(10, 126)
        Me.MailServerPanel74.Name = "MailServerPanel74"
        Me.MailServerPanel74.Size = New System.Drawing.Size(552, 55)
        Me.MailServerPanel74.TabIndex = 23
        '
        'MailServerPanel75
        '
        Me.MailServerPanel75.Controls.Add(Me.txtMailServerTestBody)
        ' Padding 10,5,10,5 insets the docked text box to 479-20=459 wide by 55-10=45 high, the
        ' size written on txtMailServerTestBody.
        Me.MailServerPanel75.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerPanel75.Location = New System.Drawing.Point(73, 0)
        Me.MailServerPanel75.Name = "MailServerPanel75"
        Me.MailServerPanel75.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.MailServerPanel75.Size = New System.Drawing.Size(479, 55)
        Me.MailServerPanel75.TabIndex = 14
        '
        'txtMailServerTestBody
        '
        Me.txtMailServerTestBody.Dock = System.Windows.Forms.DockStyle.Fill
        ' Every text box, label, button and combo box on this page uses this 9.75 pt font with GDI
        ' character set 128; only the three check boxes use 9 pt.
        Me.txtMailServerTestBody.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerTestBody.Location = New System.Drawing.Point(10, 5)
        ' Multiline with a vertical scroll bar lets the body hold several lines inside its
        ' 45-pixel height; the other three test fields are single-line.
        Me.txtMailServerTestBody.Multiline = True
        Me.txtMailServerTestBody.Name = "txtMailServerTestBody"
        Me.txtMailServerTestBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMailServerTestBody.Size = New System.Drawing.Size(459, 45)
        Me.txtMailServerTestBody.TabIndex = 0
        '
        'MailServerLabel52
        '
        Me.MailServerLabel52.Dock = System.Windows.Forms.DockStyle.Left
        ' Row labels in this section are a fixed 73 pixels wide rather than AutoSize, so all four
        ' input columns start at the same x whatever each label's text measures.
        Me.MailServerLabel52.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel52.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel52.Name = "MailServerLabel52"
        Me.MailServerLabel52.Padding = New System.Windows.Forms.Padding(10, 8, 10, 5)
        Me.MailServerLabel52.Size = New System.Drawing.Size(73, 55)
        Me.MailServerLabel52.TabIndex = 3
        Me.MailServerLabel52.Text = "本文"
        '
        'MailServerPanel76
        '
        Me.MailServerPanel76.Controls.Add(Me.btnMailServerTestSend)
        ' The 82-pixel left padding pushes the Left-docked button to x=82, close to the text
        ' boxes, which begin at 73+10=83 within each row.
        Me.MailServerPanel76.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MailServerPanel76.Location = New System.Drawing.Point(10, 181)
        Me.MailServerPanel76.Name = "MailServerPanel76"
        Me.MailServerPanel76.Padding = New System.Windows.Forms.Padding(82, 0, 0, 0)
        Me.MailServerPanel76.Size = New System.Drawing.Size(552, 31)
        ' Row TabIndex values 20, 21, 22, 23 and 24 (To, From, Subject, Body, this row) make Tab
        ' move down the section in visual order. Panel67 holds only a label, so its 0 gives no
        ' focus stop.
        Me.MailServerPanel76.TabIndex = 24
        '
        'btnMailServerTestSend
        '
        Me.btnMailServerTestSend.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnMailServerTestSend.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMailServerTestSend.Location = New System.Drawing.Point(82, 0)
        Me.btnMailServerTestSend.Name = "btnMailServerTestSend"
        Me.btnMailServerTestSend.Size = New System.Drawing.Size(100, 31)
        Me.btnMailServerTestSend.TabIndex = 1
        Me.btnMailServerTestSend.Text = "送信..."
        Me.btnMailServerTestSend.UseVisualStyleBackColor = True
        '
        'MailServerPanel72
        '
        Me.MailServerPanel72.Controls.Add(Me.MailServerPanel73)
        ' Subject row, shaped like the To and From rows: a 73-pixel label docked Left and a
        ' 479-wide panel docked Top holding a 27-pixel single-line text box at y=5.
        Me.MailServerPanel72.Controls.Add(Me.MailServerLabel51)
        Me.MailServerPanel72.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel72.Location = New System.Drawing.Point(10, 91)
        Me.MailServerPanel72.Name = "MailServerPanel72"
        Me.MailServerPanel72.Size = New System.Drawing.Size(552, 35)
        Me.MailServerPanel72.TabIndex = 22
        '
        'MailServerPanel73
        '
        Me.MailServerPanel73.Controls.Add(Me.txtMailServerTestSubject)
        ' Docked Top rather than Fill. Because it is added before the label, the label docks Left
        ' first and this panel starts at x=73.
        Me.MailServerPanel73.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel73.Location = New System.Drawing.Point(73, 0)
        Me.MailServerPanel73.Name = "MailServerPanel73"
        Me.MailServerPanel73.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.MailServerPanel73.Size = New System.Drawing.Size(479, 35)
        Me.MailServerPanel73.TabIndex = 14
        '
        'txtMailServerTestSubject
        '
        Me.txtMailServerTestSubject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMailServerTestSubject.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerTestSubject.Location = New System.Drawing.Point(10, 5)
        Me.txtMailServerTestSubject.Name = "txtMailServerTestSubject"
        Me.txtMailServerTestSubject.Size = New System.Drawing.Size(459, 27)
        Me.txtMailServerTestSubject.TabIndex = 0
        '
        'MailServerLabel51
        '
        Me.MailServerLabel51.Dock = System.Windows.Forms.DockStyle.Left
        ' Padding 10,8,10,5 starts the label text 8 pixels down, near the 5-pixel offset of the
        ' text box in the neighbouring panel.
        Me.MailServerLabel51.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel51.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel51.Name = "MailServerLabel51"
        Me.MailServerLabel51.Padding = New System.Windows.Forms.Padding(10, 8, 10, 5)
        Me.MailServerLabel51.Size = New System.Drawing.Size(73, 35)
        Me.MailServerLabel51.TabIndex = 3
        Me.MailServerLabel51.Text = "件名"
        '
        'MailServerPanel70
        '
        Me.MailServerPanel70.Controls.Add(Me.MailServerPanel71)
        ' From row; it sits at y=56 because the 21-pixel header and the 35-pixel To row are docked
        ' above it.
        Me.MailServerPanel70.Controls.Add(Me.MailServerLabel50)
        Me.MailServerPanel70.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel70.Location = New System.Drawing.Point(10, 56)
        Me.MailServerPanel70.Name = "MailServerPanel70"
        Me.MailServerPanel70.Size = New System.Drawing.Size(552, 35)
        Me.MailServerPanel70.TabIndex = 21
        '
        'MailServerPanel71
        '
        Me.MailServerPanel71.Controls.Add(Me.txtMailServerTestFrom)
        Me.MailServerPanel71.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel71.Location = New System.Drawing.Point(73, 0)
        Me.MailServerPanel71.Name = "MailServerPanel71"
        Me.MailServerPanel71.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.MailServerPanel71.Size = New System.Drawing.Size(479, 35)
        Me.MailServerPanel71.TabIndex = 14
        '
        'txtMailServerTestFrom
        '
        Me.txtMailServerTestFrom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMailServerTestFrom.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerTestFrom.Location = New System.Drawing.Point(10, 5)
        Me.txtMailServerTestFrom.Name = "txtMailServerTestFrom"
        Me.txtMailServerTestFrom.Size = New System.Drawing.Size(459, 27)
        Me.txtMailServerTestFrom.TabIndex = 0
        '
        'MailServerLabel50
        '
        Me.MailServerLabel50.Dock = System.Windows.Forms.DockStyle.Left
        Me.MailServerLabel50.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel50.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel50.Name = "MailServerLabel50"
        Me.MailServerLabel50.Padding = New System.Windows.Forms.Padding(10, 8, 10, 5)
        Me.MailServerLabel50.Size = New System.Drawing.Size(73, 35)
        Me.MailServerLabel50.TabIndex = 3
        Me.MailServerLabel50.Text = "送信元"
        '
        'MailServerPanel68
        '
        Me.MailServerPanel68.Controls.Add(Me.MailServerPanel69)
        ' To row, directly under the 21-pixel header, so its Location is y=21.
        Me.MailServerPanel68.Controls.Add(Me.MailServerLabel49)
        Me.MailServerPanel68.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel68.Location = New System.Drawing.Point(10, 21)
        Me.MailServerPanel68.Name = "MailServerPanel68"
        Me.MailServerPanel68.Size = New System.Drawing.Size(552, 35)
        Me.MailServerPanel68.TabIndex = 20
        '
        'MailServerPanel69
        '
        Me.MailServerPanel69.Controls.Add(Me.txtMailServerTestTo)
        Me.MailServerPanel69.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel69.Location = New System.Drawing.Point(73, 0)
        Me.MailServerPanel69.Name = "MailServerPanel69"
        Me.MailServerPanel69.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.MailServerPanel69.Size = New System.Drawing.Size(479, 35)
        Me.MailServerPanel69.TabIndex = 14
        '
        'txtMailServerTestTo
        '
        Me.txtMailServerTestTo.Dock = System.Windows.Forms.DockStyle.Fill
        ' Each test text box is TabIndex 0 inside its own padded panel, so the focus order between
        ' fields is decided by the row panels' TabIndex values.
        Me.txtMailServerTestTo.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerTestTo.Location = New System.Drawing.Point(10, 5)
        Me.txtMailServerTestTo.Name = "txtMailServerTestTo"
        Me.txtMailServerTestTo.Size = New System.Drawing.Size(459, 27)
        Me.txtMailServerTestTo.TabIndex = 0
        '
        'MailServerLabel49
        '
        Me.MailServerLabel49.Dock = System.Windows.Forms.DockStyle.Left
        Me.MailServerLabel49.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel49.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel49.Name = "MailServerLabel49"
        Me.MailServerLabel49.Padding = New System.Windows.Forms.Padding(10, 8, 10, 5)
        Me.MailServerLabel49.Size = New System.Drawing.Size(73, 35)
        Me.MailServerLabel49.TabIndex = 3
        Me.MailServerLabel49.Text = "宛先"
        '
        'MailServerPanel67
        '
        Me.MailServerPanel67.Controls.Add(Me.MailServerLabel30)
        ' Header strip 21 high holding an 18-high label, which leaves 3 pixels before the To row.
        Me.MailServerPanel67.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel67.Location = New System.Drawing.Point(10, 0)
        Me.MailServerPanel67.Name = "MailServerPanel67"
        Me.MailServerPanel67.Size = New System.Drawing.Size(552, 21)
        Me.MailServerPanel67.TabIndex = 0
        '
        'MailServerLabel30
        '
        Me.MailServerLabel30.BackColor = System.Drawing.Color.Gray
        ' A gray, 18-high header styled like Label39 at the top of the page; its text notes that
        ' macros are not expanded in a test send.
        Me.MailServerLabel30.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerLabel30.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel30.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel30.Name = "MailServerLabel30"
        Me.MailServerLabel30.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.MailServerLabel30.Size = New System.Drawing.Size(552, 18)
        Me.MailServerLabel30.TabIndex = 12
        Me.MailServerLabel30.Text = "テスト送信 (テスト送信はマクロの展開が行われません。)"
        Me.MailServerLabel30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MailServerPanel95
        '
        Me.MailServerPanel95.Controls.Add(Me.MailServerGroupBox8)
        ' Authentication band: the 10-pixel side padding gives the Top-docked group box 572-20=552
        ' of width at x=10.
        Me.MailServerPanel95.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel95.Location = New System.Drawing.Point(0, 111)
        Me.MailServerPanel95.Name = "MailServerPanel95"
        Me.MailServerPanel95.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.MailServerPanel95.Size = New System.Drawing.Size(572, 131)
        Me.MailServerPanel95.TabIndex = 16
        '
        'MailServerGroupBox8
        '
        Me.MailServerGroupBox8.Controls.Add(Me.MailServerPanel120)
        ' The group box has no Text. chkMailServerSmtpAuth is added last and not docked, so
        ' docking ignores it and it stays at (11,-4) over the top frame. The three docked rows
        ' stack from the box's display area: Panel96 at y=15 (31 high), Panel99 at 15+31=46 (35
        ' high), and Panel120 at 46+35=81, ending at 115 inside the 126-pixel box.
        Me.MailServerGroupBox8.Controls.Add(Me.MailServerPanel99)
        Me.MailServerGroupBox8.Controls.Add(Me.MailServerPanel96)
        Me.MailServerGroupBox8.Controls.Add(Me.chkMailServerSmtpAuth)
        Me.MailServerGroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerGroupBox8.Location = New System.Drawing.Point(10, 0)
        Me.MailServerGroupBox8.Name = "MailServerGroupBox8"
        Me.MailServerGroupBox8.Size = New System.Drawing.Size(552, 126)
        Me.MailServerGroupBox8.TabIndex = 15
        ' The group box itself is not a tab stop. Its children take focus by TabIndex: the check
        ' box at 0, then the user row at 15, the password row at 18, and the auth-mode row at 19.
        Me.MailServerGroupBox8.TabStop = False
        '
        'MailServerPanel99
        '
        Me.MailServerPanel99.Controls.Add(Me.MailServerPanel98)
        ' Password row, again docked from the last Add. Panel121 docks Right at 546-166=380, and
        ' PanelRefCryptoFile docks Right beside it at 380-74=306. Panel122 docks Left with 82
        ' pixels, and Panel98 fills the 306-82=224 pixels between. Changing an Add order or a
        ' width shifts every one of these values.
        Me.MailServerPanel99.Controls.Add(Me.MailServerPanel122)
        Me.MailServerPanel99.Controls.Add(Me.MailServerPanelRefCryptoFile)
        Me.MailServerPanel99.Controls.Add(Me.MailServerPanel121)
        Me.MailServerPanel99.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel99.Location = New System.Drawing.Point(3, 46)
        Me.MailServerPanel99.Name = "MailServerPanel99"
        Me.MailServerPanel99.Size = New System.Drawing.Size(546, 35)
        Me.MailServerPanel99.TabIndex = 18
        '
        'MailServerPanel100
        '
        Me.MailServerPanel100.Controls.Add(Me.cboMailServerSmtpAuthMode)
        ' Placed at a fixed x=80 rather than docked, so its position does not follow the AutoSize
        ' label to its left if that label's width changes.
        Me.MailServerPanel100.Location = New System.Drawing.Point(80, 0)
        Me.MailServerPanel100.Name = "MailServerPanel100"
        Me.MailServerPanel100.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.MailServerPanel100.Size = New System.Drawing.Size(190, 41)
        Me.MailServerPanel100.TabIndex = 18
        '
        'cboMailServerSmtpAuthMode
        '
        Me.cboMailServerSmtpAuthMode.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList limits the value to entries in Items, and this method adds none. Fill
        ' inside 10,5,10,5 padding gives 190-20=170 of width.
        Me.cboMailServerSmtpAuthMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMailServerSmtpAuthMode.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboMailServerSmtpAuthMode.FormattingEnabled = True
        Me.cboMailServerSmtpAuthMode.Location = New System.Drawing.Point(10, 5)
        Me.cboMailServerSmtpAuthMode.Name = "cboMailServerSmtpAuthMode"
        Me.cboMailServerSmtpAuthMode.Size = New System.Drawing.Size(170, 28)
        Me.cboMailServerSmtpAuthMode.TabIndex = 3
        '
        'MailServerPanel96
        '
        Me.MailServerPanel96.Controls.Add(Me.MailServerPanel97)
        ' User-name row: the AutoSize label docks Left and measures 81 wide, so the Fill panel
        ' starts at x=81 and takes 546-81=465. The text box inside, with 10-pixel side padding, is
        ' 445 wide. A longer label text would widen the label and narrow the box.
        Me.MailServerPanel96.Controls.Add(Me.lblMailServerSmtpAuthUser)
        Me.MailServerPanel96.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel96.Location = New System.Drawing.Point(3, 15)
        Me.MailServerPanel96.Name = "MailServerPanel96"
        Me.MailServerPanel96.Size = New System.Drawing.Size(546, 31)
        Me.MailServerPanel96.TabIndex = 15
        '
        'MailServerPanel98
        '
        Me.MailServerPanel98.Controls.Add(Me.txtMailServerSmtpAuthPasswordFile)
        ' Holds the password box and the password-file box side by side. Neither is docked, so
        ' both keep the 42-pixel width set below however wide this 224-pixel Fill panel is.
        ' TabIndex 0 and 1 put the password box before the file box.
        Me.MailServerPanel98.Controls.Add(Me.txtMailServerSmtpAuthPassword)
        Me.MailServerPanel98.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerPanel98.Location = New System.Drawing.Point(82, 0)
        Me.MailServerPanel98.Name = "MailServerPanel98"
        Me.MailServerPanel98.Padding = New System.Windows.Forms.Padding(8, 5, 5, 5)
        Me.MailServerPanel98.Size = New System.Drawing.Size(224, 35)
        Me.MailServerPanel98.TabIndex = 16
        '
        'txtMailServerSmtpAuthPassword
        '
        Me.txtMailServerSmtpAuthPassword.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerSmtpAuthPassword.Location = New System.Drawing.Point(9, 4)
        Me.txtMailServerSmtpAuthPassword.Name = "txtMailServerSmtpAuthPassword"
        Me.txtMailServerSmtpAuthPassword.Size = New System.Drawing.Size(42, 27)
        Me.txtMailServerSmtpAuthPassword.TabIndex = 0
        ' UseSystemPasswordChar shows the system mask glyph for each typed character; the Text
        ' property still returns the typed string.
        Me.txtMailServerSmtpAuthPassword.UseSystemPasswordChar = True
        '
        'MailServerPanel97
        '
        Me.MailServerPanel97.Controls.Add(Me.txtMailServerSmtpAuthUser)
        Me.MailServerPanel97.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailServerPanel97.Location = New System.Drawing.Point(81, 0)
        Me.MailServerPanel97.Name = "MailServerPanel97"
        Me.MailServerPanel97.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.MailServerPanel97.Size = New System.Drawing.Size(465, 31)
        Me.MailServerPanel97.TabIndex = 14
        '
        'txtMailServerSmtpAuthUser
        '
        Me.txtMailServerSmtpAuthUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMailServerSmtpAuthUser.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerSmtpAuthUser.Location = New System.Drawing.Point(10, 0)
        Me.txtMailServerSmtpAuthUser.Name = "txtMailServerSmtpAuthUser"
        Me.txtMailServerSmtpAuthUser.Size = New System.Drawing.Size(445, 27)
        Me.txtMailServerSmtpAuthUser.TabIndex = 0
        '
        'lblMailServerSmtpAuthUser
        '
        Me.lblMailServerSmtpAuthUser.AutoSize = True
        Me.lblMailServerSmtpAuthUser.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMailServerSmtpAuthUser.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMailServerSmtpAuthUser.Location = New System.Drawing.Point(0, 0)
        Me.lblMailServerSmtpAuthUser.Name = "lblMailServerSmtpAuthUser"
        Me.lblMailServerSmtpAuthUser.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.lblMailServerSmtpAuthUser.Size = New System.Drawing.Size(81, 30)
        Me.lblMailServerSmtpAuthUser.TabIndex = 3
        Me.lblMailServerSmtpAuthUser.Text = "ユーザ名"
        '
        'chkMailServerSmtpAuth
        '
        Me.chkMailServerSmtpAuth.AutoSize = True
        ' The 9 pt font and AutoSize size it to 144x22. With no Dock it keeps its fixed spot on
        ' the group box's top edge, where the missing caption would be.
        Me.chkMailServerSmtpAuth.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMailServerSmtpAuth.Location = New System.Drawing.Point(11, -4)
        Me.chkMailServerSmtpAuth.Name = "chkMailServerSmtpAuth"
        Me.chkMailServerSmtpAuth.Size = New System.Drawing.Size(144, 22)
        Me.chkMailServerSmtpAuth.TabIndex = 0
        Me.chkMailServerSmtpAuth.Text = "SMTP認証を使用する"
        Me.chkMailServerSmtpAuth.UseVisualStyleBackColor = True
        '
        'MailServerPanel1
        '
        Me.MailServerPanel1.Controls.Add(Me.chkMailServerNoCheckHost)
        ' This row mixes layouts: only Label72 is docked (Left, 68 wide). The port panel, security
        ' label, security combo and host-check box sit at fixed points. The port panel is at
        ' x=116, not 68, which lines it up with the server text box above, where Label40 is 116
        ' wide.
        Me.MailServerPanel1.Controls.Add(Me.cboMailServerSecureType)
        Me.MailServerPanel1.Controls.Add(Me.MailServerLabel53)
        Me.MailServerPanel1.Controls.Add(Me.MailServerPanel94)
        Me.MailServerPanel1.Controls.Add(Me.MailServerLabel72)
        Me.MailServerPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel1.Location = New System.Drawing.Point(0, 54)
        Me.MailServerPanel1.Name = "MailServerPanel1"
        Me.MailServerPanel1.Size = New System.Drawing.Size(572, 57)
        ' 57 high so the host-check box at y=35, which is 22 high, ends exactly at the bottom
        ' edge: 35+22=57.
        Me.MailServerPanel1.TabIndex = 15
        '
        'chkMailServerNoCheckHost
        '
        Me.chkMailServerNoCheckHost.AutoSize = True
        ' Tab order in this row is port panel 0, security combo 1, then this check box 2; the
        ' labels at 3 and 15 never take focus.
        Me.chkMailServerNoCheckHost.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMailServerNoCheckHost.Location = New System.Drawing.Point(280, 35)
        Me.chkMailServerNoCheckHost.Name = "chkMailServerNoCheckHost"
        Me.chkMailServerNoCheckHost.Size = New System.Drawing.Size(195, 22)
        Me.chkMailServerNoCheckHost.TabIndex = 2
        Me.chkMailServerNoCheckHost.Text = "証明書のホスト名を検証しない"
        Me.chkMailServerNoCheckHost.UseVisualStyleBackColor = True
        '
        'cboMailServerSecureType
        '
        Me.cboMailServerSecureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ' DropDownList, so only listed entries can be chosen; at x=280 it shares its left edge
        ' with the host-check box beneath it.
        Me.cboMailServerSecureType.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboMailServerSecureType.FormattingEnabled = True
        Me.cboMailServerSecureType.Location = New System.Drawing.Point(280, 6)
        Me.cboMailServerSecureType.Name = "cboMailServerSecureType"
        Me.cboMailServerSecureType.Size = New System.Drawing.Size(155, 28)
        Me.cboMailServerSecureType.TabIndex = 1
        '
        'MailServerLabel53
        '
        Me.MailServerLabel53.AutoSize = True
        ' AutoSize but fixed in place, so a longer text would grow the label rightward toward the
        ' combo at x=280 rather than moving the combo; today it ends at 191+87=278.
        Me.MailServerLabel53.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel53.Location = New System.Drawing.Point(191, 2)
        Me.MailServerLabel53.Name = "MailServerLabel53"
        Me.MailServerLabel53.Padding = New System.Windows.Forms.Padding(0, 10, 0, 5)
        Me.MailServerLabel53.Size = New System.Drawing.Size(87, 35)
        Me.MailServerLabel53.TabIndex = 15
        Me.MailServerLabel53.Text = "セキュリティ"
        '
        'MailServerPanel94
        '
        Me.MailServerPanel94.Controls.Add(Me.txtMailServerSmtpPort)
        ' Padding 10,7,10,5 insets the docked port box to 70-20=50 wide, starting 7 pixels down
        ' rather than the 5 used by the other field panels.
        Me.MailServerPanel94.Location = New System.Drawing.Point(116, 0)
        Me.MailServerPanel94.Name = "MailServerPanel94"
        Me.MailServerPanel94.Padding = New System.Windows.Forms.Padding(10, 7, 10, 5)
        Me.MailServerPanel94.Size = New System.Drawing.Size(70, 41)
        Me.MailServerPanel94.TabIndex = 0
        '
        'txtMailServerSmtpPort
        '
        Me.txtMailServerSmtpPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMailServerSmtpPort.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerSmtpPort.Location = New System.Drawing.Point(10, 7)
        Me.txtMailServerSmtpPort.Name = "txtMailServerSmtpPort"
        Me.txtMailServerSmtpPort.Size = New System.Drawing.Size(50, 27)
        Me.txtMailServerSmtpPort.TabIndex = 0
        ' Right-aligned as for a number; TextBox accepts any characters, and this method adds no
        ' input filtering.
        Me.txtMailServerSmtpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MailServerLabel72
        '
        Me.MailServerLabel72.AutoSize = True
        Me.MailServerLabel72.Dock = System.Windows.Forms.DockStyle.Left
        Me.MailServerLabel72.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel72.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel72.Name = "MailServerLabel72"
        Me.MailServerLabel72.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.MailServerLabel72.Size = New System.Drawing.Size(68, 35)
        Me.MailServerLabel72.TabIndex = 3
        Me.MailServerLabel72.Text = "ポート"
        '
        'MailServerPanel82
        '
        Me.MailServerPanel82.Controls.Add(Me.MailServerPanel91)
        ' Server row: Label40 (AutoSize, 116 wide) is added last, so it docks Left first. Panel91
        ' then docks Top in the remaining 572-116=456 at x=116, and the server text box inside is
        ' 456-20=436 wide.
        Me.MailServerPanel82.Controls.Add(Me.MailServerLabel40)
        Me.MailServerPanel82.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel82.Location = New System.Drawing.Point(0, 18)
        Me.MailServerPanel82.Name = "MailServerPanel82"
        Me.MailServerPanel82.Size = New System.Drawing.Size(572, 36)
        Me.MailServerPanel82.TabIndex = 13
        '
        'MailServerPanel91
        '
        Me.MailServerPanel91.Controls.Add(Me.txtMailServerSmtpServer)
        Me.MailServerPanel91.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel91.Location = New System.Drawing.Point(116, 0)
        Me.MailServerPanel91.Name = "MailServerPanel91"
        Me.MailServerPanel91.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.MailServerPanel91.Size = New System.Drawing.Size(456, 36)
        Me.MailServerPanel91.TabIndex = 14
        '
        'txtMailServerSmtpServer
        '
        Me.txtMailServerSmtpServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMailServerSmtpServer.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailServerSmtpServer.Location = New System.Drawing.Point(10, 5)
        Me.txtMailServerSmtpServer.Name = "txtMailServerSmtpServer"
        Me.txtMailServerSmtpServer.Size = New System.Drawing.Size(436, 27)
        Me.txtMailServerSmtpServer.TabIndex = 0
        '
        'MailServerLabel40
        '
        Me.MailServerLabel40.AutoSize = True
        Me.MailServerLabel40.Dock = System.Windows.Forms.DockStyle.Left
        Me.MailServerLabel40.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel40.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel40.Name = "MailServerLabel40"
        Me.MailServerLabel40.Padding = New System.Windows.Forms.Padding(10, 8, 10, 5)
        Me.MailServerLabel40.Size = New System.Drawing.Size(116, 33)
        Me.MailServerLabel40.TabIndex = 3
        Me.MailServerLabel40.Text = "SMTPサーバー"
        '
        'MailServerPanel83
        '
        Me.MailServerPanel83.AutoSize = True
        ' An AutoSize panel with no children collapses to height 0. It takes no space, so Panel82
        ' starts at the same y=18, directly under the header.
        Me.MailServerPanel83.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel83.Location = New System.Drawing.Point(0, 18)
        Me.MailServerPanel83.Name = "MailServerPanel83"
        Me.MailServerPanel83.Size = New System.Drawing.Size(572, 0)
        Me.MailServerPanel83.TabIndex = 12
        '
        'MailServerLabel39
        '
        Me.MailServerLabel39.BackColor = System.Drawing.Color.Gray
        ' Top header of the page: gray and 18 high, docked first because it is the last control
        ' added to PanelMailServer.
        Me.MailServerLabel39.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerLabel39.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MailServerLabel39.Location = New System.Drawing.Point(0, 0)
        Me.MailServerLabel39.Name = "MailServerLabel39"
        Me.MailServerLabel39.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.MailServerLabel39.Size = New System.Drawing.Size(572, 18)
        Me.MailServerLabel39.TabIndex = 11
        Me.MailServerLabel39.Text = "メールサーバー"
        Me.MailServerLabel39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnMailServerRefCryptoFile
        '
        Me.btnMailServerRefCryptoFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' This block and the two after it belong to the password row but are set up here. Only
        ' Controls.Add decides a control's parent, so the order of property blocks in this method
        ' has no effect on layout. The 68-wide button at x=3 ends at 71 inside its 74-wide panel.
        Me.btnMailServerRefCryptoFile.Location = New System.Drawing.Point(3, 4)
        Me.btnMailServerRefCryptoFile.Name = "btnMailServerRefCryptoFile"
        Me.btnMailServerRefCryptoFile.Size = New System.Drawing.Size(68, 29)
        Me.btnMailServerRefCryptoFile.TabIndex = 17
        Me.btnMailServerRefCryptoFile.Text = "参照..."
        Me.btnMailServerRefCryptoFile.UseVisualStyleBackColor = True
        '
        'chkMailServerUseCryptFile
        '
        Me.chkMailServerUseCryptFile.AutoSize = True
        ' Sits in Panel121, the rightmost 166-pixel slot of the password row. AutoSize with the 9
        ' pt font measures 159 wide, ending at 3+159=162.
        Me.chkMailServerUseCryptFile.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkMailServerUseCryptFile.Location = New System.Drawing.Point(3, 4)
        Me.chkMailServerUseCryptFile.Name = "chkMailServerUseCryptFile"
        Me.chkMailServerUseCryptFile.Size = New System.Drawing.Size(159, 22)
        Me.chkMailServerUseCryptFile.TabIndex = 15
        Me.chkMailServerUseCryptFile.Text = "暗号ファイルを指定する"
        Me.chkMailServerUseCryptFile.UseVisualStyleBackColor = True
        '
        'txtMailServerSmtpAuthPasswordFile
        '
        Me.txtMailServerSmtpAuthPasswordFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' TabIndex 1 puts it after the password box in Panel98. It spans x=58..100, beside the
        ' password box at 9..51, with a 7-pixel gap between.
        Me.txtMailServerSmtpAuthPasswordFile.Location = New System.Drawing.Point(58, 4)
        Me.txtMailServerSmtpAuthPasswordFile.Name = "txtMailServerSmtpAuthPasswordFile"
        Me.txtMailServerSmtpAuthPasswordFile.Size = New System.Drawing.Size(42, 27)
        Me.txtMailServerSmtpAuthPasswordFile.TabIndex = 1
        '
        'MailServerPanel120
        '
        Me.MailServerPanel120.Controls.Add(Me.lblMailServerSmtpAuthMode)
        ' Auth-mode row, the lowest in the group box at y=81: the label docks Left (AutoSize, 71
        ' wide) and Panel100 sits at x=80 beside it.
        Me.MailServerPanel120.Controls.Add(Me.MailServerPanel100)
        Me.MailServerPanel120.Dock = System.Windows.Forms.DockStyle.Top
        Me.MailServerPanel120.Location = New System.Drawing.Point(3, 81)
        Me.MailServerPanel120.Name = "MailServerPanel120"
        Me.MailServerPanel120.Size = New System.Drawing.Size(546, 34)
        Me.MailServerPanel120.TabIndex = 19
        '
        'lblMailServerSmtpAuthMode
        '
        Me.lblMailServerSmtpAuthMode.AutoSize = True
        Me.lblMailServerSmtpAuthMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMailServerSmtpAuthMode.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMailServerSmtpAuthMode.Location = New System.Drawing.Point(0, 0)
        Me.lblMailServerSmtpAuthMode.Name = "lblMailServerSmtpAuthMode"
        Me.lblMailServerSmtpAuthMode.Padding = New System.Windows.Forms.Padding(10, 8, 0, 5)
        Me.lblMailServerSmtpAuthMode.Size = New System.Drawing.Size(71, 33)
        Me.lblMailServerSmtpAuthMode.TabIndex = 4
        Me.lblMailServerSmtpAuthMode.Text = "認証方式"
        '
        'lblMailServerSmtpAuthPassword
        '
        Me.lblMailServerSmtpAuthPassword.AutoSize = True
        ' The label lives in its own fixed 82-wide panel, Panel122, so the password column starts
        ' at x=82 regardless of how wide the AutoSize label measures.
        Me.lblMailServerSmtpAuthPassword.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblMailServerSmtpAuthPassword.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMailServerSmtpAuthPassword.Location = New System.Drawing.Point(0, 0)
        Me.lblMailServerSmtpAuthPassword.Name = "lblMailServerSmtpAuthPassword"
        Me.lblMailServerSmtpAuthPassword.Padding = New System.Windows.Forms.Padding(5, 8, 5, 5)
        Me.lblMailServerSmtpAuthPassword.Size = New System.Drawing.Size(84, 33)
        Me.lblMailServerSmtpAuthPassword.TabIndex = 16
        Me.lblMailServerSmtpAuthPassword.Text = "パスワード"
        '
        'MailServerPanel121
        '
        Me.MailServerPanel121.Controls.Add(Me.chkMailServerUseCryptFile)
        ' The last control added to Panel99, so it is docked first and takes the far-right 166
        ' pixels, from x=380.
        Me.MailServerPanel121.Dock = System.Windows.Forms.DockStyle.Right
        Me.MailServerPanel121.Location = New System.Drawing.Point(380, 0)
        Me.MailServerPanel121.Name = "MailServerPanel121"
        Me.MailServerPanel121.Size = New System.Drawing.Size(166, 35)
        Me.MailServerPanel121.TabIndex = 18
        '
        'MailServerPanelRefCryptoFile
        '
        Me.MailServerPanelRefCryptoFile.Controls.Add(Me.btnMailServerRefCryptoFile)
        ' Docked Right after Panel121, so it lands just to its left at x=306. The button inside is
        ' not docked and keeps its fixed 68x29 size.
        Me.MailServerPanelRefCryptoFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.MailServerPanelRefCryptoFile.Location = New System.Drawing.Point(306, 0)
        Me.MailServerPanelRefCryptoFile.Name = "MailServerPanelRefCryptoFile"
        Me.MailServerPanelRefCryptoFile.Size = New System.Drawing.Size(74, 35)
        Me.MailServerPanelRefCryptoFile.TabIndex = 19
        '
        'MailServerPanel122
        '
        Me.MailServerPanel122.Controls.Add(Me.lblMailServerSmtpAuthPassword)
        ' The 82-wide Left slot puts the password field column at x=82, one pixel right of the
        ' user-name column at x=81.
        Me.MailServerPanel122.Dock = System.Windows.Forms.DockStyle.Left
        Me.MailServerPanel122.Location = New System.Drawing.Point(0, 0)
        Me.MailServerPanel122.Name = "MailServerPanel122"
        Me.MailServerPanel122.Size = New System.Drawing.Size(82, 35)
        Me.MailServerPanel122.TabIndex = 20
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelMailServer)
        ' ResumeLayout(False) ends the suspension begun above without laying out at once, and the
        ' PerformLayout that follows forces the pass for this container. Every container suspended
        ' above is resumed in this block, so removing a control means removing its SuspendLayout
        ' and ResumeLayout lines together.
        Me.PanelMailServer.ResumeLayout(False)
        Me.PanelMailServer.PerformLayout()
        Me.MailServerPanel66.ResumeLayout(False)
        Me.MailServerPanel74.ResumeLayout(False)
        Me.MailServerPanel75.ResumeLayout(False)
        Me.MailServerPanel75.PerformLayout()
        Me.MailServerPanel76.ResumeLayout(False)
        Me.MailServerPanel72.ResumeLayout(False)
        Me.MailServerPanel73.ResumeLayout(False)
        Me.MailServerPanel73.PerformLayout()
        Me.MailServerPanel70.ResumeLayout(False)
        Me.MailServerPanel71.ResumeLayout(False)
        Me.MailServerPanel71.PerformLayout()
        Me.MailServerPanel68.ResumeLayout(False)
        Me.MailServerPanel69.ResumeLayout(False)
        Me.MailServerPanel69.PerformLayout()
        Me.MailServerPanel67.ResumeLayout(False)
        Me.MailServerPanel95.ResumeLayout(False)
        Me.MailServerGroupBox8.ResumeLayout(False)
        Me.MailServerGroupBox8.PerformLayout()
        Me.MailServerPanel99.ResumeLayout(False)
        Me.MailServerPanel100.ResumeLayout(False)
        Me.MailServerPanel96.ResumeLayout(False)
        Me.MailServerPanel96.PerformLayout()
        Me.MailServerPanel98.ResumeLayout(False)
        Me.MailServerPanel98.PerformLayout()
        Me.MailServerPanel97.ResumeLayout(False)
        Me.MailServerPanel97.PerformLayout()
        Me.MailServerPanel1.ResumeLayout(False)
        Me.MailServerPanel1.PerformLayout()
        Me.MailServerPanel94.ResumeLayout(False)
        Me.MailServerPanel94.PerformLayout()
        Me.MailServerPanel82.ResumeLayout(False)
        Me.MailServerPanel82.PerformLayout()
        Me.MailServerPanel91.ResumeLayout(False)
        Me.MailServerPanel91.PerformLayout()
        Me.MailServerPanel120.ResumeLayout(False)
        Me.MailServerPanel120.PerformLayout()
        Me.MailServerPanel121.ResumeLayout(False)
        Me.MailServerPanel121.PerformLayout()
        Me.MailServerPanelRefCryptoFile.ResumeLayout(False)
        Me.MailServerPanel122.ResumeLayout(False)
        Me.MailServerPanel122.PerformLayout()
        ' Resumes the form's own layout, closing Me.SuspendLayout; without it the form's layout
        ' would stay suspended after this method returns.
        Me.ResumeLayout(False)

    End Sub

End Class
