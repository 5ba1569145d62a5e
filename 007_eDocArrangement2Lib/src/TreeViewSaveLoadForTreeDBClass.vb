' Moves a WinForms TreeView's nodes to and from a TreeDBClass tree. Each node becomes a child
' thread keyed by the node's Name, marked with ThreadType "Node", and holding its Text, image
' keys, Tag and IsExpanded as data values. Loading walks the data either with a visitor (_Load) or
' by direct recursion (Load and LoadSub2); both queue expanded nodes in mNodeExpand through
' SetNodeProperty and open them after every node exists. Saving recurses through SaveSub and
' SaveNode, then records the selected node as a key path built by GetFullPathOfKey, which
' GetNodeFromPath resolves back. The selection and expansion helpers swap PathSeparator and
' restore it in Finally.
Option Strict Off
Option Explicit On

Imports eDocQRUty2

''' <summary>
''' TreeViewの保存、読み込みを操作する。(TreeDBClassバージョン）
''' </summary>
''' <remarks></remarks>
Public Class TreeViewSaveLoadForTreeDBClass
#Region "モジュール変数"
    ''' <summary>
    ''' ツリー
    ''' </summary>
    Private mTreeData As TreeDBClass
    ''' <summary>
    ''' 読込対象
    ''' </summary>
    Private mTreeView As System.Windows.Forms.TreeView
    Private mExpanded As DataClass
    ''' <summary>
    ''' Expandeを行うノード　読み込み処理中にTreeView.BeginUpdate()していると動作しない模様のため
    ''' </summary>
    Private mNodeExpand As List(Of System.Windows.Forms.TreeNode)

#End Region

#Region "Property"
    ''' <summary>
    ''' 保存対象のデータ
    ''' </summary>
    Public Property TreeData As TreeDBClass
        Get
            Return mTreeData
        End Get
        Set(ByVal Value As TreeDBClass)
            mTreeData = Value
        End Set
    End Property

    ''' <summary>
    ''' 読込対象
    ''' </summary>
    Public WriteOnly Property TreeView As System.Windows.Forms.TreeView
        Set(ByVal Value As System.Windows.Forms.TreeView)
            mTreeView = Value
        End Set
    End Property
#End Region

#Region "DBデータからTreeView に読み込む"
    ''' <summary>
    ''' mTreeDataをTreeにロード
    ''' </summary>
    Public Sub _Load()
        ' Rebuilds the whole view: existing nodes are cleared first, then the visitor LoadSub is
        ' applied to mTreeData, so every Node thread is recreated before the queued expansions
        ' run.
        Dim dv As New TreeDBClass.DelegateVisit(AddressOf LoadSub)
        With mTreeView
            .Nodes.Clear()
            .BeginUpdate()
            ' The list is reset on each load so expansions from an earlier load are not replayed
            ' on nodes that no longer exist.
            mNodeExpand = New List(Of System.Windows.Forms.TreeNode)
            .CollapseAll()
            '
            mTreeData.Accept(dv)
            '
            For Each wNode As System.Windows.Forms.TreeNode In mNodeExpand
                wNode.Expand()
            Next
            '
            .EndUpdate()
        End With
    End Sub
    ''' <summary>
    ''' Visitor callback. For each key of vObj whose entry is a thread typed "Node", it adds a
    ''' TreeNode and then visits that thread with itself, building the tree depth-first. Level-1
    ''' threads go straight into mTreeView.Nodes. Deeper ones are attached under the node that
    ''' GetNodeFromPath resolves from vObj.GetPathOfKey, which relies on that parent having been
    ''' added earlier in the same walk.
    ''' </summary>
    Private Sub LoadSub(vObj As TreeDBClass)
        Dim ItemAdd As System.Windows.Forms.TreeNode
        Dim dv As New TreeDBClass.DelegateVisit(AddressOf LoadSub)
        With vObj
            For Each s As String In .Keys
                If .DataType(s) = TreeDBClass.eDataType.Thread AndAlso
                        .Thread(s).DataValue("ThreadType") = "Node" Then
                    If vObj.LevelNo = 1 Then
                        ItemAdd = mTreeView.Nodes.Add(s, .Thread(s).DataValue("Text"))
                        SetNodeProperty(ItemAdd, .Thread(s))
                    Else
                        ' If the parent path does not resolve, GetNodeFromPath returns Nothing and
                        ' this line throws NullReferenceException.
                        ItemAdd = GetNodeFromPath(.GetPathOfKey).Nodes.Add(s, .Thread(s).DataValue("Text"))
                        SetNodeProperty(ItemAdd, .Thread(s))
                    End If
                    '
                    .Thread(s).Accept(dv)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' mTreeDataをTreeNodeにロード
    ''' </summary>
    ''' <param name="vTreeNode">操作基準とするTreeNode</param>
    ''' <param name="vCreateMode">新規作成モード</param>
    ''' <param name="vLoadTopNode">ツリーのトップからのロードを行う</param>
    Public Sub Load(Optional ByVal vTreeNode As System.Windows.Forms.TreeNode = Nothing,
                    Optional ByVal vCreateMode As eCreateMode = eCreateMode.Add,
                    Optional ByVal vLoadTopNode As Boolean = False,
                    Optional ByVal vTargetName As String = "")
        ' Unlike _Load, this neither clears nor collapses the view, so loaded nodes join what is
        ' already shown, at the place chosen by vTreeNode and vCreateMode.
        With mTreeView
            .BeginUpdate()
            mNodeExpand = New List(Of System.Windows.Forms.TreeNode)
            LoadSub2(vTreeNode, mTreeData, vCreateMode, vLoadTopNode, vTargetName)
            For Each wNode As System.Windows.Forms.TreeNode In mNodeExpand
                wNode.Expand()
            Next
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' mTreeDataをTreeNodeにロード
    ''' </summary>
    ''' <param name="vTreeNode">操作基準とするTreeNode</param>
    ''' <param name="vData">ロードするデータ</param>
    ''' <param name="vCreateMode">新規作成モード</param>
    ''' <param name="vLoadTopNode">ツリーのトップからのロードを行う</param>
    ''' <remarks></remarks>
    Private Sub LoadSub2(ByVal vTreeNode As System.Windows.Forms.TreeNode,
                         ByVal vData As TreeDBClass,
                         ByVal vCreateMode As eCreateMode,
                         Optional ByVal vLoadTopNode As Boolean = False,
                         Optional ByVal vTargetName As String = "")
        ' Recursive loader. A non-empty vTargetName limits the loop to that single key of vData;
        ' recursive calls pass the default "", so every descendant loads.
        With vData
            ' With vLoadTopNode, vData itself becomes a node and its children load beneath it.
            ' In either case, Exit Sub skips the loop below.
            If vLoadTopNode = True Then
                ' The top-node path applies only when vData itself carries ThreadType "Node";
                ' otherwise control falls through and vData's children load as if vLoadTopNode
                ' were False.
                If .Exists("ThreadType") AndAlso
                        .DataValue("ThreadType") = "Node" Then
                    If vTreeNode Is Nothing Then
                        '
                        ' ノード追加
                        '
                        Dim ItemAdd As System.Windows.Forms.TreeNode = mTreeView.Nodes.Add(.Name, .DataValue("Text"))
                        SetNodeProperty(ItemAdd, vData)
                        ' Recursing with vLoadTopNode False loads vData's child threads under the
                        ' node just made, each in Add mode.
                        LoadSub2(ItemAdd, vData, eCreateMode.Add)
                        Exit Sub
                    Else
                        Dim ItemAdd As System.Windows.Forms.TreeNode
                        If vCreateMode = eCreateMode.Add Then
                            '
                            ' ノード追加
                            '
                            ItemAdd = vTreeNode.Nodes.Add(.Name, .DataValue("Text"))
                        ElseIf vCreateMode = eCreateMode.Insert Then
                            '
                            ' ノード挿入
                            '
                            ItemAdd = vTreeNode.Parent.Nodes.Insert(vTreeNode.Index,
                                                                    .Name, .DataValue("Text"))
                        Else
                            '
                            ' ノード追加
                            '
                            ItemAdd = vTreeNode.Parent.Nodes.Insert(vTreeNode.Index + 1, .Name, .DataValue("Text"))
                        End If
                        SetNodeProperty(ItemAdd, vData)
                        LoadSub2(ItemAdd, vData, eCreateMode.Add)
                        Exit Sub
                    End If
                End If
            End If
            Dim ItemAdd1 As System.Windows.Forms.TreeNode
            For Each s As String In .Keys
                If vTargetName = "" OrElse s = vTargetName Then
                    If .DataType(s) = TreeDBClass.eDataType.Thread AndAlso
                        .Thread(s).Exists("ThreadType") AndAlso
                        .Thread(s).DataValue("ThreadType") = "Node" Then
                        ' With no reference node, each matching child becomes a root node of the
                        ' view.
                        If vTreeNode Is Nothing Then
                            '
                            ' ノード追加
                            '
                            ItemAdd1 = mTreeView.Nodes.Add(s, .Thread(s).DataValue("Text"))
                            SetNodeProperty(ItemAdd1, .Thread(s))
                        Else
                            ' Add makes the new node a child of vTreeNode. Insert and the
                            ' remaining mode make it a sibling, using the view's root collection
                            ' when vTreeNode is itself a root.
                            If vCreateMode = eCreateMode.Add Then
                                '
                                ' ノード追加
                                '
                                ItemAdd1 = vTreeNode.Nodes.Add(s, .Thread(s).DataValue("Text"))
                            ElseIf vCreateMode = eCreateMode.Insert Then
                                '
                                ' ノード挿入
                                '
                                ItemAdd1 = If(vTreeNode.Parent Is Nothing, mTreeView.Nodes, vTreeNode.Parent.Nodes).Insert(vTreeNode.Index, s, .Thread(s).DataValue("Text"))
                            Else
                                '
                                ' ノード追加
                                '
                                ItemAdd1 = If(vTreeNode.Parent Is Nothing, mTreeView.Nodes, vTreeNode.Parent.Nodes).Insert(vTreeNode.Index + 1, s, .Thread(s).DataValue("Text"))
                            End If
                            ' Each sibling insert re-reads vTreeNode.Index. With vTreeNode at
                            ' index 2 and keys X then Y, Insert puts X at 2 (vTreeNode moves to 3)
                            ' and Y at 3, giving X, Y, vTreeNode. InsertAfter puts X at 3 and then
                            ' Y at 3, giving vTreeNode, Y, X.
                            SetNodeProperty(ItemAdd1, .Thread(s))
                        End If
                        ' Children always load in Add mode under the new node; vTargetName is not
                        ' forwarded, so the filter applies to this level only.
                        LoadSub2(ItemAdd1, .Thread(s), eCreateMode.Add)
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Copies the stored display values back onto the node. IsExpanded must be exactly "True",
    ''' which is what CStr(True) writes in SaveNode. Matching nodes are only queued, so this must
    ''' run while a load has initialised mNodeExpand.
    ''' </summary>
    Private Sub SetNodeProperty(vNode As System.Windows.Forms.TreeNode, vData As TreeDBClass)
        With vData
            vNode.ImageKey = .DataValue("ImageKey")
            vNode.SelectedImageKey = .DataValue("SelectedImageKey")
            vNode.Tag = .DataValue("Tag")
            vNode.StateImageKey = .DataValue("StateImageKey")
            If .DataValue("IsExpanded") = "True" Then
                mNodeExpand.Add(vNode)
            End If
        End With
    End Sub

    ''' <summary>
    ''' 指定されたパスを持つノードを返す
    ''' </summary>
    ''' <param name="aPath"></param>
    ''' <returns></returns>
    Private Function GetNodeFromPath(ByVal aPath As String) As System.Windows.Forms.TreeNode
        ' Walks down from the root. Each non-empty segment is looked up by key, first in the
        ' view's root collection and then in the current node's children, and any miss returns
        ' Nothing. For "\A\B" the root keyed A is found, then its child keyed B. A path with no
        ' non-empty segment also yields Nothing.
        Dim SplitData As New SplitClass
        Dim wTreeNode As System.Windows.Forms.TreeNode = Nothing

        SplitData.SplitD(aPath, mTreeView.PathSeparator)
        With SplitData.Data
            For Each s1 As String In .Key
                If .DataValue(s1).Length <> 0 Then
                    If wTreeNode Is Nothing Then
                        wTreeNode = mTreeView.Nodes.Item(.DataValue(s1))
                    Else
                        wTreeNode = wTreeNode.Nodes.Item(.DataValue(s1))
                    End If
                    If wTreeNode Is Nothing Then Return Nothing
                End If
            Next
        End With
        Return wTreeNode
    End Function

    ''' <summary>
    ''' ノードのキーによるフルパスを返す
    ''' </summary>
    ''' <param name="aNode">対象のTreeNode</param>
    ''' <returns>フルパス</returns>
    Public Function GetFullPathOfKey(ByVal aNode As System.Windows.Forms.TreeNode) As String
        ' Builds the path from Name values, not Text, by recursing up to the root, so every path
        ' starts with the separator. With PathSeparator "\", a root keyed A gives "\A" and its
        ' child keyed B gives "\A\B"; Nothing gives "".
        Dim wPath As String
        If aNode Is Nothing Then
            wPath = ""
        Else
            With aNode
                If .Parent Is Nothing Then
                    wPath = mTreeView.PathSeparator & .Name
                Else
                    wPath = GetFullPathOfKey(.Parent) & mTreeView.PathSeparator & .Name
                End If
            End With
        End If
        Return wPath
    End Function
#End Region

#Region "TreeViewのデータをDBに保存する"
    ''' <summary>
    ''' TreeView全体を保存する
    ''' </summary>
    Public Sub Save(Optional ByVal vTreeNode As System.Windows.Forms.TreeNode = Nothing)
        Dim wNodesParent As System.Windows.Forms.TreeNodeCollection
        Dim wNodeParent As TreeDBClass
        Dim wNode As System.Windows.Forms.TreeNode

        ' With no node, every root node is saved directly into mTreeData. With a node, that node
        ' itself becomes a thread directly under mTreeData, not under its ancestors' threads, and
        ' its children are saved inside that thread.
        If vTreeNode Is Nothing Then
            '＜トップノードへの保存＞
            'トップノード用の親はトップノード自身を指す
            wNodesParent = mTreeView.Nodes
            wNodeParent = mTreeData
        Else
            '＜サブノードへの保存＞
            'サブノード用の親はvTreeNode.Parent内をさす
            wNodesParent = vTreeNode.Nodes
            wNodeParent = SaveNode(vTreeNode, mTreeData, False)
        End If

        For Each wNode In wNodesParent
            SaveSub(wNode, wNodeParent)
        Next

        '選択されているノードを書き込む
        SaveSeletedNode()
    End Sub

    ''' <summary>
    ''' 一つのTreeNodeとその下位すべてのTreeNodeのデータを保存する
    ''' </summary>
    ''' <param name="vTreeNode">TreeNode</param>
    Public Sub SaveWithOutTarget(ByVal vTreeNode As System.Windows.Forms.TreeNode)
        ' vTreeNode itself is not written: its children and their subtrees go directly under
        ' mTreeData. The selection is then recorded with the view's current PathSeparator, not the
        ' "\" that SaveSeletedNode swaps in.
        For Each wNode As System.Windows.Forms.TreeNode In vTreeNode.Nodes
            SaveSub(wNode, mTreeData)
        Next
        '選択されているノードを書き込む
        If Not mTreeView.SelectedNode Is Nothing Then
            mTreeData.AddData(GetFullPathOfKey(mTreeView.SelectedNode), "SelectedNode")
        Else
            ' With no selection, the first root node stands in; an empty view stores an empty
            ' path.
            If mTreeView.Nodes.Count = 0 Then
                mTreeData.AddData("", "SelectedNode")
            Else
                mTreeData.AddData(GetFullPathOfKey(mTreeView.Nodes.Item(0)), "SelectedNode")
            End If
        End If
    End Sub

    ''' <summary>
    ''' 一つのTreeNodeのデータを保存する
    ''' </summary>
    ''' <param name="vNode">対象のTreeNode</param>
    ''' <param name="vTreeData">TreeNodeに対応したTreeDBClass(NodeDirect=Falseの場合使用されない</param>
    ''' <param name="NodeDirect">vTreeDataはNode本体のものとする</param>
    ''' <returns>保存結果を表すTreeDBClass</returns>
    Public Function SaveNode(ByVal vNode As System.Windows.Forms.TreeNode,
                             ByVal vTreeData As TreeDBClass,
                             Optional ByVal NodeDirect As Boolean = False) As TreeDBClass
        Dim wNodes As TreeDBClass
        ' NodeDirect writes into vTreeData itself. Otherwise the thread named after the node is
        ' reused when present, through MoveThread with target Count + 1, or created when absent.
        ' The node's values are written into it, and it is returned so callers can save children
        ' inside it.
        If NodeDirect Then
            wNodes = vTreeData
        ElseIf vTreeData.Exists(vNode.Name) = True Then
            wNodes = vTreeData.MoveThread(vNode.Name, vTreeData.Count + 1)
        Else
            wNodes = vTreeData.CreateThread(vNode.Name)
        End If
        With wNodes
            .AddData("Node", "ThreadType")
            .AddData(vNode.Text, "Text")
            .AddData(vNode.ImageKey, "ImageKey")
            .AddData(vNode.SelectedImageKey, "SelectedImageKey")
            .AddData(vNode.StateImageKey, "StateImageKey")
            .AddData(CStr(vNode.IsExpanded), "IsExpanded")
            ' A node without a Tag gets no Tag entry; a non-null Tag is converted with CStr, which
            ' Option Strict Off accepts at compile time.
            If Not vNode.Tag Is Nothing Then
                .AddData(CStr(vNode.Tag), "Tag")
            End If
        End With
        Return wNodes
    End Function

    ''' <summary>
    ''' Saves vNode, then each child recursively into the thread returned for vNode, so the stored
    ''' nesting mirrors the view.
    ''' </summary>
    Private Sub SaveSub(ByVal vNode As System.Windows.Forms.TreeNode,
                        ByVal vTreeData As TreeDBClass)
        Dim wNodeParent As TreeDBClass
        Dim wNode As System.Windows.Forms.TreeNode

        wNodeParent = SaveNode(vNode, vTreeData)
        For Each wNode In vNode.Nodes
            SaveSub(wNode, wNodeParent)
        Next

    End Sub

    ''' <summary>
    ''' 選択されているノードをセーブ
    ''' </summary>
    ''' <param name="aSeparator">path区切り文字</param>
    ''' <remarks></remarks>
    Public Sub SaveSeletedNode(Optional ByVal aSeparator As String = "\")
        ' GetFullPathOfKey reads mTreeView.PathSeparator, so it is swapped here; Finally restores
        ' the caller's separator even when AddData throws.
        Dim wPathSeparator As String = mTreeView.PathSeparator
        Try
            mTreeView.PathSeparator = aSeparator

            If Not mTreeView.SelectedNode Is Nothing Then
                mTreeData.AddData(GetFullPathOfKey(mTreeView.SelectedNode), "SelectedNode")
            Else
                If mTreeView.Nodes.Count = 0 Then
                    mTreeData.AddData("", "SelectedNode")
                Else
                    mTreeData.AddData(GetFullPathOfKey(mTreeView.Nodes.Item(0)), "SelectedNode")
                End If
            End If
        Finally
            mTreeView.PathSeparator = wPathSeparator
        End Try
    End Sub

    ''' <summary>
    ''' 選択されているノードをロード
    ''' </summary>
    ''' <param name="aSeparator">path区切り文字</param>
    ''' <remarks></remarks>
    Public Sub LoadSelectedNode(Optional ByVal aSeparator As String = "\", Optional ByVal aPath As String = "")
        ' The same separator swap lets a path saved with aSeparator resolve through
        ' GetNodeFromPath. Nothing happens when no "SelectedNode" entry exists, even if aPath is
        ' given.
        Dim wPathSeparator As String = mTreeView.PathSeparator
        Try
            mTreeView.PathSeparator = aSeparator

            If mTreeData.Exists("SelectedNode") = False Then Exit Sub
            Dim wPath As String = ""
            If aPath = "" Then
                wPath = mTreeData.DataValue("SelectedNode")
            Else
                wPath = aPath
            End If
            Dim wTreeNode As System.Windows.Forms.TreeNode = GetNodeFromPath(wPath)
            ' An unresolved path falls back to the first root node; in an empty view the selection
            ' is left unchanged.
            If wTreeNode Is Nothing Then
                If mTreeView.Nodes.Count > 0 Then
                    mTreeView.SelectedNode = mTreeView.Nodes.Item(0)
                End If
            Else
                mTreeView.SelectedNode = wTreeNode
            End If
        Finally
            mTreeView.PathSeparator = wPathSeparator
        End Try
    End Sub

    ''' <summary>
    ''' Treeviewの開閉状態をセーブするために現在の状態をDataClassに設定する
    ''' </summary>
    ''' <param name="aNodes">対象のTreeNodeCollection</param>
    ''' <param name="aSeparator">path区切り文字</param>
    ''' <remarks></remarks>
    Public Sub SaveTreeViewExpanded(Optional ByVal aNodes As System.Windows.Forms.TreeNodeCollection = Nothing,
                                    Optional ByVal aSeparator As String = "\")
        Dim wPathSeparator As String = mTreeView.PathSeparator
        Try
            mTreeView.PathSeparator = aSeparator

            Dim wNodes As System.Windows.Forms.TreeNodeCollection
            ' Each node's state is stored under its full key path, for example key "\A\B" with
            ' value "True". aNodes limits the walk to one collection and its descendants, but
            ' their keys are still full paths from the root.
            If aNodes Is Nothing Then
                wNodes = mTreeView.Nodes
            Else
                wNodes = aNodes
            End If

            For Each wNode As System.Windows.Forms.TreeNode In GetAllNodes(wNodes)
                mTreeData.AddData(CStr(wNode.IsExpanded), GetFullPathOfKey(wNode))
            Next
        Finally
            mTreeView.PathSeparator = wPathSeparator
        End Try
    End Sub

    ''' <summary>
    ''' Treeviewの開閉状態をロードする
    ''' </summary>
    ''' <param name="aSeparator">path区切り文字</param>
    ''' <remarks></remarks>
    Public Sub LoadTreeViewExpanded(Optional ByVal aSeparator As String = "\")
        Dim wPathSeparator As String = mTreeView.PathSeparator
        Try
            mTreeView.PathSeparator = aSeparator

            ' Every key of mTreeData is tried as a node path, and keys that match no node are
            ' ignored. A value of exactly "True" expands the node and anything else collapses it.
            ' This check sits inside Try, so the separator is restored on this exit too.
            If mTreeData Is Nothing Then Exit Sub
            With mTreeData
                For Each wPath As String In .Keys
                    Dim wNode As System.Windows.Forms.TreeNode = GetNodeFromPath(wPath)
                    If Not wNode Is Nothing Then
                        If .DataValue(wPath) = "True" Then
                            wNode.Expand()
                        Else
                            wNode.Collapse()
                        End If
                    End If
                Next
            End With
        Finally
            mTreeView.PathSeparator = wPathSeparator
        End Try
    End Sub

    ''' <summary>
    ''' 指定されたTreeNodeCollectionの全てのTreeNodeを配列にして返します
    ''' </summary>
    ''' <param name="vNodes">TreeNodeコレクション</param>
    ''' <returns>すべてのTreeNodeの配列</returns>
    ''' <remarks></remarks>
    Private Function GetAllNodes(ByVal vNodes As System.Windows.Forms.TreeNodeCollection) As ArrayList
        ' Pre-order list: each node is followed by all its descendants before its next sibling,
        ' for example A, A1, A2, B. GetNodeCount(False) counts direct children only, which is
        ' enough to decide whether to recurse.
        Dim wAllNodes As New ArrayList

        For Each wNode As System.Windows.Forms.TreeNode In vNodes
            wAllNodes.Add(wNode)
            If wNode.GetNodeCount(False) > 0 Then
                wAllNodes.AddRange(GetAllNodes(wNode.Nodes))
            End If
        Next
        Return wAllNodes
    End Function

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aTreeView">対象のTreeView</param>
    ''' <param name="aTreeData">対象のTreeDBClass</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal aTreeView As System.Windows.Forms.TreeView, Optional ByVal aTreeData As TreeDBClass = Nothing)
        ' aTreeData may be omitted, but TreeData must then be set before loading or saving, since
        ' those paths use mTreeData without a check.
        mTreeView = aTreeView
        mExpanded = New DataClass
        mTreeData = aTreeData
    End Sub
    ''' <summary>
    ''' ロード時の動作種別を表す
    ''' </summary>
    Public Enum eCreateMode
        ''' <summary>
        ''' New nodes become children of the reference node.
        ''' </summary>
        Add
        ''' <summary>
        ''' New nodes become siblings placed before the reference node.
        ''' </summary>
        Insert
        ''' <summary>
        ''' New nodes become siblings placed after the reference node; LoadSub2 treats any value
        ''' other than Add and Insert this way.
        ''' </summary>
        InsertAfter
    End Enum
#End Region

End Class
