' Fills the inherited context menu strip with the right-click entries for one node of the
' configuration tree, choosing them by the kind of node: list roots, setting folders, batch
' settings, processing steps, sequential numbers, databases, mail servers and search-and-replace
' tools. A caller builds the object with the form, the clicked node, the tree control and an image
' list, then calls the one AddCustomMenuOf method that matches that node. Each entry is created
' through the inherited AddMenu, AddSubMenu and AddSeparator helpers, and the caller's pClick
' delegate is passed along with a command name such as AddBatch or UpProc. The node held in
' mTreeNode decides which entries appear and whether Up and Down are enabled, from its position
' among its siblings. For processing steps, AddProcMenu also walks the node's ancestors through
' FindTagEnumerateInLoopProc, so loops over an enclosing file search, text read, process search,
' SQL, XDW document or annotation step can be offered.
Imports eDocArrangement2Lib

Public Class AppConfigMenuClass
    Inherits BaseContextMenuClass
    ''' <summary>
    ''' The node the menu is built for. Every Up/Down decision and every Tag test below reads it, so
    ''' it must be set before any AddCustomMenuOf method runs.
    ''' </summary>
    Private mTreeNode As TreeNode
    ''' <summary>
    ''' Lets a caller read or replace the node after construction. The setter only assigns the
    ''' field, so entries already added to the strip stay as they were; a new node needs a fresh
    ''' call to the matching AddCustomMenuOf method.
    ''' </summary>
    Public Property TreeNode() As TreeNode
        Get
            Return mTreeNode
        End Get
        Set(Value As TreeNode)
            mTreeNode = Value
        End Set
    End Property
    ''' <summary>
    ''' Tree-and-panel control handed in by the caller and kept for the life of this menu object.
    ''' </summary>
    Private mTreeCtrl As TreeAndPanelContorlForTreeDBClass

    ''' <summary>
    ''' Passes the form to the base class, then keeps the node and tree control, so the node is
    ''' available to every builder method that follows.
    ''' </summary>
    Public Sub New(vForm As Form, vTreeNode As TreeNode,
                   vTreeCtrl As TreeAndPanelContorlForTreeDBClass,
                   vImageList As ImageList)
        MyBase.New(vForm)
        mTreeNode = vTreeNode
        mTreeCtrl = vTreeCtrl
        ' Attaching the image list here is what lets the later image keys resolve, such as Loop16,
        ' Cut16 or Up16. AddProcMenu reads mContextMenuStrip.ImageList.Images directly, so a
        ' Nothing list would fail there as soon as the first icon is set.
        mContextMenuStrip.ImageList = vImageList
    End Sub

    ''' <summary>
    ''' The sequential-number list root offers only two entries: adding an entry and pasting inside.
    ''' There is no rename, delete, cut, copy or move entry for the list itself.
    ''' </summary>
    Public Sub AddCustomMenuOfSequentialNumberListNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            ' Ctrl+Shift+V is the inner-paste shortcut throughout this class. Ctrl+V pastes before
            ' and Ctrl+Alt+V pastes after, wherever those variants appear.
            AddMenu(pClick, .Items, "Add", "連番の追加", "AddSequentialNumber", "")

            AddMenu(pClick, .Items, "Add", "中に貼り付け(&I)", "PasteSequentialNumberInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)
        End With
    End Sub

    ''' <summary>
    ''' Same two-entry shape as the sequential-number list, with database command names.
    ''' </summary>
    Public Sub AddCustomMenuOfDatabaseListNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "Add", "データベースの追加", "AddDatabase", "")

            AddMenu(pClick, .Items, "Add", "中に貼り付け(&I)", "PasteDatabaseInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)
        End With
    End Sub

    ''' <summary>
    ''' Same two-entry shape again, with mail-server command names.
    ''' </summary>
    Public Sub AddCustomMenuOfMailServerListNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "Add", "メールサーバーの追加", "AddMailServer", "")

            AddMenu(pClick, .Items, "Add", "中に貼り付け(&I)", "PasteMailServerInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)
        End With
    End Sub

    ''' <summary>
    ''' A folder of batch settings can add a setting or a subfolder, and can be renamed, deleted,
    ''' pasted into or beside, expanded or collapsed, and moved among its siblings.
    ''' </summary>
    Public Sub AddCustomMenuOfFolderNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            'New
            AddMenu(pClick, .Items, "Add", "設定の追加", "AddBatch", "")
            AddMenu(pClick, .Items, "Add", "設定フォルダの追加", "AddFolder", "")

            'Rename
            AddSeparator()
            ' F2 is the rename shortcut in every builder here, and Ctrl+Delete is the delete
            ' shortcut.
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameFolder", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteFolder", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()
            ' vSub only holds the paste submenu long enough to fill its DropDownItems. Setting it
            ' to Nothing afterwards leaves the submenu attached to the strip.
            Dim vSub As ToolStripMenuItem

            'Paste
            vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            ' A folder accepts all three paste positions: inside, before and after.
            AddMenu(pClick, vSub.DropDownItems, "Add", "中に設定を貼り付け(&I)", "PasteSettingInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)

            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に設定を貼り付け(&P)", "PasteSettingBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に設定を貼り付け(&K)", "PasteSettingAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'All
            AddMenu(pClick, .Items, "ExpandAll", "全て展開する(&E)", "ExpandAll", "", Keys.Control Or Keys.E)
            AddMenu(pClick, .Items, "CollapseAll", "全て折りたたむ(&L)", "CollapseAll", "", Keys.Control Or Keys.L)

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpFolder", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpFolder", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownFolder", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownFolder", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The root list of batch settings has the same add entries as a folder. It has no rename,
    ''' delete or Up/Down entries, and its paste submenu carries only the inner variant.
    ''' </summary>
    Public Sub AddCustomMenuOfBatchListNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip

            'New
            AddMenu(pClick, .Items, "Add", "設定の追加", "AddBatch", "")
            AddMenu(pClick, .Items, "Add", "設定フォルダの追加", "AddFolder", "")

            AddSeparator()

            Dim vSub As ToolStripMenuItem

            'Paste
            vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "中に設定を貼り付け(&I)", "PasteSettingInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)
            vSub = Nothing

            AddSeparator()

            'All
            AddMenu(pClick, .Items, "ExpandAll", "全て展開する(&E)", "ExpandAll", "", Keys.Control Or Keys.E)
            AddMenu(pClick, .Items, "CollapseAll", "全て折りたたむ(&L)", "CollapseAll", "", Keys.Control Or Keys.L)
        End With
    End Sub

    ''' <summary>
    ''' mode picks the entry set. If gets no add-processing submenu and only before/after paste.
    ''' Batch gets setting cut/copy plus setting before/after and processing inner paste. If,
    ''' Comment and Loop2 get processing cut/copy. IfThenElse gets inner paste only and no Up/Down.
    ''' Any other string, Loop for example, gets the add submenu and inner, before and after paste.
    ''' </summary>
    Public Sub AddCustomMenuOfBatchNode(pClick As BaseContextMenuClass.dClick, mode As String)
        Dim vSub As ToolStripMenuItem
        With mContextMenuStrip
            'New(All)
            If mode <> "If" Then
                AddProcMenu(pClick)
            End If

            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameBatch", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteBatch", "Delete16",
                    Keys.Control Or Keys.Delete)

            ' Only a Batch node offers cutting and copying the whole setting, under the CutBatch
            ' and CopyBatch commands.
            If mode = "Batch" Then
                AddSeparator()

                'CutBatch
                AddMenu(pClick, .Items, "CutBatch", "設定を切り取り(&X)", "CutBatch", "Cut16",
                        Keys.Control Or Keys.X)

                'CopyBatch
                AddMenu(pClick, .Items, "CopyBatch", "設定をコピー(&C)", "CopyBatch", "Copy16",
                        Keys.Control Or Keys.C)
            End If

            ' If, Comment and Loop2 nodes can be cut or copied as processing steps. Batch,
            ' IfThenElse and any other mode get no cut or copy entry at all.
            If mode = "If" Or mode = "Comment" Or mode = "Loop2" Then
                AddSeparator()

                'Cut
                AddMenu(pClick, .Items, "Cut", "処理を切り取り(&X)", "CutProc", "Cut16",
                        Keys.Control Or Keys.X)

                'Copy
                AddMenu(pClick, .Items, "Copy", "処理をコピー(&C)", "CopyProc", "Copy16",
                        Keys.Control Or Keys.C)
            End If

            'Paste
            If mode <> "If" Then
                vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")

                ' A Batch node first gets setting-level before and after paste, then a separator,
                ' then the processing-level inner paste.
                If mode = "Batch" Then
                    AddMenu(pClick, vSub.DropDownItems, "Add", "直前に設定を貼り付け(&P)", "PasteSettingBefore",
                            "", Keys.Control Or Keys.V)
                    AddMenu(pClick, vSub.DropDownItems, "Add", "直後に設定を貼り付け(&K)", "PasteSettingAfter",
                            "", Keys.Control Or Keys.V Or Keys.Alt)

                    ' A plain ToolStripSeparator is added straight to the submenu's items. It
                    ' splits setting-level paste from processing-level paste.
                    vSub.DropDownItems.Add(New ToolStripSeparator)
                End If

                AddMenu(pClick, vSub.DropDownItems, "Add", "中に処理を貼り付け(&I)", "PasteProcInner",
                        "", Keys.Control Or Keys.Shift Or Keys.V)
                ' Processing before/after paste is left out for Batch, which already has the
                ' setting-level pair, and for IfThenElse. Traced: for Comment the submenu holds
                ' inner, before and after; for IfThenElse only inner; for Batch setting-before,
                ' setting-after, a separator and inner.
                If mode <> "Batch" And mode <> "IfThenElse" Then
                    AddMenu(pClick, vSub.DropDownItems, "Add", "直前に処理を貼り付け(&P)", "PasteProcBefore",
                            "", Keys.Control Or Keys.V)
                    AddMenu(pClick, vSub.DropDownItems, "Add", "直後に処理を貼り付け(&K)", "PasteProcAfter",
                            "", Keys.Control Or Keys.V Or Keys.Alt)
                End If

                vSub = Nothing
            Else
                ' Mode If reaches here. Its paste submenu has only before and after, with no inner
                ' entry.
                vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
                AddMenu(pClick, vSub.DropDownItems, "Add", "直前に処理を貼り付け(&P)", "PasteProcBefore",
                        "", Keys.Control Or Keys.V)
                AddMenu(pClick, vSub.DropDownItems, "Add", "直後に処理を貼り付け(&K)", "PasteProcAfter",
                        "", Keys.Control Or Keys.V Or Keys.Alt)
                vSub = Nothing
            End If

            AddSeparator()

            'All
            AddMenu(pClick, .Items, "ExpandAll", "全て展開する(&E)", "ExpandAll", "", Keys.Control Or Keys.E)
            AddMenu(pClick, .Items, "CollapseAll", "全て折りたたむ(&L)", "CollapseAll", "", Keys.Control Or Keys.L)

            ' IfThenElse nodes get no Up/Down entries. All other modes get them, disabled at the
            ' first and last sibling positions in the same way as the folder menu.
            If mode <> "IfThenElse" Then
                AddSeparator()

                'Up
                If (Me.mTreeNode.Index = 0) Then
                    AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpBatch", "Up16",
                            Keys.Control Or Keys.Up).Enabled = False
                Else
                    AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpBatch", "Up16",
                            Keys.Control Or Keys.Up)
                End If

                'Down
                If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                    AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownBatch", "Down16",
                            Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
                Else
                    AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownBatch", "Down16",
                            Keys.Control Or Keys.Space Or Keys.Back)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the add-processing submenu. When the node is itself one of the six loop-source types,
    ''' the submenu holds a single loop entry for that node. Otherwise it lists loop entries for
    ''' each enclosing loop-source ancestor, then the fixed step types, then a nested DocuWorks
    ''' submenu.
    ''' </summary>
    Private Sub AddProcMenu(pClick As BaseContextMenuClass.dClick)
        ' Receives the loop-source ancestors, keyed by node Text with each node's Tag stored under
        ' Tag. It is filled only when none of the early exits below is taken.
        Dim vVarData As DataClass = New DataClass()
        With mContextMenuStrip
            ' Sub1 is added to the strip before the Tag checks, so even the early-exit cases leave
            ' a one-entry submenu behind.
            Dim vSub1 = AddSubMenu(.Items, "Sub1", "処理の追加", "")

            ' A node that produces something to iterate, here a file search, gets only the loop
            ' over itself, labelled with its own Text. The method then returns before the general
            ' entries are added.
            If Me.mTreeNode.Tag = "SearchFileType" Then
                AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイルの繰り返し(" & Me.mTreeNode.Text & ")", "AddLoopFile",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                Exit Sub
            ElseIf Me.mTreeNode.Tag = "ReadTextType" Then
                AddMenu(pClick, vSub1.DropDownItems, "Add", "テキスト行の繰り返し(" & Me.mTreeNode.Text & ")", "AddLoopText",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                Exit Sub
            ElseIf Me.mTreeNode.Tag = "SearchProcessType" Then
                AddMenu(pClick, vSub1.DropDownItems, "Add", "プロセスの繰り返し(" & Me.mTreeNode.Text & ")", "AddLoopProcess",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                Exit Sub
            ElseIf Me.mTreeNode.Tag = "ExecuteSqlType" Then
                ' The record loop is kept in vMenu because, unlike the other early-exit cases, its
                ' Enabled state is set after it is created.
                Dim vMenu As ToolStripMenuItem = AddMenu(pClick, vSub1.DropDownItems, "Add", "レコードの繰り返し(" & Me.mTreeNode.Text & ")", "AddLoopRecord",
                        "")
                vMenu.Image = mContextMenuStrip.ImageList.Images("Loop16")
                ' The record loop is enabled only when the form's chkExecuteSqlResultSql box is
                ' checked. mForm must be a FormConfig here, or CType throws InvalidCastException.
                If CType(Me.mForm, FormConfig).chkExecuteSqlResultSql.Checked = True Then
                    vMenu.Enabled = True
                Else
                    vMenu.Enabled = False
                End If
                Exit Sub
            ElseIf Me.mTreeNode.Tag = "OpenXdwType" Then
                AddMenu(pClick, vSub1.DropDownItems, "Add", "ページの繰り返し(" & Me.mTreeNode.Text & ")", "AddLoopXdwPage",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                Exit Sub
            ElseIf Me.mTreeNode.Tag = "XdwGetAnnotationType" Then
                AddMenu(pClick, vSub1.DropDownItems, "Add", "アノテーションの繰り返し(" & Me.mTreeNode.Text & ")", "AddLoopXdwAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                Exit Sub
            End If
            ' Walks from this node up to the root. The node itself is part of the walk but cannot
            ' match, because every loop-source Tag was already handled by the early exits above.
            FindTagEnumerateInLoopProc(Me.mTreeNode, vVarData)
            ' Four of the six loop-source types each add one loop entry to Sub1 per matching
            ' ancestor, labelled with that ancestor's Text. For example, a step under a
            ' ReadTextType node named Lines gets a text-line loop entry ending in (Lines).
            ' OpenXdwType and XdwGetAnnotationType are skipped here and listed in the DocuWorks
            ' submenu instead.
            For Each vName In vVarData.Key
                Dim vSearchType = vVarData.Thread(vName).DataValue("Tag")
                If vSearchType = "SearchFileType" Then
                    AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイルの繰り返し(" & vName & ")", "AddLoopFile",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                ElseIf vSearchType = "ReadTextType" Then
                    AddMenu(pClick, vSub1.DropDownItems, "Add", "テキスト行の繰り返し(" & vName & ")", "AddLoopText",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                ElseIf vSearchType = "SearchProcessType" Then
                    AddMenu(pClick, vSub1.DropDownItems, "Add", "プロセスの繰り返し(" & vName & ")", "AddLoopProcess",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                ElseIf vSearchType = "ExecuteSqlType" Then
                    AddMenu(pClick, vSub1.DropDownItems, "Add", "レコードの繰り返し(" & vName & ")", "AddLoopRecord",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                End If
            Next

            ' The fixed step types follow the ancestor loop entries, so the loops over enclosing
            ' sources sit at the top of Sub1.
            AddMenu(pClick, vSub1.DropDownItems, "Add", "コメント", "AddComment",
                        "").Image = mContextMenuStrip.ImageList.Images("Comment16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイルの繰り返し(メイン画面のファイルリスト)", "AddLoopFileMain",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "繰り返し", "AddLoop",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "条件分岐", "AddIf",
                        "").Image = mContextMenuStrip.ImageList.Images("If16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイル移動", "AddFileMove",
                        "").Image = mContextMenuStrip.ImageList.Images("Move16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイルコピー", "AddFileCopy",
                        "").Image = mContextMenuStrip.ImageList.Images("Copy16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイル削除", "AddDeleteFile",
                        "").Image = mContextMenuStrip.ImageList.Images("DeleteFile16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "コマンド実行", "AddCommand",
                        "").Image = mContextMenuStrip.ImageList.Images("Command16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "フォルダ作成", "AddCreateFolder",
                        "").Image = mContextMenuStrip.ImageList.Images("AddFolder16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "PDF変換", "AddConvertPdf",
                        "").Image = mContextMenuStrip.ImageList.Images("Pdf16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "マクロ実行", "AddMacro",
                        "").Image = mContextMenuStrip.ImageList.Images("Macro16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "テキスト読み込み", "AddReadText",
                        "").Image = mContextMenuStrip.ImageList.Images("ReadText16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "テキスト書き込みオープン・クローズ", "AddWriteTextOpen",
                        "").Image = mContextMenuStrip.ImageList.Images("WriteText16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "テキスト書き込み", "AddWriteText",
                        "").Image = mContextMenuStrip.ImageList.Images("WriteText16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "DB接続", "AddDbConnect",
                        "").Image = mContextMenuStrip.ImageList.Images("DB16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "SQL実行", "AddExecuteSql",
                        "").Image = mContextMenuStrip.ImageList.Images("Sql16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "ファイル検索", "AddSearchFile",
                        "").Image = mContextMenuStrip.ImageList.Images("SearchFile16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "プロセス検索", "AddSearchProcess",
                        "").Image = mContextMenuStrip.ImageList.Images("Process16")
            AddMenu(pClick, vSub1.DropDownItems, "Add", "アーカイブ", "AddArchive",
                        "").Image = mContextMenuStrip.ImageList.Images("Zip16")
            ' Sub2 is nested under Sub1, so the DocuWorks steps appear one level deeper than the
            ' general steps.
            Dim vSub2 = AddSubMenu(vSub1.DropDownItems, "Sub2", "DocuWorks", "")

            ' A second pass over the same collected ancestors picks out only XDW page and
            ' annotation sources. Their loop entries are placed at the top of Sub2.
            For Each vName In vVarData.Key
                Dim vSearchType = vVarData.Thread(vName).DataValue("Tag")
                If vSearchType = "OpenXdwType" Then
                    AddMenu(pClick, vSub2.DropDownItems, "Add", "ページの繰り返し(" & vName & ")", "AddLoopXdwPage",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                ElseIf vSearchType = "XdwGetAnnotationType" Then
                    AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーションの繰り返し(" & vName & ")", "AddLoopXdwAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("Loop16")
                End If
            Next
            AddMenu(pClick, vSub2.DropDownItems, "Add", "XDW文書オープン・クローズ", "AddOpenXdw",
                        "").Image = mContextMenuStrip.ImageList.Images("Xdw16")

            AddMenu(pClick, vSub2.DropDownItems, "Add", "XBD文書オープン・クローズ", "AddOpenXbd",
                        "").Image = mContextMenuStrip.ImageList.Images("Xdw16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "QRコード読み取り", "DecodeQr",
                        "").Image = mContextMenuStrip.ImageList.Images("DecodeQr16")

            AddMenu(pClick, vSub2.DropDownItems, "Add", "QRコード読み取り(v2)", "DecodeQr2",
                        "").Image = mContextMenuStrip.ImageList.Images("DecodeQr16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "OCR読み取り", "Ocr",
                        "").Image = mContextMenuStrip.ImageList.Images("Ocr16")

            AddMenu(pClick, vSub2.DropDownItems, "Add", "DocuWorks文書変換", "ConvertXdw",
                        "").Image = mContextMenuStrip.ImageList.Images("Xdw16")


            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーション取得", "AddXdwGetAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("SearchAnnotation16")

            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーション貼り付け(テキスト)", "AddPasteTextAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("PasteAnnoText16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーション貼り付け(QRコード)", "AddPasteQrAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("PasteAnnoQr16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーション貼り付け(画像)", "AddPasteImageAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("PasteAnnoImage16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーション貼り付け(矩形)", "AddPasteRectAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("PasteAnnoRect16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーション貼り付け(直線)", "AddPasteStraightLineAnnotation",
                        "").Image = mContextMenuStrip.ImageList.Images("PasteAnnoLine16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "再DocuWorks化", "AddPrintXdw",
                        "").Image = mContextMenuStrip.ImageList.Images("PrintXdw16")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "イメージXdw変換", "AddImagingXdw",
                        "").Image = mContextMenuStrip.ImageList.Images("ImagingXdw16")
            ' This separator inside Sub2 sets the annotation-import entry apart from the rest.
            ' That entry is the only Sub2 item given no image key.
            AddSeparator(vSub2.DropDownItems, "")
            AddMenu(pClick, vSub2.DropDownItems, "Add", "アノテーションインポート", "AnnotationImport", "")
            vSub2 = Nothing
            vSub1 = Nothing
        End With
    End Sub

    ''' <summary>
    ''' A processing step always gets the full add-processing submenu, then rename, delete, cut,
    ''' copy, paste and Up/Down. Unlike the batch menu, it has no expand or collapse entries.
    ''' </summary>
    Public Sub AddCustomMenuOfProcInLoopNode(vName As String, pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            'New
            AddProcMenu(pClick)

            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameBatch", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteBatch", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            'Cut
            AddMenu(pClick, .Items, "Cut", "処理を切り取り(&X)", "CutProc", "Cut16",
                        Keys.Control Or Keys.X)

            'Copy
            AddMenu(pClick, .Items, "Copy", "処理をコピー(&C)", "CopyProc", "Copy16",
                    Keys.Control Or Keys.C)
            Dim vSub As ToolStripMenuItem

            'Paste
            vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            ' Only a node that is not itself a loop source gets paste-inside. A SearchFileType
            ' node, for instance, is offered only before and after.
            If IsInLoopProc(Me.mTreeNode.Tag) = False Then
                AddMenu(pClick, vSub.DropDownItems, "Add", "中に処理を貼り付け(&I)", "PasteProcInner",
                        "", Keys.Control Or Keys.Shift Or Keys.V)
            End If

            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に処理を貼り付け(&P)", "PasteProcBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に処理を貼り付け(&K)", "PasteProcAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' A sequential-number entry gets rename, delete, cut, copy, before/after paste and Up/Down.
    ''' Rename, delete and move reuse the generic Proc command names, while cut, copy and paste use
    ''' SequentialNumber-specific ones.
    ''' </summary>
    Public Sub AddCustomMenuOfSequentialNumberNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameProc", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteProc", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            'CutSequentialNumber
            AddMenu(pClick, .Items, "Cut", "切り取り(&X)", "CutSequentialNumber", "Cut16",
                    Keys.Control Or Keys.X)

            'CopySequentialNumber
            AddMenu(pClick, .Items, "Copy", "コピー(&C)", "CopySequentialNumber", "Copy16",
                    Keys.Control Or Keys.C)


            'Paste
            Dim vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に貼り付け(&P)", "PasteSequentialNumberBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に貼り付け(&K)", "PasteSequentialNumberAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same layout as the sequential-number entry. Cut, copy and paste use the Database command
    ''' names; rename, delete and move stay on the Proc names.
    ''' </summary>
    Public Sub AddCustomMenuOfDatabaseNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameProc", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteProc", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            'CutDatabase
            AddMenu(pClick, .Items, "Cut", "切り取り(&X)", "CutDatabase", "Cut16",
                    Keys.Control Or Keys.X)

            'CopyDatabase
            AddMenu(pClick, .Items, "Copy", "コピー(&C)", "CopyDatabase", "Copy16",
                    Keys.Control Or Keys.C)


            'Paste
            Dim vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に貼り付け(&P)", "PasteDatabaseBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に貼り付け(&K)", "PasteDatabaseAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same layout again, with MailServer command names for cut, copy and paste.
    ''' </summary>
    Public Sub AddCustomMenuOfMailServerNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameProc", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteProc", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            'Cut
            AddMenu(pClick, .Items, "Cut", "切り取り(&X)", "CutMailServer", "Cut16",
                    Keys.Control Or Keys.X)

            'Copy
            AddMenu(pClick, .Items, "Copy", "コピー(&C)", "CopyMailServer", "Copy16",
                    Keys.Control Or Keys.C)


            'Paste
            Dim vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に貼り付け(&P)", "PasteMailServerBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に貼り付け(&K)", "PasteMailServerAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub


    ''' <summary>
    ''' A plain processing step gets rename, delete, cut, copy, before/after paste and Up/Down.
    ''' Compared with AddCustomMenuOfProcInLoopNode, it has no add-processing submenu and no
    ''' paste-inside entry.
    ''' </summary>
    Public Sub AddCustomMenuOfProcNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip
            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameProc", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteProc", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            'Cut
            AddMenu(pClick, .Items, "Cut", "処理を切り取り(&X)", "CutProc", "Cut16",
                    Keys.Control Or Keys.X)

            'Copy
            AddMenu(pClick, .Items, "Copy", "処理をコピー(&C)", "CopyProc", "Copy16",
                    Keys.Control Or Keys.C)


            'Paste
            Dim vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に処理を貼り付け(&P)", "PasteProcBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に処理を貼り付け(&K)", "PasteProcAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpProc", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownProc", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The root of the search-and-replace tools can add a tool or a folder and paste inside. Only
    ''' the folder entry gets an icon, AddFolder16, set on the item that AddMenu returns.
    ''' </summary>
    Public Sub AddCustomMenuOfToolReplaceListNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip

            'New
            AddMenu(pClick, .Items, "Add", "検索・置換の追加", "AddToolReplace", "")
            AddMenu(pClick, .Items, "Add", "設定フォルダの追加", "AddToolFolder", "").Image = mContextMenuStrip.ImageList.Images("AddFolder16")


            AddSeparator()

            'Paste
            AddMenu(pClick, .Items, "Add", "中に検索・置換を貼り付け(&I)", "PasteToolReplaceInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)
        End With
    End Sub

    ''' <summary>
    ''' A single search-and-replace tool gets rename, delete, cut, copy, before/after paste and
    ''' Up/Down, all under ToolReplace command names.
    ''' </summary>
    Public Sub AddCustomMenuOfToolReplaceNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip

            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameToolReplace", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteToolReplace", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            'Cut
            AddMenu(pClick, .Items, "Cut", "切り取り(&X)", "CutToolReplace", "Cut16",
                    Keys.Control Or Keys.X)

            'Copy
            AddMenu(pClick, .Items, "Copy", "コピー(&C)", "CopyToolReplace", "Copy16",
                    Keys.Control Or Keys.C)


            'Paste
            Dim vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に貼り付け(&P)", "PasteToolReplaceBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に貼り付け(&K)", "PasteToolReplaceAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolReplace", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolReplace", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolReplace", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolReplace", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' A tool folder follows the batch folder menu with ToolReplace and ToolFolder command names.
    ''' It can add tools or subfolders, be renamed or deleted, take pastes inside, before or after,
    ''' expand or collapse, and move among its siblings.
    ''' </summary>
    Public Sub AddCustomMenuOfToolFolderNode(pClick As BaseContextMenuClass.dClick)
        With mContextMenuStrip

            'New
            AddMenu(pClick, .Items, "Add", "検索・置換の追加", "AddToolReplace", "")
            AddMenu(pClick, .Items, "Add", "設定フォルダの追加", "AddToolFolder", "").Image = mContextMenuStrip.ImageList.Images("AddFolder16")

            AddSeparator()

            'Rename
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameToolFolder", "", Keys.F2)

            'Delete
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteToolFolder", "Delete16",
                    Keys.Control Or Keys.Delete)

            AddSeparator()

            Dim vSub As ToolStripMenuItem

            'Paste
            vSub = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, vSub.DropDownItems, "Add", "中に検索・置換を貼り付け(&I)", "PasteToolReplaceInner",
                    "", Keys.Control Or Keys.Shift Or Keys.V)

            AddMenu(pClick, vSub.DropDownItems, "Add", "直前に検索・置換を貼り付け(&P)", "PasteToolReplaceBefore",
                    "", Keys.Control Or Keys.V)
            AddMenu(pClick, vSub.DropDownItems, "Add", "直後に検索・置換を貼り付け(&K)", "PasteToolReplaceAfter",
                    "", Keys.Control Or Keys.V Or Keys.Alt)
            vSub = Nothing

            AddSeparator()

            'All
            AddMenu(pClick, .Items, "ExpandAll", "全て展開する(&E)", "ExpandAll", "", Keys.Control Or Keys.E)
            AddMenu(pClick, .Items, "CollapseAll", "全て折りたたむ(&L)", "CollapseAll", "", Keys.Control Or Keys.L)

            AddSeparator()

            'Up
            If (Me.mTreeNode.Index = 0) Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolFolder", "Up16",
                        Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolFolder", "Up16",
                        Keys.Control Or Keys.Up)
            End If

            'Down
            If (Me.mTreeNode.Index = Me.mTreeNode.Parent.Nodes.Count - 1) Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolFolder", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolFolder", "Down16",
                        Keys.Control Or Keys.Space Or Keys.Back)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Recurses toward the root one parent per call, so the number of calls equals the node's depth
    ''' plus one. Each visited node whose Tag is a loop source is recorded through
    ''' CreateThread(Text), with its Tag stored under the key Tag. AddProcMenu reads that key back
    ''' with Thread(name).DataValue("Tag").
    ''' </summary>
    Public Sub FindTagEnumerateInLoopProc(vNode As TreeNode, vData As DataClass)
        ' The starting node is tested too, not just its ancestors.
        If IsInLoopProc(vNode.Tag) = True Then
            vData.CreateThread(vNode.Text).AddData(vNode.Tag, "Tag")
        End If
        ' Recursion stops at a top-level node, whose Parent is Nothing.
        If vNode.Parent IsNot Nothing Then
            FindTagEnumerateInLoopProc(vNode.Parent, vData)
        End If
    End Sub

    ''' <summary>
    ''' Reports whether a type string is one of the six loop-source types, by key membership only. A
    ''' Nothing argument would make Dictionary.ContainsKey throw ArgumentNullException, so the Tag
    ''' passed in must be set.
    ''' </summary>
    Private Function IsInLoopProc(aProcType As String)
        If GetInLoopProc().ContainsKey(aProcType) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds a fresh dictionary on every call, and only its keys are consulted. The six keys are
    ''' the same Tag strings that AddProcMenu tests one by one in its early exits.
    ''' </summary>
    Private Function GetInLoopProc() As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"SearchFileType", ""},
            {"ReadTextType", ""},
            {"SearchProcessType", ""},
            {"ExecuteSqlType", ""},
            {"OpenXdwType", ""},
            {"XdwGetAnnotationType", ""}
        }
    End Function
End Class
