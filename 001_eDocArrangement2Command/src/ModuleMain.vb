' Runs the command-line entry point: it parses switches, loads the settings and schedule databases
' and checks the product ID. It then either runs one or more named batch settings over a list of
' files or performs a -config management action on the stored settings. For a batch run, Main
' writes the -f matches into a temporary file-list database, starts the resident STA and cancel
' threads, and executes one AppExecClass per -p name, relaying its messages through
' mMsg_eMessageOut to the console. For -config, HandleConfig works out which database is targeted,
' guards write actions with process, service and lock-file checks, and dispatches to a per-target
' handler. Each handler builds a ConfigManagerClass over gConfig or gConfigSchedule and maps its
' exceptions to the negative exit codes listed in the usage text.
Option Explicit On

Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.InOut
Imports BelvoRo.InOut.Folder
Imports eDocArrangement2Lib

Module ModuleMain
    ''' <summary>
    ''' Declared WithEvents so that the eMessageOut event of the instance created for a batch run is
    ''' routed to mMsg_eMessageOut; the handler is attached only once Main assigns a value.
    ''' </summary>
    Private WithEvents mMsg As MessageControlClass

    ''' <summary>
    ''' Exit code shared by every return path of Main; it starts at 0, is set just before each early
    ''' return, and a batch run that completes leaves it unchanged.
    ''' </summary>
    Private mRetrunValue As Integer
    ''' <summary>
    ''' The AppExecClass of the setting currently running; the cancel callbacks and the file
    ''' enumeration loop read it with ?. because it stays Nothing until the first setting starts,
    ''' and after the loop it still refers to the last, already disposed, instance.
    ''' </summary>
    Private mAppExec As AppExecClass
    ''' <summary>
    ''' File-list database for a batch run; it is created only after the -p, -g and temporary folder
    ''' checks pass, and is disconnected in Main's outer Finally.
    ''' </summary>
    Private mFileList As AppFileListClass
    ''' <summary>
    ''' Full path of the temporary file-list database, also handed to each AppExecClass; the outer
    ''' Finally deletes this file and its folder.
    ''' </summary>
    Private mDbFilePath As String


    ''' <summary>
    ''' Main is a Function, so its Integer result becomes the process exit code; STAThread puts the
    ''' entry thread in a single-threaded apartment.
    ''' </summary>
    <STAThread>
    Public Function Main(args As String()) As Integer
        ' The outer Catch turns any exception not handled further down into -99, while the outer
        ' Finally always tries to remove the temporary file-list database, whichever path
        ' returned.
        Try
            CommonLibClass.SetGregorianCalendar()
            mRetrunValue = 0

            '引数の解析
            Dim Options = ParseArgs(args, New Dictionary(Of String, Integer) From {
                {"p", 1},
                {"f", 1},
                {"r", 0},
                {"g", 1},
                {"s", 0},
                {"o", 1},
                {"config", 2},
                {"json", 1},
                {"name", 1},
                {"force", 0},
                {"schema", 1},
                {"db", 1},
                {"scheduledb", 1},
                {"utf8", 0},
                {"?", 0}
            }, Nothing, False)

            ' パース直後: UTF-8出力モード指定の早期適用
            If Options.ContainsKey("utf8") Then
                ' UTF8Encoding(False) writes no byte order mark, so redirected output starts
                ' directly with text; applying it before the usage check means the usage text is
                ' encoded the same way as JSON exports written to standard output.
                System.Console.OutputEncoding = New System.Text.UTF8Encoding(False)
            End If

            ' Options maps each switch to the list of values that followed it, so repeated -p or
            ' -f switches accumulate and config later yields its target and action as items 0 and
            ' 1. With no switches at all, or with -?, only the usage text is printed and the
            ' return value is still 0.
            If Options.Count = 0 OrElse Options.ContainsKey("?") Then
                Console.WriteLine("使用方法")
                Console.WriteLine()
                Console.WriteLine("  eDocArrangement2Command -p 実行する設定名 [-f ファイル名] [-r] [-g 正規表現] [-s] [-o オプション文字列] [-utf8]")
                Console.WriteLine("  eDocArrangement2Command -config <対象> <操作> [-name 名前] [-json JSONファイル] [-force] [-schema スキーマファイル] [-db DBファイル] [-utf8]")
                Console.WriteLine()
                Console.WriteLine("スイッチ")
                Console.WriteLine()
                Console.WriteLine("-p 設定名")
                Console.WriteLine("  設定名を指定します。")
                Console.WriteLine("  複数指定できます。-p 設定名1 -p 設定名2 のようにスイッチと設定名をセットで複数指定します。")
                Console.WriteLine()
                Console.WriteLine("-f ファイル名")
                Console.WriteLine("  設定に渡すファイル名を指定")
                Console.WriteLine("  ワイルドカードに対応しています。")
                Console.WriteLine("  複数指定できます。-f ファイル名1 -f ファイル名2 のようにスイッチとファイル名をセットで複数指定します。")
                Console.WriteLine()
                Console.WriteLine("-r")
                Console.WriteLine("  指定したファイル名をサブフォルダを含めて検索します。")
                Console.WriteLine()
                Console.WriteLine("-g 正規表現")
                Console.WriteLine("  対象フォルダを絞り込む正規表現を指定します。")
                Console.WriteLine("  -r を指定した時に適用されます。")
                Console.WriteLine()
                Console.WriteLine("-s")
                Console.WriteLine("  マクロ実行などでダイアログの表示が行われません。")
                Console.WriteLine("  サービスなどから実行する際に指定します。")
                Console.WriteLine()
                Console.WriteLine("-o オプション文字列")
                Console.WriteLine("  設定に任意の文字列を渡す場合に指定します。渡した文字列は{%GET(OptionString)}で取得できます。")
                Console.WriteLine()
                Console.WriteLine("-config <対象> <操作>")
                Console.WriteLine("  設定の管理機能を実行します。")
                Console.WriteLine()
                Console.WriteLine("  対象: home, batch, database, mailserver, seqno, schema, schedule, all")
                Console.WriteLine()
                Console.WriteLine("  home (共通設定):")
                Console.WriteLine("    export   : 共通設定をJSON形式で出力します。")
                Console.WriteLine("    import   : JSONファイルから共通設定をインポートします。")
                Console.WriteLine()
                Console.WriteLine("  batch (バッチ設定):")
                Console.WriteLine("    list       : バッチ設定の一覧を表示します。")
                Console.WriteLine("    export     : 指定バッチの設定をJSON形式で出力します。-name でバッチ名を指定します。")
                Console.WriteLine("    export-all : 全バッチの設定をJSON形式で出力します。")
                Console.WriteLine("    import     : JSONファイルからバッチ設定をインポートします。-json でファイルを指定します。")
                Console.WriteLine("    import-all : JSONファイルから全バッチをインポートします。")
                Console.WriteLine("    remove     : 指定バッチを削除します。-name でバッチ名を指定します。")
                Console.WriteLine("    remove-all : 全バッチを削除します。")
                Console.WriteLine()
                Console.WriteLine("  schedule (スケジュール設定):")
                Console.WriteLine("    list       : スケジュール設定の一覧を表示します。")
                Console.WriteLine("    export     : 指定スケジュールの設定をJSON形式で出力します。-name でスケジュール名を指定します。")
                Console.WriteLine("    export-all : 全スケジュール設定（共通設定含む）をJSON形式で出力します。")
                Console.WriteLine("    import     : JSONファイルからスケジュール設定をインポートします。-json でファイルを指定します。")
                Console.WriteLine("    import-all : JSONファイルから全スケジュール設定をインポートします。")
                Console.WriteLine("    remove     : 指定スケジュール設定を削除します。-name でスケジュール名を指定します。")
                Console.WriteLine("    remove-all : 全スケジュール設定を削除します。")
                Console.WriteLine()
                Console.WriteLine("  all (全設定):")
                Console.WriteLine("    export   : 全設定（共通設定 + 全バッチ）をJSON形式で出力します。")
                Console.WriteLine("    import   : JSONファイルから全設定をインポートします。")
                Console.WriteLine()
                Console.WriteLine("-json JSONファイル")
                Console.WriteLine("  import/exportで使用するJSONファイルのパスを指定します。")
                Console.WriteLine("  exportで省略した場合は標準出力に出力します。")
                Console.WriteLine()
                Console.WriteLine("-name 名前")
                Console.WriteLine("  export/removeで対象の表示名を指定します。")
                Console.WriteLine()
                Console.WriteLine("-force")
                Console.WriteLine("  importで同名の設定が既に存在する場合に上書きします。")
                Console.WriteLine()
                Console.WriteLine("-schema スキーマファイル")
                Console.WriteLine("  schema.jsonのパスを指定します。省略時はDLL埋め込みリソースから読み込みます。")
                Console.WriteLine()
                Console.WriteLine("-db DBファイル")
                Console.WriteLine("  操作対象のeDocArrangement2.dbファイルのパスを指定します。")
                Console.WriteLine("  -config schedule の場合は操作対象のeDocArrangement2Schedule.dbファイルを指定します。")
                Console.WriteLine("  省略時はシステムにインストールされた設定ファイルを使用します。")
                Console.WriteLine()
                Console.WriteLine("-scheduledb スケジュールDBファイル")
                Console.WriteLine("  操作対象のeDocArrangement2Schedule.dbファイルのパスを指定します。")
                Console.WriteLine("  -config schedule では -db でも指定できます(-scheduledb を優先)。")
                Console.WriteLine("  省略時はシステムにインストールされたスケジュール設定ファイルを使用します。")
                Console.WriteLine()
                Console.WriteLine("-utf8")
                Console.WriteLine("  標準出力をUTF-8エンコーディングで出力します。")
                Console.WriteLine("  省略時はシステムデフォルト(Shift_JIS)で出力します。")
                Console.WriteLine()
                Console.WriteLine("例1 : eDocArrangement2Command -p ログ集計 -f c:\Log\*.log")
                Console.WriteLine("例2 : eDocArrangement2Command -p マスタ読み込み")
                Console.WriteLine("例3 : eDocArrangement2Command -config batch list")
                Console.WriteLine("例4 : eDocArrangement2Command -config batch export -name バッチ1 -json batch1.json")
                Console.WriteLine("例5 : eDocArrangement2Command -config batch import -json batch1.json -force")
                Console.WriteLine("例6 : eDocArrangement2Command -config batch remove -name バッチ1")
                Console.WriteLine("例7 : eDocArrangement2Command -config home export -json home.json")
                Console.WriteLine("例8 : eDocArrangement2Command -config all export -json all.json")
                Console.WriteLine()
                ' The codes listed here are the ones Main and HandleConfig return; code 1 comes
                ' only from HandleConfig, when the AllUsers copy step reports a warning after a
                ' successful write.
                Console.WriteLine("リターンコード")
                Console.WriteLine()
                Console.WriteLine("Code: 0 正常")
                Console.WriteLine("Code: 1 警告あり（-config 書き込みは成功。共有ファイル未使用の連番設定の上書き等の警告が発生）")
                Console.WriteLine("Code:-1 Message:pスイッチ引数は必ず指定してください。")
                Console.WriteLine("Code:-2 Message:pスイッチで指定された設定名が見つかりません。")
                Console.WriteLine("Code:-3 Message:fスイッチで指定されたフォルダが見つかりません。")
                Console.WriteLine("Code:-4 Message:fスイッチで指定されたファイルが見つかりません。")
                Console.WriteLine("Code:-5 Message:gスイッチで指定された正規表現でエラーが発生しました。")
                Console.WriteLine("Code:-10 Message:configサブコマンドエラー。")
                Console.WriteLine("Code:-11 Message:JSONファイル読み込みエラー。")
                Console.WriteLine("Code:-12 Message:JSON解析エラー。")
                Console.WriteLine("Code:-13 Message:指定ノードが見つかりません。")
                Console.WriteLine("Code:-14 Message:対象が既に存在します(-forceなし)。")
                Console.WriteLine("Code:-89 Message:無効な一時フォルダーが指定されています。")
                Console.WriteLine("Code:-90 Message:設定ファイルの読み込みエラー。")
                Console.WriteLine("Code:-91 Message:試用期限を過ぎています。")
                Console.WriteLine("Code:-92 Message:eDocArrangement2サービスが実行中です。")
                Console.WriteLine("Code:-93 Message:eDocArrangement2 Schedulerがスケジュール実行中です。")
                Console.WriteLine("Code:-94 Message:eDocArrangement2が起動中です。")
                Console.WriteLine("Code:-95 Message:別のeDocArrangement2Commandが設定を更新中です。")
                Console.WriteLine("Code:-99 Message:予期せぬエラーが発生しました。")
                ' Returns 0 here, since mRetrunValue was reset just before the options were
                ' parsed.
                Return mRetrunValue
            End If

            '設定ファイル読み込み
            Try
                ' A False result from CatchDatabaseLockStatus is reported as a possibly open
                ' settings screen; both that case and an exception while loading end with -90
                ' before any other check runs.
                If Not AppCommonClass.CatchDatabaseLockStatus(
                    Sub()
                        ' The first argument to SetIniFile is False only when -config has both a
                        ' target and an action, which is exactly when HandleConfig will run later;
                        ' for batch runs it is True. The schedule settings are loaded in the same
                        ' delegate.
                        AppCommonClass.SetIniFile(Not (Options.ContainsKey("config") AndAlso 1 < Options("config").Count), True)
                        AppCommonClass.SetScheduleIniFile(False)
                    End Sub) Then
                    Console.WriteLine("eDocArrangement2の設定画面が開かれている可能性があります。設定画面を閉じてください。")
                    mRetrunValue = -90
                    Return mRetrunValue
                End If
            Catch ex As Exception
                Console.WriteLine("設定ファイルの読み込みエラー" & ex.Message)
                mRetrunValue = -90
                Return mRetrunValue
            End Try

            'プロダクトIDの確認
            Dim ret_val As String
            ' CheckProductID returns an empty string when there is nothing to report; otherwise
            ' the text is printed and its content decides whether the program goes on.
            ret_val = AppCommonClass.CheckProductID()


            If ret_val <> "" Then
                ' A message containing the trial-period notice is only shown and execution
                ' continues; any other non-empty message stops the program with -91 before the
                ' config or batch path is reached, so -config commands are blocked as well.
                If 0 <= ret_val.IndexOf("試用期間中です。") Then
                    Console.WriteLine(ret_val)
                Else
                    Console.WriteLine(ret_val)
                    mRetrunValue = -91
                    Return mRetrunValue
                End If
            End If

            ' NOTE: config ディスパッチ判定を先に実行し、-config schedule かどうかを特定する
            Dim isScheduleConfig As Boolean = Options.ContainsKey("config") AndAlso
                 0 < Options("config").Count AndAlso
                 Options("config")(0).ToLower() = "schedule"

            'databaseスイッチ: アプリ設定DB (-config schedule 時は不使用)
            If Not isScheduleConfig AndAlso Options.ContainsKey("db") AndAlso 0 < Options("db").Count Then
                ' Only the first -db value is used; a path that does not exist returns -11 before
                ' the global settings object is touched.
                Dim dbPath As String = Options("db")(0)
                If Not System.IO.File.Exists(dbPath) Then
                    Console.WriteLine("DBファイルが見つかりません: " & dbPath)
                    mRetrunValue = -11
                    Return mRetrunValue
                End If
                ' The current settings database is closed before the global is replaced, and the
                ' replacement gets the same CloseTemporarily call right after construction; every
                ' later user of gConfig, including HandleConfig and each AppExecClass, then works
                ' on the file named by -db.
                gConfig.CloseTemporarily()
                gConfig = New TreeDBClass(dbPath, 65536)
                gConfig.CloseTemporarily()
            End If

            'scheduledbスイッチ: スケジュール設定DB (-configコマンド用)
            ' NOTE: -scheduledb スイッチ（優先）と -config schedule 時の -db スイッチの両方を受け付ける
            Dim scheduleDbPath As String = Nothing
            ' Resolution order is -scheduledb first, then -db but only for -config schedule.
            ' Example: -config schedule list -db a.db -scheduledb b.db opens b.db as the schedule
            ' database and, because isScheduleConfig is True, leaves gConfig on the installed
            ' settings.
            If Options.ContainsKey("scheduledb") AndAlso 0 < Options("scheduledb").Count Then
                scheduleDbPath = Options("scheduledb")(0)
            ElseIf isScheduleConfig AndAlso Options.ContainsKey("db") AndAlso 0 < Options("db").Count Then
                scheduleDbPath = Options("db")(0)
            End If
            If scheduleDbPath IsNot Nothing Then
                If Not System.IO.File.Exists(scheduleDbPath) Then
                    Console.WriteLine("スケジュールDBファイルが見つかりません: " & scheduleDbPath)
                    mRetrunValue = -11
                    Return mRetrunValue
                End If
                ' Same replacement pattern as for gConfig, so every schedule handler afterwards
                ' reads and writes the file given on the command line.
                gConfigSchedule.CloseTemporarily()
                gConfigSchedule = New TreeDBClass(scheduleDbPath, 65536)
                gConfigSchedule.CloseTemporarily()
            End If

            'configサブコマンド処理
            If Options.ContainsKey("config") AndAlso 1 < Options("config").Count Then
                mRetrunValue = HandleConfig(Options)
                Return mRetrunValue
            End If

            '一時フォルダーの確認
            AppCommonClass.GetTempFolder("", False)
            ' GetTempFolder is called beforehand for its effect on
            ' InvalidTemporaryFolderHasBeenSpecified; its return value is not used.
            If AppCommonClass.InvalidTemporaryFolderHasBeenSpecified Then
                'プロダクトIDのパスから無効な一時フォルダーを取得
                Dim sp As String = AppCommonClass.GetSpecifiedTempFolder()
                Console.WriteLine(String.Concat("指定されている一時フォルダー """, sp, """ が無効な為、", "eDocArrangement2 Command の起動に失敗しました。" & vbNewLine &
                                                "使用可能な一時フォルダーは、ローカルドライブを絶対パスで指定したフォルダーです。" & vbNewLine &
                                                "設定画面の共通設定で指定した一時フォルダーを確認してください。"))
                mRetrunValue = -89
                Return mRetrunValue
            End If

            'pスイッチチェック
            Dim key As String = Nothing
            ' settingNames keeps the -p values in command-line order, duplicates included, and
            ' each one is executed in that order later.
            Dim settingNames As New List(Of String)
            key = "p"
            ' All names are checked before any setting runs, so one unknown name among several
            ' aborts with -2 and nothing is executed. No -p switch, or -p without a value, returns
            ' -1.
            If Options.ContainsKey(key) AndAlso 0 < Options(key).Count Then
                For Each SettingName As String In Options(key)
                    If AppCommonClass.ExistsSettingName(SettingName) = False Then
                        Console.WriteLine("pスイッチで指定された設定名が見つかりません。" &
                                          "設定名:" & SettingName)
                        mRetrunValue = -2
                        Return mRetrunValue
                    End If
                    settingNames.Add(SettingName)
                Next
            Else
                Console.WriteLine("設定名が指定されていません。")
                mRetrunValue = -1
                Return mRetrunValue
            End If

            'fスイッチチェック
            Dim fileNames() As String = {}
            key = "f"
            If Options.ContainsKey(key) Then
                fileNames = Options(key).ToArray()
            End If

            'rスイッチチェック
            Dim regex As System.Text.RegularExpressions.Regex = Nothing
            key = "g"
            ' -g is honoured only together with -r; without -r the expression is never compiled,
            ' so even an invalid pattern is ignored, and regex stays Nothing so every file is
            ' accepted. Only the first -g value is used.
            If Options.ContainsKey("r") AndAlso Options.ContainsKey(key) AndAlso 0 < Options(key).Count Then
                Try
                    'gスイッチの引数の正規表現チェック
                    regex = New System.Text.RegularExpressions.Regex(Options(key)(0))
                Catch ex As Exception
                    ' The format overload of Console.WriteLine substitutes the pattern text into
                    ' {0}.
                    Console.WriteLine("指定された正規表現でエラーが発生しました。" &
                                      " [{0}]", Options(key)(0))
                    mRetrunValue = -5
                    Return mRetrunValue
                End Try
            End If

            '-oオプション文字列をmacroOptionStringに設定する
            Dim macroOptionString As String = ""
            key = "o"
            If Options.ContainsKey(key) AndAlso 0 < Options(key).Count Then
                ' Only the first -o value is passed on to the settings; the string is empty when
                ' -o is absent.
                macroOptionString = Options(key)(0)
            End If

            'DBファイルパス作成 
            mDbFilePath = System.IO.Path.Combine(
                    AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.FileList),
                    String.Concat(System.IO.Path.GetFileNameWithoutExtension(gIni.IniFileName), "_FileList.db"))

            ' The file-list database lives in the FileList temporary folder and is named after the
            ' settings file. Example: with gIni.IniFileName ending in settings.db the path is the
            ' FileList folder plus settings_FileList.db; gIni is not changed by -db, so the name
            ' always follows it.
            mFileList = New AppFileListClass(mDbFilePath)

            'ファイルリストクリア
            mFileList.ClearAll(False)

            ' -f/-r スイッチのファイル列挙を1トランザクションにまとめる
            mFileList.BeginTransaction()
            ' The Finally commits even when enumeration throws, so rows added before the failure
            ' are kept; the exception then reaches Main's outer Catch and the program returns -99.
            Try
                ' 引数のファイル名のファイルのフルファイル名を InputFileList テーブルに書き込む
                Try
                    ' Nothing converts to the enum's zero value, so without -r only TargetFile
                    ' is set.
                    Dim search_option As Library.IO.SearchOption = Library.IO.SearchOption.TargetFile Or (If(Options.ContainsKey("r"), Library.IO.SearchOption.AllFolders, Nothing))
                    ' EnumerateGlobFileInfos expands the wildcard patterns; with AllFolders added
                    ' by -r the patterns are also searched in the folders below.
                    Dim files_info As IEnumerable(Of FileInfo) = EnumerateGlobFileInfos(fileNames, search_option, Nothing)
                    ' Only when FileNameContainsDotToken reports a dot token in the patterns is
                    ' the sequence passed through EnumerateNormalizeUniqueFullPath; otherwise the
                    ' enumerated items are used as produced.
                    If BelvoRo.InOut.Path.FileNameContainsDotToken(fileNames) Then
                        files_info = EnumerateNormalizeUniqueFullPath(files_info)
                    End If
                    ' Each accepted file becomes one InputFileList row holding its folder and file
                    ' name; the expression is tested against the folder name only and may match
                    ' anywhere in it, so -g Archive accepts files in C:\Log\Archive\old but not a
                    ' file whose own name alone contains Archive.
                    For Each file_info As FileInfo In files_info
                        ' The null-conditional keeps these cancel checks from throwing while no
                        ' AppExecClass exists; a Nothing result counts as False.
                        If mAppExec?.FileLoopCancel Then Exit For
                        If mAppExec?.Cancel Then Exit For
                        'regexが設定されている場合
                        If regex Is Nothing OrElse regex.IsMatch(file_info.FolderName) Then
                            'ファイルリストにファイルを追加
                            mFileList.AddFileList("InputFileList", file_info.FolderName, file_info.FileName, Nothing)
                        End If
                    Next
                Catch ex As Exception
                    Throw ex
                End Try
            Finally
                'コミット
                mFileList.Commit()
            End Try

            'ログ準備
            mMsg = New MessageControlClass
            ' Both the normal and the error channels are registered under the control name
            ' Console, which is the only control name mMsg_eMessageOut prints.
            Dim message As MessageControlClass = mMsg
            message.RegisterObject("正常", "Console", Nothing)
            message.RegisterObject("エラー", "Console", Nothing)

            '  DocuWorks 初期化
            Try
                ' Each initialisation step has its own Try, so a failure is printed and the run
                ' goes on with the next step instead of aborting; the settings are still executed.
                CheckVersionExceptionOnlyUnexpectedErrors()
            Catch ex As Exception
                Console.WriteLine("予期せぬエラー " & ex.Message)
            End Try

            ' The Finally of this block shuts down the cancel thread and the resident STA thread
            ' even when a setting throws; the exception itself still reaches the outer Catch.
            Try
                Try
                    WorkFolder = AppCommonClass.CreateTempFolder(AppCommonClass.TempFolderName.DocuWorksWorkFolder)
                Catch ex As Exception
                    Console.WriteLine("予期せぬエラー " & ex.Message)
                End Try

                Try
                    InitializeResidentStaThread()
                Catch ex As Exception
                    Console.WriteLine("予期せぬエラー " & ex.Message)
                End Try

                Try
                    CountermeasuresForAnnotationDeletionError()
                Catch ex As Exception
                    Console.WriteLine("予期せぬエラー " & ex.Message)
                End Try

                'Cancel初期化
                AppCommonClass.ManagingCancel.InitializeResidentThread(AppCommonClass.ManagingCancel.ApplicationType.Command)
                ' Two callbacks are registered: the first sets FileLoopCancel and the second sets
                ' Cancel on the running AppExecClass. Both do nothing unless mAppExec exists and
                ' IsRunning is True, so a request arriving between two settings has no effect.
                AppCommonClass.ManagingCancel.RegisterCancelMethod(
                    Sub()
                        If mAppExec?.IsRunning Then
                            mAppExec.FileLoopCancel = True
                        End If
                    End Sub,
                    Sub()
                        If mAppExec?.IsRunning Then
                            mAppExec.Cancel = True
                        End If
                    End Sub)

                '設定実行・実行毎にファイルリストからInputFileListをクリア
                For Each SettingName As String In settingNames
                    ' Called before every setting with True, unlike the single ClearAll(False)
                    ' done before the -f files were listed.
                    mFileList.ClearAll(True)
                    ' Each setting gets a fresh AppExecClass sharing the same message object,
                    ' file-list database path, settings and ini objects, -s flag and -o string;
                    ' Using disposes it before the next setting starts.
                    Using appExec = New AppExecClass(SettingName, "", mMsg, mDbFilePath, gConfig, gIni, Options.ContainsKey("s"), macroOptionString)
                        mAppExec = appExec
                        ' If Exec throws, RemoveExecInfo is skipped, Using still disposes the
                        ' instance, the remaining settings are not run and the outer Catch returns
                        ' -99.
                        AppCommonClass.ManagingCancel.RegisterExecInfo(SettingName, "実行中")
                        ' The outcome of Exec is not read, so a batch run that finishes without an
                        ' exception leaves the return code at 0. The -f files stay in the file list
                        ' for the next -p.
                        appExec.Exec(True)
                        AppCommonClass.ManagingCancel.RemoveExecInfo()
                    End Using
                Next
            Finally
                ' Runs whether the settings finished or threw, and before the cancel thread and
                ' the resident STA thread are shut down.
                AppCommonClass.CloseDatabaseTemporarilyAtEndOfScheduleRunning()

                'Cancel終了
                AppCommonClass.ManagingCancel.FinalizeResidentThread()

                '  DocuWorks 終了処理
                Try
                    ' A failure here is only printed, so it cannot change the exit code.
                    FinalizeResidentStaThread()
                Catch ex As Exception
                    Console.WriteLine("予期せぬエラー " & ex.Message)
                End Try


            End Try
            ' Reached only when every setting ran without an exception; mRetrunValue is still 0 at
            ' this point.
            Return mRetrunValue

        Catch ex As Exception
            ' Covers everything not handled locally, including an exception rethrown from the file
            ' enumeration or thrown by a setting's Exec.
            Console.WriteLine("予期せぬエラー " & ex.Message)
            mRetrunValue = -99
            Return mRetrunValue
        Finally
            ' Any failure during cleanup is swallowed, so it can never replace the return code
            ' already chosen.
            Try
                '後処理
                mFileList.DisConnect()
                ' The folder is removed after the file because it is the FileList temporary folder
                ' holding this run's database.
                If System.IO.File.Exists(mDbFilePath) Then
                    FileSystemClass.DeleteFile(mDbFilePath, 5)
                    FileSystemClass.DeleteFolder(System.IO.Path.GetDirectoryName(mDbFilePath), 5)
                End If
            Catch ex As Exception

            End Try
        End Try
    End Function

    ''' <summary>
    ''' Dispatches a -config command; Main calls it only when -config has at least two values. It
    ''' returns the handler's code, or 1 when the AllUsers copy step reports a warning, and releases
    ''' any lock files it took on every path.
    ''' </summary>
    Private Function HandleConfig(params As Dictionary(Of String, List(Of String))) As Integer
        Dim result As Integer
        ' Target and action are lower-cased, so -config Batch EXPORT behaves like -config batch
        ' export; the -name value keeps its case.
        Dim target As String = params("config")(0).ToLower()
        Dim action As String = params("config")(1).ToLower()

        ' schemaPath stays Nothing when -schema is absent, and the import handlers pass it to
        ' ConfigManagerClass as it is.
        Dim schemaPath As String = Nothing
        If params.ContainsKey("schema") AndAlso 0 < params("schema").Count Then
            schemaPath = params("schema")(0)
        End If

        Dim jsonFile As String = Nothing
        If params.ContainsKey("json") AndAlso 0 < params("json").Count Then
            jsonFile = params("json")(0)
        End If

        Dim itemName As String = ""
        If params.ContainsKey("name") AndAlso 0 < params("name").Count Then
            itemName = params("name")(0)
        End If

        ' -force takes no value; its presence alone enables overwriting.
        Dim force As Boolean = params.ContainsKey("force")

        ' 書き込み/インポート操作かどうかを判定
        Dim isWriteOperation As Boolean =
            action = "import" OrElse action = "import-all" OrElse
            action = "remove" OrElse action = "remove-all"

        Dim aoWatching As LockDbClass = Nothing
        Dim aoWriting As LockDbClass = Nothing

        ' アプリ設定DB（-db）で別ファイルが指定されている場合、起動確認・ロック等をスキップする
        Dim isAppConfigCustomDb As Boolean = False
        ' A -db file counts as custom only when its full path differs, ignoring case, from
        ' gIni.IniFileName. Example: a relative -db that resolves against the current folder to
        ' the same full path as gIni.IniFileName is not custom, so the shared-file checks still
        ' apply.
        If target <> "schedule" AndAlso params.ContainsKey("db") AndAlso 0 < params("db").Count Then
            Dim appCmdDbFull As String = System.IO.Path.GetFullPath(params("db")(0))
            Dim appIniFull As String = System.IO.Path.GetFullPath(gIni.IniFileName)
            isAppConfigCustomDb = Not String.Equals(appCmdDbFull, appIniFull, StringComparison.OrdinalIgnoreCase)
        End If

        ' スケジュールDB（-scheduledb または config schedule 時の -db）で別ファイルが指定されている場合も同様
        Dim schedCustomDbPath As String = Nothing
        ' Mirrors the schedule database resolution in Main: -scheduledb wins and -db counts only
        ' for the schedule target; the comparison is against gIni.ScheduleIniFileName. A custom
        ' schedule file also disables the AllUsers copy for every target.
        If params.ContainsKey("scheduledb") AndAlso 0 < params("scheduledb").Count Then
            schedCustomDbPath = params("scheduledb")(0)
        ElseIf target = "schedule" AndAlso params.ContainsKey("db") AndAlso 0 < params("db").Count Then
            schedCustomDbPath = params("db")(0)
        End If
        Dim isScheduleCustomDb As Boolean = False
        If schedCustomDbPath IsNot Nothing Then
            Dim schedCmdDbFull As String = System.IO.Path.GetFullPath(schedCustomDbPath)
            Dim schedIniFull As String = System.IO.Path.GetFullPath(gIni.ScheduleIniFileName)
            isScheduleCustomDb = Not String.Equals(schedCmdDbFull, schedIniFull, StringComparison.OrdinalIgnoreCase)
        End If

        ' Checks run in a fixed order: competing process, service, then the writing lock and the
        ' watching lock; each early return happens before any lock is taken or after the taken
        ' ones are released.
        If isWriteOperation Then
            ' -scheduledb で別ファイルが指定されている場合、
            ' eDocArrangement2 / Scheduler の起動ロック・サービス確認はスキップする
            ' （操作対象が共有 eDocArrangement2Schedule.db でないため）
            If target <> "schedule" Then
                ' NOTE: -db で別ファイルが指定されている場合もスキップする
                If Not isAppConfigCustomDb Then
                    ' NOTE: 自プロセスは除外する
                    Try
                        ' The current process is skipped so that the check cannot reject itself
                        ' when this process carries the same name; any exception while listing
                        ' processes is swallowed and the check is treated as passed.
                        Dim myPid As Integer = System.Diagnostics.Process.GetCurrentProcess().Id
                        Dim processes = GetProcessesByName("eDocArrangement2")
                        For Each p In processes
                            If p.Id <> myPid Then
                                Console.WriteLine("eDocArrangement2が起動中です。eDocArrangement2を終了してください。")
                                Return -94
                            End If
                        Next
                    Catch
                    End Try
                End If
            ElseIf Not isScheduleCustomDb Then
                Try
                    ' For the schedule target any process with the scheduler name blocks the write
                    ' with -93, with no exclusion of the current process; errors while listing are
                    ' swallowed.
                    Dim screenLockProcess = GetProcessesByName("eDocArrangement2Scheduler")
                    If 0 < screenLockProcess.Length Then
                        ' eDocArrangement2 Schedulerが起動中です。
                        Console.WriteLine("eDocArrangement2 Schedulerが起動中です。Schedulerを終了してください。")
                        Return -93
                    End If
                Catch
                End Try
            End If


            ' サービス停止確認も操作対象DBが -db / -scheduledb で別ファイル指定時はスキップする
            If Not If(target = "schedule", isScheduleCustomDb, isAppConfigCustomDb) Then
                Try
                    Dim services As System.ServiceProcess.ServiceController() =
                        System.ServiceProcess.ServiceController.GetServices()
                    For Each service As System.ServiceProcess.ServiceController In services
                        If service.ServiceName = "eDocArrangement2 Service" Then
                            If Not service.Status = ServiceProcess.ServiceControllerStatus.Running Then
                                Exit For
                            Else
                                Console.WriteLine("eDocArrangement2サービスが実行中です。サービスを停止してください。")
                                Return -92
                            End If
                        End If
                    Next
                Catch
                End Try
            End If

            ' The writing lock file in the AllUsers common-data folder is taken for every write
            ' action, even on a custom database, so two commands never write at the same time;
            ' failing to take it returns -95 after disposing the unused object.
            aoWriting = New LockDbClass(
                System.IO.Path.Combine(AppCommonClass.CreateTempFolderInAllusers(AppCommonClass.TempFolderName.CommonData), "command_writing.db"))
            If Not aoWriting.DoLock() Then
                Console.WriteLine("別のeDocArrangement2Commandが設定を更新中です。完了するまでお待ちください。")
                aoWriting.Dispose()
                aoWriting = Nothing
                Return -95
            End If

            ' The watching lock is taken only when the DB targeted by the command is the shared
            ' one. If it cannot be taken, the writing lock already held is unlocked and
            ' disposed before returning -93.
            If Not If(target = "schedule", isScheduleCustomDb, isAppConfigCustomDb) Then
                ' Because this lock is taken second, its failure path has to release the writing
                ' lock itself; once both are held, the Finally after the dispatch releases them.
                aoWatching = New LockDbClass(
                    System.IO.Path.Combine(AppCommonClass.CreateTempFolderInAllusers(AppCommonClass.TempFolderName.CommonData), "watching.db"))
                If Not aoWatching.DoLock() Then
                    Console.WriteLine("eDocArrangement2 Schedulerがスケジュール実行中です。スケジュール実行を終了してください。")
                    aoWatching.Dispose()
                    aoWriting.DoUnlock()
                    aoWriting.Dispose()
                    Return -93
                End If
            End If
        End If

        ' 設定の初期化確認（schemaは除く）
        If target <> "schema" Then
            ' Every target except schema requires a Home node in its database, read-only actions
            ' included; without it the command returns -10, and the locks taken above are released
            ' here because this return happens before the Try whose Finally would release them.
            If Not If(target = "schedule", gConfigSchedule, gConfig).Exists("Home") Then
                If target = "schedule" Then
                    Console.WriteLine("スケジュール設定が初期化されていません。スケジューラーを起動してスケジュール設定画面を開いて保存ボタンを押してください。")
                Else
                    Console.WriteLine("eDocArrangement2の設定が初期化されていません。eDocArrangement2を起動して設定画面を開いて保存ボタンを押してください。")
                End If
                If aoWriting IsNot Nothing Then
                    aoWriting.DoUnlock()
                    aoWriting.Dispose()
                End If
                If aoWatching IsNot Nothing Then
                    aoWatching.DoUnlock()
                    aoWatching.Dispose()
                End If
                Return -10
            End If
        End If

        ' Any exception escaping a handler becomes -10; the handlers already map their expected
        ' exceptions to -11 through -14.
        Try
            Select Case target
                Case "home"
                    result = HandleConfigHome(action, jsonFile, schemaPath)
                Case "batch"
                    result = HandleConfigBatch(action, itemName, jsonFile, force, schemaPath)
                Case "all"
                    result = HandleConfigAll(action, jsonFile, force, schemaPath)
                Case "database"
                    result = HandleConfigDatabase(action, itemName, jsonFile, force, schemaPath)
                Case "mailserver"
                    result = HandleConfigMailServer(action, itemName, jsonFile, force, schemaPath)
                Case "seqno"
                    result = HandleConfigSeqNo(action, itemName, jsonFile, force, schemaPath)
                Case "schema"
                    result = HandleConfigSchema(action, jsonFile)
                Case "schedule"
                    result = HandleConfigSchedule(action, itemName, jsonFile, force, schemaPath)
                Case Else
                    Console.WriteLine("不明なconfig対象: " & target)
                    Console.WriteLine("有効な対象: home, batch, database, mailserver, seqno, schema, schedule, all")
                    result = -10
            End Select
        Catch ex As Exception
            Console.WriteLine("configコマンドエラー: " & ex.Message)
            result = -10
        Finally
            ' NOTE: トラッキング用バージョン書き込み（schema・schedule 以外の書き込み成功時のみ）
            If isWriteOperation AndAlso result = 0 AndAlso target <> "schema" AndAlso target <> "schedule" Then
                gConfig.CreateThread("BasicState").AddData(My.Application.Info.Version.ToString(), "Version")
                gConfig.CloseTemporarily()
            End If

            ' NOTE: 設定ファイルを AllUsers へコピーする
            ' Lock 成功・書き込み成功後に行う。失敗してもコマンド全体のリターンコードは変えない。
            If isWriteOperation AndAlso result = 0 AndAlso target <> "schema" AndAlso Not isAppConfigCustomDb AndAlso Not isScheduleCustomDb Then
                Try
                    ' AllUsers へコピー
                    If AppCommonClass.WriteUpdateDateAndCopyToAllUsers(If(target = "schedule", gConfigSchedule, gConfig), True) Then
                        result = 1
                    End If
                    ' NOTE: チェック OFF 時は AllUsers フォルダの設定ファイルを削除する
                    If AppCommonClass.DeleteAllUsersIfCopyOff() Then
                        Console.WriteLine("AllUsersフォルダの設定ファイルを削除しました（「設定ファイルをAllUsersフォルダにコピーする」がオフのため）。")
                    End If
                Catch ex As Exception
                    Console.WriteLine("AllUsersフォルダへの設定ファイルのコピーまたは削除に失敗しました: " & ex.Message)
                End Try
            End If

            ' Unlock and dispose run for each lock regardless of the outcome; both are Nothing for
            ' read-only actions.
            If aoWriting IsNot Nothing Then
                aoWriting.DoUnlock()
                aoWriting.Dispose()
            End If
            If aoWatching IsNot Nothing Then
                aoWatching.DoUnlock()
                aoWatching.Dispose()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Process.GetProcessesByName, also finding the programs Mono runs: their process is named mono-sgen (or mono),
    ''' their own name is the program file's in /proc/&lt;pid&gt;/cmdline (the first argument that is not an option).
    ''' </summary>
    Private Function GetProcessesByName(name As String) As System.Diagnostics.Process()
        ' Starts from the normal name lookup, then adds mono-sgen and mono processes whose program
        ' matches. Example: a cmdline of /usr/bin/mono, NUL, --debug, NUL, /opt/app/Tool.exe, NUL
        ' splits into the runtime path, --debug, the program and a trailing empty string; Skip(1)
        ' drops the runtime, the option is passed over, and Tool matches the name Tool.
        Dim found As New List(Of System.Diagnostics.Process)(System.Diagnostics.Process.GetProcessesByName(name))
        For Each p In System.Diagnostics.Process.GetProcessesByName("mono-sgen").Concat(System.Diagnostics.Process.GetProcessesByName("mono"))
            Try
                ' If no non-option argument exists, FirstOrDefault reaches the empty string left
                ' by the trailing NUL, whose name without extension is empty and never matches; a
                ' process that has exited or a system without /proc makes the read throw, and that
                ' process is skipped.
                Dim program = System.IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0)).Skip(1).FirstOrDefault(Function(a) Not a.StartsWith("-"))
                If program IsNot Nothing AndAlso System.IO.Path.GetFileNameWithoutExtension(program) = name Then found.Add(p)
            Catch
            End Try
        Next
        Return found.ToArray()
    End Function

    ''' <summary>
    ''' home 設定の処理
    ''' </summary>
    Private Function HandleConfigHome(action As String,
                                      jsonFile As String,
                                      schemaPath As String) As Integer
        ' export writes to standard output when -json is absent; import requires -json and returns
        ' -10 before any file access when it is missing or empty.
        Select Case action
            Case "export"
                Return HandleConfigHomeExport(jsonFile)
            Case "import"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Return HandleConfigHomeImport(jsonFile, schemaPath)
            Case Else
                Console.WriteLine("不明なhome操作: " & action)
                Console.WriteLine("有効な操作: export, import")
                Return -10
        End Select
    End Function

    ''' <summary>
    ''' batch 設定の処理
    ''' </summary>
    Private Function HandleConfigBatch(action As String,
                                       itemName As String,
                                       jsonFile As String,
                                       force As Boolean,
                                       schemaPath As String) As Integer
        ' list, export-all and remove-all take no extra switch; export and remove need -name,
        ' import and import-all need -json, each returning -10 when the value is missing or empty.
        Select Case action
            Case "list"
                Return HandleConfigList()
            Case "export"
                If String.IsNullOrEmpty(itemName) Then
                    Console.WriteLine("-name でバッチ名を指定してください。")
                    Return -10
                End If
                Return HandleConfigExport(itemName, jsonFile)
            Case "export-all"
                Return HandleConfigBatchExportAll(jsonFile)
            Case "import"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Return HandleConfigImport(jsonFile, force, schemaPath)
            Case "import-all"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Return HandleConfigBatchImportAll(jsonFile, force, schemaPath)
            Case "remove"
                If String.IsNullOrEmpty(itemName) Then
                    Console.WriteLine("-name でバッチ名を指定してください。")
                    Return -10
                End If
                Return HandleConfigRemove(itemName)
            Case "remove-all"
                Return HandleConfigBatchRemoveAll()
            Case Else
                Console.WriteLine("不明なbatch操作: " & action)
                Console.WriteLine("有効な操作: list, export, export-all, import, import-all, remove, remove-all")
                Return -10
        End Select
    End Function

    ''' <summary>
    ''' all 設定の処理
    ''' </summary>
    Private Function HandleConfigAll(action As String,
                                     jsonFile As String,
                                     force As Boolean,
                                     schemaPath As String) As Integer
        ' Same pattern as home: export may go to standard output, import requires -json.
        Select Case action
            Case "export"
                Return HandleConfigAllExport(jsonFile, schemaPath)
            Case "import"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Return HandleConfigAllImport(jsonFile, force, schemaPath)
            Case Else
                Console.WriteLine("不明なall操作: " & action)
                Console.WriteLine("有効な操作: export, import")
                Return -10
        End Select
    End Function

    ''' <summary>
    ''' Standard output gets the JSON through Console.Write, with no trailing newline and no
    ''' completion message, so redirected output is exactly the document; a file is written as UTF-8
    ''' without a byte order mark.
    ''' </summary>
    Private Function HandleConfigHomeExport(vJsonFile As String) As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            Dim json = manager.ExportHome()
            If String.IsNullOrEmpty(vJsonFile) Then
                Console.Write(json)
            Else
                System.IO.File.WriteAllText(vJsonFile, json, New System.Text.UTF8Encoding(False))
                Console.WriteLine("エクスポート完了: " & vJsonFile)
            End If
            Return 0
        Catch ex As Exception
            Console.WriteLine("エクスポートエラー: " & ex.Message)
            Return -10
        End Try
    End Function

    ''' <summary>
    ''' Returns -11 for a JSON file that does not exist or cannot be read, or for a -schema path
    ''' that does not exist; the schema is checked only when -schema was given, otherwise
    ''' ConfigManagerClass receives Nothing. ArgumentException and every other failure both map to
    ''' -12.
    ''' </summary>
    Private Function HandleConfigHomeImport(vJsonFile As String, vSchemaPath As String) As Integer
        Dim json As String
        Try
            If Not System.IO.File.Exists(vJsonFile) Then
                Console.WriteLine("JSONファイルが見つかりません: " & vJsonFile)
                Return -11
            End If
            json = System.IO.File.ReadAllText(vJsonFile, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Console.WriteLine("JSONファイル読み込みエラー: " & ex.Message)
            Return -11
        End Try

        If vSchemaPath IsNot Nothing AndAlso Not System.IO.File.Exists(vSchemaPath) Then
            Console.WriteLine("schema.jsonが見つかりません: " & vSchemaPath)
            Console.WriteLine("-schema でschema.jsonのパスを指定してください。")
            Return -11
        End If

        Try
            Dim manager = New ConfigManagerClass(gConfig, vSchemaPath)
            manager.ImportHome(json)
            Console.WriteLine("インポート完了")
            ' Called only after a successful import, so a failed import returns without this call.
            gConfig.CloseTemporarily()
            Return 0
        Catch ex As ArgumentException
            Console.WriteLine("JSON解析エラー: " & ex.Message)
            Return -12
        Catch ex As Exception
            Console.WriteLine("インポートエラー: " & ex.Message)
            Return -12
        End Try
    End Function

    ''' <summary>
    ''' Unlike single-batch export there is no not-found case here; any failure is -10.
    ''' </summary>
    Private Function HandleConfigBatchExportAll(vJsonFile As String) As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            Dim json = manager.ExportAllBatches()
            If String.IsNullOrEmpty(vJsonFile) Then
                Console.Write(json)
            Else
                System.IO.File.WriteAllText(vJsonFile, json, New System.Text.UTF8Encoding(False))
                Console.WriteLine("エクスポート完了: " & vJsonFile)
            End If
            Return 0
        Catch ex As Exception
            Console.WriteLine("エクスポートエラー: " & ex.Message)
            Return -10
        End Try
    End Function

    ''' <summary>
    ''' Same read and schema checks as the home import. InvalidOperationException is printed without
    ''' a prefix and returns -14, the code the usage text gives for an existing target without
    ''' -force; no completion message is printed on success.
    ''' </summary>
    Private Function HandleConfigBatchImportAll(vJsonFile As String, vForce As Boolean, vSchemaPath As String) As Integer
        Dim json As String
        Try
            If Not System.IO.File.Exists(vJsonFile) Then
                Console.WriteLine("JSONファイルが見つかりません: " & vJsonFile)
                Return -11
            End If
            json = System.IO.File.ReadAllText(vJsonFile, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Console.WriteLine("JSONファイル読み込みエラー: " & ex.Message)
            Return -11
        End Try

        If vSchemaPath IsNot Nothing AndAlso Not System.IO.File.Exists(vSchemaPath) Then
            Console.WriteLine("schema.jsonが見つかりません: " & vSchemaPath)
            Console.WriteLine("-schema でschema.jsonのパスを指定してください。")
            Return -11
        End If

        Try
            Dim manager = New ConfigManagerClass(gConfig, vSchemaPath)
            manager.ImportAllBatches(json, vForce)
            gConfig.CloseTemporarily()
            Return 0
        Catch ex As InvalidOperationException
            Console.WriteLine(ex.Message)
            Return -14
        Catch ex As ArgumentException
            Console.WriteLine("JSON解析エラー: " & ex.Message)
            Return -12
        Catch ex As Exception
            Console.WriteLine("インポートエラー: " & ex.Message)
            Return -12
        End Try
    End Function

    ''' <summary>
    ''' ArgumentException returns -13, the not-found code; any other failure returns -10.
    ''' </summary>
    Private Function HandleConfigBatchRemoveAll() As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            manager.RemoveAllBatches()
            Console.WriteLine("全バッチ削除完了")
            gConfig.CloseTemporarily()
            Return 0
        Catch ex As ArgumentException
            Console.WriteLine(ex.Message)
            Return -13
        Catch ex As Exception
            Console.WriteLine("削除エラー: " & ex.Message)
            Return -10
        End Try
    End Function

    Private Function HandleConfigAllExport(vJsonFile As String, vSchemaPath As String) As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            Dim json = manager.ExportAll()
            If String.IsNullOrEmpty(vJsonFile) Then
                Console.Write(json)
            Else
                System.IO.File.WriteAllText(vJsonFile, json, New System.Text.UTF8Encoding(False))
                Console.WriteLine("エクスポート完了: " & vJsonFile)
            End If
            Return 0
        Catch ex As Exception
            Console.WriteLine("エクスポートエラー: " & ex.Message)
            Return -10
        End Try
    End Function

    ''' <summary>
    ''' The Catch order matters: InvalidOperationException and ArgumentException must stay ahead of
    ''' Exception, otherwise every failure would land in the last clause and -14 would never be
    ''' returned.
    ''' </summary>
    Private Function HandleConfigAllImport(vJsonFile As String, vForce As Boolean, vSchemaPath As String) As Integer
        Dim json As String
        Try
            If Not System.IO.File.Exists(vJsonFile) Then
                Console.WriteLine("JSONファイルが見つかりません: " & vJsonFile)
                Return -11
            End If
            json = System.IO.File.ReadAllText(vJsonFile, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Console.WriteLine("JSONファイル読み込みエラー: " & ex.Message)
            Return -11
        End Try

        If vSchemaPath IsNot Nothing AndAlso Not System.IO.File.Exists(vSchemaPath) Then
            Console.WriteLine("schema.jsonが見つかりません: " & vSchemaPath)
            Console.WriteLine("-schema でschema.jsonのパスを指定してください。")
            Return -11
        End If

        Try
            Dim manager = New ConfigManagerClass(gConfig, vSchemaPath)
            manager.ImportAll(json, vForce)
            gConfig.CloseTemporarily()
            Return 0
        Catch ex As InvalidOperationException
            Console.WriteLine(ex.Message)
            Return -14
        Catch ex As ArgumentException
            Console.WriteLine("JSON解析エラー: " & ex.Message)
            Return -12
        Catch ex As Exception
            Console.WriteLine("インポートエラー: " & ex.Message)
            Return -12
        End Try
    End Function

    ''' <summary>
    ''' An empty list prints a fixed notice instead of nothing, unlike the schedule and generic list
    ''' actions, which print nothing when empty.
    ''' </summary>
    Private Function HandleConfigList() As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            Dim names = manager.ListBatches()
            If names.Count = 0 Then
                Console.WriteLine("バッチ設定はありません。")
            Else
                For Each name In names
                    Console.WriteLine(name)
                Next
            End If
            Return 0
        Catch ex As Exception
            Console.WriteLine("一覧取得エラー: " & ex.Message)
            Return -10
        End Try
    End Function

    ''' <summary>
    ''' ArgumentException from ExportBatch is printed as it is and returns -13, the not-found code;
    ''' the name lookup itself happens inside ExportBatch.
    ''' </summary>
    Private Function HandleConfigExport(vBatchName As String, vJsonFile As String) As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            Dim json = manager.ExportBatch(vBatchName)
            If String.IsNullOrEmpty(vJsonFile) Then
                Console.Write(json)
            Else
                System.IO.File.WriteAllText(vJsonFile, json, New System.Text.UTF8Encoding(False))
                Console.WriteLine("エクスポート完了: " & vJsonFile)
            End If
            Return 0
        Catch ex As ArgumentException
            Console.WriteLine(ex.Message)
            Return -13
        Catch ex As Exception
            Console.WriteLine("エクスポートエラー: " & ex.Message)
            Return -10
        End Try
    End Function

    ''' <summary>
    ''' Same checks and code mapping as batch import-all, but prints a completion message on
    ''' success.
    ''' </summary>
    Private Function HandleConfigImport(vJsonFile As String, vForce As Boolean, vSchemaPath As String) As Integer
        Dim json As String
        Try
            If Not System.IO.File.Exists(vJsonFile) Then
                Console.WriteLine("JSONファイルが見つかりません: " & vJsonFile)
                Return -11
            End If
            json = System.IO.File.ReadAllText(vJsonFile, System.Text.Encoding.UTF8)
        Catch ex As Exception
            Console.WriteLine("JSONファイル読み込みエラー: " & ex.Message)
            Return -11
        End Try

        If vSchemaPath IsNot Nothing AndAlso Not System.IO.File.Exists(vSchemaPath) Then
            Console.WriteLine("schema.jsonが見つかりません: " & vSchemaPath)
            Console.WriteLine("-schema でschema.jsonのパスを指定してください。")
            Return -11
        End If

        Try
            Dim manager = New ConfigManagerClass(gConfig, vSchemaPath)
            manager.ImportBatch(json, vForce)
            Console.WriteLine("インポート完了")
            gConfig.CloseTemporarily()
            Return 0
        Catch ex As InvalidOperationException
            Console.WriteLine(ex.Message)
            Return -14
        Catch ex As ArgumentException
            Console.WriteLine("JSON解析エラー: " & ex.Message)
            Return -12
        Catch ex As Exception
            Console.WriteLine("インポートエラー: " & ex.Message)
            Return -12
        End Try
    End Function

    ''' <summary>
    ''' A batch that cannot be removed by name surfaces as ArgumentException and returns -13.
    ''' </summary>
    Private Function HandleConfigRemove(vBatchName As String) As Integer
        Try
            Dim manager = New ConfigManagerClass(gConfig, Nothing)
            manager.RemoveBatch(vBatchName)
            Console.WriteLine("削除完了: " & vBatchName)
            gConfig.CloseTemporarily()
            Return 0
        Catch ex As ArgumentException
            Console.WriteLine(ex.Message)
            Return -13
        Catch ex As Exception
            Console.WriteLine("削除エラー: " & ex.Message)
            Return -10
        End Try
    End Function

    ' database設定の処理
    ' HandleConfigGenericTarget を使用する。
    Private Function HandleConfigDatabase(action As String,
                                          itemName As String,
                                          jsonFile As String,
                                          force As Boolean,
                                          schemaPath As String) As Integer
        ' Parameters for HandleConfigGenericTarget: listName and tag select the entries, the two
        ' type strings label single and full exports, arrayKey names the JSON array of an
        ' export-all, and displayName appears in messages.
        Dim listName As String = "DatabaseList"
        Dim tag As String = "DatabaseType"
        Dim jsonTypeSingle As String = "eDocArrangement2DatabaseConfig"
        Dim jsonTypeAll As String = "eDocArrangement2DatabaseAllConfig"
        Dim arrayKey As String = "databases"
        Dim displayName As String = "データベース"

        ' ValidateDatabaseImport sees the raw JSON before ImportItem; an exception it throws is
        ' mapped by the generic handler like an import failure.
        Dim dbValidator As Action(Of ConfigManagerClass, String) =
            Sub(mgr, js)
                mgr.ValidateDatabaseImport(js)
            End Sub

        Return HandleConfigGenericTarget(action, itemName, jsonFile, force, schemaPath,
                                         listName, tag, jsonTypeSingle, jsonTypeAll, arrayKey, displayName,
                                         dbValidator, Nothing, Nothing)

    End Function

    ' mailserver設定の処理
    Private Function HandleConfigMailServer(action As String,
                                            itemName As String,
                                            jsonFile As String,
                                            force As Boolean,
                                            schemaPath As String) As Integer
        ' No validator or post-processing hooks; mail server entries go through the generic
        ' handler unchanged.
        Dim listName As String = "MailServerList"
        Dim tag As String = "MailServerType"
        Dim jsonTypeSingle As String = "eDocArrangement2MailServerConfig"
        Dim jsonTypeAll As String = "eDocArrangement2MailServerAllConfig"
        Dim arrayKey As String = "mailservers"
        Dim displayName As String = "メールサーバー"

        Return HandleConfigGenericTarget(action, itemName, jsonFile, force, schemaPath,
                                         listName, tag, jsonTypeSingle, jsonTypeAll, arrayKey, displayName,
                                         Nothing, Nothing, Nothing)
    End Function

    ' seqno設定の処理
    Private Function HandleConfigSeqNo(action As String,
                                        itemName As String,
                                        jsonFile As String,
                                        force As Boolean,
                                        schemaPath As String) As Integer

        Dim listName As String = "SequentialNumberList"
        Dim tag As String = "SequentialNumberType"
        Dim jsonTypeSingle = "eDocArrangement2SeqNoConfig"
        Dim jsonTypeAll = "eDocArrangement2SeqNoAllConfig"
        Dim arrayKey = "seqnos"
        Dim displayName = "連番"

        ' インポート前検証: 共有パスの確認
        Dim seqnoValidator As Action(Of ConfigManagerClass, String) =
            Sub(mgr, js)
                ' ValidateSeqNoSharePath sees the raw JSON before ImportItem is called, so an
                ' exception here aborts the import before the entry is written.
                mgr.ValidateSeqNoSharePath(js)
            End Sub

        ' exportPostProcess: 処理なし
        Dim seqnoExportPostProcess As Action(Of ConfigManagerClass, String) =
            Sub(mgr, js)
            End Sub

        ' importPostProcess: 連番インポート後、共有ファイルをインポートする
        Dim seqnoImportPostProcess As Action(Of ConfigManagerClass, String) =
            Sub(mgr, nm)
                ' Receives the name the generic handler extracts from the JSON's first text
                ' property; the list and tag passed here are the same strings as listName and tag
                ' above.
                mgr.ImportSeqNoSharedFile("SequentialNumberList", "SequentialNumberType", nm)
            End Sub

        ' Sequential-number exports are additionally routed through ExportSeqNoWithSharedFile
        ' inside the generic handler, which selects them by the tag string.
        Return HandleConfigGenericTarget(action, itemName, jsonFile, force, schemaPath,
                                         listName, tag, jsonTypeSingle, jsonTypeAll, arrayKey, displayName,
                                         seqnoValidator, seqnoExportPostProcess, seqnoImportPostProcess)
    End Function

    ' schema設定の処理
    Private Function HandleConfigSchema(action As String,
                                        jsonFile As String) As Integer
        ' Needs no database: HandleConfig skips the Home check for this target, and export is not
        ' a write action.
        Select Case action
            Case "export"
                ' The schema comes from the embedded resource; an empty or absent one returns -10.
                Dim json = ConfigManagerClass.GetEmbeddedSchemaJson()
                If String.IsNullOrEmpty(json) Then
                    Console.WriteLine("埋め込みスキーマが見つかりません。")
                    Return -10
                End If
                If Not String.IsNullOrEmpty(jsonFile) Then
                    ' Written with Encoding.UTF8, which emits a byte order mark, unlike the other
                    ' exports; no completion message is printed.
                    System.IO.File.WriteAllText(jsonFile, json, System.Text.Encoding.UTF8)
                Else
                    Console.Write(json)
                End If
                Return 0
            Case Else
                Console.WriteLine("不明なschema操作: " & action)
                Console.WriteLine("有効な操作: export")
                Return -10
        End Select
    End Function

    ' schedule設定の処理
    Private Function HandleConfigSchedule(action As String,
                                          itemName As String,
                                          jsonFile As String,
                                          force As Boolean,
                                          schemaPath As String) As Integer
        ' Every action works on gConfigSchedule, which Main may have replaced from -scheduledb or
        ' -db.
        Select Case action
            Case "list"
                Try
                    Dim manager = New ConfigManagerClass(gConfigSchedule, Nothing)
                    ' An empty schedule list prints nothing and still returns 0.
                    Dim names = manager.ListSchedules()
                    For Each name In names
                        Console.WriteLine(name)
                    Next
                    Return 0
                Catch ex As Exception
                    Console.WriteLine("一覧取得エラー: " & ex.Message)
                    Return -10
                End Try

            Case "export"
                If String.IsNullOrEmpty(itemName) Then
                    Console.WriteLine("-name でスケジュール名を指定してください。")
                    Return -10
                End If
                Try
                    Dim manager = New ConfigManagerClass(gConfigSchedule, Nothing)
                    ' A schedule that cannot be found surfaces as ArgumentException and returns
                    ' -13.
                    Dim json = manager.ExportSchedule(itemName)
                    If String.IsNullOrEmpty(jsonFile) Then
                        Console.Write(json)
                    Else
                        System.IO.File.WriteAllText(jsonFile, json, New System.Text.UTF8Encoding(False))
                        Console.WriteLine("エクスポート完了: " & jsonFile)
                    End If
                    Return 0
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -13
                Catch ex As Exception
                    Console.WriteLine("エクスポートエラー: " & ex.Message)
                    Return -10
                End Try

            Case "export-all"
                Try
                    Dim manager = New ConfigManagerClass(gConfigSchedule, Nothing)
                    Dim json = manager.ExportAllSchedules()
                    If String.IsNullOrEmpty(jsonFile) Then
                        Console.Write(json)
                    Else
                        System.IO.File.WriteAllText(jsonFile, json, New System.Text.UTF8Encoding(False))
                        Console.WriteLine("エクスポート完了: " & jsonFile)
                    End If
                    Return 0
                Catch ex As Exception
                    Console.WriteLine("エクスポートエラー: " & ex.Message)
                    Return -10
                End Try

            Case "import"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Try
                    If Not System.IO.File.Exists(jsonFile) Then
                        Console.WriteLine("JSONファイルが見つかりません: " & jsonFile)
                        Return -11
                    End If
                    Dim json = System.IO.File.ReadAllText(jsonFile, System.Text.Encoding.UTF8)
                    Dim manager = New ConfigManagerClass(gConfigSchedule, schemaPath)
                    ' When -schema is empty or names a file that does not exist,
                    ' LoadScheduleSchema supplies the schema instead; unlike the settings imports,
                    ' an unknown -schema path is not an error here.
                    If String.IsNullOrEmpty(schemaPath) OrElse Not System.IO.File.Exists(schemaPath) Then
                        manager.LoadScheduleSchema()
                    End If
                    ' ArgumentException returns -12 and is printed without the JSON error prefix;
                    ' InvalidOperationException returns -14.
                    manager.ImportSchedule(json, force)
                    Console.WriteLine("インポート完了: スケジュール設定")
                    gConfigSchedule.CloseTemporarily()
                    Return 0
                Catch ex As InvalidOperationException
                    Console.WriteLine(ex.Message)
                    Return -14
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -12
                Catch ex As Exception
                    Console.WriteLine("インポートエラー: " & ex.Message)
                    Return -12
                End Try

            Case "import-all"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Try
                    If Not System.IO.File.Exists(jsonFile) Then
                        Console.WriteLine("JSONファイルが見つかりません: " & jsonFile)
                        Return -11
                    End If
                    Dim json = System.IO.File.ReadAllText(jsonFile, System.Text.Encoding.UTF8)
                    Dim manager = New ConfigManagerClass(gConfigSchedule, schemaPath)
                    If String.IsNullOrEmpty(schemaPath) OrElse Not System.IO.File.Exists(schemaPath) Then
                        manager.LoadScheduleSchema()
                    End If
                    ' No completion message is printed on success, unlike the single import.
                    manager.ImportAllSchedules(json, force)
                    gConfigSchedule.CloseTemporarily()
                    Return 0
                Catch ex As InvalidOperationException
                    Console.WriteLine(ex.Message)
                    Return -14
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -12
                Catch ex As Exception
                    Console.WriteLine("インポートエラー: " & ex.Message)
                    Return -12
                End Try

            Case "remove"
                If String.IsNullOrEmpty(itemName) Then
                    Console.WriteLine("-name でスケジュール名を指定してください。")
                    Return -10
                End If
                Try
                    Dim manager = New ConfigManagerClass(gConfigSchedule, Nothing)
                    manager.RemoveSchedule(itemName)
                    Console.WriteLine("削除完了: " & itemName)
                    gConfigSchedule.CloseTemporarily()
                    Return 0
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -13
                Catch ex As Exception
                    Console.WriteLine("削除エラー: " & ex.Message)
                    Return -10
                End Try

            Case "remove-all"
                Try
                    Dim manager = New ConfigManagerClass(gConfigSchedule, Nothing)
                    manager.RemoveAllSchedules()
                    Console.WriteLine("全スケジュール設定を削除しました")
                    gConfigSchedule.CloseTemporarily()
                    Return 0
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -13
                Catch ex As Exception
                    Console.WriteLine("削除エラー: " & ex.Message)
                    Return -10
                End Try

            Case Else
                Console.WriteLine("不明なschedule操作: " & action)
                Console.WriteLine("有効な操作: list, export, export-all, import, import-all, remove, remove-all")
                Return -10
        End Select
    End Function

    ' NOTE: database / mailserver / seqno で共用する汎用ハンドラ。
    ' exportPostProcess: 単発エクスポート後の追加処理（Nothing の場合はスキップ）
    ' importPostProcess: 単発インポート後の追加処理（Nothing の場合はスキップ）
    Private Function HandleConfigGenericTarget(action As String,
                                                itemName As String,
                                                jsonFile As String,
                                                force As Boolean,
                                                schemaPath As String,
                                                listName As String,
                                                tag As String,
                                                jsonTypeSingle As String,
                                                jsonTypeAll As String,
                                                arrayKey As String,
                                                displayName As String,
                                                importValidator As Action(Of ConfigManagerClass, String),
                                                exportPostProcess As Action(Of ConfigManagerClass, String),
                                                importPostProcess As Action(Of ConfigManagerClass, String)) As Integer
        ' Shared handler for database, mailserver and seqno; every action uses gConfig and selects
        ' entries by listName and tag, with the same switch requirements and code mapping as the
        ' batch actions.
        Select Case action
            Case "list"
                Try
                    Dim manager = New ConfigManagerClass(gConfig, Nothing)
                    ' Names are printed one per line; an empty list prints nothing.
                    Dim names = manager.ListItems(listName, tag)
                    For Each name In names
                        Console.WriteLine(name)
                    Next
                    Return 0
                Catch ex As Exception
                    Console.WriteLine("一覧取得エラー: " & ex.Message)
                    Return -10
                End Try

            Case "export"
                If String.IsNullOrEmpty(itemName) Then
                    Console.WriteLine("-name で" & displayName & "名を指定してください。")
                    Return -10
                End If
                Try
                    Dim manager = New ConfigManagerClass(gConfig, Nothing)
                    Dim json = manager.ExportItem(listName, tag, itemName, jsonTypeSingle)
                    ' Sequential-number exports are recognised by the tag string and passed
                    ' through ExportSeqNoWithSharedFile before output.
                    If tag = "SequentialNumberType" Then
                        json = manager.ExportSeqNoWithSharedFile(json)
                    End If
                    If String.IsNullOrEmpty(jsonFile) Then
                        Console.Write(json)
                    Else
                        System.IO.File.WriteAllText(jsonFile, json, New System.Text.UTF8Encoding(False))
                        Console.WriteLine("エクスポート完了: " & jsonFile)
                    End If

                    Return 0
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -13
                Catch ex As Exception
                    Console.WriteLine("エクスポートエラー: " & ex.Message)
                    Return -10
                End Try

            Case "export-all"
                Try
                    Dim manager = New ConfigManagerClass(gConfig, Nothing)
                    Dim json = manager.ExportAllItems(listName, tag, jsonTypeAll, arrayKey)
                    If String.IsNullOrEmpty(jsonFile) Then
                        Console.Write(json)
                    Else
                        System.IO.File.WriteAllText(jsonFile, json, New System.Text.UTF8Encoding(False))
                        Console.WriteLine("エクスポート完了: " & jsonFile)
                    End If
                    Return 0
                Catch ex As Exception
                    Console.WriteLine("エクスポートエラー: " & ex.Message)
                    Return -10
                End Try

            Case "import"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Try
                    If Not System.IO.File.Exists(jsonFile) Then
                        Console.WriteLine("JSONファイルが見つかりません: " & jsonFile)
                        Return -11
                    End If
                    Dim json = System.IO.File.ReadAllText(jsonFile, System.Text.Encoding.UTF8)
                    Dim manager = New ConfigManagerClass(gConfig, schemaPath)
                    If importValidator IsNot Nothing Then
                        ' The validator runs after the file is read and before ImportItem, so a
                        ' validation exception aborts before the entry is imported.
                        importValidator(manager, json)
                    End If
                    manager.ImportItem(listName, tag, json, jsonTypeSingle, force)
                    ' importPostProcess が指定されている場合のみ、取り込んだ名前をラムダに渡す
                    If importPostProcess IsNot Nothing Then
                        ' JSONから名前を取得して後処理に渡す
                        Dim nameMatch = System.Text.RegularExpressions.Regex.Match(json, """text""\s*:\s*""([^""]+)""")
                        If nameMatch.Success Then
                            Dim importedName = nameMatch.Groups(1).Value
                            importPostProcess(manager, importedName)
                        End If
                    End If
                    Console.WriteLine("インポート完了: " & displayName)
                    gConfig.CloseTemporarily()
                    Return 0
                Catch ex As InvalidOperationException
                    Console.WriteLine(ex.Message)
                    Return -14
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -12
                Catch ex As Exception
                    Console.WriteLine("インポートエラー: " & ex.Message)
                    Return -12
                End Try

            Case "import-all"
                If String.IsNullOrEmpty(jsonFile) Then
                    Console.WriteLine("-json でJSONファイルを指定してください。")
                    Return -10
                End If
                Try
                    If Not System.IO.File.Exists(jsonFile) Then
                        Console.WriteLine("JSONファイルが見つかりません: " & jsonFile)
                        Return -11
                    End If
                    Dim json = System.IO.File.ReadAllText(jsonFile, System.Text.Encoding.UTF8)
                    Dim manager = New ConfigManagerClass(gConfig, schemaPath)
                    ' ImportAllItems receives arrayKey to find the array of entries; neither the
                    ' validator nor the post-process is applied on this path.
                    manager.ImportAllItems(listName, tag, json, jsonTypeAll, arrayKey, force)
                    gConfig.CloseTemporarily()
                    Return 0
                Catch ex As InvalidOperationException
                    Console.WriteLine(ex.Message)
                    Return -14
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -12
                Catch ex As Exception
                    Console.WriteLine("インポートエラー: " & ex.Message)
                    Return -12
                End Try

            Case "remove"
                If String.IsNullOrEmpty(itemName) Then
                    Console.WriteLine("-name で" & displayName & "名を指定してください。")
                    Return -10
                End If
                Try
                    Dim manager = New ConfigManagerClass(gConfig, Nothing)
                    ' An entry that cannot be removed by name surfaces as ArgumentException and
                    ' returns -13.
                    manager.RemoveItem(listName, tag, itemName)
                    Console.WriteLine("削除完了: " & itemName)
                    gConfig.CloseTemporarily()
                    Return 0
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -13
                Catch ex As Exception
                    Console.WriteLine("削除エラー: " & ex.Message)
                    Return -10
                End Try

            Case "remove-all"
                Try
                    Dim manager = New ConfigManagerClass(gConfig, Nothing)
                    manager.RemoveAllItems(listName, tag)
                    Console.WriteLine(displayName & "を全て削除しました")
                    gConfig.CloseTemporarily()
                    Return 0
                Catch ex As ArgumentException
                    Console.WriteLine(ex.Message)
                    Return -13
                Catch ex As Exception
                    Console.WriteLine("削除エラー: " & ex.Message)
                    Return -10
                End Try

            Case Else
                Console.WriteLine("不明な" & displayName & "操作: " & action)
                Console.WriteLine("有効な操作: list, export, export-all, import, import-all, remove, remove-all")
                Return -10
        End Select
    End Function

    ''' <summary>
    ''' Raised by the MessageControlClass assigned in Main; only messages for the Console control
    ''' are printed, each prefixed by the current time down to hundredths of a second and the
    ''' registered name, so a normal message reads as the time, 正常, then the text.
    ''' </summary>
    Private Sub mMsg_eMessageOut(vName As String, vContorlName As String, vMessage As String) Handles mMsg.eMessageOut
        If vContorlName = "Console" Then
            Console.WriteLine(Format(Now(), "yyyy/MM/dd HH:mm:ss ff") & " " & vName & " " & vMessage)
        End If
    End Sub

End Module
