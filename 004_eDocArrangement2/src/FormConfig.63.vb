' Builds the "search and replace list" page inside the form's right-hand split pane, and handles
' the search step of the replace tool. CreatePanelToolReplaceList makes a titled panel holding an
' add button and two hint labels, all stacked by top docking. The search handler saves the tree
' into mSetting, checks the pattern when regex mode is on, and refreshes the target-panel list. It
' then clears the result grid and hands AllNodeCall to mSetting.Accept as the visitor; the Preview
' button is enabled only once that finishes. The right-click handler makes the row under the
' cursor the only selected row.
Imports eDocArrangement2Lib
Imports BelvoRo.Data

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Configures PanelToolReplaceList and adds it to SplitContainer1.Panel2, so both must already
    ''' exist when this runs; only the child panels, labels and button are created here.
    ''' </summary>
    Private Sub CreatePanelToolReplaceList()
        Me.ToolReplaceListPanel2 = New System.Windows.Forms.Panel()
        Me.ToolReplaceListLabel2 = New System.Windows.Forms.Label()
        Me.ToolReplaceListPanel1 = New System.Windows.Forms.Panel()
        Me.btnToolReplaceListAddReplace = New System.Windows.Forms.Button()
        Me.ToolReplaceListLabel1 = New System.Windows.Forms.Label()
        Me.ToolReplaceListPanel3 = New System.Windows.Forms.Panel()
        Me.ToolReplaceListLabel3 = New System.Windows.Forms.Label()
        ' Layout is suspended on the outer panel, the three child panels and the form so the many
        ' property changes below cause no layout until the matching ResumeLayout calls at the end.
        Me.PanelToolReplaceList.SuspendLayout()
        Me.ToolReplaceListPanel2.SuspendLayout()
        Me.ToolReplaceListPanel1.SuspendLayout()
        Me.ToolReplaceListPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelToolReplaceList
        '
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListPanel3)
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListPanel2)
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListPanel1)
        Me.PanelToolReplaceList.Controls.Add(Me.ToolReplaceListLabel1)
        Me.PanelToolReplaceList.Location = New System.Drawing.Point(171, 80)
        Me.PanelToolReplaceList.Name = "PanelToolReplaceList"
        Me.PanelToolReplaceList.Size = New System.Drawing.Size(458, 290)
        Me.PanelToolReplaceList.TabIndex = 16
        '
        'ToolReplaceListPanel2
        '
        Me.ToolReplaceListPanel2.Controls.Add(Me.ToolReplaceListLabel2)
        ' Padding of 10 on all sides shrinks the fill-docked label to 458-20 by 69-20, which is
        ' the 438 by 49 size given to Label2.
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
        ' Hint that entries can also be added from the tree node's right-click menu.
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
        ' The button is not docked, so it keeps this fixed offset inside the 55-high Panel1.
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
        'ToolReplaceListPanel3
        '
        Me.ToolReplaceListPanel3.Controls.Add(Me.ToolReplaceListLabel3)
        Me.ToolReplaceListPanel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolReplaceListPanel3.Location = New System.Drawing.Point(0, 142)
        Me.ToolReplaceListPanel3.Name = "ToolReplaceListPanel3"
        Me.ToolReplaceListPanel3.Padding = New System.Windows.Forms.Padding(10)
        Me.ToolReplaceListPanel3.Size = New System.Drawing.Size(458, 69)
        Me.ToolReplaceListPanel3.TabIndex = 25
        '
        'ToolReplaceListLabel3
        '
        Me.ToolReplaceListLabel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolReplaceListLabel3.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ToolReplaceListLabel3.Location = New System.Drawing.Point(10, 10)
        Me.ToolReplaceListLabel3.Name = "ToolReplaceListLabel3"
        Me.ToolReplaceListLabel3.Size = New System.Drawing.Size(438, 49)
        Me.ToolReplaceListLabel3.TabIndex = 13
        ' Tells the user that replacement results are saved only when OK is pressed on the
        ' settings screen.
        Me.ToolReplaceListLabel3.Text = "置換を実行した結果は、設定画面のOKボタンを押した時に保存されます。"
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelToolReplaceList)
        ' ResumeLayout(False) lifts the suspension without forcing an immediate layout pass.
        Me.PanelToolReplaceList.ResumeLayout(False)
        Me.ToolReplaceListPanel2.ResumeLayout(False)
        Me.ToolReplaceListPanel1.ResumeLayout(False)
        Me.ToolReplaceListPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind their event handlers to these fields.
    ''' </summary>
    Friend WithEvents PanelToolReplace As Panel
    Friend WithEvents ToolReplaceLabel1 As Label
    Friend WithEvents ToolReplacePanel1 As Panel
    Friend WithEvents tabToolReplace As TabControl
    Friend WithEvents tabToolReplaceMain As TabPage
    Friend WithEvents tabToolReplaceTargetType As TabPage

    Friend WithEvents ToolReplacePanel2 As Panel
    Friend WithEvents txtToolReplaceSearchString As TextBox
    Friend WithEvents ToolReplacePanel5 As Panel
    Friend WithEvents btnToolReplaceSearch As Button
    Friend WithEvents ToolReplaceLabel2 As Label
    Friend WithEvents ToolReplacePanel4 As Panel
    Friend WithEvents ToolReplacePanel3 As Panel
    Friend WithEvents txtToolReplaceReplaceString As TextBox
    Friend WithEvents ToolReplacePanel6 As Panel
    Friend WithEvents btnToolReplacePreview As Button
    Friend WithEvents ToolReplacePanel7 As Panel
    Friend WithEvents btnToolReplaceReplace As Button
    Friend WithEvents ToolReplaceLabel3 As Label
    ''' <summary>
    ''' Holds one row per search hit; it is cleared and refilled on each search.
    ''' </summary>
    Friend WithEvents gridToolReplaceSearchResult As DataGridView
    Friend WithEvents gridToolReplaceTargetPanel As DataGridView

    Friend WithEvents PanelListCheck As DataGridViewCheckBoxColumn
    Friend WithEvents PanelListTargetPanel As DataGridViewTextBoxColumn
    Friend WithEvents PanelListPanelType As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultCheckBox As DataGridViewCheckBoxColumn
    Friend WithEvents ToolReplaceSearchResultTargetItemName As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultTargetPanel As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultTargetItemValue As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultReplaceValue As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultReplaceResult As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplaceSearchResultPath As DataGridViewTextBoxColumn
    Friend WithEvents ToolReplacePanel8 As Panel
    Friend WithEvents chkToolReplaceSearchRegexp As CheckBox
    Friend WithEvents ToolReplacePanel9 As Panel
    Friend WithEvents txtToolReplaceTargetItemName As TextBox
    Friend WithEvents ToolReplaceLabel4 As Label

    ''' <summary>
    ''' A right-click on a data row clears the selection and selects only that row, so code reading
    ''' the selection afterward sees the clicked row. RowIndex is -1 on the column header, and the 0
    ''' &lt;= check skips that case.
    ''' </summary>
    Private Sub gridToolReplaceSearchResult_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles gridToolReplaceSearchResult.CellMouseDown
        Try
            If e.Button = MouseButtons.Right AndAlso (0 <= e.RowIndex) Then
                gridToolReplaceSearchResult.ClearSelection()
                gridToolReplaceSearchResult.Rows(e.RowIndex).Selected = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Searches the current settings tree for the replace tool and fills the result grid.
    ''' </summary>
    Private Sub btnToolReplaceSearch_Click(sender As Object, e As EventArgs) Handles btnToolReplaceSearch.Click
        Try
            ' The tree view is first saved into mSetting, so the search runs on what is shown on
            ' screen, including edits not yet saved.
            Dim saveLoad = New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing) With {
                .TreeData = mSetting
            }
            ' Saving starts from the node keyed "Home"; the search covers only what is under it.
            saveLoad.Save(TreeView1.Nodes("Home"))

            If chkToolReplaceSearchRegexp.Checked Then
                ' A non-empty return is treated as an error text and shown with the pattern
                ' itself.
                Dim regex = CommonLibClass.ValidateRegex(txtToolReplaceSearchString.Text)
                If regex <> "" Then
                    Dim msg As New List(Of String)
                    msg.Add("正規表現が正しくありません。")
                    msg.Add(String.Format("{0}", regex))
                    msg.Add(String.Format("[{0}]", txtToolReplaceSearchString.Text))
                    mMsg.MessageOut(String.Join(vbCrLf, msg), "Err", "")
                    ' Exits before the grid is cleared, so earlier results and the Preview button
                    ' state stay as they were.
                    Exit Sub
                End If
            End If

            ' The target-panel list is refreshed before the visit so the visitor works with the
            ' current panel choices.
            RefreshToolReplaceTargetPanelList()
            Dim deleVisit As TreeDBClass.DelegateVisit = New TreeDBClass.DelegateVisit(AddressOf AllNodeCall)
            ' Rows are cleared first so hits from an earlier search do not mix with the new ones.
            Me.gridToolReplaceSearchResult.Rows.Clear()
            mSetting.Accept(deleVisit)
            ' Preview becomes available only after a search has completed; if an exception is
            ' thrown before this line, it stays as it was.
            btnToolReplacePreview.Enabled = True
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

End Class
