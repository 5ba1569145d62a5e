Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConfig))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelBase = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelToolFolder = New System.Windows.Forms.Panel()
        Me.ToolFolderLabel1 = New System.Windows.Forms.Label()
        Me.PanelToolReplace = New System.Windows.Forms.Panel()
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
        Me.ToolReplacePanel9 = New System.Windows.Forms.Panel()
        Me.txtToolReplaceTargetItemName = New System.Windows.Forms.TextBox()
        Me.ToolReplaceLabel4 = New System.Windows.Forms.Label()
        Me.ToolReplaceLabel1 = New System.Windows.Forms.Label()
        Me.PanelToolReplaceList = New System.Windows.Forms.Panel()
        Me.ToolReplaceListPanel3 = New System.Windows.Forms.Panel()
        Me.ToolReplaceListLabel3 = New System.Windows.Forms.Label()
        Me.ToolReplaceListPanel2 = New System.Windows.Forms.Panel()
        Me.ToolReplaceListLabel2 = New System.Windows.Forms.Label()
        Me.ToolReplaceListPanel1 = New System.Windows.Forms.Panel()
        Me.btnToolReplaceListAddReplace = New System.Windows.Forms.Button()
        Me.ToolReplaceListLabel1 = New System.Windows.Forms.Label()
        Me.PanelToolHome = New System.Windows.Forms.Panel()
        Me.ToolsHomePanel2 = New System.Windows.Forms.Panel()
        Me.ToolsHomeLabel2 = New System.Windows.Forms.Label()
        Me.ToolsHomeLabel1 = New System.Windows.Forms.Label()
        Me.PanelHome = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.txtEndMacro = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.txtStartMacro = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.chkDoNotOutputEventLog = New System.Windows.Forms.CheckBox()
        Me.chkCommonCopyAllUser = New System.Windows.Forms.CheckBox()
        Me.chkCommonStopAfterProcessing = New System.Windows.Forms.CheckBox()
        Me.chkCommonMinimized = New System.Windows.Forms.CheckBox()
        Me.chkCommonTimerStart = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelSchedule = New System.Windows.Forms.Panel()
        Me.tabSchedule = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkWriteLogNoFile = New System.Windows.Forms.CheckBox()
        Me.PanelIfCondition = New System.Windows.Forms.Panel()
        Me.txtExecCondition = New System.Windows.Forms.TextBox()
        Me.IfLabel03 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.cmbTargetProc = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PanelInterval = New System.Windows.Forms.Panel()
        Me.btnOutDel = New System.Windows.Forms.Button()
        Me.lstOutInterval = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnOutAdd = New System.Windows.Forms.Button()
        Me.txtOutEndTime = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOutStartTime = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtIntervalSecond = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIntervalMinute = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtIntervalHour = New System.Windows.Forms.TextBox()
        Me.PanelTime = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnTimeDel = New System.Windows.Forms.Button()
        Me.lstTime = New System.Windows.Forms.ListBox()
        Me.btnTimeAdd = New System.Windows.Forms.Button()
        Me.txtTime = New System.Windows.Forms.TextBox()
        Me.rdoScheduleTime = New System.Windows.Forms.RadioButton()
        Me.rdoScheduleInterval = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.splitWathcFolder = New System.Windows.Forms.SplitContainer()
        Me.livWatchFolder = New System.Windows.Forms.ListView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnWatchFolderDown = New System.Windows.Forms.Button()
        Me.btnWatchFolderUp = New System.Windows.Forms.Button()
        Me.btnWatchFolderDel = New System.Windows.Forms.Button()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.btnWatchFolderAdd = New System.Windows.Forms.Button()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.PanelFolderRegexp = New System.Windows.Forms.Panel()
        Me.txtWatchFolderRegexp = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.chkWatchUnderFolder = New System.Windows.Forms.CheckBox()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.txtWatchFolderSearchFile = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.txtWatchFolder = New System.Windows.Forms.TextBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.btnWatchFolderRef = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.PanelSizeCheck = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtSizeCheckTime = New System.Windows.Forms.TextBox()
        Me.chkSizeCheck = New System.Windows.Forms.CheckBox()
        Me.PanelOpenCheck = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtOpenCheckTime = New System.Windows.Forms.TextBox()
        Me.chkOpenCheck = New System.Windows.Forms.CheckBox()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.PanelMaximumNumberOfFile = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtMaximumNumberOfFile = New System.Windows.Forms.TextBox()
        Me.chkMaximumNumberOfFile = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.PanelScheduleLogSetting = New System.Windows.Forms.Panel()
        Me.HomePanel2 = New System.Windows.Forms.Panel()
        Me.HomeLabel1 = New System.Windows.Forms.Label()
        Me.cboScheduleLogCharSet = New System.Windows.Forms.ComboBox()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.txtScheduleErrLogFile = New System.Windows.Forms.TextBox()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.btnScheduleRefErrLogFile = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.txtScheduleLogFile = New System.Windows.Forms.TextBox()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.btnScheduleRefLogFile = New System.Windows.Forms.Button()
        Me.cboScheduleLogAppendType = New System.Windows.Forms.ComboBox()
        Me.lblScheduleLogAppendType = New System.Windows.Forms.Label()
        Me.txtScheduleLogCyclicMax = New System.Windows.Forms.TextBox()
        Me.lblScheduleLogCyclicMax = New System.Windows.Forms.Label()
        Me.rdoScheduleLogAppend = New System.Windows.Forms.RadioButton()
        Me.rdoScheduleLogCyclic = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.lblTargetProc = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.chkWriteLog = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.txtFileSearchErrorMacro = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkRunIfFileExists = New System.Windows.Forms.CheckBox()
        Me.PanelBottom.SuspendLayout()
        Me.PanelBase.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelToolFolder.SuspendLayout()
        Me.PanelToolReplace.SuspendLayout()
        Me.ToolReplacePanel1.SuspendLayout()
        Me.tabToolReplace.SuspendLayout()
        Me.tabToolReplaceMain.SuspendLayout()
        Me.ToolReplacePanel4.SuspendLayout()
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
        Me.PanelToolReplaceList.SuspendLayout()
        Me.ToolReplaceListPanel3.SuspendLayout()
        Me.ToolReplaceListPanel2.SuspendLayout()
        Me.ToolReplaceListPanel1.SuspendLayout()
        Me.PanelToolHome.SuspendLayout()
        Me.ToolsHomePanel2.SuspendLayout()
        Me.PanelHome.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelSchedule.SuspendLayout()
        Me.tabSchedule.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PanelIfCondition.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PanelInterval.SuspendLayout()
        Me.PanelTime.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.splitWathcFolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitWathcFolder.Panel1.SuspendLayout()
        Me.splitWathcFolder.Panel2.SuspendLayout()
        Me.splitWathcFolder.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.PanelFolderRegexp.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.PanelSizeCheck.SuspendLayout()
        Me.PanelOpenCheck.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.PanelMaximumNumberOfFile.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.PanelScheduleLogSetting.SuspendLayout()
        Me.HomePanel2.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.ButtonCancel)
        Me.PanelBottom.Controls.Add(Me.ButtonOK)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 972)
        Me.PanelBottom.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Padding = New System.Windows.Forms.Padding(13, 8, 13, 8)
        Me.PanelBottom.Size = New System.Drawing.Size(1357, 46)
        Me.PanelBottom.TabIndex = 2
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(1251, 7)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(96, 30)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(1149, 7)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(94, 30)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'PanelBase
        '
        Me.PanelBase.Controls.Add(Me.SplitContainer1)
        Me.PanelBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBase.Location = New System.Drawing.Point(0, 0)
        Me.PanelBase.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelBase.Name = "PanelBase"
        Me.PanelBase.Size = New System.Drawing.Size(1357, 972)
        Me.PanelBase.TabIndex = 3
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolFolder)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolReplace)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolReplaceList)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolHome)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelHome)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSchedule)
        Me.SplitContainer1.Size = New System.Drawing.Size(1357, 972)
        Me.SplitContainer1.SplitterDistance = 323
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TreeView1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(7, 8, 7, 8)
        Me.Panel3.Size = New System.Drawing.Size(323, 972)
        Me.Panel3.TabIndex = 1
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.ItemHeight = 18
        Me.TreeView1.Location = New System.Drawing.Point(7, 8)
        Me.TreeView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(309, 956)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelToolFolder
        '
        Me.PanelToolFolder.Controls.Add(Me.ToolFolderLabel1)
        Me.PanelToolFolder.Location = New System.Drawing.Point(695, 445)
        Me.PanelToolFolder.Name = "PanelToolFolder"
        Me.PanelToolFolder.Size = New System.Drawing.Size(460, 116)
        Me.PanelToolFolder.TabIndex = 33
        '
        'ToolFolderLabel1
        '
        Me.ToolFolderLabel1.BackColor = System.Drawing.Color.Gray
        Me.ToolFolderLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolFolderLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolFolderLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ToolFolderLabel1.Name = "ToolFolderLabel1"
        Me.ToolFolderLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolFolderLabel1.Size = New System.Drawing.Size(460, 18)
        Me.ToolFolderLabel1.TabIndex = 11
        Me.ToolFolderLabel1.Text = "設定フォルダ"
        Me.ToolFolderLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelToolReplace
        '
        Me.PanelToolReplace.Controls.Add(Me.ToolReplacePanel1)
        Me.PanelToolReplace.Controls.Add(Me.ToolReplaceLabel1)
        Me.PanelToolReplace.Location = New System.Drawing.Point(679, 678)
        Me.PanelToolReplace.Name = "PanelToolReplace"
        Me.PanelToolReplace.Size = New System.Drawing.Size(758, 413)
        Me.PanelToolReplace.TabIndex = 19
        '
        'ToolReplacePanel1
        '
        Me.ToolReplacePanel1.Controls.Add(Me.tabToolReplace)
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
        Me.tabToolReplace.Controls.Add(Me.tabToolReplaceTargetType)
        Me.tabToolReplace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabToolReplace.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabToolReplace.Location = New System.Drawing.Point(0, 10)
        Me.tabToolReplace.Name = "tabToolReplace"
        Me.tabToolReplace.SelectedIndex = 0
        Me.tabToolReplace.Size = New System.Drawing.Size(758, 385)
        Me.tabToolReplace.TabIndex = 1
        '
        'tabToolReplaceMain
        '
        Me.tabToolReplaceMain.Controls.Add(Me.ToolReplacePanel4)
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
        Me.gridToolReplaceSearchResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ToolReplaceSearchResultCheckBox, Me.ToolReplaceSearchResultTargetItemName, Me.ToolReplaceSearchResultTargetPanel, Me.ToolReplaceSearchResultTargetItemValue, Me.ToolReplaceSearchResultReplaceValue, Me.ToolReplaceSearchResultReplaceResult, Me.ToolReplaceSearchResultPath})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridToolReplaceSearchResult.DefaultCellStyle = DataGridViewCellStyle1
        Me.gridToolReplaceSearchResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridToolReplaceSearchResult.Location = New System.Drawing.Point(0, 0)
        Me.gridToolReplaceSearchResult.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gridToolReplaceSearchResult.MultiSelect = False
        Me.gridToolReplaceSearchResult.Name = "gridToolReplaceSearchResult"
        Me.gridToolReplaceSearchResult.RowHeadersVisible = False
        Me.gridToolReplaceSearchResult.RowTemplate.Height = 21
        Me.gridToolReplaceSearchResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridToolReplaceSearchResult.Size = New System.Drawing.Size(740, 262)
        Me.gridToolReplaceSearchResult.TabIndex = 5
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
        Me.ToolReplaceSearchResultTargetItemValue.MaxInputLength = 16777216
        Me.ToolReplaceSearchResultTargetItemValue.Name = "ToolReplaceSearchResultTargetItemValue"
        Me.ToolReplaceSearchResultTargetItemValue.ReadOnly = True
        '
        'ToolReplaceSearchResultReplaceValue
        '
        Me.ToolReplaceSearchResultReplaceValue.HeaderText = "置換後の値"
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
        Me.ToolReplaceSearchResultPath.Visible = False
        '
        'ToolReplacePanel3
        '
        Me.ToolReplacePanel3.Controls.Add(Me.txtToolReplaceReplaceString)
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
        Me.gridToolReplaceTargetPanel.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PanelListCheck, Me.PanelListTargetPanel, Me.PanelListPanelType})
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
        Me.PanelListCheck.Width = 50
        '
        'PanelListTargetPanel
        '
        Me.PanelListTargetPanel.HeaderText = "対象パネル"
        Me.PanelListTargetPanel.Name = "PanelListTargetPanel"
        Me.PanelListTargetPanel.ReadOnly = True
        Me.PanelListTargetPanel.Width = 300
        '
        'PanelListPanelType
        '
        Me.PanelListPanelType.HeaderText = "パネルタイプ"
        Me.PanelListPanelType.Name = "PanelListPanelType"
        Me.PanelListPanelType.Visible = False
        Me.PanelListPanelType.Width = 200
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
        'PanelToolReplaceList
        '
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListPanel3)
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListPanel2)
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListPanel1)
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListLabel1)
        Me.PanelToolReplaceList.Location = New System.Drawing.Point(638, 175)
        Me.PanelToolReplaceList.Name = "PanelToolReplaceList"
        Me.PanelToolReplaceList.Size = New System.Drawing.Size(458, 202)
        Me.PanelToolReplaceList.TabIndex = 18
        '
        'ToolReplaceListPanel3
        '
        Me.ToolReplaceListPanel3.Controls.Add(Me.ToolReplaceListLabel3)
        Me.ToolReplaceListPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplaceListPanel3.Location = New System.Drawing.Point(0, 142)
        Me.ToolReplaceListPanel3.Name = "ToolReplaceListPanel3"
        Me.ToolReplaceListPanel3.Padding = New System.Windows.Forms.Padding(10)
        Me.ToolReplaceListPanel3.Size = New System.Drawing.Size(458, 69)
        Me.ToolReplaceListPanel3.TabIndex = 26
        '
        'ToolReplaceListLabel3
        '
        Me.ToolReplaceListLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolReplaceListLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolReplaceListLabel3.Location = New System.Drawing.Point(10, 10)
        Me.ToolReplaceListLabel3.Name = "ToolReplaceListLabel3"
        Me.ToolReplaceListLabel3.Size = New System.Drawing.Size(438, 49)
        Me.ToolReplaceListLabel3.TabIndex = 13
        Me.ToolReplaceListLabel3.Text = "置換を実行した結果は、設定画面のOKボタンを押した時に保存されます。"
        '
        'ToolReplaceListPanel2
        '
        Me.ToolReplaceListPanel2.Controls.Add(Me.ToolReplaceListLabel2)
        Me.ToolReplaceListPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplaceListPanel2.Location = New System.Drawing.Point(0, 73)
        Me.ToolReplaceListPanel2.Name = "ToolReplaceListPanel2"
        Me.ToolReplaceListPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.ToolReplaceListPanel2.Size = New System.Drawing.Size(458, 69)
        Me.ToolReplaceListPanel2.TabIndex = 24
        '
        'ToolReplaceListLabel2
        '
        Me.ToolReplaceListLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolReplaceListLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolReplaceListLabel2.Location = New System.Drawing.Point(10, 10)
        Me.ToolReplaceListLabel2.Name = "ToolReplaceListLabel2"
        Me.ToolReplaceListLabel2.Size = New System.Drawing.Size(438, 49)
        Me.ToolReplaceListLabel2.TabIndex = 13
        Me.ToolReplaceListLabel2.Text = "ツリーのノードの右クリックメニューからも追加できます。"
        '
        'ToolReplaceListPanel1
        '
        Me.ToolReplaceListPanel1.Controls.Add(Me.btnToolReplaceListAddReplace)
        Me.ToolReplaceListPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplaceListPanel1.Location = New System.Drawing.Point(0, 18)
        Me.ToolReplaceListPanel1.Name = "ToolReplaceListPanel1"
        Me.ToolReplaceListPanel1.Size = New System.Drawing.Size(458, 55)
        Me.ToolReplaceListPanel1.TabIndex = 23
        '
        'btnToolReplaceListAddReplace
        '
        Me.btnToolReplaceListAddReplace.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnToolReplaceListAddReplace.Location = New System.Drawing.Point(14, 15)
        Me.btnToolReplaceListAddReplace.Name = "btnToolReplaceListAddReplace"
        Me.btnToolReplaceListAddReplace.Size = New System.Drawing.Size(168, 28)
        Me.btnToolReplaceListAddReplace.TabIndex = 12
        Me.btnToolReplaceListAddReplace.Text = "文字列検索・置換の追加"
        Me.btnToolReplaceListAddReplace.UseVisualStyleBackColor = True
        '
        'ToolReplaceListLabel1
        '
        Me.ToolReplaceListLabel1.BackColor = System.Drawing.Color.Gray
        Me.ToolReplaceListLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplaceListLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolReplaceListLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ToolReplaceListLabel1.Name = "ToolReplaceListLabel1"
        Me.ToolReplaceListLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolReplaceListLabel1.Size = New System.Drawing.Size(458, 18)
        Me.ToolReplaceListLabel1.TabIndex = 11
        Me.ToolReplaceListLabel1.Text = "文字列検索・置換リスト"
        Me.ToolReplaceListLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelToolHome
        '
        Me.PanelToolHome.Controls.Add(Me.ToolsHomePanel2)
        Me.PanelToolHome.Controls.Add(Me.ToolsHomeLabel1)
        Me.PanelToolHome.Location = New System.Drawing.Point(638, 25)
        Me.PanelToolHome.Name = "PanelToolHome"
        Me.PanelToolHome.Size = New System.Drawing.Size(458, 122)
        Me.PanelToolHome.TabIndex = 17
        '
        'ToolsHomePanel2
        '
        Me.ToolsHomePanel2.Controls.Add(Me.ToolsHomeLabel2)
        Me.ToolsHomePanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolsHomePanel2.Location = New System.Drawing.Point(0, 18)
        Me.ToolsHomePanel2.Name = "ToolsHomePanel2"
        Me.ToolsHomePanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.ToolsHomePanel2.Size = New System.Drawing.Size(458, 69)
        Me.ToolsHomePanel2.TabIndex = 24
        '
        'ToolsHomeLabel2
        '
        Me.ToolsHomeLabel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolsHomeLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolsHomeLabel2.Location = New System.Drawing.Point(10, 10)
        Me.ToolsHomeLabel2.Name = "ToolsHomeLabel2"
        Me.ToolsHomeLabel2.Size = New System.Drawing.Size(438, 49)
        Me.ToolsHomeLabel2.TabIndex = 13
        Me.ToolsHomeLabel2.Text = "ツールの内容はeDocArrangement2ScheduleTool.dbに保存されます。"
        '
        'ToolsHomeLabel1
        '
        Me.ToolsHomeLabel1.BackColor = System.Drawing.Color.Gray
        Me.ToolsHomeLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolsHomeLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolsHomeLabel1.Location = New System.Drawing.Point(0, 0)
        Me.ToolsHomeLabel1.Name = "ToolsHomeLabel1"
        Me.ToolsHomeLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolsHomeLabel1.Size = New System.Drawing.Size(458, 18)
        Me.ToolsHomeLabel1.TabIndex = 11
        Me.ToolsHomeLabel1.Text = "開発者ツール"
        Me.ToolsHomeLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelHome
        '
        Me.PanelHome.Controls.Add(Me.Panel14)
        Me.PanelHome.Controls.Add(Me.Panel5)
        Me.PanelHome.Controls.Add(Me.Panel13)
        Me.PanelHome.Controls.Add(Me.Panel2)
        Me.PanelHome.Location = New System.Drawing.Point(11, 20)
        Me.PanelHome.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelHome.Name = "PanelHome"
        Me.PanelHome.Size = New System.Drawing.Size(581, 370)
        Me.PanelHome.TabIndex = 2
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.txtEndMacro)
        Me.Panel14.Controls.Add(Me.Label14)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 295)
        Me.Panel14.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Padding = New System.Windows.Forms.Padding(6, 8, 10, 0)
        Me.Panel14.Size = New System.Drawing.Size(581, 89)
        Me.Panel14.TabIndex = 4
        '
        'txtEndMacro
        '
        Me.txtEndMacro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtEndMacro.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEndMacro.Location = New System.Drawing.Point(117, 8)
        Me.txtEndMacro.Multiline = True
        Me.txtEndMacro.Name = "txtEndMacro"
        Me.txtEndMacro.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtEndMacro.Size = New System.Drawing.Size(454, 81)
        Me.txtEndMacro.TabIndex = 7
        Me.txtEndMacro.WordWrap = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label14.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(6, 8)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Padding = New System.Windows.Forms.Padding(0, 5, 7, 0)
        Me.Label14.Size = New System.Drawing.Size(111, 23)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "監視終了時マクロ"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.txtStartMacro)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 206)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(6, 8, 10, 0)
        Me.Panel5.Size = New System.Drawing.Size(581, 89)
        Me.Panel5.TabIndex = 3
        '
        'txtStartMacro
        '
        Me.txtStartMacro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStartMacro.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtStartMacro.Location = New System.Drawing.Point(117, 8)
        Me.txtStartMacro.Multiline = True
        Me.txtStartMacro.Name = "txtStartMacro"
        Me.txtStartMacro.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtStartMacro.Size = New System.Drawing.Size(454, 81)
        Me.txtStartMacro.TabIndex = 7
        Me.txtStartMacro.WordWrap = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label8.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 8)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Padding = New System.Windows.Forms.Padding(0, 5, 7, 0)
        Me.Label8.Size = New System.Drawing.Size(111, 23)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "監視開始時マクロ"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.chkDoNotOutputEventLog)
        Me.Panel13.Controls.Add(Me.chkCommonCopyAllUser)
        Me.Panel13.Controls.Add(Me.chkCommonStopAfterProcessing)
        Me.Panel13.Controls.Add(Me.chkCommonMinimized)
        Me.Panel13.Controls.Add(Me.chkCommonTimerStart)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 32)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(581, 174)
        Me.Panel13.TabIndex = 1
        '
        'chkDoNotOutputEventLog
        '
        Me.chkDoNotOutputEventLog.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDoNotOutputEventLog.Location = New System.Drawing.Point(13, 136)
        Me.chkDoNotOutputEventLog.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkDoNotOutputEventLog.Name = "chkDoNotOutputEventLog"
        Me.chkDoNotOutputEventLog.Size = New System.Drawing.Size(312, 33)
        Me.chkDoNotOutputEventLog.TabIndex = 6
        Me.chkDoNotOutputEventLog.Text = "設定実行時のエラーをイベントログに出力しない"
        Me.chkDoNotOutputEventLog.UseVisualStyleBackColor = True
        '
        'chkCommonCopyAllUser
        '
        Me.chkCommonCopyAllUser.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommonCopyAllUser.Location = New System.Drawing.Point(13, 5)
        Me.chkCommonCopyAllUser.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkCommonCopyAllUser.Name = "chkCommonCopyAllUser"
        Me.chkCommonCopyAllUser.Size = New System.Drawing.Size(421, 42)
        Me.chkCommonCopyAllUser.TabIndex = 2
        Me.chkCommonCopyAllUser.Text = "設定ファイルをAllUsersフォルダにコピーする(サービスで実行する場合にチェックしてください。)"
        Me.chkCommonCopyAllUser.UseVisualStyleBackColor = True
        '
        'chkCommonStopAfterProcessing
        '
        Me.chkCommonStopAfterProcessing.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommonStopAfterProcessing.Location = New System.Drawing.Point(13, 47)
        Me.chkCommonStopAfterProcessing.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkCommonStopAfterProcessing.Name = "chkCommonStopAfterProcessing"
        Me.chkCommonStopAfterProcessing.Size = New System.Drawing.Size(421, 33)
        Me.chkCommonStopAfterProcessing.TabIndex = 3
        Me.chkCommonStopAfterProcessing.Text = "停止時に待ち状態のタスクを処理してから停止する"
        Me.chkCommonStopAfterProcessing.UseVisualStyleBackColor = True
        '
        'chkCommonMinimized
        '
        Me.chkCommonMinimized.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommonMinimized.Location = New System.Drawing.Point(13, 105)
        Me.chkCommonMinimized.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkCommonMinimized.Name = "chkCommonMinimized"
        Me.chkCommonMinimized.Size = New System.Drawing.Size(189, 33)
        Me.chkCommonMinimized.TabIndex = 5
        Me.chkCommonMinimized.Text = "起動時に最小化する"
        Me.chkCommonMinimized.UseVisualStyleBackColor = True
        '
        'chkCommonTimerStart
        '
        Me.chkCommonTimerStart.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommonTimerStart.Location = New System.Drawing.Point(13, 75)
        Me.chkCommonTimerStart.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkCommonTimerStart.Name = "chkCommonTimerStart"
        Me.chkCommonTimerStart.Size = New System.Drawing.Size(252, 33)
        Me.chkCommonTimerStart.TabIndex = 4
        Me.chkCommonTimerStart.Text = "起動時にタイマーを開始する"
        Me.chkCommonTimerStart.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(581, 32)
        Me.Panel2.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Gray
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.Label1.Size = New System.Drawing.Size(581, 22)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "共通設定"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelSchedule
        '
        Me.PanelSchedule.Controls.Add(Me.tabSchedule)
        Me.PanelSchedule.Controls.Add(Me.Panel1)
        Me.PanelSchedule.Location = New System.Drawing.Point(20, 414)
        Me.PanelSchedule.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelSchedule.Name = "PanelSchedule"
        Me.PanelSchedule.Size = New System.Drawing.Size(631, 518)
        Me.PanelSchedule.TabIndex = 1
        '
        'tabSchedule
        '
        Me.tabSchedule.Controls.Add(Me.TabPage1)
        Me.tabSchedule.Controls.Add(Me.TabPage2)
        Me.tabSchedule.Controls.Add(Me.TabPage4)
        Me.tabSchedule.Controls.Add(Me.TabPage3)
        Me.tabSchedule.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSchedule.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tabSchedule.Location = New System.Drawing.Point(0, 30)
        Me.tabSchedule.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tabSchedule.Name = "tabSchedule"
        Me.tabSchedule.SelectedIndex = 0
        Me.tabSchedule.Size = New System.Drawing.Size(631, 488)
        Me.tabSchedule.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkRunIfFileExists)
        Me.TabPage1.Controls.Add(Me.chkWriteLogNoFile)
        Me.TabPage1.Controls.Add(Me.PanelIfCondition)
        Me.TabPage1.Controls.Add(Me.Panel10)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 27)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Size = New System.Drawing.Size(623, 457)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "スケジュール"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkWriteLogNoFile
        '
        Me.chkWriteLogNoFile.AutoSize = True
        Me.chkWriteLogNoFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkWriteLogNoFile.Location = New System.Drawing.Point(4, 300)
        Me.chkWriteLogNoFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkWriteLogNoFile.Name = "chkWriteLogNoFile"
        Me.chkWriteLogNoFile.Padding = New System.Windows.Forms.Padding(11, 8, 0, 0)
        Me.chkWriteLogNoFile.Size = New System.Drawing.Size(615, 30)
        Me.chkWriteLogNoFile.TabIndex = 12
        Me.chkWriteLogNoFile.Text = "ファイルが存在しない場合でも監視実行のログを出力する"
        Me.chkWriteLogNoFile.UseVisualStyleBackColor = True
        '
        'PanelIfCondition
        '
        Me.PanelIfCondition.AutoSize = True
        Me.PanelIfCondition.Controls.Add(Me.txtExecCondition)
        Me.PanelIfCondition.Controls.Add(Me.IfLabel03)
        Me.PanelIfCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelIfCondition.Location = New System.Drawing.Point(4, 258)
        Me.PanelIfCondition.Name = "PanelIfCondition"
        Me.PanelIfCondition.Padding = New System.Windows.Forms.Padding(6, 10, 10, 5)
        Me.PanelIfCondition.Size = New System.Drawing.Size(615, 42)
        Me.PanelIfCondition.TabIndex = 9
        '
        'txtExecCondition
        '
        Me.txtExecCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtExecCondition.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExecCondition.Location = New System.Drawing.Point(69, 10)
        Me.txtExecCondition.Name = "txtExecCondition"
        Me.txtExecCondition.Size = New System.Drawing.Size(536, 27)
        Me.txtExecCondition.TabIndex = 0
        '
        'IfLabel03
        '
        Me.IfLabel03.AutoSize = True
        Me.IfLabel03.Dock = System.Windows.Forms.DockStyle.Left
        Me.IfLabel03.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IfLabel03.Location = New System.Drawing.Point(6, 10)
        Me.IfLabel03.Name = "IfLabel03"
        Me.IfLabel03.Padding = New System.Windows.Forms.Padding(0, 4, 7, 0)
        Me.IfLabel03.Size = New System.Drawing.Size(63, 22)
        Me.IfLabel03.TabIndex = 4
        Me.IfLabel03.Text = "実行条件"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.cmbTargetProc)
        Me.Panel10.Controls.Add(Me.Label7)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(4, 219)
        Me.Panel10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Padding = New System.Windows.Forms.Padding(6, 8, 10, 0)
        Me.Panel10.Size = New System.Drawing.Size(615, 39)
        Me.Panel10.TabIndex = 8
        '
        'cmbTargetProc
        '
        Me.cmbTargetProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbTargetProc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTargetProc.FormattingEnabled = True
        Me.cmbTargetProc.Location = New System.Drawing.Point(69, 8)
        Me.cmbTargetProc.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbTargetProc.Name = "cmbTargetProc"
        Me.cmbTargetProc.Size = New System.Drawing.Size(536, 26)
        Me.cmbTargetProc.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 8)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(0, 5, 7, 0)
        Me.Label7.Size = New System.Drawing.Size(63, 23)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "実行対象"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PanelInterval)
        Me.GroupBox1.Controls.Add(Me.PanelTime)
        Me.GroupBox1.Controls.Add(Me.rdoScheduleTime)
        Me.GroupBox1.Controls.Add(Me.rdoScheduleInterval)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(4, 5)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(615, 214)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "スケジュール"
        '
        'PanelInterval
        '
        Me.PanelInterval.Controls.Add(Me.btnOutDel)
        Me.PanelInterval.Controls.Add(Me.lstOutInterval)
        Me.PanelInterval.Controls.Add(Me.Label6)
        Me.PanelInterval.Controls.Add(Me.btnOutAdd)
        Me.PanelInterval.Controls.Add(Me.txtOutEndTime)
        Me.PanelInterval.Controls.Add(Me.Label5)
        Me.PanelInterval.Controls.Add(Me.txtOutStartTime)
        Me.PanelInterval.Controls.Add(Me.Label4)
        Me.PanelInterval.Controls.Add(Me.txtIntervalSecond)
        Me.PanelInterval.Controls.Add(Me.Label3)
        Me.PanelInterval.Controls.Add(Me.txtIntervalMinute)
        Me.PanelInterval.Controls.Add(Me.Label2)
        Me.PanelInterval.Controls.Add(Me.txtIntervalHour)
        Me.PanelInterval.Location = New System.Drawing.Point(100, 19)
        Me.PanelInterval.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelInterval.Name = "PanelInterval"
        Me.PanelInterval.Size = New System.Drawing.Size(358, 185)
        Me.PanelInterval.TabIndex = 2
        '
        'btnOutDel
        '
        Me.btnOutDel.Location = New System.Drawing.Point(169, 100)
        Me.btnOutDel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOutDel.Name = "btnOutDel"
        Me.btnOutDel.Size = New System.Drawing.Size(57, 26)
        Me.btnOutDel.TabIndex = 7
        Me.btnOutDel.Text = "削除"
        Me.btnOutDel.UseVisualStyleBackColor = True
        '
        'lstOutInterval
        '
        Me.lstOutInterval.FormattingEnabled = True
        Me.lstOutInterval.ItemHeight = 18
        Me.lstOutInterval.Location = New System.Drawing.Point(7, 100)
        Me.lstOutInterval.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstOutInterval.Name = "lstOutInterval"
        Me.lstOutInterval.Size = New System.Drawing.Size(151, 76)
        Me.lstOutInterval.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(15, 41)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(320, 18)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "以下のリストに実行を行わない時間範囲を追加できます。"
        '
        'btnOutAdd
        '
        Me.btnOutAdd.Location = New System.Drawing.Point(168, 68)
        Me.btnOutAdd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnOutAdd.Name = "btnOutAdd"
        Me.btnOutAdd.Size = New System.Drawing.Size(58, 25)
        Me.btnOutAdd.TabIndex = 5
        Me.btnOutAdd.Text = "追加"
        Me.btnOutAdd.UseVisualStyleBackColor = True
        '
        'txtOutEndTime
        '
        Me.txtOutEndTime.Location = New System.Drawing.Point(105, 68)
        Me.txtOutEndTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOutEndTime.Name = "txtOutEndTime"
        Me.txtOutEndTime.Size = New System.Drawing.Size(53, 25)
        Me.txtOutEndTime.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(71, 73)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(20, 18)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "～"
        '
        'txtOutStartTime
        '
        Me.txtOutStartTime.Location = New System.Drawing.Point(8, 68)
        Me.txtOutStartTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOutStartTime.Name = "txtOutStartTime"
        Me.txtOutStartTime.Size = New System.Drawing.Size(53, 25)
        Me.txtOutStartTime.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(188, 10)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(20, 18)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "秒"
        '
        'txtIntervalSecond
        '
        Me.txtIntervalSecond.Location = New System.Drawing.Point(148, 5)
        Me.txtIntervalSecond.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtIntervalSecond.Name = "txtIntervalSecond"
        Me.txtIntervalSecond.Size = New System.Drawing.Size(31, 25)
        Me.txtIntervalSecond.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(119, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 18)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "分"
        '
        'txtIntervalMinute
        '
        Me.txtIntervalMinute.Location = New System.Drawing.Point(82, 5)
        Me.txtIntervalMinute.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtIntervalMinute.Name = "txtIntervalMinute"
        Me.txtIntervalMinute.Size = New System.Drawing.Size(31, 25)
        Me.txtIntervalMinute.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(45, 10)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "時間"
        '
        'txtIntervalHour
        '
        Me.txtIntervalHour.Location = New System.Drawing.Point(8, 5)
        Me.txtIntervalHour.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtIntervalHour.Name = "txtIntervalHour"
        Me.txtIntervalHour.Size = New System.Drawing.Size(31, 25)
        Me.txtIntervalHour.TabIndex = 0
        '
        'PanelTime
        '
        Me.PanelTime.Controls.Add(Me.Label11)
        Me.PanelTime.Controls.Add(Me.btnTimeDel)
        Me.PanelTime.Controls.Add(Me.lstTime)
        Me.PanelTime.Controls.Add(Me.btnTimeAdd)
        Me.PanelTime.Controls.Add(Me.txtTime)
        Me.PanelTime.Location = New System.Drawing.Point(100, 19)
        Me.PanelTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PanelTime.Name = "PanelTime"
        Me.PanelTime.Size = New System.Drawing.Size(444, 168)
        Me.PanelTime.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(9, 10)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(32, 18)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "時刻"
        '
        'btnTimeDel
        '
        Me.btnTimeDel.Location = New System.Drawing.Point(127, 42)
        Me.btnTimeDel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnTimeDel.Name = "btnTimeDel"
        Me.btnTimeDel.Size = New System.Drawing.Size(51, 24)
        Me.btnTimeDel.TabIndex = 7
        Me.btnTimeDel.Text = "削除"
        Me.btnTimeDel.UseVisualStyleBackColor = True
        '
        'lstTime
        '
        Me.lstTime.FormattingEnabled = True
        Me.lstTime.ItemHeight = 18
        Me.lstTime.Location = New System.Drawing.Point(12, 42)
        Me.lstTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstTime.Name = "lstTime"
        Me.lstTime.Size = New System.Drawing.Size(101, 112)
        Me.lstTime.TabIndex = 6
        '
        'btnTimeAdd
        '
        Me.btnTimeAdd.Location = New System.Drawing.Point(127, 5)
        Me.btnTimeAdd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnTimeAdd.Name = "btnTimeAdd"
        Me.btnTimeAdd.Size = New System.Drawing.Size(51, 25)
        Me.btnTimeAdd.TabIndex = 5
        Me.btnTimeAdd.Text = "追加"
        Me.btnTimeAdd.UseVisualStyleBackColor = True
        '
        'txtTime
        '
        Me.txtTime.Location = New System.Drawing.Point(60, 5)
        Me.txtTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(53, 25)
        Me.txtTime.TabIndex = 3
        Me.txtTime.Text = "00:00"
        '
        'rdoScheduleTime
        '
        Me.rdoScheduleTime.AutoSize = True
        Me.rdoScheduleTime.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoScheduleTime.Location = New System.Drawing.Point(18, 58)
        Me.rdoScheduleTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoScheduleTime.Name = "rdoScheduleTime"
        Me.rdoScheduleTime.Size = New System.Drawing.Size(74, 22)
        Me.rdoScheduleTime.TabIndex = 1
        Me.rdoScheduleTime.Text = "指定時刻"
        Me.rdoScheduleTime.UseVisualStyleBackColor = True
        '
        'rdoScheduleInterval
        '
        Me.rdoScheduleInterval.AutoSize = True
        Me.rdoScheduleInterval.Checked = True
        Me.rdoScheduleInterval.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoScheduleInterval.Location = New System.Drawing.Point(18, 26)
        Me.rdoScheduleInterval.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rdoScheduleInterval.Name = "rdoScheduleInterval"
        Me.rdoScheduleInterval.Size = New System.Drawing.Size(74, 22)
        Me.rdoScheduleInterval.TabIndex = 0
        Me.rdoScheduleInterval.TabStop = True
        Me.rdoScheduleInterval.Text = "一定間隔"
        Me.rdoScheduleInterval.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.Panel12)
        Me.TabPage2.Controls.Add(Me.Panel20)
        Me.TabPage2.Location = New System.Drawing.Point(4, 27)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage2.Size = New System.Drawing.Size(623, 457)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "監視フォルダ"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.splitWathcFolder)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(5, 10, 5, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(615, 377)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "監視フォルダ一覧"
        '
        'splitWathcFolder
        '
        Me.splitWathcFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitWathcFolder.Location = New System.Drawing.Point(5, 28)
        Me.splitWathcFolder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.splitWathcFolder.Name = "splitWathcFolder"
        Me.splitWathcFolder.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitWathcFolder.Panel1
        '
        Me.splitWathcFolder.Panel1.Controls.Add(Me.livWatchFolder)
        Me.splitWathcFolder.Panel1.Controls.Add(Me.Panel4)
        Me.splitWathcFolder.Panel1MinSize = 90
        '
        'splitWathcFolder.Panel2
        '
        Me.splitWathcFolder.Panel2.Controls.Add(Me.Panel16)
        Me.splitWathcFolder.Panel2.Controls.Add(Me.Panel11)
        Me.splitWathcFolder.Panel2.Controls.Add(Me.Panel9)
        Me.splitWathcFolder.Panel2.Controls.Add(Me.Panel7)
        Me.splitWathcFolder.Panel2.Controls.Add(Me.Panel6)
        Me.splitWathcFolder.Panel2MinSize = 180
        Me.splitWathcFolder.Size = New System.Drawing.Size(605, 344)
        Me.splitWathcFolder.SplitterDistance = 157
        Me.splitWathcFolder.SplitterWidth = 7
        Me.splitWathcFolder.TabIndex = 19
        '
        'livWatchFolder
        '
        Me.livWatchFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.livWatchFolder.FullRowSelect = True
        Me.livWatchFolder.HideSelection = False
        Me.livWatchFolder.Location = New System.Drawing.Point(0, 0)
        Me.livWatchFolder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.livWatchFolder.Name = "livWatchFolder"
        Me.livWatchFolder.Size = New System.Drawing.Size(542, 157)
        Me.livWatchFolder.TabIndex = 16
        Me.livWatchFolder.UseCompatibleStateImageBehavior = False
        Me.livWatchFolder.View = System.Windows.Forms.View.Details
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnWatchFolderDown)
        Me.Panel4.Controls.Add(Me.btnWatchFolderUp)
        Me.Panel4.Controls.Add(Me.btnWatchFolderDel)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(542, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(63, 157)
        Me.Panel4.TabIndex = 17
        '
        'btnWatchFolderDown
        '
        Me.btnWatchFolderDown.Location = New System.Drawing.Point(4, 58)
        Me.btnWatchFolderDown.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnWatchFolderDown.Name = "btnWatchFolderDown"
        Me.btnWatchFolderDown.Size = New System.Drawing.Size(56, 27)
        Me.btnWatchFolderDown.TabIndex = 11
        Me.btnWatchFolderDown.Text = "下へ"
        Me.btnWatchFolderDown.UseVisualStyleBackColor = True
        '
        'btnWatchFolderUp
        '
        Me.btnWatchFolderUp.Location = New System.Drawing.Point(4, 30)
        Me.btnWatchFolderUp.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnWatchFolderUp.Name = "btnWatchFolderUp"
        Me.btnWatchFolderUp.Size = New System.Drawing.Size(56, 27)
        Me.btnWatchFolderUp.TabIndex = 10
        Me.btnWatchFolderUp.Text = "上へ"
        Me.btnWatchFolderUp.UseVisualStyleBackColor = True
        '
        'btnWatchFolderDel
        '
        Me.btnWatchFolderDel.Location = New System.Drawing.Point(4, 2)
        Me.btnWatchFolderDel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnWatchFolderDel.Name = "btnWatchFolderDel"
        Me.btnWatchFolderDel.Size = New System.Drawing.Size(56, 27)
        Me.btnWatchFolderDel.TabIndex = 9
        Me.btnWatchFolderDel.Text = "削除"
        Me.btnWatchFolderDel.UseVisualStyleBackColor = True
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.Panel17)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel16.Location = New System.Drawing.Point(0, 150)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(605, 30)
        Me.Panel16.TabIndex = 18
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.btnWatchFolderAdd)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel17.Location = New System.Drawing.Point(539, 0)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(66, 30)
        Me.Panel17.TabIndex = 13
        '
        'btnWatchFolderAdd
        '
        Me.btnWatchFolderAdd.Location = New System.Drawing.Point(7, 0)
        Me.btnWatchFolderAdd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnWatchFolderAdd.Name = "btnWatchFolderAdd"
        Me.btnWatchFolderAdd.Size = New System.Drawing.Size(56, 25)
        Me.btnWatchFolderAdd.TabIndex = 12
        Me.btnWatchFolderAdd.Text = "追加"
        Me.btnWatchFolderAdd.UseVisualStyleBackColor = True
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.PanelFolderRegexp)
        Me.Panel11.Controls.Add(Me.chkWatchUnderFolder)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 110)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(605, 35)
        Me.Panel11.TabIndex = 17
        '
        'PanelFolderRegexp
        '
        Me.PanelFolderRegexp.Controls.Add(Me.txtWatchFolderRegexp)
        Me.PanelFolderRegexp.Controls.Add(Me.Label16)
        Me.PanelFolderRegexp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFolderRegexp.Location = New System.Drawing.Point(200, 0)
        Me.PanelFolderRegexp.Name = "PanelFolderRegexp"
        Me.PanelFolderRegexp.Padding = New System.Windows.Forms.Padding(0, 3, 7, 0)
        Me.PanelFolderRegexp.Size = New System.Drawing.Size(405, 35)
        Me.PanelFolderRegexp.TabIndex = 17
        '
        'txtWatchFolderRegexp
        '
        Me.txtWatchFolderRegexp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWatchFolderRegexp.Location = New System.Drawing.Point(145, 3)
        Me.txtWatchFolderRegexp.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtWatchFolderRegexp.Name = "txtWatchFolderRegexp"
        Me.txtWatchFolderRegexp.Size = New System.Drawing.Size(253, 25)
        Me.txtWatchFolderRegexp.TabIndex = 14
        '
        'Label16
        '
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label16.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(0, 3)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Padding = New System.Windows.Forms.Padding(0, 4, 7, 0)
        Me.Label16.Size = New System.Drawing.Size(145, 32)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "対象フォルダ(正規表現)"
        '
        'chkWatchUnderFolder
        '
        Me.chkWatchUnderFolder.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkWatchUnderFolder.Location = New System.Drawing.Point(0, 0)
        Me.chkWatchUnderFolder.Margin = New System.Windows.Forms.Padding(4, 0, 4, 5)
        Me.chkWatchUnderFolder.Name = "chkWatchUnderFolder"
        Me.chkWatchUnderFolder.Padding = New System.Windows.Forms.Padding(5, 0, 10, 0)
        Me.chkWatchUnderFolder.Size = New System.Drawing.Size(200, 35)
        Me.chkWatchUnderFolder.TabIndex = 2
        Me.chkWatchUnderFolder.Text = "下位フォルダを対象にする"
        Me.chkWatchUnderFolder.UseVisualStyleBackColor = True
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.txtWatchFolderSearchFile)
        Me.Panel9.Controls.Add(Me.Label10)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 68)
        Me.Panel9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Padding = New System.Windows.Forms.Padding(0, 8, 7, 0)
        Me.Panel9.Size = New System.Drawing.Size(605, 42)
        Me.Panel9.TabIndex = 1
        '
        'txtWatchFolderSearchFile
        '
        Me.txtWatchFolderSearchFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWatchFolderSearchFile.Location = New System.Drawing.Point(193, 8)
        Me.txtWatchFolderSearchFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtWatchFolderSearchFile.Name = "txtWatchFolderSearchFile"
        Me.txtWatchFolderSearchFile.Size = New System.Drawing.Size(405, 25)
        Me.txtWatchFolderSearchFile.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label10.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(0, 8)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Padding = New System.Windows.Forms.Padding(0, 5, 7, 0)
        Me.Label10.Size = New System.Drawing.Size(193, 23)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "検索ファイル名(ワイルドカード)"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.txtWatchFolder)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 30)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Padding = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me.Panel7.Size = New System.Drawing.Size(605, 38)
        Me.Panel7.TabIndex = 0
        '
        'txtWatchFolder
        '
        Me.txtWatchFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWatchFolder.Location = New System.Drawing.Point(0, 8)
        Me.txtWatchFolder.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtWatchFolder.Name = "txtWatchFolder"
        Me.txtWatchFolder.Size = New System.Drawing.Size(542, 25)
        Me.txtWatchFolder.TabIndex = 10
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btnWatchFolderRef)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel8.Location = New System.Drawing.Point(542, 8)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(63, 30)
        Me.Panel8.TabIndex = 13
        '
        'btnWatchFolderRef
        '
        Me.btnWatchFolderRef.Location = New System.Drawing.Point(4, 0)
        Me.btnWatchFolderRef.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnWatchFolderRef.Name = "btnWatchFolderRef"
        Me.btnWatchFolderRef.Size = New System.Drawing.Size(56, 25)
        Me.btnWatchFolderRef.TabIndex = 11
        Me.btnWatchFolderRef.Text = "参照"
        Me.btnWatchFolderRef.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label9)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(605, 30)
        Me.Panel6.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 0)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Padding = New System.Windows.Forms.Padding(0, 8, 0, 0)
        Me.Label9.Size = New System.Drawing.Size(80, 26)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "監視フォルダ"
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Transparent
        Me.Panel12.Controls.Add(Me.PanelSizeCheck)
        Me.Panel12.Controls.Add(Me.chkSizeCheck)
        Me.Panel12.Controls.Add(Me.PanelOpenCheck)
        Me.Panel12.Controls.Add(Me.chkOpenCheck)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(4, 382)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Padding = New System.Windows.Forms.Padding(4, 4, 0, 0)
        Me.Panel12.Size = New System.Drawing.Size(615, 35)
        Me.Panel12.TabIndex = 18
        '
        'PanelSizeCheck
        '
        Me.PanelSizeCheck.Controls.Add(Me.Label13)
        Me.PanelSizeCheck.Controls.Add(Me.txtSizeCheckTime)
        Me.PanelSizeCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelSizeCheck.Location = New System.Drawing.Point(388, 4)
        Me.PanelSizeCheck.Name = "PanelSizeCheck"
        Me.PanelSizeCheck.Size = New System.Drawing.Size(69, 31)
        Me.PanelSizeCheck.TabIndex = 6
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(39, 7)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(20, 18)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "秒"
        '
        'txtSizeCheckTime
        '
        Me.txtSizeCheckTime.Location = New System.Drawing.Point(6, 4)
        Me.txtSizeCheckTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtSizeCheckTime.Name = "txtSizeCheckTime"
        Me.txtSizeCheckTime.Size = New System.Drawing.Size(28, 25)
        Me.txtSizeCheckTime.TabIndex = 14
        Me.txtSizeCheckTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkSizeCheck
        '
        Me.chkSizeCheck.AutoSize = True
        Me.chkSizeCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkSizeCheck.Location = New System.Drawing.Point(241, 4)
        Me.chkSizeCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkSizeCheck.Name = "chkSizeCheck"
        Me.chkSizeCheck.Size = New System.Drawing.Size(147, 31)
        Me.chkSizeCheck.TabIndex = 5
        Me.chkSizeCheck.Text = "サイズチェックを行う"
        Me.chkSizeCheck.UseVisualStyleBackColor = True
        '
        'PanelOpenCheck
        '
        Me.PanelOpenCheck.Controls.Add(Me.Label12)
        Me.PanelOpenCheck.Controls.Add(Me.txtOpenCheckTime)
        Me.PanelOpenCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelOpenCheck.Location = New System.Drawing.Point(163, 4)
        Me.PanelOpenCheck.Name = "PanelOpenCheck"
        Me.PanelOpenCheck.Size = New System.Drawing.Size(78, 31)
        Me.PanelOpenCheck.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(38, 7)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(20, 18)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "秒"
        '
        'txtOpenCheckTime
        '
        Me.txtOpenCheckTime.Location = New System.Drawing.Point(5, 4)
        Me.txtOpenCheckTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtOpenCheckTime.Name = "txtOpenCheckTime"
        Me.txtOpenCheckTime.Size = New System.Drawing.Size(28, 25)
        Me.txtOpenCheckTime.TabIndex = 14
        Me.txtOpenCheckTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkOpenCheck
        '
        Me.chkOpenCheck.AutoSize = True
        Me.chkOpenCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkOpenCheck.Location = New System.Drawing.Point(4, 4)
        Me.chkOpenCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkOpenCheck.Name = "chkOpenCheck"
        Me.chkOpenCheck.Size = New System.Drawing.Size(159, 31)
        Me.chkOpenCheck.TabIndex = 3
        Me.chkOpenCheck.Text = "オープンチェックを行う"
        Me.chkOpenCheck.UseVisualStyleBackColor = True
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.Color.Transparent
        Me.Panel20.Controls.Add(Me.PanelMaximumNumberOfFile)
        Me.Panel20.Controls.Add(Me.chkMaximumNumberOfFile)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel20.Location = New System.Drawing.Point(4, 417)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Padding = New System.Windows.Forms.Padding(4, 4, 0, 0)
        Me.Panel20.Size = New System.Drawing.Size(615, 35)
        Me.Panel20.TabIndex = 19
        '
        'PanelMaximumNumberOfFile
        '
        Me.PanelMaximumNumberOfFile.Controls.Add(Me.Label20)
        Me.PanelMaximumNumberOfFile.Controls.Add(Me.txtMaximumNumberOfFile)
        Me.PanelMaximumNumberOfFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelMaximumNumberOfFile.Location = New System.Drawing.Point(175, 4)
        Me.PanelMaximumNumberOfFile.Name = "PanelMaximumNumberOfFile"
        Me.PanelMaximumNumberOfFile.Size = New System.Drawing.Size(108, 31)
        Me.PanelMaximumNumberOfFile.TabIndex = 4
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.Location = New System.Drawing.Point(67, 7)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(20, 18)
        Me.Label20.TabIndex = 15
        Me.Label20.Text = "個"
        '
        'txtMaximumNumberOfFile
        '
        Me.txtMaximumNumberOfFile.Location = New System.Drawing.Point(5, 4)
        Me.txtMaximumNumberOfFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtMaximumNumberOfFile.Name = "txtMaximumNumberOfFile"
        Me.txtMaximumNumberOfFile.Size = New System.Drawing.Size(54, 25)
        Me.txtMaximumNumberOfFile.TabIndex = 14
        Me.txtMaximumNumberOfFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkMaximumNumberOfFile
        '
        Me.chkMaximumNumberOfFile.AutoSize = True
        Me.chkMaximumNumberOfFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkMaximumNumberOfFile.Location = New System.Drawing.Point(4, 4)
        Me.chkMaximumNumberOfFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkMaximumNumberOfFile.Name = "chkMaximumNumberOfFile"
        Me.chkMaximumNumberOfFile.Size = New System.Drawing.Size(171, 31)
        Me.chkMaximumNumberOfFile.TabIndex = 3
        Me.chkMaximumNumberOfFile.Text = "ファイル取得数を制限する"
        Me.chkMaximumNumberOfFile.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel18)
        Me.TabPage4.Location = New System.Drawing.Point(4, 27)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(623, 457)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "ログ設定"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.PanelScheduleLogSetting)
        Me.Panel18.Controls.Add(Me.Panel21)
        Me.Panel18.Controls.Add(Me.Panel19)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel18.Location = New System.Drawing.Point(3, 3)
        Me.Panel18.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(617, 451)
        Me.Panel18.TabIndex = 0
        '
        'PanelScheduleLogSetting
        '
        Me.PanelScheduleLogSetting.Controls.Add(Me.HomePanel2)
        Me.PanelScheduleLogSetting.Controls.Add(Me.Panel25)
        Me.PanelScheduleLogSetting.Controls.Add(Me.Label17)
        Me.PanelScheduleLogSetting.Controls.Add(Me.Panel23)
        Me.PanelScheduleLogSetting.Controls.Add(Me.cboScheduleLogAppendType)
        Me.PanelScheduleLogSetting.Controls.Add(Me.lblScheduleLogAppendType)
        Me.PanelScheduleLogSetting.Controls.Add(Me.txtScheduleLogCyclicMax)
        Me.PanelScheduleLogSetting.Controls.Add(Me.lblScheduleLogCyclicMax)
        Me.PanelScheduleLogSetting.Controls.Add(Me.rdoScheduleLogAppend)
        Me.PanelScheduleLogSetting.Controls.Add(Me.rdoScheduleLogCyclic)
        Me.PanelScheduleLogSetting.Controls.Add(Me.Label18)
        Me.PanelScheduleLogSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelScheduleLogSetting.Location = New System.Drawing.Point(0, 68)
        Me.PanelScheduleLogSetting.Name = "PanelScheduleLogSetting"
        Me.PanelScheduleLogSetting.Size = New System.Drawing.Size(617, 383)
        Me.PanelScheduleLogSetting.TabIndex = 1
        '
        'HomePanel2
        '
        Me.HomePanel2.Controls.Add(Me.HomeLabel1)
        Me.HomePanel2.Controls.Add(Me.cboScheduleLogCharSet)
        Me.HomePanel2.Location = New System.Drawing.Point(10, 120)
        Me.HomePanel2.Name = "HomePanel2"
        Me.HomePanel2.Size = New System.Drawing.Size(296, 37)
        Me.HomePanel2.TabIndex = 21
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
        'cboScheduleLogCharSet
        '
        Me.cboScheduleLogCharSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScheduleLogCharSet.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboScheduleLogCharSet.FormattingEnabled = True
        Me.cboScheduleLogCharSet.Location = New System.Drawing.Point(91, 4)
        Me.cboScheduleLogCharSet.Name = "cboScheduleLogCharSet"
        Me.cboScheduleLogCharSet.Size = New System.Drawing.Size(103, 28)
        Me.cboScheduleLogCharSet.TabIndex = 6
        '
        'Panel25
        '
        Me.Panel25.Controls.Add(Me.txtScheduleErrLogFile)
        Me.Panel25.Controls.Add(Me.Panel26)
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel25.Location = New System.Drawing.Point(0, 87)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel25.Size = New System.Drawing.Size(617, 27)
        Me.Panel25.TabIndex = 20
        '
        'txtScheduleErrLogFile
        '
        Me.txtScheduleErrLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtScheduleErrLogFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtScheduleErrLogFile.Location = New System.Drawing.Point(10, 0)
        Me.txtScheduleErrLogFile.Name = "txtScheduleErrLogFile"
        Me.txtScheduleErrLogFile.Size = New System.Drawing.Size(536, 27)
        Me.txtScheduleErrLogFile.TabIndex = 5
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.btnScheduleRefErrLogFile)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel26.Location = New System.Drawing.Point(546, 0)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel26.Size = New System.Drawing.Size(71, 27)
        Me.Panel26.TabIndex = 6
        '
        'btnScheduleRefErrLogFile
        '
        Me.btnScheduleRefErrLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnScheduleRefErrLogFile.Location = New System.Drawing.Point(10, 0)
        Me.btnScheduleRefErrLogFile.Name = "btnScheduleRefErrLogFile"
        Me.btnScheduleRefErrLogFile.Size = New System.Drawing.Size(51, 27)
        Me.btnScheduleRefErrLogFile.TabIndex = 7
        Me.btnScheduleRefErrLogFile.Text = "参照"
        Me.btnScheduleRefErrLogFile.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label17.Location = New System.Drawing.Point(0, 60)
        Me.Label17.Name = "Label17"
        Me.Label17.Padding = New System.Windows.Forms.Padding(10, 4, 10, 5)
        Me.Label17.Size = New System.Drawing.Size(148, 27)
        Me.Label17.TabIndex = 25
        Me.Label17.Text = "エラーログファイル名"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.txtScheduleLogFile)
        Me.Panel23.Controls.Add(Me.Panel24)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 33)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel23.Size = New System.Drawing.Size(617, 27)
        Me.Panel23.TabIndex = 19
        '
        'txtScheduleLogFile
        '
        Me.txtScheduleLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtScheduleLogFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScheduleLogFile.Location = New System.Drawing.Point(10, 0)
        Me.txtScheduleLogFile.Name = "txtScheduleLogFile"
        Me.txtScheduleLogFile.Size = New System.Drawing.Size(536, 27)
        Me.txtScheduleLogFile.TabIndex = 1
        '
        'Panel24
        '
        Me.Panel24.Controls.Add(Me.btnScheduleRefLogFile)
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel24.Location = New System.Drawing.Point(546, 0)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.Panel24.Size = New System.Drawing.Size(71, 27)
        Me.Panel24.TabIndex = 2
        '
        'btnScheduleRefLogFile
        '
        Me.btnScheduleRefLogFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnScheduleRefLogFile.Location = New System.Drawing.Point(10, 0)
        Me.btnScheduleRefLogFile.Name = "btnScheduleRefLogFile"
        Me.btnScheduleRefLogFile.Size = New System.Drawing.Size(51, 27)
        Me.btnScheduleRefLogFile.TabIndex = 3
        Me.btnScheduleRefLogFile.Text = "参照"
        Me.btnScheduleRefLogFile.UseVisualStyleBackColor = True
        '
        'cboScheduleLogAppendType
        '
        Me.cboScheduleLogAppendType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScheduleLogAppendType.FormattingEnabled = True
        Me.cboScheduleLogAppendType.Location = New System.Drawing.Point(212, 198)
        Me.cboScheduleLogAppendType.Name = "cboScheduleLogAppendType"
        Me.cboScheduleLogAppendType.Size = New System.Drawing.Size(94, 26)
        Me.cboScheduleLogAppendType.TabIndex = 27
        '
        'lblScheduleLogAppendType
        '
        Me.lblScheduleLogAppendType.AutoSize = True
        Me.lblScheduleLogAppendType.Location = New System.Drawing.Point(151, 203)
        Me.lblScheduleLogAppendType.Name = "lblScheduleLogAppendType"
        Me.lblScheduleLogAppendType.Size = New System.Drawing.Size(56, 18)
        Me.lblScheduleLogAppendType.TabIndex = 29
        Me.lblScheduleLogAppendType.Text = "出力単位"
        '
        'txtScheduleLogCyclicMax
        '
        Me.txtScheduleLogCyclicMax.Location = New System.Drawing.Point(246, 163)
        Me.txtScheduleLogCyclicMax.Name = "txtScheduleLogCyclicMax"
        Me.txtScheduleLogCyclicMax.Size = New System.Drawing.Size(42, 25)
        Me.txtScheduleLogCyclicMax.TabIndex = 26
        Me.txtScheduleLogCyclicMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblScheduleLogCyclicMax
        '
        Me.lblScheduleLogCyclicMax.AutoSize = True
        Me.lblScheduleLogCyclicMax.Location = New System.Drawing.Point(182, 167)
        Me.lblScheduleLogCyclicMax.Name = "lblScheduleLogCyclicMax"
        Me.lblScheduleLogCyclicMax.Size = New System.Drawing.Size(56, 18)
        Me.lblScheduleLogCyclicMax.TabIndex = 28
        Me.lblScheduleLogCyclicMax.Text = "最大行数"
        '
        'rdoScheduleLogAppend
        '
        Me.rdoScheduleLogAppend.AutoSize = True
        Me.rdoScheduleLogAppend.Checked = True
        Me.rdoScheduleLogAppend.Location = New System.Drawing.Point(14, 201)
        Me.rdoScheduleLogAppend.Name = "rdoScheduleLogAppend"
        Me.rdoScheduleLogAppend.Size = New System.Drawing.Size(98, 22)
        Me.rdoScheduleLogAppend.TabIndex = 24
        Me.rdoScheduleLogAppend.TabStop = True
        Me.rdoScheduleLogAppend.Text = "追加書き込み"
        Me.rdoScheduleLogAppend.UseVisualStyleBackColor = True
        '
        'rdoScheduleLogCyclic
        '
        Me.rdoScheduleLogCyclic.AutoSize = True
        Me.rdoScheduleLogCyclic.Location = New System.Drawing.Point(14, 165)
        Me.rdoScheduleLogCyclic.Name = "rdoScheduleLogCyclic"
        Me.rdoScheduleLogCyclic.Size = New System.Drawing.Size(146, 22)
        Me.rdoScheduleLogCyclic.TabIndex = 23
        Me.rdoScheduleLogCyclic.Text = "サイクリック書き込み"
        Me.rdoScheduleLogCyclic.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label18.Location = New System.Drawing.Point(0, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Label18.Size = New System.Drawing.Size(136, 33)
        Me.Label18.TabIndex = 22
        Me.Label18.Text = "実行ログファイル名"
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.lblTargetProc)
        Me.Panel21.Controls.Add(Me.Label22)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 34)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(617, 34)
        Me.Panel21.TabIndex = 2
        '
        'lblTargetProc
        '
        Me.lblTargetProc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTargetProc.Location = New System.Drawing.Point(112, 0)
        Me.lblTargetProc.Name = "lblTargetProc"
        Me.lblTargetProc.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lblTargetProc.Size = New System.Drawing.Size(505, 34)
        Me.lblTargetProc.TabIndex = 24
        Me.lblTargetProc.Text = "実行対象設定"
        '
        'Label22
        '
        Me.Label22.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label22.Location = New System.Drawing.Point(0, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Padding = New System.Windows.Forms.Padding(10, 6, 0, 0)
        Me.Label22.Size = New System.Drawing.Size(112, 34)
        Me.Label22.TabIndex = 23
        Me.Label22.Text = "実行対象設定"
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.chkWriteLog)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel19.Location = New System.Drawing.Point(0, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(617, 34)
        Me.Panel19.TabIndex = 0
        '
        'chkWriteLog
        '
        Me.chkWriteLog.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkWriteLog.Location = New System.Drawing.Point(11, 2)
        Me.chkWriteLog.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkWriteLog.Name = "chkWriteLog"
        Me.chkWriteLog.Size = New System.Drawing.Size(259, 33)
        Me.chkWriteLog.TabIndex = 6
        Me.chkWriteLog.Text = "以下の設定を優先してログを出力する"
        Me.chkWriteLog.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel15)
        Me.TabPage3.Location = New System.Drawing.Point(4, 27)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(623, 457)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "その他"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.txtFileSearchErrorMacro)
        Me.Panel15.Controls.Add(Me.Label15)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(3, 3)
        Me.Panel15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Padding = New System.Windows.Forms.Padding(6, 8, 10, 0)
        Me.Panel15.Size = New System.Drawing.Size(617, 153)
        Me.Panel15.TabIndex = 4
        '
        'txtFileSearchErrorMacro
        '
        Me.txtFileSearchErrorMacro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFileSearchErrorMacro.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFileSearchErrorMacro.Location = New System.Drawing.Point(6, 31)
        Me.txtFileSearchErrorMacro.Multiline = True
        Me.txtFileSearchErrorMacro.Name = "txtFileSearchErrorMacro"
        Me.txtFileSearchErrorMacro.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFileSearchErrorMacro.Size = New System.Drawing.Size(601, 122)
        Me.txtFileSearchErrorMacro.TabIndex = 7
        Me.txtFileSearchErrorMacro.WordWrap = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label15.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(6, 8)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Padding = New System.Windows.Forms.Padding(0, 5, 7, 0)
        Me.Label15.Size = New System.Drawing.Size(373, 23)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "ファイル検索エラー時マクロ(フォルダリスト毎に呼び出されます)"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label31)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(631, 30)
        Me.Panel1.TabIndex = 1
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Gray
        Me.Label31.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label31.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label31.Location = New System.Drawing.Point(0, 0)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.Label31.Size = New System.Drawing.Size(631, 22)
        Me.Label31.TabIndex = 12
        Me.Label31.Text = "スケジュール設定"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkRunIfFileExists
        '
        Me.chkRunIfFileExists.AutoSize = True
        Me.chkRunIfFileExists.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkRunIfFileExists.Location = New System.Drawing.Point(4, 330)
        Me.chkRunIfFileExists.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkRunIfFileExists.Name = "chkRunIfFileExists"
        Me.chkRunIfFileExists.Padding = New System.Windows.Forms.Padding(11, 8, 0, 0)
        Me.chkRunIfFileExists.Size = New System.Drawing.Size(615, 30)
        Me.chkRunIfFileExists.TabIndex = 13
        Me.chkRunIfFileExists.Text = "監視フォルダの対象ファイルが存在する場合のみ実行する"
        Me.chkRunIfFileExists.UseVisualStyleBackColor = True
        '
        'FormConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1357, 1018)
        Me.Controls.Add(Me.PanelBase)
        Me.Controls.Add(Me.PanelBottom)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(555, 224)
        Me.Name = "FormConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eDocArrangement2 Scheduler 設定"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBase.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelToolFolder.ResumeLayout(False)
        Me.PanelToolReplace.ResumeLayout(False)
        Me.ToolReplacePanel1.ResumeLayout(False)
        Me.tabToolReplace.ResumeLayout(False)
        Me.tabToolReplaceMain.ResumeLayout(False)
        Me.ToolReplacePanel4.ResumeLayout(False)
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
        Me.PanelToolReplaceList.ResumeLayout(False)
        Me.ToolReplaceListPanel3.ResumeLayout(False)
        Me.ToolReplaceListPanel2.ResumeLayout(False)
        Me.ToolReplaceListPanel1.ResumeLayout(False)
        Me.PanelToolHome.ResumeLayout(False)
        Me.ToolsHomePanel2.ResumeLayout(False)
        Me.PanelHome.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PanelSchedule.ResumeLayout(False)
        Me.tabSchedule.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.PanelIfCondition.ResumeLayout(False)
        Me.PanelIfCondition.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelInterval.ResumeLayout(False)
        Me.PanelInterval.PerformLayout()
        Me.PanelTime.ResumeLayout(False)
        Me.PanelTime.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.splitWathcFolder.Panel1.ResumeLayout(False)
        Me.splitWathcFolder.Panel2.ResumeLayout(False)
        CType(Me.splitWathcFolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitWathcFolder.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.PanelFolderRegexp.ResumeLayout(False)
        Me.PanelFolderRegexp.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.PanelSizeCheck.ResumeLayout(False)
        Me.PanelSizeCheck.PerformLayout()
        Me.PanelOpenCheck.ResumeLayout(False)
        Me.PanelOpenCheck.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.PanelMaximumNumberOfFile.ResumeLayout(False)
        Me.PanelMaximumNumberOfFile.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.PanelScheduleLogSetting.ResumeLayout(False)
        Me.PanelScheduleLogSetting.PerformLayout()
        Me.HomePanel2.ResumeLayout(False)
        Me.HomePanel2.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
