' Persists the state of a form's controls into a TreeDBClass tree and restores it, one named group
' at a time; an empty name means "DefaultGroup". Save first settles which control names belong to
' the group in mGroupData. These are either the names registered through Grouping or Group or, if
' the group has none yet, every supported control found under the form. It then walks the
' container tree and writes one entry per registered control, keyed by Name with a "Type" value,
' and finally the form's bounds and window state. Load walks the same tree and restores every
' control that has a saved entry, after first applying the form's bounds. Option objects from the
' Add…Option methods change what lists and grids write, and both directions raise a custom event
' last so callers can add their own values to the same group.
Option Explicit On

Imports System.Text.RegularExpressions

''' <summary>
''' Control names act as keys in one flat set per group: nested panels, group boxes, split panels
''' and tab pages all write into the same thread, so two controls with the same Name anywhere under
''' the form share one entry.
''' </summary>
Public Class CtrlSaveLoadForTreeDBClass

#Region "Event"

    ''' <summary>
    ''' Raised at the end of Load, only when the group exists and has entries, after the built-in
    ''' restore; vContainer is passed exactly as the caller gave it and is Nothing when the whole
    ''' form was loaded.
    ''' </summary>
    Public Event eCustomLoad(vCtrlSaveLoad As CtrlSaveLoadForTreeDBClass, vData As TreeDBClass, vGroupName As String,
                             vContainer As Control.ControlCollection)
    ''' <summary>
    ''' Raised at the end of Save after the controls and the form were written into vData, so a
    ''' handler can add values to the same group thread; vContainer may be Nothing, meaning the
    ''' whole form.
    ''' </summary>
    Public Event eCustomSave(vCtrlSaveLoad As CtrlSaveLoadForTreeDBClass, vData As TreeDBClass, vGroupName As String,
                             vContainer As Control.ControlCollection)

#End Region

#Region "変数"

    ''' <summary>
    ''' The form whose Controls collection is the default root for both Save and Load, and whose own
    ''' bounds and window state SaveForm and LoadForm handle.
    ''' </summary>
    Private mForm As Form
    '設定を保存するデータを保持するオブジェクト
    Private mData As TreeDBClass
    '読込時や保存時にコントロールをグループ化して扱う場合に使用
    Private mGroupData As New DataClass
    'Hasitable-<ControlName,C_SaveLoadControlOptionParent>
    Private mControlOption As New Hashtable

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Holds the tree last passed to Load or Save; both of them replace it before doing anything
    ''' else.
    ''' </summary>
    Public Property Data() As TreeDBClass
        Get
            Return mData
        End Get
        Set
            mData = Value
        End Set
    End Property

#End Region

#Region "生成イベント"

    ''' <summary>
    ''' The form is set only here, so every later Save and Load defaults to this form's Controls.
    ''' </summary>
    Sub New(vForm As Form)
        mForm = vForm
    End Sub

#End Region

    ''' <summary>
    ''' Registers one control name under a group in mGroupData. Save auto-registers controls only
    ''' when the group has no entry yet, so once any name is added here only the names added are
    ''' saved for that group. The form's own Name must be added this way for SaveForm to write its
    ''' bounds, and the same holds for a SplitContainer, since the automatic registration skips
    ''' both.
    ''' </summary>
    Public Sub Grouping(ByVal vGroupName As String, ByVal vControlName As String)
        mGroupData.CreateThread(vGroupName).CreateThread(vControlName)
    End Sub

    ''' <summary>
    ''' Wraps the group's entry in mGroupData, obtained through CreateThread, the same call Save
    ''' uses to create a missing group; like Grouping, this makes the group count as registered when
    ''' Save checks it.
    ''' </summary>
    Public Function Group(vGroupName As String) As CtrlSaveLoadGroupClass
        Return New CtrlSaveLoadGroupClass(mGroupData.CreateThread(vGroupName))
    End Function

    ''' <summary>
    ''' Each Add…Option call stores a fresh option object under the control name, replacing any
    ''' earlier one of any type, and returns it for the caller to set. SaveListView reads HeaderOnly
    ''' from it; a ListView with no entry saves both columns and items.
    ''' </summary>
    Public Function AddListViewOption(vName As String) As ListViewOptionClass
        Dim tOption As New ListViewOptionClass
        With mControlOption
            If .ContainsKey(vName) Then
                .Item(vName) = tOption
            Else
                .Add(vName, tOption)
            End If
        End With
        Return tOption
    End Function

    ''' <summary>
    ''' SaveDataGridView reads ListOnly (skip column widths), HeaderOnly (skip rows) and
    ''' SaveRowsReadOnly from this object; with no entry, widths and rows are both saved and the
    ''' per-row ReadOnly flag is not.
    ''' </summary>
    Public Function AddDataGridViewOption(vName As String) As DataGridViewOptionClass
        Dim tOption As New DataGridViewOptionClass
        With mControlOption
            If .ContainsKey(vName) Then
                .Item(vName) = tOption
            Else
                .Add(vName, tOption)
            End If
        End With
        Return tOption
    End Function

    ''' <summary>
    ''' SaveComboAndListBox writes a ComboBox's items only when an option is registered here with
    ''' SaveListItems set; without one, only the selection and text are saved.
    ''' </summary>
    Public Function AddComboBoxOption(vName As String) As ComboBoxOptionClass
        Dim tOption As New ComboBoxOptionClass
        With mControlOption
            If .ContainsKey(vName) Then
                .Item(vName) = tOption
            Else
                .Add(vName, tOption)
            End If
        End With
        Return tOption
    End Function

    ''' <summary>
    ''' For a ListBox or CheckedListBox, SaveListItems on this option decides whether items are
    ''' written; the selection and, for a CheckedListBox, the check states are written either way.
    ''' </summary>
    Public Function AddListBoxOption(vName As String) As ListBoxOptionClass
        Dim tOption As New ListBoxOptionClass
        With mControlOption
            If .ContainsKey(vName) Then
                .Item(vName) = tOption
            Else
                .Add(vName, tOption)
            End If
        End With
        Return tOption
    End Function

#Region "読込み"

    ''' <summary>
    ''' An empty group name maps to "DefaultGroup", matching Save. If vData has no such group, or
    ''' its Count is 0, the method returns at once without raising eCustomLoad; otherwise the form
    ''' is restored first, then the controls under vContainer or under the whole form when
    ''' vContainer is Nothing.
    ''' </summary>
    Public Sub Load(vData As TreeDBClass, Optional vGroupName As String = "",
                    Optional vContainer As Control.ControlCollection = Nothing)
        Dim tGroupName As String
        If vGroupName = "" Then
            tGroupName = "DefaultGroup"
        Else
            tGroupName = vGroupName
        End If

        ' mData is replaced even when the method returns early below.
        mData = vData
        With mData
            If .Exists(tGroupName) Then
                If .Thread(tGroupName).Count = 0 Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If


            ' LoadForm looks the form up by its Name in the same group thread as the controls, so
            ' a form and a control must not share a Name.
            LoadForm(.Thread(tGroupName), mForm)
            If vContainer Is Nothing Then
                LoadControl(.Thread(tGroupName), mForm.Controls)
            Else
                LoadControl(.Thread(tGroupName), vContainer)
            End If
        End With

        RaiseEvent eCustomLoad(Me, mData, tGroupName, vContainer)
    End Sub

    ''' <summary>
    ''' Walks one control collection and restores each control found by Name in vThread. Unlike Save
    ''' it does not consult mGroupData: any control with a saved entry is restored. Containers pass
    ''' the same vThread down. CheckedListBox falls into the ListBox test and is told apart inside
    ''' LoadComboAndListBox by the saved Type.
    ''' </summary>
    Sub LoadControl(vThread As TreeDBClass, vContainer As Control.ControlCollection)
        Dim tData As TreeDBClass
        With vThread
            For Each tControl As Control In vContainer
                ' Panel also matches its subclasses, such as FlowLayoutPanel and TableLayoutPanel,
                ' so their children are restored too; the containers themselves hold no saved
                ' values here.
                If TypeOf tControl Is Panel Or TypeOf tControl Is SplitterPanel Or TypeOf tControl Is GroupBox Then
                    LoadControl(vThread, tControl.Controls)
                ElseIf TypeOf tControl Is SplitContainer Then
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)
                        Try
                            ' Any failure, from a missing or non-numeric value to a distance the
                            ' SplitContainer rejects, is swallowed, so the remaining controls
                            ' still load.
                            CType(tControl, SplitContainer).SplitterDistance = CInt(tData.DataValue("SplitterDistance"))
                        Catch ex As Exception
                        End Try
                    End If
                    ' Children of both halves are reached through the two SplitterPanels in
                    ' tControl.Controls, which the Panel test above handles.
                    LoadControl(vThread, tControl.Controls)
                ElseIf TypeOf tControl Is TabControl Then
                    If TypeOf tControl Is TabControl Then
                        ' Pages are walked directly, so controls on every page are restored, not
                        ' only on the visible one; the selected page is set afterwards, and only
                        ' from a numeric saved index.
                        For Each tPage As TabPage In CType(tControl, TabControl).TabPages
                            LoadControl(vThread, tPage.Controls)
                        Next
                    End If
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)
                        If IsNumeric(tData.DataValue("SelectedIndex")) Then
                            CType(tControl, TabControl).SelectedIndex = CInt(tData.DataValue("SelectedIndex"))
                        End If
                    End If
                ElseIf TypeOf tControl Is DataGridView Then
                    LoadDataGridView(vThread, tControl)
                ElseIf TypeOf tControl Is TextBox Then
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)
                        CType(tControl, TextBox).Text = tData.DataValue("Text")
                    End If
                ElseIf TypeOf tControl Is NumericUpDown Then
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)

                        Dim tNumber As Decimal
                        ' Values that don't parse are skipped; parsed values are clamped because
                        ' NumericUpDown rejects a Value outside Minimum..Maximum. Saved "150" with
                        ' Maximum 100 sets 100; saved "-5" with Minimum 0 sets 0.
                        If Decimal.TryParse(tData.DataValue("Value"), tNumber) Then
                            With CType(tControl, NumericUpDown)
                                If tNumber < .Minimum Then
                                    tNumber = .Minimum
                                End If
                                If tNumber > .Maximum Then
                                    tNumber = .Maximum
                                End If

                                .Value = tNumber
                            End With
                        End If
                    End If
                ElseIf TypeOf tControl Is ComboBox Then
                    ' ComboBox and ListBox share one restore routine, which reads the saved Type
                    ' rather than the string passed here.
                    LoadComboAndListBox(vThread, tControl, "ComboBox")
                ElseIf TypeOf tControl Is ListBox Then
                    LoadComboAndListBox(vThread, tControl, "ListBox")
                ElseIf TypeOf tControl Is CheckBox Then
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)
                        ' Save writes CStr of a Boolean, that is "True" or "False", which CBool
                        ' reads back.
                        CType(tControl, CheckBox).Checked = CBool(tData.DataValue("Checked"))
                    End If
                ElseIf TypeOf tControl Is Label Then
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)
                        CType(tControl, Label).Text = tData.DataValue("Text")
                    End If
                ElseIf TypeOf tControl Is RadioButton Then
                    If .Exists(tControl.Name) Then
                        tData = .Thread(tControl.Name)
                        CType(tControl, RadioButton).Checked = CBool(tData.DataValue("Checked"))
                    End If
                ElseIf TypeOf tControl Is ListView Then
                    LoadListView(vThread, tControl)
                End If
            Next
        End With
    End Sub

#Region "データグリッドビュー"

    ''' <summary>
    ''' Restores column widths and row cells for one grid. Widths are keyed by column index under
    ''' "ColumnHeaders"; a saved index at or beyond the current column count is ignored, so a grid
    ''' with fewer columns than when saved still loads.
    ''' </summary>
    Private Sub LoadDataGridView(vThread As TreeDBClass, vControl As Object)
        Dim tData As TreeDBClass
        With vThread
            If .Exists(vControl.Name) Then
                If .Thread(vControl.Name).Exists("ColumnHeaders") Then '列幅のロード
                    tData = .Thread(vControl.Name).Thread("ColumnHeaders")
                    For Each tKey As String In tData.Keys
                        If CType(vControl, DataGridView).ColumnCount > CInt(tKey) Then
                            CType(vControl, DataGridView).Columns.Item(CInt(tKey)).Width = CInt(tData.Thread(tKey).DataValue("Width"))
                        End If
                    Next
                End If
                If .Thread(vControl.Name).Exists("List") Then
                    tData = .Thread(vControl.Name).Thread("List")
                    ' Existing rows are cleared only when a "List" entry exists, so a save made
                    ' with HeaderOnly leaves the grid's rows as they are.
                    CType(vControl, DataGridView).Rows.Clear()
                    For Each tKey As String In tData.Keys
                        Dim tRowData As TreeDBClass = tData.Thread(tKey)
                        ' Each saved row adds one row, and the saved key is then used as that
                        ' row's index. Cells therefore land in the new row only when keys come
                        ' back as 0, 1, 2…, which is how SaveDataGridView numbers them.
                        CType(vControl, DataGridView).Rows.Add()
                        For Each tKey2 As String In tRowData.Keys
                            ' Within a row, sub-threads hold row properties (only "RowsProperty"
                            ' is read, for ReadOnly) and every plain value is a cell keyed by
                            ' column index.
                            If tRowData.DataType(tKey2) = TreeDBClass.eDataType.Thread Then
                                If tKey2 = "RowsProperty" Then
                                    If tRowData.Thread(tKey2).DataValue("ReadOnly") = "True" Then
                                        CType(vControl, DataGridView).Rows.Item(CInt(tKey)).ReadOnly = True
                                    Else
                                        CType(vControl, DataGridView).Rows.Item(CInt(tKey)).ReadOnly = False
                                    End If
                                End If
                            Else
                                If CType(vControl, DataGridView).ColumnCount > CInt(tKey2) Then
                                    Dim tColumn As Object = CType(vControl, DataGridView).Columns.Item(CInt(tKey2))
                                    ' Only text-box and check-box columns are filled; cells in any
                                    ' other column type keep their defaults.
                                    If TypeOf tColumn Is DataGridViewTextBoxColumn Then
                                        Dim tValue As String = tData.Thread(tKey).DataValue(tKey2)
                                        CType(vControl, DataGridView).Item(CInt(tKey2), CInt(tKey)).Value = tValue
                                    ElseIf TypeOf tColumn Is DataGridViewCheckBoxColumn Then
                                        ' An empty saved value, which Save writes for a Nothing
                                        ' cell, becomes False; otherwise the stored "True"/"False"
                                        ' string is assigned to the cell.
                                        If tData.Thread(tKey).DataValue(tKey2) = "" Then
                                            CType(vControl, DataGridView).Item(CInt(tKey2), CInt(tKey)).Value = False
                                        Else
                                            CType(vControl, DataGridView).Item(CInt(tKey2), CInt(tKey)).Value = tData.Thread(tKey).DataValue(tKey2)
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    Next
                End If
            End If
        End With
    End Sub

#End Region

#Region "リストビュー"

    ''' <summary>
    ''' Restores the columns and items of one ListView. Without a "ColumnHeader" entry it returns at
    ''' once, so items are not restored either. A saved column whose Text matches no existing column
    ''' is added with all its saved properties. Otherwise the saved values go to the column found by
    ''' the saved Name, and nothing happens when no column has that Name.
    ''' </summary>
    Private Sub LoadListView(vThread As TreeDBClass, vControl As Object)
        Dim tData As TreeDBClass

        Dim tColumn As ColumnHeader

        With vThread
            If .Exists(vControl.Name) Then
                If .Thread(vControl.Name).Exists("ColumnHeader") = False Then Exit Sub
                tData = .Thread(vControl.Name).Thread("ColumnHeader")
                For Each tKey As String In tData.Keys
                    Dim tF3Data As TreeDBClass = tData.Thread(tKey)
                    If ExistsListViewColumnHeaderText(CType(vControl, ListView), tF3Data.DataValue("Text")) = False Then
                        tColumn = CType(vControl, ListView).Columns.Add(tF3Data.DataValue("Text"))
                        tColumn.Name = tF3Data.DataValue("Name")
                        tColumn.Width = CInt(tF3Data.DataValue("Width"))
                        ' TextAlign is stored as the enum's integer, so the string is converted
                        ' through its number: Left is 0, Right 1, Center 2.
                        tColumn.TextAlign = CType(tF3Data.DataValue("TextAlign"), HorizontalAlignment)
                        tColumn.ImageIndex = CInt(tF3Data.DataValue("ImageIndex"))
                    Else
                        If CType(vControl, ListView).Columns.ContainsKey(tF3Data.DataValue("Name")) Then
                            With CType(vControl, ListView).Columns.Item(tF3Data.DataValue("Name"))
                                .Name = tF3Data.DataValue("Name")
                                .Width = CInt(tF3Data.DataValue("Width"))
                                .TextAlign = CType(tF3Data.DataValue("TextAlign"), HorizontalAlignment)
                                .ImageIndex = CInt(tF3Data.DataValue("ImageIndex"))
                            End With
                        End If
                    End If
                Next

                If .Thread(vControl.Name).Exists("ListViewItem") Then
                    tData = .Thread(vControl.Name).Thread("ListViewItem")

                    Dim tFacerItemData As TreeDBClass
                    Dim tNewItem As ListViewItem

                    ' Items are replaced entirely, and each saved key becomes the new item's Name.
                    CType(vControl, ListView).Items.Clear()
                    For Each tKey As String In tData.Keys
                        tFacerItemData = tData.Thread(tKey)

                        tNewItem = CType(vControl, ListView).Items.Add(tFacerItemData.DataValue("Text"))
                        tNewItem.Name = tKey
                        tNewItem.Checked = CBool(tFacerItemData.DataValue("Checked"))
                        tFacerItemData = tFacerItemData.Thread("SubItem")
                        ' The SubItem entry also holds the item's own first subitem under the item
                        ' key; Items.Add already created that one from Text, so it is skipped.
                        ' Item "r1" saved with SubItem {r1: "Apple", c2: "3"} gives text "Apple"
                        ' plus one subitem "3" named c2.
                        For Each tSubKey As String In tFacerItemData.Keys
                            If tKey <> tSubKey Then
                                tNewItem.SubItems.Add(tFacerItemData.DataValue(tSubKey)).Name = tSubKey
                            End If
                        Next
                    Next
                End If

            End If
        End With
    End Sub

#End Region 'リストビュー

#Region "コンボボックスとリストボックス"

    ''' <summary>
    ''' Restores items, selection and check states of a ComboBox, ListBox or CheckedListBox, steered
    ''' by the saved "Type". vControl is Object, so Items, SelectedValue, DisplayMember and the like
    ''' are resolved at run time. When "SelectedValue" was saved, the list is rebuilt as a data
    ''' source of key/value pairs and selected by key; otherwise items are added directly and
    ''' selected by index.
    ''' </summary>
    Private Sub LoadComboAndListBox(vThread As TreeDBClass, vControl As Object, vType As String)
        Dim tData As TreeDBClass
        With vThread
            If .Exists(vControl.Name) Then
                tData = .Thread(vControl.Name)
                ' For a saved ListBox type any data source is removed even when no list was saved;
                ' items are cleared only when one was.
                If tData.DataValue("Type") = "ListBox" OrElse (tData.DataValue("Type") = "CheckedListBox" AndAlso tData.Exists("List")) Then
                    ' A bound list can't have its Items changed, so the data source is dropped
                    ' before the items are cleared.
                    If TypeOf vControl Is ListBox AndAlso DirectCast(vControl, ListBox).DataSource IsNot Nothing Then
                        DirectCast(vControl, ListBox).DataSource = Nothing
                    End If
                    If tData.Exists("List") Then
                        vControl.Items.Clear()
                    End If
                ElseIf tData.DataValue("Type") = "ComboBox" AndAlso tData.Exists("List") Then
                    If TypeOf vControl Is ComboBox AndAlso DirectCast(vControl, ComboBox).DataSource IsNot Nothing Then
                        DirectCast(vControl, ComboBox).DataSource = Nothing
                    End If
                    If tData.Exists("List") Then
                        vControl.Items.Clear()
                    End If
                End If

                If tData.Exists("SelectedValue") Then
                    Dim tValuePairList As New ArrayList
                    If tData.Exists("List") Then
                        For Each tKey As String In tData.Thread("List").Keys
                            ' Each pair keeps the saved key as Key, the value member, and the
                            ' saved text as Value, the display member, matching how Save stores
                            ' KeyValuePair items.
                            tValuePairList.Add(New KeyValuePair(Of String, String)(tKey, tData.Thread("List").DataValue(tKey)))
                        Next
                        With vControl
                            .DisplayMember = "Value"
                            .ValueMember = "Key"
                            .DataSource = tValuePairList
                        End With
                    End If

                    ' The selection by key is applied only when the rebuilt or existing list has
                    ' items.
                    If vControl.Items.Count > 0 Then
                        vControl.SelectedValue = tData.DataValue("SelectedValue")
                    End If
                Else
                    If tData.Exists("List") Then
                        For Each tKey As String In tData.Thread("List").Keys
                            ' CheckedListBox items are saved as key/value pairs, so they come back as pairs.
                            If TypeOf vControl Is CheckedListBox Then
                                vControl.Items.Add(New KeyValuePair(Of String, String)(tKey, tData.Thread("List").DataValue(tKey)))
                            Else
                                vControl.Items.Add(tData.Thread("List").DataValue(tKey))
                            End If
                        Next
                    End If

                    If vControl.Items.Count > 0 Then
                        ' Save writes "SelectedIndex" exactly when it writes no "SelectedValue",
                        ' which is the case on this branch.
                        Dim i As Integer = CInt(tData.DataValue("SelectedIndex"))
                        '-1を指定してアイテムが無いのにnullの場合次の代入でエラーが出るため
                        If i <> -1 OrElse Not TypeOf vControl Is ComboBox OrElse CType(vControl, ComboBox).DataSource Is Nothing Then
                            vControl.SelectedIndex = i
                        End If
                    End If
                End If

                If tData.DataValue("Type") = "ListBox" Then
                    ' SelectionMode comes back as the enum's integer string; 2 and 3 are
                    ' MultiSimple and MultiExtended, the only modes in which the saved selections
                    ' are restored.
                    vControl.SelectionMode = tData.DataValue("SelectionMode")
                    If tData.DataValue("SelectionMode") = "2" Or tData.DataValue("SelectionMode") = "3" Then
                        Dim tSelectedData As TreeDBClass
                        tSelectedData = tData.Thread("Selected")
                        ' Selections are re-selected by key through SelectedValue when a
                        ' SelectedValue was saved, and otherwise by index with SetSelected. A
                        ' plain list saved with items 0 and 2 selected has keys "0" and "2",
                        ' giving SetSelected(0, True) and SetSelected(2, True).
                        If tData.Exists("SelectedValue") Then
                            For Each tKey As String In tSelectedData.Keys
                                CType(vControl, ListBox).SelectedValue = tKey
                            Next
                        Else
                            For Each tKey As String In tSelectedData.Keys
                                vControl.SetSelected(CInt(tKey), True)
                            Next
                        End If
                    End If
                End If

                ' Check states are matched to items by key, not position, so a saved key with no
                ' matching item is skipped; the saved "True"/"False" string is converted for
                ' SetItemChecked at run time.
                If tData.DataValue("Type") = "CheckedListBox" Then
                    Dim tSelectedData As TreeDBClass
                    tSelectedData = tData.Thread("Checked")
                    For Each tKey As String In tSelectedData.Keys
                        Dim i As Integer = SearchIndexForCheckedListBox(vControl, tKey)
                        If i <> -1 Then
                            vControl.SetItemChecked(i, tSelectedData.DataValue(tKey))
                        End If
                    Next
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Linear search for the item whose pair Key equals vKey, returning its index or -1. Every item
    ''' is unboxed as KeyValuePair(Of String, String), so a CheckedListBox holding items of another
    ''' type makes the cast throw.
    ''' </summary>
    Private Function SearchIndexForCheckedListBox(vControl As Control, vKey As String) As Integer
        For i As Integer = 0 To CType(vControl, CheckedListBox).Items.Count - 1
            Dim tPair As KeyValuePair(Of String, String) = CType(CType(vControl, CheckedListBox).Items(i), KeyValuePair(Of String, String))
            If tPair.Key = vKey Then
                Return i
            End If
        Next
        Return -1
    End Function

#End Region

#End Region

#Region "保存"

    ''' <summary>
    ''' Registration in mGroupData always starts from the whole form, even when vContainer limits
    ''' the walk, and happens only the first time a group name is seen, so controls added to the
    ''' form later are not picked up for that group. Entries already in the group are not cleared,
    ''' so values of controls not visited this time stay as they were.
    ''' </summary>
    Public Overloads Sub Save(vData As TreeDBClass, Optional vGroupName As String = "",
                              Optional vContainer As Control.ControlCollection = Nothing)
        Dim tGroupName As String
        If vGroupName = "" Then
            tGroupName = "DefaultGroup"
        Else
            tGroupName = vGroupName
        End If
        mData = vData

        '保存するコントロールの型が登録されていなければ登録する(グルーピングなし)
        If mGroupData.Exists(tGroupName) = False Then
            SetGroupAllControlList(mGroupData.CreateThread(tGroupName), mForm.Controls)
        End If

        '指定したコントロール以下をセーブ
        If vContainer Is Nothing Then
            ' The group thread is created here if missing; SaveForm below reaches it through
            ' Thread, after this call.
            SaveControl(mData.CreateThread(tGroupName), tGroupName, mForm.Controls)
        Else
            SaveControl(mData.CreateThread(tGroupName), tGroupName, vContainer)
        End If

        ' The form is written after the controls, into the same group thread, and only if its Name
        ' was registered through Grouping.
        SaveForm(mData.Thread(tGroupName), tGroupName, mForm)

        '個別に設定したコントロールの保存
        RaiseEvent eCustomSave(Me, mData, tGroupName, vContainer)
    End Sub

#Region ""

    ''' <summary>
    ''' Mirrors LoadControl but writes only controls registered for the group in mGroupData. In the
    ''' first If chain a SplitContainer saves its SplitterDistance and a TabControl its
    ''' SelectedIndex, and both walk their children whether or not they are registered themselves.
    ''' The second If handles leaf controls; container types match none of its branches, so nothing
    ''' is written twice.
    ''' </summary>
    Private Sub SaveControl(vThread As TreeDBClass, vGroupName As String,
                             vContainer As Control.ControlCollection)
        With vThread
            For Each tControl As Control In vContainer
                If TypeOf tControl Is Panel OrElse TypeOf tControl Is SplitterPanel OrElse TypeOf tControl Is GroupBox Then
                    SaveControl(vThread, vGroupName, tControl.Controls)
                ElseIf TypeOf tControl Is SplitContainer Then
                    '登録済コントロールなら
                    If mGroupData.Thread(vGroupName).Exists(tControl.Name) Then
                        PropertySet(vThread, vGroupName, tControl, "SplitContainer")
                        .CreateThread(CType(tControl, SplitContainer).Name).AddData(CStr(CType(tControl, SplitContainer).SplitterDistance), "SplitterDistance")
                    End If
                    SaveControl(vThread, vGroupName, tControl.Controls)
                ElseIf TypeOf tControl Is TabControl Then
                    ' Every page is walked, not just the selected one, so controls on hidden pages
                    ' are saved too.
                    For Each tPage As TabPage In CType(tControl, TabControl).TabPages
                        SaveControl(vThread, vGroupName, tPage.Controls)
                    Next
                    If mGroupData.Thread(vGroupName).Exists(tControl.Name) Then
                        PropertySet(vThread, vGroupName, tControl, "Tab")
                        .CreateThread(CType(tControl, TabControl).Name).AddData(CStr(CType(tControl, TabControl).SelectedIndex), "SelectedIndex")
                    End If
                End If

                ' Each branch records the Type through PropertySet before adding values;
                ' CheckedListBox lands in the ListBox branch, and SaveComboAndListBox overwrites
                ' its Type afterwards.
                If mGroupData.Thread(vGroupName).Exists(tControl.Name) Then
                    If TypeOf tControl Is Label Then
                        With CType(tControl, Label)
                            PropertySet(vThread, vGroupName, tControl, "Label")
                            vThread.CreateThread(.Name).AddData(.Text, "Text")
                        End With
                    ElseIf TypeOf tControl Is TextBox Then
                        With CType(tControl, TextBox)
                            PropertySet(vThread, vGroupName, tControl, "TextBox")
                            vThread.CreateThread(.Name).AddData(.Text, "Text")
                        End With
                    ElseIf TypeOf tControl Is NumericUpDown Then
                        With CType(tControl, NumericUpDown)
                            PropertySet(vThread, vGroupName, tControl, "NumericUpDown")
                            vThread.CreateThread(.Name).AddData(.Value.ToString, "Value")
                        End With
                    ElseIf TypeOf tControl Is ComboBox Then
                        SaveComboAndListBox(vThread, vGroupName, tControl, "ComboBox")
                    ElseIf TypeOf tControl Is ListBox Then
                        SaveComboAndListBox(vThread, vGroupName, tControl, "ListBox")
                    ElseIf TypeOf tControl Is CheckBox Then
                        With CType(tControl, CheckBox)
                            PropertySet(vThread, vGroupName, tControl, "CheckBox")
                            vThread.CreateThread(.Name).AddData(CStr(.Checked), "Checked")
                        End With
                    ElseIf TypeOf tControl Is RadioButton Then
                        With CType(tControl, RadioButton)

                            PropertySet(vThread, vGroupName, tControl, "RadioButton")
                            vThread.CreateThread(.Name).AddData(CStr(.Checked), "Checked")
                        End With
                    ElseIf TypeOf tControl Is ListView Then
                        SaveListView(vThread, vGroupName, CType(tControl, ListView), "ListView")
                    ElseIf TypeOf tControl Is DataGridView Then
                        SaveDataGridView(vThread, vGroupName, tControl, "DataGridView")
                    End If
                End If
            Next
        End With
    End Sub

#Region "コンボボックスとリストボックス"

    ''' <summary>
    ''' Writes one list control's entry: Type, selection, optional items and, by kind,
    ''' SelectionMode, selected items and check states. The selection goes under "SelectedValue"
    ''' when the control yields one and under "SelectedIndex" otherwise; Load uses the presence of
    ''' "SelectedValue" to choose between rebuilding a key/value data source and adding items
    ''' directly.
    ''' </summary>
    Private Sub SaveComboAndListBox(vThread As TreeDBClass, vGroupName As String,
                                    vControl As Control, vType As String)
        With vThread
            PropertySet(vThread, vGroupName, vControl, vType)
            Dim tData As TreeDBClass = .CreateThread(vControl.Name)
            ' i is a Short, so the loop bound CShort(Count - 1) overflows for lists of more than
            ' 32,768 items; an empty list gives -1 and the loops don't run.
            Dim i As Short

            If TypeOf vControl Is ComboBox Then
                With CType(vControl, ComboBox)
                    If .SelectedValue Is Nothing Then
                        tData.AddData(CStr(.SelectedIndex), "SelectedIndex")
                    Else
                        tData.AddData(CStr(.SelectedValue), "SelectedValue")
                    End If
                    tData.AddData(.Text, "Text")
                    If mControlOption.ContainsKey(vControl.Name) AndAlso CType(mControlOption(vControl.Name), ComboBoxOptionClass).SaveListItems Then
                        ' The List thread is emptied before writing, so items removed since the
                        ' last save don't remain.
                        tData.CreateThread("List").Clear()
                        For i = 0 To CShort(.Items.Count - 1)
                            If TypeOf .Items(i) Is KeyValuePair(Of String, String) Then
                                ' Pair items are stored under their Key with their Value as data;
                                ' other items are stored as text keyed by position. Items "A" and
                                ' "B" save as {0: "A", 1: "B"}; a pair (k1, "Apple") saves as {k1:
                                ' "Apple"}.
                                tData.Thread("List").AddData(CType(.Items(i), KeyValuePair(Of String, String)).Value, CType(.Items(i), KeyValuePair(Of String, String)).Key)
                            Else
                                tData.Thread("List").AddData(CStr(.Items(i)), CStr(i))
                            End If
                        Next
                    End If
                End With
            End If

            If TypeOf vControl Is ListBox Then
                With CType(vControl, ListBox)
                    If mControlOption.ContainsKey(vControl.Name) AndAlso CType(mControlOption(vControl.Name), ListBoxOptionClass).SaveListItems Then
                        tData.CreateThread("List").Clear()
                        For i = 0 To CShort(.Items.Count - 1)
                            If TypeOf .Items(i) Is KeyValuePair(Of String, String) Then
                                tData.Thread("List").AddData(CType(.Items(i), KeyValuePair(Of String, String)).Value, CType(.Items(i), KeyValuePair(Of String, String)).Key)
                            Else
                                tData.Thread("List").AddData(CStr(.Items(i)), CStr(i))
                            End If
                        Next
                    End If
                    If .SelectedValue Is Nothing Then
                        tData.AddData(CStr(.SelectedIndex), "SelectedIndex")
                    Else
                        tData.AddData(CStr(.SelectedValue), "SelectedValue")
                    End If
                    tData.AddData(CStr(CInt(.SelectionMode)), "SelectionMode")
                    tData.CreateThread("Selected").Clear()
                    If .Items.Count > 0 Then
                        ' Only the first item decides how selections are keyed, so the list is
                        ' expected to hold either all pairs or no pairs.
                        If TypeOf .Items(0) Is KeyValuePair(Of String, String) Then
                            For Each tItem As KeyValuePair(Of String, String) In .SelectedItems
                                tData.Thread("Selected").AddData(tItem.Value, tItem.Key)
                            Next
                        Else
                            ' SelectedIndices yields integers; the String loop variable turns each
                            ' into the text used as the key.
                            For Each tIndex As String In .SelectedIndices
                                tData.Thread("Selected").AddData(CStr(.Items(CInt(tIndex))), tIndex)
                            Next
                        End If
                    End If
                End With
            End If

            ' A CheckedListBox also passes the ListBox branch above; writing "CheckedListBox" here
            ' replaces the "ListBox" type, so Load skips the ListBox selection steps and restores the
            ' check states instead.
            If TypeOf vControl Is CheckedListBox Then
                tData.AddData("CheckedListBox", "Type")
                With CType(vControl, CheckedListBox)
                    tData.CreateThread("Checked").Clear()
                    For i = 0 To CShort(.Items.Count - 1)
                        ' Each item's check state is keyed by its pair Key, so a CheckedListBox
                        ' here must hold KeyValuePair(Of String, String) items, the form
                        ' LoadComboAndListBox adds for this type.
                        tData.Thread("Checked").AddData(If(.GetItemChecked(i), "True", "False"), CType(.Items(i), KeyValuePair(Of String, String)).Key)
                    Next
                End With
            End If
        End With
    End Sub

#End Region

#Region "リストビュー"

    ''' <summary>
    ''' Writes the columns keyed by index with Name, Text, Width, TextAlign as an integer and
    ''' ImageIndex. Unless HeaderOnly is set on the registered ListViewOptionClass, it then writes
    ''' every item keyed by its Name with Text, Checked and subitems. Items sharing a Name,
    ''' including several with an empty Name, therefore write into one entry.
    ''' </summary>
    Private Sub SaveListView(vThread As TreeDBClass, vGroupName As String,
                             vControl As ListView, vType As String)
        With vThread
            PropertySet(vThread, vGroupName, vControl, vType)
            Dim tData As TreeDBClass = .CreateThread(vControl.Name)
            tData.CreateThread("ColumnHeader").Clear()
            For Each tColumn As ColumnHeader In vControl.Columns
                Dim tColumnData As TreeDBClass = tData.Thread("ColumnHeader").CreateThread(CStr(tColumn.Index))
                tColumnData.AddData(tColumn.Name, "Name")
                tColumnData.AddData(tColumn.Text, "Text")
                tColumnData.AddData(CStr(tColumn.Width), "Width")
                tColumnData.AddData(CStr(CInt(tColumn.TextAlign)), "TextAlign")
                tColumnData.AddData(CStr(tColumn.ImageIndex), "ImageIndex")
            Next

            If Not mControlOption.ContainsKey(vControl.Name) OrElse Not CType(mControlOption(vControl.Name), ListViewOptionClass).HeaderOnly Then
                ' The item list is cleared first, so only the current items remain after the save.
                tData.CreateThread("ListViewItem").Clear()
                For Each tItem As ListViewItem In vControl.Items
                    Dim tItemData As TreeDBClass = tData.Thread("ListViewItem").CreateThread(tItem.Name)
                    tItemData.AddData(tItem.Text, "Text")
                    tItemData.AddData(CStr(tItem.Checked), "Checked")
                    ' Subitems after the first are keyed by their own Name, so those names need to
                    ' differ within an item for each to keep its own entry.
                    For Each tSubItem As ListViewItem.ListViewSubItem In tItem.SubItems
                        ' The first subitem is keyed by the item's Name, which .NET keeps in it and Mono keeps apart.
                        tData.Thread("ListViewItem").Thread(tItem.Name).CreateThread("SubItem").AddData(tSubItem.Text, If(tSubItem Is tItem.SubItems(0), tItem.Name, tSubItem.Name))
                    Next
                Next
            End If
        End With
    End Sub

#End Region

#Region "データグリッドビュー"

    ''' <summary>
    ''' Writes a grid's column widths under "ColumnHeaders" and its cells under "List"; ListOnly and
    ''' HeaderOnly in the registered DataGridViewOptionClass skip each part. With both flags set,
    ''' only the Type is written.
    ''' </summary>
    Private Sub SaveDataGridView(vThread As TreeDBClass, vGroupName As String,
                                  vControl As Control, vType As String)
        With vThread
            PropertySet(vThread, vGroupName, vControl, vType)

            If Not mControlOption.ContainsKey(vControl.Name) OrElse Not CType(mControlOption(vControl.Name), DataGridViewOptionClass).ListOnly Then
                Dim tHeaderData As TreeDBClass = .CreateThread(vControl.Name).CreateThread("ColumnHeaders")
                tHeaderData.Clear()
                For i As Integer = 0 To CType(vControl, DataGridView).ColumnCount - 1
                    tHeaderData.CreateThread(CStr(i)).AddData(CStr(CType(vControl, DataGridView).Columns.Item(i).Width), "Width")
                Next
            End If

            If Not mControlOption.ContainsKey(vControl.Name) OrElse Not CType(mControlOption(vControl.Name), DataGridViewOptionClass).HeaderOnly Then
                Dim tRowData As TreeDBClass = .CreateThread(vControl.Name).CreateThread("List")
                ' Clearing first drops rows that were deleted since the last save.
                tRowData.Clear()
                For i As Integer = 0 To CType(vControl, DataGridView).RowCount - 1
                    ' The blank row for adding a new one is not data.
                    If CType(vControl, DataGridView).Rows.Item(i).IsNewRow Then Continue For
                    ' Rows are keyed by their index; the new-row placeholder is always the last
                    ' row, so skipping it keeps the keys consecutive from 0, as LoadDataGridView
                    ' needs.
                    Dim tRowsDatas As TreeDBClass = tRowData.CreateThread(CStr(i))
                    If mControlOption.ContainsKey(vControl.Name) Then
                        If CType(mControlOption(vControl.Name), DataGridViewOptionClass).SaveRowsReadOnly Then
                            Dim tRowProperty As TreeDBClass = tRowsDatas.CreateThread("RowsProperty")
                            If CType(vControl, DataGridView).Rows.Item(i).ReadOnly Then
                                tRowProperty.AddData("True", "ReadOnly")
                            Else
                                tRowProperty.AddData("False", "ReadOnly")
                            End If
                        End If
                    End If
                    For j As Integer = 0 To CType(vControl, DataGridView).ColumnCount - 1
                        If CType(vControl, DataGridView).Item(j, i).Value Is Nothing Then
                            ' A Nothing cell is stored as an empty string, which Load turns back
                            ' into False for check-box columns and an empty value for text
                            ' columns.
                            tRowsDatas.AddData("", CStr(j))
                        Else
                            tRowsDatas.AddData(CStr(CType(vControl, DataGridView).Item(j, i).Value), CStr(j))
                        End If
                    Next
                Next
            End If
        End With
    End Sub

#End Region

#Region "フォーム"

    ''' <summary>
    ''' Writes WindowState by name, then the position and size. For a maximized or minimized form
    ''' the current bounds are not the normal ones, so RestoreBounds is saved instead. A window at
    ''' Top 100, Left 50, 800 by 600 that is then maximized still saves Top 100, Left 50, Height
    ''' 600, Width 800.
    ''' </summary>
    Private Sub SaveForm(vThread As TreeDBClass, vGroupName As String,
                          vForm As Form)
        With vThread
            '登録済コントロールなら
            If mGroupData.Thread(vGroupName).Exists(vForm.Name) Then
                PropertySet(vThread, vGroupName, vForm, "Form")
                With .CreateThread(vForm.Name)
                    .AddData(vForm.WindowState.ToString, "WindowState")
                    If vForm.WindowState = FormWindowState.Normal Then
                        .AddData(CStr(vForm.Top), "Top")
                        .AddData(CStr(vForm.Left), "Left")
                        .AddData(CStr(vForm.Height), "Height")
                        .AddData(CStr(vForm.Width), "Width")
                    Else
                        Dim tBounds As Rectangle = vForm.RestoreBounds
                        .AddData(CStr(tBounds.Top), "Top")
                        .AddData(CStr(tBounds.Left), "Left")
                        .AddData(CStr(tBounds.Height), "Height")
                        .AddData(CStr(tBounds.Width), "Width")
                    End If
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Each of Top, Left, Height and Width is applied on its own, and only when strictly between 0
    ''' and the primary screen's height or width. On a 1920x1080 screen, a saved Left of 2000 and a
    ''' saved Top of 0 are both ignored while a Height of 600 is applied. The bounds are set before
    ''' the window state.
    ''' </summary>
    Private Sub LoadForm(vThread As TreeDBClass, vForm As Form)
        Dim tData As TreeDBClass
        Dim tScreenHeight As Integer
        Dim tScreenWidth As Integer

        With Screen.PrimaryScreen.Bounds
            tScreenHeight = .Height
        End With
        With Screen.PrimaryScreen.Bounds
            tScreenWidth = .Width
        End With

        With vThread
            If .Exists(vForm.Name) Then
                tData = .Thread(vForm.Name)
                '画面外に表示されない対策
                If CDbl(tData.DataValue("Top")) > 0 AndAlso CDbl(tData.DataValue("Top")) < tScreenHeight Then
                    vForm.Top = CInt(tData.DataValue("Top"))
                End If
                If CDbl(tData.DataValue("Left")) > 0 AndAlso CDbl(tData.DataValue("Left")) < tScreenWidth Then
                    vForm.Left = CInt(tData.DataValue("Left"))
                End If
                If CDbl(tData.DataValue("Height")) > 0 AndAlso CDbl(tData.DataValue("Height")) < tScreenHeight Then
                    vForm.Height = CInt(tData.DataValue("Height"))
                End If
                If CDbl(tData.DataValue("Width")) > 0 AndAlso CDbl(tData.DataValue("Width")) < tScreenWidth Then
                    vForm.Width = CInt(tData.DataValue("Width"))
                End If

                ' WindowState is applied only when stored as a plain string value; any name other
                ' than Maximized or Minimized gives Normal.
                If tData.Exists("WindowState") AndAlso tData.DataType("WindowState") = TreeDBClass.eDataType.StringData Then
                    Select Case CStr(tData.DataValue("WindowState"))
                        Case FormWindowState.Maximized.ToString
                            vForm.WindowState = FormWindowState.Maximized
                        Case FormWindowState.Minimized.ToString
                            vForm.WindowState = FormWindowState.Minimized
                        Case Else
                            vForm.WindowState = FormWindowState.Normal
                    End Select
                End If
            End If
        End With
    End Sub

#End Region

    ''' <summary>
    ''' グループ化するためのグループ作成(キーにコントロール名)
    ''' </summary>
    ''' <param name="vData"></param>
    ''' <param name="vContainer"></param>
    ''' <remarks></remarks>
    Private Sub SetGroupAllControlList(vData As DataClass, vContainer As Control.ControlCollection)
        ' Adds an entry for every supported control under vContainer, walking group boxes, panels,
        ' split containers and tab pages. Each entry stores the control's ToString under "Type";
        ' for a Control that text begins with its full type name, which CreateInitializeSource
        ' matches. SplitContainers are walked but not added, and the form is never in the
        ' collection.
        For Each tControl As Control In vContainer
            If TypeOf tControl Is TabControl Or TypeOf tControl Is Label Or
                TypeOf tControl Is TextBox Or TypeOf tControl Is NumericUpDown Or
                TypeOf tControl Is ComboBox Or TypeOf tControl Is ListBox Or
                TypeOf tControl Is CheckBox Or TypeOf tControl Is RadioButton Or
                TypeOf tControl Is ListView Or TypeOf tControl Is DataGridView Then
                vData.CreateThread(tControl.Name).AddData(tControl.ToString, "Type")
            End If
            If TypeOf tControl Is GroupBox Or TypeOf tControl Is SplitterPanel Or
                TypeOf tControl Is SplitContainer Or TypeOf tControl Is Panel Then
                SetGroupAllControlList(vData, tControl.Controls)
            End If
            If TypeOf tControl Is TabControl Then
                For Each tPage As TabPage In CType(tControl, TabControl).TabPages
                    SetGroupAllControlList(vData, tPage.Controls)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates the control's entry in vThread if needed and records vType as its "Type";
    ''' LoadComboAndListBox branches on this value, and SaveComboAndListBox writes "Type" again for
    ''' a CheckedListBox.
    ''' </summary>
    Private Sub PropertySet(vThread As TreeDBClass, vGroupName As String, vControl As Object,
                            vType As String)
        vThread.CreateThread(vControl.Name).AddData(vType, "Type")
    End Sub

#Region "ソース"

    ''' <summary>
    ''' Group names gathered across CreateInitializeSource calls, in call order, for the dispatch
    ''' block written by the last call; created on first use and never cleared.
    ''' </summary>
    Private mInitializeGroupNames As ArrayList

#Region "設定保存"

    ''' <summary>
    ''' Writes lines of VB source text to vFileName: a With block on vObjectName.Group(vGroupName)
    ''' holding one AddControlName line for each control that SetGroupAllControlList finds under
    ''' vContainer.
    ''' </summary>
    Sub CreateGrupingSource(vContainer As Control.ControlCollection, vFileName As String,
                            vGroupName As String, vObjectName As String)
        Dim tData As New DataClass
        SetGroupAllControlList(tData, vContainer)

        Dim FO As New FileStreamClass
        With tData
            FO.Data.Add("With " & vObjectName & ".Group(""" & vGroupName & """) Then")
            For Each tStr As String In .Key
                FO.Data.Add(vbTab & ".AddControlName(""" & tStr & """)")
            Next
            FO.Data.Add("End With")
        End With
        FO.Write(vFileName, True)
    End Sub

#End Region

#Region "初期化"

    ''' <summary>
    ''' 読込前のコントロールのクリアーあるいは初期化時にコントロールを空にするコード
    ''' </summary>
    ''' <param name="vContainer"></param>
    ''' <param name="vFileName"></param>
    ''' <remarks></remarks>
    Sub CreateInitializeSource(vContainer As Control.ControlCollection, vFileName As String,
                               vGroupName As String, Optional vLastFlag As Boolean = False)
        ' Generates a Sub named InitializeControlOn plus the group name that blanks each control
        ' found: empty Text for labels, text boxes and combo boxes, Clear for list boxes and list
        ' views, Checked False for check boxes and radio buttons. On the call with vLastFlag True
        ' it also writes a Select Case that calls the Sub of every group recorded so far.
        Dim tData As New DataClass
        If mInitializeGroupNames Is Nothing Then
            mInitializeGroupNames = New ArrayList
        End If
        SetGroupAllControlList(tData, vContainer)

        Dim FO As New FileStreamClass
        With tData
            FO.Data.Add("Private Sub InitializeControlOn" & vGroupName & "(ByVal vNode As TreeNode)")
            mInitializeGroupNames.Add(vGroupName)

            For Each tStr As String In .Key
                ' Each pattern is looked for within the control's ToString text; NumericUpDown,
                ' DataGridView, TabControl and CheckedListBox entries match none of them and get
                ' no line.
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.Label").Success Then
                    FO.Data.Add(vbTab & tStr & ".Text = """"")
                End If
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.TextBox").Success Then
                    FO.Data.Add(vbTab & tStr & ".Text = """"")
                End If
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.ComboBox").Success Then
                    FO.Data.Add(vbTab & tStr & ".Text = """"")
                End If
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.ListBox").Success Then
                    FO.Data.Add(vbTab & tStr & ".Clear")
                End If
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.CheckBox").Success Then
                    FO.Data.Add(vbTab & tStr & ".Checked = False")
                End If
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.RadioButton").Success Then
                    FO.Data.Add(vbTab & tStr & ".Checked = False")
                End If
                If Regex.Match(.Thread(tStr).DataValue("Type"), "System.Windows.Forms.ListView").Success Then
                    FO.Data.Add(vbTab & tStr & ".Clear")
                End If
            Next
            FO.Data.Add("End Sub")
        End With

        ' The dispatch lists every group added since this object was created, in call order,
        ' including repeats.
        If vLastFlag Then
            FO.Data.Add("'以下をeInitializePanelイベントに貼り付ける")
            FO.Data.Add("Select Case vName")
            For Each tGroup As String In mInitializeGroupNames
                FO.Data.Add(vbTab & "Case """ & tGroup & """")
                FO.Data.Add(vbTab & vbTab & "InitializeControlOn" & tGroup & "(vNode)")
            Next
            FO.Data.Add("End Select")
        End If

        FO.Write(vFileName, True)
    End Sub

#End Region

#End Region

#Region "カラムの存在を調べる"

    ''' <summary>
    ''' Compares each column's Text with vText and returns on the first match; LoadListView uses
    ''' this to choose between adding a column and updating one found by Name.
    ''' </summary>
    Private Function ExistsListViewColumnHeaderText(vListView As ListView, vText As String) As Boolean
        With vListView
            For Each tColumn As ColumnHeader In .Columns
                If tColumn.Text = vText Then
                    Return True
                End If
            Next
            Return False
        End With
    End Function

#End Region

#End Region

#End Region

End Class
