' Builds the settings panel for a step that loops over XDW document annotations, and fills the
' controls of that panel and of a page-loop panel for a selected tree node.
' CreatePanelLoopXdwAnnotation creates the annotation panel's controls in code, docks them into
' rows and places the panel in the second pane of SplitContainer1.
' InitializeControlOnLoopXdwAnnotationType and InitializeControlOnLoopXdwPageType then reset their
' panel. Each binds a reference combo to names collected from the node's parent, binds a
' Normal/Reverse direction combo, and clears the stop condition, the stop-on-error box and the
' error-handling text. The annotation initialiser uses controls made by
' CreatePanelLoopXdwAnnotation, so the panel must be built before it runs.
Imports System.Linq
Imports eDocArrangement2Lib.CommonLibClass
Imports System.Text.RegularExpressions

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls of the annotation-loop panel. CreatePanelLoopXdwAnnotation creates them, not the
    ''' declaration, so they stay Nothing until it runs.
    ''' </summary>
    Friend WithEvents Panel144 As System.Windows.Forms.Panel
    Friend WithEvents Panel145 As System.Windows.Forms.Panel
    Friend WithEvents cboLoopXdwAnnotationAnnotationReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents LoopXdwAnnotationLabel1 As System.Windows.Forms.Label

#Region "メンバー"
#End Region
#Region "処理としてのループコントロールの初期化"
    ''' <summary>
    ''' Resets the annotation-loop panel for vNode. It offers earlier annotation steps as references
    ''' and restores the previously chosen one when mAddProcRefName holds it.
    ''' </summary>
    Private Sub InitializeControlOnLoopXdwAnnotationType(vNode As TreeNode)

        'キーリストコントロールに値を代入する
        Dim arrKey As New ArrayList
        ' Collects names for the "XdwGetAnnotationType" tag into arrKey, starting the search from
        ' vNode's parent rather than from vNode itself.
        mTreeCtrl.FindTagEnumerateNames("XdwGetAnnotationType", vNode.Parent, arrKey)
        Dim lst As New ArrayList

        ' Key and value are the same name, so the combo shows exactly the string it stores.
        For Each entry As String In arrKey
            lst.Add(New KeyValuePair(Of String, String)(entry, entry))
        Next
        ' When no earlier annotation step is found, the combo's list and selection are cleared.
        If lst.Count > 0 Then
            ' The data source is set before DisplayMember and ValueMember, and both are set before
            ' selecting, so the selection below works on the bound pairs.
            With cboLoopXdwAnnotationAnnotationReference
                .DataSource = lst
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' With no stored reference the first found name is chosen. Otherwise the name
                ' inside the stored reference's parentheses is matched.
                If mAddProcRefName = "" Then
                    .SelectedIndex = 0
                Else
                    ' The pattern's group is greedy, so it spans from the first "(" to the last
                    ' ")". For "Get(Step1)" that is "Step1", and for "A(B(C))" it is "B(C)". On a
                    ' DropDownList combo, assigning Text selects the entry whose displayed text
                    ' equals it.
                    Dim v = GetStringWithRegEx(mAddProcRefName, "\((.+)\)", System.Text.RegularExpressions.RegexOptions.None)
                    .Text = v
                End If
            End With
        Else
            cboLoopXdwAnnotationAnnotationReference.DataSource = Nothing
        End If
        '繰り返し方向　上から、下から
        Dim dblDirectionList As New ArrayList
        ' Stored keys are "Normal" and "Reverse". The shown labels mean "from the start" and "from
        ' the end".
        With dblDirectionList
            .Add(New KeyValuePair(Of String, String)("Normal", "先頭から"))
            .Add(New KeyValuePair(Of String, String)("Reverse", "末尾から"))
        End With

        With cboLoopXdwAnnotationDirection
            .DataSource = dblDirectionList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Selecting by value works because ValueMember is "Key", so "Normal" picks the first
            ' pair.
            .SelectedValue = "Normal"
        End With
        'ループ中断条件　初期化
        txtLoopXdwAnnotationUntil.Text = ""
        ' Clearing these stops the stop condition and error settings of a previously shown node
        ' from carrying over.
        chkLoopXdwAnnotationErrCatch.Checked = False
        txtLoopXdwAnnotationErrorProc.Text = ""
    End Sub
    ''' <summary>
    ''' Builds the annotation-loop panel's child controls in code, in designer style.
    ''' PanelLoopXdwAnnotation is not constructed here, so it must already exist or the first access
    ''' to it throws.
    ''' </summary>
    Private Sub CreatePanelLoopXdwAnnotation()
        Me.Panel140 = New System.Windows.Forms.Panel()
        Me.txtLoopXdwAnnotationErrorProc = New System.Windows.Forms.TextBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.chkLoopXdwAnnotationErrCatch = New System.Windows.Forms.CheckBox()
        Me.Panel143 = New System.Windows.Forms.Panel()
        Me.txtLoopXdwAnnotationUntil = New System.Windows.Forms.TextBox()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.cboLoopXdwAnnotationDirection = New System.Windows.Forms.ComboBox()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Panel144 = New System.Windows.Forms.Panel()
        Me.Panel145 = New System.Windows.Forms.Panel()
        Me.cboLoopXdwAnnotationAnnotationReference = New System.Windows.Forms.ComboBox()
        Me.LoopXdwAnnotationLabel1 = New System.Windows.Forms.Label()
        Me.Label112 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container being filled, so docking is computed once when it
        ' is resumed at the end.
        Me.PanelLoopXdwAnnotation.SuspendLayout()
        Me.Panel140.SuspendLayout()
        Me.Panel143.SuspendLayout()
        Me.Panel144.SuspendLayout()
        Me.Panel145.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelLoopXdwAnnotation
        '
        Me.PanelLoopXdwAnnotation.Controls.Add(Me.Panel140)
        ' Docked children are laid out from the last added to the first. Label112 takes the top 18
        ' px. Panel144 follows at y 18 (45 px), Panel143 at y 63 (44 px) and the check box at y
        ' 107 (34 px). Panel140, added first, fills the remaining 348 - 141 = 207 px. Changing the
        ' Add order reorders these rows.
        Me.PanelLoopXdwAnnotation.Controls.Add(Me.chkLoopXdwAnnotationErrCatch)
        Me.PanelLoopXdwAnnotation.Controls.Add(Me.Panel143)
        Me.PanelLoopXdwAnnotation.Controls.Add(Me.Panel144)
        Me.PanelLoopXdwAnnotation.Controls.Add(Me.Label112)
        Me.PanelLoopXdwAnnotation.Location = New System.Drawing.Point(100, 51)
        Me.PanelLoopXdwAnnotation.Name = "PanelLoopXdwAnnotation"
        Me.PanelLoopXdwAnnotation.Size = New System.Drawing.Size(601, 348)
        Me.PanelLoopXdwAnnotation.TabIndex = 29
        '
        'Panel140
        '
        Me.Panel140.Controls.Add(Me.txtLoopXdwAnnotationErrorProc)
        Me.Panel140.Controls.Add(Me.Label107)
        ' Fill makes the error-handling area take all height left below the docked rows.
        Me.Panel140.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel140.Location = New System.Drawing.Point(0, 141)
        Me.Panel140.Name = "Panel140"
        Me.Panel140.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel140.Size = New System.Drawing.Size(601, 207)
        Me.Panel140.TabIndex = 5
        '
        'txtLoopXdwAnnotationErrorProc
        '
        Me.txtLoopXdwAnnotationErrorProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopXdwAnnotationErrorProc.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLoopXdwAnnotationErrorProc.Location = New System.Drawing.Point(115, 5)
        ' Multiline with both scroll bars, so the error-handling text can span many lines.
        Me.txtLoopXdwAnnotationErrorProc.Multiline = True
        Me.txtLoopXdwAnnotationErrorProc.Name = "txtLoopXdwAnnotationErrorProc"
        Me.txtLoopXdwAnnotationErrorProc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLoopXdwAnnotationErrorProc.Size = New System.Drawing.Size(481, 197)
        Me.txtLoopXdwAnnotationErrorProc.TabIndex = 1
        '
        'Label107
        '
        Me.Label107.AutoSize = True
        ' Inside Panel140's 5 px padding, the label sits at x 5 and is 110 wide. The filled text
        ' box therefore starts at x 115 and gets 601 - 115 - 5 = 481 by 207 - 10 = 197.
        Me.Label107.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label107.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label107.Location = New System.Drawing.Point(5, 5)
        Me.Label107.Name = "Label107"
        Me.Label107.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label107.Size = New System.Drawing.Size(110, 20)
        Me.Label107.TabIndex = 10
        Me.Label107.Text = "エラー時の処理"
        '
        'chkLoopXdwAnnotationErrCatch
        '
        Me.chkLoopXdwAnnotationErrCatch.AutoSize = True
        Me.chkLoopXdwAnnotationErrCatch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLoopXdwAnnotationErrCatch.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkLoopXdwAnnotationErrCatch.Location = New System.Drawing.Point(0, 107)
        Me.chkLoopXdwAnnotationErrCatch.Name = "chkLoopXdwAnnotationErrCatch"
        ' The 13 px left padding indents the check box text relative to the header.
        Me.chkLoopXdwAnnotationErrCatch.Padding = New System.Windows.Forms.Padding(13, 5, 5, 5)
        Me.chkLoopXdwAnnotationErrCatch.Size = New System.Drawing.Size(601, 34)
        Me.chkLoopXdwAnnotationErrCatch.TabIndex = 4
        Me.chkLoopXdwAnnotationErrCatch.Text = "エラー発生時にループを中止する"
        Me.chkLoopXdwAnnotationErrCatch.UseVisualStyleBackColor = True
        '
        'Panel143
        '
        Me.Panel143.Controls.Add(Me.txtLoopXdwAnnotationUntil)
        Me.Panel143.Controls.Add(Me.Label119)
        Me.Panel143.Controls.Add(Me.cboLoopXdwAnnotationDirection)
        Me.Panel143.Controls.Add(Me.Label110)
        ' This row holds direction and stop condition side by side. Its left-docked children stack
        ' from the last added.
        Me.Panel143.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel143.Location = New System.Drawing.Point(0, 63)
        Me.Panel143.Name = "Panel143"
        Me.Panel143.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel143.Size = New System.Drawing.Size(601, 44)
        Me.Panel143.TabIndex = 2
        '
        'txtLoopXdwAnnotationUntil
        '
        Me.txtLoopXdwAnnotationUntil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoopXdwAnnotationUntil.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Label110 sits at x 10 (padding) and is 87 wide, putting the combo at 97. The combo is
        ' 122 wide, putting Label119 at 219. Label119 is 71 wide, putting the text box at 290. The
        ' text box fills 601 - 290 - 10 = 301 px.
        Me.txtLoopXdwAnnotationUntil.Location = New System.Drawing.Point(290, 10)
        Me.txtLoopXdwAnnotationUntil.Name = "txtLoopXdwAnnotationUntil"
        Me.txtLoopXdwAnnotationUntil.Size = New System.Drawing.Size(301, 27)
        Me.txtLoopXdwAnnotationUntil.TabIndex = 3
        '
        'Label119
        '
        Me.Label119.AutoSize = True
        Me.Label119.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label119.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label119.Location = New System.Drawing.Point(219, 10)
        Me.Label119.Name = "Label119"
        Me.Label119.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
        Me.Label119.Size = New System.Drawing.Size(71, 24)
        Me.Label119.TabIndex = 5
        Me.Label119.Text = "中断条件"
        '
        'cboLoopXdwAnnotationDirection
        '
        Me.cboLoopXdwAnnotationDirection.Dock = System.Windows.Forms.DockStyle.Left
        ' DropDownList allows no typed text, so after binding the direction is one of the two
        ' bound keys.
        Me.cboLoopXdwAnnotationDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoopXdwAnnotationDirection.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboLoopXdwAnnotationDirection.FormattingEnabled = True
        Me.cboLoopXdwAnnotationDirection.Location = New System.Drawing.Point(97, 10)
        Me.cboLoopXdwAnnotationDirection.Name = "cboLoopXdwAnnotationDirection"
        Me.cboLoopXdwAnnotationDirection.Size = New System.Drawing.Size(122, 28)
        Me.cboLoopXdwAnnotationDirection.TabIndex = 2
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label110.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label110.Location = New System.Drawing.Point(10, 10)
        Me.Label110.Name = "Label110"
        Me.Label110.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label110.Size = New System.Drawing.Size(87, 24)
        Me.Label110.TabIndex = 4
        Me.Label110.Text = "繰り返し方向"
        '
        'Panel144
        '
        Me.Panel144.AutoSize = True
        ' Panel144 sizes to its content. The left-docked caption label is 185 wide, so Panel145
        ' starts at x 185 and spans the remaining 416 px.
        Me.Panel144.Controls.Add(Me.Panel145)
        Me.Panel144.Controls.Add(Me.LoopXdwAnnotationLabel1)
        Me.Panel144.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel144.Location = New System.Drawing.Point(0, 18)
        Me.Panel144.Name = "Panel144"
        Me.Panel144.Size = New System.Drawing.Size(601, 45)
        Me.Panel144.TabIndex = 0
        '
        'Panel145
        '
        Me.Panel145.Controls.Add(Me.cboLoopXdwAnnotationAnnotationReference)
        Me.Panel145.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel145.Location = New System.Drawing.Point(185, 0)
        Me.Panel145.Name = "Panel145"
        Me.Panel145.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel145.Size = New System.Drawing.Size(416, 45)
        Me.Panel145.TabIndex = 0
        '
        'cboLoopXdwAnnotationAnnotationReference
        '
        Me.cboLoopXdwAnnotationAnnotationReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList means the Text assignment in the initialiser can only select an existing
        ' entry, never add free text.
        Me.cboLoopXdwAnnotationAnnotationReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoopXdwAnnotationAnnotationReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboLoopXdwAnnotationAnnotationReference.FormattingEnabled = True
        Me.cboLoopXdwAnnotationAnnotationReference.Location = New System.Drawing.Point(10, 10)
        Me.cboLoopXdwAnnotationAnnotationReference.Name = "cboLoopXdwAnnotationAnnotationReference"
        Me.cboLoopXdwAnnotationAnnotationReference.Size = New System.Drawing.Size(396, 28)
        Me.cboLoopXdwAnnotationAnnotationReference.TabIndex = 0
        '
        'LoopXdwAnnotationLabel1
        '
        Me.LoopXdwAnnotationLabel1.AutoSize = True
        Me.LoopXdwAnnotationLabel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.LoopXdwAnnotationLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LoopXdwAnnotationLabel1.Location = New System.Drawing.Point(0, 0)
        Me.LoopXdwAnnotationLabel1.Name = "LoopXdwAnnotationLabel1"
        Me.LoopXdwAnnotationLabel1.Padding = New System.Windows.Forms.Padding(10, 15, 0, 0)
        Me.LoopXdwAnnotationLabel1.Size = New System.Drawing.Size(185, 35)
        Me.LoopXdwAnnotationLabel1.TabIndex = 5
        Me.LoopXdwAnnotationLabel1.Text = "DWアノテーション取得処理"
        '
        'Label112
        '
        Me.Label112.BackColor = System.Drawing.Color.Gray
        ' Gray header strip docked at the very top, 18 px high, as the panel's title row.
        Me.Label112.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label112.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label112.Location = New System.Drawing.Point(0, 0)
        Me.Label112.Name = "Label112"
        Me.Label112.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label112.Size = New System.Drawing.Size(601, 18)
        Me.Label112.TabIndex = 11
        Me.Label112.Text = "XDW文書アノテーションの繰り返し処理"
        Me.Label112.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelLoopXdwAnnotation)
        ' The panel is already attached to SplitContainer1's second pane here. Resuming with False
        ' and then calling PerformLayout runs one layout pass per container with the final
        ' docking.
        Me.PanelLoopXdwAnnotation.ResumeLayout(False)
        Me.PanelLoopXdwAnnotation.PerformLayout()
        Me.Panel140.ResumeLayout(False)
        Me.Panel140.PerformLayout()
        Me.Panel143.ResumeLayout(False)
        Me.Panel143.PerformLayout()
        Me.Panel144.ResumeLayout(False)
        Me.Panel144.PerformLayout()
        Me.Panel145.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Controls of the page-loop panel used by InitializeControlOnLoopXdwPageType. Nothing in this
    ''' code creates them, so they must exist before that method runs.
    ''' </summary>
    Friend WithEvents PanelLoopXdwPage As System.Windows.Forms.Panel
    Friend WithEvents Panel136 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopXdwPageErrorProc As System.Windows.Forms.TextBox
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Private WithEvents chkLoopXdwPageErrCatch As CheckBox
    Friend WithEvents Panel135 As System.Windows.Forms.Panel
    Friend WithEvents txtLoopXdwPageUntil As System.Windows.Forms.TextBox
    Friend WithEvents Label120 As System.Windows.Forms.Label
    Friend WithEvents cboLoopXdwPageDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents Panel137 As System.Windows.Forms.Panel
    Friend WithEvents Panel138 As System.Windows.Forms.Panel
    Friend WithEvents cboLoopXdwPageOpenReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents Label105 As System.Windows.Forms.Label

    ''' <summary>
    ''' Resets the page-loop panel for vNode. It works like the annotation variant but collects
    ''' opened-document steps and always selects the first reference.
    ''' </summary>
    Private Sub InitializeControlOnLoopXdwPageType(vNode As TreeNode)
        'キーリストコントロールに値を代入する
        Dim arrKey As New ArrayList
        ' The fixed entry "{%DW_GET(OpenName)}" is added before the search so it is offered at the
        ' head of the list.
        arrKey.Add("{%DW_GET(OpenName)}")
        ' Collects names for the "OpenXdwType" tag, searching from vNode's parent.
        mTreeCtrl.FindTagEnumerateNames("OpenXdwType", vNode.Parent, arrKey)
        Dim lst As New ArrayList

        For Each entry As String In arrKey
            lst.Add(New KeyValuePair(Of String, String)(entry, entry))
        Next
        With cboLoopXdwPageOpenReference
            .DataSource = lst
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Unlike the annotation variant, the list is bound without a count check and
            ' mAddProcRefName is not consulted, so the first entry is always selected.
            .SelectedIndex = 0
        End With
        '繰り返し方向　上から、下から

        Dim dblDirectionList As New ArrayList
        ' Same keys as the annotation loop, so both loop types store direction as "Normal" or
        ' "Reverse".
        With dblDirectionList
            .Add(New KeyValuePair(Of String, String)("Normal", "先頭から"))
            .Add(New KeyValuePair(Of String, String)("Reverse", "末尾から"))
        End With

        With cboLoopXdwPageDirection
            .DataSource = dblDirectionList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Selecting by value picks "Normal" because ValueMember is "Key".
            .SelectedValue = "Normal"
        End With
        'ループ中断条件　初期化
        txtLoopXdwPageUntil.Text = ""
        ' Clearing these keeps settings from a previously shown node out of this panel.
        chkLoopXdwPageErrCatch.Checked = False
        txtLoopXdwPageErrorProc.Text = ""
    End Sub
#End Region
End Class
