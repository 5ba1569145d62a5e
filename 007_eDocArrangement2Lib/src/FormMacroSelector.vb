' Builds, once for the whole type, a shared catalogue of macro templates, each a three-string
' entry grouped by category. The shared constructor first fills the catalogue with fixed entries
' in declaration order. A second pass then finds selected DW entries by searching their labels and
' edits their insert text in place, adding text returned by helper functions. The second pass
' depends on the first, because it rewrites the same inner lists that the initializer created.
' Code that reads the catalogue after type initialization sees the enriched insert text and the
' date examples as they were computed at that moment.
Partial Public Class FormMacroSelector
    Inherits Form

#Region " マクロリスト "
    ''' <summary>
    ''' Index 1 of each inner list is the text the loop below searches, because it embeds the macro
    ''' call. Index 2 is the only slot the loop rewrites. Index 0 decides which group of tests
    ''' applies. The field is Shared, so one catalogue serves every instance of the form. The
    ''' in-place edits made by the shared constructor therefore happen a single time, and every
    ''' instance sees them. Entries keep the order in which they are declared in the initializer.
    ''' </summary>
    Private Shared mMacroList As List(Of List(Of String))
    ''' <summary>
    ''' Runs once, before the type is first used. The Format(Now, ...) calls in the date examples
    ''' are evaluated only at that moment. For example, the label of the yyyyMMdd entry shows the
    ''' date of type initialization, not the date when the list is later displayed. If this
    ''' constructor or any helper it calls throws, the runtime wraps the error in a
    ''' TypeInitializationException, and later uses of the type fail too. The list must be fully
    ''' built before the loop below, which edits the entries it contains.
    ''' </summary>
    Shared Sub New()

        ' [0]書式
        ' [1]マクロ例
        ' [2]加工前文字列

        '        登録するマクロを追加する
        mMacroList = New List(Of List(Of String)) From {
            New List(Of String) From {"日付書式", "日付取得 {%DATE(日付書式,[日時加減算式])}", "{%DATE(日付書式,[日時加減算式])}"},
            New List(Of String) From {"日付書式", "日付取得 DATE yyyy/MM/dd   例:" & Format(Now, "yyyy/MM/dd"), "{%DATE(yyyy/MM/dd)}"},
            New List(Of String) From {"日付書式", "日付取得 DATE yyyyMMdd   例:" & Format(Now, "yyyyMMdd"), "{%DATE(yyyyMMdd)}"},
            New List(Of String) From {"日付書式", "日付取得 DATE yyyy/MM/dd HH:mm:ss   例:" & Format(Now, "yyyy/MM/dd HH:mm:ss"), "{%DATE(yyyy/MM/dd HH:mm:ss)}"},
            New List(Of String) From {"日付書式", "日付取得 DATE yyyyMMdd_HHmmss   例:" & Format(Now, "yyyyMMdd_HHmmss"), "{%DATE(yyyyMMdd_HHmmss)}"},
            New List(Of String) From {"日付書式", "日付取得 DATE yyyyMMdd_HHmmss_fff  例:" & Format(Now, "yyyyMMdd_HHmmss_fff"), "{%DATE(yyyyMMdd_HHmmss_fff)}"},
            New List(Of String) From {"日付書式", "処理開始時の日時取得 {%START_DATE(処理名,日付書式,[日時加減算式])}", "{%START_DATE(処理名,日付書式,[日時加減算式])}"},
            New List(Of String) From {"日付書式", "処理開始日時取得 START_DATE yyyy/MM/dd   例:" & Format(Now, "yyyy/MM/dd"), "{%START_DATE(処理名,yyyy/MM/dd)}"},
            New List(Of String) From {"日付書式", "処理開始日時取得 START_DATE yyyyMMdd_HHmmss_fff  例:" & Format(Now, "yyyyMMdd_HHmmss_fff"), "{%START_DATE(処理名,yyyyMMdd_HHmmss_fff)}"},
            New List(Of String) From {"日付書式", "処理開始時の日時設定 {%SET_START_DATE(処理名,日付書式)}", "{%SET_START_DATE(処理名,日付書式)}"},
            New List(Of String) From {"日付書式", "日付形式判定 {%IS_DATE(日時)}", "{%IS_DATE(日時)}"},
            New List(Of String) From {"日付書式", "日付加減算 {%DATE_ADD(日時,日付書式,[日時加減算式])}", "{%DATE_ADD(日時,日付書式,[日時加減算式])}"},
            New List(Of String) From {"日付書式", "日付差分取得 {%DATE_DIFF(日時1,日時2,日時単位)}", "{%DATE_DIFF(日時1,日時2,日時単位)}"},
            New List(Of String) From {"日付書式", "和暦取得 {%CALENDAR_JP(年月日,結果格納先ユーザーデータ名,[和暦定義ファイル])}", "{%CALENDAR_JP(年月日,結果格納先ユーザーデータ名,[和暦定義ファイル])}"},
            New List(Of String) From {"日付書式", "営業日取得 {%BUSINESS_DATE(日付,前又は翌営業日(Before|After),祝祭日ユーザーデータ名,休日ユーザーデータ名)}", "{%BUSINESS_DATE(日付,前又は翌営業日(Before|After),祝祭日ユーザーデータ名,休日ユーザーデータ名)}"},
            New List(Of String) From {"日付書式", "営業日取得 {%BUSINESS_DATE(日付,日数指定,祝祭日ユーザーデータ名,休日ユーザーデータ名)}", "{%BUSINESS_DATE(日付,日数指定,祝祭日ユーザーデータ名,休日ユーザーデータ名)}"},
            New List(Of String) From {"処理中ファイル書式", "ファイル名取得 {%GET(FileName)}", "{%GET(FileName)}"},
            New List(Of String) From {"処理中ファイル書式", "拡張子取得 {%GET(Extension)}", "{%GET(Extension)}"},
            New List(Of String) From {"処理中ファイル書式", "ファイルリスト取得 {%GET(Files,区切り文字)}", "{%GET(Files,区切り文字)}"},
            New List(Of String) From {"処理中ファイル書式", "ファイルリスト取得 {%GET(Files,区切り文字,囲い文字)}", "{%GET(Files,区切り文字,囲い文字)}"},
            New List(Of String) From {"処理中ファイル書式", "ファイルリスト取得 {%GET(Files,区切り文字,開始囲い文字,終了囲い文字)}", "{%GET(Files,区切り文字,開始囲い文字,終了囲い文字)}"},
            New List(Of String) From {"処理中ファイル書式", "フォルダパス取得 {%GET(FolderPath,[階層番号])}", "{%GET(FolderPath,[階層番号])}"},
            New List(Of String) From {"処理中ファイル書式", "フォルダ名取得 {%GET(FolderName,[階層番号])}", "{%GET(FolderName,[階層番号])}"},
            New List(Of String) From {"処理中ファイル書式", "フルパスファイル名取得 {%GET(FullPathFileName)}", "{%GET(FullPathFileName)}"},
            New List(Of String) From {"処理中ファイル書式", "フルパスファイルリスト取得 {%GET(FullPathFiles,区切り文字)}", "{%GET(FullPathFiles,区切り文字)}"},
            New List(Of String) From {"処理中ファイル書式", "フルパスファイルリスト取得 {%GET(FullPathFiles,区切り文字,囲い文字)}", "{%GET(FullPathFiles,区切り文字,囲い文字)}"},
            New List(Of String) From {"処理中ファイル書式", "フルパスファイルリスト取得 {%GET(FullPathFiles,区切り文字,開始囲い文字,終了囲い文字)}", "{%GET(FullPathFiles,区切り文字,開始囲い文字,終了囲い文字)}"},
            New List(Of String) From {"処理中ファイル書式", "拡張子を除いたファイル名取得 {%GET(FileNameWithoutExtension)}", "{%GET(FileNameWithoutExtension)}"},
            New List(Of String) From {"処理中ファイル書式", "作成日時取得 {%GET(CreationTime)}", "{%GET(CreationTime)}"},
            New List(Of String) From {"処理中ファイル書式", "アクセス日時取得 {%GET(LastAccessTime)}", "{%GET(LastAccessTime)}"},
            New List(Of String) From {"処理中ファイル書式", "更新日時取得 {%GET(LastWriteTime)}", "{%GET(LastWriteTime)}"},
            New List(Of String) From {"状態取得書式", "設定名取得 {%GET(SettingName)}", "{%GET(SettingName)}"},
            New List(Of String) From {"状態取得書式", "処理名取得 {%GET(ProcName)}", "{%GET(ProcName)}"},
            New List(Of String) From {"状態取得書式", "オプション文字列取得 {%GET(OptionString)}", "{%GET(OptionString)}"},
            New List(Of String) From {"状態取得書式", "処理結果取得 {%GET(ProcResult,処理名)}", "{%GET(ProcResult,処理名)}"},
            New List(Of String) From {"状態取得書式", "コマンド実行結果取得 {%GET(ProcExitCode,処理名)}", "{%GET(ProcExitCode,処理名)}"},
            New List(Of String) From {"状態取得書式", "ファイルループカウンタ取得 {%GET(FileLoopCount)}", "{%GET(FileLoopCount)}"},
            New List(Of String) From {"状態取得書式", "テキストループカウンタ取得 {%GET(TextLoopCount)}", "{%GET(TextLoopCount)}"},
            New List(Of String) From {"状態取得書式", "レコードループカウンタ取得 {%GET(RecordLoopCount)}", "{%GET(RecordLoopCount)}"},
            New List(Of String) From {"状態取得書式", "プロセスループカウンタ取得 {%GET(ProcessLoopCount)}", "{%GET(ProcessLoopCount)}"},
            New List(Of String) From {"状態取得書式", "ループカウンタ取得 {%GET(LoopCount)}", "{%GET(LoopCount)}"},
            New List(Of String) From {"状態取得書式", "ファイル数取得 {%GET(FileCount)}", "{%GET(FileCount)}"},
            New List(Of String) From {"状態取得書式", "プロセス数取得 {%GET(ProcessCount)}", "{%GET(ProcessCount)}"},
            New List(Of String) From {"状態取得書式", "プロセス数取得 {%GET(ProcessCount,プロセス検索名)}", "{%GET(ProcessCount,プロセス検索名)}"},
            New List(Of String) From {"状態取得書式", "エラーメッセージ取得 {%GET(ErrorMessage)}", "{%GET(ErrorMessage)}"},
            New List(Of String) From {"状態取得書式", "エラーメッセージ取得 {%GET_ERROR_MESSAGE()}", "{%GET_ERROR_MESSAGE()}"},
            New List(Of String) From {"状態取得書式", "カレントエラー数取得 {%GET(CurrentErrorCount)}", "{%GET(CurrentErrorCount)}"},
            New List(Of String) From {"状態取得書式", "連番取得とカウントアップ {%GET_SEQ_NO_AND_COUNT_UP(連番設定名,[リセット判定日時処理名])}", "{%GET_SEQ_NO_AND_COUNT_UP(連番設定名,[リセット判定日時処理名])}"},
            New List(Of String) From {"状態取得書式", "連番取得 {%GET_LAST_SEQ_NO(連番設定名)}", "{%GET_LAST_SEQ_NO(連番設定名)}"},
            New List(Of String) From {"状態取得書式", "連番設定作成 {%CREATE_SEQ_NO_SETTING(連番設定名,[基本項目ユーザーデータ名],[リセット項目ユーザーデータ名])}", "{%CREATE_SEQ_NO_SETTING(連番設定名,[基本項目ユーザーデータ名],[リセット項目ユーザーデータ名])}"},
            New List(Of String) From {"状態取得書式", "連番設定ファイルの設定 {%SET_SEQ_NO_SETTING_FILE([連番設定ファイル名])}", "{%SET_SEQ_NO_SETTING_FILE([連番設定ファイル名])}"},
            New List(Of String) From {"状態取得書式", "連番設定リスト取得 {%GET_SEQ_NO_SETTING_LIST(格納用ユーザーデータ)}", "{%GET_SEQ_NO_SETTING_LIST(格納用ユーザーデータ)}"},
            New List(Of String) From {"状態取得書式", "連番設定取得 {%GET_SEQ_NO_SETTING(連番設定(基本)格納用ユーザーデータ,[連番設定(リセット)格納用ユーザーデータ],[連番設定名])}", "{%GET_SEQ_NO_SETTING(連番設定(基本)格納用ユーザーデータ,[連番設定(リセット)格納用ユーザーデータ],[連番設定名])}"},
            New List(Of String) From {"状態取得書式", "連番設定存在チェック {%EXISTS_SEQ_NO_SETTING(連番設定名)}", "{%EXISTS_SEQ_NO_SETTING(連番設定名)}"},
            New List(Of String) From {"状態取得書式", "連番設定削除 {%DELETE_SEQ_NO_SETTING(連番設定名)}", "{%DELETE_SEQ_NO_SETTING(連番設定名)}"},
            New List(Of String) From {"状態取得書式", "連番初期化 {%RESET_SEQ_NO(連番設定名,[番号])}", "{%RESET_SEQ_NO(連番設定名,[番号])}"},
            New List(Of String) From {"状態取得書式", "連番最終リセット日取得 {%GET_SEQ_NO_LAST_RESET_DATE(連番設定名)}", "{%GET_SEQ_NO_LAST_RESET_DATE(連番設定名)}"},
            New List(Of String) From {"状態取得書式", "コマンド実行出力結果取得 {%GET_COMMAND_OUTPUT(コマンド実行処理名,種別)}", "{%GET_COMMAND_OUTPUT(コマンド実行処理名,種別)}"},
            New List(Of String) From {"状態取得書式", "分割データ取得 {%GET_SPLIT_DATA(対象ファイルのフルパスファイル名,処理名)}", "{%GET_SPLIT_DATA(対象ファイルのフルパスファイル名,処理名)}"},
            New List(Of String) From {"状態取得書式", "分割データ設定 {%SET_SPLIT_DATA(対象ファイルのフルパスファイル名,処理名,ページ,分割データ文字列)}", "{%SET_SPLIT_DATA(対象ファイルのフルパスファイル名,処理名,ページ,分割データ文字列)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ設定 {%SET_USER_DATA(データ名,[分類キー1],キー,値)}", "{%SET_USER_DATA(データ名,[分類キー1],キー,値)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ設定 {%SET_U(データ名,[分類キー1],キー,値)}", "{%SET_U(データ名,[分類キー1],キー,値)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ追加 {%ADD_USER_DATA(データ名,[分類キー1],値)}", "{%ADD_USER_DATA(データ名,[分類キー1],値)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ追加 {%ADD_U(データ名,[分類キー1],値)}", "{%ADD_U(データ名,[分類キー1],値)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ取得 {%GET_USER_DATA(データ名,[分類キー1],キー)}", "{%GET_USER_DATA(データ名,[分類キー1],キー)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ取得 {%GET_U(データ名,[分類キー1],キー)}", "{%GET_U(データ名,[分類キー1],キー)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ取得(番号指定) {%GET_USER_DATA_BY_NUMBER(データ名,[分類キー1],番号)}", "{%GET_USER_DATA_BY_NUMBER(データ名,[分類キー1],番号)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータキー取得(番号指定) {%GET_USER_DATA_KEY_BY_NUMBER(データ名,[分類キー1],番号)}", "{%GET_USER_DATA_KEY_BY_NUMBER(データ名,[分類キー1],番号)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ数取得 {%GET_USER_DATA_COUNT(データ名,[分類キー1])}", "{%GET_USER_DATA_COUNT(データ名,[分類キー1])}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータキー数取得 {%GET_USER_DATA_KEY_COUNT(データ名,[分類キー1])}", "{%GET_USER_DATA_KEY_COUNT(データ名,[分類キー1])}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ存在チェック {%EXISTS_USER_DATA(データ名,[分類キー1],キー)}", "{%EXISTS_USER_DATA(データ名,[分類キー1],キー)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ削除 {%DELETE_USER_DATA(データ名,[分類キー1],キー)}", "{%DELETE_USER_DATA(データ名,[分類キー1],キー)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ読み込み {%LOAD_USER_DATA(ファイル名,データ名,[ファイル削除指定(Leave|Delete)],[文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS|自動)])}", "{%LOAD_USER_DATA(ファイル名,データ名,[ファイル削除指定(Leave|Delete)],[文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS|自動)])}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータ保存 {%SAVE_USER_DATA(ファイル名,データ名,[文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS)])}", "{%SAVE_USER_DATA(ファイル名,データ名,[文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS)])}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータからCSVテキスト取得 {%GET_USER_DATA_IN_CSV(ユーザーデータ名)}", "{%GET_USER_DATA_IN_CSV(ユーザーデータ名)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータからTSVテキスト取得 {%GET_USER_DATA_IN_TSV(ユーザーデータ名)}", "{%GET_USER_DATA_IN_TSV(ユーザーデータ名)}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータからSVテキスト取得 {%GET_USER_DATA_IN_SV(ユーザーデータ名,区切り文字,エスケープ有無(有|無),囲い文字,全項目囲い文字付与有無(有|無))}", "{%GET_USER_DATA_IN_SV(ユーザーデータ名,区切り文字,エスケープ有無(有|無),囲い文字,全項目囲い文字付与有無(有|無))}"},
            New List(Of String) From {"ユーザーデータ書式", "ユーザーデータソート {%SORT_USER_DATA(データ名,[分類キー1],並び順(Asc|Desc),対象(Key|Value),データタイプ(Natural|String|Integer))}", "{%SORT_USER_DATA(データ名,[分類キー1],並び順(Asc|Desc),対象(Key|Value),データタイプ(Natural|String|Integer))}"},
            New List(Of String) From {"ローカルデータ書式", "ローカルデータ取得 {%GET_LOCAL_DATA(データ名)}", "{%GET_LOCAL_DATA(データ名)}"},
            New List(Of String) From {"ローカルデータ書式", "ローカルデータ取得 {%GET_L(データ名)}", "{%GET_L(データ名)}"},
            New List(Of String) From {"制御書式", "条件式 {%IF(条件,真の値,偽の値)}", "{%IF(条件,真の値,偽の値)}"},
            New List(Of String) From {"制御書式", "繰り返し式 {%LOOP 名前 繰り返し回数(文字列)}", "{%LOOP 名前 繰り返し回数(文字列)}"},
            New List(Of String) From {"制御書式", "ファイルの繰り返し式 {%LOOP_FILE 識別子([オプション])(文字列)}", "{%LOOP_FILE 識別子([オプション])(文字列)}"},
            New List(Of String) From {"制御書式", "比較演算式作成 {%CREATE_COMPARE(左辺,比較演算子(<|>|<=|>=|=|!=|正規表現|部分一致|前方一致|後方一致),右辺)}", "{%CREATE_COMPARE(左辺,比較演算子(<|>|<=|>=|=|!=|正規表現|部分一致|前方一致|後方一致),右辺)}"},
            New List(Of String) From {"制御書式", "論理演算式作成 {%CREATE_OPERATOR(論理演算子(AND|OR|XOR),論理演算式または比較演算式,論理演算式または比較演算式,[論理演算式または比較演算式],[...])}", "{%CREATE_OPERATOR(論理演算子(AND|OR|XOR),論理演算式または比較演算式,論理演算式または比較演算式,[論理演算式または比較演算式],[...])}"},
            New List(Of String) From {"制御書式", "演算式評価 {%EVALUATE(演算式情報)}", "{%EVALUATE(演算式情報)}"},
            New List(Of String) From {"制御書式", "エラーハンドリング式 {%TRY_CATCH(試行する処理,エラー時の処理)}", "{%TRY_CATCH(試行する処理,エラー時の処理)}"},
            New List(Of String) From {"文字列書式", "空白削除 {%TRIM(文字列)}", "{%TRIM(文字列)}"},
            New List(Of String) From {"文字列書式", "左部分文字列抽出 {%LEFT(文字列,文字数)}", "{%LEFT(文字列,文字数)}"},
            New List(Of String) From {"文字列書式", "右部分文字列抽出 {%RIGHT(文字列,文字数)}", "{%RIGHT(文字列,文字数)}"},
            New List(Of String) From {"文字列書式", "文字列抽出 {%MID(文字列,開始位置,文字数)}", "{%MID(文字列,開始位置,文字数)}"},
            New List(Of String) From {"文字列書式", "文字長取得 {%LEN(文字列)}", "{%LEN(文字列)}"},
            New List(Of String) From {"文字列書式", "大文字変換 {%TO_UPPER(文字列)}", "{%TO_UPPER(文字列)}"},
            New List(Of String) From {"文字列書式", "小文字変換 {%TO_LOWER(文字列)}", "{%TO_LOWER(文字列)}"},
            New List(Of String) From {"文字列書式", "文字列置換 {%REPLACE(文字列,検索文字,置換文字)}", "{%REPLACE(文字列,検索文字,置換文字)}"},
            New List(Of String) From {"文字列書式", "正規表現文字列置換 {%REGEX_REPLACE(文字列,検索文字(正規表現),置換文字)}", "{%REGEX_REPLACE(文字列,検索文字(正規表現),置換文字)}"},
            New List(Of String) From {"文字列書式", "正規表現文字列抽出(簡易) {%REGEX_CAPTURE(正規表現,文字列,[オプション])}", "{%REGEX_CAPTURE(正規表現,文字列,[オプション])}"},
            New List(Of String) From {"文字列書式", "正規表現文字列抽出 {%REGEX_MATCH(正規表現,文字列,格納先ユーザーデータ(キャプチャ),格納先ユーザーデータ(マッチ),[オプション])}", "{%REGEX_MATCH(正規表現,文字列,格納先ユーザーデータ(キャプチャ),格納先ユーザーデータ(マッチ),[オプション])}"},
            New List(Of String) From {"文字列書式", "正規表現のメタ文字のエスケープ {%ESCAPE_REGEX(文字列)}", "{%ESCAPE_REGEX(文字列)}"},
            New List(Of String) From {"文字列書式", "文字列変換 {%STR_CONV(文字列,変換種類)}", "{%STR_CONV(文字列,変換種類)}"},
            New List(Of String) From {"文字列書式", "全角半角変換 {%STR_CONV_ZEN_HAN(文字列,[変換後文字種(半角英字|半角数字|半角記号|半角カタカナ|全角英字|全角数字|全角記号|全角カタカナ|半角英数記号|全角英数記号)])}", "{%STR_CONV_ZEN_HAN(文字列,[変換後文字種(半角英字|半角数字|半角記号|半角カタカナ|全角英字|全角数字|全角記号|全角カタカナ|半角英数記号|全角英数記号)])}"},
            New List(Of String) From {"文字列書式", "特定文字列変換 {%STR_CONV_SPEC_CHAR(文字列,[変換内容(ひらがなをカタカナ|カタカナをひらがな|特殊を標準|長音をマイナス)])}", "{%STR_CONV_SPEC_CHAR(文字列,[変換内容(ひらがなをカタカナ|カタカナをひらがな|特殊を標準|長音をマイナス)])}"},
            New List(Of String) From {"文字列書式", "ユーザーデータによる文字列変換 {%STR_CONV_BY_USER_DATA(文字列,ユーザーデータ名)}", "{%STR_CONV_BY_USER_DATA(文字列,ユーザーデータ名)}"},
            New List(Of String) From {"文字列書式", "数字を漢数字に変換 {%STR_CONV_SUJI_TO_KANSUJI(対象文字列,[大字])}", "{%STR_CONV_SUJI_TO_KANSUJI(対象文字列,[大字])}"},
            New List(Of String) From {"文字列書式", "漢数字を数字に変換 {%STR_CONV_KANSUJI_TO_SUJI(対象文字列)}", "{%STR_CONV_KANSUJI_TO_SUJI(対象文字列)}"},
            New List(Of String) From {"文字列書式", "文字列書式整形 {%FORMAT(値,書式)}", "{%FORMAT(値,書式)}"},
            New List(Of String) From {"文字列書式", "文字列複製 {%STRING(文字列,繰り返し回数)}", "{%STRING(文字列,繰り返し回数)}"},
            New List(Of String) From {"文字列書式", "文字列分割 {%SPLIT(文字列,区切り文字,ユーザーデータ名)}", "{%SPLIT(文字列,区切り文字,ユーザーデータ名)}"},
            New List(Of String) From {"文字列書式", "文字列連結 {%JOIN(ユーザーデータ名,[分類キー1],連結文字)}", "{%JOIN(ユーザーデータ名,[分類キー1],連結文字)}"},
            New List(Of String) From {"文字列書式", "空文字 {%NULL(文字列)}", "{%NULL(文字列)}"},
            New List(Of String) From {"文字列書式", "マクロ解析 {%PARSE_MACRO(文字列)}", "{%PARSE_MACRO(文字列)}"},
            New List(Of String) From {"文字列書式", "エスケープ {%ESCAPE(文字列)}", "{%ESCAPE(文字列)}"},
            New List(Of String) From {"文字列書式", "暗号ファイル作成 {%STRING_ENCRYPTION(文字列,ファイル名)}", "{%STRING_ENCRYPTION(文字列,ファイル名)}"},
            New List(Of String) From {"数学書式", "計算 {%CALC(計算式)}", "{%CALC(計算式)}"},
            New List(Of String) From {"数学書式", "四捨五入 {%ROUND(数値,小数点の位置)}", "{%ROUND(数値,小数点の位置)}"},
            New List(Of String) From {"数学書式", "切り捨て {%ROUND_DOWN(数値,小数点の位置)}", "{%ROUND_DOWN(数値,小数点の位置)}"},
            New List(Of String) From {"数学書式", "切り上げ {%ROUND_UP(数値,小数点の位置)}", "{%ROUND_UP(数値,小数点の位置)}"},
            New List(Of String) From {"数学書式", "剰余 {%MOD(数値1,数値2)}", "{%MOD(数値1,数値2)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル削除 {%DELETE_FILE(ファイル名)}", "{%DELETE_FILE(ファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "フォルダ削除 {%DELETE_FOLDER(フォルダ名)}", "{%DELETE_FOLDER(フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "フォルダ作成 {%CREATE_FOLDER(フォルダ名)}", "{%CREATE_FOLDER(フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "ジャンクション作成 {%CREATE_JUNCTION(リンクパス,ターゲットフォルダ)}", "{%CREATE_JUNCTION(リンクパス,ターゲットフォルダ)}"},
            New List(Of String) From {"ファイルシステム書式", "ジャンクション削除 {%DELETE_JUNCTION(リンクパス)}", "{%DELETE_JUNCTION(リンクパス)}"},
            New List(Of String) From {"ファイルシステム書式", "ジャンクション存在チェック {%EXISTS_JUNCTION(リンクパス)}", "{%EXISTS_JUNCTION(リンクパス)}"},
            New List(Of String) From {"ファイルシステム書式", "ジャンクションターゲット取得 {%GET_JUNCTION_TARGET(リンクパス)}", "{%GET_JUNCTION_TARGET(リンクパス)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル存在チェック {%EXISTS_FILE(ファイル名)}", "{%EXISTS_FILE(ファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "フォルダ存在チェック {%EXISTS_FOLDER(フォルダ名)}", "{%EXISTS_FOLDER(フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイルコピー {%COPY_FILE(コピー元ファイル名,コピー先ファイル名,[コピー先ファイル存在時の処理(SeqNo|Overwrite|DoNothing|Error)],[コピー先タイプ指定(File|Folder)])}", "{%COPY_FILE(コピー元ファイル名,コピー先ファイル名,[コピー先ファイル存在時の処理(SeqNo|Overwrite|DoNothing|Error)],[コピー先タイプ指定(File|Folder)])}"},
            New List(Of String) From {"ファイルシステム書式", "複数ファイルコピー {%MULTI_COPY_FILE(コピー元ファイル名,コピー先ファイル名,回数)}", "{%MULTI_COPY_FILE(コピー元ファイル名,コピー先ファイル名,回数)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル移動 {%MOVE_FILE(移動元ファイル名,移動先ファイル名,[移動先ファイル存在時の処理(SeqNo|Overwrite|DoNothing|Error)],[移動先タイプ指定(File|Folder)],[移動方式(CopyDelete|Move)])}", "{%MOVE_FILE(移動元ファイル名,移動先ファイル名,[移動先ファイル存在時の処理(SeqNo|Overwrite|DoNothing|Error)],[移動先タイプ指定(File|Folder)],[移動方式(CopyDelete|Move)])}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル・フォルダの作成日時取得 {%GET_CREATION_TIME(ファイル名、又は、フォルダ名)}", "{%GET_CREATION_TIME(ファイル名、又は、フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル・フォルダのアクセス日時取得 {%GET_LAST_ACCESS_TIME(ファイル名、又は、フォルダ名)}", "{%GET_LAST_ACCESS_TIME(ファイル名、又は、フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル・フォルダの更新日取得 {%GET_LAST_WRITE_TIME(ファイル名、又は、フォルダ名)}", "{%GET_LAST_WRITE_TIME(ファイル名、又は、フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル・フォルダの作成日時変更 {%CHANGE_CREATION_TIME(ファイル名、又は、フォルダ名,日時)}", "{%CHANGE_CREATION_TIME(ファイル名、又は、フォルダ名,日時)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル・フォルダの更新日時変更 {%CHANGE_LAST_WRITE_TIME(ファイル名、又は、フォルダ名,日時)}", "{%CHANGE_LAST_WRITE_TIME(ファイル名、又は、フォルダ名,日時)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル・フォルダのアクセス日時変更 {%CHANGE_LAST_ACCESS_TIME(ファイル名、又は、フォルダ名,日時)}", "{%CHANGE_LAST_ACCESS_TIME(ファイル名、又は、フォルダ名,日時)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイルサイズ取得 {%GET_FILE_SIZE(ファイル名、又は、フォルダ名,[サブフォルダ検索指定(Sub|Current)])}", "{%GET_FILE_SIZE(ファイル名、又は、フォルダ名,[サブフォルダ検索指定(Sub|Current)])}"},
            New List(Of String) From {"ファイルシステム書式", "空フォルダチェック {%IS_FOLDER_EMPTY(フォルダ名)}", "{%IS_FOLDER_EMPTY(フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "連番ファイル名取得 {%GET_SEQUENCE_FILENAME(ファイル名)}", "{%GET_SEQUENCE_FILENAME(ファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル検索(フォルダ検索) {%SEARCH_FILE(フォルダ名,ファイル名,データ名,[サブフォルダ検索指定(Sub|Current)],[フォルダ検索指定(File|Folder)],[検索結果の形式(Full|Name)])}", "{%SEARCH_FILE(フォルダ名,ファイル名,データ名,[サブフォルダ検索指定(Sub|Current)],[フォルダ検索指定(File|Folder)],[検索結果の形式(Full|Name)])}"},
            New List(Of String) From {"ファイルシステム書式", "ジャンクション検索 {%SEARCH_JUNCTION(フォルダ名,データ名,[サブフォルダ検索指定(Sub|Current)],[検索結果の形式(Full|Name)])}", "{%SEARCH_JUNCTION(フォルダ名,データ名,[サブフォルダ検索指定(Sub|Current)],[検索結果の形式(Full|Name)])}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル取得(フォルダ指定・1ファイルのみ) {%GET_ANY_FILE(ファイル名(ワイルドカード),フォルダパス)}", "{%GET_ANY_FILE(ファイル名(ワイルドカード),フォルダパス)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイルロック {%LOCK(ファイル名,[リトライ秒数])}", "{%LOCK(ファイル名,[リトライ秒数])}"},
            New List(Of String) From {"ファイルシステム書式", "ファイルロック解除 {%UNLOCK(ファイル名)}", "{%UNLOCK(ファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "共有フォルダのユーザー・パスワード設定 {%NET_ADD_CONNECTION(共有フォルダ名,ユーザー名,パスワードファイル)}", "{%NET_ADD_CONNECTION(共有フォルダ名,ユーザー名,パスワードファイル)}"},
            New List(Of String) From {"ファイルシステム書式", "共有フォルダの切断 {%NET_CANCEL_CONNECTION(共有フォルダ名)}", "{%NET_CANCEL_CONNECTION(共有フォルダ名)}"},
            New List(Of String) From {"ファイルシステム書式", "オープンチェック {%CHECK_FILE_OPEN(ファイル名,リトライ秒数)}", "{%CHECK_FILE_OPEN(ファイル名,リトライ秒数)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル名取得 {%GET_FILE_NAME(フルパスファイル名)}", "{%GET_FILE_NAME(フルパスファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "フォルダパス取得 {%GET_FOLDER_PATH(フルパスファイル名)}", "{%GET_FOLDER_PATH(フルパスファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "フォルダ名取得 {%GET_FOLDER_NAME(フォルダパス,[階層番号])}", "{%GET_FOLDER_NAME(フォルダパス,[階層番号])}"},
            New List(Of String) From {"ファイルシステム書式", "拡張子を除いたファイル名取得 {%GET_FILE_NAME_WITHOUT_EXTENSION(フルパスファイル名又はファイル名)}", "{%GET_FILE_NAME_WITHOUT_EXTENSION(フルパスファイル名又はファイル名)}"},
            New List(Of String) From {"ファイルシステム書式", "ファイル名の拡張子取得 {%GET_EXTENSION_FROM_FILE_NAME(フルパスファイル名又はファイル名)}", "{%GET_EXTENSION_FROM_FILE_NAME(フルパスファイル名又はファイル名)}"},
            New List(Of String) From {"テキストファイル書式", "テキスト行取得 {%GET_LINE(テキスト読み込み処理名)}", "{%GET_LINE(テキスト読み込み処理名)}"},
            New List(Of String) From {"テキストファイル書式", "テキスト取得 {%GET_FIELD_VALUE(テキスト読み込み処理名,列番号)}", "{%GET_FIELD_VALUE(テキスト読み込み処理名,列番号)}"},
            New List(Of String) From {"テキストファイル書式", "テキスト項目設定 {%SET_FIELD_VALUE(テキスト読み込み処理名,列番号,値)}", "{%SET_FIELD_VALUE(テキスト読み込み処理名,列番号,値)}"},
            New List(Of String) From {"テキストファイル書式", "CSVテキスト取得 {%GET_FIELD_VALUES_IN_CSV(テキスト読み込み処理名,列番号,列番号,…)}", "{%GET_FIELD_VALUES_IN_CSV(テキスト読み込み処理名,列番号,列番号,…)}"},
            New List(Of String) From {"テキストファイル書式", "TSVテキスト取得 {%GET_FIELD_VALUES_IN_TSV(テキスト読み込み処理名,列番号,列番号,…)}", "{%GET_FIELD_VALUES_IN_TSV(テキスト読み込み処理名,列番号,列番号,…)}"},
            New List(Of String) From {"テキストファイル書式", "SVテキスト取得 {%GET_FIELD_VALUES_IN_SV(テキスト読み込み処理名,区切り文字,エスケープ有無(有|無),囲い文字,全項目囲い文字付与有無(有|無),項目番号,項目番号,…)}", "{%GET_FIELD_VALUES_IN_SV(テキスト読み込み処理名,区切り文字,エスケープ有無(有|無),囲い文字,全項目囲い文字付与有無(有|無),項目番号,項目番号,…)}"},
            New List(Of String) From {"テキストファイル書式", "テキスト取得(列名で指定) {%GET_FIELD_VALUE_BY_NAME(テキスト読み込み処理名,列名)}", "{%GET_FIELD_VALUE_BY_NAME(テキスト読み込み処理名,列名)}"},
            New List(Of String) From {"テキストファイル書式", "CSVテキスト取得(列名で指定) {%GET_FIELD_VALUES_IN_CSV_BY_NAME(テキスト読み込み処理名,列名,列名,…)}", "{%GET_FIELD_VALUES_IN_CSV_BY_NAME(テキスト読み込み処理名,列名,列名,…)}"},
            New List(Of String) From {"テキストファイル書式", "TSVテキスト取得(列名で指定) {%GET_FIELD_VALUES_IN_TSV_BY_NAME(テキスト読み込み処理名,列名,列名,…)}", "{%GET_FIELD_VALUES_IN_TSV_BY_NAME(テキスト読み込み処理名,列名,列名,…)}"},
            New List(Of String) From {"テキストファイル書式", "SVテキスト取得(列名で指定) {%GET_FIELD_VALUES_IN_SV_BY_NAME(テキスト読み込み処理名,区切り文字,列名,列名,…)}", "{%GET_FIELD_VALUES_IN_SV_BY_NAME(テキスト読み込み処理名,区切り文字,列名,列名,…)}"},
            New List(Of String) From {"テキストファイル書式", "テキストファイル読み込み {%READ_FILE(ファイル名,ユーザーデータ名,文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS|自動),行モード(LINE|ALL))}", "{%READ_FILE(ファイル名,ユーザーデータ名,文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS|自動),行モード(LINE|ALL))}"},
            New List(Of String) From {"テキストファイル書式", "テキストファイル書き込み {%WRITE_FILE(ファイル名,ユーザーデータ名,エンコーディング(SJIS|UTF-8|UTF-8WB|UTF-16|UTF-16BE|EUC|JIS),[書き込みモード(New|Append)])}", "{%WRITE_FILE(ファイル名,ユーザーデータ名,エンコーディング(SJIS|UTF-8|UTF-8WB|UTF-16|UTF-16BE|EUC|JIS),[書き込みモード(New|Append)])}"},
            New List(Of String) From {"テキストファイル書式", "CSVファイル読み込み {%READ_CSV_FILE(ファイル名,ユーザーデータ名,文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS|自動),ヘッダ行,データ開始行,行キー(項目番号|0),項目キータイプ(項目名|番号),[区切り文字])}", "{%READ_CSV_FILE(ファイル名,ユーザーデータ名,文字コード(SJIS|UTF-8|UTF-16|UTF-16BE|EUC|JIS|自動),ヘッダ行,データ開始行,行キー(項目番号|0),項目キータイプ(項目名|番号),[区切り文字])}"},
            New List(Of String) From {"テキストファイル書式", "CSVファイル書き込み {%WRITE_CSV_FILE(ファイル名,ユーザーデータ名,文字コード(SJIS|UTF-8|UTF-8WB|UTF-16|UTF-16BE|EUC|JIS),[書き込みモード(New|Append)],[区切り文字],[囲い文字(必要時|常時)])}", "{%WRITE_CSV_FILE(ファイル名,ユーザーデータ名,文字コード(SJIS|UTF-8|UTF-8WB|UTF-16|UTF-16BE|EUC|JIS),[書き込みモード(New|Append)],[区切り文字],[囲い文字(必要時|常時)])}"},
            New List(Of String) From {"データベース書式", "レコード取得 {%GET_RECORD(DB接続処理名,格納先ユーザーデータ名,SQL)}", "{%GET_RECORD(DB接続処理名,格納先ユーザーデータ名,SQL)}"},
            New List(Of String) From {"データベース書式", "テキストファイルからSQL項目値テキスト取得 {%GET_FIELD_VALUES_IN_SQL_VALUES(テキスト読み込み処理名,列番号,列番号,…)}", "{%GET_FIELD_VALUES_IN_SQL_VALUES(テキスト読み込み処理名,列番号,列番号,…)}"},
            New List(Of String) From {"データベース書式", "テキストファイルからSQL項目値テキスト取得(列名で指定) {%GET_FIELD_VALUES_IN_SQL_VALUES_BY_NAME(テキスト読み込み処理名,列名,列名,…)}", "{%GET_FIELD_VALUES_IN_SQL_VALUES_BY_NAME(テキスト読み込み処理名,列名,列名,…)}"},
            New List(Of String) From {"データベース書式", "ユーザーデータからSQL項目値テキスト取得 {%GET_USER_DATA_IN_SQL_VALUES(ユーザーデータ名)}", "{%GET_USER_DATA_IN_SQL_VALUES(ユーザーデータ名)}"},
            New List(Of String) From {"データベース書式", "トランザクション開始 {%BEGIN_TRANSACTION(DB接続処理名)}", "{%BEGIN_TRANSACTION(DB接続処理名)}"},
            New List(Of String) From {"データベース書式", "コミット {%COMMIT(DB接続処理名)}", "{%COMMIT(DB接続処理名)}"},
            New List(Of String) From {"データベース書式", "ロールバック {%ROLLBACK(DB接続処理名)}", "{%ROLLBACK(DB接続処理名)}"},
            New List(Of String) From {"プロセス書式", "メッセージ送信(CloseWindow) {%SEND_MESSAGE(プロセス検索処理名,CloseWindow)}", "{%SEND_MESSAGE(プロセス検索処理名,CloseWindow)}"},
            New List(Of String) From {"プロセス書式", "プロセスID取得 {%GET_PROCESS_ID()}", "{%GET_PROCESS_ID()}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(ProcessName) {%GET_PROCESS_INFO(プロセス検索処理名,ProcessName)}", "{%GET_PROCESS_INFO(プロセス検索処理名,ProcessName)}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(MainWindowTitle) {%GET_PROCESS_INFO(プロセス検索処理名,MainWindowTitle)}", "{%GET_PROCESS_INFO(プロセス検索処理名,MainWindowTitle)}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(Id) {%GET_PROCESS_INFO(プロセス検索処理名,Id)}", "{%GET_PROCESS_INFO(プロセス検索処理名,Id)}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(PrivateMemorySize) {%GET_PROCESS_INFO(プロセス検索処理名,PrivateMemorySize)}", "{%GET_PROCESS_INFO(プロセス検索処理名,PrivateMemorySize)}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(WorkingSet) {%GET_PROCESS_INFO(プロセス検索処理名,WorkingSet)}", "{%GET_PROCESS_INFO(プロセス検索処理名,WorkingSet)}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(FileName) {%GET_PROCESS_INFO(プロセス検索処理名,FileName)}", "{%GET_PROCESS_INFO(プロセス検索処理名,FileName)}"},
            New List(Of String) From {"プロセス書式", "プロセス情報取得(FileVersion) {%GET_PROCESS_INFO(プロセス検索処理名,FileVersion)}", "{%GET_PROCESS_INFO(プロセス検索処理名,FileVersion)}"},
            New List(Of String) From {"プロセス書式", "プロセス強制終了 {%KILL_PROCESS(プロセス検索処理名)}", "{%KILL_PROCESS(プロセス検索処理名)}"},
            New List(Of String) From {"Web書式", "ダウンロードデータ {%DOWNLOAD_DATA(URL,文字コード,ユーザーデータ名)}", "{%DOWNLOAD_DATA(URL,文字コード,ユーザーデータ名)}"},
            New List(Of String) From {"Web書式", "ダウンロードファイル {%DOWNLOAD_FILE(URL,保存ファイル名,ユーザーデータ名)}", "{%DOWNLOAD_FILE(URL,保存ファイル名,ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "DocuWorks文書オープン {%DW_OPEN(XDW文書オープン処理名,フルパスファイル名,[オプション])}", "{%DW_OPEN(XDW文書オープン処理名,フルパスファイル名,[オプション])}"},
            New List(Of String) From {"DocuWorks書式", "DocuWorks文書クローズ {%DW_CLOSE(XDW文書オープン処理名,[オプション])}", "{%DW_CLOSE(XDW文書オープン処理名,[オプション])}"},
            New List(Of String) From {"DocuWorks書式", "文書情報取得 {%DW_DOCUMENT_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}", "{%DW_DOCUMENT_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "バインダー内文書情報取得 {%DW_DOCUMENT_INFO_IN_BINDER(XBD文書オープン処理名,結果格納用ユーザーデータ名)}", "{%DW_DOCUMENT_INFO_IN_BINDER(XBD文書オープン処理名,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "ページ情報取得 {%DW_PAGE_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}", "{%DW_PAGE_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "ページ情報取得 {%DW_PAGE_INFO(#Page,XDW文書オープン処理名,ページ,結果格納用ユーザーデータ名)}", "{%DW_PAGE_INFO(#Page,XDW文書オープン処理名,ページ,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "ページカラー情報取得 {%DW_PAGE_COLOR_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}", "{%DW_PAGE_COLOR_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "ページカラー情報取得 {%DW_PAGE_COLOR_INFO(#Page,XDW文書オープン処理名,ページ,結果格納用ユーザーデータ名)}", "{%DW_PAGE_COLOR_INFO(#Page,XDW文書オープン処理名,ページ,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "ページループカウンタ取得 {%DW_GET(PageLoopCount)}", "{%DW_GET(PageLoopCount)}"},
            New List(Of String) From {"DocuWorks書式", "ページ数取得 {%DW_GET(PageCount)}", "{%DW_GET(PageCount)}"},
            New List(Of String) From {"DocuWorks書式", "ページ幅取得 {%DW_GET(PageWidth)}", "{%DW_GET(PageWidth)}"},
            New List(Of String) From {"DocuWorks書式", "ページ高さ取得 {%DW_GET(PageHeight)}", "{%DW_GET(PageHeight)}"},
            New List(Of String) From {"DocuWorks書式", "XDW文書オープン処理名取得 {%DW_GET(OpenName)}", "{%DW_GET(OpenName)}"},
            New List(Of String) From {"DocuWorks書式", "用紙サイズ取得 {%DW_GET_PAPER_SIZE(幅,高さ,誤差範囲,[用紙サイズ定義ファイル])}", "{%DW_GET_PAPER_SIZE(幅,高さ,誤差範囲,[用紙サイズ定義ファイル])}"},
            New List(Of String) From {"DocuWorks書式", "文書属性設定 {%DW_SET_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名,属性値,[型])}", "{%DW_SET_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名,属性値,[型])}"},
            New List(Of String) From {"DocuWorks書式", "文書属性取得 {%DW_GET_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名,[未定義時の処理(エラー|空文字返却)])}", "{%DW_GET_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名,[未定義時の処理(エラー|空文字返却)])}"},
            New List(Of String) From {"DocuWorks書式", "文書属性存在チェック {%DW_EXISTS_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名)}", "{%DW_EXISTS_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名)}"},
            New List(Of String) From {"DocuWorks書式", "文書属性削除 {%DW_DELETE_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名)}", "{%DW_DELETE_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,属性名)}"},
            New List(Of String) From {"DocuWorks書式", "全ての文書属性削除 {%DW_DELETE_ALL_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,[Summary])}", "{%DW_DELETE_ALL_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,[Summary])}"},
            New List(Of String) From {"DocuWorks書式", "ユーザーデータからの文書属性設定 {%DW_SET_ALL_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,ユーザーデータ名)}", "{%DW_SET_ALL_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "全ての文書属性をユーザーデータにセット {%DW_GET_ALL_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,ユーザーデータ名,[Summary])}", "{%DW_GET_ALL_DOCUMENT_ATTRIBUTE(XDW文書オープン処理名,ユーザーデータ名,[Summary])}"},
            New List(Of String) From {"DocuWorks書式", "文書属性のコピー {%DW_COPY_ATTRIBUTE(XDW文書オープン処理名,コピー元XDW文書ファイル名,対象(Summary|User))}", "{%DW_COPY_ATTRIBUTE(XDW文書オープン処理名,コピー元XDW文書ファイル名,対象(Summary|User))}"},
            New List(Of String) From {"DocuWorks書式", "ページユーザー属性設定 {%DW_SET_PAGE_USER_ATTRIBUTE(XDW文書オープン処理名,属性名,値)}", "{%DW_SET_PAGE_USER_ATTRIBUTE(XDW文書オープン処理名,属性名,値)}"},
            New List(Of String) From {"DocuWorks書式", "ページユーザー属性設定 {%DW_SET_PAGE_USER_ATTRIBUTE(#Page,XDW文書オープン処理名,ページ,属性名,値)}", "{%DW_SET_PAGE_USER_ATTRIBUTE(#Page,XDW文書オープン処理名,ページ,属性名,値)}"},
            New List(Of String) From {"DocuWorks書式", "ページユーザー属性取得 {%DW_GET_PAGE_USER_ATTRIBUTE(XDW文書オープン処理名,属性名)}", "{%DW_GET_PAGE_USER_ATTRIBUTE(XDW文書オープン処理名,属性名)}"},
            New List(Of String) From {"DocuWorks書式", "ページユーザー属性取得 {%DW_GET_PAGE_USER_ATTRIBUTE(#Page,XDW文書オープン処理名,ページ,属性名)}", "{%DW_GET_PAGE_USER_ATTRIBUTE(#Page,XDW文書オープン処理名,ページ,属性名)}"},
            New List(Of String) From {"DocuWorks書式", "ページユーザー属性削除 {%DW_DELETE_PAGE_USER_ATTRIBUTE(XDW文書オープン処理名,属性名)}", "{%DW_DELETE_PAGE_USER_ATTRIBUTE(XDW文書オープン処理名,属性名)}"},
            New List(Of String) From {"DocuWorks書式", "ページユーザー属性削除 {%DW_DELETE_PAGE_USER_ATTRIBUTE(#Page,XDW文書オープン処理名,ページ,属性名)}", "{%DW_DELETE_PAGE_USER_ATTRIBUTE(#Page,XDW文書オープン処理名,ページ,属性名)}"},
            New List(Of String) From {"DocuWorks書式", "ページフォーム更新 {%DW_UPDATE_PAGE_FORM(XDW文書オープン処理名,[他で設定された見出し・ページ番号の扱い(STAY|REMOVE)])}", "{%DW_UPDATE_PAGE_FORM(XDW文書オープン処理名,[他で設定された見出し・ページ番号の扱い(STAY|REMOVE)])}"},
            New List(Of String) From {"DocuWorks書式", "ページのノイズ除去 {%DW_REDUCE_PAGE_NOISE(XDW文書オープン処理名,強さ(Normal|Weak|Strong))}", "{%DW_REDUCE_PAGE_NOISE(XDW文書オープン処理名,強さ(Normal|Weak|Strong))}"},
            New List(Of String) From {"DocuWorks書式", "ページのノイズ除去 {%DW_REDUCE_PAGE_NOISE(#Page,XDW文書オープン処理名,ページ,強さ(Normal|Weak|Strong))}", "{%DW_REDUCE_PAGE_NOISE(#Page,XDW文書オープン処理名,ページ,強さ(Normal|Weak|Strong))}"},
            New List(Of String) From {"DocuWorks書式", "ページの回転 {%DW_ROTATE_PAGE(XDW文書オープン処理名,角度(90|180|270))}", "{%DW_ROTATE_PAGE(XDW文書オープン処理名,角度(90|180|270))}"},
            New List(Of String) From {"DocuWorks書式", "ページの回転 {%DW_ROTATE_PAGE(#Page,XDW文書オープン処理名,ページ,角度(90|180|270))}", "{%DW_ROTATE_PAGE(#Page,XDW文書オープン処理名,ページ,角度(90|180|270))}"},
            New List(Of String) From {"DocuWorks書式", "ページの自動正立 {%DW_ROTATE_PAGE_AUTO(XDW文書オープン処理名)}", "{%DW_ROTATE_PAGE_AUTO(XDW文書オープン処理名)}"},
            New List(Of String) From {"DocuWorks書式", "ページの自動正立 {%DW_ROTATE_PAGE_AUTO(#Page,XDW文書オープン処理名,ページ)}", "{%DW_ROTATE_PAGE_AUTO(#Page,XDW文書オープン処理名,ページ)}"},
            New List(Of String) From {"DocuWorks書式", "輝度割合取得 {%DW_BRIGHTNESS_RATIO(処理名,[DPI],[分割数],[ブロック閾値],[最小輝度],[最大輝度])}", "{%DW_BRIGHTNESS_RATIO(処理名,[DPI],[分割数],[ブロック閾値],[最小輝度],[最大輝度])}"},
            New List(Of String) From {"DocuWorks書式", "輝度割合取得 {%DW_BRIGHTNESS_RATIO(#Page,処理名,ページ,[DPI],[分割数],[ブロック閾値],[最小輝度],[最大輝度])}", "{%DW_BRIGHTNESS_RATIO(#Page,処理名,ページ,[DPI],[分割数],[ブロック閾値],[最小輝度],[最大輝度])}"},
            New List(Of String) From {"DocuWorks書式", "マーク読み取り(OMR) {%DW_OMR(処理名,定義ユーザーデータ名,結果ユーザーデータ名,[判定閾値],[内側マージンmm],[輝度閾値],[DPI])}", "{%DW_OMR(処理名,定義ユーザーデータ名,結果ユーザーデータ名,[判定閾値],[内側マージンmm],[輝度閾値],[DPI])}"},
            New List(Of String) From {"DocuWorks書式", "マーク読み取り(OMR) {%DW_OMR(#Page,処理名,ページ,定義ユーザーデータ名,結果ユーザーデータ名,[判定閾値],[内側マージンmm],[輝度閾値],[DPI])}", "{%DW_OMR(#Page,処理名,ページ,定義ユーザーデータ名,結果ユーザーデータ名,[判定閾値],[内側マージンmm],[輝度閾値],[DPI])}"},
            New List(Of String) From {"DocuWorks書式", "ページの削除 {%DW_DELETE_PAGE(XDW文書オープン処理名,ページ)}", "{%DW_DELETE_PAGE(XDW文書オープン処理名,ページ)}"},
            New List(Of String) From {"DocuWorks書式", "文書の挿入 {%DW_INSERT_DOCUMENT(XDW文書オープン処理名,ページ,ファイル名)}", "{%DW_INSERT_DOCUMENT(XDW文書オープン処理名,ページ,ファイル名)}"},
            New List(Of String) From {"DocuWorks書式", "ページの取り出し {%DW_EXTRACT_PAGE(XDW文書オープン処理名,出力ファイル名,[出力ファイル既存時の挙動(MergeBottom|MergeTop|SeqNo|Overwrite)],[属性のコピー(CopyAttribute|Nothing)])}", "{%DW_EXTRACT_PAGE(XDW文書オープン処理名,出力ファイル名,[出力ファイル既存時の挙動(MergeBottom|MergeTop|SeqNo|Overwrite)],[属性のコピー(CopyAttribute|Nothing)])}"},
            New List(Of String) From {"DocuWorks書式", "ページの取り出し {%DW_EXTRACT_PAGE(#Page,XDW文書オープン処理名,ページ,出力ファイル名,[出力ファイル既存時の挙動(MergeBottom|MergeTop|SeqNo|Overwrite)],[属性のコピー(CopyAttribute|Nothing)])}", "{%DW_EXTRACT_PAGE(#Page,XDW文書オープン処理名,ページ,出力ファイル名,[出力ファイル既存時の挙動(MergeBottom|MergeTop|SeqNo|Overwrite)],[属性のコピー(CopyAttribute|Nothing)])}"},
            New List(Of String) From {"DocuWorks書式", "バインダー・入れ物の展開先一時フォルダ取得 {%DW_GET_TEMP_FOLDER_FOR_EXTRACTION(XDW文書オープン処理名)}", "{%DW_GET_TEMP_FOLDER_FOR_EXTRACTION(XDW文書オープン処理名)}"},
            New List(Of String) From {"DocuWorks書式", "展開一時ファイル名から文書内ファイル名を取得 {%DW_GET_FILENAME_INSIDE_FROM_TEMP_FILENAME(XDW文書オープン処理名,展開一時ファイル名)}", "{%DW_GET_FILENAME_INSIDE_FROM_TEMP_FILENAME(XDW文書オープン処理名,展開一時ファイル名)}"},
            New List(Of String) From {"DocuWorks書式", "文書内ファイル番号から展開一時ファイル名を取得 {%DW_GET_TEMP_FILENAME_BY_NUMBER(XDW文書オープン処理名,文書番号)}", "{%DW_GET_TEMP_FILENAME_BY_NUMBER(XDW文書オープン処理名,文書番号)}"},
            New List(Of String) From {"DocuWorks書式", "文書内ファイル番号から文書内ファイル名を取得 {%DW_GET_FILENAME_INSIDE_BY_NUMBER(XDW文書オープン処理名,文書番号)}", "{%DW_GET_FILENAME_INSIDE_BY_NUMBER(XDW文書オープン処理名,文書番号)}"},
            New List(Of String) From {"DocuWorks書式", "サムネイル画像の出力 {%DW_THUMBNAIL_IMAGE(XDW文書オープン処理名,出力ファイルパス)}", "{%DW_THUMBNAIL_IMAGE(XDW文書オープン処理名,出力ファイルパス)}"},
            New List(Of String) From {"DocuWorks書式", "サムネイル画像の出力 {%DW_THUMBNAIL_IMAGE(#Page,XDW文書オープン処理名,ページ,出力ファイルパス)}", "{%DW_THUMBNAIL_IMAGE(#Page,XDW文書オープン処理名,ページ,出力ファイルパス)}"},
            New List(Of String) From {"DocuWorks書式", "Tiff画像出力 {%DW_OUTPUT_TIFF_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),[終了ページ],圧縮タイプ(NoCompress|PackBits|Jpeg|G4))}", "{%DW_OUTPUT_TIFF_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),[終了ページ],圧縮タイプ(NoCompress|PackBits|Jpeg|G4))}"},
            New List(Of String) From {"DocuWorks書式", "Tiff画像出力 {%DW_OUTPUT_TIFF_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),開始ページ,[終了ページ],圧縮タイプ(NoCompress|PackBits|Jpeg|G4))}", "{%DW_OUTPUT_TIFF_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),開始ページ,[終了ページ],圧縮タイプ(NoCompress|PackBits|Jpeg|G4))}"},
            New List(Of String) From {"DocuWorks書式", "Jpeg画像出力 {%DW_OUTPUT_JPEG_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),圧縮タイプ(Normal|HighQuality|HighCompress))}", "{%DW_OUTPUT_JPEG_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),圧縮タイプ(Normal|HighQuality|HighCompress))}"},
            New List(Of String) From {"DocuWorks書式", "Jpeg画像出力 {%DW_OUTPUT_JPEG_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),変換ページ,圧縮タイプ(Normal|HighQuality|HighCompress))}", "{%DW_OUTPUT_JPEG_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),変換ページ,圧縮タイプ(Normal|HighQuality|HighCompress))}"},
            New List(Of String) From {"DocuWorks書式", "Bmp画像出力 {%DW_OUTPUT_BMP_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality))}", "{%DW_OUTPUT_BMP_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality))}"},
            New List(Of String) From {"DocuWorks書式", "Bmp画像出力 {%DW_OUTPUT_BMP_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),変換ページ)}", "{%DW_OUTPUT_BMP_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),変換ページ)}"},
            New List(Of String) From {"DocuWorks書式", "Png画像出力 {%DW_OUTPUT_PNG_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),[範囲指定ユーザーデータ名])}", "{%DW_OUTPUT_PNG_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),[範囲指定ユーザーデータ名])}"},
            New List(Of String) From {"DocuWorks書式", "Png画像出力 {%DW_OUTPUT_PNG_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),変換ページ,[範囲指定ユーザーデータ名])}", "{%DW_OUTPUT_PNG_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),変換ページ,[範囲指定ユーザーデータ名])}"},
            New List(Of String) From {"DocuWorks書式", "イメージPdf出力 {%DW_OUTPUT_PDF_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),[終了ページ],圧縮タイプ(MrcNormal|MrcHighQuality|MrcHighCompress|Normal|HighQuality|HighCompress))}", "{%DW_OUTPUT_PDF_IMAGE(XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),[終了ページ],圧縮タイプ(MrcNormal|MrcHighQuality|MrcHighCompress|Normal|HighQuality|HighCompress))}"},
            New List(Of String) From {"DocuWorks書式", "イメージPdf出力 {%DW_OUTPUT_PDF_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),開始ページ,[終了ページ],圧縮タイプ(MrcNormal|MrcHighQuality|MrcHighCompress|Normal|HighQuality|HighCompress))}", "{%DW_OUTPUT_PDF_IMAGE(#Page,XDW文書オープン処理名,出力ファイル名,解像度,色(Mono|Color|MonoHighQuality),開始ページ,[終了ページ],圧縮タイプ(MrcNormal|MrcHighQuality|MrcHighCompress|Normal|HighQuality|HighCompress))}"},
            New List(Of String) From {"DocuWorks書式", "検索文字の座標取得 {%DW_GET_TEXT_POSITION(XDW文書オープン処理名,検索文字列,結果返却用ユーザーデータ,大文字小文字同一視(0|1),全角半角同一視(0|1),ひらがなカタカナ同一視(0|1),パディング値)}", "{%DW_GET_TEXT_POSITION(XDW文書オープン処理名,検索文字列,結果返却用ユーザーデータ,大文字小文字同一視(0|1),全角半角同一視(0|1),ひらがなカタカナ同一視(0|1),パディング値)}"},
            New List(Of String) From {"DocuWorks書式", "検索文字の座標取得 {%DW_GET_TEXT_POSITION(#Page,XDW文書オープン処理名,ページ,検索文字列,結果返却用ユーザーデータ,大文字小文字同一視(0|1),全角半角同一視(0|1),ひらがなカタカナ同一視(0|1),パディング値)}", "{%DW_GET_TEXT_POSITION(#Page,XDW文書オープン処理名,ページ,検索文字列,結果返却用ユーザーデータ,大文字小文字同一視(0|1),全角半角同一視(0|1),ひらがなカタカナ同一視(0|1),パディング値)}"},
            New List(Of String) From {"DocuWorks書式", "バインダー新規作成 {%DW_CREATE_BINDER(XBDバインダーファイル名,ページサイズ(A3縦|A3横|A4縦|A4横|A5縦|A5横|B4縦|B4横|B5縦|B5横|ページ最大サイズ),色(紺|緑|青|黄|オレンジ|赤|赤紫|ピンク|紫|茶|オリーブ|黄緑|水|クリーム|灰|白),[追加XDW文書ファイルリストユーザーデータ名])}", "{%DW_CREATE_BINDER(XBDバインダーファイル名,ページサイズ(A3縦|A3横|A4縦|A4横|A5縦|A5横|B4縦|B4横|B5縦|B5横|ページ最大サイズ),色(紺|緑|青|黄|オレンジ|赤|赤紫|ピンク|紫|茶|オリーブ|黄緑|水|クリーム|灰|白),[追加XDW文書ファイルリストユーザーデータ名])}"},
            New List(Of String) From {"DocuWorks書式", "バインダーに文書を挿入 {%DW_INSERT_DOCUMENT_TO_BINDER(XBDバインダーファイル名,追加XDW文書ファイルリストユーザーデータ名,追加位置(先頭|末尾),[ページサイズ(A3縦|A3横|A4縦|A4横|A5縦|A5横|B4縦|B4横|B5縦|B5横|ページ最大サイズ),色(紺|緑|青|黄|オレンジ|赤|赤紫|ピンク|紫|茶|オリーブ|黄緑|水|クリーム|灰|白)])}", "{%DW_INSERT_DOCUMENT_TO_BINDER(XBDバインダーファイル名,追加XDW文書ファイルリストユーザーデータ名,追加位置(先頭|末尾),[ページサイズ(A3縦|A3横|A4縦|A4横|A5縦|A5横|B4縦|B4横|B5縦|B5横|ページ最大サイズ),色(紺|緑|青|黄|オレンジ|赤|赤紫|ピンク|紫|茶|オリーブ|黄緑|水|クリーム|灰|白)])}"},
            New List(Of String) From {"DocuWorks書式", "バインダー内の文書を削除 {%DW_DELETE_DOCUMENT_IN_BINDER(XBDバインダーファイル名,削除XDW文書ファイル番号リストユーザーデータ名)}", "{%DW_DELETE_DOCUMENT_IN_BINDER(XBDバインダーファイル名,削除XDW文書ファイル番号リストユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "バインダー情報の設定 {%DW_SET_BINDER_INFO(XBDバインダーファイル名,ページサイズ(A3縦|A3横|A4縦|A4横|A5縦|A5横|B4縦|B4横|B5縦|B5横|ページ最大サイズ),色(紺|緑|青|黄|オレンジ|赤|赤紫|ピンク|紫|茶|オリーブ|黄緑|水|クリーム|灰|白),[出力XBDバインダーファイル名])}", "{%DW_SET_BINDER_INFO(XBDバインダーファイル名,ページサイズ(A3縦|A3横|A4縦|A4横|A5縦|A5横|B4縦|B4横|B5縦|B5横|ページ最大サイズ),色(紺|緑|青|黄|オレンジ|赤|赤紫|ピンク|紫|茶|オリーブ|黄緑|水|クリーム|灰|白),[出力XBDバインダーファイル名])}"},
            New List(Of String) From {"DocuWorks書式", "セキュリティの設定 {%DW_PROTECT_DOCUMENT(対象ファイル名,オプション)}", "{%DW_PROTECT_DOCUMENT(対象ファイル名,オプション)}"},
            New List(Of String) From {"DocuWorks書式", "署名数取得 {%DW_SIGNATURE_COUNT(XDW文書オープン処理名)}", "{%DW_SIGNATURE_COUNT(XDW文書オープン処理名)}"},
            New List(Of String) From {"DocuWorks書式", "署名数取得 {%DW_SIGNATURE_COUNT(#Page,XDW文書オープン処理名,ページ)}", "{%DW_SIGNATURE_COUNT(#Page,XDW文書オープン処理名,ページ)}"},
            New List(Of String) From {"DocuWorks書式", "署名数取得 {%DW_SIGNATURE_COUNT(XDW文書オープン処理名)}", "{%DW_SIGNATURE_COUNT(XDW文書オープン処理名)}"},
            New List(Of String) From {"DocuWorks書式", "署名情報取得 {%DW_SIGNATURE_INFO(XDW文書オープン処理名,署名No,結果返却用ユーザーデータ名)}", "{%DW_SIGNATURE_INFO(XDW文書オープン処理名,署名No,結果返却用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "署名情報取得 {%DW_SIGNATURE_INFO(#Page,XDW文書オープン処理名,ページ,署名No,結果返却用ユーザーデータ名)}", "{%DW_SIGNATURE_INFO(#Page,XDW文書オープン処理名,ページ,署名No,結果返却用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "署名情報取得 {%DW_SIGNATURE_INFO(XDW文書オープン処理名,署名No,結果返却用ユーザーデータ名)}", "{%DW_SIGNATURE_INFO(XDW文書オープン処理名,署名No,結果返却用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式", "署名状態更新 {%DW_UPDATE_SIGNATURE_STATUS(XDW文書オープン処理名,署名No)}", "{%DW_UPDATE_SIGNATURE_STATUS(XDW文書オープン処理名,署名No)}"},
            New List(Of String) From {"DocuWorks書式", "署名状態更新 {%DW_UPDATE_SIGNATURE_STATUS(#Page,XDW文書オープン処理名,ページ,署名No)}", "{%DW_UPDATE_SIGNATURE_STATUS(#Page,XDW文書オープン処理名,ページ,署名No)}"},
            New List(Of String) From {"DocuWorks書式", "署名状態更新 {%DW_UPDATE_SIGNATURE_STATUS(XDW文書オープン処理名,署名No)}", "{%DW_UPDATE_SIGNATURE_STATUS(XDW文書オープン処理名,署名No)}"},
            New List(Of String) From {"DocuWorks書式", "電子印鑑による文書署名 {%DW_SIGN_DOCUMENT_WITH_STAMP(XDW文書ファイル名,ページ,X座標,Y座標)}", "{%DW_SIGN_DOCUMENT_WITH_STAMP(XDW文書ファイル名,ページ,X座標,Y座標)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション取得結果数 {%DW_GET(AnnotationSearchResultCount)}", "{%DW_GET(AnnotationSearchResultCount)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションループカウンタ取得 {%DW_GET(AnnotationLoopCount)}", "{%DW_GET(AnnotationLoopCount)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションキー取得 {%DW_GET(AnnotationKey)}", "{%DW_GET(AnnotationKey)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションキー取得(貼り付け処理) {%DW_GET_ANNOTATION_KEY_FOR_PROCESS(処理名)}", "{%DW_GET_ANNOTATION_KEY_FOR_PROCESS(処理名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション座標設定 {%DW_SET_ANNOTATION_POSITION(DWアノテーション取得処理名,X座標,Y座標)}", "{%DW_SET_ANNOTATION_POSITION(DWアノテーション取得処理名,X座標,Y座標)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション座標設定 {%DW_SET_ANNOTATION_POSITION(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,X座標,Y座標)}", "{%DW_SET_ANNOTATION_POSITION(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,X座標,Y座標)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション座標設定 {%DW_SET_ANNOTATION_POSITION(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,X座標,Y座標)}", "{%DW_SET_ANNOTATION_POSITION(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,X座標,Y座標)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "テキストアノテーション属性設定 {%DW_SET_TEXT_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_TEXT_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "テキストアノテーション属性設定 {%DW_SET_TEXT_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_TEXT_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "テキストアノテーション属性設定 {%DW_SET_TEXT_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_TEXT_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "ビットマップアノテーション属性設定 {%DW_SET_BITMAP_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_BITMAP_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "ビットマップアノテーション属性設定 {%DW_SET_BITMAP_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_BITMAP_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "ビットマップアノテーション属性設定 {%DW_SET_BITMAP_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_BITMAP_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "日付印アノテーション属性設定 {%DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "日付印アノテーション属性設定 {%DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "日付印アノテーション属性設定 {%DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "付箋アノテーション属性設定 {%DW_SET_FUSEN_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_FUSEN_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "付箋アノテーション属性設定 {%DW_SET_FUSEN_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_FUSEN_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "付箋アノテーション属性設定 {%DW_SET_FUSEN_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_FUSEN_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "矩形アノテーション属性設定 {%DW_SET_RECT_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_RECT_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "矩形アノテーション属性設定 {%DW_SET_RECT_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_RECT_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "矩形アノテーション属性設定 {%DW_SET_RECT_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_RECT_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "楕円アノテーション属性設定 {%DW_SET_ARC_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_ARC_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "楕円アノテーション属性設定 {%DW_SET_ARC_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_ARC_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "楕円アノテーション属性設定 {%DW_SET_ARC_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_ARC_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "直線アノテーション属性設定 {%DW_SET_LINE_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_LINE_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "直線アノテーション属性設定 {%DW_SET_LINE_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_LINE_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "直線アノテーション属性設定 {%DW_SET_LINE_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_LINE_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "リンクアノテーション属性設定 {%DW_SET_LINK_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}", "{%DW_SET_LINK_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "リンクアノテーション属性設定 {%DW_SET_LINK_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}", "{%DW_SET_LINK_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "リンクアノテーション属性設定 {%DW_SET_LINK_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}", "{%DW_SET_LINK_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "テキストアノテーション貼り付け {%DW_PASTE_TEXT_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_TEXT_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "テキストアノテーション貼り付け {%DW_PASTE_TEXT_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_TEXT_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "ビットマップアノテーション貼り付け {%DW_PASTE_BITMAP_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_BITMAP_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "ビットマップアノテーション貼り付け {%DW_PASTE_BITMAP_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_BITMAP_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "バーコードアノテーション貼り付け {%DW_PASTE_BARCODE_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_BARCODE_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "バーコードアノテーション貼り付け {%DW_PASTE_BARCODE_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_BARCODE_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "日付印アノテーション貼り付け {%DW_PASTE_DATESTAMP_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_DATESTAMP_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "日付印アノテーション貼り付け {%DW_PASTE_DATESTAMP_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_DATESTAMP_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "付箋アノテーション貼り付け {%DW_PASTE_FUSEN_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名)}", "{%DW_PASTE_FUSEN_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "付箋アノテーション貼り付け {%DW_PASTE_FUSEN_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名)}", "{%DW_PASTE_FUSEN_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "矩形アノテーション貼り付け {%DW_PASTE_RECT_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_RECT_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "矩形アノテーション貼り付け {%DW_PASTE_RECT_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_RECT_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "楕円アノテーション貼り付け {%DW_PASTE_ARC_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_ARC_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "楕円アノテーション貼り付け {%DW_PASTE_ARC_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_ARC_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "直線アノテーション貼り付け {%DW_PASTE_LINE_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_LINE_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "直線アノテーション貼り付け {%DW_PASTE_LINE_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_LINE_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "リンクアノテーション貼り付け {%DW_PASTE_LINK_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_LINK_ANNOTATION(XDW文書オープン処理名,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "リンクアノテーション貼り付け {%DW_PASTE_LINK_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}", "{%DW_PASTE_LINK_ANNOTATION(#Page,XDW文書オープン処理名,ページ,属性格納用ユーザーデータ名,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションツールファイルの貼り付け {%DW_PASTE_ANNOTATION_TOOL_FILE(XDW文書オープン処理名,X座標,Y座標,アノテーションツールファイル名,番号,[アノテーションキー])}", "{%DW_PASTE_ANNOTATION_TOOL_FILE(XDW文書オープン処理名,X座標,Y座標,アノテーションツールファイル名,番号,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションツールファイルの貼り付け {%DW_PASTE_ANNOTATION_TOOL_FILE(#Page,XDW文書オープン処理名,ページ,X座標,Y座標,アノテーションツールファイル名,番号,[アノテーションキー])}", "{%DW_PASTE_ANNOTATION_TOOL_FILE(#Page,XDW文書オープン処理名,ページ,X座標,Y座標,アノテーションツールファイル名,番号,[アノテーションキー])}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションの削除 {%DW_REMOVE_ANNOTATION(DWアノテーション取得処理名,アノテーション番号)}", "{%DW_REMOVE_ANNOTATION(DWアノテーション取得処理名,アノテーション番号)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションのグループ化 {%DW_GROUPING_ANNOTATION(XDW文書オープン処理名,アノテーションキー格納用ユーザーデータ名)}", "{%DW_GROUPING_ANNOTATION(XDW文書オープン処理名,アノテーションキー格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションのグループ化 {%DW_GROUPING_ANNOTATION(#Page,XDW文書オープン処理名,ページ,アノテーションキー格納用ユーザーデータ名)}", "{%DW_GROUPING_ANNOTATION(#Page,XDW文書オープン処理名,ページ,アノテーションキー格納用ユーザーデータ名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションの表示/非表示の切り替え {%DW_SHOW_OR_HIDE_ANNOTATION(XDW文書オープン処理名,表示モード(Show|Hide))}", "{%DW_SHOW_OR_HIDE_ANNOTATION(XDW文書オープン処理名,表示モード(Show|Hide))}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションのコピー {%DW_COPY_ANNOTATION(XDW文書オープン処理名,XDW文書ファイル名)}", "{%DW_COPY_ANNOTATION(XDW文書オープン処理名,XDW文書ファイル名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション属性削除 {%DW_DELETE_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性名)}", "{%DW_DELETE_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名,属性名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション属性削除 {%DW_DELETE_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性名)}", "{%DW_DELETE_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号,属性名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーション属性削除 {%DW_DELETE_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性名)}", "{%DW_DELETE_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名,アノテーションキー,属性名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションの全ての属性削除 {%DW_DELETE_ALL_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名)}", "{%DW_DELETE_ALL_ANNOTATION_ATTRIBUTE(DWアノテーション取得処理名)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションの全ての属性削除 {%DW_DELETE_ALL_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号)}", "{%DW_DELETE_ALL_ANNOTATION_ATTRIBUTE(#AnnoNo,DWアノテーション取得処理名,アノテーション番号)}"},
            New List(Of String) From {"DocuWorks書式 (アノテーション関連)", "アノテーションの全ての属性削除 {%DW_DELETE_ALL_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名)}", "{%DW_DELETE_ALL_ANNOTATION_ATTRIBUTE(#AnnoKey,DWアノテーション取得処理名又はXDW文書オープン処理名)}"},
            New List(Of String) From {"PDF書式", "PDFファイルオープン {%PDF_OPEN(PDFファイル名)}", "{%PDF_OPEN(PDFファイル名)}"},
            New List(Of String) From {"PDF書式", "PDFファイルクローズ {%PDF_CLOSE([識別キー])}", "{%PDF_CLOSE([識別キー])}"},
            New List(Of String) From {"PDF書式", "PDFテキスト抽出 {%PDF_EXTRACT_TEXT(ページ番号,抽出済データ用ユーザーデータ名,[領域指定ユーザーデータ名])}", "{%PDF_EXTRACT_TEXT(ページ番号,抽出済データ用ユーザーデータ名,[領域指定ユーザーデータ名])}"},
            New List(Of String) From {"PDF書式", "PDFテキスト抽出 {%PDF_EXTRACT_TEXT(#Key,識別キー,ページ番号,抽出済データ用ユーザーデータ名,[領域指定ユーザーデータ名])}", "{%PDF_EXTRACT_TEXT(#Key,識別キー,ページ番号,抽出済データ用ユーザーデータ名,[領域指定ユーザーデータ名])}"},
            New List(Of String) From {"PDF書式", "PDF QRコード読み取り {%PDF_DECODE_QR(ページ番号,結果ユーザーデータ名,[モード],[文字コード],[オプションユーザーデータ名])}", "{%PDF_DECODE_QR(ページ番号,結果ユーザーデータ名,[モード],[文字コード],[オプションユーザーデータ名])}"},
            New List(Of String) From {"PDF書式", "PDF QRコード読み取り {%PDF_DECODE_QR(#Key,識別キー,ページ番号,結果ユーザーデータ名,[モード],[文字コード],[オプションユーザーデータ名])}", "{%PDF_DECODE_QR(#Key,識別キー,ページ番号,結果ユーザーデータ名,[モード],[文字コード],[オプションユーザーデータ名])}"},
            New List(Of String) From {"PDF書式", "PDF文書情報取得 {%PDF_GET_DOCUMENT_INFO(結果格納用ユーザーデータ名)}", "{%PDF_GET_DOCUMENT_INFO(結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"PDF書式", "PDF文書情報取得 {%PDF_GET_DOCUMENT_INFO(#Key,識別キー,結果格納用ユーザーデータ名)}", "{%PDF_GET_DOCUMENT_INFO(#Key,識別キー,結果格納用ユーザーデータ名)}"},
            New List(Of String) From {"PDF書式", "PDF文書属性取得 {%PDF_GET_DOCUMENT_ATTRIBUTE(属性名,[未定義時の処理(エラー|空文字返却)])}", "{%PDF_GET_DOCUMENT_ATTRIBUTE(属性名,[未定義時の処理(エラー|空文字返却)])}"},
            New List(Of String) From {"PDF書式", "PDF文書属性取得 {%PDF_GET_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名,[未定義時の処理(エラー|空文字返却)])}", "{%PDF_GET_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名,[未定義時の処理(エラー|空文字返却)])}"},
            New List(Of String) From {"PDF書式", "PDF文書属性設定 {%PDF_SET_DOCUMENT_ATTRIBUTE(属性名,属性値)}", "{%PDF_SET_DOCUMENT_ATTRIBUTE(属性名,属性値)}"},
            New List(Of String) From {"PDF書式", "PDF文書属性設定 {%PDF_SET_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名,属性値)}", "{%PDF_SET_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名,属性値)}"},
            New List(Of String) From {"PDF書式", "PDF文書属性存在チェック {%PDF_EXISTS_DOCUMENT_ATTRIBUTE(属性名)}", "{%PDF_EXISTS_DOCUMENT_ATTRIBUTE(属性名)}"},
            New List(Of String) From {"PDF書式", "PDF文書属性存在チェック {%PDF_EXISTS_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名)}", "{%PDF_EXISTS_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名)}"},
            New List(Of String) From {"PDF書式", "PDF文書属性削除 {%PDF_DELETE_DOCUMENT_ATTRIBUTE(属性名)}", "{%PDF_DELETE_DOCUMENT_ATTRIBUTE(属性名)}"},
            New List(Of String) From {"PDF書式", "PDF文書属性削除 {%PDF_DELETE_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名)}", "{%PDF_DELETE_DOCUMENT_ATTRIBUTE(#Key,識別キー,属性名)}"},
            New List(Of String) From {"PDF書式", "PDFページ削除 {%PDF_DELETE_PAGE(ページ)}", "{%PDF_DELETE_PAGE(ページ)}"},
            New List(Of String) From {"PDF書式", "PDFページ削除 {%PDF_DELETE_PAGE(#Key,識別キー,ページ)}", "{%PDF_DELETE_PAGE(#Key,識別キー,ページ)}"},
            New List(Of String) From {"PDF書式", "PDFページ分割 {%PDF_SPLIT_PAGE(ページ,出力ファイルパス)}", "{%PDF_SPLIT_PAGE(ページ,出力ファイルパス)}"},
            New List(Of String) From {"PDF書式", "PDFページ分割 {%PDF_SPLIT_PAGE(#Key,識別キー,ページ,出力ファイルパス)}", "{%PDF_SPLIT_PAGE(#Key,識別キー,ページ,出力ファイルパス)}"},
            New List(Of String) From {"PDF書式", "PDFファイルマージ {%PDF_MERGE_FILES(対象ファイルリスト,出力ファイルパス,マージタイプ(先頭|末尾|新規))}", "{%PDF_MERGE_FILES(対象ファイルリスト,出力ファイルパス,マージタイプ(先頭|末尾|新規))}"},
            New List(Of String) From {"PDF書式", "PDFテキスト抽出支援ユーティリティ作成 {%PDF_CREATE_TOOL(PDFファイル名,対象ページ,[出力ファイル名])}", "{%PDF_CREATE_TOOL(PDFファイル名,対象ページ,[出力ファイル名])}"},
            New List(Of String) From {"Excel書式", "ExcelデータCSV出力 {%EXCEL_SAVE_CSV(Excelファイル名,シート名,出力ファイル名,[フォーマットリストユーザーデータ名],[出力セル範囲],[出力ファイル既存時の挙動(SeqNo|Overwrite|Append)],[出力エンコーディング(UTF-8|SJIS)])}", "{%EXCEL_SAVE_CSV(Excelファイル名,シート名,出力ファイル名,[フォーマットリストユーザーデータ名],[出力セル範囲],[出力ファイル既存時の挙動(SeqNo|Overwrite|Append)],[出力エンコーディング(UTF-8|SJIS)])}"},
            New List(Of String) From {"Excel書式", "Excelブックオープン {%EXCEL_OPEN_BOOK(Excelファイル名)}", "{%EXCEL_OPEN_BOOK(Excelファイル名)}"},
            New List(Of String) From {"Excel書式", "Excelブッククローズ {%EXCEL_CLOSE_BOOK([識別キー])}", "{%EXCEL_CLOSE_BOOK([識別キー])}"},
            New List(Of String) From {"Excel書式", "シート名取得 {%EXCEL_GET_ALL_SHEET_NAMES(取得値格納用ユーザーデータ名)}", "{%EXCEL_GET_ALL_SHEET_NAMES(取得値格納用ユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "シート名取得 {%EXCEL_GET_ALL_SHEET_NAMES(#Key,識別キー,取得値格納用ユーザーデータ名)}", "{%EXCEL_GET_ALL_SHEET_NAMES(#Key,識別キー,取得値格納用ユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "アクティブシート変更 {%EXCEL_SET_ACTIVE_SHEET(シート名)}", "{%EXCEL_SET_ACTIVE_SHEET(シート名)}"},
            New List(Of String) From {"Excel書式", "アクティブシート変更 {%EXCEL_SET_ACTIVE_SHEET(#Key,識別キー,シート名)}", "{%EXCEL_SET_ACTIVE_SHEET(#Key,識別キー,シート名)}"},
            New List(Of String) From {"Excel書式", "空行検索 {%EXCEL_FIND_FIRST_EMPTY_ROW(シート名,列,[開始行])}", "{%EXCEL_FIND_FIRST_EMPTY_ROW(シート名,列,[開始行])}"},
            New List(Of String) From {"Excel書式", "空行検索 {%EXCEL_FIND_FIRST_EMPTY_ROW(#Key,識別キー,シート名,列,[開始行])}", "{%EXCEL_FIND_FIRST_EMPTY_ROW(#Key,識別キー,シート名,列,[開始行])}"},
            New List(Of String) From {"Excel書式", "セル値取得 {%EXCEL_GET_CELL_VALUES(シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名,[フォーマットリストユーザーデータ名])}", "{%EXCEL_GET_CELL_VALUES(シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名,[フォーマットリストユーザーデータ名])}"},
            New List(Of String) From {"Excel書式", "セル値取得 {%EXCEL_GET_CELL_VALUES(#Key,識別キー,シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名,[フォーマットリストユーザーデータ名])}", "{%EXCEL_GET_CELL_VALUES(#Key,識別キー,シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名,[フォーマットリストユーザーデータ名])}"},
            New List(Of String) From {"Excel書式", "セル値設定 {%EXCEL_SET_CELL_VALUES(シート名,セル,設定値)}", "{%EXCEL_SET_CELL_VALUES(シート名,セル,設定値)}"},
            New List(Of String) From {"Excel書式", "セル値設定 {%EXCEL_SET_CELL_VALUES(#Key,識別キー,シート名,セル,設定値)}", "{%EXCEL_SET_CELL_VALUES(#Key,識別キー,シート名,セル,設定値)}"},
            New List(Of String) From {"Excel書式", "セル値設定(ユーザーデータから設定) {%EXCEL_SET_CELL_VALUES_UD(シート名,セル,設定値が格納されたユーザーデータ名)}", "{%EXCEL_SET_CELL_VALUES_UD(シート名,セル,設定値が格納されたユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル値設定(ユーザーデータから設定) {%EXCEL_SET_CELL_VALUES_UD(#Key,識別キー,シート名,セル,設定値が格納されたユーザーデータ名)}", "{%EXCEL_SET_CELL_VALUES_UD(#Key,識別キー,シート名,セル,設定値が格納されたユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル寄せ方向取得 {%EXCEL_GET_CELL_ALIGNMENTS(シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}", "{%EXCEL_GET_CELL_ALIGNMENTS(シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル寄せ方向取得 {%EXCEL_GET_CELL_ALIGNMENTS(#Key,識別キー,シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}", "{%EXCEL_GET_CELL_ALIGNMENTS(#Key,識別キー,シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セルの寄せ方向設定 {%EXCEL_SET_CELL_ALIGNMENTS(シート名,セル,寄せ方向)}", "{%EXCEL_SET_CELL_ALIGNMENTS(シート名,セル,寄せ方向)}"},
            New List(Of String) From {"Excel書式", "セルの寄せ方向設定 {%EXCEL_SET_CELL_ALIGNMENTS(#Key,識別キー,シート名,セル,寄せ方向)}", "{%EXCEL_SET_CELL_ALIGNMENTS(#Key,識別キー,シート名,セル,寄せ方向)}"},
            New List(Of String) From {"Excel書式", "セルの寄せ方向設定(ユーザーデータから設定) {%EXCEL_SET_CELL_ALIGNMENTS_UD(シート名,セル,設定式が格納されたユーザーデータ名)}", "{%EXCEL_SET_CELL_ALIGNMENTS_UD(シート名,セル,設定式が格納されたユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セルの寄せ方向設定(ユーザーデータから設定) {%EXCEL_SET_CELL_ALIGNMENTS_UD(#Key,識別キー,シート名,セル,設定式が格納されたユーザーデータ名)}", "{%EXCEL_SET_CELL_ALIGNMENTS_UD(#Key,識別キー,シート名,セル,設定式が格納されたユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル式取得 {%EXCEL_GET_CELL_FORMULAS(シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}", "{%EXCEL_GET_CELL_FORMULAS(シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル式取得 {%EXCEL_GET_CELL_FORMULAS(#Key,識別キー,シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}", "{%EXCEL_GET_CELL_FORMULAS(#Key,識別キー,シート名,セル,[空文字の扱い(そのまま|左詰め)],取得値格納用ユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル式設定 {%EXCEL_SET_CELL_FORMULAS(シート名,セル,式)}", "{%EXCEL_SET_CELL_FORMULAS(シート名,セル,式)}"},
            New List(Of String) From {"Excel書式", "セル式設定 {%EXCEL_SET_CELL_FORMULAS(#Key,識別キー,シート名,セル,式)}", "{%EXCEL_SET_CELL_FORMULAS(#Key,識別キー,シート名,セル,式)}"},
            New List(Of String) From {"Excel書式", "セル式設定(ユーザーデータから設定) {%EXCEL_SET_CELL_FORMULAS_UD(シート名,セル,設定式が格納されたユーザーデータ名)}", "{%EXCEL_SET_CELL_FORMULAS_UD(シート名,セル,設定式が格納されたユーザーデータ名)}"},
            New List(Of String) From {"Excel書式", "セル式設定(ユーザーデータから設定) {%EXCEL_SET_CELL_FORMULAS_UD(#Key,識別キー,シート名,セル,設定式が格納されたユーザーデータ名)}", "{%EXCEL_SET_CELL_FORMULAS_UD(#Key,識別キー,シート名,セル,設定式が格納されたユーザーデータ名)}"},
            New List(Of String) From {"画像処理書式", "画像情報取得 {%GET_IMAGE_INFORMATION(画像ファイル名,結果格納用ユーザーデータ)}", "{%GET_IMAGE_INFORMATION(画像ファイル名,結果格納用ユーザーデータ)}"},
            New List(Of String) From {"その他の書式", "メッセージボックス表示 {%MSGBOX(メッセージ)}", "{%MSGBOX(メッセージ)}"},
            New List(Of String) From {"その他の書式", "入力ボックス表示 {%INPUTBOX(メッセージ,[タイトル])}", "{%INPUTBOX(メッセージ,[タイトル])}"},
            New List(Of String) From {"その他の書式", "クリップボード設定 {%SET_CLIPBOARD_TEXT(文字列)}", "{%SET_CLIPBOARD_TEXT(文字列)}"},
            New List(Of String) From {"その他の書式", "クリップボード取得 {%GET_CLIPBOARD_TEXT()}", "{%GET_CLIPBOARD_TEXT()}"},
            New List(Of String) From {"その他の書式", "エラー出力 {%RAISE_ERROR(エラーメッセージ)}", "{%RAISE_ERROR(エラーメッセージ)}"},
            New List(Of String) From {"その他の書式", "ログ書式設定 {%SET_LOG_FORMAT(文字列)}", "{%SET_LOG_FORMAT(文字列)}"},
            New List(Of String) From {"その他の書式", "ログ出力 {%WRITE_LOG(メッセージ)}", "{%WRITE_LOG(メッセージ)}"},
            New List(Of String) From {"その他の書式", "エラーログ出力 {%WRITE_ERROR_LOG(メッセージ)}", "{%WRITE_ERROR_LOG(メッセージ)}"},
            New List(Of String) From {"その他の書式", "待機 {%SLEEP(ミリ秒)}", "{%SLEEP(ミリ秒)}"},
            New List(Of String) From {"その他の書式", "メール送信 {%SEND_MAIL(メールサーバー設定名,ユーザーデータ名(宛先),送信元メールアドレス,ユーザーデータ名(CC),ユーザーデータ名(BCC),件名,本文,[ユーザーデータ名(添付ファイル)],[ユーザーデータ名(エラー取得用)])}", "{%SEND_MAIL(メールサーバー設定名,ユーザーデータ名(宛先),送信元メールアドレス,ユーザーデータ名(CC),ユーザーデータ名(BCC),件名,本文,[ユーザーデータ名(添付ファイル)],[ユーザーデータ名(エラー取得用)])}"},
            New List(Of String) From {"その他の書式", "制御コード除去 {%REMOVE_CONTROL_CHAR(入力ファイル名,出力ファイル名)}", "{%REMOVE_CONTROL_CHAR(入力ファイル名,出力ファイル名)}"},
            New List(Of String) From {"その他の書式", "コマンド実行 {%COMMAND(実行ファイル,パラメーター,[Async])}", "{%COMMAND(実行ファイル,パラメーター,[Async])}"},
            New List(Of String) From {"その他の書式", "外部マクロ実行 {%LOAD_MACRO(ファイル名,[エンコード(SJIS|UTF-8|自動)])}", "{%LOAD_MACRO(ファイル名,[エンコード(SJIS|UTF-8|自動)])}"},
            New List(Of String) From {"その他の書式", "キー送信 {%SEND_KEYS(送信内容)}", "{%SEND_KEYS(送信内容)}"},
            New List(Of String) From {"その他の書式", "ウインドウ前面化 {%SET_FOREGROUND_WINDOW(タイトル)}", "{%SET_FOREGROUND_WINDOW(タイトル)}"},
            New List(Of String) From {"その他の書式", "プリンター有効チェック {%PRINTER_IS_ENABLED(プリンター名)}", "{%PRINTER_IS_ENABLED(プリンター名)}"},
            New List(Of String) From {"その他の書式", "設定ファイルのフォルダパス取得 {%GET_SETTING_FOLDER_PATH()}", "{%GET_SETTING_FOLDER_PATH()}"},
            New List(Of String) From {"その他の書式", "ユーザー名取得 {%GET_USER_NAME()}", "{%GET_USER_NAME()}"},
            New List(Of String) From {"グローバルデータ書式", "グローバルデータ取得 {%GET_GLOBAL_DATA(データ名)}", "{%GET_GLOBAL_DATA(データ名)}"},
            New List(Of String) From {"グローバルデータ書式", "グローバルデータ取得 {%GET_G(データ名)}", "{%GET_G(データ名)}"},
            New List(Of String) From {"AI書式", "AI画像解析（同期） {%AI_ANALYZE_IMAGE(画像パス,指示文,結果属性名,[think],[プロンプト名])}", "{%AI_ANALYZE_IMAGE(画像パス,指示文,結果属性名,[think],[プロンプト名])}"},
            New List(Of String) From {"AI書式", "AI画像解析（非同期） {%AI_ANALYZE_IMAGE_ASYNC(画像パス,指示文,結果属性名,エコー属性名,結果ファイルパス,[think],[プロンプト名])}", "{%AI_ANALYZE_IMAGE_ASYNC(画像パス,指示文,結果属性名,エコー属性名,結果ファイルパス,[think],[プロンプト名])}"},
            New List(Of String) From {"AI書式", "AI複数画像解析（同期） {%AI_ANALYZE_IMAGES(画像リストユーザーデータ名,指示文,結果属性名,結合,[think],[プロンプト名])}", "{%AI_ANALYZE_IMAGES(画像リストユーザーデータ名,指示文,結果属性名,結合,[think],[プロンプト名])}"},
            New List(Of String) From {"AI書式", "AI複数画像解析（非同期） {%AI_ANALYZE_IMAGES_ASYNC(画像リストユーザーデータ名,指示文,結果属性名,エコー属性名,結果ファイルパス,結合,[think],[プロンプト名])}", "{%AI_ANALYZE_IMAGES_ASYNC(画像リストユーザーデータ名,指示文,結果属性名,エコー属性名,結果ファイルパス,結合,[think],[プロンプト名])}"},
            New List(Of String) From {"AI書式", "AIサーバー疎通確認 {%AI_HEALTH()}", "{%AI_HEALTH()}"},
            New List(Of String) From {"設定フォルダデータ書式", "設定フォルダデータ取得 {%GET_FOLDER_DATA(設定フォルダデータ名,[設定フォルダパス])}", "{%GET_FOLDER_DATA(設定フォルダデータ名,[設定フォルダパス])}"},
            New List(Of String) From {"設定フォルダデータ書式", "設定フォルダデータ取得 {%GET_F(設定フォルダデータ名,[設定フォルダパス])}", "{%GET_F(設定フォルダデータ名,[設定フォルダパス])}"}
        }

        ' Second pass over the finished catalogue. macroItem is the same inner List object that
        ' mMacroList stores, so assigning macroItem(2) changes the catalogue itself rather than a
        ' copy. Only the outer list is enumerated, and nothing here adds to it or removes from it.
        ' The For Each enumerator therefore stays valid while the inner lists' contents change.
        ' Entries that match no test below keep exactly the three strings they were declared with.
        For Each macroItem As List(Of String) In mMacroList
            ' Guards the index (2) reads and writes below. An entry with fewer than three strings
            ' would otherwise throw ArgumentOutOfRangeException inside the shared constructor and
            ' break type initialization. Each entry declared above has exactly three strings, so
            ' every one of them passes this check. An entry given a fourth string would be skipped
            ' and left unenriched, with no error raised.
            If macroItem.Count = 3 Then
                ' The category must equal this literal exactly, because = on strings compares the
                ' whole value. The annotation category has a longer name, so it does not match
                ' here and falls through to the ElseIf. If a category literal above is renamed and
                ' this comparison is not updated, the enrichment for that group stops without any
                ' error. The same applies to the annotation literal tested in the ElseIf.
                If macroItem(0) = "DocuWorks書式" Then
                    ' Matches on the label in index 1, not on index 2, because the label carries
                    ' the macro name while index 2 is the text being rewritten. The opening
                    ' parenthesis in the search string keeps this test from matching the binder
                    ' entry. "%DW_DOCUMENT_INFO_IN_BINDER(" has "_IN_BINDER" after INFO, so it
                    ' does not contain "%DW_DOCUMENT_INFO(" and falls through to the next test.
                    ' IndexOf returns -1 when the text is absent, so 0 <= means the text was found
                    ' at any position. Only one declared label matches this test.
                    If 0 <= macroItem(1).IndexOf("%DW_DOCUMENT_INFO(") Then
                        ' Appends the helper's text after two CRLFs. The first CRLF ends the
                        ' macro-call line and the second leaves one blank line before the appended
                        ' text. For example, the document-info entry becomes
                        ' "{%DW_DOCUMENT_INFO(XDW文書オープン処理名,結果格納用ユーザーデータ名)}", then an empty line,
                        ' then the helper output. Strings are immutable, so &= builds a new string
                        ' and stores it back into slot 2 of the shared inner list.
                        macroItem(2) &= vbCrLf & vbCrLf & GetMacroStringOfGetDocumentInfo()
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_DOCUMENT_INFO_IN_BINDER(") Then
                        ' Reached only for the binder label, because the first test fails for that
                        ' label as traced above. It uses the same two-CRLF separator, so the
                        ' binder call and the appended text are also separated by one blank line.
                        ' The helper runs once here, since only one declared label contains
                        ' "%DW_DOCUMENT_INFO_IN_BINDER(".
                        macroItem(2) &= vbCrLf & vbCrLf & GetMacroStringOfGetDocumentInfoInBinder()
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PAGE_INFO(") Then
                        ' Both page-info entries pass this test, the plain one and the "#Page"
                        ' one. Each contains "%DW_PAGE_INFO(" because the substring ends before
                        ' the arguments start, so each gets the same appended text. The color
                        ' entries do not match, because "COLOR_" sits between "PAGE_" and "INFO"
                        ' in "%DW_PAGE_COLOR_INFO(". Those entries are left for the next branch.
                        macroItem(2) &= vbCrLf & vbCrLf & GetMacroStringOfGetPageInfo()
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PAGE_COLOR_INFO(") Then
                        ' Applies to both the plain and the "#Page" color entries. The helper is
                        ' called once for each matching entry, so its result is computed twice
                        ' during initialization. Other entries in this category match none of the
                        ' four tests, for example the open, close, rotate and image-output macros.
                        ' Their insert text stays unchanged.
                        macroItem(2) &= vbCrLf & vbCrLf & GetMacroStringOfGetPageColorInfo()
                    End If
                ElseIf macroItem(0) = "DocuWorks書式 (アノテーション関連)" Then
                    ' Uses the same label-based matching for the annotation category. There are
                    ' branches for pasting text, bitmap, date stamp, fusen, rect, arc, line and
                    ' link annotations. The barcode paste entries and the annotation-tool-file
                    ' paste entries match none of them, so their insert text stays as declared.
                    ' The set-attribute entries also fall through, because their labels contain
                    ' "%DW_SET_" rather than "%DW_PASTE_".
                    If 0 <= macroItem(1).IndexOf("%DW_PASTE_TEXT_ANNOTATION(") Then
                        ' Prepends the helper's text instead of appending it. The generated text
                        ' comes first, then one CRLF, then the original paste call. In the
                        ' inserted block, the helper's lines therefore precede the paste macro
                        ' that names the attribute user data. The "#Page" variant gets the same
                        ' prefix, because its label also contains "%DW_PASTE_TEXT_ANNOTATION("
                        ' before the "#Page" argument.
                        macroItem(2) = GetMacroStringOfSetTextAnnotationAttribute() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_BITMAP_ANNOTATION(") Then
                        ' Uses the same prepend pattern with a single CRLF. Both the plain and the
                        ' "#Page" bitmap paste labels match, and the helper is called separately
                        ' for each one. Each entry therefore gets its own string, built at type
                        ' initialization. This branch calls a different helper from the text
                        ' branch, so the two prefixes come from different functions.
                        macroItem(2) = GetMacroStringOfSetBitmapAnnotationAttributeInitialData() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_DATESTAMP_ANNOTATION(") Then
                        ' The search literal writes "DATESTAMP" as one word, the same way the
                        ' declared date-stamp paste labels do. If the spelling differed in either
                        ' place, this test would silently fail and the entries would keep their
                        ' plain insert text. Both date-stamp paste variants get the prefix,
                        ' separated from the call by one CRLF.
                        macroItem(2) = GetMacroStringOfSetDateStampAnnotationAttribute() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_FUSEN_ANNOTATION(") Then
                        ' The fusen paste labels have no optional key argument, unlike most of the
                        ' other paste macros. Matching stops at the opening parenthesis, so the
                        ' argument list has no effect on this test. Both fusen paste entries
                        ' receive the fusen helper's text ahead of the call.
                        macroItem(2) = GetMacroStringOfSetFusenAnnotationAttribute() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_RECT_ANNOTATION(") Then
                        ' The ElseIf tests run in order, and the first match wins. No label in
                        ' this category contains two of the searched substrings, so reordering
                        ' these branches would not change which helper an entry receives. Both
                        ' rect paste entries get the rect prefix.
                        macroItem(2) = GetMacroStringOfSetRectAnnotationAttribute() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_ARC_ANNOTATION(") Then
                        ' The arc paste entries receive the arc helper's text. Only index 2 is
                        ' rewritten, and the label in index 1 stays as declared. As a result, the
                        ' text shown for an entry and the text inserted for it differ after this
                        ' pass.
                        macroItem(2) = GetMacroStringOfSetArcAnnotationAttribute() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_LINE_ANNOTATION(") Then
                        ' Index 2 is read and reassigned in one statement. The original macro call
                        ' is therefore kept at the end of the new value rather than replaced. This
                        ' holds for every prepend branch, including both line paste entries
                        ' handled here.
                        macroItem(2) = GetMacroStringOfSetLineAnnotationAttribute() & vbCrLf & macroItem(2)
                    ElseIf 0 <= macroItem(1).IndexOf("%DW_PASTE_LINK_ANNOTATION(") Then
                        ' This is the last branch, and it gives each link paste entry the link
                        ' prefix. The pass runs only once, in the shared constructor, so each
                        ' matching entry is prefixed a single time. Running this loop again over
                        ' the same list would add a second copy of the prefix ahead of the first.
                        macroItem(2) = GetMacroStringOfSetLinkAnnotationAttribute() & vbCrLf & macroItem(2)
                    End If
                End If
            End If
        Next

    End Sub
#End Region


End Class
