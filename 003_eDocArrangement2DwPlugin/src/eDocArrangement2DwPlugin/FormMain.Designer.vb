Namespace eDocArrangement2DwPlugin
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
    Me.Panel5 = New System.Windows.Forms.Panel()
    Me.lstSettingList = New System.Windows.Forms.ListBox()
    Me.chkListSettingList = New System.Windows.Forms.CheckedListBox()
    Me.Panel7 = New System.Windows.Forms.Panel()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Panel10 = New System.Windows.Forms.Panel()
    Me.btnAllRelease = New System.Windows.Forms.Button()
    Me.btnAllSelect = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.btnExecute = New System.Windows.Forms.Button()
    Me.Panel5.SuspendLayout()
    Me.Panel7.SuspendLayout()
    Me.Panel10.SuspendLayout()
    Me.SuspendLayout()
    '
    'Panel5
    '
    Me.Panel5.Controls.Add(Me.lstSettingList)
    Me.Panel5.Controls.Add(Me.chkListSettingList)
    Me.Panel5.Controls.Add(Me.Panel7)
    Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel5.Location = New System.Drawing.Point(5, 5)
    Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
    Me.Panel5.Name = "Panel5"
    Me.Panel5.Size = New System.Drawing.Size(437, 154)
    Me.Panel5.TabIndex = 1
    '
    'lstSettingList
    '
    Me.lstSettingList.FormattingEnabled = True
    Me.lstSettingList.ItemHeight = 20
    Me.lstSettingList.Location = New System.Drawing.Point(55, 84)
    Me.lstSettingList.Name = "lstSettingList"
    Me.lstSettingList.Size = New System.Drawing.Size(382, 64)
    Me.lstSettingList.TabIndex = 2
    '
    'chkListSettingList
    '
    Me.chkListSettingList.CheckOnClick = True
    Me.chkListSettingList.FormattingEnabled = True
    Me.chkListSettingList.Location = New System.Drawing.Point(55, 0)
    Me.chkListSettingList.Name = "chkListSettingList"
    Me.chkListSettingList.Size = New System.Drawing.Size(382, 70)
    Me.chkListSettingList.TabIndex = 1
    '
    'Panel7
    '
    Me.Panel7.Controls.Add(Me.Label1)
    Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel7.Location = New System.Drawing.Point(0, 0)
    Me.Panel7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
    Me.Panel7.Name = "Panel7"
    Me.Panel7.Size = New System.Drawing.Size(55, 154)
    Me.Panel7.TabIndex = 0
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(4, 5)
    Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(48, 20)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "設定名"
    '
    'Panel10
    '
    Me.Panel10.Controls.Add(Me.btnAllRelease)
    Me.Panel10.Controls.Add(Me.btnAllSelect)
    Me.Panel10.Controls.Add(Me.btnCancel)
    Me.Panel10.Controls.Add(Me.btnExecute)
    Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel10.Location = New System.Drawing.Point(5, 159)
    Me.Panel10.Name = "Panel10"
    Me.Panel10.Size = New System.Drawing.Size(437, 48)
    Me.Panel10.TabIndex = 2
    '
    'btnAllRelease
    '
    Me.btnAllRelease.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnAllRelease.Location = New System.Drawing.Point(82, 12)
    Me.btnAllRelease.Name = "btnAllRelease"
    Me.btnAllRelease.Size = New System.Drawing.Size(73, 33)
    Me.btnAllRelease.TabIndex = 2
    Me.btnAllRelease.Text = "全解除"
    Me.btnAllRelease.UseVisualStyleBackColor = True
    '
    'btnAllSelect
    '
    Me.btnAllSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnAllSelect.Location = New System.Drawing.Point(3, 12)
    Me.btnAllSelect.Name = "btnAllSelect"
    Me.btnAllSelect.Size = New System.Drawing.Size(73, 33)
    Me.btnAllSelect.TabIndex = 1
    Me.btnAllSelect.Text = "全選択"
    Me.btnAllSelect.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Location = New System.Drawing.Point(342, 12)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(91, 33)
    Me.btnCancel.TabIndex = 4
    Me.btnCancel.Text = "キャンセル"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'btnExecute
    '
    Me.btnExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnExecute.Location = New System.Drawing.Point(245, 12)
    Me.btnExecute.Name = "btnExecute"
    Me.btnExecute.Size = New System.Drawing.Size(91, 33)
    Me.btnExecute.TabIndex = 3
    Me.btnExecute.Text = "実行"
    Me.btnExecute.UseVisualStyleBackColor = True
    '
    'FormMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(447, 212)
    Me.Controls.Add(Me.Panel5)
    Me.Controls.Add(Me.Panel10)
    Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(380, 180)
    Me.Name = "FormMain"
    Me.Padding = New System.Windows.Forms.Padding(5)
    Me.Text = "eDocArrangement2 Plugin"
    Me.Panel5.ResumeLayout(False)
    Me.Panel7.ResumeLayout(False)
    Me.Panel7.PerformLayout()
    Me.Panel10.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Panel5 As System.Windows.Forms.Panel
  Friend WithEvents Panel7 As System.Windows.Forms.Panel
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Panel10 As System.Windows.Forms.Panel
  Friend WithEvents btnAllRelease As Windows.Forms.Button
  Friend WithEvents btnAllSelect As Windows.Forms.Button
  Friend WithEvents btnCancel As Windows.Forms.Button
  Friend WithEvents btnExecute As Windows.Forms.Button
  Friend WithEvents chkListSettingList As Windows.Forms.CheckedListBox
  Friend WithEvents lstSettingList As Windows.Forms.ListBox
End Class
End Namespace
