' Builds in code the common-settings page of the configuration form: a gray title bar above a
' three-page tab control. The pages hold general options, an editable list of named global
' strings, and the run-log and error-log file settings. The one method runs in a fixed order: it
' creates the controls, suspends layout on each container, sets properties and nests children,
' attaches the finished PanelHome to SplitContainer1.Panel2, and only then resumes layout. Most
' rows are placed by docking, where the order of Controls.Add decides the stacking; the rest use
' absolute coordinates worked out by hand. It loads no setting values, adds no list items and
' attaches no event handlers, so other code has to fill and read the controls through the class
' fields.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the common-settings page into PanelHome and hosts it in SplitContainer1.Panel2. This
    ''' method does not create PanelHome or SplitContainer1, so both must exist before it runs;
    ''' otherwise the first SuspendLayout on PanelHome throws a NullReferenceException. Each call
    ''' adds another set of child controls to PanelHome.
    ''' </summary>
    Private Sub CreatePanelHome()
        ' Each field gets its new instance here, before any property block or Controls.Add below
        ' uses it. Moving a property line above its New, or dropping a New, leaves that field
        ' Nothing, and the first member access on it throws.
        Me.tabCommon = New System.Windows.Forms.TabControl()
        Me.tabCommonMain = New System.Windows.Forms.TabPage()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.Panel154 = New System.Windows.Forms.Panel()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.cboCommonLogMaxLine = New System.Windows.Forms.ComboBox()
        Me.chkCommonWriteLog = New System.Windows.Forms.CheckBox()
        Me.chkCommonNotListClearBeforeSearch = New System.Windows.Forms.CheckBox()
        Me.chkCommonIconDisable = New System.Windows.Forms.CheckBox()
        Me.tabGlobalData = New System.Windows.Forms.TabPage()
        Me.splGlobalData = New System.Windows.Forms.SplitContainer()
        Me.livGlobalDataList = New System.Windows.Forms.ListView()
        Me.Panel89 = New System.Windows.Forms.Panel()
        Me.txtGlobalDataString = New System.Windows.Forms.TextBox()
        Me.chkGlobalDataMultiLine = New System.Windows.Forms.CheckBox()
        Me.Panel87 = New System.Windows.Forms.Panel()
        Me.txtGlobalDataName = New System.Windows.Forms.TextBox()
        Me.Panel88 = New System.Windows.Forms.Panel()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Panel111 = New System.Windows.Forms.Panel()
        Me.btnGlobalDataListUp = New System.Windows.Forms.Button()
        Me.btnGlobalDataListDown = New System.Windows.Forms.Button()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Panel92 = New System.Windows.Forms.Panel()
        Me.btnGlobalDataAdd = New System.Windows.Forms.Button()
        Me.btnGlobalDataUpdate = New System.Windows.Forms.Button()
        Me.btnGlobalDataDelete = New System.Windows.Forms.Button()
        Me.tabCommonLog = New System.Windows.Forms.TabPage()
        Me.HomePanel2 = New System.Windows.Forms.Panel()
        Me.HomeLabel1 = New System.Windows.Forms.Label()
        Me.cboCommonLogCharSet = New System.Windows.Forms.ComboBox()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.txtCommonErrLogFile = New System.Windows.Forms.TextBox()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.btnCommonRefErrLogFile = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.txtCommonLogFile = New System.Windows.Forms.TextBox()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.btnCommonRefLogFile = New System.Windows.Forms.Button()
        Me.cboCommonLogAppendType = New System.Windows.Forms.ComboBox()
        Me.lblCommonLogAppendType = New System.Windows.Forms.Label()
        Me.txtCommonLogCyclicMax = New System.Windows.Forms.TextBox()
        Me.lblCommonLogCyclicMax = New System.Windows.Forms.Label()
        Me.rdoCommonLogAppend = New System.Windows.Forms.RadioButton()
        Me.rdoCommonLogCyclic = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.PanelCommonReplaceYen = New System.Windows.Forms.Panel()
        Me.chkCommonReplaceYen = New System.Windows.Forms.CheckBox()
        Me.LabeTemporaryFolder = New System.Windows.Forms.Label()
        Me.PanelTemporaryFolder = New System.Windows.Forms.Panel()
        Me.txtCommonTemporaryFolder = New System.Windows.Forms.TextBox()
        Me.PanelReferTemporaryFolder = New System.Windows.Forms.Panel()
        Me.btnCommonReferTemporaryFolder = New System.Windows.Forms.Button()
        ' Layout stays suspended on each container while its children and dock settings are filled
        ' in, so docking is computed once at the end instead of after every property set. Each
        ' SuspendLayout here is paired with a ResumeLayout below.
        Me.PanelHome.SuspendLayout()
        Me.tabCommon.SuspendLayout()
        Me.tabCommonMain.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.Panel154.SuspendLayout()
        Me.tabGlobalData.SuspendLayout()
        ' BeginInit lets the minimum panel sizes, the overall size and SplitterDistance be set in
        ' any order and checks them together at EndInit. Setting them one by one without it can
        ' throw when an intermediate combination is out of range.
        CType(Me.splGlobalData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splGlobalData.Panel1.SuspendLayout()
        Me.splGlobalData.Panel2.SuspendLayout()
        Me.splGlobalData.SuspendLayout()
        Me.Panel89.SuspendLayout()
        Me.Panel87.SuspendLayout()
        Me.Panel88.SuspendLayout()
        Me.Panel111.SuspendLayout()
        Me.Panel92.SuspendLayout()
        Me.tabCommonLog.SuspendLayout()
        Me.HomePanel2.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel1.SuspendLayout()
        ' The form itself is suspended too and resumed last, so adding PanelHome to
        ' SplitContainer1.Panel2 near the end does not start a form-wide layout pass partway
        ' through the build.
        Me.SuspendLayout()
        '
        'PanelHome
        '
        Me.PanelHome.Controls.Add(Me.tabCommon)
        Me.PanelHome.Controls.Add(Me.Panel1)
        ' PanelHome has no Dock and keeps the default anchor, so it stays at (42, 15) with a fixed
        ' 717 x 420 size and does not follow SplitContainer1.Panel2 when the form is resized.
        Me.PanelHome.Location = New System.Drawing.Point(42, 15)
        Me.PanelHome.Name = "PanelHome"
        Me.PanelHome.Size = New System.Drawing.Size(717, 420)
        Me.PanelHome.TabIndex = 2
        '
        'tabCommon
        '
        Me.tabCommon.Controls.Add(Me.tabCommonMain)
        Me.tabCommon.Controls.Add(Me.tabGlobalData)
        Me.tabCommon.Controls.Add(Me.tabCommonLog)
        ' With Panel1 already docked at the top, the fill leaves tabCommon 420 - 30 = 390 px high,
        ' starting at y 30. These are the Location and Size written below; for docked controls
        ' such literal values are replaced when layout runs.
        Me.tabCommon.Dock = System.Windows.Forms.DockStyle.Fill
        ' The last argument is the GDI character set; 128 is the Shift-JIS set, which matches the
        ' Japanese font name. The log-file and temporary-folder text boxes pass 0 instead.
        Me.tabCommon.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabCommon.Location = New System.Drawing.Point(0, 30)
        Me.tabCommon.Name = "tabCommon"
        ' Index 0 is the first page added, tabCommonMain, so the general settings are the page
        ' shown when the panel first appears.
        Me.tabCommon.SelectedIndex = 0
        Me.tabCommon.Size = New System.Drawing.Size(717, 390)
        Me.tabCommon.TabIndex = 0
        '
        'tabCommonMain
        '
        Me.tabCommonMain.Controls.Add(Me.Panel45)
        ' The tab control sets its pages' bounds when it lays out. Inside its 717 x 390 area it
        ' leaves 4 px at the sides and bottom and 29 px at the top for the tab headers, giving 709
        ' x 357.
        Me.tabCommonMain.Location = New System.Drawing.Point(4, 29)
        Me.tabCommonMain.Name = "tabCommonMain"
        ' The 3 px padding insets the docked Panel45, so it sits at (3, 3) and is 709 - 6 = 703 px
        ' wide.
        Me.tabCommonMain.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCommonMain.Size = New System.Drawing.Size(709, 357)
        Me.tabCommonMain.TabIndex = 0
        Me.tabCommonMain.Text = "共通"
        Me.tabCommonMain.UseVisualStyleBackColor = True
        '
        'Panel45
        '
        Me.Panel45.Controls.Add(Me.PanelTemporaryFolder)
        Me.Panel45.Controls.Add(Me.LabeTemporaryFolder)
        Me.Panel45.Controls.Add(Me.PanelCommonReplaceYen)
        Me.Panel45.Controls.Add(Me.Panel154)
        Me.Panel45.Controls.Add(Me.chkCommonWriteLog)
        Me.Panel45.Controls.Add(Me.chkCommonNotListClearBeforeSearch)
        Me.Panel45.Controls.Add(Me.chkCommonIconDisable)
        Me.Panel45.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel45.Location = New System.Drawing.Point(3, 3)
        Me.Panel45.Name = "Panel45"
        Me.Panel45.Padding = New System.Windows.Forms.Padding(10)
        ' Panel45 does not grow with its children. If they stack taller than 280 px minus the 10
        ' px padding at top and bottom, the lowest rows are cut off.
        Me.Panel45.Size = New System.Drawing.Size(703, 280)
        Me.Panel45.TabIndex = 2
        '
        'Panel154
        '
        Me.Panel154.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel154.Controls.Add(Me.Label121)
        Me.Panel154.Controls.Add(Me.Label122)
        Me.Panel154.Controls.Add(Me.cboCommonLogMaxLine)
        Me.Panel154.Location = New System.Drawing.Point(3, 75)
        Me.Panel154.Name = "Panel154"
        Me.Panel154.Size = New System.Drawing.Size(296, 37)
        Me.Panel154.TabIndex = 5
        '
        'Label121
        '
        Me.Label121.AutoSize = True
        Me.Label121.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' This row is placed by absolute position: the label at x 4, the combo box at 175 (73
        ' wide, ending at 248) and the unit label at 254. Both labels are AutoSize, so longer text
        ' overlaps the combo box instead of pushing it along.
        Me.Label121.Location = New System.Drawing.Point(4, 7)
        Me.Label121.Name = "Label121"
        Me.Label121.Size = New System.Drawing.Size(165, 20)
        Me.Label121.TabIndex = 5
        Me.Label121.Text = "画面のログの最大表示行数"
        '
        'Label122
        '
        Me.Label122.AutoSize = True
        Me.Label122.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label122.Location = New System.Drawing.Point(254, 7)
        Me.Label122.Name = "Label122"
        Me.Label122.Size = New System.Drawing.Size(22, 20)
        Me.Label122.TabIndex = 7
        Me.Label122.Text = "行"
        '
        'cboCommonLogMaxLine
        '
        Me.cboCommonLogMaxLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCommonLogMaxLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' FormattingEnabled makes the box pass each item's displayed text through FormatString and
        ' the Format event. The stored items themselves are not changed.
        Me.cboCommonLogMaxLine.FormattingEnabled = True
        Me.cboCommonLogMaxLine.Location = New System.Drawing.Point(175, 4)
        Me.cboCommonLogMaxLine.Name = "cboCommonLogMaxLine"
        Me.cboCommonLogMaxLine.Size = New System.Drawing.Size(73, 28)
        Me.cboCommonLogMaxLine.TabIndex = 6
        '
        'chkCommonWriteLog
        '
        Me.chkCommonWriteLog.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkCommonWriteLog.AutoSize = True
        ' A Transparent BackColor takes effect only when UseVisualStyleBackColor is False, as it
        ' is set below.
        Me.chkCommonWriteLog.BackColor = System.Drawing.Color.Transparent
        Me.chkCommonWriteLog.Location = New System.Drawing.Point(10, 55)
        Me.chkCommonWriteLog.Name = "chkCommonWriteLog"
        Me.chkCommonWriteLog.Size = New System.Drawing.Size(119, 24)
        Me.chkCommonWriteLog.TabIndex = 4
        Me.chkCommonWriteLog.Text = "ログを出力する"
        Me.chkCommonWriteLog.UseVisualStyleBackColor = False
        '
        'chkCommonNotListClearBeforeSearch
        '
        Me.chkCommonNotListClearBeforeSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkCommonNotListClearBeforeSearch.AutoSize = True
        Me.chkCommonNotListClearBeforeSearch.Location = New System.Drawing.Point(10, 31)
        Me.chkCommonNotListClearBeforeSearch.Name = "chkCommonNotListClearBeforeSearch"
        Me.chkCommonNotListClearBeforeSearch.Size = New System.Drawing.Size(262, 24)
        Me.chkCommonNotListClearBeforeSearch.TabIndex = 1
        Me.chkCommonNotListClearBeforeSearch.Text = "検索の前にファイル一覧をクリアしない"
        Me.chkCommonNotListClearBeforeSearch.UseVisualStyleBackColor = True
        '
        'chkCommonIconDisable
        '
        Me.chkCommonIconDisable.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkCommonIconDisable.AutoSize = True
        Me.chkCommonIconDisable.Location = New System.Drawing.Point(10, 9)
        Me.chkCommonIconDisable.Name = "chkCommonIconDisable"
        Me.chkCommonIconDisable.Size = New System.Drawing.Size(249, 24)
        Me.chkCommonIconDisable.TabIndex = 0
        Me.chkCommonIconDisable.Text = "ファイル一覧のアイコンを表示しない"
        Me.chkCommonIconDisable.UseVisualStyleBackColor = True
        '
        'tabGlobalData
        '
        Me.tabGlobalData.Controls.Add(Me.splGlobalData)
        Me.tabGlobalData.Controls.Add(Me.Panel111)
        Me.tabGlobalData.Controls.Add(Me.Panel92)
        Me.tabGlobalData.Location = New System.Drawing.Point(4, 29)
        Me.tabGlobalData.Name = "tabGlobalData"
        Me.tabGlobalData.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGlobalData.Size = New System.Drawing.Size(709, 357)
        ' Pages keep the order in which they were added to tabCommon. This page is therefore
        ' second even though its TabIndex of 3 is higher than the log page's 2.
        Me.tabGlobalData.TabIndex = 3
        Me.tabGlobalData.Text = "グローバルデータ"
        Me.tabGlobalData.UseVisualStyleBackColor = True
        '
        'splGlobalData
        '
        Me.splGlobalData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splGlobalData.Location = New System.Drawing.Point(3, 38)
        Me.splGlobalData.Name = "splGlobalData"
        ' Horizontal orientation stacks the two panels vertically, with the list above and the
        ' name and string editors below.
        Me.splGlobalData.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splGlobalData.Panel1
        '
        Me.splGlobalData.Panel1.Controls.Add(Me.livGlobalDataList)
        ' The 5 px bottom padding keeps the list clear of the splitter. With SplitterDistance 115
        ' the list is 110 px tall.
        Me.splGlobalData.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        ' The user cannot drag the splitter so far that the list becomes shorter than 50 px. The
        ' same applies to the editor area below 100 px, set by Panel2MinSize.
        Me.splGlobalData.Panel1MinSize = 50
        '
        'splGlobalData.Panel2
        '
        Me.splGlobalData.Panel2.Controls.Add(Me.Panel89)
        Me.splGlobalData.Panel2.Controls.Add(Me.chkGlobalDataMultiLine)
        Me.splGlobalData.Panel2.Controls.Add(Me.Panel87)
        Me.splGlobalData.Panel2.Controls.Add(Me.Panel88)
        Me.splGlobalData.Panel2MinSize = 100
        ' With the default 4 px splitter width, Panel2 gets 278 - 115 - 4 = 159 px. To keep both
        ' minimum sizes, SplitterDistance must stay between 50 and 278 - 4 - 100 = 174.
        Me.splGlobalData.Size = New System.Drawing.Size(703, 278)
        Me.splGlobalData.SplitterDistance = 115
        Me.splGlobalData.TabIndex = 1
        '
        'livGlobalDataList
        '
        Me.livGlobalDataList.Dock = System.Windows.Forms.DockStyle.Fill
        ' FullRowSelect highlights and hit-tests the whole row in Details view, so a click
        ' anywhere on a row selects it, not only a click on the first column's text.
        Me.livGlobalDataList.FullRowSelect = True
        ' HideSelection False keeps the selected row highlighted while focus is in the name and
        ' string boxes or on the buttons.
        Me.livGlobalDataList.HideSelection = False
        Me.livGlobalDataList.Location = New System.Drawing.Point(0, 0)
        Me.livGlobalDataList.Name = "livGlobalDataList"
        Me.livGlobalDataList.Size = New System.Drawing.Size(703, 110)
        Me.livGlobalDataList.TabIndex = 0
        Me.livGlobalDataList.UseCompatibleStateImageBehavior = False
        ' Details view shows items as rows under column headers. No ColumnHeader is added in this
        ' method, so the list shows no rows until columns exist.
        Me.livGlobalDataList.View = System.Windows.Forms.View.Details
        '
        'Panel89
        '
        Me.Panel89.Controls.Add(Me.txtGlobalDataString)
        Me.Panel89.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel89.Location = New System.Drawing.Point(50, 60)
        Me.Panel89.Name = "Panel89"
        ' The padding of 10 px on the left and 5 px at top and bottom places the docked text box
        ' at (10, 5) and 643 px wide. This matches the name row in Panel87, so the two boxes line
        ' up.
        Me.Panel89.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel89.Size = New System.Drawing.Size(653, 99)
        Me.Panel89.TabIndex = 4
        '
        'txtGlobalDataString
        '
        Me.txtGlobalDataString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtGlobalDataString.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGlobalDataString.Location = New System.Drawing.Point(10, 5)
        Me.txtGlobalDataString.Name = "txtGlobalDataString"
        Me.txtGlobalDataString.Size = New System.Drawing.Size(643, 27)
        Me.txtGlobalDataString.TabIndex = 2
        '
        'chkGlobalDataMultiLine
        '
        Me.chkGlobalDataMultiLine.AutoSize = True
        Me.chkGlobalDataMultiLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkGlobalDataMultiLine.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkGlobalDataMultiLine.Location = New System.Drawing.Point(50, 36)
        Me.chkGlobalDataMultiLine.Name = "chkGlobalDataMultiLine"
        ' The 15 px left padding indents the check mark and its text within the full-width row
        ' that docking gives the check box.
        Me.chkGlobalDataMultiLine.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkGlobalDataMultiLine.Size = New System.Drawing.Size(653, 24)
        Me.chkGlobalDataMultiLine.TabIndex = 3
        Me.chkGlobalDataMultiLine.Text = "複数行入力"
        Me.chkGlobalDataMultiLine.UseVisualStyleBackColor = True
        '
        'Panel87
        '
        Me.Panel87.Controls.Add(Me.txtGlobalDataName)
        Me.Panel87.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel87.Location = New System.Drawing.Point(50, 0)
        Me.Panel87.Name = "Panel87"
        Me.Panel87.Padding = New System.Windows.Forms.Padding(10, 5, 0, 5)
        Me.Panel87.Size = New System.Drawing.Size(653, 36)
        Me.Panel87.TabIndex = 2
        '
        'txtGlobalDataName
        '
        Me.txtGlobalDataName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtGlobalDataName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGlobalDataName.Location = New System.Drawing.Point(10, 5)
        Me.txtGlobalDataName.Name = "txtGlobalDataName"
        Me.txtGlobalDataName.Size = New System.Drawing.Size(643, 27)
        Me.txtGlobalDataName.TabIndex = 2
        '
        'Panel88
        '
        Me.Panel88.Controls.Add(Me.Label78)
        Me.Panel88.Controls.Add(Me.Label74)
        ' Docked Left at 50 px, Panel88 is the label column for both editor rows. Its height
        ' follows Panel2 (159 px), so each label inside it must be positioned to match the row
        ' beside it.
        Me.Panel88.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel88.Location = New System.Drawing.Point(0, 0)
        Me.Panel88.Name = "Panel88"
        Me.Panel88.Size = New System.Drawing.Size(50, 159)
        Me.Panel88.TabIndex = 1
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' Label78 is not docked. Its y of 59 lines it up with the string box, which starts after
        ' the name row (36 px) and the check box (24 px), at 60.
        Me.Label78.Location = New System.Drawing.Point(0, 59)
        Me.Label78.Name = "Label78"
        Me.Label78.Padding = New System.Windows.Forms.Padding(0, 8, 10, 5)
        Me.Label78.Size = New System.Drawing.Size(58, 33)
        Me.Label78.TabIndex = 4
        Me.Label78.Text = "文字列"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        ' Label74 docks Top so it sits beside the name row; its 33 px height is close to the 36 px
        ' of Panel87.
        Me.Label74.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label74.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label74.Location = New System.Drawing.Point(0, 0)
        Me.Label74.Name = "Label74"
        Me.Label74.Padding = New System.Windows.Forms.Padding(0, 8, 10, 5)
        Me.Label74.Size = New System.Drawing.Size(45, 33)
        Me.Label74.TabIndex = 3
        Me.Label74.Text = "名前"
        '
        'Panel111
        '
        Me.Panel111.Controls.Add(Me.btnGlobalDataListUp)
        Me.Panel111.Controls.Add(Me.btnGlobalDataListDown)
        Me.Panel111.Controls.Add(Me.Label79)
        Me.Panel111.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel111.Location = New System.Drawing.Point(3, 3)
        Me.Panel111.Name = "Panel111"
        Me.Panel111.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.Panel111.Size = New System.Drawing.Size(703, 35)
        Me.Panel111.TabIndex = 0
        '
        'btnGlobalDataListUp
        '
        Me.btnGlobalDataListUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnGlobalDataListUp.Location = New System.Drawing.Point(551, 0)
        Me.btnGlobalDataListUp.Name = "btnGlobalDataListUp"
        Me.btnGlobalDataListUp.Size = New System.Drawing.Size(76, 30)
        Me.btnGlobalDataListUp.TabIndex = 0
        Me.btnGlobalDataListUp.Text = "上へ"
        Me.btnGlobalDataListUp.UseVisualStyleBackColor = True
        '
        'btnGlobalDataListDown
        '
        Me.btnGlobalDataListDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnGlobalDataListDown.Location = New System.Drawing.Point(627, 0)
        Me.btnGlobalDataListDown.Name = "btnGlobalDataListDown"
        Me.btnGlobalDataListDown.Size = New System.Drawing.Size(76, 30)
        Me.btnGlobalDataListDown.TabIndex = 1
        Me.btnGlobalDataListDown.Text = "下へ"
        Me.btnGlobalDataListDown.UseVisualStyleBackColor = True
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label79.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label79.Location = New System.Drawing.Point(0, 0)
        Me.Label79.Name = "Label79"
        Me.Label79.Padding = New System.Windows.Forms.Padding(0, 8, 0, 5)
        Me.Label79.Size = New System.Drawing.Size(87, 33)
        Me.Label79.TabIndex = 8
        Me.Label79.Text = "文字列リスト"
        '
        'Panel92
        '
        Me.Panel92.Controls.Add(Me.btnGlobalDataAdd)
        Me.Panel92.Controls.Add(Me.btnGlobalDataUpdate)
        Me.Panel92.Controls.Add(Me.btnGlobalDataDelete)
        Me.Panel92.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel92.Location = New System.Drawing.Point(3, 316)
        Me.Panel92.Name = "Panel92"
        Me.Panel92.Padding = New System.Windows.Forms.Padding(10, 0, 0, 12)
        Me.Panel92.Size = New System.Drawing.Size(703, 38)
        Me.Panel92.TabIndex = 5
        '
        'btnGlobalDataAdd
        '
        Me.btnGlobalDataAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGlobalDataAdd.Location = New System.Drawing.Point(515, 6)
        Me.btnGlobalDataAdd.Name = "btnGlobalDataAdd"
        Me.btnGlobalDataAdd.Size = New System.Drawing.Size(57, 29)
        Me.btnGlobalDataAdd.TabIndex = 6
        Me.btnGlobalDataAdd.Text = "追加"
        Me.btnGlobalDataAdd.UseVisualStyleBackColor = True
        '
        'btnGlobalDataUpdate
        '
        Me.btnGlobalDataUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGlobalDataUpdate.Location = New System.Drawing.Point(580, 6)
        Me.btnGlobalDataUpdate.Name = "btnGlobalDataUpdate"
        Me.btnGlobalDataUpdate.Size = New System.Drawing.Size(57, 29)
        Me.btnGlobalDataUpdate.TabIndex = 7
        Me.btnGlobalDataUpdate.Text = "変更"
        Me.btnGlobalDataUpdate.UseVisualStyleBackColor = True
        '
        'btnGlobalDataDelete
        '
        Me.btnGlobalDataDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGlobalDataDelete.Location = New System.Drawing.Point(643, 6)
        Me.btnGlobalDataDelete.Name = "btnGlobalDataDelete"
        Me.btnGlobalDataDelete.Size = New System.Drawing.Size(57, 29)
        Me.btnGlobalDataDelete.TabIndex = 8
        Me.btnGlobalDataDelete.Text = "削除"
        Me.btnGlobalDataDelete.UseVisualStyleBackColor = True
        '
        'tabCommonLog
        '
        Me.tabCommonLog.Controls.Add(Me.HomePanel2)
        Me.tabCommonLog.Controls.Add(Me.Panel25)
        Me.tabCommonLog.Controls.Add(Me.Label14)
        Me.tabCommonLog.Controls.Add(Me.Panel23)
        Me.tabCommonLog.Controls.Add(Me.cboCommonLogAppendType)
        Me.tabCommonLog.Controls.Add(Me.lblCommonLogAppendType)
        Me.tabCommonLog.Controls.Add(Me.txtCommonLogCyclicMax)
        Me.tabCommonLog.Controls.Add(Me.lblCommonLogCyclicMax)
        Me.tabCommonLog.Controls.Add(Me.rdoCommonLogAppend)
        Me.tabCommonLog.Controls.Add(Me.rdoCommonLogCyclic)
        ' Label13 is added last, so the Top rows stack as Label13 (0 to 35), Panel23 (35 to 62),
        ' Label14 (62 to 91) and Panel25 (91 to 118).
        Me.tabCommonLog.Controls.Add(Me.Label13)
        Me.tabCommonLog.Location = New System.Drawing.Point(4, 29)
        Me.tabCommonLog.Name = "tabCommonLog"
        Me.tabCommonLog.Size = New System.Drawing.Size(709, 357)
        Me.tabCommonLog.TabIndex = 2
        Me.tabCommonLog.Text = "共通ログ設定"
        Me.tabCommonLog.UseVisualStyleBackColor = True
        '
        'HomePanel2
        '
        Me.HomePanel2.Controls.Add(Me.HomeLabel1)
        Me.HomePanel2.Controls.Add(Me.cboCommonLogCharSet)
        ' HomePanel2 is not docked; y 123 puts it just under the file-name rows, which end at 118.
        ' If those rows grow, this position must be moved by hand.
        Me.HomePanel2.Location = New System.Drawing.Point(6, 123)
        Me.HomePanel2.Name = "HomePanel2"
        Me.HomePanel2.Size = New System.Drawing.Size(296, 37)
        Me.HomePanel2.TabIndex = 8
        '
        'HomeLabel1
        '
        Me.HomeLabel1.AutoSize = True
        Me.HomeLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HomeLabel1.Location = New System.Drawing.Point(4, 7)
        Me.HomeLabel1.Name = "HomeLabel1"
        Me.HomeLabel1.Size = New System.Drawing.Size(74, 20)
        Me.HomeLabel1.TabIndex = 5
        Me.HomeLabel1.Text = "文字コード"
        '
        'cboCommonLogCharSet
        '
        Me.cboCommonLogCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCommonLogCharSet.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboCommonLogCharSet.FormattingEnabled = True
        ' At x 91 the box clears the AutoSize label HomeLabel1, which ends at 4 + 74 = 78. Its 103
        ' px width ends at 194, inside the 296 px panel.
        Me.cboCommonLogCharSet.Location = New System.Drawing.Point(91, 4)
        Me.cboCommonLogCharSet.Name = "cboCommonLogCharSet"
        Me.cboCommonLogCharSet.Size = New System.Drawing.Size(103, 28)
        Me.cboCommonLogCharSet.TabIndex = 6
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.txtCommonErrLogFile)
        Me.Panel25.Controls.Add(Me.Panel26)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 91)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel25.Size = New System.Drawing.Size(709, 27)
        Me.Panel25.TabIndex = 4
        '
        'txtCommonErrLogFile
        '
        Me.txtCommonErrLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommonErrLogFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCommonErrLogFile.Location = New System.Drawing.Point(10, 0)
        Me.txtCommonErrLogFile.Name = "txtCommonErrLogFile"
        Me.txtCommonErrLogFile.Size = New System.Drawing.Size(628, 27)
        Me.txtCommonErrLogFile.TabIndex = 5
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.btnCommonRefErrLogFile)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel26.Location = New System.Drawing.Point(638, 0)
        Me.Panel26.Name = "Panel26"
        ' The 10 px padding on each side leaves the button 71 - 20 = 51 px wide.
        Me.Panel26.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel26.Size = New System.Drawing.Size(71, 27)
        Me.Panel26.TabIndex = 6
        '
        'btnCommonRefErrLogFile
        '
        Me.btnCommonRefErrLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommonRefErrLogFile.Location = New System.Drawing.Point(10, 0)
        Me.btnCommonRefErrLogFile.Name = "btnCommonRefErrLogFile"
        Me.btnCommonRefErrLogFile.Size = New System.Drawing.Size(51, 27)
        Me.btnCommonRefErrLogFile.TabIndex = 7
        Me.btnCommonRefErrLogFile.Text = "参照"
        Me.btnCommonRefErrLogFile.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        ' AutoSize with Dock Top makes the label's height its text plus padding: 20 + 4 + 5 = 29
        ' px. That height decides where Panel25 begins (62 + 29 = 91).
        Me.Label14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label14.Location = New System.Drawing.Point(0, 62)
        Me.Label14.Name = "Label14"
        Me.Label14.Padding = New System.Windows.Forms.Padding(10, 4, 10, 5)
        Me.Label14.Size = New System.Drawing.Size(159, 29)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "エラーログファイル名"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.txtCommonLogFile)
        Me.Panel23.Controls.Add(Me.Panel24)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 35)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel23.Size = New System.Drawing.Size(709, 27)
        Me.Panel23.TabIndex = 0
        '
        'txtCommonLogFile
        '
        Me.txtCommonLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommonLogFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCommonLogFile.Location = New System.Drawing.Point(10, 0)
        Me.txtCommonLogFile.Name = "txtCommonLogFile"
        Me.txtCommonLogFile.Size = New System.Drawing.Size(628, 27)
        Me.txtCommonLogFile.TabIndex = 1
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.btnCommonRefLogFile)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel24.Location = New System.Drawing.Point(638, 0)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel24.Size = New System.Drawing.Size(71, 27)
        Me.Panel24.TabIndex = 2
        '
        'btnCommonRefLogFile
        '
        Me.btnCommonRefLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommonRefLogFile.Location = New System.Drawing.Point(10, 0)
        Me.btnCommonRefLogFile.Name = "btnCommonRefLogFile"
        Me.btnCommonRefLogFile.Size = New System.Drawing.Size(51, 27)
        Me.btnCommonRefLogFile.TabIndex = 3
        Me.btnCommonRefLogFile.Text = "参照"
        Me.btnCommonRefLogFile.UseVisualStyleBackColor = True
        '
        'cboCommonLogAppendType
        '
        Me.cboCommonLogAppendType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCommonLogAppendType.FormattingEnabled = True
        ' x 208 is where the AutoSize label lblCommonLogAppendType ends (147 + 61), so a longer
        ' label text would run under the box.
        Me.cboCommonLogAppendType.Location = New System.Drawing.Point(208, 201)
        Me.cboCommonLogAppendType.Name = "cboCommonLogAppendType"
        Me.cboCommonLogAppendType.Size = New System.Drawing.Size(94, 28)
        Me.cboCommonLogAppendType.TabIndex = 12
        '
        'lblCommonLogAppendType
        '
        Me.lblCommonLogAppendType.AutoSize = True
        Me.lblCommonLogAppendType.Location = New System.Drawing.Point(147, 206)
        Me.lblCommonLogAppendType.Name = "lblCommonLogAppendType"
        Me.lblCommonLogAppendType.Size = New System.Drawing.Size(61, 20)
        Me.lblCommonLogAppendType.TabIndex = 18
        Me.lblCommonLogAppendType.Text = "出力単位"
        '
        'txtCommonLogCyclicMax
        '
        Me.txtCommonLogCyclicMax.Location = New System.Drawing.Point(242, 166)
        Me.txtCommonLogCyclicMax.Name = "txtCommonLogCyclicMax"
        Me.txtCommonLogCyclicMax.Size = New System.Drawing.Size(42, 27)
        Me.txtCommonLogCyclicMax.TabIndex = 11
        Me.txtCommonLogCyclicMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCommonLogCyclicMax
        '
        Me.lblCommonLogCyclicMax.AutoSize = True
        ' Placed at x 178, the label ends at 178 + 61 = 239, 3 px before the text box at 242. Both
        ' sit on the row of rdoCommonLogCyclic (y 168), while the append-type pair sits on the
        ' rdoCommonLogAppend row (y 204).
        Me.lblCommonLogCyclicMax.Location = New System.Drawing.Point(178, 170)
        Me.lblCommonLogCyclicMax.Name = "lblCommonLogCyclicMax"
        Me.lblCommonLogCyclicMax.Size = New System.Drawing.Size(61, 20)
        Me.lblCommonLogCyclicMax.TabIndex = 16
        Me.lblCommonLogCyclicMax.Text = "最大行数"
        '
        'rdoCommonLogAppend
        '
        Me.rdoCommonLogAppend.AutoSize = True
        ' Both radio buttons have tabCommonLog as parent, so they form one group and checking one
        ' clears the other; append is the initial choice. Moving either into its own panel would
        ' split the group.
        Me.rdoCommonLogAppend.Checked = True
        Me.rdoCommonLogAppend.Location = New System.Drawing.Point(10, 204)
        Me.rdoCommonLogAppend.Name = "rdoCommonLogAppend"
        Me.rdoCommonLogAppend.Size = New System.Drawing.Size(105, 24)
        Me.rdoCommonLogAppend.TabIndex = 10
        ' With TabStop on the checked button, Tab reaches the group, and the arrow keys then move
        ' between the two choices.
        Me.rdoCommonLogAppend.TabStop = True
        Me.rdoCommonLogAppend.Text = "追加書き込み"
        Me.rdoCommonLogAppend.UseVisualStyleBackColor = True
        '
        'rdoCommonLogCyclic
        '
        Me.rdoCommonLogCyclic.AutoSize = True
        ' The cyclic button is shown above the append button (y 168 against 204) and has the lower
        ' TabIndex, 9 against 10, so the Tab order follows the order on screen.
        Me.rdoCommonLogCyclic.Location = New System.Drawing.Point(10, 168)
        Me.rdoCommonLogCyclic.Name = "rdoCommonLogCyclic"
        Me.rdoCommonLogCyclic.Size = New System.Drawing.Size(157, 24)
        Me.rdoCommonLogCyclic.TabIndex = 9
        Me.rdoCommonLogCyclic.Text = "サイクリック書き込み"
        Me.rdoCommonLogCyclic.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        ' Its 35 px height is 20 px of text plus 10 px and 5 px of padding. Being added to the
        ' page last, it takes the top of the stack.
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label13.Location = New System.Drawing.Point(0, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Label13.Size = New System.Drawing.Size(146, 35)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "実行ログファイル名"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label31)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(717, 30)
        Me.Panel1.TabIndex = 1
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Gray
        Me.Label31.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label31.Location = New System.Drawing.Point(0, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label31.Size = New System.Drawing.Size(717, 18)
        Me.Label31.TabIndex = 12
        Me.Label31.Text = "共通設定"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelCommonReplaceYen
        '
        Me.PanelCommonReplaceYen.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCommonReplaceYen.Controls.Add(Me.chkCommonReplaceYen)
        Me.PanelCommonReplaceYen.Location = New System.Drawing.Point(0, 234)
        Me.PanelCommonReplaceYen.Name = "PanelCommonReplaceYen"
        Me.PanelCommonReplaceYen.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.PanelCommonReplaceYen.Size = New System.Drawing.Size(709, 90)
        Me.PanelCommonReplaceYen.TabIndex = 0
        '
        'chkCommonReplaceYen
        '
        Me.chkCommonReplaceYen.BackColor = System.Drawing.Color.Transparent
        Me.chkCommonReplaceYen.Location = New System.Drawing.Point(4, 3)
        Me.chkCommonReplaceYen.Name = "chkCommonReplaceYen"
        Me.chkCommonReplaceYen.Size = New System.Drawing.Size(451, 86)
        Me.chkCommonReplaceYen.TabIndex = 6
        Me.chkCommonReplaceYen.Text = "保存時に設定内のすべての入力テキストに含まれる円記号(U+00A5)をフォルダパスに使用する円記号(U+005C)に置換しない。(有効にすると意図しない動作が発生する恐れがあります。マニュアルをよくお読みください。)"
        Me.chkCommonReplaceYen.UseVisualStyleBackColor = False
        '
        'LabeTemporaryFolder
        '
        Me.LabeTemporaryFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabeTemporaryFolder.Location = New System.Drawing.Point(0, 200)
        Me.LabeTemporaryFolder.Name = "LabeTemporaryFolder"
        Me.LabeTemporaryFolder.Padding = New System.Windows.Forms.Padding(0, 10, 10, 5)
        Me.LabeTemporaryFolder.Size = New System.Drawing.Size(146, 35)
        Me.LabeTemporaryFolder.TabIndex = 7
        Me.LabeTemporaryFolder.Text = "一時フォルダー名"
        '
        'PanelTemporaryFolder
        '
        Me.PanelTemporaryFolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTemporaryFolder.Controls.Add(Me.txtCommonTemporaryFolder)
        Me.PanelTemporaryFolder.Controls.Add(Me.PanelReferTemporaryFolder)
        Me.PanelTemporaryFolder.Location = New System.Drawing.Point(0, 234)
        Me.PanelTemporaryFolder.Name = "PanelTemporaryFolder"
        Me.PanelTemporaryFolder.Padding = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.PanelTemporaryFolder.Size = New System.Drawing.Size(709, 27)
        Me.PanelTemporaryFolder.TabIndex = 0
        '
        'txtCommonTemporaryFolder
        '
        Me.txtCommonTemporaryFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommonTemporaryFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCommonTemporaryFolder.Location = New System.Drawing.Point(10, 0)
        Me.txtCommonTemporaryFolder.Name = "txtCommonTemporaryFolder"
        Me.txtCommonTemporaryFolder.Size = New System.Drawing.Size(628, 27)
        Me.txtCommonTemporaryFolder.TabIndex = 8
        '
        'PanelReferTemporaryFolder
        '
        Me.PanelReferTemporaryFolder.Controls.Add(Me.btnCommonReferTemporaryFolder)
        ' Docked Right at 71 px with 10 px padding on each side, this panel gives the browse
        ' button the same 51 px width as the two log-file browse buttons.
        Me.PanelReferTemporaryFolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelReferTemporaryFolder.Location = New System.Drawing.Point(638, 0)
        Me.PanelReferTemporaryFolder.Name = "PanelReferTemporaryFolder"
        Me.PanelReferTemporaryFolder.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.PanelReferTemporaryFolder.Size = New System.Drawing.Size(71, 27)
        Me.PanelReferTemporaryFolder.TabIndex = 0
        '
        'btnCommonReferTemporaryFolder
        '
        Me.btnCommonReferTemporaryFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommonReferTemporaryFolder.Location = New System.Drawing.Point(10, 0)
        Me.btnCommonReferTemporaryFolder.Name = "btnCommonReferTemporaryFolder"
        Me.btnCommonReferTemporaryFolder.Size = New System.Drawing.Size(51, 27)
        Me.btnCommonReferTemporaryFolder.TabIndex = 9
        Me.btnCommonReferTemporaryFolder.Text = "参照"
        Me.btnCommonReferTemporaryFolder.UseVisualStyleBackColor = True
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelHome)
        ' ResumeLayout(False) turns layout back on without running it at once. The PerformLayout
        ' calls that follow lay out the containers whose children are AutoSize.
        Me.PanelHome.ResumeLayout(False)
        Me.tabCommon.ResumeLayout(False)
        Me.tabCommonMain.ResumeLayout(False)
        Me.Panel45.ResumeLayout(False)
        ' The three check boxes in Panel45 are AutoSize, so this pass measures them and restacks
        ' the docked rows beneath them.
        Me.Panel45.PerformLayout()
        Me.Panel154.ResumeLayout(False)
        Me.Panel154.PerformLayout()
        Me.tabGlobalData.ResumeLayout(False)
        Me.splGlobalData.Panel1.ResumeLayout(False)
        Me.splGlobalData.Panel2.ResumeLayout(False)
        Me.splGlobalData.Panel2.PerformLayout()
        ' EndInit checks SplitterDistance against the minimum sizes and the 278 px height. It must
        ' run before splGlobalData.ResumeLayout so the panels are sized with the final distance.
        CType(Me.splGlobalData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splGlobalData.ResumeLayout(False)
        Me.Panel89.ResumeLayout(False)
        Me.Panel89.PerformLayout()
        Me.Panel87.ResumeLayout(False)
        Me.Panel87.PerformLayout()
        Me.Panel88.ResumeLayout(False)
        Me.Panel88.PerformLayout()
        Me.Panel111.ResumeLayout(False)
        Me.Panel111.PerformLayout()
        Me.Panel92.ResumeLayout(False)
        ' The Top-docked labels on this page are AutoSize, and their heights (35 px and 29 px)
        ' decide where the file-name rows fall. This pass applies those heights.
        Me.tabCommonLog.ResumeLayout(False)
        Me.tabCommonLog.PerformLayout()
        Me.HomePanel2.ResumeLayout(False)
        Me.HomePanel2.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        ' The form's own layout, suspended at the start, resumes last without an immediate pass.
        ' The new page is laid out on the form's next layout pass, such as when the form is shown
        ' or resized.
        Me.ResumeLayout(False)

    End Sub

End Class
