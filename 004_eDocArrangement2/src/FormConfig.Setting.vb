' Builds a bulk search-and-replace over the setting tree and writes the chosen changes back into
' it. AllNodeCall walks a TreeDBClass node and its child threads recursively. For each string item
' that fits a known shape (a TextBox item, or a field of certain list views), it passes a label,
' an owner name from GetBatchName, the current value, a type name and a relative path to the
' shared mAppToolReplaceFormCommon helper. The Preview button computes replacement text into the
' result grid, and the Replace button writes the checked rows into mSetting through ThreadOfPath.
' InitializeControlOnToolReplaceType hands the grids and inputs to the helper and resets them, and
' changing a row's check disables Replace until Preview runs again.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits Form

    ''' <summary>
    ''' 自分自身と、自身の子すべてに対して、コールバックメソッドを実行
    ''' </summary>
    ''' <param name="aData"> 処理対象のノード </param>
    ''' <remarks> 処理対象ノード自身をまず処理してから再帰的に処理 </remarks>
    Public Sub AllNodeCall(aData As TreeDBClass)
        'コールバックメソッドの設定
        Dim CallBack As New TreeDBClass.DelegateVisit(AddressOf AllNodeCall)
        ' CallBack points back at this method, so passing it to each child thread's Accept makes
        ' the walk recursive. Keys are handled in the order .Keys returns them, so a child thread
        ' is visited at its own key's turn, between this node's string items rather than after all
        ' of them.
        With aData
            'キー一覧取得
            For Each Key In .Keys
                'データ項目の場合
                If (.DataType(Key) = TreeDBClass.eDataType.StringData) Then
                    '項目タイプの設定を変更 2020/08/13
                    If Key = "Type" AndAlso .DataValue(Key) = "TextBox" Then
                        ' Every branch builds the same relative path: the pattern captures what
                        ' follows a leading \root, so "\root\Home\X\" gives "\Home\X\". That path
                        ' is the last argument of each AddToolReplaceSearchResult call and also
                        ' feeds GetBatchName.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        ' The display label comes from mItemNameJP, keyed by node name. A node
                        ' missing from that dictionary falls back to its own name with False, and
                        ' that flag (Item2) becomes the first argument where every list-view
                        ' branch below passes True.
                        Dim vItemName = If(mItemNameJP.ContainsKey(aData.Name), mItemNameJP(aData.Name), Tuple.Create(aData.Name, False))
                        Dim vItemLabel As String = vItemName.Item1
                        ' For a TextBox item the value offered for replacement is the node's Text
                        ' entry, not the Type value that triggered the match.
                        Dim vItemValue As String = aData.DataValue("Text")
                        Dim vProcType As String = mAppToolReplaceFormCommon.GetCurrentProcType(vPath)
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(vItemName.Item2, vItemLabel, GetBatchName(vPath), vItemValue, vProcType, vPath)
                    End If

                    'アーカイブ対象--------------------------------------
                    'フォルダ名
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livArchiveTarget" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' Text two levels under a list-view node is an item caption. The
                        ' ColumnHeader test drops header captions that sit at the same depth, so
                        ' only real rows are offered.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "アーカイブ対象のフォルダ名", GetBatchName(vPath), aData.DataValue(Key), "ArchiveType", vPath)
                    End If

                    'ファイル名
                    If Key = "File" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Parent.Name = "livArchiveTarget" Then
                        ' Item fields such as File sit one level deeper than the item caption,
                        ' hence the three-parent test. The AndAlso chain of IsNot Nothing checks
                        ' stops before touching a missing ancestor near the root.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "アーカイブ対象のファイル名", GetBatchName(vPath), aData.DataValue(Key), "ArchiveType", vPath)
                    End If

                    'OCR--------------------------------------
                    'OCRエリア一覧のX座標
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livOcrAreaRectsList" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' The OCR area's X coordinate is the item caption itself. Y, Height and
                        ' Width sit one level deeper, which is why the replace handler writes X to
                        ' both Text and the SubItem child.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "OCRエリア一覧のX座標", GetBatchName(vPath), aData.DataValue(Key), "OcrType", vPath)
                    End If

                    'OCRエリア一覧のY座標、幅、高さ
                    If Key = "Y" OrElse Key = "Height" OrElse Key = "Width" Then
                        ' The key test runs first, so the ancestor chain is only walked for the
                        ' three OCR field names.
                        If aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                           AndAlso aData.Parent.Parent.Parent.Name = "livOcrAreaRectsList" Then
                            Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                            Dim vLabel As String = String.Empty
                            ' The suffix joined below yields, for example, "OCRエリア一覧の高さ". The
                            ' replace handler compares exactly these strings, so both sides must
                            ' change together.
                            Select Case Key
                                Case "Y"
                                    vLabel = "Y座標"
                                Case "Height"
                                    vLabel = "高さ"
                                Case "Width"
                                    vLabel = "幅"
                            End Select
                            mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "OCRエリア一覧の" & vLabel, GetBatchName(vPath), aData.DataValue(Key), "OcrType", vPath)
                        End If
                    End If

                    '読み飛ばし条件--------------------------------------
                    '読み飛ばし条件の項目名又は番号
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livReadTextSkipList" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' Same caption pattern as the other lists: skip-condition item captions,
                        ' excluding the ColumnHeader group.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "読み飛ばし条件の項目名又は番号", GetBatchName(vPath), aData.DataValue(Key), "ReadTextType", vPath)
                    End If

                    '読み飛ばし条件の値
                    If Key = "Value" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Parent.Name = "livReadTextSkipList" Then
                        ' Values of skip conditions are fields one level below the item, so they
                        ' use the three-parent test.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "読み飛ばし条件の値", GetBatchName(vPath), aData.DataValue(Key), "ReadTextType", vPath)
                    End If

                    '検索フォルダリスト--------------------------------------
                    '検索フォルダの検索フォルダ
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livSearchFileFolderList" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' Captions of the search-folder list are offered as folders under the
                        ' SearchFileType type.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "検索フォルダリストの検索フォルダ", GetBatchName(vPath), aData.DataValue(Key), "SearchFileType", vPath)
                    End If

                    '検索フォルダの検索フォルダの対象フォルダ(正規表現)、ファイル
                    If Key = "File" OrElse Key = "FolderRegexp" Then
                        ' File and FolderRegexp share one ancestor check; the Select below picks
                        ' the label suffix for each.
                        If aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                           AndAlso aData.Parent.Parent.Parent.Name = "livSearchFileFolderList" Then
                            Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                            Dim vLabel As String = String.Empty
                            Select Case Key
                                Case "File"
                                    vLabel = "ファイル"
                                Case "FolderRegexp"
                                    vLabel = "対象フォルダ(正規表現)"
                            End Select
                            mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "検索フォルダリストの" & vLabel, GetBatchName(vPath), aData.DataValue(Key), "SearchFileType", vPath)
                        End If
                    End If

                    'XDW操作(年月日指定)--------------------------------------
                    '条件の値
                    If Key = "Value" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Parent.Name = "livXdwGetAnnotationList" Then
                        ' Only the Value field of livXdwGetAnnotationList items is offered; its
                        ' label "条件の値" carries no list prefix, and the replace handler matches
                        ' that bare string.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "条件の値", GetBatchName(vPath), aData.DataValue(Key), "XdwGetAnnotationType", vPath)
                    End If

                    'グローバルデータ一覧--------------------------------------
                    '名前
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livGlobalDataList" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' Global data entries use type name HomeType; their names come from
                        ' captions and their strings from the deeper String field.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "グローバルデータ一覧の名前", GetBatchName(vPath), aData.DataValue(Key), "HomeType", vPath)
                    End If

                    '文字列
                    If Key = "String" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Parent.Name = "livGlobalDataList" Then
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "グローバルデータ一覧の文字列", GetBatchName(vPath), aData.DataValue(Key), "HomeType", vPath)
                    End If

                    'ローカルデータ一覧--------------------------------------
                    '名前
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livLocalDataList" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' Local data entries follow the global pattern but are reported under
                        ' BatchType.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "ローカルデータ一覧の名前", GetBatchName(vPath), aData.DataValue(Key), "BatchType", vPath)
                    End If

                    '文字列
                    If Key = "String" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Parent.Name = "livLocalDataList" Then
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "ローカルデータ一覧の文字列", GetBatchName(vPath), aData.DataValue(Key), "BatchType", vPath)
                    End If

                    '設定フォルダデータ一覧--------------------------------------
                    '名前
                    If Key = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Name = "livFolderDataList" AndAlso aData.Parent.Name <> "ColumnHeader" Then
                        ' Setting-folder data entries follow the same pattern under FolderType.
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "設定フォルダデータ一覧の名前", GetBatchName(vPath), aData.DataValue(Key), "FolderType", vPath)
                    End If

                    '文字列
                    If Key = "String" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing _
                       AndAlso aData.Parent.Parent.Parent.Name = "livFolderDataList" Then
                        Dim vPath As String = CommonLibClass.GetStringWithRegEx(.CurrentPath, "^\\root(.+)")
                        mAppToolReplaceFormCommon.AddToolReplaceSearchResult(True, "設定フォルダデータ一覧の文字列", GetBatchName(vPath), aData.DataValue(Key), "FolderType", vPath)
                    End If

                ' Thread entries are child nodes and are descended into; any other data type is
                ' skipped.
                ElseIf .DataType(Key) = TreeDBClass.eDataType.Thread Then
                    .Thread(Key).Accept(CallBack)
                End If
            Next
        End With
    End Sub

    ''' <summary> パスからデータの種類を返す </summary>
    ''' <param name="aPath"> パス </param>
    ''' <returns> データの種類を返す </returns>
    Private Function GetBatchName(aPath As String) As String
        ' Resolution order: batch owner, then setting folder, then a named database, mail server
        ' or sequential-number entry, and otherwise the fixed 共通設定 label. A non-empty BatchType
        ' name is compared with the name the helper gives for an empty type; if they differ, both
        ' are joined with a space, so "A" and "B" give "A B".
        Dim vBatchName As String = mAppToolReplaceFormCommon.GetNodeName(aPath, "BatchType")
        If vBatchName <> "" Then
            Dim vCurrentBatchName As String = mAppToolReplaceFormCommon.GetNodeName(aPath, "")
            If vBatchName = vCurrentBatchName Then
                '現在設定の場合
                Return vBatchName
            Else
                '履歴設定の場合
                Return vBatchName & " " & vCurrentBatchName
            End If
        End If
        ' Reached only when no batch name was found for the path.
        Dim vFolderType As String = mAppToolReplaceFormCommon.GetNodeName(aPath, "FolderType")
        If Not vFolderType = "" Then
            Return vFolderType
        End If
        ' The non-greedy pattern captures one segment after \DatabaseList\, so
        ' "\Home\DatabaseList\D1\Host\" yields "D1". The shown name is that entry's Text rather
        ' than its key, and a path with no backslash after the segment does not match.
        Dim vDatabaseName As String = CommonLibClass.GetStringWithRegEx(aPath, "\\DatabaseList\\(.+?)\\")
        If vDatabaseName <> "" Then
            Return mSetting.ThreadOfPath($"\Home\DatabaseList\{vDatabaseName}\").DataValue("Text")
        End If
        ' Mail servers resolve the same way, through the Text of \Home\MailServerList\{name}\.
        Dim vMailServerName As String = CommonLibClass.GetStringWithRegEx(aPath, "\\MailServerList\\(.+?)\\")
        If vMailServerName <> "" Then
            Return mSetting.ThreadOfPath($"\Home\MailServerList\{vMailServerName}\").DataValue("Text")
        End If
        ' Sequential-number entries resolve the same way as the two lists above.
        Dim vSequentialNumberName As String = CommonLibClass.GetStringWithRegEx(aPath, "\\SequentialNumberList\\(.+?)\\")
        If vSequentialNumberName <> "" Then
            Return mSetting.ThreadOfPath($"\Home\SequentialNumberList\{vSequentialNumberName}\").DataValue("Text")
        End If
        ' Paths matching none of the owners above are labelled as common settings.
        Return "共通設定"
    End Function

#Region "一括置換処理"
    ''' <summary> 一括置換プレビュー押下 </summary>
    ''' <param name="sender"> ボタン </param>
    ''' <param name="e"> イベント </param>
    Private Sub btnToolReplacePreview_Click(sender As Object, e As EventArgs) Handles btnToolReplacePreview.Click
        ' Column 0 holds the check, column 3 the current value and column 4 the preview. Unchecked
        ' rows get column 4 cleared, so a stale preview does not survive an uncheck.
        Try
            With gridToolReplaceSearchResult
                For vRowIndex = 0 To .Rows.Count - 1
                    Dim vSearchResultColumn As String = CType(.Rows(vRowIndex).Cells(3).Value, String)
                    If .Rows(vRowIndex).Cells(0).Value = True Then
                        ' An empty search string makes the whole value the target: the preview
                        ' becomes the replace text as is, even when that is empty.
                        If CType(txtToolReplaceSearchString.Text, String) = "" Then
                            '検索値が空の場合、すべて置換対象とする
                            .Rows(vRowIndex).Cells(4).Value = txtToolReplaceReplaceString.Text
                        Else
                            If chkToolReplaceSearchRegexp.Checked Then
                                ' Regex mode uses .NET substitution syntax, so "$1" in the replace
                                ' text inserts a captured group. An invalid pattern throws here,
                                ' is reported through ErrorMessage, and skips enabling Replace
                                ' below.
                                .Rows(vRowIndex).Cells(4).Value = System.Text.RegularExpressions.Regex.Replace(vSearchResultColumn, CType(txtToolReplaceSearchString.Text, String), CType(txtToolReplaceReplaceString.Text, String))
                            Else
                                ' Literal mode replaces every occurrence, case-sensitively, so
                                ' "a-a" with "a"→"b" gives "b-b".
                                .Rows(vRowIndex).Cells(4).Value = vSearchResultColumn.Replace(CType(txtToolReplaceSearchString.Text, String), CType(txtToolReplaceReplaceString.Text, String))
                            End If
                        End If
                    Else
                        .Rows(vRowIndex).Cells(4).Value = ""
                    End If
                Next
            End With
            ' Replace is enabled only after every row has been previewed without an exception.
            btnToolReplaceReplace.Enabled = True
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary> 検索結果のチェック変更 </summary>
    ''' <param name="sender"> グリッド </param>
    ''' <param name="e"> イベント </param>
    Private Sub gridToolReplaceSearchResult_CheckCellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles gridToolReplaceSearchResult.CellContentClick
        ' チェックを変更した後は、プレビューをやり直すまで実行不可とする
        If e.ColumnIndex = 0 Then
            ' Only clicks on the check column count; other cells leave a valid preview usable.
            btnToolReplaceReplace.Enabled = False
        End If
    End Sub

    ''' <summary> 一括置換実行押下 </summary>
    ''' <param name="sender"> ボタン </param>
    ''' <param name="e"> イベント </param>
    Private Sub btnToolReplaceReplace_Click(sender As Object, e As EventArgs) Handles btnToolReplaceReplace.Click
        Try
            ' Both buttons are disabled for the run and are re-enabled in this method only when
            ' the user declines the confirmation.
            btnToolReplaceReplace.Enabled = False
            btnToolReplacePreview.Enabled = False

            If CType(txtToolReplaceSearchString.Text, String) = "" Then
                ' With an empty search, every checked row would take the replace text regardless
                ' of its current value, so the user must confirm first.
                mMsg.MessageOut("検索値が空の場合、現在値に関係なく、置換値にすべて置き換わります。" & vbNewLine &
                           "また、置換値が空の場合は項目値が空になります。" & vbNewLine &
                           "実行してもよろしいですか？", "MsgBoxYesNo", "")
                ' Any answer other than Yes restores both buttons and writes nothing.
                If mMsg.MessageBoxResult <> MsgBoxResult.Yes Then
                    btnToolReplaceReplace.Enabled = True
                    btnToolReplacePreview.Enabled = True
                    Exit Sub
                End If
            End If
            With gridToolReplaceSearchResult
                For vRowIndex = 0 To .Rows.Count - 1
                    ' Column 6 holds the path given to ThreadOfPath, column 4 the previewed value
                    ' and column 5 the status. The written value is the preview, not a new
                    ' computation from the text boxes.
                    If .Rows(vRowIndex).Cells(0).Value = True Then

                        Dim vPath As String = CType(.Rows(vRowIndex).Cells(6).Value, String)
                        Dim vSearchResultColumn As String = CType(.Rows(vRowIndex).Cells(3).Value, String)
                        Dim vReplaceColumn As String = CType(.Rows(vRowIndex).Cells(4).Value, String)

                        ' Rows are dispatched on the label text in column 1, which must equal the
                        ' labels passed in AllNodeCall; any unmatched label falls to the generic
                        ' TextBox branch at the end.
                        If .Rows(vRowIndex).Cells(1).Value = "アーカイブ対象のフォルダ名" Then
                            ' Caption-type rows are handed to the helper with only the row index;
                            ' the helper reads the grid itself.
                            mAppToolReplaceFormCommon.ReplaceKeyPartOfItemWithKeyAndValueAsKeyInListView(vRowIndex)
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "アーカイブ対象のファイル名" Then
                            mAppToolReplaceFormCommon.ReplaceValuePartOfItemWithKeyAndValueAsKeyInListView(vRowIndex, "File")
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "OCRエリア一覧のX座標" Then
                            ' OCR coordinates and sizes refuse an empty replacement and mark the
                            ' row instead of writing.
                            If vReplaceColumn = "" Then
                                .Rows(vRowIndex).Cells(5).Value = "置換不可(空文字)"
                            Else
                                ' The item's node name is read before writing, because it is the
                                ' key of the matching SubItem entry.
                                Dim vKey As String = mSetting.ThreadOfPath(vPath).Name
                                ' AddData takes the value first and the key second.
                                mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "Text")
                                ' The X value is also stored in SubItem under the item's own name,
                                ' so the caption and that entry stay equal.
                                mSetting.ThreadOfPath(vPath).Thread("SubItem").AddData(vReplaceColumn, vKey) '項目順番の変更を実施していないため。
                                .Rows(vRowIndex).Cells(5).Value = "置換済み"
                            End If
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "OCRエリア一覧のY座標" Then
                            If vReplaceColumn = "" Then
                                .Rows(vRowIndex).Cells(5).Value = "置換不可(空文字)"
                            Else
                                mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "Y")
                                .Rows(vRowIndex).Cells(5).Value = "置換済み"
                            End If
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "OCRエリア一覧の幅" Then
                            If vReplaceColumn = "" Then
                                .Rows(vRowIndex).Cells(5).Value = "置換不可(空文字)"
                            Else
                                mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "Width")
                                .Rows(vRowIndex).Cells(5).Value = "置換済み"
                            End If
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "OCRエリア一覧の高さ" Then
                            If vReplaceColumn = "" Then
                                .Rows(vRowIndex).Cells(5).Value = "置換不可(空文字)"
                            Else
                                mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "Height")
                                .Rows(vRowIndex).Cells(5).Value = "置換済み"
                            End If
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "読み飛ばし条件の項目名又は番号" Then
                            mAppToolReplaceFormCommon.ReplaceKeyForKeyAndValue(vRowIndex)
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "読み飛ばし条件の値" Then
                            ' Unlike the OCR rows, this and the other direct String/Value writes
                            ' accept an empty replacement.
                            mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "Value")
                            .Rows(vRowIndex).Cells(5).Value = "置換済み"
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "検索フォルダリストの検索フォルダ" Then
                            mAppToolReplaceFormCommon.ReplaceKeyPartOfItemWithKeyAndValueAsKeyInListView(vRowIndex)
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "検索フォルダリストのファイル" Then
                            mAppToolReplaceFormCommon.ReplaceValuePartOfItemWithKeyAndValueAsKeyInListView(vRowIndex, "File")
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "検索フォルダリストの対象フォルダ(正規表現)" Then
                            mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "FolderRegexp")
                            .Rows(vRowIndex).Cells(5).Value = "置換済み"
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "条件の値" Then
                            mAppToolReplaceFormCommon.ReplaceValuePartOfItemWithKeyAndValueAsKeyInListView(vRowIndex, "Value")
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "グローバルデータ一覧の名前" Then
                            mAppToolReplaceFormCommon.ReplaceKeyForKeyAndValue(vRowIndex)
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "グローバルデータ一覧の文字列" Then
                            mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "String")
                            .Rows(vRowIndex).Cells(5).Value = "置換済み"
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "ローカルデータ一覧の名前" Then
                            mAppToolReplaceFormCommon.ReplaceKeyForKeyAndValue(vRowIndex)
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "ローカルデータ一覧の文字列" Then
                            mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "String")
                            .Rows(vRowIndex).Cells(5).Value = "置換済み"
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "設定フォルダデータ一覧の名前" Then
                            mAppToolReplaceFormCommon.ReplaceKeyForKeyAndValue(vRowIndex)
                        ElseIf .Rows(vRowIndex).Cells(1).Value = "設定フォルダデータ一覧の文字列" Then
                            mSetting.ThreadOfPath(vPath).AddData(vReplaceColumn, "String")
                            .Rows(vRowIndex).Cells(5).Value = "置換済み"
                        Else
                            '項目の置換
                            With mSetting.ThreadOfPath(vPath)
                                ' Rows from TextBox items end up here; Text is written only if the
                                ' node's Type is still TextBox.
                                If .DataValue("Type") = "TextBox" Then
                                    .AddData(vReplaceColumn, "Text")
                                End If
                            End With
                            .Rows(vRowIndex).Cells(5).Value = "置換済み"
                        End If
                    End If
                Next
            End With
            ' Runs only when the loop finishes; an exception jumps to the handler and leaves this
            ' value unchanged.
            mTreeCtrl.PreviousPanelFullPathKey = ""
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region

#Region "画面初期化"
    Private Sub InitializeControlOnToolReplaceType(vNode As TreeNode)

        '変数、テキスト、チェックの設定
        With mAppToolReplaceFormCommon
            ' The helper needs these control references before the target-panel list and the menus
            ' are built below.
            .GridToolReplaceSearchResult = gridToolReplaceSearchResult
            .GridToolReplaceTargetPanel = gridToolReplaceTargetPanel
            .TextSearchString = txtToolReplaceSearchString
            .TextReplaceString = txtToolReplaceReplaceString
            .TextTargetItemName = txtToolReplaceTargetItemName
            .CheckSearchRegexp = chkToolReplaceSearchRegexp
        End With

        ' The target-panel list is rebuilt and all inputs are reset; both buttons stay disabled
        ' until the helper's flow enables Preview.
        CreateToolReplaceTargetPanelList()
        gridToolReplaceSearchResult.Rows.Clear()
        txtToolReplaceSearchString.Text = ""
        txtToolReplaceReplaceString.Text = ""
        txtToolReplaceTargetItemName.Text = ""
        chkToolReplaceSearchRegexp.Checked = False
        btnToolReplacePreview.Enabled = False
        btnToolReplaceReplace.Enabled = False

        'コンテクストメニュー作成
        mAppToolReplaceFormCommon.CreateContextMenuOfToolReplacePanelTypeMenu()
        ' Each grid takes whatever strip ToolReplaceMenu holds right after its own Create call, so
        ' the order of the two Create/assign pairs matters.
        gridToolReplaceTargetPanel.ContextMenuStrip = mAppToolReplaceFormCommon.ToolReplaceMenu.ContextMenuStrip

        '検索結果用コンテキストメニュー作成
        mAppToolReplaceFormCommon.CreateContextMenuOfToolReplaceSearchResultMenu()
        gridToolReplaceSearchResult.ContextMenuStrip = mAppToolReplaceFormCommon.ToolReplaceMenu.ContextMenuStrip

        '見出し行の場合は、メニューをキャンセル
        Dim vGridColumnNonMenu = Sub(sender As Object, e As System.ComponentModel.CancelEventArgs)
                                     ' One lambda serves both grids; errors are reported rather
                                     ' than raised from the Opening event.
                                     Try
                                         ' SourceControl is the control that opened the strip,
                                         ' which lets this handler tell the two grids apart.
                                         Dim vGrid As DataGridView = CType(CType(sender, ContextMenuStrip).SourceControl, DataGridView)
                                         Dim vPoint As Point = vGrid.PointToClient(System.Windows.Forms.Cursor.Position)
                                         ' The cursor's screen position is converted to grid
                                         ' coordinates; a hit on a column header cancels the menu
                                         ' there.
                                         If vGrid.HitTest(vPoint.X, vPoint.Y).Type = DataGridViewHitTestType.ColumnHeader Then
                                             e.Cancel = True
                                         End If
                                     Catch ex As Exception
                                         ErrorMessage(ex)
                                     End Try
                                 End Sub
        ' The same handler is attached to each grid's strip.
        AddHandler gridToolReplaceTargetPanel.ContextMenuStrip.Opening, vGridColumnNonMenu
        AddHandler gridToolReplaceSearchResult.ContextMenuStrip.Opening, vGridColumnNonMenu
    End Sub


#End Region

End Class
