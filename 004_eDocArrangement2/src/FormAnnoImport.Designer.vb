<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAnnoImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAnnoImport))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtImportFile = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnImportFileRef = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btmImport = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.chkImportInside = New System.Windows.Forms.CheckBox()
        Me.cboBasePoint = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txtImportPage = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtImportFile)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel1.Size = New System.Drawing.Size(529, 45)
        Me.Panel1.TabIndex = 0
        '
        'txtImportFile
        '
        Me.txtImportFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtImportFile.Location = New System.Drawing.Point(107, 10)
        Me.txtImportFile.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.Size = New System.Drawing.Size(313, 27)
        Me.txtImportFile.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnImportFileRef)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(420, 10)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel2.Name = "Panel2"
        ' The bottom padding leaves the button as tall as the dialog's other buttons, so its caption's
        ' line still fits where the form is scaled down to a smaller stand-in font (Mono).
        Me.Panel2.Padding = New System.Windows.Forms.Padding(13, 0, 13, 2)
        Me.Panel2.Size = New System.Drawing.Size(109, 35)
        Me.Panel2.TabIndex = 2
        '
        'btnImportFileRef
        '
        Me.btnImportFileRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnImportFileRef.Location = New System.Drawing.Point(13, 0)
        Me.btnImportFileRef.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnImportFileRef.Name = "btnImportFileRef"
        Me.btnImportFileRef.Size = New System.Drawing.Size(83, 29)
        Me.btnImportFileRef.TabIndex = 0
        Me.btnImportFileRef.Text = "参照..."
        Me.btnImportFileRef.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(0, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(10, 4, 10, 0)
        Me.Label1.Size = New System.Drawing.Size(107, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "入力ファイル"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(433, 144)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(83, 31)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btmImport
        '
        Me.btmImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btmImport.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btmImport.Location = New System.Drawing.Point(342, 144)
        Me.btmImport.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btmImport.Name = "btmImport"
        Me.btmImport.Size = New System.Drawing.Size(83, 31)
        Me.btmImport.TabIndex = 3
        Me.btmImport.Text = "インポート"
        Me.btmImport.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkImportInside)
        Me.Panel3.Controls.Add(Me.cboBasePoint)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel3.Location = New System.Drawing.Point(0, 90)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel3.Size = New System.Drawing.Size(529, 45)
        Me.Panel3.TabIndex = 2
        '
        'chkImportInside
        '
        Me.chkImportInside.AutoSize = True
        Me.chkImportInside.BackColor = System.Drawing.SystemColors.Control
        Me.chkImportInside.Location = New System.Drawing.Point(198, 10)
        Me.chkImportInside.Name = "chkImportInside"
        Me.chkImportInside.Size = New System.Drawing.Size(132, 24)
        Me.chkImportInside.TabIndex = 15
        Me.chkImportInside.Text = "ページ内に収める"
        Me.chkImportInside.UseVisualStyleBackColor = False
        '
        'cboBasePoint
        '
        Me.cboBasePoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBasePoint.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboBasePoint.FormattingEnabled = True
        Me.cboBasePoint.Location = New System.Drawing.Point(107, 10)
        Me.cboBasePoint.Name = "cboBasePoint"
        Me.cboBasePoint.Size = New System.Drawing.Size(70, 28)
        Me.cboBasePoint.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(0, 10)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(10, 4, 10, 0)
        Me.Label2.Size = New System.Drawing.Size(55, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "原点"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txtImportPage)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Panel4.Location = New System.Drawing.Point(0, 45)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(0, 10, 14, 0)
        Me.Panel4.Size = New System.Drawing.Size(529, 45)
        Me.Panel4.TabIndex = 1
        '
        'txtImportPage
        '
        Me.txtImportPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtImportPage.Location = New System.Drawing.Point(107, 10)
        Me.txtImportPage.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtImportPage.Name = "txtImportPage"
        Me.txtImportPage.Size = New System.Drawing.Size(408, 27)
        Me.txtImportPage.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Location = New System.Drawing.Point(0, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(10, 4, 49, 0)
        Me.Label3.Size = New System.Drawing.Size(107, 24)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "ページ"
        '
        'FormAnnoImport
        '
        Me.AcceptButton = Me.btmImport
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(529, 186)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.btmImport)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1000, 225)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 225)
        Me.Name = "FormAnnoImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "アノテーションインポート"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnImportFileRef As System.Windows.Forms.Button
    Friend WithEvents txtImportFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btmImport As System.Windows.Forms.Button
    Friend WithEvents Panel3 As Windows.Forms.Panel
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents cboBasePoint As Windows.Forms.ComboBox
    Friend WithEvents Panel4 As Windows.Forms.Panel
    Friend WithEvents txtImportPage As Windows.Forms.TextBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents chkImportInside As Windows.Forms.CheckBox
End Class
