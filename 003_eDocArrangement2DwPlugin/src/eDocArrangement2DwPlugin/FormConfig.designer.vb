Namespace eDocArrangement2DwPlugin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfig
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FormConfig))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PanelSetting1 = New System.Windows.Forms.Panel()
        Me.lstSettingList = New System.Windows.Forms.CheckedListBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.chkMultiSelect = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoExecType1 = New System.Windows.Forms.RadioButton()
        Me.rdoExecType2 = New System.Windows.Forms.RadioButton()
        Me.PanelSetting2 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.cboSettingList = New System.Windows.Forms.ComboBox()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupAutoCloseForm = New System.Windows.Forms.GroupBox()
        Me.PanelAutoCloseFormSetting = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAutoCloseFormTime = New System.Windows.Forms.TextBox()
        Me.chkAutoCloseForm = New System.Windows.Forms.CheckBox()
        Me.chkNotShowResult = New System.Windows.Forms.CheckBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.txtOptionString = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.chkAlwaysExecutable = New System.Windows.Forms.CheckBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.PanelSetting1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.PanelSetting2.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupAutoCloseForm.SuspendLayout()
        Me.PanelAutoCloseFormSetting.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel11)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel1.Size = New System.Drawing.Size(395, 453)
        Me.Panel1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.GroupBox1.Controls.Add(Me.PanelSetting2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(375, 245)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "プラグインアイコンをクリックした時の動作"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.PanelSetting1)
        Me.Panel4.Controls.Add(Me.rdoExecType1)
        Me.Panel4.Controls.Add(Me.rdoExecType2)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(4, 25)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(367, 172)
        Me.Panel4.TabIndex = 1
        '
        'PanelSetting1
        '
        Me.PanelSetting1.Controls.Add(Me.lstSettingList)
        Me.PanelSetting1.Controls.Add(Me.Panel3)
        Me.PanelSetting1.Controls.Add(Me.Panel7)
        Me.PanelSetting1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSetting1.Location = New System.Drawing.Point(0, 24)
        Me.PanelSetting1.Name = "PanelSetting1"
        Me.PanelSetting1.Size = New System.Drawing.Size(367, 124)
        Me.PanelSetting1.TabIndex = 2
        '
        'lstSettingList
        '
        Me.lstSettingList.CheckOnClick = True
        Me.lstSettingList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSettingList.FormattingEnabled = True
        Me.lstSettingList.Location = New System.Drawing.Point(57, 0)
        Me.lstSettingList.Name = "lstSettingList"
        Me.lstSettingList.Size = New System.Drawing.Size(310, 71)
        Me.lstSettingList.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkMultiSelect)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(57, 71)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(310, 53)
        Me.Panel3.TabIndex = 5
        '
        'chkMultiSelect
        '
        Me.chkMultiSelect.AutoSize = True
        Me.chkMultiSelect.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkMultiSelect.Location = New System.Drawing.Point(0, 26)
        Me.chkMultiSelect.Name = "chkMultiSelect"
        Me.chkMultiSelect.Padding = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.chkMultiSelect.Size = New System.Drawing.Size(310, 24)
        Me.chkMultiSelect.TabIndex = 4
        Me.chkMultiSelect.Text = "設定の複数選択を可能にする"
        Me.chkMultiSelect.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(310, 26)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "↑未チェックの場合は、全設定を表示します。"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label1)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(57, 124)
        Me.Panel7.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "設定名"
        '
        'rdoExecType1
        '
        Me.rdoExecType1.AutoSize = True
        Me.rdoExecType1.Dock = System.Windows.Forms.DockStyle.Top
        Me.rdoExecType1.Location = New System.Drawing.Point(0, 0)
        Me.rdoExecType1.Name = "rdoExecType1"
        Me.rdoExecType1.Size = New System.Drawing.Size(367, 24)
        Me.rdoExecType1.TabIndex = 0
        Me.rdoExecType1.TabStop = True
        Me.rdoExecType1.Text = "設定選択画面を表示する"
        Me.rdoExecType1.UseVisualStyleBackColor = True
        '
        'rdoExecType2
        '
        Me.rdoExecType2.AutoSize = True
        Me.rdoExecType2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.rdoExecType2.Location = New System.Drawing.Point(0, 148)
        Me.rdoExecType2.Name = "rdoExecType2"
        Me.rdoExecType2.Size = New System.Drawing.Size(367, 24)
        Me.rdoExecType2.TabIndex = 1
        Me.rdoExecType2.TabStop = True
        Me.rdoExecType2.Text = "以下の設定を実行する"
        Me.rdoExecType2.UseVisualStyleBackColor = True
        '
        'PanelSetting2
        '
        Me.PanelSetting2.Controls.Add(Me.Panel8)
        Me.PanelSetting2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelSetting2.Location = New System.Drawing.Point(4, 197)
        Me.PanelSetting2.Name = "PanelSetting2"
        Me.PanelSetting2.Size = New System.Drawing.Size(367, 43)
        Me.PanelSetting2.TabIndex = 3
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.cboSettingList)
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 8)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(367, 35)
        Me.Panel8.TabIndex = 3
        '
        'cboSettingList
        '
        Me.cboSettingList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboSettingList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSettingList.FormattingEnabled = True
        Me.cboSettingList.Location = New System.Drawing.Point(57, 0)
        Me.cboSettingList.Name = "cboSettingList"
        Me.cboSettingList.Size = New System.Drawing.Size(310, 28)
        Me.cboSettingList.TabIndex = 1
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.Label3)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(57, 35)
        Me.Panel9.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "設定名"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupAutoCloseForm)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(10, 255)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel2.Size = New System.Drawing.Size(375, 94)
        Me.Panel2.TabIndex = 1
        '
        'GroupAutoCloseForm
        '
        Me.GroupAutoCloseForm.Controls.Add(Me.PanelAutoCloseFormSetting)
        Me.GroupAutoCloseForm.Controls.Add(Me.chkAutoCloseForm)
        Me.GroupAutoCloseForm.Controls.Add(Me.chkNotShowResult)
        Me.GroupAutoCloseForm.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupAutoCloseForm.Location = New System.Drawing.Point(0, 5)
        Me.GroupAutoCloseForm.Name = "GroupAutoCloseForm"
        Me.GroupAutoCloseForm.Size = New System.Drawing.Size(375, 85)
        Me.GroupAutoCloseForm.TabIndex = 1
        Me.GroupAutoCloseForm.TabStop = False
        '
        'PanelAutoCloseFormSetting
        '
        Me.PanelAutoCloseFormSetting.Controls.Add(Me.Label4)
        Me.PanelAutoCloseFormSetting.Controls.Add(Me.Label5)
        Me.PanelAutoCloseFormSetting.Controls.Add(Me.txtAutoCloseFormTime)
        Me.PanelAutoCloseFormSetting.Location = New System.Drawing.Point(8, 48)
        Me.PanelAutoCloseFormSetting.Name = "PanelAutoCloseFormSetting"
        Me.PanelAutoCloseFormSetting.Size = New System.Drawing.Size(199, 31)
        Me.PanelAutoCloseFormSetting.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 20)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "待機秒数"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(114, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(22, 20)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "秒"
        '
        'txtAutoCloseFormTime
        '
        Me.txtAutoCloseFormTime.Location = New System.Drawing.Point(70, 3)
        Me.txtAutoCloseFormTime.Name = "txtAutoCloseFormTime"
        Me.txtAutoCloseFormTime.Size = New System.Drawing.Size(38, 27)
        Me.txtAutoCloseFormTime.TabIndex = 2
        Me.txtAutoCloseFormTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkAutoCloseForm
        '
        Me.chkAutoCloseForm.AutoSize = True
        Me.chkAutoCloseForm.Location = New System.Drawing.Point(7, 26)
        Me.chkAutoCloseForm.Name = "chkAutoCloseForm"
        Me.chkAutoCloseForm.Size = New System.Drawing.Size(288, 24)
        Me.chkAutoCloseForm.TabIndex = 1
        Me.chkAutoCloseForm.Text = "プラグイン実行時の処理結果を自動で閉じる"
        Me.chkAutoCloseForm.UseVisualStyleBackColor = True
        '
        'chkNotShowResult
        '
        Me.chkNotShowResult.AutoSize = True
        Me.chkNotShowResult.Location = New System.Drawing.Point(7, 0)
        Me.chkNotShowResult.Name = "chkNotShowResult"
        Me.chkNotShowResult.Size = New System.Drawing.Size(284, 24)
        Me.chkNotShowResult.TabIndex = 0
        Me.chkNotShowResult.Text = "プラグイン実行時の処理結果を表示しない"
        Me.chkNotShowResult.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.txtOptionString)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(10, 323)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel5.Size = New System.Drawing.Size(375, 36)
        Me.Panel5.TabIndex = 2
        '
        'txtOptionString
        '
        Me.txtOptionString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOptionString.Location = New System.Drawing.Point(118, 5)
        Me.txtOptionString.Name = "txtOptionString"
        Me.txtOptionString.Size = New System.Drawing.Size(257, 27)
        Me.txtOptionString.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label6.Location = New System.Drawing.Point(0, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.Label6.Size = New System.Drawing.Size(118, 25)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "オプション文字列"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.chkAlwaysExecutable)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel11.Location = New System.Drawing.Point(10, 359)
        Me.Panel11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel11.Size = New System.Drawing.Size(375, 36)
        Me.Panel11.TabIndex = 2
        '
        'chkAlwaysExecutable
        '
        Me.chkAlwaysExecutable.AutoSize = True
        Me.chkAlwaysExecutable.Location = New System.Drawing.Point(7, 6)
        Me.chkAlwaysExecutable.Name = "chkAlwaysExecutable"
        Me.chkAlwaysExecutable.Size = New System.Drawing.Size(80, 24)
        Me.chkAlwaysExecutable.TabIndex = 0
        Me.chkAlwaysExecutable.Text = "常に有効"
        Me.chkAlwaysExecutable.UseVisualStyleBackColor = True
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.btnCancel)
        Me.Panel10.Controls.Add(Me.btnOK)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel10.Location = New System.Drawing.Point(10, 395)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(375, 48)
        Me.Panel10.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(280, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(91, 33)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(183, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(91, 33)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "設定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'FormConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 479)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(410, 496)
        Me.Name = "FormConfig"
        Me.Text = "eDocArrangement2 Plugin設定"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.PanelSetting1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.PanelSetting2.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.GroupAutoCloseForm.ResumeLayout(False)
        Me.GroupAutoCloseForm.PerformLayout()
        Me.PanelAutoCloseFormSetting.ResumeLayout(False)
        Me.PanelAutoCloseFormSetting.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PanelSetting1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents rdoExecType1 As RadioButton
    Friend WithEvents PanelSetting2 As Panel
    Friend WithEvents Panel8 As Panel
    Friend WithEvents cboSettingList As ComboBox
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents rdoExecType2 As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents GroupAutoCloseForm As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtAutoCloseFormTime As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents chkAutoCloseForm As CheckBox
    Friend WithEvents chkNotShowResult As CheckBox
    Friend WithEvents Panel10 As Panel
    Friend WithEvents chkAlwaysExecutable As CheckBox
    Friend WithEvents Panel11 As Panel
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents PanelAutoCloseFormSetting As Panel
    Friend WithEvents lstSettingList As CheckedListBox
    Friend WithEvents chkMultiSelect As CheckBox
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Label6 As Label
    Friend WithEvents txtOptionString As TextBox
End Class
End Namespace
