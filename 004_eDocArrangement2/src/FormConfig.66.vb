' Builds and resets the settings panels for the text-file writing steps of the configuration form:
' a write panel with an open-step combo and a multi-line output box, a close panel with an
' open-step combo, and the open panel's handlers and defaults. The two Create methods only fill
' PanelWriteText and PanelWriteTextClose, which they do not instantiate, so those panels must
' exist before either method runs. Each method builds nested docked panels under suspended layout
' and adds the finished panel to SplitContainer1.Panel2. The close initializer fills its combo
' from names that mTreeCtrl finds under the given node's parent. The open initializer loads the
' encoding and newline choices, and the chosen encoding in turn sets the state of the BOM
' checkbox.
Partial Class FormConfig
    Inherits System.Windows.Forms.Form


#Region "テキストファイル書き込みUI設定処理"
    ''' <summary>
    ''' Stacks three regions in PanelWriteText: a grey title strip, a row holding the open-step
    ''' label and combo, and a body that holds the output label and text box. Only the child
    ''' controls are created here.
    ''' </summary>
    Private Sub CreatePanelWriteText()
        Me.Panel67 = New System.Windows.Forms.Panel()
        Me.Panel68 = New System.Windows.Forms.Panel()
        Me.txtWriteTextOutputText = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Panel58 = New System.Windows.Forms.Panel()
        Me.Panel59 = New System.Windows.Forms.Panel()
        Me.cboWriteTextOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        ' Layout stays suspended on every container while properties are set, so docking is
        ' computed once at the end rather than after each change.
        Me.PanelWriteText.SuspendLayout()
        Me.Panel67.SuspendLayout()
        Me.Panel68.SuspendLayout()
        Me.Panel58.SuspendLayout()
        Me.Panel59.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelWriteText
        '
        Me.PanelWriteText.Controls.Add(Me.Panel67)
        Me.PanelWriteText.Controls.Add(Me.Panel58)
        Me.PanelWriteText.Controls.Add(Me.Label63)
        Me.PanelWriteText.Location = New System.Drawing.Point(146, 67)
        Me.PanelWriteText.Name = "PanelWriteText"
        Me.PanelWriteText.Size = New System.Drawing.Size(509, 316)
        Me.PanelWriteText.TabIndex = 12
        '
        'Panel67
        '
        Me.Panel67.Controls.Add(Me.Panel68)
        Me.Panel67.Controls.Add(Me.Label58)
        Me.Panel67.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel67.Location = New System.Drawing.Point(0, 63)
        Me.Panel67.Name = "Panel67"
        Me.Panel67.Size = New System.Drawing.Size(509, 253)
        Me.Panel67.TabIndex = 1
        '
        'Panel68
        '
        Me.Panel68.Controls.Add(Me.txtWriteTextOutputText)
        Me.Panel68.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel68.Location = New System.Drawing.Point(110, 0)
        Me.Panel68.Name = "Panel68"
        ' The 10 px padding insets the filled text box, so the 399x253 panel leaves it 379x233 at
        ' (10,10).
        Me.Panel68.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel68.Size = New System.Drawing.Size(399, 253)
        Me.Panel68.TabIndex = 5
        '
        'txtWriteTextOutputText
        '
        Me.txtWriteTextOutputText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWriteTextOutputText.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWriteTextOutputText.Location = New System.Drawing.Point(10, 10)
        ' A MaxLength of 0 removes the TextBox's default length limit, so long output templates
        ' are not cut off.
        Me.txtWriteTextOutputText.MaxLength = 0
        Me.txtWriteTextOutputText.Multiline = True
        Me.txtWriteTextOutputText.Name = "txtWriteTextOutputText"
        Me.txtWriteTextOutputText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtWriteTextOutputText.Size = New System.Drawing.Size(379, 233)
        Me.txtWriteTextOutputText.TabIndex = 3
        ' With wrapping off and both scrollbars on, long lines scroll sideways instead of
        ' wrapping, so each line the user types stays one visual line.
        Me.txtWriteTextOutputText.WordWrap = False
        '
        'Label58
        '
        Me.Label58.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label58.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label58.Location = New System.Drawing.Point(0, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Padding = New System.Windows.Forms.Padding(10)
        Me.Label58.Size = New System.Drawing.Size(110, 253)
        Me.Label58.TabIndex = 4
        Me.Label58.Text = "出力内容"
        '
        'Panel58
        '
        Me.Panel58.AutoSize = True
        Me.Panel58.Controls.Add(Me.Panel59)
        Me.Panel58.Controls.Add(Me.Label50)
        Me.Panel58.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel58.Location = New System.Drawing.Point(0, 18)
        Me.Panel58.Name = "Panel58"
        Me.Panel58.Size = New System.Drawing.Size(509, 45)
        Me.Panel58.TabIndex = 0
        '
        'Panel59
        '
        Me.Panel59.Controls.Add(Me.cboWriteTextOpenReference)
        Me.Panel59.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel59.Location = New System.Drawing.Point(110, 0)
        Me.Panel59.Name = "Panel59"
        ' Padding of 10 at the top and 5 at the bottom leaves 45 - 15 = 30 px for the 28 px combo.
        Me.Panel59.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel59.Size = New System.Drawing.Size(399, 45)
        Me.Panel59.TabIndex = 5
        '
        'cboWriteTextOpenReference
        '
        Me.cboWriteTextOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        ' DropDownList allows only listed entries, so the user picks an existing open step and
        ' cannot type a free name.
        Me.cboWriteTextOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWriteTextOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboWriteTextOpenReference.FormattingEnabled = True
        Me.cboWriteTextOpenReference.Location = New System.Drawing.Point(10, 10)
        Me.cboWriteTextOpenReference.Name = "cboWriteTextOpenReference"
        Me.cboWriteTextOpenReference.Size = New System.Drawing.Size(379, 28)
        Me.cboWriteTextOpenReference.TabIndex = 2
        '
        'Label50
        '
        Me.Label50.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label50.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label50.Location = New System.Drawing.Point(0, 0)
        Me.Label50.Name = "Label50"
        ' The 14 px top padding is 4 px more than the combo's 10 px inset, which lowers the label
        ' text to line up with the combo text beside it.
        Me.Label50.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label50.Size = New System.Drawing.Size(110, 45)
        Me.Label50.TabIndex = 4
        Me.Label50.Text = "オープン処理名"
        '
        'Label63
        '
        Me.Label63.BackColor = System.Drawing.Color.Gray
        Me.Label63.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label63.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label63.Location = New System.Drawing.Point(0, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label63.Size = New System.Drawing.Size(509, 18)
        Me.Label63.TabIndex = 3
        Me.Label63.Text = "テキストファイル書き込み"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelWriteText)
        ' ResumeLayout(False) lifts the suspension without an immediate pass, and the following
        ' PerformLayout applies the pending docking once for the container.
        Me.PanelWriteText.ResumeLayout(False)
        Me.PanelWriteText.PerformLayout()
        Me.Panel67.ResumeLayout(False)
        Me.Panel68.ResumeLayout(False)
        Me.Panel68.PerformLayout()
        Me.Panel58.ResumeLayout(False)
        Me.Panel59.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

    ''' <summary>
    ''' Controls of the close-step panel. CreatePanelWriteTextClose creates all of them except
    ''' PanelWriteTextClose itself.
    ''' </summary>
    Friend WithEvents PanelWriteTextClose As Panel
    Friend WithEvents Panel71 As Panel
    Friend WithEvents Panel72 As Panel
    Friend WithEvents cboWriteTextCloseOpenReference As ComboBox
    Friend WithEvents Label61 As Label
    Friend WithEvents Label62 As Label


#Region "テキストファイル書き込みクローズUI設定処理"
    ''' <summary>
    ''' Fills the close panel's combo with every name that mTreeCtrl.FindTagAllEnumerateNames
    ''' reports for "WriteTextOpenType" under the parent of vNode, and then picks the entry to show.
    ''' </summary>
    Private Sub InitializeControlOnWriteTextCloseType(ByVal vNode As TreeNode)
        Dim vTypeList As New ArrayList
        mTreeCtrl.FindTagAllEnumerateNames("WriteTextOpenType", vNode.Parent,
                                             vTypeList)
        ' Each name becomes a pair whose key and value are the same string, so the displayed text
        ' and the SelectedValue always match.
        Dim vCombo As New ArrayList
        With (vCombo)
            For Each item As String In vTypeList
                .Add(New KeyValuePair(Of String, String)(item, item))
            Next
        End With
        ' With no open steps found, the combo's list is cleared.
        If vCombo.Count > 0 Then
            With Me.cboWriteTextCloseOpenReference
                .DataSource = vCombo
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' An empty mAddProcRefName selects the first entry. Otherwise the shown text comes
                ' from mAddProcRefName with the pattern \((.+)\), whose group is everything
                ' between the first "(" and the last ")", e.g. "x(Open1)" gives "Open1".
                If mAddProcRefName = "" Then
                    .SelectedIndex = 0
                Else
                    .Text = eDocArrangement2Lib.CommonLibClass.GetStringWithRegEx(mAddProcRefName, "\((.+)\)", System.Text.RegularExpressions.RegexOptions.None)
                End If
            End With
        Else
            Me.cboWriteTextCloseOpenReference.DataSource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the close panel with the same docking scheme but a narrower width: 364 - 110 label px
    ''' leaves Panel72 254 px, and its 10 px side padding gives the combo 234 px.
    ''' </summary>
    Private Sub CreatePanelWriteTextClose()
        Me.Panel71 = New System.Windows.Forms.Panel()
        Me.Panel72 = New System.Windows.Forms.Panel()
        Me.cboWriteTextCloseOpenReference = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.PanelWriteTextClose.SuspendLayout()
        Me.Panel71.SuspendLayout()
        Me.Panel72.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelWriteTextClose
        '
        Me.PanelWriteTextClose.Controls.Add(Me.Panel71)
        ' Label62 is added last, so it docks first as the 18 px title, and Panel71 stacks below it
        ' at y=18.
        Me.PanelWriteTextClose.Controls.Add(Me.Label62)
        Me.PanelWriteTextClose.Location = New System.Drawing.Point(218, 107)
        Me.PanelWriteTextClose.Name = "PanelWriteTextClose"
        Me.PanelWriteTextClose.Size = New System.Drawing.Size(364, 237)
        Me.PanelWriteTextClose.TabIndex = 13
        '
        'Panel71
        '
        Me.Panel71.AutoSize = True
        Me.Panel71.Controls.Add(Me.Panel72)
        Me.Panel71.Controls.Add(Me.Label61)
        Me.Panel71.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel71.Location = New System.Drawing.Point(0, 18)
        Me.Panel71.Name = "Panel71"
        Me.Panel71.Size = New System.Drawing.Size(364, 45)
        Me.Panel71.TabIndex = 12
        '
        'Panel72
        '
        Me.Panel72.Controls.Add(Me.cboWriteTextCloseOpenReference)
        Me.Panel72.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel72.Location = New System.Drawing.Point(110, 0)
        Me.Panel72.Name = "Panel72"
        Me.Panel72.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel72.Size = New System.Drawing.Size(254, 45)
        Me.Panel72.TabIndex = 5
        '
        'cboWriteTextCloseOpenReference
        '
        Me.cboWriteTextCloseOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboWriteTextCloseOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWriteTextCloseOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboWriteTextCloseOpenReference.FormattingEnabled = True
        Me.cboWriteTextCloseOpenReference.Location = New System.Drawing.Point(10, 10)
        Me.cboWriteTextCloseOpenReference.Name = "cboWriteTextCloseOpenReference"
        Me.cboWriteTextCloseOpenReference.Size = New System.Drawing.Size(234, 28)
        Me.cboWriteTextCloseOpenReference.TabIndex = 2
        '
        'Label61
        '
        Me.Label61.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label61.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label61.Location = New System.Drawing.Point(0, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label61.Size = New System.Drawing.Size(110, 45)
        Me.Label61.TabIndex = 4
        Me.Label61.Text = "オープン処理名"
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.Gray
        Me.Label62.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label62.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label62.Location = New System.Drawing.Point(0, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label62.Size = New System.Drawing.Size(364, 18)
        Me.Label62.TabIndex = 11
        Me.Label62.Text = "テキスト書き込みクローズ"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelWriteTextClose)
        Me.PanelWriteTextClose.ResumeLayout(False)
        Me.PanelWriteTextClose.PerformLayout()
        Me.Panel71.ResumeLayout(False)
        Me.Panel72.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

    ''' <summary>
    ''' Controls of the open-step panel. The handlers and initializer below read and reset them.
    ''' </summary>
    Friend WithEvents PanelWriteTextOpen As Panel
    Friend WithEvents Panel60 As Panel
    Friend WithEvents rdoWriteTextOpenWriteModeOverwrite As RadioButton
    Friend WithEvents rdoWriteTextOpenWriteModeAppend As RadioButton
    Friend WithEvents Label51 As Label
    Friend WithEvents Panel57 As Panel
    Friend WithEvents cboWriteTextNewLine As ComboBox
    Friend WithEvents Label96 As Label
    Friend WithEvents chkWriteTextBom As CheckBox
    Friend WithEvents cboWriteTextOpenEncoding As ComboBox
    Friend WithEvents Label49 As Label
    Friend WithEvents Panel48 As Panel
    Friend WithEvents Panel51 As Panel
    Friend WithEvents txtWriteTextOpenFilePath As TextBox
    Friend WithEvents Panel56 As Panel
    Friend WithEvents btnWriteTextFilePathRef As Button
    Friend WithEvents Label48 As Label
    Friend WithEvents Label60 As Label

    ''' <summary>
    ''' Lets the user pick an output file through a save dialog and copies the chosen path into the
    ''' path box. Any exception is passed to ErrorMessage instead of escaping the click handler.
    ''' </summary>
    Private Sub btnWriteTextFilePathRef_Click(sender As Object, e As EventArgs) Handles btnWriteTextFilePathRef.Click
        Try
            Dim vDialog As New SaveFileDialog()
            vDialog.Filter =
            "CSVファイル(*.csv)|*.csv|テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
            ' FilterIndex counts from 1, so the dialog opens with the CSV filter selected.
            vDialog.FilterIndex = 1

            Dim vName As String = SaveFile(vDialog)

            ' Only a non-empty result replaces the path, so an empty return from SaveFile leaves
            ' the current text unchanged.
            If vName.Length > 0 Then
                txtWriteTextOpenFilePath.Text = vName
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the BOM checkbox consistent with the encoding. UTF-8 leaves the choice to the user,
    ''' UTF-16 and UTF-16BE force it on and lock it, and every other entry (SJIS, EUC, JIS) forces
    ''' it off and locks it.
    ''' </summary>
    Private Sub cboWriteTextOpenEncoding_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboWriteTextOpenEncoding.SelectedIndexChanged
        Dim vEncodingName As String = Me.cboWriteTextOpenEncoding.SelectedValue.ToString
        If (vEncodingName = "UTF-8") Then
            chkWriteTextBom.Enabled = True
        ElseIf (vEncodingName = "UTF-16") OrElse
            (vEncodingName = "UTF-16BE") Then
            chkWriteTextBom.Enabled = False
            chkWriteTextBom.Checked = True
        Else
            chkWriteTextBom.Enabled = False
            chkWriteTextBom.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Puts the open panel back to its defaults: empty path, BOM unchecked, SJIS encoding, no
    ''' newline, and overwrite mode.
    ''' </summary>
    Private Sub InitializeControlOnWriteTextOpenType(ByVal vNode As TreeNode)
        Me.txtWriteTextOpenFilePath.Text = ""
        Me.chkWriteTextBom.Checked = False

        Dim vCmb1 As New eDocArrangement2Lib.ComboBoxClass(Me.cboWriteTextOpenEncoding)
        With vCmb1
            .AddItem("SJIS")
            .AddItem("UTF-8")
            .AddItem("UTF-16")
            .AddItem("UTF-16BE")
            .AddItem("EUC")
            .AddItem("JIS")
            .BindData("SJIS", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        End With

        ' The newline list starts with "なし" followed by the three line-ending sequences, and "なし"
        ' is bound as the default.
        Dim vCmb2 As New eDocArrangement2Lib.ComboBoxClass(Me.cboWriteTextNewLine)
        With vCmb2
            .AddItem("なし")
            .AddItem("CRLF")
            .AddItem("CR")
            .AddItem("LF")
            .BindData("なし", eDocArrangement2Lib.ComboBoxClass.SelectType.selectedValue)
        End With

        ' Both radio buttons are set explicitly, so overwrite becomes the default whatever state
        ' the panel held before.
        Me.rdoWriteTextOpenWriteModeAppend.Checked = False
        Me.rdoWriteTextOpenWriteModeOverwrite.Checked = True

    End Sub
End Class
