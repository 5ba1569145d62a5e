' Builds and prepares a process search panel with three stacked rows (module name, an AND/OR
' joiner and window title), and also declares the sequential-number controls.
' CreatePanelSearchProcess creates the rows' panels, labels, combo boxes and text boxes and
' assigns them to the form's fields. It docks them inside PanelSearchProcess and adds that panel
' to SplitContainer1.Panel2. InitializeControlOnSearchProcessType then binds key/value lists to
' the three combo boxes through those same fields and clears both text boxes. It must run after
' the panel is created, because a later CreatePanelSearchProcess call replaces the combo fields
' with new, unbound controls.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields are declared WithEvents so that Handles clauses can attach to them. Neither
    ''' method below creates, places or lays out any of these sequential-number controls.
    ''' </summary>
    Friend WithEvents PanelSequentialNumber As System.Windows.Forms.Panel
    Friend WithEvents SeqNumPanel53 As System.Windows.Forms.Panel
    Friend WithEvents TabSeqNumberBasic As System.Windows.Forms.TabPage
    Friend WithEvents SeqNumGroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SeqNumLabel91 As System.Windows.Forms.Label
    Friend WithEvents SeqNumPanel15 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumPanel16 As System.Windows.Forms.Panel
    Friend WithEvents btnSeqNumberRefFileTo As System.Windows.Forms.Button
    Friend WithEvents SeqNumLabel48 As System.Windows.Forms.Label
    Friend WithEvents SeqNumGroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents SeqNumPanel48 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumPanel18 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumPanel31 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumLabel83 As System.Windows.Forms.Label
    Friend WithEvents SeqNumPanel47 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumLabel84 As System.Windows.Forms.Label
    Friend WithEvents SeqNumPanel6 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumPanel52 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumLabel60 As System.Windows.Forms.Label
    Friend WithEvents SeqNumPanel8 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumLabel47 As System.Windows.Forms.Label
    Friend WithEvents TabSeqNumberReset As System.Windows.Forms.TabPage
    Friend WithEvents SeqNumLabel28 As System.Windows.Forms.Label
    Friend WithEvents SeqNumPanel4 As System.Windows.Forms.Panel
    Friend WithEvents SeqNumPanel5 As System.Windows.Forms.Panel


    ''' <summary>
    ''' プロセス検索条件の初期化をします
    ''' </summary>
    Private Sub InitializeControlOnSearchProcessType(ByVal vNode As TreeNode)
        ' プロセス検索比較モードの選択リスト作成
        Dim arr = New ArrayList
        With arr
            ' ValueMember is "Key", so SelectedValue returns "=" or "REGEXP" and never the
            ' displayed text. Any code reading or restoring this setting must use these keys.
            .Add(New KeyValuePair(Of String, String)("=", "="))
            .Add(New KeyValuePair(Of String, String)("REGEXP", "正規表現"))
        End With

        With cboProsessModuleCompareMode
            ' Binding an ArrayList of KeyValuePair works because each item exposes Key and Value
            ' properties, which DisplayMember and ValueMember name by string. A misspelt member
            ' name is not caught when compiling.
            .DataSource = arr
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' SelectedValue is set last because it is looked up through ValueMember. With an empty
            ' ValueMember, WinForms throws on setting SelectedValue.
            .SelectedValue = "="
        End With
        ' The condition text is cleared so that no value from an earlier initialisation carries
        ' over.
        txtProsessModuleCondition.Text = ""

        ' プロセス検索比較モードの選択リスト作成
        Dim arr2 = New ArrayList
        ' A second list is built rather than reusing arr. Two combos bound to the same list
        ' instance share one currency manager through the form's BindingContext, so choosing a
        ' mode in one combo would also change the other.
        With arr2
            .Add(New KeyValuePair(Of String, String)("=", "="))
            .Add(New KeyValuePair(Of String, String)("REGEXP", "正規表現"))
        End With

        With cboProsessTitleCompareMode
            .DataSource = arr2
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' The title comparison starts on the "=" key, the same default as the module-name
            ' comparison.
            .SelectedValue = "="
        End With
        txtProsessTitleCondition.Text = ""

        ' プロセス検索条件の選択リスト作成
        Dim arr3 = New ArrayList
        ' In the joiner list each key equals its display text, so SelectedValue and the shown text
        ' coincide here, unlike the compare-mode lists.
        With arr3
            .Add(New KeyValuePair(Of String, String)("AND", "AND"))
            .Add(New KeyValuePair(Of String, String)("OR", "OR"))
        End With

        ' This combo also gets its own list instance, for the same reason as arr2, so it never
        ' follows the selection of the compare-mode combos.
        With cboProsessCondition
            .DataSource = arr3
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' AND is the default, meaning both the module name and the window title conditions
            ' apply.
            .SelectedValue = "AND"
        End With
     
    End Sub

    ''' <summary>
    ''' プロセス検索用パネル
    ''' </summary>
    Private Sub CreatePanelSearchProcess()
        ' Each call creates new child controls and reassigns these fields. PanelSearchProcess is
        ' not created here and must already exist before this method runs.
        Me.Panel102 = New System.Windows.Forms.Panel()
        Me.Panel103 = New System.Windows.Forms.Panel()
        Me.Panel105 = New System.Windows.Forms.Panel()
        Me.txtProsessTitleCondition = New System.Windows.Forms.TextBox()
        Me.cboProsessTitleCompareMode = New System.Windows.Forms.ComboBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Panel128 = New System.Windows.Forms.Panel()
        Me.cboProsessCondition = New System.Windows.Forms.ComboBox()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Panel104 = New System.Windows.Forms.Panel()
        Me.Panel101 = New System.Windows.Forms.Panel()
        Me.txtProsessModuleCondition = New System.Windows.Forms.TextBox()
        Me.cboProsessModuleCompareMode = New System.Windows.Forms.ComboBox()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container so that docking is calculated once after all
        ' children are added, not on each Add. Each call here is paired with a ResumeLayout below.
        Me.PanelSearchProcess.SuspendLayout()
        Me.Panel102.SuspendLayout()
        Me.Panel103.SuspendLayout()
        Me.Panel105.SuspendLayout()
        Me.Panel128.SuspendLayout()
        Me.Panel104.SuspendLayout()
        Me.Panel101.SuspendLayout()
        ' The form itself is suspended too, because the finished panel is added to
        ' SplitContainer1.Panel2, a container inside the form.
        Me.SuspendLayout()
        '
        'PanelSearchProcess
        '
        Me.PanelSearchProcess.Controls.Add(Me.Panel102)
        ' Docked children are laid out from the last added to the first. Label81 therefore takes
        ' the top 18 pixels, and Panel102, added first, fills the remaining 348 − 18 = 330, which
        ' matches its Location y of 18 and height of 330. Swapping these two Add calls would let
        ' the Fill panel take the space before the header.
        Me.PanelSearchProcess.Controls.Add(Me.Label81)
        ' This method sets no Dock on PanelSearchProcess, so this location and size place it at a
        ' fixed position inside SplitContainer1.Panel2.
        Me.PanelSearchProcess.Location = New System.Drawing.Point(146, 51)
        Me.PanelSearchProcess.Name = "PanelSearchProcess"
        Me.PanelSearchProcess.Size = New System.Drawing.Size(509, 348)
        Me.PanelSearchProcess.TabIndex = 22
        '
        'Panel102
        '
        Me.Panel102.Controls.Add(Me.Panel103)
        ' The same reverse rule stacks the three Top-docked rows. Panel104 docks first at y 5 (the
        ' top padding), then Panel128 at 47, then Panel103 at 89. On screen the rows appear as
        ' module name, condition, window title, the reverse of this Add order.
        Me.Panel102.Controls.Add(Me.Panel128)
        Me.Panel102.Controls.Add(Me.Panel104)
        Me.Panel102.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel102.Location = New System.Drawing.Point(0, 18)
        Me.Panel102.Name = "Panel102"
        Me.Panel102.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel102.Size = New System.Drawing.Size(509, 330)
        Me.Panel102.TabIndex = 0
        '
        'Panel103
        '
        Me.Panel103.Controls.Add(Me.Panel105)
        ' Inside the row, Label77 is docked first at x 10 with width 126, then the combo at 136
        ' with width 87. The Fill panel Panel105 takes what is left: it starts at 223 and is 479 −
        ' 223 = 256 wide, where 479 is the row width 489 less the right padding of 10.
        Me.Panel103.Controls.Add(Me.cboProsessTitleCompareMode)
        Me.Panel103.Controls.Add(Me.Label77)
        Me.Panel103.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel103.Location = New System.Drawing.Point(10, 89)
        Me.Panel103.Name = "Panel103"
        Me.Panel103.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        ' Width 489 is Panel102's width 509 less its left and right padding of 10 each. Each row
        ' is 42 high, which sets the y steps of 5, 47 and 89.
        Me.Panel103.Size = New System.Drawing.Size(489, 42)
        ' Row TabIndex values 1, 2 and 3 set the tab order from top to bottom: the module row
        ' (Panel104) first, the condition row next, the title row last.
        Me.Panel103.TabIndex = 3
        '
        'Panel105
        '
        Me.Panel105.Controls.Add(Me.txtProsessTitleCondition)
        Me.Panel105.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel105.Location = New System.Drawing.Point(223, 5)
        Me.Panel105.Name = "Panel105"
        Me.Panel105.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel105.Size = New System.Drawing.Size(256, 32)
        Me.Panel105.TabIndex = 4
        '
        'txtProsessTitleCondition
        '
        Me.txtProsessTitleCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProsessTitleCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtProsessTitleCondition.Location = New System.Drawing.Point(10, 0)
        Me.txtProsessTitleCondition.Name = "txtProsessTitleCondition"
        ' Width 246 is Panel105's width 256 less its left padding of 10, which spaces the text box
        ' away from the combo.
        Me.txtProsessTitleCondition.Size = New System.Drawing.Size(246, 27)
        ' This TabIndex is relative to Panel105. Because Panel105 has TabIndex 4 and the combo has
        ' 3, focus reaches the combo before this text box.
        Me.txtProsessTitleCondition.TabIndex = 0
        '
        'cboProsessTitleCompareMode
        '
        Me.cboProsessTitleCompareMode.Dock = System.Windows.Forms.DockStyle.Left
        ' DropDownList stops free typing, so the mode can only be one of the bound keys.
        Me.cboProsessTitleCompareMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProsessTitleCompareMode.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboProsessTitleCompareMode.FormattingEnabled = True
        Me.cboProsessTitleCompareMode.Location = New System.Drawing.Point(136, 5)
        Me.cboProsessTitleCompareMode.Name = "cboProsessTitleCompareMode"
        Me.cboProsessTitleCompareMode.Size = New System.Drawing.Size(87, 28)
        Me.cboProsessTitleCompareMode.TabIndex = 3
        '
        'Label77
        '
        Me.Label77.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label77.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label77.Location = New System.Drawing.Point(10, 5)
        Me.Label77.Name = "Label77"
        ' A top padding of 4 moves the label text down inside its 32-pixel height so that it lines
        ' up more closely with the 28-high combo beside it.
        Me.Label77.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label77.Size = New System.Drawing.Size(126, 32)
        ' Label77 and the combo share TabIndex 3. Labels do not take focus, so the tie does not
        ' change the tab order.
        Me.Label77.TabIndex = 3
        Me.Label77.Text = "Windowタイトル"
        '
        'Panel128
        '
        Me.Panel128.Controls.Add(Me.cboProsessCondition)
        Me.Panel128.Controls.Add(Me.Label95)
        ' The middle row holds only a label and the joiner combo. It has no Fill child, so the
        ' space right of the combo stays empty.
        Me.Panel128.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel128.Location = New System.Drawing.Point(10, 47)
        Me.Panel128.Name = "Panel128"
        Me.Panel128.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel128.Size = New System.Drawing.Size(489, 42)
        Me.Panel128.TabIndex = 2
        '
        'cboProsessCondition
        '
        Me.cboProsessCondition.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboProsessCondition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProsessCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboProsessCondition.FormattingEnabled = True
        Me.cboProsessCondition.Location = New System.Drawing.Point(136, 5)
        Me.cboProsessCondition.Name = "cboProsessCondition"
        Me.cboProsessCondition.Size = New System.Drawing.Size(87, 28)
        Me.cboProsessCondition.TabIndex = 3
        '
        'Label95
        '
        Me.Label95.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label95.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label95.Location = New System.Drawing.Point(10, 5)
        Me.Label95.Name = "Label95"
        Me.Label95.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label95.Size = New System.Drawing.Size(126, 32)
        Me.Label95.TabIndex = 3
        Me.Label95.Text = "条件"
        '
        'Panel104
        '
        Me.Panel104.Controls.Add(Me.Panel101)
        ' The module row repeats the title row's structure: label, combo and a padded Fill panel
        ' holding the text box, added in the same order so that they dock in the same positions.
        Me.Panel104.Controls.Add(Me.cboProsessModuleCompareMode)
        Me.Panel104.Controls.Add(Me.Label80)
        Me.Panel104.Dock = System.Windows.Forms.DockStyle.Top
        ' y 5 equals Panel102's top padding because this row is docked first and sits at the top
        ' of the stack.
        Me.Panel104.Location = New System.Drawing.Point(10, 5)
        Me.Panel104.Name = "Panel104"
        Me.Panel104.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel104.Size = New System.Drawing.Size(489, 42)
        Me.Panel104.TabIndex = 1
        '
        'Panel101
        '
        Me.Panel101.Controls.Add(Me.txtProsessModuleCondition)
        Me.Panel101.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel101.Location = New System.Drawing.Point(223, 5)
        Me.Panel101.Name = "Panel101"
        Me.Panel101.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel101.Size = New System.Drawing.Size(256, 32)
        Me.Panel101.TabIndex = 4
        '
        'txtProsessModuleCondition
        '
        Me.txtProsessModuleCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProsessModuleCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtProsessModuleCondition.Location = New System.Drawing.Point(10, 0)
        Me.txtProsessModuleCondition.Name = "txtProsessModuleCondition"
        ' 246 is Panel101's width of 256 less its left padding of 10, as for the title text box.
        Me.txtProsessModuleCondition.Size = New System.Drawing.Size(246, 27)
        Me.txtProsessModuleCondition.TabIndex = 0
        '
        'cboProsessModuleCompareMode
        '
        Me.cboProsessModuleCompareMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboProsessModuleCompareMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProsessModuleCompareMode.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboProsessModuleCompareMode.FormattingEnabled = True
        Me.cboProsessModuleCompareMode.Location = New System.Drawing.Point(136, 5)
        Me.cboProsessModuleCompareMode.Name = "cboProsessModuleCompareMode"
        Me.cboProsessModuleCompareMode.Size = New System.Drawing.Size(87, 28)
        Me.cboProsessModuleCompareMode.TabIndex = 3
        '
        'Label80
        '
        Me.Label80.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label80.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label80.Location = New System.Drawing.Point(10, 5)
        Me.Label80.Name = "Label80"
        Me.Label80.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label80.Size = New System.Drawing.Size(126, 32)
        Me.Label80.TabIndex = 3
        Me.Label80.Text = "モジュール名"
        '
        'Label81
        '
        Me.Label81.BackColor = System.Drawing.Color.Gray
        ' The gray background marks Label81 as the section header strip across the top of
        ' PanelSearchProcess.
        Me.Label81.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label81.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label81.Location = New System.Drawing.Point(0, 0)
        Me.Label81.Name = "Label81"
        Me.Label81.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        ' Width 509 is PanelSearchProcess's full width, because this method sets no padding on
        ' that panel. The height of 18 is the offset that places Panel102 at y 18.
        Me.Label81.Size = New System.Drawing.Size(509, 18)
        Me.Label81.TabIndex = 2
        Me.Label81.Text = "プロセス検索"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSearchProcess)
        ' ResumeLayout(False) re-enables layout without running it at once. Only the panels
        ' holding text boxes get an explicit PerformLayout, and the form lays out the rest later.
        Me.PanelSearchProcess.ResumeLayout(False)
        ' The panels are resumed in the same order they were suspended, outermost first, so each
        ' SuspendLayout above is matched exactly once.
        Me.Panel102.ResumeLayout(False)
        Me.Panel103.ResumeLayout(False)
        Me.Panel105.ResumeLayout(False)
        Me.Panel105.PerformLayout()
        Me.Panel128.ResumeLayout(False)
        Me.Panel104.ResumeLayout(False)
        Me.Panel101.ResumeLayout(False)
        Me.Panel101.PerformLayout()
        ' This matches the form-level SuspendLayout above. Leaving it out would keep the whole
        ' form's layout suspended.
        Me.ResumeLayout(False)

    End Sub


End Class
