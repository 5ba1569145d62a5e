' Lets the user pick a batch from the configuration and hands its name to the main form through
' gFormMain.RunBatchKey. On load, the batch entries under \Home\BatchList\ are walked recursively.
' Folders become tree nodes, and batch names go into mBatchList, a hierarchy that mirrors the tree
' node texts. Selecting a node, editing the search text or toggling the subfolder option rebuilds
' the list box from mBatchList, using the node's FullPath as its path. Control, selection and
' expansion state is restored after the tree is built and saved on close.
Imports BelvoRo.Control
Imports eDocArrangement2Lib
Public Class FormBatchSelector
    Inherits System.Windows.Forms.Form
    Private mTree As eDocArrangement2Lib.TreeViewSaveLoadForTreeDBClass
    Private WithEvents mCtrl As eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass
    Private mBatchList As New BelvoRo.Data.DataClass
    ''' <summary>
    ''' Becomes True only in RunBatch; the Closed handler reads it to decide whether to clear the
    ''' chosen batch key.
    ''' </summary>
    Private mRunStatus As Boolean = False

    Private Sub FormBatchSelector_Load(sender As Object, e As EventArgs) Handles Me.Load
        mRunStatus = False
        ' Owner-drawn text routes painting of node labels through treeBatch_DrawNode.
        treeBatch.DrawMode = TreeViewDrawMode.OwnerDrawText
        treeBatch.HideSelection = False

        mCtrl = New CtrlSaveLoadForTreeDBClass(Me)
        ' Keeps the tree's selected node and expanded state under the config thread named
        ' BatchSelectorTree.
        mTree = New TreeViewSaveLoadForTreeDBClass(treeBatch, gConfigInfo.CreateThread("BatchSelectorTree"))

        Try
            With ImageList1.Images
                .Add("Batch16", My.Resources.Batch16)
                .Add("Folder16", My.Resources.Folder16)
            End With

            ' The root node text and the root thread of mBatchList are the same string, so a
            ' node's FullPath, wrapped in backslashes, is a valid mBatchList path.
            Dim tNode As TreeNode = treeBatch.Nodes.Add("バッチ設定", "バッチ設定", "Batch16")
            DispBatchList(tNode, mBatchList.CreateThread("バッチ設定"))
            If tNode IsNot Nothing Then
                tNode.ExpandAll()
            End If

            ' Runs after the tree is filled, so the stored selection and expansion have nodes to
            ' apply to.
            LoadFormSetting()
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub treeBatch_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles treeBatch.DrawNode
        ' A selected node is painted by hand: with the highlight colour while the tree has focus,
        ' and light grey otherwise, so it stays visible when focus moves. All other nodes use
        ' default drawing.
        If (e.State And TreeNodeStates.Selected) = TreeNodeStates.Selected Then
            If treeBatch.Focused Then
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
                TextRenderer.DrawText(e.Graphics, e.Node.Text, treeBatch.Font, e.Bounds, SystemColors.HighlightText)
            Else
                e.Graphics.FillRectangle(Brushes.LightGray, e.Bounds)
                TextRenderer.DrawText(e.Graphics, e.Node.Text, treeBatch.Font, e.Bounds, SystemColors.WindowText)
            End If
        Else
            e.DrawDefault = True
        End If
    End Sub

    Private Sub DispBatchList(ByVal aTreeNode As TreeNode, ByVal aBatchList As DataClass)
        lstBatchName.Items.Clear()
        ' With no batch configuration, the tree keeps only its root node and mBatchList stays
        ' empty.
        If gConfig.ExistsOfPath("\Home\BatchList\") = False Then
            Return
        End If

        Call DispBatchListSub(gConfig.Thread("Home").Thread("BatchList"), aTreeNode, aBatchList)
    End Sub

    Private Sub DispBatchListSub(ByVal aThread As TreeDBClass, ByVal aTreeNode As TreeNode, ByVal aBatchList As DataClass)
        With aThread
            For Each tKey In .Keys
                ' Only child threads are examined; plain data entries at this level are ignored.
                If .DataType(tKey) = TreeDBClass.eDataType.Thread Then
                    With .Thread(tKey)
                        ' A batch thread becomes a list entry keyed by its Text. It is left out
                        ' when its direct parent is a folder whose FolderType settings have
                        ' chkFolderHiddenToolbar Checked equal to "True".
                        If .Exists("Tag") AndAlso .DataValue("Tag") = "BatchType" Then
                            Dim tOK As Boolean = True

                            With .Parent
                                If .Exists("Tag") AndAlso .DataValue("Tag") = "FolderType" Then
                                    If .Exists("FolderType") Then
                                        With .Thread("FolderType")
                                            If .Exists("chkFolderHiddenToolbar") AndAlso .Thread("chkFolderHiddenToolbar").DataValue("Checked") = "True" Then
                                                tOK = False
                                            End If
                                        End With
                                    End If
                                End If
                            End With

                            If tOK Then
                                Call aBatchList.AddData(.DataValue("Text"), .DataValue("Text"))
                            End If
                        ' A folder thread adds a child tree node and a same-named sub-thread in
                        ' aBatchList, then recurses, so the tree and mBatchList keep matching
                        ' paths.
                        ElseIf .Exists("Tag") AndAlso .DataValue("Tag") = "FolderType" Then
                            Dim tNode = aTreeNode.Nodes.Add(.DataValue("Text"), .DataValue("Text"), "Folder16", "Folder16")
                            Call DispBatchListSub(aThread.Thread(tKey), tNode, aBatchList.CreateThread(.DataValue("Text")))
                        End If
                    End With
                End If
            Next
        End With
    End Sub

    Private Sub LoadFormSetting()
        Dim tCtrl As CtrlSaveLoadForTreeDBClass = New CtrlSaveLoadForTreeDBClass(Me)

        ' Name is the group and storage key for the saved settings, so it is fixed before
        ' registering controls.
        Me.Name = "FormBatchSelector"

        With mCtrl
            With .Group(Name)
                .AddControlName(Name)
                .AddControlName("SplitContainer1")
                .AddControlName("lstBatchName")
                .AddControlName("chkSearchSubFolder")
                .AddControlName("txtSearch")
            End With

            Call .Load(gConfigInfo, Name, Controls)
        End With

        ' Both calls work from the tree root "\".
        Call mTree.LoadSelectedNode("\", "")
        Call mTree.LoadTreeViewExpanded("\")
    End Sub

    Private Sub SaveFormSetting()
        Dim tCtrl As CtrlSaveLoadForTreeDBClass = New CtrlSaveLoadForTreeDBClass(Me)

        Me.Name = "FormBatchSelector"

        With mCtrl
            With .Group(Name)
                .AddControlName(Name)
                .AddControlName("SplitContainer1")
                .AddControlName("lstBatchName")
                .AddControlName("chkSearchSubFolder")
                .AddControlName("txtSearch")
            End With

            ' The control, selected node and expanded node writes sit between BeginTransaction and
            ' Commit. An exception before Commit skips it and is reported by the Closed handler.
            gConfigInfo.BeginTransaction()
            Call .Save(gConfigInfo, Name, Controls)
            Call mTree.SaveSeletedNode("\")
            Call mTree.SaveTreeViewExpanded(Nothing, "\")
            gConfigInfo.Commit()
        End With
    End Sub

    Private Sub treeBatch_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeBatch.AfterSelect
        lstBatchName.Items.Clear()
        Call AddBatchList("\" & e.Node.FullPath & "\")
        If lstBatchName.Items.Count > 0 Then
            ' Preselecting the first entry gives RunBatch a selection without another click.
            lstBatchName.SelectedIndex = 0
        End If
    End Sub
    Private Sub AddBatchList(ByVal aPath As String)
        With mBatchList.ThreadOfPath(aPath)
            For Each tKey In .Key
                If .DataType(tKey) = DataClass.eDataType.eData Then
                    ' Names match by case-insensitive substring; for example, search "ex" keeps
                    ' "Export" and "TEXT". An empty search keeps all names.
                    If txtSearch.Text = "" OrElse tKey.IndexOf(txtSearch.Text, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        ' With subfolders included, the same batch name may appear in several
                        ' folders but is listed once.
                        If lstBatchName.Items.Contains(tKey) = False Then
                            lstBatchName.Items.Add(tKey)
                        End If
                    End If
                End If

                ' Sub-threads are folders, and they are descended into only when subfolder search
                ' is on. The path grows as "\root\A\" then "\root\A\B\".
                If .DataType(tKey) = DataClass.eDataType.eThread AndAlso chkSearchSubFolder.Checked Then
                    Call AddBatchList(aPath & tKey & "\")
                End If
            Next
        End With
    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        lstBatchName.Items.Clear()

        If treeBatch.SelectedNode IsNot Nothing Then
            ' Unlike AfterSelect, no entry is preselected after filtering.
            AddBatchList("\" & treeBatch.SelectedNode.FullPath & "\")
        End If
    End Sub

    Private Sub FormBatchSelector_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            SaveFormSetting()
            If mRunStatus = False Then
                ' Without a run, the main form receives an empty key, meaning no batch was chosen.
                gFormMain.RunBatchKey = ""
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkSearchSubFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkSearchSubFolder.CheckedChanged
        If treeBatch.SelectedNode IsNot Nothing Then
            ' Reuses the AfterSelect logic with the current node, so the list and its first-item
            ' selection refresh the same way.
            Call treeBatch_AfterSelect(treeBatch, New TreeViewEventArgs(treeBatch.SelectedNode))
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        RunBatch()
    End Sub

    Private Sub RunBatch()
        If lstBatchName.SelectedIndex >= 0 Then
            ' Text is the selected item's name, because the list holds plain strings.
            gFormMain.RunBatchKey = lstBatchName.Text
        Else
            gFormMain.RunBatchKey = ""
        End If
        ' Set before ending the dialog, so the Closed handler keeps the chosen key.
        mRunStatus = True
        ' Setting DialogResult ends the form when it is shown as a dialog, which leads to the
        ' Closed handler.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub lstBatchList_DoubleClick(sender As Object, e As EventArgs) Handles lstBatchName.DoubleClick
        ' Double-clicking a name runs it the same way as the Run button.
        RunBatch()
    End Sub
End Class
