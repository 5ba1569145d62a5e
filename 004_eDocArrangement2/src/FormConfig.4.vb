' Handles the configuration form's events for the multi-line data list and the batch log settings.
' The add/update handler checks the typed name against the list's item keys. It then builds a
' ListViewMessage through a new MessageControlClass to write the row. The delete, up and down
' handlers act on the same list. The log handlers switch which controls and panels are visible
' from the radio buttons and the log-type combo, and open a file dialog for the log paths. Each
' handler passes any exception to ErrorMessage.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message control used here only to show validation errors; the row itself is written through
    ''' a local instance.
    ''' </summary>
    Private WithEvents mMsg As MessageControlClass
#Region "複数行データ"

    ''' <summary>処理名：複数行データ。[追加ボタン]クリック</summary>
    ''' <param name="sender">処理オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub btnLocalDataAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnLocalDataAdd.Click, btnLocalDataUpdate.Click

        ' One handler serves both the add and update buttons, and the mode is chosen from the
        ' clicked button's caption. If either caption becomes anything other than 追加 or 変更, that
        ' button's key check is skipped.
        Try

            'メッセージコントロールに登録
            Dim msg As New MessageControlClass

            If Me.txtLocalDataName.Text = "" Then

               mMsg.MessageOut( _
                 "名前を入力してください。" _
                 , "Err", "")
                Exit Sub
            End If

            ' Names are matched with Items.ContainsKey, that is, against each item's Name key. So
            ' adding "A" is refused when a row keyed "A" exists, while updating requires that key
            ' to exist.
            If DirectCast(sender, System.Windows.Forms.Button).Text = "追加" AndAlso _
                    livLocalDataList.Items.ContainsKey(Me.txtLocalDataName.Text) Then
                mMsg.MessageOut( _
                 "既に使用されている名前です。" _
                 , "Err", "")
                Exit Sub
            End If

            ' 変更時 If 文追加
            If DirectCast(sender, System.Windows.Forms.Button).Text = "変更" AndAlso _
                    Not livLocalDataList.Items.ContainsKey(Me.txtLocalDataName.Text) Then

                mMsg.MessageOut( _
                 "名前が見つかりません。追加してください。" _
                 , "Err", "")
                Exit Sub
            End If

            '登録
            msg.Form = Me

            ' The ListViewMessage takes its item key from the Name value. The MultiLine and String
            ' sub-items are set before MessageOut writes the row under the typed name.
            msg.RegisterObject("LocalData", livLocalDataList.Name, New ListViewMessage(livLocalDataList) With {.NameOfMessage = "Name"})
            With CType(msg.GetObject("LocalData", livLocalDataList.Name), ListViewMessage)

                ' The checkbox is stored as display text, 複数行 when checked and 1行 otherwise, not
                ' as a Boolean.
                If Me.chkLocalDataMultiLine.Checked Then
                    .SetSubItemMessage("MultiLine", "複数行")
                Else
                    .SetSubItemMessage("MultiLine", "1行")
                End If

                .SetSubItemMessage("String", Me.txtLocalDataString.Text)
            End With

            'メッセージ出力
            msg.MessageOut(Me.txtLocalDataName.Text, "LocalData", Me.txtLocalDataName.Text)

        Catch ex As Exception


            ErrorMessage(ex)

        End Try

    End Sub

    ''' <summary>処理名：複数行データ。[削除ボタン]クリック</summary>
    ''' <param name="sender">処理オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub btnLocalDataDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnLocalDataDelete.Click
        Try
            ' Removes the selected rows with no confirmation; with nothing selected the list is
            ' left unchanged.
            With Me.livLocalDataList

                '選択項目削除
                For Each lsv As ListViewItem In .SelectedItems

                    '削除
                    .Items.Remove(lsv)

                Next

            End With

        Catch ex As Exception

            ErrorMessage(ex)

        End Try
    End Sub

    ''' <summary>処理名：複数行データ。[上へ移動]クリック</summary>
    ''' <param name="sender">処理オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub btnLocalDataListUp_Click(sender As System.Object, e As System.EventArgs) Handles btnLocalDataListUp.Click

        Try
            ' Moving the row is left to the mTreeCtrl helper, given this list view.
            Me.mTreeCtrl.ListViewItemUp(Me.livLocalDataList)

        Catch ex As Exception

            ErrorMessage(ex)

        End Try

    End Sub

    ''' <summary>処理名：複数行データ。[下へ移動]</summary>
    ''' <param name="sender">処理オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub btnLocalDataListDown_Click(sender As System.Object, e As System.EventArgs) Handles btnLocalDataListDown.Click

        Try
            ' Same helper as the up button, moving within this list view in the other direction.
            Me.mTreeCtrl.ListViewItemDown(Me.livLocalDataList)

        Catch ex As Exception

            ErrorMessage(ex)

        End Try

    End Sub


#End Region
#Region "ログ・バッチログ"
    ''' <summary>
    ''' Only the cyclic button's event is handled. Checking either radio button of the pair unchecks
    ''' the other, so this event fires on both switches, and each branch sets the opposite
    ''' visibility. If neither is checked, nothing changes.
    ''' </summary>
    Private Sub rdoBatchLogCyclic_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoBatchLogCyclic.CheckedChanged

        Try

            If Me.rdoBatchLogCyclic.Checked Then

                Me.txtBatchLogCyclicMax.Visible = True
                Me.lblBatchLogCyclicMax.Visible = True

                Me.cboBatchLogAppendType.Visible = False
                Me.lblBatchLogAppendType.Visible = False
            End If

            If Me.rdoBatchLogAppend.Checked Then

                Me.txtBatchLogCyclicMax.Visible = False
                Me.lblBatchLogCyclicMax.Visible = False

                Me.cboBatchLogAppendType.Visible = True
                Me.lblBatchLogAppendType.Visible = True
            End If

        Catch ex As Exception

            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub cboBatchLog_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboBatchLog.SelectedIndexChanged

        Try

            ' The panel is hidden first, so any value other than OutLog leaves it hidden. This
            ' covers None, Common, an unknown value or no selection. For example, choosing OutLog
            ' shows it, and choosing Common afterwards hides it again.
            Me.PanelBatchLogMain.Visible = False
            With Me.cboBatchLog

                If Not .SelectedValue Is Nothing Then

                    Select Case .SelectedValue.ToString

                        Case "None"

                            Me.PanelBatchLogMain.Visible = False

                        Case "Common"

                            Me.PanelBatchLogMain.Visible = False

                        Case "OutLog"

                            Me.PanelBatchLogMain.Visible = True

                    End Select

                End If

            End With

        Catch ex As Exception

            ErrorMessage(ex)

        End Try

    End Sub


    Private Sub btnBatchRefLogFile_Click(sender As System.Object, e As System.EventArgs) Handles btnBatchRefLogFile.Click

        ' Passes the batch log text box and Log.txt as the proposed file name to LogFileDialog.
        Try

            '--- save dialog ---
            Call LogFileDialog(Me.txtBatchLogFile, _
                               "Log.txt")

        Catch ex As Exception

            ErrorMessage(ex)

        End Try
    End Sub

    Private Sub btnBatchRefErrLogFile_Click(sender As System.Object, e As System.EventArgs) Handles btnBatchRefErrLogFile.Click

        ' Same as the log file button, but for the error log text box with ErrorLog.txt proposed.
        Try

            '--- ファイルダイアログ ---
            Call LogFileDialog(Me.txtBatchErrLogFile, _
                               "ErrorLog.txt")

        Catch ex As Exception

            ErrorMessage(ex)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Forces a redraw of the tab control whenever it is resized, so its contents repaint at the
    ''' new size.
    ''' </summary>
    Private Sub tabBatchMain_Resize(sender As System.Object, e As System.EventArgs) _
        Handles tabBatchMain.Resize

        'TABコントロールのリサイズ
        Me.tabBatchMain.Refresh()
    End Sub

    ''' <summary>
    ''' Same redraw on resize for the log tab control.
    ''' </summary>
    Private Sub tabBatchLog_Resize(sender As System.Object, e As System.EventArgs) _
         Handles tabBatchLog.Resize

        'TABコントロールのリサイズ
        Me.tabBatchLog.Refresh()
    End Sub


End Class
