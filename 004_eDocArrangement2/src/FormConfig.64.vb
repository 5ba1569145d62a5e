' Builds the grid of panel types that the search-and-replace tool can target, pairing each type
' key with a Japanese display label, and lets the user check rows in it.
' RefreshToolReplaceTargetPanelList records the checked state of each row by the id in column 2,
' rebuilds the list through CreateToolReplaceTargetPanelList, then restores the checks by id. The
' button handler adds a new search-and-replace node under the context menu's tree node and selects
' it.
Option Explicit On

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its TreeNode is the parent under which the button handler adds new replace nodes, so it must
    ''' be set before that button is used.
    ''' </summary>
    Private mContextMenu As AppConfigMenuClass
    ''' <summary>
    ''' Helper that owns ToolReplaceTargetPanelIndex and adds rows to the target grid; the list
    ''' builder fills it.
    ''' </summary>
    Private mAppToolReplaceFormCommon As eDocArrangement2Lib.AppToolReplaceFormCommonClass

    ''' <summary>
    ''' Tree helper used to add nodes and to build a caption that is unique among sibling nodes.
    ''' </summary>
    Private WithEvents mTreeCtrlOfTool As eDocArrangement2Lib.TreeAndPanelContorlForTreeDBClass

    ''' <summary>
    ''' Both the index and the grid are cleared before rows are added, so calling this again
    ''' rebuilds the list instead of adding duplicate rows. Rows appear in the order of the calls
    ''' below.
    ''' </summary>
    Private Sub CreateToolReplaceTargetPanelList()
        mAppToolReplaceFormCommon.ToolReplaceTargetPanelIndex.Clear()
        gridToolReplaceTargetPanel.Rows.Clear()
        With mAppToolReplaceFormCommon
            ' Each call pairs a panel type key with its display label. The refresh routine depends
            ' on the key being readable from cell 2 of the row.
            .AddGridToolReplaceTargetPanel("HomeType", "共通設定")
            .AddGridToolReplaceTargetPanel("SequentialNumberListType", "連番設定リスト")
            .AddGridToolReplaceTargetPanel("SequentialNumberType", "連番設定")
            .AddGridToolReplaceTargetPanel("DatabaseListType", "データベース設定リスト")
            .AddGridToolReplaceTargetPanel("DatabaseType", "データベース設定")
            .AddGridToolReplaceTargetPanel("MailServerListType", "メールサーバー設定リスト")
            .AddGridToolReplaceTargetPanel("MailServerType", "メールサーバー設定")
            .AddGridToolReplaceTargetPanel("BatchListType", "バッチ設定リスト")
            .AddGridToolReplaceTargetPanel("BatchType", "バッチ設定")
            .AddGridToolReplaceTargetPanel("LoopFileType", "ファイルの繰り返し")
            .AddGridToolReplaceTargetPanel("CommandType", "コマンド実行")
            .AddGridToolReplaceTargetPanel("CreateFolderType", "フォルダ作成")
            .AddGridToolReplaceTargetPanel("ConvertPdfType", "PDF変換")
            .AddGridToolReplaceTargetPanel("MacroType", "マクロ実行")
            .AddGridToolReplaceTargetPanel("ReadTextType", "テキスト読み込み")
            .AddGridToolReplaceTargetPanel("LoopTextType", "テキストの繰り返し")
            .AddGridToolReplaceTargetPanel("WriteTextOpenType", "テキスト書き込みオープン")
            .AddGridToolReplaceTargetPanel("WriteTextType", "テキスト書き込み")
            .AddGridToolReplaceTargetPanel("WriteTextCloseType", "テキスト書き込みクローズ")
            .AddGridToolReplaceTargetPanel("ExecuteSqlType", "SQL実行")
            .AddGridToolReplaceTargetPanel("LoopRecordType", "レコードの繰り返し")
            .AddGridToolReplaceTargetPanel("DbConnectType", "DB接続")
            .AddGridToolReplaceTargetPanel("LoopType", "繰り返し")
            .AddGridToolReplaceTargetPanel("IfType", "条件分岐")
            .AddGridToolReplaceTargetPanel("IfThenType", "条件分岐Then")
            .AddGridToolReplaceTargetPanel("IfElseType", "条件分岐Else")
            .AddGridToolReplaceTargetPanel("SearchFileType", "ファイル検索")
            .AddGridToolReplaceTargetPanel("SearchProcessType", "プロセス検索")
            .AddGridToolReplaceTargetPanel("LoopProcessType", "プロセスの繰り返し")
            .AddGridToolReplaceTargetPanel("ArchiveType", "アーカイブ")
            .AddGridToolReplaceTargetPanel("OpenXdwType", "DocuWorks文書オープン")
            .AddGridToolReplaceTargetPanel("CloseXdwType", "DocuWorks文書クローズ")
            .AddGridToolReplaceTargetPanel("LoopXdwPageType", "ページの繰り返し")
            .AddGridToolReplaceTargetPanel("XdwGetAnnotationType", "アノテーション取得")
            .AddGridToolReplaceTargetPanel("LoopXdwAnnotationType", "アノテーションの繰り返し")
            .AddGridToolReplaceTargetPanel("FileMoveType", "ファイル移動")
            .AddGridToolReplaceTargetPanel("FileCopyType", "ファイルコピー")
            .AddGridToolReplaceTargetPanel("DeleteFileType", "ファイル削除")
            .AddGridToolReplaceTargetPanel("FolderType", "設定フォルダ")
            .AddGridToolReplaceTargetPanel("PasteAnnoTextType", "アノテーション貼り付け(テキスト)")
            .AddGridToolReplaceTargetPanel("PasteAnnoQrType", "アノテーション貼り付け(QRコード)")
            .AddGridToolReplaceTargetPanel("PasteAnnoImageType", "アノテーション貼り付け(イメージ)")
            .AddGridToolReplaceTargetPanel("PasteAnnoRectType", "アノテーション貼り付け(矩形)")
            .AddGridToolReplaceTargetPanel("PasteAnnoStraightLineType", "アノテーション貼り付け(直線)")
            .AddGridToolReplaceTargetPanel("PrintXdwType", "再DocuWorks化")
            .AddGridToolReplaceTargetPanel("ImagingXdwType", "イメージXDW変換")
            .AddGridToolReplaceTargetPanel("DecodeQrType", "QRコード読み取り")
            .AddGridToolReplaceTargetPanel("DecodeQr2Type", "QRコード読み取り(v2)")
            .AddGridToolReplaceTargetPanel("OcrType", "OCR読み取り")
            .AddGridToolReplaceTargetPanel("ConvertXdwType", "DocuWorks文書変換")
            .AddGridToolReplaceTargetPanel("CommentType", "コメント")
        End With
    End Sub

    ''' <summary>
    ''' 置換対象パネルリストを更新(新規作成&選択状態を移し替え)
    ''' </summary>
    Private Sub RefreshToolReplaceTargetPanelList()
        '現在選択中の情報を記録
        Dim vSelectedInfo As New Dictionary(Of String, Boolean)
        ' First pass: record each row's checkbox state, keyed by id, before the grid is cleared.
        With gridToolReplaceTargetPanel
            For vRowIdx = 0 To .Rows.Count - 1 Step 1
                ' CStr of an empty cell yields "", so rows without an id are skipped.
                Dim vId = CStr(.Rows(vRowIdx).Cells(2).Value)
                If vId <> "" Then
                    ' If an id repeats, the first row's state is kept and later rows are ignored.
                    If Not vSelectedInfo.ContainsKey(vId) Then
                        Dim vSelected As Boolean = False
                        ' A checkbox cell that was never set holds Nothing and counts as
                        ' unselected.
                        If .Rows(vRowIdx).Cells(0).Value IsNot Nothing Then
                            vSelected = CBool(.Rows(vRowIdx).Cells(0).Value)
                        End If
                        vSelectedInfo.Add(vId, vSelected)
                    End If
                End If
            Next
        End With
        '作成し直し
        CreateToolReplaceTargetPanelList()

        '選択状態を戻す
        With gridToolReplaceTargetPanel
            ' Second pass: each rebuilt row whose id was recorded gets its old state back. Ids
            ' that were not recorded keep the default the builder gave them.
            For vRowIdx = 0 To .Rows.Count - 1 Step 1
                Dim vId = CStr(.Rows(vRowIdx).Cells(2).Value)
                ' Empty ids were never recorded, so rows without an id are left alone here too.
                If vSelectedInfo.ContainsKey(vId) Then
                    .Rows(vRowIdx).Cells(0).Value = vSelectedInfo.Item(vId)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Adds a "文字列検索・置換" (string search and replace) node as a child of the node the context menu
    ''' was opened on.
    ''' </summary>
    Private Sub btnToolReplaceListAddReplace_Click(sender As Object, e As EventArgs) Handles btnToolReplaceListAddReplace.Click
        Try
            '文字列検索・置換ノード追加
            With mTreeCtrlOfTool
                ' The node type and key are both "ToolReplace". The caption comes from
                ' GetUniqueTextOfNo, which is given the base text and the sibling collection.
                Dim vNewNode = .AddNode(mContextMenu.TreeNode.Nodes, "ToolReplace", .GetUniqueTextOfNo(mContextMenu.TreeNode.Nodes, "文字列検索・置換", True, "", Nothing), "ToolReplace")
                ' Makes the new node the selected node in TreeView1 right away.
                TreeView1.SelectedNode = vNewNode
            End With
        Catch ex As Exception
            ' Any failure, such as a missing context node, is shown through ErrorMessage instead
            ' of leaving the click handler as an exception.
            ErrorMessage(ex)
        End Try
    End Sub

End Class
