' Backs the file-search page of the configuration form, where each row of a list view holds a
' folder, a file name, a subfolder flag and a folder pattern. The initializer builds the four list
' columns and resets the inputs. The add button validates the inputs and hands the values to a
' MessageControlClass through a ListViewMessage. Selecting a row copies its values back into the
' inputs, and the delete button removes the selected rows. The column Name values Folder, File,
' UnderFolder and FolderRegexp act as shared keys, so adding, reading and building the columns
' must all use the same names.
Option Explicit On

Imports eDocArrangement2Lib
Imports BelvoRo.Control

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelSearchFile As System.Windows.Forms.Panel
    Friend WithEvents Panel79 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel77 As System.Windows.Forms.Panel
    Friend WithEvents livSearchFileFolderList As System.Windows.Forms.ListView
    Friend WithEvents Panel84 As System.Windows.Forms.Panel
    Friend WithEvents Panel85 As System.Windows.Forms.Panel
    Friend WithEvents txtSearchFileFolder As System.Windows.Forms.TextBox
    Friend WithEvents Panel86 As System.Windows.Forms.Panel
    Friend WithEvents btnSearchFileFolderRef As System.Windows.Forms.Button
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents Panel80 As System.Windows.Forms.Panel
    Friend WithEvents txtSearchFileFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Private WithEvents chkSearchFileUnderFolder As CheckBox
    Friend WithEvents Panel81 As System.Windows.Forms.Panel
    Friend WithEvents btnSearchFileDel As System.Windows.Forms.Button
    Friend WithEvents btnSearchFileAdd As System.Windows.Forms.Button
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents PanelSearchFile1 As System.Windows.Forms.Panel
    Friend WithEvents PanelSearchFileSizeCheck As System.Windows.Forms.Panel
    Friend WithEvents LabelSearchFile2 As System.Windows.Forms.Label
    Friend WithEvents txtSearchFileSizeCheckTime As System.Windows.Forms.TextBox
    Friend WithEvents chkSearchFileSizeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PanelSearchFileOpenCheck As System.Windows.Forms.Panel
    Friend WithEvents LabelSearchFile1 As System.Windows.Forms.Label
    Friend WithEvents txtSearchFileOpenCheckTime As System.Windows.Forms.TextBox
    Friend WithEvents chkSearchFileOpenCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SearchFilePanelFolderRegexp As Panel
    Friend WithEvents txtSearchFileFolderRegexp As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents SearchFilePanel1 As Panel


    ''' <summary>
    ''' Removes every selected row from the folder list; any exception is reported through
    ''' ErrorMessage instead of propagating to the form.
    ''' </summary>
    Private Sub btnSearchFileDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchFileDel.Click
        Try
            With livSearchFileFolderList
                For Each lstItem As System.Windows.Forms.ListViewItem In .SelectedItems
                    .Items.Remove(lstItem)
                Next
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both the folder and the file name must be non-empty; when either is missing, an "Err"
    ''' message is shown and nothing is added.
    ''' </summary>
    Private Sub btnSearchFileAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchFileAdd.Click
        Try

            If txtSearchFileFolder.Text = "" Then
                mMsg.MessageOut("検索フォルダを入力してください。", "Err", "")
                Exit Sub
            End If
            If txtSearchFileFileName.Text = "" Then
                mMsg.MessageOut("ファイル名を入力してください。", "Err", "")
                Exit Sub
            End If

            Dim msgControl As New eDocArrangement2Lib.MessageControlClass()
            msgControl.Form = Me
            ' The message is bound to the folder list and named "Folder", matching the first
            ' column's Name.
            Dim newMessage As New ListViewMessage(livSearchFileFolderList, "", ListViewMessage.eListSequence.Tail, -1)
            newMessage.NameOfMessage = "Folder"
            msgControl.RegisterObject("ファイル検索", livSearchFileFolderList.Name, newMessage)


            ' The object is fetched back with the same "ファイル検索" key and list name used in
            ' RegisterObject, so those two keys must stay identical.
            With DirectCast(msgControl.GetObject("ファイル検索", livSearchFileFolderList.Name), ListViewMessage)
                ' Sub-item keys match the column Names set in InitializeControlOnSearchFileType,
                ' because the selection handler looks sub-items up by these keys.
                .SetSubItemMessage("File", txtSearchFileFileName.Text)
                If chkSearchFileUnderFolder.Checked Then
                    ' The flag is stored as display text, "する" or "しない", and the selection handler
                    ' treats only exactly "する" as checked.
                    .SetSubItemMessage("UnderFolder", "する")
                Else
                    .SetSubItemMessage("UnderFolder", "しない")
                End If
                .SetSubItemMessage("FolderRegexp", txtSearchFileFolderRegexp.Text)

            End With

            ' The last argument joins the folder and file name with a backslash, so folder C:\in
            ' and name *.pdf give C:\in\*.pdf.
            msgControl.MessageOut(txtSearchFileFolder.Text, "ファイル検索", txtSearchFileFolder.Text & "\" & txtSearchFileFileName.Text)

        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected row back into the inputs; when several rows are selected, the loop
    ''' leaves the values of the last one.
    ''' </summary>
    Private Sub livSearchFileFolderList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles livSearchFileFolderList.SelectedIndexChanged
        Try
            With livSearchFileFolderList
                For Each lstItem As System.Windows.Forms.ListViewItem In .SelectedItems
                    txtSearchFileFolder.Text = lstItem.Text
                    txtSearchFileFileName.Text = lstItem.SubItems("File").Text
                    ' Any text other than exactly "する" unchecks the box.
                    If lstItem.SubItems("UnderFolder").Text = "する" Then
                        chkSearchFileUnderFolder.Checked = True
                    Else
                        chkSearchFileUnderFolder.Checked = False
                    End If
                    ' FolderRegexp is read only if the row has that sub-item; rows without it
                    ' clear the pattern box instead.
                    If lstItem.SubItems.ContainsKey("FolderRegexp") Then
                        txtSearchFileFolderRegexp.Text = lstItem.SubItems("FolderRegexp").Text
                    Else
                        txtSearchFileFolderRegexp.Text = ""
                    End If
                Next
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The folder picker writes its result into the search-folder text box that SelectFolder
    ''' receives.
    ''' </summary>
    Private Sub btnSearchFileFolderRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchFileFolderRef.Click
        Call SelectFolder(Me.txtSearchFileFolder)
    End Sub

    ''' <summary>
    ''' The open-check settings panel is usable only while its checkbox is ticked.
    ''' </summary>
    Private Sub chkSearchFileOpenCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSearchFileOpenCheck.CheckedChanged
        If chkSearchFileOpenCheck.Checked Then
            Me.PanelSearchFileOpenCheck.Enabled = True
        Else
            Me.PanelSearchFileOpenCheck.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The size-check settings panel follows its checkbox in the same way.
    ''' </summary>
    Private Sub chkSearchFileSizeCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSearchFileSizeCheck.CheckedChanged
        If chkSearchFileSizeCheck.Checked Then
            Me.PanelSearchFileSizeCheck.Enabled = True
        Else
            Me.PanelSearchFileSizeCheck.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The folder pattern panel is enabled only while subfolder search is on.
    ''' </summary>
    Private Sub chkSearchFileUnderFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkSearchFileUnderFolder.CheckedChanged
        Me.SearchFilePanelFolderRegexp.Enabled = Me.chkSearchFileUnderFolder.Checked
    End Sub

    ''' <summary>
    ''' Resets the file-search page: rebuilds the list columns, then restores the input defaults.
    ''' </summary>
    Private Sub InitializeControlOnSearchFileType(ByVal vNode As System.Windows.Forms.TreeNode)
        With Me.livSearchFileFolderList
            ' Clear removes the columns as well as the items, so re-adding the four columns on
            ' each call does not duplicate them.
            .Clear()

            Dim Column1 As System.Windows.Forms.ColumnHeader
            Column1 = .Columns.Add("フォルダ名")
            ' Each column's Name is the key by which sub-items are set and read elsewhere on this
            ' page.
            Column1.Name = "Folder"
            Column1.Width = 220
            Column1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            Dim Column2 As System.Windows.Forms.ColumnHeader
            Column2 = livSearchFileFolderList.Columns.Add("ファイル名")
            Column2.Name = "File"
            Column2.Width = 120
            Column2.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            Dim Column3 As System.Windows.Forms.ColumnHeader
            Column3 = livSearchFileFolderList.Columns.Add("下位フォルダ検索")
            Column3.Name = "UnderFolder"
            Column3.Width = 120
            Column3.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            Dim Column4 As System.Windows.Forms.ColumnHeader
            Column4 = livSearchFileFolderList.Columns.Add("フォルダ正規表現")
            Column4.Name = "FolderRegexp"
            Column4.Width = 200
            Column4.TextAlign = System.Windows.Forms.HorizontalAlignment.Left


        End With
        ' Blank values here also make the add button reject input until both the folder and the
        ' file name are entered again.
        Me.txtSearchFileFolder.Text = ""
        Me.txtSearchFileFileName.Text = ""
        Me.txtSearchFileFolderRegexp.Text = ""
        Me.chkSearchFileOpenCheck.Checked = False
        ' Both wait-time boxes default to "3".
        Me.txtSearchFileOpenCheckTime.Text = "3"
        Me.chkSearchFileSizeCheck.Checked = False
        Me.txtSearchFileSizeCheckTime.Text = "3"

        ' CheckedChanged fires only when Checked actually changes, so the handlers are called
        ' directly to sync the panels even when the boxes were already unchecked; the subfolder
        ' box is not reset, and its panel follows its current state.
        chkSearchFileOpenCheck_CheckedChanged(Nothing, Nothing)
        chkSearchFileSizeCheck_CheckedChanged(Nothing, Nothing)
        chkSearchFileUnderFolder_CheckedChanged(Nothing, Nothing)
    End Sub

End Class
