' Builds and resets two of the settings panels that FormConfig shows in the right pane of
' SplitContainer1: one for a file-deletion step and one for running SQL against a named DB
' connection. Each Create method builds the inner controls and docks them inside an outer panel,
' PanelDeleteFile or PanelExecuteSql, which must already be assigned when the method runs. It then
' adds that panel to SplitContainer1.Panel2, with all of this done between SuspendLayout and
' ResumeLayout. Each InitializeControlOn...Type method clears a panel's inputs for a tree node,
' and the SQL one also fills its DB combo from names found above the node. A CheckedChanged
' handler keeps the result-SQL flag set while the selected node has child nodes.
Imports eDocArrangement2Lib

Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tree of processing nodes; the SQL checkbox handler reads its SelectedNode to decide whether
    ''' the result-SQL flag may be cleared.
    ''' </summary>
    Friend WithEvents TreeView1 As BelvoRo.Control.CustomTreeViewClass
    ''' <summary>
    ''' Outer delete-file panel. CreatePanelDeleteFile suspends layout on it and adds children to it
    ''' without creating it, so it must be non-null before that call.
    ''' </summary>
    Friend WithEvents PanelDeleteFile As Panel
    Friend WithEvents DeleteFilePanel1 As Panel
    Friend WithEvents txtDeleteFileInputFile As TextBox
    Friend WithEvents DeleteFileLabel2 As Label
    Friend WithEvents DeleteFileLabel1 As Label
    Friend WithEvents PanelDeleteFile2 As Panel
    Friend WithEvents txtDeleteFileMessage As TextBox
    ''' <summary>
    ''' Resets the delete-file panel: empties the file input and fills the read-only message box
    ''' with a warning. The warning says that, depending on the scheduler, deletion may remove every
    ''' file under a folder. It advises moving processed files instead and gives a sample branch
    ''' condition that compares the watched file's FolderPath with the input folder under TopFolder.
    ''' </summary>
    Private Sub InitializeControlOnDeleteFileType(vNode As TreeNode)
        txtDeleteFileInputFile.Text = ""
        txtDeleteFileMessage.Text = "ファイル削除はスケジューラーの設定次第で指定フォルダ以下のファイルをすべて削除してしまうような危険な処理になる可能性があります。" +
            vbCrLf + "基本的には、処理済みファイルは削除せず、移動する設定にしてください。" + vbCrLf + vbCrLf +
            "ファイルの繰り返しの対象ファイルを削除する処理をどうしても作成する必要がある場合は、条件分岐パネルで条件を指定してください。" +
            vbCrLf + vbCrLf + "以下の様に監視対象のファイルが対象のフォルダであるかを判断するなどの条件を必ずつけてください。" + vbCrLf +
            "{%IF({%GET(FolderPath)}={%GET_G(TopFolder)}\入力,True,False)}"
    End Sub

    ''' <summary>
    ''' Children are created first, and layout is suspended before they are added and docked, so the
    ''' docking for every container is worked out once when layout resumes rather than after each
    ''' Add.
    ''' </summary>
    Private Sub CreatePanelDeleteFile()
        Me.PanelDeleteFile2 = New System.Windows.Forms.Panel()
        Me.txtDeleteFileMessage = New System.Windows.Forms.TextBox()
        Me.DeleteFilePanel1 = New System.Windows.Forms.Panel()
        Me.txtDeleteFileInputFile = New System.Windows.Forms.TextBox()
        Me.DeleteFileLabel2 = New System.Windows.Forms.Label()
        Me.DeleteFileLabel1 = New System.Windows.Forms.Label()
        Me.PanelDeleteFile.SuspendLayout()
        Me.PanelDeleteFile2.SuspendLayout()
        Me.DeleteFilePanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelDeleteFile
        '
        Me.PanelDeleteFile.Controls.Add(Me.PanelDeleteFile2)
        Me.PanelDeleteFile.Controls.Add(Me.DeleteFilePanel1)
        Me.PanelDeleteFile.Controls.Add(Me.DeleteFileLabel1)
        Me.PanelDeleteFile.Location = New System.Drawing.Point(163, 52)
        Me.PanelDeleteFile.Name = "PanelDeleteFile"
        Me.PanelDeleteFile.Size = New System.Drawing.Size(475, 347)
        Me.PanelDeleteFile.TabIndex = 35
        '
        'PanelDeleteFile2
        '
        Me.PanelDeleteFile2.Controls.Add(Me.txtDeleteFileMessage)
        Me.PanelDeleteFile2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDeleteFile2.Location = New System.Drawing.Point(0, 60)
        Me.PanelDeleteFile2.Name = "PanelDeleteFile2"
        ' A padding of 10 on every side insets the docked message box to 475 - 20 = 455 wide and
        ' 287 - 20 = 267 tall.
        Me.PanelDeleteFile2.Padding = New System.Windows.Forms.Padding(10)
        Me.PanelDeleteFile2.Size = New System.Drawing.Size(475, 287)
        Me.PanelDeleteFile2.TabIndex = 25
        '
        'txtDeleteFileMessage
        '
        Me.txtDeleteFileMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDeleteFileMessage.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDeleteFileMessage.Location = New System.Drawing.Point(10, 10)
        ' Multiline and read-only, so the warning text set in InitializeControlOnDeleteFileType
        ' wraps over the whole area and cannot be edited.
        Me.txtDeleteFileMessage.Multiline = True
        Me.txtDeleteFileMessage.Name = "txtDeleteFileMessage"
        Me.txtDeleteFileMessage.ReadOnly = True
        Me.txtDeleteFileMessage.Size = New System.Drawing.Size(455, 267)
        Me.txtDeleteFileMessage.TabIndex = 0
        '
        'DeleteFilePanel1
        '
        Me.DeleteFilePanel1.AutoSize = True
        ' The label is added after the text box, so it docks Left first. The Top-docked text box
        ' then starts at x = 10 + 71 = 81 and spans 475 - 20 - 71 = 384 px.
        Me.DeleteFilePanel1.Controls.Add(Me.txtDeleteFileInputFile)
        Me.DeleteFilePanel1.Controls.Add(Me.DeleteFileLabel2)
        Me.DeleteFilePanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DeleteFilePanel1.Location = New System.Drawing.Point(0, 18)
        Me.DeleteFilePanel1.Name = "DeleteFilePanel1"
        Me.DeleteFilePanel1.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.DeleteFilePanel1.Size = New System.Drawing.Size(475, 42)
        Me.DeleteFilePanel1.TabIndex = 24
        '
        'txtDeleteFileInputFile
        '
        Me.txtDeleteFileInputFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtDeleteFileInputFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDeleteFileInputFile.Location = New System.Drawing.Point(81, 10)
        Me.txtDeleteFileInputFile.Name = "txtDeleteFileInputFile"
        Me.txtDeleteFileInputFile.Size = New System.Drawing.Size(384, 27)
        Me.txtDeleteFileInputFile.TabIndex = 0
        '
        'DeleteFileLabel2
        '
        Me.DeleteFileLabel2.AutoSize = True
        Me.DeleteFileLabel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.DeleteFileLabel2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteFileLabel2.Location = New System.Drawing.Point(10, 10)
        Me.DeleteFileLabel2.Name = "DeleteFileLabel2"
        Me.DeleteFileLabel2.Padding = New System.Windows.Forms.Padding(0, 4, 10, 0)
        Me.DeleteFileLabel2.Size = New System.Drawing.Size(71, 24)
        Me.DeleteFileLabel2.TabIndex = 4
        Me.DeleteFileLabel2.Text = "ファイル"
        '
        'DeleteFileLabel1
        '
        Me.DeleteFileLabel1.BackColor = System.Drawing.Color.Gray
        Me.DeleteFileLabel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DeleteFileLabel1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeleteFileLabel1.Location = New System.Drawing.Point(0, 0)
        Me.DeleteFileLabel1.Name = "DeleteFileLabel1"
        Me.DeleteFileLabel1.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.DeleteFileLabel1.Size = New System.Drawing.Size(475, 18)
        Me.DeleteFileLabel1.TabIndex = 11
        Me.DeleteFileLabel1.Text = "ファイル削除"
        Me.DeleteFileLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelDeleteFile)
        ' Each container resumes with False and then lays out explicitly, outer before inner; the
        ' form itself resumes last without an immediate layout pass.
        Me.PanelDeleteFile.ResumeLayout(False)
        Me.PanelDeleteFile.PerformLayout()
        Me.PanelDeleteFile2.ResumeLayout(False)
        Me.PanelDeleteFile2.PerformLayout()
        Me.DeleteFilePanel1.ResumeLayout(False)
        Me.DeleteFilePanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Controls of the SQL execution panel, built by CreatePanelExecuteSql; PanelExecuteSql itself
    ''' must be assigned before that method is called.
    ''' </summary>
    Friend WithEvents PanelExecuteSql As Panel
    Friend WithEvents Panel64 As Panel
    Friend WithEvents Panel65 As Panel
    Friend WithEvents txtExecuteSqlSql As TextBox
    Friend WithEvents Label56 As Label
    Friend WithEvents Panel76 As Panel
    Friend WithEvents chkExecuteSqlResultSql As CheckBox
    Friend WithEvents Panel63 As Panel
    Friend WithEvents cboExecuteSqlTargetDb As ComboBox
    Friend WithEvents Label55 As Label
    Friend WithEvents Label53 As Label

    ''' <summary>
    ''' Refuses to clear the result-SQL flag while the selected node has direct children;
    ''' GetNodeCount(False) ignores grandchildren. The user sees an error and the box is checked
    ''' again. That recheck raises this event once more, but Checked is then True, so it ends
    ''' without a second message. The Checked = True in InitializeControlOnExecuteSqlType passes
    ''' through quietly for the same reason.
    ''' </summary>
    Private Sub chkExecuteSqlResultSql_CheckedChanged(sender As Object, e As EventArgs) Handles chkExecuteSqlResultSql.CheckedChanged
        If TreeView1.SelectedNode.GetNodeCount(False) > 0 Then
            If chkExecuteSqlResultSql.Checked = False Then
                mMsg.MessageOut("子ノードがあるので結果を返すSQLのチェックは外せません。", "Err", "")
                chkExecuteSqlResultSql.Checked = True
            End If
        End If
    End Sub
    Private Sub InitializeControlOnExecuteSqlType(vNode As TreeNode)
        ' Asks mTreeCtrl for DbConnectType names starting from the node's parent, not the node
        ' itself. Each name becomes a pair whose key and value are the same string, so the shown
        ' text equals SelectedValue. With connections named A and B, the combo lists A and B and
        ' starts on A.
        Dim TagList As New ArrayList
        mTreeCtrl.FindTagAllEnumerateNames("DbConnectType", vNode.Parent, TagList)
        Dim DbTypeList As New ArrayList
        With DbTypeList
            For Each s As String In TagList
                .Add(New KeyValuePair(Of String, String)(s, s))
            Next
        End With
        ' With no names found, the combo box is emptied. SelectedIndex = 0 is only valid
        ' once the list has at least one entry.
        If DbTypeList.Count > 0 Then
            With cboExecuteSqlTargetDb
                ' The list is bound first, and SelectedIndex is set last so that the first bound
                ' entry ends up selected.
                .DataSource = DbTypeList
                .DisplayMember = "Value"
                .ValueMember = "Key"
                .SelectedIndex = 0
            End With
        Else
            cboExecuteSqlTargetDb.DataSource = Nothing
        End If
        ' A freshly initialized SQL node starts with empty SQL text and the result flag set.
        txtExecuteSqlSql.Text = ""
        chkExecuteSqlResultSql.Checked = True
    End Sub

    ''' <summary>
    ''' Only the inner controls are created here; PanelExecuteSql and SplitContainer1 are used as
    ''' already assigned.
    ''' </summary>
    Private Sub CreatePanelExecuteSql()
        Me.Panel64 = New System.Windows.Forms.Panel()
        Me.Panel65 = New System.Windows.Forms.Panel()
        Me.txtExecuteSqlSql = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Panel76 = New System.Windows.Forms.Panel()
        Me.chkExecuteSqlResultSql = New System.Windows.Forms.CheckBox()
        Me.Panel63 = New System.Windows.Forms.Panel()
        Me.cboExecuteSqlTargetDb = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.PanelExecuteSql.SuspendLayout()
        Me.Panel64.SuspendLayout()
        Me.Panel65.SuspendLayout()
        Me.Panel76.SuspendLayout()
        Me.Panel63.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelExecuteSql
        '
        Me.PanelExecuteSql.Controls.Add(Me.Panel64)
        Me.PanelExecuteSql.Controls.Add(Me.Panel63)
        Me.PanelExecuteSql.Controls.Add(Me.Label53)
        Me.PanelExecuteSql.Location = New System.Drawing.Point(118, 62)
        Me.PanelExecuteSql.Name = "PanelExecuteSql"
        Me.PanelExecuteSql.Size = New System.Drawing.Size(565, 326)
        Me.PanelExecuteSql.TabIndex = 10
        '
        'Panel64
        '
        Me.Panel64.Controls.Add(Me.Panel65)
        Me.Panel64.Controls.Add(Me.Label56)
        Me.Panel64.Controls.Add(Me.Panel76)
        Me.Panel64.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel64.Location = New System.Drawing.Point(0, 65)
        Me.Panel64.Name = "Panel64"
        Me.Panel64.Size = New System.Drawing.Size(565, 261)
        Me.Panel64.TabIndex = 1
        '
        'Panel65
        '
        Me.Panel65.Controls.Add(Me.txtExecuteSqlSql)
        Me.Panel65.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel65.Location = New System.Drawing.Point(81, 0)
        Me.Panel65.Name = "Panel65"
        Me.Panel65.Padding = New System.Windows.Forms.Padding(10)
        Me.Panel65.Size = New System.Drawing.Size(484, 222)
        Me.Panel65.TabIndex = 5
        '
        'txtExecuteSqlSql
        '
        Me.txtExecuteSqlSql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExecuteSqlSql.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtExecuteSqlSql.Location = New System.Drawing.Point(10, 10)
        ' A MaxLength of 0 lifts the default TextBox length limit, so long SQL is not cut off.
        ' WordWrap off, together with both scroll bars, keeps each SQL line on one row.
        Me.txtExecuteSqlSql.MaxLength = 0
        Me.txtExecuteSqlSql.Multiline = True
        Me.txtExecuteSqlSql.Name = "txtExecuteSqlSql"
        Me.txtExecuteSqlSql.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtExecuteSqlSql.Size = New System.Drawing.Size(464, 202)
        Me.txtExecuteSqlSql.TabIndex = 0
        Me.txtExecuteSqlSql.WordWrap = False
        '
        'Label56
        '
        Me.Label56.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label56.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label56.Location = New System.Drawing.Point(0, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Padding = New System.Windows.Forms.Padding(10)
        Me.Label56.Size = New System.Drawing.Size(81, 222)
        Me.Label56.TabIndex = 4
        Me.Label56.Text = "SQL"
        '
        'Panel76
        '
        Me.Panel76.AutoSize = True
        Me.Panel76.Controls.Add(Me.chkExecuteSqlResultSql)
        Me.Panel76.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel76.Location = New System.Drawing.Point(0, 222)
        Me.Panel76.Name = "Panel76"
        Me.Panel76.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel76.Size = New System.Drawing.Size(565, 39)
        Me.Panel76.TabIndex = 2
        '
        'chkExecuteSqlResultSql
        '
        Me.chkExecuteSqlResultSql.AutoSize = True
        Me.chkExecuteSqlResultSql.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' The checkbox is not docked, so it uses an absolute position, x=90, close to the editor's
        ' left edge at 81 + 10.
        Me.chkExecuteSqlResultSql.Location = New System.Drawing.Point(90, 9)
        Me.chkExecuteSqlResultSql.Name = "chkExecuteSqlResultSql"
        Me.chkExecuteSqlResultSql.Size = New System.Drawing.Size(111, 22)
        Me.chkExecuteSqlResultSql.TabIndex = 0
        Me.chkExecuteSqlResultSql.Text = "結果を返すSQL"
        Me.chkExecuteSqlResultSql.UseVisualStyleBackColor = True
        '
        'Panel63
        '
        Me.Panel63.AutoSize = True
        Me.Panel63.Controls.Add(Me.cboExecuteSqlTargetDb)
        Me.Panel63.Controls.Add(Me.Label55)
        Me.Panel63.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel63.Location = New System.Drawing.Point(0, 18)
        Me.Panel63.Name = "Panel63"
        Me.Panel63.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel63.Size = New System.Drawing.Size(565, 47)
        Me.Panel63.TabIndex = 0
        '
        'cboExecuteSqlTargetDb
        '
        Me.cboExecuteSqlTargetDb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExecuteSqlTargetDb.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboExecuteSqlTargetDb.FormattingEnabled = True
        Me.cboExecuteSqlTargetDb.Location = New System.Drawing.Point(114, 11)
        Me.cboExecuteSqlTargetDb.Name = "cboExecuteSqlTargetDb"
        Me.cboExecuteSqlTargetDb.Size = New System.Drawing.Size(192, 28)
        Me.cboExecuteSqlTargetDb.TabIndex = 11
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label55.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label55.Location = New System.Drawing.Point(10, 10)
        Me.Label55.Name = "Label55"
        Me.Label55.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label55.Size = New System.Drawing.Size(93, 24)
        Me.Label55.TabIndex = 4
        Me.Label55.Text = "DB接続処理名"
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.Color.Gray
        Me.Label53.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label53.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label53.Location = New System.Drawing.Point(0, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label53.Size = New System.Drawing.Size(565, 18)
        Me.Label53.TabIndex = 11
        Me.Label53.Text = "SQLの実行"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelExecuteSql)
        Me.PanelExecuteSql.ResumeLayout(False)
        Me.PanelExecuteSql.PerformLayout()
        Me.Panel64.ResumeLayout(False)
        Me.Panel64.PerformLayout()
        Me.Panel65.ResumeLayout(False)
        Me.Panel65.PerformLayout()
        Me.Panel76.ResumeLayout(False)
        Me.Panel76.PerformLayout()
        Me.Panel63.ResumeLayout(False)
        Me.Panel63.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Controls of the folder settings panel. WithEvents lets Handles clauses in FormConfig
    ''' subscribe to their events.
    ''' </summary>
    Friend WithEvents PanelFolder As Panel
    Friend WithEvents Label124 As Label
    Friend WithEvents pnlFolder7 As Panel
    Friend WithEvents pnlFolder1 As Panel
    Friend WithEvents chkFolderHiddenSchedule As CheckBox
    Friend WithEvents chkFolderHiddenToolbar As CheckBox
    Friend WithEvents pnlFolder2 As Panel
    Friend WithEvents lblFolder1 As Label
    Friend WithEvents btnFolderDataListUp As Button
    Friend WithEvents btnFolderDataListDown As Button
    Friend WithEvents splFolderData As SplitContainer
    Friend WithEvents livFolderDataList As ListView
    Friend WithEvents pnlFolder4 As Panel
    Friend WithEvents lblFolder3 As Label

End Class
