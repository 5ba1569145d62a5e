' Runs the search-and-replace tool window. It fills a grid of target process types and a grid of
' search results, then applies replacements to the TreeDBClass settings tree one result row at a
' time. AddGridToolReplaceTargetPanel records each process type's row in
' ToolReplaceTargetPanelIndex, and AddToolReplaceSearchResult reads that index to keep only items
' whose type is checked. Each Replace method renames a tree node and then calls UpdatePath, so
' that pending rows still holding the old path follow the rename. The constructor does not set the
' text boxes, check box and grids, so their properties must be assigned before any search, replace
' or menu handler runs.
Option Explicit On

Imports System.Text.RegularExpressions

Public Class AppToolReplaceFormCommonClass
  ''' <summary>ウィンドウ</summary>
  Private mForm As Form
  ''' <summary>設定</summary>
  Private mSetting As TreeDBClass
  ''' <summary>ツリービュー</summary>
  Private mTreeView As TreeView
  ''' <summary>ツリーコントロール</summary>
  Private WithEvents mTreeCtrl As TreeAndPanelContorlForTreeDBClass
  ''' <summary>メッセージコントロール</summary>
  Private WithEvents mMsg As MessageControlClass
  ''' <summary>メニュー</summary>
  Private mToolReplaceMenu As AppToolReplaceMenu
  ''' <summary>検索文字列テキストボックス</summary>
  Private mTextSearchString As TextBox
  ''' <summary>置換文字列テキストボックス</summary>
  Private mTextReplaceString As TextBox
  ''' <summary>対象項目名テキストボックス</summary>
  Private mTextTargetItemName As TextBox
  ''' <summary>正規表現チェックボックス</summary>
  Private mCheckSearchRegexp As CheckBox
  ''' <summary>検索結果グリッド</summary>
  Private mGridToolReplaceSearchResult As DataGridView
  ''' <summary>置換対象項目リスト</summary>
  Private mGridToolReplaceTargetPanel As DataGridView

  ''' <summary>検索文字列テキストボックス</summary>
  Public Property TextSearchString As TextBox
    Get
      Return mTextSearchString
    End Get
    Set(value As TextBox)
      mTextSearchString = value
    End Set
  End Property

  ''' <summary>
  ''' 置換文字列テキストボックス
  ''' </summary>
  Public Property TextReplaceString As TextBox
    Get
      Return mTextReplaceString
    End Get
    Set(value As TextBox)
      mTextReplaceString = value
    End Set
  End Property

  ''' <summary>
  ''' 対象項目名テキストボックス
  ''' </summary>
  Public Property TextTargetItemName As TextBox
    Get
      Return mTextTargetItemName
    End Get
    Set(value As TextBox)
      mTextTargetItemName = value
    End Set
  End Property

  ''' <summary>
  ''' 正規表現チェックボックス
  ''' </summary>
  Public Property CheckSearchRegexp As CheckBox
    Get
      Return mCheckSearchRegexp
    End Get
    Set(value As CheckBox)
      mCheckSearchRegexp = value
    End Set
  End Property

  ''' <summary>検索結果グリッド</summary>
  Public Property GridToolReplaceSearchResult As DataGridView
    Get
      Return mGridToolReplaceSearchResult
    End Get
    Set(value As DataGridView)
      mGridToolReplaceSearchResult = value
    End Set
  End Property

  ''' <summary>置換対象項目リスト</summary>
  Public Property GridToolReplaceTargetPanel As DataGridView
    Get
      Return mGridToolReplaceTargetPanel
    End Get
    Set(value As DataGridView)
      mGridToolReplaceTargetPanel = value
    End Set
  End Property

  ''' <summary>メニュー</summary>
  Public Property ToolReplaceMenu As AppToolReplaceMenu
    Get
      Return mToolReplaceMenu
    End Get
    Set(value As AppToolReplaceMenu)
      mToolReplaceMenu = value
    End Set
  End Property

  ''' <summary>置換対象プロセス種インデックス</summary>
  Private mToolReplaceTargetPanelIndex As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

  ''' <summary>置換対象プロセス種インデックス</summary>
  Public Property ToolReplaceTargetPanelIndex As Dictionary(Of String, Integer)
    Get
      ' Maps a process-type key to its row index in the target-panel grid;
      ' AddGridToolReplaceTargetPanel writes it and AddToolReplaceSearchResult reads it.
      Return mToolReplaceTargetPanelIndex
    End Get
    Set(value As Dictionary(Of String, Integer))
      mToolReplaceTargetPanelIndex = value
    End Set
  End Property

  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="aFrom">ウィンドウ</param>
  ''' <param name="aSetting">設定</param>
  ''' <param name="aTreeView">ツリービュー</param>
  ''' <param name="aTreeCtrl">ツリーコントロール</param>
  ''' <param name="aMsg">メッセージコントロール</param>
  Public Sub New(
    ByVal aFrom As Form,
    ByVal aSetting As TreeDBClass,
    ByVal aTreeView As TreeView,
    ByVal aTreeCtrl As TreeAndPanelContorlForTreeDBClass,
    ByVal aMsg As MessageControlClass
  )
    ' Only the collaborators are stored here; the grid and input controls arrive later through the
    ' public properties.
    mForm = aFrom
    mSetting = aSetting
    mTreeView = aTreeView
    mTreeCtrl = aTreeCtrl
    mMsg = aMsg
  End Sub

  ''' <summary>
  ''' プロセス種右クリックでコンテキストメニュー表示
  ''' </summary>
  Public Sub CreateContextMenuOfToolReplacePanelTypeMenu()
    Dim del As BaseContextMenuClass.dClick
    del = New BaseContextMenuClass.dClick(AddressOf ContextMenuOfToolReplacePanelTypeMenu_Click)
    ' Each call builds a new menu and overwrites mToolReplaceMenu, so the property holds only the
    ' menu created last.
    mToolReplaceMenu = New AppToolReplaceMenu(mForm)
    With mToolReplaceMenu
      .MenuItemClear()
      .AddCustomMenuOfPanelType(del)
    End With
  End Sub

  ''' <summary>
  ''' 検索結果右クリックでコンテキストメニュー表示
  ''' </summary>
  Public Sub CreateContextMenuOfToolReplaceSearchResultMenu()
    Dim del As BaseContextMenuClass.dClick
    del = New BaseContextMenuClass.dClick(AddressOf ContextMenuOfToolReplaceSearchResultMenu_Click)
    mToolReplaceMenu = New AppToolReplaceMenu(mForm)
    With mToolReplaceMenu
      .MenuItemClear()
      .AddCustomMenuOfSearchResult(del)
    End With
  End Sub

  ''' <summary>
  ''' コンテキストメニュークリックイベント
  ''' </summary>
  ''' <param name="sender">イベント発生</param>
  ''' <param name="e">発生イベント</param>
  Private Sub ContextMenuOfToolReplaceSearchResultMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    Try
      ' The clicked item stays disabled while its action runs, which blocks a second click, and
      ' MenuEnabled turns it back on afterwards.
      DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Enabled = False
      ' Tag is read late-bound; the strings match the names given to AddMenu in
      ' AppToolReplaceMenu, and an unknown tag does nothing.
      Select Case sender.tag
        Case "AllCheck"
          'すべてをチェックする
          GridToolReplaceSearchResult.CommitEdit(DataGridViewDataErrorContexts.Commit)
          For i As Integer = 0 To GridToolReplaceSearchResult.Rows.Count - 1
            ' Read-only rows were added with aChecked False and marked as not replaceable, so they
            ' stay unchecked.
            If GridToolReplaceSearchResult.Rows(i).ReadOnly = False Then GridToolReplaceSearchResult.Rows(i).Cells(0).Value = True
          Next
          ' Reloads the current cell's editor so it shows the value set in code.
          GridToolReplaceSearchResult.RefreshEdit()
        Case "AllUnCheck"
          'すべてのチェックをはずす
          GridToolReplaceSearchResult.CommitEdit(DataGridViewDataErrorContexts.Commit)
          For i As Integer = 0 To GridToolReplaceSearchResult.Rows.Count - 1
            If GridToolReplaceSearchResult.Rows(i).ReadOnly = False Then GridToolReplaceSearchResult.Rows(i).Cells(0).Value = False
          Next
          GridToolReplaceSearchResult.RefreshEdit()
        Case "DispProc"
          ' Column 6 holds the tree path; GetCurrentProcPath turns it into the path of the nearest
          ' tagged ancestor, which is the node to show.
          Dim path As String = GetCurrentProcPath(CStr(GridToolReplaceSearchResult.SelectedRows(0).Cells(6).Value))
          If path <> "" Then
            mTreeView.SelectedNode = mTreeCtrl.GetNodeFromPath(path)
            mTreeView.Focus()
          Else
            mMsg.MessageOut("処理ノードが見つかりません。", "Err", "")
          End If
        Case "Preview"
          Dim form As FormSearchReplacePreview = New FormSearchReplacePreview
          ' Shows columns 3 and 4; for password rows column 3 holds the mask, not the real value.
          form.SearchString = CStr(GridToolReplaceSearchResult.SelectedRows(0).Cells(3).Value)
          form.ReplaceString = CStr(GridToolReplaceSearchResult.SelectedRows(0).Cells(4).Value)
          form.ShowDialog()
          form.Dispose()
      End Select
      ' Runs on both the normal and the error path, so the item is always enabled again.
      MenuEnabled(sender, True)
    Catch ex As System.Exception
      ErrorMessage(ex)
      MenuEnabled(sender, True)
    End Try
  End Sub

  ''' <summary>
  ''' コンテキストメニュークリックイベント
  ''' </summary>
  ''' <param name="sender">イベント発生</param>
  ''' <param name="e">発生イベント</param>
  Private Sub ContextMenuOfToolReplacePanelTypeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    Try
      DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Enabled = False
      Select Case sender.tag
        Case "AllCheck"
          'すべてをチェックする
          GridToolReplaceTargetPanel.CommitEdit(DataGridViewDataErrorContexts.Commit)
          For i As Integer = 0 To GridToolReplaceTargetPanel.Rows.Count - 1
            ' Unlike the search-result grid, no rows are read-only here, so every type row is set.
            GridToolReplaceTargetPanel.Rows(i).Cells(0).Value = True
          Next
          GridToolReplaceTargetPanel.RefreshEdit()
        Case "AllUnCheck"
          'すべてのチェックをはずす
          GridToolReplaceTargetPanel.CommitEdit(DataGridViewDataErrorContexts.Commit)
          For i As Integer = 0 To GridToolReplaceTargetPanel.Rows.Count - 1
            GridToolReplaceTargetPanel.Rows(i).Cells(0).Value = False
          Next
          GridToolReplaceTargetPanel.RefreshEdit()
      End Select
      MenuEnabled(sender, True)
    Catch ex As System.Exception
      ErrorMessage(ex)
    End Try
  End Sub


  ''' <summary>
  ''' ノード名を取得する
  ''' </summary>
  ''' <param name="aPath">ディレクトリパス</param>
  ''' <param name="aType">タイプ</param>
  ''' <returns>処理名</returns>
  Public Function GetNodeName(ByVal aPath As String, Optional ByVal aType As String = "") As String
    ' Walks upward from the node at aPath and returns the Text of the first ancestor that has a
    ' Tag. If aType is given, tagged ancestors with a different Tag are skipped. Example: a parent
    ' with no Tag and a grandparent with Tag "T" and Text "N" gives "N" for aType "" or "T", while
    ' aType "U" keeps climbing and yields "" at the root.
    Dim data As TreeDBClass = mSetting.ThreadOfPath(aPath)
    ' The loop moves to the parent before testing, so the starting node's own Tag never counts.
    While data.Parent IsNot Nothing
      data = data.Parent
      If data.Exists("Tag") Then
        If aType <> "" Then
          If aType = data.DataValue("Tag") Then
            Return data.DataValue("Text")
          End If
        Else
          Return data.DataValue("Text")
        End If
      End If
    End While
    Return ""
  End Function

  ''' <summary>
  ''' 現在の処理タイプを取得する
  ''' </summary>
  ''' <param name="aPath">ディレクトリパス</param>
  ''' <returns>処理タイプ</returns>
  Public Function GetCurrentProcType(ByVal aPath As String) As String
    ' Same upward walk as GetNodeName, but it returns the Tag of the nearest tagged ancestor.
    Dim data As TreeDBClass = mSetting.ThreadOfPath(aPath)
    While data.Parent IsNot Nothing
      data = data.Parent
      If data.Exists("Tag") Then
        Return data.DataValue("Tag")
      End If
    End While
    Return ""
  End Function

  ''' <summary>
  ''' 現在の処理パスを取得する
  ''' </summary>
  ''' <param name="aPath">ディレクトリパス</param>
  ''' <returns>処理パス</returns>
  Public Function GetCurrentProcPath(ByVal aPath As String) As String
    ' The existence check lets a stale path from the grid give "" and the not-found message
    ' instead of walking from a missing node.
    If mSetting.ExistsOfPath(aPath) = False Then
      Return ""
    End If
    Dim data As TreeDBClass = mSetting.ThreadOfPath(aPath)
    While data.Parent IsNot Nothing
      data = data.Parent
      If data.Exists("Tag") Then
        Return data.CurrentPath
      End If
    End While
    Return ""
  End Function

  '置換可能な場合は置換した文字列をセットする
  Public Sub ReplaceKeyPartOfItemWithKeyAndValueAsKeyInListView(ByVal aIndex As Integer)
    ' Replaces the leading part of a node name: the first sValue.Length characters are swapped for
    ' the replacement. Columns used are 3 (search), 4 (replacement), 5 (status) and 6 (node path).
    With GridToolReplaceSearchResult
      Dim pPath As String = CStr(.Rows(aIndex).Cells(6).Value)
      Dim sValue As String = CStr(.Rows(aIndex).Cells(3).Value)
      Dim rValue As String = CStr(.Rows(aIndex).Cells(4).Value)
      ' An empty replacement is refused and only the status column changes.
      If rValue = "" Then
        .Rows(aIndex).Cells(5).Value = "置換不可(空文字)"
        Return
      End If
      Dim sPath As String = pPath
      Dim sName As String = mSetting.ThreadOfPath(sPath).Name
      ' Example: sName "ABC_1", sValue "ABC", rValue "XYZ" gives removeName "_1" and rName
      ' "XYZ_1". The code relies on sName being at least sValue.Length long.
      Dim removeName As String = sName.Substring(sValue.Length, sName.Length - sValue.Length)
      Dim rName As String = rValue & removeName
      Dim data As TreeDBClass = mSetting.ThreadOfPath(sPath).Parent
      ' A sibling with the new name already present blocks the rename, so no two children share a
      ' key.
      If data.Exists(rName) Then
        .Rows(aIndex).Cells(5).Value = "置換不可(重複)"
      Else
        Dim path As String
        Dim replacePath As String
        ' The old path must be taken before ReplaceKey, because afterwards Thread(sName) no longer
        ' names this node; the pattern keeps what follows a leading \root.
        path = CommonLibClass.GetStringWithRegEx(data.Thread(sName).CurrentPath, "^\\root(.+)", RegexOptions.None)
        data.ReplaceKey(sName, rName)
        replacePath = CommonLibClass.GetStringWithRegEx(data.Thread(rName).CurrentPath, "^\\root(.+)", RegexOptions.None)
        ' Rewrites the stored paths of other pending rows that point at or under the renamed node.
        UpdatePath(path, replacePath)
        data.Thread(rName).AddData(rValue, "Text")
        'サブアイテムの表示を変える
        Dim subData As TreeDBClass = data.Thread(rName).Thread("SubItem")
        ' The SubItem child keeps an entry keyed by the node's own name, so it is renamed to match
        ' and given the new text.
        subData.ReplaceKey(sName, rName)
        subData.AddData(rValue, rName)
        .Rows(aIndex).Cells(5).Value = "置換済み"
      End If
    End With
  End Sub

  '置換可能な場合は置換した文字列をセットする
  Public Sub ReplaceValuePartOfItemWithKeyAndValueAsKeyInListView(ByVal aIndex As Integer, ByVal aItemName As String)
    With GridToolReplaceSearchResult
      Dim pPath As String = CStr(.Rows(aIndex).Cells(6).Value)
      Dim sValue As String = CStr(.Rows(aIndex).Cells(3).Value)
      Dim rValue As String = CStr(.Rows(aIndex).Cells(4).Value)
      If rValue = "" Then
        .Rows(aIndex).Cells(5).Value = "置換不可(空文字)"
        Return
      End If
      ' The row path ends in a SubItem segment; the pattern captures what comes before it, which
      ' is the item node whose name is changed.
      Dim sPath As String = CommonLibClass.GetStringWithRegEx(pPath, "(.+)SubItem\\$", RegexOptions.None)
      Dim sName As String = mSetting.ThreadOfPath(sPath).Name
      ' Replaces the trailing part of the name: for example, sName "Item_old", sValue "old",
      ' rValue "new" gives "Item_new".
      Dim replaceName As String = sName.Substring(0, sName.Length - sValue.Length) & rValue
      Dim data As TreeDBClass = mSetting.ThreadOfPath(sPath).Parent
      If data.Exists(replaceName) Then
        .Rows(aIndex).Cells(5).Value = "置換不可(重複)"
      Else
        Dim path As String
        Dim rpath As String
        ' Same order as the key replacement: the old path is taken before ReplaceKey, the new path
        ' after it, and then other rows are updated.
        path = CommonLibClass.GetStringWithRegEx(data.Thread(sName).CurrentPath, "^\\root(.+)", RegexOptions.None)
        data.ReplaceKey(sName, replaceName)
        rpath = CommonLibClass.GetStringWithRegEx(data.Thread(replaceName).CurrentPath, "^\\root(.+)", RegexOptions.None)
        UpdatePath(path, rpath)
        'サブアイテムのタイプの中身を変える
        Dim SubData As TreeDBClass = data.Thread(replaceName).Thread("SubItem")
        SubData.ReplaceKey(sName, replaceName)
        ' Unlike the key replacement, the new value is stored under the entry named aItemName, not
        ' under the new name.
        SubData.AddData(rValue, aItemName)
        .Rows(aIndex).Cells(5).Value = "置換済み"
      End If
    End With
  End Sub

  '置換可能な場合は置換した文字列をセットする
  Public Sub ReplaceKeyForKeyAndValue(ByVal aIndex As Integer)
    ' Replaces the whole node name with the replacement key rather than only a prefix or suffix;
    ' the duplicate and empty checks and the path update work as in the other two Replace methods.
    With GridToolReplaceSearchResult
      Dim pPath As String = CStr(.Rows(aIndex).Cells(6).Value)
      Dim sKey As String = CStr(.Rows(aIndex).Cells(3).Value)
      Dim rKey As String = CStr(.Rows(aIndex).Cells(4).Value)
      If rKey = "" Then
        .Rows(aIndex).Cells(5).Value = "置換不可(空文字)"
        Return
      End If
      Dim sPath As String = pPath
      Dim sName As String = mSetting.ThreadOfPath(sPath).Name
      Dim rName As String = rKey
      Dim data As TreeDBClass = mSetting.ThreadOfPath(sPath).Parent
      If data.Exists(rName) Then
        .Rows(aIndex).Cells(5).Value = "置換不可(重複)"
      Else
        Dim path As String
        Dim replacePath As String
        path = CommonLibClass.GetStringWithRegEx(data.Thread(sName).CurrentPath, "^\\root(.+)", RegexOptions.None)
        data.ReplaceKey(sName, rName)
        replacePath = CommonLibClass.GetStringWithRegEx(data.Thread(rName).CurrentPath, "^\\root(.+)", RegexOptions.None)
        UpdatePath(path, replacePath)
        data.Thread(rName).AddData(rKey, "Text")
        'サブアイテムの表示を変える
        Dim subData As TreeDBClass = data.Thread(rName).Thread("SubItem")
        subData.ReplaceKey(sName, rName)
        subData.AddData(rKey, rName)
        .Rows(aIndex).Cells(5).Value = "置換済み"
      End If
    End With
  End Sub

  ''' <summary>
  ''' パスを置換する
  ''' </summary>
  ''' <param name="aPath">パス</param>
  ''' <param name="aReplacePath">置換パス</param>
  Public Sub UpdatePath(ByVal aPath As String, ByVal aReplacePath As String)
    With mGridToolReplaceSearchResult
      ' Only checked rows with an empty status are rewritten, so rows already replaced or refused
      ' keep their recorded paths.
      For lp As Integer = 0 To .Rows.Count - 1
        If .Rows(lp).Cells(0).Value = True Then
          If .Rows(lp).Cells(5).Value = "" Then
            Dim path As String = CStr(.Rows(lp).Cells(6).Value)
            If path.IndexOf(aPath) <> -1 Then
              ' String.Replace changes every occurrence. Example: aPath "\A\old", aReplacePath
              ' "\A\new" and row path "\root\A\old\SubItem\" give "\root\A\new\SubItem\".
              .Rows(lp).Cells(6).Value = path.Replace(aPath, aReplacePath)
            End If
          End If
        End If
      Next
    End With
  End Sub

  ''' <summary>
  ''' ツール置換ウィンドウの検索結果リストに項目を追加する
  ''' </summary>
  ''' <param name="aChecked">チャックボックス</param>
  ''' <param name="aItemNameJp">置換対象項目名</param>
  ''' <param name="aBatchName">一括名</param>
  ''' <param name="aValue">項目値</param>
  ''' <param name="aProcType">プロセス種</param>
  ''' <param name="aPath">ディレクトリパス</param>
  Public Sub AddToolReplaceSearchResult(aChecked As Boolean, aItemNameJp As String, aBatchName As String, aValue As String, aProcType As String, aPath As String)
    ' A result is added only if its process type was registered by AddGridToolReplaceTargetPanel,
    ' its row index is in range, and that row's checkbox is on.
    If mToolReplaceTargetPanelIndex.ContainsKey(aProcType) Then
      Dim index As Integer = mToolReplaceTargetPanelIndex.Item(aProcType)
      If index >= 0 AndAlso mGridToolReplaceTargetPanel.Rows.Count > index Then
        '処理がチェックされていたなら
        'チェックされていた処理を検索対象とする
        If mGridToolReplaceTargetPanel.Rows(index).Cells(0).Value <> False Then
          '項目名に置換対象項目名が含まれるか確認する
          If mTextTargetItemName.Text = "" OrElse aItemNameJp.IndexOf(mTextTargetItemName.Text) <> -1 Then
            '値に検索文字が含まれるか確認する
            If mTextSearchString.Text <> "" Then
              ' With the regex box checked, the search text is used as a pattern; otherwise a
              ' plain substring test is done. An empty search text lets every value through.
              If mCheckSearchRegexp.Checked Then
                If System.Text.RegularExpressions.Regex.IsMatch(aValue, mTextSearchString.Text) = False Then
                  Return
                End If
              ElseIf aValue.IndexOf(mTextSearchString.Text) = -1 Then
                Return
              End If
            End If
            '値に検索文字を含んでいれば、置換対象に追加する
            With mGridToolReplaceSearchResult '置換対象に追加
              .Rows.Add()
              .Rows(.Rows.Count - 1).Cells(0).Value = aChecked                   'チェックボックス
              .Rows(.Rows.Count - 1).Cells(1).Value = aItemNameJp             '項目名
              .Rows(.Rows.Count - 1).Cells(2).Value = aBatchName              '一括名
              .Rows(.Rows.Count - 1).Cells(3).Value = aValue                  '項目値
              .Rows(.Rows.Count - 1).Cells(6).Value = aPath                   'パス
              ' Rows passed in unchecked become read-only and are marked not replaceable, so the
              ' check-all menu skips them.
              .Rows(.Rows.Count - 1).ReadOnly = Not aChecked
              If aChecked = False Then
                .Rows(.Rows.Count - 1).Cells(5).Value = "置換不可"
              End If
              ' The value column is masked for password items after the row is filled; the grid
              ' does not keep the real value.
              If aItemNameJp = "パスワード" Then
                .Rows(.Rows.Count - 1).Cells(3).Value = "******"
              End If
            End With
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' 置換対象パネルリストに項目を追加する
  ''' </summary>
  ''' <param name="aKey">キー</param>
  ''' <param name="aName">名前</param>
  Public Sub AddGridToolReplaceTargetPanel(ByVal aKey As String, ByVal aName As String)
    With mGridToolReplaceTargetPanel
      .Rows.Add()
      ' New types start checked, so they take part in the search by default.
      .Rows(.Rows.Count - 1).Cells(0).Value = True         '置換対象
      .Rows(.Rows.Count - 1).Cells(1).Value = aName        '種類
      .Rows(.Rows.Count - 1).Cells(2).Value = aKey         'キー
      If aKey = "SequentialNumberListType" OrElse
         aKey = "SequentialNumberType" OrElse
         aKey = "DatabaseListType" OrElse
         aKey = "DatabaseType" Then
        ' These four types start unchecked and must be checked by hand to be searched.
        .Rows(.Rows.Count - 1).Cells(0).Value = False
      End If
      ' The last row added for a key wins, so a repeated key points at its newest row.
      mToolReplaceTargetPanelIndex(aKey) = .Rows.Count - 1
    End With
  End Sub

  ''' <summary>コンテキストメニュークリック</summary>
  ''' <param name="aMenuSender">クリックされたメニュー</param>
  ''' <param name="aEnabled">メニューを有効にするかのフラグ</param>
  Private Sub MenuEnabled(ByVal aMenuSender As Object, ByVal aEnabled As Boolean)
    ' A null sender is ignored; any other sender must be a ToolStripMenuItem or the cast throws.
    If aMenuSender IsNot Nothing Then
      DirectCast(aMenuSender, System.Windows.Forms.ToolStripMenuItem).Enabled = aEnabled
    End If
  End Sub

  ''' <summary>
  ''' エラーメッセージ
  ''' </summary>
  ''' <param name="ex">例外</param>
  Public Sub ErrorMessage(ByVal ex As Exception)
    ' The stack trace follows the message after a blank line, in an exclamation-style box.
    MsgBox(ex.Message & Environment.NewLine & Environment.NewLine & ex.StackTrace.ToString, MsgBoxStyle.Exclamation)
  End Sub

End Class

''' <summary>
''' 置換ツール専用メニュー
''' </summary>
Public Class AppToolReplaceMenu
  Inherits BaseContextMenuClass

  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="aForm">親フォーム</param>
  Public Sub New(ByVal aForm As Form)
    ' The base class supplies mContextMenuStrip, AddMenu and AddSeparator used by both menu
    ' builders.
    MyBase.New(aForm)
  End Sub

  ''' <summary>
  ''' 置換対象パネルに表示されているプロセス種に右クリック時のメニュー定義
  ''' </summary>
  ''' <param name="pClick">メニュークリック呼び出し元</param>
  Public Sub AddCustomMenuOfPanelType(ByVal pClick As BaseContextMenuClass.dClick)
    ' Builds the type-list menu with check-all and uncheck-all items, whose tags are handled by
    ' ContextMenuOfToolReplacePanelTypeMenu_Click.
    With mContextMenuStrip
      AddMenu(pClick, .Items, "AllCheck", "全てチェックする(&C)", "AllCheck", "", Keys.None, True)
      AddMenu(pClick, .Items, "AllUnCheck", "全てチェックをはずす(&U)", "AllUnCheck", "", Keys.None, True)
    End With
  End Sub

  ''' <summary>
  ''' 検索結果に右クリック時のメニュー定義
  ''' </summary>
  ''' <param name="pClick">メニュークリック呼び出し元</param>
  Public Sub AddCustomMenuOfSearchResult(ByVal pClick As BaseContextMenuClass.dClick)
    With mContextMenuStrip
      AddMenu(pClick, .Items, "AllCheck", "全てチェックする(&C)", "AllCheck", "", Keys.None, True)
      AddMenu(pClick, .Items, "AllUnCheck", "全てチェックをはずす(&U)", "AllUnCheck", "", Keys.None, True)
      ' The separator splits the check commands from the jump-to-settings and preview commands.
      AddSeparator(Nothing, "")
      AddMenu(pClick, .Items, "DispProc", "設定画面に移動する(&M)", "DispProc", "", Keys.None, True)
      AddMenu(pClick, .Items, "Preview", "検索・置換プレビュー画面を表示する(&P)", "Preview", "", Keys.None, True)
    End With
  End Sub

End Class
