' Manages the settings form's watch-folder list, the checkboxes that enable or disable option
' panels, the log-file pickers, the rules for renaming tree nodes, and a developer tool that
' searches and replaces text values across the stored settings tree. A watch-folder row is built
' through a message object as a ListView item with the named subitems "File", "UnderFolder" and
' "FolderRegexp", and selecting a row reads those same keys back into the inputs. The tool section
' opens its own tree database, separate from the main settings, and registers its panels and node
' types on TreeView1. A search saves the tree, then walks mSetting recursively through AllNodeCall
' to fill gridToolReplaceSearchResult. The steps run in order: search enables the preview button,
' and preview enables the replace button after filling column 4 from column 3.
Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    '--ファイル検索-------------------------------------------------
    ''' <summary>
    ''' 監視フォルダ追加
    ''' </summary>
    Private Sub btnWatchFolderAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnWatchFolderAdd.Click
        ' ListViewにファイル検索フォルダを追加する
        Try
            ' The message object is bound to this form and builds the new row from what is
            ' registered under the "ファイル検索" category.
            With New MessageControlClass() With {
                .Form = Me
            }

                ' スケジュールに小メッセージクラスを追加する。
                Dim folderMessage As New ListViewMessage(livWatchFolder, "", ListViewMessage.eListSequence.Tail, -1)
                ' The row is appended at the tail of livWatchFolder, with index -1 passed for the
                ' position.
                folderMessage.NameOfMessage = "Folder"
                ' The object is registered under the category and the ListView's name, and the
                ' same pair is used to fetch it back below, so the subitems are set on that
                ' registered instance.
                .RegisterObject("ファイル検索", livWatchFolder.Name, folderMessage)

                With CType(.GetObject("ファイル検索", livWatchFolder.Name), ListViewMessage)
                    ' These subitem keys must match the ones read in
                    ' livWatchFolder_SelectedIndexChanged and the ones AllNodeCall looks for
                    ' ("File", "FolderRegexp").
                    .SetSubItemMessage("File", txtWatchFolderSearchFile.Text)
                    ' 下位フォルダを探すかどうか保存する
                    If chkWatchUnderFolder.Checked Then
                        ' The literal "する" is the only value the selection handler treats as
                        ' checked. Any other text reads back as unchecked.
                        .SetSubItemMessage("UnderFolder", "する")
                    Else
                        .SetSubItemMessage("UnderFolder", "しない")
                    End If
                    .SetSubItemMessage("FolderRegexp", txtWatchFolderRegexp.Text)
                End With

                ' The folder path is passed as the message text. The selection handler later reads
                ' the item's Text back into txtWatchFolder.
                .MessageOut(txtWatchFolder.Text, "ファイル検索", txtWatchFolder.Text)
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 監視フォルダ削除
    ''' </summary>
    Private Sub btnWatchFolderDel_Click(sender As System.Object, e As System.EventArgs) Handles btnWatchFolderDel.Click
        ' Each selected row is removed. With nothing selected, the loop does nothing.
        Try
            Dim listView As ListView = livWatchFolder
            For Each listViewItem As ListViewItem In listView.SelectedItems
                listView.Items.Remove(listViewItem)
            Next listViewItem
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 監視フォルダリストの項目を上へ移動する
    ''' </summary>
    Private Sub btnWatchFolderUp_Click(sender As System.Object, e As System.EventArgs) Handles btnWatchFolderUp.Click
        Try
            ' Reordering is delegated to the shared tree controller, and the Down button uses the
            ' same controller. Any exception goes to ErrorMessage.
            mTreeCtrl.ListViewItemUp(livWatchFolder)
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 監視フォルダリストの項目を下へ移動する
    ''' </summary>
    Private Sub btnWatchFolderDown_Click(sender As System.Object, e As System.EventArgs) Handles btnWatchFolderDown.Click
        Try
            mTreeCtrl.ListViewItemDown(livWatchFolder)
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ファイル検索フォルダを参照する
    ''' </summary>
    Private Sub btnWatchFolderRef_Click(sender As System.Object, e As System.EventArgs) Handles btnWatchFolderRef.Click
        Try
            ' Only an OK result overwrites txtWatchFolder. Cancelling keeps whatever path was
            ' already typed.
            Dim dialog As New FolderBrowserDialog
            '上部に表示する説明テキストを指定するには、Descriptionプロパティを設定します
            dialog.Description = "フォルダを指定してください。"
            'ルートとなるフォルダを取得または設定します
            dialog.RootFolder = Environment.SpecialFolder.Desktop
            '「新しいフォルダ」ボタンを表示するかどうかしますします、デフォルトはTrueです
            dialog.ShowNewFolderButton = True

            'ダイアログを表示する
            If dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' 「OK」 を選んだ場合、
                ' ダイアログで選択されたフォルダから、テキストへフルパスを表示
                txtWatchFolder.Text = dialog.SelectedPath
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 監視フォルダの設定を表示する
    ''' </summary>
    Private Sub livWatchFolder_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles livWatchFolder.SelectedIndexChanged
        Try
            With livWatchFolder
                ' With several rows selected, each one overwrites the inputs in turn, so the last
                ' selected item wins.
                For Each listViewItem As ListViewItem In .SelectedItems
                    txtWatchFolder.Text = listViewItem.Text
                    txtWatchFolderSearchFile.Text = listViewItem.SubItems("File").Text
                    ' 下位フォルダを探すかどうか
                    If listViewItem.SubItems("UnderFolder").Text = "する" Then
                        chkWatchUnderFolder.Checked = True
                    Else
                        chkWatchUnderFolder.Checked = False
                    End If
                    ' FolderRegexp is checked for presence. A row without it clears the box
                    ' instead of leaving the previous row's pattern shown.
                    If listViewItem.SubItems.ContainsKey("FolderRegexp") Then
                        txtWatchFolderRegexp.Text = listViewItem.SubItems("FolderRegexp").Text
                    Else
                        txtWatchFolderRegexp.Text = ""
                    End If
                Next
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub


    ' チェック欄にチェックされていたらその下の構成項目を使えるようにする
    ' または使えなくする
    Private Sub chkOpenCheck_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOpenCheck.CheckedChanged
        ' The panel's enabled state simply follows the checkbox, both on user clicks and when code
        ' sets Checked.
        If chkOpenCheck.Checked Then
            PanelOpenCheck.Enabled = True
        Else
            PanelOpenCheck.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' PanelSizeCheck follows chkSizeCheck in the same way. The confirmation dialog below can
    ''' uncheck the box, and this handler then disables the panel again.
    ''' </summary>
    Private Sub chkSizeCheck_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSizeCheck.CheckedChanged
        If chkSizeCheck.Checked Then
            PanelSizeCheck.Enabled = True
        Else
            PanelSizeCheck.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The user is asked only when the box is now checked, so unchecking is never confirmed.
    ''' Answering No unchecks the box, which disables PanelSizeCheck through CheckedChanged.
    ''' </summary>
    Private Sub SizeCheckConfirmDialog()
        If chkSizeCheck.Checked Then
            ' The "MsgBoxYesNo" category makes mMsg show a yes/no prompt and store the answer in
            ' MessageBoxResult, which is read next.
            mMsg.MessageOut("サイズチェックは通常は使用する必要がありません。" & Environment.NewLine _
            & Environment.NewLine _
            & "使用すると処理効率が低下します。" & Environment.NewLine & Environment.NewLine _
            & "マニュアルを参照して、この機能について十分に理解していますか？" & Environment.NewLine & Environment.NewLine _
            & "サイズチェックを有効にしてよろしいですか？", "MsgBoxYesNo", "")
            ' Setting Checked to the value it already has raises no CheckedChanged, so a Yes
            ' causes no further events.
            If mMsg.MessageBoxResult = MsgBoxResult.Yes Then
                chkSizeCheck.Checked = True
            Else
                chkSizeCheck.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both mouse release and the Space key lead to the confirmation, so toggling with the keyboard
    ''' is also checked.
    ''' </summary>
    Private Sub chkSizeCheck_MouseUp(sender As Object, e As MouseEventArgs) Handles chkSizeCheck.MouseUp
        SizeCheckConfirmDialog()
    End Sub

    Private Sub chkSizeCheck_KeyUp(sender As Object, e As KeyEventArgs) Handles chkSizeCheck.KeyUp
        ' Only Space triggers the dialog. Other ways of changing the state, including code, skip
        ' it.
        If e.KeyValue = Keys.Space Then
            SizeCheckConfirmDialog()
        End If
    End Sub


    ''' <summary>
    ''' DoNotEditName returns "True" or "False" as text, and CBool turns that into the decision.
    ''' "False" cancels the edit.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        Dim TheTreeView As TreeView = CType(sender, TreeView)
        If Not CBool(DoNotEditName(CType(TheTreeView.SelectedNode.Tag, String))) Then
            e.CancelEdit = True
        End If
        ' The tree's context menu is removed on every edit attempt, including cancelled ones.
        TreeView1.ContextMenuStrip = Nothing
    End Sub

    Private Sub TreeView1_KeyUp(sender As Object, e As KeyEventArgs) Handles TreeView1.KeyUp
        Try
            Dim TheTreeView As TreeView = CType(sender, TreeView)
            ' F2 is the only place LabelEdit is switched on. Renaming therefore starts only from a
            ' selected node whose tag allows it.
            If e.KeyCode = Keys.F2 Then
                With TheTreeView
                    If Not .SelectedNode Is Nothing AndAlso CBool(DoNotEditName(CType(.SelectedNode.Tag, String))) Then
                        .LabelEdit = True
                        .SelectedNode.BeginEdit()
                    End If
                End With
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A "True" result means the name may be edited. HomeType, ToolHomeType and ToolReplaceListType
    ''' return "False". Every other tag, including Nothing, falls to Case Else and returns "True".
    ''' </summary>
    Private Function DoNotEditName(ByVal aName As String) As String
        Select Case aName
            Case "HomeType"
                Return False.ToString
            Case "ToolHomeType", "ToolReplaceListType"
                Return False.ToString
            Case Else
                Return True.ToString
        End Select
    End Function


    ' 下位フォルダを探す場合に、変更できるようにする
    Private Sub chkWatchUnderFolder_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkWatchUnderFolder.CheckedChanged
        ' PanelFolderRegexp is usable only while subfolder search is checked.
        Me.PanelFolderRegexp.Enabled = Me.chkWatchUnderFolder.Checked
    End Sub

    ' ログファイル書くにチェックが入った場合書くか書かないか
    Private Sub chkWriteLog_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkWriteLog.CheckedChanged
        ' The log settings panel is enabled only while chkWriteLog is checked.
        Me.PanelScheduleLogSetting.Enabled = Me.chkWriteLog.Checked
    End Sub

    ''' <summary>
    ''' The maximum-file-count panel follows its checkbox in the same way.
    ''' </summary>
    Private Sub chkMaximumNumberOfFile_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMaximumNumberOfFile.CheckedChanged
        Me.PanelMaximumNumberOfFile.Enabled = Me.chkMaximumNumberOfFile.Checked
    End Sub



    ''' <summary>
    ''' 自動実行コマンド・処理順を変更したらタイトルのラベル思変える
    ''' </summary>
    Private Sub cmbTargetProc_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbTargetProc.SelectedIndexChanged
        ' The title label copies the combo's current text on each selection change.
        Me.lblTargetProc.Text = Me.cmbTargetProc.Text
    End Sub

    ''' <summary>
    ''' 共通のログファイルを書くファイルを指定する
    ''' </summary>
    Private Sub btnCommonRefLogFile_Click(sender As System.Object, e As System.EventArgs) Handles btnScheduleRefLogFile.Click
        Try
            ' "Log.txt" is used as the suggested name only when the text box is empty.
            LogFileDialog(Me.txtScheduleLogFile, "Log.txt")
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 共通のエラーログファイルを書く
    ''' </summary>
    Private Sub btnCommonRefErrLogFile_Click(sender As System.Object, e As System.EventArgs) Handles btnScheduleRefErrLogFile.Click
        Try
            ' "ErrorLog.txt" is the default name for the error log and goes through the same
            ' helper.
            LogFileDialog(Me.txtScheduleErrLogFile, "ErrorLog.txt")
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' When the box is empty, the dialog opens in a "Log" folder beside the ini file, which is
    ''' created first. For example, an ini at C:\cfg\a.ini gives C:\cfg\Log\Log.txt. When the box
    ''' has text, the name and folder are prefilled only if that folder exists.
    ''' </summary>
    Private Sub LogFileDialog(ByVal vTextBox As TextBox, ByVal vFileName As String)
        Using dialog As New SaveFileDialog
        With dialog
            If vTextBox.Text.Length = 0 Then
                ' CreateDirectory does nothing if the folder already exists, so repeated calls are
                ' harmless.
                .InitialDirectory = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(eDocArrangement2Lib.ModuleMain.gIni.IniFileName), "Log")
                System.IO.Directory.CreateDirectory(.InitialDirectory)
                .FileName = System.IO.Path.Combine(.InitialDirectory, vFileName)
            Else
                ' A bare name such as "Log.txt" has an empty directory part. Directory.Exists then
                ' returns False, so the dialog opens with no prefilled values.
                If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(vTextBox.Text)) Then
                    .FileName = System.IO.Path.GetFileName(vTextBox.Text)
                    .InitialDirectory = System.IO.Path.GetDirectoryName(vTextBox.Text)
                End If
            End If
            .Filter = "テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
            .FilterIndex = 1
        End With
        ' An empty result means the dialog was cancelled, and the text box keeps its old path.
        Dim selectedFile As String = SaveFile(dialog)
        If selectedFile.Length > 0 Then
            vTextBox.Text = selectedFile
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Shows the dialog with a fixed title and returns the chosen path, or an empty string for any
    ''' result other than OK.
    ''' </summary>
    Private Function SaveFile(ByVal vDialog As SaveFileDialog) As String
        With vDialog
            .Title = "出力するファイルを指定してください"
            'ダイアログを閉じる前に現在のディレクトリを復元するようにします
            .RestoreDirectory = True
            'ダイアログを表示します
            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Return .FileName
            Else
                Return ""
            End If
        End With
    End Function

    ''' <summary>
    ''' 出力ログファイルの最大数を超えた場合の動作を変更できるようにする
    ''' </summary>
    Private Sub rdoCommonLogCyclic_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoScheduleLogCyclic.CheckedChanged
        ' ログファイルの最大数を超えた場合の動作を選択することができます。
        Try
            ' Only rdoScheduleLogCyclic's event is handled. Because CheckedChanged fires on both
            ' check and uncheck, switching to Append also runs this code. The two If blocks then
            ' show either the maximum-count box or the append-type combo.
            If Me.rdoScheduleLogCyclic.Checked Then
                Me.txtScheduleLogCyclicMax.Visible = True
                Me.lblScheduleLogCyclicMax.Visible = True
                Me.cboScheduleLogAppendType.Visible = False
                Me.lblScheduleLogAppendType.Visible = False
            End If
            If Me.rdoScheduleLogAppend.Checked Then
                Me.txtScheduleLogCyclicMax.Visible = False
                Me.lblScheduleLogCyclicMax.Visible = False
                Me.cboScheduleLogAppendType.Visible = True
                Me.lblScheduleLogAppendType.Visible = True
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is ignored. Any non-null sender must be a ToolStripMenuItem, or the cast throws.
    ''' </summary>
    Private Sub MenuEnabled(ByVal aMenuSender As Object, ByVal aEnabled As Boolean)
        If Not aMenuSender Is Nothing Then
            CType(aMenuSender, ToolStripMenuItem).Enabled = aEnabled
        End If
    End Sub

#Region "開発者ツール"
    ''' <summary>
    ''' Declared WithEvents so that eInitializePanel reaches mTreeCtrlOfTool_eInitializePanel.
    ''' </summary>
    Private WithEvents mTreeCtrlOfTool As TreeAndPanelContorlForTreeDBClass

    Private Sub LoadToolSetting()
        ' Builds the per-user application-data path of the tool database file and stores it in
        ' gIni.IniFileNameInUsers before the database is opened.
        Dim iniFilePath As New IniFilePathClass()
        With iniFilePath
            .CompanyName = "BelvoRo"
            .ApplicationName = "eDocArrangement2"
            .IniFileName = "eDocArrangement2ScheduleTool.db"
            eDocArrangement2Lib.ModuleMain.gIni.IniFileNameInUsers = .GetUserAppDataIniFilePath()
        End With
        ' Opens the tool tree database at that per-user path, passing 65536 as the second
        ' argument.
        eDocArrangement2Lib.ModuleMain.gConfigTool = New TreeDBClass(eDocArrangement2Lib.ModuleMain.gIni.IniFileNameInUsers, 64 * 1024)
        '開発者ツールに渡したdatabaseクラスと、eDocArrangement2で使用するdatabaseクラスは別にしないと、noJournalModeや同時アクセスで問題がおこるため
        eDocArrangement2Lib.ModuleMain.gConfigTool.CloseTemporarily()
        ' mSettingTool refers to the same object as the global gConfigTool. A transaction is then
        ' started on it.
        mSettingTool = eDocArrangement2Lib.ModuleMain.gConfigTool
        mSettingTool?.BeginTransaction()
        ' Every node type registered below must match the panel tags, the RegisterNode types and
        ' the cases in mTreeCtrlOfTool_eInitializePanel.
        mTreeCtrlOfTool = New TreeAndPanelContorlForTreeDBClass(Me, TreeView1)
        mTreeCtrlOfTool.CreateControlSaveLoad(Me)
        With mTreeCtrlOfTool
            .RegisterPanel("ToolHomeType", Me.PanelToolHome)
            .RegisterPanel("ToolReplaceListType", Me.PanelToolReplaceList)
            .RegisterPanel("ToolReplaceType", Me.PanelToolReplace)
            .RegisterPanel("ToolFolderType", Me.PanelToolFolder)
            .FillAllPanel()

            ' The home and list types get groups with no controls. Only ToolReplaceType lists the
            ' controls that belong to its node.
            .Ctrl.Group("ToolHomeType")
            .Ctrl.Group("ToolReplaceListType")
            With .Ctrl.Group("ToolReplaceType")
                .AddControlName("tabToolReplace")
                .AddControlName("gridToolReplaceTargetPanel")
                .AddControlName("txtToolReplaceSearchString")
                .AddControlName("txtToolReplaceReplaceString")
                .AddControlName("gridToolReplaceSearchResult")
                .AddControlName("chkToolReplaceSearchRegexp")
                .AddControlName("txtToolReplaceTargetItemName")
            End With
            ' Both replace grids are marked with SaveRowsReadOnly.
            .Ctrl.AddDataGridViewOption("gridToolReplaceTargetPanel").SaveRowsReadOnly = True
            .Ctrl.AddDataGridViewOption("gridToolReplaceSearchResult").SaveRowsReadOnly = True
            .Ctrl.Group("ToolFolderType")
            ' Each node kind is registered with a name, its type tag and an icon key, with an
            ' empty final argument.
            .RegisterNode("ToolHome", "ToolHomeType", "eDocArrangementTool16", "")
            .RegisterNode("ToolReplaceList", "ToolReplaceListType", "SearchFile16", "")
            .RegisterNode("ToolReplace", "ToolReplaceType", "SearchFile16", "")
            .RegisterNode("ToolFolder", "ToolFolderType", "Folder16", "")
            .BaseKeyName = "Tool設定"
        End With
        ' Loads any saved tool tree in Add mode, starting at "ToolHome". This is skipped when no
        ' tool database exists.
        Dim tvsl2 As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing)
        If Not mSettingTool Is Nothing Then
            tvsl2.TreeData = mSettingTool
            tvsl2.Load(Nothing, TreeViewSaveLoadForTreeDBClass.eCreateMode.Add, False, "ToolHome")
        End If
        ' メイン設定があればメイン設定にある構成を読み込む。
        If TreeView1.Nodes!ToolHome Is Nothing Then
            ' If nothing was loaded (first run or no database), a default ToolHome node with one
            ' ToolReplaceList child is created, selected and expanded.
            With mTreeCtrlOfTool
                Dim ojb As TreeNode = .AddNode(TreeView1.Nodes, "ToolHome", "開発者ツール", "ToolHome")
                .AddNode(ojb.Nodes, "ToolReplaceList", "文字列検索・置換リスト", "ToolReplaceList")
                TreeView1.SelectedNode = ojb
                ojb.ExpandAll()
            End With
        End If

        ' The replace helper is given the main mSetting, not the tool database, so searches and
        ' replacements act on the main configuration.
        mAppToolReplaceFormCommon = New AppToolReplaceFormCommonClass(Me, mSetting, TreeView1, mTreeCtrl, mMsg)
    End Sub

    Private Sub mTreeCtrlOfTool_eInitializePanel(vName As String, vNode As TreeNode, vCurrentPath As TreeDBClass) Handles mTreeCtrlOfTool.eInitializePanel
        Try
            ' The home, list and folder types need no setup. Only ToolReplaceType initialises its
            ' controls for the node.
            Select Case vName
                Case "ToolHomeType", "ToolReplaceListType"
                Case "ToolReplaceType"
                    InitializeControlOnToolReplaceType(vNode)
                Case "ToolFolderType"
            End Select
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub gridToolReplaceSearchResult_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles gridToolReplaceSearchResult.CellMouseDown
        ' 右クリックされたとき、クリックした行を選択する
        Try
            ' A RowIndex of -1 is the column header and is skipped, so a right-click selects
            ' exactly one data row.
            If e.Button = MouseButtons.Right AndAlso 0 <= e.RowIndex Then
                gridToolReplaceSearchResult.ClearSelection()
                gridToolReplaceSearchResult.Rows(e.RowIndex).Selected = True
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnToolReplaceSearch_Click(sender As Object, e As EventArgs) Handles btnToolReplaceSearch.Click
        Try
            ' 現在の入力内容をＤＢに記録する。
            Dim tvsl2 As New TreeViewSaveLoadForTreeDBClass(TreeView1, Nothing) With {
                .TreeData = mSetting
            }
            ' The current tree under Home is saved into mSetting first, so the search sees edits
            ' that have not been stored yet.
            tvsl2.Save(TreeView1.Nodes!Home)

            If chkToolReplaceSearchRegexp.Checked Then
                ' ValidateRegex returns an empty string for a valid pattern. Otherwise its message
                ' is shown and the search stops before the grid is cleared.
                Dim todo = CommonLibClass.ValidateRegex(txtToolReplaceSearchString.Text)
                If todo <> "" Then
                    '問題発生
                    Dim message As New List(Of String)
                    message.Add("正規表現が正しくありません。")
                    message.Add(String.Format("{0}", todo))
                    message.Add(String.Format("[{0}]", txtToolReplaceSearchString.Text))
                    mMsg.MessageOut(String.Join(vbCrLf, message), "Err", "")
                    Return
                End If
            End If

            ' AllNodeCall is the visitor that fills the result grid for every string value it
            ' matches.
            Dim xAllNodeCall As New TreeDBClass.DelegateVisit(AddressOf AllNodeCall)

            ' Old results are cleared so that each search shows only the current matches.
            gridToolReplaceSearchResult.Rows.Clear()
            mSetting.Accept(xAllNodeCall)
            ' Preview becomes available only after a search has filled the grid.
            btnToolReplacePreview.Enabled = True
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    '全アイテムをチェックする
    Private Sub AllNodeCall(aData As TreeDBClass)
        ' A new delegate is made on each visit so that child threads can be passed back into this
        ' same method.
        Dim xAllNodeCall As New TreeDBClass.DelegateVisit(AddressOf AllNodeCall)
        With aData
            ' String keys are tested against three patterns, and Thread keys are recursed into, so
            ' the whole tree is visited depth-first.
            For Each xKeys In .Keys
                If .DataType(xKeys) = TreeDBClass.eDataType.StringData Then
                    ' 検索対象かどうかチェックする
                    If xKeys = "Type" AndAlso .DataValue(xKeys) = "TextBox" Then
                        '                        スケジュール名のときパスからスケジュール名をとってくる
                        Dim ScheduleHpath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)", RegexOptions.None)
                        ' A node whose Type is "TextBox" stores its value under "Text". The regex
                        ' removes the leading \root, for example "\root\Home\S1\txtA" becomes
                        ' "\Home\S1\txtA". mItemNameJP gives the display name and whether the item
                        ' is searchable. Unknown names show the raw name and are added as not
                        ' searchable.
                        Dim temp As Tuple(Of String, Boolean)
                        If mItemNameJP.ContainsKey(aData.Name) Then
                            temp = mItemNameJP.Item(aData.Name)
                        Else
                            temp = New Tuple(Of String, Boolean)(aData.Name, False)
                        End If

                        Dim ItemName As String = temp.Item1
                        Dim SearchOk As Boolean = temp.Item2
                        Dim ControlValue = .DataValue("Text")
                        Dim ToolRepaceType = mAppToolReplaceFormCommon.GetCurrentProcType(ScheduleHpath)
                        ' 追加
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(SearchOk, ItemName, GetScheduleName(ScheduleHpath), ControlValue, ToolRepaceType, ScheduleHpath)
                    End If
                    ' This matches a row's Text one level under livWatchFolder, that is, the
                    ' watch-folder path of each item, with the column headers left out. It is
                    ' always added as searchable.
                    If xKeys = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = "livWatchFolder" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        '                        スケジュール名のときパスからスケジュール名をとってくる
                        Dim ScheduleHpath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)", RegexOptions.None)
                        ' 追加
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "監視フォルダリストの監視フォルダ", GetScheduleName(ScheduleHpath), .DataValue(xKeys), "ScheduleType", ScheduleHpath)
                    End If
                    ' "File" and "FolderRegexp" are subitems, so they sit one level deeper, with
                    ' livWatchFolder as the great-grandparent. The label is chosen from the key.
                    If (xKeys = "File" OrElse xKeys = "FolderRegexp") AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = "livWatchFolder" Then
                        '                        スケジュール名のときパスからスケジュール名をとってくる
                        Dim ScheduleHpath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)", RegexOptions.None)
                        Dim FolderType As String = String.Empty
                        Select Case xKeys
                            Case "File"
                                FolderType = "ファイル"
                            Case "FolderRegexp"
                                FolderType = "対象フォルダ(正規表現)"
                        End Select
                        ' 追加
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "監視フォルダリストの" & FolderType, GetScheduleName(ScheduleHpath), .DataValue(xKeys), "ScheduleType", ScheduleHpath)
                    End If
                ' Thread entries are subtrees, and the same visitor continues inside them.
                ElseIf .DataType(xKeys) = TreeDBClass.eDataType.Thread Then
                    ' ディレクトリであればつっこむ
                    .Thread(xKeys).Accept(xAllNodeCall)
                End If
            Next
        End With
    End Sub

    'スケジュール名の取得
    Private Function GetScheduleName(ByVal aPath As String) As String
        ' The lazy pattern takes the first segment after \Home\. For "\Home\S1\Pnl\txt" this gives
        ' "S1". A path without a later backslash, or without \Home\, falls back to "共通設定".
        Const pattern = "\\Home\\(.+?)\\"
        Dim HomePath = CommonLibClass.GetStringWithRegEx(aPath, pattern, RegexOptions.None)
        If HomePath <> "" Then
            ' The Text of \Home\S1\ is combined with the node name. If they are equal, one is
            ' returned. If Text is empty, the node name is returned. Otherwise both are joined
            ' with a space.
            Dim home = mSetting.ThreadOfPath($"\Home\{HomePath}\").DataValue("Text")
            Dim SchedulName = mAppToolReplaceFormCommon.GetNodeName(aPath, "")
            If home = SchedulName Then
                Return home
            ElseIf home = "" Then
                Return SchedulName
            Else
                Return $"{home} {SchedulName}"
            End If
        Else
            Return "共通設定"
        End If
    End Function

    'プレビューボタンがクリックされた時
    Private Sub btnToolReplacePreview_Click(sender As Object, e As EventArgs) Handles btnToolReplacePreview.Click
        Try
            With gridToolReplaceSearchResult
                ' Column 0 holds the row's check state, column 3 the current value and column 4
                ' the preview result.
                For LL1 As Integer = 0 To .Rows.Count - 1
                    Dim SRC As String = CType(.Rows(LL1).Cells(3).Value, String)
                    ' Unchecked rows get an empty preview.
                    If .Rows(LL1).Cells(0).Value = True Then
                        ' 検索を利用しない設定だったら検索文字列に全てをいれる。
                        If txtToolReplaceSearchString.Text = "" Then
                            ' With an empty search string, the whole value is replaced by the
                            ' replacement text.
                            .Rows(LL1).Cells(4).Value = txtToolReplaceReplaceString.Text
                            ' 検索利用設定だったら、検索リンクの名前に検索文字列を置き換える
                        ElseIf chkToolReplaceSearchRegexp.Checked Then
                            '                           正規表現での置換
                            .Rows(LL1).Cells(4).Value = Regex.Replace(SRC, txtToolReplaceSearchString.Text, txtToolReplaceReplaceString.Text)
                        Else
                            '文字列置換
                            .Rows(LL1).Cells(4).Value = SRC.Replace(txtToolReplaceSearchString.Text, txtToolReplaceReplaceString.Text)
                        End If
                    Else
                        .Rows(LL1).Cells(4).Value = ""
                    End If
                Next
            End With
            ' Replacement is enabled only after a preview has filled column 4.
            btnToolReplaceReplace.Enabled = True
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region
End Class
