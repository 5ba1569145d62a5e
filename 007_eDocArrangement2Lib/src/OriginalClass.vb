' Routes status messages and progress counts to display targets through the MessageBehavior and
' CounterBehavior interfaces. The two list-view classes create or reuse a row on each Output call.
' They fill its columns from the message, fixed per-column texts and timestamp formats, keep the
' row count within OutputMaxLine, and advance OutputCounter. StartDispControl starts a background
' loop that watches that counter and brackets bursts of output with the control's BeginUpdate and
' EndUpdate, run on the owning form's thread. DataClassMessage writes the same fields into
' DataClass entries, LogClassMessage writes a tab-joined key and message line, and
' ProgressBarMessage counts a ToolStripProgressBar up to its Maximum.
Imports System.Windows.Forms
Imports BelvoRo.Control
Imports BelvoRo.Data

''' <summary>
''' Message sink for a VirtualListView: each Output becomes a row whose columns are matched to
''' ListViewSubItems by column header Name. Per-column texts and date formats are written only when
''' a row is output, so they must be set before the Output they should appear in.
''' </summary>
Public Class VirtualListViewMessage
    Implements MessageBehavior

    Private mForm As Form = Nothing
    ''' <summary>
    ''' Front puts the newest row at index 0 and trims from the end; Tail appends and trims from
    ''' index 0.
    ''' </summary>
    Private mListSequence As eListSequence
    Private mVirtualListView As VirtualListView

    ''' <summary>
    ''' Row limit checked after each Output; -1 turns trimming off. With the default 100, the 101st
    ''' new row causes the oldest row to be removed.
    ''' </summary>
    Private mOutputMaxLine As Integer = 100
    ''' <summary>
    ''' ImageKey given to every row written; an empty string leaves the row's image as it was.
    ''' </summary>
    Private mIconName As String

    ''' <summary>
    ''' Column Name that receives the text passed to Output.
    ''' </summary>
    Private mNameOfMessage As String = "Message"

    ''' <summary>
    ''' Column Name mapped to fixed text, rewritten into each row on every Output.
    ''' </summary>
    Private mSubItemMessage As New Hashtable
    ''' <summary>
    ''' Column Name mapped to a date format string; each Output writes the current time in that
    ''' format.
    ''' </summary>
    Private mSubItemDateMessage As New Hashtable

    ''' <summary>
    ''' Name of the first column header, captured by SetSubItem. That column is the item's own text,
    ''' SubItems(0), rather than a named subitem. It stays Nothing until the first Output.
    ''' </summary>
    Private mSubItem0Name As String

    ''' <summary>
    ''' Incremented once per Output; the display loop only compares it with its previous reading, so
    ''' only a change in the value matters.
    ''' </summary>
    Private mOutputCounter As Long = 0
    ''' <summary>
    ''' Starts at -1, unequal to the initial counter of 0, so the display loop's first cycle always
    ''' counts as new output and calls BeginUpdate.
    ''' </summary>
    Private mPreviousCounter As Long = -1

    ''' <summary>
    ''' Called on the form's thread; the display loop keeps running while it returns True.
    ''' </summary>
    Private mRefDispControlFlag As DispControlFlagDelegate

    Public Delegate Sub BeginUpdateDelegate()
    Public Delegate Sub EndUpdateDelegate()
    Public Delegate Function DispControlFlagDelegate() As Boolean

    Public Enum eListSequence
        Front
        Tail
    End Enum

    Public Property RefDispControlFlag As DispControlFlagDelegate
        Get
            Return mRefDispControlFlag
        End Get
        Set(value As DispControlFlagDelegate)
            mRefDispControlFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Used only by the display loop, which does nothing while this is Nothing; the one-argument
    ''' constructor leaves it unset.
    ''' </summary>
    Public Property Form As Form
        Get
            Return mForm
        End Get
        Set(value As Form)
            mForm = value
        End Set
    End Property

    Public Property Control As VirtualListView
        Get
            Return mVirtualListView
        End Get
        Set(value As VirtualListView)
            mVirtualListView = value
        End Set
    End Property

    Public Property OutputMaxLine As Integer
        Get
            Return mOutputMaxLine
        End Get
        Set(value As Integer)
            mOutputMaxLine = value
        End Set
    End Property

    Public Property OutputCounter As Long
        Get
            Return mOutputCounter
        End Get
        Set(value As Long)
            mOutputCounter = value
        End Set
    End Property

    Public Property IconName As String
        Get
            Return mIconName
        End Get
        Set(value As String)
            mIconName = value
        End Set
    End Property

    Public Property NameOfMessage As String
        Get
            Return mNameOfMessage
        End Get
        Set(value As String)
            mNameOfMessage = value
        End Set
    End Property

    Public Sub New(ByVal vVirtualListView As VirtualListView,
            Optional ByVal vIconName As String = "",
            Optional ByVal vListSequence As eListSequence = eListSequence.Front,
            Optional ByVal vOutputMaxLine As Integer = 100)
        mVirtualListView = vVirtualListView
        mIconName = vIconName
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub

    Public Sub New(ByVal vForm As Form, ByVal vVirtualListView As VirtualListView,
            Optional ByVal vIconName As String = "",
            Optional ByVal vListSequence As eListSequence = eListSequence.Front,
            Optional ByVal vOutputMaxLine As Integer = 100)

        mForm = vForm
        mVirtualListView = vVirtualListView
        mIconName = vIconName
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub

    ''' <summary>
    ''' Chooses the row to write. With an empty vKey a fresh row is always created; otherwise a row
    ''' with that key is reused in place and keeps its position, so repeated keys update one line.
    ''' Only newly created rows can push Count over the limit and trigger trimming.
    ''' </summary>
    Public Sub Output(ByVal vMessage As String, Optional ByVal vKey As String = "") Implements MessageBehavior.Output
        ' Near Long.MaxValue the counter wraps to 0 instead of overflowing; the display loop still
        ' sees this as a change unless its last reading was already 0.
        If mOutputCounter > Long.MaxValue - 7 Then
            mOutputCounter = 0
        Else
            mOutputCounter += 1
        End If
        With mVirtualListView
            If mListSequence = eListSequence.Tail Then
                Dim remItem As ListViewItem
                If vKey.Length = 0 Then
                    remItem = .Add(New ListViewItem() With {.Name = ""}, "")
                Else
                    If .ContainsKey(vKey) Then
                        remItem = .Items(vKey)
                    Else
                        remItem = .Add(New ListViewItem() With {.Name = vKey}, "")
                    End If
                End If
                SetSubItem(remItem, vMessage)
                ' Tail rows are appended, so index 0 holds the oldest row.
                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then
                    .RemoveAt(0)
                End If
            Else
                Dim remItem As ListViewItem
                If vKey.Length = 0 Then
                    remItem = .Insert(0, New ListViewItem() With {.Name = ""}, "")
                Else
                    If .ContainsKey(vKey) Then
                        remItem = .Items(vKey)
                    Else
                        remItem = .Insert(0, New ListViewItem() With {.Name = vKey}, "")
                    End If
                End If
                SetSubItem(remItem, vMessage)
                ' Front rows are inserted at 0, so the last index holds the oldest row.
                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then
                    .RemoveAt(.Count - 1)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Gives the item one named subitem per column, then writes the message, the fixed texts and
    ''' the date texts in that order. A later source with the same column name overwrites an earlier
    ''' one, so a fixed text for the message column replaces the message itself.
    ''' </summary>
    Private Sub SetSubItem(ByVal vListViewItem As ListViewItem, ByVal vMessage As String)
        With vListViewItem
            Dim miCounter As Integer = 1
            ' Read once so every date column in the row shows the same instant.
            Dim dateNow As DateTime = Now

            ' Subitems are appended in column order only when missing, so calling this again on a
            ' reused keyed row adds no duplicates.
            For Each remColumnHeader As ColumnHeader In mVirtualListView.Columns
                If miCounter = 1 Then
                    mSubItem0Name = remColumnHeader.Name
                Else
                    If Not (.SubItems.ContainsKey(remColumnHeader.Name)) Then
                        Dim subItem As New ListViewItem.ListViewSubItem()
                        subItem.Name = remColumnHeader.Name
                        .SubItems.Add(subItem)
                    End If
                End If
                miCounter += 1
            Next

            ' The message goes to SubItems(0) when the first column is the message column.
            ' Otherwise it is written only if a subitem with that name exists, so a NameOfMessage
            ' that matches no column drops the text.
            If mSubItem0Name = mNameOfMessage Then
                .SubItems(0).Text = vMessage
            Else
                If .SubItems.ContainsKey(mNameOfMessage) Then .SubItems(mNameOfMessage).Text = vMessage
            End If

            For Each stKey As String In mSubItemMessage.Keys
                If mSubItem0Name = stKey Then
                    .SubItems(0).Text = CStr(mSubItemMessage(stKey))
                Else
                    If .SubItems.ContainsKey(stKey) Then .SubItems(stKey).Text = CStr(mSubItemMessage(stKey))
                End If
            Next
            For Each vSubItemName As String In mSubItemDateMessage.Keys
                If mSubItem0Name = vSubItemName Then
                    .SubItems(0).Text = Format(dateNow, CStr(mSubItemDateMessage(vSubItemName)))
                Else
                    If .SubItems.ContainsKey(vSubItemName) Then .SubItems(vSubItemName).Text = Format(dateNow, CStr(mSubItemDateMessage(vSubItemName)))
                End If
            Next
            ' An empty IconName leaves any existing ImageKey on a reused row unchanged.
            If mIconName.Length > 0 Then
                .ImageKey = mIconName
            End If

        End With
    End Sub

    ''' <summary>
    ''' Stores or replaces the fixed text for a column. The Hashtable indexer setter also adds a
    ''' missing key, so both branches leave one entry holding the new value. It takes effect from
    ''' the next Output and does not change rows already shown.
    ''' </summary>
    Public Sub SetSubItemMessage(ByVal vSubItemName As String, ByVal vText As String)
        With mSubItemMessage
            If mSubItem0Name = vSubItemName Then
                .Item(vSubItemName) = vText
            Else
                If .ContainsKey(vSubItemName) Then
                    .Item(vSubItemName) = vText
                Else
                    .Add(vSubItemName, vText)
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Same store-or-replace rule as SetSubItemMessage, for format strings applied with the VB
    ''' Format function to the time of each Output.
    ''' </summary>
    Public Sub SetSubItemDateFormat(ByVal vSubItemName As String, ByVal vDateFormat As String)
        With mSubItemDateMessage
            If mSubItem0Name = vSubItemName Then
                .Item(vSubItemName) = vDateFormat
            Else
                If .ContainsKey(vSubItemName) Then
                    .Item(vSubItemName) = vDateFormat
                Else
                    .Add(vSubItemName, vDateFormat)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes rows through the control's own Clear; OutputCounter is not reset.
    ''' </summary>
    Public Sub Clear()
        mVirtualListView.Clear()
    End Sub

    ''' <summary>
    ''' Starts the display loop on a thread-pool task and returns at once; Form and
    ''' RefDispControlFlag should be set first.
    ''' </summary>
    Public Sub StartDispControl()
        System.Threading.Tasks.Task.Run(New Action(AddressOf VirtualListViewDispControl))
    End Sub

    ''' <summary>
    ''' Run on the form's thread by the display loop through the delegate types declared above.
    ''' </summary>
    Private Sub BeginUpdate()
        mVirtualListView.BeginUpdate()
    End Sub

    Private Sub EndUpdate()
        mVirtualListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Suspends repainting while output keeps arriving and resumes it once a cycle sees none. Each
    ''' cycle reads the flag on the UI thread and compares OutputCounter with the previous reading.
    ''' It calls BeginUpdate or EndUpdate only when the state changes, as tracked by lsFlag, so the
    ''' calls stay paired.
    ''' </summary>
    Private Sub VirtualListViewDispControl()
        Dim remOutputCount As Long = 0
        Dim lsFlag As Boolean = False

        If Not (mForm Is Nothing) Then
            ' Any exception thrown while polling or running calls on the form ends the loop
            ' without being reported.
            Try
                ' BeginInvoke followed at once by EndInvoke runs the flag delegate on the UI
                ' thread and blocks this task until it returns.
                Dim remIAsyncResult As IAsyncResult = mForm.BeginInvoke(mRefDispControlFlag)
                Dim rsFlag As Boolean = CBool(mForm.EndInvoke(remIAsyncResult))
                While rsFlag
                    remOutputCount = mOutputCounter
                    ' Example: readings 5 then 9 mean output happened, so BeginUpdate runs and the
                    ' loop waits 500 ms. A following reading of 9 again marks a quiet cycle, so
                    ' EndUpdate repaints and polling drops to every 100 ms.
                    If mPreviousCounter = remOutputCount Then
                        If lsFlag = True Then
                            lsFlag = False
                            mForm.Invoke(New EndUpdateDelegate(AddressOf EndUpdate))
                        End If
                        CommonLibClass.Sleep(100)
                    Else
                        If lsFlag = False Then
                            lsFlag = True
                            mForm.Invoke(New BeginUpdateDelegate(AddressOf BeginUpdate))
                        End If
                        CommonLibClass.Sleep(500)
                    End If

                    ' Kept in a field, so the reading carries over between runs and is shared if
                    ' StartDispControl is called more than once.
                    mPreviousCounter = remOutputCount
                    remIAsyncResult = mForm.BeginInvoke(mRefDispControlFlag)
                    rsFlag = CBool(mForm.EndInvoke(remIAsyncResult))
                End While
                ' Takes the control out of update mode when the flag turns False in the middle of
                ' a burst.
                If lsFlag Then
                    lsFlag = False
                    mForm.Invoke(New EndUpdateDelegate(AddressOf EndUpdate))
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

End Class

''' <summary>
''' Same behaviour as VirtualListViewMessage, written against a standard ListView and its Items
''' collection; the differences are in how rows are created and cleared.
''' </summary>
Public Class ListViewMessage
    Implements MessageBehavior

    Private mForm As Form = Nothing
    Private mListSequence As eListSequence
    Private mListView As ListView

    Private mOutputMaxLine As Integer = 100
    Private mIconName As String

    Private mNameOfMessage As String = "Message"

    Private mSubItemMessage As New Hashtable
    Private mSubItemDateMessage As New Hashtable

    Private mSubItem0Name As String

    Private mOutputCounter As Long = 0
    Private mPreviousCounter As Long = -1

    Private mRefDispControlFlag As DispControlFlagDelegate

    Public Delegate Sub BeginUpdateDelegate()
    Public Delegate Sub EndUpdateDelegate()
    Public Delegate Function DispControlFlagDelegate() As Boolean

    Public Enum eListSequence
        Front
        Tail
    End Enum

    Public Property RefDispControlFlag As DispControlFlagDelegate
        Get
            Return mRefDispControlFlag
        End Get
        Set(value As DispControlFlagDelegate)
            mRefDispControlFlag = value
        End Set
    End Property

    Public Property Form As Form
        Get
            Return mForm
        End Get
        Set(value As Form)
            mForm = value
        End Set
    End Property

    Public Property Control As ListView
        Get
            Return mListView
        End Get
        Set(value As ListView)
            mListView = value
        End Set
    End Property

    Public Property OutputMaxLine As Integer
        Get
            Return mOutputMaxLine
        End Get
        Set(value As Integer)
            mOutputMaxLine = value
        End Set
    End Property

    Public Property OutputCounter As Long
        Get
            Return mOutputCounter
        End Get
        Set(value As Long)
            mOutputCounter = value
        End Set
    End Property

    Public Property IconName As String
        Get
            Return mIconName
        End Get
        Set(value As String)
            mIconName = value
        End Set
    End Property

    Public Property NameOfMessage As String
        Get
            Return mNameOfMessage
        End Get
        Set(value As String)
            mNameOfMessage = value
        End Set
    End Property

    Public Sub New(ByVal vListView As ListView,
            Optional ByVal vIconName As String = "",
            Optional ByVal vListSequence As eListSequence = eListSequence.Front,
            Optional ByVal vOutputMaxLine As Integer = 100)
        mListView = vListView
        mIconName = vIconName
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub

    Public Sub New(ByVal vForm As Form, ByVal vListView As ListView,
            Optional ByVal vIconName As String = "",
            Optional ByVal vListSequence As eListSequence = eListSequence.Front,
            Optional ByVal vOutputMaxLine As Integer = 100)

        mForm = vForm
        mListView = vListView
        mIconName = vIconName
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub
    ''' <summary>
    ''' Works on mListView.Items; keyed rows are found by ListViewItem.Name through ContainsKey.
    ''' </summary>
    Public Sub Output(ByVal vMessage As String, Optional ByVal vKey As String = "") Implements MessageBehavior.Output
        If mOutputCounter > Long.MaxValue - 7 Then
            mOutputCounter = 0
        Else
            mOutputCounter += 1
        End If
        With mListView.Items
            If mListSequence = eListSequence.Tail Then
                Dim remItem As ListViewItem
                If vKey.Length = 0 Then
                    remItem = .Add("")
                Else
                    If .ContainsKey(vKey) Then
                        remItem = .Item(vKey)
                    Else
                        ' The row is created from text only, so its Name is set afterwards to make
                        ' it findable by vKey.
                        remItem = .Add("")
                        remItem.Name = vKey
                    End If
                End If
                SetSubItem(remItem, vMessage)
                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then .RemoveAt(0)
            Else
                Dim remItem As ListViewItem
                If vKey.Length = 0 Then
                    remItem = .Insert(0, "")
                Else
                    If .ContainsKey(vKey) Then
                        remItem = .Item(vKey)
                    Else
                        ' This Insert overload takes index, key, text and image key, so the new
                        ' row gets Name vKey, empty text and an empty ImageKey in one call.
                        remItem = .Insert(0, vKey, "", "")
                    End If
                End If
                SetSubItem(remItem, vMessage)
                If mOutputMaxLine <> -1 AndAlso .Count > mOutputMaxLine Then .RemoveAt(.Count - 1)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same column mapping and write order as the virtual list variant.
    ''' </summary>
    Private Sub SetSubItem(ByVal vListViewItem As ListViewItem, ByVal vMessage As String)
        With vListViewItem
            Dim miCounter As Integer = 1
            Dim dateNow As DateTime = Now

            For Each remColumnHeader As ColumnHeader In mListView.Columns
                If miCounter = 1 Then
                    mSubItem0Name = remColumnHeader.Name
                Else
                    If Not (.SubItems.ContainsKey(remColumnHeader.Name)) Then
                        Dim subItem As New ListViewItem.ListViewSubItem()
                        subItem.Name = remColumnHeader.Name
                        .SubItems.Add(subItem)
                    End If
                End If
                miCounter += 1
            Next

            If mSubItem0Name = mNameOfMessage Then
                .SubItems(0).Text = vMessage
            Else
                If .SubItems.ContainsKey(mNameOfMessage) Then .SubItems(mNameOfMessage).Text = vMessage
            End If

            For Each stKey As String In mSubItemMessage.Keys
                If mSubItem0Name = stKey Then
                    .SubItems(0).Text = CStr(mSubItemMessage(stKey))
                Else
                    If .SubItems.ContainsKey(stKey) Then .SubItems(stKey).Text = CStr(mSubItemMessage(stKey))
                End If
            Next
            For Each vSubItemName As String In mSubItemDateMessage.Keys
                If mSubItem0Name = vSubItemName Then
                    .SubItems(0).Text = Format(dateNow, CStr(mSubItemDateMessage(vSubItemName)))
                Else
                    If .SubItems.ContainsKey(vSubItemName) Then .SubItems(vSubItemName).Text = Format(dateNow, CStr(mSubItemDateMessage(vSubItemName)))
                End If
            Next
            If mIconName.Length > 0 Then
                .ImageKey = mIconName
            End If

        End With
    End Sub

    Public Sub SetSubItemMessage(ByVal vSubItemName As String, ByVal vText As String)
        With mSubItemMessage
            If mSubItem0Name = vSubItemName Then
                .Item(vSubItemName) = vText
            Else
                If .ContainsKey(vSubItemName) Then
                    .Item(vSubItemName) = vText
                Else
                    .Add(vSubItemName, vText)
                End If
            End If

        End With
    End Sub

    Public Sub SetSubItemDateFormat(ByVal vSubItemName As String, ByVal vDateFormat As String)
        With mSubItemDateMessage
            If mSubItem0Name = vSubItemName Then
                .Item(vSubItemName) = vDateFormat
            Else
                If .ContainsKey(vSubItemName) Then
                    .Item(vSubItemName) = vDateFormat
                Else
                    .Add(vSubItemName, vDateFormat)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Items.Clear removes rows but keeps the column headers that SetSubItem maps values onto.
    ''' </summary>
    Public Sub Clear()
        mListView.Items.Clear()
    End Sub

    Public Sub StartDispControl()
        System.Threading.Tasks.Task.Run(New Action(AddressOf ListViewDispControl))
    End Sub

    Private Sub BeginUpdate()
        mListView.BeginUpdate()
    End Sub

    Private Sub EndUpdate()
        mListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Same burst-detecting loop as the virtual list variant, calling the standard ListView
    ''' BeginUpdate and EndUpdate.
    ''' </summary>
    Private Sub ListViewDispControl()
        Dim remOutputCount As Long = 0
        Dim lsFlag As Boolean = False

        If Not (mForm Is Nothing) Then
            Try
                Dim remIAsyncResult As IAsyncResult = mForm.BeginInvoke(mRefDispControlFlag)
                Dim rsFlag As Boolean = CBool(mForm.EndInvoke(remIAsyncResult))
                While rsFlag
                    remOutputCount = mOutputCounter
                    If mPreviousCounter = remOutputCount Then
                        If lsFlag = True Then
                            lsFlag = False
                            mForm.Invoke(New EndUpdateDelegate(AddressOf EndUpdate))
                        End If
                        CommonLibClass.Sleep(100)
                    Else
                        If lsFlag = False Then
                            lsFlag = True
                            mForm.Invoke(New BeginUpdateDelegate(AddressOf BeginUpdate))
                        End If
                        CommonLibClass.Sleep(500)
                    End If

                    mPreviousCounter = remOutputCount
                    remIAsyncResult = mForm.BeginInvoke(mRefDispControlFlag)
                    rsFlag = CBool(mForm.EndInvoke(remIAsyncResult))
                End While
                If lsFlag Then
                    lsFlag = False
                    mForm.Invoke(New EndUpdateDelegate(AddressOf EndUpdate))
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

End Class

''' <summary>
''' Writes each message as a new DataClass entry of named data values rather than a row. It has no
''' keyed reuse, icon or display loop, and vKey is ignored.
''' </summary>
Public Class DataClassMessage
    Implements MessageBehavior

    Private mListSequence As eListSequence

    ''' <summary>
    ''' Target collection; the calls made here number entries from 1.
    ''' </summary>
    Private mDataClass As DataClass

    ''' <summary>
    ''' Overwritten by the constructor, whose default of 0 turns trimming off; unlike in the list
    ''' classes, -1 has no special meaning here.
    ''' </summary>
    Private mOutputMaxLine As Integer = 100

    Private mNameOfMessage As String = "Message"

    Private mSubItemMessage As New Hashtable
    Private mSubItemDateMessage As New Hashtable

    Public Enum eListSequence
        Front
        Tail
    End Enum

    Public Property Control As DataClass
        Get
            Return mDataClass
        End Get
        Set(value As DataClass)
            mDataClass = value
        End Set
    End Property

    Public Property OutputMaxLine As Integer
        Get
            Return mOutputMaxLine
        End Get
        Set(value As Integer)
            mOutputMaxLine = value
        End Set
    End Property

    Public Property NameOfMessage As String
        Get
            Return mNameOfMessage
        End Get
        Set(value As String)
            mNameOfMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults differ from the list classes: Tail order and no entry limit.
    ''' </summary>
    Public Sub New(ByVal vDataClass As DataClass,
            Optional ByVal vListSequence As eListSequence = eListSequence.Tail,
            Optional ByVal vOutputMaxLine As Integer = 0)
        mDataClass = vDataClass
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub

    ''' <summary>
    ''' Tail appends with CreateThread and drops entry 1. Front inserts at number 1 and drops the
    ''' entry at Count, clearing it before removal. Example with a limit of 3 and Tail: the fourth
    ''' Output makes Count 4, so entry 1, the oldest, is removed.
    ''' </summary>
    Public Sub Output(ByVal vMessage As String, Optional ByVal vKey As String = "") Implements MessageBehavior.Output
        With mDataClass
            If mListSequence = eListSequence.Tail Then
                SetSubItem(.CreateThread(""), vMessage)
                If .Count > mOutputMaxLine And mOutputMaxLine <> 0 Then .RemoveDataOfNumber(1)
            Else
                SetSubItem(.InsertThread(1, ""), vMessage)
                If .Count > mOutputMaxLine And mOutputMaxLine <> 0 Then
                    .ThreadOfNumber(.Count).Clear()
                    .RemoveDataOfNumber(.Count)
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Adds the message under NameOfMessage, then every fixed text, then every date text stamped
    ''' with one shared instant, each stored under its column name.
    ''' </summary>
    Private Sub SetSubItem(ByVal vDataClass As DataClass, ByVal vMessage As String)

        With vDataClass
            Dim dateNow As DateTime = Now

            .AddData(vMessage, mNameOfMessage)

            For Each vSubItemName As String In mSubItemMessage.Keys
                .AddData(CStr(mSubItemMessage(vSubItemName)), vSubItemName)
            Next
            For Each vSubItemName As String In mSubItemDateMessage.Keys
                .AddData(Format(dateNow, CStr(mSubItemDateMessage(vSubItemName))), vSubItemName)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Store-or-replace with no first-column case, because entries have no columns.
    ''' </summary>
    Public Sub SetSubItemMessage(ByVal vSubItemName As String, ByVal vText As String)
        With mSubItemMessage
            If .ContainsKey(vSubItemName) Then
                .Item(vSubItemName) = vText
            Else
                .Add(vSubItemName, vText)
            End If

        End With
    End Sub

    Public Sub SetSubItemDateFormat(ByVal vSubItemName As String, ByVal vDateFormat As String)
        With mSubItemDateMessage
            If .ContainsKey(vSubItemName) Then
                .Item(vSubItemName) = vDateFormat
            Else
                .Add(vSubItemName, vDateFormat)
            End If
        End With
    End Sub

End Class

''' <summary>
''' Adapts MessageBehavior to a LogClass by writing one line per message.
''' </summary>
Public Class LogClassMessage
    Implements MessageBehavior

    Private mLog As LogClass

    Public Property Log As LogClass
        Get
            Return mLog
        End Get
        Set(value As LogClass)
            mLog = value
        End Set
    End Property

    Public Sub New(ByVal vLog As LogClass)
        mLog = vLog
    End Sub

    Public Sub Output(ByVal vMessage As String, Optional ByVal vKey As String = "") Implements MessageBehavior.Output
        ' Key, tab, message; an empty key leaves the line starting with a tab.
        mLog.Write(vKey & vbTab & vMessage)
    End Sub

End Class

''' <summary>
''' Counter that drives a ToolStripProgressBar and stops at its Maximum.
''' </summary>
Public Class ProgressBarMessage
    Implements CounterBehavior
    Private mProgressBar As System.Windows.Forms.ToolStripProgressBar

    Public Property Control As System.Windows.Forms.ToolStripProgressBar
        Get
            Return mProgressBar
        End Get
        Set(value As System.Windows.Forms.ToolStripProgressBar)
            mProgressBar = value
        End Set
    End Property

    ''' <summary>
    ''' Maximum is set before Value is reset to 0, so the bar starts empty against the new range.
    ''' </summary>
    Public Sub New(ByVal vProgressBar As System.Windows.Forms.ToolStripProgressBar, ByVal vMax As Integer)
        mProgressBar = vProgressBar
        mProgressBar.Maximum = vMax
        mProgressBar.Value = 0
    End Sub

    ''' <summary>
    ''' The test is Value + vMany &lt;= Maximum, written as Maximum &gt; Value + vMany - 1. Example:
    ''' with Maximum 10 and Value 8, vMany 2 gives 10 &gt; 9, so Value becomes 10. vMany 5 fails the
    ''' test and Value is set to 10 instead of passing the range.
    ''' </summary>
    Public Sub CountUp(vMany As Integer) Implements CounterBehavior.CountUp

        With mProgressBar
            If .Maximum > .Value + vMany - 1 Then
                .Value += vMany
            Else
                .Value = .Maximum
            End If
        End With
    End Sub

    Public Sub Clear() Implements CounterBehavior.Clear
        mProgressBar.Value = 0
    End Sub

    ''' <summary>
    ''' Reads and writes the bar's Maximum directly without resetting Value.
    ''' </summary>
    Public Property Max As Integer Implements CounterBehavior.Max
        Get
            Return mProgressBar.Maximum
        End Get
        Set(value As Integer)
            mProgressBar.Maximum = value
        End Set
    End Property

    Public Property Value As Integer Implements CounterBehavior.Value
        Get
            Return mProgressBar.Value
        End Get
        Set(value As Integer)
            mProgressBar.Value = value
        End Set
    End Property

    ''' <summary>
    ''' True once Value has reached Maximum, as it does after CountUp stops at Maximum.
    ''' </summary>
    Public Function IsFull() As Boolean Implements CounterBehavior.IsFull
        Dim reFlag As Boolean
        If mProgressBar.Value >= mProgressBar.Maximum Then
            reFlag = True
        Else
            reFlag = False
        End If
        Return reFlag
    End Function

End Class
