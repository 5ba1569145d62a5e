' Drives the common, global-data and log tabs of the configuration form.
' InitializeControlOnHomeType resets these controls to defaults and then calls two change handlers
' directly, so that visibility and saved log settings are applied on top of the defaults. Global
' data entries are rows of livGlobalDataList with sub-items named "MultiLine" and "String". Add,
' update, delete, move, copy and paste all work on those rows. Copy and paste pass through a
' temporary file written by SvWriter and read by SvReader, so clipboard text has the same field
' format in both directions. Context menus are rebuilt on selection and mouse-up and attached to
' whichever list view raised the event, and livLocalDataList shares these handlers.
Option Explicit On

Imports System.IO
Imports eDocArrangement2.ModuleMain
Imports eDocArrangement2.ModuleMainLib
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

#Region "Param & Declare"

    Friend WithEvents btnCommonReferTemporaryFolder As Button

    ''' <summary>
    ''' The menu most recently built by CreateContextMenuOfGlobalData, shared by both list views;
    ''' its IsShowing flag keeps selection changes from replacing it while it is open.
    ''' </summary>
    Private mContextMenuOfGlobalDataList As AppGlobalDataMenuClass

    ''' <summary>
    ''' Shows or hides the parameter-log tab page to follow the write-log check box.
    ''' </summary>
    Private mTabPageManager As TabPageManagerClass

    ''' <summary>
    ''' Settings tree; this file reads only its "Home" thread, when the write-log check box changes.
    ''' </summary>
    Private mSetting As TreeDBClass

    Friend WithEvents ImageList1 As ImageList

#End Region

#Region "TabCommon"
    ''' <summary>
    ''' vNode is not used in the body. Order matters: the log radio buttons are set before their
    ''' handler is called, and chkCommonWriteLog_CheckedChanged runs last, after every log control
    ''' holds its default, so saved Home values can then overlay them.
    ''' </summary>
    Private Sub InitializeControlOnHomeType(ByVal vNode As TreeNode)
        chkCommonNotListClearBeforeSearch.Checked = False
        chkCommonIconDisable.Checked = False
        chkCommonWriteLog.Checked = False
        chkCommonReplaceYen.Checked = False
        txtCommonTemporaryFolder.Text = ""

        ' Key and Value are the same text, so SelectedValue "500" picks the entry displayed as
        ' 500.
        Dim lList As New ArrayList
        With lList
            .Add(New KeyValuePair(Of String, String)("100", "100"))
            .Add(New KeyValuePair(Of String, String)("500", "500"))
            .Add(New KeyValuePair(Of String, String)("1000", "1000"))
            .Add(New KeyValuePair(Of String, String)("5000", "5000"))
            .Add(New KeyValuePair(Of String, String)("10000", "10000"))
        End With
        ' ValueMember is "Key", so SelectedValue is matched against keys; it is set after
        ' DataSource so the binding has items to search.
        With cboCommonLogMaxLine
            .DataSource = lList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "500"
        End With

        ' Clear drops both items and columns before they are rebuilt. CopyGlobalDataItem reads
        ' sub-items 1 and 2 by position, so this column order (name, line kind, string) must stay
        ' as it is.
        With livGlobalDataList
            .Clear()
            Dim lColumn As ColumnHeader
            lColumn = .Columns.Add("名前")
            lColumn.Name = "Name"
            lColumn.Width = 160
            lColumn.TextAlign = HorizontalAlignment.Left
            lColumn = .Columns.Add("行")
            lColumn.Name = "MultiLine"
            lColumn.Width = 80
            lColumn.TextAlign = HorizontalAlignment.Left
            lColumn = .Columns.Add("文字列")
            lColumn.Name = "String"
            lColumn.Width = 200
            lColumn.TextAlign = HorizontalAlignment.Left
        End With
        txtGlobalDataName.Text = ""
        chkGlobalDataMultiLine.Checked = False
        txtGlobalDataString.Text = ""

        ' The cyclic maximum gets a value even though append mode is chosen, so switching to
        ' cyclic later shows 500 rather than an empty box.
        txtCommonLogCyclicMax.Text = "500"
        rdoCommonLogCyclic.Checked = False
        rdoCommonLogAppend.Checked = True
        ' The handler ignores sender and e, so Nothing is acceptable; with append checked it hides
        ' the cyclic controls and shows the append-type combo.
        rdoCommonLogCyclic_CheckedChanged(Nothing, Nothing)
        txtCommonErrLogFile.Text = ""
        txtCommonLogFile.Text = ""

        Dim lCombo As New ComboBoxClass(cboCommonLogCharSet)
        lCombo.AddItem("SJIS")
        lCombo.AddItem("UTF-8")
        ' Selects "SJIS" by value from the two items just added.
        lCombo.BindData("SJIS", ComboBoxClass.SelectType.selectedValue)

        lList = New ArrayList
        With lList
            .Add(New KeyValuePair(Of String, String)("Day", "日単位"))
            .Add(New KeyValuePair(Of String, String)("Month", "月単位"))
            .Add(New KeyValuePair(Of String, String)("Year", "年単位"))
        End With
        With cboCommonLogAppendType
            .DataSource = lList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .SelectedValue = "Day"
        End With

        ' With the check box now cleared, this hides the log tab, and if "Home" exists it reloads
        ' the seven log controls from the saved "HomeType" group, replacing the defaults set
        ' above.
        chkCommonWriteLog_CheckedChanged(Nothing, Nothing)

        tabCommon.Refresh()
    End Sub

    Private Sub tabCommon_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabCommon.SelectedIndexChanged
        If tabCommon.SelectedTab IsNot Nothing Then
            Select Case tabCommon.SelectedTab.Name
                Case "tabCommonDbTable"
                    If IO.File.Exists(txtDatabaseUserDbPath.Text) Then
                    End If
            End Select
        End If
    End Sub

    Private Sub tabCommonMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabCommonMain.Resize
        tabCommonMain.Refresh()
    End Sub

    Private Sub tabCommonLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabCommonLog.Resize
        tabCommonLog.Refresh()
    End Sub

    ''' <summary>
    ''' Runs on every check change and also when called directly with Nothing arguments. Tab
    ''' visibility always follows the box. The reload looks up the listed control names only inside
    ''' tabCommonLog's controls, so a control moved to another tab would no longer be filled.
    ''' Failures go to ErrorMessage rather than up to the caller.
    ''' </summary>
    Private Sub chkCommonWriteLog_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCommonWriteLog.CheckedChanged
        Try
            mTabPageManager.ChangeTabPageVisible(eTabPageOfConfig.ParameterlogTab, chkCommonWriteLog.Checked)

            If mSetting.Exists("Home") Then
                Dim lCtrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)
                With lCtrlSaveLoad.Group("HomeType")
                    .AddControlName("cboCommonLogAppendType")
                    .AddControlName("txtCommonLogCyclicMax")
                    .AddControlName("rdoCommonLogCyclic")
                    .AddControlName("rdoCommonLogAppend")
                    .AddControlName("txtCommonErrLogFile")
                    .AddControlName("txtCommonLogFile")
                    .AddControlName("cboCommonLogCharSet")
                End With
                lCtrlSaveLoad.Load(mSetting.Thread("Home"), "HomeType", Me.tabCommonLog.Controls)
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "TabUI"
    ''' <summary>
    ''' Copies the selected row into the edit fields. With several rows selected, the loop leaves
    ''' the last one's values. Only the marker "複数行" checks the box; any other text, including "1行",
    ''' clears it, and that change raises chkGlobalDataMultiLine_CheckedChanged, which reshapes the
    ''' text box.
    ''' </summary>
    Private Sub livGlobalDataList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles livGlobalDataList.SelectedIndexChanged
        Try
            With livGlobalDataList
                For Each lMember As ListViewItem In .SelectedItems
                    txtGlobalDataName.Text = lMember.Text
                    txtGlobalDataString.Text = lMember.SubItems.Item("String").Text
                    If lMember.SubItems.Item("MultiLine").Text = "複数行" Then
                        chkGlobalDataMultiLine.Checked = True
                    Else
                        chkGlobalDataMultiLine.Checked = False
                    End If
                Next
            End With
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A multi-line box gets a vertical scroll bar; a single-line box has none.
    ''' </summary>
    Private Sub chkGlobalDataMultiLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGlobalDataMultiLine.CheckedChanged
        txtGlobalDataString.Multiline = chkGlobalDataMultiLine.Checked
        If txtGlobalDataString.Multiline Then
            txtGlobalDataString.ScrollBars = ScrollBars.Vertical
        Else
            txtGlobalDataString.ScrollBars = ScrollBars.None
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both buttons and tells them apart only by caption: "追加" (add) requires a
    ''' name not yet used as an item key, and "変更" (update) requires an existing one. Renaming
    ''' either caption would bypass its check. An empty name is rejected for both before any other
    ''' check.
    ''' </summary>
    Private Sub btnGlobalDataAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGlobalDataAdd.Click, btnGlobalDataUpdate.Click
        Try
            Dim lMsg As New MessageControlClass

            If txtGlobalDataName.Text = "" Then
                mMsg.MessageOut("名前を入力してください。", "Err", "")
                Return
            End If

            If (CType(sender, Button).Text = "追加") Then
                If livGlobalDataList.Items.ContainsKey(txtGlobalDataName.Text) Then
                    mMsg.MessageOut("既に使用されている名前です。", "Err", "")
                    Return
                End If
            End If

            If (CType(sender, Button).Text = "変更") Then
                If livGlobalDataList.Items.ContainsKey(txtGlobalDataName.Text) = False Then
                    mMsg.MessageOut("名前が見つかりません。追加してください。", "Err", "")
                    Return
                End If
            End If

            ' A ListViewMessage bound to the list is registered under the group "GlobalData" with
            ' tail placement. Its sub-item messages carry the line-kind marker and the string, and
            ' MessageOut then writes the row, passing the entered name both as the text and as the
            ' key.
            lMsg.Form = Me
            With lMsg
                .RegisterObject("GlobalData", livGlobalDataList.Name, _
                                New ListViewMessage(livGlobalDataList, "", ListViewMessage.eListSequence.Tail, -1) With {.NameOfMessage = "Name"})
                With CType(.GetObject("GlobalData", livGlobalDataList.Name), ListViewMessage)
                    If chkGlobalDataMultiLine.Checked Then
                        ' These two markers are the only values the selection handler and the
                        ' paste validation accept for the line kind.
                        .SetSubItemMessage("MultiLine", "複数行")
                    Else
                        .SetSubItemMessage("MultiLine", "1行")
                    End If
                    .SetSubItemMessage("String", txtGlobalDataString.Text)
                End With
                .MessageOut(txtGlobalDataName.Text, "GlobalData", txtGlobalDataName.Text)
            End With

        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Also called with Nothing arguments from the context menu's delete entry, so it must not
    ''' depend on sender or e.
    ''' </summary>
    Private Sub btnGlobalDataDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGlobalDataDelete.Click
        Try
            With livGlobalDataList
                For Each lMember As ListViewItem In .SelectedItems
                    .Items.Remove(lMember)
                Next
            End With
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnGlobalDataListUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGlobalDataListUp.Click
        Try
            ' mTreeCtrl moves the list's selected item up by one position; any exception is shown
            ' through ErrorMessage.
            mTreeCtrl.ListViewItemUp(livGlobalDataList)
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnGlobalDataListDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGlobalDataListDown.Click
        Try
            mTreeCtrl.ListViewItemDown(livGlobalDataList)
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "TabLog"
    ''' <summary>
    ''' Reads both radio buttons rather than the sender, which lets InitializeControlOnHomeType call
    ''' it with Nothing. Cyclic mode shows the maximum-line box and hides the append-type combo;
    ''' append mode does the reverse.
    ''' </summary>
    Private Sub rdoCommonLogCyclic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoCommonLogCyclic.CheckedChanged
        Try
            If rdoCommonLogCyclic.Checked Then
                txtCommonLogCyclicMax.Visible = True
                lblCommonLogCyclicMax.Visible = True
                cboCommonLogAppendType.Visible = False
                lblCommonLogAppendType.Visible = False
            End If
            If rdoCommonLogAppend.Checked Then
                txtCommonLogCyclicMax.Visible = False
                lblCommonLogCyclicMax.Visible = False
                cboCommonLogAppendType.Visible = True
                lblCommonLogAppendType.Visible = True
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnCommonRefLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommonRefLogFile.Click
        Try
            LogFileDialog(txtCommonLogFile, "Log.txt")
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnCommonRefErrLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommonRefErrLogFile.Click
        Try
            LogFileDialog(txtCommonErrLogFile, "ErrorLog.txt")
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds a save dialog from the text box. When the box is empty, the dialog starts in a "Log"
    ''' folder beside the ini file, creating it if needed, with vFileName as the default name. When
    ''' the box names a file in an existing folder, it starts there with that file name; otherwise
    ''' no start path is set. The text box changes only when SaveFile returns a non-empty string.
    ''' </summary>
    Private Sub LogFileDialog(ByVal vTextBox As TextBox, ByVal vFileName As String)
        Dim dialog As New SaveFileDialog()

        With dialog
            If vTextBox.Text.Length = 0 Then
                .InitialDirectory = Path.Combine(Path.GetDirectoryName(gIni.IniFileName), "Log")
                Directory.CreateDirectory(.InitialDirectory)
                .FileName = Path.Combine(.InitialDirectory, vFileName)
            Else
                If Directory.Exists(Path.GetDirectoryName(vTextBox.Text)) = True Then
                    .FileName = Path.GetFileName(vTextBox.Text)
                    .InitialDirectory = Path.GetDirectoryName(vTextBox.Text)
                End If
            End If
            .Filter = "テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
            .FilterIndex = 1
        End With

        Dim ret As String = SaveFile(dialog)
        If ret.Length > 0 Then
            vTextBox.Text = ret
        End If
    End Sub

    ''' <summary>
    ''' Starts the folder browser at the current temporary folder, if one is set. The text box is
    ''' replaced only after OK with a non-empty path.
    ''' </summary>
    Private Sub btnCommonReferTemporaryFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommonReferTemporaryFolder.Click
        Dim dialog As New FolderBrowserDialogEx
        Try
            With dialog
                .Description = "一時フォルダを指定してください。"
                .RootFolder = System.Environment.SpecialFolder.Desktop
                If Not String.IsNullOrEmpty(txtCommonTemporaryFolder.Text) Then
                    .SelectedPath = txtCommonTemporaryFolder.Text
                End If
                .ShowNewFolderButton = True
                If .ShowDialog(Me) = DialogResult.OK Then
                    If Not String.IsNullOrEmpty(.SelectedPath) Then
                        txtCommonTemporaryFolder.Text = .SelectedPath
                    End If
                End If
            End With
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "ListView Context Menu"
    ''' <summary>
    ''' Handles both list views. The menu is rebuilt only when none exists or the current one is
    ''' closed, so an open menu is not swapped out underneath the user. Or evaluates both sides, but
    ''' the right side repeats the null test before AndAlso, so a missing menu causes no exception.
    ''' Events that leave nothing selected keep the current menu.
    ''' </summary>
    Private Sub livGlobalDataList_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles livLocalDataList.ItemSelectionChanged, livGlobalDataList.ItemSelectionChanged
        Try
            Dim lListView As ListView = CType(sender, ListView)
            If (mContextMenuOfGlobalDataList Is Nothing) Or ((mContextMenuOfGlobalDataList IsNot Nothing) AndAlso (mContextMenuOfGlobalDataList.IsShowing = False)) Then
                If lListView.SelectedItems.Count > 0 Then
                    CreateContextMenuOfGlobalData(e, lListView)
                    If mContextMenuOfGlobalDataList IsNot Nothing Then
                        lListView.ContextMenuStrip = mContextMenuOfGlobalDataList.ContextMenuStrip
                    Else
                        lListView.ContextMenuStrip = Nothing
                    End If
                    lListView.Focus()
                End If
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty list gets the reduced menu, built with no selection data, so paste is still
    ''' offered. In a non-empty list, a click on blank space detaches the menu and clears the
    ''' selection, so no item actions appear there.
    ''' </summary>
    Private Sub livGlobalDataList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles livLocalDataList.MouseUp, livGlobalDataList.MouseUp
        Try
            Dim lListView As ListView = CType(sender, ListView)
            If lListView.Items.Count = 0 Then
                CreateContextMenuOfGlobalData(Nothing, lListView)
                If mContextMenuOfGlobalDataList IsNot Nothing Then
                    lListView.ContextMenuStrip = mContextMenuOfGlobalDataList.ContextMenuStrip
                Else
                    lListView.ContextMenuStrip = Nothing
                End If
            Else
                If lListView.GetItemAt(e.X, e.Y) Is Nothing Then
                    lListView.ContextMenuStrip = Nothing
                    lListView.SelectedItems.Clear()
                End If
            End If
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The click handler is chosen by the list view's name, and any other name leaves lClick as
    ''' Nothing. A new menu replaces the field on every call, and an empty list gets the variant
    ''' built by AddCustomMenuOfGlobalDataNothing.
    ''' </summary>
    Private Sub CreateContextMenuOfGlobalData(ByVal aItems As System.Windows.Forms.ListViewItemSelectionChangedEventArgs, ByVal aListView As ListView)
        Dim lClick As BaseContextMenuClass.dClick = Nothing
        If aListView.Name = "livGlobalDataList" Then
            lClick = AddressOf ContextMenuOfGlobalDataList_Click
        ElseIf aListView.Name = "livLocalDataList" Then
            lClick = AddressOf ContextMenuOfLocalDataList_Click
        End If
        mContextMenuOfGlobalDataList = New AppGlobalDataMenuClass(Me, aItems, Me.ImageList1)
        With mContextMenuOfGlobalDataList
            .MenuItemClear()
            If aListView.Items.Count = 0 Then
                .AddCustomMenuOfGlobalDataNothing(lClick)
            Else
                .AddCustomMenuOfGlobalData(lClick)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The clicked entry is disabled while its action runs and re-enabled through MenuEnabled after
    ''' each recognised tag. sender.tag is resolved at run time through late binding. Deletion
    ''' reuses the delete button's handler, so only selected rows are removed.
    ''' </summary>
    Private Sub ContextMenuOfGlobalDataList_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CType(sender, ToolStripMenuItem).Enabled = False
            Select Case sender.tag
                Case "CopyGlobalData"
                    CopyGlobalDataItem(livGlobalDataList)
                    MenuEnabled(sender, True)
                Case "DeleteGlobalData"
                    btnGlobalDataDelete_Click(Nothing, Nothing)
                    MenuEnabled(sender, True)
                Case "PasteOverRideGlobalData"
                    PasteOverRideGlobalDataItem("GlobalDataItemCopy", livGlobalDataList)
                    MenuEnabled(sender, True)
                Case "PastePreviousGlobalData"
                    PasteGlobalDataItem(eListLocation.PreviousNode, livGlobalDataList)
                    MenuEnabled(sender, True)
                Case "PasteNextGlobalData"
                    PasteGlobalDataItem(eListLocation.NextNode, livGlobalDataList)
                    MenuEnabled(sender, True)
            End Select
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the global-list handler for livLocalDataList, routing deletion to
    ''' btnLocalDataDelete_Click. The tags and the clipboard format are the same, so rows copied
    ''' from one list can be pasted into the other.
    ''' </summary>
    Private Sub ContextMenuOfLocalDataList_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CType(sender, ToolStripMenuItem).Enabled = False
            Select Case sender.tag
                Case "CopyGlobalData"
                    CopyGlobalDataItem(livLocalDataList)
                    MenuEnabled(sender, True)
                Case "DeleteGlobalData"
                    btnLocalDataDelete_Click(Nothing, Nothing)
                    MenuEnabled(sender, True)
                Case "PasteOverRideGlobalData"
                    PasteOverRideGlobalDataItem("GlobalDataItemCopy", livLocalDataList)
                    MenuEnabled(sender, True)
                Case "PastePreviousGlobalData"
                    PasteGlobalDataItem(eListLocation.PreviousNode, livLocalDataList)
                    MenuEnabled(sender, True)
                Case "PasteNextGlobalData"
                    PasteGlobalDataItem(eListLocation.NextNode, livLocalDataList)
                    MenuEnabled(sender, True)
            End Select
        Catch ex As Exception
            Call ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each selected row becomes one record of three fields (name, line kind, string) written by
    ''' SvWriter in UTF-8 without a BOM. The file is then read back whole onto the clipboard, so the
    ''' clipboard holds exactly the format SvReader parses when pasting. For example, a row "A",
    ''' "1行", "x" becomes one record of those three fields. The temporary file is deleted in
    ''' Finally, and a failed delete is ignored.
    ''' </summary>
    Private Sub CopyGlobalDataItem(ByVal aListView As ListView)
        Dim lTmpFile As String = Path.GetTempFileName()
        Try
            Using lStream As SvWriter = New SvWriter(lTmpFile, False, New System.Text.UTF8Encoding(False))
                For Each lMember As ListViewItem In aListView.SelectedItems
                    lStream.WriteLineSv((New List(Of String) From {lMember.Text, lMember.SubItems(1).Text, lMember.SubItems(2).Text}).ToArray())
                Next
            End Using
            Using lStreamReader As StreamReader = New StreamReader(lTmpFile, New System.Text.UTF8Encoding(False))
                System.Windows.Forms.Clipboard.SetText(lStreamReader.ReadToEnd())
            End Using
        Catch ex As Exception
        Finally
            Try
                File.Delete(lTmpFile)
            Catch
            End Try
        End Try
    End Sub

    Private Sub PasteOverRideGlobalDataItem(ByVal aName As String, ByVal aListView As ListView)
        Dim lTmpFile As String = Path.GetTempFileName()
        Try
            Using lStream As StreamWriter = New StreamWriter(lTmpFile, False, New System.Text.UTF8Encoding(False))
                lStream.Write(System.Windows.Forms.Clipboard.GetText())
            End Using

            Using lStream As SvReader = New SvReader(lTmpFile, New System.Text.UTF8Encoding(False))
                Dim lNumber As Integer = 1
                While (Not lStream.EndOfStream)
                    Dim lBuf() As String = lStream.ReadLineSv()
                    If (lBuf.Length < 3) Then
                        mMsg.MessageOut(String.Format("{0}行目: 項目数が足りません。項目は 名前、行、文字列 の3つです。", lNumber), "Err", "")
                        Return
                    End If

                    Dim lName As String = lBuf(0)
                    Dim lLine As String = lBuf(1)
                    Dim lString As String = lBuf(2)

                    ' The line kind must be one of the two markers that the add/update handler
                    ' writes.
                    If (lLine <> "1行") AndAlso (lLine <> "複数行") Then
                        mMsg.MessageOut(String.Format("{0}行目: 行に使用できない値が設定されています。行は 1行、複数行 何れかです。", lNumber), "Err", "")
                        Return
                    End If

                    lNumber += 1
                End While

                ' Rewinds the underlying stream so the second pass rereads the same records, which
                ' have now all been validated.
                lStream.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)

                While (Not lStream.EndOfStream)
                    Dim lBuf As String() = lStream.ReadLineSv()
                    ' After validation no short record can remain, so this skip is only a guard.
                    If (lBuf.Length < 3) Then
                        Continue While
                    End If
                    Dim lName As String = lBuf(0)
                    Dim lLine As String = lBuf(1)
                    Dim lString As String = lBuf(2)

                    ' Existing names keep their position and get new line-kind and string values.
                    ' New names are appended at the end of the list.
                    If aListView.Items.ContainsKey(lName) Then
                        Dim lListViewItem As ListViewItem = aListView.Items(lName)
                        lListViewItem.SubItems("MultiLine").Text = lLine
                        lListViewItem.SubItems("String").Text = lString
                    Else
                        Dim lListViewItem As ListViewItem = New ListViewItem(lName)
                        lListViewItem.SubItems(0).Name = lName
                        ' The sub-items are named so that lookups such as SubItems("MultiLine") in
                        ' the selection handler find them.
                        lListViewItem.SubItems.Add(lLine).Name = "MultiLine"
                        lListViewItem.SubItems.Add(lString).Name = "String"
                        aListView.Items.Add(lListViewItem)
                    End If
                End While
            End Using
        Catch ex As Exception
            Call ErrorMessage(ex)
        Finally
            Try
                File.Delete(lTmpFile)
            Catch
            End Try
        End Try
    End Sub
#End Region

End Class
