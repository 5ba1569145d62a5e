' Drives the "read text" settings page of FormConfig: it fills the page's combo boxes and
' skip-condition list with defaults, turns inputs on or off to match the chosen file type and the
' separate-count checkbox, and edits the list of skip conditions. InitializeControlOnReadTextType
' sets up the defaults. The file-type and checkbox handlers then keep the enabled state
' consistent. The skip-list handlers move values between the edit fields and livReadTextSkipList
' through the sub-item keys Sign, Value, ItemType and Operation, so those keys must match in both
' directions. Exceptions in most handlers go to ErrorMessage rather than propagating.
Option Explicit On

Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel62 As System.Windows.Forms.Panel
    Friend WithEvents txtReadTextInputFile As System.Windows.Forms.TextBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label

#Region " 読み込みタイプ(Read Text Type) "

    Private Sub cboReadTextFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReadTextFileType.SelectedIndexChanged
        With Me.cboReadTextFileType
            ' With no selection, SelectedValue is Nothing and calling ToString on it would throw,
            ' so nothing changes while the index is -1.
            If .SelectedIndex >= 0 Then

                ' The comparison uses the bound Key, not the displayed label. For "Plain", the
                ' header line, quote handling, separation inputs and every control on the skip tab
                ' are disabled.
                If .SelectedValue.ToString = "Plain" Then
                    '抽出文書種タイプの選択によりプレーンテキストファイルが選択された場合に入力不可とする
                    Me.txtReadTextHeaderLine.Enabled = False
                    Me.cboReadTextQuartProcType.Enabled = False
                    Me.chkReadTextSeparateCheck.Enabled = False
                    Me.txtReadTextSeparateCount.Enabled = False
                    Me.lblReadTextHeaderLine.Enabled = False
                    Me.lblReadTextQuartProcType.Enabled = False
                    Me.lblReadTextSeparateCount.Enabled = False
                    For Each vControl As Control In TabReadTextSkip.Controls
                        vControl.Enabled = False
                    Next
                Else
                    '抽出文書種タイプの選択によりプレーンテキストファイル以外が選択された場合に入力可とする
                    Me.txtReadTextHeaderLine.Enabled = True
                    Me.cboReadTextQuartProcType.Enabled = True
                    Me.chkReadTextSeparateCheck.Enabled = True
                    ' The count box and its label follow the checkbox instead of being forced on.
                    ' Switching back from Plain therefore respects an unchecked box, the same rule
                    ' chkReadTextSeparateCheck_CheckedChanged applies.
                    Me.txtReadTextSeparateCount.Enabled = Me.chkReadTextSeparateCheck.Checked
                    Me.lblReadTextHeaderLine.Enabled = True
                    Me.lblReadTextQuartProcType.Enabled = True
                    Me.lblReadTextSeparateCount.Enabled = Me.chkReadTextSeparateCheck.Checked
                    ' Every control on the skip tab is re-enabled, whatever state it had before
                    ' Plain was chosen.
                    For Each vControl As Control In TabReadTextSkip.Controls
                        vControl.Enabled = True
                    Next
                End If

            End If
        End With

    End Sub

    Private Sub chkReadTextSeparateCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReadTextSeparateCheck.CheckedChanged
        Try
            With Me
                ' The count box and its label are enabled exactly when the checkbox is checked.
                ' InitializeControlOnReadTextType also calls this handler directly, so the rule
                ' has a single place.
                If .chkReadTextSeparateCheck.Checked = True Then
                    .txtReadTextSeparateCount.Enabled = True
                    .lblReadTextSeparateCount.Enabled = True
                Else
                    .txtReadTextSeparateCount.Enabled = False
                    .lblReadTextSeparateCount.Enabled = False
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

#End Region

#Region " 読み飛ばし項目(読飛・スキップ(Skip read)) "

    Private Sub livReadTextSkipList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles livReadTextSkipList.SelectedIndexChanged
        Try
            With Me
                With .livReadTextSkipList
                    ' Each selected row is copied into the edit fields, so with several rows
                    ' selected the last one wins. If a row lacks one of the named sub-items, the
                    ' lookup returns Nothing and reading Text throws; ErrorMessage reports it.
                    For Each vItem As ListViewItem In .SelectedItems
                        Me.txtReadTextSkipItemName.Text = vItem.Text
                        Me.cboReadTextSkipSign.Text = vItem.SubItems("Sign").Text
                        Me.txtReadTextSkipItemValue.Text = vItem.SubItems("Value").Text
                        Me.cboReadTextSkipItemType.Text = vItem.SubItems("ItemType").Text
                        Me.cboReadTextSkipOperation.Text = vItem.SubItems("Operation").Text
                    Next
                End With
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnReadTextSkipAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadTextSkipAdd.Click
        Try
            With Me
                '空白の場合はエラーとする
                If .txtReadTextSkipItemName.Text = "" Then
                    Me.mMsg.MessageOut("項目名又は番号を入力してください。", "Err", "")
                    Exit Sub
                End If

                ' A fresh MessageControlClass is bound to this form. A ListViewMessage for the
                ' skip list is registered under the group "読み飛ばし条件" and the list's Name, then
                ' fetched back by that same pair so its sub-items can be set before MessageOut.
                Dim vMsg As New MessageControlClass With {
                    .Form = Me
                }
                '一覧取込
                Dim vList As New ListViewMessage(.livReadTextSkipList, "", ListViewMessage.eListSequence.Tail, -1) With {
                    .NameOfMessage = "Name"
                }
                vMsg.RegisterObject("読み飛ばし条件", .livReadTextSkipList.Name, vList)

                With DirectCast(vMsg.GetObject("読み飛ばし条件", .livReadTextSkipList.Name), ListViewMessage)
                    ' The combos' Text is stored, which is the displayed label and not the Key.
                    ' For example, choosing "And" stores "AND", and the selection handler later
                    ' writes "AND" back into the combo Text.
                    .SetSubItemMessage("ItemType", Me.cboReadTextSkipItemType.Text)
                    .SetSubItemMessage("Sign", Me.cboReadTextSkipSign.Text)
                    .SetSubItemMessage("Value", Me.txtReadTextSkipItemValue.Text)
                    .SetSubItemMessage("Operation", Me.cboReadTextSkipOperation.Text)
                End With
                ' The item name is passed both as the message text and as the last argument, and
                ' the group matches the one used for registration.
                vMsg.MessageOut(.txtReadTextSkipItemName.Text, "読み飛ばし条件", .txtReadTextSkipItemName.Text)
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnReadTextSkipDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadTextSkipDelete.Click
        Try
            With Me
                With .livReadTextSkipList
                    For Each vItem As ListViewItem In .SelectedItems
                        .Items.Remove(vItem)
                    Next
                End With
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forces a repaint of the tab page whenever it is resized; the two handlers below do the same
    ''' for the other tab pages.
    ''' </summary>
    Private Sub TabReadText_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabReadText.Resize
        Me.TabReadText.Refresh()
    End Sub

    Private Sub TabReadTextMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabReadTextMain.Resize
        Me.TabReadTextMain.Refresh()
    End Sub

    Private Sub TabReadTextSkip_Resize(sender As System.Object, e As System.EventArgs) Handles TabReadTextSkip.Resize
        Me.TabReadTextSkip.Refresh()
    End Sub

    Private Sub btnReadTextSkipUp_Click(ByVal sender As System.Object, e As System.EventArgs) Handles btnReadTextSkipUp.Click
        Try
            With Me
                ' Moving the selected row is delegated to mTreeCtrl; any exception is reported
                ' through ErrorMessage.
                Me.mTreeCtrl.ListViewItemUp(.livReadTextSkipList)
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnReadTextSkipDown_Click(ByVal sender As Object, e As System.EventArgs) Handles btnReadTextSkipDown.Click
        Try
            With Me
                Me.mTreeCtrl.ListViewItemDown(.livReadTextSkipList)
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' 読み込みタイプ(Read Text Type)の入力エリアの初期化
    ''' </summary>
    Private Sub InitializeControlOnReadTextType(ByVal vNode As TreeNode)

        ' The input file defaults to this template expression, stored as literal text.
        Me.txtReadTextInputFile.Text = "{%GET(FullPathFileName)}"

        '------------------------------------------------------------------------------------------
        'ファイル形式
        '------------------------------------------------------------------------------------------
        Dim List0 As New ArrayList
        ' Each combo binds an ArrayList of KeyValuePair, showing Value and returning Key. The
        ' handlers compare Keys such as "Plain".
        List0.Add(New KeyValuePair(Of String, String)("Csv", "CSVファイル"))
        List0.Add(New KeyValuePair(Of String, String)("Tab", "Tab区切りファイル"))
        List0.Add(New KeyValuePair(Of String, String)("Plain", "プレーンテキストファイル"))
        With Me.cboReadTextFileType
            .DataSource = List0
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Defaulting to "Csv" leaves the file-type handler on the non-plain branch, so header
            ' and quote inputs start enabled.
            .SelectedValue = "Csv"
        End With

        '------------------------------------------------------------------------------------------
        'クオートの処理
        '------------------------------------------------------------------------------------------
        Dim List1 As New ArrayList
        List1.Add(New KeyValuePair(Of String, String)("None", "処理しない"))
        List1.Add(New KeyValuePair(Of String, String)("Full", "完全"))
        With Me.cboReadTextQuartProcType
            .DataSource = List1
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "Full"
        End With

        Me.txtReadTextHeaderLine.Text = "0"
        Me.txtReadTextDataLine.Text = "1"
        Me.txtReadTextSeparateCount.Text = "0"
        Me.chkReadTextSeparateCheck.Checked = False
        ' The handler is called directly because assigning False to an already unchecked box
        ' raises no CheckedChanged. The count box and label are still brought in line with the
        ' checkbox. The handler ignores its arguments, so Nothing is passed.
        chkReadTextSeparateCheck_CheckedChanged(Nothing, Nothing)

        With Me.livReadTextSkipList
            ' Clear removes columns as well as rows, so repeated initialization does not stack
            ' duplicate columns.
            .Clear()
            Dim vColumn0 As ColumnHeader = .Columns.Add("項目名又は番号")
            ' Column Names use the same keys as the sub-items read in
            ' livReadTextSkipList_SelectedIndexChanged.
            vColumn0.Name = "Name"
            vColumn0.Width = 80
            vColumn0.TextAlign = HorizontalAlignment.Left

            Dim vColumnX As ColumnHeader = .Columns.Add("タイプ")
            vColumnX.Name = "ItemType"
            vColumnX.Width = 80
            vColumnX.TextAlign = HorizontalAlignment.Left

            Dim vColumn1 As ColumnHeader = .Columns.Add("比較式")
            vColumn1.Name = "Sign"
            vColumn1.Width = 80
            vColumn1.TextAlign = HorizontalAlignment.Left

            Dim vColumn2 As ColumnHeader = .Columns.Add("値")
            vColumn2.Name = "Value"
            vColumn2.Width = 80
            vColumn2.TextAlign = HorizontalAlignment.Left

            Dim vColumn3 As ColumnHeader = .Columns.Add("条件")
            vColumn3.Name = "Operation"
            vColumn3.Width = 80
            vColumn3.TextAlign = HorizontalAlignment.Left
        End With

        '比較式
        Dim List2 As New ArrayList
        ' The comparison sign offers "=" and "Not=", with "=" selected by default.
        List2.Add(New KeyValuePair(Of String, String)("=", "="))
        List2.Add(New KeyValuePair(Of String, String)("Not=", "Not="))
        With Me.cboReadTextSkipSign
            .DataSource = List2
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "="
        End With

        Dim ListItem As New ArrayList
        ' The item type chooses whether a skip condition names a field ("Name") or a position
        ' ("Number"); "Name" is the default.
        ListItem.Add(New KeyValuePair(Of String, String)("Name", "項目名"))
        ListItem.Add(New KeyValuePair(Of String, String)("Number", "番号"))
        With Me.cboReadTextSkipItemType
            .DataSource = ListItem
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "Name"
        End With

        Dim List3 As New ArrayList
        ' The operation chooses how conditions combine, AND or OR, with "And" as the default.
        List3.Add(New KeyValuePair(Of String, String)("And", "AND"))
        List3.Add(New KeyValuePair(Of String, String)("Or", "OR"))
        With Me.cboReadTextSkipOperation
            .DataSource = List3
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "And"
        End With

        ' The behavior combo is filled through ComboBoxClass instead of a direct DataSource, with
        ' "Skip" selected by default.
        Dim vComboBoxClass As New ComboBoxClass(Me.cboReadTextSkipBehavior)
        vComboBoxClass.AddItem("Skip", "読み飛ばす")
        vComboBoxClass.AddItem("Read", "読み込む")
        vComboBoxClass.BindData("Skip", ComboBoxClass.SelectType.selectedValue)

        Dim List4 As New ArrayList
        ' For every encoding the Key equals the label, and "SJIS" is the default.
        List4.Add(New KeyValuePair(Of String, String)("SJIS", "SJIS"))
        List4.Add(New KeyValuePair(Of String, String)("UTF-8", "UTF-8"))
        List4.Add(New KeyValuePair(Of String, String)("UTF-16", "UTF-16"))
        List4.Add(New KeyValuePair(Of String, String)("UTF-16BE", "UTF-16BE"))
        List4.Add(New KeyValuePair(Of String, String)("EUC", "EUC"))
        List4.Add(New KeyValuePair(Of String, String)("JIS", "JIS"))
        List4.Add(New KeyValuePair(Of String, String)("自動判別", "自動判別"))
        With Me.cboReadTextEncoding
            .DataSource = List4
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "SJIS"
        End With

        '再表示
        Me.TabReadText.Refresh()

    End Sub

End Class
