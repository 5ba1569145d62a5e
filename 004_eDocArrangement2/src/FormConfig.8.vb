' Builds the comment panel of a configuration form in code and handles two controls of the PDF
' conversion panel. CreatePanelComment creates the comment controls and lays them out by docking:
' a gray title strip, an explanatory label, then a padded multiline text box that fills the rest.
' It adds them to PanelComment, which must already exist, and places that panel inside the right
' pane of SplitContainer1. InitializeControlOnCommentType empties the comment text box. The PDF
' handlers enable the file-name text box only for the "FileName" target and start a folder
' selection for the output text box, handing any exception to ErrorMessage.
Option Explicit On

Imports eDocArrangement2.ModuleMain
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.EnumClass
Imports BelvoRo.Pdf


Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelComment2 As Label
    Friend WithEvents LabelComment1 As Label
    '実行時画面への接続
    Private Sub InitializeControlOnCommentType(ByVal vNode As TreeNode)
        ' Only the text box is reset; the node argument is not read here.
        txtCommentText.Text = ""
    End Sub

    '「コメント」パネル
    Private Sub CreatePanelComment()
        ' PanelComment is not created here; it must be assigned before this runs, or the
        ' SuspendLayout call below fails on Nothing.
        Me.PanelComment1 = New System.Windows.Forms.Panel()
        Me.txtCommentText = New System.Windows.Forms.TextBox()
        Me.LabelComment2 = New System.Windows.Forms.Label()
        Me.LabelComment1 = New System.Windows.Forms.Label()
        ' Layout is suspended on both panels and the form while docking and sizes are set, so
        ' positions are worked out once when the matching ResumeLayout calls run at the end.
        Me.PanelComment.SuspendLayout()
        Me.PanelComment1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelComment
        '
        Me.PanelComment.Controls.Add(Me.PanelComment1)
        ' Docked controls are laid out starting from the last one added. LabelComment1 therefore
        ' takes the top strip at y=0, LabelComment2 stacks below it at y=18, and PanelComment1
        ' fills what remains.
        Me.PanelComment.Controls.Add(Me.LabelComment2)
        Me.PanelComment.Controls.Add(Me.LabelComment1)
        Me.PanelComment.Location = New System.Drawing.Point(157, 62)
        Me.PanelComment.Name = "PanelComment"
        Me.PanelComment.Size = New System.Drawing.Size(486, 327)
        Me.PanelComment.TabIndex = 8
        '
        'PanelComment1
        '
        Me.PanelComment1.Controls.Add(Me.txtCommentText)
        ' Fill uses the space left below the two labels: 18 + 61 = 79 from the top, and 327 - 79 =
        ' 248 high, matching the location and size given here.
        Me.PanelComment1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelComment1.Location = New System.Drawing.Point(0, 79)
        Me.PanelComment1.Name = "PanelComment1"
        Me.PanelComment1.Padding = New System.Windows.Forms.Padding(10)
        Me.PanelComment1.Size = New System.Drawing.Size(486, 248)
        Me.PanelComment1.TabIndex = 5
        '
        'txtCommentText
        '
        Me.txtCommentText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommentText.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCommentText.Location = New System.Drawing.Point(10, 10)
        ' A MaxLength of 0 removes the usual entry limit, so long comments are not cut off.
        Me.txtCommentText.MaxLength = 0
        Me.txtCommentText.Multiline = True
        Me.txtCommentText.Name = "txtCommentText"
        ' The horizontal scroll bar is only usable because WordWrap is False below; with wrapping
        ' on, long lines would wrap instead of scrolling.
        Me.txtCommentText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCommentText.Size = New System.Drawing.Size(466, 228)
        Me.txtCommentText.TabIndex = 0
        Me.txtCommentText.WordWrap = False
        '
        'LabelComment2
        '
        Me.LabelComment2.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelComment2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelComment2.Location = New System.Drawing.Point(0, 18)
        Me.LabelComment2.Name = "LabelComment2"
        Me.LabelComment2.Padding = New System.Windows.Forms.Padding(10)
        Me.LabelComment2.Size = New System.Drawing.Size(486, 61)
        Me.LabelComment2.TabIndex = 4
        ' This text tells the user that nothing in this panel runs at execution time and that
        ' nodes under a comment node are skipped.
        Me.LabelComment2.Text = "このパネルはコメントを記述する目的で使用されます。実行時には何も処理されません。また、コメント" &
    "の下位ノードの処理は実行されません。"
        '
        'LabelComment1
        '
        Me.LabelComment1.BackColor = System.Drawing.Color.Gray
        Me.LabelComment1.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelComment1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelComment1.Location = New System.Drawing.Point(0, 0)
        Me.LabelComment1.Name = "LabelComment1"
        Me.LabelComment1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.LabelComment1.Size = New System.Drawing.Size(486, 18)
        Me.LabelComment1.TabIndex = 3
        Me.LabelComment1.Text = "コメント"
        Me.LabelComment1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelComment)
        ' ResumeLayout(False) lets pending layout wait. PerformLayout on PanelComment1 then forces
        ' its docked text box to be arranged right away.
        Me.PanelComment.ResumeLayout(False)
        Me.PanelComment1.ResumeLayout(False)
        Me.PanelComment1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to whatever instance each field holds.
    ''' Assigning a new control to the field moves the handler to that control.
    ''' </summary>
    Friend WithEvents PanelConvertPdf As Panel
    Friend WithEvents TabConvertPdf As TabControl
    Friend WithEvents TabConvertPdfFileName As TabPage
    Friend WithEvents chkConvertPdfSetFileNameToUserData As CheckBox
    Friend WithEvents ConvertPdfPanel12 As Panel
    Friend WithEvents cboConvertPdfOverlap As ComboBox
    Friend WithEvents ConvertPdfLabel5 As Label
    Friend WithEvents ConvertPdfGroupBox3 As GroupBox
    Friend WithEvents txtConvertPdfRename As TextBox
    Friend WithEvents lblConvertPdfRename As Label
    Friend WithEvents chkConvertPdfRename As CheckBox
    Friend WithEvents TabConvertPdfOption As TabPage
    Friend WithEvents ConvertPdfGroupBox6 As GroupBox
    Friend WithEvents ConvertPdfGroupBox9 As GroupBox
    Friend WithEvents ConvertPdfGroupBox12 As GroupBox
    Friend WithEvents chkConvertPdfBeforePdfToImageAntiAliasingPath As CheckBox
    Friend WithEvents chkConvertPdfBeforePdfToImageAntiAliasingImage As CheckBox
    Friend WithEvents chkConvertPdfBeforePdfToImageAntiAliasingText As CheckBox
    Friend WithEvents txtConvertPdfSizeFile As TextBox
    Friend WithEvents lblConvertPdfSizeFile As Label
    Friend WithEvents chkConvertPdfSizeFile As CheckBox
    Friend WithEvents ConvertPdfPanel30 As Panel
    Friend WithEvents cboConvertPdfSizeSelect As ComboBox
    Friend WithEvents lblConvertPdfSizeSelect As Label
    Friend WithEvents cboConvertPdfSizePattern As ComboBox
    Friend WithEvents ConvertPdfPanel29 As Panel
    Friend WithEvents cboConvertPdfCompress As ComboBox
    Friend WithEvents ConvertPdfLabel8 As Label
    Friend WithEvents ConvertpdfPanel22 As Panel
    Friend WithEvents ConvertPdfPanel27 As Panel
    Friend WithEvents ConvertPdfPanel14 As Panel
    Friend WithEvents txtConvertPdfToFolder As TextBox
    Friend WithEvents ConvertPdfPanel13 As Panel
    Friend WithEvents btnConvertPdfRefToFolder As Button
    Friend WithEvents lblConvertPdfToFolder As Label
    Friend WithEvents ConvertPdfPanel15 As Panel
    Friend WithEvents ConvertPdfPanel23 As Panel
    Friend WithEvents txtConvertPdfTargetFile As TextBox
    Friend WithEvents ConvertPdfPanel3 As Panel
    Friend WithEvents cboConvertPdfTargetFile As ComboBox
    Friend WithEvents ConvertPdfPanel24 As Panel
    Friend WithEvents ConvertPdfLabel2 As Label
    Friend WithEvents lblConvertPdfTitle As Label
    Friend WithEvents PanelConvertPdf10 As Panel
    Friend WithEvents cboConvertPdfDpi As ComboBox
    Friend WithEvents ConvertPdfLabel51 As Label
    Friend WithEvents cboConvertPdfColorReduction As ComboBox
    Friend WithEvents ConvertPdfLabel52 As Label
    Friend WithEvents PanelConvertPdf20 As Panel
    Friend WithEvents ConvertPdfLabel7 As Label
    Friend WithEvents txtConvertPdfDpi As TextBox

#Region "[ PDF変換 ]"

    '[実行時画面への接続]
    '対象子パネルのコントロール設定・制御
    Private Sub cboConvertPdfTargetFile_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles cboConvertPdfTargetFile.SelectedIndexChanged

        Try
            ' The box is disabled first, so having no selection or any value other than "FileName"
            ' leaves it disabled.
            txtConvertPdfTargetFile.Enabled = False
            With cboConvertPdfTargetFile
                ' SelectedValue is Nothing while no item is selected, so that case skips the
                ' Select Case. For example, choosing the entry whose value is "FileName" enables
                ' the text box, and any other entry keeps it off.
                If .SelectedValue Is Nothing = False Then
                    Dim vTargetFile As String = .SelectedValue.ToString()
                    Select Case vTargetFile
                        Case "FileName"
                            txtConvertPdfTargetFile.Enabled = True
                        Case Else

                    End Select
                End If
            End With
        Catch ex As Exception
            ' Exceptions are passed to ErrorMessage instead of escaping the event handler.
            ErrorMessage(ex)
        End Try

    End Sub
    '出力先フォルダの選択
    Private Sub btnConvertPdfRefToFolder_Click(sender As Object, e As EventArgs) Handles btnConvertPdfRefToFolder.Click

        Try
            ' SelectFolder is given the output text box itself rather than a path string. Any
            ' failure inside it goes to ErrorMessage below.
            SelectFolder(txtConvertPdfToFolder)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub


#End Region

End Class
