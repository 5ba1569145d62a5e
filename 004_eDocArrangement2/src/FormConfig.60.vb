' Drives the sequential-number settings tab of the configuration form.
' InitializeControlOnSequentialNumberType builds the reset-rule list view and month combo, fills
' default values, and calls the radio and checkbox handlers directly so panel visibility and
' enabled state match the defaults. Four reset-rule radio buttons each reveal their own detail
' panel. Add validates that panel and appends an entry through MessageControlClass and
' ListViewMessage. Selecting an entry loads it back into the radio buttons and editors, Delete
' removes the selected entries, and the browse button picks the shared counter database file.
Imports System.IO
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.ModuleMain
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls of this tab are declared WithEvents so the Handles clauses below can bind to them.
    ''' </summary>
    Friend WithEvents tabSeqNumber As TabControl
    Friend WithEvents SeqNumPanel14 As Panel
    Friend WithEvents txtSeqNumberShareFilePath As TextBox
    Friend WithEvents chkSeqNumberShare As CheckBox
    Friend WithEvents SeqNumPanel50 As Panel
    Friend WithEvents txtSeqNumberLength As TextBox
    Friend WithEvents chkSeqNumberZeroPadding As CheckBox
    Friend WithEvents txtSeqNumberLimit As TextBox
    Friend WithEvents txtSeqNumberInit As TextBox
    Friend WithEvents txtSeqNumberStep As TextBox
    Friend WithEvents txtSeqNumber As TextBox
    Friend WithEvents splitSeqNumber As SplitContainer
    Friend WithEvents livSeqNumberReset As ListView
    Friend WithEvents txtSeqNumberLastResetDay As TextBox
    Friend WithEvents SeqNumLabel90 As Label
    Friend WithEvents SeqNumPanel51 As Panel
    Friend WithEvents btnSeqNumberAdd As Button
    Friend WithEvents btnSeqNumberDelete As Button
    Friend WithEvents SeqNumPanel17 As Panel
    Friend WithEvents SeqNumPanel57 As Panel
    Friend WithEvents PanelSeqNumberResetYear As Panel
    Friend WithEvents SeqNumPanel54 As Panel
    Friend WithEvents cboSeqNumberResetYearInMonth As ComboBox
    Friend WithEvents SeqNumLabel87 As Label
    Friend WithEvents PanelSeqNumberResetMonth As Panel
    Friend WithEvents SeqNumPanel55 As Panel
    Friend WithEvents txtSeqNumberResetMonthInDay As TextBox
    Friend WithEvents SeqNumLabel88 As Label
    Friend WithEvents PanelSeqNumberResetDesignation As Panel
    Friend WithEvents SeqNumPanel56 As Panel
    Friend WithEvents txtSeqNumberResetDesignationInDay As TextBox
    Friend WithEvents SeqNumLabel89 As Label
    Friend WithEvents SeqNumPanel7 As Panel
    Friend WithEvents rdoSeqNumberDesignation As RadioButton
    Friend WithEvents rdoSeqNumberResetDay As RadioButton
    Friend WithEvents rdoSeqNumberResetMonth As RadioButton
    Friend WithEvents rdoSeqNumberResetYear As RadioButton
    Friend WithEvents SeqNumLabel46 As Label
    Friend WithEvents SeqNumLabel85 As Label
    Friend WithEvents SeqNumPanel100 As Panel
    Friend WithEvents SeqNumLabel100 As Label

    Private Sub InitializeControlOnSequentialNumberType(vNode As TreeNode)

        Dim WithEventsObject As System.Windows.Forms.ListView = livSeqNumberReset
        With WithEventsObject
            ' Clear drops both the columns and the items, so the two columns are rebuilt from
            ' scratch on every initialization.
            .Clear()

            With .Columns.Add("単位")
                ' The column names "Unit" and "Timing" match the keys given to NameOfMessage and
                ' SetSubItemMessage in btnSeqNumberAdd_Click.
                .Name = "Unit"
                .Width = 160
                .TextAlign = HorizontalAlignment.Left
            End With

            With .Columns.Add("タイミング")
                .Name = "Timing"
                .Width = 80
                .TextAlign = HorizontalAlignment.Left
            End With
        End With

        ' Each item pairs a value key "1" to "12" with a month caption, and the default selection
        ' is bound by value key "1".
        Dim WithEventsCboSeqNumberReset As New ComboBoxClass(Me.cboSeqNumberResetYearInMonth)
        With WithEventsCboSeqNumberReset
            .AddItem("1", "1月")
            .AddItem("2", "2月")
            .AddItem("3", "3月")
            .AddItem("4", "4月")
            .AddItem("5", "5月")
            .AddItem("6", "6月")
            .AddItem("7", "7月")
            .AddItem("8", "8月")
            .AddItem("9", "9月")
            .AddItem("10", "10月")
            .AddItem("11", "11月")
            .AddItem("12", "12月")

            .BindData("1", ComboBoxClass.SelectType.selectedValue)
        End With

        ' Defaults: counter, step and initial value all start at 1, while the limit and padding
        ' length start blank.
        txtSeqNumber.Text = "1"
        txtSeqNumberStep.Text = "1"
        Me.txtSeqNumberInit.Text = "1"
        Me.txtSeqNumberLimit.Text = ""
        txtSeqNumberResetMonthInDay.Text = "1"
        chkSeqNumberZeroPadding.Checked = False
        txtSeqNumberLength.Text = ""
        chkSeqNumberShare.Checked = False
        ' The default shared file is 連番.db inside a 連番管理 folder next to the all-users ini file.
        Me.txtSeqNumberShareFilePath.Text = IO.Path.Combine(IO.Path.GetDirectoryName(gIni.IniFileNameInAllUsers), "連番管理", "連番.db")
        rdoSeqNumberResetYear.Checked = True
        ' Checked = True raises CheckedChanged only when the value actually changes, so the
        ' handler is called explicitly to show the year panel. The real button is passed because
        ' the handler casts sender to RadioButton.
        rdoSeqNumberResetYear_CheckedChanged(rdoSeqNumberResetYear, Nothing)
        ' Passing Nothing works here because both checkbox handlers read their checkbox fields
        ' rather than sender.
        chkSeqNumberShare_CheckedChanged(Nothing, Nothing)
        chkSeqNumberZeroPadding_CheckedChanged(Nothing, Nothing)
        txtSeqNumberLastResetDay.Text = ""

        ' Switches to the second tab and refreshes it before sizing the splitter, then switches
        ' back to the first tab.
        tabSeqNumber.SelectedIndex = 1
        tabSeqNumber.Refresh()
        ' SplitterDistance must lie between Panel1MinSize and the container width minus
        ' Panel2MinSize, so a container narrower than about 120 + 180 plus the splitter width
        ' throws. That exception is deliberately ignored.
        Try
            With Me.splitSeqNumber
                .Panel1MinSize = 100
                .SplitterDistance = 120
                .Panel2MinSize = 180
            End With
        Catch ex As Exception
            '処理なし
        End Try
        tabSeqNumber.SelectedIndex = 0
        tabSeqNumber.Refresh()

    End Sub

    Private Sub rdoSeqNumberResetYear_CheckedChanged(sender As Object, e As EventArgs) Handles rdoSeqNumberResetYear.CheckedChanged
        Try
            ResetPanelVisible(False)
            ' Every reset radio handler first hides all panels and then shows its own only if
            ' sender is now checked, so the event raised for the button being unchecked just
            ' hides.
            If CType(sender, RadioButton).Checked Then
                PanelSeqNumberResetYear.Visible = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub rdoSeqNumberResetMonth_CheckedChanged(sender As Object, e As EventArgs) Handles rdoSeqNumberResetMonth.CheckedChanged
        Try
            ResetPanelVisible(False)
            If CType(sender, RadioButton).Checked Then
                PanelSeqNumberResetMonth.Visible = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub rdoSeqNumberResetDay_CheckedChanged(sender As Object, e As EventArgs) Handles rdoSeqNumberResetDay.CheckedChanged
        Try
            ResetPanelVisible(False)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub rdoSeqNumberDesignation_CheckedChanged(sender As Object, e As EventArgs) Handles rdoSeqNumberDesignation.CheckedChanged
        Try
            ResetPanelVisible(False)
            If CType(sender, RadioButton).Checked Then
                Me.PanelSeqNumberResetDesignation.Visible = True
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Hides all three detail panels; the daily rule has no panel, so choosing it leaves everything
    ''' hidden.
    ''' </summary>
    Private Sub ResetPanelVisible(aValue As Boolean)
        Try
            Me.PanelSeqNumberResetYear.Visible = aValue
            Me.PanelSeqNumberResetMonth.Visible = aValue
            Me.PanelSeqNumberResetDesignation.Visible = aValue
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkSeqNumberZeroPadding_CheckedChanged(sender As Object, e As EventArgs) Handles chkSeqNumberZeroPadding.CheckedChanged
        Try
            ' SeqNumPanel50 is enabled only while zero padding is checked.
            If chkSeqNumberZeroPadding.Checked Then
                SeqNumPanel50.Enabled = True
            Else
                SeqNumPanel50.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkSeqNumberShare_CheckedChanged(sender As Object, e As EventArgs) Handles chkSeqNumberShare.CheckedChanged
        Try
            ' SeqNumPanel14 is enabled only while sharing is checked.
            If chkSeqNumberShare.Checked Then
                SeqNumPanel14.Enabled = True
            Else
                SeqNumPanel14.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnSeqNumberAdd_Click(sender As Object, e As EventArgs) Handles btnSeqNumberAdd.Click
        Try
            Dim msg As New MessageControlClass
            msg.Form = Me
            With msg
                ' Registers a ListViewMessage under group "リセット" that appends at the tail of the
                ' list, with the message text going to the "Unit" column.
                .RegisterObject("リセット", livSeqNumberReset.Name, New ListViewMessage(livSeqNumberReset, "", ListViewMessage.eListSequence.Tail, -1) With {.NameOfMessage = "Unit"})
                With CType(.GetObject("リセット", livSeqNumberReset.Name), ListViewMessage)
                    If rdoSeqNumberResetYear.Checked = True Then
                        .SetSubItemMessage("Timing", cboSeqNumberResetYearInMonth.Text)
                        ' The Unit text is the radio caption, and the key is caption plus "_" plus
                        ' timing, so April under the yearly rule gives "<caption>_4月".
                        msg.MessageOut(rdoSeqNumberResetYear.Text, "リセット", rdoSeqNumberResetYear.Text & "_" & cboSeqNumberResetYearInMonth.Text)
                    ElseIf rdoSeqNumberResetMonth.Checked = True Then
                        Dim WithEventsCnv As Integer
                        ' Rejects anything not parsing as an integer from 1 to 31, such as "0",
                        ' "32" or "abc". It shows the error through mMsg and returns before
                        ' MessageOut, so no entry is added.
                        If Int32.TryParse(txtSeqNumberResetMonthInDay.Text, WithEventsCnv) = False OrElse WithEventsCnv < 1 Or WithEventsCnv > 31 Then
                            mMsg.MessageOut("日(1～31)を入力して下さい。", "Err", "")
                            Exit Sub
                        Else
                            .SetSubItemMessage("Timing", txtSeqNumberResetMonthInDay.Text)
                            msg.MessageOut(rdoSeqNumberResetMonth.Text, "リセット", rdoSeqNumberResetMonth.Text & "_" & txtSeqNumberResetMonthInDay.Text)
                        End If
                    ElseIf rdoSeqNumberResetDay.Checked Then
                        ' The daily rule has no timing sub-item, and its key is the caption alone.
                        msg.MessageOut(rdoSeqNumberResetDay.Text, "リセット", rdoSeqNumberResetDay.Text)
                    ElseIf rdoSeqNumberDesignation.Checked = True Then
                        ' IsDate accepts any parseable date text. The value is then rewritten as a
                        ' four-digit year with two-digit month and day before use as both the
                        ' Timing text and the key suffix.
                        If IsDate(txtSeqNumberResetDesignationInDay.Text) = False Then
                            mMsg.MessageOut("yyyy/mm/ddの形式で年月日を入力して下さい。(例 2017/01/01)", "Err", "")
                            Exit Sub
                        Else
                            Dim WithEventsDate As String = CommonLibClass.FormatEx(txtSeqNumberResetDesignationInDay.Text, "yyyy/MM/dd")
                            .SetSubItemMessage("Timing", WithEventsDate)
                            msg.MessageOut(rdoSeqNumberDesignation.Text, "リセット", rdoSeqNumberDesignation.Text & "_" & WithEventsDate)
                        End If
                    End If
                End With
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub livSeqNumberReset_SelectedIndexChanged(sender As Object, e As EventArgs) Handles livSeqNumberReset.SelectedIndexChanged
        Try
            With livSeqNumberReset
                For Each value As ListViewItem In .SelectedItems
                    ' Entries reload into the editors only when their first-column text equals one
                    ' of these four captions; other text is ignored. Setting Checked raises the
                    ' matching radio handler, which shows the right panel. With several items
                    ' selected, the last one wins.
                    Select Case value.Text
                        Case "年毎"
                            rdoSeqNumberResetYear.Checked = True
                            cboSeqNumberResetYearInMonth.Text = value.SubItems.Item("Timing").Text
                        Case "月毎"
                            rdoSeqNumberResetMonth.Checked = True
                            txtSeqNumberResetMonthInDay.Text = value.SubItems.Item("Timing").Text
                        Case "日毎"
                            rdoSeqNumberResetDay.Checked = True
                        Case "指定日"
                            rdoSeqNumberDesignation.Checked = True
                            txtSeqNumberResetDesignationInDay.Text = value.SubItems.Item("Timing").Text
                    End Select
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every currently selected entry from the reset list.
    ''' </summary>
    Private Sub btnSeqNumberDelete_Click(sender As Object, e As EventArgs) Handles btnSeqNumberDelete.Click
        Try
            With livSeqNumberReset
                For Each value As ListViewItem In .SelectedItems
                    .Items.Remove(value)
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub


    Private Sub btnSeqNumberRefFileTo_Click(sender As Object, e As EventArgs) Handles btnSeqNumberRefFileTo.Click
        Try
            'リンク先ファイル選択初期ディレクトリ
            Dim WithEventsRefFilePath As String
            Dim WithEventsInitDir As String

            WithEventsInitDir = ""
            ' ParseMacro expands the current path text before taking its directory. Any failure
            ' leaves the start folder empty instead of aborting the browse.
            Try
                WithEventsInitDir = Path.GetDirectoryName(ParseMacro(txtSeqNumberShareFilePath.Text))
            Catch ex As Exception
            End Try

            If WithEventsInitDir <> "" AndAlso Directory.Exists(WithEventsInitDir) Then
                WithEventsRefFilePath = WithEventsInitDir
            Else
                ' Falls back to a 連番 folder beside the ini file and creates it. CreateDirectory
                ' does nothing if the folder already exists.
                WithEventsRefFilePath = Path.Combine(Path.GetDirectoryName(gIni.IniFileName), "連番")
                Call Directory.CreateDirectory(WithEventsRefFilePath)
            End If
            ' Opens the file picker in the chosen folder, with 連番.db as the default name and *.db
            ' as the filter, writing the result into the share path text box.
            SelectFile(txtSeqNumberShareFilePath, WithEventsRefFilePath, "連番.db", "DBファイル(*.db;)|*.db;")
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
End Class
