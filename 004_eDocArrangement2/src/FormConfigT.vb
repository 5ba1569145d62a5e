' Builds and fills the loop settings of the FormConfig form: one panel for repeating a process and
' one for repeating over records. Each initializer asks mTreeCtrl for names stored under a tag,
' starting from the parent of the selected tree node. It loads those names into a drop-down list
' and picks the first one, or the one taken from mAddProcRefName. It then clears the stop
' condition, the stop-on-error check box and the error-handling text. CreatePanelLoopProcess
' builds the process-loop controls and adds them to SplitContainer1.Panel2, so it must run before
' InitializeControlOnLoopProcessType, which reads those fields. Both initializers share
' mAddProcRefName.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "ループ設定"
    ''' <summary>
    ''' ループ設定 - 追加のプロセス参照名称
    ''' </summary>
    Private mAddProcRefName As String

#Region "プロセスの繰り返し処理"
    ''' <summary>
    ''' Prepares the process-loop panel for the node in vNode. The names come from
    ''' "SearchProcessType" entries that mTreeCtrl finds under the node's parent, so the choices
    ''' depend on where the node sits in the tree.
    ''' </summary>
    Private Sub InitializeControlOnLoopProcessType(ByVal vNode As TreeNode)
        Dim wSearchNameList As New ArrayList
        ' wSearchNameList is passed in empty and is read back after the call, so this call is the
        ' only source of combo box entries.
        mTreeCtrl.FindTagEnumerateNames("SearchProcessType", vNode.Parent, wSearchNameList)
        Dim wList As New ArrayList
        With wList
            For Each wName As String In wSearchNameList
                ' Key and value are both the name, so the displayed text and SelectedValue are the
                ' same string.
                .Add(New KeyValuePair(Of String, String)(wName, wName))
            Next wName
        End With
        ' With no names found, the combo box's earlier DataSource and selection stay as they were.
        ' Only the three fields below are reset.
        If (wList.Count > 0) Then
            With cboLoopProcessProcessSearchReference
                ' The list holds KeyValuePair items, so the member names "Value" and "Key" bind to
                ' that structure's properties.
                .DataSource = wList
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' In VB, comparing Nothing with "" is True, so an unset name also selects the
                ' first entry.
                If (mAddProcRefName = "") Then
                    .SelectedIndex = 0
                Else
                    ' The pattern captures text between parentheses, and because .+ is greedy it
                    ' runs from the first "(" to the last ")". For "X(A)(B)" the captured text is
                    ' "A)(B". The combo box is DropDownList, so this assignment only picks an
                    ' entry whose text matches.
                    .Text = CommonLibClass.GetStringWithRegEx(mAddProcRefName, "\((.+)\)", System.Text.RegularExpressions.RegexOptions.None)
                End If
            End With
        End If
        ' These three resets clear values left over from a node shown earlier, whether or not any
        ' names were found.
        txtLoopProcessUntil.Text = ""
        chkLoopProcessErrCatch.Checked = False
        txtLoopProcessErrorProc.Text = ""
    End Sub

    ''' <summary>
    ''' Creates the process-loop panel's controls and places them by docking. Each child's location
    ''' and size here agree with the docked layout the parent's width and padding give.
    ''' </summary>
    Private Sub CreatePanelLoopProcess()
        Me.Panel115 = New System.Windows.Forms.Panel()
        Me.txtLoopProcessErrorProc = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.chkLoopProcessErrCatch = New System.Windows.Forms.CheckBox()
        Me.Panel107 = New System.Windows.Forms.Panel()
        Me.Panel108 = New System.Windows.Forms.Panel()
        Me.cboLoopProcessProcessSearchReference = New System.Windows.Forms.ComboBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.LoopProcessPanel4 = New System.Windows.Forms.Panel()
        Me.txtLoopProcessUntil = New System.Windows.Forms.TextBox()
        Me.LoopProcessLabelUntil = New System.Windows.Forms.Label()
        ' Layout is suspended on every container, so the many property changes below cause one
        ' layout pass rather than one per change.
        Me.PanelLoopProcess.SuspendLayout
        Me.Panel115.SuspendLayout
        Me.Panel107.SuspendLayout
        Me.Panel108.SuspendLayout
        Me.LoopProcessPanel4.SuspendLayout
        Me.SuspendLayout
        '
        'PanelLoopProcess
        '
        Me.PanelLoopProcess.Controls.Add(Me.Panel115)
        ' WinForms docks controls in reverse order of adding, so Label83, added last, takes the
        ' top first at y=0 with height 18. Then Panel107 follows at y=18 (height 45),
        ' LoopProcessPanel4 at y=63 (height 39), and the check box at y=102 (height 22). Panel115,
        ' added first, fills what remains from y=124.
        Me.PanelLoopProcess.Controls.Add(Me.chkLoopProcessErrCatch)
        Me.PanelLoopProcess.Controls.Add(Me.LoopProcessPanel4)
        Me.PanelLoopProcess.Controls.Add(Me.Panel107)
        Me.PanelLoopProcess.Controls.Add(Me.Label83)
        Me.PanelLoopProcess.Location = New System.Drawing.Point(115, 45)
        Me.PanelLoopProcess.Name = "PanelLoopProcess"
        Me.PanelLoopProcess.Size = New System.Drawing.Size(571, 360)
        Me.PanelLoopProcess.TabIndex = 23
        '
        'Panel115
        '
        Me.Panel115.Controls.Add(Me.txtLoopProcessErrorProc)
        Me.Panel115.Controls.Add(Me.Label93)
        ' Fill takes the height left after the top-docked controls: 360 - 124 = 236, which matches
        ' the size below.
        Me.Panel115.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel115.Location = New System.Drawing.Point(0, 124)
        Me.Panel115.Name = "Panel115"
        Me.Panel115.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel115.Size = New System.Drawing.Size(571, 236)
        Me.Panel115.TabIndex = 17
        '
        'txtLoopProcessErrorProc
        '
        Me.txtLoopProcessErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopProcessErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The x value of 97 is Panel115's left padding of 5 plus Label93's docked width of 92. The
        ' width of 469 is 571 - 5 - 5 - 92.
        Me.txtLoopProcessErrorProc.Location = New System.Drawing.Point(97, 5)
        ' Multiline with both scroll bars lets several lines of error handling be entered and
        ' scrolled.
        Me.txtLoopProcessErrorProc.Multiline = true
        Me.txtLoopProcessErrorProc.Name = "txtLoopProcessErrorProc"
        Me.txtLoopProcessErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLoopProcessErrorProc.Size = New System.Drawing.Size(469, 226)
        Me.txtLoopProcessErrorProc.TabIndex = 11
        '
        'Label93
        '
        Me.Label93.AutoSize = true
        Me.Label93.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label93.Font = New System.Drawing.Font("メイリオ", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label93.Location = New System.Drawing.Point(5, 5)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(92, 18)
        Me.Label93.TabIndex = 10
        Me.Label93.Text = "エラー時の処理"
        '
        'chkLoopProcessErrCatch
        '
        Me.chkLoopProcessErrCatch.AutoSize = true
        ' Docked at the top with AutoSize, the check box fills the full 571 width. Its text says
        ' the loop stops when an error occurs, and the initializer clears it each time.
        Me.chkLoopProcessErrCatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLoopProcessErrCatch.Font = New System.Drawing.Font("メイリオ", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkLoopProcessErrCatch.Location = New System.Drawing.Point(0, 102)
        Me.chkLoopProcessErrCatch.Name = "chkLoopProcessErrCatch"
        Me.chkLoopProcessErrCatch.Size = New System.Drawing.Size(571, 22)
        Me.chkLoopProcessErrCatch.TabIndex = 13
        Me.chkLoopProcessErrCatch.Text = "エラー発生時にループを中止する"
        Me.chkLoopProcessErrCatch.UseVisualStyleBackColor = true
        '
        'Panel107
        '
        Me.Panel107.AutoSize = true
        ' Label82 is added after Panel108, so it docks to the left first and takes 155 px.
        ' Panel108 then starts at x=155 and is 571 - 155 = 416 wide.
        Me.Panel107.Controls.Add(Me.Panel108)
        Me.Panel107.Controls.Add(Me.Label82)
        Me.Panel107.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel107.Location = New System.Drawing.Point(0, 18)
        Me.Panel107.Name = "Panel107"
        Me.Panel107.Size = New System.Drawing.Size(571, 45)
        Me.Panel107.TabIndex = 11
        '
        'Panel108
        '
        Me.Panel108.Controls.Add(Me.cboLoopProcessProcessSearchReference)
        Me.Panel108.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel108.Location = New System.Drawing.Point(155, 0)
        Me.Panel108.Name = "Panel108"
        Me.Panel108.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel108.Size = New System.Drawing.Size(416, 45)
        Me.Panel108.TabIndex = 5
        '
        'cboLoopProcessProcessSearchReference
        '
        Me.cboLoopProcessProcessSearchReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList blocks free typing, so the value is always one of the names bound in the
        ' initializer, or none.
        Me.cboLoopProcessProcessSearchReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoopProcessProcessSearchReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboLoopProcessProcessSearchReference.FormattingEnabled = true
        Me.cboLoopProcessProcessSearchReference.Location = New System.Drawing.Point(10, 10)
        Me.cboLoopProcessProcessSearchReference.Name = "cboLoopProcessProcessSearchReference"
        ' The width of 396 is Panel108's 416 minus its left and right padding of 10 each. The
        ' x=10, y=10 location comes from the same padding.
        Me.cboLoopProcessProcessSearchReference.Size = New System.Drawing.Size(396, 28)
        Me.cboLoopProcessProcessSearchReference.TabIndex = 2
        '
        'Label82
        '
        Me.Label82.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label82.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label82.Location = New System.Drawing.Point(0, 0)
        Me.Label82.Name = "Label82"
        Me.Label82.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label82.Size = New System.Drawing.Size(155, 45)
        Me.Label82.TabIndex = 4
        Me.Label82.Text = "プロセス検索処理名"
        '
        'Label83
        '
        Me.Label83.BackColor = System.Drawing.Color.Gray
        Me.Label83.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label83.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label83.Location = New System.Drawing.Point(0, 0)
        Me.Label83.Name = "Label83"
        Me.Label83.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label83.Size = New System.Drawing.Size(571, 18)
        Me.Label83.TabIndex = 11
        Me.Label83.Text = "プロセスの繰り返し処理"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoopProcessPanel4
        '
        Me.LoopProcessPanel4.Controls.Add(Me.txtLoopProcessUntil)
        ' The label is added after the text box, so it docks left first at x=5 with width 64. The
        ' text box fills from x=69 with width 571 - 5 - 5 - 64 = 497.
        Me.LoopProcessPanel4.Controls.Add(Me.LoopProcessLabelUntil)
        Me.LoopProcessPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.LoopProcessPanel4.Location = New System.Drawing.Point(0, 63)
        Me.LoopProcessPanel4.Name = "LoopProcessPanel4"
        Me.LoopProcessPanel4.Padding = New System.Windows.Forms.Padding(5)
        Me.LoopProcessPanel4.Size = New System.Drawing.Size(571, 39)
        Me.LoopProcessPanel4.TabIndex = 12
        '
        'txtLoopProcessUntil
        '
        Me.txtLoopProcessUntil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopProcessUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopProcessUntil.Location = New System.Drawing.Point(69, 5)
        Me.txtLoopProcessUntil.Name = "txtLoopProcessUntil"
        Me.txtLoopProcessUntil.Size = New System.Drawing.Size(497, 27)
        Me.txtLoopProcessUntil.TabIndex = 3
        '
        'LoopProcessLabelUntil
        '
        Me.LoopProcessLabelUntil.AutoSize = true
        Me.LoopProcessLabelUntil.Dock = System.Windows.Forms.DockStyle.Left
        Me.LoopProcessLabelUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopProcessLabelUntil.Location = New System.Drawing.Point(5, 5)
        Me.LoopProcessLabelUntil.Name = "LoopProcessLabelUntil"
        Me.LoopProcessLabelUntil.Padding = New System.Windows.Forms.Padding(0, 4, 3, 0)
        Me.LoopProcessLabelUntil.Size = New System.Drawing.Size(64, 24)
        Me.LoopProcessLabelUntil.TabIndex = 5
        Me.LoopProcessLabelUntil.Text = "中断条件"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelLoopProcess)
        ' ResumeLayout(false) re-enables layout without running it at once. PerformLayout then
        ' forces one pass on the containers whose children use AutoSize.
        Me.PanelLoopProcess.ResumeLayout(false)
        Me.PanelLoopProcess.PerformLayout
        Me.Panel115.ResumeLayout(false)
        Me.Panel115.PerformLayout
        Me.Panel107.ResumeLayout(false)
        Me.Panel108.ResumeLayout(false)
        Me.LoopProcessPanel4.ResumeLayout(false)
        Me.LoopProcessPanel4.PerformLayout
        ' Layout is resumed on each container in turn and the form last, which ends the suspension
        ' begun at the top of the method.
        Me.ResumeLayout(false)

    End Sub

    ''' <summary>
    ''' PanelLoopProcess is only created outside this method, so it must exist before
    ''' CreatePanelLoopProcess runs. The method adds children to it and sets its size, but does not
    ''' create it.
    ''' </summary>
    Friend WithEvents PanelLoopProcess As System.Windows.Forms.Panel
    Friend WithEvents Panel115 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopProcessErrorProc As System.Windows.Forms.TextBox
    Friend WithEvents Label93 As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the other controls, this check box is Private, so only FormConfig code can reach it.
    ''' </summary>
    Private WithEvents chkLoopProcessErrCatch As System.Windows.Forms.CheckBox
    Friend WithEvents Panel107 As System.Windows.Forms.Panel
    Friend WithEvents Panel108 As System.Windows.Forms.Panel
    Friend WithEvents cboLoopProcessProcessSearchReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents LoopProcessPanel4 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopProcessUntil As System.Windows.Forms.TextBox
    Friend WithEvents LoopProcessLabelUntil As System.Windows.Forms.Label
#End Region

#Region "レコードの繰り返し処理"
    ''' <summary>
    ''' Same steps as the process-loop initializer, but it collects "ExecuteSqlType" names and fills
    ''' the record-loop controls. It reads the same mAddProcRefName, so a name set for one loop type
    ''' also drives the selection in the other.
    ''' </summary>
    Private Sub InitializeControlOnLoopRecordType(ByVal vNode As TreeNode)
        Dim wExecuteSqlNameList As New ArrayList
        ' The search starts from vNode.Parent, so the node passed in must have a parent before
        ' this call.
        mTreeCtrl.FindTagEnumerateNames("ExecuteSqlType", vNode.Parent, wExecuteSqlNameList)
        Dim wList As New ArrayList
        With wList
            For Each wName As String In wExecuteSqlNameList
                .Add(New KeyValuePair(Of String, String)(wName, wName))
            Next wName
        End With
        ' An empty name list leaves cboLoopRecordExecuteSqlReference unbound or showing its
        ' earlier items.
        If (wList.Count > 0) Then
            With cboLoopRecordExecuteSqlReference
                .DataSource = wList
                .DisplayMember = "Value"
                .ValueMember = "Key"
                If (mAddProcRefName = "") Then
                    .SelectedIndex = 0
                Else
                    ' The same parenthesis pattern as the process loop is used, so both loop types
                    ' expect a reference name in the same "(name)" form.
                    .Text = CommonLibClass.GetStringWithRegEx(mAddProcRefName, "\((.+)\)", System.Text.RegularExpressions.RegexOptions.None)
                End If
            End With
        End If
        txtLoopRecordUntil.Text = ""
        chkLoopRecordErrCatch.Checked = False
        txtLoopRecordErrorProc.Text = ""
    End Sub

    ''' <summary>
    ''' The record-loop panel fields are Nothing until assigned. InitializeControlOnLoopRecordType
    ''' dereferences the combo box, both text boxes and the check box, so they must be created
    ''' before it is called.
    ''' </summary>
    Friend WithEvents PanelLoopRecord As System.Windows.Forms.Panel
    Friend WithEvents Panel113 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopRecordErrorProc As System.Windows.Forms.TextBox
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Private WithEvents chkLoopRecordErrCatch As System.Windows.Forms.CheckBox
    Friend WithEvents Panel70 As System.Windows.Forms.Panel
    Friend WithEvents Panel75 As System.Windows.Forms.Panel
    Friend WithEvents cboLoopRecordExecuteSqlReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents LoopRecordPanel4 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopRecordUntil As System.Windows.Forms.TextBox
    Friend WithEvents LoopRecordLabelUntil As System.Windows.Forms.Label
#End Region

#End Region
#Region "UIパーツ"
    ''' <summary>
    ''' CreatePanelLoopProcess adds PanelLoopProcess to SplitContainer1.Panel2, so SplitContainer1
    ''' must be created before that method runs.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region
#Region "TreeAndPanelControl"
    ''' <summary>
    ''' TreeAndPanelControlオブジェクト
    ''' </summary>
    Private WithEvents mTreeCtrl As TreeAndPanelContorlForTreeDBClass
#End Region


End Class
