' Builds two settings pages of the configuration form in code and fills one page's selection
' lists. The layout methods create nested docked labels, panels and combo boxes inside a page
' panel and attach it to the right pane of SplitContainer1. InitializeControlOnCloseXdwType then
' fills the three combo boxes of the close page from a tree node. The page panels themselves are
' not created by these methods and must hold instances before the layout methods run.
' CreatePanelCloseXdw must run before InitializeControlOnCloseXdwType, because the fill method
' uses the combo boxes that the layout method creates.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before CreatePanelBatchList runs, since that method calls SuspendLayout and
    ''' Controls.Add on it without creating it.
    ''' </summary>
    Friend WithEvents PanelBatchList As Panel
    Friend WithEvents Label64 As Label
    ''' <summary>
    ''' Lays out the batch settings page: a single gray header label docked to the top of
    ''' PanelBatchList, after which the panel is placed in SplitContainer1's second pane.
    ''' </summary>
    Private Sub CreatePanelBatchList()
        Me.Label64 = New System.Windows.Forms.Label
        ' Suspending layout on the panel and the form batches the property changes below into one
        ' layout pass, which is resumed by the matching ResumeLayout calls at the end.
        Me.PanelBatchList.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBatchList
        '
        Me.PanelBatchList.Controls.Add(Me.Label64)
        ' The panel is 460 wide, the same width as the header label, so the header spans it
        ' exactly.
        Me.PanelBatchList.Location = New System.Drawing.Point(170, 64)
        Me.PanelBatchList.Name = "PanelBatchList"
        Me.PanelBatchList.Size = New System.Drawing.Size(460, 322)
        Me.PanelBatchList.TabIndex = 14
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.Color.Gray
        ' Docking to Top stretches the label across the panel's width, so the label's width always
        ' follows the panel's width.
        Me.Label64.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label64.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label64.Location = New System.Drawing.Point(0, 0)
        Me.Label64.Name = "Label64"
        ' The 5-pixel left padding indents the header text from the panel edge.
        Me.Label64.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label64.Size = New System.Drawing.Size(460, 18)
        Me.Label64.TabIndex = 11
        Me.Label64.Text = "バッチ設定"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelBatchList)
        ' Resuming with False does not force an immediate layout; the pending layout happens on
        ' the next layout event.
        Me.PanelBatchList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCloseXdw As Panel
    Friend WithEvents Panel130 As Panel
    Friend WithEvents cboCloseXdwSaveFile As ComboBox
    Friend WithEvents Label102 As Label
    Friend WithEvents Panel133 As Panel
    Friend WithEvents Panel134 As Panel
    Friend WithEvents cboCloseXdwOpenReference As ComboBox
    Friend WithEvents Label99 As Label
    Friend WithEvents Label101 As Label
    Friend WithEvents CloseXdwPanel1 As Panel
    Friend WithEvents CloseXdwGroupBox1 As GroupBox
    Friend WithEvents CloseXdwPanel2 As Panel
    Friend WithEvents cboCloseXdwPositionToAddBinder As ComboBox
    Friend WithEvents CloseXdwLabel1 As Label
    ''' <summary>
    ''' Fills the close page's three combo boxes. Names are gathered for the "OpenXdwType" tag under
    ''' vNode.Parent, so vNode must have a parent node.
    ''' </summary>
    Private Sub InitializeControlOnCloseXdwType(ByVal vNode As TreeNode)
        Dim pSubTreeNames As New ArrayList
        ' The placeholder is added before the search, so the list is never empty and selecting
        ' index 0 below always succeeds.
        pSubTreeNames.Add("{%DW_GET(OpenName)}")

        '指定されたタグの子すべてにヒットしたタグと一致している文字を設定する（コンボボックスのデータに使用）
        mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", vNode.Parent, pSubTreeNames)

        '文字を配列に入れる
        Dim pList As New ArrayList
        ' Each name becomes a pair whose key and value are the same string, so the shown text and
        ' SelectedValue agree. For example, "{%DW_GET(OpenName)}" is both displayed and returned.
        For Each pText As String In pSubTreeNames
            pList.Add(New KeyValuePair(Of String, String)(pText, pText))
        Next
        With Me.cboCloseXdwOpenReference
            .DataSource = pList
            ' DisplayMember and ValueMember name the KeyValuePair properties, so Value is shown
            ' and Key is read back.
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Index 0 is always the placeholder added first, so the default refers to the name
            ' taken at run time rather than a name found in the tree.
            .SelectedIndex = 0
        End With

        Dim pGetValueList As New ArrayList
        ' The key is the code read back through SelectedValue, and the value is the Japanese label
        ' the user sees.
        pGetValueList.Add(New KeyValuePair(Of String, String)("Save", "保存する"))
        pGetValueList.Add(New KeyValuePair(Of String, String)("NotSave", "保存しない"))
        With Me.cboCloseXdwSaveFile
            .DataSource = pGetValueList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Selecting by key picks the first pair, so saving is the default.
            .SelectedValue = "Save"
        End With

        ' Unlike the other two lists, the position list has no separate key. Items are plain text,
        ' and the text itself identifies the choice.
        Dim uComboBox As New ComboBoxClass(cboCloseXdwPositionToAddBinder)
        uComboBox.AddItem("先頭")
        uComboBox.AddItem("末尾")
        ' Selecting by text sets the end position as the default.
        uComboBox.BindData("末尾", ComboBoxClass.SelectType.text)
    End Sub
    ''' <summary>
    ''' Lays out the close-document page: a header, an open-name row, a save row and a group box
    ''' with the insert-position row, all docked to the top of PanelCloseXdw.
    ''' </summary>
    Private Sub CreatePanelCloseXdw()
        Me.CloseXdwPanel1 = New System.Windows.Forms.Panel
        Me.CloseXdwGroupBox1 = New System.Windows.Forms.GroupBox
        Me.CloseXdwPanel2 = New System.Windows.Forms.Panel
        Me.cboCloseXdwPositionToAddBinder = New System.Windows.Forms.ComboBox
        Me.CloseXdwLabel1 = New System.Windows.Forms.Label
        Me.Panel130 = New System.Windows.Forms.Panel
        Me.cboCloseXdwSaveFile = New System.Windows.Forms.ComboBox
        Me.Label102 = New System.Windows.Forms.Label
        Me.Panel133 = New System.Windows.Forms.Panel
        Me.Panel134 = New System.Windows.Forms.Panel
        Me.cboCloseXdwOpenReference = New System.Windows.Forms.ComboBox
        Me.Label99 = New System.Windows.Forms.Label
        Me.Label101 = New System.Windows.Forms.Label
        ' PanelCloseXdw must already be instantiated. Every container is suspended so that the
        ' docking and padding changes are applied in one pass.
        Me.PanelCloseXdw.SuspendLayout()
        Me.CloseXdwPanel1.SuspendLayout()
        Me.CloseXdwGroupBox1.SuspendLayout()
        Me.CloseXdwPanel2.SuspendLayout()
        Me.Panel130.SuspendLayout()
        Me.Panel133.SuspendLayout()
        Me.Panel134.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCloseXdw
        '
        Me.PanelCloseXdw.Controls.Add(Me.CloseXdwPanel1)
        ' Top-docked controls stack in reverse order of addition. Label101, added last, sits at
        ' y=0 with height 18. Below it are Panel133 at 18, Panel130 at 63 (18+45) and
        ' CloseXdwPanel1 at 108 (63+45), which matches the Location values set below.
        Me.PanelCloseXdw.Controls.Add(Me.Panel130)
        Me.PanelCloseXdw.Controls.Add(Me.Panel133)
        Me.PanelCloseXdw.Controls.Add(Me.Label101)
        Me.PanelCloseXdw.Location = New System.Drawing.Point(150, 35)
        Me.PanelCloseXdw.Name = "PanelCloseXdw"
        Me.PanelCloseXdw.Size = New System.Drawing.Size(501, 350)
        Me.PanelCloseXdw.TabIndex = 26
        '
        'CloseXdwPanel1
        '
        Me.CloseXdwPanel1.Controls.Add(Me.CloseXdwGroupBox1)
        Me.CloseXdwPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CloseXdwPanel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseXdwPanel1.Location = New System.Drawing.Point(0, 108)
        Me.CloseXdwPanel1.Name = "CloseXdwPanel1"
        ' The 10-pixel right padding narrows the top-docked group box to 491 (501-10).
        Me.CloseXdwPanel1.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.CloseXdwPanel1.Size = New System.Drawing.Size(501, 88)
        Me.CloseXdwPanel1.TabIndex = 14
        '
        'CloseXdwGroupBox1
        '
        Me.CloseXdwGroupBox1.Controls.Add(Me.CloseXdwPanel2)
        Me.CloseXdwGroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CloseXdwGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.CloseXdwGroupBox1.Name = "CloseXdwGroupBox1"
        Me.CloseXdwGroupBox1.Size = New System.Drawing.Size(491, 77)
        Me.CloseXdwGroupBox1.TabIndex = 0
        Me.CloseXdwGroupBox1.TabStop = False
        Me.CloseXdwGroupBox1.Text = "バインダー内文書、オリジナルデータについて"
        '
        'CloseXdwPanel2
        '
        Me.CloseXdwPanel2.AutoSize = True
        Me.CloseXdwPanel2.Controls.Add(Me.cboCloseXdwPositionToAddBinder)
        Me.CloseXdwPanel2.Controls.Add(Me.CloseXdwLabel1)
        Me.CloseXdwPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.CloseXdwPanel2.Location = New System.Drawing.Point(3, 23)
        Me.CloseXdwPanel2.Name = "CloseXdwPanel2"
        Me.CloseXdwPanel2.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.CloseXdwPanel2.Size = New System.Drawing.Size(485, 45)
        Me.CloseXdwPanel2.TabIndex = 14
        '
        'cboCloseXdwPositionToAddBinder
        '
        Me.cboCloseXdwPositionToAddBinder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCloseXdwPositionToAddBinder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboCloseXdwPositionToAddBinder.FormattingEnabled = True
        ' This combo box is not docked. Its fixed x of 120 matches cboCloseXdwSaveFile, so the two
        ' drop-downs line up vertically.
        Me.cboCloseXdwPositionToAddBinder.Location = New System.Drawing.Point(120, 9)
        Me.cboCloseXdwPositionToAddBinder.Name = "cboCloseXdwPositionToAddBinder"
        Me.cboCloseXdwPositionToAddBinder.Size = New System.Drawing.Size(122, 28)
        Me.cboCloseXdwPositionToAddBinder.TabIndex = 11
        '
        'CloseXdwLabel1
        '
        Me.CloseXdwLabel1.AutoSize = True
        ' The label is docked left with a top padding of 4, which lowers its text to the combo
        ' box's baseline in a row padded 10 at the top.
        Me.CloseXdwLabel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CloseXdwLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CloseXdwLabel1.Location = New System.Drawing.Point(10, 10)
        Me.CloseXdwLabel1.Name = "CloseXdwLabel1"
        Me.CloseXdwLabel1.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.CloseXdwLabel1.Size = New System.Drawing.Size(87, 24)
        Me.CloseXdwLabel1.TabIndex = 4
        Me.CloseXdwLabel1.Text = "追加時の位置"
        '
        'Panel130
        '
        Me.Panel130.AutoSize = True
        Me.Panel130.Controls.Add(Me.cboCloseXdwSaveFile)
        Me.Panel130.Controls.Add(Me.Label102)
        Me.Panel130.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel130.Location = New System.Drawing.Point(0, 63)
        Me.Panel130.Name = "Panel130"
        ' The padding of 10,10,10,5 with a combo box height of 28 gives the 45-pixel row height
        ' that is also used by the other rows.
        Me.Panel130.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel130.Size = New System.Drawing.Size(501, 45)
        Me.Panel130.TabIndex = 13
        '
        'cboCloseXdwSaveFile
        '
        Me.cboCloseXdwSaveFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCloseXdwSaveFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboCloseXdwSaveFile.FormattingEnabled = True
        Me.cboCloseXdwSaveFile.Location = New System.Drawing.Point(120, 9)
        Me.cboCloseXdwSaveFile.Name = "cboCloseXdwSaveFile"
        Me.cboCloseXdwSaveFile.Size = New System.Drawing.Size(122, 28)
        Me.cboCloseXdwSaveFile.TabIndex = 11
        '
        'Label102
        '
        Me.Label102.AutoSize = True
        Me.Label102.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label102.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label102.Location = New System.Drawing.Point(10, 10)
        Me.Label102.Name = "Label102"
        Me.Label102.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label102.Size = New System.Drawing.Size(74, 24)
        Me.Label102.TabIndex = 4
        Me.Label102.Text = "文書の保存"
        '
        'Panel133
        '
        Me.Panel133.AutoSize = True
        ' Label99 is added after Panel134, so it is laid out first and takes the left 110 pixels.
        ' The top-docked Panel134 then starts at x=110 with width 391 (501-110).
        Me.Panel133.Controls.Add(Me.Panel134)
        Me.Panel133.Controls.Add(Me.Label99)
        Me.Panel133.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel133.Location = New System.Drawing.Point(0, 18)
        Me.Panel133.Name = "Panel133"
        Me.Panel133.Size = New System.Drawing.Size(501, 45)
        Me.Panel133.TabIndex = 12
        '
        'Panel134
        '
        Me.Panel134.Controls.Add(Me.cboCloseXdwOpenReference)
        Me.Panel134.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel134.Location = New System.Drawing.Point(110, 0)
        Me.Panel134.Name = "Panel134"
        Me.Panel134.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel134.Size = New System.Drawing.Size(391, 45)
        Me.Panel134.TabIndex = 5
        '
        'cboCloseXdwOpenReference
        '
        Me.cboCloseXdwOpenReference.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboCloseXdwOpenReference.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCloseXdwOpenReference.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboCloseXdwOpenReference.FormattingEnabled = True
        Me.cboCloseXdwOpenReference.Location = New System.Drawing.Point(10, 10)
        Me.cboCloseXdwOpenReference.Name = "cboCloseXdwOpenReference"
        Me.cboCloseXdwOpenReference.Size = New System.Drawing.Size(371, 28)
        Me.cboCloseXdwOpenReference.TabIndex = 2
        '
        'Label99
        '
        Me.Label99.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label99.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label99.Location = New System.Drawing.Point(0, 0)
        Me.Label99.Name = "Label99"
        ' The top padding of 14 places the label text near the center of the 45-pixel row, beside
        ' the combo box.
        Me.Label99.Padding = New System.Windows.Forms.Padding(10, 14, 10, 5)
        Me.Label99.Size = New System.Drawing.Size(110, 45)
        Me.Label99.TabIndex = 4
        Me.Label99.Text = "オープン処理名"
        '
        'Label101
        '
        Me.Label101.BackColor = System.Drawing.Color.Gray
        Me.Label101.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label101.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label101.Location = New System.Drawing.Point(0, 0)
        Me.Label101.Name = "Label101"
        Me.Label101.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label101.Size = New System.Drawing.Size(501, 18)
        Me.Label101.TabIndex = 11
        Me.Label101.Text = "DocuWorks文書クローズ"
        Me.Label101.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCloseXdw)
        ' PerformLayout is called on the AutoSize containers after resuming, so their sizes are
        ' recomputed from their children. Panel133 and Panel134 only resume.
        Me.PanelCloseXdw.ResumeLayout(False)
        Me.PanelCloseXdw.PerformLayout()
        Me.CloseXdwPanel1.ResumeLayout(False)
        Me.CloseXdwGroupBox1.ResumeLayout(False)
        Me.CloseXdwGroupBox1.PerformLayout()
        Me.CloseXdwPanel2.ResumeLayout(False)
        Me.CloseXdwPanel2.PerformLayout()
        Me.Panel130.ResumeLayout(False)
        Me.Panel130.PerformLayout()
        Me.Panel133.ResumeLayout(False)
        Me.Panel134.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These WithEvents fields let Handles clauses bind to the controls' events once instances are
    ''' assigned. Assigning a new instance moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents PanelCommand As Panel
    Friend WithEvents GroupBox13 As GroupBox
    Private WithEvents chkCommandStandardErrorOut As CheckBox
    Private WithEvents chkCommandStandardErrorOutLog As CheckBox
    Friend WithEvents GroupBox11 As GroupBox
    Private WithEvents chkCommandStandardOut As CheckBox
    Private WithEvents chkCommandStandardOutLog As CheckBox
    Friend WithEvents Panel11 As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Panel13 As Panel
    Friend WithEvents txtCommandEnvValValue As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtCommandEnvValName As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents livCommandEnvVar As ListView
    Friend WithEvents Panel12 As Panel
    Friend WithEvents btnCommandEnvVarDel As Button
    Friend WithEvents btnCommandEnvVarAdd As Button
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Panel10 As Panel
End Class
