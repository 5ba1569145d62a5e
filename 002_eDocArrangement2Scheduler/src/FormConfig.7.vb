' Implements the string search-and-replace tool page of the configuration form, working through
' the shared helper mAppToolReplaceFormCommon, which holds references to this page's grids, text
' boxes and regex check box. Initialization wires those controls to the helper, clears the page,
' registers the common and schedule settings as target panel types and builds the context menus
' for both grids. Rows checked in the result grid are then written back into the setting panels
' when the replace button is pressed. Changing a check disables the replace button, so the preview
' must be run again before replacing.
Imports eDocArrangement2Lib
Imports BelvoRo.Control.RbtSw
Imports BelvoRo.Control.DataGridViewSw
Imports BelvoRo.DocuWorks
Imports BelvoRo.Control.MsgSw
Imports BelvoRo.Control.ListViewSw
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports BelvoRo.Control.PictureBoxSw
Imports BelvoRo.Control.TextBoxSw
Imports BelvoRo.Control.CheckBoxSw
Imports eDocArrangement2ServiceLib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "ツリーのコンテキストメニュー"

#End Region

#Region "ツリー"

#End Region

#Region "自動書式置換機能"

#End Region

#Region "パネル"

#End Region

#Region "ツール"
    Private Sub gridToolReplaceSearchResult_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridToolReplaceSearchResult.CellContentClick
        ' チェックを変更した後は、プレビューをやり直すまで実行不可とする
        If e.ColumnIndex = 0 Then
            btnToolReplaceReplace.Enabled = False
        End If
    End Sub

    Private Sub btnToolReplaceReplace_Click(sender As Object, e As EventArgs) Handles btnToolReplaceReplace.Click
        Try
            ' Both buttons stay disabled after a completed run, so the preview has to be redone
            ' before another replace.
            btnToolReplaceReplace.Enabled = False
            btnToolReplacePreview.Enabled = False
            ' An empty search string matches every value. Anything other than Yes re-enables both
            ' buttons and leaves without changing anything.
            If txtToolReplaceSearchString.Text = "" Then
                mMsg.MessageOut("検索値が空の場合、現在値に関係なく、置換値にすべて置き換わります。" & vbCrLf &
                                        "また、置換値が空の場合は項目値が空になります。" & vbCrLf &
                                        "実行してもよろしいですか？", "MsgBoxYesNo", "")
                If mMsg.MessageBoxResult <> MsgBoxResult.Yes Then
                    btnToolReplaceReplace.Enabled = True
                    btnToolReplacePreview.Enabled = True
                    Exit Sub
                End If
            End If
            With gridToolReplaceSearchResult
                ' Result grid columns: 0 is the check box, 1 is the category, 3 is the item name,
                ' 4 is the replacement value, 5 receives the status text and 6 holds the panel key
                ' used with ThreadOfPath.
                For i As Integer = 0 To .Rows.Count - 1
                    If .Rows(i).Cells(0).Value = True Then

                        Dim mSelectedPanel As String = .Rows(i).Cells(6).Value
                        Dim mSelectedItem As String = .Rows(i).Cells(3).Value

                        Dim mAfter As String = .Rows(i).Cells(4).Value
                        Select Case .Rows(i).Cells(1).Value
                            ' The helper receives the row index rather than the values and reads
                            ' what it needs from the grid itself.
                            Case "監視フォルダリストの監視フォルダ"
                                'フォームの監視フォルダキーを直接書き換えて古いキーを削除
                                mAppToolReplaceFormCommon.ReplaceKeyForKeyAndValue(i)
                            Case "監視フォルダリストのファイル"
                                If mAfter = "" Then
                                    'ファイルを空で置き換えたら、ノードの存在自体がわからなくなってしまうため、置換できない
                                    .Rows(i).Cells(5).Value = "置換不可(空文字)"
                                Else
                                    mSetting.ThreadOfPath(mSelectedPanel).AddData(mAfter, "File")
                                    .Rows(i).Cells(5).Value = "置換済み"
                                End If
                            ' The replacement is stored as the panel's FolderRegexp value. Unlike
                            ' files, an empty value is not refused here.
                            Case "監視フォルダリストの対象フォルダ(正規表現)"
                                mSetting.ThreadOfPath(mSelectedPanel).AddData(mAfter, "FolderRegexp")
                                .Rows(i).Cells(5).Value = "置換済み"
                            ' For any other category the value goes into the panel's Text only
                            ' when that panel's Type is TextBox.
                            Case Else
                                With mSetting.ThreadOfPath(mSelectedPanel)
                                    If .DataValue("Type") = "TextBox" Then
                                        .AddData(mAfter, "Text")
                                    End If
                                End With
                                .Rows(i).Cells(5).Value = "置換済み"
                        End Select
                    End If
                Next
            End With

            ' Clears the tree control's remembered panel key after the loop has modified panel
            ' data.
            mTreeCtrl.PreviousPanelFullPathKey = ""
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "ユーザ設定項目"

#End Region

#Region "その他"
    ''' <summary>
    ''' Prepares the replace tool page each time a node of this type is shown, resetting all inputs
    ''' and results to an empty state.
    ''' </summary>
    Private Sub InitializeControlOnToolReplaceType(vNode As TreeNode)
        With mAppToolReplaceFormCommon
            .GridToolReplaceSearchResult = gridToolReplaceSearchResult
            .GridToolReplaceTargetPanel = gridToolReplaceTargetPanel
            .TextSearchString = txtToolReplaceSearchString
            .TextReplaceString = txtToolReplaceReplaceString
            .TextTargetItemName = txtToolReplaceTargetItemName
            .CheckSearchRegexp = chkToolReplaceSearchRegexp
        End With

        ' The target-panel index and grid are cleared together, so the two entries added next are
        ' the only ones present.
        mAppToolReplaceFormCommon.ToolReplaceTargetPanelIndex.Clear()
        gridToolReplaceTargetPanel.Rows.Clear()
        With mAppToolReplaceFormCommon
            .AddGridToolReplaceTargetPanel("HomeType", "共通設定")
            .AddGridToolReplaceTargetPanel("ScheduleType", "スケジュール設定")
        End With

        gridToolReplaceSearchResult.Rows.Clear()
        txtToolReplaceSearchString.Text = ""
        txtToolReplaceReplaceString.Text = ""
        txtToolReplaceTargetItemName.Text = ""
        chkToolReplaceSearchRegexp.Checked = False

        btnToolReplacePreview.Enabled = False
        btnToolReplaceReplace.Enabled = False


        ' Each Create call rebuilds ToolReplaceMenu. Its strip must be assigned to a grid before
        ' the next Create call, or both grids would get the result-grid menu.
        mAppToolReplaceFormCommon.CreateContextMenuOfToolReplacePanelTypeMenu()
        gridToolReplaceTargetPanel.ContextMenuStrip = mAppToolReplaceFormCommon.ToolReplaceMenu.ContextMenuStrip

        mAppToolReplaceFormCommon.CreateContextMenuOfToolReplaceSearchResultMenu()
        gridToolReplaceSearchResult.ContextMenuStrip = mAppToolReplaceFormCommon.ToolReplaceMenu.ContextMenuStrip

        ' Right-clicking a column header cancels the menu opening, so the menu only appears over
        ' rows or empty grid area.
        Dim mAddEvent = Sub(sender As Object, e As System.ComponentModel.CancelEventArgs)
                            Try
                                Dim mGrid As DataGridView = CType(CType(sender, System.Windows.Forms.ContextMenuStrip).SourceControl, DataGridView)
                                Dim myPoint As Point = mGrid.PointToClient(System.Windows.Forms.Cursor.Position)
                                Dim hitTest As DataGridView.HitTestInfo = mGrid.HitTest(myPoint.X, myPoint.Y)
                                If hitTest.Type = DataGridViewHitTestType.ColumnHeader Then
                                    e.Cancel = True
                                End If
                            Catch ex As Exception
                                ErrorMessage(ex)
                            End Try
                        End Sub
        ' One handler serves both grids, because it finds the grid through the strip's
        ' SourceControl.
        AddHandler gridToolReplaceTargetPanel.ContextMenuStrip.Opening, mAddEvent
        AddHandler gridToolReplaceSearchResult.ContextMenuStrip.Opening, mAddEvent
    End Sub


    ''' <summary>
    ''' Adds a new replace-tool node under the node the context menu was opened on. A number is
    ''' appended to the default name to make it unique, and the node is selected.
    ''' </summary>
    Private Sub btnToolReplaceListAddReplace_Click(sender As Object, e As EventArgs) Handles btnToolReplaceListAddReplace.Click
        Try
            With mTreeCtrlOfTool
                TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ToolReplace",
                                                    .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, "文字列検索・置換", True, "", Nothing),
                                                    "ToolReplace")

            End With

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

#End Region
End Class
