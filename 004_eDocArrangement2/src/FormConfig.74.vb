' Handles the tree-editing side of the configuration form. It adds mail server, database and
' sequential-number nodes, moves and pastes nodes, keeps node texts unique, builds a context menu
' for each node type, checks label edits, loads the shared configuration and encrypts or decrypts
' the password fields. Most edits follow one path: mTreeCtrl changes TreeView1,
' TreeViewSaveLoadForTreeDBClass writes the tree from the "Home" node back into mSetting, and the
' menus are rebuilt and attached. Nodes whose Tag starts with "Tool" are edited through
' mTreeCtrlOfTool and mSettingTool; all others go through mTreeCtrl and mSetting. mContextMenu is
' shared state, and its TreeNode must be the right-clicked node before the add and paste routines
' run.
Imports BelvoRo.Control
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.CommonLibClass
Imports System.Text.RegularExpressions
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "プロパティ"

    '' コンテキストメニュー

    ''マクロコンテキストメニュー

    '' 操作するTreeData

    '' 操作するのツール用TreeData
    Private mSettingTool As TreeDBClass

#End Region

#Region "ロジック関数==========================================================================="

#Region "メールサーバーの追加"
    ''' <summary>
    ''' Adds a mail server node as a child of the node the context menu was opened on. The new text
    ''' is made unique from the base text メールサーバー, checked against the children of the node that
    ''' mTreeCtrl.GetNode returns for the menu node with argument 1.
    ''' </summary>
    Private Sub AddMailServer()
        ' ''mTreeCtrlのメールサーバーノード群からユニークな名前を取得してノード追加
        With mTreeCtrl
            ' Selecting the new node raises AfterSelect, which shows its panel and rebuilds the
            ' context menu for it.
            TreeView1.SelectedNode = _
                            .AddNode(mContextMenu.TreeNode.Nodes, "MailServer", _
                                     .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, 1).Nodes, _
                                                                 "メールサーバー"), "MailServer")

        End With

        ''データ保存
        With New TreeViewSaveLoadForTreeDBClass(TreeView1)
            ' The whole tree from the "Home" node is written into mSetting, so the stored data
            ' includes the node just added.
            .TreeData = mSetting
            .Save(TreeView1.Nodes("Home"))

        End With

        '' マクロメニューを作成
        CreateContextMenuMacro()
        ' The macro menu is rebuilt only after the node exists and is then attached to the SMTP
        ' server text box on the panel.
        txtMailServerSmtpServer.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip

    End Sub
#End Region
#Region "データベースの追加"
    ''' <summary>
    ''' Same steps as AddMailServer, using the database base text and tag. The uniqueness scope
    ''' again comes from GetNode with argument 1.
    ''' </summary>
    Private Sub AddDatabase()


        ' ''mTreeCtrlのデータベースノード群からユニークな名前を取得してノード追加
        With mTreeCtrl
            TreeView1.SelectedNode = _
                            .AddNode(mContextMenu.TreeNode.Nodes, "Database", _
                                     .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, 1).Nodes, _
                                                                 "データベース"), "Database")

        End With

        ''データ保存
        With New TreeViewSaveLoadForTreeDBClass(TreeView1)
            .TreeData = mSetting
            .Save(TreeView1.Nodes("Home"))

        End With

        '' マクロメニューを作成
        CreateContextMenuMacro()
        ' Attaches the freshly built macro menu to the database path box.
        txtDatabaseUserDbPath.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip


    End Sub
#End Region
#Region "連番の追加"
    ''' <summary>
    ''' Same steps as the other add routines, except that the uniqueness scope is found by the key
    ''' "SequentialNumberListType" and not by the argument 1.
    ''' </summary>
    Private Sub AddSequentialNumber()


        ''mTreeCtrlの連番ノード群からユニークな名前を取得してノード追加
        With mTreeCtrl
            TreeView1.SelectedNode = _
                            .AddNode(mContextMenu.TreeNode.Nodes, "SequentialNumber", _
                                     .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "SequentialNumberListType").Nodes, _
                                                                 "連番"), "SequentialNumber")
        End With

        ''データ保存
        With New TreeViewSaveLoadForTreeDBClass(TreeView1)
            .TreeData = mSetting
            .Save(TreeView1.Nodes("Home"))

        End With

        '' マクロメニューを作成
        CreateContextMenuMacro()
        ' Five sequence-number fields accept macros, so each one gets the same rebuilt macro menu.
        txtSeqNumberStep.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtSeqNumberInit.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtSeqNumberLimit.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtSeqNumberLength.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtSeqNumberShareFilePath.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip

    End Sub
#End Region
#Region "Nodeを移動する"
    ''' <summary>
    ''' Swaps aNode1 with aNode2 in the tree and in the data. Only aNode1.Parent's data thread is
    ''' used for the swap, so the two nodes are expected to share a parent.
    ''' </summary>
    Private Sub MoveNode(ByVal aTreeCtrl As TreeAndPanelContorlForTreeDBClass, _
                         ByVal aSetting As TreeDBClass, _
                         ByVal aNode1 As TreeNode, ByVal aNode2 As TreeNode)

        ' The expanded state of both subtrees is recorded before the move and restored after it,
        ' so the move does not change which branches are shown open.
        Dim mSaveLoad As New TreeViewSaveLoadClass(TreeView1)
        mSaveLoad.SaveTreeViewExpanded(aNode1.Nodes)
        mSaveLoad.SaveTreeViewExpanded(aNode2.Nodes)

        '' aNode1.Nodeの位置を移動する
        aTreeCtrl.MoveNode(aNode1, aNode2)

        ' Restores the expanded state recorded above.
        mSaveLoad.LoadTreeViewExpanded()

        '' 設定データを交換
        aSetting.ThreadOfPath(aTreeCtrl.GetFullPathOfKey(aNode1.Parent)).SwapData(aNode1.Name, aNode2.Name)

        '' コンテキストメニューを作成
        CreateContextMenu(aNode1)
        ' The menu is rebuilt for the moved node and attached, so right-click actions use its new
        ' position.
        TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip

        '' 移動したノードをアクティブに
        aNode1.EnsureVisible()

    End Sub
#End Region
#Region "コピーしたキーで貼り付け"
    ''' <summary>
    ''' Inserts the serialized node data in setting, under the text label, relative to the
    ''' context-menu node. position 0 inserts before it, 1 inserts after it, and 2 appends it as the
    ''' last child. The subtree is then loaded into TreeView1 and its texts are made unique.
    ''' </summary>
    Private Sub PasteProc(ByVal setting As String, _
                          ByVal position As Integer, _
                          ByVal label As String, _
                          ByVal aSetting As TreeDBClass, _
                          ByVal aTreeCtrl As TreeAndPanelContorlForTreeDBClass)


        ' aiT2 is the data thread matching the context-menu node. It is the parent of the insert
        ' for position 2 and a sibling for 0 and 1.
        Dim aiT2 As TreeDBClass = aSetting.ThreadOfPath(aTreeCtrl.GetFullPathOfKey(mContextMenu.TreeNode))

        '' TreeViewロードクラスオブジェクト生成
        Dim mTreeViewSaveLoad As New TreeViewSaveLoadForTreeDBClass(TreeView1)

        ' ''パネルに表示されているデータをデータベースに退避
        aTreeCtrl.SavePanelOfSelectedNode((Me), aSetting, TreeView1.SelectedNode)

        Dim aiT1 As TreeDBClass
        Dim aiN1 As TreeNode = Nothing

        Dim aDocSetting As New DataSaveLoadForTreeDBClass

        ' Appends as a child. For example, with 3 existing children the data goes in at 4, and
        ' ThreadOfNumber(4) is the new thread.
        If position = 2 Then
            aDocSetting.InsertLoadString(aiT2, setting, label, aiT2.Count + 1)
            aiT1 = aiT2.ThreadOfNumber(aiT2.Count)

            ' A target with no children receives the new node directly; otherwise it is placed
            ' after the current last child.
            If mContextMenu.TreeNode.GetNodeCount(False) = 0 Then
                aiN1 = mContextMenu.TreeNode
            Else
                aiN1 = mContextMenu.TreeNode.LastNode
            End If
        Else
            ' Sibling insert. For a target at data number 5, position 0 inserts at 5, before the
            ' target, and position 1 inserts at 6, right after it.
            Dim aiNo As Integer = aiT2.Parent.DataNo(aiT2.Name) + position

            aDocSetting.InsertLoadString(aiT2.Parent, setting, label, aiT2.Parent.DataNo(aiT2.Name) + position)

            aiT1 = aiT2.Parent.ThreadOfNumber(aiNo)

            aiN1 = mContextMenu.TreeNode

        End If

        With mTreeViewSaveLoad
            .TreeData = aiT1

            ' The create mode matches the data insert, so the tree order and data order stay the
            ' same.
            If position = 0 Then
                .Load(aiN1, TreeViewSaveLoadForTreeDBClass.eCreateMode.Insert, True)
            ElseIf position = 1 Then
                .Load(aiN1, TreeViewSaveLoadForTreeDBClass.eCreateMode.InsertAfter, True)
            Else
                If mContextMenu.TreeNode.GetNodeCount(False) = 0 Then
                    .Load(aiN1, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, True)
                Else
                    .Load(aiN1, TreeViewSaveLoadForTreeDBClass.eCreateMode.InsertAfter, True)
                End If
            End If
        End With

        ' The new node is found by its data key path and renamed recursively, so a pasted copy
        ' does not reuse existing texts.
        RenameNodeText(aTreeCtrl.GetNode(aiT1.GetPathOfKey()))
    End Sub
#End Region
#Region "Nodeの名前を変更する"
    ''' <summary>
    ''' Makes aNode's text unique within the list its Tag belongs to, then repeats for every
    ''' descendant. Each call sets SelectedNode, so the selection ends on the last node visited, and
    ''' AfterSelect fires each time.
    ''' </summary>
    Private Sub RenameNodeText(ByVal aNode As TreeNode)
        ' The local refers to the same object as the form field.
        Dim mTreeCtrl As TreeAndPanelContorlForTreeDBClass = Me.mTreeCtrl

        TreeView1.SelectedNode = aNode

        Dim strType As String = CStr(TreeView1.SelectedNode.Tag)
        Dim strListType As String
        ' Maps a node type to the key of the list node that bounds the uniqueness check. Unlisted
        ' tags fall back to "BatchType".
        Select Case strType
            Case "BatchType", "FolderType"
                strListType = "BatchListType"
            Case "MailServerType"
                strListType = "MailServerListType"
            Case "SequentialNumberType"
                strListType = "SequentialNumberListType"
            Case "DatabaseType"
                strListType = "DatabaseListType"
            Case "ToolReplaceType", "ToolFolderType"
                strListType = "ToolReplaceListType"
            Case Else
                strListType = "BatchType"
        End Select

        '' ユニークな名前に設定
        If Not (TreeView1.SelectedNode.Tag = "IfThenType" Or _
                TreeView1.SelectedNode.Tag = "IfElseType") Then

            '' 名前からプロセス名集を取得
            Dim mNodeName As String = _
                GetStringWithRegEx(TreeView1.SelectedNode.Text, "^([^0-9]+)", RegexOptions.None)

            ''既にその名前が使用されていればユニークな名前を設定
            Dim strUniqueText As String = ""
            ' The text is changed only when it is already used by another node in the scope. A
            ' text that is already unique stays as it is.
            If mTreeCtrl. _
                    ExistsUniqueTextInAllNode _
            (mTreeCtrl.GetNode(mContextMenu.TreeNode, strListType).Nodes, _
                                               TreeView1.SelectedNode.Text, strType, _
                                               TreeView1.SelectedNode) Then
                strUniqueText = mTreeCtrl. _
                                    GetUniqueTextOfNoInAllNode _
                (mTreeCtrl.GetNode(mContextMenu.TreeNode, strListType).Nodes, _
                                                           mNodeName, False, strType, _
                                                           TreeView1.SelectedNode)

                ''新しい名前をノードに設定し
                TreeView1.SelectedNode.Text = strUniqueText

            End If

        End If


        ''子ノード全てに同じこと処理
        For Each mNode As TreeNode In aNode.Nodes
            ' Depth-first, so every node of a pasted subtree is checked.
            RenameNodeText(mNode)
        Next

    End Sub
#End Region
#Region "IF文のプロシジャー名を変更する"
    ''' <summary>
    ''' Renames every descendant of aTrgetNode, but not the node itself, to a unique text in the
    ''' "BatchType" scope. Unlike RenameNodeText, it renames without first checking for a clash and
    ''' without filtering by tag.
    ''' </summary>
    Private Sub ChangeProcNameInAllNode(ByVal aTrgetNode As TreeNode)

        With aTrgetNode
            '' Ifノードで、プロシジャー名を抽出して、ユニークなプロシジャー名に変更
            '' 子ノード全てに同じこと処理
            For Each mNode As TreeNode In .Nodes
                ' Strips trailing digits to get the base name, as in RenameNodeText.
                Dim mNodeName As String = _
                    GetStringWithRegEx(mNode.Text, "^([^0-9]+)", RegexOptions.None)

                ''名前をユニークな名前に設定
                With mTreeCtrl
                    mNode.Text = _
                        .GetUniqueTextOfNoInAllNode _
                            (.GetNode(mContextMenu.TreeNode, "BatchType").Nodes, _
                                       mNodeName, False, "", mNode)

                End With

                '' 孫ノードの処理
                ChangeProcNameInAllNode(mNode)

            Next
        End With

    End Sub
#End Region

#Region "TreeView1が右クリックされたらコンテキストメニューを作成して表示する等"
    ''' <summary>
    ''' Any mouse button selects the node under the cursor. A right click on a node also rebuilds
    ''' and shows that node's menu at the click point.
    ''' </summary>
    Private Sub TreeView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseClick
        Try

            ' GetNodeAt returns Nothing on empty space, which clears the selection and skips the
            ' menu.
            TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)


            '' コンテキストメニューを表示 マウスボタンが押された際の処理
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso _
                TreeView1.SelectedNode IsNot Nothing Then '' 右クリックなら
                ' Or evaluates both sides, but the right side checks for Nothing itself, so the
                ' menu is not accessed when it is Nothing. A menu that is already open is not
                ' replaced.
                If mContextMenu Is Nothing Or _
                    (mContextMenu IsNot Nothing AndAlso _
                    Not mContextMenu.IsShowing) Then        ' メニュー表示中でなければ

                    CreateContextMenu(TreeView1.SelectedNode)

                    If mContextMenu IsNot Nothing Then
                        '' コンテキストメニュー表示
                        TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip
                        ' Shown explicitly because the strip was attached only after the click.
                        mContextMenu.ContextMenuStrip.Show(TreeView1, _
                                                           New Point(e.X, e.Y))


                    End If


                End If

            End If

        Catch ex As System.Exception
            ' Errors are reported and not rethrown, so the tree stays usable.
            ErrorMessage(ex)
        End Try

    End Sub
#End Region
#Region "ツリービューのノードをクリックしたときの動作"
    '' ツリービューのノードをクリックしたときの動作
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        ' Shows the selected node's panel and rebuilds its context menu. Only the side (tool or
        ' main) that owns the node keeps an enabled panel.
        Try

            ' Tags starting with "Tool" belong to the tool tree and its data.
            If e.Node.Tag.ToString.Substring(0, 4) = "Tool" Then

                ''パネルに表示
                mTreeCtrlOfTool.ChangePanel(Me, e.Node, mSettingTool)

                ''ノードが変わる場合、以前のパネルに表示されているデータをデータベースに退避し、パネルをし使用不能にする
                If mTreeCtrl IsNot Nothing Then
                    ' Saves the main panel into mSetting and disables it, so edits are not lost
                    ' and only one side stays editable.
                    mTreeCtrl.PerviousPanelSave(mSetting)
                    mTreeCtrl.DisableAllPanel()
                End If

            Else

                '' パネルに表示
                mTreeCtrl.ChangePanel(Me, e.Node, mSetting)

                ''ノードが変わる場合、以前のパネルに表示されているデータをデータベースに退避し、パネルをし使用不能にする
                If mTreeCtrlOfTool IsNot Nothing Then
                    ' The same step for the tool side when a main node is selected.
                    mTreeCtrlOfTool.PerviousPanelSave(mSettingTool)
                    mTreeCtrlOfTool.DisableAllPanel()
                End If
            End If


            ' An open menu is left untouched. HomeType yields no menu, which removes the tree's
            ' strip.
            If (mContextMenu Is Nothing) Or _
                (mContextMenu IsNot Nothing AndAlso _
                    Not mContextMenu.IsShowing) Then                ' メニュー表示中でなければ

                CreateContextMenu(TreeView1.SelectedNode)

                If mContextMenu IsNot Nothing Then
                    ''     'コンテキストメニュー表示
                    TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip

                Else
                    TreeView1.ContextMenuStrip = Nothing
                End If

            End If

        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try

    End Sub
#End Region
#Region "コンテキストメニューの一括設定"
    ''' <summary>
    ''' Builds mContextMenu for vNode's Tag. HomeType leaves mContextMenu as Nothing, so callers
    ''' must check for Nothing. Every other tag gets a new, cleared menu, and its items depend on
    ''' the tag.
    ''' </summary>
    Private Sub CreateContextMenu(ByVal vNode As TreeNode)

        ' Every menu item routes its clicks to ContextMenu_Click.
        Dim dClick As BaseContextMenuClass.dClick = AddressOf ContextMenu_Click


        Select Case vNode.Tag
            Case "HomeType"
                ' Callers read Nothing as "no menu" and clear TreeView1.ContextMenuStrip.
                mContextMenu = Nothing
                Exit Sub


        End Select

        '' コンテキストメニュー作成
        mContextMenu = New AppConfigMenuClass(Me, vNode, mTreeCtrl, ImageList1)

        With mContextMenu

            ' Starts from an empty item list before adding the items for this tag.
            .MenuItemClear()

            Select Case vNode.Tag


                Case "HomeType"
                    Exit Sub

                Case "SequentialNumberListType"
                    '' 連番管理ノード用メニュー作成

                    .AddCustomMenuOfSequentialNumberListNode(dClick)

                Case "SequentialNumberType"
                    '' 連番ノード用メニュー作成

                    .AddCustomMenuOfSequentialNumberNode(dClick)

                Case "DatabaseListType"
                    '' データベース管理ノード用メニュー作成

                    .AddCustomMenuOfDatabaseListNode(dClick)


                Case "DatabaseType"
                    '' データベースノード用メニュー作成

                    .AddCustomMenuOfDatabaseNode(dClick)
                Case "MailServerListType"
                    '' メールサーバー管理ノード用メニュー作成

                    .AddCustomMenuOfMailServerListNode(dClick)
                Case "MailServerType"
                    '' メールサーバーノード用メニュー作成

                    .AddCustomMenuOfMailServerNode(dClick)
                Case "FolderType"
                    '' フォルダーノード用メニュー作成

                    .AddCustomMenuOfFolderNode(dClick)
                Case "CommentType"
                    '' 注釈ノード用メニュー作成

                    .AddCustomMenuOfBatchNode(dClick, "Comment")

                Case "BatchListType"
                    '' バッチファイル供用のノードを選択した場合

                    .AddCustomMenuOfBatchListNode(dClick)


                Case "BatchType"
                    '' バッチファイル供用のノードを選択した場合

                    .AddCustomMenuOfBatchNode(dClick, "Batch")

                ' These loop kinds share the "Loop" item set, while LoopType and LoopFileType use
                ' "Loop2".
                Case "LoopTextType", "LoopRecordType", "LoopProcessType", "LoopXdwPageType", "LoopXdwAnnotationType"
                    '' ループノード用の処理

                    .AddCustomMenuOfBatchNode(dClick, "Loop")

                Case "LoopType", "LoopFileType"
                    '' ループノード用の処理

                    .AddCustomMenuOfBatchNode(dClick, "Loop2")

                Case "IfType"
                    '' IFノード用の処理

                    .AddCustomMenuOfBatchNode(dClick, "If")

                Case "IfThenType", "IfElseType"
                    '' IFノード用の処理

                    .AddCustomMenuOfBatchNode(dClick, "IfThenElse")

                ' Nodes that produce something to iterate get a menu item that adds the matching
                ' loop node beneath them.
                Case "ReadTextType"
                    'テキスト読込み(ループ変数)ノードを選択した場合

                    .AddCustomMenuOfProcInLoopNode("AddLoopText", dClick)

                Case "SearchFileType"
                    'セット(ファイル)ノードを選択した場合

                    .AddCustomMenuOfProcInLoopNode("AddLoopFile", dClick)

                Case "SearchProcessType" 'プロセス検索系ノード
                    .AddCustomMenuOfProcInLoopNode("AddLoopProcess", dClick)

                Case "ExecuteSqlType" 'SQL発行系ノード
                    .AddCustomMenuOfProcInLoopNode("AddLoopRecord", dClick)

                Case "OpenXdwType" 'XDWファイルを開くノード
                    .AddCustomMenuOfProcInLoopNode("AddLoopXdwPage", dClick)

                Case "XdwGetAnnotationType" 'Xdwの注釈群取得ノード
                    .AddCustomMenuOfProcInLoopNode("AddLoopXdwAnnotation", dClick)

                ' Tool home gets a menu with no custom items.
                Case "ToolHomeType"

                Case "ToolReplaceListType"
                    '' 更新・属性変更処理用メニュー作成

                    .AddCustomMenuOfToolReplaceListNode(dClick)

                Case "ToolReplaceType"
                    '' 更新・属性変更処理用メニュー作成

                    .AddCustomMenuOfToolReplaceNode(dClick)

                Case "ToolFolderType"
                    '' テスト用フォルダー選択メニュー作成

                    .AddCustomMenuOfToolFolderNode(dClick)
                ' Any other tag is treated as a plain process node.
                Case Else

                    .AddCustomMenuOfProcNode(dClick)


            End Select

        End With
    End Sub
#End Region
#Region "TreeView1のラベル編集が完了した時"
    ''' <summary>
    ''' Rejects a new label that is already used within the scope set by the node's Tag. e.Label is
    ''' Nothing when the edit was cancelled, so no check runs. CancelEdit keeps the old text.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit

        ' Scopes: BatchType checks all nodes under GetNode with argument 1, FolderType,
        ' DatabaseType and MailServerType check only their siblings, and any other tag checks all
        ' nodes under the "BatchType" node.
        Try
            '' 入力された名称を変換したりする
            If Not e.Label Is Nothing Then
                '' パスのname属性が重複するとおかしなことになるため重複のチェック
                '' 値＝BatchTypeの場合
                '' Ex)BatchType バッチファイル(A)を保存　というフォルダーがあり、
                '' その下に  BatchType フォルダー(B) というフォルダーがあつたとして
                '' nameのパス名は次のように設定される  BatchType/バッチファイル(A)/BatchType フォルダー(B)
                '' BatchType フォルダー(B)をコピーして Nodeを移動すると Nodeのテキストの存在する方が表示されてしますため
                ''   次のようにユニークな名前を再設定する　→　BatchType フォルダー
                If e.Node.Tag = "BatchType" Then

                    '' 自分のNodeを指定して、ユニークなテキストが存在するか調べる
                    If mTreeCtrl. _
                            ExistsUniqueTextInAllNode(mTreeCtrl.GetNode(e.Node, 1).Nodes, e.Label, "BatchType", e.Node) Then

                        ' Shows the duplicate-name error with the "Err" kind. CancelEdit on the
                        ' next step keeps the old text.
                        mMsg.MessageOut("既に使用されている名前です。", "Err")

                        ''エラーの場合
                        e.CancelEdit = True

                    End If

                ElseIf e.Node.Tag = "FolderType" Then
                    '' 兄弟Nodeを指定して、ユニークなテキストが存在するか調べる
                    If mTreeCtrl.ExistsUniqueText _
                    (e.Node.Parent.Nodes, e.Label, "FolderType", e.Node) Then

                        ' Same error for a folder name that a sibling already uses.
                        mMsg.MessageOut("既に使用されている名前です。", "Err")

                        ''エラーの場合
                        e.CancelEdit = True

                    End If

                    ' ''メールサーバーノードとデータベースノードは兄弟Nodeを指定
                ElseIf e.Node.Tag = "DatabaseType" OrElse e.Node.Tag = "MailServerType" Then
                    '' 兄弟Nodeを指定して、ユニークなテキストが存在するか調べる
                    If mTreeCtrl.ExistsUniqueText _
                    (e.Node.Parent.Nodes, e.Label, "", e.Node) Then

                        ' Database and mail server names need to differ only among siblings, and
                        ' the type filter is empty.
                        mMsg.MessageOut("既に使用されている名前です。", "Err")

                        ''エラーの場合
                        e.CancelEdit = True

                    End If

                Else
                    ''自分のNodeを指定して、ユニークなテキストが存在するか調べる
                    If mTreeCtrl. _
                            ExistsUniqueTextInAllNode( _
                            mTreeCtrl.GetNode(e.Node, "BatchType").Nodes, _
                            e.Label, "", e.Node) Then

                        ' Process nodes must be unique across the whole batch subtree.
                        mMsg.MessageOut("既に使用されている名前です。", "Err")

                        ''エラーの場合
                        e.CancelEdit = True


                    End If

                End If

            End If


            ' Reattaches the current menu after the edit.
            If mContextMenu IsNot Nothing Then
                '' コンテキストメニュー表示
                TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip
            Else
                TreeView1.ContextMenuStrip = Nothing
            End If

            ' Label editing is switched off after every edit, so each new edit must turn it on
            ' again.
            TreeView1.LabelEdit = False

        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try


    End Sub
#End Region

#Region "設定の読み込み等"
    ''' <summary>
    ''' Points mSetting at the library's gConfig and then loads the sequence-number settings. A
    ''' failure there is reported but does not stop the form.
    ''' </summary>
    Private Sub LoadSetting()

        ''設定データベース生成
        mSetting = eDocArrangement2Lib.ModuleMain.gConfig

        '' 連番設定読込み
        Try

            ' Reading the sequence-number settings can fail on the shared file path or its access
            ' rights.
            Call LoadSeqNumberSetting()
        Catch ex As System.Exception

            Try
                ' Thrown and caught at once so that ErrorMessage receives an AppException carrying
                ' a user-facing message, with the original message in DetailMessage.
                Throw New AppException("連番設定ファイルの読み込みでエラーが発生しました。連番共有ファイルのパスやアクセス権を確認してください。") _
                With {.DetailMessage = ex.Message}
            Catch ex2 As System.Exception
                ErrorMessage(ex2)
            End Try

        End Try

    End Sub
#End Region

#Region "バッチ起動用プロセス群作成"

    ''パスワード系をファイルサイズが小さいため個別処理
    Private Sub mTreeCtrl_eCustomLoad(ByVal vCtrlSaveLoad As eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass, ByVal vData As eDocArrangement2Lib.TreeDBClass, ByVal vGroupName As String, ByVal vContainer As System.Windows.Forms.Control.ControlCollection) Handles mTreeCtrl.eCustomLoad

        ' Password fields are stored encrypted in their own thread of the group. On load, the
        ' stored "Text" is decrypted into the text box with the same key that eCustomSave encrypts
        ' with.
        If vGroupName = "MailServerType" Then
            Dim lT As TreeDBClass

            lT = vData.Thread("MailServerType").CreateThread("txtMailServerSmtpAuthPassword")

            txtMailServerSmtpAuthPassword.Text = _
                               CryptRc4Class.DecryptString(lT.DataValue("Text"), "<SMTP_PASSWORD_KEY>")

        End If
        If vGroupName = "ArchiveType" Then
            ''Zipファイルを解凍する場合のパスワード
            Dim lT As TreeDBClass

            lT = vData.Thread("ArchiveType").CreateThread("txtArchivePassword")

            ' The archive password uses AppArchiveClass.ZIP_PASS as its key, so changing that
            ' constant makes previously saved values decrypt differently.
            txtArchivePassword.Text = _
                               CryptRc4Class.DecryptString(lT.DataValue("Text"), AppArchiveClass.ZIP_PASS)

        End If

        If vGroupName = "PasteAnnoTextType" Then
            ' After the values are loaded, the checkbox handlers run with Nothing arguments so
            ' that dependent controls match the loaded check state. Those handlers must accept a
            ' Nothing sender.
            Call chkPasteAnnoTextFontDisp_CheckedChanged(Nothing, Nothing)

        End If
        If vGroupName = "HomeType" Then
            Call chkCommonWriteLog_CheckedChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of eCustomLoad. For the two password groups it writes a "TextBox" type and the
    ''' encrypted text into the field's thread. Each key here must match the one used on load, or
    ''' the saved text will not decrypt back to the original.
    ''' </summary>
    Private Sub mTreeCtrl_eCustomSave(ByVal vCtrlSaveLoad As eDocArrangement2Lib.CtrlSaveLoadForTreeDBClass, ByVal vData As eDocArrangement2Lib.TreeDBClass, ByVal vGroupName As String, ByVal vContainer As System.Windows.Forms.Control.ControlCollection) Handles mTreeCtrl.eCustomSave
        Dim lT As TreeDBClass

        If vGroupName = "MailServerType" Then

            lT = vData.Thread("MailServerType").CreateThread("txtMailServerSmtpAuthPassword")
            lT.AddData("TextBox", "Type")
            lT.AddData(CryptRc4Class.CryptString( _
                txtMailServerSmtpAuthPassword.Text, "<SMTP_PASSWORD_KEY>"), "Text")

        End If
        If vGroupName = "ArchiveType" Then
            ''Zipファイルを解凍する場合のパスワード
            lT = vData.Thread("ArchiveType").CreateThread("txtArchivePassword")
            ' Records the control type next to the value, in the same Type/Text layout that
            ' eCustomLoad reads back.
            lT.AddData("TextBox", "Type")
            lT.AddData(CryptRc4Class.CryptString( _
                txtArchivePassword.Text, AppArchiveClass.ZIP_PASS), "Text")

        End If

    End Sub

#End Region

#End Region


End Class
