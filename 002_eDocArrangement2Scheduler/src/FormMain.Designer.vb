<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MenuStrip1 = New BelvoRo.Control.CustomMenuStripClass()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenConfigFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenAllUsersFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenService = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExecClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileLoopCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOtherCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuServiceControl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.gridScheduleList = New System.Windows.Forms.DataGridView()
        Me.ServiceController1 = New System.ServiceProcess.ServiceController()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ToolStrip1 = New BelvoRo.Control.CustomToolStripClass()
        Me.tsBtnServiceControl = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSetting = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnMsgClear = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsBtnTimer = New System.Windows.Forms.ToolStripButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.livLogList = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SetName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Control = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.gridScheduleList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.EnableClickThrough = True
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuTool, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 3, 0, 3)
        Me.MenuStrip1.Size = New System.Drawing.Size(806, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenConfigFolder, Me.mnuOpenAllUsersFolder, Me.mnuOpenService, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(67, 19)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuOpenConfigFolder
        '
        Me.mnuOpenConfigFolder.Name = "mnuOpenConfigFolder"
        Me.mnuOpenConfigFolder.Size = New System.Drawing.Size(222, 22)
        Me.mnuOpenConfigFolder.Text = "設定ファイルのフォルダを開く(&O)"
        '
        'mnuOpenAllUsersFolder
        '
        Me.mnuOpenAllUsersFolder.Name = "mnuOpenAllUsersFolder"
        Me.mnuOpenAllUsersFolder.Size = New System.Drawing.Size(222, 22)
        Me.mnuOpenAllUsersFolder.Text = "AllUsersフォルダを開く(&A)"
        '
        'mnuOpenService
        '
        Me.mnuOpenService.Name = "mnuOpenService"
        Me.mnuOpenService.Size = New System.Drawing.Size(222, 22)
        Me.mnuOpenService.Text = "サービスを開く(&S)"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(222, 22)
        Me.mnuExit.Text = "終了(&X)"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExecClear})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(58, 19)
        Me.mnuView.Text = "表示(&V)"
        '
        'mnuExecClear
        '
        Me.mnuExecClear.Name = "mnuExecClear"
        Me.mnuExecClear.Size = New System.Drawing.Size(171, 22)
        Me.mnuExecClear.Text = "実行結果をクリア(&E)"
        '
        'mnuTool
        '
        Me.mnuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConfig, Me.ToolStripSeparator3, Me.mnuFileLoopCancel, Me.mnuCancel, Me.mnuOtherCancel, Me.ToolStripSeparator2, Me.mnuServiceControl})
        Me.mnuTool.Name = "mnuTool"
        Me.mnuTool.Size = New System.Drawing.Size(60, 19)
        Me.mnuTool.Text = "ツール(&T)"
        '
        'mnuConfig
        '
        Me.mnuConfig.Name = "mnuConfig"
        Me.mnuConfig.Size = New System.Drawing.Size(218, 22)
        Me.mnuConfig.Text = "設定(&O)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(215, 6)
        '
        'mnuFileLoopCancel
        '
        Me.mnuFileLoopCancel.Name = "mnuFileLoopCancel"
        Me.mnuFileLoopCancel.Size = New System.Drawing.Size(218, 22)
        Me.mnuFileLoopCancel.Text = "ファイルの繰り返しキャンセル(&F)"
        '
        'mnuCancel
        '
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(218, 22)
        Me.mnuCancel.Text = "キャンセル(&C)"
        '
        'mnuOtherCancel
        '
        Me.mnuOtherCancel.Name = "mnuOtherCancel"
        Me.mnuOtherCancel.Size = New System.Drawing.Size(218, 22)
        Me.mnuOtherCancel.Text = "その他のキャンセル(&A)..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(215, 6)
        '
        'mnuServiceControl
        '
        Me.mnuServiceControl.Name = "mnuServiceControl"
        Me.mnuServiceControl.Size = New System.Drawing.Size(218, 22)
        Me.mnuServiceControl.Text = "サービス制御(&S)"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpIndex, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(65, 19)
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        Me.mnuHelpIndex.Size = New System.Drawing.Size(144, 22)
        Me.mnuHelpIndex.Text = "ヘルプ目次(&H)"
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(144, 22)
        Me.mnuAbout.Text = "バージョン(&A)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1, Me.ToolStripProgressBar1, Me.ToolStripProgressBar2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 358)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(806, 33)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(516, 28)
        Me.StatusLabel1.Spring = True
        Me.StatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(133, 27)
        '
        'ToolStripProgressBar2
        '
        Me.ToolStripProgressBar2.Name = "ToolStripProgressBar2"
        Me.ToolStripProgressBar2.Size = New System.Drawing.Size(133, 27)
        '
        'gridScheduleList
        '
        Me.gridScheduleList.AllowUserToAddRows = False
        Me.gridScheduleList.AllowUserToDeleteRows = False
        Me.gridScheduleList.AllowUserToResizeRows = False
        Me.gridScheduleList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridScheduleList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SetName, Me.Status, Me.Control})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridScheduleList.DefaultCellStyle = DataGridViewCellStyle4
        Me.gridScheduleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridScheduleList.Location = New System.Drawing.Point(0, 0)
        Me.gridScheduleList.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gridScheduleList.MultiSelect = False
        Me.gridScheduleList.Name = "gridScheduleList"
        Me.gridScheduleList.ReadOnly = True
        Me.gridScheduleList.RowHeadersVisible = False
        Me.gridScheduleList.RowTemplate.Height = 21
        Me.gridScheduleList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridScheduleList.Size = New System.Drawing.Size(806, 156)
        Me.gridScheduleList.TabIndex = 3
        '
        'ServiceController1
        '
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "eDocArrangement2Scheduler"
        Me.NotifyIcon1.Visible = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.EnableClickThrough = True
        Me.ToolStrip1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnServiceControl, Me.tsBtnSetting, Me.tsBtnMsgClear, Me.ToolStripSeparator1, Me.tsBtnTimer})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(806, 27)
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsBtnServiceControl
        '
        Me.tsBtnServiceControl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnServiceControl.Image = CType(resources.GetObject("tsBtnServiceControl.Image"), System.Drawing.Image)
        Me.tsBtnServiceControl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnServiceControl.Name = "tsBtnServiceControl"
        Me.tsBtnServiceControl.Size = New System.Drawing.Size(23, 24)
        Me.tsBtnServiceControl.Text = "サービス制御"
        '
        'tsBtnSetting
        '
        Me.tsBtnSetting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSetting.Image = CType(resources.GetObject("tsBtnSetting.Image"), System.Drawing.Image)
        Me.tsBtnSetting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSetting.Name = "tsBtnSetting"
        Me.tsBtnSetting.Size = New System.Drawing.Size(23, 24)
        Me.tsBtnSetting.Text = "設定"
        '
        'tsBtnMsgClear
        '
        Me.tsBtnMsgClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnMsgClear.Image = CType(resources.GetObject("tsBtnMsgClear.Image"), System.Drawing.Image)
        Me.tsBtnMsgClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnMsgClear.Name = "tsBtnMsgClear"
        Me.tsBtnMsgClear.Size = New System.Drawing.Size(23, 24)
        Me.tsBtnMsgClear.Text = "実行結果をクリア"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'tsBtnTimer
        '
        Me.tsBtnTimer.Image = CType(resources.GetObject("tsBtnTimer.Image"), System.Drawing.Image)
        Me.tsBtnTimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnTimer.Name = "tsBtnTimer"
        Me.tsBtnTimer.Size = New System.Drawing.Size(68, 24)
        Me.tsBtnTimer.Text = "実行中"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridScheduleList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.livLogList)
        Me.SplitContainer1.Size = New System.Drawing.Size(806, 306)
        Me.SplitContainer1.SplitterDistance = 156
        Me.SplitContainer1.SplitterWidth = 7
        Me.SplitContainer1.TabIndex = 7
        '
        'livLogList
        '
        Me.livLogList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.livLogList.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.livLogList.FullRowSelect = True
        Me.livLogList.GridLines = True
        Me.livLogList.HideSelection = False
        Me.livLogList.Location = New System.Drawing.Point(0, 0)
        Me.livLogList.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.livLogList.Name = "livLogList"
        Me.livLogList.Size = New System.Drawing.Size(806, 143)
        Me.livLogList.SmallImageList = Me.ImageList2
        Me.livLogList.TabIndex = 5
        Me.livLogList.UseCompatibleStateImageBehavior = False
        Me.livLogList.View = System.Windows.Forms.View.Details
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 52)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(806, 306)
        Me.Panel1.TabIndex = 8
        '
        'SetName
        '
        Me.SetName.HeaderText = "設定名"
        Me.SetName.Name = "SetName"
        Me.SetName.ReadOnly = True
        Me.SetName.Width = 200
        '
        'Status
        '
        Me.Status.HeaderText = "状態"
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Width = 150
        '
        'Control
        '
        Me.Control.HeaderText = "制御"
        Me.Control.Name = "Control"
        Me.Control.ReadOnly = True
        Me.Control.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Control.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Control.Text = "停止"
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 391)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimumSize = New System.Drawing.Size(541, 391)
        Me.Name = "FormMain"
        Me.Text = "eDocArrangement2 Scheduler"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.gridScheduleList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents gridScheduleList As System.Windows.Forms.DataGridView
    Friend WithEvents mnuOpenConfigFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenAllUsersFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServiceController1 As System.ServiceProcess.ServiceController
    Friend WithEvents StatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsBtnServiceControl As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnSetting As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnTimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents livLogList As System.Windows.Forms.ListView
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripProgressBar2 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExecClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsBtnMsgClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip1 As BelvoRo.Control.CustomMenuStripClass
    Friend WithEvents ToolStrip1 As BelvoRo.Control.CustomToolStripClass
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents mnuOpenService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileLoopCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOtherCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuServiceControl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Control As System.Windows.Forms.DataGridViewButtonColumn
End Class
