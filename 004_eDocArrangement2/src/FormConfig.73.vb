' Handles every click from the configuration tree's context menu and picks the action from the
' clicked item's Tag string. Add commands build a resource-based name, make it unique through
' mTreeCtrl, insert the node, and usually select it. Some add a partner node (open/close pairs, If
' branches) or a child loop, and record the reference name in mAddProcRefName. Rename, delete and
' move work on mContextMenu.TreeNode, the node that was right-clicked. Copy/cut write the node's
' settings subtree to the clipboard as labelled text, and paste checks that label before calling
' PasteProc; the tool tree under "ToolHome" uses mTreeCtrlOfTool and mSettingTool instead of
' mTreeCtrl and mSetting.
Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib
Imports BelvoRo.Control

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sender is taken as Object and its Tag is read late-bound, so any control whose Tag holds one
    ''' of the strings below can trigger an action. Most branches act on mContextMenu.TreeNode, the
    ''' node that was right-clicked, but a few act on TreeView1.SelectedNode instead.
    ''' </summary>
    Private Sub ContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' Cleared on every click, so a reference name set by an earlier add never carries over
            ' into an unrelated action; only the branches that assign it leave a value behind.
            mAddProcRefName = ""
            ' Tags that match no Case fall through silently and do nothing beyond clearing
            ' mAddProcRefName.
            Select Case sender.tag
                Case "AddSequentialNumber"
                    AddSequentialNumber()
                Case "AddDatabase"
                    AddDatabase()
                Case "AddMailServer"
                    AddMailServer()
                Case "AddBatch"
                    'ノードの追加
                    With mTreeCtrl
                        ' The new batch's name is checked against the nodes of the "BatchListType"
                        ' node found from the clicked node, and the new batch becomes the
                        ' selection, which the next step depends on.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Batch", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchListType").Nodes, GetResStr(Messages.バッチ), True, "", Nothing), "Batch")
                    End With
                    With mTreeCtrl
                        ' Runs against the just-selected batch, so each new batch is created with
                        ' one file-loop child already in place, and the selection ends on that
                        ' loop.
                        TreeView1.SelectedNode = .AddNode(TreeView1.SelectedNode.Nodes, "LoopFile", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(TreeView1.SelectedNode, "BatchType").Nodes, GetResStr(Messages.ファイルの繰り返し), True, "", Nothing), "LoopFile")
                    End With

                Case "AddFolder"
                    'ノードの追加
                    With mTreeCtrl
                        ' Unlike most add commands, folders (and comments below) make their name
                        ' unique only among the clicked node's direct children through
                        ' GetUniqueTextOfNo, not across a "BatchType" node's collection.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Folder", _
                                                          .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, GetResStr(Messages.フォルダ), True, "", Nothing), "Folder")
                    End With
                Case "AddComment"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Comment", _
                                                          .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, GetResStr(Messages.コメント), True, "", Nothing), "Comment")
                    End With

                Case "AddLoopFile", "AddLoopFileMain"
                    ' Both tags share this branch, but only "AddLoopFile" records the menu item's
                    ' text as the reference name; for "AddLoopFileMain" mAddProcRefName stays
                    ' empty from the reset at the top.
                    If CType(sender, ToolStripMenuItem).Tag = "AddLoopFile" Then
                        'マスタの作成では使用する参照名を記録
                        mAddProcRefName = CType(sender, ToolStripMenuItem).Text
                    End If
                    'ノードの追加
                    With mTreeCtrl
                        ' The loop is added under the currently selected node, not under
                        ' mContextMenu.TreeNode, so it relies on the selection being the intended
                        ' parent.
                        TreeView1.SelectedNode = .AddNode(TreeView1.SelectedNode.Nodes, "LoopFile", _
                              .GetUniqueTextOfNoInAllNode(.GetNode(TreeView1.SelectedNode, "BatchType").Nodes, GetResStr(Messages.ファイルの繰り返し), True, "", Nothing), "LoopFile")
                    End With

                Case "AddLoopText"
                    ' The clicked menu item's caption becomes the reference name, so the caption
                    ' text is what ties this loop to its source.
                    mAddProcRefName = CType(sender, ToolStripMenuItem).Text
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "LoopText", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト行の繰り返し), True, "", Nothing), "LoopText")
                    End With

                Case "AddFileMove"
                    'ノードの追加
                    With mTreeCtrl
                        ' Same pattern as most adds below: a resource name is made unique against
                        ' the "BatchType" node's collection found from the clicked node, the node
                        ' is appended to the clicked node's children, and the new node is
                        ' selected.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "FileMove", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.ファイル移動), True, "", Nothing), "FileMove")
                    End With

                Case "AddFileCopy"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "FileCopy", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.ファイルコピー), True, "", Nothing), "FileCopy")
                    End With

                Case "AddDeleteFile"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "DeleteFile", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.ファイル削除), True, "", Nothing), "DeleteFile")
                    End With

                Case "AddCommand"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Command", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.コマンド), True, "", Nothing), "Command")
                    End With

                Case "AddCreateFolder"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "CreateFolder", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.フォルダ作成), True, "", Nothing), "CreateFolder")
                    End With

                Case "AddConvertPdf"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ConvertPdf", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.PDF変換), True, "", Nothing), "ConvertPdf")
                    End With

                Case "AddMacro"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Macro", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.マクロ実行), True, "", Nothing), "Macro")
                    End With

                Case "AddReadText"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ReadText", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト読み込み), True, "", Nothing), "ReadText")
                    End With

                    ' Taken from the ReadText node while it is still the selection, before the
                    ' next AddNode moves the selection to the loop.
                    mAddProcRefName = TreeView1.SelectedNode.Text
                    With mTreeCtrl
                        ' Added under the new ReadText node, so reading a text file always comes
                        ' with a line loop nested inside it.
                        TreeView1.SelectedNode = .AddNode(TreeView1.SelectedNode.Nodes, "LoopText", _
                                                         .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト行の繰り返し), True, "", Nothing), "LoopText")
                    End With
                    ' Expand is called on the loop node that is now selected.
                    TreeView1.SelectedNode.Expand()
                Case "AddWriteTextOpen"
                    Dim nname As String
                    Dim mainNode As TreeNode
                    With mTreeCtrl
                        nname = .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト書き込みオープン), True, "", Nothing)
                        ' The open node is created but not selected yet; its final name nname is
                        ' kept to build the close node's reference name.
                        mainNode = .AddNode(mContextMenu.TreeNode.Nodes, "WriteTextOpen", nname, "WriteTextOpen")
                    End With

                    ' For example, if nname comes back as "A", the reference name becomes
                    ' "テキスト書き込みクローズ(A)", linking the close node to that open node.
                    mAddProcRefName = "テキスト書き込みクローズ(" & nname & ")"
                    'ノードの追加
                    With mTreeCtrl
                        ' The close node is added as a sibling right after the open node, not as
                        ' its child.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "WriteTextClose", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト書き込みクローズ), True, "", Nothing), "WriteTextClose")
                    End With

                    ' Moves the selection back to the open node so that the open node, not the
                    ' close node, is the one shown after the add.
                    TreeView1.SelectedNode = mainNode
                Case "AddWriteText"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "WriteText", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト書き込み), True, "", Nothing), "WriteText")
                    End With

                Case "AddExecuteSql"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ExecuteSql", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.SQL実行), True, "", Nothing), "ExecuteSql")
                    End With

                Case "AddLoopRecord"
                    ' As with the other loop types, the clicked menu item's caption is recorded as
                    ' the reference name.
                    mAddProcRefName = CType(sender, ToolStripMenuItem).Text
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "LoopRecord", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.レコードの繰り返し), True, "", Nothing), "LoopRecord")
                    End With

                Case "AddDbConnect"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "DbConnect", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.DB接続), True, "", Nothing), "DbConnect")
                    End With

                Case "AddLoop"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Loop", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.繰り返し), True, "", Nothing), "Loop")
                    End With

                Case "AddIf"
                    'ノードの追加
                    With mTreeCtrl
                        ' Uses InsertNode with -1 rather than AddNode; the result is kept so the
                        ' two branch children can be attached to it.
                        Dim mainNode As TreeNode = .InsertNode(-1, mContextMenu.TreeNode.Nodes, "If", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.条件分岐), True, "", Nothing), "If")
                        ' Both branch nodes take the plain resource names without a uniqueness
                        ' pass, and they are added in a fixed order, "IfThen" before "IfElse".
                        mTreeCtrl.AddNode(mainNode.Nodes, "IfThen", GetResStr(Messages.満たしている場合), "IfThen")
                        mTreeCtrl.AddNode(mainNode.Nodes, "IfElse", GetResStr(Messages.満たしていない場合), "IfElse")
                        ' The If node, not one of its branches, ends up selected and expanded so
                        ' both branches are visible.
                        TreeView1.SelectedNode = mainNode
                        TreeView1.SelectedNode.Expand()
                    End With
                Case "AddSearchFile"
                    'ノードの追加
                    Dim nname As String = mTreeCtrl.GetUniqueTextOfNoInAllNode(mTreeCtrl.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.ファイル検索), True, "", Nothing)
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "SearchFile", nname, "SearchFile")
                    End With
                    ' For nname "B" the reference name is "ファイルの繰り返し(B)"; this string is built in
                    ' code, not taken from the resource used for the loop's own name.
                    mAddProcRefName = "ファイルの繰り返し" & "(" & nname & ")"
                    With mTreeCtrl
                        ' The file loop is nested under the new SearchFile node, which is the
                        ' selection at this point.
                        TreeView1.SelectedNode = .AddNode(TreeView1.SelectedNode.Nodes, "LoopFile", _
                              .GetUniqueTextOfNoInAllNode(.GetNode(TreeView1.SelectedNode, "BatchType").Nodes, GetResStr(Messages.ファイルの繰り返し), True, "", Nothing), "LoopFile")
                    End With

                Case "AddSearchProcess"
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "SearchProcess", _
                            .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.プロセス検索), True, "", Nothing), "SearchProcess")
                    End With
                    ' Read from the SearchProcess node while it is still selected, so the
                    ' reference name embeds that node's final unique name.
                    mAddProcRefName = "プロセスの繰り返し(" & TreeView1.SelectedNode.Text & ")"
                    'ノードの追加
                    With mTreeCtrl
                        ' Unlike SearchFile, the process loop goes beside the search node under
                        ' the clicked node, not inside it.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "LoopProcess", _
                                                             .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.プロセスの繰り返し), True, "", Nothing), "LoopProcess")
                    End With

                Case "AddLoopProcess"
                    'ノードの追加
                    mAddProcRefName = CType(sender, ToolStripMenuItem).Text
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "LoopProcess", _
                                                             .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.プロセスの繰り返し), True, "", Nothing), "LoopProcess")
                    End With

                Case "AddArchive"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Archive", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.アーカイブ), True, "", Nothing), "Archive")
                    End With

                Case "AddOpenXdw"
                    'ノードの追加
                    Dim mainNode As TreeNode
                    With mTreeCtrl
                        ' As with the text write pair, the open node is kept unselected so the
                        ' close node can be added first.
                        mainNode = .AddNode(mContextMenu.TreeNode.Nodes, "OpenXdw", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.XDW文書オープン), True, "", Nothing), "OpenXdw")
                    End With
                    With mTreeCtrl
                        ' The close node is appended after the open node as its sibling.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "CloseXdw", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.XDW文書クローズ), True, "", Nothing), "CloseXdw")
                    End With

                    ' Selection is returned to the open node of the pair.
                    TreeView1.SelectedNode = mainNode
                Case "AddOpenXbd"
                    'ノードの追加
                    Dim mainNode As TreeNode
                    With mTreeCtrl
                        ' This XBD variant builds the same "OpenXdw"/"CloseXdw" node pair and
                        ' differs only in the resource names used for the two nodes.
                        mainNode = .AddNode(mContextMenu.TreeNode.Nodes, "OpenXdw", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.XBD文書オープン), True, "", Nothing), "OpenXdw")
                    End With
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "CloseXdw", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.XBD文書クローズ), True, "", Nothing), "CloseXdw")
                    End With

                    TreeView1.SelectedNode = mainNode
                Case "AddPasteTextAnnotation"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "PasteAnnoText", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.テキスト貼り付け), True, "", Nothing), "PasteAnnoText")
                    End With

                Case "AddPasteQrAnnotation"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "PasteAnnoQr", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.QRコード貼り付け), True, "", Nothing), "PasteAnnoQr")
                    End With

                Case "AddPasteImageAnnotation"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "PasteAnnoImage", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.画像貼り付け), True, "", Nothing), "PasteAnnoImage")
                    End With

                Case "AddPasteRectAnnotation"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "PasteAnnoRect", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.矩形貼り付け), True, "", Nothing), "PasteAnnoRect")
                    End With

                Case "AddPasteStraightLineAnnotation"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "PasteAnnoStraightLine", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.直線貼り付け), True, "", Nothing), "PasteAnnoStraightLine")
                    End With

                Case "AddPrintXdw"
                    Dim nList As New ArrayList
                    Dim nList2 As New ArrayList
                    Dim nList3 As New ArrayList
                    Dim Index As Integer = -1
                    ' Each call fills its list with the nodes found from the clicked node whose
                    ' tag is move, copy or delete; only the first hit of each list is used.
                    mTreeCtrl.FindTagEnumerateNodes("FileMoveType", mContextMenu.TreeNode, nList)
                    mTreeCtrl.FindTagEnumerateNodes("FileCopyType", mContextMenu.TreeNode, nList2)
                    mTreeCtrl.FindTagEnumerateNodes("DeleteFileType", mContextMenu.TreeNode, nList3)
                    ' Later checks overwrite Index, so the priority runs copy, then move, then
                    ' delete; e.g. delete at 5, move at 3 and copy at 4 gives Index 4.
                    If nList3.Count > 0 Then
                        Index = CType(nList3(0), TreeNode).Index
                    End If
                    If nList.Count > 0 Then
                        Index = CType(nList(0), TreeNode).Index
                    End If
                    ' Checked last, so a copy match overrides a move match.
                    If nList2.Count > 0 Then
                        Index = CType(nList2(0), TreeNode).Index
                    End If
                    ' -1 means none of the three node types was found, so the node is simply
                    ' appended at the end.
                    If Index = -1 Then
                        'ノードの追加
                        With mTreeCtrl
                            TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "PrintXdw", _
                                                              .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.再DocuWorks化), True, "", Nothing), "PrintXdw")
                        End With
                    Else
                        'ノードの追加
                        With mTreeCtrl
                            ' Otherwise the new node is inserted at the chosen index, which places
                            ' it ahead of that move/copy/delete node in the clicked node's
                            ' children.
                            TreeView1.SelectedNode = .InsertNode(Index, mContextMenu.TreeNode.Nodes, "PrintXdw", _
                                                                 .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.再DocuWorks化), True, "", Nothing), "PrintXdw")
                        End With
                    End If
                Case "AddImagingXdw"
                    Dim nList As New ArrayList
                    Dim nList2 As New ArrayList
                    Dim nList3 As New ArrayList
                    Dim Index As Integer = -1
                    ' Same placement rule as "AddPrintXdw": the node goes ahead of the first copy,
                    ' move or delete node found, with copy taking precedence.
                    mTreeCtrl.FindTagEnumerateNodes("FileMoveType", mContextMenu.TreeNode, nList)
                    mTreeCtrl.FindTagEnumerateNodes("FileCopyType", mContextMenu.TreeNode, nList2)
                    mTreeCtrl.FindTagEnumerateNodes("DeleteFileType", mContextMenu.TreeNode, nList3)
                    If nList3.Count > 0 Then
                        Index = CType(nList3(0), TreeNode).Index
                    End If
                    'nList,nList2あとになるほど強い
                    If nList.Count > 0 Then
                        Index = CType(nList(0), TreeNode).Index
                    End If
                    If nList2.Count > 0 Then
                        Index = CType(nList2(0), TreeNode).Index
                    End If
                    If Index = -1 Then
                        'ノードの追加
                        With mTreeCtrl
                            TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ImagingXdw", _
                                                              .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.イメージXdw変換), True, "", Nothing), "ImagingXdw")
                        End With
                    Else
                        'ノードの追加
                        With mTreeCtrl
                            TreeView1.SelectedNode = .InsertNode(Index, mContextMenu.TreeNode.Nodes, "ImagingXdw", _
                                                                 .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.イメージXdw変換), True, "", Nothing), "ImagingXdw")
                        End With
                    End If

                Case "AddLoopXdwPage"
                    ' The reference name is the clicked menu item's caption.
                    mAddProcRefName = CType(sender, ToolStripMenuItem).Text
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "LoopXdwPage", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.ページの繰り返し), True, "", Nothing), "LoopXdwPage")
                    End With

                Case "AddXdwGetAnnotation"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "XdwGetAnnotation", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.DWアノテーション取得), True, "", Nothing), "XdwGetAnnotation")
                    End With

                Case "DecodeQr"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "DecodeQr", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.QRコード読み取り), True, "", Nothing), "DecodeQr")
                    End With

                Case "DecodeQr2"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "DecodeQr2", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.QRコード読み取りv2), True, "", Nothing), "DecodeQr2")
                    End With

                Case "Ocr"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "Ocr", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.OCR読み取り), True, "", Nothing), "Ocr")
                    End With

                Case "ConvertXdw"
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ConvertXdw", _
                                                          .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.DocuWorks文書変換), True, "", Nothing), "ConvertXdw")
                    End With

                Case "AddLoopXdwAnnotation"
                    ' The reference name is the clicked menu item's caption.
                    mAddProcRefName = CType(sender, ToolStripMenuItem).Text
                    'ノードの追加
                    With mTreeCtrl
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "LoopXdwAnnotation", _
                                                        .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, GetResStr(Messages.アノテーションの繰り返し), True, "", Nothing), "LoopXdwAnnotation")
                    End With

                Case "RenameBatch", "RenameProc", "RenameFolder", "RenameToolFolder", "RenameToolReplace"
                    ' TreeNode.BeginEdit throws InvalidOperationException when the TreeView's
                    ' LabelEdit is false, so label editing is switched on first.
                    TreeView1.LabelEdit = True
                    mContextMenu.TreeNode.BeginEdit()

                Case "DeleteBatch", "DeleteProc", "DeleteFolder"
                    With mTreeCtrl
                        ' The panel's key path is worked out while the node is still attached, so
                        ' its settings entry is dropped before the node itself is removed from the
                        ' tree.
                        .RemovePanel(mSetting, .GetFullPathOfKey(mContextMenu.TreeNode))
                        mContextMenu.TreeNode.Remove()
                    End With
                Case "DeleteToolReplace", "DeleteToolFolder"
                    With mTreeCtrlOfTool
                        ' Tool-tree nodes use the tool controller and mSettingTool, so deletes
                        ' here never touch the main settings.
                        .RemovePanel(mSettingTool, .GetFullPathOfKey(mContextMenu.TreeNode))
                        mContextMenu.TreeNode.Remove()
                    End With
                Case "UpBatch", "UpProc", "UpFolder"
                    ' Passes the previous sibling to MoveNode; on a first child Index - 1 is -1,
                    ' the collection indexer throws, and the Catch below reports it.
                    MoveNode(mTreeCtrl, mSetting, mContextMenu.TreeNode, mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1))
                Case "DownBatch", "DownProc", "DownFolder"
                    ' Passes the next sibling; on a last child the indexer goes past the end and
                    ' throws into the same Catch.
                    MoveNode(mTreeCtrl, mSetting, mContextMenu.TreeNode, mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1))

                Case "UpToolReplace"
                    ' Tool-tree moves use the same sibling rule as the main tree, but with
                    ' mTreeCtrlOfTool and mSettingTool.
                    MoveNode(mTreeCtrlOfTool, mSettingTool, mContextMenu.TreeNode, mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1))

                Case "DownToolReplace"
                    MoveNode(mTreeCtrlOfTool, mSettingTool, mContextMenu.TreeNode, mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1))
                Case "UpToolFolder"
                    MoveNode(mTreeCtrlOfTool, mSettingTool, mContextMenu.TreeNode, mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1))

                Case "DownToolFolder"
                    MoveNode(mTreeCtrlOfTool, mSettingTool, mContextMenu.TreeNode, mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1))
                Case "CopyMailServer", "CopySequentialNumber", "CopyDatabase", "CopyBatch", "CopyProc", "CutMailServer", "CutSequentialNumber", "CutDatabase", "CutBatch", "CutProc"

                    'クリップボードにコピー
                    mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, TreeView1.SelectedNode)
                    ' Before the panel of the selected node is saved into mSetting, and here the
                    ' whole "Home" tree is written back into mSetting, so the thread read next
                    ' reflects the tree as it now stands.
                    Dim stl As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
                    stl.TreeData = mSetting
                    stl.Save(TreeView1.Nodes("Home"))
                    ' Fetches the settings subtree stored under the clicked node's key path.
                    Dim t As TreeDBClass = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mContextMenu.TreeNode))
                    Dim d As New DataClass
                    ' The subtree is copied into a fresh DataClass under a thread of the same
                    ' name, so only this node's data is serialized.
                    t.ThreadOfDataClass(d.CreateThread(t.Name))
                    d.ReStructure(InstanceCode.InstMaster)

                    Dim dsl As New DataSaveLoadClass
                    ' The label name chosen here has to match what the paste branches look for
                    ' ("[!LABEL_" plus the same name); batches use "eDocArrangement2Setting",
                    ' which is why batch pastes are the "PasteSetting…" tags.
                    If sender.tag = "CopyBatch" Or sender.tag = "CutBatch" Then
                        Clipboard.SetText(dsl.GetSaveString(d, "eDocArrangement2Setting"))
                    ElseIf sender.tag = "CopyProc" Or sender.tag = "CutProc" Then
                        Clipboard.SetText(dsl.GetSaveString(d, "eDocArrangement2Proc"))
                    ElseIf sender.tag = "CopyMailServer" Or sender.tag = "CutMailServer" Then
                        Clipboard.SetText(dsl.GetSaveString(d, "eDocArrangement2MailServer"))
                    ElseIf sender.tag = "CopySequentialNumber" Or sender.tag = "CutSequentialNumber" Then
                        Clipboard.SetText(dsl.GetSaveString(d, "eDocArrangement2SequentialNumber"))
                    ElseIf sender.tag = "CopyDatabase" Or sender.tag = "CutDatabase" Then
                        Clipboard.SetText(dsl.GetSaveString(d, "eDocArrangement2Database"))
                    End If

                    ' Removal comes only after the clipboard holds the data, so a cut node is
                    ' deleted only once its serialized copy exists.
                    If sender.tag.ToString.StartsWith("Cut") Then
                        'ノードを削除
                        With mTreeCtrl
                            .RemovePanel(mSetting, .GetFullPathOfKey(mContextMenu.TreeNode))
                            mContextMenu.TreeNode.Remove()
                        End With
                    End If
                Case "CopyToolReplace", "CutToolReplace"
                    'クリップボードにコピー
                    mTreeCtrlOfTool.SavePanelOfSelectedNode(Me, mSettingTool, TreeView1.SelectedNode)
                    ' Mirrors the main-tree copy but saves the "ToolHome" tree into mSettingTool
                    ' and uses the tool controller's key paths.
                    Dim stl As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
                    stl.TreeData = mSettingTool
                    stl.Save(TreeView1.Nodes("ToolHome"))
                    Dim t As TreeDBClass = mSettingTool.ThreadOfPath(mTreeCtrlOfTool.GetFullPathOfKey(mContextMenu.TreeNode))
                    Dim d As New DataClass
                    t.ThreadOfDataClass(d.CreateThread(t.Name))
                    d.ReStructure(InstanceCode.InstMaster)

                    Dim dsl As New DataSaveLoadClass
                    If sender.tag = "CopyToolReplace" Or sender.tag = "CutToolReplace" Then
                        Clipboard.SetText(dsl.GetSaveString(d, "eDocArrangement2ToolReplace"))
                    End If
                    ' Same cut rule as the main tree: the node goes only after its text is on the
                    ' clipboard.
                    If sender.tag.ToString.StartsWith("Cut") Then
                        'ノードを削除
                        With mTreeCtrlOfTool
                            .RemovePanel(mSettingTool, .GetFullPathOfKey(mContextMenu.TreeNode))
                            mContextMenu.TreeNode.Remove()
                        End With
                    End If

                Case "PasteProcBefore", "PasteProcAfter", "PasteProcInner"
                    'マスタ作成　貼り付け
                    Dim th As String = Clipboard.GetText
                    ' The clipboard text must start with the label; IndexOf returns -1 when the
                    ' label is missing (including empty text) and a positive index when it is not
                    ' at the start, and both cases are rejected with an error message.
                    If th.IndexOf("[!LABEL_eDocArrangement2Proc]") <> 0 Then
                        mMsg.MessageOut("クリップボードに有効なデータがありません。コピーを行う処理のノードを右クリックしてコピーを行ってください。" & System.Environment.NewLine, GetResStr(Messages.Err), "")
                        Exit Sub
                    End If
                    ' The position code passed to PasteProc is 0 for Before, 1 for After and 2 for
                    ' Inner, the same mapping dbase2 uses below.
                    If sender.tag = "PasteProcBefore" Then
                        PasteProc(th, 0, "eDocArrangement2Proc", mSetting, mTreeCtrl)
                    ElseIf sender.tag = "PasteProcAfter" Then
                        PasteProc(th, 1, "eDocArrangement2Proc", mSetting, mTreeCtrl)
                    ElseIf sender.tag = "PasteProcInner" Then
                        PasteProc(th, 2, "eDocArrangement2Proc", mSetting, mTreeCtrl)
                    End If

                Case "PasteSettingBefore", "PasteSettingAfter", "PasteSettingInner"
                    'マスタ作成　貼り付け
                    Dim th As String = Clipboard.GetText
                    ' Only text that starts with the setting label is accepted, matching what
                    ' "CopyBatch"/"CutBatch" write.
                    If th.IndexOf("[!LABEL_eDocArrangement2Setting]") <> 0 Then
                        mMsg.MessageOut("クリップボードに有効なデータがありません。コピーを行う設定のノードを右クリックしてコピーを行ってください。" & System.Environment.NewLine, GetResStr(Messages.Err), "")
                        Exit Sub
                    End If
                    If sender.tag = "PasteSettingBefore" Then
                        PasteProc(th, 0, "eDocArrangement2Setting", mSetting, mTreeCtrl)
                    ElseIf sender.tag = "PasteSettingAfter" Then
                        PasteProc(th, 1, "eDocArrangement2Setting", mSetting, mTreeCtrl)
                    ElseIf sender.tag = "PasteSettingInner" Then
                        PasteProc(th, 2, "eDocArrangement2Setting", mSetting, mTreeCtrl)
                    End If

                Case "PasteSequentialNumberInner", "PasteSequentialNumberBefore", "PasteSequentialNumberAfter", _
                    "PasteMailServerInner", "PasteMailServerBefore", "PasteMailServerAfter" _
                      , "PasteDatabaseInner", "PasteDatabaseBefore", "PasteDatabaseAfter"

                    ' Maps the kind taken from the tag to its resource display name, used only in
                    ' the error message.
                    Dim dbase As New Dictionary(Of String, String) From {
                    {"SequentialNumber", GetResStr(Messages.連番)},
                    {"MailServer", GetResStr(Messages.メールサーバー)},
                    {"Database", GetResStr(Messages.データベース)}
                    }
                    ' Maps the position suffix to the PasteProc position code.
                    Dim dbase2 As New Dictionary(Of String, Integer) From {
                {"Before", 0},
                {"After", 1},
                {"Inner", 2}
                }

                    ' For "PasteMailServerInner", the greedy \w+ backtracks until the last group
                    ' can match, giving group 1 "MailServer" and group 2 "Inner".
                    Dim match As System.Text.RegularExpressions.Match =
                 System.Text.RegularExpressions.Regex.Match(sender.tag.ToString, "^Paste(\w+)(Inner|Before|After)$")
                    If match.Success Then
                        Dim m As String = match.Groups(1).Value
                        Dim p As String = match.Groups(2).Value
                        Dim th As String = Clipboard.GetText
                        ' The expected label is built from the kind, e.g.
                        ' "[!LABEL_eDocArrangement2Database]" for a Database paste, so a clipboard
                        ' holding another kind is rejected.
                        If th.IndexOf(String.Format("[!LABEL_eDocArrangement2{0}]", m)) <> 0 Then
                            mMsg.MessageOut(String.Format("クリップボードに有効なデータがありません。コピーを行う{0}のノードを右クリックしてコピーを行ってください。", dbase(m)) & System.Environment.NewLine, GetResStr(Messages.Err), "")
                            Exit Sub
                        End If
                        ' Both dictionary lookups are safe here because the Case list only admits
                        ' kinds and positions that are keys in dbase and dbase2.
                        PasteProc(th, dbase2(p), String.Format("eDocArrangement2{0}", m), mSetting, mTreeCtrl)
                    End If

                Case "PasteToolReplaceBefore", "PasteToolReplaceAfter", "PasteToolReplaceInner"
                    'マスタ作成　貼り付け
                    Dim th As String = Clipboard.GetText
                    ' Tool pastes check for the tool label and go to mSettingTool and
                    ' mTreeCtrlOfTool, so main-tree data cannot be pasted into the tool tree.
                    If th.IndexOf("[!LABEL_eDocArrangement2ToolReplace]") <> 0 Then
                        mMsg.MessageOut("クリップボードに有効なデータがありません。コピーを行う検索・置換のノードを右クリックしてコピーを行ってください。" & System.Environment.NewLine, GetResStr(Messages.Err), "")
                        Exit Sub
                    End If
                    If sender.tag = "PasteToolReplaceBefore" Then
                        PasteProc(th, 0, "eDocArrangement2ToolReplace", mSettingTool, mTreeCtrlOfTool)
                    ElseIf sender.tag = "PasteToolReplaceAfter" Then
                        PasteProc(th, 1, "eDocArrangement2ToolReplace", mSettingTool, mTreeCtrlOfTool)
                    ElseIf sender.tag = "PasteToolReplaceInner" Then
                        PasteProc(th, 2, "eDocArrangement2ToolReplace", mSettingTool, mTreeCtrlOfTool)
                    End If

                Case "ExpandAll"
                    ' EnsureVisible scrolls the view so the clicked node stays on screen after its
                    ' subtree expands.
                    mContextMenu.TreeNode.ExpandAll()
                    mContextMenu.TreeNode.EnsureVisible()
                    MenuEnabled(sender, True)

                Case "CollapseAll"
                    ' Collapse(False) also collapses every child node, so re-expanding later shows
                    ' only one level.
                    mContextMenu.TreeNode.Collapse(False)
                    mContextMenu.TreeNode.EnsureVisible()
                    MenuEnabled(sender, True)

                Case "AnnotationImport"
                    ' The importer is given the key path of the "BatchType" node found from the
                    ' clicked node, and the dialog's page starts at "1".
                    Dim f As New FormAnnoImport
                    Dim appImport As New AppAnnotationImportClass(mSetting, mTreeCtrl.GetFullPathOfKey(mTreeCtrl.GetNode(mContextMenu.TreeNode, "BatchType")))
                    f.Page = "1"
                    Dim sl As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
                    Select Case f.ShowDialog(Me)
                        ' Any result other than OK leaves the tree and settings untouched.
                        Case Windows.Forms.DialogResult.OK
                            'データをディスクに書き込む(安全のため）
                            sl.TreeData = mSetting
                            ' The "Home" tree is written into mSetting first, so the import starts
                            ' from the current on-screen state.
                            sl.Save(TreeView1.Nodes("Home"))
                            mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, TreeView1.SelectedNode)
                            Dim nlist As New ArrayList
                            ' Collects the names of "OpenXdwType" nodes found from the selected
                            ' node; only the first one is passed on, and an empty string is passed
                            ' when none exists.
                            mTreeCtrl.FindTagAllEnumerateNames("OpenXdwType", TreeView1.SelectedNode, nlist)
                            Dim OpenXdwNode As String = ""
                            If nlist.Count > 0 Then
                                OpenXdwNode = CStr(nlist(0))
                            End If
                            ' The import writes its new data into mSetting under the clicked
                            ' node's path.
                            appImport.Import(f.FileName, mTreeCtrl.GetFullPathOfKey(mContextMenu.TreeNode), f.BasePoint, f.Page, f.Inside, OpenXdwNode)
                            '一部データが追加されている
                            sl.TreeData = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mContextMenu.TreeNode))
                            ' The clicked node's children are cleared and rebuilt from its updated
                            ' settings thread so the imported nodes appear; without the Clear, the
                            ' existing children would be loaded a second time.
                            mContextMenu.TreeNode.Nodes.Clear()
                            sl.Load(mContextMenu.TreeNode, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, False, "")
                    End Select

                Case "AddToolReplace"
                    'ノードの追加
                    With mTreeCtrlOfTool
                        ' Tool nodes make their name unique only among the clicked node's direct
                        ' children.
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ToolReplace", _
                                                        .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, GetResStr(Messages.文字列検索置換), True, "", Nothing), "ToolReplace")
                    End With

                Case "AddToolFolder"
                    'ノードの追加
                    With mTreeCtrlOfTool
                        TreeView1.SelectedNode = .AddNode(mContextMenu.TreeNode.Nodes, "ToolFolder", _
                                                        .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, GetResStr(Messages.フォルダ), True, "", Nothing), "ToolFolder")
                    End With

            End Select

        Catch ex As Exception
            ' Every branch runs inside this one Try, so a failing lookup, move or paste is
            ' reported through ErrorMessage instead of escaping the event handler.
            ErrorMessage(ex)
        End Try

    End Sub

End Class
