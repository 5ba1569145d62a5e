' Sets up the shared move/copy settings panel on this form. Two checkbox handlers enable or
' disable their option panels to match each box, and they report any exception through
' ErrorMessage. The two initializers reset every move/copy control to defaults, using move or copy
' wording. They bind the overlap combo to key/label pairs and call the change handlers directly,
' so each dependent panel matches its reset checkbox.
Imports BelvoRo.Control

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the page-check panel usable only while its box is checked. The initializers call this
    ''' with Nothing arguments, so it must not read sender or e.
    ''' </summary>
    Private Sub chkMoveCopySplitPageCheck_CheckedChanged(sender As Object, e As EventArgs) Handles chkMoveCopySplitPageCheck.CheckedChanged
        Try
            If chkMoveCopySplitPageCheck.Checked Then
                MoveCopyPanel24.Enabled = True
            Else
                MoveCopyPanel24.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern for the split-condition panel, also reached directly from the
    ''' initializers.
    ''' </summary>
    Private Sub chkMoveCopySplitCondition_CheckedChanged(sender As Object, e As EventArgs) Handles chkMoveCopySplitCondition.CheckedChanged
        Try
            If chkMoveCopySplitCondition.Checked Then
                MoveCopyPanel25.Enabled = True
            Else
                MoveCopyPanel25.Enabled = False
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub InitializeControlOnFileMoveType(ByVal vNode As TreeNode)
        Me.lblMoveCopyTitle.Text = "ファイル移動"
        Me.lblMoveCopyFolderFrom.Text = "移動元ファイル"
        Me.lblMoveCopyFolderTo.Text = "移動先フォルダ"

        Me.lblMoveCopyOverlap.Text = "移動先に同名のファイルがある場合"

        Me.chkMoveCopySetFileNameToUserData.Text = "移動後のファイル名をユーザーデータにセットする"
        Me.chkMoveCopySetFileNameToUserData.Checked = False

        ' The source defaults to a template expression rather than a fixed path.
        Me.txtMoveCopyFolderFrom.Text = "{%GET(FullPathFileName)}"
        Me.txtMoveCopyFolderTo.Text = ""

        chkMoveCopyRename_CheckedChanged(Nothing, Nothing)
        Me.chkMoveCopyRename.Checked = False
        Me.txtMoveCopyRename.Text = ""

        ' Each entry pairs a stored key with a shown label. The combo displays Value and yields
        ' Key, so setting SelectedValue to "AddSeqNo" picks the first entry.
        Dim overlaps As ArrayList
        overlaps = New ArrayList
        With overlaps
            .Add(New KeyValuePair(Of String, String)("AddSeqNo", "ファイル名に連番を付与する"))
            .Add(New KeyValuePair(Of String, String)("OverWrite", "上書きする"))
            .Add(New KeyValuePair(Of String, String)("None", "移動しない"))
            .Add(New KeyValuePair(Of String, String)("XdwInsertFront", "XDW文書の先頭に挿入"))
            .Add(New KeyValuePair(Of String, String)("XdwInsertBottom", "XDW文書の末尾に挿入"))
        End With
        With cboMoveCopyOverlap
            .DataSource = overlaps
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "AddSeqNo"
        End With

        Me.chkMoveCopySplit.Checked = False
        ' Setting Checked to False raises CheckedChanged only when the value actually changes. The
        ' explicit call syncs the panel even if the box was already unchecked.
        chkMoveCopySplit_CheckedChanged(Nothing, Nothing)

        Me.chkMoveCopySplitPageCheck.Checked = False
        chkMoveCopySplitPageCheck_CheckedChanged(Nothing, Nothing)
        Me.txtMoveCopySplitPageCheck.Text = ""

        Me.chkMoveCopySplitCondition.Checked = False
        chkMoveCopySplitCondition_CheckedChanged(Nothing, Nothing)

        ' Runs the overlap combo's selection handler once the default is chosen, so whatever
        ' depends on it reflects "AddSeqNo".
        cboMoveCopyOverlap_SelectedIndexChanged(Nothing, Nothing)

        Me.txtMoveCopySplitCondition.Text = ""

        ' The copy-delete option is shown only in move mode.
        Me.chkMoveCopyCopyDelete.Visible = True
        Me.chkMoveCopyCopyDelete.Checked = False
    End Sub

    ''' <summary>
    ''' Mirrors the move setup with copy wording. The "None" label reads "do not copy", and the
    ''' rename handler runs after the reset. It does not call the overlap selection handler.
    ''' </summary>
    Private Sub InitializeControlOnFileCopyType(ByVal vNode As TreeNode)
        Me.lblMoveCopyTitle.Text = "ファイルコピー"
        Me.lblMoveCopyFolderFrom.Text = "コピー元ファイル"
        Me.lblMoveCopyFolderTo.Text = "コピー先フォルダ"

        Me.lblMoveCopyOverlap.Text = "コピー先に同名のファイルがある場合"

        Me.chkMoveCopySetFileNameToUserData.Text = "コピー後のファイル名をユーザーデータにセットする"
        Me.chkMoveCopySetFileNameToUserData.Checked = False

        Me.txtMoveCopyFolderFrom.Text = "{%GET(FullPathFileName)}"
        Me.txtMoveCopyFolderTo.Text = ""

        Me.chkMoveCopyRename.Checked = False
        Me.txtMoveCopyRename.Text = ""
        chkMoveCopyRename_CheckedChanged(Nothing, Nothing)

        Dim overlaps As ArrayList
        overlaps = New ArrayList
        With overlaps
            .Add(New KeyValuePair(Of String, String)("AddSeqNo", "ファイル名に連番を付与する"))
            .Add(New KeyValuePair(Of String, String)("OverWrite", "上書きする"))
            .Add(New KeyValuePair(Of String, String)("None", "コピーしない"))
            .Add(New KeyValuePair(Of String, String)("XdwInsertFront", "XDW文書の先頭に挿入"))
            .Add(New KeyValuePair(Of String, String)("XdwInsertBottom", "XDW文書の末尾に挿入"))
        End With
        With cboMoveCopyOverlap
            .DataSource = overlaps
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "AddSeqNo"
        End With

        Me.chkMoveCopySplit.Checked = False
        chkMoveCopySplit_CheckedChanged(Nothing, Nothing)

        Me.chkMoveCopySplitPageCheck.Checked = False
        chkMoveCopySplitPageCheck_CheckedChanged(Nothing, Nothing)
        Me.txtMoveCopySplitPageCheck.Text = ""

        Me.chkMoveCopySplitCondition.Checked = False
        chkMoveCopySplitCondition_CheckedChanged(Nothing, Nothing)
        Me.txtMoveCopySplitCondition.Text = ""

        ' Copy mode hides the copy-delete option but leaves its Checked value as it was.
        Me.chkMoveCopyCopyDelete.Visible = False
    End Sub

End Class
