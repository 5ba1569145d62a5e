<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPdfHelper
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
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtPdfFile = New System.Windows.Forms.TextBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnRefPdfFile = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnWriteHtml = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.txtTargetPage = New System.Windows.Forms.TextBox()
        Me.cboTargetPage = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel3.Size = New System.Drawing.Size(644, 44)
        Me.Panel3.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtPdfFile)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(88, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Panel2.Size = New System.Drawing.Size(470, 34)
        Me.Panel2.TabIndex = 1
        '
        'txtPdfFile
        '
        Me.txtPdfFile.AllowDrop = True
        Me.txtPdfFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPdfFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPdfFile.Location = New System.Drawing.Point(0, 5)
        Me.txtPdfFile.Name = "txtPdfFile"
        Me.txtPdfFile.Size = New System.Drawing.Size(470, 27)
        Me.txtPdfFile.TabIndex = 10
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnRefPdfFile)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(558, 10)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(0, 3, 10, 3)
        Me.Panel5.Size = New System.Drawing.Size(86, 34)
        Me.Panel5.TabIndex = 2
        '
        'btnRefPdfFile
        '
        Me.btnRefPdfFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRefPdfFile.Location = New System.Drawing.Point(8, 3)
        Me.btnRefPdfFile.Name = "btnRefPdfFile"
        Me.btnRefPdfFile.Size = New System.Drawing.Size(68, 28)
        Me.btnRefPdfFile.TabIndex = 0
        Me.btnRefPdfFile.Text = "参照..."
        Me.btnRefPdfFile.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.Panel1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 10)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(88, 34)
        Me.Panel4.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(86, 25)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "PDFファイル"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(114, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(584, 23)
        Me.Panel1.TabIndex = 3
        '
        'btnWriteHtml
        '
        Me.btnWriteHtml.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWriteHtml.Location = New System.Drawing.Point(451, 95)
        Me.btnWriteHtml.Name = "btnWriteHtml"
        Me.btnWriteHtml.Size = New System.Drawing.Size(107, 29)
        Me.btnWriteHtml.TabIndex = 7
        Me.btnWriteHtml.Text = "ファイル出力"
        Me.btnWriteHtml.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(564, 95)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(68, 29)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "閉じる"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 44)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(644, 40)
        Me.Panel6.TabIndex = 1
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.txtTargetPage)
        Me.Panel7.Controls.Add(Me.cboTargetPage)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(86, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(234, 40)
        Me.Panel7.TabIndex = 5
        '
        'txtTargetPage
        '
        Me.txtTargetPage.AllowDrop = True
        Me.txtTargetPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTargetPage.Location = New System.Drawing.Point(116, 7)
        Me.txtTargetPage.Name = "txtTargetPage"
        Me.txtTargetPage.Size = New System.Drawing.Size(50, 27)
        Me.txtTargetPage.TabIndex = 11
        Me.txtTargetPage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboTargetPage
        '
        Me.cboTargetPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargetPage.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboTargetPage.FormattingEnabled = True
        Me.cboTargetPage.Location = New System.Drawing.Point(2, 6)
        Me.cboTargetPage.Name = "cboTargetPage"
        Me.cboTargetPage.Size = New System.Drawing.Size(96, 28)
        Me.cboTargetPage.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 8, 12, 0)
        Me.Label1.Size = New System.Drawing.Size(86, 28)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "対象ページ"
        '
        'FormPdfHelper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 136)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.btnWriteHtml)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1000, 175)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 132)
        Me.Name = "FormPdfHelper"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "eDocArrangement2 PDFテキスト抽出支援ツール作成ツール"
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents btnRefPdfFile As Button
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents btnWriteHtml As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents txtPdfFile As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel7 As Panel
    Friend WithEvents cboTargetPage As ComboBox
    Friend WithEvents txtTargetPage As TextBox
End Class
