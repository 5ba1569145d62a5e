' Resets and edits the batch-definition part of the configuration form: the definition name, the
' error procedure, the log-output settings and a list of named local data strings.
' InitializeControlOnBatchType returns these controls to their defaults. It rebuilds the
' local-data list columns and rebinds the log combo boxes, so it must run before any values are
' loaded into them. Selecting a row in the local-data list copies that row into the editor fields.
' That copy looks up subitems by the column keys set during initialization, and checking the
' multi-line box changes the shape of the string box.
Imports BelvoRo.Control
Imports BelvoRo.Pdf

Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Imports eDocArrangement2.ModuleMain

#Disable Warning BC42105, BC42106, BC42107, BC42353, BC42354, BC42355, BC42356, BC42357, BC42358

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control fields for the batch description, error procedure, log and local-data tabs.
    ''' WithEvents lets the Handles clauses below attach to them.
    ''' </summary>
    Friend WithEvents txtBatchDescription As Windows.Forms.TextBox
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents Panel127 As Windows.Forms.Panel
    Friend WithEvents txtBatchErrorProc As Windows.Forms.TextBox
    Friend WithEvents Label94 As Windows.Forms.Label
    Friend WithEvents tabBatchLog As Windows.Forms.TabPage
    Friend WithEvents PanelBatchLogMain As Windows.Forms.Panel
    Friend WithEvents Panel21 As Windows.Forms.Panel
    Friend WithEvents txtBatchErrLogFile As Windows.Forms.TextBox
    Friend WithEvents Panel22 As Windows.Forms.Panel
    Friend WithEvents btnBatchRefErrLogFile As Windows.Forms.Button
    Friend WithEvents txtBatchLogCyclicMax As Windows.Forms.TextBox
    Friend WithEvents Label22 As Windows.Forms.Label
    Friend WithEvents lblBatchLogCyclicMax As Windows.Forms.Label
    Friend WithEvents Panel19 As Windows.Forms.Panel
    Friend WithEvents txtBatchLogFile As Windows.Forms.TextBox
    Friend WithEvents Panel20 As Windows.Forms.Panel
    Friend WithEvents btnBatchRefLogFile As Windows.Forms.Button
    Friend WithEvents cboBatchLogAppendType As Windows.Forms.ComboBox
    Friend WithEvents lblBatchLogAppendType As Windows.Forms.Label
    Friend WithEvents rdoBatchLogAppend As Windows.Forms.RadioButton
    Friend WithEvents rdoBatchLogCyclic As Windows.Forms.RadioButton
    Friend WithEvents Label23 As Windows.Forms.Label
    Friend WithEvents PanelBatchLogTop As Windows.Forms.Panel
    Friend WithEvents Label15 As Windows.Forms.Label
    Friend WithEvents cboBatchLog As Windows.Forms.ComboBox
    Friend WithEvents Label32 As Windows.Forms.Label
    Friend WithEvents BatchPanel2 As Windows.Forms.Panel
    Friend WithEvents BatchLabel1 As Windows.Forms.Label
    Friend WithEvents cboBatchLogCharSet As Windows.Forms.ComboBox
    Friend WithEvents tabLocalData As Windows.Forms.TabPage
    Friend WithEvents splLocalData As Windows.Forms.SplitContainer
    Friend WithEvents livLocalDataList As Windows.Forms.ListView
    Friend WithEvents pnlLocalData3 As Windows.Forms.Panel
    Friend WithEvents txtLocalDataString As Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike its neighbours this field is Private. Its CheckedChanged handler below decides
    ''' whether the string box accepts several lines.
    ''' </summary>
    Private WithEvents chkLocalDataMultiLine As Windows.Forms.CheckBox
    Friend WithEvents pnlLocalData2 As Windows.Forms.Panel
    Friend WithEvents txtLocalDataName As Windows.Forms.TextBox
    Friend WithEvents pnlLocalData4 As Windows.Forms.Panel
    Friend WithEvents lblLocalData3 As Windows.Forms.Label
    Friend WithEvents lblLocalData2 As Windows.Forms.Label
    Friend WithEvents pnlLocalData1 As Windows.Forms.Panel
    Friend WithEvents btnLocalDataListUp As Windows.Forms.Button
    Friend WithEvents btnLocalDataListDown As Windows.Forms.Button
    Friend WithEvents lblLocalData1 As Windows.Forms.Label
    Friend WithEvents pnlLocalData5 As Windows.Forms.Panel
    Friend WithEvents btnLocalDataAdd As Windows.Forms.Button
    Friend WithEvents btnLocalDataUpdate As Windows.Forms.Button
    Friend WithEvents btnLocalDataDelete As Windows.Forms.Button

    ' バッチ処理タイプ選択
    Private Sub InitializeControlOnBatchType(ByVal vNode As TreeNode)
        Dim ColHeader As ColumnHeader

        ' 定義名
        Me.txtBatchDescription.Text = ""

        ' ローカルデータ
        With Me.livLocalDataList
            ' Clear removes both the items and the column headers, so re-adding the three columns
            ' on each call never duplicates them.
            .Clear()

            ' The column keys Name, MultiLine and String match the keys the selection handler
            ' passes to SubItems, so they must be renamed together.
            ColHeader = .Columns.Add("名前")
            ColHeader.Name = "Name"
            ColHeader.Width = 160
            ColHeader.TextAlign = HorizontalAlignment.Left

            ColHeader = .Columns.Add("行")
            ColHeader.Name = "MultiLine"
            ColHeader.Width = 80
            ColHeader.TextAlign = HorizontalAlignment.Left

            ColHeader = .Columns.Add("文字列")
            ColHeader.Name = "String"
            ColHeader.Width = 200
            ColHeader.TextAlign = HorizontalAlignment.Left

        End With

        ' Empties the editor fields so no previous definition's local data stays visible.
        Me.txtLocalDataName.Text = ""
        Me.chkLocalDataMultiLine.Checked = False
        Me.txtLocalDataString.Text = ""

        ' ログファイル設定
        Dim arr As ArrayList = New ArrayList
        With arr
            ' Each entry is a key/label pair. The combo shows Value, the Japanese label, while
            ' SelectedValue returns Key, such as "Common".
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("None", "ログを出力しない"))
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Common", "共通ログ設定に従う"))
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("OutLog", "個別設定を行う"))
        End With
        With Me.cboBatchLog
            .DataSource = arr
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' The default is set after DataSource is assigned, because only then is there a bound
            ' item with the key "Common" to select.
            .SelectedValue = "Common"
        End With

        ' Defaults: cyclic logs capped at 500, with append mode rather than cyclic mode selected.
        Me.txtBatchLogCyclicMax.Text = "500"
        Me.rdoBatchLogAppend.Checked = True
        Me.rdoBatchLogCyclic.Checked = False
        ' Calls the cyclic radio's change handler directly, with Nothing for sender and args. This
        ' refreshes the controls tied to the log mode even when setting Checked raised no event.
        Call rdoBatchLogCyclic_CheckedChanged(Nothing, Nothing)

        Me.txtBatchErrLogFile.Text = ""
        Me.txtBatchLogFile.Text = ""

        ' The helper fills the character-set combo with two entries. BindData, given "SJIS" and
        ' the text select type, sets the initial choice.
        With New eDocArrangement2Lib.ComboBoxClass(Me.cboBatchLogCharSet)
            .AddItem("SJIS")
            .AddItem("UTF-8")
            .BindData("SJIS", eDocArrangement2Lib.ComboBoxClass.SelectType.text)
        End With

        Dim arrLogAppendType As ArrayList = New ArrayList
        With arrLogAppendType
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Day", "日単位"))
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Month", "月単位"))
            .Add(New System.Collections.Generic.KeyValuePair(Of String, String)("Year", "年単位"))
        End With
        With Me.cboBatchLogAppendType
            .DataSource = arrLogAppendType
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Appended logs default to daily units, chosen by the key "Day" rather than the shown
            ' label.
            .SelectedValue = "Day"
        End With

        Me.txtBatchErrorProc.Text = ""

        ' Fixes the split at 120 pixels, then redraws the batch tab with the reset values.
        Me.splitBatch.SplitterDistance = 120
        Me.tabBatch.Refresh()
    End Sub

    ' ローカルデータ一覧選択
    Private Sub livLocalDataList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles livLocalDataList.SelectedIndexChanged
        Try
            With Me.livLocalDataList
                ' An empty selection leaves the fields unchanged. If several rows are selected,
                ' the fields end up holding the last one.
                For Each vSelectItem As ListViewItem In .SelectedItems
                    Me.txtLocalDataName.Text = vSelectItem.Text
                    ' If a row lacks a subitem with this key, SubItems returns Nothing and .Text
                    ' throws, which the Catch below handles.
                    Me.txtLocalDataString.Text = vSelectItem.SubItems("String").Text
                    ' Only the exact text 複数行 marks a multi-line entry, and any other text clears
                    ' the box. Changing Checked also triggers the checkbox handler, which reshapes
                    ' the string box.
                    If vSelectItem.SubItems("MultiLine").Text = "複数行" Then
                        Me.chkLocalDataMultiLine.Checked = True
                    Else
                        Me.chkLocalDataMultiLine.Checked = False
                    End If
                Next
            End With
        Catch ex As Exception
            ' Errors are passed to ErrorMessage so that a failure does not escape the event
            ' handler.
            ErrorMessage(ex)
        End Try
    End Sub

    ' 複数行チェックボックスが変更された時
    Private Sub chkLocalDataMultiLine_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkLocalDataMultiLine.CheckedChanged
        ' The string box's Multiline setting follows the checkbox.
        Me.txtLocalDataString.Multiline = Me.chkLocalDataMultiLine.Checked

        If Me.txtLocalDataString.Multiline Then
            ' A vertical scroll bar is useful only in multi-line mode, so single-line mode turns
            ' scroll bars off.
            Me.txtLocalDataString.ScrollBars = ScrollBars.Vertical
        Else
            Me.txtLocalDataString.ScrollBars = ScrollBars.None
        End If
    End Sub

End Class

#Enable Warning BC42105, BC42106, BC42107, BC42353, BC42354, BC42355, BC42356, BC42357, BC42358
