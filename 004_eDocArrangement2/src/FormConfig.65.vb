' Builds the controls of a string search-and-replace tool panel in code and hosts it in the right
' pane of SplitContainer1. It also fills the write-text open-reference combo box from names
' gathered under a tree node's parent. CreatePanelToolReplace first creates every control, then
' suspends layout on each container, then sets properties, docking and parent links, and only then
' resumes layout. Docked sizes are therefore worked out once, against the final settings. The
' method adds no rows and wires no events, so both grids start empty.
' InitializeControlOnWriteTextType does not depend on the panel builder and works only on the
' write-text fields declared after it.
Imports BelvoRo.Control
Imports BelvoRo.DocuWorks
Imports eDocArrangement2Lib
Imports eDocArrangement2ServiceLib
Imports eDocArrangement2ServiceLib.IServiceSystem
Imports System.ComponentModel
Imports BelvoRo.QrUtility
Imports BelvoRo.Pdf
Imports BelvoRo.Data
Imports System.Windows.Forms

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the search/replace panel's nested panels, tab pages, text boxes, buttons and two
    ''' grids, and attaches them under PanelToolReplace and SplitContainer1.Panel2. PanelToolReplace
    ''' and SplitContainer1 are used but not constructed here. Both must already exist when this
    ''' runs, or the first SuspendLayout call or the final Controls.Add throws
    ''' NullReferenceException.
    ''' </summary>
    Private Sub CreatePanelToolReplace()
        ' Each grid gets its own style object, and both are given identical settings further down.
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        ' All controls are instantiated before any property is set, because the Controls.Add calls
        ' below link parents to children that appear later in this list; for example,
        ' ToolReplacePanel1 adds tabToolReplace.
        Me.ToolReplacePanel1 = New System.Windows.Forms.Panel()
        Me.tabToolReplace = New System.Windows.Forms.TabControl()
        Me.tabToolReplaceMain = New System.Windows.Forms.TabPage()
        Me.ToolReplacePanel4 = New System.Windows.Forms.Panel()
        Me.gridToolReplaceSearchResult = New System.Windows.Forms.DataGridView()
        Me.ToolReplaceSearchResultCheckBox = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ToolReplaceSearchResultTargetItemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplaceSearchResultTargetPanel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplaceSearchResultTargetItemValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplaceSearchResultReplaceValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplaceSearchResultReplaceResult = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplaceSearchResultPath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplacePanel3 = New System.Windows.Forms.Panel()
        Me.txtToolReplaceReplaceString = New System.Windows.Forms.TextBox()
        Me.ToolReplacePanel6 = New System.Windows.Forms.Panel()
        Me.btnToolReplacePreview = New System.Windows.Forms.Button()
        Me.ToolReplacePanel7 = New System.Windows.Forms.Panel()
        Me.btnToolReplaceReplace = New System.Windows.Forms.Button()
        Me.ToolReplaceLabel3 = New System.Windows.Forms.Label()
        Me.ToolReplacePanel2 = New System.Windows.Forms.Panel()
        Me.txtToolReplaceSearchString = New System.Windows.Forms.TextBox()
        Me.ToolReplacePanel8 = New System.Windows.Forms.Panel()
        Me.chkToolReplaceSearchRegexp = New System.Windows.Forms.CheckBox()
        Me.ToolReplacePanel5 = New System.Windows.Forms.Panel()
        Me.btnToolReplaceSearch = New System.Windows.Forms.Button()
        Me.ToolReplaceLabel2 = New System.Windows.Forms.Label()
        Me.tabToolReplaceTargetType = New System.Windows.Forms.TabPage()
        Me.gridToolReplaceTargetPanel = New System.Windows.Forms.DataGridView()
        Me.PanelListCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PanelListTargetPanel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PanelListPanelType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolReplaceLabel1 = New System.Windows.Forms.Label()
        Me.ToolReplacePanel9 = New System.Windows.Forms.Panel()
        Me.txtToolReplaceTargetItemName = New System.Windows.Forms.TextBox()
        Me.ToolReplaceLabel4 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container so that the many Dock, Size and Controls.Add
        ' changes below do not each trigger a layout pass.
        Me.PanelToolReplace.SuspendLayout()
        Me.ToolReplacePanel1.SuspendLayout()
        Me.tabToolReplace.SuspendLayout()
        Me.tabToolReplaceMain.SuspendLayout()
        Me.ToolReplacePanel4.SuspendLayout()
        ' BeginInit on a DataGridView defers its handling of columns and settings until the
        ' matching EndInit near the end of the method.
        CType(Me.gridToolReplaceSearchResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolReplacePanel3.SuspendLayout()
        Me.ToolReplacePanel6.SuspendLayout()
        Me.ToolReplacePanel7.SuspendLayout()
        Me.ToolReplacePanel2.SuspendLayout()
        Me.ToolReplacePanel8.SuspendLayout()
        Me.ToolReplacePanel5.SuspendLayout()
        Me.tabToolReplaceTargetType.SuspendLayout()
        CType(Me.gridToolReplaceTargetPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolReplacePanel9.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelToolReplace
        '
        Me.PanelToolReplace.Controls.Add(Me.ToolReplacePanel1)
        ' Controls added earlier sit higher in the z-order and are docked last. The Top label
        ' added here therefore docks first and takes 18 px, and ToolReplacePanel1 then fills the
        ' rest. That is why the panel sits at (0, 18) with height 413 − 18 = 395.
        Me.PanelToolReplace.Controls.Add(Me.ToolReplaceLabel1)
        Me.PanelToolReplace.Location = New System.Drawing.Point(12, 12)
        Me.PanelToolReplace.Name = "PanelToolReplace"
        Me.PanelToolReplace.Size = New System.Drawing.Size(758, 413)
        Me.PanelToolReplace.TabIndex = 17
        '
        'ToolReplacePanel1
        '
        Me.ToolReplacePanel1.Controls.Add(Me.tabToolReplace)
        ' The top padding of 10 pushes tabToolReplace down to y = 10, which leaves it 395 − 10 =
        ' 385 px tall.
        Me.ToolReplacePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolReplacePanel1.Location = New System.Drawing.Point(0, 18)
        Me.ToolReplacePanel1.Name = "ToolReplacePanel1"
        Me.ToolReplacePanel1.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.ToolReplacePanel1.Size = New System.Drawing.Size(758, 395)
        Me.ToolReplacePanel1.TabIndex = 12
        '
        'tabToolReplace
        '
        Me.tabToolReplace.Controls.Add(Me.tabToolReplaceMain)
        ' The order of Add sets the tab order, so the search/replace page comes first and the
        ' target-selection page second.
        Me.tabToolReplace.Controls.Add(Me.tabToolReplaceTargetType)
        Me.tabToolReplace.Dock = System.Windows.Forms.DockStyle.Fill
        ' The font is 9.75 point, and its last argument is the GDI character-set byte; the same
        ' font is repeated on both grids and on the header label.
        Me.tabToolReplace.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabToolReplace.Location = New System.Drawing.Point(0, 10)
        Me.tabToolReplace.Name = "tabToolReplace"
        ' SelectedIndex 0 makes the panel open on the search/replace page.
        Me.tabToolReplace.SelectedIndex = 0
        Me.tabToolReplace.Size = New System.Drawing.Size(758, 385)
        Me.tabToolReplace.TabIndex = 1
        '
        'tabToolReplaceMain
        '
        Me.tabToolReplaceMain.Controls.Add(Me.ToolReplacePanel4)
        ' These three panels dock in reverse order of Add. ToolReplacePanel2 (search row) takes
        ' the top at y = 5 inside the padding, and ToolReplacePanel3 (replace row) follows at y =
        ' 45. ToolReplacePanel4 then fills from y = 85, with height 352 − 5 − 5 − 40 − 40 = 262
        ' and width 750 − 10 = 740.
        Me.tabToolReplaceMain.Controls.Add(Me.ToolReplacePanel3)
        Me.tabToolReplaceMain.Controls.Add(Me.ToolReplacePanel2)
        Me.tabToolReplaceMain.Location = New System.Drawing.Point(4, 29)
        Me.tabToolReplaceMain.Name = "tabToolReplaceMain"
        Me.tabToolReplaceMain.Padding = New System.Windows.Forms.Padding(5)
        Me.tabToolReplaceMain.Size = New System.Drawing.Size(750, 352)
        Me.tabToolReplaceMain.TabIndex = 0
        Me.tabToolReplaceMain.Text = "文字列検索・置換"
        Me.tabToolReplaceMain.UseVisualStyleBackColor = True
        '
        'ToolReplacePanel4
        '
        Me.ToolReplacePanel4.Controls.Add(Me.gridToolReplaceSearchResult)
        Me.ToolReplacePanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolReplacePanel4.Location = New System.Drawing.Point(5, 85)
        Me.ToolReplacePanel4.Name = "ToolReplacePanel4"
        Me.ToolReplacePanel4.Size = New System.Drawing.Size(740, 262)
        Me.ToolReplacePanel4.TabIndex = 2
        '
        'gridToolReplaceSearchResult
        '
        Me.gridToolReplaceSearchResult.AllowUserToAddRows = False
        Me.gridToolReplaceSearchResult.AllowUserToDeleteRows = False
        Me.gridToolReplaceSearchResult.AllowUserToResizeRows = False
        Me.gridToolReplaceSearchResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ' The order in AddRange sets the display order: selection checkbox, item name, panel,
        ' current value, replacement value, result, and the hidden path. The visible widths are 50
        ' + 290 + 240 plus the default 100 for each of the three unsized columns, giving 880 px.
        ' That is wider than the 740 px grid, so it scrolls horizontally.
        Me.gridToolReplaceSearchResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ToolReplaceSearchResultCheckBox, Me.ToolReplaceSearchResultTargetItemName, Me.ToolReplaceSearchResultTargetPanel, Me.ToolReplaceSearchResultTargetItemValue, Me.ToolReplaceSearchResultReplaceValue, Me.ToolReplaceSearchResultReplaceResult, Me.ToolReplaceSearchResultPath})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        ' WrapMode False keeps every row on a single line of height 21, even when a value contains
        ' long text.
        Me.gridToolReplaceSearchResult.DefaultCellStyle = DataGridViewCellStyle1
        Me.gridToolReplaceSearchResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridToolReplaceSearchResult.Location = New System.Drawing.Point(0, 0)
        Me.gridToolReplaceSearchResult.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        ' With MultiSelect off and FullRowSelect on, only one whole row can be highlighted at a
        ' time. Marking several results is done through the checkbox column instead.
        Me.gridToolReplaceSearchResult.MultiSelect = False
        Me.gridToolReplaceSearchResult.Name = "gridToolReplaceSearchResult"
        Me.gridToolReplaceSearchResult.RowHeadersVisible = False
        Me.gridToolReplaceSearchResult.RowTemplate.Height = 21
        Me.gridToolReplaceSearchResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridToolReplaceSearchResult.Size = New System.Drawing.Size(740, 262)
        Me.gridToolReplaceSearchResult.TabIndex = 4
        '
        'ToolReplaceSearchResultCheckBox
        '
        Me.ToolReplaceSearchResultCheckBox.HeaderText = "選択"
        Me.ToolReplaceSearchResultCheckBox.Name = "ToolReplaceSearchResultCheckBox"
        Me.ToolReplaceSearchResultCheckBox.Width = 50
        '
        'ToolReplaceSearchResultTargetItemName
        '
        Me.ToolReplaceSearchResultTargetItemName.HeaderText = "項目名"
        Me.ToolReplaceSearchResultTargetItemName.Name = "ToolReplaceSearchResultTargetItemName"
        Me.ToolReplaceSearchResultTargetItemName.ReadOnly = True
        Me.ToolReplaceSearchResultTargetItemName.Width = 290
        '
        'ToolReplaceSearchResultTargetPanel
        '
        Me.ToolReplaceSearchResultTargetPanel.HeaderText = "対象パネル"
        Me.ToolReplaceSearchResultTargetPanel.Name = "ToolReplaceSearchResultTargetPanel"
        Me.ToolReplaceSearchResultTargetPanel.ReadOnly = True
        Me.ToolReplaceSearchResultTargetPanel.Width = 240
        '
        'ToolReplaceSearchResultTargetItemValue
        '
        Me.ToolReplaceSearchResultTargetItemValue.HeaderText = "現在値"
        ' 16777216 is 2^24, which is far above the default limit of 32767 characters on the cell's
        ' editing box.
        Me.ToolReplaceSearchResultTargetItemValue.MaxInputLength = 16777216
        Me.ToolReplaceSearchResultTargetItemValue.Name = "ToolReplaceSearchResultTargetItemValue"
        Me.ToolReplaceSearchResultTargetItemValue.ReadOnly = True
        '
        'ToolReplaceSearchResultReplaceValue
        '
        Me.ToolReplaceSearchResultReplaceValue.HeaderText = "置換後の値"
        ' The replacement-value column gets the same 2^24 limit as the current-value column, so
        ' the two can hold text of equal length.
        Me.ToolReplaceSearchResultReplaceValue.MaxInputLength = 16777216
        Me.ToolReplaceSearchResultReplaceValue.Name = "ToolReplaceSearchResultReplaceValue"
        Me.ToolReplaceSearchResultReplaceValue.ReadOnly = True
        '
        'ToolReplaceSearchResultReplaceResult
        '
        Me.ToolReplaceSearchResultReplaceResult.HeaderText = "実行結果"
        Me.ToolReplaceSearchResultReplaceResult.Name = "ToolReplaceSearchResultReplaceResult"
        Me.ToolReplaceSearchResultReplaceResult.ReadOnly = True
        '
        'ToolReplaceSearchResultPath
        '
        Me.ToolReplaceSearchResultPath.HeaderText = "パス"
        Me.ToolReplaceSearchResultPath.Name = "ToolReplaceSearchResultPath"
        Me.ToolReplaceSearchResultPath.ReadOnly = True
        ' The path column is hidden, but its cells still hold a value per row that code can read.
        ' This keeps each result tied to its source without showing it.
        Me.ToolReplaceSearchResultPath.Visible = False
        '
        'ToolReplacePanel3
        '
        Me.ToolReplacePanel3.Controls.Add(Me.txtToolReplaceReplaceString)
        ' The docking is processed from the last Add back to the first. Label3 takes the left
        ' 0–40, ToolReplacePanel7 takes the right 650–740, and ToolReplacePanel6 takes 540–650.
        ' The text box fills the remaining 40–540, which gives the 500 px width set below.
        Me.ToolReplacePanel3.Controls.Add(Me.ToolReplacePanel6)
        Me.ToolReplacePanel3.Controls.Add(Me.ToolReplacePanel7)
        Me.ToolReplacePanel3.Controls.Add(Me.ToolReplaceLabel3)
        Me.ToolReplacePanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplacePanel3.Location = New System.Drawing.Point(5, 45)
        Me.ToolReplacePanel3.Name = "ToolReplacePanel3"
        Me.ToolReplacePanel3.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.ToolReplacePanel3.Size = New System.Drawing.Size(740, 40)
        Me.ToolReplacePanel3.TabIndex = 1
        '
        'txtToolReplaceReplaceString
        '
        Me.txtToolReplaceReplaceString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtToolReplaceReplaceString.Location = New System.Drawing.Point(40, 5)
        Me.txtToolReplaceReplaceString.Name = "txtToolReplaceReplaceString"
        Me.txtToolReplaceReplaceString.Size = New System.Drawing.Size(500, 27)
        Me.txtToolReplaceReplaceString.TabIndex = 2
        '
        'ToolReplacePanel6
        '
        Me.ToolReplacePanel6.Controls.Add(Me.btnToolReplacePreview)
        Me.ToolReplacePanel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolReplacePanel6.Location = New System.Drawing.Point(540, 5)
        Me.ToolReplacePanel6.Name = "ToolReplacePanel6"
        Me.ToolReplacePanel6.Size = New System.Drawing.Size(110, 35)
        Me.ToolReplacePanel6.TabIndex = 3
        '
        'btnToolReplacePreview
        '
        Me.btnToolReplacePreview.Location = New System.Drawing.Point(10, 0)
        Me.btnToolReplacePreview.Name = "btnToolReplacePreview"
        Me.btnToolReplacePreview.Size = New System.Drawing.Size(94, 28)
        Me.btnToolReplacePreview.TabIndex = 3
        Me.btnToolReplacePreview.Text = "プレビュー"
        Me.btnToolReplacePreview.UseVisualStyleBackColor = True
        '
        'ToolReplacePanel7
        '
        Me.ToolReplacePanel7.Controls.Add(Me.btnToolReplaceReplace)
        Me.ToolReplacePanel7.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolReplacePanel7.Location = New System.Drawing.Point(650, 5)
        Me.ToolReplacePanel7.Name = "ToolReplacePanel7"
        Me.ToolReplacePanel7.Size = New System.Drawing.Size(90, 35)
        Me.ToolReplacePanel7.TabIndex = 4
        '
        'btnToolReplaceReplace
        '
        Me.btnToolReplaceReplace.Location = New System.Drawing.Point(10, 0)
        Me.btnToolReplaceReplace.Name = "btnToolReplaceReplace"
        Me.btnToolReplaceReplace.Size = New System.Drawing.Size(74, 28)
        Me.btnToolReplaceReplace.TabIndex = 3
        Me.btnToolReplaceReplace.Text = "置換"
        Me.btnToolReplaceReplace.UseVisualStyleBackColor = True
        '
        'ToolReplaceLabel3
        '
        Me.ToolReplaceLabel3.AutoSize = True
        Me.ToolReplaceLabel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolReplaceLabel3.Location = New System.Drawing.Point(0, 5)
        Me.ToolReplaceLabel3.Name = "ToolReplaceLabel3"
        Me.ToolReplaceLabel3.Padding = New System.Windows.Forms.Padding(0, 3, 5, 0)
        Me.ToolReplaceLabel3.Size = New System.Drawing.Size(40, 23)
        Me.ToolReplaceLabel3.TabIndex = 1
        Me.ToolReplaceLabel3.Text = "置換"
        '
        'ToolReplacePanel2
        '
        Me.ToolReplacePanel2.Controls.Add(Me.txtToolReplaceSearchString)
        ' The same reverse docking applies here. Label2 takes 0–40, ToolReplacePanel5 takes
        ' 650–740, and ToolReplacePanel8 (regex checkbox) takes 550–650. The search text box fills
        ' 40–550, which gives 510 px, 10 px wider than the replace box because the checkbox panel
        ' is 10 px narrower.
        Me.ToolReplacePanel2.Controls.Add(Me.ToolReplacePanel8)
        Me.ToolReplacePanel2.Controls.Add(Me.ToolReplacePanel5)
        Me.ToolReplacePanel2.Controls.Add(Me.ToolReplaceLabel2)
        Me.ToolReplacePanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplacePanel2.Location = New System.Drawing.Point(5, 5)
        Me.ToolReplacePanel2.Name = "ToolReplacePanel2"
        Me.ToolReplacePanel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.ToolReplacePanel2.Size = New System.Drawing.Size(740, 40)
        Me.ToolReplacePanel2.TabIndex = 0
        '
        'txtToolReplaceSearchString
        '
        Me.txtToolReplaceSearchString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtToolReplaceSearchString.Location = New System.Drawing.Point(40, 5)
        Me.txtToolReplaceSearchString.Name = "txtToolReplaceSearchString"
        Me.txtToolReplaceSearchString.Size = New System.Drawing.Size(510, 27)
        Me.txtToolReplaceSearchString.TabIndex = 2
        '
        'ToolReplacePanel8
        '
        Me.ToolReplacePanel8.Controls.Add(Me.chkToolReplaceSearchRegexp)
        Me.ToolReplacePanel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolReplacePanel8.Location = New System.Drawing.Point(550, 5)
        Me.ToolReplacePanel8.Name = "ToolReplacePanel8"
        Me.ToolReplacePanel8.Size = New System.Drawing.Size(100, 35)
        Me.ToolReplacePanel8.TabIndex = 3
        '
        'chkToolReplaceSearchRegexp
        '
        Me.chkToolReplaceSearchRegexp.AutoSize = True
        Me.chkToolReplaceSearchRegexp.Location = New System.Drawing.Point(10, 3)
        Me.chkToolReplaceSearchRegexp.Name = "chkToolReplaceSearchRegexp"
        Me.chkToolReplaceSearchRegexp.Size = New System.Drawing.Size(80, 24)
        Me.chkToolReplaceSearchRegexp.TabIndex = 0
        Me.chkToolReplaceSearchRegexp.Text = "正規表現"
        Me.chkToolReplaceSearchRegexp.UseVisualStyleBackColor = True
        '
        'ToolReplacePanel5
        '
        Me.ToolReplacePanel5.Controls.Add(Me.btnToolReplaceSearch)
        Me.ToolReplacePanel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolReplacePanel5.Location = New System.Drawing.Point(650, 5)
        Me.ToolReplacePanel5.Name = "ToolReplacePanel5"
        Me.ToolReplacePanel5.Size = New System.Drawing.Size(90, 35)
        Me.ToolReplacePanel5.TabIndex = 4
        '
        'btnToolReplaceSearch
        '
        Me.btnToolReplaceSearch.Location = New System.Drawing.Point(10, 0)
        Me.btnToolReplaceSearch.Name = "btnToolReplaceSearch"
        Me.btnToolReplaceSearch.Size = New System.Drawing.Size(74, 28)
        Me.btnToolReplaceSearch.TabIndex = 3
        Me.btnToolReplaceSearch.Text = "検索"
        Me.btnToolReplaceSearch.UseVisualStyleBackColor = True
        '
        'ToolReplaceLabel2
        '
        Me.ToolReplaceLabel2.AutoSize = True
        Me.ToolReplaceLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolReplaceLabel2.Location = New System.Drawing.Point(0, 5)
        Me.ToolReplaceLabel2.Name = "ToolReplaceLabel2"
        Me.ToolReplaceLabel2.Padding = New System.Windows.Forms.Padding(0, 3, 5, 0)
        Me.ToolReplaceLabel2.Size = New System.Drawing.Size(40, 23)
        Me.ToolReplaceLabel2.TabIndex = 1
        Me.ToolReplaceLabel2.Text = "検索"
        '
        'tabToolReplaceTargetType
        '
        Me.tabToolReplaceTargetType.Controls.Add(Me.gridToolReplaceTargetPanel)
        Me.tabToolReplaceTargetType.Controls.Add(Me.ToolReplacePanel9)
        Me.tabToolReplaceTargetType.Location = New System.Drawing.Point(4, 29)
        Me.tabToolReplaceTargetType.Name = "tabToolReplaceTargetType"
        Me.tabToolReplaceTargetType.Padding = New System.Windows.Forms.Padding(3)
        Me.tabToolReplaceTargetType.Size = New System.Drawing.Size(750, 352)
        Me.tabToolReplaceTargetType.TabIndex = 4
        Me.tabToolReplaceTargetType.Text = "検索対象"
        Me.tabToolReplaceTargetType.UseVisualStyleBackColor = True
        '
        'gridToolReplaceTargetPanel
        '
        Me.gridToolReplaceTargetPanel.AllowUserToAddRows = False
        Me.gridToolReplaceTargetPanel.AllowUserToDeleteRows = False
        Me.gridToolReplaceTargetPanel.AllowUserToResizeRows = False
        Me.gridToolReplaceTargetPanel.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        ' These three columns hold the selection checkbox, the panel name and a hidden panel-type
        ' value, in that order.
        Me.gridToolReplaceTargetPanel.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PanelListCheck, Me.PanelListTargetPanel, Me.PanelListPanelType})
        ' This style is a copy of the result grid's style settings, so both grids look the same.
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridToolReplaceTargetPanel.DefaultCellStyle = DataGridViewCellStyle2
        Me.gridToolReplaceTargetPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridToolReplaceTargetPanel.Location = New System.Drawing.Point(3, 42)
        Me.gridToolReplaceTargetPanel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gridToolReplaceTargetPanel.MultiSelect = False
        Me.gridToolReplaceTargetPanel.Name = "gridToolReplaceTargetPanel"
        Me.gridToolReplaceTargetPanel.RowHeadersVisible = False
        Me.gridToolReplaceTargetPanel.RowTemplate.Height = 21
        Me.gridToolReplaceTargetPanel.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridToolReplaceTargetPanel.Size = New System.Drawing.Size(744, 307)
        Me.gridToolReplaceTargetPanel.TabIndex = 6
        '
        'PanelListCheck
        '
        Me.PanelListCheck.FillWeight = 200.0!
        Me.PanelListCheck.HeaderText = "選択"
        Me.PanelListCheck.Name = "PanelListCheck"
        ' The checkbox column is not ReadOnly, so ticking it is how a user chooses which panels
        ' the search covers.
        Me.PanelListCheck.Width = 50
        '
        'PanelListTargetPanel
        '
        Me.PanelListTargetPanel.HeaderText = "対象パネル"
        Me.PanelListTargetPanel.Name = "PanelListTargetPanel"
        ' The panel name is read-only, which leaves the checkbox as the only visible editable cell
        ' in each row.
        Me.PanelListTargetPanel.ReadOnly = True
        Me.PanelListTargetPanel.Width = 300
        '
        'PanelListPanelType
        '
        Me.PanelListPanelType.HeaderText = "パネルタイプ"
        Me.PanelListPanelType.Name = "PanelListPanelType"
        ' This column is hidden, so its cells can carry a panel-type value for each row to code
        ' without showing it to the user.
        Me.PanelListPanelType.Visible = False
        Me.PanelListPanelType.Width = 200
        '
        'ToolReplaceLabel1
        '
        Me.ToolReplaceLabel1.BackColor = System.Drawing.Color.Gray
        Me.ToolReplaceLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplaceLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolReplaceLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ToolReplaceLabel1.Name = "ToolReplaceLabel1"
        Me.ToolReplaceLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolReplaceLabel1.Size = New System.Drawing.Size(758, 18)
        Me.ToolReplaceLabel1.TabIndex = 11
        Me.ToolReplaceLabel1.Text = "文字列検索・置換"
        Me.ToolReplaceLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolReplacePanel9
        '
        Me.ToolReplacePanel9.Controls.Add(Me.txtToolReplaceTargetItemName)
        Me.ToolReplacePanel9.Controls.Add(Me.ToolReplaceLabel4)
        Me.ToolReplacePanel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplacePanel9.Location = New System.Drawing.Point(3, 3)
        Me.ToolReplacePanel9.Name = "ToolReplacePanel9"
        Me.ToolReplacePanel9.Padding = New System.Windows.Forms.Padding(5)
        Me.ToolReplacePanel9.Size = New System.Drawing.Size(744, 39)
        Me.ToolReplacePanel9.TabIndex = 5
        '
        'txtToolReplaceTargetItemName
        '
        Me.txtToolReplaceTargetItemName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtToolReplaceTargetItemName.Location = New System.Drawing.Point(71, 5)
        Me.txtToolReplaceTargetItemName.Name = "txtToolReplaceTargetItemName"
        Me.txtToolReplaceTargetItemName.Size = New System.Drawing.Size(668, 27)
        Me.txtToolReplaceTargetItemName.TabIndex = 4
        '
        'ToolReplaceLabel4
        '
        Me.ToolReplaceLabel4.AutoSize = True
        Me.ToolReplaceLabel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolReplaceLabel4.Location = New System.Drawing.Point(5, 5)
        Me.ToolReplaceLabel4.Name = "ToolReplaceLabel4"
        Me.ToolReplaceLabel4.Padding = New System.Windows.Forms.Padding(0, 3, 5, 0)
        Me.ToolReplaceLabel4.Size = New System.Drawing.Size(66, 23)
        Me.ToolReplaceLabel4.TabIndex = 3
        Me.ToolReplaceLabel4.Text = "検索項目"
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolReplace)
        ' Layout resumes with False, so no immediate pass runs per container. The panels whose
        ' children auto-size or hold text boxes then get an explicit PerformLayout, so their
        ' docked children are placed once.
        Me.PanelToolReplace.ResumeLayout(False)
        Me.ToolReplacePanel1.ResumeLayout(False)
        Me.tabToolReplace.ResumeLayout(False)
        Me.tabToolReplaceMain.ResumeLayout(False)
        Me.ToolReplacePanel4.ResumeLayout(False)
        ' EndInit matches the earlier BeginInit and completes the result grid's initialisation now
        ' that all its columns and styles are set.
        CType(Me.gridToolReplaceSearchResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolReplacePanel3.ResumeLayout(False)
        Me.ToolReplacePanel3.PerformLayout()
        Me.ToolReplacePanel6.ResumeLayout(False)
        Me.ToolReplacePanel7.ResumeLayout(False)
        Me.ToolReplacePanel2.ResumeLayout(False)
        Me.ToolReplacePanel2.PerformLayout()
        Me.ToolReplacePanel8.ResumeLayout(False)
        Me.ToolReplacePanel8.PerformLayout()
        Me.ToolReplacePanel5.ResumeLayout(False)
        Me.tabToolReplaceTargetType.ResumeLayout(False)
        CType(Me.gridToolReplaceTargetPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolReplacePanel9.ResumeLayout(False)
        Me.ToolReplacePanel9.PerformLayout()
        ' The form's own layout resumes last, after all the containers inside it have been
        ' finalised.
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These WithEvents fields hold the write-text controls, and WithEvents lets Handles clauses on
    ''' other methods of the class attach to their events.
    ''' </summary>
    Friend WithEvents PanelWriteText As Panel
    Friend WithEvents Panel67 As Panel
    Friend WithEvents Panel68 As Panel
    Friend WithEvents txtWriteTextOutputText As TextBox
    Friend WithEvents Label58 As Label
    Friend WithEvents Panel58 As Panel
    Friend WithEvents Panel59 As Panel
    Friend WithEvents cboWriteTextOpenReference As ComboBox
    Friend WithEvents Label50 As Label
    Friend WithEvents Label63 As Label

#Region "フィールド変数宣言"
#End Region


#Region "フォームロード"

    ''' <summary>
    ''' Loads the write-text open-reference combo box with the names found under vNode's parent,
    ''' selects the first one, and clears the output text box.
    ''' </summary>
    Private Sub InitializeControlOnWriteTextType(vNode As TreeNode)
        ' The ArrayList is passed into the call below and read back afterwards, so any names the
        ' call adds to it become the source for the combo box.
        Dim enumerateName = New ArrayList
        ' The search starts at vNode.Parent, not at vNode itself. If vNode has no parent, Nothing
        ' is what gets passed.
        mTreeCtrl.FindTagAllEnumerateNames("WriteTextOpenType", vNode.Parent, enumerateName)

        Dim sourceList = New ArrayList
        ' Each name becomes a pair whose key and value are the same text, for example "A" becomes
        ' ("A", "A"). SelectedValue then equals the displayed text.
        For Each Item As String In enumerateName
            sourceList.Add(New KeyValuePair(Of String, String)(Item, Item))
        Next

        ' When no names are found, the combo box's list and selection are cleared.
        If sourceList.Count > 0 Then
            With cboWriteTextOpenReference
                ' DataSource is set before DisplayMember and ValueMember. The pair's Value
                ' property is shown and its Key property is returned as SelectedValue.
                .DataSource = sourceList
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' Count > 0 in the enclosing If guarantees that index 0 exists, so the first name
                ' is always preselected.
                .SelectedIndex = 0
            End With
        Else
            cboWriteTextOpenReference.DataSource = Nothing
        End If

        ' The output text box is cleared on every call, in both branches, so text from a
        ' previously chosen node never carries over.
        txtWriteTextOutputText.Text = ""

    End Sub

#End Region

End Class
