<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSendCancel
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSendCancel))
        Me.gridProcessList = New System.Windows.Forms.DataGridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ProcessName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProcessId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SettingName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cancel = New BelvoRo.Control.CustomDataGridViewDisableButtonColumn()
        Me.FileLoopCancel = New BelvoRo.Control.CustomDataGridViewDisableButtonColumn()
        CType(Me.gridProcessList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gridProcessList
        '
        Me.gridProcessList.AllowUserToAddRows = False
        Me.gridProcessList.AllowUserToDeleteRows = False
        Me.gridProcessList.AllowUserToResizeRows = False
        Me.gridProcessList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridProcessList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ProcessName, Me.ProcessId, Me.UserName, Me.SettingName, Me.Status, Me.Cancel, Me.FileLoopCancel})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlLightLight
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridProcessList.DefaultCellStyle = DataGridViewCellStyle1
        Me.gridProcessList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridProcessList.Location = New System.Drawing.Point(0, 0)
        Me.gridProcessList.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gridProcessList.MultiSelect = False
        Me.gridProcessList.Name = "gridProcessList"
        Me.gridProcessList.ReadOnly = True
        Me.gridProcessList.RowHeadersVisible = False
        Me.gridProcessList.RowTemplate.Height = 21
        Me.gridProcessList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.gridProcessList.Size = New System.Drawing.Size(1057, 172)
        Me.gridProcessList.TabIndex = 4
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 172)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1057, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel1
        '
        Me.StatusLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.Size = New System.Drawing.Size(1037, 17)
        Me.StatusLabel1.Spring = True
        Me.StatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'ProcessName
        '
        Me.ProcessName.HeaderText = "プロセス名"
        Me.ProcessName.Name = "ProcessName"
        Me.ProcessName.ReadOnly = True
        Me.ProcessName.Width = 230
        '
        'ProcessId
        '
        Me.ProcessId.HeaderText = "プロセスID"
        Me.ProcessId.Name = "ProcessId"
        Me.ProcessId.ReadOnly = True
        Me.ProcessId.Width = 110
        '
        'UserName
        '
        Me.UserName.HeaderText = "ユーザー名"
        Me.UserName.Name = "UserName"
        Me.UserName.ReadOnly = True
        Me.UserName.Width = 110
        '
        'SettingName
        '
        Me.SettingName.HeaderText = "設定名"
        Me.SettingName.Name = "SettingName"
        Me.SettingName.ReadOnly = True
        Me.SettingName.Width = 150
        '
        'Status
        '
        Me.Status.HeaderText = "実行状態"
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Width = 200
        '
        'Cancel
        '
        Me.Cancel.HeaderText = "キャンセル"
        Me.Cancel.Name = "Cancel"
        Me.Cancel.ReadOnly = True
        Me.Cancel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Cancel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Cancel.Width = 110
        '
        'FileLoopCancel
        '
        Me.FileLoopCancel.HeaderText = "ファイルの繰り返しキャンセル"
        Me.FileLoopCancel.Name = "FileLoopCancel"
        Me.FileLoopCancel.ReadOnly = True
        Me.FileLoopCancel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FileLoopCancel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.FileLoopCancel.Width = 140
        '
        'FormSendCancel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1057, 194)
        Me.Controls.Add(Me.gridProcessList)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 200)
        Me.Name = "FormSendCancel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eDocArrangement2 Scheduler Send Cancel"
        CType(Me.gridProcessList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridProcessList As DataGridView
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents StatusLabel1 As ToolStripStatusLabel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ProcessName As DataGridViewTextBoxColumn
    Friend WithEvents ProcessId As DataGridViewTextBoxColumn
    Friend WithEvents UserName As DataGridViewTextBoxColumn
    Friend WithEvents SettingName As DataGridViewTextBoxColumn
    Friend WithEvents Status As DataGridViewTextBoxColumn
    Friend WithEvents Cancel As BelvoRo.Control.CustomDataGridViewDisableButtonColumn
    Friend WithEvents FileLoopCancel As BelvoRo.Control.CustomDataGridViewDisableButtonColumn
End Class
