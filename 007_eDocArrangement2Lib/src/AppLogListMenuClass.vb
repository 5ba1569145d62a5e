' Context menu for a log list row: it keeps the ListViewItem it was created for and adds one
' copy-message entry whose click is routed to the handler the caller supplies.
Imports System.Windows.Forms

Public Class AppLogListMenuClass
    Inherits BaseContextMenuClass

    Private mListViewItem As ListViewItem
    Public Property ListViewItem() As ListViewItem
        Get
            Return mListViewItem
        End Get
        Set(ByVal Value As ListViewItem)
            mListViewItem = Value
        End Set
    End Property

    Public Sub New(ByVal vForm As Form, ByVal vListViewItem As ListViewItem)
        MyBase.New(vForm)
        mListViewItem = vListViewItem
    End Sub

    Public Sub AddCustomMenuOfLogList(ByVal pClick As BaseContextMenuClass.dClick)
        Dim c As ContextMenuStrip
        c = Me.mContextMenuStrip

        AddMenu(pClick, c.Items, "CopyMessage", "内容をコピー(&C)", "CopyMessage", "", Keys.None, True)

        c = Nothing
    End Sub

End Class 'AppLogListMenuClass
