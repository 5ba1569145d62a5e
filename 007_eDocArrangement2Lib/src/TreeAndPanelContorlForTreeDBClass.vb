' Keeps a WinForms TreeView in step with a set of settings panels and moves each panel's control
' values to and from a tree-shaped data store addressed by node key paths. Node kinds are defined
' first with RegisterNode, and panels with RegisterPanel under the same type string. AddNode and
' InsertNode then create nodes whose Tag holds that type, and the Tag selects the panel to show.
' Paths such as "\Key\Key0" are built from node Names by GetFullPathOfKey and resolved back by
' GetNodeFromPath. ChangePanel hides all panels, shows the target, saves the previously shown path
' through mCtrl, loads the new one and remembers its path, so mCtrl must be assigned before any
' save or load. The remaining helpers search, check, number and reorder tree nodes and list-view
' items.
Imports System.Windows.Forms
Imports BelvoRo.Data

''' <summary>
''' Treeと設定パネルコントロールクラス
''' </summary>
''' <remarks></remarks>
Public Class TreeAndPanelContorlForTreeDBClass

    Public Enum eNodeLocation
        InnerEndNode
        PreviousNode
        NextNode
    End Enum

    ''' <summary>
    ''' Chooses how CheckToNextCheck marks nodes: CurrentLayer sets Checked on the siblings only,
    ''' and SubLayer also checks every descendant of each sibling it visits.
    ''' </summary>
    Public Enum eNodeRange
        CurrentLayer
        SubLayer
    End Enum

    ''' <summary>
    ''' メインフォーム
    ''' </summary>
    ''' <remarks></remarks>
    Private mForm As Form
    ''' <summary>
    ''' TreeView
    ''' </summary>
    ''' <remarks></remarks>
    Private mTreeView As TreeView
    ''' <summary>
    ''' プロパティーデータ
    ''' </summary>
    ''' <remarks></remarks>
    Private mPropertyData As New DataClass
    ''' <summary>
    ''' グループパネルリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private mPanelList As New Hashtable
    ''' <summary>
    ''' ベースキー
    ''' </summary>
    ''' <remarks></remarks>
    Private mBaseKeyName As String = "Key"

    ''' <summary>
    ''' Does the copying between panel controls and data in Save and Load, and is declared
    ''' WithEvents so its eCustomLoad and eCustomSave can be re-raised here; it stays Nothing until
    ''' CreateControlSaveLoad or the Ctrl setter assigns it.
    ''' </summary>
    Private WithEvents mCtrl As CtrlSaveLoadForTreeDBClass

    ''' <summary>
    ''' エラーフォーカス用コントロール
    ''' </summary>
    ''' <remarks></remarks>
    Private mControlOfError As Control

    ''' <summary>
    ''' Full key path of the node whose panel is currently shown, or "" when there is none.
    ''' ChangePanel saves this path before loading the next one, and PerviousPanelSave or
    ''' RemovePanel clear it.
    ''' </summary>
    Private mPreviousPanelFullPathKey As String = ""

    Dim mTree As TreeViewSaveLoadForTreeDBClass

    ''' <summary>
    ''' Suffix counter for duplicate keys in AddNodeSub. It only grows and is shared by every node
    ''' collection until ResetNodeNo puts it back to 0.
    ''' </summary>
    Private mNodeNo As Integer = 0

    ''' <summary>
    ''' Raised by ChangePanel first, before any panel is hidden or saved, with the new node's Tag
    ''' and the node.
    ''' </summary>
    Public Event eChangePanel(ByVal vName As String, ByVal vNode As TreeNode)
    ''' <summary>
    ''' Raised after the target panel is made visible and before LoadPanel, so handlers can prepare
    ''' the controls using the data object that CreateThreadOfPath returns for the node's path.
    ''' </summary>
    Public Event eInitializePanel(ByVal vName As String, ByVal vNode As TreeNode, ByVal vCurrentPath As TreeDBClass)
    ''' <summary>
    ''' Raised once LoadPanel has filled the controls and before the shown path is recorded.
    ''' </summary>
    Public Event eLoadAfter(ByVal vName As String, ByVal vNode As TreeNode)
    ''' <summary>
    ''' Passes mCtrl's own custom-load event on with unchanged arguments, so the owner of this class
    ''' can handle special controls without subscribing to mCtrl.
    ''' </summary>
    Public Event eCustomLoad(ByVal vCtrlSaveLoad As CtrlSaveLoadForTreeDBClass, ByVal vData As TreeDBClass, ByVal vGroupName As String, ByVal vContainer As System.Windows.Forms.Control.ControlCollection)
    ''' <summary>
    ''' Passes mCtrl's custom-save event on in the same way.
    ''' </summary>
    Public Event eCustomSave(ByVal vCtrlSaveLoad As CtrlSaveLoadForTreeDBClass, ByVal vData As TreeDBClass, ByVal vGroupName As String, ByVal vContainer As System.Windows.Forms.Control.ControlCollection)

    ''' <summary>
    ''' The form is kept so ErrorFocus can marshal back to its thread. HideSelection is turned off
    ''' so the selected node stays highlighted while the user works in a panel.
    ''' </summary>
    Public Sub New(ByVal vForm As Form, ByVal vTreeView As TreeView)
        mForm = vForm
        mTreeView = vTreeView
        mTree = New TreeViewSaveLoadForTreeDBClass(mTreeView, Nothing)
        mTreeView.HideSelection = False
    End Sub

    ''' <summary>
    ''' Default node Name used by AddNodeSub when no sub-key is given; it starts as "Key".
    ''' </summary>
    Public Property BaseKeyName() As String
        Get
            Return mBaseKeyName
        End Get
        Set(ByVal value As String)
            mBaseKeyName = value
        End Set
    End Property

    ''' <summary>
    ''' Because mCtrl is WithEvents, assigning a new instance here moves the custom load and save
    ''' forwarding to that instance.
    ''' </summary>
    Public Property Ctrl() As CtrlSaveLoadForTreeDBClass
        Get
            Return mCtrl
        End Get
        Set(ByVal value As CtrlSaveLoadForTreeDBClass)
            mCtrl = value
        End Set
    End Property

    ''' <summary>
    ''' Lets callers read or reset the path that the next ChangePanel or PerviousPanelSave will
    ''' save.
    ''' </summary>
    Public Property PreviousPanelFullPathKey() As String
        Get
            Return mPreviousPanelFullPathKey
        End Get
        Set(ByVal value As String)
            mPreviousPanelFullPathKey = value
        End Set
    End Property

    ''' <summary>
    ''' After this, the next duplicate key made by AddNodeSub again tries suffix 0 first.
    ''' </summary>
    Public Sub ResetNodeNo()

        mNodeNo = 0

    End Sub

    ''' <summary>
    ''' 指定のノード以下を返す
    ''' </summary>
    ''' <param name="vFullPathKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNodes(ByVal vFullPathKey As String) As TreeNodeCollection

        ' When the path does not resolve, the root collection is returned, so a caller adding
        ' under a missing parent adds at the top level. The path is walked twice here, once for
        ' the test and once for the result.
        If GetNodeFromPath(vFullPathKey) IsNot Nothing Then
            Return (GetNodeFromPath(vFullPathKey).Nodes)
        Else
            Return (mTreeView.Nodes)
        End If

    End Function

    ''' <summary>
    ''' 指定のノードの属しているノードコレクションを返す
    ''' </summary>
    ''' <param name="vNode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNodes(ByVal vNode As TreeNode) As TreeNodeCollection

        ' A root node has no Parent, so its siblings are the TreeView's own Nodes.
        If vNode.Parent Is Nothing Then
            Return (mTreeView.Nodes)
        Else
            Return (vNode.Parent.Nodes)
        End If

    End Function

    ''' <summary>
    ''' 指定パスのノードを返す
    ''' </summary>
    ''' <param name="vFullPathKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNode(ByVal vFullPathKey As String) As TreeNode

        ' Returns Nothing as soon as any segment of the path has no matching Name at its level.
        Return (GetNodeFromPath(vFullPathKey))

    End Function

    ''' <summary>
    ''' 指定のレベルで一番上のノードを返す
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <param name="vLevel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNode(ByVal vTreeNode As TreeNode, ByVal vLevel As Integer) As TreeNode

        Dim aNode As TreeNode

        ' Walks up from the parent until a node at Level vLevel is found. For a root input, or
        ' when the root is passed without a match, the input itself is returned. Example: for a
        ' node at level 3, vLevel 1 returns its grandparent, while vLevel 3 climbs to level 0,
        ' finds no match and returns the node itself.
        If vTreeNode.Parent Is Nothing Then
            Return (vTreeNode)
        End If
        aNode = vTreeNode.Parent
        While aNode.Level <> vLevel
            If aNode.Parent Is Nothing Then
                Return (vTreeNode)
            End If
            aNode = aNode.Parent
        End While
        Return (aNode)

    End Function

    ''' <summary>
    ''' 一番親でかつタグがチェックしてタグと一致しているものを返す
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <param name="vTag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNode(ByVal vTreeNode As TreeNode, ByVal vTag As String) As TreeNode

        Dim aNode As TreeNode

        ' Returns the nearest ancestor whose Tag equals vTag, and the node's own Tag is not
        ' tested. When no ancestor matches, or the node is a root, the input node comes back
        ' instead of Nothing.
        If vTreeNode.Parent Is Nothing Then
            Return (vTreeNode)
        End If
        aNode = vTreeNode.Parent
        While aNode.Tag <> vTag
            If aNode.Parent Is Nothing Then
                Return (vTreeNode)
            End If
            aNode = aNode.Parent
        End While
        '１度でもタグがマッチしたら戻る 
        Return (aNode)

    End Function

    ''' <summary>
    ''' 親に向って最初にタグがマッチしたノードを返す
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <param name="vTag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNode(ByVal vTreeNode As TreeNode, ByVal vTag As List(Of String)) As TreeNode

        Dim aNode As TreeNode

        ' Like the single-tag search, but each ancestor is tested against every tag in the list in
        ' turn. The first ancestor matching any of them wins, and an empty list never matches, so
        ' the input node is returned.
        If vTreeNode.Parent Is Nothing Then
            Return (vTreeNode)
        End If
        aNode = vTreeNode.Parent
        While True
            For Each aTag As String In vTag
                If aNode.Tag = aTag Then
                    '１度でもタグがマッチしたら戻る 
                    Return (aNode)
                End If
            Next
            If aNode.Parent Is Nothing Then
                Return (vTreeNode)
            End If
            aNode = aNode.Parent
        End While

    End Function

    ''' <summary>
    ''' グループパネルリストに登録処理
    ''' </summary>
    ''' <param name="vKey">キー値パス</param>
    ''' <param name="vPanel">登録するパネルクラス</param>
    ''' <remarks></remarks>
    Public Sub RegisterPanel(ByVal vKey As String, ByVal vPanel As Panel)

        ' Re-registering a key replaces its panel, so each key maps to one panel. The key must
        ' equal the node type stored in Tag, because ChangePanel, ShowPanel, SavePanel and
        ' LoadPanel look panels up by Tag.
        With mPanelList

            If .ContainsKey(vKey) Then
                .Item(vKey) = vPanel
            Else
                .Add(vKey, vPanel)
            End If

        End With

    End Sub

    ''' <summary>
    ''' パネルを切り替え
    ''' </summary>
    ''' <param name="vForm"></param>
    ''' <param name="vNode"></param>
    ''' <remarks></remarks>
    Public Sub ChangePanel(ByVal vForm As Form, ByVal vNode As TreeNode, ByVal vData As TreeDBClass)

        '全てを消去
        RaiseEvent eChangePanel(vNode.Tag, vNode)
        ' Every panel is hidden before the target is shown, so only one is visible at a time.
        DisableAllPanel()
        'Targetを表示(全てのパネルコントロールにタグとグルーピング名が一致するように)
        CType(mPanelList.Item(vNode.Tag), Panel).Visible = True
        ' The old node's values are saved before LoadPanel overwrites the controls. This matters
        ' when two nodes share a Tag and therefore a panel: loading first would write the new
        ' node's values over the old ones before they were saved. The save is skipped when the old
        ' node no longer exists.
        If GetNodeFromPath(mPreviousPanelFullPathKey) IsNot Nothing Then
            SavePanel(vData.CreateThreadOfPath(mPreviousPanelFullPathKey), mPreviousPanelFullPathKey)
        End If
        RaiseEvent eInitializePanel(vNode.Tag, vNode, vData.CreateThreadOfPath(GetFullPathOfKey(vNode)))
        'データ呼び出し
        LoadPanel(vForm, vData.CreateThreadOfPath(GetFullPathOfKey(vNode)), GetFullPathOfKey(vNode))

        RaiseEvent eLoadAfter(vNode.Tag, vNode)

        ' Recorded last, so the next ChangePanel or PerviousPanelSave knows which node the visible
        ' controls belong to.
        mPreviousPanelFullPathKey = GetFullPathOfKey(vNode)

    End Sub

    ''' <summary>
    ''' Writes the visible panel into aData and clears the stored path, so a following ChangePanel
    ''' does not save it again. Nothing happens when the stored path no longer resolves to a node.
    ''' </summary>
    Public Sub PerviousPanelSave(ByVal aData As TreeDBClass)

        If GetNodeFromPath(mPreviousPanelFullPathKey) IsNot Nothing Then
            SavePanel(aData.CreateThreadOfPath(mPreviousPanelFullPathKey), mPreviousPanelFullPathKey)
            mPreviousPanelFullPathKey = ""
        End If


    End Sub

    ''' <summary>
    ''' パネルの表示状態を切り替える  データの参照先を切り替え
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowPanel(ByVal vForm As Form, ByVal vNode As TreeNode, ByVal vData As TreeDBClass)

        '全てを消去
        DisableAllPanel()
        'Targetを表示
        CType(mPanelList.Item(vNode.Tag), Panel).Visible = True
        '初期化
        RaiseEvent eInitializePanel(vNode.Tag, vNode, vData.CreateThreadOfPath(GetFullPathOfKey(vNode)))
        'データ呼び出し      
        LoadPanel(vForm, vData.CreateThreadOfPath(GetFullPathOfKey(vNode)), GetFullPathOfKey(vNode))

        ' Unlike ChangePanel, ShowPanel neither raises eChangePanel nor saves the previously shown
        ' panel; it only switches, loads and records the new path.
        RaiseEvent eLoadAfter(vNode.Tag, vNode)

        mPreviousPanelFullPathKey = GetFullPathOfKey(vNode)

    End Sub


    ''' <summary>
    ''' This, or the Ctrl setter, must run before SavePanel or LoadPanel, since both call mCtrl
    ''' directly.
    ''' </summary>
    Public Sub CreateControlSaveLoad(ByVal vForm As Form)

        mCtrl = New CtrlSaveLoadForTreeDBClass(vForm)

    End Sub

    Public Sub SavePanelOfSelectedNode(ByVal vForm As Form, ByVal vData As TreeDBClass, ByVal vNode As TreeNode)

        ' The panel is chosen inside SavePanel from vNode's Tag, so its controls should be holding
        ' vNode's values when this is called.
        SavePanel(vData.CreateThreadOfPath(GetFullPathOfKey(vNode)), GetFullPathOfKey(vNode))

    End Sub

    ''' <summary>
    ''' パネルのデータ保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SavePanel(ByVal vData As TreeDBClass, ByVal vFullPathKey As String)

        Dim aGroupName As String

        ' An empty path, or one that no longer matches a node, is skipped silently. Otherwise the
        ' node's Tag names both the panel and the group passed to mCtrl.Save.
        If vFullPathKey.Length = 0 Then Exit Sub
        '全てのコントロールの保存を呼ぶ
        If GetNodeFromPath(vFullPathKey) Is Nothing Then
            Exit Sub
        End If
        aGroupName = GetNodeFromPath(vFullPathKey).Tag
        mCtrl.Save(vData, aGroupName, CType(mPanelList.Item(aGroupName), Panel).Controls)

    End Sub

    ''' <summary>
    ''' パネルのデータを消去と参照解放
    ''' </summary>
    ''' <param name="vFullPathKey"></param>
    ''' <remarks></remarks>
    Public Sub RemovePanel(ByVal vData As TreeDBClass, ByVal vFullPathKey As String)

        ' Data entries are addressed with a trailing backslash, so node path "\Key\Key0" becomes
        ' "\Key\Key0\". The entry is cleared and then removed. If it was the shown path, that path
        ' is reset so ChangePanel will not save into removed data.
        If vFullPathKey.Length = 0 Then Exit Sub
        With vData
            If .ExistsOfPath(vFullPathKey & "\") Then
                .ThreadOfPath(vFullPathKey & "\").Clear()
                .RemoveDataOfPath(vFullPathKey & "\")
                If mPreviousPanelFullPathKey = vFullPathKey Then
                    mPreviousPanelFullPathKey = ""
                End If
            End If
        End With


    End Sub

    ''' <summary>
    ''' The data is removed first because both steps locate their target by the same path string,
    ''' and the node must still be in the tree for GetNode to find it.
    ''' </summary>
    Public Sub RemoveNodeAndPanel(ByVal vData As TreeDBClass, ByVal vFullPathKey As String)

        RemovePanel(vData, vFullPathKey)
        mTreeView.Nodes.Remove(GetNode(vFullPathKey))

    End Sub

    ''' <summary>
    ''' Clears the data below the path but keeps the entry itself and the stored shown path,
    ''' matching the method below, which keeps the node and drops only its children.
    ''' </summary>
    Public Sub RemovePanelWithOutTargetNode(ByVal vData As TreeDBClass, ByVal vFullPathKey As String)

        If vFullPathKey.Length = 0 Then Exit Sub
        With vData
            If .ExistsOfPath(vFullPathKey & "\") Then
                .ThreadOfPath(vFullPathKey & "\").Clear()
            End If

        End With


    End Sub

    Public Sub RemoveNodeAndPanelWithOutTargetNode(ByVal vData As TreeDBClass, ByVal vFullPathKey As String)

        RemovePanelWithOutTargetNode(vData, vFullPathKey)
        ' The children are copied into an ArrayList before removal, so removing nodes does not
        ' change the collection being enumerated.
        For Each aNode As TreeNode In New ArrayList(GetNode(vFullPathKey).Nodes)
            aNode.Remove()
        Next

    End Sub

    Public Sub LoadPanel(ByVal vForm As Form, ByVal vData As TreeDBClass, ByVal vFullPathKey As String)

        Dim aTag As String

        ' An empty path skips loading. Unlike SavePanel, nothing checks that the path resolves, so
        ' it must name an existing node.
        If vFullPathKey.Length = 0 Then Exit Sub
        aTag = GetNodeFromPath(vFullPathKey).Tag
        mCtrl.Load(vData, aTag, CType(mPanelList.Item(aTag), Panel).Controls)

    End Sub

    ''' <summary>
    ''' 全てのパネルを消去
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisableAllPanel()

        ' Entries whose value is Nothing are skipped.
        For Each de As DictionaryEntry In mPanelList
            If CType(de.Value, Panel) IsNot Nothing Then
                CType(de.Value, Panel).Visible = False
            End If
        Next

    End Sub

    Public Sub FillAllPanel()

        For Each de As DictionaryEntry In mPanelList
            ' Docking every panel to Fill makes panels in the same container overlap exactly, so
            ' visibility alone decides which one shows.
            CType(de.Value, Panel).Dock = DockStyle.Fill
        Next

    End Sub

    ''' <summary>
    ''' TreeNodeの登録
    ''' </summary>
    ''' <param name="vType">Nodeの登録分類名</param>
    ''' <param name="vImageKey">テキスト</param>
    ''' <param name="vSelectImageKey"></param>
    ''' <remarks></remarks>
    Public Sub RegisterNode(ByVal vKey As String, ByVal vType As String, ByVal vImageKey As String, Optional ByVal vSelectImageKey As String = "")

        Dim aSelectImageKey As String = vSelectImageKey
        ' The selected-node image falls back to the normal image when no separate key is given.
        If vSelectImageKey = "" Then
            aSelectImageKey = vImageKey
        End If

        ' Stored under vKey. vType becomes the Tag of every node created from vKey, and AddNodeSub
        ' refuses any key not registered here.
        With mPropertyData.CreateThread(vKey)
            .AddData(vImageKey, "ImageKey")
            .AddData(aSelectImageKey, "SelectImageKey")
            .AddData(vType, "Type")
        End With

    End Sub


    ''' <summary>
    ''' ノード追加
    ''' </summary>
    ''' <param name="vNodes"></param>
    ''' <param name="vKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddNode(ByVal vNodes As TreeNodeCollection, ByVal vKey As String, ByVal vText As String, ByVal vSubKey As String) As TreeNode

        ' Index -1 tells AddNodeSub to append instead of insert.
        Return (AddNodeSub(-1, vNodes, vKey, vText, vSubKey))

    End Function

    ''' <summary>
    ''' ノード挿入
    ''' </summary>
    ''' <param name="vIndex"></param>
    ''' <param name="vNodes">登録先</param>
    ''' <param name="vKey">登録キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertNode(ByVal vIndex As Integer, ByVal vNodes As TreeNodeCollection, ByVal vKey As String, ByVal vText As String, ByVal vSubKey As String) As TreeNode

        ' vIndex goes straight to TreeNodeCollection.Insert, so it must lie between 0 and the
        ' collection's Count.
        Return (AddNodeSub(vIndex, vNodes, vKey, vText, vSubKey))

    End Function

    ''' <summary>
    ''' 追加ノードサブ
    ''' </summary>
    ''' <param name="vIndex"></param>
    ''' <param name="vNodes"></param>
    ''' <param name="vKey"></param>
    ''' <param name="vText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddNodeSub(ByVal vIndex As Integer, ByVal vNodes As TreeNodeCollection, ByVal vKey As String, ByVal vText As String, ByVal vSubKey As String) As TreeNode

        Dim aNode As TreeNode = Nothing
        ' An unregistered kind returns Nothing, so callers must check the result.
        If Not mPropertyData.Exists(vKey) Then Return (aNode)
        Dim aSubKey As String
        If vSubKey.Length > 0 Then
            aSubKey = vSubKey
        Else
            aSubKey = mBaseKeyName
        End If
        With mTreeView
            Dim aKey As String

            ' When the name is taken in this collection, mNodeNo is advanced until name plus
            ' suffix is free and is left there. Example: with Key, Key0 and Key1 present and
            ' mNodeNo at 0, Key0 and Key1 are tried and Key2 is used. Unique Names matter because
            ' GetNodeFromPath finds nodes by Name.
            If vNodes.ContainsKey(aSubKey) Then
                '使用されているときにはリナンバー
                While vNodes.ContainsKey(aSubKey & mNodeNo)
                    mNodeNo += 1
                End While
                aKey = aSubKey & mNodeNo
            Else
                aKey = aSubKey
            End If
            If vIndex = -1 Then
                aNode = vNodes.Add(aKey, vText, mPropertyData.Thread(vKey).DataValue("ImageKey"), mPropertyData.Thread(vKey).DataValue("SelectImageKey"))
            Else
                aNode = vNodes.Insert(vIndex, aKey, vText, mPropertyData.Thread(vKey).DataValue("ImageKey"), mPropertyData.Thread(vKey).DataValue("SelectImageKey"))
            End If
            ' The registered type becomes the Tag, which selects the panel and drives every tag
            ' search in this class.
            aNode.Tag = mPropertyData.Thread(vKey).DataValue("Type")

        End With
        Return (aNode)

    End Function

    ''' <summary>
    ''' Returns vBaseName if no direct child uses it, otherwise the first vBaseName with n appended,
    ''' counting from 1. Example: with Item and Item1 taken, Item2 is returned. A non-empty vTag
    ''' counts only nodes with that Tag as clashes.
    ''' </summary>
    Public Function GetUniqueNameOfNo(ByVal vNodes As TreeNodeCollection, ByVal vBaseName As String, Optional ByVal vTag As String = "") As String

        Dim aNo As Integer = 1

        If Not ExistsUniqueName(vNodes, vBaseName, vTag) Then
            Return (vBaseName)
        End If
        Do
            If Not ExistsUniqueName(vNodes, vBaseName & aNo, vTag) Then
                Exit Do
            End If
            aNo += 1
        Loop
        Return (vBaseName & aNo)

    End Function

    ''' <summary>
    ''' Same numbering, but clashes are looked for at any depth below vNodes through GetAllNodes.
    ''' </summary>
    Public Function GetUniqueNameOfNoInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vBaseName As String, Optional ByVal vTag As String = "") As String

        Dim aNo As Integer = 1

        If Not ExistsUniqueNameInAllNode(vNodes, vBaseName, vTag) Then
            Return (vBaseName)
        End If
        Do
            If Not ExistsUniqueNameInAllNode(vNodes, vBaseName & aNo, vTag) Then
                Exit Do
            End If
            aNo += 1
        Loop
        Return (vBaseName & aNo)

    End Function

    ''' <summary>
    ''' Returns True when a direct child already has this Name, meaning the name is taken. A
    ''' non-empty vTag also requires the Tag to match.
    ''' </summary>
    Public Function ExistsUniqueName(ByVal vNodes As TreeNodeCollection, ByVal vName As String, Optional ByVal vTag As String = "") As Boolean

        For Each aNode As TreeNode In vNodes
            If vTag = "" Then
                If aNode.Name = vName Then
                    Return (True)
                End If
            ElseIf aNode.Name = vName AndAlso aNode.Tag = vTag Then
                Return (True)
            End If
        Next
        Return (False)

    End Function

    ''' <summary>
    ''' Same test over the flattened list from GetAllNodes, which is built in full before the scan
    ''' starts.
    ''' </summary>
    Public Function ExistsUniqueNameInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vName As String, Optional ByVal vTag As String = "") As Boolean

        Dim aList As ArrayList

        aList = GetAllNodes(vNodes)
        For Each aNode As TreeNode In aList
            If vTag = "" Then
                If aNode.Name = vName Then
                    Return (True)
                End If
            ElseIf aNode.Name = vName AndAlso aNode.Tag = vTag Then
                Return (True)
            End If
        Next
        Return (False)

    End Function


    Public Function GetUniqueTextOfNo(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String, Optional ByVal vMustNo As Boolean = True,
                                           Optional ByVal vTag As String = "", Optional ByVal vMyNode As TreeNode = Nothing) As String

        Dim aNo As Integer = 1

        ' Works on Text rather than Name. With the default vMustNo True a number is appended even
        ' when the bare text is free, so "Page" with no clashes gives "Page1". With False, a free
        ' base text is returned unchanged.
        If vMustNo = False And Not ExistsUniqueText(vNodes, vBaseText, vTag, vMyNode) Then
            Return (vBaseText)
        End If
        Do
            If Not ExistsUniqueText(vNodes, vBaseText & aNo, vTag, vMyNode) Then
                Exit Do
            End If
            aNo += 1
        Loop
        Return (vBaseText & aNo)

    End Function

    ''' <summary>
    ''' Same as GetUniqueTextOfNo, but clashes are looked for at any depth below vNodes.
    ''' </summary>
    Public Function GetUniqueTextOfNoInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String, Optional ByVal vMustNo As Boolean = True,
                                           Optional ByVal vTag As String = "", Optional ByVal vMyNode As TreeNode = Nothing) As String

        Dim aNo As Integer = 1

        If vMustNo = False And Not ExistsUniqueTextInAllNode(vNodes, vBaseText, vTag, vMyNode) Then
            Return (vBaseText)
        End If
        Do
            If Not ExistsUniqueTextInAllNode(vNodes, vBaseText & aNo, vTag, vMyNode) Then
                Exit Do
            End If
            aNo += 1
        Loop
        Return (vBaseText & aNo)

    End Function

    ''' <summary>
    ''' テキストがユニークかどうか?
    ''' </summary>
    ''' <param name="vNodes">対象ノードコレクション</param>
    ''' <param name="vBaseText">調べるテキスト</param>
    ''' <param name="vTag">条件タグ 空の場合以外は一致も</param>
    ''' <param name="vMyNode">自分自身</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExistsUniqueText(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String, Optional ByVal vTag As String = "", Optional ByVal vMyNode As TreeNode = Nothing) As Boolean

        For Each aNode As TreeNode In vNodes
            ' vMyNode is skipped, so a node that keeps its own text is not counted as a duplicate
            ' of itself.
            If aNode IsNot vMyNode Then
                If vTag = "" Then
                    If aNode.Text = vBaseText Then
                        Return (True)
                    End If
                ElseIf aNode.Text = vBaseText AndAlso aNode.Tag = vTag Then
                    Return (True)
                End If
            End If
        Next
        Return (False)

    End Function

    Public Function ExistsUniqueTextInAllNode(ByVal vNodes As TreeNodeCollection, ByVal vBaseText As String, Optional ByVal vTag As String = "", Optional ByVal vMyNode As TreeNode = Nothing) As Boolean

        Dim aList As ArrayList

        ' vMyNode is compared by reference against every node in the flattened list, so the node
        ' is excluded wherever it lies in the tree.
        aList = GetAllNodes(vNodes)
        For Each aNode As TreeNode In aList

            If aNode IsNot vMyNode Then
                If vTag = "" Then
                    If aNode.Text = vBaseText Then
                        Return (True)
                    End If
                ElseIf aNode.Text = vBaseText AndAlso aNode.Tag = vTag Then
                    Return (True)
                End If
            End If
        Next
        Return (False)

    End Function


    ''' <summary>
    ''' ノードコレクション以下すべてのノードを返す
    ''' </summary>
    ''' <param name="vNodes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllNodes(ByVal vNodes As TreeNodeCollection) As ArrayList

        Dim aList As New ArrayList

        ' Depth-first pre-order: each node is followed by all of its descendants before its next
        ' sibling. The owner of vNodes is not included.
        For Each aNode As TreeNode In vNodes
            aList.Add(aNode)
            If aNode.GetNodeCount(False) > 0 Then
                aList.AddRange(GetAllNodes(aNode.Nodes))
            End If
        Next
        Return (aList)

    End Function

    ''' <summary>
    ''' ノードに属する子全てのノードを返す 
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllNodesWithNode(ByVal vTreeNode As TreeNode) As ArrayList

        Dim aList As New ArrayList

        With vTreeNode
            ' Unlike GetAllNodes, the start node itself comes first, then its descendants in the
            ' same pre-order.
            aList.Add(vTreeNode)
            For Each aNode As TreeNode In .Nodes
                aList.AddRange(GetAllNodesWithNode(aNode))
            Next
        End With
        Return (aList)

    End Function

    Public Function GetCheckedNodeList(ByVal vTreeNode As TreeNode) As ArrayList

        Dim aList As New ArrayList

        With vTreeNode
            ' An unchecked node does not stop its checked descendants from being listed.
            If vTreeNode.Checked = True Then
                aList.Add(vTreeNode)
            End If
            For Each aNode As TreeNode In .Nodes
                aList.AddRange(GetCheckedNodeList(aNode))
            Next
        End With
        Return (aList)

    End Function

    ''' <summary>
    ''' 子供ノードまで全部チェック
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <remarks></remarks>
    Public Sub CheckAllNode(ByVal vTreeNode As TreeNode)

        With vTreeNode
            ' Checked is set on the node before it recurses, so the whole subtree is checked
            ' top-down.
            vTreeNode.Checked = True
            For Each aNode As TreeNode In .Nodes
                CheckAllNode(aNode)
            Next
        End With

    End Sub

    ''' <summary>
    ''' 子供ノードまで全部未チェック
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <remarks></remarks>
    Public Sub UnCheckAllNode(ByVal vTreeNode As TreeNode)

        With vTreeNode
            ' Mirrors CheckAllNode, clearing Checked on the node and every descendant.
            vTreeNode.Checked = False
            For Each aNode As TreeNode In .Nodes
                UnCheckAllNode(aNode)
            Next
        End With

    End Sub

    ''' <summary>
    ''' 指定ノードから次の同一レベルのチェックされたレベルのノード1つ直前までノードをチェックする
    ''' </summary>
    ''' <param name="aTreeNode"></param>
    ''' <remarks></remarks>
    Public Sub CheckToNextCheck(ByVal aTreeNode As TreeNode, ByVal aNodeRange As eNodeRange)

        Dim bTreeNode As TreeNode

        ' Checks the start node and each following sibling until it reaches a sibling that is
        ' already checked, where it stops; SubLayer also checks that stopping sibling's subtree.
        ' Example: for siblings A (start), B, C (checked) and D, A and B are checked, the loop
        ' stops at C, and D is untouched.
        bTreeNode = aTreeNode
        While bTreeNode IsNot Nothing
            If aNodeRange = eNodeRange.SubLayer Then
                CheckAllNode(bTreeNode)
            Else
                bTreeNode.Checked = True
            End If
            bTreeNode = bTreeNode.NextNode
            If bTreeNode IsNot Nothing AndAlso bTreeNode.Checked = True Then
                If aNodeRange = eNodeRange.SubLayer Then
                    CheckAllNode(bTreeNode)
                    Exit While
                Else
                    Exit While
                End If
            End If
        End While

    End Sub

    ''' <summary>
    ''' ノードを開く
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <remarks></remarks>
    Public Sub ExpandAllNode(ByVal vTreeNode As TreeNode)

        ' ExpandAll opens this node and every descendant.
        vTreeNode.ExpandAll()

    End Sub

    ''' <summary>
    ''' ノードを閉じる
    ''' </summary>
    ''' <param name="vTreeNode"></param>
    ''' <remarks></remarks>
    Public Sub CollapseAllNode(ByVal vTreeNode As TreeNode)

        ' With False, every child node is collapsed as well, so reopening shows only the first
        ' level.
        vTreeNode.Collapse(False)

    End Sub

    ''' <summary>
    ''' ノード移動
    ''' </summary>
    ''' <param name="vTreeNode1">移動される場所のノード</param>
    ''' <param name="vTreeNode2">移動させるノード</param>
    ''' <remarks></remarks>
    Public Sub MoveNode(ByVal vTreeNode1 As TreeNode, ByVal vTreeNode2 As TreeNode)

        ' The moved node is a clone (with its subtree) inserted next to the target, and the
        ' original is removed, so any reference to vTreeNode2 no longer points into the tree. Its
        ' expanded state is read first and reapplied to the clone.
        Dim aExpanded As Boolean

        ' Worked example with siblings A, B, C, D. Moving B onto D: B is removed, giving A, C, D,
        ' with D at index 2; the clone goes in at 3, giving A, C, D, B. Moving D onto B: D is
        ' removed and the clone goes in at B's index 1, giving A, D, B, C.
        aExpanded = vTreeNode2.IsExpanded
        '移動するノードを生成しておく
        Dim aNode As TreeNode = DirectCast(vTreeNode2.Clone(), TreeNode)

        '移動させるノードが移動される先のノードより下の場合
        If vTreeNode1.Index > vTreeNode2.Index Then
            ''移動される長さノードを削除
            GetNodes(vTreeNode2).Remove(vTreeNode2)
            ''移動元(情報が上書きされている)から移動先へ移動
            GetNodes(vTreeNode1).Insert(vTreeNode1.Index + 1, aNode)
            If aExpanded = True Then
                aNode.Expand()
            End If
        Else
            ''移動される長さノードを削除
            GetNodes(vTreeNode2).Remove(vTreeNode2)
            ''移動元(情報が上書きされている)から移動先へ移動
            GetNodes(vTreeNode1).Insert(vTreeNode1.Index, aNode)
            If aExpanded = True Then
                aNode.Expand()
            End If
        End If

    End Sub

    Public Function GetFullPathOfKey(ByVal vNode As TreeNode) As String

        ' A Nothing node yields "", which SavePanel and LoadPanel treat as no path.
        If vNode Is Nothing Then
            Return ("")
        End If
        With vNode
            If .Parent Is Nothing Then
                ' Built from Name rather than Text, with a backslash before each level. A root
                ' named Key gives "\Key", and its child Key0 gives "\Key\Key0".
                Return ("\" & .Name)
            Else
                Return (GetFullPathOfKey(.Parent) & "\" & .Name)
            End If
        End With

    End Function

    Public Function GetNodeFromPath(ByVal vPath As String) As TreeNode

        Dim aSplit As New SplitClass
        Dim aNode As TreeNode = Nothing

        ' Looks up each non-empty segment by Name in the current level's collection, starting from
        ' the TreeView's roots, and holds the segment collection's SyncRoot lock during the walk.
        ' When names repeat, the first match wins.
        aSplit.SplitD(vPath, "\")
        With aSplit.Data
            SyncLock DirectCast(.Key, ICollection).SyncRoot
                For Each aName As String In .Key
                    If .DataValue(aName).Length = 0 Then Continue For
                    If aNode Is Nothing Then
                        aNode = mTreeView.Nodes.Item(.DataValue(aName))
                    Else
                        aNode = aNode.Nodes.Item(.DataValue(aName))
                    End If
                    If aNode Is Nothing Then Return (Nothing)
                Next
            End SyncLock
        End With
        Return (aNode)

    End Function

    Public Function GetTextListMatchesTag(ByVal aTopNodeType As String, ByVal aNode As TreeNode, ByVal aSearchType As String) As List(Of String)

        ' Uses the nearest ancestor tagged aTopNodeType, or aNode itself when there is none, and
        ' lists the Text of every node below it at any depth whose Tag equals aSearchType.
        Dim aScheduleNode As TreeNode = GetNode(aNode, aTopNodeType)
        Dim aList As New List(Of String)

        If aScheduleNode IsNot Nothing Then
            For Each aN As TreeNode In GetAllNodes(aScheduleNode.Nodes)
                If aN.Tag = aSearchType Then
                    aList.Add(aN.Text)
                End If
            Next
        End If

        Return (aList)

    End Function

    ''' <summary>
    ''' ノードをパスに変える
    ''' </summary>
    ''' <param name="vThread"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTreeNodeFullPathFromThread(ByVal vThread As DataClass) As String

        Dim aPath As String = ""


        ' Joins the Name of the data object and of each ancestor with backslashes, root first, so
        ' root R with child A gives "R\A"; unlike GetFullPathOfKey, this code adds no leading
        ' backslash.
        aPath = vThread.Name
        If vThread.Parent IsNot Nothing Then
            aPath = GetTreeNodeFullPathFromThread(vThread.Parent) & "\" & aPath
        End If

        Return (aPath)

    End Function

    Public Shared Function IsChildNode(ByVal parentNode As TreeNode, ByVal childNode As TreeNode) As Boolean
        ' True when parentNode is any ancestor, not only the direct parent, and a node is not its
        ' own child. Passing Nothing as parentNode gives True for every node, because the
        ' recursion ends at a root whose Parent is Nothing.
        If childNode.Parent Is parentNode Then
            Return True
        ElseIf childNode.Parent IsNot Nothing Then
            Return IsChildNode(parentNode, childNode.Parent)
        Else
            Return False
        End If
    End Function

    Private Sub mCtrl_eCustomLoad(vCtrlSaveLoad As CtrlSaveLoadForTreeDBClass, vData As TreeDBClass, vGroupName As String, vContainer As Control.ControlCollection) Handles mCtrl.eCustomLoad

        ' Handles only events of the mCtrl instance currently assigned, since a WithEvents
        ' assignment moves the handler to the new instance.
        RaiseEvent eCustomLoad(vCtrlSaveLoad, vData, vGroupName, vContainer)

    End Sub

    Private Sub mCtrl_eCustomSave(vCtrlSaveLoad As CtrlSaveLoadForTreeDBClass, vData As TreeDBClass, vGroupName As String, vContainer As Control.ControlCollection) Handles mCtrl.eCustomSave
        RaiseEvent eCustomSave(vCtrlSaveLoad, vData, vGroupName, vContainer)
    End Sub


    ''' <summary>
    ''' 処理の後エラーフォーカスを別スレッドで行う
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ErrorFocus()

        Dim aThread As System.Threading.Tasks.Task

        ' A thread-pool task marshals SetFocus to the UI thread with Form.Invoke, so the focus
        ' change runs after the current UI event handler returns, not in the middle of it.
        ' ControlOfError must be set before the call.
        aThread = System.Threading.Tasks.Task.Run(AddressOf ErrorFocusSub)

    End Sub

    ''' <summary>
    ''' The control that the next ErrorFocus call focuses. SetFocus clears it after use, so it must
    ''' be set again before each call.
    ''' </summary>
    Public Property ControlOfError() As Control
        Get
            Return mControlOfError
        End Get
        Set(ByVal value As Control)
            mControlOfError = value
        End Set
    End Property


    Private Sub SetFocus()

        ' Runs on the form's thread and selects all the text when the control is a TextBox. The
        ' field is cleared afterwards, so a later ErrorFocus with no new control does nothing.
        If mControlOfError IsNot Nothing Then
            mControlOfError.Focus()
            If TypeOf (mControlOfError) Is TextBox Then
                DirectCast(mControlOfError, TextBox).SelectAll()

            End If
        End If
        mControlOfError = Nothing

    End Sub

    ''' <summary>
    ''' Parameterless delegate type used to pass SetFocus to Form.Invoke.
    ''' </summary>
    Public Delegate Sub SetFocusDelegate()

    Private Sub ErrorFocusSub()

        ' Invoke blocks this background task until SetFocus has run on the form's thread.
        mForm.Invoke(New SetFocusDelegate(AddressOf SetFocus))

    End Sub

    ''' <summary>
    ''' アイテムを上に移動
    ''' </summary>
    ''' <param name="vListView"></param>
    ''' <remarks></remarks>
    Public Sub ListViewItemUp(ByVal vListView As ListView)


        Dim aListViewItem As ListViewItem = Nothing
        Dim aIndex As Integer

        With vListView
            For Each aItem As ListViewItem In .SelectedItems
                With aItem

                    ' Each selected item is removed and reinserted one place higher. Once a
                    ' selected item at index 0 is met, the loop ends and later selected items stay
                    ' where they are. Example: with items 0 and 3 selected, nothing moves.
                    If .Index = 0 Then
                        Exit For
                    End If
                    If .Index > 0 Then
                        aListViewItem = aItem
                        aIndex = .Index
                        .Remove()
                        vListView.Items.Insert(aIndex - 1, aListViewItem)
                    End If

                End With
            Next
            .Focus()
        End With
    End Sub

    ''' <summary>
    '''  アイテムを下に移動
    ''' </summary>
    ''' <param name="vListView"></param>
    ''' <remarks></remarks>
    Public Sub ListViewItemDown(ByVal vListView As ListView)

        Dim aListViewItem As ListViewItem = Nothing
        Dim aIndex As Integer

        With vListView

            ' Scans from the bottom so that moving an item down does not shift items still to be
            ' visited. Each selected item is reinserted at i+1, after the item that slid up into
            ' its place. If the last item is selected, the scan ends at once, so with five items
            ' and 2 and 4 selected, nothing moves.
            For i As Integer = .Items.Count - 1 To 0 Step -1


                If .Items(i).Selected = True Then
                    If i = .Items.Count - 1 Then
                        Exit For
                    End If
                    aListViewItem = .Items(i)
                    aIndex = i
                    .Items(i).Remove()
                    vListView.Items.Insert(aIndex + 1, aListViewItem)

                End If

            Next
            .Focus()

        End With


    End Sub

    Public Sub FindTagEnumerateNames(ByVal vTag As String, ByVal vNode As TreeNode, ByVal vArrayList As ArrayList)

        '親に向って追加していく

        If vNode.Tag = vTag Then
            ' The start node is tested too, and names are added nearest first, root last, with
            ' duplicates kept.
            vArrayList.Add(vNode.Text)
        End If
        If vNode.Parent IsNot Nothing Then
            FindTagEnumerateNames(vTag, vNode.Parent, vArrayList)
        End If

    End Sub

    ''' <summary>
    ''' 親に向ってすべてタグ一致の名前をリストに追加していく
    ''' </summary>
    ''' <param name="vTag"></param>
    ''' <param name="vNode"></param>
    ''' <param name="vArrayList"></param>
    ''' <remarks></remarks>
    Public Sub FindTagAllEnumerateNames(ByVal vTag As String, ByVal vNode As TreeNode, ByVal vArrayList As ArrayList)

        '親に向って追加していく

        For Each aNode As TreeNode In vNode.Nodes
            If aNode.Tag = vTag Then
                ' A Text is added only once, because the same subtree is scanned again each time
                ' the climb moves up a level.
                If vArrayList.Contains(aNode.Text) = False Then
                    vArrayList.Add(aNode.Text)
                End If
            End If
            FindTagUnderAllEnumerateNames(vTag, aNode, vArrayList)
        Next

        ' The climb stops below a parent tagged "BatchListType" or "FolderType", so that parent's
        ' other children are never scanned. The start node's own Tag is tested only when the climb
        ' goes on to its parent.
        If vNode.Parent IsNot Nothing AndAlso vNode.Parent.Tag <> "BatchListType" AndAlso vNode.Parent.Tag <> "FolderType" Then
            FindTagAllEnumerateNames(vTag, vNode.Parent, vArrayList)
        End If

    End Sub

    ''' <summary>
    ''' 以下すべてをタグ一致名前すべてをリストに追加していく
    ''' </summary>
    ''' <param name="vTag"></param>
    ''' <param name="vNode"></param>
    ''' <param name="vArrayList"></param>
    ''' <remarks></remarks>
    Public Sub FindTagUnderAllEnumerateNames(ByVal vTag As String, ByVal vNode As TreeNode, ByVal vArrayList As ArrayList)

        ' Pre-order over every descendant of vNode, excluding vNode itself, adding each matching
        ' Text only once.
        For Each aNode As TreeNode In vNode.Nodes
            If aNode.Tag = vTag Then
                If vArrayList.Contains(aNode.Text) = False Then
                    vArrayList.Add(aNode.Text)
                End If
            End If
            FindTagUnderAllEnumerateNames(vTag, aNode, vArrayList)
        Next

    End Sub

    ''' <summary>
    ''' トップノードからすべて同一  
    ''' </summary>
    ''' <param name="vTag"></param>
    ''' <param name="vTopNode"></param>
    ''' <param name="vArrayList"></param>
    ''' <remarks></remarks>
    Public Sub FindTagEnumerateNamesFromTopToDown(ByVal vTag As String, ByVal vTopNode As TreeNode, ByVal vArrayList As ArrayList)

        Dim aList As ArrayList

        ' Covers the same descendants as FindTagUnderAllEnumerateNames, in the same order, but
        ' through the flattened list, and repeated texts are added again.
        aList = GetAllNodes(vTopNode.Nodes)
        For Each aNode As TreeNode In aList
            If aNode.Tag = vTag Then
                vArrayList.Add(aNode.Text)
            End If
        Next


    End Sub

    ''' <summary>
    ''' トップノードからすべて同一タグノード 
    ''' </summary>
    ''' <param name="vTag"></param>
    ''' <param name="vTopNode"></param>
    ''' <param name="vArrayList"></param>
    ''' <remarks></remarks>
    Public Sub FindTagEnumerateNodesFromTopToDown(ByVal vTag As String, ByVal vTopNode As TreeNode, ByVal vArrayList As ArrayList)

        Dim aList As ArrayList

        ' Adds the node objects themselves, so callers get references into the live tree rather
        ' than copies of text.
        aList = GetAllNodes(vTopNode.Nodes)
        For Each aNode As TreeNode In aList
            If aNode.Tag = vTag Then
                vArrayList.Add(aNode)
            End If
        Next

    End Sub

    ''' <summary>
    ''' トップノード下層すべて同一タグノード
    ''' </summary>
    ''' <param name="vTag"></param>
    ''' <param name="vTopNode"></param>
    ''' <param name="vArrayList"></param>
    ''' <remarks></remarks>
    Public Sub FindTagEnumerateNodes(ByVal vTag As String, ByVal vTopNode As TreeNode, ByVal vArrayList As ArrayList)

        ' Only the direct children of vTopNode are tested; deeper nodes are ignored, unlike in
        ' FindTagEnumerateNodesFromTopToDown.
        For Each aNode As TreeNode In vTopNode.Nodes
            If aNode.Tag = vTag Then
                vArrayList.Add(aNode)
            End If

        Next

    End Sub
End Class
