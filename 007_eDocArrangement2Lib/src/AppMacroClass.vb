' Runs the application-level macros. A table of reserved words maps each macro name to a shared
' wrapper that builds a MacroMethod_ object and runs it against this instance. The constructor
' gives that table to the string tokenizer after dropping any word whose dependency is missing:
' data manager, file list, executor, user data or batch name. Macro dispatch tries the basic,
' user-data, Dw, Excel and Pdf helpers in turn, then the inherited handler, and gives the call
' text back when none claims it. ParseMacro expands nested text in a child instance that inherits
' the file-loop context stack, and ExecuteFileLoop drives LOOP_FILE through SQLite work tables
' keyed by nesting depth.
Imports System.Data.OleDb
Imports System.IO
Imports BelvoRo.Printing
Imports BelvoRo.Text
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports BelvoRo.Data
Imports BelvoRo.Data.SqlClient
Imports eDocQRUty2Lib

''' <summary>
''' Inherits BaseMacroClass. The shared word tables below serve every instance. Each instance holds
''' its own dependencies, its file-loop context stack and the sub-macro helpers it created in the
''' constructor.
''' </summary>
Public Class AppMacroClass
    Inherits BaseMacroClass

    ''' <summary>
    ''' WM_CLOSE定数
    ''' </summary>
    Public Const WM_CLOSE As Integer = &H10

    ''' <summary>
    ''' SendMessageインターフェース
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <param name="wMsg"></param>
    ''' <param name="wParam"></param>
    ''' <param name="lParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (
            ByVal hwnd As Integer,
            ByVal wMsg As Integer,
            ByVal wParam As Integer,
            ByRef lParam As String) As Integer

#Region "Reserved Word"

#Region "Fields(8)"

    ''' <summary>
    ''' Supplies named readers, transactions, split-page data and sequence state. When it is
    ''' Nothing, the constructor withdraws every word listed in mUsingDataManagerMacros, and
    ''' ExecuteFileLoop skips its split-page cleanup.
    ''' </summary>
    Private mDataManager As AppDataManagerClass
    ''' <summary>
    ''' Owns the SQL connection that holds the FileList, FileListAfterEdit and FileListGroup tables
    ''' used by ExecuteFileLoop. LOOP_FILE refuses to run without it.
    ''' </summary>
    Private mFileList As AppFileListClass
    ''' <summary>
    ''' Source of Config, the Cancel and FileLoopCancel flags, LoopFileProcStack, error-message
    ''' formatting and the current process object. Its presence also enables the Dw, Excel and Pdf
    ''' helpers.
    ''' </summary>
    Private mAppExec As AppExecClass
    ''' <summary>
    ''' Read only in the constructor, to decide whether the user-data words and the
    ''' UserDataMacroClass helper exist. Later reads of user data go through mUserDataMacro.UserData
    ''' instead.
    ''' </summary>
    Private mUserData As DataClass
    ''' <summary>
    ''' Taken from aConfig, but replaced by mAppExec.Config whenever an executor is given, so
    ''' aConfig is used only by instances built without one.
    ''' </summary>
    Private mConfig As TreeDBClass
    ''' <summary>
    ''' The thread at the global-data list path inside mConfig, created on demand. It stays Nothing
    ''' when no configuration is available.
    ''' </summary>
    Private mGlobalData As TreeDBClass
#End Region

    ''' <summary>
    ''' Delegate bound to this instance's two-argument Macro. A parser built with it, as ParseMacro
    ''' does for its child, sends every macro call back into that instance's dispatch chain.
    ''' </summary>
    Private mpMacro As New ParseOfeDocArrangementClass.Macro(AddressOf Macro)

    ''' <summary>
    ''' ファイル繰り返し情報を管理するスタック
    ''' </summary>
    Private mFileLoopContextStack As New Stack(Of FileLoopContext)

    ''' <summary>
    ''' FileLoopContextStackへのアクセス
    ''' </summary>
    Public ReadOnly Property FileLoopContextStack As Stack(Of FileLoopContext)
        Get
            ' Returns the live stack itself, so callers that push or pop through this property
            ' change the contexts that later lookups and child parsers see.
            Return mFileLoopContextStack
        End Get
    End Property

    ''' <summary>
    ''' Backing value for ErrorMessage. Every write through the property is copied into
    ''' ModuleMain.gErrorMessage as well.
    ''' </summary>
    Private mErrorMessage As String

    'マクロのインスタンス生成
    Private mBasicMacro As BasicMacroClass
    ''' <summary>
    ''' Created only when user data was supplied. UserData, ParseMacro and ExecuteFileLoop all read
    ''' through it, so they depend on that condition.
    ''' </summary>
    Private mUserDataMacro As UserDataMacroClass
    ''' <summary>
    ''' mDwMacro, mExcelMacro and mPdfMacro are created only when an executor exists. Each receives
    ''' this instance, so their macros reach the same dependencies.
    ''' </summary>
    Private mDwMacro As DwMacroClass
    Private mExcelMacro As ExcelMacroClass
    Private mPdfMacro As PdfMacroClass

    ''' <summary>
    ''' A blank or whitespace-only batch name withdraws GET from the tokenizer's reserved words.
    ''' </summary>
    Private mBatchName As String = ""

    ''' <summary>
    ''' バッチ処理名へのアクセス
    ''' </summary>
    Public ReadOnly Property BatchName As String
        Get
            Return mBatchName
        End Get
    End Property

    ''' <summary>
    ''' Passed unchanged to every child instance that ParseMacro creates, so nested expansion sees
    ''' the same option text.
    ''' </summary>
    Private mOptionString As String

    Public ReadOnly Property OptionString As String
        Get
            Return mOptionString
        End Get
    End Property

    ''' <summary>
    ''' データ管理クラスへのアクセス
    ''' </summary>
    Public ReadOnly Property UserDataMacro() As UserDataMacroClass
        Get
            ' Nothing when the instance was built without user data.
            Return (mUserDataMacro)
        End Get
    End Property
    Public ReadOnly Property UserData() As DataClass
        Get
            ' Throws NullReferenceException on an instance built without user data, because
            ' mUserDataMacro is then Nothing.
            Return (mUserDataMacro.UserData)
        End Get
    End Property

    ''' <summary>
    ''' 予約語へのアクセス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))
        Get
            ' Exposes the shared, unfiltered table. Words the constructor withdrew for missing
            ' dependencies still appear here.
            Return (mReservedWord)
        End Get
    End Property

    ''' <summary>
    ''' エラーメッセージ
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return (mErrorMessage)
        End Get
        Set(ByVal Value As String)
            mErrorMessage = Value
            ' The global copy holds whichever instance wrote last, including child instances
            ' created by ParseMacro.
            ModuleMain.gErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' マクロのイベント
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property pMacro() As ParseOfeDocArrangementClass.Macro
        Get
            Return (mpMacro)
        End Get
    End Property

    ''' <summary>
    ''' データ管理クラスへのアクセス
    ''' </summary>
    Public ReadOnly Property DataManager() As AppDataManagerClass
        Get
            Return (mDataManager)
        End Get
    End Property

    ''' <summary>
    ''' ファイルリストへのアクセス
    ''' </summary>
    Public Property FileList() As AppFileListClass
        Get
            Return (mFileList)
        End Get
        Set(ByVal Value As AppFileListClass)
            ' Replacing the file list later does not redo the reserved-word filtering, which
            ' looked only at the file list passed to the constructor.
            mFileList = Value
        End Set
    End Property

    ''' <summary>
    ''' アプリケーション実行クラスへのアクセス
    ''' </summary>
    Public ReadOnly Property AppExec() As AppExecClass
        Get
            Return (mAppExec)
        End Get
    End Property

    ''' <summary>
    ''' 設定情報へのアクセス
    ''' </summary>
    Public ReadOnly Property Config() As TreeDBClass
        Get
            Return (mConfig)
        End Get
    End Property

    Public ReadOnly Property GlobalData() As TreeDBClass
        Get
            Return (mGlobalData)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' 予約語とマクロプロシジャの対応
    ''' </summary>
    Private Shared mReservedWord As New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) From {
                  {"SPLIT", AddressOf _Split},
                  {"JOIN", AddressOf _Join},
                  {"GET", AddressOf _Get},
                  {"GET_GLOBAL_DATA", AddressOf GetGlobalData},
                  {"GET_G", AddressOf GetGlobalData},
                  {"GET_LOCAL_DATA", AddressOf GetLocalData},
                  {"GET_L", AddressOf GetLocalData},
                  {"GET_FOLDER_DATA", AddressOf GetFolderData},
                  {"GET_F", AddressOf GetFolderData},
                  {"GET_LINE", AddressOf GetLine},
                  {"GET_FIELD_VALUE", AddressOf GetFieldValue},
                  {"SET_FIELD_VALUE", AddressOf SetFieldValue},
                  {"GET_FIELD_VALUES_IN_CSV", AddressOf GetFieldValuesInCsv},
                  {"GET_FIELD_VALUES_IN_TSV", AddressOf GetFieldValuesInTsv},
                  {"GET_FIELD_VALUES_IN_SV", AddressOf GetFieldValuesInSv},
                  {"GET_FIELD_VALUES_IN_SQL_VALUES", AddressOf GetFieldValuesInSqlValues},
                  {"GET_FIELD_VALUE_BY_NAME", AddressOf GetFieldValueByName},
                  {"GET_FIELD_VALUES_IN_CSV_BY_NAME", AddressOf GetFieldValuesInCsvByName},
                  {"GET_FIELD_VALUES_IN_TSV_BY_NAME", AddressOf GetFieldValuesInTsvByName},
                  {"GET_FIELD_VALUES_IN_SV_BY_NAME", AddressOf GetFieldValuesInSvByName},
                  {"GET_FIELD_VALUES_IN_SQL_VALUES_BY_NAME", AddressOf GetFieldValuesInSqlValuesByName},
                  {"GET_RECORD", AddressOf GetRecord},
                  {"GET_ERROR_MESSAGE", AddressOf GetErrorMessage},
                  {"BEGIN_TRANSACTION", AddressOf BeginTransaction},
                  {"COMMIT", AddressOf Commit},
                  {"ROLLBACK", AddressOf Rollback},
                  {"GET_COMMAND_OUTPUT", AddressOf GetCommandOutput},
                  {"GET_SPLIT_DATA", AddressOf GetSplitData},
                  {"SET_SPLIT_DATA", AddressOf SetSplitData},
                  {"LOCK", AddressOf Lock_},
                  {"UNLOCK", AddressOf UnLock_},
                  {"SLEEP", AddressOf Sleep},
                  {"SEND_MAIL", AddressOf SendMail},
                  {"SEND_MESSAGE", AddressOf SendMessage},
                  {"GET_PROCESS_ID", AddressOf GetProcessId},
                  {"GET_PROCESS_INFO", AddressOf GetProcessInfo},
                  {"KILL_PROCESS", AddressOf KillProcess},
                  {"DOWNLOAD_DATA", AddressOf DownloadData},
                  {"DOWNLOAD_FILE", AddressOf DownloadFile},
                  {"READ_FILE", AddressOf ReadFile},
                  {"READ_CSV_FILE", AddressOf ReadCsvFile},
                  {"BUSINESS_DATE", AddressOf BusinessDate},
                  {"CALENDAR_JP", AddressOf CalendarJp},
                  {"REMOVE_CONTROL_CHAR", AddressOf RemoveControlCharacter},
                  {"GET_ANY_FILE", AddressOf GetAnyFile},
                  {"REGEX_MATCH", AddressOf RegexMatch},
                  {"GET_SEQ_NO_AND_COUNT_UP", AddressOf GetSeqNoAndCountUp},
                  {"GET_LAST_SEQ_NO", AddressOf GetLastSeqNo},
                  {"EXISTS_SEQ_NO_SETTING", AddressOf ExistsSeqNoSetting},
                  {"GET_SEQ_NO_LAST_RESET_DATE", AddressOf GetSeqNoLastResetDate},
                  {"RESET_SEQ_NO", AddressOf ResetSeqNo},
                  {"CREATE_SEQ_NO_SETTING", AddressOf CreateSeqNoSetting},
                  {"DELETE_SEQ_NO_SETTING", AddressOf DeleteSeqNoSetting},
                  {"SET_SEQ_NO_SETTING_FILE", AddressOf SetSeqNoSettingFile},
                  {"GET_SEQ_NO_SETTING_LIST", AddressOf GetSeqNoSettingList},
                  {"GET_SEQ_NO_SETTING", AddressOf GetSeqNoSetting},
                  {"START_DATE", AddressOf StartDate},
                  {"SET_START_DATE", AddressOf SetStartDate},
                  {"LOAD_MACRO", AddressOf LoadMacro},
                  {"COMMAND", AddressOf Command_},
                  {"SEARCH_FILE", AddressOf SearchFile},
                  {"SEARCH_JUNCTION", AddressOf SearchJunction},
                  {"WRITE_FILE", AddressOf WriteFile},
                  {"WRITE_CSV_FILE", AddressOf WriteCsvFile},
                  {"STR_CONV_BY_USER_DATA", AddressOf StrConvByUserData},
                  {"SEND_KEYS", AddressOf _SendKeys},
                  {"SET_FOREGROUND_WINDOW", AddressOf SetForegroundWindow},
                  {"PRINTER_IS_ENABLED", AddressOf PrinterIsEnabled},
                  {"GET_SETTING_FOLDER_PATH", AddressOf GetSettingFolderPath},
                  {"GET_USER_NAME", AddressOf GetUserName},
                  {"PARSE_MACRO", AddressOf ParseMacro},
                  {"CHECK_FILE_OPEN", AddressOf CheckFileOpen},
                  {"PRINT_DOCUMENT", AddressOf PrintDocument},
                  {"WRITE_LOG", AddressOf WriteLog},
                  {"WRITE_ERROR_LOG", AddressOf WriteErrorLog},
                  {"AI_ANALYZE_IMAGE", AddressOf AiAnalyzeImage},
                  {"AI_ANALYZE_IMAGE_ASYNC", AddressOf AiAnalyzeImageAsync},
                  {"AI_ANALYZE_IMAGES", AddressOf AiAnalyzeImages},
                  {"AI_ANALYZE_IMAGES_ASYNC", AddressOf AiAnalyzeImagesAsync},
                  {"AI_HEALTH", AddressOf AiHealth}
                }


    ''' <summary>
    ''' エスケープが必要な予約語
    ''' </summary>
    Private Shared mReservedEscapeWord As New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) From {
                {"SET_LOG_FORMAT", AddressOf SetLogFormat},
                {"TRY_CATCH", AddressOf TryCatch}
                }

    ''' <summary>
    ''' データマネージャーを使用する予約語
    ''' </summary>
    Private Shared mUsingDataManagerMacros As New HashSet(Of String)() From
        {
            "GET",
            "GET_LINE",
            "GET_FIELD_VALUE",
            "SET_FIELD_VALUE",
            "GET_FIELD_VALUES_IN_SQL_VALUES",
            "GET_FIELD_VALUE_BY_NAME",
            "GET_FIELD_VALUES_IN_CSV_BY_NAME",
            "GET_FIELD_VALUES_IN_TSV_BY_NAME",
            "GET_FIELD_VALUES_IN_SV_BY_NAME",
            "GET_FIELD_VALUES_IN_SQL_VALUES_BY_NAME",
            "GET_RECORD",
            "BEGIN_TRANSACTION",
            "COMMIT",
            "ROLLBACK",
            "GET_COMMAND_OUTPUT",
            "GET_SPLIT_DATA",
            "SET_SPLIT_DATA",
            "LOCK",
            "UNLOCK",
            "SEND_MESSAGE",
            "GET_PROCESS_INFO",
            "KILL_PROCESS",
            "GET_SEQ_NO_AND_COUNT_UP",
            "GET_LAST_SEQ_NO",
            "START_DATE"
        }

    ''' <summary>
    ''' ファイルリストを使用する予約語
    ''' </summary>
    Private Shared mUsingFileListMacros As New HashSet(Of String)() From
        {
            "GET"
        }

    ''' <summary>
    ''' アプリケーション実行を使用する予約語
    ''' </summary>
    Private Shared mUsingAppExecMacros As New HashSet(Of String)() From
        {
            "GET",
            "GET_LOCAL_DATA",
            "GET_L",
            "GET_FOLDER_DATA",
            "GET_F",
            "GET_RECORD",
            "LOCK",
            "SLEEP",
            "SEND_KEYS"
        }

    ''' <summary>
    ''' ユーザーデータを使用する予約語
    ''' </summary>
    Private Shared mUsingUserDataMacros As New HashSet(Of String)() From
        {
            "SPLIT",
            "JOIN",
            "SEND_MAIL",
            "DOWNLOAD_DATA",
            "DOWNLOAD_FILE",
            "READ_FILE",
            "READ_CSV_FILE",
            "BUSINESS_DATE",
            "CALENDAR_JP",
            "REGEX_MATCH",
            "CREATE_SEQ_NO_SETTING",
            "SET_USER_DATA",
            "AI_ANALYZE_IMAGE",
            "AI_ANALYZE_IMAGE_ASYNC",
            "AI_ANALYZE_IMAGES",
            "AI_ANALYZE_IMAGES_ASYNC"
        }

    ''' <summary>
    ''' メイン画面のバッチ名使用する予約語
    ''' </summary>
    Private Shared mUsingBatchNameMacros As New HashSet(Of String)() From
        {
            "GET"
        }

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aStringTokens"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal aStringTokens As StringTokenizerOfeDocArrangementClass, ByVal aMsg As MessageControlClass, ByVal aServiceMode As Boolean, ByVal aAppExec As AppExecClass, ByVal aDataManager As AppDataManagerClass, ByVal aFileList As AppFileListClass, ByVal aUserData As DataClass, ByVal aBatchName As String, Optional ByVal aOptionString As String = "", Optional ByVal aConfig As TreeDBClass = Nothing)
        ' The base constructor receives the full shared tables before any filtering below takes
        ' place.
        MyBase.New(aStringTokens, aMsg, aServiceMode, mReservedWord, mReservedEscapeWord)
        mAppExec = aAppExec
        mDataManager = aDataManager
        mFileList = aFileList
        mUserData = aUserData
        mBatchName = aBatchName
        mOptionString = aOptionString
        mConfig = aConfig
        ' When an executor is supplied, its Config overrides aConfig, so the two can never
        ' disagree on an instance built with an executor.
        If mAppExec IsNot Nothing Then
            mConfig = mAppExec.Config
        End If

        If mConfig IsNot Nothing Then
            ' Path of the global-data list in the configuration tree. The thread is created if
            ' missing, so GlobalData is non-null whenever a configuration exists.
            Dim lGlobalDataList As String = "\Home\HomeType\livGlobalDataList\ListViewItem\"
            If Not mConfig.ExistsOfPath(lGlobalDataList) Then
                mConfig.CreateThreadOfPath(lGlobalDataList)
            End If
            mGlobalData = mConfig.ThreadOfPath(lGlobalDataList)
        End If

        ' Works on a copy, so removals for missing dependencies stay local to this instance. The
        ' shared mReservedWord, which other instances and the escape-mode list still use, keeps
        ' every entry.
        Dim lReservedWord = New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))(mReservedWord)
        ' Each block withdraws the words whose wrappers need an absent dependency. With no data
        ' manager, for example, GET, COMMIT and START_DATE are dropped, while GET_PROCESS_ID stays
        ' because it is not in that set. ContainsKey guards against words that an earlier block
        ' already removed: GET appears in four of the sets.
        If mDataManager Is Nothing Then
            For Each lMacroName As String In mUsingDataManagerMacros
                If lReservedWord.ContainsKey(lMacroName) Then
                    lReservedWord.Remove(lMacroName)
                End If
            Next
        End If
        If mFileList Is Nothing Then
            For Each lMacroName As String In mUsingFileListMacros
                If lReservedWord.ContainsKey(lMacroName) Then
                    lReservedWord.Remove(lMacroName)
                End If
            Next
        End If
        If mAppExec Is Nothing Then
            For Each lMacroName As String In mUsingAppExecMacros
                If lReservedWord.ContainsKey(lMacroName) Then
                    lReservedWord.Remove(lMacroName)
                End If
            Next
        End If
        If mUserData Is Nothing Then
            For Each lMacroName As String In mUsingUserDataMacros
                If lReservedWord.ContainsKey(lMacroName) Then
                    lReservedWord.Remove(lMacroName)
                End If
            Next
        End If
        ' Only GET depends on the batch name. GET therefore needs a data manager, a file list, an
        ' executor and a non-blank batch name all at once.
        If String.IsNullOrWhiteSpace(mBatchName) Then
            For Each lMacroName As String In mUsingBatchNameMacros
                If lReservedWord.ContainsKey(lMacroName) Then
                    lReservedWord.Remove(lMacroName)
                End If
            Next
        End If

        ' The filtered copy becomes one of the tokenizer's reserved-word tables, while the escape
        ' words are registered whole.
        mStringTokenizer.ReservedWordList.Add(lReservedWord)
        mStringTokenizer.ReservedEscapeWordList.Add(mReservedEscapeWord)
        ' The list used while escaping receives the unfiltered shared table plus the escape table,
        ' not the filtered copy built above.
        mStringTokenizer.ReservedWordListWhenEscape.AddRange(New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))() {mReservedWord, mReservedEscapeWord})

        ' BasicMacroClass is always created and is the first handler Macro tries.
        mBasicMacro = New BasicMacroClass(aStringTokens, aMsg, aServiceMode)
        If mUserData IsNot Nothing Then
            mUserDataMacro = New UserDataMacroClass(aStringTokens, aMsg, aServiceMode, aUserData)
        End If
        If mAppExec IsNot Nothing Then
            mDwMacro = New DwMacroClass(aStringTokens, aMsg, aServiceMode, Me)
            mExcelMacro = New ExcelMacroClass(aStringTokens, aMsg, aServiceMode, Me)
            mPdfMacro = New PdfMacroClass(aStringTokens, aMsg, aServiceMode, Me)
        End If
    End Sub

    ''' <summary>
    ''' マクロの入り口
    ''' </summary>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Macro(ByVal aMacroName As String, ByVal aArg As List(Of String)) As String

        ' Asks each helper in a fixed order and returns the first result whose Macro reports a
        ' match. Because BasicMacroClass is asked first, a name it handles never reaches the later
        ' helpers. Absent helpers are skipped by the IsNot Nothing tests.
        Dim lResult As String = ""
        If (mBasicMacro.Macro(aMacroName, aArg, lResult)) Then Return (lResult)
        If (mUserDataMacro IsNot Nothing AndAlso mUserDataMacro.Macro(aMacroName, aArg, lResult)) Then Return (lResult)
        If (mDwMacro IsNot Nothing AndAlso mDwMacro.Macro(aMacroName, aArg, lResult)) Then Return (lResult)
        If (mExcelMacro IsNot Nothing AndAlso mExcelMacro.Macro(aMacroName, aArg, lResult)) Then Return (lResult)
        If (mPdfMacro IsNot Nothing AndAlso mPdfMacro.Macro(aMacroName, aArg, lResult)) Then Return (lResult)
        ' Calls the inherited three-argument overload rather than this two-argument function, so
        ' this line does not recurse.
        If (Macro(aMacroName, aArg, lResult)) Then Return (lResult)

        ' When nothing claims the name, the call is rebuilt as text and left unexpanded. For
        ' example, name FOO with arguments 1 and 2 gives {%FOO(1,2)}.
        Return ("{%" & aMacroName & "(" & Join(aArg.ToArray, ",") & ")}")
    End Function

    ''' <summary>
    ''' _Splitマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function _Split(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' Each wrapper builds a fresh MacroMethod_ object per call, passing this instance and the
        ' name used, so no per-macro state survives between calls. SPLIT is withdrawn when no user
        ' data was supplied.
        Dim lMacroMethod As New MacroMethod_Split(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' _Joinマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function _Join(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' JOIN is withdrawn together with SPLIT when no user data was supplied.
        Dim lMacroMethod As New MacroMethod_Join(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function
    ''' <summary>
    ''' _Getマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function _Get(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET is registered only when the data manager, file list and executor are all present and
        ' the batch name is non-blank.
        Dim lMacroMethod As New MacroMethod_Get(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetGlobalDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetGlobalData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' Reached under both GET_GLOBAL_DATA and GET_G. Neither name is gated, although GlobalData
        ' is Nothing on an instance without a configuration.
        Dim lMacroMethod As New MacroMethod_GetGlobalData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetLocalDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetLocalData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' Reached under GET_LOCAL_DATA and GET_L, and both names are withdrawn when there is no
        ' executor.
        Dim lMacroMethod As New MacroMethod_GetLocalData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFolderDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFolderData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' Reached under GET_FOLDER_DATA and GET_F, and both names are withdrawn when there is no
        ' executor.
        Dim lMacroMethod As New MacroMethod_GetFolderData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetLineマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetLine(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_LINE needs the data manager and is withdrawn without it.
        Dim lMacroMethod As New MacroMethod_GetLine(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValueマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValue(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_FIELD_VALUE needs the data manager and is withdrawn without it.
        Dim lMacroMethod As New MacroMethod_GetFieldValue(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SetFieldValueマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SetFieldValue(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' SET_FIELD_VALUE needs the data manager and is withdrawn without it.
        Dim lMacroMethod As New MacroMethod_SetFieldValue(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInCsvマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInCsv(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' The CSV, TSV and SV variants that select by column number are in no dependency set, so
        ' they stay registered on every instance.
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInCsv(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInTsvマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInTsv(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInTsv(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInSvマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInSv(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInSv(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInSqlValuesマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInSqlValues(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' The SQL_VALUES variant by column number is in mUsingDataManagerMacros, unlike its CSV,
        ' TSV and SV siblings.
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInSqlValues(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValueByNameマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValueByName(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' All of the by-name field words are withdrawn when there is no data manager.
        Dim lMacroMethod As New MacroMethod_GetFieldValueByName(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInCsvByNameマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInCsvByName(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInCsvByName(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInTsvByNameマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInTsvByName(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInTsvByName(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInSvByNameマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInSvByName(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInSvByName(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetFieldValuesInSqlValuesByNameマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFieldValuesInSqlValuesByName(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetFieldValuesInSqlValuesByName(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetRecordマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetRecord(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_RECORD needs both the data manager and the executor.
        Dim lMacroMethod As New MacroMethod_GetRecord(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetErrorMessageマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetErrorMessage(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_ERROR_MESSAGE is not gated and stays available on every instance.
        Dim lMacroMethod As New MacroMethod_GetErrorMessage(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' BeginTransactionマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function BeginTransaction(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' BEGIN_TRANSACTION, COMMIT and ROLLBACK are all in mUsingDataManagerMacros, so a missing
        ' data manager withdraws the three together.
        Dim lMacroMethod As New MacroMethod_BeginTransaction(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' Commitマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Commit(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_Commit(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' Rollbackマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Rollback(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_Rollback(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetCommandOutputマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetCommandOutput(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_COMMAND_OUTPUT needs the data manager.
        Dim lMacroMethod As New MacroMethod_GetCommandOutput(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetSplitDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSplitData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' The split-data words need the data manager. ExecuteFileLoop also deletes the data
        ' manager's split-page data for each file after that file's iteration.
        Dim lMacroMethod As New MacroMethod_GetSplitData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SetSplitDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SetSplitData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_SetSplitData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' Lockマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Lock_(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' LOCK needs both the data manager and the executor, while UNLOCK needs only the data
        ' manager.
        Dim lMacroMethod As New MacroMethod_Lock(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' UnLockマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function UnLock_(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' UNLOCK stays registered when only the executor is missing, even though LOCK is then
        ' withdrawn.
        Dim lMacroMethod As New MacroMethod_UnLock(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' Sleep
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Sleep(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' SLEEP needs the executor.
        Dim lMacroMethod As New MacroMethod_Sleep(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SendMailマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SendMail(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' SEND_MAIL needs user data.
        Dim lMacroMethod As New MacroMethod_SendMail(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SendMessageマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SendMessage(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' Shares its name with the user32 declaration above but takes a different parameter list.
        ' SEND_MESSAGE maps here and needs the data manager.
        Dim lMacroMethod As New MacroMethod_SendMessage(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetProcessIdマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetProcessId(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_PROCESS_ID is not gated, unlike GET_PROCESS_INFO and KILL_PROCESS, which need the
        ' data manager.
        Dim lMacroMethod As New MacroMethod_GetProcessId(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetProcessInfoマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetProcessInfo(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetProcessInfo(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' KillProcessマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function KillProcess(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_KillProcess(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' DownloadDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function DownloadData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' DOWNLOAD_DATA and DOWNLOAD_FILE both need user data.
        Dim lMacroMethod As New MacroMethod_DownloadData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' DownloadFileマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function DownloadFile(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_DownloadFile(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' ReadFileマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadFile(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' READ_FILE and READ_CSV_FILE both need user data.
        Dim lMacroMethod As New MacroMethod_ReadFile(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' ReadCsvFileマクロの登録
    ''' </summary>
    ''' <param name="dwMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadCsvFile(ByVal dwMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_ReadCsvFile(dwMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' BusinessDateマクロの登録
    ''' </summary>
    ''' <param name="dwMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function BusinessDate(ByVal dwMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' BUSINESS_DATE and CALENDAR_JP both need user data.
        Dim lMacroMethod As New MacroMethod_BusinessDate(dwMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' CalendarJpマクロの登録
    ''' </summary>
    ''' <param name="dwMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CalendarJp(ByVal dwMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_CalendarJp(dwMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' RemoveControlCharacterマクロの登録
    ''' </summary>
    ''' <param name="dwMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function RemoveControlCharacter(ByVal dwMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' REMOVE_CONTROL_CHAR is not gated.
        Dim lMacroMethod As New MacroMethod_RemoveControlCharacter(dwMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetAnyFileマクロの登録
    ''' </summary>
    ''' <param name="basicMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetAnyFile(ByVal basicMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_ANY_FILE is not gated.
        Dim lMacroMethod As New MacroMethod_GetAnyFile(basicMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' RegexMatchマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function RegexMatch(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' REGEX_MATCH needs user data.
        Dim lMacroMethod As New MacroMethod_RegexMatch(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetSeqNoAndCountUpマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSeqNoAndCountUp(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' GET_SEQ_NO_AND_COUNT_UP and GET_LAST_SEQ_NO need the data manager. The other
        ' sequence-number words are ungated, except CREATE_SEQ_NO_SETTING, which needs user data.
        Dim lMacroMethod As New MacroMethod_GetSeqNoAndCountUp(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetLastSeqNoマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetLastSeqNo(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetLastSeqNo(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' ExistsSeqNoSettingマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ExistsSeqNoSetting(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_ExistsSeqNoSetting(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetSeqNoLastResetDate
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSeqNoLastResetDate(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetSeqNoLastResetDate(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' ResetSeqNoマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ResetSeqNo(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_ResetSeqNo(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' CreateSeqNoSettingマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateSeqNoSetting(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' CREATE_SEQ_NO_SETTING is the only sequence-number word that depends on user data.
        Dim lMacroMethod As New MacroMethod_CreateSeqNoSetting(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' DeleteSeqNoSettingマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function DeleteSeqNoSetting(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_DeleteSeqNoSetting(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SetSeqNoSettingFileマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SetSeqNoSettingFile(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_SetSeqNoSettingFile(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetSeqNoSettingListマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSeqNoSettingList(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetSeqNoSettingList(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetSeqNoSettingマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSeqNoSetting(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetSeqNoSetting(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function
    ''' <summary>
    ''' StartDateマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function StartDate(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' START_DATE needs the data manager, while SET_START_DATE is not gated.
        Dim lMacroMethod As New MacroMethod_StartDate(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SetStartDateマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SetStartDate(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_SetStartDate(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' LoadMacroマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function LoadMacro(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_LoadMacro(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' Commandマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function Command_(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_Command(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SearchFileマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SearchFile(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_SearchFile(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SearchJunctionマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SearchJunction(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_SearchJunction(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' WriteFileマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function WriteFile(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_WriteFile(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' WriteCsvFileマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function WriteCsvFile(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_WriteCsvFile(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' StrConvByUserDataマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function StrConvByUserData(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_StrConvByUserData(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' _SendKeysマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function _SendKeys(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' SEND_KEYS needs the executor.
        Dim lMacroMethod As New MacroMethod_SendKeys(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' SetForegroundWindowマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SetForegroundWindow(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_SetForgroundWindow(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' PrinterIsEnabledマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function PrinterIsEnabled(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_PrinterIsEnabled(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetSettingFolderPathマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetSettingFolderPath(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetSettingFolderPath(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' GetUserNameマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetUserName(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_GetUserName(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' ParseMacroマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ParseMacro(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' This shared overload serves the PARSE_MACRO word through MacroMethod_ParseMacro. The
        ' instance method ParseMacro(aText) further below is a separate overload.
        Dim lMacroMethod As New MacroMethod_ParseMacro(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' CheckFileOpenマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CheckFileOpen(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_CheckFileOpen(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' PrintDocumentマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function PrintDocument(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_PrintDocument(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' WriteLogマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function WriteLog(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_WriteLog(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' WriteErrorLogマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function WriteErrorLog(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_WriteErrorLog(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' AiAnalyzeImageマクロの登録 
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AiAnalyzeImage(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' All four AI image-analysis words need user data.
        Dim lMacroMethod As New MacroMethod_AiAnalyzeImage(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' AiAnalyzeImageAsyncマクロの登録 
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AiAnalyzeImageAsync(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_AiAnalyzeImageAsync(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' AiAnalyzeImagesマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AiAnalyzeImages(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_AiAnalyzeImages(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' AiAnalyzeImagesAsyncマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AiAnalyzeImagesAsync(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_AiAnalyzeImagesAsync(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' AiHealthマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function AiHealth(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' The only wrapper whose method object is built without this instance; it receives just
        ' the macro name. AI_HEALTH is not gated.
        Dim lMacroMethod As New MacroMethod_AiHealth(aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''
    ''
    ''以下、エスケープが必要なマクロの登録
    ''
    ''

    ''' <summary>
    ''' SetLogFormatマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SetLogFormat(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        ' SET_LOG_FORMAT and TRY_CATCH live in mReservedEscapeWord, which the constructor
        ' registers without filtering.
        Dim lMacroMethod As New MacroMethod_SetLogFormat(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' TryCatchマクロの登録
    ''' </summary>
    ''' <param name="aAppMacro"></param>
    ''' <param name="aMacroName"></param>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function TryCatch(ByVal aAppMacro As AppMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim lMacroMethod As New MacroMethod_TryCatch(aAppMacro, aMacroName)
        Return lMacroMethod.Execute(aArg)
    End Function

    ''' <summary>
    ''' パラメータをSVとして解析する。アプリケーション実行クラス用。
    ''' </summary>
    ''' <param name="vProcName"></param>
    ''' <param name="aArg"></param>
    ''' <param name="vSeparator"></param>
    ''' <param name="vEscape"></param>
    ''' <param name="vEnclose"></param>
    ''' <param name="vEncloseAll"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFieldValuesSub(ByVal vProcName As String, ByVal aArg As List(Of String), ByVal vSeparator As String, ByVal vEscape As Boolean, ByVal vEnclose As String, ByVal vEncloseAll As Boolean) As String

        ' An unknown process name fails first. The message names mMacroName, inherited from the
        ' base class.
        If (DataManager.ExistsProcName(vProcName) = False) Then
            Throw New AppException(
            String.Format(
            "{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""",
            mMacroName,
            vProcName))
        End If

        ' Only two source kinds are accepted, a text reader or an SQLite reader. Anything else
        ' falls through to the error in the Else branch.
        If (DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) OrElse
                DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader)) Then
            Try
                If (DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader)) Then
                    ' A text reader formats the selected fields of its current record itself. aArg
                    ' holds the column selections, and vEnclose is passed for both enclosure
                    ' arguments.
                    Return DataManager.GetSvReaderByName(vProcName).GetRecordStringSv(aArg, vSeparator, vEscape, vEnclose, vEnclose, vEncloseAll)
                ElseIf (DataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader)) Then
                    ' For an SQLite source, the current record is fetched by name and the
                    ' requested columns are picked out by GetFieldSpecifiedColumn.
                    ' SvCommon.CreateSv then formats them with the same separator, escape and
                    ' enclosure settings.
                    Return SvCommon.CreateSv(SvCommon.GetFieldSpecifiedColumn(DataManager.GetRecordByName(vProcName), aArg), vSeparator, vEscape, vEnclose, vEnclose, vEncloseAll)
                End If
            Catch ex As IndexOutOfRangeException
                ' An IndexOutOfRangeException from either path is reported as a column number that
                ' does not exist. Any other failure is wrapped with its own message.
                Throw New AppException(
                String.Format(
                    "{0}マクロの引数で指定された項目番号が存在しません。",
                    mMacroName))
            Catch ex As Exception
                Throw New AppException(
                String.Format(
                    "{0}マクロでエラーが発生しました。{1}",
                    mMacroName,
                    ex.Message))
            End Try
        Else
            Throw New AppException(
            String.Format(
                "{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名かSQL実行処理名を指定してください。処理名=""{1}""",
                mMacroName,
                vProcName))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' パラメータをSVとして解析する（項目名指定）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFieldValuesByNameSub(ByVal vProcName As String, ByVal vArray As List(Of String), ByVal vSeparator As String, ByVal vEscape As Boolean, ByVal vEnclose As String, ByVal vEncloseAll As Boolean) As String

        ' Same process check as GetFieldValuesSub, but only text readers pass the next test.
        ' Column names come from the text-item-name map that such a reader carries.
        If (mDataManager.ExistsProcName(vProcName) = False) Then
            Throw New AppException(
              String.Format(
                  "{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""",
                  mMacroName,
                  vProcName))
        End If

        ' The empty Then branch makes this a guard: non-SvReader sources throw, and SvReader
        ' sources carry on.
        If (mDataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.SvReader)) Then
        Else
            Throw New AppException(
                String.Format(
                    "{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名かSQL実行処理名を指定してください。処理名=""{1}""",
                    mMacroName,
                    vProcName))
        End If

        Try
            ' This AppException is raised inside the Try, so the general Catch below wraps it
            ' again and the caller sees it after the macro-error prefix. Unknown-name errors from
            ' ConvertItemNameToNumber are wrapped the same way.
            If (mDataManager.ExistsTypeByName(vProcName, AppDataManagerClass.enumObjectTypeByName.TextItemName) = False) Then
                '「先頭行をヘッダー行として使用」が無効
                Throw New AppException(
                String.Format(
                  "{0}マクロで参照するヘッダ(項目名)情報が見つかりません。テキスト読み込みの設定でヘッダ行を指定していない可能性があります。処理名=""{1}""",
                  mMacroName,
                  vProcName))
            End If
            ' Names are turned into column numbers first, then handed to the same
            ' GetRecordStringSv call that selection by number uses.
            Dim lList As List(Of String) = ConvertItemNameToNumber(vProcName, vArray)
            Return mDataManager.GetSvReaderByName(vProcName).GetRecordStringSv(lList, vSeparator, vEscape, vEnclose, vEnclose, vEncloseAll)
        Catch ex As IndexOutOfRangeException
            Throw New AppException(
            String.Format(
                "{0}マクロの引数で指定された項目番号が存在しません。",
                mMacroName))
        Catch ex As Exception
            Throw New AppException(
            String.Format(
                "{0}マクロでエラーが発生しました。{1}",
                mMacroName,
                ex.Message))
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 項目名指定を列番号指定に変換する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertItemNameToNumber(ByVal vProcName As String, ByVal vArray As List(Of String)) As List(Of String)
        ' Maps each selection in vArray, in order, to the column value stored under that header
        ' name in the data manager's map, so the result has one entry per selection.
        Dim lItemNameToColData As Hashtable = DataManager.GetTextItemNameByName(vProcName)
        ' A single selection is any non-empty text without a hyphen. A range is exactly one hyphen
        ' with optional text on each side. Text with two or more hyphens, or an empty selection,
        ' matches neither pattern and raises the syntax error, so header names that contain a
        ' hyphen cannot be selected here.
        Dim lRegSingle As New Regex("^(?<single>[^\-]+)$", RegexOptions.IgnoreCase)
        Dim lRegRange As New Regex("^(?<from>[^\-]*)-(?<to>[^\-]*)$", RegexOptions.IgnoreCase)

        Dim lList As New List(Of String)
        For Each lTarget As String In vArray
            Dim lMatch As Match = lRegSingle.Match(lTarget)
            If (lMatch.Success) Then
                Dim lItem As String = lMatch.Groups("single").Value
                If (lItemNameToColData.ContainsKey(lItem)) Then
                    ' With a header map of Name to 1 and Age to 3, the selection Name yields 1. An
                    ' unknown name stops the whole conversion.
                    lList.Add(CStr(lItemNameToColData(lItem)))
                Else
                    Throw New AppException(
                        "項目名が存在しません。 項目名=""" & lItem & """")
                End If
            Else
                ' Continuing that example, Name-Age yields 1-3, -Age yields -3, Age- yields 3-,
                ' and a lone hyphen yields -.
                lMatch = lRegRange.Match(lTarget)
                If (lMatch.Success) Then
                    Dim lFrom As String = lMatch.Groups("from").Value
                    Dim lTo As String = lMatch.Groups("to").Value
                    Dim lFromCol As String = ""
                    Dim lToCol As String = ""
                    ' An empty side is kept empty instead of being looked up, which is what allows
                    ' open-ended ranges to pass through.
                    If (lFrom.Length > 0) Then
                        If (lItemNameToColData.ContainsKey(lFrom)) Then
                            lFromCol = CStr(lItemNameToColData(lFrom))
                        Else
                            Throw New AppException(
                                "項目名が存在しません。 項目名=""" & lFrom & """")
                        End If
                    End If
                    If (lTo.Length > 0) Then
                        If (lItemNameToColData.ContainsKey(lTo)) Then
                            lToCol = CStr(lItemNameToColData(lTo))
                        Else
                            Throw New AppException(
                                "項目名が存在しません。 項目名=""" & lTo & """")
                        End If
                    End If
                    lList.Add(lFromCol & "-" & lToCol)
                Else
                    Throw New AppException(
                        "列指定の構文が誤っています。項目名単独の指定か、項目名1-項目名5のように範囲の指定をしてください。")
                End If
            End If
        Next
        Return (lList)
    End Function


    ''' <summary>
    ''' 呼び出し元の処理種類(GET_VAR メインから等)を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProcName() As String
        ' Requires an executor whose CurrentProcObject is an AppBaseFunctionClass. Otherwise the
        ' cast or the member access throws.
        Return CType(AppExec.CurrentProcObject, AppBaseFunctionClass).ProcName
    End Function

    ''' <summary>
    ''' マクロ文を解析する
    ''' </summary>
    Public Function ParseMacro(ByVal aText As String) As String
        ' Expands aText in a child built from a new tokenizer and a new AppMacroClass that shares
        ' this instance's dependencies. Its parser dispatches into the child, so the text is
        ' tokenised apart from this instance's own tokenizer.
        Try

            '入力されたマクロ文をパースするためのクラスを生成
            Dim lStrToken As New StringTokenizerOfeDocArrangementClass()

            'パーサーで使用される機能を提供するクラスの生成
            Dim lAppMacro As New AppMacroClass(lStrToken, mMsg, ModuleMain.gServiceMode, mAppExec, mDataManager, mFileList, mUserDataMacro.UserData, mBatchName, mOptionString, mConfig)

            'マクロ文解釈クラスの生成
            Dim lParse As New ParseOfeDocArrangementClass(lStrToken, lAppMacro.pMacro)
            ' LOOP_FILE statements inside aText run through the child's ExecuteFileLoop, so their
            ' contexts stack on top of the copies made below.
            lParse.OnFileLoopExecute = AddressOf lAppMacro.ExecuteFileLoop

            '現在のファイルループコンテキストを新しいAppMacroClassインスタンスにコピー
            If mFileLoopContextStack.Count > 0 Then
                ' Stack.ToArray lists the top entry first, so the array is reversed before pushing
                ' to keep the order. With outer context A under inner B, ToArray gives B, A;
                ' reversed that is A, B; pushing leaves B on top in the child too.
                Dim lStackArray = mFileLoopContextStack.ToArray()
                Array.Reverse(lStackArray)
                For Each lContext In lStackArray
                    ' Each push creates a new context object, so pops inside the child never
                    ' shrink this instance's stack.
                    lAppMacro.PushFileLoopContext(lContext.CurrentFilePath, lContext.LoopCount, lContext.FileCount)
                Next
            End If

            ' The text is assigned only once the child is fully set up. Entry then performs the
            ' expansion and returns the expanded string.
            lStrToken.Text = aText
            '文字列の展開
            Return (lParse.Entry())
        Catch ex As AppException
            ' An AppException passes through unchanged. Any other exception is wrapped with a
            ' parse-error title, with the original text as its detail.
            Throw ex
        Catch ex As Exception
            Throw New AppException(ex.Message) With {
                .TitleMessage = "マクロ文の解析でエラー",
                .DetailMessage = aText
            }
        End Try
    End Function

    ''' <summary>
    ''' 同じファイルの繰り返し文を実行する
    ''' </summary>
    Public Function ExecuteFileLoop(ByVal userDataKey As String, ByVal loopIdent As String, ByVal bodyExecutor As Func(Of Integer, String)) As String
        ' Runs one LOOP_FILE. It copies the chosen file list into FileListAfterEdit under a
        ' per-depth Level, reads it back in the requested order, and calls bodyExecutor once per
        ' file or once per group, joining the returned strings. lMsg tags every status message
        ' with loopIdent.
        Dim lMsg As Func(Of String, String) = Function(msg As String) As String
                                                  Return String.Format("{0} : {1} 処理名[{2}]", "ファイルの繰り返し(LOOP_FILE)", msg, loopIdent)
                                              End Function

        ' Without a file list there are no work tables, so the loop throws at once.
        If (mFileList Is Nothing) Then
            Throw New AppException(
            "LOOP_FILEマクロを使用するにはファイルリストが必要です。"
            )
        End If
        '指定されたパラメータを変数に格納
        Dim lUserData = mUserDataMacro.UserData
        ' These defaults hold when userDataKey is empty or the option thread lacks a key. They
        ' mean: loop over the main-window file list, no file sort, no grouping, keep user data,
        ' log errors and continue, no stop condition.
        Dim lLoopTarget As String = "メイン画面のファイルリスト" ' 引数で指定されていない場合の初期値
        Dim lFileSort As Boolean = False ' 引数で指定されていない場合の初期値
        Dim lSortTarget As String = "ファイル" ' 引数で指定されていない場合の初期値
        Dim lSortOrder As String = "昇順" ' 引数で指定されていない場合の初期値
        Dim lSortRegEx As String = "" ' 引数で指定されていない場合の初期値
        Dim lGroup As String = "なし(ファイル)" ' 引数で指定されていない場合の初期値
        Dim lGroupSortOrder As String = "昇順" ' 引数で指定されていない場合の初期値
        Dim lGroupRegEx As String = "" ' 引数で指定されていない場合の初期値
        Dim lClearUserData As Boolean = False ' 引数で指定されていない場合の初期値
        Dim lUserDataNotCleared As String = "" ' 引数で指定されていない場合の初期値
        Dim lErrCatch As Boolean = False ' 引数で指定されていない場合の初期値
        Dim lErrorProc As String = "" ' 引数で指定されていない場合の初期値
        Dim lUntil As String = "" ' 引数で指定されていない場合の初期値

        ' Options come from the user-data thread named by userDataKey, and each child key present
        ' overrides one default. A key that names no thread is an error.
        If (userDataKey <> "") Then
            If (Not lUserData.Exists(userDataKey)) Then
                Throw New AppException(
                String.Format(
                    "LOOP_FILEマクロで指定されたユーザーデータキーが存在しません。キー=""{0}""",
                    userDataKey
                ))
            End If
            Dim lUserDataOption As DataClass = lUserData.Thread(userDataKey)
            If (lUserDataOption.Exists("LoopTarget")) Then
                lLoopTarget = lUserDataOption.DataValue("LoopTarget")
            End If
            If (lUserDataOption.Exists("FileSort")) Then
                ' Flag options become true only for the exact value する. Any other text, including
                ' empty text, leaves them false.
                lFileSort = (lUserDataOption.DataValue("FileSort") = "する")
            End If
            If (lUserDataOption.Exists("SortTarget")) Then
                lSortTarget = lUserDataOption.DataValue("SortTarget")
            End If
            If (lUserDataOption.Exists("SortOrder")) Then
                lSortOrder = lUserDataOption.DataValue("SortOrder")
            End If
            If (lUserDataOption.Exists("SortRegEx")) Then
                lSortRegEx = lUserDataOption.DataValue("SortRegEx")
            End If
            If (lUserDataOption.Exists("Group")) Then
                lGroup = lUserDataOption.DataValue("Group")
            End If
            If (lUserDataOption.Exists("GroupSortOrder")) Then
                lGroupSortOrder = lUserDataOption.DataValue("GroupSortOrder")
            End If
            If (lUserDataOption.Exists("GroupRegEx")) Then
                lGroupRegEx = lUserDataOption.DataValue("GroupRegEx")
            End If
            If (lUserDataOption.Exists("ClearUserData")) Then
                lClearUserData = (lUserDataOption.DataValue("ClearUserData") = "する")
            End If
            If (lUserDataOption.Exists("UserDataNotCleared")) Then
                lUserDataNotCleared = lUserDataOption.DataValue("UserDataNotCleared")
            End If
            If (lUserDataOption.Exists("ErrCatch")) Then
                lErrCatch = (lUserDataOption.DataValue("ErrCatch") = "する")
            End If
            If (lUserDataOption.Exists("ErrorProc")) Then
                lErrorProc = lUserDataOption.DataValue("ErrorProc")
            End If
            If (lUserDataOption.Exists("Until")) Then
                lUntil = lUserDataOption.DataValue("Until")
            End If

        End If

        ' Only this exact label marks the main-window list. It affects both the process-number
        ' lookup and the 実行済み status update later on.
        Dim lLoopTargetIsMainWindowFileList As Boolean = (lLoopTarget = "メイン画面のファイルリスト")
        ' 入れ子の深さごとに異なるレベル値を使用する
        Dim lLevel2 As Integer = 1000 + mFileLoopContextStack.Count

        ' The Level computed above keeps nested loops' work rows apart. An outermost loop uses
        ' 1000 and a LOOP_FILE run while one context is pushed uses 1001, so an inner loop's
        ' deletes and inserts never touch the outer loop's rows.
        Dim lResultString As String = Nothing
        ' Set only after a body call returns normally, it decides between returning Nothing and
        ' the joined results. The results start as Nothing, so the first one is assigned rather
        ' than appended.
        Dim lLoopFileResolutionSucceeded As Boolean = False
        ' In file mode lLoopCount is the index passed to the body. In group mode it is the row
        ' number within the current group, and lGroupCount is the group index passed to the body.
        Dim lLoopCount As Integer = 0
        Dim lGroupCount As Integer = 0

        Try
            ' LOOP_FILE処理中フラグをスタックに push
            Dim lOriginalStackCount As Integer = mAppExec.LoopFileProcStack.Count
            ' Marks a LOOP_FILE as in progress. The outer Finally pops it even on error, and the
            ' code below treats a count of 1 as the outermost loop.
            mAppExec.LoopFileProcStack.Push(True)

            Dim lPrevGroup As String = ""

            mMsg.MessageOut("", "SBar", "")
            Dim lProcNo As Integer
            ' The main-window list is stored under the name InputFileList. Any other target label
            ' is looked up as a list name of its own.
            If (lLoopTarget = "メイン画面のファイルリスト") Then
                lProcNo = mFileList.GetProcNo("InputFileList")
            Else
                lProcNo = mFileList.GetProcNo(lLoopTarget)
            End If
            Dim lInsertGroupRegEx As String = ""
            Dim lInsertSortRegEx As String = ""
            Dim lInsertSortTarget As String = ""
            ' Group1 is filled from the group regex only in regex grouping mode. Group2 is filled
            ' from the sort regex only when file sorting targets the regex mode; otherwise
            ' InsertFileListAfterEdit stores empty text, or file times for date sorts.
            If (lGroup = "フルパスの一部(正規表現)") Then
                ' グループによるソート
                lInsertGroupRegEx = lGroupRegEx
            End If
            If (lFileSort) Then
                ' ファイルによるソート
                lInsertSortTarget = lSortTarget
                If (lInsertSortTarget = "フルパスの一部(正規表現)") Then
                    lInsertSortRegEx = lSortRegEx
                End If
            End If
            'SQL識別子の作成
            Dim lSqlIdentSrc As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
            ''テーブルの作成
            lSqlIdentSrc.AddTable("FileListAfterEdit")

            With lSqlIdentSrc
                'データが存在していれば削除 
                With .Block("and", "条件", "")
                    .AddOperator("Level", "=", CStr(lLevel2), SqlCreateClass.enumDataType.T_STRING, "")
                    .AddOperator("ProcNo", "=", CStr(lProcNo), SqlCreateClass.enumDataType.T_NUMERIC, "")
                End With

                .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
            End With
            ' Rows left at this Level and ProcNo by an earlier loop are deleted before the copy,
            ' so each run starts from the current file list.
            mFileList.SQL.ExecuteNonQuery(lSqlIdentSrc.CreateDelete)

            ' lNo numbers the copied rows from 1 in FileList No order. The callback increments the
            ' captured variable after each insert.
            Dim lNo As Integer = 1
            Dim lSqlIdentSrc2 As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
            lSqlIdentSrc2.AddTable("FileList")
            lSqlIdentSrc2.PushItem("*")
            With lSqlIdentSrc2
                With .Block("and", "条件", "")
                    .AddOperator("ProcNo", "=", CStr(lProcNo), SqlCreateClass.enumDataType.T_NUMERIC, "")
                End With
                .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
                .OtherOption = "order by No asc"
            End With

            ' Read calls the callback once per FileList row of this process. Each call copies the
            ' row into FileListAfterEdit together with its derived group and sort keys.
            mFileList.SQL.Read(
                lSqlIdentSrc2.CreateSelect,
                Sub(args As BaseDatabase.EventArgsRead)
                    '読み込んだレコードの内容をFileListAfterEditに書込む
                    InsertFileListAfterEdit(args, lProcNo, lLevel2, lNo, lInsertGroupRegEx, lInsertSortRegEx, lInsertSortTarget)
                    lNo += 1
                End Sub,
                Nothing
            )
            'グループファイルリストをクリアする
            FileLoopClearGroupFileList(lLevel2, lProcNo)
            ' メッセージの出力処理で使用するプログレスバーの番号
            If (mMsg.ProgressBarStack.Count = 0) Then
                ' Each nesting depth takes the next progress-bar number: 1 for the outermost loop,
                ' the current top plus one for inner loops. The Finally around the reader pops it
                ' again.
                mMsg.ProgressBarStack.Push(1)
            Else
                Dim lPbStack = mMsg.ProgressBarStack
                lPbStack.Push(CInt(lPbStack.Peek) + 1)
            End If
            'ファイル数を数える
            Dim lCntFileQuery As Integer = FileLoopGetFileListAfterEditRecordCount(lLevel2, lProcNo)
            ' The bar's maximum is the number of copied files, the same value each pushed context
            ' records as its file count.
            With mMsg.ProgressBarStack
                mMsg.Clear("プログレスバー" & CStr(.Peek))
                mMsg.SetMax("プログレスバー" & CStr(.Peek), lCntFileQuery)
            End With
            ''---------ユーザーデータに文字列でわたされたデータをパースして、ハッシュテーブルに格納していく---------------
            Dim lFlagUserDataClear As Boolean = False
            Dim lUserDataKeepKeys As New Dictionary(Of String, Integer)
            ' Keys listed in UserDataNotCleared survive the per-file clearing. The list is split
            ' on commas without trimming, so in a, b the second key is b with a leading space.
            If (lClearUserData) Then
                lFlagUserDataClear = True
                For Each lAliveKey As String In lUserDataNotCleared.Split(","c)
                    ' Only the dictionary's keys are used; the stored value is never read.
                    lUserDataKeepKeys(lAliveKey) = 0        '0は仮
                Next
            End If
            Dim lUntilExpression As String = lUntil
            ' ソート順の決定
            Dim lSortOrderBy As String = GetFileLoopSortOrder(lGroup, lGroupSortOrder, lFileSort, lSortTarget, lSortOrder)

            ' ファイル情報を読み込む
            Dim lSqlIdent As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
            ' The work table is read back for this Level and ProcNo in the order from
            ' GetFileLoopSortOrder. Group mode relies on that order placing equal group keys next
            ' to each other.
            lSqlIdent.AddTable("FileListAfterEdit")
            lSqlIdent.PushItem("*")

            With lSqlIdent

                With .Block("and", "条件", "")
                    .AddOperator("Level", "=", CStr(lLevel2), SqlCreateClass.enumDataType.T_STRING, "")
                    .AddOperator("ProcNo", "=", CStr(lProcNo), SqlCreateClass.enumDataType.T_NUMERIC, "")
                End With
                .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
                .OtherOption = lSortOrderBy
            End With

            ' lTargetFilePath is declared outside the loop. If a row fails before the path is
            ' reassigned, the per-row Finally therefore cleans up the previous row's path.
            Using lReader As MySQLiteDataReader = CType(mFileList.SQL.GetReader(
                lSqlIdent.CreateSelect), MySQLiteDataReader)
                Dim lTargetFilePath As String = ""
                Try
                    Do While lReader.Read()
                        ' FileLoopCancel stops only the outermost loop. Inner loops keep running
                        ' and stop only through the Cancel check further down.
                        If (mAppExec.FileLoopCancel AndAlso mAppExec.LoopFileProcStack.Count = 1) Then
                            ' ループ全体がキャンセルされた場合は中断する。
                            mMsg.MessageOut(lMsg("処理をキャンセルしました。"), "SBar", "")
                            mMsg.MessageOut(lMsg("ユーザーによりキャンセルされました。"), "エラー", "")
                            Exit Do
                        End If
                        Try
                            ' With clearing on, every user-data key not in the keep list is
                            ' removed before each file. Keys are gathered first, so lUserData.Key
                            ' is not changed while it is being enumerated.
                            If (lFlagUserDataClear) Then
                                Dim lClearKeyTemp As New List(Of String)
                                For Each lUserDataEach As String In lUserData.Key
                                    If Not lUserDataKeepKeys.ContainsKey(lUserDataEach) Then
                                        lClearKeyTemp.Add(lUserDataEach)
                                    End If
                                Next
                                For Each lKeyTemp As String In lClearKeyTemp
                                    lUserData.RemoveData(lKeyTemp)
                                Next
                            End If

                            ' Path and FileName are joined with Path.Combine. The result is the
                            ' file path used for messages, contexts and split-data cleanup.
                            lTargetFilePath = Path.Combine(lReader.GetString("Path"), lReader.GetString("FileName"))
                            ' The stop condition is expanded with the current file's context
                            ' pushed, so it can test the file about to be processed. Only the text
                            ' true, in any letter case, stops the loop, and the file that met the
                            ' condition is not processed.
                            If (lUntilExpression.Length > 0) Then
                                ' 中断条件の判定
                                PushFileLoopContext(lTargetFilePath, lLoopCount, lCntFileQuery)
                                Dim lIsUntilExpressionSatisfied As Boolean
                                Try
                                    lIsUntilExpressionSatisfied = (ParseMacro(lUntilExpression).ToLower() = "true")
                                Finally
                                    ' The Finally keeps the context stack balanced even when
                                    ' expanding the condition throws.
                                    PopFileLoopContext()
                                End Try

                                If (lIsUntilExpressionSatisfied) Then
                                    mMsg.MessageOut(lMsg("繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                                    Exit Do
                                End If
                            End If
                            ' Cancel stops a loop at any depth, unlike FileLoopCancel above.
                            If (mAppExec.Cancel) Then
                                mMsg.MessageOut(lMsg("処理をキャンセルしました。"), "SBar", "")
                                mMsg.MessageOut(lMsg("ユーザーによりキャンセルされました。"), "エラー", "")
                                Exit Do
                            End If

                            ' The grouping label chooses between one body call per file and one
                            ' body call per run of equal group keys. An unrecognised label runs no
                            ' body at all.
                            Select Case lGroup
                                Case "なし(ファイル)"

                                    ' In file mode the body sees the current file on top of the
                                    ' context stack and receives lLoopCount, the file's 0-based
                                    ' position in the sorted list.
                                    PushFileLoopContext(lTargetFilePath, lLoopCount, lCntFileQuery)
                                    Try
                                        mMsg.MessageOut(lMsg(lTargetFilePath & "を処理します。"), "正常", "")
                                        Dim lResult As String = bodyExecutor.Invoke(lLoopCount)
                                        lLoopFileResolutionSucceeded = True
                                        If (lResultString Is Nothing) Then
                                            lResultString = lResult
                                        Else
                                            lResultString &= lResult
                                        End If
                                    Finally
                                        ' Popped in Finally, so an exception from the body still
                                        ' leaves the stack as it was before this file.
                                        PopFileLoopContext()
                                    End Try

                                    ' ファイルごとにプログレスバーをカウントアップ
                                    With mMsg.ProgressBarStack
                                        ' Counted after the body, so a file whose body throws does
                                        ' not advance the progress bar.
                                        mMsg.CountUp("プログレスバー" & CStr(.Peek), 1)
                                    End With

                                    ' The file is marked as executed in the main window only for
                                    ' the outermost loop over the main-window list, and only while
                                    ' no cancel flag is set.
                                    If (Not mAppExec.Cancel And Not mAppExec.FileLoopCancel) Then
                                        If (lLoopTargetIsMainWindowFileList) Then
                                            If (mAppExec.LoopFileProcStack.Count = 1) Then
                                                mMsg.MessageOut("実行済み", "状態", lTargetFilePath)
                                            End If
                                        End If
                                    End If
                                ' The group key is the folder path in folder mode, or Group1, the
                                ' group-regex extract stored at copy time, in regex mode.
                                Case "フォルダ", "フルパスの一部(正規表現)"
                                    Dim lCurrentGroup As String
                                    If (lGroup = "フォルダ") Then
                                        lCurrentGroup = lReader.GetString("Path")
                                    Else
                                        lCurrentGroup = lReader.GetString("Group1")
                                    End If
                                    ' A key change closes the previous group: one body call with
                                    ' the group index, a progress step of the group's row count,
                                    ' then its rows are cleared and its context popped. For rows
                                    ' a\1, a\2, b\1 in folder mode, a's two rows are collected; at
                                    ' b\1 the body runs with index 0, the index becomes 1 and b's
                                    ' context is pushed; the final block after the loop runs the
                                    ' body with index 1.
                                    If (lCurrentGroup <> lPrevGroup) Then
                                        ' The length test skips the close on the first row. An
                                        ' empty key also counts as no group yet, so rows whose key
                                        ' is empty never close as a group of their own. They reach
                                        ' the body together with the following group's rows.
                                        If (lPrevGroup.Length <> 0) Then
                                            Dim lResult As String = bodyExecutor.Invoke(lGroupCount)
                                            lLoopFileResolutionSucceeded = True
                                            If (lResultString Is Nothing) Then
                                                lResultString = lResult
                                            Else
                                                lResultString &= lResult
                                            End If

                                            With mMsg.ProgressBarStack
                                                mMsg.CountUp("プログレスバー" & CStr(.Peek), FileLoopGetFileListGroupRecordCount(lLevel2, lProcNo))
                                            End With
                                            FileLoopClearGroupFileList(lLevel2, lProcNo)

                                            PopFileLoopContext()

                                            lGroupCount += 1
                                            ' lLoopCount restarts at 0, so after the Finally
                                            ' increment, rows within each new group are numbered
                                            ' from 0.
                                            lLoopCount = 0
                                        End If

                                        ' The group's context carries its first file and the group
                                        ' index. It stays pushed while the rest of the group is
                                        ' collected and is popped when the group closes.
                                        PushFileLoopContext(lTargetFilePath, lGroupCount, lCntFileQuery)
                                        mMsg.MessageOut(lMsg(lTargetFilePath & "(グループ先頭ファイル)を処理します。"), "正常", "")
                                    End If

                                    '後のために、このグループの対象ファイル情報を保持しておく
                                    FileLoopInsertFileInGroupFileList(lReader, lLoopCount, lLevel2, lProcNo)
                                    ' Every row, the first of a group included, has already been
                                    ' recorded in FileListGroup. The progress step and the
                                    ' final-group test count those rows.
                                    lPrevGroup = lCurrentGroup
                            End Select
                        Catch ex As Exception
                            ' A failing row runs the configured error macro. Depending on ErrCatch
                            ' it then rethrows, which ends the whole loop, or logs and moves on to
                            ' the next row.
                            FileLoopErrProc("ファイルの繰り返し(LOOP_FILE)", loopIdent, lErrorProc, lErrCatch, ex)
                        Finally
                            ' Runs for every row inside the Try, failed rows and the row that met
                            ' the stop condition included, so the index keeps counting and the
                            ' file's split-page data is released.
                            lLoopCount += 1
                            If (mDataManager IsNot Nothing) Then
                                mDataManager.DeleteSplitPageData(lTargetFilePath)
                            End If
                        End Try
                    Loop
                    ' Rows still collected form the last group and get one final body call; in
                    ' file mode FileListGroup stays empty, so nothing runs here. This step follows
                    ' a stop-condition exit too, but not a cancel.
                    If (Not mAppExec.Cancel) Then
                        If (Not (mAppExec.FileLoopCancel AndAlso mAppExec.LoopFileProcStack.Count = 1)) Then
                            If (FileLoopGetFileListGroupRecordCount(lLevel2, lProcNo) > 0) Then
                                Dim lResult As String = bodyExecutor.Invoke(lGroupCount)
                                lLoopFileResolutionSucceeded = True
                                If (lResultString Is Nothing) Then
                                    lResultString = lResult
                                Else
                                    lResultString &= lResult
                                End If
                                With mMsg.ProgressBarStack
                                    mMsg.CountUp("プログレスバー" & CStr(.Peek), FileLoopGetFileListGroupRecordCount(lLevel2, lProcNo))
                                End With
                                FileLoopClearGroupFileList(lLevel2, lProcNo)
                                PopFileLoopContext()
                            End If
                        End If
                    End If
                Finally
                    ' Releases this loop's progress-bar number whether the loop finished, stopped
                    ' or threw.
                    If (mMsg.ProgressBarStack.Count > 0) Then
                        mMsg.ProgressBarStack.Pop()
                    End If
                End Try
            End Using
        Finally
            mAppExec.LoopFileProcStack.Pop()
        End Try
        ' Returns Nothing rather than an empty string when no body call returned normally. That
        ' covers an empty list, a loop stopped before its first body call, and a loop whose every
        ' body call failed.
        If (Not lLoopFileResolutionSucceeded) Then
            Return (Nothing)
        End If
        Return lResultString
    End Function

    ''' <summary>
    ''' LOOP_FILEで処理中にエラーが発生した場合のエラー処理
    ''' </summary>
    ''' <param name="procType"></param>
    ''' <param name="procName"></param>
    ''' <param name="errorProc"></param>
    ''' <param name="errCatchFlag"></param>
    ''' <param name="ex"></param>
    ''' <remarks></remarks>
    Private Sub FileLoopErrProc(ByVal procType As String, ByVal procName As String, ByVal errorProc As String, ByVal errCatchFlag As Boolean, ByVal ex As Exception)
        ' Runs the LOOP_FILE error macro, if one is set, before deciding whether to rethrow. A
        ' failure inside that macro is only reported, so it never replaces the original exception.
        Dim lMsg As Func(Of String, String) = Function(msg As String) As String
                                                  Return String.Format("{0} : {1} 処理名[{2}]", procType, msg, procName)
                                              End Function

        Try
            If (errorProc.Length > 0) Then
                ParseMacro(errorProc)
            End If
        Catch aex As AppException
            aex.TitleMessage = procType & "のエラー処理でエラー"
            mMsg.MessageOut(lMsg(aex.CreateMessage), "エラー", "")
        Catch lex As Exception
            Dim aex As New AppException(lex.Message) With {
                .TitleMessage = procType & "のエラー処理でエラー"
            }
            mMsg.MessageOut(lMsg(aex.CreateMessage), "エラー", "")
        End Try

        ' With the catch flag set, the original exception propagates out of the loop. Otherwise
        ' the executor formats its message, which is logged, and the loop goes on.
        If (errCatchFlag) Then
            Throw ex
        End If

        Dim errMsg As String = procType & " " & mAppExec.GetErrorMessage(ex)
        mMsg.MessageOut(lMsg(errMsg), "エラー", "")
    End Sub

    ''' <summary>
    ''' グループファイルリストをクリアする
    ''' </summary>
    ''' <param name="level"></param>
    ''' <param name="procNo"></param>
    ''' <remarks></remarks>
    Private Sub FileLoopClearGroupFileList(ByVal level As Integer, ByVal procNo As Integer)
        'SQL識別子の作成
        Dim lSqlIdent As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
        ''テーブルの作成
        lSqlIdent.AddTable("FileListGroup")

        With lSqlIdent
            'データが存在していれば削除 
            With .Block("and", "条件", "")
                .AddOperator("Level", "=", CStr(level), SqlCreateClass.enumDataType.T_STRING, "")
                .AddOperator("ProcNo", "=", CStr(procNo), SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With

            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
        End With
        ' Empties FileListGroup for one Level and ProcNo. It runs before the loop, after each
        ' closed group and after the final group, so each group's rows are counted fresh.
        mFileList.SQL.ExecuteNonQuery(lSqlIdent.CreateDelete)
    End Sub

    ''' <summary>
    ''' テーブルFileListGroupに追加する
    ''' </summary>
    Private Sub FileLoopInsertFileInGroupFileList(ByVal reader As MySQLiteDataReader,
                                                 ByVal no As Integer, ByVal level As Integer, ByVal procNo As Integer)
        ''テーブルの作成
        Dim lSqlIdent As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
        ' Group1 and Group2 are stored empty here: grouping and ordering were already settled in
        ' FileListAfterEdit, and this table only records which files belong to the group being
        ' collected.
        lSqlIdent.AddTable("FileListGroup")
        lSqlIdent.PushItemAndValue("Level", CStr(level), SqlCreateClass.enumDataType.T_STRING)
        lSqlIdent.PushItemAndValue("ProcNo", CStr(procNo), SqlCreateClass.enumDataType.T_NUMERIC)
        lSqlIdent.PushItemAndValue("Path", reader.GetString("Path"), SqlCreateClass.enumDataType.T_STRING)
        lSqlIdent.PushItemAndValue("FileName", reader.GetString("FileName"), SqlCreateClass.enumDataType.T_STRING)
        lSqlIdent.PushItemAndValue("No", CStr(no), SqlCreateClass.enumDataType.T_NUMERIC)
        lSqlIdent.PushItemAndValue("Group1", "", SqlCreateClass.enumDataType.T_STRING)
        lSqlIdent.PushItemAndValue("Group2", "", SqlCreateClass.enumDataType.T_STRING)
        mFileList.SQL.ExecuteNonQuery(lSqlIdent.CreateInsert)
    End Sub

    ''' <summary>
    ''' FileListAfterEditのレコード数を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FileLoopGetFileListAfterEditRecordCount(ByVal level As Integer, ByVal procNo As Integer) As Integer
        ''テーブルの作成
        Dim lSqlIdent As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
        ' Returns the number of work rows for this Level and ProcNo. It serves as the progress
        ' maximum and as each context's file count.
        lSqlIdent.AddTable("FileListAfterEdit")
        lSqlIdent.PushItem("count(*)")
        With lSqlIdent
            With .Block("and", "条件", "")
                .AddOperator("Level", "=", CStr(level), SqlCreateClass.enumDataType.T_STRING, "")
                .AddOperator("ProcNo", "=", CStr(procNo), SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
        End With

        Return mFileList.SQL.GetRecordCount(lSqlIdent.CreateSelect)
    End Function

    ''' <summary>
    ''' グループファイルリストのレコード数を取得する
    ''' </summary>
    ''' <param name="level"></param>
    ''' <param name="procNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FileLoopGetFileListGroupRecordCount(ByVal level As Integer, ByVal procNo As Integer) As Integer
        ''テーブルの作成
        Dim lSqlIdent As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
        ' Counts the rows collected for the current group. The loop uses it to decide whether a
        ' final group exists and to advance the progress bar by the group's size.
        lSqlIdent.AddTable("FileListGroup")
        lSqlIdent.PushItem("count(*)")
        With lSqlIdent
            With .Block("and", "条件", "")
                .AddOperator("Level", "=", CStr(level), SqlCreateClass.enumDataType.T_STRING, "")
                .AddOperator("ProcNo", "=", CStr(procNo), SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
        End With

        Return mFileList.SQL.GetRecordCount(lSqlIdent.CreateSelect)
    End Function

    ''' <summary>
    ''' テーブルFileListAfterEditに追加更新する
    ''' </summary>
    Private Sub InsertFileListAfterEdit(ByVal args As BaseDatabase.EventArgsRead, ByVal procNo As Integer, ByVal level As Integer,
                                        ByVal no As Integer,
                                        ByVal groupRegExp As String, ByVal fileRegExp As String, ByVal sortType As String)
        ''テーブルの作成
        Dim lSqlIdent As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
        ' Copies one FileList row into FileListAfterEdit under the given Level and ProcNo. It adds
        ' two derived keys: Group1 for grouping and Group2 for sorting.
        With lSqlIdent
            .AddTable("FileListAfterEdit")
            .PushItemAndValue("Level", CStr(level), SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("ProcNo", CStr(procNo), SqlCreateClass.enumDataType.T_NUMERIC)
            .PushItemAndValue("Path", args.Field.GetString("Path"), SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("FileName", args.Field.GetString("FileName"), SqlCreateClass.enumDataType.T_STRING)
            ' No is the copy order, so ordering by No reproduces the original FileList order.
            .PushItemAndValue("No", CStr(no), SqlCreateClass.enumDataType.T_STRING)
            ' Regex extracts are taken from Path and FileName joined with a backslash, whereas the
            ' file times below use Path.Combine.
            Dim lTarget As String = args.Field.GetString("Path") & "\" & args.Field.GetString("FileName")
            If (groupRegExp.Length > 0) Then
                ' Group1 holds what GetStringWithRegEx extracts from the full path with the group
                ' pattern. Rows with equal extracts form one group in regex mode.
                .PushItemAndValue("Group1", CommonLibClass.GetStringWithRegEx(lTarget, groupRegExp, System.Text.RegularExpressions.RegexOptions.None), SqlCreateClass.enumDataType.T_STRING)
            Else
                .PushItemAndValue("Group1", "", SqlCreateClass.enumDataType.T_STRING)
            End If
            If (fileRegExp.Length > 0) Then
                .PushItemAndValue("Group2", CommonLibClass.GetStringWithRegEx(lTarget, fileRegExp, System.Text.RegularExpressions.RegexOptions.None), SqlCreateClass.enumDataType.T_STRING)
            Else
                Dim lPath As String = ""
                ' For date sorts Group2 holds the file's write or creation time in year-first,
                ' zero-padded form, so a text sort on Group2 follows time order. Other sort
                ' targets without a regex store an empty Group2.
                If (sortType = "更新日" OrElse sortType = "作成日") Then
                    lPath = Path.Combine(args.Field.GetString("Path"), args.Field.GetString("FileName"))
                End If
                If (sortType = "更新日") Then
                    .PushItemAndValue("Group2", Format(File.GetLastWriteTime(lPath), "yyyy/MM/dd HH:mm:ss"), SqlCreateClass.enumDataType.T_STRING)
                ElseIf (sortType = "作成日") Then
                    .PushItemAndValue("Group2", Format(File.GetCreationTime(lPath), "yyyy/MM/dd HH:mm:ss"), SqlCreateClass.enumDataType.T_STRING)
                Else
                    .PushItemAndValue("Group2", "", SqlCreateClass.enumDataType.T_STRING)
                End If
            End If
        End With
        mFileList.SQL.ExecuteNonQuery(lSqlIdent.CreateInsert)

    End Sub

    ''' <summary>
    ''' FILE_LOOPでのソート順を取得する
    ''' </summary>
    ''' <param name="group"></param>
    ''' <param name="groupSortOrder"></param>
    ''' <param name="fileSort"></param>
    ''' <param name="sortTarget"></param>
    ''' <param name="sortOrder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFileLoopSortOrder(ByVal group As String, ByVal groupSortOrder As String, ByVal fileSort As Boolean, ByVal sortTarget As String, ByVal sortOrder As String) As String
        Dim lSortOrderBy As String

        ' Builds the ORDER BY clause for the work table. The group clause comes first, so rows of
        ' one group end up adjacent, then the file clause.
        Dim lItem As New DataClass

        Select Case group
            Case "なし(ファイル)"
                'DO NOTHING
            Case "フォルダ"
                ' An unrecognised group order label adds no group clause.
                Select Case groupSortOrder
                    Case "昇順"
                        lItem.AddData("Path asc", "")
                    Case "昇順 (自然順)"
                        ' NATURAL must be a collation registered on the SQLite connection; SQLite
                        ' rejects a statement that names an unknown collation.
                        lItem.AddData("Path collate 'NATURAL' asc", "")
                    Case "降順"
                        lItem.AddData("Path desc", "")
                    Case "降順 (自然順)"
                        lItem.AddData("Path collate 'NATURAL' desc", "")
                End Select
            Case "フルパスの一部(正規表現)"
                Select Case groupSortOrder
                    Case "昇順"
                        lItem.AddData("Group1 asc", "")
                    Case "昇順 (自然順)"
                        lItem.AddData("Group1 collate 'NATURAL' asc", "")
                    Case "降順"
                        lItem.AddData("Group1 desc", "")
                    Case "降順 (自然順)"
                        lItem.AddData("Group1 collate 'NATURAL' desc", "")
                End Select
        End Select

        ' File sorting applies only when enabled. The regex-part, modified-date and created-date
        ' targets all sort on Group2, which InsertFileListAfterEdit filled to match.
        If (fileSort) Then
            Select Case sortTarget
                Case "ファイル"
                    Select Case sortOrder
                        Case "昇順"
                            lItem.AddData("FileName asc", "")
                        Case "昇順 (自然順)"
                            lItem.AddData("FileName collate 'NATURAL' asc", "")
                        Case "降順"
                            lItem.AddData("FileName desc", "")
                        Case "降順 (自然順)"
                            lItem.AddData("FileName collate 'NATURAL' desc", "")
                    End Select
                Case "フルパス"
                    Select Case sortOrder
                        Case "昇順"
                            lItem.AddData("Path asc, FileName asc", "")
                        Case "昇順 (自然順)"
                            lItem.AddData("Path collate 'NATURAL' asc, FileName collate 'NATURAL' asc", "")
                        Case "降順"
                            lItem.AddData("Path desc, FileName desc", "")
                        Case "降順 (自然順)"
                            lItem.AddData("Path collate 'NATURAL' desc, FileName collate 'NATURAL' desc", "")
                    End Select
                Case "フルパスの一部(正規表現)", "更新日", "作成日"
                    Select Case sortOrder
                        Case "昇順"
                            lItem.AddData("Group2 asc", "")
                        Case "昇順 (自然順)"
                            lItem.AddData("Group2 collate 'NATURAL' asc", "")
                        Case "降順"
                            lItem.AddData("Group2 desc", "")
                        Case "降順 (自然順)"
                            lItem.AddData("Group2 collate 'NATURAL' desc", "")
                    End Select
            End Select
        End If

        ' GetAllDataValue joins the collected clauses with a comma. For example, folder grouping
        ' ascending with file-name sorting descending gives order by Path asc,FileName desc.
        Dim lSortOrderByString As String = lItem.GetAllDataValue(",")

        If (lSortOrderByString.Length = 0) Then
            ' With no clauses, the copy order is kept through No.
            lSortOrderBy = "order by No asc"
        Else
            lSortOrderBy = "order by " & lSortOrderByString
        End If
        Return lSortOrderBy
    End Function


    ''' <summary>
    ''' LOOP_FILEで現在処理中のファイルパスに関するコンテキスト情報をプッシュする
    ''' </summary>
    ''' <param name="filePath">現在処理中のファイルパス</param>
    ''' <param name="loopCount">繰り返し回数</param>
    ''' <param name="fileCount">処理対象のファイル総数</param>
    Public Sub PushFileLoopContext(filePath As String, loopCount As Integer, fileCount As Integer)
        ' A context records the file path, the index passed to the body and the total file count.
        ' The top entry describes the innermost running loop.
        mFileLoopContextStack.Push(New FileLoopContext() With {.CurrentFilePath = filePath, .LoopCount = loopCount, .FileCount = fileCount})
    End Sub

    ''' <summary>
    ''' ファイルループコンテキストをポップする
    ''' </summary>
    Public Sub PopFileLoopContext()
        ' Popping an empty stack is silently ignored.
        If (mFileLoopContextStack.Count > 0) Then
            mFileLoopContextStack.Pop()
        End If
    End Sub

    ''' <summary>
    ''' 指定されたSVファイルをデータクラスに入力する
    ''' </summary>
    Public Sub ReadSvFileToDataClass(svDataThread As DataClass, svFileName As String, Optional encodingArg As String = "", Optional headerLineArg As String = "0", Optional dataStartLineArg As String = "1", Optional lineKeyTypeArg As String = "", Optional fieldKeyTypeArg As String = "", Optional delimiterArg As String = "")
        ' Loads a delimited text file into svDataThread. Each data line becomes a nested thread
        ' path built from row keys, with one entry per field keyed by column number or header
        ' name. All arguments are checked before the file opens. Only exceptions of exactly type
        ' Exception are wrapped; an AppException passes through unchanged.
        Dim lSvFileName As String = svFileName
        If Not System.IO.File.Exists(lSvFileName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定されたファイルが存在しません。 {1}", mMacroName, lSvFileName))
        End If

        '-------------------
        'エンコーディングの決定
        Dim lEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        ' An empty or unrecognised encoding name keeps the shift_jis default. Auto uses
        ' DetectEncoding and falls back to the system default encoding when detection returns
        ' nothing.
        Select Case encodingArg.ToLower
            Case "shift_jis", "shiftjis", "shift jis", "shift-jis", "sjis"
                lEncoding = System.Text.Encoding.GetEncoding("shift_jis")
            Case "utf8", "utf-8"
                lEncoding = System.Text.Encoding.UTF8
            Case "utf16", "utf-16"
                lEncoding = System.Text.Encoding.Unicode
            Case "utf16be", "utf-16be"
                lEncoding = System.Text.Encoding.BigEndianUnicode
            Case "euc", "eucjp", "euc jp", "euc_jp", "euc-jp"
                lEncoding = System.Text.Encoding.GetEncoding("euc-jp")
            Case "jis", "iso-2022-jp"
                lEncoding = System.Text.Encoding.GetEncoding("iso-2022-jp")
            Case "自動", "auto"
                lEncoding = BelvoRo.Text.Ude.DetectEncoding(lSvFileName)
                If (lEncoding Is Nothing) Then
                    lEncoding = System.Text.Encoding.Default
                End If
            Case Else
        End Select

        '-------------------
        'ヘッダー行の決定
        Dim lHeaderLine As Integer = 0
        If Not Integer.TryParse(headerLineArg, lHeaderLine) OrElse 0 > lHeaderLine Then
            Throw New AppException(String.Format("{0}マクロの引数のヘッダ行は0以上の整数を指定してください。 {1}", mMacroName, headerLineArg))
        End If

        '-------------------
        'データ開始行の決定
        Dim lDataStartLine As Integer = 0
        ' Data must start after the header. Header 0 with start 1 is the default; header 1 with
        ' start 1 is rejected.
        If Not Integer.TryParse(dataStartLineArg, lDataStartLine) OrElse 1 > lDataStartLine Then
            Throw New AppException(String.Format("{0}マクロの引数のデータ開始行は1以上の整数を指定してください。 {1}", mMacroName, dataStartLineArg))
        End If

        '-------------------
        'ヘッダ行とデータ開始行の確認
        If lHeaderLine >= lDataStartLine Then
            Throw New AppException(String.Format("{0}マクロの引数のデータ開始行はヘッダ行より大きい整数を指定してください。 ヘッダ行:{1} データ開始行:{2}", mMacroName, headerLineArg, dataStartLineArg))
        End If

        '-------------------
        '行キータイプの決定
        Dim lLineKeyType As New List(Of Integer)
        ' The row-key setting lists 1-based column numbers separated by hyphens, not a range: 1-3
        ' keys each row by column 1 and then column 3, giving two nested thread levels. Empty or 0
        ' keys rows by their position instead.
        Dim lLineKeyTypeList As String() = lineKeyTypeArg.Split("-"c)
        Dim lIsLineKeyTypeNumber As Boolean = True

        If lLineKeyTypeList.Length = 1 Then
            Select Case lLineKeyTypeList(0)
                Case "0", ""
                    lIsLineKeyTypeNumber = False
            End Select
        End If

        If lIsLineKeyTypeNumber Then
            For Each lKeyInner In lLineKeyTypeList
                Dim lKeyNumber As Integer = 0
                ' Every part must be a whole number of at least 1. A value such as 2-x or 0-1 is
                ' rejected as a whole.
                If Integer.TryParse(lKeyInner, lKeyNumber) AndAlso 1 <= lKeyNumber Then
                    lLineKeyType.Add(lKeyNumber)
                Else
                    Throw New AppException(String.Format("{0}マクロの引数の行キータイプに使用できない値が指定されています。 {1}", mMacroName, lineKeyTypeArg))
                End If
            Next
        End If

        '-------------------
        '項目キータイプの決定
        Dim lFieldKeyType As String = ""
        ' Only 項目名, 番号, 0 or empty are accepted. Only 項目名 switches field keys to header names, and
        ' it needs a header line.
        Select Case fieldKeyTypeArg
            Case "項目名", "番号", "0", ""
                lFieldKeyType = fieldKeyTypeArg
                If lFieldKeyType = "項目名" AndAlso lHeaderLine = 0 Then
                    Throw New AppException(String.Format("{0}マクロの引数の項目キータイプを項目名にするには、ヘッダ行に1以上の整数を指定してください。 {1}", mMacroName, headerLineArg))
                End If
            Case Else
                Throw New AppException(String.Format("{0}マクロの引数の項目キータイプは項目名または番号を指定してください。 {1}", mMacroName, fieldKeyTypeArg))
        End Select

        '-------------------
        '区切り
        Dim lDelimiter As String = delimiterArg
        ' An empty delimiter falls back to a comma.
        If lDelimiter = "" Then lDelimiter = ","

        '-------------------------
        '読み込み
        Try
            '読み込みオープン
            Dim lSvReader As SvReader = Nothing

            ' Opening is retried through CommonLibClass.Retry. A reader still unset afterwards
            ' means every attempt threw.
            CommonLibClass.Retry(Function() As Boolean
                                     Try
                                         lSvReader = New SvReader(lSvFileName, lEncoding)
                                     Catch ex As Exception
                                         Return False
                                     End Try
                                     Return True
                                 End Function)

            '読み込みオープンエラー？
            If lSvReader Is Nothing Then
                Throw New AppException(String.Format("{0}マクロで指定されたファイルの読み込みオープンに失敗しました。 {1}", mMacroName, lSvFileName))
            End If

            '-------------------------
            '読み込み編集開始
            Using lSvReader

                '区切り文字の設定
                lSvReader.Delimiter = lDelimiter

                'ヘッダー取得変数
                Dim lFieldNameArray As String() = Nothing

                'フィールド情報キャッシュ
                Dim rLine As New List(Of String)

                '項目名フラグ
                Dim lIsFieldNameKeyType As Boolean = (lFieldKeyType = "項目名")

                '----------------------------
                Dim lLineCounter As Integer = 1

                '----------------------------
                Do While Not lSvReader.EndOfStream
                    Try
                        Dim lLineArray As String() = lSvReader.ReadLineSv()

                        ' Lines before the header, and lines between the header and the data
                        ' start, are read but ignored. lLineCounter advances in the Finally, so
                        ' skipped blank lines still count.
                        If lLineCounter = lHeaderLine Then
                            'ヘッダー行
                            lFieldNameArray = lLineArray

                        ElseIf lDataStartLine <= lLineCounter Then
                            'データ行
                            rLine.Clear()

                            '行キー編集
                            Dim lDataThread As DataClass
                            ' With key columns, blank lines are skipped because they have no key
                            ' fields. Without key columns, every data line, blank or not, gets a
                            ' thread.
                            If 0 < lLineKeyType.Count Then
                                '行キーに番号指定がある
                                If lLineArray.Length = 0 OrElse (lLineArray.Length = 1 AndAlso lLineArray(0) = "") Then
                                    Continue Do
                                End If
                                ' A key column beyond the line's field count stops the whole read
                                ' with an error naming the line.
                                Dim lMaxFieldCount As Integer = lLineArray.Length
                                For Each lKeyInner In lLineKeyType
                                    If lKeyInner <= lMaxFieldCount Then
                                        'OK
                                        rLine.Add(lLineArray(lKeyInner - 1))
                                    Else
                                        Throw New AppException(String.Format("{0}マクロの行キーの作成でエラーが発生しました。{1}行目に行キー番号{2}に対応する項目がありません。{3}行目の項目数が不足しています。{4}行目のカンマの数を注意深く確認してください。", mMacroName, lLineCounter, lKeyInner, lLineCounter, lLineCounter))
                                    End If
                                Next

                            Else
                                '行キータイプはデフォルト 行番号 > データ開始行
                                rLine.Add((lLineCounter - lDataStartLine + 1).ToString())
                            End If
                            'キーのネストを作成
                            lDataThread = svDataThread
                            For Each lKey In rLine
                                lDataThread = lDataThread.CreateThread(lKey)
                            Next

                            '項目キータイプ判定
                            Dim lFieldCounter As Integer = 0
                            ' Fields are keyed 1, 2, 3 and so on by position, or by the header
                            ' name at the same position. A line with more fields than the header
                            ' raises an error.
                            For Each lFieldEach In lLineArray
                                Dim lFieldKey As String
                                lFieldKey = (lFieldCounter + 1).ToString()

                                If lIsFieldNameKeyType Then
                                    If lFieldNameArray IsNot Nothing AndAlso
                                            lFieldCounter < lFieldNameArray.Length Then
                                        lFieldKey = lFieldNameArray(lFieldCounter)
                                    Else
                                        Throw New AppException(String.Format("{0}マクロの行キーの作成でエラーが発生しました。{1}行目の項目数がヘッダー行の項目数を超えています。{2}行目のカンマの数を注意深く確認してください。「XXX CO., LTD」のようにデータ中にカンマを含めたい場合は「""XXX CO., LTD""」のように""""で囲ってください。", mMacroName, lLineCounter, lLineCounter))
                                    End If
                                End If
                                '項目追加
                                lDataThread.AddData(lFieldEach, lFieldKey)
                                lFieldCounter += 1
                            Next
                        End If
                    Finally
                        lLineCounter += 1
                    End Try
                Loop
            End Using

        Catch ex As Exception When ex.GetType() Is GetType(Exception)
            '予期しない例外のキャッチ
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' 指定されたDataClassをSVに書く
    ''' </summary>
    Public Sub WriteSvFileFromDataClass(svDataThread As DataClass, svFileName As String, Optional encodingArg As String = "", Optional writeModeArg As String = "", Optional delimiterArg As String = "", Optional enclosingModeArg As String = "")
        ' Writes svDataThread as delimited lines: each top-level thread becomes one line of its
        ' entries whose DataType is 0, in key order, and other top-level entries are skipped. Only
        ' exceptions of exactly type Exception are wrapped, so the AppExceptions raised for bad
        ' arguments reach the caller unchanged.
        Dim lSvFileName As String = svFileName

        Try
            '-------------------------------------------------------------
            'Functionの引数の解析

            '-------------------
            'エンコーディングの決定
            Dim lEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
            ' Unlike the reader, an empty or unknown encoding is an error here. utf8 writes
            ' without a byte order mark, and utf8wb writes with one.
            Select Case encodingArg.ToLower
                Case "shift_jis", "shiftjis", "shift jis", "shift-jis", "sjis"
                    lEncoding = System.Text.Encoding.GetEncoding("shift_jis")
                Case "utf8", "utf-8"
                    lEncoding = New System.Text.UTF8Encoding(False)
                Case "utf8wb", "utf-8wb"
                    lEncoding = System.Text.Encoding.UTF8
                Case "utf16", "utf-16", "utf16le", "utf-16le"
                    lEncoding = System.Text.Encoding.Unicode
                Case "utf16be", "utf-16be"
                    lEncoding = System.Text.Encoding.BigEndianUnicode
                Case "euc", "eucjp", "euc jp", "euc_jp", "euc-jp"
                    lEncoding = System.Text.Encoding.GetEncoding("euc-jp")
                Case "jis", "iso-2022-jp"
                    lEncoding = System.Text.Encoding.GetEncoding("iso-2022-jp")
                Case Else
                    Throw New AppException(String.Format("{0}マクロの引数のエンコーディングに使用できない値が指定されています。 {1}", mMacroName, encodingArg))
            End Select

            '-------------------
            '書込み方法の決定
            Dim lWriteModeArg As String = writeModeArg
            ' An empty mode means New, and append in any letter case opens the file for appending.
            If lWriteModeArg = "" Then lWriteModeArg = "New"
            Select Case lWriteModeArg.ToLower
                Case "new", "append"
                Case Else
                    Throw New AppException(String.Format("{0}マクロの引数の書き込みモードに使用できない値が指定されています。 {1}", mMacroName, lWriteModeArg))
            End Select

            '区切り
            Dim lDelimiter As String = delimiterArg
            If lDelimiter = "" Then lDelimiter = ","

            '囲い文字モード
            Dim lEnclosingMode As String = enclosingModeArg
            ' An empty enclosing mode means 必要時, and only 常時 turns on EncloseAll.
            If lEnclosingMode = "" Then lEnclosingMode = "必要時"
            Select Case lEnclosingMode.ToLower
                Case "必要時", "常時"
                Case Else
                    Throw New AppException(String.Format("{0}マクロの引数の囲い文字に使用できない値が指定されています。 {1}", mMacroName, lEnclosingMode))
            End Select

            '-------------------------
            'ファイルパスからフォルダを抜き出す
            Dim lFolder As String = Path.GetDirectoryName(lSvFileName)

            'ファイルパスにフォルダが含まれている場合、存在チェックを行う
            If 0 < lFolder.Length AndAlso Not Directory.Exists(lFolder) Then
                'ファイルパスにフォルダが含まれていてフォルダが存在しない場合
                'フォルダを作成
                If Not CommonLibClass.Retry(Function() As Boolean
                                                ' A missing parent folder is created with retries. A
                                                ' bare file name has an empty folder part and skips
                                                ' this step.
                                                Try
                                                    Directory.CreateDirectory(lFolder)
                                                Catch ex As Exception
                                                    Return False
                                                End Try
                                                Return True
                                            End Function) Then
                    'ここに入った場合は作成処理で例外が発生した場合
                    Throw New AppException(String.Format("{0}マクロで指定されたファイルのフォルダ作成に失敗しました。 {1}", mMacroName, lSvFileName))
                End If
            End If

            '-------------------------
            '書込み

            '書込みオープン
            Dim lSvWriter As SvWriter = Nothing

            ' Opening is retried, and the writer stays Nothing only if every attempt threw.
            CommonLibClass.Retry(Function() As Boolean
                                     Try
                                         lSvWriter = New SvWriter(lSvFileName, lWriteModeArg.ToLower = "append", lEncoding)
                                     Catch ex As Exception
                                         Return False
                                     End Try
                                     Return True
                                 End Function)

            '書込みオープンエラー？
            If lSvWriter Is Nothing Then
                Throw New AppException(String.Format("{0}マクロで指定されたファイルの書き込みオープンに失敗しました。 {1}", mMacroName, lSvFileName))
            End If

            '-------------------------
            '書込み編集開始
            Using lSvWriter

                '区切り文字と囲い文字の設定
                lSvWriter.Delimiter = lDelimiter
                lSvWriter.EncloseAll = (lEnclosingMode = "常時")

                For Each lDataKey In svDataThread.Key
                    ' Only threads at the top level produce lines. Within a line's thread, only
                    ' entries whose DataType is 0 are collected, so threads nested deeper are not
                    ' written.
                    If svDataThread.DataType(lDataKey) = DataClass.eDataType.Thread Then
                        Dim lDataThread As DataClass = svDataThread.Thread(lDataKey)

                        'フィールド情報キャッシュ
                        Dim lLine As New List(Of String)

                        For Each lKey In lDataThread.Key
                            If lDataThread.DataType(lKey) = 0 Then
                                lLine.Add(lDataThread.DataValue(lKey))
                            End If
                        Next
                        lSvWriter.WriteLineSv(lLine.ToArray)
                    End If
                Next
            End Using

        Catch ex As Exception When ex.GetType() Is GetType(Exception)
            '予期しない例外のキャッチ
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Sub

End Class
