' Runs the configuration form for the scheduler. On load it sizes the window, registers message
' boxes and binds to the shared schedule and config tree stores. It opens a transaction on the
' schedule store, maps tree node types to option panels and the control names each panel saves,
' restores the saved tree and its selection, and then restores the window layout. Right-click menu
' commands are dispatched by the clicked item's Tag. They add, delete, rename, copy, cut, paste,
' reorder, expand or collapse schedule and tool nodes, and keep the TreeView and the TreeDB stores
' in step. Window layout is saved separately to gConfigInfo under the group "ScheduleConfigForm".
Imports System.Drawing
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Private Sub FormConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Once MinimumSize is applied below, WinForms grows the form to at least 700 wide, so
            ' the 640 set here doesn't last as the width.
            Me.Width = 640
            Me.Height = 540
            Dim aMinimumSize As New System.Drawing.Size
            aMinimumSize.Width = 700
            aMinimumSize.Height = 540
            Me.MinimumSize = aMinimumSize
            ' SplitterDistance must lie between Panel1MinSize and the container width minus
            ' Panel2MinSize. If it doesn't, the setter throws, and the Catch below reports the
            ' error and skips the rest of loading.
            With SplitContainer1
                .Panel1MinSize = 150
                .Panel2MinSize = 460
                .SplitterDistance = 163
            End With

            ' The keys "Err", "Info" and "MsgBoxYesNo" are what MessageOut calls pass as their
            ' second argument to choose the box style, for example the paste check below uses
            ' "Err".
            mMsg = New MessageControlClass
            With mMsg
                .Form = Me
                .RegisterObject("Err", "MsgBox1", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me))
                .RegisterObject("Info", "MsgBox2", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Information, Me))
                .RegisterObject("MsgBoxYesNo", "MsgBoxYesNo", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Me))
            End With

            ' mSetting must be bound before BeginTransaction. Every panel and tree read and write
            ' that follows works on this shared schedule store inside that transaction.
            LoadSetting()
            mSetting.BeginTransaction()

            '「設定」 - 「共通設定」の部分
            Call CreateContextMenuMacro()
            ' Panels are registered by type key, and a node's type decides which panel is shown
            ' and filled for it.
            mTreeCtrl = New TreeAndPanelContorlForTreeDBClass(Me, Me.TreeView1)
            With mTreeCtrl
                .CreateControlSaveLoad(Me)
                .RegisterPanel("HomeType", PanelHome)
                .RegisterPanel("ScheduleType", PanelSchedule)
                .FillAllPanel()
            End With
            ' Only the controls named in a group are saved and loaded per node of that type. A new
            ' option control on PanelHome or PanelSchedule is not persisted until its name is
            ' added here.
            With mTreeCtrl.Ctrl.Group("HomeType")
                .AddControlName("chkCommonCopyAllUser")
                .AddControlName("chkCommonStopAfterProcessing")
                .AddControlName("chkCommonTimerStart")
                .AddControlName("chkCommonMinimized")
                .AddControlName("chkDoNotOutputEventLog")
                .AddControlName("txtStartMacro")
                .AddControlName("txtEndMacro")
            End With
            With mTreeCtrl.Ctrl.Group("ScheduleType")
                .AddControlName("tabSchedule")
                .AddControlName("cmbTargetProc")
                .AddControlName("lstTime")
                .AddControlName("txtTime")
                .AddControlName("lstOutInterval")
                .AddControlName("txtOutEndTime")
                .AddControlName("txtOutStartTime")
                .AddControlName("txtIntervalSecond")
                .AddControlName("txtIntervalMinute")
                .AddControlName("txtIntervalHour")
                .AddControlName("rdoScheduleTime")
                .AddControlName("rdoScheduleInterval")
                .AddControlName("txtWatchFolderSearchFile")
                .AddControlName("chkWatchUnderFolder")
                .AddControlName("txtWatchFolder")
                .AddControlName("txtWatchFolderRegexp")
                .AddControlName("livWatchFolder")
                .AddControlName("splitWathcFolder")
                .AddControlName("chkWriteLogNoFile")
                .AddControlName("chkRunIfFileExists")
                .AddControlName("chkOpenCheck")
                .AddControlName("txtOpenCheckTime")
                .AddControlName("chkSizeCheck")
                .AddControlName("txtSizeCheckTime")
                .AddControlName("txtExecCondition")
                .AddControlName("txtFileSearchErrorMacro")
                .AddControlName("chkMaximumNumberOfFile")
                .AddControlName("txtMaximumNumberOfFile")
                .AddControlName("chkWriteLog")
                .AddControlName("txtScheduleLogFile")
                .AddControlName("txtScheduleErrLogFile")
                .AddControlName("cboScheduleLogCharSet")
                .AddControlName("rdoScheduleLogCyclic")
                .AddControlName("rdoScheduleLogAppend")
                .AddControlName("txtScheduleLogCyclicMax")
                .AddControlName("cboScheduleLogAppendType")
            End With
            ' Only these two list boxes get SaveListItems set, which is the only list option set
            ' on them.
            mTreeCtrl.Ctrl.AddListBoxOption("lstTime").SaveListItems = True
            mTreeCtrl.Ctrl.AddListBoxOption("lstOutInterval").SaveListItems = True

            With mTreeCtrl
                ' Each node kind is tied to a panel type and an image key. The image keys must
                ' match the names added to ImageList1 just below.
                .RegisterNode("Home", "HomeType", "Home16", "")
                .RegisterNode("Schedule", "ScheduleType", "Schedule16", "")
                .BaseKeyName = "設定"
            End With

            ' The images are added before the tree is loaded from the store, so restored nodes can
            ' find their image keys.
            With Me.ImageList1.Images
                .Add("Home16", My.Resources.Home16)
                .Add("Schedule16", My.Resources.Schedule16)
                .Add("eDocArrangementTool16", My.Resources.eDocArrangementTool16)
                .Add("Folder16", My.Resources.Folder16)
                .Add("AddFolder16", My.Resources.AddFolder16)
                .Add("SearchFile16", My.Resources.SearchFile16)
            End With

            '設定ファイルのTreeView状態を読み込む
            Dim aTreeViewSaveLoad As New TreeViewSaveLoadForTreeDBClass(Me.TreeView1, Nothing)
            aTreeViewSaveLoad.TreeData = mSetting
            ' Rebuilds the nodes saved in mSetting into the empty TreeView using Add mode.
            aTreeViewSaveLoad.Load(Nothing, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, False)

            ' An empty store leaves no nodes, so a default Home node titled 共通設定 is created as the
            ' root that every later path and lookup under "Home" relies on.
            If Me.TreeView1.Nodes.Count = 0 Then
                mTreeCtrl.AddNode(Me.TreeView1.Nodes, "Home", "共通設定", "Home")
            End If

            Dim aLastSelectedNode As String
            ' The last selection is read here but applied only after LoadToolSetting has run.
            aLastSelectedNode = mSetting.DataValue("SelectedNode")
            ' Writes the Home subtree back to mSetting, so a default Home node created above is
            ' stored as well.
            aTreeViewSaveLoad.Save(TreeView1.Nodes("Home"))

            Call LoadToolSetting()

            aTreeViewSaveLoad.LoadSelectedNode("\", aLastSelectedNode)
            LoadFormSetting()
        Catch ex As Exception
            ' Any failure ends loading at that step and is shown through ErrorMessage, so later
            ' steps such as restoring the layout do not run.
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both fields refer to the global config objects rather than copies, so edits made here are
    ''' seen by everything else that uses them.
    ''' </summary>
    Private Sub LoadSetting()
        mProcSetting = eDocArrangement2Lib.ModuleMain.gConfig
        mSetting = eDocArrangement2Lib.ModuleMain.gConfigSchedule
    End Sub

    ''' <summary>
    ''' Me.Name is fixed to "FormConfig" before it is added to the group, so the stored key for the
    ''' form stays the same. SaveFormSetting depends on the same name.
    ''' </summary>
    Private Sub LoadFormSetting()
        Dim ctrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)
        Me.Name = "FormConfig"
        Dim aGroup As CtrlSaveLoadGroupClass
        aGroup = ctrlSaveLoad.Group("ScheduleConfigForm")
        aGroup.AddControlName(Me.Name)
        aGroup.AddControlName(SplitContainer1.Name)
        ' Restores the form and SplitContainer1 entries from gConfigInfo under the group
        ' "ScheduleConfigForm".
        ctrlSaveLoad.Load(eDocArrangement2Lib.ModuleMain.gConfigInfo, "ScheduleConfigForm", Me.Controls)
    End Sub
    ''' <summary>
    ''' The group has to be built with the same control names as in LoadFormSetting so saved and
    ''' loaded entries match. The save runs in its own BeginTransaction/Commit on gConfigInfo, apart
    ''' from the mSetting transaction.
    ''' </summary>
    Private Sub SaveFormSetting()
        Dim ctrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)
        Dim aGroup As CtrlSaveLoadGroupClass
        aGroup = ctrlSaveLoad.Group("ScheduleConfigForm")
        aGroup.AddControlName(Me.Name)
        aGroup.AddControlName(SplitContainer1.Name)
        eDocArrangement2Lib.ModuleMain.gConfigInfo.BeginTransaction()
        ctrlSaveLoad.Save(eDocArrangement2Lib.ModuleMain.gConfigInfo, "ScheduleConfigForm", Me.Controls)
        eDocArrangement2Lib.ModuleMain.gConfigInfo.Commit()
    End Sub

    ''' <summary>
    ''' The old menu's items are cleared before it is replaced. One ContextMenuStrip is shared by
    ''' seven macro-capable text boxes, and its custom entries are built for the node selected at
    ''' call time, so the menu has to be rebuilt to reflect a different node.
    ''' </summary>
    Private Sub CreateContextMenuMacro()
        If mMacroContextMenu IsNot Nothing Then mMacroContextMenu.MenuItemClear()
        mMacroContextMenu = New AppMacroMenuClass(Me, mProcSetting, mTreeCtrl, Me.TreeView1.SelectedNode)
        txtWatchFolder.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtExecCondition.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtStartMacro.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtEndMacro.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtFileSearchErrorMacro.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtScheduleLogFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        txtScheduleErrLogFile.ContextMenuStrip = mMacroContextMenu.ContextMenuStrip
        With mMacroContextMenu
            .AddDefaultMenuOfTextBox()
            .AddSeparator()
            .AddCustomMenuOfTextBox(Me.TreeView1.SelectedNode)
        End With

    End Sub

    ''' <summary>
    ''' Option Strict is evidently off, because sender.tag is read late-bound. mContextMenu.TreeNode
    ''' is the node the command applies to, not necessarily the selected one.
    ''' </summary>
    Private Sub ContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim aNode As TreeNode
        Try
            Select Case sender.tag
                Case "AddSchedule"
                    With mTreeCtrl
                        ' The new text is numbered from スケジュール and checked against all nodes under
                        ' the Home ancestor, not just direct children, so schedule titles stay
                        ' unique across the whole tree.
                        aNode = .AddNode(mContextMenu.TreeNode.Nodes, "Schedule", .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, "Home").Nodes, "スケジュール", True), "Schedule")
                        Me.TreeView1.SelectedNode = aNode
                    End With
                    ' Set after the new node is selected, so it lands on the panel now showing
                    ' that node as the default for a new schedule.
                    chkRunIfFileExists.Checked = True

                    Dim aTreeViewSaveLoad As New TreeViewSaveLoadForTreeDBClass(Me.TreeView1, Nothing)
                    aTreeViewSaveLoad.TreeData = mSetting
                    ' The new structure is written to mSetting at once.
                    aTreeViewSaveLoad.Save(TreeView1.Nodes("Home"))
                Case "DeleteSchedule"
                    With mTreeCtrl
                        ' The stored data is removed by the node's full key path before the
                        ' TreeNode is removed, while that path can still be computed from the
                        ' node.
                        .RemovePanel(mSetting, .GetFullPathOfKey(mContextMenu.TreeNode))
                        mContextMenu.TreeNode.Remove()
                    End With

                Case "DeleteToolReplace", "DeleteToolFolder"
                    With mTreeCtrlOfTool
                        .RemovePanel(mSettingTool, .GetFullPathOfKey(mContextMenu.TreeNode))
                        mContextMenu.TreeNode.Remove()
                    End With
                Case "RenameSchedule", "RenameToolFolder", "RenameToolReplace"
                    '選択中のノードの名前を変更
                    TreeView1.LabelEdit = True
                    mContextMenu.TreeNode.BeginEdit()
                Case "CopySchedule"
                    ' The current panel and tree are saved first, so the copy includes edits not
                    ' yet written to mSetting.
                    mTreeCtrl.SavePanelOfSelectedNode(Me, mSetting, Me.TreeView1.SelectedNode)
                    Dim aTreeViewSaveLoad As New TreeViewSaveLoadForTreeDBClass(Me.TreeView1, Nothing)
                    aTreeViewSaveLoad.TreeData = mSetting
                    aTreeViewSaveLoad.Save(TreeView1.Nodes("Home"))

                    Dim aThread As TreeDBClass
                    aThread = mSetting.ThreadOfPath(mTreeCtrl.GetFullPathOfKey(mContextMenu.TreeNode))
                    Dim aTreeDB As TreeDBClass
                    aTreeDB = aThread.Parent
                    With mContextMenu.TreeNode.Parent.Nodes
                        Dim aAfterNode As TreeNode
                        ' The last sibling is the insert anchor, so the copy always goes to the
                        ' end of the sibling list.
                        aAfterNode = .Item(.Count - 1)
                        Dim aNewName As String
                        ' The stored key of the copy is a numbered name based on "Schedule",
                        ' unique among the siblings.
                        aNewName = mTreeCtrl.GetUniqueNameOfNo(mContextMenu.TreeNode.Parent.Nodes, "Schedule", "")
                        aTreeDB.CopyThread(String.Format("\{0}\", aThread.Name), String.Format("\{0}\", aNewName))
                        Dim aNewThread As TreeDBClass
                        aNewThread = aTreeDB.Thread(aNewName)
                        ' In the copy only, the cmbTargetProc SelectedValue entry is reset. The
                        ' existence and type checks leave copies without that data untouched, and
                        ' the source schedule keeps its value.
                        If aNewThread.Exists("ScheduleType") AndAlso aNewThread.DataType("ScheduleType") = TreeDBClass.eDataType.StringData Then
                            Dim aScheduleType As TreeDBClass
                            aScheduleType = aNewThread.Thread("ScheduleType")
                            If aScheduleType.Exists("cmbTargetProc") AndAlso aScheduleType.DataType("cmbTargetProc") = TreeDBClass.eDataType.StringData Then
                                aScheduleType.Thread("cmbTargetProc").AddData("", "SelectedValue")
                            End If

                        End If

                        aTreeViewSaveLoad = New TreeViewSaveLoadForTreeDBClass(Me.TreeView1, Nothing)
                        aTreeViewSaveLoad.TreeData = aNewThread
                        ' Only the copied thread is loaded into the tree, inserted after the
                        ' anchor node, instead of reloading the whole tree.
                        aTreeViewSaveLoad.Load(aAfterNode, TreeViewSaveLoadForTreeDBClass.eCreateMode.InsertAfter, True)
                        ' The copy carries the source's display texts, so it and its children are
                        ' renumbered where a text already exists.
                        Call RenameNodeText(mTreeCtrl.GetNode(aNewThread.GetPathOfKey()))
                    End With

                Case "CopyToolReplace", "CutToolReplace"
                    ' The panel and tree are saved first so the serialized node matches what is
                    ' shown. The clipboard text carries the label that the paste commands check
                    ' for.
                    mTreeCtrlOfTool.SavePanelOfSelectedNode(Me, mSettingTool, Me.TreeView1.SelectedNode)
                    Dim aTreeViewSaveLoad As New TreeViewSaveLoadForTreeDBClass(Me.TreeView1, Nothing)
                    aTreeViewSaveLoad.TreeData = mSettingTool
                    aTreeViewSaveLoad.Save(TreeView1.Nodes("ToolHome"))

                    Dim aThread As TreeDBClass
                    aThread = mSettingTool.ThreadOfPath(mTreeCtrlOfTool.GetFullPathOfKey(mContextMenu.TreeNode))

                    Dim aDataClass As New DataClass
                    aThread.ThreadOfDataClass(aDataClass.CreateThread(aThread.Name))
                    aDataClass.ReStructure(1)

                    Dim aDataSaveLoad As New DataSaveLoadClass
                    If sender.tag = "CopyToolReplace" Or sender.tag = "CutToolReplace" Then
                        Clipboard.SetText(aDataSaveLoad.GetSaveString(aDataClass, "eDocArrangement2SchedulerToolReplace"))
                    End If
                    ' Cut runs the same copy first, then removes the data by key path and then the
                    ' node, in the same order as Delete.
                    If sender.tag.ToString.StartsWith("Cut") Then
                        With mTreeCtrlOfTool
                            .RemovePanel(mSettingTool, .GetFullPathOfKey(mContextMenu.TreeNode))
                            mContextMenu.TreeNode.Remove()
                        End With
                    End If
                Case "UpSchedule"
                    ' The first sibling can't move up and the last can't move down, so those
                    ' commands do nothing at the ends.
                    If mContextMenu.TreeNode.Index = 0 Then Exit Sub
                    Dim aNode1 As TreeNode = mContextMenu.TreeNode
                    Dim aNode2 As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1)
                    MoveNode(mTreeCtrl, mSetting, aNode1, aNode2)
                Case "DownSchedule"
                    If mContextMenu.TreeNode.Index = mContextMenu.TreeNode.Parent.Nodes.Count - 1 Then Exit Sub
                    Dim aNode1 As TreeNode = mContextMenu.TreeNode
                    Dim aNode2 As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1)
                    MoveNode(mTreeCtrl, mSetting, aNode1, aNode2)
                Case "UpToolReplace"
                    If mContextMenu.TreeNode.Index = 0 Then Exit Sub
                    Dim aNode1 As TreeNode = mContextMenu.TreeNode
                    Dim aNode2 As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1)
                    MoveNode(mTreeCtrlOfTool, mSettingTool, aNode1, aNode2)
                Case "DownToolReplace"
                    If mContextMenu.TreeNode.Index = mContextMenu.TreeNode.Parent.Nodes.Count - 1 Then Exit Sub
                    Dim aNode1 As TreeNode = mContextMenu.TreeNode
                    Dim aNode2 As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1)
                    MoveNode(mTreeCtrlOfTool, mSettingTool, aNode1, aNode2)

                Case "UpToolFolder"
                    If mContextMenu.TreeNode.Index = 0 Then Exit Sub
                    Dim aNode1 As TreeNode = mContextMenu.TreeNode
                    Dim aNode2 As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index - 1)
                    MoveNode(mTreeCtrlOfTool, mSettingTool, aNode1, aNode2)
                Case "DownToolFolder"
                    If mContextMenu.TreeNode.Index = mContextMenu.TreeNode.Parent.Nodes.Count - 1 Then Exit Sub
                    Dim aNode1 As TreeNode = mContextMenu.TreeNode
                    Dim aNode2 As TreeNode = mContextMenu.TreeNode.Parent.Nodes(mContextMenu.TreeNode.Index + 1)
                    MoveNode(mTreeCtrlOfTool, mSettingTool, aNode1, aNode2)
                ' EnsureVisible scrolls the tree so the node stays in view after expanding;
                ' CollapseAll does the same after collapsing.
                Case "ExpandAll"
                    mContextMenu.TreeNode.ExpandAll()
                    mContextMenu.TreeNode.EnsureVisible()
                    MenuEnabled(sender, True)

                Case "CollapseAll"
                    mContextMenu.TreeNode.Collapse(False)
                    mContextMenu.TreeNode.EnsureVisible()
                    MenuEnabled(sender, True)
                Case "PasteToolReplaceBefore", "PasteToolReplaceAfter", "PasteToolReplaceInner"
                    Dim aReplaceData As String
                    aReplaceData = Clipboard.GetText()
                    ' The label must be at position 0. Text that has the label later, such as
                    ' "x[!LABEL_...]" where IndexOf gives 1, is rejected like text with no label
                    ' at all.
                    If aReplaceData.IndexOf("[!LABEL_eDocArrangement2SchedulerToolReplace]") <> 0 Then
                        mMsg.MessageOut("クリップボードに有効なデータがありません。コピーを行う検索・置換のノードを右クリックしてコピーを行ってください。" & Environment.NewLine, "Err")
                        Exit Sub
                    End If
                    ' PasteProc receives 0 to paste before the node, 1 to paste after it and 2 to
                    ' paste inside it.
                    If sender.tag = "PasteToolReplaceBefore" Then
                        PasteProc(aReplaceData, 0, "eDocArrangement2SchedulerToolReplace", mSettingTool, mTreeCtrlOfTool)
                    ElseIf sender.tag = "PasteToolReplaceAfter" Then
                        PasteProc(aReplaceData, 1, "eDocArrangement2SchedulerToolReplace", mSettingTool, mTreeCtrlOfTool)
                    ElseIf sender.tag = "PasteToolReplaceInner" Then
                        PasteProc(aReplaceData, 2, "eDocArrangement2SchedulerToolReplace", mSettingTool, mTreeCtrlOfTool)
                    End If

                Case "AddToolReplace"
                    With mTreeCtrlOfTool
                        ' Unlike a new schedule, a new tool node's text only has to be unique
                        ' among the direct children of the clicked node.
                        aNode = .AddNode(mContextMenu.TreeNode.Nodes, "ToolReplace", .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, "文字列検索・置換", True), "ToolReplace")
                        Me.TreeView1.SelectedNode = aNode
                    End With

                Case "AddToolFolder"
                    With mTreeCtrlOfTool
                        aNode = .AddNode(mContextMenu.TreeNode.Nodes, "ToolFolder", .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, "フォルダ", True), "ToolFolder")
                        Me.TreeView1.SelectedNode = aNode
                    End With
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects each node in turn and chooses the ancestor type from its Tag: ToolReplaceListType
    ''' for tool nodes, HomeType otherwise. The pattern ^([^0-9]+) takes the leading non-digit run
    ''' as the base, so スケジュール3 yields スケジュール. A new numbered text is made only when the current
    ''' text already exists under that ancestor apart from the node itself. The method recurses into
    ''' children, so the last node visited is left selected.
    ''' </summary>
    Private Sub RenameNodeText(ByVal aNode As TreeNode)
        With mTreeCtrl
            Me.TreeView1.SelectedNode = aNode
            Dim aTableString As String
            aTableString = CType(TreeView1.SelectedNode.Tag, String)
            Dim aRegType As String
            If aTableString = "ToolReplaceType" OrElse aTableString = "ToolFolderType" Then
                aRegType = "ToolReplaceListType"
            Else
                aRegType = "HomeType"
            End If
            Dim aRegexpText As String
            aRegexpText = CommonLibClass.GetStringWithRegEx(TreeView1.SelectedNode.Text, "^([^0-9]+)")
            Dim aNewName As String = ""
            ' The ancestor is looked up from mContextMenu.TreeNode, not from aNode, so this method
            ' relies on the right-clicked node being set.
            If .ExistsUniqueTextInAllNode(.GetNode(mContextMenu.TreeNode, aRegType).Nodes, TreeView1.SelectedNode.Text, aTableString, TreeView1.SelectedNode) Then
                aNewName = .GetUniqueTextOfNoInAllNode(.GetNode(mContextMenu.TreeNode, aRegType).Nodes, aRegexpText, False, aTableString, TreeView1.SelectedNode)
                Me.TreeView1.SelectedNode.Text = aNewName
            End If
        End With
        For Each aNode1 As TreeNode In aNode.Nodes
            Call RenameNodeText(aNode1)
        Next
    End Sub

    ''' <summary>
    ''' The expanded state of both nodes' children is recorded before the swap and restored after
    ''' it, so the move doesn't change which children are open. The stored entries are then swapped
    ''' by node Name in the parent's thread, so the store's order follows the tree. The context menu
    ''' is rebuilt for the moved node and reattached to the TreeView.
    ''' </summary>
    Private Sub MoveNode(ByVal aTreeCtrl As TreeAndPanelContorlForTreeDBClass, ByVal aSetting As TreeDBClass, ByVal aNode1 As TreeNode, ByVal aNode2 As TreeNode)
        Dim aTreeViewSaveLoad As New TreeViewSaveLoadClass(Me.TreeView1)
        aTreeViewSaveLoad.SaveTreeViewExpanded(aNode1.Nodes)
        aTreeViewSaveLoad.SaveTreeViewExpanded(aNode2.Nodes)

        aTreeCtrl.MoveNode(aNode1, aNode2)

        aTreeViewSaveLoad.LoadTreeViewExpanded()
        ' Swapping by Name works only because both nodes share a parent, which the Up/Down callers
        ' ensure by picking the adjacent sibling.
        aSetting.ThreadOfPath(aTreeCtrl.GetFullPathOfKey(aNode1.Parent)).SwapData(aNode1.Name, aNode2.Name)
        CreateContextMenu(aNode1)
        Me.TreeView1.ContextMenuStrip = mContextMenu.ContextMenuStrip
        aNode1.EnsureVisible()

    End Sub
End Class
