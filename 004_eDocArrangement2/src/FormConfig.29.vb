' Builds and runs the settings pane for a loop-type node in the configuration form.
' CreatePanelLoop creates the loop controls, nests and docks them inside PanelLoop, and attaches
' PanelLoop to SplitContainer1.Panel2. InitializeControlOnLoopType then fills the mode combo box
' with three entries and clears the text and check fields, so it can only run after
' CreatePanelLoop has created those controls. While the pane is in use,
' cboLoopMode_SelectedIndexChanged relabels the condition row to match the chosen mode. The fields
' at the end of the class declare controls for a file-loop pane that neither method here touches.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents LoopPanel2 As Panel
    Friend WithEvents LoopPanel22 As Panel
    Friend WithEvents LoopLabelCondition As Label
    Friend WithEvents LoopLabel2 As Label
    Friend WithEvents LoopPanel1 As Panel
    Friend WithEvents LoopPanel11 As Panel
    ''' <summary>
    ''' Because cboLoopMode is declared WithEvents, the Handles clause on
    ''' cboLoopMode_SelectedIndexChanged is wired to whichever ComboBox instance CreatePanelLoop
    ''' assigns here.
    ''' </summary>
    Friend WithEvents cboLoopMode As ComboBox
    Friend WithEvents LoopLabel1 As Label
    Friend WithEvents txtLoopCondition As TextBox
    Friend WithEvents LoopPanel4 As Panel
    Friend WithEvents txtLoopUntil As TextBox
    Friend WithEvents LoopLabelUntil As Label

    ''' <summary>
    ''' Resets the loop pane to its defaults each time it is shown, so no condition, break
    ''' condition, error-handling text or check state is left over from an earlier node. The mode
    ''' list is built through eDocArrangement2Lib.ComboBoxClass rather than directly on
    ''' cboLoopMode.Items.
    ''' </summary>
    Private Sub InitializeControlOnLoopType(vNode As TreeNode)

        Dim cbm As New eDocArrangement2Lib.ComboBoxClass(Me.cboLoopMode)
        ' Each entry pairs a value key (while, until, count) with its Japanese display text.
        ' cboLoopMode_SelectedIndexChanged compares against the display text, not the key, so the
        ' wording here and in that handler must stay identical.
        cbm.AddItem("while", "以下の条件の間繰り返す")
        cbm.AddItem("until", "以下の条件になるまで繰り返す")
        cbm.AddItem("count", "以下の回数繰り返す")
        ' BindData receives the key count and the selectedValue mode, which points it at the entry
        ' keyed count ("repeat the following number of times") rather than matching by display
        ' text.
        cbm.BindData("count", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)

        Me.txtLoopCondition.Text = ""
        Me.txtLoopUntil.Text = ""
        Me.chkLoopErrCatch.Checked = False
        Me.txtLoopErrorProc.Text = ""

    End Sub

    ''' <summary>
    ''' Only the exact display text of the count entry switches the label to 回数 (count). Every other
    ''' text, including the while and until entries or an empty Text when nothing is selected, sets
    ''' it back to 条件 (condition). For example, choosing 以下の回数繰り返す turns LoopLabelCondition into 回数.
    ''' </summary>
    Private Sub cboLoopMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLoopMode.SelectedIndexChanged
        If Me.cboLoopMode.Text = "以下の回数繰り返す" Then
            Me.LoopLabelCondition.Text = "回数"
        Else
            Me.LoopLabelCondition.Text = "条件"
        End If
    End Sub

    ''' <summary>
    ''' Builds the controls in designer style. Every container is suspended before its children and
    ''' properties are set, and resumed at the end, so docking is computed once instead of after
    ''' each assignment.
    ''' </summary>
    Private Sub CreatePanelLoop()
        Me.LoopPanel3 = New System.Windows.Forms.Panel
        Me.txtLoopErrorProc = New System.Windows.Forms.TextBox()
        Me.LoopLabel3 = New System.Windows.Forms.Label()
        Me.chkLoopErrCatch = New System.Windows.Forms.CheckBox
        Me.LoopPanel2 = New Panel()
        Me.LoopPanel22 = New Panel()
        Me.txtLoopCondition = New TextBox()
        Me.LoopLabelCondition = New Label()
        Me.LoopPanel1 = New Panel()
        Me.LoopPanel11 = New Panel()
        Me.cboLoopMode = New ComboBox()
        Me.LoopLabel1 = New Label()
        Me.LoopLabel2 = New Label()
        Me.LoopPanel4 = New Panel()
        Me.txtLoopUntil = New TextBox()
        Me.LoopLabelUntil = New Label()
        Me.PanelLoop.SuspendLayout()
        Me.LoopPanel3.SuspendLayout()
        Me.LoopPanel2.SuspendLayout()
        Me.LoopPanel22.SuspendLayout()
        Me.LoopPanel1.SuspendLayout()
        Me.LoopPanel11.SuspendLayout()
        Me.LoopPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelLoop
        '
        Me.PanelLoop.Controls.Add(Me.LoopPanel3)
        ' With docking, the control added last is docked first. LoopLabel2 therefore takes the top
        ' strip (y 0, height 18), followed by LoopPanel1 (y 18, 45), LoopPanel2 (y 63, 45),
        ' LoopPanel4 (y 108, 39) and chkLoopErrCatch (y 147, 22). LoopPanel3 is filled last.
        ' Changing the order of these Add calls reorders the rows.
        Me.PanelLoop.Controls.Add(Me.chkLoopErrCatch)
        Me.PanelLoop.Controls.Add(Me.LoopPanel4)
        Me.PanelLoop.Controls.Add(Me.LoopPanel2)
        Me.PanelLoop.Controls.Add(Me.LoopPanel1)
        Me.PanelLoop.Controls.Add(Me.LoopLabel2)
        Me.PanelLoop.Location = New System.Drawing.Point(144, 58)
        Me.PanelLoop.Name = "PanelLoop"
        Me.PanelLoop.Size = New System.Drawing.Size(512, 334)
        Me.PanelLoop.TabIndex = 12
        '
        'LoopPanel3
        '
        Me.LoopPanel3.Controls.Add(Me.txtLoopErrorProc)
        Me.LoopPanel3.Controls.Add(Me.LoopLabel3)
        ' Fill takes whatever the Top-docked rows leave. Here that is 334 - 169 = 165 pixels,
        ' which matches the Size below.
        Me.LoopPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoopPanel3.Location = New System.Drawing.Point(0, 169)
        Me.LoopPanel3.Name = "LoopPanel3"
        Me.LoopPanel3.Padding = New System.Windows.Forms.Padding(5)
        Me.LoopPanel3.Size = New System.Drawing.Size(512, 165)
        Me.LoopPanel3.TabIndex = 8
        '
        'txtLoopErrorProc
        '
        Me.txtLoopErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopErrorProc.Location = New System.Drawing.Point(102, 5)
        ' The error-handling text box is multiline with both scroll bars, so it can hold a block
        ' of processing text rather than a single expression.
        Me.txtLoopErrorProc.Multiline = True
        Me.txtLoopErrorProc.Name = "txtLoopErrorProc"
        Me.txtLoopErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLoopErrorProc.Size = New System.Drawing.Size(405, 155)
        Me.txtLoopErrorProc.TabIndex = 11
        '
        'LoopLabel3
        '
        Me.LoopLabel3.AutoSize = True
        ' The label is autosized and docked left inside LoopPanel3's 5-pixel padding, and the Fill
        ' text box takes the remaining width. The text box starts at x = 5 + 97 = 102, and its
        ' width is 512 - 5 - 5 - 97 = 405.
        Me.LoopLabel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.LoopLabel3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopLabel3.Location = New System.Drawing.Point(5, 5)
        Me.LoopLabel3.Name = "LoopLabel3"
        Me.LoopLabel3.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.LoopLabel3.Size = New System.Drawing.Size(97, 18)
        Me.LoopLabel3.TabIndex = 10
        Me.LoopLabel3.Text = "エラー時の処理"
        '
        'chkLoopErrCatch
        '
        Me.chkLoopErrCatch.AutoSize = True
        Me.chkLoopErrCatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLoopErrCatch.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkLoopErrCatch.Location = New System.Drawing.Point(0, 147)
        Me.chkLoopErrCatch.Name = "chkLoopErrCatch"
        Me.chkLoopErrCatch.Padding = New System.Windows.Forms.Padding(13, 0, 0, 0)
        Me.chkLoopErrCatch.Size = New System.Drawing.Size(512, 22)
        Me.chkLoopErrCatch.TabIndex = 7
        Me.chkLoopErrCatch.Text = "エラー発生時にループを中止する"
        Me.chkLoopErrCatch.UseVisualStyleBackColor = True
        '
        'LoopPanel2
        '
        Me.LoopPanel2.AutoSize = True
        ' LoopPanel2 autosizes to its contents. Inside it, LoopLabelCondition is added after
        ' LoopPanel22, so the label is docked first and claims the left 66 pixels. That leaves
        ' LoopPanel22 at x 66 with width 512 - 66 = 446.
        Me.LoopPanel2.Controls.Add(Me.LoopPanel22)
        Me.LoopPanel2.Controls.Add(Me.LoopLabelCondition)
        Me.LoopPanel2.Dock = DockStyle.Top
        Me.LoopPanel2.Location = New Point(0, 63)
        Me.LoopPanel2.Name = "LoopPanel2"
        Me.LoopPanel2.Size = New System.Drawing.Size(512, 45)
        Me.LoopPanel2.TabIndex = 2
        '
        'LoopPanel22
        '
        Me.LoopPanel22.Controls.Add(Me.txtLoopCondition)
        Me.LoopPanel22.Dock = DockStyle.Top
        Me.LoopPanel22.Location = New Point(66, 0)
        Me.LoopPanel22.Name = "LoopPanel22"
        ' The padding offsets the Fill text box to (3, 10) and gives it a width of 446 - 3 - 5 =
        ' 438. LoopPanel11 uses the same padding for the combo box.
        Me.LoopPanel22.Padding = New System.Windows.Forms.Padding(3, 10, 5, 5)
        Me.LoopPanel22.Size = New System.Drawing.Size(446, 45)
        Me.LoopPanel22.TabIndex = 5
        '
        'txtLoopCondition
        '
        Me.txtLoopCondition.Dock = DockStyle.Fill
        Me.txtLoopCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopCondition.Location = New Point(3, 10)
        Me.txtLoopCondition.Name = "txtLoopCondition"
        Me.txtLoopCondition.Size = New System.Drawing.Size(438, 27)
        Me.txtLoopCondition.TabIndex = 4
        '
        'LoopLabelCondition
        '
        Me.LoopLabelCondition.Dock = DockStyle.Left
        Me.LoopLabelCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopLabelCondition.Location = New Point(0, 0)
        Me.LoopLabelCondition.Name = "LoopLabelCondition"
        Me.LoopLabelCondition.Padding = New System.Windows.Forms.Padding(10, 14, 5, 5)
        Me.LoopLabelCondition.Size = New System.Drawing.Size(66, 45)
        Me.LoopLabelCondition.TabIndex = 4
        ' This is only the starting text. cboLoopMode_SelectedIndexChanged switches it between 条件
        ' and 回数.
        Me.LoopLabelCondition.Text = "条件"
        '
        'LoopPanel1
        '
        Me.LoopPanel1.AutoSize = True
        Me.LoopPanel1.Controls.Add(Me.LoopPanel11)
        Me.LoopPanel1.Controls.Add(Me.LoopLabel1)
        Me.LoopPanel1.Dock = DockStyle.Top
        Me.LoopPanel1.Location = New Point(0, 18)
        Me.LoopPanel1.Name = "LoopPanel1"
        Me.LoopPanel1.Size = New System.Drawing.Size(512, 45)
        Me.LoopPanel1.TabIndex = 1
        '
        'LoopPanel11
        '
        Me.LoopPanel11.Controls.Add(Me.cboLoopMode)
        Me.LoopPanel11.Dock = DockStyle.Top
        Me.LoopPanel11.Location = New Point(66, 0)
        Me.LoopPanel11.Name = "LoopPanel11"
        Me.LoopPanel11.Padding = New System.Windows.Forms.Padding(3, 10, 5, 5)
        Me.LoopPanel11.Size = New System.Drawing.Size(446, 45)
        Me.LoopPanel11.TabIndex = 5
        '
        'cboLoopMode
        '
        Me.cboLoopMode.Dock = DockStyle.Fill
        ' DropDownList prevents free typing, so Text can only be one of the display strings added
        ' in InitializeControlOnLoopType or empty. The string comparison in the change handler
        ' relies on this.
        Me.cboLoopMode.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboLoopMode.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboLoopMode.FormattingEnabled = True
        Me.cboLoopMode.Location = New Point(3, 10)
        Me.cboLoopMode.Name = "cboLoopMode"
        Me.cboLoopMode.Size = New System.Drawing.Size(438, 28)
        Me.cboLoopMode.TabIndex = 2
        '
        'LoopLabel1
        '
        Me.LoopLabel1.Dock = DockStyle.Left
        Me.LoopLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopLabel1.Location = New Point(0, 0)
        Me.LoopLabel1.Name = "LoopLabel1"
        Me.LoopLabel1.Padding = New System.Windows.Forms.Padding(10, 14, 5, 5)
        Me.LoopLabel1.Size = New System.Drawing.Size(66, 45)
        Me.LoopLabel1.TabIndex = 4
        Me.LoopLabel1.Text = "方式"
        '
        'LoopLabel2
        '
        Me.LoopLabel2.BackColor = System.Drawing.Color.Gray
        Me.LoopLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.LoopLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopLabel2.Location = New System.Drawing.Point(0, 0)
        Me.LoopLabel2.Name = "LoopLabel2"
        Me.LoopLabel2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.LoopLabel2.Size = New System.Drawing.Size(512, 18)
        Me.LoopLabel2.TabIndex = 11
        Me.LoopLabel2.Text = "繰り返し処理"
        Me.LoopLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoopPanel4
        '
        Me.LoopPanel4.Controls.Add(Me.txtLoopUntil)
        Me.LoopPanel4.Controls.Add(Me.LoopLabelUntil)
        Me.LoopPanel4.Dock = DockStyle.Top
        Me.LoopPanel4.Location = New Point(0, 108)
        Me.LoopPanel4.Name = "LoopPanel4"
        Me.LoopPanel4.Padding = New System.Windows.Forms.Padding(5)
        Me.LoopPanel4.Size = New System.Drawing.Size(512, 39)
        Me.LoopPanel4.TabIndex = 6
        '
        'txtLoopUntil
        '
        Me.txtLoopUntil.Dock = DockStyle.Fill
        Me.txtLoopUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopUntil.Location = New Point(69, 5)
        Me.txtLoopUntil.Name = "txtLoopUntil"
        Me.txtLoopUntil.Size = New System.Drawing.Size(438, 27)
        Me.txtLoopUntil.TabIndex = 3
        '
        'LoopLabelUntil
        '
        Me.LoopLabelUntil.AutoSize = True
        Me.LoopLabelUntil.Dock = DockStyle.Left
        Me.LoopLabelUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopLabelUntil.Location = New Point(5, 5)
        Me.LoopLabelUntil.Name = "LoopLabelUntil"
        Me.LoopLabelUntil.Padding = New System.Windows.Forms.Padding(0, 4, 3, 0)
        Me.LoopLabelUntil.Size = New System.Drawing.Size(64, 24)
        Me.LoopLabelUntil.TabIndex = 5
        Me.LoopLabelUntil.Text = "中断条件"
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelLoop)
        ' Containers are resumed after all children and properties are set. PerformLayout on the
        ' panels that hold autosized or docked children forces their pending layout to run now.
        Me.PanelLoop.ResumeLayout(False)
        Me.PanelLoop.PerformLayout()
        Me.LoopPanel3.ResumeLayout(False)
        Me.LoopPanel3.PerformLayout()
        Me.LoopPanel2.ResumeLayout(False)
        Me.LoopPanel22.ResumeLayout(False)
        Me.LoopPanel22.PerformLayout()
        Me.LoopPanel1.ResumeLayout(False)
        Me.LoopPanel11.ResumeLayout(False)
        Me.LoopPanel4.ResumeLayout(False)
        Me.LoopPanel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Controls for a file-loop settings pane, covering the loop target, a sort regular expression
    ''' with its test button, sort order, user-data clearing and error handling. CreatePanelLoop and
    ''' InitializeControlOnLoopType do not create or set any of them.
    ''' </summary>
    Friend WithEvents PanelLoopFile As Panel
    Friend WithEvents Panel43 As Panel
    Friend WithEvents cboLoopTarget As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents tabLoopFile As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents panelLoopFile1 As Panel
    Friend WithEvents txtLoopFileErrorProc As TextBox
    Friend WithEvents Label86 As Label
    Private WithEvents chkLoopFileErrCatch As CheckBox
    Friend WithEvents groupLoopFile2 As GroupBox
    Friend WithEvents panelLoopFile2 As Panel
    Friend WithEvents txtLoopFileUserDataNotCleared As TextBox
    Friend WithEvents labelPanelLoop1 As Label
    Private WithEvents chkLoopFileClearUserData As CheckBox
    Friend WithEvents groupLoopFile1 As GroupBox
    Friend WithEvents Panel41 As Panel
    Friend WithEvents txtLoopFileSortRegEx As TextBox
    Friend WithEvents Panel42 As Panel
    Friend WithEvents btnLoopFileSortRegExTest As Button
    Friend WithEvents lblLoopFileSortRegEx As Label
    Friend WithEvents Panel40 As Panel
    Friend WithEvents cboLoopFileSortOrder As ComboBox
    Friend WithEvents Label10 As Label
End Class
