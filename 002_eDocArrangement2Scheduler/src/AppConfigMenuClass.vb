' Builds the right-click menus for a settings tree, with one method per kind of node: the home
' node, a schedule, the search-and-replace list, a single replace entry and a replace folder. Each
' method adds items to the context menu strip held by the base class, and every item is wired to
' the one click delegate passed in. The node given at construction decides whether the Up and Down
' items are enabled, based on its position among its siblings. The constructor that takes an image
' list must be used for the list and folder menus, because those read images from the strip's list
' directly.
Imports eDocArrangement2Lib.BaseContextMenuClass

Public Class AppConfigMenuClass
    Inherits eDocArrangement2Lib.BaseContextMenuClass

    ''' <summary>
    ''' Node the menu is built for. The Up/Down checks read its Index, and for every menu except the
    ''' home one they also read its Parent, so it must be set and be a child node.
    ''' </summary>
    Private mTreeNode As TreeNode
    Public Property TreeNode() As TreeNode
        Get
            Return mTreeNode
        End Get
        Set(value As TreeNode)
            mTreeNode = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves the strip's ImageList unchanged, so AddCustomMenuOfToolReplaceListNode and
    ''' AddCustomMenuOfToolFolderNode are only usable after the other constructor.
    ''' </summary>
    Sub New(ByVal vForm As System.Windows.Forms.Form, ByVal vTreeNode As TreeNode)
        MyBase.New(vForm)
        mTreeNode = vTreeNode
    End Sub

    Sub New(ByVal vForm As System.Windows.Forms.Form, ByVal vTreeNode As TreeNode, ByVal vImageList As ImageList)
        MyBase.New(vForm)
        mTreeNode = vTreeNode
        ' Lets items find images by key strings such as "Delete16" and "AddFolder16".
        mContextMenuStrip.ImageList = vImageList
    End Sub

    Public Sub AddCustomMenuOfHomeNode(ByVal pClick As dClick)
        With mContextMenuStrip
            ' The home node only offers adding a schedule. In the label, &A marks A as the menu's
            ' access key.
            AddMenu(pClick, .Items, "Add", "スケジュールの追加(&A)", "AddSchedule", , Keys.Control Or Keys.A)
        End With
    End Sub

    Public Sub AddCustomMenuOfScheduleNode(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameSchedule", , Keys.F2)
            AddMenu(pClick, .Items, "Copy", "コピーの作成(&C)", "CopySchedule", , Keys.Control Or Keys.C)
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteSchedule", "Delete16", Keys.Control Or Keys.Delete)
            AddSeparator(, )

            ' The first sibling cannot move up, so the item is still added but disabled, which
            ' keeps the menu layout the same for every schedule.
            If mTreeNode.Index = 0 Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpSchedule", , Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpSchedule", , Keys.Control Or Keys.Up)
            End If

            ' The last sibling is at Parent.Nodes.Count - 1. With three schedules, the node at
            ' index 2 gets Down disabled. A lone schedule meets both checks, so both items are
            ' disabled.
            If mTreeNode.Index = mTreeNode.Parent.Nodes.Count - 1 Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownSchedule", , Keys.Control Or Keys.Down).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownSchedule", , Keys.Control Or Keys.Down)
            End If

        End With
    End Sub

    Public Sub AddCustomMenuOfToolReplaceListNode(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "Add", "検索・置換の追加", "AddToolReplace")
            ' The folder image is set after the item is created, looked up by key in the strip's
            ' ImageList, which must already be assigned.
            AddMenu(pClick, .Items, "Add", "設定フォルダの追加", "AddToolFolder").Image = mContextMenuStrip.ImageList.Images.Item("AddFolder16")
            AddSeparator(, )

            ' The list node only takes a paste inside itself, on Ctrl+Shift+V.
            AddMenu(pClick, .Items, "Add", "中に検索・置換を貼り付け(&I)", "PasteToolReplaceInner", , Keys.Control Or Keys.Shift Or Keys.V)
        End With

    End Sub
    Public Sub AddCustomMenuOfToolReplaceNode(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameToolReplace", , Keys.F2)
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteToolReplace", "Delete16", Keys.Control Or Keys.Delete)
            AddSeparator()
            AddMenu(pClick, .Items, "Cut", "切り取り(&X)", "CutToolReplace", "Cut16", Keys.Control Or Keys.X)
            AddMenu(pClick, .Items, "Copy", "コピー(&C)", "CopyToolReplace", "Copy16", Keys.Control Or Keys.C)
            Dim mySubMenuItem As System.Windows.Forms.ToolStripMenuItem
            ' Paste before and paste after are grouped in a submenu and told apart by their
            ' shortcuts, Ctrl+V and Ctrl+Alt+V.
            mySubMenuItem = AddSubMenu(.Items, "SubPaste", "貼り付け")
            AddMenu(pClick, mySubMenuItem.DropDownItems, "Add", "直前に貼り付け(&P)", "PasteToolReplaceBefore", , Keys.Control Or Keys.V)
            AddMenu(pClick, mySubMenuItem.DropDownItems, "Add", "直後に貼り付け(&K)", "PasteToolReplaceAfter", , Keys.Control Or Keys.Alt Or Keys.V)
            AddSeparator(, )

            ' Same boundary rule as for schedules: index 0 disables Up, and the last index
            ' disables Down.
            If mTreeNode.Index = 0 Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolReplace", "Up16", Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolReplace", "Up16", Keys.Control Or Keys.Up)
            End If

            If mTreeNode.Index = mTreeNode.Parent.Nodes.Count - 1 Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolReplace", "Down16", Keys.Control Or Keys.Down).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolReplace", "Down16", Keys.Control Or Keys.Down)
            End If

        End With
    End Sub

    Public Sub AddCustomMenuOfToolFolderNode(ByVal pClick As dClick)
        With mContextMenuStrip
            ' A folder can hold both entries and subfolders, so its menu starts with the same two
            ' add items as the list node.
            AddMenu(pClick, .Items, "Add", "検索・置換の追加", "AddToolReplace")
            AddMenu(pClick, .Items, "Add", "設定フォルダの追加", "AddToolFolder").Image = mContextMenuStrip.ImageList.Images.Item("AddFolder16")
            AddSeparator(, )

            AddMenu(pClick, .Items, "Rename", "名前を変更(&R)", "RenameToolFolder", , Keys.F2)
            AddMenu(pClick, .Items, "Delete", "削除(&D)", "DeleteToolFolder", "Delete16", Keys.Control Or Keys.Delete)
            AddSeparator(, )
            Dim mySubMenuItem As System.Windows.Forms.ToolStripMenuItem
            ' Unlike an entry, a folder's paste submenu also offers pasting inside it, on
            ' Ctrl+Shift+V.
            mySubMenuItem = AddSubMenu(.Items, "SubPaste", "貼り付け")

            AddMenu(pClick, mySubMenuItem.DropDownItems, "Add", "中に検索・置換を貼り付け(&I)", "PasteToolReplaceInner", , Keys.Control Or Keys.Shift Or Keys.V)
            AddMenu(pClick, mySubMenuItem.DropDownItems, "Add", "直前に検索・置換を貼り付け(&P)", "PasteToolReplaceBefore", , Keys.Control Or Keys.V)
            AddMenu(pClick, mySubMenuItem.DropDownItems, "Add", "直後に検索・置換を貼り付け(&K)", "PasteToolReplaceAfter", , Keys.Control Or Keys.Alt Or Keys.V)
            AddSeparator(, )
            ' Only folder menus offer expanding or collapsing everything.
            AddMenu(pClick, .Items, "ExpandAll", "全て展開する(&E)", "ExpandAll", , Keys.Control Or Keys.E)
            AddMenu(pClick, .Items, "CollapseAll", "全て折りたたむ(&L)", "CollapseAll", , Keys.Control Or Keys.L)
            AddSeparator()

            If mTreeNode.Index = 0 Then
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolFolder", "Up16", Keys.Control Or Keys.Up).Enabled = False
            Else
                AddMenu(pClick, .Items, "Up", "上へ(&U)", "UpToolFolder", "Up16", Keys.Control Or Keys.Up)
            End If

            ' As above, the last sibling among the parent's nodes gets a disabled Down item.
            If mTreeNode.Index = mTreeNode.Parent.Nodes.Count - 1 Then
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolFolder", "Down16", Keys.Control Or Keys.Down).Enabled = False
            Else
                AddMenu(pClick, .Items, "Down", "下へ(&W)", "DownToolFolder", "Down16", Keys.Control Or Keys.Down)
            End If

        End With

    End Sub

End Class
