' Builds the context menu for the global data list, with entries for copy, delete and three kinds
' of paste, plus a paste-only menu for when nothing is selected. The constructor attaches an image
' list to the base class's strip and records the item taken from the selection event. One Add
' method then appends the entries, separators and shortcut keys, all tied to one click delegate.
Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.BaseContextMenuClass
Imports eDocArrangement2Lib.publicClass

Public Class AppGlobalDataMenuClass
    Inherits BaseContextMenuClass

    Private mListViewItem As System.Windows.Forms.ListViewItem

    ''' <summary>
    ''' メッセージリストアイテム
    ''' </summary>
    Public Property ListViewItem As System.Windows.Forms.ListViewItem
        Get
            Return mListViewItem
        End Get
        Set(value As System.Windows.Forms.ListViewItem)
            mListViewItem = value
        End Set
    End Property


    Public Sub New(ByVal vForm As Form, ByVal aItems As ListViewItemSelectionChangedEventArgs, ByVal vImageList As ImageList)
        MyBase.New(vForm)

        ' Attached before any Add method can run, so the "Delete16" key passed later has a list to
        ' be looked up in.
        mContextMenuStrip.ImageList = vImageList

        ' When no event args are given, ListViewItem stays Nothing.
        If aItems IsNot Nothing Then
            ListViewItem = aItems.Item
        End If
    End Sub

    ''' <summary>
    ''' The three paste entries share the first name "PasteGlobalData" and differ in the string
    ''' after the caption. Only the last of them has no shortcut key.
    ''' </summary>
    Public Sub AddCustomMenuOfGlobalData(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "CopyGlobalData", "コピー(&C)", "CopyGlobalData", "", Keys.Control Or Keys.C)
            AddSeparator()
            AddMenu(pClick, .Items, "DeleteGlobalData", "削除(&D)", "DeleteGlobalData", "Delete16", Keys.Control Or Keys.Delete)
            AddSeparator()
            AddMenu(pClick, .Items, "PasteGlobalData", "上書き貼り付け(&O)", "PasteOverRideGlobalData", "", Keys.Control Or Keys.D)
            AddSeparator()
            AddMenu(pClick, .Items, "PasteGlobalData", "直前に貼り付け(&P)", "PastePreviousGlobalData", "", Keys.Control Or Keys.V)
            AddMenu(pClick, .Items, "PasteGlobalData", "直後に貼り付け(&K)", "PasteNextGlobalData", "")
        End With
    End Sub

    ''' <summary>
    ''' Offers a single paste entry that passes "PastePreviousGlobalData", the same string as the
    ''' paste-before entry of the full menu.
    ''' </summary>
    Public Sub AddCustomMenuOfGlobalDataNothing(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "PasteGlobalData", "貼り付け(&P)", "PastePreviousGlobalData", "")
        End With
    End Sub

End Class
