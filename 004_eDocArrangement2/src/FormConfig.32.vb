' Builds two settings panels with the same layout, one for record loops and one for text-line
' loops, and adds each to SplitContainer1.Panel2. Each panel stacks a gray title strip, a
' step-name combo box, a stop-condition text box and an abort-on-error check box, with a multiline
' error-handling box filling the rest. The Create methods only build the children, so the outer
' panel and SplitContainer1 have to exist first. InitializeControlOnLoopTextType reads and writes
' controls that CreatePanelLoopText creates, so it can only run after that method. The combo box
' is filled with names that mTreeCtrl gathers from the tree, and one of them is selected from
' mAddProcRefName.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the record-loop settings panel and adds it to SplitContainer1.Panel2. It never
    ''' creates PanelLoopRecord or SplitContainer1, so both must already exist or the first
    ''' SuspendLayout call throws a NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelLoopRecord()
        ' All child controls are created before any property or parent is set. Nothing here
        ' removes earlier children, so a second call would add a second set of controls next to
        ' the first.
        Me.Panel113 = New System.Windows.Forms.Panel()
        Me.txtLoopRecordErrorProc = New System.Windows.Forms.TextBox()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.chkLoopRecordErrCatch = New System.Windows.Forms.CheckBox()
        Me.Panel70 = New System.Windows.Forms.Panel()
        Me.Panel75 = New System.Windows.Forms.Panel()
        Me.cboLoopRecordExecuteSqlReference = New System.Windows.Forms.ComboBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.LoopRecordPanel4 = New System.Windows.Forms.Panel()
        Me.txtLoopRecordUntil = New System.Windows.Forms.TextBox()
        Me.LoopRecordLabelUntil = New System.Windows.Forms.Label()
        ' Every SuspendLayout here must be matched by a ResumeLayout in the closing block.
        ' Otherwise docking and AutoSize stay frozen for that container.
        Me.PanelLoopRecord.SuspendLayout()
        ' The nested panels are suspended as well, so setting Dock and adding children inside them
        ' does not start a layout pass for each change.
        Me.Panel113.SuspendLayout()
        Me.Panel70.SuspendLayout()
        Me.Panel75.SuspendLayout()
        Me.LoopRecordPanel4.SuspendLayout()
        ' The form is suspended too, because a new child is added to SplitContainer1.Panel2
        ' further down.
        Me.SuspendLayout()
        '
        'PanelLoopRecord
        '
        Me.PanelLoopRecord.Controls.Add(Me.Panel113)
        ' The top strips add up to 18+45+39+22 = 124 pixels, which is where Panel113 starts. The
        ' Fill area is therefore 334-124 = 210 pixels high.
        Me.PanelLoopRecord.Controls.Add(Me.chkLoopRecordErrCatch)
        ' Docking runs in reverse add order. Label57 is added last, so it takes the top edge
        ' first, followed by Panel70, LoopRecordPanel4 and the check box. Panel113 is added first
        ' and fills what is left.
        Me.PanelLoopRecord.Controls.Add(Me.LoopRecordPanel4)
        Me.PanelLoopRecord.Controls.Add(Me.Panel70)
        Me.PanelLoopRecord.Controls.Add(Me.Label57)
        ' No Dock or Anchor is set on PanelLoopRecord in this method, so these fixed coordinates
        ' alone decide where it sits inside Panel2.
        Me.PanelLoopRecord.Location = New System.Drawing.Point(144, 58)
        Me.PanelLoopRecord.Name = "PanelLoopRecord"
        Me.PanelLoopRecord.Size = New System.Drawing.Size(512, 334)
        Me.PanelLoopRecord.TabIndex = 11
        '
        'Panel113
        '
        Me.Panel113.Controls.Add(Me.txtLoopRecordErrorProc)
        Me.Panel113.Controls.Add(Me.Label91)
        Me.Panel113.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel113.Location = New System.Drawing.Point(0, 124)
        Me.Panel113.Name = "Panel113"
        ' The 5-pixel padding shrinks the inner area to 502x200. Label91 takes 92 pixels of that
        ' width, so the text box starts at 5+92=97 and is 502-92=410 wide and 210-10=200 high.
        Me.Panel113.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel113.Size = New System.Drawing.Size(512, 210)
        Me.Panel113.TabIndex = 16
        '
        'txtLoopRecordErrorProc
        '
        Me.txtLoopRecordErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
        ' The last font argument, 128, is the GDI Shift-JIS character set, which matches the
        ' Japanese captions.
        Me.txtLoopRecordErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopRecordErrorProc.Location = New System.Drawing.Point(97, 5)
        ' Multiline is needed for the Fill dock to stretch the height. A single-line TextBox keeps
        ' the height its font gives it.
        Me.txtLoopRecordErrorProc.Multiline = True
        Me.txtLoopRecordErrorProc.Name = "txtLoopRecordErrorProc"
        Me.txtLoopRecordErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLoopRecordErrorProc.Size = New System.Drawing.Size(410, 200)
        Me.txtLoopRecordErrorProc.TabIndex = 11
        '
        'Label91
        '
        Me.Label91.AutoSize = True
        ' With AutoSize, the caption and font set this label's width, and the text box's left edge
        ' follows it. A longer caption pushes the text box to the right and makes it narrower.
        Me.Label91.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label91.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label91.Location = New System.Drawing.Point(5, 5)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(92, 18)
        Me.Label91.TabIndex = 10
        Me.Label91.Text = "エラー時の処理"
        '
        'chkLoopRecordErrCatch
        '
        Me.chkLoopRecordErrCatch.AutoSize = True
        ' AutoSize gives the check box its 22-pixel height from the font, and that height is part
        ' of the 124-pixel total of the top strips.
        Me.chkLoopRecordErrCatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLoopRecordErrCatch.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' y=102 is the sum of the strips above it: 18 for Label57, 45 for Panel70 and 39 for
        ' LoopRecordPanel4.
        Me.chkLoopRecordErrCatch.Location = New System.Drawing.Point(0, 102)
        Me.chkLoopRecordErrCatch.Name = "chkLoopRecordErrCatch"
        Me.chkLoopRecordErrCatch.Size = New System.Drawing.Size(512, 22)
        ' The tab indexes follow the visual top-to-bottom order (13, 14, 15, 16), not the reversed
        ' add order. Keep them in step if strips are moved.
        Me.chkLoopRecordErrCatch.TabIndex = 15
        Me.chkLoopRecordErrCatch.Text = "エラー発生時にループを中止する"
        Me.chkLoopRecordErrCatch.UseVisualStyleBackColor = True
        '
        'Panel70
        '
        Me.Panel70.AutoSize = True
        ' Panel75 is added before Label69, so Label69 docks Left first and takes 120 pixels.
        ' Panel75 then docks Top in the remaining 392-pixel width, starting at x=120.
        Me.Panel70.Controls.Add(Me.Panel75)
        Me.Panel70.Controls.Add(Me.Label69)
        Me.Panel70.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel70.Location = New System.Drawing.Point(0, 18)
        Me.Panel70.Name = "Panel70"
        Me.Panel70.Size = New System.Drawing.Size(512, 45)
        Me.Panel70.TabIndex = 13
        '
        'Panel75
        '
        Me.Panel75.Controls.Add(Me.cboLoopRecordExecuteSqlReference)
        Me.Panel75.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel75.Location = New System.Drawing.Point(120, 0)
        Me.Panel75.Name = "Panel75"
        ' The padding leaves a 392-20=372-pixel-wide area for the combo box at (10,10). Its
        ' 28-pixel height plus 10 above and 5 below comes to 43, which fits in the 45-pixel panel.
        Me.Panel75.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel75.Size = New System.Drawing.Size(392, 45)
        Me.Panel75.TabIndex = 5
        '
        'cboLoopRecordExecuteSqlReference
        '
        Me.cboLoopRecordExecuteSqlReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList only allows values from the bound list. The step name cannot be typed
        ' freely.
        Me.cboLoopRecordExecuteSqlReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoopRecordExecuteSqlReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboLoopRecordExecuteSqlReference.FormattingEnabled = True
        Me.cboLoopRecordExecuteSqlReference.Location = New System.Drawing.Point(10, 10)
        Me.cboLoopRecordExecuteSqlReference.Name = "cboLoopRecordExecuteSqlReference"
        ' A ComboBox height comes from its font, not from Fill, so only the width follows the
        ' padded area here.
        Me.cboLoopRecordExecuteSqlReference.Size = New System.Drawing.Size(372, 28)
        Me.cboLoopRecordExecuteSqlReference.TabIndex = 2
        '
        'Label69
        '
        Me.Label69.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label69.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label69.Location = New System.Drawing.Point(0, 0)
        Me.Label69.Name = "Label69"
        ' The 14-pixel top padding moves the caption down close to the combo box top, which sits
        ' at 10.
        Me.Label69.Padding = New System.Windows.Forms.Padding(10, 14, 5, 5)
        ' AutoSize is not set on this label, so its fixed width of 120 decides where Panel75 and
        ' the combo box begin.
        Me.Label69.Size = New System.Drawing.Size(120, 45)
        Me.Label69.TabIndex = 4
        Me.Label69.Text = "SQL実行処理名"
        '
        'Label57
        '
        Me.Label57.BackColor = System.Drawing.Color.Gray
        Me.Label57.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label57.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label57.Location = New System.Drawing.Point(0, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label57.Size = New System.Drawing.Size(512, 18)
        Me.Label57.TabIndex = 11
        Me.Label57.Text = "レコードの繰り返し処理"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoopRecordPanel4
        '
        Me.LoopRecordPanel4.Controls.Add(Me.txtLoopRecordUntil)
        Me.LoopRecordPanel4.Controls.Add(Me.LoopRecordLabelUntil)
        Me.LoopRecordPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.LoopRecordPanel4.Location = New System.Drawing.Point(0, 63)
        Me.LoopRecordPanel4.Name = "LoopRecordPanel4"
        Me.LoopRecordPanel4.Padding = New System.Windows.Forms.Padding(5)
        Me.LoopRecordPanel4.Size = New System.Drawing.Size(512, 39)
        Me.LoopRecordPanel4.TabIndex = 14
        '
        'txtLoopRecordUntil
        '
        Me.txtLoopRecordUntil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopRecordUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopRecordUntil.Location = New System.Drawing.Point(69, 5)
        Me.txtLoopRecordUntil.Name = "txtLoopRecordUntil"
        ' The single-line text box is 27 pixels high from its font, which fits within the 39-10=29
        ' pixels left inside the padded strip.
        Me.txtLoopRecordUntil.Size = New System.Drawing.Size(438, 27)
        Me.txtLoopRecordUntil.TabIndex = 3
        '
        'LoopRecordLabelUntil
        '
        Me.LoopRecordLabelUntil.AutoSize = True
        Me.LoopRecordLabelUntil.Dock = System.Windows.Forms.DockStyle.Left
        Me.LoopRecordLabelUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopRecordLabelUntil.Location = New System.Drawing.Point(5, 5)
        Me.LoopRecordLabelUntil.Name = "LoopRecordLabelUntil"
        ' The 4-pixel top padding moves the caption down toward the text box's baseline inside the
        ' 39-pixel strip.
        Me.LoopRecordLabelUntil.Padding = New System.Windows.Forms.Padding(0, 4, 3, 0)
        Me.LoopRecordLabelUntil.Size = New System.Drawing.Size(64, 24)
        Me.LoopRecordLabelUntil.TabIndex = 5
        Me.LoopRecordLabelUntil.Text = "中断条件"
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelLoopRecord)
        '
        'FormConfig
        '
        Me.PanelLoopRecord.ResumeLayout(False)
        ' ResumeLayout(False) holds off layout until the whole tree is resumed. PerformLayout is
        ' then run on the containers that hold AutoSize or Fill children, so their sizes are
        ' recalculated once.
        Me.PanelLoopRecord.PerformLayout()
        Me.Panel113.ResumeLayout(False)
        Me.Panel113.PerformLayout()
        Me.Panel70.ResumeLayout(False)
        ' Panel70 and Panel75 are resumed without a PerformLayout call of their own.
        Me.Panel75.ResumeLayout(False)
        Me.LoopRecordPanel4.ResumeLayout(False)
        Me.LoopRecordPanel4.PerformLayout()
        ' The form itself is resumed without a layout pass. Layout happens when the form next lays
        ' out or is shown.
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These fields belong to the text-loop panel and match the record-loop fields one for one.
    ''' CreatePanelLoopText assigns them, apart from PanelLoopText and SplitContainer1.
    ''' </summary>
    Friend WithEvents PanelLoopText As System.Windows.Forms.Panel
    Friend WithEvents Panel114 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopTextErrorProc As System.Windows.Forms.TextBox
    Friend WithEvents Label92 As System.Windows.Forms.Label
    ''' <summary>
    ''' Because this field is Private, code outside FormConfig cannot reach the check box, unlike
    ''' the Friend fields around it.
    ''' </summary>
    Private WithEvents chkLoopTextErrCatch As System.Windows.Forms.CheckBox
    Friend WithEvents Panel66 As System.Windows.Forms.Panel
    Friend WithEvents Panel69 As System.Windows.Forms.Panel
    Friend WithEvents cboLoopTextReadTextOpenReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents LoopTextPanel4 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopTextUntil As System.Windows.Forms.TextBox
    Friend WithEvents LoopTextLabelUntil As System.Windows.Forms.Label
    ''' <summary>
    ''' Fills the open-step list for a text-loop node and resets its error settings. Names are
    ''' gathered from ReadTextType tags, starting at the node's parent.
    ''' </summary>
    Private Sub InitializeControlOnLoopTextType(vNode As TreeNode)
        ' This list is passed to FindTagEnumerateNames, and afterwards each element is read as a
        ' String.
        Dim aVisitedTagDataValueList As New ArrayList()
        ' vNode.Parent is read before the call, so a Nothing vNode throws NullReferenceException
        ' here. For a root node, Nothing is passed as the starting node.
        mTreeCtrl.FindTagEnumerateNames("ReadTextType", vNode.Parent, aVisitedTagDataValueList)
        ' Each name is used as both key and value. SelectedValue therefore equals the displayed
        ' name.
        Dim aList As New ArrayList()
        With aList
            For Each vTagDataValue In aVisitedTagDataValueList
                ' Converting from Object to String implicitly turns a Nothing element into Nothing
                ' and throws on an element that cannot be converted.
                Dim aTagDataValue As String = vTagDataValue
                ' The ArrayList does not remove duplicates, so a name found twice shows up twice
                ' in the combo box.
                .Add(New KeyValuePair(Of String, String)(aTagDataValue, aTagDataValue))
            Next
        End With
        ' If no names are found, DataSource is left as it was, so the combo box keeps whatever
        ' list it had before.
        If (aList.Count > 0) Then
            With Me.cboLoopTextReadTextOpenReference
                ' DataSource is assigned before DisplayMember and ValueMember, so the items are
                ' bound first and only then told which KeyValuePair property to show.
                .DataSource = aList
                ' "Value" and "Key" bind to the KeyValuePair properties of the same names.
                ' Renaming them breaks the binding.
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' An empty mAddProcRefName selects the first name found.
                If (mAddProcRefName = "") Then
                    ' Index 0 is always valid here because this branch runs only when aList has at
                    ' least one entry.
                    .SelectedIndex = 0
                Else
                    ' The pattern's group takes everything between the first "(" and the last ")".
                    ' For example, "a(b)(c)" gives "b)(c". The result is applied by text, so it
                    ' has to match one of the listed names exactly to select it.
                    .Text = eDocArrangement2Lib.CommonLibClass.GetStringWithRegEx(mAddProcRefName, "\((.+)\)", System.Text.RegularExpressions.RegexOptions.None)
                End If
            End With
        End If
        ' The error settings always start cleared for this node, so values from an earlier node do
        ' not carry over.
        Me.chkLoopTextErrCatch.Checked = False
        ' Only the two error fields are reset. txtLoopTextUntil keeps whatever text it already
        ' had.
        Me.txtLoopTextErrorProc.Text = ""
    End Sub
    ''' <summary>
    ''' Builds the text-loop settings panel. Like the record panel, it needs PanelLoopText and
    ''' SplitContainer1 to exist before the call, because neither is created here.
    ''' </summary>
    Private Sub CreatePanelLoopText()
        ' The steps are the same as in CreatePanelLoopRecord: create, suspend, configure, add to
        ' Panel2, then resume in the same order.
        Me.Panel114 = New System.Windows.Forms.Panel()
        Me.txtLoopTextErrorProc = New System.Windows.Forms.TextBox()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.chkLoopTextErrCatch = New System.Windows.Forms.CheckBox()
        Me.Panel66 = New System.Windows.Forms.Panel()
        Me.Panel69 = New System.Windows.Forms.Panel()
        Me.cboLoopTextReadTextOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.LoopTextPanel4 = New System.Windows.Forms.Panel()
        Me.txtLoopTextUntil = New System.Windows.Forms.TextBox()
        Me.LoopTextLabelUntil = New System.Windows.Forms.Label()
        Me.PanelLoopText.SuspendLayout()
        Me.Panel114.SuspendLayout()
        Me.Panel66.SuspendLayout()
        Me.Panel69.SuspendLayout()
        Me.LoopTextPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelLoopText
        '
        Me.PanelLoopText.Controls.Add(Me.Panel114)
        Me.PanelLoopText.Controls.Add(Me.chkLoopTextErrCatch)
        Me.PanelLoopText.Controls.Add(Me.LoopTextPanel4)
        Me.PanelLoopText.Controls.Add(Me.Panel66)
        Me.PanelLoopText.Controls.Add(Me.Label54)
        ' No Dock is set on PanelLoopText here, so these fixed coordinates alone decide where it
        ' sits inside Panel2.
        Me.PanelLoopText.Location = New System.Drawing.Point(114, 52)
        Me.PanelLoopText.Name = "PanelLoopText"
        Me.PanelLoopText.Size = New System.Drawing.Size(573, 347)
        Me.PanelLoopText.TabIndex = 9
        '
        'Panel114
        '
        Me.Panel114.Controls.Add(Me.txtLoopTextErrorProc)
        Me.Panel114.Controls.Add(Me.Label92)
        Me.Panel114.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel114.Location = New System.Drawing.Point(0, 124)
        Me.Panel114.Name = "Panel114"
        ' Inside the 5-pixel padding, the text box starts at 5+92=97 and is 573-10-92=471 wide and
        ' 223-10=213 high.
        Me.Panel114.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel114.Size = New System.Drawing.Size(573, 223)
        Me.Panel114.TabIndex = 16
        '
        'txtLoopTextErrorProc
        '
        Me.txtLoopTextErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopTextErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopTextErrorProc.Location = New System.Drawing.Point(97, 5)
        Me.txtLoopTextErrorProc.Multiline = True
        Me.txtLoopTextErrorProc.Name = "txtLoopTextErrorProc"
        Me.txtLoopTextErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLoopTextErrorProc.Size = New System.Drawing.Size(471, 213)
        Me.txtLoopTextErrorProc.TabIndex = 11
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label92.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label92.Location = New System.Drawing.Point(5, 5)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(92, 18)
        Me.Label92.TabIndex = 10
        Me.Label92.Text = "エラー時の処理"
        '
        'chkLoopTextErrCatch
        '
        Me.chkLoopTextErrCatch.AutoSize = True
        Me.chkLoopTextErrCatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLoopTextErrCatch.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkLoopTextErrCatch.Location = New System.Drawing.Point(0, 102)
        Me.chkLoopTextErrCatch.Name = "chkLoopTextErrCatch"
        Me.chkLoopTextErrCatch.Size = New System.Drawing.Size(573, 22)
        ' The tab order for this panel runs Label54 11, Panel66 12, LoopTextPanel4 13, check box
        ' 14 and Panel114 16, which follows the visual order from top to bottom.
        Me.chkLoopTextErrCatch.TabIndex = 14
        Me.chkLoopTextErrCatch.Text = "エラー発生時にループを中止する"
        Me.chkLoopTextErrCatch.UseVisualStyleBackColor = True
        '
        'Panel66
        '
        Me.Panel66.AutoSize = True
        ' Label59 is 110 wide, so Panel69 and its combo box start at x=110.
        Me.Panel66.Controls.Add(Me.Panel69)
        ' Panel69 is added before Label59, so Label59 docks Left first and Panel69 docks Top in
        ' the remaining width.
        Me.Panel66.Controls.Add(Me.Label59)
        Me.Panel66.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel66.Location = New System.Drawing.Point(0, 18)
        Me.Panel66.Name = "Panel66"
        Me.Panel66.Size = New System.Drawing.Size(573, 45)
        Me.Panel66.TabIndex = 12
        '
        'Panel69
        '
        Me.Panel69.Controls.Add(Me.cboLoopTextReadTextOpenReference)
        Me.Panel69.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel69.Location = New System.Drawing.Point(110, 0)
        Me.Panel69.Name = "Panel69"
        ' The padding leaves 463-20=443 pixels of width for the combo box, which starts at
        ' (10,10).
        Me.Panel69.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel69.Size = New System.Drawing.Size(463, 45)
        Me.Panel69.TabIndex = 5
        '
        'cboLoopTextReadTextOpenReference
        '
        Me.cboLoopTextReadTextOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboLoopTextReadTextOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoopTextReadTextOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboLoopTextReadTextOpenReference.FormattingEnabled = True
        Me.cboLoopTextReadTextOpenReference.Location = New System.Drawing.Point(10, 10)
        Me.cboLoopTextReadTextOpenReference.Name = "cboLoopTextReadTextOpenReference"
        Me.cboLoopTextReadTextOpenReference.Size = New System.Drawing.Size(443, 28)
        Me.cboLoopTextReadTextOpenReference.TabIndex = 2
        '
        'Label59
        '
        Me.Label59.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label59.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label59.Location = New System.Drawing.Point(0, 0)
        Me.Label59.Name = "Label59"
        ' Unlike Label69 in the record panel, this label has a 10-pixel right padding instead of
        ' 5, and it is 110 pixels wide instead of 120.
        Me.Label59.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label59.Size = New System.Drawing.Size(110, 45)
        Me.Label59.TabIndex = 4
        Me.Label59.Text = "オープン処理名"
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.Color.Gray
        Me.Label54.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label54.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label54.Location = New System.Drawing.Point(0, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label54.Size = New System.Drawing.Size(573, 18)
        Me.Label54.TabIndex = 11
        Me.Label54.Text = "テキスト行の繰り返し処理"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoopTextPanel4
        '
        Me.LoopTextPanel4.Controls.Add(Me.txtLoopTextUntil)
        Me.LoopTextPanel4.Controls.Add(Me.LoopTextLabelUntil)
        Me.LoopTextPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.LoopTextPanel4.Location = New System.Drawing.Point(0, 63)
        Me.LoopTextPanel4.Name = "LoopTextPanel4"
        Me.LoopTextPanel4.Padding = New System.Windows.Forms.Padding(5)
        Me.LoopTextPanel4.Size = New System.Drawing.Size(573, 39)
        Me.LoopTextPanel4.TabIndex = 13
        '
        'txtLoopTextUntil
        '
        Me.txtLoopTextUntil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopTextUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopTextUntil.Location = New System.Drawing.Point(69, 5)
        Me.txtLoopTextUntil.Name = "txtLoopTextUntil"
        Me.txtLoopTextUntil.Size = New System.Drawing.Size(499, 27)
        Me.txtLoopTextUntil.TabIndex = 3
        '
        'LoopTextLabelUntil
        '
        Me.LoopTextLabelUntil.AutoSize = True
        Me.LoopTextLabelUntil.Dock = System.Windows.Forms.DockStyle.Left
        Me.LoopTextLabelUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopTextLabelUntil.Location = New System.Drawing.Point(5, 5)
        Me.LoopTextLabelUntil.Name = "LoopTextLabelUntil"
        Me.LoopTextLabelUntil.Padding = New System.Windows.Forms.Padding(0, 4, 3, 0)
        Me.LoopTextLabelUntil.Size = New System.Drawing.Size(64, 24)
        Me.LoopTextLabelUntil.TabIndex = 5
        Me.LoopTextLabelUntil.Text = "中断条件"
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelLoopText)
        '
        'FormConfig
        '
        Me.PanelLoopText.ResumeLayout(False)
        ' PerformLayout is run only on PanelLoopText, Panel114 and LoopTextPanel4, matching the
        ' record panel's closing block.
        Me.PanelLoopText.PerformLayout()
        Me.Panel114.ResumeLayout(False)
        Me.Panel114.PerformLayout()
        Me.Panel66.ResumeLayout(False)
        Me.Panel69.ResumeLayout(False)
        Me.LoopTextPanel4.ResumeLayout(False)
        Me.LoopTextPanel4.PerformLayout()
        ' The form is resumed without a layout pass, the same as at the end of
        ' CreatePanelLoopRecord.
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These fields are for an annotation-loop panel. It has the same error-handling, abort check
    ''' box and stop-condition controls as the other two panels, plus a direction combo box.
    ''' </summary>
    Friend WithEvents PanelLoopXdwAnnotation As System.Windows.Forms.Panel
    Friend WithEvents Panel140 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopXdwAnnotationErrorProc As System.Windows.Forms.TextBox
    Friend WithEvents Label107 As System.Windows.Forms.Label
    ''' <summary>
    ''' Like the other two abort check boxes, this one is declared Private while its sibling
    ''' controls are Friend.
    ''' </summary>
    Private WithEvents chkLoopXdwAnnotationErrCatch As System.Windows.Forms.CheckBox
    Friend WithEvents Panel143 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopXdwAnnotationUntil As System.Windows.Forms.TextBox
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents cboLoopXdwAnnotationDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label110 As System.Windows.Forms.Label
End Class
