' Supplies a configuration form with two lookup tables, a set of step panels, a file picker,
' numeric alignment for text boxes, and a rule for renaming tree nodes. The first table maps panel
' type keys such as "LoopFileType" to Japanese captions. The second maps text box names to a
' Japanese label paired with a Boolean flag. The constructor must call InitializeComponent before
' CreatePanel, because CreatePanel overwrites the panel fields with new fill-docked panels that
' have no parent yet. The TextChanged handler passes each wired box to AutoTextAlign, and the
' tree's label-edit handler decides whether a rename may start.
Imports System.IO
Imports System.Text.RegularExpressions
Imports eDocArrangement2Lib
Imports BelvoRo.Control
Imports BelvoRo.DocuWorks
Imports BelvoRo.Data
Imports BelvoRo.Pdf
Imports BelvoRo.QrUtility

Partial Public Class FormConfig
    Inherits Form

#Region "メンバー変数"
    ''' <summary>
    ''' PanelXXXのCaption名を日本語に変換する
    ''' </summary>
    Private ReadOnly mPanelNameJP As New Dictionary(Of String, String) From {
            {"HomeType", "共通設定"},
            {"SequentialNumberListType", "連番設定リスト"},
            {"SequentialNumberType", "連番設定"},
            {"DatabaseListType", "データベース設定リスト"},
            {"DatabaseType", "データベース設定"},
            {"MailServerListType", "メールサーバー設定リスト"},
            {"MailServerType", "メールサーバー設定"},
            {"BatchListType", "バッチ設定リスト"},
            {"BatchType", "バッチ設定"},
            {"LoopFileType", "ファイルの繰り返し"},
            {"CommandType", "コマンド実行"},
            {"CreateFolderType", "フォルダ作成"},
            {"ConvertPdfType", "PDF変換"},
            {"MacroType", "マクロ実行"},
            {"ReadTextType", "テキスト読み込み"},
            {"LoopTextType", "テキストの繰り返し"},
            {"WriteTextOpenType", "テキスト書き込みオープン"},
            {"WriteTextType", "テキスト書き込み"},
            {"WriteTextCloseType", "テキスト書き込みクローズ"},
            {"ExecuteSqlType", "SQL実行"},
            {"LoopRecordType", "レコードの繰り返し"},
            {"DbConnectType", "DB接続"},
            {"LoopType", "繰り返し"},
            {"IfType", "条件分岐"},
            {"IfThenType", "条件分岐Then"},
            {"IfElseType", "条件分岐Else"},
            {"SearchFileType", "ファイル検索"},
            {"SearchProcessType", "プロセス検索"},
            {"LoopProcessType", "プロセスの繰り返し"},
            {"ArchiveType", "アーカイブ"},
            {"OpenXdwType", "DocuWorks文書オープン"},
            {"CloseXdwType", "DocuWorks文書クローズ"},
            {"LoopXdwPageType", "ページの繰り返し"},
            {"XdwGetAnnotationType", "アノテーション取得"},
            {"LoopXdwAnnotationType", "アノテーションの繰り返し"},
            {"FileMoveType", "ファイル移動"},
            {"FileCopyType", "ファイルコピー"},
            {"DeleteFileType", "ファイル削除"},
            {"FolderType", "設定フォルダ"},
            {"PasteAnnoTextType", "アノテーション貼り付け(テキスト)"},
            {"PasteAnnoQrType", "アノテーション貼り付け(QRコード)"},
            {"PasteAnnoImageType", "アノテーション貼り付け(イメージ)"},
            {"PasteAnnoRectType", "アノテーション貼り付け(矩形)"},
            {"PasteAnnoStraightLineType", "アノテーション貼り付け(直線)"},
            {"PrintXdwType", "再DocuWorks化"},
            {"ImagingXdwType", "イメージXDW変換"},
            {"DecodeQrType", "QRコード読み取り"},
            {"DecodeQr2Type", "QRコード読み取り(v2)"},
            {"OcrType", "OCR読み取り"},
            {"ConvertXdwType", "DocuWorks文書変換"},
            {"CommentType", "コメント"}
        }

    ''' <summary>
    ''' アイテム名に対応する日本語名を取得する
    ''' </summary>
    Private ReadOnly mItemNameJP As New Dictionary(Of String, Tuple(Of String, Boolean)) From {
            {"txtGlobalDataString", Tuple.Create("グローバルデータの文字列", True)},
            {"txtGlobalDataName", Tuple.Create("グローバルデータの名前", True)},
            {"txtCommonErrLogFile", Tuple.Create("共通ログ設定のエラーログファイル名", True)},
            {"txtCommonLogFile", Tuple.Create("共通ログ設定の実行ログファイル名", True)},
            {"txtCommonLogCyclicMax", Tuple.Create("共通ログ設定の最大行数", True)},
            {"txtSeqNumberShareFilePath", Tuple.Create("連番共有ファイル", False)},
            {"txtSeqNumberLength", Tuple.Create("ゼロ埋め桁数", False)},
            {"txtSeqNumberLimit", Tuple.Create("上限値", False)},
            {"txtSeqNumberInit", Tuple.Create("初期値", False)},
            {"txtSeqNumberStep", Tuple.Create("増分", False)},
            {"txtSeqNumber", Tuple.Create("番号", False)},
            {"txtSeqNumberLastResetDay", Tuple.Create("最終リセット日", False)},
            {"txtSeqNumberResetMonthInDay", Tuple.Create("月毎リセット実行日", False)},
            {"txtSeqNumberResetDesignationInDay", Tuple.Create("指定日リセット実行年月日", False)},
            {"txtMailServerTestBody", Tuple.Create("テスト送信本文", True)},
            {"txtMailServerTestSubject", Tuple.Create("テスト送信件名", True)},
            {"txtMailServerTestFrom", Tuple.Create("テスト送信送信元", True)},
            {"txtMailServerTestTo", Tuple.Create("テスト送信宛先", True)},
            {"txtMailServerSmtpAuthPasswordFile", Tuple.Create("パスワードファイル", True)},
            {"txtMailServerSmtpAuthUser", Tuple.Create("ユーザー名", True)},
            {"txtMailServerSmtpPort", Tuple.Create("ポート", True)},
            {"txtMailServerSmtpServer", Tuple.Create("SMTPサーバー", True)},
            {"txtMailServerSmtpAuthPassword", Tuple.Create("パスワード", False)},
            {"txtDatabaseDbTableSql", Tuple.Create("SQL", False)},
            {"txtDatabaseUserDbPath", Tuple.Create("DBファイル", False)},
            {"txtBatchDescription", Tuple.Create("説明", True)},
            {"txtBatchErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLocalDataString", Tuple.Create("ローカルデータの文字列", True)},
            {"txtLocalDataName", Tuple.Create("ローカルデータの名前", True)},
            {"txtFolderDataString", Tuple.Create("設定フォルダデータの文字列", True)},
            {"txtFolderDataName", Tuple.Create("設定フォルダデータの名前", True)},
            {"txtBatchErrLogFile", Tuple.Create("個別ログ設定のエラーログファイル名", True)},
            {"txtBatchLogCyclicMax", Tuple.Create("個別ログ設定の最大行数", True)},
            {"txtBatchLogFile", Tuple.Create("個別ログ設定の実行ログファイル名", True)},
            {"txtLoopFileErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopFileUserDataNotCleared", Tuple.Create("クリアしないデータ", True)},
            {"txtLoopFileSortRegEx", Tuple.Create("ファイルの並び替え正規表現", True)},
            {"txtLoopFileUntil", Tuple.Create("中断条件", True)},
            {"txtLoopFileGroupRegEx", Tuple.Create("グルーピング正規表現", True)},
            {"txtCommentText", Tuple.Create("コメント", True)},
            {"txtLoopErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopUntil", Tuple.Create("中断条件", True)},
            {"txtLoopCondition", Tuple.Create("繰り返し条件又は回数", True)},
            {"txtIfCondition", Tuple.Create("条件分岐", True)},
            {"txtMoveCopySplitCondition", Tuple.Create("分割条件", True)},
            {"txtMoveCopySplitPageCheck", Tuple.Create("分割後頁数", True)},
            {"txtMoveCopyRename", Tuple.Create("リネームファイル名", True)},
            {"txtMoveCopyFolderTo", Tuple.Create("移動/コピー先フォルダ", True)},
            {"txtMoveCopyFolderFrom", Tuple.Create("移動/コピー元ファイル", True)},
            {"txtPrintXdwInputFile", Tuple.Create("ファイル", True)},
            {"txtImagingXdwDpiForImageXdw", Tuple.Create("イメージXDWのDPI", True)},
            {"txtImagingXdwDpiForAppXdw", Tuple.Create("アプリケーションXDWのDPI", True)},
            {"txtImagingXdwInputFile", Tuple.Create("ファイル", True)},
            {"txtDeleteFileInputFile", Tuple.Create("ファイル", True)},
            {"txtCommandEnvValValue", Tuple.Create("環境変数の値", True)},
            {"txtCommandEnvValName", Tuple.Create("環境変数の名前", True)},
            {"txtCommandParameter", Tuple.Create("パラメータ", True)},
            {"txtCommandExeFile", Tuple.Create("実行ファイル", True)},
            {"txtCreateFolderFolder", Tuple.Create("フォルダ", True)},
            {"txtConvertPdfRename", Tuple.Create("リネームファイル名", True)},
            {"txtConvertPdfSizeFile", Tuple.Create("用紙サイズ定義ファイル", True)},
            {"txtConvertPdfToFolder", Tuple.Create("変換先フォルダ", True)},
            {"txtConvertPdfTargetFile", Tuple.Create("指定ファイル", True)},
            {"txtConvertPdfOutputFile", Tuple.Create("出力ファイル", True)},
            {"txtConvertPdfDpi", Tuple.Create("DPI", True)},
            {"txtMacroSource", Tuple.Create("マクロ", True)},
            {"txtReadTextSeparateCount", Tuple.Create("分割数", True)},
            {"txtReadTextDataLine", Tuple.Create("データ開始行", True)},
            {"txtReadTextHeaderLine", Tuple.Create("ヘッダ行", True)},
            {"txtReadTextSkipItemValue", Tuple.Create("読み飛ばし値", True)},
            {"txtReadTextSkipItemName", Tuple.Create("読み飛ばし項目名又は番号", True)},
            {"txtReadTextInputFile", Tuple.Create("入力ファイル", True)},
            {"txtLoopTextErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopTextUntil", Tuple.Create("中断条件", True)},
            {"txtWriteTextOpenFilePath", Tuple.Create("出力ファイル", True)},
            {"txtWriteTextOutputText", Tuple.Create("出力内容", True)},
            {"txtExecuteSqlSql", Tuple.Create("SQL", True)},
            {"txtSearchFileFolder", Tuple.Create("検索フォルダ", True)},
            {"txtSearchFileFileName", Tuple.Create("ファイル名", True)},
            {"txtSearchFileFolderRegexp", Tuple.Create("対象フォルダ(正規表現)", True)},
            {"txtSearchFileSizeCheckTime", Tuple.Create("サイズチェック秒数", True)},
            {"txtSearchFileOpenCheckTime", Tuple.Create("オープンチェック秒数", True)},
            {"txtProsessTitleCondition", Tuple.Create("Windowタイトル", True)},
            {"txtProsessModuleCondition", Tuple.Create("モジュール名", True)},
            {"txtLoopProcessErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopProcessUntil", Tuple.Create("中断条件", True)},
            {"txtArchiveTargetFolder", Tuple.Create("対象フォルダ", True)},
            {"txtArchiveTargetFile", Tuple.Create("ファイル名", True)},
            {"txtArchiveSaveFile", Tuple.Create("保存ファイル", True)},
            {"txtArchivePassword", Tuple.Create("パスワード", False)},
            {"txtOpenXdwInputFile", Tuple.Create("ファイル", True)},
            {"txtDecodeQrSplitData", Tuple.Create("分割データ", True)},
            {"txtDecodeQrSearchString", Tuple.Create("検索文字", True)},
            {"txtDecodeQrRangeEndY", Tuple.Create("終了Y座標", True)},
            {"txtDecodeQrRangeStartY", Tuple.Create("開始Y座標", True)},
            {"txtDecodeQrRangeEndX", Tuple.Create("終了X座標", True)},
            {"txtDecodeQrRangeStartX", Tuple.Create("開始X座標", True)},
            {"txtDecodeQrMaximunDetection", Tuple.Create("最大検出個数", True)},
            {"txtDecodeQrResolution", Tuple.Create("出力解像度", True)},
            {"txtDecodeQrPage", Tuple.Create("ページ", True)},
            {"txtDecodeQr2SplitData", Tuple.Create("分割データ", True)},
            {"txtDecodeQr2SearchString", Tuple.Create("検索文字", True)},
            {"txtDecodeQr2RangeEndY", Tuple.Create("終了Y座標", True)},
            {"txtDecodeQr2RangeStartY", Tuple.Create("開始Y座標", True)},
            {"txtDecodeQr2RangeEndX", Tuple.Create("終了X座標", True)},
            {"txtDecodeQr2RangeStartX", Tuple.Create("開始X座標", True)},
            {"txtDecodeQr2Page", Tuple.Create("ページ", True)},
            {"txtDecodeQr2TimeBudgetMs", Tuple.Create("処理時間の上限", True)},
            {"txtDecodeQr2BrightnessBorder", Tuple.Create("固定2値化しきい値", True)},
            {"txtDecodeQr2MinimumModuleSize", Tuple.Create("最小モジュールサイズ", True)},
            {"txtDecodeQr2MinFinderModuleSize", Tuple.Create("ファインダー検出の最小モジュール", True)},
            {"txtDecodeQr2MaxSymbols", Tuple.Create("検出最大数", True)},
            {"txtOcrAreaRectsHeight", Tuple.Create("OCRエリア高さ", True)},
            {"txtOcrAreaRectsWidth", Tuple.Create("OCRエリア幅", True)},
            {"txtOcrAreaRectsY", Tuple.Create("OCRエリアY", True)},
            {"txtOcrAreaRectsX", Tuple.Create("OCRエリアX", True)},
            {"txtOcrSplitData", Tuple.Create("分割データ", True)},
            {"txtOcrRegexp", Tuple.Create("正規表現", True)},
            {"txtOcrEndTag", Tuple.Create("終了タグ", True)},
            {"txtOcrStartTag", Tuple.Create("開始タグ", True)},
            {"txtOcrPage", Tuple.Create("ページ", True)},
            {"txtConvertXdwRename", Tuple.Create("リネームファイル名", True)},
            {"txtConvertXdwSizeFile", Tuple.Create("用紙サイズ定義ファイル", True)},
            {"txtConvertXdwToFolder", Tuple.Create("変換先フォルダ", True)},
            {"txtConvertXdwTargetFile", Tuple.Create("対象ファイル", True)},
            {"txtConvertXdwBeforePdfToImageDpi", Tuple.Create("イメージ解像度", True)},
            {"txtXdwGetAnnotationValue", Tuple.Create("値", True)},
            {"txtXdwGetAnnotationSplitData", Tuple.Create("分割データ", True)},
            {"txtXdwGetAnnotationPage", Tuple.Create("ページ", True)},
            {"txtPasteAnnoTextFormat", Tuple.Create("テキスト", True)},
            {"txtPasteAnnoTextPage", Tuple.Create("ページ", True)},
            {"txtPasteAnnoTextY", Tuple.Create("Y座標", True)},
            {"txtPasteAnnoTextX", Tuple.Create("X座標", True)},
            {"txtPasteAnnoTextLeftMargin", Tuple.Create("左マージン", True)},
            {"txtPasteAnnoTextBottomMargin", Tuple.Create("下マージン", True)},
            {"txtPasteAnnoTextRightMargin", Tuple.Create("右マージン", True)},
            {"txtPasteAnnoTextTopMargin", Tuple.Create("上マージン", True)},
            {"txtPasteAnnoTextSpacing", Tuple.Create("文字間隔", True)},
            {"txtPasteAnnoTextLineSpace", Tuple.Create("行間隔", True)},
            {"txtPasteAnnoTextOrientation", Tuple.Create("回転角度", True)},
            {"txtPasteAnnoTextWordWrapHeight", Tuple.Create("折り返し高さ", True)},
            {"txtPasteAnnoTextWordWrapWidth", Tuple.Create("折り返し幅", True)},
            {"txtPasteAnnoQrDpi", Tuple.Create("DPI", True)},
            {"txtPasteAnnoQrMargin", Tuple.Create("余白", True)},
            {"txtPasteAnnoQrCellSize", Tuple.Create("セルサイズ", True)},
            {"txtPasteAnnoQrY", Tuple.Create("Y座標", True)},
            {"txtPasteAnnoQrX", Tuple.Create("X座標", True)},
            {"txtPasteAnnoQrText", Tuple.Create("テキスト", True)},
            {"txtPasteAnnoQrPage", Tuple.Create("ページ", True)},
            {"txtPasteAnnoImageDpi", Tuple.Create("DPI", True)},
            {"txtPasteAnnoImageHeight", Tuple.Create("高さ", True)},
            {"txtPasteAnnoImageWidth", Tuple.Create("幅", True)},
            {"txtPasteAnnoImageY", Tuple.Create("Y座標", True)},
            {"txtPasteAnnoImageX", Tuple.Create("X座標", True)},
            {"txtPasteAnnoImageFile", Tuple.Create("画像ファイル", True)},
            {"txtPasteAnnoImagePage", Tuple.Create("ページ", True)},
            {"txtPasteAnnoRectBorderWidth", Tuple.Create("線幅", True)},
            {"txtPasteAnnoRectHeight", Tuple.Create("高さ", True)},
            {"txtPasteAnnoRectWidth", Tuple.Create("幅", True)},
            {"txtPasteAnnoRectY", Tuple.Create("Y座標", True)},
            {"txtPasteAnnoRectX", Tuple.Create("X座標", True)},
            {"txtPasteAnnoRectPage", Tuple.Create("ページ", True)},
            {"txtPasteAnnoStraightLineBorderWidth", Tuple.Create("線幅", True)},
            {"txtPasteAnnoStraightLineVerVec", Tuple.Create("垂直移動量", True)},
            {"txtPasteAnnoStraightLineHorVec", Tuple.Create("水平移動量", True)},
            {"txtPasteAnnoStraightLineY", Tuple.Create("Y座標", True)},
            {"txtPasteAnnoStraightLineX", Tuple.Create("X座標", True)},
            {"txtPasteAnnoStraightLinePage", Tuple.Create("ページ", True)},
            {"txtLoopXdwPageErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopXdwPageUntil", Tuple.Create("中断条件", True)},
            {"txtLoopRecordErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopRecordUntil", Tuple.Create("中断条件", True)},
            {"txtLoopXdwAnnotationErrorProc", Tuple.Create("エラー時の処理", True)},
            {"txtLoopXdwAnnotationUntil", Tuple.Create("中断条件", True)}
        }

    ' ----------------------------------------------------------------------------------------------------
    ' Form出力データ
    ' ----------------------------------------------------------------------------------------------------
    Private ReadOnly mControlList As New DataClass
    ''' <summary>
    ''' ReadOnly fixes only which Dictionary instance this field refers to; entries can still be
    ''' added, replaced or removed for the life of the form. It starts empty and uses the default
    ''' String comparer, which is ordinal and case-sensitive, so "Seq1" and "seq1" would be two
    ''' separate keys. Reading a missing key through the indexer throws KeyNotFoundException, while
    ''' TryGetValue returns False instead.
    ''' </summary>
    Private ReadOnly mSeqNumberSettingPath As New Dictionary(Of String, String)

#Region "  連番編集用メンバー変数"
    ''' <summary>
    ''' Like the other dictionaries here, the field is ReadOnly but its contents are not, and it
    ''' starts empty when the form is created. Keys compare ordinally and case-sensitively.
    ''' Assigning through the indexer with an existing key overwrites the stored string, while Add
    ''' with that key throws ArgumentException.
    ''' </summary>
    Private ReadOnly mSeqNumberDataWhenOpened As New Dictionary(Of String, String)
    ''' <summary>
    ''' Holds one Boolean per String key, starting empty. A key that was never stored is not the
    ''' same as a stored False: the indexer throws KeyNotFoundException for it, and ContainsKey
    ''' returns False. Code that reads this field has to tell the two apart.
    ''' </summary>
    Private ReadOnly mPanelLoadFlag As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' A Dictionary(Of String, Boolean) that starts empty, with ordinal, case-sensitive keys.
    ''' Because the field is ReadOnly, it can be cleared or refilled but never swapped for a new
    ''' instance, so any code holding a reference to it always sees the current contents.
    ''' </summary>
    Private ReadOnly mSequentialNoSaveMessageFlags As New Dictionary(Of String, Boolean)
#End Region

    ''' <summary>
    ''' 閉じる前のメッセージを表示するかを判断
    ''' </summary>
    Private mClickedCloseButton As Boolean = False

    ''' <summary>
    ''' 設定の保存が可能かを示す。
    ''' </summary>
    Public AllowSaveSetting As Boolean = False

    ' \Unicode表現
    Private ReadOnly mUnicodeYen As String = ChrW(&HA5)
    ''' <summary>
    ''' No Regex wraps the backslash. As a pattern, a lone backslash is invalid and Regex would
    ''' throw ArgumentException.
    ''' </summary>
    Private ReadOnly mBackSlash As String = "\"

    ''' <summary>
    ''' The yen sign U+00A5 has no special meaning in a regular expression, so this pattern matches
    ''' that character literally wherever it appears. The Regex is built once per form and reused.
    ''' </summary>
    Private ReadOnly mReUnicodeYen As New Regex(mUnicodeYen)

#End Region

    ''' <summary>
    ''' CreatePanel runs after InitializeComponent, so each panel field ends up holding a fresh
    ''' Panel docked to Fill. Anything assigned to those fields earlier is replaced.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' If InitializeComponent throws, this call never runs and the exception leaves the
        ' constructor, so no FormConfig instance is produced. When it succeeds, every panel field
        ' refers to a new Panel with Dock set to Fill, but no panel is inside a container yet.
        CreatePanel()
    End Sub

#Region "FormConfig関係"
    ''' <summary>
    ''' Lets the user pick a file and writes the chosen path into aTextBox. CheckFileExists is
    ''' False, so the name of a file that does not exist yet, such as an output file, can be
    ''' entered. CheckPathExists still requires the folder to exist. aFilter must be
    ''' "description|pattern" pairs, for example "PDF (*.pdf)|*.pdf|All (*.*)|*.*", and FilterIndex
    ''' 1 selects the first pair. A malformed filter throws ArgumentException when it is assigned.
    ''' </summary>
    Private Sub SelectFile(aTextBox As TextBox, aInitialDirectory As String, aFileName As String, aFilter As String)
        ' RestoreDirectory puts the process current directory back after the dialog closes, so
        ' browsing here does not change relative paths used later.
        Dim openFileDialog1 As New OpenFileDialog With {
                .FileName = aFileName,
                .InitialDirectory = aInitialDirectory,
                .Filter = aFilter,
                .FilterIndex = 1,
                .Title = "開くファイルを選択してください",
                .RestoreDirectory = True,
                .CheckFileExists = False,
                .CheckPathExists = True
            }

        ' On Cancel the text box keeps its previous value.
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' FileName holds the full path, not only the name typed in the dialog.
            aTextBox.Text = openFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' 数字を右に、それ以外の文字を左に寄せる
    ''' </summary>
    ''' <param name="aTextBox">寄せたい入力欄</param>
    Private Sub AutoTextAlign(aTextBox As TextBox)
        ' The parsed value is never read; only whether parsing succeeds decides the alignment.
        Dim val As Double
        ' If aTextBox is Nothing, reading .Text throws NullReferenceException. The only caller
        ' shown, txtNumberItem_TextChanged, catches that exception and reports it. Any other
        ' caller would need its own handling.
        With aTextBox
            ' Double.TryParse here uses the current culture with float and thousands styles. "12",
            ' " 12 ", "-3.5", "1,200" and "1e3" align right. "", "abc" and "12px" align left.
            If Double.TryParse(.Text, val) Then
                ' Changing TextAlign does not change Text, so this assignment does not raise
                ' TextChanged again and the handler cannot call itself. For example, typing "300"
                ' into txtPasteAnnoQrDpi parses to 300 and moves the text to the right edge.
                .TextAlign = HorizontalAlignment.Right
            Else
                ' Empty text and whitespace-only text both fail to parse, so clearing a box that
                ' held "72" moves it from right back to left. Partly typed input such as "-" also
                ' fails, so while the user enters "-5" the alignment goes left on the first key
                ' and right on the second.
                .TextAlign = HorizontalAlignment.Left
            End If
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Only the boxes listed in Handles get automatic alignment; a new numeric field stays
    ''' left-aligned until it is added here. TextChanged also fires when code sets Text, so loaded
    ''' values are aligned too. txtLoopCondition takes either a condition or a count, so it switches
    ''' between left and right as its content changes.
    ''' </summary>
    Private Sub txtNumberItem_TextChanged(sender As Object, e As EventArgs) Handles _
            txtImagingXdwDpiForImageXdw.TextChanged, txtImagingXdwDpiForAppXdw.TextChanged, txtLoopCondition.TextChanged, _
            txtPasteAnnoImageY.TextChanged, txtPasteAnnoImageX.TextChanged, txtPasteAnnoImagePage.TextChanged, _
            txtPasteAnnoImageDpi.TextChanged, txtPasteAnnoImageHeight.TextChanged, txtPasteAnnoImageWidth.TextChanged, _
            txtPasteAnnoQrDpi.TextChanged, txtPasteAnnoQrMargin.TextChanged, txtPasteAnnoQrCellSize.TextChanged, _
            txtPasteAnnoQrY.TextChanged, txtPasteAnnoQrX.TextChanged, txtPasteAnnoQrPage.TextChanged, _
            txtPasteAnnoRectBorderWidth.TextChanged, txtPasteAnnoRectHeight.TextChanged, txtPasteAnnoRectWidth.TextChanged, _
            txtPasteAnnoRectY.TextChanged, txtPasteAnnoRectX.TextChanged, txtPasteAnnoRectPage.TextChanged, _
            txtPasteAnnoStraightLineBorderWidth.TextChanged, txtPasteAnnoStraightLineVerVec.TextChanged, txtPasteAnnoStraightLineHorVec.TextChanged, _
            txtPasteAnnoStraightLineY.TextChanged, txtPasteAnnoStraightLineX.TextChanged, txtPasteAnnoStraightLinePage.TextChanged, _
            txtPasteAnnoTextPage.TextChanged, txtPasteAnnoTextY.TextChanged, txtPasteAnnoTextX.TextChanged, _
            txtPasteAnnoTextLeftMargin.TextChanged, txtPasteAnnoTextBottomMargin.TextChanged, txtPasteAnnoTextRightMargin.TextChanged, _
            txtPasteAnnoTextTopMargin.TextChanged, txtPasteAnnoTextSpacing.TextChanged, txtPasteAnnoTextLineSpace.TextChanged, _
            txtPasteAnnoTextOrientation.TextChanged, txtPasteAnnoTextWordWrapHeight.TextChanged, txtPasteAnnoTextWordWrapWidth.TextChanged
        ' For example, editing txtPasteAnnoRectWidth to "150" raises TextChanged with that box as
        ' sender. CType succeeds, AutoTextAlign parses 150, and the box aligns right. Because any
        ' exception stops in the Catch, a text box that is later added to Handles cannot break
        ' typing even if alignment fails.
        Try
            ' Every wired sender is a TextBox. Any other sender would make CType throw
            ' InvalidCastException, which the Catch below handles.
            AutoTextAlign(CType(sender, TextBox))
        Catch ex As Exception
            ' Any exception is reported and not rethrown, so a failed realignment does not stop
            ' input in the box.
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates every step panel and docks it to Fill, so whichever panel is placed in a container
    ''' fills it completely. No panel is added to a parent here, and none receives child controls
    ''' here.
    ''' </summary>
    Private Sub CreatePanel()
        ' Panels are created in the same order in which they are docked below. Since none is added
        ' to a parent here, this order does not decide which panel appears on top; that is settled
        ' when a panel is later placed in a container. mPanelNameJP has a "HomeType" key that
        ' matches this panel's name stem.
        PanelHome = New Panel()
        PanelBatch = New Panel()
        ' The list panel and the single-entry panel are separate objects, and mPanelNameJP has
        ' keys for both stems ("SequentialNumberListType" and "SequentialNumberType"). The
        ' txtSeqNumber* entries in mItemNameJP all carry the flag False.
        PanelSequentialNumberList = New Panel()
        PanelSequentialNumber = New Panel()
        PanelCommand = New Panel()
        ' mPanelNameJP has no "MoveCopyType" key; it lists "FileMoveType" and "FileCopyType" as
        ' two entries, while this one panel serves both. The matching text box labels are the
        ' txtMoveCopy* entries in mItemNameJP.
        PanelMoveCopy = New Panel()
        PanelDeleteFile = New Panel()
        ' The stem matches "LoopXdwAnnotationType" in mPanelNameJP. mItemNameJP has only two boxes
        ' for it, txtLoopXdwAnnotationErrorProc and txtLoopXdwAnnotationUntil, which are the same
        ' error-handling and stop-condition pair that the other loop panels use.
        PanelLoopXdwAnnotation = New Panel()
        PanelXdwGetAnnotation = New Panel()
        PanelLoopXdwPage = New Panel()
        ' mPanelNameJP has "CloseXdwType", but mItemNameJP lists no txtCloseXdw* box. The paired
        ' open panel below does have one, txtOpenXdwInputFile.
        PanelCloseXdw = New Panel()
        PanelOpenXdw = New Panel()
        PanelArchive = New Panel()
        PanelLoopProcess = New Panel()
        PanelSearchProcess = New Panel()
        PanelMailServerList = New Panel()
        PanelSearchFile = New Panel()
        PanelMailServer = New Panel()
        PanelDatabaseList = New Panel()
        ' PanelLoop is the general loop. mItemNameJP labels txtLoopCondition as accepting either a
        ' condition or a count, and that box is also wired into txtNumberItem_TextChanged for
        ' alignment.
        PanelLoop = New Panel()
        ' The If, IfThen and IfElse panels are three separate objects, each with its own key in
        ' mPanelNameJP. Only txtIfCondition appears in mItemNameJP, and no text box is listed for
        ' the Then or Else stems.
        PanelIf = New Panel()
        PanelIfThen = New Panel()
        PanelIfElse = New Panel()
        PanelDbConnect = New Panel()
        PanelDatabase = New Panel()
        PanelBatchList = New Panel()
        ' The write-text steps are split across three panels: close here, plain write next, and
        ' open a few lines later. mItemNameJP lists txtWriteTextOutputText and
        ' txtWriteTextOpenFilePath, but no box for the close step.
        PanelWriteTextClose = New Panel()
        PanelWriteText = New Panel()
        PanelLoopRecord = New Panel()
        PanelExecuteSql = New Panel()
        PanelWriteTextOpen = New Panel()
        PanelLoopText = New Panel()
        PanelReadText = New Panel()
        PanelMacro = New Panel()
        PanelConvertPdf = New Panel()
        PanelLoopFile = New Panel()
        PanelCreateFolder = New Panel()
        PanelFolder = New Panel()
        ' The comment step has one labelled box in mItemNameJP, txtCommentText, and its
        ' mPanelNameJP key is "CommentType".
        PanelComment = New Panel()
        PanelPasteAnnoRect = New Panel()
        PanelPasteAnnoText = New Panel()
        PanelPasteAnnoImage = New Panel()
        PanelPasteAnnoQr = New Panel()
        PanelPasteAnnoStraightLine = New Panel()
        PanelPrintXdw = New Panel()
        PanelImagingXdw = New Panel()
        ' DecodeQr and DecodeQr2 are separate panels with separate text box sets. Only the v2 set
        ' in mItemNameJP includes time budget, binarisation threshold, module size and maximum
        ' symbol fields, while only the first set has resolution and maximum detection count.
        PanelDecodeQr = New Panel()
        PanelDecodeQr2 = New Panel()
        PanelOcr = New Panel()
        PanelConvertXdw = New Panel()
        ' The four Tool panels created from here on have no matching stem in mPanelNameJP; it
        ' contains no "ToolHomeType", "ToolReplaceListType", "ToolReplaceType" or "ToolFolderType"
        ' key. Only "FolderType" exists, and that key matches PanelFolder's stem.
        PanelToolHome = New Panel()
        PanelToolReplaceList = New Panel()
        PanelToolReplace = New Panel()
        ' This is the last panel created, and each New above has one matching Dock assignment
        ' below. A new panel field needs both lines; without the Dock line it keeps the Panel
        ' defaults of DockStyle.None and its default size, so it would not fill its container.
        PanelToolFolder = New Panel()

        '
        'PanelHome
        '
        PanelHome.Dock = DockStyle.Fill
        '
        'PanelBatch
        '
        PanelBatch.Dock = DockStyle.Fill
        '
        'PanelSequentialNumberList
        '
        PanelSequentialNumberList.Dock = DockStyle.Fill
        '
        'PanelSequentialNumber
        '
        PanelSequentialNumber.Dock = DockStyle.Fill
        '
        'PanelCommand
        '
        PanelCommand.Dock = DockStyle.Fill
        '
        'PanelMoveCopy
        '
        PanelMoveCopy.Dock = DockStyle.Fill
        '
        'PanelDeleteFile
        '
        PanelDeleteFile.Dock = DockStyle.Fill
        '
        'PanelLoopXdwAnnotation
        '
        PanelLoopXdwAnnotation.Dock = DockStyle.Fill
        '
        'PanelXdwGetAnnotation
        '
        PanelXdwGetAnnotation.Dock = DockStyle.Fill
        '
        'PanelLoopXdwPage
        '
        PanelLoopXdwPage.Dock = DockStyle.Fill
        '
        'PanelCloseXdw
        '
        PanelCloseXdw.Dock = DockStyle.Fill
        '
        'PanelOpenXdw
        '
        PanelOpenXdw.Dock = DockStyle.Fill
        '
        'PanelArchive
        '
        PanelArchive.Dock = DockStyle.Fill
        '
        'PanelLoopProcess
        '
        PanelLoopProcess.Dock = DockStyle.Fill
        '
        'PanelSearchProcess
        '
        PanelSearchProcess.Dock = DockStyle.Fill
        '
        'PanelMailServerList
        '
        PanelMailServerList.Dock = DockStyle.Fill
        '
        'PanelSearchFile
        '
        PanelSearchFile.Dock = DockStyle.Fill
        '
        'PanelMailServer
        '
        PanelMailServer.Dock = DockStyle.Fill
        '
        'PanelDatabaseList
        '
        PanelDatabaseList.Dock = DockStyle.Fill
        '
        'PanelLoop
        '
        PanelLoop.Dock = DockStyle.Fill
        '
        'PanelIf
        '
        PanelIf.Dock = DockStyle.Fill
        '
        'PanelIfThen
        '
        PanelIfThen.Dock = DockStyle.Fill
        '
        'PanelIfElse
        '
        PanelIfElse.Dock = DockStyle.Fill
        '
        'PanelDbConnect
        '
        PanelDbConnect.Dock = DockStyle.Fill
        '
        'PanelDatabase
        '
        PanelDatabase.Dock = DockStyle.Fill
        '
        'PanelBatchList
        '
        PanelBatchList.Dock = DockStyle.Fill
        '
        'PanelWriteTextClose
        '
        PanelWriteTextClose.Dock = DockStyle.Fill
        '
        'PanelWriteText
        '
        PanelWriteText.Dock = DockStyle.Fill
        '
        'PanelLoopRecord
        '
        PanelLoopRecord.Dock = DockStyle.Fill
        '
        'PanelExecuteSql
        '
        PanelExecuteSql.Dock = DockStyle.Fill
        '
        'PanelWriteTextOpen
        '
        PanelWriteTextOpen.Dock = DockStyle.Fill
        '
        'PanelLoopText
        '
        PanelLoopText.Dock = DockStyle.Fill
        '
        'PanelReadText
        '
        PanelReadText.Dock = DockStyle.Fill
        '
        'PanelMacro
        '
        PanelMacro.Dock = DockStyle.Fill
        '
        'PanelConvertPdf
        '
        PanelConvertPdf.Dock = DockStyle.Fill
        '
        'PanelLoopFile
        '
        PanelLoopFile.Dock = DockStyle.Fill
        '
        'PanelCreateFolder
        '
        PanelCreateFolder.Dock = DockStyle.Fill
        '
        'PanelFolder
        '
        PanelFolder.Dock = DockStyle.Fill
        '
        'PanelComment
        '
        PanelComment.Dock = DockStyle.Fill
        '
        'PanelPasteAnnoRect
        '
        PanelPasteAnnoRect.Dock = DockStyle.Fill
        '
        'PanelPasteAnnoText
        '
        PanelPasteAnnoText.Dock = DockStyle.Fill
        '
        'PanelPasteAnnoImage
        '
        PanelPasteAnnoImage.Dock = DockStyle.Fill
        '
        'PanelPasteAnnoQr
        '
        PanelPasteAnnoQr.Dock = DockStyle.Fill
        '
        'PanelPasteAnnoStraightLine
        '
        PanelPasteAnnoStraightLine.Dock = DockStyle.Fill
        '
        'PanelPrintXdw
        '
        PanelPrintXdw.Dock = DockStyle.Fill
        '
        'PanelImagingXdw
        '
        PanelImagingXdw.Dock = DockStyle.Fill
        '
        'PanelDecodeQr
        '
        PanelDecodeQr.Dock = DockStyle.Fill
        '
        'PanelDecodeQr2
        '
        PanelDecodeQr2.Dock = DockStyle.Fill
        '
        'PanelOcr
        '
        PanelOcr.Dock = DockStyle.Fill
        '
        'PanelConvertXdw
        '
        PanelConvertXdw.Dock = DockStyle.Fill
        '
        'PanelToolHome
        '
        PanelToolHome.Dock = DockStyle.Fill
        '
        'PanelToolReplaceList
        '
        PanelToolReplaceList.Dock = DockStyle.Fill
        '
        'PanelToolReplace
        '
        PanelToolReplace.Dock = DockStyle.Fill
        '
        'PanelToolFolder
        '
        PanelToolFolder.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Runs before the tree enters label-edit mode; setting e.CancelEdit here keeps the node's text
    ''' unchanged.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        ' sender is TreeView1 itself, since this is the only control wired to this handler.
        Dim tree As TreeView = CType(sender, TreeView)
        ' Label editing is allowed only when DoNotEditName returns True for the Tag of the tree's
        ' SelectedNode. Any other result cancels the edit and the node keeps its current label.
        If Not CBool(DoNotEditName(CStr(tree.SelectedNode.Tag))) Then
            ' Worked case: if DoNotEditName gives False for the selected node's Tag, the Not makes
            ' the condition True, CancelEdit is set, and the label stays as it was. CStr and CBool
            ' convert the Tag and the returned value, and a conversion that fails throws. If no
            ' node is selected, reading .Tag throws NullReferenceException, and this handler does
            ' not catch it.
            e.CancelEdit = True
        End If
        ' The context menu is detached whether the edit went ahead or was cancelled. It stays off
        ' the tree until something assigns it again.
        TreeView1.ContextMenuStrip = Nothing
    End Sub

End Class
