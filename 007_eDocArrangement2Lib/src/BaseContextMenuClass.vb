''' <summary>
''' Wraps one ContextMenuStrip for a form and lets subclasses fill it in two ways.
''' AddDefaultMenuOfTextBox builds the standard edit items, whose Handles methods act on the form's
''' active TextBox, looking through nested SplitContainers. Custom items from the delegate overload
''' of AddMenu share one Click handler, which looks up the clicked item in mClicks and invokes the
''' delegate stored for it. MenuItemClear unhooks and disposes the items and drops their map
''' entries, and AllClear also disposes the strip itself. IsShowing follows the strip's Opened and
''' Closed events.
''' </summary>
Public MustInherit Class BaseContextMenuClass

    ''' <summary>
    ''' mCustom01_Click passes the clicked item as sender, and the original event args, straight to
    ''' the stored delegate.
    ''' </summary>
    Delegate Sub dClick(sender As Object, e As EventArgs) '(sender As Object, e As EventArgs)は必須。

    ''' <summary>
    ''' Keyed by item instance, so an entry must be removed when its item is disposed, as
    ''' MenuItemClear does; otherwise the map keeps the disposed item and its delegate.
    ''' </summary>
    Dim mClicks As New System.Collections.Generic.Dictionary(Of ToolStripItem, dClick)
    Protected mForm As Form
    ''' <summary>
    ''' Assigning these WithEvents fields through the ByRef AddMenu overload is what attaches the
    ''' matching Handles methods below.
    ''' </summary>
    Protected WithEvents mContextMenuStrip As ContextMenuStrip
    Protected WithEvents mAllSelect As ToolStripMenuItem
    Protected WithEvents mUndo As ToolStripMenuItem
    Protected WithEvents mCut As ToolStripMenuItem
    Protected WithEvents mCopy As ToolStripMenuItem
    Protected WithEvents mPaste As ToolStripMenuItem
    Protected WithEvents mDelete As ToolStripMenuItem

    ''' <summary>
    ''' Holds only the most recently created custom item; each call to the delegate overload of
    ''' AddMenu overwrites it.
    ''' </summary>
    Dim mItem As ToolStripMenuItem
    ''' <summary>
    ''' Set in Opened and cleared in Closed, so it is True only while the menu is on screen.
    ''' </summary>
    Dim mShowing As Boolean = False

    ReadOnly Property IsShowing() As Boolean
        Get
            Return mShowing
        End Get
    End Property
    ReadOnly Property ContextMenuStrip() As ContextMenuStrip
        Get
            Return mContextMenuStrip
        End Get
    End Property
    Public Sub New(vForm As Form)
        mForm = vForm
        mContextMenuStrip = New ContextMenuStrip
    End Sub

    Public Sub AllClear()
        MenuItemClear()
        mContextMenuStrip.ImageList = Nothing
        mContextMenuStrip.Dispose()
    End Sub

    Public Sub MenuItemClear()

        ' Walking from the end keeps the indexes of unvisited items valid even if disposing an
        ' item takes it out of the collection.
        For ii As Integer = mContextMenuStrip.Items.Count - 1 To 0 Step -1
            If TypeOf mContextMenuStrip.Items.Item(ii) Is ToolStripMenuItem Then
                CType(mContextMenuStrip.Items.Item(ii), ToolStripMenuItem).ShortcutKeys = Keys.None
                CType(mContextMenuStrip.Items.Item(ii), ToolStripMenuItem).Image = Nothing
                ' Removing a handler that was never added is harmless, so the default edit items
                ' pass through here too; Remove on mClicks simply returns False for them.
                RemoveHandler CType(mContextMenuStrip.Items.Item(ii), ToolStripMenuItem).Click, AddressOf mCustom01_Click
                mClicks.Remove(mContextMenuStrip.Items.Item(ii))
                CType(mContextMenuStrip.Items.Item(ii), ToolStripMenuItem).Dispose()

            ElseIf TypeOf mContextMenuStrip.Items.Item(ii) Is ToolStripSeparator Then
                CType(mContextMenuStrip.Items.Item(ii), ToolStripSeparator).Dispose()
            End If
        Next
        ' Removes whatever is left, including item types other than menu items and separators,
        ' which the loop leaves undisposed.
        mContextMenuStrip.Items.Clear()
    End Sub

    ''' <summary>
    ''' With vItems left as Nothing the separator goes on the top level; passing a submenu's
    ''' DropDownItems puts it inside that submenu. An empty vName leaves Name unset.
    ''' </summary>
    Public Sub AddSeparator(Optional ByVal vItems As ToolStripItemCollection = Nothing, Optional ByVal vName As String = "")
        Dim vSeparator As ToolStripSeparator = New ToolStripSeparator
        With vSeparator
            If vName <> "" Then
                .Name = vName
            End If
            If vItems Is Nothing Then
                Me.mContextMenuStrip.Items.Add(vSeparator)
            Else
                vItems.Add(vSeparator)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Order is Undo, separator, Cut, Copy, Paste, Delete, separator, Select All; Delete gets no
    ''' shortcut key. Each item is stored in its WithEvents field through the ByRef overload, which
    ''' is how the click methods below get wired.
    ''' </summary>
    Public Sub AddDefaultMenuOfTextBox()
        With mContextMenuStrip
            With .Items
                With AddMenu(mContextMenuStrip.Items, mUndo, "元に戻す", "元に戻す(&U)")
                    .ShortcutKeys = Keys.Z Or Keys.Control
                End With
            End With
            .Items.Add(New ToolStripSeparator)

            With AddMenu(mContextMenuStrip.Items, mCut, "切り取り", "切り取り(&T)")
                .ShortcutKeys = Keys.X Or Keys.Control
            End With
            With AddMenu(mContextMenuStrip.Items, mCopy, "コピー", "コピー(&C)")
                .ShortcutKeys = Keys.C Or Keys.Control
            End With
            With AddMenu(mContextMenuStrip.Items, mPaste, "貼り付け", "貼り付け(&P)")
                .ShortcutKeys = Keys.V Or Keys.Control
            End With
            AddMenu(mContextMenuStrip.Items, mDelete, "削除", "削除(&D)")
            .Items.Add(New ToolStripSeparator)

            With AddMenu(mContextMenuStrip.Items, mAllSelect, "すべて選択", "すべて選択(&A)")
                .ShortcutKeys = Keys.A Or Keys.Control
            End With
        End With
    End Sub

    ''' <summary>
    ''' Looks the item up by Name; CType throws if the item with that name is not a
    ''' ToolStripMenuItem, such as a named separator.
    ''' </summary>
    Protected Function Node(ByVal vItems As ToolStripItemCollection, ByVal vName As String) As ToolStripMenuItem
        Return CType(vItems.Item(vName), ToolStripMenuItem)
    End Function
    ''' <summary>
    ''' No click handler is attached; the returned item's DropDownItems can be passed as vItems to
    ''' AddMenu or AddSeparator to build a submenu. ImageKey is resolved against the strip's
    ''' ImageList.
    ''' </summary>
    Protected Function AddSubMenu(ByVal vItems As ToolStripItemCollection, ByVal vName As String,
                               ByVal vText As String,
                               Optional ByVal vImageKey As String = "") As ToolStripMenuItem

        Dim vMenuItem As ToolStripMenuItem
        vMenuItem = New ToolStripMenuItem

        With vMenuItem
            .Name = vName
            .Text = vText
            If vImageKey <> "" Then .ImageKey = vImageKey

        End With
        vItems.Add(vMenuItem)
        AddSubMenu = vMenuItem

    End Function

    ''' <summary>
    ''' Adds a custom item whose Click is routed through mCustom01_Click to the delegate stored for
    ''' that item in mClicks.
    ''' </summary>
    Protected Function AddMenu(ByVal vClick As dClick,
                               ByVal vItems As ToolStripItemCollection, ByVal vName As String,
                               ByVal vText As String,
                               Optional ByVal vTag As String = "",
                               Optional ByVal vImageKey As String = "",
                               Optional ByVal vShortCutkeys As Keys = Keys.None,
                               Optional ByVal vEnabled As Boolean = True) As ToolStripMenuItem

        mItem = New ToolStripMenuItem
        vItems.Add(mItem)
        With mItem
            .Name = vName
            .Text = vText
            .Tag = vTag
            If vImageKey <> "" Then .ImageKey = vImageKey
            .ShortcutKeys = vShortCutkeys
            .Enabled = vEnabled
        End With

        ' Indexer assignment replaces an existing entry instead of throwing on a duplicate key.
        mClicks(mItem) = vClick
        AddHandler mItem.Click, AddressOf mCustom01_Click
        AddMenu = mItem

    End Function

    ''' <summary>
    ''' Adds no handler itself: clicks work only because the caller passes a WithEvents field, so a
    ''' plain local variable would yield an item that does nothing.
    ''' </summary>
    Protected Function AddMenu(ByVal vItems As ToolStripItemCollection,
                               ByRef vItem As ToolStripMenuItem,
                               ByVal vName As String,
                               ByVal vText As String,
                               Optional ByVal vTag As String = "") As ToolStripMenuItem

        vItem = New ToolStripMenuItem
        vItems.Add(vItem)
        With vItem
            .Name = vName
            .Text = vText
            .Tag = vTag
        End With

        AddMenu = vItem

    End Function

    Private Sub mCustom01_Click(sender As Object, e As EventArgs)
        Dim vClick As dClick = Nothing
        ' Items not present in mClicks are ignored; DirectCast throws if the sender is not a
        ' ToolStripItem.
        If mClicks.TryGetValue(DirectCast(sender, ToolStripItem), vClick) Then vClick.Invoke(sender, e)
    End Sub
    Private Sub mContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mContextMenuStrip.Opening
        ' Mono leaves SourceControl empty for a menu opened with Show(control, position).
        If sender.GetType.Name = "ContextMenuStrip" Then
            DirectCast(sender, ContextMenuStrip).SourceControl?.Focus()
        End If
    End Sub
    Private Sub mUndo_Click(sender As Object, e As EventArgs) Handles mUndo.Click
        ' Because GetType.Name must equal "TextBox" exactly, TextBox subclasses and other text
        ' controls are ignored.
        If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
            With DirectCast(GetActiveControl(mForm.ActiveControl), TextBox)
                If .CanUndo Then
                    .Undo()
                    ' Clearing after Undo keeps a second Undo from switching the single-level
                    ' TextBox undo back to the text it just left.
                    .ClearUndo()
                End If
            End With
        End If
    End Sub
    Private Sub mCut_Click(sender As Object, e As EventArgs) Handles mCut.Click
        If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
            DirectCast(GetActiveControl(mForm.ActiveControl), TextBox).Cut()
        End If
    End Sub
    Private Sub mCopy_Click(sender As Object, e As EventArgs) Handles mCopy.Click
        If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
            DirectCast(GetActiveControl(mForm.ActiveControl), TextBox).Copy()
        End If
    End Sub
    Private Sub mPaste_Click(sender As Object, e As EventArgs) Handles mPaste.Click
        If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
            DirectCast(GetActiveControl(mForm.ActiveControl), TextBox).Paste()
        End If
    End Sub
    Private Sub mDelete_Click(sender As Object, e As EventArgs) Handles mDelete.Click
        If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
            With DirectCast(GetActiveControl(mForm.ActiveControl), TextBox)

                Dim vSS As Integer = .SelectionStart
                ' Joins the text before and after the selection, e.g. "abcdef" with start 2 and
                ' length 3 gives "ab" & "f" = "abf"; with length 0 nothing changes. Assigning Text
                ' moves the caret, so the saved start is restored.
                Dim vText As String = .Text.Substring(0, .SelectionStart) & .Text.Substring(.SelectionStart + .SelectionLength, .Text.Length - (.SelectionStart + .SelectionLength))
                .Text = vText
                .SelectionStart = vSS
            End With
        End If
    End Sub
    Private Sub mAllSelect_Click(sender As Object, e As EventArgs) Handles mAllSelect.Click
        If GetActiveControl(mForm.ActiveControl).GetType.Name = "TextBox" Then
            DirectCast(GetActiveControl(mForm.ActiveControl), TextBox).SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Replaces the selection with vText and leaves the caret after it, e.g. "hello", start 1,
    ''' length 3 → "ho" → "hXYo" with the caret at 3. Each Text assignment moves the caret, hence
    ''' the restores of vSS.
    ''' </summary>
    Protected Sub PasteText(ByVal vTextBox As TextBox, ByVal vText As String)
        With vTextBox
            Dim vSS As Integer = .SelectionStart
            If .SelectionLength > 0 Then
                .Text = .Text.Remove(.SelectionStart, .SelectionLength)
                .SelectionStart = vSS
            End If
            .Text = .Text.Insert(.SelectionStart, vText)
            .SelectionStart = vSS + vText.Length
            vTextBox.ScrollToCaret()
        End With
    End Sub

    ''' <summary>
    ''' Recurses through nested SplitContainers by their ActiveControl until it reaches a control
    ''' that is not a SplitContainer, which may be Nothing.
    ''' </summary>
    Protected Function GetActiveControl(vControl As Control) As Control
        If TypeOf vControl Is SplitContainer Then
            Return GetActiveControl(CType(vControl, SplitContainer).ActiveControl)
        Else
            Return vControl
        End If
    End Function
    Private Sub mContextMenuStrip_Opened(sender As Object, e As EventArgs) Handles mContextMenuStrip.Opened
        mShowing = True

    End Sub
    Private Sub mContextMenuStrip_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles mContextMenuStrip.Closed
        mShowing = False
    End Sub
End Class
