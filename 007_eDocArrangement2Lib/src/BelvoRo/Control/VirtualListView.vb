' Wraps a WinForms ListView in virtual mode and keeps its rows in three parallel stores: an
' ordered item list, a key list in the same order, and a key-to-item dictionary. The view pulls
' each row by index from the item list through its RetrieveVirtualItem handler, so the row count
' it shows (VirtualListSize) must never exceed the stored items. Add, Insert and the Remove
' methods change only the stores. The visible count moves only through BeginUpdate, EndUpdate and
' Clear, which run on the control's thread when needed. Shrinking the count with BeginUpdate
' before removing rows, and restoring it with EndUpdate afterwards, keeps the handler's index
' inside the list.
Imports eDocArrangement2Lib
Imports System.Windows.Forms

Namespace Global.BelvoRo.Control
    Public Class VirtualListView
        Private mListView As ListView
        Private mItems As List(Of ListViewItem) = New List(Of ListViewItem)()
        ''' <summary>
        ''' Holds each item's key at the same position as in mItems; every insert and removal
        ''' updates both lists together, so index i names the same row in each.
        ''' </summary>
        Private mIndexToKeys As List(Of String) = New List(Of String)()
        ''' <summary>
        ''' Maps each key to its item; Add, Insert, the removals and Clear keep its keys equal to
        ''' those in mIndexToKeys.
        ''' </summary>
        Private mKeyToItems As Dictionary(Of String, ListViewItem) = New Dictionary(Of String, ListViewItem)()

        Public Sub New(ByVal listView As ListView)
            mListView = listView
            AddHandler listView.RetrieveVirtualItem,
                Sub(sender, e)
                    ' Indexes mItems directly, so a VirtualListSize larger than mItems.Count makes
                    ' this throw when the view asks for a missing row.
                    e.Item = mItems(e.ItemIndex)
                End Sub
            listView.VirtualMode = True
        End Sub

        Public Sub BeginUpdate(ByVal count As Integer)
            ' Clamps the requested count into 0..mItems.Count; with 5 items, -2 becomes 0 and 9
            ' becomes 5, so the view is never told of rows the handler cannot supply.
            If count < 0 Then
                count = 0
            ElseIf mItems.Count < count Then
                count = mItems.Count
            End If

            Dim action As Action =
                Sub()
                    ' Skips the assignment when the size already matches, so an unchanged count
                    ' leaves the control untouched.
                    If Not mListView.VirtualListSize = count Then
                        mListView.VirtualListSize = count
                    End If
                End Sub

            ' Invoke runs the action synchronously on the thread that owns the control, so the
            ' size is set before this method returns.
            If mListView.InvokeRequired Then
                mListView.Invoke(action)
            Else
                action.Invoke()
            End If
        End Sub

        Public Sub BeginUpdate()
            BeginUpdate(mItems.Count)
        End Sub

        Public Sub EndUpdate()
            Dim action As Action =
                Sub()
                    ' Unlike BeginUpdate, this sets the size without comparing and then repaints,
                    ' so rows replaced in place are redrawn even when the count is unchanged.
                    mListView.VirtualListSize = mItems.Count
                    mListView.Refresh()
                End Sub

            If mListView.InvokeRequired Then
                mListView.Invoke(action)
            Else
                action.Invoke()
            End If
        End Sub

        Public ReadOnly Property Columns() As ListView.ColumnHeaderCollection
            Get
                Return mListView.Columns
            End Get
        End Property

        Public ReadOnly Property SelectedIndices() As ListView.SelectedIndexCollection
            Get
                Return mListView.SelectedIndices
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public Function Contains(ByVal item As ListViewItem) As Boolean
            Return mItems.Contains(item)
        End Function

        Public Function ContainsKey(ByVal key As String) As Boolean
            Return mKeyToItems.ContainsKey(key)
        End Function

        Public Function Items(ByVal i As Integer) As ListViewItem
            Return mItems(i)
        End Function

        Public Function Items(ByVal key As String) As ListViewItem
            ' An unknown key throws KeyNotFoundException, as Dictionary indexing does; ContainsKey
            ' can check first.
            Return mKeyToItems(key)
        End Function

        Public Function Add(ByVal item As ListViewItem, Optional ByVal key As String = "") As ListViewItem
            ' A blank key gets a generated one, counting up from mItems.Count until an unused
            ' number is found; with three items keyed "0", "1", "3" it tries "3", finds it taken
            ' and uses "4".
            If String.IsNullOrWhiteSpace(key) Then
                Dim keyInt As Integer = mItems.Count

                Do While keyInt <= Int32.MaxValue
                    key = keyInt.ToString()

                    If Not mKeyToItems.ContainsKey(key) Then
                        Exit Do
                    End If

                    keyInt += 1
                Loop
            End If

            ' An existing key replaces its item in place, keeping its position and key, so the
            ' count does not change.
            If mKeyToItems.ContainsKey(key) Then
                Dim i As Integer = mItems.IndexOf(mKeyToItems(key))
                mItems(i) = item
                mKeyToItems(key) = item
            Else
                mItems.Add(item)
                mIndexToKeys.Add(key)
                mKeyToItems(key) = item
            End If

            Return item
        End Function

        Public Function Insert(ByVal insertIndex As Integer, item As ListViewItem, Optional key As String = "") As ListViewItem
            If String.IsNullOrWhiteSpace(key) Then
                Dim keyInt As Integer = mItems.Count

                Do While keyInt <= Int32.MaxValue
                    key = keyInt.ToString()

                    If Not mKeyToItems.ContainsKey(key) Then
                        Exit Do
                    End If

                    keyInt += 1
                Loop
            End If

            ' When the key already exists, insertIndex is ignored and the item is replaced where
            ' it stands.
            If mKeyToItems.ContainsKey(key) Then
                Dim i As Integer = mItems.IndexOf(mKeyToItems(key))
                mItems(i) = item
                mKeyToItems(key) = item
            Else
                ' An index past the end appends; with 4 items, insertIndex 10 becomes 4.
                If mItems.Count < insertIndex Then
                    insertIndex = mItems.Count
                End If

                mItems.Insert(insertIndex, item)
                mIndexToKeys.Insert(insertIndex, key)
                mKeyToItems(key) = item
            End If

            Return item
        End Function

        Public Sub Remove(ByVal item As ListViewItem)
            ' Uses the first position holding the item; an item not in the list leaves all three
            ' stores unchanged.
            Dim i As Integer = mItems.IndexOf(item)

            If 0 <= i Then
                Dim key As String = mIndexToKeys(i)

                mItems.RemoveAt(i)
                mIndexToKeys.RemoveAt(i)
                mKeyToItems.Remove(key)
            End If
        End Sub

        Public Sub Remove(ByVal key As String)
            If mKeyToItems.ContainsKey(key) Then
                Dim i As Integer = mItems.IndexOf(mKeyToItems(key))

                mItems.RemoveAt(i)
                mIndexToKeys.RemoveAt(i)
                mKeyToItems.Remove(key)
            End If
        End Sub

        Public Sub RemoveAt(ByVal i As Integer)
            ' Only an index below the count is acted on; larger ones are ignored.
            If mIndexToKeys.Count > i Then
                Dim key = mIndexToKeys(i)

                mItems.RemoveAt(i)
                mIndexToKeys.RemoveAt(i)
                mKeyToItems.Remove(key)
            End If
        End Sub

        Public Sub Clear()
            Dim action As Action =
                Sub()
                    ' The view is emptied before the stores, so it never asks for a row that has
                    ' just been removed.
                    mListView.VirtualListSize = 0
                End Sub

            If mListView.InvokeRequired Then
                mListView.Invoke(action)
            Else
                action.Invoke()
            End If

            mItems.Clear()
            mIndexToKeys.Clear()
            mKeyToItems.Clear()
        End Sub

        Public Function IndexToKey(ByVal i As Integer) As String
            Return mIndexToKeys(i)
        End Function

        Public Function KeyToIndex(ByVal key As String) As Integer
            ' Linear search over the key list; returns -1 for an unknown key.
            Return mIndexToKeys.IndexOf(key)
        End Function

    End Class
End Namespace
