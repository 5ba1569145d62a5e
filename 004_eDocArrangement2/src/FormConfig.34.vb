' Builds two settings panels of the configuration form in code, one for the LoopXdwPage options
' and one for macro text, and declares control fields for them and for a mail server panel. Each
' Create method creates its child controls, suspends layout on the existing parent panel, its
' sub-panels and the form, sets docking, padding, fonts, sizes and text, attaches the parent to
' SplitContainer1.Panel2, and then resumes layout. Both need their parent panel field and
' SplitContainer1 to exist before the call. InitializeControlOnMacroType resets the macro text
' box, so it needs CreatePanelMacro to have run first.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the loop panel as stacked rows: a gray header, the open reference row, the direction
    ''' and until row, the error-catch check box, and a filling error-procedure text box. The rows
    ''' come from Dock order alone, so the order of the Controls.Add calls decides the layout.
    ''' Calling this again replaces the field references with new controls and adds PanelLoopXdwPage
    ''' to SplitContainer1.Panel2 again.
    ''' </summary>
    Private Sub CreatePanelLoopXdwPage()
		' Each call builds a new set of child controls and reassigns these fields.
		Me.Panel136 = New System.Windows.Forms.Panel()
		Me.txtLoopXdwPageErrorProc = New System.Windows.Forms.TextBox()
		Me.Label103 = New System.Windows.Forms.Label()
		Me.chkLoopXdwPageErrCatch = New System.Windows.Forms.CheckBox()
		Me.Panel135 = New System.Windows.Forms.Panel()
		Me.txtLoopXdwPageUntil = New System.Windows.Forms.TextBox()
		Me.Label120 = New System.Windows.Forms.Label()
		Me.cboLoopXdwPageDirection = New System.Windows.Forms.ComboBox()
		Me.Label106 = New System.Windows.Forms.Label()
		Me.Panel137 = New System.Windows.Forms.Panel()
		Me.Panel138 = New System.Windows.Forms.Panel()
		Me.cboLoopXdwPageOpenReference = New System.Windows.Forms.ComboBox()
		Me.Label104 = New System.Windows.Forms.Label()
		Me.Label105 = New System.Windows.Forms.Label()
		' PanelLoopXdwPage is not created here; it must already exist when this runs, or this line
		' throws NullReferenceException.
		Me.PanelLoopXdwPage.SuspendLayout()
		Me.Panel136.SuspendLayout()
		Me.Panel135.SuspendLayout()
		Me.Panel137.SuspendLayout()
		Me.Panel138.SuspendLayout()
		' Each SuspendLayout here is paired with a ResumeLayout at the end of the method. If one
		' is removed or the method exits between them, that container keeps its layout suspended.
		Me.SuspendLayout()
		'
		'PanelLoopXdwPage
		'
		Me.PanelLoopXdwPage.Controls.Add(Me.Panel136)
		Me.PanelLoopXdwPage.Controls.Add(Me.chkLoopXdwPageErrCatch)
		Me.PanelLoopXdwPage.Controls.Add(Me.Panel135)
		Me.PanelLoopXdwPage.Controls.Add(Me.Panel137)
		Me.PanelLoopXdwPage.Controls.Add(Me.Label105)
		Me.PanelLoopXdwPage.Location = New System.Drawing.Point(90, 44)
		Me.PanelLoopXdwPage.Name = "PanelLoopXdwPage"
		Me.PanelLoopXdwPage.Size = New System.Drawing.Size(620, 362)
		Me.PanelLoopXdwPage.TabIndex = 27
		'
		'Panel136
		'
		Me.Panel136.Controls.Add(Me.txtLoopXdwPageErrorProc)
		Me.Panel136.Controls.Add(Me.Label103)
		Me.Panel136.Dock = System.Windows.Forms.DockStyle.Fill
		' Location on docked controls is recomputed by layout, so these points only record the
		' designer result.
		Me.Panel136.Location = New System.Drawing.Point(0, 142)
		Me.Panel136.Name = "Panel136"
		Me.Panel136.Padding = New System.Windows.Forms.Padding(5)
		Me.Panel136.Size = New System.Drawing.Size(620, 220)
		Me.Panel136.TabIndex = 4
		'
		'txtLoopXdwPageErrorProc
		'
		Me.txtLoopXdwPageErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtLoopXdwPageErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLoopXdwPageErrorProc.Location = New System.Drawing.Point(115, 5)
		' Multiline lets the error-procedure text hold several lines, and Fill lets it grow with
		' Panel136 when the panel is resized.
		Me.txtLoopXdwPageErrorProc.Multiline = True
		Me.txtLoopXdwPageErrorProc.Name = "txtLoopXdwPageErrorProc"
		Me.txtLoopXdwPageErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtLoopXdwPageErrorProc.Size = New System.Drawing.Size(500, 210)
		Me.txtLoopXdwPageErrorProc.TabIndex = 1
		'
		'Label103
		'
		Me.Label103.AutoSize = True
		Me.Label103.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label103.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label103.Location = New System.Drawing.Point(5, 5)
		Me.Label103.Name = "Label103"
		Me.Label103.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
		Me.Label103.Size = New System.Drawing.Size(110, 20)
		Me.Label103.TabIndex = 10
		Me.Label103.Text = "エラー時の処理"
		'
		'chkLoopXdwPageErrCatch
		'
		Me.chkLoopXdwPageErrCatch.AutoSize = True
		' With Dock Top and AutoSize the check box spans the full 620 width, and its height of 34
		' comes from its padding plus the text. The 13-pixel left padding indents the box under
		' the row labels.
		Me.chkLoopXdwPageErrCatch.Dock = System.Windows.Forms.DockStyle.Top
		Me.chkLoopXdwPageErrCatch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.chkLoopXdwPageErrCatch.Location = New System.Drawing.Point(0, 108)
		Me.chkLoopXdwPageErrCatch.Name = "chkLoopXdwPageErrCatch"
		Me.chkLoopXdwPageErrCatch.Padding = New System.Windows.Forms.Padding(13, 5, 5, 5)
		Me.chkLoopXdwPageErrCatch.Size = New System.Drawing.Size(620, 34)
		Me.chkLoopXdwPageErrCatch.TabIndex = 3
		Me.chkLoopXdwPageErrCatch.Text = "エラー発生時にループを中止する"
		Me.chkLoopXdwPageErrCatch.UseVisualStyleBackColor = True
		'
		'Panel135
		'
		Me.Panel135.Controls.Add(Me.txtLoopXdwPageUntil)
		Me.Panel135.Controls.Add(Me.Label120)
		Me.Panel135.Controls.Add(Me.cboLoopXdwPageDirection)
		Me.Panel135.Controls.Add(Me.Label106)
		Me.Panel135.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel135.Location = New System.Drawing.Point(0, 63)
		Me.Panel135.Name = "Panel135"
		Me.Panel135.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
		Me.Panel135.Size = New System.Drawing.Size(620, 45)
		Me.Panel135.TabIndex = 2
		'
		'txtLoopXdwPageUntil
		'
		Me.txtLoopXdwPageUntil.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtLoopXdwPageUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtLoopXdwPageUntil.Location = New System.Drawing.Point(290, 10)
		Me.txtLoopXdwPageUntil.Name = "txtLoopXdwPageUntil"
		Me.txtLoopXdwPageUntil.Size = New System.Drawing.Size(320, 27)
		Me.txtLoopXdwPageUntil.TabIndex = 7
		'
		'Label120
		'
		Me.Label120.AutoSize = True
		Me.Label120.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label120.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label120.Location = New System.Drawing.Point(219, 10)
		Me.Label120.Name = "Label120"
		Me.Label120.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
		Me.Label120.Size = New System.Drawing.Size(71, 24)
		Me.Label120.TabIndex = 6
		Me.Label120.Text = "中断条件"
		'
		'cboLoopXdwPageDirection
		'
		Me.cboLoopXdwPageDirection.Dock = System.Windows.Forms.DockStyle.Left
		' DropDownList allows only items from the list, so a typed value can never reach the saved
		' setting.
		Me.cboLoopXdwPageDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLoopXdwPageDirection.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cboLoopXdwPageDirection.FormattingEnabled = True
		Me.cboLoopXdwPageDirection.Location = New System.Drawing.Point(97, 10)
		Me.cboLoopXdwPageDirection.Name = "cboLoopXdwPageDirection"
		Me.cboLoopXdwPageDirection.Size = New System.Drawing.Size(122, 28)
		Me.cboLoopXdwPageDirection.TabIndex = 2
		'
		'Label106
		'
		Me.Label106.AutoSize = True
		Me.Label106.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label106.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label106.Location = New System.Drawing.Point(10, 10)
		Me.Label106.Name = "Label106"
		' The top padding of 4 moves the label text down within the 45-high row, which has a top
		' padding of 10.
		Me.Label106.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
		Me.Label106.Size = New System.Drawing.Size(87, 24)
		Me.Label106.TabIndex = 4
		Me.Label106.Text = "繰り返し方向"
		'
		'Panel137
		'
		Me.Panel137.AutoSize = True
		' Label104, added last, docks Left first at width 110. Panel138 therefore starts at x=110
		' and is 620-110=510 wide.
		Me.Panel137.Controls.Add(Me.Panel138)
		Me.Panel137.Controls.Add(Me.Label104)
		Me.Panel137.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel137.Location = New System.Drawing.Point(0, 18)
		Me.Panel137.Name = "Panel137"
		Me.Panel137.Size = New System.Drawing.Size(620, 45)
		Me.Panel137.TabIndex = 0
		'
		'Panel138
		'
		Me.Panel138.Controls.Add(Me.cboLoopXdwPageOpenReference)
		' Panel138 docks Top inside Panel137 after Label104 has taken the left 110 pixels, so it
		' gets the remaining width at its own 45 height, not the full height of its parent.
		Me.Panel138.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel138.Location = New System.Drawing.Point(110, 0)
		Me.Panel138.Name = "Panel138"
		Me.Panel138.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
		Me.Panel138.Size = New System.Drawing.Size(510, 45)
		Me.Panel138.TabIndex = 0
		'
		'cboLoopXdwPageOpenReference
		'
		Me.cboLoopXdwPageOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
		' Selection is limited to the listed items, as with the direction combo.
		Me.cboLoopXdwPageOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboLoopXdwPageOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.cboLoopXdwPageOpenReference.FormattingEnabled = True
		' The combo fills Panel138 inside its padding of 10, so it starts at (10,10) and is
		' 510-20=490 wide.
		Me.cboLoopXdwPageOpenReference.Location = New System.Drawing.Point(10, 10)
		Me.cboLoopXdwPageOpenReference.Name = "cboLoopXdwPageOpenReference"
		Me.cboLoopXdwPageOpenReference.Size = New System.Drawing.Size(490, 28)
		Me.cboLoopXdwPageOpenReference.TabIndex = 0
		'
		'Label104
		'
		Me.Label104.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label104.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label104.Location = New System.Drawing.Point(0, 0)
		Me.Label104.Name = "Label104"
		' The top padding of 14 lowers the label text within its 45-high box, and the fixed width
		' of 110 (AutoSize is off) sets where Panel138 begins.
		Me.Label104.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
		Me.Label104.Size = New System.Drawing.Size(110, 45)
		Me.Label104.TabIndex = 4
		Me.Label104.Text = "オープン処理名"
		'
		'Label105
		'
		Me.Label105.BackColor = System.Drawing.Color.Gray
		Me.Label105.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label105.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label105.Location = New System.Drawing.Point(0, 0)
		Me.Label105.Name = "Label105"
		Me.Label105.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
		Me.Label105.Size = New System.Drawing.Size(620, 18)
		Me.Label105.TabIndex = 11
		Me.Label105.Text = "XDW文書のページの繰り返し処理"
		Me.Label105.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'SplitContainer1.Panel2
		'
		Me.SplitContainer1.Panel2.Controls.Add(Me.PanelLoopXdwPage)
		' Layout stays suspended until every child is added and docked, so docking runs once in
		' final order. PerformLayout then applies it to the AutoSize children.
		Me.PanelLoopXdwPage.ResumeLayout(False)
		Me.PanelLoopXdwPage.PerformLayout()
		Me.Panel136.ResumeLayout(False)
		Me.Panel136.PerformLayout()
		Me.Panel135.ResumeLayout(False)
		Me.Panel135.PerformLayout()
		Me.Panel137.ResumeLayout(False)
		' Panel137 and Panel138 are resumed with False and without a PerformLayout call of their
		' own, so any pending layout in them is not forced at this point.
		Me.Panel138.ResumeLayout(False)
		' Resuming the form with False clears its suspension without forcing an immediate layout
		' pass on the form itself.
		Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents allows event handlers for these controls to be attached with Handles clauses.
    ''' </summary>
    Friend WithEvents PanelMacro As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    ''' <summary>
    ''' This is the macro editor text box. InitializeControlOnMacroType writes to it, so it must
    ''' have been created by CreatePanelMacro first.
    ''' </summary>
    Friend WithEvents txtMacroSource As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label

    ''' <summary>
    ''' Dereferences txtMacroSource directly, so calling this before CreatePanelMacro has assigned
    ''' the field throws NullReferenceException.
    ''' </summary>
    Private Sub InitializeControlOnMacroType(ByVal vNode As TreeNode)
        ' Empties the macro editor each time this runs.
        txtMacroSource.Text = ""
    End Sub

    ''' <summary>
    ''' Builds the macro panel: a gray title strip across the top, the label on the left, and a
    ''' padded panel holding a multiline text box that fills the rest. It follows the same suspend,
    ''' dock and resume pattern as CreatePanelLoopXdwPage, and calling it again replaces the field
    ''' references with new controls.
    ''' </summary>
    Private Sub CreatePanelMacro()
		Me.Panel4 = New System.Windows.Forms.Panel()
		Me.txtMacroSource = New System.Windows.Forms.TextBox()
		Me.Label33 = New System.Windows.Forms.Label()
		Me.Label34 = New System.Windows.Forms.Label()
		' PanelMacro must already exist here, since this method creates only its children.
		Me.PanelMacro.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.SuspendLayout()
		'
		'PanelMacro
		'
		Me.PanelMacro.Controls.Add(Me.Panel4)
		Me.PanelMacro.Controls.Add(Me.Label33)
		Me.PanelMacro.Controls.Add(Me.Label34)
		Me.PanelMacro.Location = New System.Drawing.Point(157, 62)
		Me.PanelMacro.Name = "PanelMacro"
		Me.PanelMacro.Size = New System.Drawing.Size(486, 327)
		Me.PanelMacro.TabIndex = 7
		'
		'Panel4
		'
		Me.Panel4.Controls.Add(Me.txtMacroSource)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(68, 18)
		Me.Panel4.Name = "Panel4"
		' A padding of 10 on every side sets the text box to 418-20=398 by 309-20=289 at (10,10).
		Me.Panel4.Padding = New System.Windows.Forms.Padding(10)
		Me.Panel4.Size = New System.Drawing.Size(418, 309)
		Me.Panel4.TabIndex = 5
		'
		'txtMacroSource
		'
		Me.txtMacroSource.Dock = System.Windows.Forms.DockStyle.Fill
		Me.txtMacroSource.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.txtMacroSource.Location = New System.Drawing.Point(10, 10)
		' A MaxLength of 0 removes the default 32767-character limit, so long macro text is not
		' cut off on entry or assignment.
		Me.txtMacroSource.MaxLength = 0
		Me.txtMacroSource.Multiline = True
		Me.txtMacroSource.Name = "txtMacroSource"
		Me.txtMacroSource.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtMacroSource.Size = New System.Drawing.Size(398, 289)
		Me.txtMacroSource.TabIndex = 0
		' With WordWrap off, lines stay unbroken and the horizontal scroll bar from
		' ScrollBars.Both can appear.
		Me.txtMacroSource.WordWrap = False
		'
		'Label33
		'
		Me.Label33.AutoSize = True
		' With AutoSize, the padding of 10 on each side plus the text sets the label width to 68,
		' and that width fixes where Panel4 begins.
		Me.Label33.Dock = System.Windows.Forms.DockStyle.Left
		Me.Label33.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label33.Location = New System.Drawing.Point(0, 18)
		Me.Label33.Name = "Label33"
		Me.Label33.Padding = New System.Windows.Forms.Padding(10)
		Me.Label33.Size = New System.Drawing.Size(68, 40)
		Me.Label33.TabIndex = 4
		Me.Label33.Text = "マクロ"
		'
		'Label34
		'
		Me.Label34.BackColor = System.Drawing.Color.Gray
		Me.Label34.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label34.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label34.Location = New System.Drawing.Point(0, 0)
		Me.Label34.Name = "Label34"
		Me.Label34.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
		Me.Label34.Size = New System.Drawing.Size(486, 18)
		Me.Label34.TabIndex = 3
		Me.Label34.Text = "マクロ実行"
		Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'SplitContainer1.Panel2
		'
		Me.SplitContainer1.Panel2.Controls.Add(Me.PanelMacro)
		' Each SuspendLayout on PanelMacro, Panel4 and the form is matched here. PerformLayout
		' then applies the docking of the new children in one pass.
		Me.PanelMacro.ResumeLayout(False)
		Me.PanelMacro.PerformLayout()
		Me.Panel4.ResumeLayout(False)
		Me.Panel4.PerformLayout()
		Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The mail server controls are WithEvents fields, so handlers such as one for
    ''' btnMailServerTestSend can attach with Handles.
    ''' </summary>
    Friend WithEvents PanelMailServer As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel95 As System.Windows.Forms.Panel
    Friend WithEvents MailServerGroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents MailServerPanel99 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel100 As System.Windows.Forms.Panel
    Friend WithEvents cboMailServerSmtpAuthMode As System.Windows.Forms.ComboBox
    Friend WithEvents MailServerPanel96 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel98 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Only declarations appear for the mail server controls. Until some code assigns them, these
    ''' fields are Nothing, and a Handles clause on them attaches nothing.
    ''' </summary>
    Friend WithEvents txtMailServerSmtpAuthPassword As System.Windows.Forms.TextBox
    Friend WithEvents MailServerPanel97 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerSmtpAuthUser As System.Windows.Forms.TextBox
    Friend WithEvents lblMailServerSmtpAuthUser As System.Windows.Forms.Label
    ''' <summary>
    ''' chkMailServerSmtpAuth is declared next to the SMTP auth mode, user and password fields.
    ''' </summary>
    Friend WithEvents chkMailServerSmtpAuth As System.Windows.Forms.CheckBox
    Friend WithEvents MailServerPanel82 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel91 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerSmtpServer As System.Windows.Forms.TextBox
    Friend WithEvents MailServerLabel40 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel83 As System.Windows.Forms.Panel
    Friend WithEvents MailServerLabel39 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel66 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel74 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel75 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerTestBody As System.Windows.Forms.TextBox
    Friend WithEvents MailServerLabel52 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel76 As System.Windows.Forms.Panel
    ''' <summary>
    ''' btnMailServerTestSend is declared together with the test subject and body text boxes.
    ''' </summary>
    Friend WithEvents btnMailServerTestSend As System.Windows.Forms.Button
    Friend WithEvents MailServerPanel72 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel73 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerTestSubject As System.Windows.Forms.TextBox
    Friend WithEvents MailServerLabel51 As System.Windows.Forms.Label
End Class
