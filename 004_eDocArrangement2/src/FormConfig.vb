' Edits the archive (zip) part of the configuration form. The user builds a list of search
' targets, each a folder and a file pattern with three yes/no flags, and picks a save file, an
' encryption mode and a text encoding. The add handler writes each target into the list view
' through a ListViewMessage under the names Folder, File, UnderFolder, WithOutFile and
' WithOutSearchFolder. The selection handler reads those same names back into the inputs.
' InitializeControlOnArchiveType creates the columns with these names and resets every input, then
' calls the two dependent handlers so enabled states and labels match the defaults.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelArchive As System.Windows.Forms.Panel
    Friend WithEvents Panel117 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel122 As System.Windows.Forms.Panel
    Friend WithEvents livArchiveTarget As System.Windows.Forms.ListView
    Friend WithEvents Panel119 As System.Windows.Forms.Panel
    Friend WithEvents Panel120 As System.Windows.Forms.Panel
    Friend WithEvents txtArchiveTargetFolder As System.Windows.Forms.TextBox
    Friend WithEvents Panel121 As System.Windows.Forms.Panel
    Friend WithEvents btnArchiveTargetFolderRef As System.Windows.Forms.Button
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Panel118 As System.Windows.Forms.Panel
    Friend WithEvents txtArchiveTargetFile As System.Windows.Forms.TextBox
    Friend WithEvents lblArchiveTargetFile As System.Windows.Forms.Label
    Friend WithEvents Panel129 As System.Windows.Forms.Panel
    Private WithEvents chkArchiveWithOutFile As System.Windows.Forms.CheckBox
    Private WithEvents chkArchiveTargetLowerFolder As System.Windows.Forms.CheckBox
    Friend WithEvents Panel123 As System.Windows.Forms.Panel
    Friend WithEvents btnArchiveTargetDel As System.Windows.Forms.Button
    Friend WithEvents btnArchiveTargetAdd As System.Windows.Forms.Button
    Friend WithEvents Panel124 As System.Windows.Forms.Panel
    Friend WithEvents Panel125 As System.Windows.Forms.Panel
    Friend WithEvents txtArchiveSaveFile As System.Windows.Forms.TextBox
    Friend WithEvents Panel126 As System.Windows.Forms.Panel
    Friend WithEvents btnArchiveSaveFileRef As System.Windows.Forms.Button
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Panel106 As System.Windows.Forms.Panel
    Friend WithEvents Panel110 As System.Windows.Forms.Panel
    Friend WithEvents txtArchivePassword As System.Windows.Forms.TextBox
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Panel109 As System.Windows.Forms.Panel
    Friend WithEvents cboArchiveEncryption As System.Windows.Forms.ComboBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Private WithEvents chkArchiveEmptyFolder As System.Windows.Forms.CheckBox
    Private WithEvents chkArchiveFileWriteLog As System.Windows.Forms.CheckBox
    Friend WithEvents Label89 As System.Windows.Forms.Label

    Friend WithEvents ArchivePanel1 As System.Windows.Forms.Panel
    Friend WithEvents cboArchiveEncoding As System.Windows.Forms.ComboBox
    Friend WithEvents ArchiveLabel1 As System.Windows.Forms.Label
    Private WithEvents chkArchiveWithOutSearchFolder As System.Windows.Forms.CheckBox

    Private Shared ReadOnly mSequentialNumberListKey As String = "SequentialNumberList"
    ''' <summary>
    ''' Wraps the key in the \Home\ prefix and a trailing backslash, giving
    ''' "\Home\SequentialNumberList\".
    ''' </summary>
    Private Shared ReadOnly mSequentialNumberListFullPathKey As String = "\Home\" & mSequentialNumberListKey & "\"
    'データベース設定用のRegistoリストキー
    Private Shared ReadOnly mDatabaseListFullPathKey As String = "\Home\DatabaseList\"
    '連番設定のImportCSV名
    Private Shared ReadOnly mSequentialNumberImportExportName As String = "eDocArrangement2_連番設定"

    ''' <summary>
    ''' Passes the folder text box to the shared SelectFolder helper, which fills it in.
    ''' </summary>
    Private Sub btnArchiveTargetFolderRef_Click(sender As Object, e As EventArgs) Handles btnArchiveTargetFolderRef.Click
        SelectFolder(txtArchiveTargetFolder)
    End Sub

    Private Sub btnArchiveTargetAdd_Click(sender As Object, e As EventArgs) Handles btnArchiveTargetAdd.Click
        Try
            ' Both the folder and the file name must be filled in; if either is empty, a message
            ' is shown and no row is added.
            If txtArchiveTargetFolder.Text = "" Then
                mMsg.MessageOut("対象フォルダを入力してください。", "Err", "")
                Return
            End If

            If txtArchiveTargetFile.Text = "" Then
                mMsg.MessageOut("ファイル名を入力してください。", "Err", "")
                Return
            End If

            ' A message controller bound to this form registers a ListViewMessage for the target
            ' list under the group "ファイル検索". New rows go at the tail, and the row's main text is
            ' named "Folder".
            Dim vMsg As New MessageControlClass With {.Form = Me}
            With vMsg
                .RegisterObject("ファイル検索", livArchiveTarget.Name, New ListViewMessage(livArchiveTarget, "", ListViewMessage.eListSequence.Tail, -1) With {.NameOfMessage = "Folder"})

                ' Each of the three With blocks fetches the same registered ListViewMessage, sets
                ' File to the same text and adds one flag sub-item, so the single row written at
                ' the end carries all three flags.
                With CType(vMsg.GetObject("ファイル検索", livArchiveTarget.Name), ListViewMessage)
                    .SetSubItemMessage("File", txtArchiveTargetFile.Text)
                    If chkArchiveTargetLowerFolder.Checked = True Then
                        ' The strings "する" and "しない" must stay exactly as written, because the
                        ' selection handler compares against "する" to restore the check box.
                        .SetSubItemMessage("UnderFolder", "する")
                    Else
                        .SetSubItemMessage("UnderFolder", "しない")
                    End If
                End With

                With CType(vMsg.GetObject("ファイル検索", livArchiveTarget.Name), ListViewMessage)
                    .SetSubItemMessage("File", txtArchiveTargetFile.Text)
                    If chkArchiveWithOutFile.Checked = True Then
                        .SetSubItemMessage("WithOutFile", "する")
                    Else
                        .SetSubItemMessage("WithOutFile", "しない")
                    End If
                End With

                With CType(vMsg.GetObject("ファイル検索", livArchiveTarget.Name), ListViewMessage)
                    .SetSubItemMessage("File", txtArchiveTargetFile.Text)
                    If chkArchiveWithOutSearchFolder.Checked = True Then
                        ' The meaning is inverted here: checked stores "含めない" (exclude the search
                        ' folder) and unchecked stores "含む". The selection handler maps "含めない"
                        ' back to checked.
                        .SetSubItemMessage("WithOutSearchFolder", "含めない")
                    Else
                        .SetSubItemMessage("WithOutSearchFolder", "含む")
                    End If
                End With

                ' The folder text becomes the row's main text, which the selection handler reads
                ' back as the folder. The third argument joins folder and file, e.g. "C:\Docs" and
                ' "*.pdf" give "C:\Docs\*.pdf".
                .MessageOut(txtArchiveTargetFolder.Text, "ファイル検索", txtArchiveTargetFolder.Text & "\" & txtArchiveTargetFile.Text)
            End With

        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub
    Private Sub btnArchiveTargetDel_Click(sender As Object, e As EventArgs) Handles btnArchiveTargetDel.Click
        Try
            With livArchiveTarget
                ' Removes every selected target row from the list.
                For Each lvitem As ListViewItem In .SelectedItems
                    .Items.Remove(lvitem)
                Next
            End With
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
            Return
        End Try
    End Sub

    Private Sub livArchiveTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles livArchiveTarget.SelectedIndexChanged
        Try
            With livArchiveTarget
                ' Copies the selected row's values back into the inputs. If several rows are
                ' selected, the last one processed is what stays in the inputs.
                For Each lvitem As ListViewItem In .SelectedItems
                    txtArchiveTargetFolder.Text = lvitem.Text
                    txtArchiveTargetFile.Text = lvitem.SubItems("File").Text
                    ' Any text other than "する", including a blank, leaves the box unchecked.
                    If lvitem.SubItems("UnderFolder").Text = "する" Then
                        chkArchiveTargetLowerFolder.Checked = True
                    Else
                        chkArchiveTargetLowerFolder.Checked = False
                    End If
                    If lvitem.SubItems("WithOutFile").Text = "する" Then
                        chkArchiveWithOutFile.Checked = True
                    Else
                        chkArchiveWithOutFile.Checked = False
                    End If
                    ' Rows that have no WithOutSearchFolder sub-item fall back to unchecked, which
                    ' means the search folder is included.
                    If lvitem.SubItems("WithOutSearchFolder") Is Nothing Then
                        '旧実装の場合は含める
                        chkArchiveWithOutSearchFolder.Checked = False
                    ElseIf lvitem.SubItems("WithOutSearchFolder").Text = "含めない" Then
                        chkArchiveWithOutSearchFolder.Checked = True
                    Else
                        chkArchiveWithOutSearchFolder.Checked = False
                    End If
                Next
            End With
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
            Return
        End Try
    End Sub

    Private Sub btnArchiveSaveFileRef_Click(sender As Object, e As EventArgs) Handles btnArchiveSaveFileRef.Click
        Try
            Dim SaveDialog As New SaveFileDialog()
            ' Offers zip files first, with all files as a second choice, and preselects the zip
            ' filter (FilterIndex is 1-based).
            SaveDialog.Filter = "圧縮ファイル(*.zip)|*.zip|すべてのファイル(*.*)|*.*"
            SaveDialog.FilterIndex = 1

            Dim vStr As String = SaveFile(SaveDialog)
            ' An empty result from SaveFile leaves the current save path unchanged.
            If vStr.Length > 0 Then
                txtArchiveSaveFile.Text = vStr
            End If
        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub
    Private Sub cboArchiveEncryption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboArchiveEncryption.SelectedIndexChanged
        Try
            ' The password box starts disabled, so a null selection, or the "None" key, leaves it
            ' locked.
            txtArchivePassword.Enabled = False
            With cboArchiveEncryption
                If .SelectedValue IsNot Nothing Then
                    ' Compares against the Key ("None"), not the displayed text "なし", because
                    ' ValueMember is set to Key.
                    If .SelectedValue.ToString <> "None" Then
                        '暗号化なし以外 パスワード入力可能
                        txtArchivePassword.Enabled = True
                    End If
                End If
            End With

        Catch ex As Exception
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub
    Private Sub chkArchiveWithOutFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkArchiveWithOutFile.CheckedChanged
        ' Archiving folders only forces empty folders to be kept and locks that box. The label
        ' then asks for a folder name instead of a file name.
        If chkArchiveWithOutFile.Checked = True Then
            chkArchiveEmptyFolder.Checked = True
            chkArchiveEmptyFolder.Enabled = False
            lblArchiveTargetFile.Text = "フォルダ名"
        Else
            ' Unchecking re-enables the empty-folder box but keeps its current checked state,
            ' which stays True from the previous branch.
            chkArchiveEmptyFolder.Enabled = True
            lblArchiveTargetFile.Text = "ファイル名"
        End If
    End Sub

    Private Sub InitializeControlOnArchiveType(ByVal vNode As TreeNode)
        ' ListView.Clear drops the columns as well as the items, so the columns are rebuilt on
        ' every call and never duplicated.
        livArchiveTarget.Clear()

        ' Each column's Name is the key that the add and selection handlers use to reach
        ' sub-items, so renaming one breaks both handlers.
        With livArchiveTarget.Columns.Add("フォルダ名")
            .Name = "Folder"
            .Width = 220
            .TextAlign = HorizontalAlignment.Left
        End With

        With livArchiveTarget.Columns.Add("ファイル名")
            .Name = "File"
            .Width = 120
            .TextAlign = HorizontalAlignment.Left
        End With

        With livArchiveTarget.Columns.Add("下位フォルダ検索")
            .Name = "UnderFolder"
            .Width = 120
            .TextAlign = HorizontalAlignment.Left
        End With

        With livArchiveTarget.Columns.Add("フォルダのみ対象")
            .Name = "WithOutFile"
            .Width = 120
            .TextAlign = HorizontalAlignment.Left
        End With

        With livArchiveTarget.Columns.Add("対象フォルダ")
            .Name = "WithOutSearchFolder"
            .Width = 120
            .TextAlign = HorizontalAlignment.Left
        End With

        txtArchiveTargetFile.Text = ""
        txtArchiveTargetFolder.Text = ""
        txtArchiveSaveFile.Text = ""
        '下位フォルダ検索
        chkArchiveTargetLowerFolder.Checked = False
        chkArchiveWithOutFile.Checked = False
        chkArchiveFileWriteLog.Checked = False
        ' Empty folders are included by default.
        chkArchiveEmptyFolder.Checked = True
        chkArchiveWithOutSearchFolder.Checked = False

        '暗号化
        Dim Items As New ArrayList
        ' Each entry pairs an internal key with display text. The combo box shows Value and
        ' returns Key as SelectedValue.
        With Items
            .Add(New KeyValuePair(Of String, String)("None", "なし"))
            .Add(New KeyValuePair(Of String, String)("PkzipWeak", "PkzipWeak"))
            .Add(New KeyValuePair(Of String, String)("WinZipAes128", "WinZipAes128"))
            .Add(New KeyValuePair(Of String, String)("WinZipAes256", "WinZipAes256"))
        End With
        With cboArchiveEncryption
            .DataSource = Items
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "None"
        End With

        ' The encoding list offers SJIS and UTF-8, and SJIS is selected by default.
        With New ComboBoxClass(cboArchiveEncoding)
            .AddItem("SJIS", "SJIS")
            .AddItem("UTF-8", "UTF-8")
            .BindData("SJIS", ComboBoxClass.SelectType.selectedValue)
        End With

        ' Calls the handlers directly because assigning a value that is already current may not
        ' raise the change event. For example, setting chkArchiveWithOutFile.Checked = False when
        ' it is already False raises nothing, so the label and the lock would otherwise stay
        ' stale.
        cboArchiveEncryption_SelectedIndexChanged(Nothing, Nothing)
        chkArchiveWithOutFile_CheckedChanged(Nothing, Nothing)
    End Sub

End Class
