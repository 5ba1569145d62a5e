Option Explicit On
Option Strict On

Imports System.Reflection
Imports System.IO
Imports System.Text
Imports BelvoRo
Imports BelvoRo.Data
Imports BelvoRo.Text
Imports BelvoRo.QrUtility

''' <summary>
''' Apart from the config tree and the loaded schema, the class keeps no state between calls. Every
''' lookup starts from the config tree's "Home" thread, so the TreeDBClass passed in must already
''' contain it, with BatchList and the other list threads beneath it.
''' </summary>
Public Class ConfigManagerClass
    ''' <summary>
    ''' The configuration tree that every export reads and every import writes. GetHomeNode,
    ''' GetBatchList and GetListNode all start here, and the transactions around each write are
    ''' opened, committed and rolled back on this object.
    ''' </summary>
    Private mConfig As TreeDBClass
    ''' <summary>
    ''' The parsed schema root in the form JsonClass.Data returns it, so JObj must be applied before
    ''' properties can be read. Nothing means no schema was loaded: the import methods reject that
    ''' with InvalidOperationException, and ValidateBatchJson reports it as an error.
    ''' LoadScheduleSchema overwrites this field.
    ''' </summary>
    Private mSchemaData As DataClass ' schema.json のデータ
    ''' <summary>
    ''' Embedded resource name read by LoadScheduleSchema and GetEmbeddedScheduleSchemaJson through
    ''' ReadEmbeddedResource.
    ''' </summary>
    Private Const SCHEDULE_SCHEMA_RESOURCE As String = "eDocArrangement2Lib.eDocArrangement2Schedule_schema.json"

    ''' <summary>
    ''' A supplied schema path is used only when the file exists. A Nothing path, or a path to a
    ''' missing file, falls back to the embedded schema. Errors thrown while reading a file that
    ''' does exist are not caught here and leave the constructor, whereas the embedded route
    ''' swallows its failures.
    ''' </summary>
    Public Sub New(ByVal vConfig As TreeDBClass, Optional ByVal vSchemaPath As String = Nothing)
        mConfig = vConfig

        ' schema.json の読み込み
        If vSchemaPath IsNot Nothing AndAlso File.Exists(vSchemaPath) Then
            Dim vSchemaFileInfo As New JsonClass
            vSchemaFileInfo.ReadFile(vSchemaPath)
            ' Data is stored as the raw parsed value, not unwrapped; each reader applies JObj
            ' itself.
            mSchemaData = vSchemaFileInfo.Data
        Else
            ' 指定がなければ埋め込みリソースから読み込み
            LoadSchemaFromResource()
        End If
    End Sub

    ''' <summary>
    ''' 埋め込みリソースから schema.json を読み込む
    ''' </summary>
    Private Sub LoadSchemaFromResource()
        ' Any failure while reading or parsing is swallowed and leaves mSchemaData as it was,
        ' which is Nothing when called from the constructor. The problem then appears later as the
        ' "schema not loaded" error rather than at construction time.
        Try
            Dim vJson As String = ReadEmbeddedSchema()
            ' A missing resource yields Nothing and an empty one yields "". Both are skipped, so
            ' Parse is never given empty text.
            If Not String.IsNullOrEmpty(vJson) Then
                Dim vJsonClass As New JsonClass
                vJsonClass.Parse(vJson)
                mSchemaData = vJsonClass.Data
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 埋め込みリソースから schema.json のテキストを読み込みます
    ''' </summary>
    Private Shared Function ReadEmbeddedSchema() As String
        ' Reads the main schema resource from the assembly that contains this class.
        ' GetManifestResourceStream returns Nothing for a name that is not embedded; that case is
        ' passed back as Nothing instead of raising an exception.
        Dim vAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim vResourceName As String = "eDocArrangement2Lib.eDocArrangement2_schema.json"
        Using vStream As Stream = vAssembly.GetManifestResourceStream(vResourceName)
            If vStream Is Nothing Then
                Return Nothing
            End If
            ' The resource bytes are decoded as UTF-8, which also covers the Japanese text the
            ' schema contains.
            Using vReader As New StreamReader(vStream, Encoding.UTF8)
                Return vReader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' 埋め込みリソースから schema.json の JSON テキストを取得します（デバッグ用）
    ''' </summary>
    ''' <returns>JSON テキスト。取得に失敗した場合は Nothing</returns>
    Public Shared Function GetEmbeddedSchemaJson() As String
        ' Exceptions from opening or reading the stream are turned into Nothing, so a caller
        ' checks only one failure value.
        Try
            Return ReadEmbeddedSchema()
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' バッチ一覧を取得する（フォルダ階層をインデント付きで表示）
    ''' </summary>
    Public Function ListBatches() As List(Of String)
        ' Starts at BatchList with an empty indent and returns one display line per batch or
        ' folder, in the tree's key order.
        Dim vResult As New List(Of String)
        Dim vBatchList As TreeDBClass = GetBatchList()
        ListBatchesSub(vBatchList, vResult, "")
        Return vResult
    End Function

    ''' <summary>
    ''' Only thread children with a Tag entry are considered. A BatchType node adds its Text at the
    ''' current indent. A FolderType node adds "[Folder] " plus its Text and then recurses with two
    ''' extra spaces. Example: folder "F" holding batch "B" gives "[Folder] F" followed by "  B".
    ''' Any other tag is neither listed nor descended into, so the step nodes inside a batch never
    ''' appear.
    ''' </summary>
    Private Sub ListBatchesSub(ByVal vParent As TreeDBClass, ByVal vResult As List(Of String), ByVal vIndent As String)
        For Each vKey As String In vParent.Keys
            If vParent.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vNode As TreeDBClass = vParent.Thread(vKey)
                If vNode.Exists("Tag") Then
                    Dim vTag As String = vNode.DataValue("Tag")
                    Dim vText As String = vNode.DataValue("Text")
                    If vTag = "BatchType" Then
                        vResult.Add(vIndent & vText)
                    ElseIf vTag = "FolderType" Then
                        vResult.Add(vIndent & "[Folder] " & vText)
                        '再帰的にフォルダ内を表示
                        ListBatchesSub(vNode, vResult, vIndent & "  ")
                    End If
                End If
            End If
        Next
    End Sub

    ' ============================================================
    ' Export
    ' ============================================================

    ''' <summary>
    ''' バッチまたはフォルダを JSON 文字列にエクスポートする
    ''' tag="BatchType"（バッチ）または tag="FolderType"（フォルダ）に対応
    ''' </summary>
    ''' <param name="vBatchName">バッチまたはフォルダ名</param>
    ''' <returns>JSON文字列</returns>
    Public Function ExportBatch(vBatchName As String) As String
        ' Export requires a match; an unknown name throws ArgumentException before any text is
        ' built.
        Dim vBatchList As TreeDBClass = GetBatchList()

        ' The match is by display Text, not by key. It accepts either a batch or a folder and
        ' searches depth-first through folders, so when two nodes share a name the first one in
        ' key order is exported.
        Dim vNodeThread As TreeDBClass = FindNodeByTextAnyBatchTag(vBatchList, vBatchName)
        If vNodeThread Is Nothing Then
            Throw New ArgumentException("バッチまたはフォルダ '" & vBatchName & "' が見つかりません")
        End If

        '親フォルダ名を取得
        Dim vParentName As String = FindParentFolderName(vBatchList, vBatchName)

        ' The JSON is written by hand with two-space indents and a single space after each colon.
        ' ReplaceJsonControlValue depends on that exact `"name": ` form when it rewrites exported
        ' text.
        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        vSb.AppendLine("  ""type"": ""eDocArrangement2Config"",")
        If vParentName IsNot Nothing Then
            vSb.AppendLine("  ""parent"": " & JsonEscapeString(vParentName) & ",")
        End If
        vSb.Append("  ""tree"": ")
        ' The node object starts on the same line as "tree": because the caller writes the indent
        ' before the brace. ExportNodeToJson never ends with a newline, which is why one is
        ' appended right after it.
        ExportNodeToJson(vNodeThread, vSb, "  ")
        vSb.AppendLine()
        vSb.AppendLine("}")

        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' ノードを再帰的にJSON出力する
    ''' </summary>
    Private Sub ExportNodeToJson(ByVal vNode As TreeDBClass, ByVal vSb As StringBuilder, ByVal vIndent As String)
        ' Writes one node object and recurses into its child nodes. The caller has already written
        ' the indentation before the opening brace. The closing brace is left without a newline,
        ' so the caller can follow it with "," or nothing. vIndent is the indentation of the brace
        ' lines; properties get two more spaces and array elements four more.
        Dim vTag As String = vNode.DataValue("Tag")
        Dim vText As String = vNode.DataValue("Text")
        Dim vImageKey As String = vNode.DataValue("ImageKey")
        Dim vSelectedImageKey As String = vNode.DataValue("SelectedImageKey")

        vSb.AppendLine("{")
        ' "key" is the thread name in the tree, not the display text. ImportNodeRecursive reuses
        ' it as the new thread name when that name is still free under the target parent.
        vSb.AppendLine(vIndent & "  ""key"": " & JsonEscapeString(vNode.Name) & ",")
        vSb.AppendLine(vIndent & "  ""text"": " & JsonEscapeString(vText) & ",")
        vSb.AppendLine(vIndent & "  ""tag"": " & JsonEscapeString(vTag) & ",")
        vSb.AppendLine(vIndent & "  ""imageKey"": " & JsonEscapeString(vImageKey) & ",")
        vSb.AppendLine(vIndent & "  ""selectedImageKey"": " & JsonEscapeString(vSelectedImageKey) & ",")
        '  コントロール情報
        vSb.Append(vIndent & "  ""controls"": ")
        ' Control values are read from a child thread named after the node's Tag. A "BatchType"
        ' node, for example, keeps its controls in its "BatchType" thread.
        ExportControlsToJson(vNode, vTag, vSb, vIndent & "  ")
        vSb.AppendLine(",")

        '  子ノードの取得
        Dim vChildNodes As New List(Of TreeDBClass)
        ' Only threads flagged ThreadType = "Node" count as children. That excludes the control
        ' thread read just above and any other helper threads from the "children" array.
        For Each vKey As String In vNode.Keys
            If vNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vNode.Thread(vKey)
                If vChild.Exists("ThreadType") AndAlso vChild.DataValue("ThreadType") = "Node" Then
                    vChildNodes.Add(vChild)
                End If
            End If
        Next

        vSb.Append(vIndent & "  ""children"": [")
        ' An empty child list is written as "[]" on the same line. Otherwise each child goes on
        ' its own line, with a comma after every child but the last, so the array stays valid
        ' JSON.
        If vChildNodes.Count > 0 Then
            vSb.AppendLine()
            For vIdx As Integer = 0 To vChildNodes.Count - 1
                vSb.Append(vIndent & "    ")
                ExportNodeToJson(vChildNodes(vIdx), vSb, vIndent & "    ")
                If vIdx < vChildNodes.Count - 1 Then
                    vSb.AppendLine(",")
                Else
                    vSb.AppendLine()
                End If
            Next
            vSb.Append(vIndent & "  ]")
        Else
            vSb.Append("]")
        End If
        vSb.AppendLine()
        vSb.Append(vIndent & "}")
    End Sub

    ''' <summary>
    ''' Tag 名の子ノードからコントロール情報を JSON にエクスポートする
    ''' </summary>
    Private Sub ExportControlsToJson(ByVal vNode As TreeDBClass, ByVal vTag As String, ByVal vSb As StringBuilder, ByVal vIndent As String)
        ' A node with no control thread exports "controls": {}. ImportNodeRecursive then writes
        ' schema defaults for every typed control of that tag.
        If Not vNode.Exists(vTag) Then
            vSb.Append("{}")
            Return
        End If

        Dim vControls As TreeDBClass = vNode.Thread(vTag)

        '  コントロールノードを収集
        Dim vControlNames As New List(Of String)
        ' A control is any sub-thread that carries a "Type" entry. Names are collected first so
        ' the loop below knows which control is last and can leave out its trailing comma.
        For Each vKey As String In vControls.Keys
            If vControls.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vCtrl As TreeDBClass = vControls.Thread(vKey)
                If vCtrl.Exists("Type") Then
                    vControlNames.Add(vKey)
                End If
            End If
        Next

        If vControlNames.Count = 0 Then
            vSb.Append("{}")
            Return
        End If

        vSb.AppendLine("{")
        For vIdx As Integer = 0 To vControlNames.Count - 1
            Dim vCtrlName As String = vControlNames(vIdx)
            Dim vCtrl As TreeDBClass = vControls.Thread(vCtrlName)
            Dim vCtrlType As String = vCtrl.DataValue("Type")

            ' Control names are written as the JSON property names. On import they are looked up
            ' under the same names in the schema's controlSchemas section.
            vSb.Append(vIndent & "  " & JsonEscapeString(vCtrlName) & ": ")
            ExportSingleControl(vCtrl, vCtrlType, vCtrlName, vSb, vIndent & "  ")

            If vIdx < vControlNames.Count - 1 Then
                vSb.AppendLine(",")
            Else
                vSb.AppendLine()
            End If
        Next
        vSb.Append(vIndent & "}")
    End Sub

    ''' <summary>
    ''' 単一コントロールを JSON にエクスポートする
    ''' </summary>
    Private Sub ExportSingleControl(ByVal vCtrl As TreeDBClass, ByVal vType As String, ByVal vCtrlName As String, _
                                    ByVal vSb As StringBuilder, ByVal vIndent As String)
        ' The JSON form depends on the stored control type: a string for TextBox, bare true/false
        ' for CheckBox and RadioButton, a bare number for Tab and SplitContainer, arrays for
        ' ListView and ListBox, and null for any other type. WriteControlToDb reads these same
        ' forms back on import.
        Select Case vType
            Case "TextBox"
                vSb.Append(JsonEscapeString(vCtrl.DataValue("Text")))
            Case "CheckBox"
                ' The stored value is lower-cased before the comparison, so "True" and "TRUE" both
                ' export as true. Anything else, including an empty value, exports as false.
                vSb.Append(If(vCtrl.DataValue("Checked").ToLower = "true", "true", "false"))
            Case "RadioButton"
                vSb.Append(If(vCtrl.DataValue("Checked").ToLower = "true", "true", "false"))
            Case "ComboBox"
                ' A stored SelectedValue takes precedence; WriteComboBox writes it for static
                ' ComboBoxes, and ImportNodeRecursive writes it for auto-filled dynamic ones.
                ' Without it the SelectedIndex is used: "-1" (nothing selected) becomes JSON null,
                ' and any other index is written as a bare number.
                If vCtrl.Exists("SelectedValue") Then
                    vSb.Append(JsonEscapeString(vCtrl.DataValue("SelectedValue")))
                Else
                    Dim vIdxStr As String = vCtrl.DataValue("SelectedIndex")
                    If vIdxStr = "-1" Then vSb.Append("null") Else vSb.Append(vIdxStr)
                End If
            Case "Tab"
                ' Tab and SplitContainer values are appended unquoted. The output therefore stays
                ' valid JSON only while the stored text is numeric, as WriteTab and
                ' WriteSplitContainer store it.
                vSb.Append(vCtrl.DataValue("SelectedIndex"))
            Case "SplitContainer"
                vSb.Append(vCtrl.DataValue("SplitterDistance"))
            Case "ListView"
                ExportListView(vCtrl, vSb, vIndent)
            Case "ListBox"
                ExportListBox(vCtrl, vSb, vIndent)
            Case Else
                vSb.Append("null")
        End Select
    End Sub

    ''' <summary>
    ''' ListBox コントロールを JSON 配列にエクスポートする
    ''' </summary>
    Private Sub ExportListBox(ByVal vCtrl As TreeDBClass, ByVal vSb As StringBuilder, ByVal vIndent As String)
        ' Every entry under the "List" thread becomes a JSON string, in key order. This matches
        ' WriteListBox, which stores items under the keys "0", "1", and so on. A missing or empty
        ' list gives "[]".
        If Not vCtrl.Exists("List") Then
            vSb.Append("[]")
            Return
        End If

        Dim vListThread As TreeDBClass = vCtrl.Thread("List")

        Dim vItems As New List(Of String)
        For Each vKey As String In vListThread.Keys
            vItems.Add(vListThread.DataValue(vKey))
        Next

        If vItems.Count = 0 Then
            vSb.Append("[]")
            Return
        End If

        ' Items are written on one line separated by ", ", for example ["a", "b"], so vIndent is
        ' not needed for this array.
        vSb.Append("[")
        For vIdx As Integer = 0 To vItems.Count - 1
            vSb.Append(JsonEscapeString(vItems(vIdx)))
            If vIdx < vItems.Count - 1 Then
                vSb.Append(", ")
            End If
        Next
        vSb.Append("]")
    End Sub

    ''' <summary>
    ''' ListView コントロールを JSON 配列にエクスポートする
    ''' </summary>
    Private Sub ExportListView(ByVal vCtrl As TreeDBClass, ByVal vSb As StringBuilder, ByVal vIndent As String)
        ' カラムヘッダー名を取得
        Dim vColumnNames As New List(Of String)
        ' The column names are the Name values of the ColumnHeader sub-threads, in key order, and
        ' they become the property names of every row object. Without headers each row is written
        ' as an empty object {}.
        If vCtrl.Exists("ColumnHeader") Then
            Dim vHeaders As TreeDBClass = vCtrl.Thread("ColumnHeader")
            For Each vKey As String In vHeaders.Keys
                If vHeaders.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                    Dim vHeader As TreeDBClass = vHeaders.Thread(vKey)
                    vColumnNames.Add(vHeader.DataValue("Name"))
                End If
            Next
        End If

        ' An item thread that is missing or holds no sub-threads gives "[]", the same form
        ' WriteListView produces when the JSON has no rows.
        If Not vCtrl.Exists("ListViewItem") Then
            vSb.Append("[]")
            Return
        End If

        Dim vItemsThread As TreeDBClass = vCtrl.Thread("ListViewItem")

        '  ListViewItem サブスレッドのキーを収集
        Dim vItemKeys As New List(Of String)
        For Each vKey As String In vItemsThread.Keys
            If vItemsThread.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                vItemKeys.Add(vKey)
            End If
        Next

        If vItemKeys.Count = 0 Then
            vSb.Append("[]")
            Return
        End If

        vSb.AppendLine("[")
        For vItemIdx As Integer = 0 To vItemKeys.Count - 1
            Dim vItem As TreeDBClass = vItemsThread.Thread(vItemKeys(vItemIdx))

            vSb.Append(vIndent & "  {")

            '  SubItem からデータを収集
            Dim vSubItemData As New Dictionary(Of String, String)
            ' SubItem values are keyed by column name. Only plain string entries are taken, so
            ' nested threads under SubItem are ignored.
            If vItem.Exists("SubItem") Then
                Dim vSubItem As TreeDBClass = vItem.Thread("SubItem")
                For Each vSubKey As String In vSubItem.Keys
                    If vSubItem.DataType(vSubKey) = TreeDBClass.eDataType.StringData Then
                        vSubItemData(vSubKey) = vSubItem.DataValue(vSubKey)
                    End If
                Next
            End If

            '  ListViewItem の Text は先頭カラムの実際の値
            Dim vText As String = ""
            ' The item's Text holds the value of the first column. A missing Text gives "" rather
            ' than failing.
            If vItem.Exists("Text") Then
                vText = vItem.DataValue("Text")
            End If

            Dim vFirst As Boolean = True
            For vColIdx As Integer = 0 To vColumnNames.Count - 1
                Dim vColName As String = vColumnNames(vColIdx)

                If Not vFirst Then vSb.Append(", ")
                vFirst = False
                Dim vEscapedValue As String = ""
                ' The first column always comes from Text, never from SubItem, because
                ' WriteListView stores the first value as Text and under the item key, not under
                ' the column name. Example: columns [name, dest], Text "A", SubItem dest = "B" →
                ' {"name": "A", "dest": "B"}.
                If vColIdx = 0 Then
                    vEscapedValue = vText
                ElseIf vSubItemData.ContainsKey(vColName) Then
                    vEscapedValue = vSubItemData(vColName)
                End If
                vSb.Append(JsonEscapeString(vColName) & ": " & JsonEscapeString(vEscapedValue))
            Next

            ' Each row is one line. Rows are separated by commas, and the last row is followed
            ' only by a newline before the closing bracket.
            vSb.Append("}")
            If vItemIdx < vItemKeys.Count - 1 Then
                vSb.AppendLine(",")
            Else
                vSb.AppendLine()
            End If
        Next
        vSb.Append(vIndent & "]")
    End Sub

    ' ============================================================
    ' Validate
    ' ============================================================


    ''' <summary>
    ''' JSON 文字列をスキーマに基づいて検証する
    ''' </summary>
    Public Function ValidateBatchJson(vJsonString As String, vForce As Boolean) As ValidationResult
        ' Collects problems in a ValidationResult instead of throwing. A failure that later checks
        ' depend on (no schema, bad JSON, root not an object, missing or non-object tree) returns
        ' at once. Other failures are recorded and checking continues, so one run can report
        ' several errors. vForce affects only the name-collision checks.
        Dim vResult As New ValidationResult

        ' schema.json がロードされていない場合
        If mSchemaData Is Nothing Then
            vResult.Errors.Add("schema.jsonが読み込まれていません")
            Return vResult
        End If

        ' JSON パース
        Dim vJson As New JsonClass
        Try
            ' A parse failure becomes one error that carries JsonClass's message, and nothing
            ' further is checked.
            vJson.Parse(vJsonString)
        Catch ex As Exception
            vResult.Errors.Add("JSON解析エラー: " & ex.Message)
            Return vResult
        End Try

        ' ルート要素の検証
        Dim vRootData As DataClass = JObj(vJson.Data)
        If vRootData Is Nothing Then
            vResult.Errors.Add("JSONのルートがオブジェクトではありません")
            Return vResult
        End If

        ' version チェック
        Dim vVersion As String = JStrProp(vRootData, "version")
        If String.IsNullOrEmpty(vVersion) Then
            vResult.Errors.Add("JSONにversionフィールドがありません")
        End If

        ' tree セクション
        Dim vTreeProp As DataClass = JProp(vRootData, "tree")
        If vTreeProp Is Nothing Then
            vResult.Errors.Add("JSONにtreeフィールドがありません")
            Return vResult
        End If
        ' tree must exist and must be an object. Either failure stops validation, because every
        ' later check reads from tree.
        Dim vTreeData As DataClass = JObj(vTreeProp)
        If vTreeData Is Nothing Then
            vResult.Errors.Add("tree がオブジェクトではありません")
            Return vResult
        End If

        ' テキスト・タグの取得
        Dim vBatchText As String = JStrProp(vTreeData, "text")
        If String.IsNullOrEmpty(vBatchText) Then
            vResult.Errors.Add("tree.text（バッチ名）が指定されていません")
        End If

        ' A missing tag defaults to BatchType. ImportBatch and ImportAllBatches apply the same
        ' default, so validation and import agree on what the root is.
        Dim vRootTag As String = JStrProp(vTreeData, "tag")
        If String.IsNullOrEmpty(vRootTag) Then
            vRootTag = "BatchType"
        End If
        If vRootTag <> "BatchType" AndAlso vRootTag <> "FolderType" Then
            vResult.Errors.Add("最上位ノードのtagはBatchTypeまたはFolderTypeである必要があります (現在: " & vRootTag & ")")
        End If

        ' 配置先の検証
        Dim vParentFolderName As String = JStrProp(vRootData, "parent")
        ' The parent folder is checked only when one is named. The lookup searches BatchList,
        ' including nested folders, for a FolderType node with that Text.
        If Not String.IsNullOrEmpty(vParentFolderName) Then
            Dim vBatchList As TreeDBClass = GetBatchList()
            If FindNodeByText(vBatchList, vParentFolderName, "FolderType") Is Nothing Then
                vResult.Errors.Add("指定された親フォルダ '" & vParentFolderName & "' が見つかりません")
            End If
        End If

        ' 存在確認（force なしの場合はバッチとフォルダが衝突チェック）
        If Not String.IsNullOrEmpty(vBatchText) Then
            ' An existing batch or folder with the same name is an error only without vForce.
            ' ImportBatch passes True here and makes its own check afterwards, so a collision
            ' there becomes an InvalidOperationException instead of a validation error.
            Dim vBatchList As TreeDBClass = GetBatchList()
            If FindNodeByTextAnyBatchTag(vBatchList, vBatchText) IsNot Nothing AndAlso Not vForce Then
                vResult.Errors.Add("バッチまたはフォルダ '" & vBatchText & "' は既に存在します。上書きするには -force を指定してください。")
            End If
            '  フォルダインポート時、内部ノードのテキストも存在チェック（再帰的）
            If vRootTag = "FolderType" Then
                ' For a folder, every batch or folder name inside it, at any depth, must also be
                ' free, because the import removes each of them by name (with force) or rejects
                ' the import (without force).
                Dim vChildNames As List(Of String) = CollectChildNamesFromJson(vTreeData)
                For Each vChildName As String In vChildNames
                    If FindNodeByTextAnyBatchTag(vBatchList, vChildName) IsNot Nothing AndAlso Not vForce Then
                        vResult.Errors.Add("フォルダ内のノード '" & vChildName & "' は既に存在します。上書きするには -force を指定してください。")
                    End If
                Next
            End If
        End If

        '  ノード再帰検証（ノード処理名はバッチ内で一意にする）
        Dim vNodeTextNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ValidateNodeRecursive(vTreeData, "", "", vResult, vNodeTextNames)

        Return vResult
    End Function

    ''' <summary>
    ''' ノードを再帰的に検証する
    ''' </summary>
    Private Sub ValidateNodeRecursive(ByVal vNodeObj As DataClass, _
                                         ByVal vParentNodeTypeName As String, _
                                         ByVal vNodePath As String, _
                                         ByVal vResult As ValidationResult, _
                                         ByVal vNodeTextNames As HashSet(Of String))
        ' Validates one node and its subtree. The node's type must exist in the schema, its name
        ' must be unique in its batch, it must be allowed under its parent's type, and its
        ' controls must fit their schema. Then each child object is validated recursively.
        Dim vTag As String = JStrProp(vNodeObj, "tag")
        Dim vText As String = JStrProp(vNodeObj, "text")

        ' タグのチェック
        If String.IsNullOrEmpty(vTag) Then
            ' A node without a tag cannot be mapped to a type, so its subtree is not examined and
            ' only this one error is recorded for it.
            vResult.Errors.Add(vNodePath & ": tagが指定されていません")
            Return
        End If

        ' NodeType 名の導出（"IfThenType" -> "IfThen"）
        Dim vNodeTypeName As String = vTag.Replace("Type", "")

        ' ノードタイプの存在チェック
        Dim vSchemaRoot As DataClass = JObj(mSchemaData)
        Dim vNodeTypes As DataClass = JObjProp(vSchemaRoot, "nodeTypes")
        ' The type check runs only when the schema has a nodeTypes section; without one every tag
        ' passes. An unknown type stops validation of that subtree.
        If vNodeTypes IsNot Nothing AndAlso Not vNodeTypes.Exists(vNodeTypeName) Then
            vResult.Errors.Add(vNodePath & ": 不明なノードタイプ '" & vTag & "' です。スキーマに定義がありません。")
            Return
        End If

        ' text が未指定の場合はスキーマから補完
        If String.IsNullOrEmpty(vText) Then
            ' An empty text is filled in as import does it: the schema's text for the type, or
            ' else the type name. The path and the uniqueness check then see the name the node
            ' will actually get.
            vText = GetSchemaNodeText(vNodeTypeName)
        End If

        ' ノードパスの更新（処理名付き）
        Dim vNewPath As String = If(String.IsNullOrEmpty(vNodePath), vText, vNodePath & " > " & vText)

        '  ノード処理名の一意性チェック（IfThen/IfElse/Batch/Folder は除外）
        If vTag <> "BatchType" AndAlso vTag <> "IfThenType" AndAlso vTag <> "IfElseType" AndAlso vTag <> "FolderType" AndAlso
            Not String.IsNullOrEmpty(vText) Then
            If vNodeTextNames.Contains(vText) Then
                vResult.Errors.Add(vNewPath & ": 処理名 '" & vText & "' がバッチ内で重複しています。GUIでは処理名は一意である必要があります。")
            Else
                vNodeTextNames.Add(vText)
            End If
        End If

        '  親子関係のチェック
        If Not String.IsNullOrEmpty(vParentNodeTypeName) Then
            ' The parent/child rule is skipped for the root, whose parent is empty. Every deeper
            ' node is checked against the type of its direct parent.
            ValidateParentChildRelation(vParentNodeTypeName, vNodeTypeName, vNewPath, vResult)
        End If

        '  コントロール検証
        Dim vControls As DataClass = JObjProp(vNodeObj, "controls")
        If vControls IsNot Nothing Then
            ValidateControls(vTag, vControls, vNewPath, vResult)
        End If

        '  子ノード再帰検証
        Dim vChildren As DataClass = JArrProp(vNodeObj, "children")
        If vChildren IsNot Nothing Then
            '  IfType の直下の子は IfThen/IfElse のみ
            If vTag = "IfType" Then
                ValidateIfChildren(vChildren, vNewPath, vResult)
            End If

            '  子が Batch/Folder の場合は新しいノード名セットを渡す
            For Each vKey As String In vChildren.Key
                If vChildren.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vChildThread As DataClass = vChildren.Thread(vKey)
                    Dim vChildData As DataClass = JObj(vChildThread)
                    If vChildData IsNot Nothing Then
                        ' Children share their parent's name set, so step names must be unique
                        ' across a whole batch, including inside If branches. A child Batch or
                        ' Folder starts a fresh set, so two batches inside one folder may reuse
                        ' step names.
                        Dim vChildScope As HashSet(Of String) = vNodeTextNames
                        Dim vChildTag As String = JStrProp(vChildData, "tag")
                        If vChildTag = "BatchType" OrElse vChildTag = "FolderType" Then
                            vChildScope = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                        End If
                        ' The current node's type name and path are passed down, so errors in deep
                        ' nodes read like "Batch > Step > Inner".
                        ValidateNodeRecursive(vChildData, vNodeTypeName, vNewPath, vResult, vChildScope)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 親子関係の検証
    ''' </summary>
    Private Sub ValidateParentChildRelation(vParentTypeName As String, vChildTypeName As String, _
                                             vNodePath As String, vResult As ValidationResult)
        ' If系ノードの特殊ルール
        If vChildTypeName = "IfThen" OrElse vChildTypeName = "IfElse" Then
            ' IfThen and IfElse may only sit directly under If. For them the nodeHierarchy table
            ' is never consulted, even if it lists them elsewhere.
            If vParentTypeName <> "If" Then
                vResult.Errors.Add(vNodePath & ": " & vChildTypeName & "Type はIfType直下にのみ配置可能です (現在の親: " & vParentTypeName & "Type)")
            End If
            Return
        End If

        ' allowedChildren チェック
        Dim vSchemaRoot As DataClass = JObj(mSchemaData)
        Dim vNodeHierarchy As DataClass = JObjProp(vSchemaRoot, "nodeHierarchy")
        ' A schema without a nodeHierarchy section places no limits on nesting.
        If vNodeHierarchy Is Nothing Then Return

        Dim vAllowed As List(Of String) = GetAllowedChildren(vNodeHierarchy, vParentTypeName)
        If vAllowed Is Nothing Then
            ' 階層定義なし（戻り値 Nothing）は制限なし
            Return
        End If

        ' Example: with Batch allowed ["Copy", "If"], a "Move" node directly under a batch is
        ' reported as not allowed.
        If Not vAllowed.Contains(vChildTypeName) Then
            vResult.Errors.Add(vNodePath & ": " & vChildTypeName & "Type は " & vParentTypeName & "Type の子として許可されていません")
        End If
    End Sub

    ''' <summary>
    ''' スキーマの nodeHierarchy から許可された子ノードタイプ名のリストを取得する
    ''' </summary>
    ''' <returns>階層定義がない場合は Nothing</returns>
    Private Function GetAllowedChildren(vHierarchy As DataClass, vNodeTypeName As String) As List(Of String)
        ' A type that the hierarchy does not list returns Nothing, which the caller treats as "no
        ' restriction". A listed type whose definition is not an object also returns Nothing.
        If Not vHierarchy.Exists(vNodeTypeName) Then Return Nothing

        Dim vNodeDef As DataClass = JObjProp(vHierarchy, vNodeTypeName)
        If vNodeDef Is Nothing Then Return Nothing

        ' A listed type with no allowedChildren array may have no children at all: the caller
        ' receives an empty list, and every child fails Contains.
        Dim vAllowedArr As DataClass = JArrProp(vNodeDef, "allowedChildren")
        If vAllowedArr Is Nothing Then
            ' allowedChildren キーが存在しない場合は子ノードを許可しない
            Return New List(Of String)
        End If

        Dim vAllowedList As New List(Of String)
        For Each vKey As String In vAllowedArr.Key
            If vAllowedArr.DataType(vKey) = DataClass.eDataType.Thread Then
                Dim vVal As String = JVal(vAllowedArr.Thread(vKey))
                ' "$same_as_Batch" is replaced by Batch's own allowed list. Example: Folder
                ' ["Folder", "$same_as_Batch"] with Batch ["Copy", "If"] gives ["Folder", "Copy",
                ' "If"].
                If vVal = "$same_as_Batch" Then
                    '  Batchと同じルールを適用
                    Dim vBatchAllowed As List(Of String) = GetAllowedChildren(vHierarchy, "Batch")
                    If vBatchAllowed IsNot Nothing Then
                        vAllowedList.AddRange(vBatchAllowed)
                    End If
                Else
                    vAllowedList.Add(vVal)
                End If
            End If
        Next

        Return vAllowedList
    End Function

    ''' <summary>
    ''' If系ノードの子ノードの検証（IfThen/IfElse 以外が直下にある場合はエラー）
    ''' </summary>
    Private Sub ValidateIfChildren(vChildrenArray As DataClass, vNodePath As String, vResult As ValidationResult)
        ' Every offending child is reported, not just the first. Children that are not objects are
        ' skipped here, and ValidateNodeRecursive skips them too.
        For Each vKey As String In vChildrenArray.Key
            If vChildrenArray.DataType(vKey) = DataClass.eDataType.Thread Then
                Dim vChildThread As DataClass = vChildrenArray.Thread(vKey)
                Dim vChildData As DataClass = JObj(vChildThread)
                If vChildData IsNot Nothing Then
                    Dim vChildTag As String = JStrProp(vChildData, "tag")
                    If vChildTag <> "IfThenType" AndAlso vChildTag <> "IfElseType" Then
                        vResult.Errors.Add(vNodePath & ": IfType直下には IfThenType/IfElseType のみ配置可能です ('" & vChildTag & "' が指定されています)")
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' コントロールの検証
    ''' </summary>
    Private Sub ValidateControls(vTag As String, vJsonControls As DataClass, _
                                  vNodePath As String, vResult As ValidationResult)
        ' A tag that has no controlSchemas entry gets no control checks at all, so any control
        ' names and values pass.
        Dim vCtrlSchemaGroup As DataClass = GetSchemaControlsForTag(vTag)
        If vCtrlSchemaGroup Is Nothing Then Return

        ' 各 JSON コントロールキーの検証
        For Each vCtrlName As String In vJsonControls.Key
            ' In the parsed form every JSON value is a thread, so a non-thread entry is not a
            ' control value and is skipped.
            If vJsonControls.DataType(vCtrlName) <> DataClass.eDataType.Thread Then Continue For

            '  スキーマに存在しないキー（タイプミス等）
            If Not vCtrlSchemaGroup.Exists(vCtrlName) Then
                ' An unknown control name is only a warning, so the import still goes ahead. The
                ' import walks the schema's controls rather than the JSON's, so such a value is
                ' never written.
                vResult.Warnings.Add(vNodePath & ": 不明なコントロール名 '" & vCtrlName & "' (タイプミスの可能性があります)")
                Continue For
            End If

            Dim vCtrlSchema As DataClass = JObj(vCtrlSchemaGroup.Thread(vCtrlName))
            ' A schema entry without a "type" is neither checked here nor written by the import.
            If vCtrlSchema Is Nothing OrElse Not vCtrlSchema.Exists("type") Then Continue For

            Dim vCtrlType As String = JStrProp(vCtrlSchema, "type")
            Dim vJsonValue As DataClass = vJsonControls.Thread(vCtrlName)

            '  型別の値検証
            Select Case vCtrlType
                Case "CheckBox", "RadioButton"
                    ValidateBoolControl(vCtrlName, vJsonValue, vNodePath, vResult)
                Case "ComboBox"
                    ValidateComboBoxControl(vCtrlName, vCtrlSchema, vJsonValue, vNodePath, vResult)
                Case "Tab", "SplitContainer"
                    ValidateNumericControl(vCtrlName, vJsonValue, vNodePath, vResult)
                Case "ListView"
                    ValidateListViewControl(vCtrlName, vCtrlSchema, vJsonValue, vNodePath, vResult)
                Case Else
            End Select
        Next
    End Sub

    ''' <summary>
    ''' bool 型コントロールの値検証
    ''' </summary>
    Private Sub ValidateBoolControl(vCtrlName As String, vJsonValue As DataClass, _
                                     vNodePath As String, vResult As ValidationResult)
        ' Accepts a JSON boolean, or the strings "true" and "false" in any case. Any other string
        ' gives an error quoting the value, for example 'Yes'. Numbers, objects and arrays give an
        ' error naming the kind, for example "(型: number)".
        Dim vValueType As String = JValueType(vJsonValue)
        If vValueType = "bool" Then Return
        If vValueType = "string" Then
            Dim vStrVal As String = JVal(vJsonValue).ToLower()
            If vStrVal = "true" OrElse vStrVal = "false" Then Return
            vResult.Errors.Add(vNodePath & "." & vCtrlName & ": true/false を指定してください" & _
                " (現在: '" & JVal(vJsonValue) & "')")
        Else
            vResult.Errors.Add(vNodePath & "." & vCtrlName & ": true/false を指定してください" & _
                " (型: " & vValueType & ")")
        End If
    End Sub

    ''' <summary>
    ''' ComboBox コントロールの値検証
    ''' </summary>
    Private Sub ValidateComboBoxControl(vCtrlName As String, vCtrlSchema As DataClass, _
                                         vJsonValue As DataClass, vNodePath As String, _
                                         vResult As ValidationResult)
        '  動的 ComboBox（dynamic="true"）は items を持たないのでスキップ
        If vCtrlSchema.Exists("dynamic") AndAlso JStrProp(vCtrlSchema, "dynamic").ToLower() = "true" Then Return
        ' The value is read from a plain string or number, or from an object's "selectedValue"
        ' property. Anything else, or an empty value, counts as "nothing selected" and is not
        ' checked.
        Dim vSelectedValue As String = GetJsonControlValue(vJsonValue, "selectedValue", "")
        If String.IsNullOrEmpty(vSelectedValue) Then
            Return
        End If

        '  items が存在するか
        Dim vItemsArr As DataClass = JArrProp(vCtrlSchema, "items")
        ' When the schema lists items, their keys decide, and _enumRef is consulted only when
        ' items is absent. A value outside the list is only a warning, and the message lists every
        ' allowed key. On import such a value is stored with itself as its display text.
        If vItemsArr IsNot Nothing Then
            Dim vItemFound As Boolean = False
            For Each vKey As String In vItemsArr.Key
                If vItemsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vItem As DataClass = JObj(vItemsArr.Thread(vKey))
                    If vItem IsNot Nothing AndAlso JStrProp(vItem, "key") = vSelectedValue Then
                        vItemFound = True
                        Exit For
                    End If
                End If
            Next
            If Not vItemFound Then
                Dim vAllowedKeys As New List(Of String)
                For Each vKey As String In vItemsArr.Key
                    If vItemsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                        Dim vItem As DataClass = JObj(vItemsArr.Thread(vKey))
                        If vItem IsNot Nothing Then vAllowedKeys.Add(JStrProp(vItem, "key"))
                    End If
                Next
                vResult.Warnings.Add(vNodePath & "." & vCtrlName & ": '" & vSelectedValue & "' はスキーマ定義の値と異なります。スキーマ定義: " & String.Join(", ", vAllowedKeys))
            End If
        ElseIf vCtrlSchema.Exists("_enumRef") Then
            '  enum 参照
            Dim vEnumRef As String = JStrProp(vCtrlSchema, "_enumRef")
            ' ResolveEnumText returns "" both for an unknown key and for a missing enums section
            ' or enum definition, so any of these produces the warning.
            Dim vEnumText As String = ResolveEnumText(vEnumRef, vSelectedValue)
            If String.IsNullOrEmpty(vEnumText) Then
                vResult.Warnings.Add(vNodePath & "." & vCtrlName & ": '" & vSelectedValue & "' は enum '" & vEnumRef & "' に定義されていません")
            End If
        End If
    End Sub

    ''' <summary>
    ''' number 型コントロール（Tab/SplitContainer）の値検証
    ''' </summary>
    Private Sub ValidateNumericControl(vCtrlName As String, vJsonValue As DataClass, _
                                        vNodePath As String, vResult As ValidationResult)
        ' A JSON number passes with no range check. A string passes only if Integer.TryParse
        ' accepts it: "12" and "-3" pass, "12.5" and "" do not. A boolean, object or array is an
        ' error naming its kind.
        Dim vValueType As String = JValueType(vJsonValue)
        Dim vRawValue As String = JVal(vJsonValue)

        If vValueType <> "number" Then
            If vValueType = "string" Then
                Dim vNumVal As Integer
                If Not Integer.TryParse(vRawValue, vNumVal) Then
                    vResult.Errors.Add(vNodePath & "." & vCtrlName & ": 数値を指定してください (現在: '" & vRawValue & "')")
                End If
            Else
                vResult.Errors.Add(vNodePath & "." & vCtrlName & ": 数値を指定してください (型: " & vValueType & ")")
            End If
        End If
    End Sub

    ''' <summary>
    ''' ListView コントロールの値検証
    ''' </summary>
    Private Sub ValidateListViewControl(vCtrlName As String, vCtrlSchema As DataClass, _
                                         vJsonValue As DataClass, vNodePath As String, _
                                         vResult As ValidationResult)
        ' ListView は array 型であること
        Dim vValueType As String = JValueType(vJsonValue)
        ' A ListView value must be a JSON array. Anything else is an error, and the row checks
        ' below are skipped.
        If vValueType <> "array" Then
            vResult.Errors.Add(vNodePath & "." & vCtrlName & ": 配列(Array)を指定してください (型: " & vValueType & ")")
            Return
        End If

        '  スキーマの columns から有効なカラム名を取得
        Dim vValidColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim vColumnsArr As DataClass = JArrProp(vCtrlSchema, "columns")
        If vColumnsArr IsNot Nothing Then
            For Each vKey As String In vColumnsArr.Key
                If vColumnsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vColDef As DataClass = JObj(vColumnsArr.Thread(vKey))
                    If vColDef IsNot Nothing Then
                        vValidColumns.Add(JStrProp(vColDef, "key"))
                    End If
                End If
            Next
        End If

        '  カラムキーの順序を取得
        Dim vColumnKeyOrder As New List(Of String)
        If vColumnsArr IsNot Nothing Then
            For Each vKey As String In vColumnsArr.Key
                If vColumnsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vColDef As DataClass = JObj(vColumnsArr.Thread(vKey))
                    If vColDef IsNot Nothing Then
                        vColumnKeyOrder.Add(JStrProp(vColDef, "key"))
                    End If
                End If
            Next
        End If

        '  各行の辞書キーがスキーマのカラムリストに含まれるか検証
        If vValidColumns.Count > 0 Then
            Dim vArr As DataClass = vJsonValue.Thread("array")
            If vArr IsNot Nothing Then
                Dim vIdx As Integer = 0
                ' vIdx counts only the rows that are objects, so the index in the message is the
                ' row's position among the object rows.
                For Each vKey As String In vArr.Key
                    If vArr.DataType(vKey) = DataClass.eDataType.Thread Then
                        Dim vLine As DataClass = JObj(vArr.Thread(vKey))
                        If vLine IsNot Nothing Then
                            For Each vColKey As String In vLine.Key
                                ' Unknown column names are warnings, one per row and column.
                                ' WriteListView reads only the schema's columns, so such values
                                ' are dropped on import.
                                If vLine.DataType(vColKey) = DataClass.eDataType.Thread AndAlso Not vValidColumns.Contains(vColKey) Then
                                    vResult.Warnings.Add(vNodePath & "." & vCtrlName & "[" & vIdx & "]: 不明なカラム名 '" & vColKey & "'")
                                End If
                            Next
                            vIdx += 1
                        End If
                    End If
                Next
            End If
        End If

        '  sequentialKey="true" でなく固定リストでもない場合、各行のキーの一意性チェック
        Dim vSequentialKey As String = JStrProp(vCtrlSchema, "sequentialKey")
        Dim vFixedItems As DataClass = JArrProp(vCtrlSchema, "fixedItems")
        ' JStrProp returns "" when sequentialKey is absent, so Equals needs no null check. The key
        ' check is skipped when keys are row numbers (sequentialKey "true") or when the schema has
        ' fixedItems. Otherwise two rows that produce the same key are an error, because
        ' WriteListView uses that key as the name of each item thread.
        If (Not vSequentialKey.Equals("true", StringComparison.OrdinalIgnoreCase)) AndAlso vFixedItems Is Nothing Then
            Dim vSeenKeys As New HashSet(Of String)(StringComparer.Ordinal)
            Dim vArr As DataClass = vJsonValue.Thread("array")
            If vArr IsNot Nothing Then
                Dim vIdx As Integer = 0
                For Each vKey As String In vArr.Key
                    If vArr.DataType(vKey) = DataClass.eDataType.Thread Then
                        Dim vLine As DataClass = JObj(vArr.Thread(vKey))
                        If vLine IsNot Nothing Then
                            ' Keys are built by the same function and row counting as
                            ' WriteListView, so validation sees exactly the keys the import will
                            ' create. The comparison is ordinal, so "A" and "a" are different
                            ' keys.
                            Dim vItemKey As String = BuildListViewItemKey(vCtrlSchema, vLine, vColumnKeyOrder, vIdx)
                            If Not vSeenKeys.Add(vItemKey) Then
                                vResult.Errors.Add(vNodePath & "." & vCtrlName & "[" & vIdx & "]: キーが重複しています (キー: '" & vItemKey & "')")
                            End If
                            vIdx += 1
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ' ============================================================
    ' Import
    ' ============================================================

    Public Sub ImportBatch(vJsonString As String, vForce As Boolean)
        ' Without a schema, neither validation nor node creation can resolve types, so the import
        ' refuses to start.
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        '  検証（名前の重複は下の既存チェックで InvalidOperationException にする）
        Dim vValidation As ValidationResult = ValidateBatchJson(vJsonString, True)
        If Not vValidation.IsValid Then
            Throw New ArgumentException("バリデーションエラー:" & vbCrLf & vValidation.ToMessage())
        End If
        If vValidation.Warnings.Count > 0 Then
            ' Warnings are only printed to standard error and do not stop the import. ToMessage
            ' could also list errors, but at this point there are none.
            Console.Error.Write(vValidation.ToMessage())
        End If

        '  JSON パース
        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        ' Validation has already confirmed that tree is an object, so these lookups are not
        ' checked for Nothing.
        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")

        Dim vBatchText As String = JStrProp(vTreeData, "text")
        Dim vRootTag As String = JStrProp(vTreeData, "tag")
        If String.IsNullOrEmpty(vRootTag) Then vRootTag = "BatchType"
        Dim vParentFolderName As String = JStrProp(vRootData, "parent")
        Dim vBatchList As TreeDBClass = GetBatchList()

        '  既存バッチの削除（force 時、最上位テキストのバッチまたはフォルダを削除）
        Dim vExistingNode As TreeDBClass = FindNodeByTextAnyBatchTag(vBatchList, vBatchText)
        Dim vRemoveResult As RemoveNodeResult = Nothing
        If vExistingNode IsNot Nothing Then
            If Not vForce Then
                Throw New InvalidOperationException("バッチまたはフォルダ '" & vBatchText & "' は既に存在します。上書きするには -force を指定してください。")
            End If
            vRemoveResult = RemoveNodeByTextAnyBatchTag(vBatchList, vBatchText)
        End If

        '  フォルダインポート時、force なしなら内部ノードの存在チェック・force ありなら削除
        If vRootTag = "FolderType" Then
            Dim vChildNames As List(Of String) = CollectChildNamesFromJson(JObj(JProp(vRootData, "tree")))
            For Each vChildName As String In vChildNames
                If FindNodeByTextAnyBatchTag(vBatchList, vChildName) IsNot Nothing Then
                    If Not vForce Then
                        Throw New InvalidOperationException("フォルダ内のノード '" & vChildName & "' は既に存在します。上書きするには -force を指定してください。")
                    End If
                    RemoveNodeByTextAnyBatchTag(vBatchList, vChildName)
                End If
            Next
        End If

        '  インポート先の親ノードを決定
        Dim vParentNode As TreeDBClass = ResolveImportParent(vBatchList, vRemoveResult, vParentFolderName)

        mConfig.BeginTransaction()
        Try
            ' The "tree" value node is passed without unwrapping, because ImportNodeRecursive
            ' applies JObj itself.
            ImportNodeRecursive(vParentNode, JProp(JObj(vJson.Data), "tree"))

            '  再挿入の場合、元の位置にMoveThread
            If vRemoveResult IsNot Nothing AndAlso vRemoveResult.Removed Then
                ' The newly imported node is taken to be the last key under the parent. It is then
                ' moved to the 1-based position counted during removal, so a replaced batch keeps
                ' its place in the list.
                Dim vNewKey As String = GetLastCreatedKey(vParentNode)
                If Not String.IsNullOrEmpty(vNewKey) Then
                    vParentNode.MoveThread(vNewKey, vRemoveResult.Index)
                End If
            End If

            mConfig.Commit()
        Catch ex As Exception
            ' Any failure while building the nodes rolls back the transaction, and the bare Throw
            ' rethrows the original exception with its stack trace.
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 再帰的にノードを作成する（Export の逆変換）
    ''' </summary>
    Private Sub ImportNodeRecursive(ByVal vParent As TreeDBClass, ByVal vNodeJsonValue As DataClass)
        ' Creates one node under vParent from a JSON value node that is not yet unwrapped, then
        ' recurses for its children. A value that is not an object is skipped silently, which
        ' leaves its place in the children array empty.
        Dim vNodeData As DataClass = JObj(vNodeJsonValue)
        If vNodeData Is Nothing Then Return

        Dim vKey As String = JStrProp(vNodeData, "key")
        Dim vText As String = JStrProp(vNodeData, "text")
        Dim vTag As String = JStrProp(vNodeData, "tag")

        If String.IsNullOrEmpty(vTag) Then
            ' A node without a tag throws ArgumentException naming the node's text. Callers wrap
            ' this call in a transaction, so the nodes already created are rolled back.
            Throw New ArgumentException("ノードにtagが指定されていません: " & vText)
        End If

        ' NodeType 名に変換（"IfThenType" -> "IfThen"）
        Dim vNodeTypeName As String = vTag.Replace("Type", "")

        ' imageKey / selectedImageKey の解決
        Dim vImageKey As String = GetSchemaNodeImageKey(vNodeTypeName)
        Dim vSelectedImageKey As String = vImageKey

        ' text の解決（インポートJSONが省略された場合スキーマから補完）
        If String.IsNullOrEmpty(vText) Then
            vText = GetSchemaNodeText(vNodeTypeName)
        End If

        ' key の解決（未指定なら自動採番、重複時は一意化）
        If String.IsNullOrEmpty(vKey) Then
            vKey = GetUniqueNodeKey(vParent, vNodeTypeName)
        ElseIf vParent.Exists(vKey) Then
            vKey = GetUniqueNodeKey(vParent, vKey)
        End If

        ' ノード作成
        Dim vNodeThread As TreeDBClass = vParent.CreateThread(vKey)
        ' These entries are what the rest of the class relies on. ThreadType "Node" marks the
        ' thread as a child node for export and bulk removal, and Tag and Text are what the
        ' FindNode* lookups match on.
        vNodeThread.AddData("Node", "ThreadType")
        vNodeThread.AddData(vText, "Text")
        vNodeThread.AddData(vImageKey, "ImageKey")
        vNodeThread.AddData(vSelectedImageKey, "SelectedImageKey")
        vNodeThread.AddData("", "StateImageKey")
        vNodeThread.AddData("False", "IsExpanded")
        vNodeThread.AddData(vTag, "Tag")

        '  コントロール情報の書き込み（schema に type を持つコントロールがあるか JSON にコントロールがある場合のみ TypeThread を作成）
        Dim vCtrlSchemaGroup As DataClass = GetSchemaControlsForTag(vTag)
        Dim vJsonControls As DataClass = JObjProp(vNodeData, "controls")
        Dim vHasSchemaCtrl As Boolean = False
        If vCtrlSchemaGroup IsNot Nothing Then
            For Each vSchemaKey As String In vCtrlSchemaGroup.Key
                If vCtrlSchemaGroup.DataType(vSchemaKey) = DataClass.eDataType.Thread Then
                    Dim vSchemaData As DataClass = JObj(vCtrlSchemaGroup.Thread(vSchemaKey))
                    If vSchemaData IsNot Nothing AndAlso vSchemaData.Exists("type") Then
                        vHasSchemaCtrl = True
                        Exit For
                    End If
                End If
            Next
        End If
        ' The control thread is created when the schema has at least one typed control for this
        ' tag, or when the JSON brings any controls. In the second case, with no typed schema
        ' controls, the thread stays empty, because only schema-listed controls are written.
        If vHasSchemaCtrl OrElse (vJsonControls IsNot Nothing AndAlso vJsonControls.Key.Count > 0) Then
            Dim vTypeThread As TreeDBClass = vNodeThread.CreateThread(vTag)
            If vCtrlSchemaGroup IsNot Nothing Then
                ' Controls are taken from the schema's list, not the JSON's. Every typed control
                ' therefore gets a value, from the JSON if present and from the schema default
                ' otherwise, and names that exist only in the JSON are dropped.
                For Each vCtrlName As String In vCtrlSchemaGroup.Key
                    If vCtrlSchemaGroup.DataType(vCtrlName) = DataClass.eDataType.Thread Then
                        Dim vCtrlSchema As DataClass = JObj(vCtrlSchemaGroup.Thread(vCtrlName))
                        If vCtrlSchema IsNot Nothing AndAlso vCtrlSchema.Exists("type") Then
                            Dim vCtrlType As String = JStrProp(vCtrlSchema, "type")
                            Dim vJsonValue As DataClass = Nothing
                            If vJsonControls IsNot Nothing AndAlso vJsonControls.Exists(vCtrlName) Then
                                vJsonValue = vJsonControls.Thread(vCtrlName)
                            End If
                            ' Dynamic ComboBox special case. When the value is absent, "null",
                            ' "parent", "-1" or empty, and the new node's parent has a non-empty
                            ' Text, that Text is stored as both SelectedValue and Text. Example: a
                            ' step imported under a batch whose Text is "Daily" gets "Daily". When
                            ' the JSON has no entry for the control, the schema default decides.
                            If vCtrlType = "ComboBox" AndAlso vCtrlSchema.Exists("dynamic") AndAlso JStrProp(vCtrlSchema, "dynamic").ToLower() = "true" Then
                                ' 動的 ComboBox: JSON値が動的モードを示す場合
                                Dim vJsonSelVal As String = ""
                                If vJsonValue IsNot Nothing Then
                                    vJsonSelVal = GetJsonControlValue(vJsonValue, "selectedValue", "")
                                Else
                                    vJsonSelVal = JStrProp(vCtrlSchema, "default")
                                End If
                                If vJsonSelVal = "null" OrElse vJsonSelVal = "parent" OrElse vJsonSelVal = "-1" OrElse String.IsNullOrEmpty(vJsonSelVal) Then
                                    '  未指定・parent 指定なら親ノードのテキストをセット
                                    If vParent.Exists("Text") Then
                                        Dim vParentText As String = vParent.DataValue("Text")
                                        If Not String.IsNullOrEmpty(vParentText) Then
                                            Dim vAutoCtrl As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
                                            vAutoCtrl.AddData("ComboBox", "Type")
                                            vAutoCtrl.AddData(vParentText, "SelectedValue")
                                            vAutoCtrl.AddData(vParentText, "Text")
                                            ' Continue For skips WriteControlToDb, so the control
                                            ' thread is not created a second time.
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If
                            ' Reached for every other typed control, and for a dynamic ComboBox
                            ' whose parent has no Text; WriteComboBox then stores the latter as
                            ' unselected.
                            WriteControlToDb(vTypeThread, vCtrlName, vCtrlType, vCtrlSchema, vJsonValue)
                        End If
                    End If
                Next
            End If
        End If

        '  子ノードの再帰作成
        Dim vChildrenArray As DataClass = JArrProp(vNodeData, "children")
        If vChildrenArray IsNot Nothing Then
            ' Children are created in JSON array order, each appended under the node just created,
            ' which keeps the exported order.
            For Each vChildKey As String In vChildrenArray.Key
                If vChildrenArray.DataType(vChildKey) = DataClass.eDataType.Thread Then
                    Dim vChildJsonObj As DataClass = vChildrenArray.Thread(vChildKey)
                    Dim vChildDataObj As DataClass = JObj(vChildJsonObj)
                    ' JStrProp accepts Nothing, so a child that is not an object reads as an empty
                    ' tag and goes to the plain branch, where ImportNodeRecursive skips it.
                    If JStrProp(vChildDataObj, "tag") = "IfType" Then
                        '  IfType子の場合、IfThen/IfElseを自動生成
                        ImportNodeRecursive(vNodeThread, vChildJsonObj)
                        ' The If node just created is the last key under vNodeThread; its own
                        ' children were created inside it, not here. ImportIfChildren then adds
                        ' default branches if the JSON gave it none.
                        ImportIfChildren(vNodeThread.Thread(GetLastCreatedKey(vNodeThread)), vChildDataObj)
                    Else
                        ImportNodeRecursive(vNodeThread, vChildJsonObj)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' If系ノードの子ノードに IfThen/IfElse がなければデフォルトで追加する
    ''' </summary>
    Private Sub ImportIfChildren(vIfNode As TreeDBClass, vIfJsonObj As DataClass)
        ' Only the JSON children are inspected, not the tree. If neither branch type is present,
        ' both defaults are created; if only one is present, the missing one is not added.
        Dim vHasIfThen As Boolean = False
        Dim vHasIfElse As Boolean = False

        Dim vChildrenArr As DataClass = JArrProp(vIfJsonObj, "children")
        If vChildrenArr IsNot Nothing Then
            For Each vChildKey As String In vChildrenArr.Key
                If vChildrenArr.DataType(vChildKey) = DataClass.eDataType.Thread Then
                    Dim vChild As DataClass = JObj(vChildrenArr.Thread(vChildKey))
                    If vChild IsNot Nothing Then
                        Dim vTag As String = JStrProp(vChild, "tag")

                        If vTag = "IfThenType" Then vHasIfThen = True
                        If vTag = "IfElseType" Then vHasIfElse = True
                    End If
                End If
            Next
        End If

        '  IfThen/IfElse のどちらもない場合、デフォルトの IfThen/IfElse を作成
        If Not vHasIfThen AndAlso Not vHasIfElse Then
            CreateAutoNode(vIfNode, "IfThen", "満たしている場合", "IfThenType", "If16")
            CreateAutoNode(vIfNode, "IfElse", "満たしていない場合", "IfElseType", "If16")
        End If
    End Sub

    ''' <summary>
    ''' 自動生成ノードを作成する
    ''' </summary>
    Private Sub CreateAutoNode(ByVal vParent As TreeDBClass, ByVal vKey As String, _
                                ByVal vText As String, ByVal vTag As String, ByVal vImageKey As String)
        ' An existing thread with the key "IfThen" or "IfElse" is left alone, so an imported
        ' branch that already uses one of these keys is not duplicated.
        If vParent.Exists(vKey) Then Return

        Dim vNodeThread As TreeDBClass = vParent.CreateThread(vKey)
        vNodeThread.AddData("Node", "ThreadType")
        vNodeThread.AddData(vText, "Text")
        vNodeThread.AddData(vImageKey, "ImageKey")
        ' The same image key is used for both image fields, as ImportNodeRecursive does for nodes
        ' whose image comes from the schema.
        vNodeThread.AddData(vImageKey, "SelectedImageKey")
        vNodeThread.AddData("", "StateImageKey")
        vNodeThread.AddData("False", "IsExpanded")
        vNodeThread.AddData(vTag, "Tag")
    End Sub

    ''' <summary>
    ''' コントロール値を DB に書き込む（jsonControls を優先し、なければ schema の default）
    ''' </summary>
    Private Sub WriteControlToDb(ByVal vTypeThread As TreeDBClass, _
                                   ByVal vCtrlName As String, ByVal vCtrlType As String, _
                                   ByVal vCtrlSchema As DataClass, _
                                   ByVal vJsonValue As DataClass)
        ' Dispatches on the schema's control type. A type not listed here writes nothing, so the
        ' control is absent from the tree after import.
        Select Case vCtrlType
            Case "TextBox"
                WriteTextBox(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "CheckBox"
                WriteCheckBox(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "RadioButton"
                WriteRadioButton(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "ComboBox"
                WriteComboBox(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "Tab"
                WriteTab(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "SplitContainer"
                WriteSplitContainer(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "ListView"
                WriteListView(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
            Case "ListBox"
                WriteListBox(vTypeThread, vCtrlName, vCtrlSchema, vJsonValue)
        End Select
    End Sub

    ''' <summary>
    ''' A JSON value gives the plain string or number, or an object's "text" property; any other
    ''' kind gives "". Without a JSON value the schema default is used, or "" if there is none.
    ''' </summary>
    Private Sub WriteTextBox(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        Dim vDefault As String
        If vJsonValue IsNot Nothing Then
            vDefault = GetJsonControlValue(vJsonValue, "text", "")
        Else
            vDefault = JStrProp(vCtrlSchema, "default")
        End If
        Dim vCtrlThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vCtrlThread.AddData("TextBox", "Type")
        vCtrlThread.AddData(vDefault, "Text")
    End Sub

    ''' <summary>
    ''' The state is stored as "True" or "False" with a capital letter. ExportSingleControl
    ''' lower-cases it when exporting, and ImportSeqNoSharedFile compares against "True" exactly.
    ''' The schema default is compared without regard to case.
    ''' </summary>
    Private Sub WriteCheckBox(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        Dim vDefault As String
        If vJsonValue IsNot Nothing Then
            vDefault = GetJsonControlBoolValue(vJsonValue, "checked")
        Else
            vDefault = If(JStrProp(vCtrlSchema, "default").ToLower() = "true", "True", "False")
        End If
        Dim vCtrlThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vCtrlThread.AddData("CheckBox", "Type")
        vCtrlThread.AddData(vDefault, "Checked")
    End Sub

    ''' <summary>
    ''' Same conversion as WriteCheckBox. Each RadioButton is written on its own, from its own JSON
    ''' value or schema default.
    ''' </summary>
    Private Sub WriteRadioButton(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        Dim vDefault As String
        If vJsonValue IsNot Nothing Then
            vDefault = GetJsonControlBoolValue(vJsonValue, "checked")
        Else
            vDefault = If(JStrProp(vCtrlSchema, "default").ToLower() = "true", "True", "False")
        End If
        Dim vCtrlThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vCtrlThread.AddData("RadioButton", "Type")
        vCtrlThread.AddData(vDefault, "Checked")
    End Sub

    ''' <summary>
    ''' The selected value comes from the JSON (a plain value or an object's "selectedValue") or
    ''' else from the schema default. A static ComboBox also stores a display Text resolved through
    ''' items, then the enum, then the raw value. Example: items [{key: "pdf", text: "PDF file"}]
    ''' turns "pdf" into Text "PDF file", while "zip" stays "zip".
    ''' </summary>
    Private Sub WriteComboBox(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        Dim vSelectedValue As String
        If vJsonValue IsNot Nothing Then
            vSelectedValue = GetJsonControlValue(vJsonValue, "selectedValue", "")
        Else
            vSelectedValue = JStrProp(vCtrlSchema, "default")
        End If

        '  動的 vs 静的の判定
        Dim vText As String
        Dim vIsDynamic As Boolean = False
        If vCtrlSchema.Exists("dynamic") Then
            vIsDynamic = (JStrProp(vCtrlSchema, "dynamic").ToLower() = "true")
        End If

        Dim vCtrlThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vCtrlThread.AddData("ComboBox", "Type")

        ' A dynamic ComboBox with no usable value is stored as SelectedIndex "-1" with an empty
        ' Text and no SelectedValue. ExportSingleControl turns exactly this form back into JSON
        ' null.
        If vIsDynamic Then
            ' 動的: 未指定・null・parent・-1 は未選択として格納
            If vSelectedValue = "-1" OrElse vSelectedValue = "null" OrElse vSelectedValue = "parent" OrElse String.IsNullOrEmpty(vSelectedValue) Then
                vCtrlThread.AddData("-1", "SelectedIndex")
                vCtrlThread.AddData("", "Text")
                Return
            End If
        End If

        ' items から text を解決
        vText = ResolveComboBoxText(vCtrlSchema, vSelectedValue)

        vCtrlThread.AddData(vSelectedValue, "SelectedValue")
        vCtrlThread.AddData(vText, "Text")
    End Sub

    ''' <summary>
    ''' A Tab's selected index comes from the JSON or the schema default, falling back to "0" when
    ''' there is none. The value is stored as given, without a range check.
    ''' </summary>
    Private Sub WriteTab(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        Dim vSelectedIndex As String
        If vJsonValue IsNot Nothing Then
            vSelectedIndex = GetJsonControlValue(vJsonValue, "selectedIndex", "0")
        Else
            vSelectedIndex = JStrProp(vCtrlSchema, "default")
            If String.IsNullOrEmpty(vSelectedIndex) Then vSelectedIndex = "0"
        End If
        Dim vCtrlThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vCtrlThread.AddData("Tab", "Type")
        vCtrlThread.AddData(vSelectedIndex, "SelectedIndex")
    End Sub

    ''' <summary>
    ''' A SplitContainer's splitter distance falls back to "120" when neither the JSON nor the
    ''' schema default gives one.
    ''' </summary>
    Private Sub WriteSplitContainer(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        Dim vDistance As String
        If vJsonValue IsNot Nothing Then
            vDistance = GetJsonControlValue(vJsonValue, "splitterDistance", "120")
        Else
            vDistance = JStrProp(vCtrlSchema, "default")
            If String.IsNullOrEmpty(vDistance) Then vDistance = "120"
        End If
        Dim vCtrlThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vCtrlThread.AddData("SplitContainer", "Type")
        vCtrlThread.AddData(vDistance, "SplitterDistance")
    End Sub

    ''' <summary>
    ''' ListView のキーフィールドを解決して一意なアイテムキーを生成する
    ''' </summary>
    ''' <param name="vCtrlSchema">ListView のコントロールスキーマ</param>
    ''' <param name="vItemObj">アイテムデータ（JSON の array 内の各行）</param>
    ''' <param name="vColumnNames">カラムキー名のリスト</param>
    ''' <param name="vItemIndex">アイテムのインデックス（シーケンシャルキー用）</param>
    ''' <returns>生成したアイテムキー</returns>
    Private Function BuildListViewItemKey(ByVal vCtrlSchema As DataClass, _
                                            ByVal vItemObj As DataClass, _
                                            ByVal vColumnNames As List(Of String), _
                                            ByVal vItemIndex As Integer) As String
        ' Key priority for a ListView row. sequentialKey "true" gives the row index. keyFields
        ' joins the named values with keySeparator, using "" for missing fields, and falls back to
        ' the index only if the joined text is empty. Otherwise the first column's value is used,
        ' or the index if that is empty. Example: keyFields [ext, dir], separator "|", row {ext:
        ' "pdf"} → "pdf|"; an empty row → "|", which is not empty and so is used as the key.
        Dim vSequentialKey As String = JStrProp(vCtrlSchema, "sequentialKey")

        If vSequentialKey.Equals("true", StringComparison.OrdinalIgnoreCase) Then
            Return vItemIndex.ToString()
        End If

        '  keyFields からキーを生成
        Dim vKeyFieldsArr As DataClass = JArrProp(vCtrlSchema, "keyFields")
        If vKeyFieldsArr IsNot Nothing Then
            Dim vKeySeparator As String = JStrProp(vCtrlSchema, "keySeparator")
            Dim vKeyParts As New List(Of String)
            For Each vFieldKey As String In vKeyFieldsArr.Key
                If vKeyFieldsArr.DataType(vFieldKey) = DataClass.eDataType.Thread Then
                    Dim vFieldName As String = JVal(vKeyFieldsArr.Thread(vFieldKey))
                    '  フィールドキーに一致するJSONデータの値を結合
                    If vItemObj IsNot Nothing AndAlso vItemObj.Exists(vFieldName) Then
                        vKeyParts.Add(JStrProp(vItemObj, vFieldName))
                    Else
                        vKeyParts.Add("")
                    End If
                End If
            Next
            ' A missing keySeparator reads as "", so the parts are simply concatenated. Example:
            ' ["a", "b"] → "ab".
            Dim vCombined As String = String.Join(vKeySeparator, vKeyParts)
            If Not String.IsNullOrEmpty(vCombined) Then
                Return vCombined
            End If
            Return vItemIndex.ToString()
        End If

        '  keyFields が定義されていない場合のデフォルト（1番目のカラムの値）
        If vColumnNames.Count > 0 AndAlso vItemObj IsNot Nothing AndAlso vItemObj.Exists(vColumnNames(0)) Then
            Dim vVal As String = JStrProp(vItemObj, vColumnNames(0))
            If Not String.IsNullOrEmpty(vVal) Then
                Return vVal
            End If
        End If

        Return vItemIndex.ToString()
    End Function

    Private Sub WriteListView(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        ' Builds the same layout ExportListView reads: a "Type" entry, a ColumnHeader thread with
        ' one sub-thread per schema column, and a ListViewItem thread with one sub-thread per JSON
        ' row.
        Dim vListViewThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vListViewThread.AddData("ListView", "Type")

        '   ColumnHeaderの作成
        Dim vHeadersThread As TreeDBClass = vListViewThread.CreateThread("ColumnHeader")

        Dim vColumnsArr As DataClass = JArrProp(vCtrlSchema, "columns")
        Dim vColumnNames As New List(Of String)
        If vColumnsArr IsNot Nothing Then
            For Each vKey As String In vColumnsArr.Key
                If vColumnsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vColData As DataClass = JObj(vColumnsArr.Thread(vKey))
                    If vColData IsNot Nothing Then
                        Dim vColKey As String = JStrProp(vColData, "key")
                        Dim vColText As String = JStrProp(vColData, "text")
                        Dim vWidth As String = JStrProp(vColData, "width")
                        vColumnNames.Add(vColKey)
                        ' Header threads are named by column position, computed after the column
                        ' is added, so the first column is "0", the second "1", and so on. Width
                        ' defaults to "80" when the schema gives none.
                        Dim vIndexStr As String = (vColumnNames.Count - 1).ToString()
                        Dim vHeaderThread As TreeDBClass = vHeadersThread.CreateThread(vIndexStr)
                        vHeaderThread.AddData(vColKey, "Name")
                        vHeaderThread.AddData(vColText, "Text")
                        vHeaderThread.AddData(If(String.IsNullOrEmpty(vWidth), "80", vWidth), "Width")
                        vHeaderThread.AddData("0", "TextAlign")
                        vHeaderThread.AddData("-1", "ImageIndex")
                    End If
                End If
            Next
        End If

        '   ListViewItem の作成
        Dim vItemsThread As TreeDBClass = vListViewThread.CreateThread("ListViewItem")

        ' A missing JSON value, or one that is not an array, leaves the ListView with headers and
        ' no items. No schema default is applied to ListView rows.
        If vJsonValue IsNot Nothing Then
            Dim vValueType As String = JValueType(vJsonValue)
            Dim vJsonListArray As DataClass = Nothing
            If vValueType = "array" Then
                vJsonListArray = vJsonValue.Thread("array")
            End If
            If vJsonListArray IsNot Nothing Then
                ' Only object rows advance vItemIndex, which is the same counting
                ' ValidateListViewControl uses, so sequential and fallback keys match what
                ' validation checked.
                Dim vItemIndex As Integer = 0
                For Each vItemKey2 As String In vJsonListArray.Key
                    If vJsonListArray.DataType(vItemKey2) = DataClass.eDataType.Thread Then
                        Dim vItemObj As DataClass = JObj(vJsonListArray.Thread(vItemKey2))
                        If vItemObj IsNot Nothing Then
                            ' キーフィールドを解決して一意なキーを生成する
                            Dim vItemKey As String = BuildListViewItemKey(vCtrlSchema, vItemObj, vColumnNames, vItemIndex)
                            Dim vItemThread As TreeDBClass = vItemsThread.CreateThread(vItemKey)

                            '  Text = 先頭カラムのデータ
                            Dim vFirstValue As String = ""
                            If vColumnNames.Count > 0 AndAlso vItemObj.Exists(vColumnNames(0)) Then
                                vFirstValue = JStrProp(vItemObj, vColumnNames(0))
                            End If
                            ' Text holds the first column's value, and Checked is always written
                            ' as "False".
                            vItemThread.AddData(vFirstValue, "Text")
                            vItemThread.AddData("False", "Checked")

                            '  SubItem の作成
                            Dim vSubItemThread As TreeDBClass = vItemThread.CreateThread("SubItem")
                            ' The first value is also stored in SubItem under the item's key, not
                            ' the column name; ExportListView reads it back from Text instead.
                            ' Each later column is stored under its column name, as "" when the
                            ' row does not have it.
                            vSubItemThread.AddData(vFirstValue, vItemKey)
                            For vColIdx As Integer = 1 To vColumnNames.Count - 1
                                Dim vColName As String = vColumnNames(vColIdx)
                                Dim vDefaultVal As String = ""
                                If vItemObj.Exists(vColName) Then
                                    vDefaultVal = JStrProp(vItemObj, vColName)
                                End If
                                vSubItemThread.AddData(vDefaultVal, vColName)
                            Next

                            vItemIndex += 1
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub WriteListBox(vTypeThread As TreeDBClass, vCtrlName As String, vCtrlSchema As DataClass, vJsonValue As DataClass)
        ' SelectedIndex "0" and SelectionMode "1" are fixed; nothing from the JSON or schema
        ' changes them.
        Dim vListBoxThread As TreeDBClass = vTypeThread.CreateThread(vCtrlName)
        vListBoxThread.AddData("ListBox", "Type")
        vListBoxThread.AddData("0", "SelectedIndex")
        vListBoxThread.AddData("1", "SelectionMode")

        '   List の作成
        Dim vListThread As TreeDBClass = vListBoxThread.CreateThread("List")

        If vJsonValue IsNot Nothing Then
            Dim vValueType As String = JValueType(vJsonValue)
            Dim vJsonListArray As DataClass = Nothing
            If vValueType = "array" Then
                vJsonListArray = vJsonValue.Thread("array")
            End If
            If vJsonListArray IsNot Nothing Then
                Dim vItemIndex As Integer = 0
                ' Array elements are stored under "0", "1", and so on, in order. JVal gives the
                ' scalar text, so an element that is an object or array is stored as "".
                For Each vItemKey As String In vJsonListArray.Key
                    Dim vItemValue As String = JVal(vJsonListArray.Thread(vItemKey))
                    vListThread.AddData(vItemValue, vItemIndex.ToString())
                    vItemIndex += 1
                Next
                If vItemIndex > 0 Then vListBoxThread.AddData("0", "SelectedIndex")
            End If
        End If
    End Sub

    ' ============================================================
    ' Remove
    ' ============================================================

    Public Sub RemoveBatch(vBatchName As String)
        Dim vBatchList As TreeDBClass = GetBatchList()
        ' A missing name gives ArgumentException before any transaction is opened. Otherwise the
        ' first matching batch or folder in depth-first order is removed, together with everything
        ' under it.
        Dim vNodeThread As TreeDBClass = FindNodeByTextAnyBatchTag(vBatchList, vBatchName)
        If vNodeThread Is Nothing Then
            Throw New ArgumentException("バッチまたはフォルダ '" & vBatchName & "' が見つかりません")
        End If

        mConfig.BeginTransaction()
        Try
            RemoveNodeByTextAnyBatchTag(vBatchList, vBatchName)
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ' ============================================================
    ' Export / Import / Remove for config/home
    ' ============================================================

    ''' <summary>
    ''' Home ノードを JSON 文字列にエクスポートする
    ''' </summary>
    Public Function ExportHome() As String
        ' Only the controls of the "HomeType" thread are exported; the lists and schedules under
        ' Home have their own exports.
        Dim vHomeNode As TreeDBClass = GetHomeNode()

        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        vSb.AppendLine("  ""type"": ""eDocArrangement2HomeConfig"",")
        vSb.Append("  ""home"": {")
        vSb.AppendLine()
        vSb.Append("    ""controls"": ")
        ' The home section has no key or children, only controls, in the same form node exports
        ' use, so ImportHome can reuse ValidateControls and WriteControlToDb.
        ExportControlsToJson(vHomeNode, "HomeType", vSb, "    ")
        vSb.AppendLine()
        vSb.AppendLine("  }")
        vSb.AppendLine("}")

        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' JSON 文字列を Home にインポートする
    ''' </summary>
    Public Sub ImportHome(vJsonString As String)
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        '  検証
        Dim vValidation As ValidationResult = ValidateHomeJson(vJsonString)
        If Not vValidation.IsValid Then
            Throw New ArgumentException("バリデーションエラー:" & vbCrLf & vValidation.ToMessage())
        End If
        If vValidation.Warnings.Count > 0 Then
            Console.Error.Write(vValidation.ToMessage())
        End If

        '  JSON パース
        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        Dim vHomeData As DataClass = JObjProp(vRootData, "home")
        Dim vJsonControls As DataClass = JObjProp(vHomeData, "controls")

        Dim vHomeNode As TreeDBClass = GetHomeNode()

        mConfig.BeginTransaction()
        Try
            ' 既存の HomeType 子を削除
            If vHomeNode.Exists("HomeType") Then
                vHomeNode.RemoveData("HomeType")
            End If

            If vJsonControls IsNot Nothing Then
                Dim vCtrlSchema As DataClass = GetSchemaControlsForTag("HomeType")
                Dim vTypeThread As TreeDBClass = vHomeNode.CreateThread("HomeType")
                If vCtrlSchema IsNot Nothing Then
                    For Each vCtrlName As String In vCtrlSchema.Key
                        If vCtrlSchema.DataType(vCtrlName) = DataClass.eDataType.Thread Then
                            Dim vSchemaData As DataClass = JObj(vCtrlSchema.Thread(vCtrlName))
                            If vSchemaData IsNot Nothing AndAlso vSchemaData.Exists("type") Then
                                Dim vCtrlType As String = JStrProp(vSchemaData, "type")
                                Dim vJsonValue As DataClass = Nothing
                                If vJsonControls.Exists(vCtrlName) Then
                                    vJsonValue = vJsonControls.Thread(vCtrlName)
                                End If
                                WriteControlToDb(vTypeThread, vCtrlName, vCtrlType, vSchemaData, vJsonValue)
                            End If
                        End If
                    Next
                End If
            End If

            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ' ============================================================
    ' Validate Home
    ' ============================================================

    Public Function ValidateHomeJson(vJsonString As String) As ValidationResult
        Dim vResult As New ValidationResult
        Dim vJson As New JsonClass
        Try
            vJson.Parse(vJsonString)
        Catch ex As Exception
            vResult.Errors.Add("JSON解析エラー: " & ex.Message)
            Return vResult
        End Try

        Dim vRootData As DataClass = JObj(vJson.Data)
        If vRootData Is Nothing Then
            vResult.Errors.Add("ルート要素がオブジェクトではありません")
            Return vResult
        End If

        '  type チェック
        Dim vType As String = JStrProp(vRootData, "type")
        ' The type may be absent. Besides the home type it also accepts the whole-configuration
        ' type, which lets ImportAll validate its home section with the full document.
        If vType <> "" AndAlso vType <> "eDocArrangement2HomeConfig" AndAlso vType <> "eDocArrangement2AllConfig" Then
            vResult.Errors.Add("typeが不正です (期待: eDocArrangement2HomeConfig, 実際: " & vType & ")")
        End If

        '  home セクション
        Dim vHomeProp As DataClass = JObjProp(vRootData, "home")
        If vHomeProp Is Nothing Then
            vResult.Errors.Add("homeセクションがありません")
            Return vResult
        End If

        Dim vJsonControls As DataClass = JObjProp(vHomeProp, "controls")
        If vJsonControls IsNot Nothing Then
            ' Only the controls are checked, against the "HomeType" section of the schema, with
            ' "home" as the path prefix in messages.
            ValidateControls("HomeType", vJsonControls, "home", vResult)
        End If
        Return vResult
    End Function

    ' ============================================================
    ' Export / Import / Remove for all batches
    ' ============================================================

    ''' <summary>
    ''' BatchList 直下の全ノードを JSON 形式でエクスポートする
    ''' </summary>
    Public Function ExportAllBatches() As String
        ' Exports only the direct Node children of BatchList. Folder contents come along inside
        ' each folder node. No "parent" property is written for these entries.
        Dim vBatchList As TreeDBClass = GetBatchList()

        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        vSb.AppendLine("  ""type"": ""eDocArrangement2BatchAllConfig"",")
        vSb.Append("  ""batches"": [")

        ' BatchList子のノードスレッドを収集
        Dim vNodes As New List(Of TreeDBClass)
        For Each vKey As String In vBatchList.Keys
            If vBatchList.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vBatchList.Thread(vKey)
                If vChild.Exists("ThreadType") AndAlso vChild.DataValue("ThreadType") = "Node" Then
                    vNodes.Add(vChild)
                End If
            End If
        Next

        If vNodes.Count > 0 Then
            vSb.AppendLine()
            For vIdx As Integer = 0 To vNodes.Count - 1
                vSb.Append("    ")
                ExportNodeToJson(vNodes(vIdx), vSb, "    ")
                If vIdx < vNodes.Count - 1 Then
                    vSb.AppendLine(",")
                Else
                    vSb.AppendLine()
                End If
            Next
            vSb.AppendLine("  ]")
        Else
            vSb.AppendLine("]")
        End If
        vSb.AppendLine("}")

        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' 全バッチノードを JSON 形式からインポートする
    ''' </summary>
    Public Sub ImportAllBatches(vJsonString As String, vForce As Boolean)
        ' Unlike ImportBatch, the entries are not checked by ValidateBatchJson: only the "batches"
        ' array is required, and all entries are imported in one transaction.
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        Dim vBatchesArr As DataClass = JArrProp(vRootData, "batches")
        If vBatchesArr Is Nothing Then
            Throw New ArgumentException("batchesセクションがありません")
        End If

        Dim vBatchList As TreeDBClass = GetBatchList()
        Dim vCount As Integer = 0

        mConfig.BeginTransaction()
        Try
            For Each vKey As String In vBatchesArr.Key
                If vBatchesArr.DataType(vKey) <> DataClass.eDataType.Thread Then Continue For

                Dim vNodeJsonVal As DataClass = vBatchesArr.Thread(vKey)
                Dim vNodeData As DataClass = JObj(vNodeJsonVal)
                If vNodeData Is Nothing Then Continue For

                ' Each entry supplies its own text, tag (BatchType by default) and optional
                ' parent, read from the entry object rather than from the document root.
                Dim vText As String = JStrProp(vNodeData, "text")
                Dim vTag As String = JStrProp(vNodeData, "tag")
                If String.IsNullOrEmpty(vTag) Then vTag = "BatchType"
                Dim vParentFolderName As String = JStrProp(vNodeData, "parent")

                '  既存のフォルダとバッチを確認
                Dim vExistingNode As TreeDBClass = FindNodeByTextAnyBatchTag(vBatchList, vText)
                Dim vAllRemoveResult As RemoveNodeResult = Nothing
                If vExistingNode IsNot Nothing Then
                    ' The transaction is rolled back before the InvalidOperationException is
                    ' thrown. The outer handler rethrows InvalidOperationException without a
                    ' second Rollback for that reason.
                    If Not vForce Then
                        mConfig.Rollback()
                        Throw New InvalidOperationException("バッチまたはフォルダ '" & vText & "' は既に存在します。上書きするには -force を指定してください。")
                    End If
                    vAllRemoveResult = RemoveNodeByTextAnyBatchTag(vBatchList, vText)
                End If

                '  フォルダ時、内部ノードのテキスト存在チェック・force ありなら削除
                If vTag = "FolderType" Then
                    ' For a folder entry, every batch or folder name inside it must be free. With
                    ' force each clash is removed, but only the top-level replacement keeps its
                    ' position.
                    Dim vChildNames As List(Of String) = CollectChildNamesFromJson(vNodeData)
                    For Each vChildName As String In vChildNames
                        If FindNodeByTextAnyBatchTag(vBatchList, vChildName) IsNot Nothing Then
                            If Not vForce Then
                                mConfig.Rollback()
                                Throw New InvalidOperationException("フォルダ内のノード '" & vChildName & "' は既に存在します。上書きするには -force を指定してください。")
                            End If
                            RemoveNodeByTextAnyBatchTag(vBatchList, vChildName)
                        End If
                    Next
                End If

                '  インポート先の親ノードを決定
                Dim vParentNode As TreeDBClass = Nothing
                Try
                    ' A missing parent folder raises InvalidOperationException. It is caught here
                    ' only to roll back first, since the outer handler rethrows that exception
                    ' type without rolling back.
                    vParentNode = ResolveImportParent(vBatchList, vAllRemoveResult, vParentFolderName)
                Catch ex As InvalidOperationException
                    mConfig.Rollback()
                    Throw
                End Try

                '  再帰的にインポート
                ImportNodeRecursive(vParentNode, vNodeJsonVal)

                '  再挿入の場合、元の位置にMoveThread
                If vAllRemoveResult IsNot Nothing AndAlso vAllRemoveResult.Removed Then
                    ' As in ImportBatch, a replaced node is moved back to its old position under
                    ' its old container.
                    Dim vNewKey As String = GetLastCreatedKey(vParentNode)
                    If Not String.IsNullOrEmpty(vNewKey) Then
                        vParentNode.MoveThread(vNewKey, vAllRemoveResult.Index)
                    End If
                End If

                vCount += 1
            Next

            mConfig.Commit()
            Console.WriteLine(vCount & "件のバッチをインポートしました")
        Catch ex As InvalidOperationException
            Throw
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 全バッチノードをDBから削除する
    ''' </summary>
    Public Sub RemoveAllBatches()
        ' Removes every Node child of BatchList, folders included with their contents. Keys are
        ' collected first so the removal loop does not change the collection being enumerated.
        Dim vBatchList As TreeDBClass = GetBatchList()

        Dim vToRemove As New List(Of String)
        For Each vKey As String In vBatchList.Keys
            If vBatchList.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vBatchList.Thread(vKey)
                If vChild.Exists("ThreadType") AndAlso vChild.DataValue("ThreadType") = "Node" Then
                    vToRemove.Add(vKey)
                End If
            End If
        Next

        If vToRemove.Count = 0 Then
            ' An empty list is an ArgumentException, so the caller can tell that nothing was
            ' removed.
            Throw New ArgumentException("削除対象のバッチがありません")
        End If

        mConfig.BeginTransaction()
        Try
            For Each vKey As String In vToRemove
                vBatchList.RemoveData(vKey)
            Next
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ' ============================================================
    ' Common List Operations
    ' ============================================================

    ''' <summary>
    ''' 一般リスト系タグのアイテム一覧を取得する
    ''' </summary>
    Public Function ListItems(vListName As String, vTag As String) As List(Of String)
        ' Lists only the direct children with the given tag. Unlike FindNodeByText, it does not
        ' look inside folders.
        Dim vResult As New List(Of String)
        Dim vListNode As TreeDBClass = GetListNode(vListName)
        For Each vKey As String In vListNode.Keys
            If vListNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vListNode.Thread(vKey)
                If vChild.Exists("Tag") AndAlso vChild.DataValue("Tag") = vTag Then
                    vResult.Add(vChild.DataValue("Text"))
                End If
            End If
        Next
        Return vResult
    End Function

    ''' <summary>
    ''' 一般リスト系タグの単一アイテムをエクスポートする
    ''' </summary>
    Public Function ExportItem(vListName As String, vTag As String, vItemName As String, vJsonType As String) As String
        Dim vListNode As TreeDBClass = GetListNode(vListName)
        ' Finds the item by display text and tag, searching into FolderType children as well, and
        ' fails with ArgumentException when there is no match.
        Dim vNodeThread As TreeDBClass = FindNodeByText(vListNode, vItemName, vTag)
        If vNodeThread Is Nothing Then
            Throw New ArgumentException("'" & vItemName & "' が見つかりません")
        End If

        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        ' The caller's type name is written into "type". ValidateItemJson and ImportAllItems
        ' compare against it, so an export of one list is rejected by another list's import.
        vSb.AppendLine("  ""type"": " & JsonEscapeString(vJsonType) & ",")
        vSb.Append("  ""tree"": ")
        ExportNodeToJson(vNodeThread, vSb, "  ")
        vSb.AppendLine()
        vSb.AppendLine("}")

        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' JSON 文字列を一般リスト系タグのアイテムとしてインポートする
    ''' </summary>
    Public Sub ImportItem(vListName As String, vTag As String, vJsonString As String, _
                           vJsonType As String, vForce As Boolean)
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        ' Checks the document type, tree.tag and a non-empty tree.text, and validates the controls
        ' against the schema section for vTag.
        Dim vValidation As ValidationResult = ValidateItemJson(vTag, vJsonString, vJsonType)
        If Not vValidation.IsValid Then
            Throw New ArgumentException("バリデーションエラー:" & vbCrLf & vValidation.ToMessage())
        End If
        If vValidation.Warnings.Count > 0 Then
            Console.Error.Write(vValidation.ToMessage())
        End If

        '  JSON パース
        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)
        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")
        Dim vItemText As String = JStrProp(vTreeData, "text")

        Dim vListNode As TreeDBClass = GetListNode(vListName)

        '  force時の既存アイテムの削除
        Dim vExistingNode As TreeDBClass = FindNodeByText(vListNode, vItemText, vTag)
        If vExistingNode IsNot Nothing Then
            If Not vForce Then
                Throw New InvalidOperationException("'" & vItemText & "' は既に存在します。上書きするには -force を指定してください。")
            End If
            vListNode.RemoveData(vExistingNode.Name)
        End If

        mConfig.BeginTransaction()
        Try
            ImportNodeRecursive(vListNode, JProp(JObj(vJson.Data), "tree"))
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 一般リスト系タグの単一アイテムをDBから削除する
    ''' </summary>
    Public Sub RemoveItem(vListName As String, vTag As String, vItemName As String)
        Dim vListNode As TreeDBClass = GetListNode(vListName)
        ' A missing item gives ArgumentException. The removal is its own transaction, rolled back
        ' on failure.
        Dim vNodeThread As TreeDBClass = FindNodeByText(vListNode, vItemName, vTag)
        If vNodeThread Is Nothing Then
            Throw New ArgumentException("'" & vItemName & "' が見つかりません")
        End If

        mConfig.BeginTransaction()
        Try
            vListNode.RemoveData(vNodeThread.Name)
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 一般リスト系タグの全アイテムをエクスポートする
    ''' </summary>
    Public Function ExportAllItems(vListName As String, vTag As String, vJsonType As String, _
                                      vArrayKey As String) As String
        Dim vListNode As TreeDBClass = GetListNode(vListName)
        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        vSb.AppendLine("  ""type"": " & JsonEscapeString(vJsonType) & ",")
        ' The array property name is supplied by the caller, for example "databases", and
        ' ImportAllItems must be given the same name.
        vSb.Append("  " & JsonEscapeString(vArrayKey) & ": [")
        Dim vNodes As New List(Of TreeDBClass)
        ' Only direct Node children of the list are exported, in key order, each through
        ' ExportNodeToJson.
        For Each vKey As String In vListNode.Keys
            If vListNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vListNode.Thread(vKey)
                If vChild.Exists("ThreadType") AndAlso vChild.DataValue("ThreadType") = "Node" Then
                    vNodes.Add(vChild)
                End If
            End If
        Next

        If vNodes.Count > 0 Then
            vSb.AppendLine()
            For vIdx As Integer = 0 To vNodes.Count - 1
                vSb.Append("    ")
                ExportNodeToJson(vNodes(vIdx), vSb, "    ")
                If vIdx < vNodes.Count - 1 Then
                    vSb.AppendLine(",")
                Else
                    vSb.AppendLine()
                End If
            Next
            vSb.AppendLine("  ]")
        Else
            vSb.AppendLine("]")
        End If
        vSb.AppendLine("}")

        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' 一般リスト系タグの全アイテムをインポートする
    ''' </summary>
    Public Sub ImportAllItems(vListName As String, vTag As String, vJsonString As String, _
                                vJsonType As String, vArrayKey As String, vForce As Boolean)
        ' The document type must match vJsonType exactly, and an absent type is rejected too,
        ' unlike ValidateItemJson. The items are not validated against the schema before they are
        ' written.
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)
        Dim vType As String = JStrProp(vRootData, "type")
        If vType <> vJsonType Then
            Throw New ArgumentException("typeが不正です (期待: " & vJsonType & ", 実際: " & vType & ")")
        End If

        Dim vItemsArr As DataClass = JArrProp(vRootData, vArrayKey)
        If vItemsArr Is Nothing Then
            Throw New ArgumentException(vArrayKey & "セクションがありません")
        End If

        Dim vListNode As TreeDBClass = GetListNode(vListName)
        Dim vCount As Integer = 0

        mConfig.BeginTransaction()
        Try
            For Each vKey As String In vItemsArr.Key
                If vItemsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vItemJsonVal As DataClass = vItemsArr.Thread(vKey)
                    Dim vItemData As DataClass = JObj(vItemJsonVal)
                    If vItemData Is Nothing Then Continue For

                    Dim vText As String = JStrProp(vItemData, "text")

                    ' 既存アイテムの確認
                    Dim vExisting As TreeDBClass = FindNodeByText(vListNode, vText, vTag)
                    If vExisting IsNot Nothing Then
                        If Not vForce Then
                            ' Rollback comes before the InvalidOperationException, and the
                            ' matching Catch below rethrows without a second rollback.
                            mConfig.Rollback()
                            Throw New InvalidOperationException("'" & vText & "' は既に存在します。上書きするには -force を指定してください。")
                        End If
                        vListNode.RemoveData(vExisting.Name)
                    End If
                    '  インポート
                    ImportNodeRecursive(vListNode, vItemJsonVal)
                    vCount += 1
                End If
            Next

            mConfig.Commit()
            Console.WriteLine(vCount & "件をインポートしました")
        Catch ex As InvalidOperationException
            Throw
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 一般リスト系タグの全アイテムをDBから削除する
    ''' </summary>
    Public Sub RemoveAllItems(vListName As String, vTag As String)
        ' Removes every Node child of the list in one transaction, collecting the keys first. An
        ' empty list is an ArgumentException.
        Dim vListNode As TreeDBClass = GetListNode(vListName)

        Dim vToRemove As New List(Of String)
        For Each vKey As String In vListNode.Keys
            If vListNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vListNode.Thread(vKey)
                If vChild.Exists("ThreadType") AndAlso vChild.DataValue("ThreadType") = "Node" Then
                    vToRemove.Add(vKey)
                End If
            End If
        Next

        If vToRemove.Count = 0 Then
            Throw New ArgumentException("削除対象がありません")
        End If

        mConfig.BeginTransaction()
        Try
            For Each vKey As String In vToRemove
                vListNode.RemoveData(vKey)
            Next
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    '   一般リスト系タグ用スキーマバリデーション
    Public Function ValidateItemJson(vTag As String, vJsonString As String, vJsonType As String) As ValidationResult
        Dim vResult As New ValidationResult
        Dim vJson As New JsonClass
        Try
            vJson.Parse(vJsonString)
        Catch ex As Exception
            vResult.Errors.Add("JSON解析エラー: " & ex.Message)
            Return vResult
        End Try

        Dim vRootData As DataClass = JObj(vJson.Data)
        If vRootData Is Nothing Then
            vResult.Errors.Add("ルート要素がオブジェクトではありません")
            Return vResult
        End If

        Dim vType As String = JStrProp(vRootData, "type")
        ' The type and tree.tag may be absent, but when present they must equal the expected
        ' values. Example: a mail-server export fed to the database import fails on type.
        If vType <> "" AndAlso vType <> vJsonType Then
            vResult.Errors.Add("typeが不正です (期待: " & vJsonType & ", 実際: " & vType & ")")
        End If

        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")
        If vTreeData Is Nothing Then
            vResult.Errors.Add("treeセクションがありません")
            Return vResult
        End If

        Dim vTreeTag As String = JStrProp(vTreeData, "tag")
        If vTreeTag <> "" AndAlso vTreeTag <> vTag Then
            vResult.Errors.Add("tree.tagが不正です (期待: " & vTag & ", 実際: " & vTreeTag & ")")
        End If

        Dim vText As String = JStrProp(vTreeData, "text")
        ' An empty text is an error because items are found, replaced and removed by their text.
        If String.IsNullOrEmpty(vText) Then
            vResult.Errors.Add("tree.textが空です（名前が必要です）")
        End If

        Dim vJsonControls As DataClass = JObjProp(vTreeData, "controls")
        If vJsonControls IsNot Nothing Then
            ' Controls are validated against the schema section for vTag, not for whatever tag the
            ' JSON names.
            ValidateControls(vTag, vJsonControls, "tree", vResult)
        End If
        Return vResult
    End Function

    ''' <summary>
    ''' データベース設定のインポート前検証（txtDatabaseUserDbPath の指定必須チェック）
    ''' </summary>
    Public Sub ValidateDatabaseImport(vJsonString As String)
        ' Throws ArgumentException directly instead of returning a ValidationResult, with the same
        ' "バリデーションエラー:" prefix the imports use. A parse failure propagates as thrown by JsonClass,
        ' and a document without a tree object passes, leaving that error to the other validation.
        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)
        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")
        If vTreeData Is Nothing Then Return

        Dim vJsonControls As DataClass = JObjProp(vTreeData, "controls")
        If vJsonControls Is Nothing Then
            Throw New ArgumentException("バリデーションエラー:" & vbCrLf & "データベース設定にはtxtDatabaseUserDbPathの指定が必須です")
        End If

        Dim vPath As String = ""
        If vJsonControls.Exists("txtDatabaseUserDbPath") Then
            Dim vVal As DataClass = vJsonControls.Thread("txtDatabaseUserDbPath")
            ' The path must be a plain JSON string. An object form such as {"text": "..."}, or any
            ' other kind, counts as missing.
            If JValueType(vVal) = "string" Then
                vPath = JVal(vVal)
            End If
        End If
        If String.IsNullOrEmpty(vPath) Then
            Throw New ArgumentException("バリデーションエラー:" & vbCrLf & "データベース設定にはtxtDatabaseUserDbPathの指定が必須です")
        End If
    End Sub
    ''' <summary>
    ''' 連番共有が有効な場合、連番共有ファイルに登録された番号で
    ''' JSON の txtSeqNumber の値を置き換える
    ''' </summary>
    ''' <returns>置き換え後の JSON 文字列</returns>
    Public Function ExportSeqNoWithSharedFile(vJsonString As String) As String
        ' Jsonをパース
        Dim vJson As New JsonClass
        ' Parse errors are not caught here. The input is returned unchanged unless sharing is
        ' checked, a path is given, the node has text, the shared file exists, and it holds a
        ' non-empty number for that text.
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        ' Treeノードを処理
        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")
        If vTreeData Is Nothing Then Return vJsonString

        ' Controlsセクションを処理
        Dim vJsonControls As DataClass = JObjProp(vTreeData, "controls")
        If vJsonControls Is Nothing Then Return vJsonString

        ' 連番共有チェックボックスの確認
        Dim vIsSharechecked As Boolean = False
        If vJsonControls.Exists("chkSeqNumberShare") Then
            Dim vCheckBox As DataClass = vJsonControls.Thread("chkSeqNumberShare")
            ' JVal returns "" rather than Nothing, so a JSON true and the string "true" (in any
            ' case) both count as checked; an object form reads as "" and counts as not shared.
            Dim vCheckedValue As String = JVal(vCheckBox)
            ' checkedという値がtrueかそれ以外かの判定だけし
            If vCheckedValue IsNot Nothing Then
                ' チェックボックスの値をbooleanはCheckedValueはstringであることに注意
                vIsSharechecked = (vCheckedValue.ToLower() = "true")
            End If
        End If
        If Not vIsSharechecked Then
            '   連番共有チェックがonでなければそのまま返す
            Return vJsonString
        End If

        ' 連番共有
        ' 【パスの抽出】ファイルパスを取得
        Dim vSeqNumberShareFilePath As String = ""
        If vJsonControls.Exists("txtSeqNumberShareFilePath") Then
            Dim vPathTextBox As DataClass = vJsonControls.Thread("txtSeqNumberShareFilePath")
            vSeqNumberShareFilePath = JVal(vPathTextBox)
        End If
        If String.IsNullOrEmpty(vSeqNumberShareFilePath) Then
            '   パスが空ならそのまま返す
            Return vJsonString
        End If

        ' マクロを解決
        Dim vMacroResolvedPath As String = vSeqNumberShareFilePath
        ' If macro expansion fails, the unexpanded path is used as it stands.
        Try
            Dim vAppMacroInConfig As New AppMacroInConfigClass(New StringTokenizerOfeDocArrangementClass, New MessageControlClass)
            vMacroResolvedPath = vAppMacroInConfig.ParseMacro(vSeqNumberShareFilePath)
        Catch
        End Try

        ' ノードのテキストを取得（連番共有ファイルのキーとして使用）
        Dim vTitle As String = JStrProp(vTreeData, "text")
        If String.IsNullOrEmpty(vTitle) Then
            Return vJsonString
        End If

        Try
            ' 連番共有ファイルの存在チェック
            If Not File.Exists(vMacroResolvedPath) Then
                Return vJsonString
            End If

            ' 連番共有ファイルを読み込む
            Dim vSeqNumberTreeDB As New TreeDBClass(vMacroResolvedPath, 65536)
            Try
                ' The read happens inside a transaction that ends in Rollback on both the success
                ' path and the error path, and Disconnect always runs in Finally, so this lookup
                ' commits nothing to the shared file.
                vSeqNumberTreeDB.BeginTransaction()
                Dim vSequenceNumber As String = ""
                Dim vSeqThread As TreeDBClass = vSeqNumberTreeDB.CreateThread("連番")
                Dim vTitleThread As TreeDBClass = vSeqThread.CreateThread(vTitle)
                vSequenceNumber = vTitleThread.DataValue("番号")
                vSeqNumberTreeDB.Rollback()

                ' txtSeqNumberのテキストを連番共有から取得した値で書き換え
                If Not String.IsNullOrEmpty(vSequenceNumber) Then
                    ' Only the exported JSON text is changed, through a text replacement; the
                    ' config database is not touched.
                    Return ReplaceJsonControlValue(vJsonString, "txtSeqNumber", vSequenceNumber)
                End If
            Catch ex As Exception
                vSeqNumberTreeDB.Rollback()
            Finally
                vSeqNumberTreeDB.Disconnect()
            End Try

        Catch ex As Exception
        End Try

        Return vJsonString
    End Function

    ''' <summary>
    ''' 連番共有が有効な場合、コントロールの連番と最終リセット日を連番共有ファイルに書き込む
    ''' </summary>
    ''' <param name="vListName">連番リスト名</param>
    ''' <param name="vTag">Tag名（SequentialNumberType）</param>
    ''' <param name="vItemName">アイテム名（タイトル）</param>
    Public Sub ImportSeqNoSharedFile(ByVal vListName As String, ByVal vTag As String, ByVal vItemName As String)
        ' 連番リストからアイテムを取得
        Dim vListNode As TreeDBClass = GetListNode(vListName)
        ' Works on the item as stored in the config database, not on JSON, so it is meant to run
        ' after the item has been imported. It returns silently when the item, its control thread,
        ' the share checkbox or the path control is missing.
        Dim vItemNode As TreeDBClass = FindNodeByText(vListNode, vItemName, vTag)

        If vItemNode Is Nothing OrElse Not vItemNode.Exists(vTag) Then
            Return
        End If

        Dim vControlsNode As TreeDBClass = vItemNode.Thread(vTag)

        ' 連番共有チェックボックスの状態を確認
        If Not vControlsNode.Exists("chkSeqNumberShare") Then
            Return
        End If

        Dim vShareCheckValue As String = vControlsNode.Thread("chkSeqNumberShare").DataValue("Checked")
        ' The comparison is exact and case-sensitive. It matches the "True" that WriteCheckBox
        ' stores, and a lower-case "true" would not pass.
        If vShareCheckValue <> "True" Then
            Return
        End If

        ' 連番共有ファイルパスを取得（未設定の場合はデフォルト値をセット）
        If Not vControlsNode.Exists("txtSeqNumberShareFilePath") Then
            Return
        End If

        Dim vSeqNumberShareFilePath As String = vControlsNode.Thread("txtSeqNumberShareFilePath").DataValue("Text")
        Try
            Dim vAppMacroInConfig As New AppMacroInConfigClass(New StringTokenizerOfeDocArrangementClass, New MessageControlClass)
            vSeqNumberShareFilePath = vAppMacroInConfig.ParseMacro(vSeqNumberShareFilePath)
        Catch
        End Try
        ' An empty path, after macro expansion, is replaced by a fixed default path. That path is
        ' also stored in the item's path control and committed on mConfig, so the configuration
        ' shows the file actually used.
        If String.IsNullOrEmpty(vSeqNumberShareFilePath) Then
            vSeqNumberShareFilePath = "C:\ProgramData\ExampleSoft\eDocArrangement2\連番管理\連番_cli.db"
            vControlsNode.Thread("txtSeqNumberShareFilePath").AddData(vSeqNumberShareFilePath, "Text")
            mConfig.Commit()
        End If

        ' txtSeqNumber の値を取得（未設定の場合は "1" をセット）
        Dim vSeqNumberTextValue As String = "1"
        If vControlsNode.Exists("txtSeqNumber") Then
            vSeqNumberTextValue = vControlsNode.Thread("txtSeqNumber").DataValue("Text")
            If String.IsNullOrEmpty(vSeqNumberTextValue) Then
                vSeqNumberTextValue = "1"
            End If
        End If

        ' txtSeqNumberLastResetDay の値を取得（未設定の場合は空）
        Dim vLastResetDayValue As String = ""
        If vControlsNode.Exists("txtSeqNumberLastResetDay") Then
            vLastResetDayValue = vControlsNode.Thread("txtSeqNumberLastResetDay").DataValue("Text")
        End If

        ' 連番共有ファイルの格納ディレクトリを作成する
        Try
            ' The folder for the shared file is created if needed. A failure is rethrown as a
            ' general Exception whose message names the step.
            Dim vDir As String = Path.GetDirectoryName(vSeqNumberShareFilePath)
            If Not Directory.Exists(vDir) Then
                Directory.CreateDirectory(vDir)
            End If
        Catch ex As Exception
            Throw New Exception("連番共有ファイルのフォルダを作成できません: " & ex.Message)
        End Try

        ' 連番共有ファイルに書き込み
        Dim vSeqTreeDb As New TreeDBClass(vSeqNumberShareFilePath, 65536)
        Try
            vSeqTreeDb.BeginTransaction()
            ' The layout is a "連番" thread, then one thread per item name holding "番号" and
            ' "最終リセット日". These are the same entries ExportSeqNoWithSharedFile reads back.
            Dim vTitleThread As TreeDBClass = vSeqTreeDb.CreateThread("連番").CreateThread(vItemName)
            vTitleThread.AddData(vSeqNumberTextValue, "番号")
            vTitleThread.AddData(vLastResetDayValue, "最終リセット日")
            vSeqTreeDb.Commit()
        Catch ex As Exception
            ' A failed write is rolled back and rethrown as a general Exception with the original
            ' message; Disconnect runs in every case.
            vSeqTreeDb.Rollback()
            Throw New Exception("連番共有ファイルの書き込みに失敗しました: " & ex.Message)
        Finally
            vSeqTreeDb.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' インポート前に連番共有の設定を確認する
    ''' </summary>
    ''' <param name="vJsonString">インポートするJSON文字列</param>
    Public Sub ValidateSeqNoSharePath(ByVal vJsonString As String)
        ' Jsonをパース
        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        ' Treeノードを処理
        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")
        If vTreeData Is Nothing Then Return

        ' Controlsセクションを処理
        Dim vJsonControls As DataClass = JObjProp(vTreeData, "controls")
        If vJsonControls Is Nothing Then Return

        ' 連番共有チェックボックスの確認
        Dim vIsSharechecked As Boolean = False
        If vJsonControls.Exists("chkSeqNumberShare") Then
            Dim vCheckBox As DataClass = vJsonControls.Thread("chkSeqNumberShare")
            Dim vCheckedValue As String = JVal(vCheckBox)
            If vCheckedValue IsNot Nothing Then
                vIsSharechecked = (vCheckedValue.ToLower() = "true")
            End If
        End If

        If vIsSharechecked AndAlso vJsonControls.Exists("txtSeqNumberShareFilePath") Then
            Dim vPathTextBox As DataClass = vJsonControls.Thread("txtSeqNumberShareFilePath")
            Dim vSeqNumberShareFilePath As String = JVal(vPathTextBox)
            If vSeqNumberShareFilePath IsNot Nothing AndAlso vSeqNumberShareFilePath = "" Then
                ' パスが空の場合は何もしない
            End If
        End If
    End Sub

    ''' <summary>
    ''' JSON文字列内の特定のコントロール値を置換する
    ''' </summary>
    Private Function ReplaceJsonControlValue(ByVal vJsonString As String, ByVal vControlName As String, ByVal vNewValue As String) As String
        ' "vControlName": "任意の文字列" のようなパターンを "vControlName": "vNewValue" に置換
        Dim vPattern As String = """" & vControlName & """: ""[^""]*"""
        Dim vReplacement As String = """" & vControlName & """: " & JsonEscapeString(vNewValue)
        Return System.Text.RegularExpressions.Regex.Replace(vJsonString, vPattern, vReplacement)
    End Function

    ' ============================================================
    ' Export All / Import All
    ' ============================================================

    ''' <summary>
    ''' 全体エクスポート JSON（home, databases, mailservers, seqnos, batches を含む）
    ''' </summary>
    Public Function ExportAll() As String
        ' The sections are written in a fixed order: home, databases, mailservers, seqnos,
        ' batches. ImportAll reads the same property names, and the home section uses the same
        ' form as ExportHome.
        Dim vHomeNode As TreeDBClass = GetHomeNode()

        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        vSb.AppendLine("  ""type"": ""eDocArrangement2AllConfig"",")

        '  home
        vSb.AppendLine("  ""home"": {")
        vSb.Append("    ""controls"": ")
        ExportControlsToJson(vHomeNode, "HomeType", vSb, "    ")
        vSb.AppendLine()
        vSb.AppendLine("  },")

        '  databases, mailservers, seqnos, batches（各リストのノードを出力）
        ExportAllNodesArray(vSb, "DatabaseList", "databases")
        ' ExportAllNodesArray ends without a newline, so the caller puts ",\n" between sections
        ' and only a newline after the last one.
        vSb.AppendLine(",")
        ExportAllNodesArray(vSb, "MailServerList", "mailservers")
        vSb.AppendLine(",")
        ExportAllNodesArray(vSb, "SequentialNumberList", "seqnos")
        vSb.AppendLine(",")
        ExportAllNodesArray(vSb, "BatchList", "batches")
        vSb.AppendLine()

        vSb.AppendLine("}")

        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' 一般リストのノードを JSON 配列としてエクスポートする
    ''' </summary>
    Private Sub ExportAllNodesArray(ByVal vSb As System.Text.StringBuilder, ByVal vListName As String, ByVal vArrayKey As String)
        ' The array name is written as given without escaping; callers pass fixed names. Only the
        ' list's direct Node children are exported.
        Dim vListNode As TreeDBClass = GetListNode(vListName)

        vSb.Append("  """ & vArrayKey & """: [")

        '  リスト内の全ノードスレッドを収集
        Dim vNodes As New List(Of TreeDBClass)
        For Each vKey As String In vListNode.Keys
            If vListNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vListNode.Thread(vKey)
                If vChild.Exists("ThreadType") AndAlso vChild.DataValue("ThreadType") = "Node" Then
                    vNodes.Add(vChild)
                End If
            End If
        Next

        If vNodes.Count > 0 Then
            vSb.AppendLine()
            For vIdx As Integer = 0 To vNodes.Count - 1
                vSb.Append("    ")
                ExportNodeToJson(vNodes(vIdx), vSb, "    ")
                If vIdx < vNodes.Count - 1 Then
                    vSb.AppendLine(",")
                Else
                    vSb.AppendLine()
                End If
            Next
            vSb.Append("  ]")
        Else
            ' An empty list gives "[]" on the same line as its name, like the other exports.
            vSb.Append("]")
        End If
    End Sub

    ''' <summary>
    ''' 全体インポート（Home, Databases, MailServers, SequentialNumbers, Batches）
    ''' </summary>
    Public Sub ImportAll(ByVal vJsonString As String, ByVal vForce As Boolean)
        ' Home and each section commit separately, so a failure in a later section leaves earlier
        ' sections imported. Batches go through ImportAllBatches, which finds existing batches and
        ' folders by name and puts replacements back at their old position.
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        Dim vJson As New JsonClass
        ' A parse error propagates as thrown by JsonClass, before anything is imported.
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        Dim vType As String = JStrProp(vRootData, "type")
        ' Only the whole-configuration type is accepted; a single-section export is rejected with
        ' ArgumentException.
        If vType <> "eDocArrangement2AllConfig" Then
            Throw New ArgumentException("typeが不正です (期待: eDocArrangement2AllConfig, 実際: " & vType & ")")
        End If

        '  Homeのインポート
        Dim vHomeData As DataClass = JObjProp(vRootData, "home")
        If vHomeData IsNot Nothing Then
            Dim vJsonControls As DataClass = JObjProp(vHomeData, "controls")
            ' The home section is validated by passing the whole document to ValidateHomeJson,
            ' which accepts this document type and reads only "home".
            Dim vValidation As ValidationResult = ValidateHomeJson(vJsonString)
            If Not vValidation.IsValid Then
                Throw New ArgumentException("共通設定バリデーションエラー:" & vbCrLf & vValidation.ToMessage())
            End If
            If vValidation.Warnings.Count > 0 Then
                Console.Error.Write(vValidation.ToMessage())
            End If
            Dim vHomeNode As TreeDBClass = GetHomeNode()
            mConfig.BeginTransaction()
            Try
                ' As in ImportHome, the home control thread is rebuilt from the schema, with JSON
                ' values taking precedence over schema defaults.
                If vHomeNode.Exists("HomeType") Then
                    vHomeNode.RemoveData("HomeType")
                End If
                If vJsonControls IsNot Nothing Then
                    Dim vCtrlSchema As DataClass = GetSchemaControlsForTag("HomeType")
                    Dim vTypeThread As TreeDBClass = vHomeNode.CreateThread("HomeType")
                    If vCtrlSchema IsNot Nothing Then
                        For Each vCtrlName As String In vCtrlSchema.Key
                            If vCtrlSchema.DataType(vCtrlName) = DataClass.eDataType.Thread Then
                                Dim vSchemaData As DataClass = JObj(vCtrlSchema.Thread(vCtrlName))
                                If vSchemaData IsNot Nothing AndAlso vSchemaData.Exists("type") Then
                                    Dim vCtrlType As String = JStrProp(vSchemaData, "type")
                                    Dim vJsonValue As DataClass = Nothing
                                    If vJsonControls.Exists(vCtrlName) Then
                                        vJsonValue = vJsonControls.Thread(vCtrlName)
                                    End If
                                    WriteControlToDb(vTypeThread, vCtrlName, vCtrlType, vSchemaData, vJsonValue)
                                End If
                            End If
                        Next
                    End If
                End If
                mConfig.Commit()
                Console.WriteLine("共通設定をインポートしました")
            Catch ex As Exception
                mConfig.Rollback()
                Throw
            End Try
        End If

        '  各リスト・セクションのインポート
        ImportAllSection(vRootData, "databases", "DatabaseList", "DatabaseType", vForce, "データベース")
        ImportAllSection(vRootData, "mailservers", "MailServerList", "MailServerType", vForce, "メールサーバー")
        ImportAllSection(vRootData, "seqnos", "SequentialNumberList", "SequentialNumberType", vForce, "連番")
        If JArrProp(vRootData, "batches") IsNot Nothing Then
            ' The whole document is handed over and parsed again; ImportAllBatches reads only its
            ' "batches" array.
            ImportAllBatches(vJsonString, vForce)
        End If
    End Sub

    ''' <summary>
    ''' 全体インポートの各セクションをインポートする
    ''' </summary>
    Private Sub ImportAllSection(ByVal vRoot As DataClass, ByVal vArrayKey As String, _
                                  ByVal vListName As String, ByVal vTag As String, _
                                  ByVal vForce As Boolean, ByVal vDisplayName As String)
        ' Works like ImportAllItems but returns quietly when the section is missing and does not
        ' check the document type. Each section is one transaction.
        Dim vItemsArr As DataClass = JArrProp(vRoot, vArrayKey)
        If vItemsArr Is Nothing Then Return

        Dim vListNode As TreeDBClass = GetListNode(vListName)
        Dim vCount As Integer = 0

        mConfig.BeginTransaction()
        Try
            For Each vItemKey2 As String In vItemsArr.Key
                If vItemsArr.DataType(vItemKey2) <> DataClass.eDataType.Thread Then Continue For
                Dim vItemJsonVal As DataClass = vItemsArr.Thread(vItemKey2)
                Dim vItemData As DataClass = JObj(vItemJsonVal)
                If vItemData Is Nothing Then Continue For
                Dim vText As String = JStrProp(vItemData, "text")
                Dim vExisting As TreeDBClass = FindNodeByText(vListNode, vText, vTag)
                If vExisting IsNot Nothing Then
                    If Not vForce Then
                        ' Rollback comes before the exception, matching the Catch below that
                        ' rethrows InvalidOperationException without rolling back again.
                        mConfig.Rollback()
                        Throw New InvalidOperationException(vDisplayName & " '" & vText & "' は既に存在します。上書きするには -force を指定してください。")
                    End If
                    vListNode.RemoveData(vExisting.Name)
                End If
                ImportNodeRecursive(vListNode, vItemJsonVal)
                vCount += 1
            Next
            mConfig.Commit()
            ' A count is printed only when at least one item was imported, so empty sections
            ' produce no output.
            If vCount > 0 Then Console.WriteLine(vCount & "件の" & vDisplayName & "をインポートしました")
        Catch ex As InvalidOperationException
            Throw
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ' ============================================================
    ' Internal Helpers
    ' ============================================================

    ''' <summary>
    ''' Home ノードを取得する
    ''' </summary>
    Private Function GetHomeNode() As TreeDBClass
        ' All lookups start from the "Home" thread directly under the root of the config tree.
        Return mConfig.Thread("Home")
    End Function

    ''' <summary>
    ''' BatchList ノードを取得する
    ''' </summary>
    Private Function GetBatchList() As TreeDBClass
        ' Batches and folders live in the BatchList thread under Home.
        Return mConfig.Thread("Home").Thread("BatchList")
    End Function

    ''' <summary>
    ''' Home 直下の指定リストノードを取得する
    ''' </summary>
    Private Function GetListNode(ByVal vListName As String) As TreeDBClass
        ' The general lists (for example DatabaseList and MailServerList) are threads directly
        ' under Home, named by the caller.
        Return mConfig.Thread("Home").Thread(vListName)
    End Function

    ''' <summary>
    ''' フォルダ内も含めて指定 Tag・指定テキストのノードを探す
    ''' </summary>
    Private Function FindNodeByText(ByVal vParent As TreeDBClass, ByVal vText As String, ByVal vTag As String) As TreeDBClass
        ' Depth-first search in key order that returns the first child matching both tag and text.
        ' It descends only into FolderType children, whatever vTag is. A folder that itself
        ' matches is returned before its contents are searched.
        For Each vKey As String In vParent.Keys
            If vParent.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vParent.Thread(vKey)
                If vChild.Exists("Tag") Then
                    Dim vChildTag As String = vChild.DataValue("Tag")
                    If vChildTag = vTag AndAlso vChild.DataValue("Text") = vText Then
                        Return vChild
                    End If
                    ' フォルダの場合、再帰的に探す
                    If vChildTag = "FolderType" Then
                        Dim vFound As TreeDBClass = FindNodeByText(vChild, vText, vTag)
                        If vFound IsNot Nothing Then
                            Return vFound
                        End If
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' BatchList 直下のフォルダを含めて指定名のノードを探す（BatchType, FolderType）
    ''' </summary>
    Private Function FindNodeByTextAnyBatchTag(ByVal vParent As TreeDBClass, ByVal vText As String) As TreeDBClass
        ' Same search as FindNodeByText, but a BatchType or a FolderType child matches the text.
        ' Batch and folder names therefore share one namespace for the collision checks.
        For Each vKey As String In vParent.Keys
            If vParent.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vParent.Thread(vKey)
                If vChild.Exists("Tag") Then
                    Dim vTag As String = vChild.DataValue("Tag")
                    If vTag = "BatchType" OrElse vTag = "FolderType" Then
                        If vChild.DataValue("Text") = vText Then
                            Return vChild
                        End If
                    End If
                    ' フォルダの場合、再帰的に探す
                    If vTag = "FolderType" Then
                        Dim vFound As TreeDBClass = FindNodeByTextAnyBatchTag(vChild, vText)
                        If vFound IsNot Nothing Then
                            Return vFound
                        End If
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' インポート時の挿入先親ノードを決定する
    ''' </summary>
    Private Function ResolveImportParent(ByVal vBatchList As TreeDBClass, ByVal vRemoveResult As RemoveNodeResult, ByVal vParentName As String) As TreeDBClass
        ' Priority order: the container of a replaced node, then a named folder
        ' (InvalidOperationException when it does not exist), then BatchList itself.
        If vRemoveResult IsNot Nothing AndAlso vRemoveResult.Removed Then
            Return vRemoveResult.Parent
        ElseIf Not String.IsNullOrEmpty(vParentName) Then
            Dim vParentNode As TreeDBClass = FindNodeByText(vBatchList, vParentName, "FolderType")
            If vParentNode Is Nothing Then
                Throw New InvalidOperationException("指定された親フォルダ '" & vParentName & "' が見つかりません")
            End If
            Return vParentNode
        End If
        Return vBatchList
    End Function

    ''' <summary>
    ''' 指定テキストのノードの親フォルダ名を探す（フォルダ直下にある場合のみ）
    ''' </summary>
    Private Function FindParentFolderName(ByVal vParent As TreeDBClass, ByVal vText As String) As String
        ' When the matching node is found, the answer depends on the container being searched at
        ' that moment: its Text if it is a folder, otherwise Nothing. A top-level hit and a miss
        ' both give Nothing, and both mean the export writes no "parent".
        For Each vKey As String In vParent.Keys
            If vParent.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vParent.Thread(vKey)
                If vChild.Exists("Tag") Then
                    Dim vTag As String = vChild.DataValue("Tag")
                    If vTag = "BatchType" OrElse vTag = "FolderType" Then
                        If vChild.DataValue("Text") = vText Then
                            If vParent.Exists("Tag") AndAlso vParent.DataValue("Tag") = "FolderType" Then
                                Return vParent.DataValue("Text")
                            End If
                            Return Nothing
                        End If
                    End If
                    If vTag = "FolderType" Then
                        Dim vFound As String = FindParentFolderName(vChild, vText)
                        If vFound IsNot Nothing Then
                            Return vFound
                        End If
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' BatchList直下のフォルダを含めて指定名のノードを削除し、削除した親ノードとインデックスを返す
    ''' </summary>
    Private Function RemoveNodeByTextAnyBatchTag(ByVal vParent As TreeDBClass, ByVal vText As String) As RemoveNodeResult
        ' vIndex is incremented before each check and counts every key, thread or not, so it is
        ' 1-based: a match at the third key gives Index 3. Parent is the container the node was
        ' removed from, possibly a folder. With no match, Removed is False and Parent is Nothing.
        Dim vIndex As Integer = 0
        For Each vKey As String In vParent.Keys
            vIndex += 1
            If vParent.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vParent.Thread(vKey)
                If vChild.Exists("Tag") Then
                    Dim vTag As String = vChild.DataValue("Tag")
                    If vTag = "BatchType" OrElse vTag = "FolderType" Then
                        If vChild.DataValue("Text") = vText Then
                            vParent.RemoveData(vKey)
                            Return New RemoveNodeResult With {.Removed = True, .Parent = vParent, .Index = vIndex}
                        End If
                    End If
                    If vTag = "FolderType" Then
                        Dim vResult As RemoveNodeResult = RemoveNodeByTextAnyBatchTag(vChild, vText)
                        If vResult.Removed Then
                            Return vResult
                        End If
                    End If
                End If
            End If
        Next
        Return New RemoveNodeResult With {.Removed = False}
    End Function

    ''' <summary>
    ''' JSONノードオブジェクトから子ノードのテキスト名をフラットに収集する（重複チェック用）
    ''' </summary>
    Private Function CollectChildNamesFromJson(ByVal vNodeObj As DataClass) As List(Of String)
        ' Returns a flat list of the batch and folder texts below a JSON node, at any depth,
        ' excluding the node itself. Other node types are neither listed nor descended into, and
        ' empty texts are skipped.
        Dim vResult As New List(Of String)
        Dim vChildrenArr As DataClass = JArrProp(vNodeObj, "children")
        If vChildrenArr Is Nothing Then Return vResult
        For Each vKey As String In vChildrenArr.Key
            If vChildrenArr.DataType(vKey) = DataClass.eDataType.Thread Then
                Dim vChild As DataClass = vChildrenArr.Thread(vKey)
                Dim vChildData As DataClass = JObj(vChild)
                If vChildData IsNot Nothing Then
                    Dim vChildTag As String = JStrProp(vChildData, "tag")
                    If vChildTag = "BatchType" OrElse vChildTag = "FolderType" Then
                        Dim vChildText As String = JStrProp(vChildData, "text")
                        If Not String.IsNullOrEmpty(vChildText) Then
                            vResult.Add(vChildText)
                        End If
                        If vChildTag = "FolderType" Then
                            vResult.AddRange(CollectChildNamesFromJson(vChildData))
                        End If
                    End If
                End If
            End If
        Next
        Return vResult
    End Function

    ''' <summary>
    ''' 重複しないノードキーを生成する
    ''' </summary>
    Private Function GetUniqueNodeKey(ByVal vParent As TreeDBClass, ByVal vBaseKey As String) As String
        ' The base key is returned as it is when free. Otherwise 0, 1, 2 and so on are appended
        ' until a free key is found. Example: "Copy" and "Copy0" taken → "Copy1".
        If Not vParent.Exists(vBaseKey) Then
            Return vBaseKey
        End If
        Dim i As Integer = 0
        Do
            Dim vCandidate As String = vBaseKey & i
            If Not vParent.Exists(vCandidate) Then
                Return vCandidate
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' 親ノードの最後に作成されたキーを返す（MoveThread用）
    ''' </summary>
    Private Function GetLastCreatedKey(ByVal vParent As TreeDBClass) As String
        ' Returns the last key in enumeration order, or "" when there are none. Callers use it
        ' right after creating a thread and take that key as the new thread.
        Dim vLastKey As String = ""
        For Each vKey As String In vParent.Keys
            vLastKey = vKey
        Next
        Return vLastKey
    End Function

    ''' <summary>
    ''' schema.json から指定の NodeType の imageKey を取得する
    ''' </summary>
    Private Function GetSchemaNodeImageKey(ByVal vNodeTypeName As String) As String
        ' Returns "" when the schema, its nodeTypes section or the type entry is missing, so the
        ' node is created with empty image keys.
        If mSchemaData Is Nothing Then Return ""
        Dim vRoot As DataClass = JObj(mSchemaData)
        Dim vNodeTypes As DataClass = JObjProp(vRoot, "nodeTypes")
        If vNodeTypes Is Nothing Then Return ""
        Dim vNodeDef As DataClass = JObjProp(vNodeTypes, vNodeTypeName)
        If vNodeDef Is Nothing Then Return ""
        Return JStrProp(vNodeDef, "imageKey")
    End Function

    ''' <summary>
    ''' schema.json から指定の NodeType の text を取得する
    ''' </summary>
    Private Function GetSchemaNodeText(ByVal vNodeTypeName As String) As String
        ' Falls back to the type name itself at every missing level. Example: a "Copy" type with
        ' no text in the schema gives "Copy".
        If mSchemaData Is Nothing Then Return vNodeTypeName
        Dim vRoot As DataClass = JObj(mSchemaData)
        Dim vNodeTypes As DataClass = JObjProp(vRoot, "nodeTypes")
        If vNodeTypes Is Nothing Then Return vNodeTypeName
        Dim vNodeDef As DataClass = JObjProp(vNodeTypes, vNodeTypeName)
        If vNodeDef Is Nothing Then Return vNodeTypeName
        Dim vText As String = JStrProp(vNodeDef, "text")
        If String.IsNullOrEmpty(vText) Then Return vNodeTypeName
        Return vText
    End Function

    ''' <summary>
    ''' schema.json から指定 Tag の controlSchemas セクションを取得する
    ''' </summary>
    Private Function GetSchemaControlsForTag(ByVal vTag As String) As DataClass
        ' The lookup uses the full tag, for example "BatchType" or "HomeType", not the type name.
        ' It returns the object that maps control names to their definitions, or Nothing at any
        ' missing level.
        If mSchemaData Is Nothing Then Return Nothing
        Dim vRoot As DataClass = JObj(mSchemaData)
        If vRoot Is Nothing Then Return Nothing
        Dim vCtrlSchemas As DataClass = JObjProp(vRoot, "controlSchemas")
        If vCtrlSchemas Is Nothing Then Return Nothing
        If Not vCtrlSchemas.Exists(vTag) Then Return Nothing
        Return JObj(vCtrlSchemas.Thread(vTag))
    End Function

    ''' <summary>
    ''' ComboBox の selectedValue から表示テキストを解決する
    ''' </summary>
    Private Function ResolveComboBoxText(ByVal vCtrlSchema As DataClass, ByVal vSelectedValue As String) As String
        ' Resolution order: a matching key in items, then the referenced enum, then the selected
        ' value itself, so the stored Text is never empty unless the value is.
        Dim vItemsArr As DataClass = JArrProp(vCtrlSchema, "items")
        If vItemsArr IsNot Nothing Then
            ' items を直接参照
            For Each vKey As String In vItemsArr.Key
                If vItemsArr.DataType(vKey) = DataClass.eDataType.Thread Then
                    Dim vItem As DataClass = JObj(vItemsArr.Thread(vKey))
                    If vItem IsNot Nothing AndAlso JStrProp(vItem, "key") = vSelectedValue Then
                        Return JStrProp(vItem, "text")
                    End If
                End If
            Next
        End If

        ' enum 参照を試みる
        If vCtrlSchema.Exists("_enumRef") Then
            Dim vEnumRef As String = JStrProp(vCtrlSchema, "_enumRef")
            Dim vEnumText As String = ResolveEnumText(vEnumRef, vSelectedValue)
            If Not String.IsNullOrEmpty(vEnumText) Then
                Return vEnumText
            End If
        End If

        ' 解決できない場合は selectedValue をそのまま返す
        Return vSelectedValue
    End Function

    ''' <summary>
    ''' schema.json の enums から指定されたキーの text を取得する
    ''' </summary>
    Private Function ResolveEnumText(ByVal vEnumName As String, ByVal vKey As String) As String
        ' Returns "" when any level is missing or the key is not listed. Callers treat "" as "not
        ' found".
        If mSchemaData Is Nothing Then Return ""
        Dim vRoot As DataClass = JObj(mSchemaData)
        If vRoot Is Nothing Then Return ""
        Dim vEnums As DataClass = JObjProp(vRoot, "enums")
        If vEnums Is Nothing Then Return ""
        Dim vEnumDef As DataClass = JObjProp(vEnums, vEnumName)
        If vEnumDef Is Nothing Then Return ""
        Dim vItemsArr As DataClass = JArrProp(vEnumDef, "items")
        If vItemsArr Is Nothing Then Return ""
        For Each vKey2 As String In vItemsArr.Key
            If vItemsArr.DataType(vKey2) = DataClass.eDataType.Thread Then
                Dim vItem As DataClass = JObj(vItemsArr.Thread(vKey2))
                If vItem IsNot Nothing AndAlso JStrProp(vItem, "key") = vKey Then
                    Return JStrProp(vItem, "text")
                End If
            End If
        Next
        Return ""
    End Function

    ' ============================================================
    ' JSON DataClass ヘルパー
    ' ============================================================

    ''' <summary>
    ''' DataClass がオブジェクトハッシュかを判定し、ハッシュスレッドを返す
    ''' </summary>
    Private Function JObj(ByVal data As DataClass) As DataClass
        ' In the parsed form an object value holds a "hash" thread whose entries are its
        ' properties. Anything else, or Nothing, gives Nothing, which lets calls be chained
        ' without checks in between.
        If data IsNot Nothing AndAlso data.Exists("hash") Then
            Return data.Thread("hash")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' DataClass の value（文字列）を取得する
    ''' </summary>
    Private Function JVal(ByVal data As DataClass) As String
        ' A scalar keeps its text under "value". Nothing, objects and arrays give "", so callers
        ' test for "" rather than for Nothing.
        If data IsNot Nothing AndAlso data.Exists("value") Then
            Return data.DataValue("value")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' オブジェクトスレッドからキーで DataClass を取得する
    ''' </summary>
    Private Function JProp(ByVal obj As DataClass, ByVal key As String) As DataClass
        ' Returns the property's value node as it is (still wrapped), or Nothing when the object
        ' is Nothing or lacks the key.
        If obj IsNot Nothing AndAlso obj.Exists(key) Then
            Return obj.Thread(key)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' オブジェクトスレッドからキーの文字列値を取得する
    ''' </summary>
    Private Function JStrProp(ByVal obj As DataClass, ByVal key As String) As String
        ' Combines JProp and JVal, so a missing property, a non-scalar value or a Nothing object
        ' all read as "".
        Return JVal(JProp(obj, key))
    End Function

    ''' <summary>
    ''' オブジェクトスレッドからキーの object を取得する
    ''' </summary>
    Private Function JObjProp(ByVal obj As DataClass, ByVal key As String) As DataClass
        ' Combines JProp and JObj: the property's value unwrapped to its "hash" thread, or Nothing
        ' when the property is missing or is not an object.
        Return JObj(JProp(obj, key))
    End Function

    ''' <summary>
    ''' オブジェクトスレッドからキーの配列を取得する
    ''' </summary>
    Private Function JArrProp(ByVal obj As DataClass, ByVal key As String) As DataClass
        ' Returns the element container under "array", whose entries are value nodes still to be
        ' unwrapped, or Nothing when the property is missing or is not an array.
        Dim vThread As DataClass = JProp(obj, key)
        If vThread IsNot Nothing AndAlso vThread.Exists("array") Then
            Return vThread.Thread("array")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' DataClass の型名を返す
    ''' </summary>
    Private Function JValueType(ByVal data As DataClass) As String
        ' "object" and "array" are recognised from the node's shape. Scalars report the kind
        ' recorded in "value_type", which callers compare with "string", "number" and "bool".
        ' Nothing gives "null", and a node with none of these entries gives "unknown".
        If data Is Nothing Then Return "null"
        If data.Exists("hash") Then Return "object"
        If data.Exists("array") Then Return "array"
        If data.Exists("value_type") Then Return data.DataValue("value_type")
        Return "unknown"
    End Function

    ''' <summary>
    ''' JSON コントロール値を取得する
    ''' </summary>
    Private Function GetJsonControlValue(ByVal vJsonValue As DataClass, ByVal vPropName As String, ByVal vDefault As String) As String
        ' A control may be given as a plain scalar or as an object holding a named property.
        ' Example: "abc" and {"text": "abc"} both give "abc" for a TextBox. A boolean, an array or
        ' an object without the property gives vDefault.
        If vJsonValue Is Nothing Then Return vDefault
        Select Case JValueType(vJsonValue)
            Case "string", "number" : Return JVal(vJsonValue)
            Case "object"
                Dim vObj As DataClass = JObj(vJsonValue)
                If vObj IsNot Nothing Then
                    Dim vProp As DataClass = JProp(vObj, vPropName)
                    If vProp IsNot Nothing Then Return JVal(vProp)
                End If
                Return vDefault
            Case Else : Return vDefault
        End Select
    End Function

    ''' <summary>
    ''' JSON コントロールの bool 値を取得する
    ''' </summary>
    Private Function GetJsonControlBoolValue(ByVal vJsonValue As DataClass, ByVal vPropName As String) As String
        ' Both a JSON boolean and a string are compared case-insensitively with "true". An object
        ' is read through the named property. Numbers, arrays and missing values give "False". The
        ' result always uses the capitalised form the config stores.
        If vJsonValue Is Nothing Then Return "False"
        Select Case JValueType(vJsonValue)
            Case "bool"
                Return If(JVal(vJsonValue).ToLower() = "true", "True", "False")
            Case "string"
                Return If(JVal(vJsonValue).ToLower() = "true", "True", "False")
            Case "object"
                Dim vObj As DataClass = JObj(vJsonValue)
                If vObj IsNot Nothing Then
                    Dim vProp As DataClass = JProp(vObj, vPropName)
                    If vProp IsNot Nothing Then
                        Return If(JVal(vProp).ToLower() = "true", "True", "False")
                    End If
                End If
                Return "False"
            Case Else
                Return "False"
        End Select
    End Function

    ''' <summary>
    ''' Produces a quoted JSON string literal, and a Nothing value becomes a bare null. Quote,
    ''' backslash, LF, CR and tab are escaped; every other character, including other control
    ''' characters, is copied unchanged. Example: a"b\c → "a\"b\\c".
    ''' </summary>
    Private Function JsonEscapeString(ByVal value As String) As String
        If value Is Nothing Then Return "null"
        Dim vSb As New StringBuilder
        vSb.Append(""""c)
        For Each vChar As Char In value
            Select Case vChar
                Case """"c : vSb.Append("\""")
                Case "\"c : vSb.Append("\\")
                Case ControlChars.Lf : vSb.Append("\n")
                Case ControlChars.Cr : vSb.Append("\r")
                Case ControlChars.Tab : vSb.Append("\t")
                Case Else : vSb.Append(vChar)
            End Select
        Next
        vSb.Append(""""c)
        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' The result of a removal by name: whether a node was removed, the container it was removed
    ''' from, and its 1-based position there. Parent and Index are set only when Removed is True.
    ''' </summary>
    Private Class RemoveNodeResult
        Public Removed As Boolean
        Public Parent As TreeDBClass
        Public Index As Integer
    End Class

    '  スケジュール Schema 関連
    ''' <summary>
    ''' 埋め込みリソースからスケジュールスキーマ JSON を読み込む
    ''' </summary>
    Public Sub LoadScheduleSchema()
        ' Replaces mSchemaData with the schedule schema, so every later validation and import on
        ' this instance uses it. A missing resource or a parse failure leaves the previous schema
        ' in place.
        Try
            Dim vJson As String = ReadEmbeddedResource(SCHEDULE_SCHEMA_RESOURCE)
            If Not String.IsNullOrEmpty(vJson) Then
                Dim vJsonClass As New JsonClass
                vJsonClass.Parse(vJson)
                mSchemaData = vJsonClass.Data
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 埋め込みリソースから任意のリソースを読み込む
    ''' </summary>
    Private Shared Function ReadEmbeddedResource(ByVal vResourceName As String) As String
        ' The same reading steps as ReadEmbeddedSchema, for any resource name. A name that is not
        ' embedded gives Nothing instead of an exception.
        Using vStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(vResourceName)
            If vStream Is Nothing Then Return Nothing
            Using vReader As New StreamReader(vStream, Encoding.UTF8)
                Return vReader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' 埋め込みリソースからスケジュールスキーマ JSON のテキストを取得する（デバッグ用）
    ''' </summary>
    Public Shared Function GetEmbeddedScheduleSchemaJson() As String
        Try
            ' Any exception while reading is turned into Nothing.
            Return ReadEmbeddedResource(SCHEDULE_SCHEMA_RESOURCE)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' スケジュール一覧を取得する
    ''' </summary>
    Public Function ListSchedules() As List(Of String)
        Dim vResult As New List(Of String)
        Dim vHomeNode As TreeDBClass = GetHomeNode()
        ' Schedules are direct children of Home tagged "ScheduleType", not members of a list
        ' thread, so no folders are searched.
        For Each vKey As String In vHomeNode.Keys
            If vHomeNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vHomeNode.Thread(vKey)
                If vChild.Exists("Tag") AndAlso vChild.DataValue("Tag") = "ScheduleType" Then
                    vResult.Add(vChild.DataValue("Text"))
                End If
            End If
        Next
        Return vResult
    End Function

    ''' <summary>
    ''' 単一スケジュールをエクスポートする
    ''' </summary>
    Public Function ExportSchedule(ByVal vScheduleName As String) As String
        Dim vHomeNode As TreeDBClass = GetHomeNode()
        ' Lookup by display text among Home's direct children. A missing schedule is an
        ' ArgumentException.
        Dim vScheduleNode As TreeDBClass = FindScheduleNodeByText(vHomeNode, vScheduleName)
        If vScheduleNode Is Nothing Then
            Throw New ArgumentException("スケジュール '" & vScheduleName & "' が見つかりません")
        End If

        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        vSb.AppendLine("  ""type"": ""eDocArrangement2ScheduleConfig"",")
        vSb.Append("  ""tree"": ")
        ExportNodeToJson(vScheduleNode, vSb, "  ")
        vSb.AppendLine()
        vSb.AppendLine("}")
        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' 全スケジュールをエクスポートする
    ''' </summary>
    Public Function ExportAllSchedules() As String
        Dim vHomeNode As TreeDBClass = GetHomeNode()

        Dim vSb As New System.Text.StringBuilder
        vSb.AppendLine("{")
        vSb.AppendLine("  ""version"": ""1.0"",")
        ' Carries the home controls as well as the schedules; ImportAllSchedules restores both
        ' from this document.
        vSb.AppendLine("  ""type"": ""eDocArrangement2ScheduleAllConfig"",")

        '  Home セクション
        vSb.AppendLine("  ""home"": {")
        vSb.Append("    ""controls"": ")
        ExportControlsToJson(vHomeNode, "HomeType", vSb, "    ")
        vSb.AppendLine()
        vSb.AppendLine("  },")

        '  スケジュールセクション
        vSb.Append("  ""schedules"": [")

        Dim vNodes As New List(Of TreeDBClass)
        ' Exports only Home's direct children tagged ScheduleType, in key order.
        For Each vKey As String In vHomeNode.Keys
            If vHomeNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vHomeNode.Thread(vKey)
                If vChild.Exists("Tag") AndAlso vChild.DataValue("Tag") = "ScheduleType" Then
                    vNodes.Add(vChild)
                End If
            End If
        Next

        If vNodes.Count > 0 Then
            vSb.AppendLine()
            For vIdx As Integer = 0 To vNodes.Count - 1
                vSb.Append("    ")
                ExportNodeToJson(vNodes(vIdx), vSb, "    ")
                If vIdx < vNodes.Count - 1 Then
                    vSb.AppendLine(",")
                Else
                    vSb.AppendLine()
                End If
            Next
            vSb.AppendLine("  ]")
        Else
            vSb.AppendLine("]")
        End If

        vSb.AppendLine("}")
        Return vSb.ToString()
    End Function

    ''' <summary>
    ''' 単一スケジュールを JSON からインポートする
    ''' </summary>
    Public Sub ImportSchedule(ByVal vJsonString As String, ByVal vForce As Boolean)
        ' Requires the schema, and then the exact single-schedule type; the schedule itself is not
        ' validated against the schema.
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        Dim vType As String = JStrProp(vRootData, "type")
        If vType <> "eDocArrangement2ScheduleConfig" Then
            Throw New ArgumentException("typeが不正です (期待: eDocArrangement2ScheduleConfig, 実際: " & vType & ")")
        End If

        Dim vTreeData As DataClass = JObjProp(vRootData, "tree")
        Dim vScheduleText As String = JStrProp(vTreeData, "text")

        Dim vHomeNode As TreeDBClass = GetHomeNode()

        Dim vExistingNode As TreeDBClass = FindScheduleNodeByText(vHomeNode, vScheduleText)
        If vExistingNode IsNot Nothing Then
            If Not vForce Then
                Throw New InvalidOperationException("'" & vScheduleText & "' は既に存在します。上書きするには -force を指定してください。")
            End If
            ' With force, the existing schedule of that name is removed by its key. The
            ' replacement is created directly under Home and is not moved back to the old
            ' position.
            vHomeNode.RemoveData(vExistingNode.Name)
        End If

        mConfig.BeginTransaction()
        Try
            ' Node creation runs in a transaction that is rolled back on failure, and the
            ' exception is then rethrown.
            ImportNodeRecursive(vHomeNode, JProp(JObj(vJson.Data), "tree"))
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 全スケジュールを JSON からインポートする
    ''' </summary>
    Public Sub ImportAllSchedules(ByVal vJsonString As String, ByVal vForce As Boolean)
        If mSchemaData Is Nothing Then
            Throw New InvalidOperationException("schema.jsonが読み込まれていません。Import実行にはschema.jsonが必要です。")
        End If

        Dim vJson As New JsonClass
        vJson.Parse(vJsonString)
        Dim vRootData As DataClass = JObj(vJson.Data)

        Dim vType As String = JStrProp(vRootData, "type")
        If vType <> "eDocArrangement2ScheduleAllConfig" Then
            Throw New ArgumentException("typeが不正です (期待: eDocArrangement2ScheduleAllConfig, 実際: " & vType & ")")
        End If

        Dim vHomeNode As TreeDBClass = GetHomeNode()

        '  Home セクション: コントロールのみをインポート（他の Home ノードは上書きしない）
        Dim vHomeData As DataClass = JObjProp(vRootData, "home")
        If vHomeData IsNot Nothing Then
            Dim vJsonControls As DataClass = JObjProp(vHomeData, "controls")
            mConfig.BeginTransaction()
            Try
                ' Rebuilds the home control thread as ImportHome does, but without calling
                ' ValidateHomeJson first.
                If vHomeNode.Exists("HomeType") Then
                    vHomeNode.RemoveData("HomeType")
                End If
                If vJsonControls IsNot Nothing Then
                    Dim vCtrlSchema As DataClass = GetSchemaControlsForTag("HomeType")
                    Dim vTypeThread As TreeDBClass = vHomeNode.CreateThread("HomeType")
                    If vCtrlSchema IsNot Nothing Then
                        For Each vCtrlName As String In vCtrlSchema.Key
                            If vCtrlSchema.DataType(vCtrlName) = DataClass.eDataType.Thread Then
                                Dim vSchemaData As DataClass = JObj(vCtrlSchema.Thread(vCtrlName))
                                If vSchemaData IsNot Nothing AndAlso vSchemaData.Exists("type") Then
                                    Dim vCtrlType As String = JStrProp(vSchemaData, "type")
                                    Dim vJsonValue As DataClass = Nothing
                                    If vJsonControls.Exists(vCtrlName) Then
                                        vJsonValue = vJsonControls.Thread(vCtrlName)
                                    End If
                                    WriteControlToDb(vTypeThread, vCtrlName, vCtrlType, vSchemaData, vJsonValue)
                                End If
                            End If
                        Next
                    End If
                End If
                mConfig.Commit()
                Console.WriteLine("スケジュール共通設定をインポートしました")
            Catch ex As Exception
                mConfig.Rollback()
                Throw
            End Try
        End If

        ' スケジュールセクション
        Dim vSchedulesArr As DataClass = JArrProp(vRootData, "schedules")
        If vSchedulesArr IsNot Nothing Then

            '  force の場合、インポート開始前にDB上の既存スケジュールを削除
            If vForce Then
                Dim vToDelete As New List(Of String)
                For Each vExKey As String In vHomeNode.Keys
                    If vHomeNode.DataType(vExKey) = TreeDBClass.eDataType.Thread Then
                        Dim vExChild As TreeDBClass = vHomeNode.Thread(vExKey)
                        If vExChild.Exists("Tag") AndAlso vExChild.DataValue("Tag") = "ScheduleType" Then
                            vToDelete.Add(vExKey)
                        End If
                    End If
                Next
                If vToDelete.Count > 0 Then
                    mConfig.BeginTransaction()
                    Try
                        For Each vDelKey As String In vToDelete
                            vHomeNode.RemoveData(vDelKey)
                        Next
                        mConfig.Commit()
                    Catch ex As Exception
                        mConfig.Rollback()
                        Throw
                    End Try
                End If
            End If

            Dim vCount As Integer = 0
            For Each vKey As String In vSchedulesArr.Key
                If vSchedulesArr.DataType(vKey) <> DataClass.eDataType.Thread Then Continue For

                Dim vSchedData As DataClass = JObj(vSchedulesArr.Thread(vKey))
                If vSchedData Is Nothing Then Continue For

                Dim vText As String = JStrProp(vSchedData, "text")

                ' After a forced sweep, this lookup can only find schedules imported earlier in
                ' this loop, so a name repeated in the JSON replaces its earlier entry.
                Dim vExisting As TreeDBClass = FindScheduleNodeByText(vHomeNode, vText)
                If vExisting IsNot Nothing Then
                    If Not vForce Then
                        Throw New InvalidOperationException("'" & vText & "' は既に存在します。上書きするには -force を指定してください。")
                    End If
                    mConfig.BeginTransaction()
                    Try
                        vHomeNode.RemoveData(vExisting.Name)
                        mConfig.Commit()
                    Catch ex As Exception
                        mConfig.Rollback()
                        Throw
                    End Try
                End If

                ' Each schedule is created and committed on its own. A failure rolls back only
                ' that schedule and leaves the earlier ones committed.
                mConfig.BeginTransaction()
                Try
                    ImportNodeRecursive(vHomeNode, vSchedulesArr.Thread(vKey))
                    mConfig.Commit()
                    vCount += 1
                Catch ex As Exception
                    mConfig.Rollback()
                    Throw
                End Try
            Next

            Console.WriteLine(vCount & " 件のスケジュール設定をインポートしました")
        End If
    End Sub

    ''' <summary>
    ''' 単一スケジュールを DB から削除
    ''' </summary>
    Public Sub RemoveSchedule(ByVal vScheduleName As String)
        Dim vHomeNode As TreeDBClass = GetHomeNode()
        ' A missing schedule gives ArgumentException before any transaction is opened.
        Dim vScheduleNode As TreeDBClass = FindScheduleNodeByText(vHomeNode, vScheduleName)
        If vScheduleNode Is Nothing Then
            Throw New ArgumentException("スケジュール '" & vScheduleName & "' が見つかりません")
        End If

        mConfig.BeginTransaction()
        Try
            vHomeNode.RemoveData(vScheduleNode.Name)
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' 全スケジュールを DB から削除
    ''' </summary>
    Public Sub RemoveAllSchedules()
        Dim vHomeNode As TreeDBClass = GetHomeNode()

        ' Collects every ScheduleType child of Home before removing them in one transaction. With
        ' none present, it raises ArgumentException instead of succeeding silently.
        Dim vToRemove As New List(Of String)
        For Each vKey As String In vHomeNode.Keys
            If vHomeNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vHomeNode.Thread(vKey)
                If vChild.Exists("Tag") AndAlso vChild.DataValue("Tag") = "ScheduleType" Then
                    vToRemove.Add(vKey)
                End If
            End If
        Next

        If vToRemove.Count = 0 Then
            Throw New ArgumentException("削除対象のスケジュール設定がありません")
        End If

        mConfig.BeginTransaction()
        Try
            For Each vKey As String In vToRemove
                vHomeNode.RemoveData(vKey)
            Next
            mConfig.Commit()
        Catch ex As Exception
            mConfig.Rollback()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Home ノード直下の ScheduleType を検索
    ''' </summary>
    Private Function FindScheduleNodeByText(ByVal vHomeNode As TreeDBClass, ByVal vText As String) As TreeDBClass
        ' Looks only at Home's direct children and returns the first ScheduleType node whose Text
        ' matches exactly, or Nothing.
        For Each vKey As String In vHomeNode.Keys
            If vHomeNode.DataType(vKey) = TreeDBClass.eDataType.Thread Then
                Dim vChild As TreeDBClass = vHomeNode.Thread(vKey)
                If vChild.Exists("Tag") AndAlso vChild.DataValue("Tag") = "ScheduleType" AndAlso vChild.DataValue("Text") = vText Then
                    Return vChild
                End If
            End If
        Next
        Return Nothing
    End Function

    ' ============================================================
    ' Validation Result
    ' ============================================================

    Public Class ValidationResult
        ''' <summary>
        ''' Errors make IsValid false and stop imports. Warnings are kept apart, and the import
        ''' methods only print them.
        ''' </summary>
        Public ReadOnly Errors As New List(Of String)
        Public ReadOnly Warnings As New List(Of String)

        Public ReadOnly Property IsValid As Boolean
            Get
                ' Warnings do not affect the result, so a document with warnings and no errors
                ' counts as valid.
                Return Errors.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' Lists errors first, then warnings, each group under a header line with its count, for
        ''' example "エラー (1件):" followed by "  [ERROR] ...". When both lists are empty the result is
        ''' "".
        ''' </summary>
        Public Function ToMessage() As String
            Dim vSb As New System.Text.StringBuilder

            If Errors.Count > 0 Then
                vSb.AppendLine("エラー (" & Errors.Count & "件):")
                For Each vError As String In Errors
                    vSb.AppendLine("  [ERROR] " & vError)
                Next
            End If

            If Warnings.Count > 0 Then
                vSb.AppendLine("警告 (" & Warnings.Count & "件):")
                For Each vWarn As String In Warnings
                    vSb.AppendLine("  [WARN]  " & vWarn)
                Next
            End If

            Return vSb.ToString()
        End Function
    End Class
End Class
