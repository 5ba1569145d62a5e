' Sets up and drives the developer-tool tree of the settings form. Settings come from a per-user
' tree database. Each node type string is bound to a panel and to the controls whose values are
' saved, then the saved tree is loaded or a default one is built. The tree control helper raises
' events that build a panel the first time its type is shown, set it up for each node, and refresh
' it after load. LoadToolSetting must run before those events can fire, because it creates the
' helper that raises them.
Option Strict On
Option Explicit On
Option Infer Off
Imports eDocArrangement2Lib
Imports System.Text.RegularExpressions
Imports BelvoRo


Partial Public Class FormConfig
    Inherits Form

#Region "コントロール"
#End Region

#Region "メンバー"
#End Region

#Region "開発者ツール関連"

    Private Sub TreeView1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TreeView1.KeyUp
        Try
            Dim tree As TreeView = DirectCast(sender, TreeView)
            ' Renaming needs F2, a selected node, and a node tag for which DoNotEditName gives
            ' "True". LabelEdit is switched on here, just before BeginEdit, because BeginEdit
            ' needs it on.
            If e.KeyCode = Keys.F2 AndAlso tree.SelectedNode IsNot Nothing AndAlso CBool(DoNotEditName(CStr(tree.SelectedNode.Tag))) Then
                tree.LabelEdit = True
                tree.SelectedNode.BeginEdit()
            End If
        Catch ex As Exception
            ' Errors from the key handler are shown through ErrorMessage instead of leaving the
            ' event.
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a Boolean as text, which the caller turns back with CBool. Home and list node types
    ''' give "False", so F2 does not rename them. Any other tag, such as "ToolReplaceType" or
    ''' "ToolFolderType", gives "True".
    ''' </summary>
    Private Function DoNotEditName(ByVal aName As String) As String
        Select Case aName
            Case "HomeType", "MailServerListType", "SequentialNumberListType", "DatabaseListType", "BatchListType"
                Return CStr(False)
            Case "ToolHomeType", "ToolReplaceListType"
                Return CStr(False)
            Case Else
                Return CStr(True)
        End Select
    End Function

    ''' <summary>
    ''' 開発者ツールの設定読込処理
    ''' </summary>
    Private Sub LoadToolSetting()
        ' Builds the per-user database file path from company, application and file name, and
        ' keeps it in gIni.IniFileNameInUsers.
        With New IniFilePathClass
            .CompanyName = "BelvoRo"
            .ApplicationName = "eDocArrangement2"
            .IniFileName = "eDocArrangement2Tool.db"
            gIni.IniFileNameInUsers = .GetUserAppDataIniFilePath()
        End With
        ' Opens the tool database at that path and then calls CloseTemporarily. The same object
        ' becomes mSettingTool, and a transaction is opened on it before the tree is loaded.
        gConfigTool = New TreeDBClass(gIni.IniFileNameInUsers, 65536)
        gConfigTool.CloseTemporarily()
        mSettingTool = gConfigTool
        If mSettingTool IsNot Nothing Then
            mSettingTool.BeginTransaction()
        End If
        mTreeCtrlOfTool = New TreeAndPanelContorlForTreeDBClass(Me, TreeView1)

        'TreeAndPanelContorlForTreeDBClassのテンプレート設定
        mTreeCtrlOfTool.CreateControlSaveLoad(Me)
        ' Each node type string gets its own panel. The same strings key the control groups below,
        ' RegisterNode, and the panel event handlers in this file.
        With mTreeCtrlOfTool
            .RegisterPanel("ToolHomeType", PanelToolHome)
            .RegisterPanel("ToolReplaceListType", PanelToolReplaceList)
            .RegisterPanel("ToolReplaceType", PanelToolReplace)
            .RegisterPanel("ToolFolderType", PanelToolFolder)

            'ToolHome設定
            'ダミー設定。書込は動的に行う。
            mTreeCtrlOfTool.Ctrl.Group("ToolHomeType")

            'ToolReplace設定
            mTreeCtrlOfTool.Ctrl.Group("ToolReplaceListType")
            ' Only the replace node type lists controls whose values are saved. The home, list and
            ' folder groups are registered with no controls.
            With mTreeCtrlOfTool.Ctrl.Group("ToolReplaceType")
                .AddControlName("tabToolReplace")
                .AddControlName("gridToolReplaceTargetPanel")
                .AddControlName("txtToolReplaceSearchString")
                .AddControlName("txtToolReplaceReplaceString")
                .AddControlName("gridToolReplaceSearchResult")
                .AddControlName("chkToolReplaceSearchRegexp")
                .AddControlName("txtToolReplaceTargetItemName")
            End With
            'ソートはキーとして使わないのでソートはセーブ不要
            mTreeCtrlOfTool.Ctrl.AddDataGridViewOption("gridToolReplaceTargetPanel").SaveRowsReadOnly = True
            mTreeCtrlOfTool.Ctrl.AddDataGridViewOption("gridToolReplaceSearchResult").SaveRowsReadOnly = True

            'ToolFolder設定
            mTreeCtrlOfTool.Ctrl.Group("ToolFolderType")
        End With

        ' RegisterNode ties each node name to its type string and icon name.
        With mTreeCtrlOfTool
            'ノード設定
            .RegisterNode("ToolHome", "ToolHomeType", "eDocArrangementTool16", "")
            .RegisterNode("ToolReplaceList", "ToolReplaceListType", "SearchFile16", "")
            .RegisterNode("ToolReplace", "ToolReplaceType", "SearchFile16", "")
            .RegisterNode("ToolFolder", "ToolFolderType", "Folder16", "")

            'キー設定
            .BaseKeyName = "Tool設定"
        End With

        Dim tTreeSaveLoad As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)

        'ロード
        If mSettingTool IsNot Nothing Then
            tTreeSaveLoad.TreeData = mSettingTool
            ' Adds nodes from the database to TreeView1, starting at ToolHome. With no database
            ' object the tree stays empty, and the default below is built.
            tTreeSaveLoad.Load(Nothing, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, False, "ToolHome")
        End If

        '無ければ初期設定
        If TreeView1.Nodes.Item("ToolHome") Is Nothing Then
            ' A missing ToolHome node after load means no saved tree exists. A home node with one
            ' replace-list child is then created, selected and expanded.
            With mTreeCtrlOfTool
                Dim tToolHome As TreeNode = .AddNode(TreeView1.Nodes, "ToolHome", "開発者ツール", "ToolHome")
                .AddNode(tToolHome.Nodes, "ToolReplaceList", "文字列検索・置換リスト", "ToolReplaceList")
                TreeView1.SelectedNode = tToolHome
                tToolHome.ExpandAll()
            End With
        End If

        '文字列置換処理類するControlを統括するクラス
        mAppToolReplaceFormCommon = New AppToolReplaceFormCommonClass(Me, mSetting, TreeView1, mTreeCtrl, mMsg)
    End Sub

    ''' <summary>
    ''' パネルの初期化前処理
    ''' </summary>
    ''' <param name="vName">パネル名</param>
    ''' <param name="vNode">ノード</param>
    Private Sub mTreeCtrlOfTool_eChangePanel(ByVal vName As String, ByVal vNode As TreeNode) Handles mTreeCtrlOfTool.eChangePanel
        Try
            ' mPanelLoadFlag makes each panel type build only once per form. The flag is added
            ' after the Create call, so a build that throws is tried again on the next change.
            ' Names outside the list are flagged too.
            If mPanelLoadFlag.ContainsKey(vName) = False Then
                Select Case vName
                    Case "ToolHomeType"
                        Me.CreatePanelToolHome()
                    Case "ToolReplaceListType"
                        Me.CreatePanelToolReplaceList()
                    Case "ToolReplaceType"
                        Me.CreatePanelToolReplace()
                    Case "ToolFolderType"
                        Me.CreatePanelToolFolder()
                End Select

                mPanelLoadFlag.Add(vName, True)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' パネルの初期化後処理
    ''' </summary>
    ''' <param name="vName">パネル名</param>
    ''' <param name="vNode">ノード</param>
    ''' <param name="vCurrentPath">パス情報</param>
    Private Sub mTreeCtrlOfTool_eInitializePanel(ByVal vName As String, ByVal vNode As TreeNode, ByVal vCurrentPath As TreeDBClass) Handles mTreeCtrlOfTool.eInitializePanel
        Try
            ' Only replace nodes need per-node setup, which gets the node itself. The other types
            ' have empty cases.
            Select Case vName
                Case "ToolHomeType"
                Case "ToolReplaceListType"
                Case "ToolReplaceType"
                    Me.InitializeControlOnToolReplaceType(vNode)
                Case "ToolFolderType"
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' パネルをロードした後の処理
    ''' </summary>
    ''' <param name="vName">パネル名</param>
    ''' <param name="vNode">ノード</param>
    Private Sub mTreeCtrlOfTool_eLoadAfter(ByVal vName As String, ByVal vNode As TreeNode) Handles mTreeCtrlOfTool.eLoadAfter
        Try
            Select Case vName
                ' After a replace node's saved values are loaded, its target panel list is
                ' rebuilt.
                Case "ToolReplaceType"
                    Me.RefreshToolReplaceTargetPanelList()
                Case Else
            End Select
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

#End Region

#Region "DB設計"
    ''' <summary>
    ''' Previous or next position, with the fixed values 0 and 1.
    ''' </summary>
    Public Enum eListLocation As Integer
        PreviousNode = 0
        NextNode = 1
    End Enum
#End Region

End Class
