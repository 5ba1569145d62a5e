' Builds the right-click menu for the file list and the log list, keeping the ListViewItem it was
' opened for alongside the menu. The caller constructs it with the owning form and item, then
' calls one Add method, which appends entries to the base class's context menu strip and hands
' each the given click delegate.
Option Explicit On

Imports eDocArrangement2Lib
Imports eDocArrangement2Lib.BaseContextMenuClass
Imports eDocArrangement2Lib.publicClass


Public Class AppFileListMenuClass
    Inherits BaseContextMenuClass

    Private mListViewItem As ListViewItem

    ''' <summary>
    ''' メッセージリストアイテム
    ''' </summary>
    Public Property ListViewItem As ListViewItem
        Get
            Return mListViewItem
        End Get
        Set(value As ListViewItem)
            mListViewItem = value
        End Set
    End Property


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal vForm As Form, ByVal vListViewItem As ListViewItem)
        MyBase.New(vForm)

        ' Stored as passed, so the property returns Nothing if no item was given.
        mListViewItem = vListViewItem
    End Sub


    ''' <summary>
    ''' Each entry's caption marks its access key with an ampersand, for example Alt+O for the
    ''' folder entry.
    ''' </summary>
    Public Sub AddCustomMenuOfFileList(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "OpenFolder", "フォルダを開く(&O)", "OpenFolder", "")
            AddMenu(pClick, .Items, "Eexception", "リストから除外する(&D)", "Eexception", "")
        End With
    End Sub

    Public Sub AddCustomMenuOfLogList(ByVal pClick As dClick)
        With mContextMenuStrip
            AddMenu(pClick, .Items, "CopyMessage", "内容をコピー(&C)", "CopyMessage", "")
        End With
    End Sub

End Class
