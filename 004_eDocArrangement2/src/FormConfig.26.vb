' Builds and drives the settings area for a conditional-branch node. CreatePanelIf fills PanelIf
' with a radio pair, an error-count combo and a condition text box, while CreatePanelIfThen and
' CreatePanelIfElse each fill a panel that holds only a header label. Each Create method adds its
' panel to SplitContainer1.Panel2. None of them constructs PanelIf, PanelIfThen, PanelIfElse or
' SplitContainer1, so those objects must already exist when the methods run.
' InitializeControlOnIfType then resets PanelIf to error-count mode, and the rdoIfError handler
' keeps only one of the two option sub-panels visible.
Imports eDocArrangement2Lib

Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CreatePanelIf assigns these fields. Because they are declared WithEvents, the Handles clause
    ''' on rdoIfError_CheckedChanged is attached at the moment CreatePanelIf assigns the new
    ''' RadioButton to rdoIfError, and not before.
    ''' </summary>
    Friend WithEvents PanelIf As System.Windows.Forms.Panel
    Friend WithEvents PanelIfCondition As System.Windows.Forms.Panel
    Friend WithEvents txtIfCondition As System.Windows.Forms.TextBox
    Friend WithEvents IfLabel03 As System.Windows.Forms.Label
    Friend WithEvents PanelIfErrorCount As System.Windows.Forms.Panel
    Friend WithEvents IfPanel01 As System.Windows.Forms.Panel
    Friend WithEvents cboIfErrorCount As System.Windows.Forms.ComboBox
    Friend WithEvents IfPanel04 As System.Windows.Forms.Panel
    Friend WithEvents IfLabel01 As System.Windows.Forms.Label
    Friend WithEvents IfPanel02 As System.Windows.Forms.Panel
    Friend WithEvents rdoIfCondition As System.Windows.Forms.RadioButton
    Friend WithEvents rdoIfError As System.Windows.Forms.RadioButton
    Friend WithEvents IfLabel02 As System.Windows.Forms.Label
    ''' <summary>
    ''' Resets the If panel for a node. A fresh ComboBoxClass wraps cboIfErrorCount and adds two
    ''' value/text pairs, "0" and "1". BindData is then called with "0" in selectedValue mode, so
    ''' the items are added before that call.
    ''' </summary>
    Private Sub InitializeControlOnIfType(ByVal vNode As TreeNode)
        Dim obj As New ComboBoxClass(Me.cboIfErrorCount)

        obj.AddItem("0", "0回")
        obj.AddItem("1", "1回以上")

        obj.BindData("0", ComboBoxClass.SelectType.selectedValue)

        Me.txtIfCondition.Text = ""
        ' Checked raises CheckedChanged only when its value actually changes. On the first call,
        ' going from False to True shows PanelIfErrorCount and hides PanelIfCondition. On later
        ' calls where it is already checked, the visibility the handler set earlier still matches.
        Me.rdoIfError.Checked = True
        Me.rdoIfCondition.Checked = False
    End Sub

    ''' <summary>
    ''' Both radio buttons sit in IfPanel02, so WinForms treats them as one exclusive group.
    ''' Checking rdoIfCondition unchecks rdoIfError and raises this same event, which is why one
    ''' handler on rdoIfError covers both choices.
    ''' </summary>
    Private Sub rdoIfError_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoIfError.CheckedChanged
        If Me.rdoIfError.Checked Then
            ' Both sub-panels are docked Top in PanelIf, and a hidden docked control takes no
            ' space. Whichever one is visible therefore sits directly under the radio row at y =
            ' 64.
            Me.PanelIfErrorCount.Visible = True
            Me.PanelIfCondition.Visible = False
        Else
            Me.PanelIfErrorCount.Visible = False
            Me.PanelIfCondition.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' PanelIf is used here but not created, so it must be instantiated before this runs; otherwise
    ''' PanelIf.SuspendLayout throws NullReferenceException. The child controls must be created
    ''' before the SuspendLayout calls, because those calls reach the new panels.
    ''' </summary>
    Private Sub CreatePanelIf()
        Me.PanelIfCondition = New System.Windows.Forms.Panel()
        Me.txtIfCondition = New System.Windows.Forms.TextBox()
        Me.IfLabel03 = New System.Windows.Forms.Label()
        Me.PanelIfErrorCount = New System.Windows.Forms.Panel()
        Me.IfPanel01 = New System.Windows.Forms.Panel()
        Me.cboIfErrorCount = New System.Windows.Forms.ComboBox()
        Me.IfPanel04 = New System.Windows.Forms.Panel()
        Me.IfLabel01 = New System.Windows.Forms.Label()
        Me.IfPanel02 = New System.Windows.Forms.Panel()
        Me.rdoIfCondition = New System.Windows.Forms.RadioButton()
        Me.rdoIfError = New System.Windows.Forms.RadioButton()
        Me.IfLabel02 = New System.Windows.Forms.Label()
        ' Suspending layout lets docking be worked out once when layout resumes, instead of after
        ' every property set below. Each SuspendLayout here is paired with a ResumeLayout at the
        ' end of the method.
        Me.PanelIf.SuspendLayout()
        Me.PanelIfCondition.SuspendLayout()
        Me.PanelIfErrorCount.SuspendLayout()
        Me.IfPanel01.SuspendLayout()
        Me.IfPanel04.SuspendLayout()
        Me.IfPanel02.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelIf
        '
        Me.PanelIf.Controls.Add(Me.PanelIfCondition)
        Me.PanelIf.Controls.Add(Me.PanelIfErrorCount)
        Me.PanelIf.Controls.Add(Me.IfPanel02)
        Me.PanelIf.Controls.Add(Me.IfLabel02)
        Me.PanelIf.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PanelIf.Location = New System.Drawing.Point(165, 87)
        Me.PanelIf.Name = "PanelIf"
        Me.PanelIf.Size = New System.Drawing.Size(471, 277)
        Me.PanelIf.TabIndex = 36
        '
        'PanelIfCondition
        '
        Me.PanelIfCondition.AutoSize = True
        ' IfLabel03 is added last, so it is docked Left first and the text box takes the width
        ' that remains. Worked: 471 minus padding 15 and 10 minus the label's 45 gives 401, the
        ' text box width. Its x is 15 + 45 = 60.
        Me.PanelIfCondition.Controls.Add(Me.txtIfCondition)
        Me.PanelIfCondition.Controls.Add(Me.IfLabel03)
        Me.PanelIfCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelIfCondition.Location = New System.Drawing.Point(0, 104)
        Me.PanelIfCondition.Name = "PanelIfCondition"
        Me.PanelIfCondition.Padding = New System.Windows.Forms.Padding(15, 10, 10, 5)
        Me.PanelIfCondition.Size = New System.Drawing.Size(471, 42)
        Me.PanelIfCondition.TabIndex = 14
        '
        'txtIfCondition
        '
        Me.txtIfCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtIfCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtIfCondition.Location = New System.Drawing.Point(60, 10)
        Me.txtIfCondition.Name = "txtIfCondition"
        Me.txtIfCondition.Size = New System.Drawing.Size(401, 27)
        Me.txtIfCondition.TabIndex = 0
        '
        'IfLabel03
        '
        Me.IfLabel03.AutoSize = True
        Me.IfLabel03.Dock = System.Windows.Forms.DockStyle.Left
        Me.IfLabel03.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IfLabel03.Location = New System.Drawing.Point(15, 10)
        Me.IfLabel03.Name = "IfLabel03"
        Me.IfLabel03.Padding = New System.Windows.Forms.Padding(0, 4, 10, 0)
        Me.IfLabel03.Size = New System.Drawing.Size(45, 24)
        Me.IfLabel03.TabIndex = 4
        Me.IfLabel03.Text = "条件"
        '
        'PanelIfErrorCount
        '
        Me.PanelIfErrorCount.Controls.Add(Me.IfPanel01)
        Me.PanelIfErrorCount.Controls.Add(Me.IfPanel04)
        Me.PanelIfErrorCount.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelIfErrorCount.Location = New System.Drawing.Point(0, 64)
        Me.PanelIfErrorCount.Name = "PanelIfErrorCount"
        Me.PanelIfErrorCount.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.PanelIfErrorCount.Size = New System.Drawing.Size(471, 40)
        Me.PanelIfErrorCount.TabIndex = 1
        '
        'IfPanel01
        '
        Me.IfPanel01.Controls.Add(Me.cboIfErrorCount)
        Me.IfPanel01.Dock = System.Windows.Forms.DockStyle.Left
        Me.IfPanel01.Location = New System.Drawing.Point(188, 0)
        Me.IfPanel01.Name = "IfPanel01"
        Me.IfPanel01.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.IfPanel01.Size = New System.Drawing.Size(99, 40)
        Me.IfPanel01.TabIndex = 1
        '
        'cboIfErrorCount
        '
        Me.cboIfErrorCount.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList blocks typed text, so the combo's selection can only be one of the items
        ' added in InitializeControlOnIfType.
        Me.cboIfErrorCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIfErrorCount.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboIfErrorCount.FormattingEnabled = True
        Me.cboIfErrorCount.Location = New System.Drawing.Point(10, 5)
        Me.cboIfErrorCount.Name = "cboIfErrorCount"
        Me.cboIfErrorCount.Size = New System.Drawing.Size(79, 28)
        Me.cboIfErrorCount.TabIndex = 4
        '
        'IfPanel04
        '
        Me.IfPanel04.Controls.Add(Me.IfLabel01)
        Me.IfPanel04.Dock = System.Windows.Forms.DockStyle.Left
        Me.IfPanel04.Location = New System.Drawing.Point(10, 0)
        Me.IfPanel04.Name = "IfPanel04"
        Me.IfPanel04.Padding = New System.Windows.Forms.Padding(5, 5, 10, 5)
        Me.IfPanel04.Size = New System.Drawing.Size(178, 40)
        Me.IfPanel04.TabIndex = 0
        '
        'IfLabel01
        '
        Me.IfLabel01.Dock = System.Windows.Forms.DockStyle.Left
        Me.IfLabel01.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IfLabel01.Location = New System.Drawing.Point(5, 5)
        Me.IfLabel01.Name = "IfLabel01"
        Me.IfLabel01.Padding = New System.Windows.Forms.Padding(0, 4, 0, 5)
        Me.IfLabel01.Size = New System.Drawing.Size(173, 30)
        Me.IfLabel01.TabIndex = 5
        Me.IfLabel01.Text = "処理階層内のエラー回数が"
        '
        'IfPanel02
        '
        Me.IfPanel02.Controls.Add(Me.rdoIfCondition)
        Me.IfPanel02.Controls.Add(Me.rdoIfError)
        Me.IfPanel02.Dock = System.Windows.Forms.DockStyle.Top
        Me.IfPanel02.Location = New System.Drawing.Point(0, 18)
        Me.IfPanel02.Name = "IfPanel02"
        Me.IfPanel02.Size = New System.Drawing.Size(471, 46)
        Me.IfPanel02.TabIndex = 16
        '
        'rdoIfCondition
        '
        Me.rdoIfCondition.AutoSize = True
        Me.rdoIfCondition.Location = New System.Drawing.Point(165, 13)
        Me.rdoIfCondition.Name = "rdoIfCondition"
        Me.rdoIfCondition.Size = New System.Drawing.Size(92, 24)
        Me.rdoIfCondition.TabIndex = 16
        Me.rdoIfCondition.TabStop = True
        Me.rdoIfCondition.Text = "条件で判定"
        Me.rdoIfCondition.UseVisualStyleBackColor = True
        '
        'rdoIfError
        '
        Me.rdoIfError.AutoSize = True
        Me.rdoIfError.Location = New System.Drawing.Point(13, 13)
        Me.rdoIfError.Name = "rdoIfError"
        Me.rdoIfError.Size = New System.Drawing.Size(131, 24)
        Me.rdoIfError.TabIndex = 15
        Me.rdoIfError.TabStop = True
        Me.rdoIfError.Text = "エラー回数で判定"
        Me.rdoIfError.UseVisualStyleBackColor = True
        '
        'IfLabel02
        '
        Me.IfLabel02.BackColor = System.Drawing.Color.Gray
        Me.IfLabel02.Dock = System.Windows.Forms.DockStyle.Top
        Me.IfLabel02.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IfLabel02.Location = New System.Drawing.Point(0, 0)
        Me.IfLabel02.Name = "IfLabel02"
        Me.IfLabel02.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.IfLabel02.Size = New System.Drawing.Size(471, 18)
        Me.IfLabel02.TabIndex = 11
        Me.IfLabel02.Text = "条件分岐"
        Me.IfLabel02.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelIf)
        ' ResumeLayout(False) ends suspension without laying out at once. PerformLayout is then
        ' called only on PanelIf, PanelIfCondition and IfPanel02, whose contents include AutoSize
        ' controls, to force a single layout pass. PanelIfErrorCount, IfPanel01 and IfPanel04 are
        ' only resumed.
        Me.PanelIf.ResumeLayout(False)
        Me.PanelIf.PerformLayout()
        Me.PanelIfCondition.ResumeLayout(False)
        Me.PanelIfCondition.PerformLayout()
        Me.PanelIfErrorCount.ResumeLayout(False)
        Me.IfPanel01.ResumeLayout(False)
        Me.IfPanel04.ResumeLayout(False)
        Me.IfPanel02.ResumeLayout(False)
        Me.IfPanel02.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelIfElse As System.Windows.Forms.Panel
    Friend WithEvents IfElseLabel01 As System.Windows.Forms.Label
    ''' <summary>
    ''' Fills the panel for the unmet-condition branch with a single gray header label and no
    ''' inputs. PanelIfElse must already be instantiated, or SuspendLayout throws
    ''' NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelIfElse()
        Me.IfElseLabel01 = New System.Windows.Forms.Label()
        Me.PanelIfElse.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelIfElse
        '
        Me.PanelIfElse.Controls.Add(Me.IfElseLabel01)
        Me.PanelIfElse.Location = New System.Drawing.Point(186, 168)
        Me.PanelIfElse.Name = "PanelIfElse"
        Me.PanelIfElse.Size = New System.Drawing.Size(428, 115)
        Me.PanelIfElse.TabIndex = 49
        '
        'IfElseLabel01
        '
        Me.IfElseLabel01.BackColor = System.Drawing.Color.Gray
        Me.IfElseLabel01.Dock = System.Windows.Forms.DockStyle.Top
        Me.IfElseLabel01.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IfElseLabel01.Location = New System.Drawing.Point(0, 0)
        Me.IfElseLabel01.Name = "IfElseLabel01"
        Me.IfElseLabel01.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.IfElseLabel01.Size = New System.Drawing.Size(428, 18)
        Me.IfElseLabel01.TabIndex = 11
        Me.IfElseLabel01.Text = "条件を満たしていない場合"
        Me.IfElseLabel01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelIfElse)
        Me.PanelIfElse.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelIfThen As System.Windows.Forms.Panel
    Friend WithEvents IfThenLabel01 As System.Windows.Forms.Label
    ''' <summary>
    ''' Same construction as CreatePanelIfElse but for the met-condition branch, with its own size
    ''' and position. PanelIfThen must already exist before this is called.
    ''' </summary>
    Private Sub CreatePanelIfThen()
        Me.IfThenLabel01 = New System.Windows.Forms.Label()
        Me.PanelIfThen.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelIfThen
        '
        Me.PanelIfThen.Controls.Add(Me.IfThenLabel01)
        Me.PanelIfThen.Location = New System.Drawing.Point(186, 149)
        Me.PanelIfThen.Name = "PanelIfThen"
        Me.PanelIfThen.Size = New System.Drawing.Size(429, 152)
        Me.PanelIfThen.TabIndex = 48
        '
        'IfThenLabel01
        '
        Me.IfThenLabel01.BackColor = System.Drawing.Color.Gray
        Me.IfThenLabel01.Dock = System.Windows.Forms.DockStyle.Top
        Me.IfThenLabel01.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IfThenLabel01.Location = New System.Drawing.Point(0, 0)
        Me.IfThenLabel01.Name = "IfThenLabel01"
        Me.IfThenLabel01.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.IfThenLabel01.Size = New System.Drawing.Size(429, 18)
        Me.IfThenLabel01.TabIndex = 11
        Me.IfThenLabel01.Text = "条件を満たしている場合"
        Me.IfThenLabel01.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelIfThen)
        Me.PanelIfThen.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These are declarations only. They are WithEvents so that any Handles clauses on them bind
    ''' when the fields are assigned. By their names, each DPI text box is paired with a color
    ''' combo, one pair for ImageXdw and one for AppXdw.
    ''' </summary>
    Friend WithEvents PanelImagingXdw As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwLabel9 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwLabel1 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwPanel2 As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ImagingXdwPanel5 As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwPanel8 As System.Windows.Forms.Panel
    Friend WithEvents txtImagingXdwDpiForImageXdw As System.Windows.Forms.TextBox
    Friend WithEvents ImagingXdwLabel8 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwPanel9 As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwPanel7 As System.Windows.Forms.Panel
    Friend WithEvents cboImagingXdwColorForImageXdw As System.Windows.Forms.ComboBox
    Friend WithEvents ImagingXdwLabel7 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwLabel6 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwGroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ImagingXdwPanel4 As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwPanel11 As System.Windows.Forms.Panel
    Friend WithEvents txtImagingXdwDpiForAppXdw As System.Windows.Forms.TextBox
    Friend WithEvents ImagingXdwLabel5 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwPanel10 As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwPanel6 As System.Windows.Forms.Panel
    Friend WithEvents cboImagingXdwColorForAppXdw As System.Windows.Forms.ComboBox
End Class
