' Runs one configured batch from start to finish. The constructor finds the batch node by its
' display text under Home\BatchList and opens the file-list database. It then gives one tokenizer
' to both the macro object and the parser, and registers log files with the message controller.
' Exec checks the schedule settings and the file-list record count to decide whether to log and
' whether to run, then passes the batch node to ExcProc, which runs each child node through a
' handler class chosen by its Tag. Every handler gets this instance, the data manager, the file
' list and the message controller, so those objects are shared by the whole run. Exec's cleanup
' commits and clears the file list, closes the logs and resets IsRunning; Dispose releases the
' file list, the logs and any Excel or PDF object held by the data manager.
Imports BelvoRo

''' <summary>
''' Implements IDisposable because it owns the file-list connection, the registered log files and
''' whatever Excel or PDF objects the data manager collects during a run.
''' </summary>
Public Class AppExecClass
    Implements IDisposable
    Private mCancel As Boolean

    ''' <summary>
    ''' ファイルループの処理をキャンセルするフラグ
    ''' </summary>
    Private mFileLoopCancel As Boolean
    ''' <summary>
    ''' The batch node found at construction. It is the same node as CurrentData when the
    ''' constructor finishes.
    ''' </summary>
    Public ReadOnly Property BatchTopThread As TreeDBClass
        Get
            Return mBatchTopThread
        End Get
    End Property
    ''' <summary>
    ''' Settings thread of the batch being run. Exec logs its Text, reads txtBatchErrorProc from it
    ''' on error, and passes it to ExcProc as the root of the node walk.
    ''' </summary>
    Private mCurrent As TreeDBClass
    Private mBatchTopThread As TreeDBClass
    ''' <summary>
    ''' Folder that encloses the found batch, as set by SearchSettingName. It is Nothing when the
    ''' batch sits directly under BatchList.
    ''' </summary>
    Private mCurrentFolderThread As TreeDBClass
    ''' <summary>
    ''' Lets callers see which folder holds the batch. Its value is only meaningful after the full
    ''' constructor has run its lookup.
    ''' </summary>
    Public ReadOnly Property CurrentFolderThread As TreeDBClass
        Get
            Return mCurrentFolderThread
        End Get
    End Property
    'ThreadDBを追加で読み込んで設定などが入ってるDBから読むため(readonlyにしたい readonly指定はコンストラクタ中で入れられる
    Private mConfig As TreeDBClass
    ''' <summary>
    ''' Kept for the object's lifetime after construction. None of the methods shown here read it.
    ''' </summary>
    Private mAppIni As AppIniFileClass
    ''' <summary>
    ''' Batch display name used for the lookup. It is also passed to AppMacroClass and to every
    ''' handler that ExcProc creates.
    ''' </summary>
    Private mBatchKey As String
    ''' <summary>
    ''' Empty for a manual batch run. When set, it is the key of a node under Home in
    ''' gConfigSchedule, and both Exec and LogRegist read that node's ScheduleType settings.
    ''' </summary>
    Private mScheduleKey As String
    ''' <summary>
    ''' Message controller shared with AppMacroClass and every handler. CreateLogClass registers log
    ''' writers on it, so messages sent to it can also reach the log files.
    ''' </summary>
    Private mMsg As MessageControlClass

    ''' <summary>
    ''' メッセージコントロールオブジェクト
    ''' </summary>
    Public ReadOnly Property Msg As MessageControlClass
        Get
            Return mMsg
        End Get
    End Property
    ''' <summary>
    ''' Maps each macro-expanded log file path to its LogClass. Two settings that expand to the same
    ''' path therefore share one LogClass, and LogClose closes it only once.
    ''' </summary>
    Private mLog As New Hashtable
    ''' <summary>
    ''' File-list database wrapper created by OpenDatabase. Exec reopens it only when it is Nothing;
    ''' it is not set back to Nothing after DisConnect.
    ''' </summary>
    Private mFileList As AppFileListClass
    ''' <summary>
    ''' Object currently executing. Exec sets it to this instance, and ExcProc then replaces it with
    ''' each handler just before calling that handler's Exec.
    ''' </summary>
    Private mCurrentProcObject As Object
    ''' <summary>
    ''' A single tokenizer shared by mAppMacro and mParse. ParseMacro clears it before every parse,
    ''' so parses reuse the same state object instead of owning separate ones.
    ''' </summary>
    Private mSt As StringTokenizerOfeDocArrangementClass
    Private mParse As ParseOfeDocArrangementClass
    Private mAppMacro As AppMacroClass
    Private mDbFilePath As String
    ''' <summary>
    ''' Optional text from the full constructor. It is handed unchanged to AppMacroClass; an empty
    ''' string when not supplied.
    ''' </summary>
    Private mOptionString As String
    ''' <summary>
    ''' バッチ個別の情報を保持するオブジェクト
    ''' </summary>
    Private mUserData As DataClass
    ''' <summary>
    ''' バッチ実行中に使用するデータオブジェクトを保持して
    ''' 管理するためのオブジェクト
    ''' </summary>
    Private mDataManager As New AppDataManagerClass
    ''' <summary>
    ''' ファイルループの状態をスタックで管理するオブジェクト 2014/12/19
    ''' </summary>
    Private mLoopFileProcStack As New Stack(Of Boolean)
    ''' <summary>
    ''' バッチが実行中かどうかのプロパティ。読み取り専用
    ''' </summary>
    ''' <remarks>2015/12/29 バッチが実行中かどうかのプロパティ。読み取り専用。スケジュールから参照する。</remarks>
    Private mIsRunning As Boolean
    ''' <summary>
    ''' True only while Exec is running. It is set before the Try block and reset in the innermost
    ''' Finally, so it goes back to False even when cleanup fails.
    ''' </summary>
    Public ReadOnly Property IsRunning As Boolean
        Get
            Return mIsRunning
        End Get
    End Property

    ''' <summary>
    ''' Read by ExcProc only to suppress the per-node completion message. Setting it does not break
    ''' out of the node loop in ExcProc.
    ''' </summary>
    Public Property Cancel As Boolean
        Get
            Return mCancel
        End Get
        Set(value As Boolean)
            mCancel = value
        End Set
    End Property

    ''' <summary>
    ''' ファイルループの処理をキャンセルするフラグ 2015/12/14
    ''' </summary>
    Public Property FileLoopCancel As Boolean
        Get
            Return mFileLoopCancel
        End Get
        Set(ByVal value As Boolean)
            mFileLoopCancel = value
        End Set
    End Property

    Public ReadOnly Property DbFilePath As String
        Get
            Return mDbFilePath
        End Get
    End Property

    ''' <summary>
    ''' バッチで使用するユーザーデータ
    ''' </summary>
    Public ReadOnly Property UserData As DataClass
        Get
            Return mUserData
        End Get
    End Property

    Public ReadOnly Property CurrentProcObject As Object
        Get
            Return mCurrentProcObject
        End Get
    End Property

    Public ReadOnly Property AppMacro As AppMacroClass
        Get
            Return mAppMacro
        End Get
    End Property

    ''' <summary>
    ''' バッチ実行中に使用するデータオブジェクトを保持して
    ''' 管理するためのオブジェクト
    ''' </summary>
    Public ReadOnly Property DataManager As AppDataManagerClass
        Get
            Return mDataManager
        End Get
    End Property

    Public ReadOnly Property CurrentData As TreeDBClass
        Get
            Return mCurrent
        End Get
    End Property

    Public ReadOnly Property Config As TreeDBClass
        Get
            Return mConfig
        End Get
    End Property

    ''' <summary>
    ''' Exposes the Stack(Of Boolean) to callers. Nothing in this class pushes or pops it; the
    ''' caller decides what each entry means.
    ''' </summary>
    Public ReadOnly Property LoopFileProcStack As Stack(Of Boolean)
        Get
            Return mLoopFileProcStack
        End Get
    End Property

    ''' <summary>
    ''' 実行するための準備をする
    ''' </summary>
    Public Sub New(ByVal aBatchKey As String, ByVal aScheduleKey As String, ByVal aMsg As MessageControlClass, ByVal aDbFile As String, ByVal aConfig As TreeDBClass, ByVal aAppIni As AppIniFileClass, ByVal aServiceMode As Boolean, Optional ByVal aOptionString As String = "")
        ' The order of steps matters. OpenDatabase runs before AppMacroClass is built, so the
        ' macro object receives a non-null file list. LogRegist runs last because CreateLogClass
        ' expands paths through ParseMacro, which needs mSt and mParse, and the batch branch also
        ' reads mCurrent.
        MyBase.New()
        mBatchKey = aBatchKey
        mScheduleKey = aScheduleKey
        mMsg = aMsg
        mDataManager = New AppDataManagerClass()
        mDbFilePath = aDbFile
        mConfig = aConfig
        mAppIni = aAppIni
        ' gServiceMode is a shared global, so constructing a batch changes the mode that every
        ' other user of gServiceMode sees.
        gServiceMode = aServiceMode
        mOptionString = aOptionString
        mFileLoopCancel = False
        mCancel = False
        mIsRunning = False
        OpenDatabase()
        ' Looks the batch up by display text, not by key, under Home\BatchList of the supplied
        ' config. The search also sets mCurrentFolderThread as a side effect.
        mCurrent = SearchSettingName(mConfig.Thread("Home").Thread("BatchList"), aBatchKey)
        ' A missing batch name stops construction with an AppException, so no batch-level log is
        ' registered for a name that cannot be found.
        If mCurrent Is Nothing Then
            Throw New AppException("設定「" & aBatchKey & "」が見つかりません。" & Environment.NewLine &
                                   "以前に存在したバッチ処理が削除されたか、リネームされた可能性があります。")
        End If
        mBatchTopThread = mCurrent
        mUserData = New DataClass()
        mSt = New StringTokenizerOfeDocArrangementClass()
        mAppMacro = New AppMacroClass(mSt, mMsg, gServiceMode, Me, mDataManager, mFileList, mUserData, aBatchKey, mOptionString, Nothing)
        mParse = New ParseOfeDocArrangementClass(mSt, mAppMacro.pMacro)
        ' Routes file-loop constructs found while parsing macro text to mAppMacro.ExecuteFileLoop.
        ' Parsing and file-loop execution therefore work on the same macro state.
        mParse.OnFileLoopExecute = AddressOf mAppMacro.ExecuteFileLoop
        LogRegist()
    End Sub
    ''' <summary>
    ''' マクロ文の実行テストをするための初期化処理  sbwf020haadと20hafcで利用
    ''' </summary>
    Public Sub New()
        ' Builds only the tokenizer, the macro object and the parser, so ParseMacro can run on its
        ' own. No batch lookup, database opening or log registration happens here, and mMsg and
        ' mFileList are passed to AppMacroClass as Nothing.
        MyBase.New()
        mDataManager = New AppDataManagerClass()

        mUserData = New DataClass()
        mSt = New StringTokenizerOfeDocArrangementClass()
        mAppMacro = New AppMacroClass(mSt, mMsg, gServiceMode, Me, mDataManager, mFileList, mUserData, "", "", Nothing)
        mParse = New ParseOfeDocArrangementClass(mSt, mAppMacro.pMacro)
        mParse.OnFileLoopExecute = AddressOf mAppMacro.ExecuteFileLoop
    End Sub

    ''' <summary>
    ''' 名称を検索する
    ''' </summary>
    Private Function SearchSettingName(ByVal aThread As TreeDBClass, ByVal aSettingName As String, Optional ByVal aParentFolder As TreeDBClass = Nothing) As TreeDBClass

        ' Depth-first search in key order; the first match wins. A child tagged BatchType matches
        ' when its Text equals the name. A child tagged FolderType is searched recursively, with
        ' that folder passed as the parent. For example, BatchList > folder A > batch X: searching
        ' X recurses into A, returns X and sets mCurrentFolderThread to A.
        With aThread
            For Each lKey As String In .Keys()
                If .DataType(lKey) = TreeDBClass.eDataType.Thread Then
                    With .Thread(lKey)
                        If .Exists("Tag") AndAlso .DataValue("Tag") = "BatchType" Then
                            If .Exists("Text") AndAlso .DataValue("Text") = aSettingName Then
                                ' Set only on a match. When the name is not found anywhere, the
                                ' field keeps whatever value it already had.
                                mCurrentFolderThread = aParentFolder
                                Return aThread.Thread(lKey)
                            End If
                        ElseIf .Exists("Tag") AndAlso .DataValue("Tag") = "FolderType" Then
                            Dim lCurrent As TreeDBClass = SearchSettingName(aThread.Thread(lKey), aSettingName, aThread.Thread(lKey))
                            If Not lCurrent Is Nothing Then Return lCurrent
                        End If
                    End With
                End If
            Next
        End With

        ' Reached when no BatchType node at any depth has the requested Text. The constructor
        ' turns this Nothing into an AppException.
        Return Nothing
    End Function

    ''' <summary>
    ''' 実行開始
    ''' </summary>
    Public Sub Exec(Optional ByVal aNotClearFileList As Boolean = False)
        ' Disposed by AppExecScheduleClass.BeforeExecProc when the exec condition is False.
        If disposedValue Then Exit Sub

        ' lProcName receives the schedule's Text but is not used later in this method.
        Dim lProcName As String = String.Empty
        Dim lFileListCount As Integer
        Dim lSubMessageOut As Boolean = False
        Dim lTargetFileCheck As Boolean = False
        Dim lLogOut As Boolean = False
        Dim lProcAct As Boolean = False
        Dim lStopWatch As New Stopwatch
        ' Timing starts before the database is opened, so the elapsed time in the end message
        ' includes transaction setup and the commit in Finally.
        lStopWatch.Start()
        mIsRunning = True
        Try

            ' Covers an instance made by the parameterless constructor, where the database was
            ' never opened. OpenDatabase also hands the new file list to mAppMacro.
            If mFileList Is Nothing Then OpenDatabase()
            ' The transaction opened here stays open for the whole run. It is committed in Finally
            ' whether the batch succeeds or fails.
            mFileList.BeginTransaction()
            lFileListCount = mFileList.GetFileListRecordCount

            If mScheduleKey <> "" Then
                lProcName = gConfigSchedule.Thread("Home").Thread(mScheduleKey).DataValue("Text")
                With gConfigSchedule.Thread("Home").Thread(mScheduleKey).Thread("ScheduleType")
                    ' Reads chkWriteLogNoFile without an Exists check, so a schedule node missing
                    ' that entry depends on how TreeDBClass.Thread handles an unknown key.
                    If .Thread("chkWriteLogNoFile").DataValue("Checked") = "True" Then lSubMessageOut = True
                    If .Exists("chkRunIfFileExists") AndAlso
                        .DataType("chkRunIfFileExists") = TreeDBClass.eDataType.Thread Then
                        With .Thread("chkRunIfFileExists")
                            If .Exists("Checked") AndAlso .DataType("Checked") = TreeDBClass.eDataType.StringData AndAlso
                            .DataValue("Checked") = "True" Then
                                lTargetFileCheck = True
                            End If
                        End With

                    End If
                End With
            End If
            ' The "no files" rules apply only to scheduled runs. Example: a scheduled run with 0
            ' file records, chkWriteLogNoFile on and chkRunIfFileExists on logs start and end but
            ' skips the run. With 5 records, or when mScheduleKey is empty, it both logs and runs.
            If mScheduleKey <> "" AndAlso lFileListCount = 0 Then
                lLogOut = lSubMessageOut
                lProcAct = Not lTargetFileCheck
            Else
                lLogOut = True
                lProcAct = True
            End If
            If lLogOut Then
                mMsg.MessageOut(mCurrent.DataValue("Text") & ":開始", "正常", "")
            End If
            If lProcAct Then
                ' Marks the batch itself as current until ExcProc replaces it with the first
                ' handler.
                mCurrentProcObject = Me
                ExcProc(mCurrent, 1, Me)
            End If

        Catch ex As Exception
            Try
                ' Runs the batch's own error-handling macro text before reporting the error. If
                ' that macro or the settings lookup fails, only a generic message carrying the
                ' original exception text is sent.
                With mCurrent.Thread("BatchType").Thread("txtBatchErrorProc")
                    If .DataValue("Text") <> "" Then
                        ParseMacro(.DataValue("Text"))
                    End If
                End With
            Catch ex2 As Exception
                mMsg.MessageOut("実行処理でエラーが発生しました。 " & ex.Message, "エラー", "")
            End Try

            ' Reports the original failure in its formatted form. If sending fails, it reports the
            ' second exception under the "エラー画面のみ" category instead.
            Try
                Dim lMessage As String = GetErrorMessage(ex)
                mMsg.MessageOut(lMessage, "エラー", "")
            Catch ex2 As Exception
                Dim lMessage As String = GetErrorMessage(ex2)
                mMsg.MessageOut(lMessage, "エラー画面のみ", "")
            End Try

        Finally
            Try
                lStopWatch.Stop()
                ' Runs on success and on failure, so the data manager finishes its per-run work
                ' even when the batch threw.
                mDataManager.AfterProc()
                If Not mFileList Is Nothing Then
                    mFileList.Commit()
                    ' The caller's aNotClearFileList flag is passed through to ClearAll, after the
                    ' commit, so that ClearAll sees the committed state.
                    mFileList.ClearAll(aNotClearFileList)
                    mFileList.DisConnect()
                End If
                If lLogOut Then
                    ' Elapsed time uses the standard TimeSpan format. For example, a run of 65.5
                    ' seconds prints as 00:01:05.5000000.
                    mMsg.MessageOut(mCurrent.DataValue("Text") & ":終了 処理時間:" & lStopWatch.Elapsed.ToString, "正常", "")
                End If
            Catch ex As Exception
                Try
                    Dim lMessage As String = GetErrorMessage(ex)
                    mMsg.MessageOut(lMessage, "エラー", "")
                Catch ex2 As Exception
                    Dim lMessage As String = GetErrorMessage(ex2)
                    mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                End Try
            Finally
                ' Reached whether or not the cleanup steps above succeeded.
                mIsRunning = False
                ' Closes every LogClass that LogRegist registered at construction. It runs even
                ' when the commit or ClearAll threw.
                LogClose()
                If Not mFileList Is Nothing Then mFileList.DisConnect()
            End Try
        End Try

    End Sub


    Private Sub LogClose()
        ' The Count check only skips the loop; each stored value is closed once, even when several
        ' settings share one path.
        If mLog.Count > 0 Then
            For Each lItem As LogClass In mLog.Values
                lItem.Close()
            Next
        End If
    End Sub

    ''' <summary>
    ''' 処理の本体
    ''' </summary>
    Public Sub ExcProc(ByVal vCurrent As TreeDBClass, ByVal vProcLevel As Integer, ByVal vParent As Object)

        ' lProcName records the Text of the node being processed so the Catch block can tag the
        ' error with it.
        Dim lProcName As String = ""
        Dim lError As Boolean = False

        ' Pushes one frame per call so the data manager can separate nested calls. The matching
        ' pop comes before the summary exception at the end, so the stack is back in balance when
        ' the error propagates.
        mDataManager.PushProcStack()

        With vCurrent
            For Each lKey As String In .Keys
                If .DataType(lKey) = TreeDBClass.eDataType.Thread Then
                    With .Thread(lKey)
                        ' Only child threads whose ThreadType is "Node" are run. Plain values and
                        ' non-node threads, such as the settings thread named by a node's Tag, are
                        ' skipped.
                        If .Exists("ThreadType") AndAlso .DataValue("ThreadType") = "Node" Then
                            Try
                                MessageOut(vCurrent, .DataValue("Text") & "処理中")
                                lProcName = .DataValue("Text")

                                ' Each Case builds a handler from the same shared objects, plus
                                ' the node's own subthread named after its Tag. A node tagged
                                ' "IfType", for example, reads its settings from its "IfType"
                                ' child. A Tag that no Case matches runs nothing, but the node
                                ' still gets a completion message.
                                Select Case .DataValue("Tag")

                                    Case "IfType"
                                        Dim lIfCls As New AppIfClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lIfCls
                                        lIfCls.Exec()
                                    Case "LoopType"

                                        Dim lLoopCls As New AppLoopClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopCls
                                        lLoopCls.Exec()
                                    Case "LoopFileType"

                                        Dim lLoopFileCls As New AppLoopFileClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopFileCls
                                        lLoopFileCls.Exec()
                                    ' Comment nodes run no handler. They still receive the 処理中 and
                                    ' 完了 status messages.
                                    Case "CommentType"
                                    Case "FileMoveType"
                                        Dim lFileMove As New AppFileMoveCopyClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lFileMove
                                        ' Move and copy use the same class. Type must be set
                                        ' before Exec to pick the behavior.
                                        lFileMove.Type = AppFileMoveCopyClass.eType.Move
                                        lFileMove.Exec()
                                    Case "FileCopyType"
                                        Dim lFileCopy As New AppFileMoveCopyClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lFileCopy
                                        lFileCopy.Type = AppFileMoveCopyClass.eType.Copy
                                        lFileCopy.Exec()
                                    Case "DeleteFileType"
                                        Dim lDeleteFile As New AppDeleteFileClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lDeleteFile
                                        lDeleteFile.Exec()
                                    Case "CommandType"
                                        Dim lCommandCls As New AppCommandExecClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lCommandCls
                                        lCommandCls.Exec()
                                    Case "CreateFolderType"
                                        Dim lCreateFolder As New AppCreateFolderClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lCreateFolder
                                        lCreateFolder.Exec()
                                    Case "ConvertPdfType"
                                        Dim lConvertPdfCls As New AppConvertPdfClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lConvertPdfCls
                                        lConvertPdfCls.Exec()

                                    Case "MacroType"
                                        Dim lMacroCls As New AppMacroExecClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lMacroCls
                                        lMacroCls.Exec()
                                    Case "ReadTextType"
                                        Dim lReadTextCls As New AppReadTextClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lReadTextCls
                                        lReadTextCls.Exec()
                                    Case "LoopTextType"
                                        Dim lLoopTextCls As New AppLoopTextClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopTextCls
                                        lLoopTextCls.Exec()
                                    Case "WriteTextOpenType"
                                        Dim lWriteTextOpenCls As New AppWriteTextOpenClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lWriteTextOpenCls
                                        lWriteTextOpenCls.Exec()
                                    Case "WriteTextType"
                                        Dim lWriteTextCls As New AppWriteTextClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lWriteTextCls
                                        lWriteTextCls.Exec()
                                    Case "WriteTextCloseType"
                                        Dim lWTCloseCls As New AppWriteTextCloseClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lWTCloseCls
                                        lWTCloseCls.Exec()
                                    Case "DbConnectType"
                                        Dim lDbConnCls As New AppDbConnectClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lDbConnCls
                                        lDbConnCls.Exec()
                                    Case "ExecuteSqlType"
                                        Dim lExecSqlCls As New AppExecuteSqlClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lExecSqlCls
                                        lExecSqlCls.Exec()
                                    Case "LoopRecordType"

                                        Dim lLoopRecordCls As New AppLoopRecordClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopRecordCls
                                        lLoopRecordCls.Exec()
                                    Case "SearchFileType"
                                        Dim lSearchFileCls As New AppSearchFileClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lSearchFileCls
                                        lSearchFileCls.Exec()

                                    Case "SearchProcessType"
                                        Dim lSearchProcessCls As New AppSearchProcessClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lSearchProcessCls
                                        lSearchProcessCls.Exec()

                                    Case "LoopProcessType"
                                        Dim lLoopProcessCls As New AppLoopProcessClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopProcessCls
                                        lLoopProcessCls.Exec()

                                    Case "ArchiveType"
                                        Dim lArchiveCls As New AppArchiveClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lArchiveCls
                                        lArchiveCls.Exec()

                                    Case "ConvertXdwType"
                                        Dim lConvertXdwCls As New AppConvertXdwClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lConvertXdwCls
                                        lConvertXdwCls.Exec()

                                    '---2014/07/29---
                                    Case "OpenXdwType"
                                        Dim lOpenXdwCls As New AppOpenXdwClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lOpenXdwCls
                                        lOpenXdwCls.Exec()

                                    Case "CloseXdwType"
                                        Dim lCloseXdwCls As New AppCloseXdwClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lCloseXdwCls
                                        lCloseXdwCls.Exec()

                                    Case "LoopXdwPageType"
                                        Dim lLoopXdwPageCls As New AppLoopXdwPageClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopXdwPageCls
                                        lLoopXdwPageCls.Exec()

                                    Case "LoopXdwAnnotationType"
                                        Dim lLoopXdwAnnotationfCls As New AppLoopXdwAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lLoopXdwAnnotationfCls
                                        lLoopXdwAnnotationfCls.Exec()

                                    Case "XdwGetAnnotationType"
                                        Dim lXdwGetAnnotationCls As New AppXdwGetAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lXdwGetAnnotationCls
                                        lXdwGetAnnotationCls.Exec()

                                    Case "PasteAnnoTextType"
                                        Dim lPasteAnnoTextCls As New AppPasteTextAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lPasteAnnoTextCls
                                        lPasteAnnoTextCls.Exec()

                                    Case "PasteAnnoQrType"
                                        Dim lPasteAnnoQrCls As New AppPasteQrAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lPasteAnnoQrCls
                                        lPasteAnnoQrCls.Exec()

                                    Case "PasteAnnoImageType"
                                        Dim lPasteAnnoImageCls As New AppPasteImageAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lPasteAnnoImageCls
                                        lPasteAnnoImageCls.Exec()

                                    Case "PasteAnnoRectType"
                                        Dim lPasteAnnoRectCls As New AppPasteRectAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lPasteAnnoRectCls
                                        lPasteAnnoRectCls.Exec()

                                    Case "PasteAnnoStraightLineType"
                                        Dim lPasteAnnoStraightLineCls As New AppPasteStraightLineAnnotationClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lPasteAnnoStraightLineCls
                                        lPasteAnnoStraightLineCls.Exec()
                                    Case "PrintXdwType"
                                        Dim lPrintXdwCls As New AppPrintXdwClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lPrintXdwCls
                                        lPrintXdwCls.Exec()
                                    Case "ImagingXdwType"
                                        Dim lImagingCls As New AppImagingXdwClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lImagingCls
                                        lImagingCls.Exec()
                                    Case "DecodeQrType"
                                        Dim lDecodeQrCls As New AppDecodeQrClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lDecodeQrCls
                                        lDecodeQrCls.Exec()
                                    Case "DecodeQr2Type"
                                        Dim lDecodeQr2Cls As New AppDecodeQr2Class(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lDecodeQr2Cls
                                        lDecodeQr2Cls.Exec()
                                    Case "OcrType"
                                        Dim lOcrCls As New AppOcrClass(Me, mBatchKey, vCurrent.Thread(lKey).Thread(.DataValue("Tag")), mDataManager, mFileList, mMsg, vProcLevel, vParent)
                                        mCurrentProcObject = lOcrCls
                                        lOcrCls.Exec()
                                        '---2014/07/29---
                                End Select

                                ' The status message is skipped while Cancel is True. The loop
                                ' still goes on to the next node.
                                If Not Cancel Then MessageOut(vCurrent, .DataValue("Text") & "完了")

                            Catch ex As Exception
                                ' Stamps the failing node's Text on the exception so the formatted
                                ' message names the step that failed.
                                If TypeOf ex Is AppException Then
                                    DirectCast(ex, AppException).ProcName = lProcName
                                End If
                                Dim lMessage As String = GetErrorMessage(ex)
                                ' AppMacro.ErrorMessage keeps only the latest failure; each later
                                ' failing node overwrites it.
                                AppMacro.ErrorMessage = lMessage
                                mDataManager.CountUpError()
                                mMsg.MessageOut(lMessage, "エラー", "")
                                ' The error is caught per node, so the remaining sibling nodes
                                ' still run after one fails.
                                lError = True
                            End Try

                        End If
                    End With
                End If
            Next

        End With

        mDataManager.PopProcStack()
        ' Raised once after all siblings have been tried, however many failed. At the next level
        ' up, such as the Catch in Exec, it appears as a single failure.
        If lError Then
            Throw New AppException("処理の一部でエラーが発生しました。")
        End If
    End Sub

    ''' <summary>
    ''' メッセージ出力
    ''' </summary>
    Public Sub MessageOut(ByVal vCurrent As TreeDBClass, ByVal vMessage As String)

        ' Prints status only when vCurrent has a LoopFileType child whose cboLoopTarget is
        ' "MainFileList". In every other case the method outputs nothing.
        With vCurrent
            If .Exists("LoopFileType") Then
                With .Thread("LoopFileType")
                    If .Thread("cboLoopTarget").DataValue("SelectedValue") = "MainFileList" Then
                        If .Thread("cboLoopFileGroup").DataValue("SelectedValue") = "File" Then
                            ' With group "File", one message is sent, tagged with the file name
                            ' that the data manager maps from the current tree path.
                            mMsg.MessageOut(vMessage, "状態", mDataManager.GetFileNameByPathKey(vCurrent.GetPathOfKey))
                        Else
                            'フルパスからいきなり情報を取得はできないため、
                            'カレントのツリー位置からレベル、プロセス番号を取得            2014/12/10
                            Dim lProcNo As Integer = mFileList.GetProcNo("InputFileList")

                            ' For grouped loops, selects FileListGroup rows whose Level matches
                            ' the current tree depth and whose ProcNo matches the InputFileList
                            ' process number, then sends one message per row.
                            Dim lSql As New SqlCreateClass(New SqlModuleSQLite, mFileList.SQL)
                            lSql.AddTable("FileListGroup")
                            lSql.PushItem("*")
                            With lSql.Block("and", "条件", "")
                                .AddOperator("Level", "=", CStr(GetTreeLevel(vCurrent.GetPathOfKey)), SqlCreateClass.enumDataType.T_STRING, "")
                                .AddOperator("ProcNo", "=", CStr(lProcNo), SqlCreateClass.enumDataType.T_STRING, "")
                            End With
                            lSql.Where = lSql.Block("条件", "SqlBlockClassNullString", "").CreateWhere

                            'データセットのファイルパスを取得しファイルに出力
                            mFileList.SQL.Read(lSql.CreateSelect,
                                Sub(args As BaseDatabase.EventArgsRead)
                                    Try
                                        ' Joins the stored folder and file name with a backslash.
                                        ' For example, Path C:\in and FileName a.pdf give
                                        ' C:\in\a.pdf.
                                        Dim lPath As String = args.Field.GetString("Path") & "\" & args.Field.GetString("FileName")
                                        mMsg.MessageOut(vMessage, "状態", lPath)

                                    Catch ex As Exception
                                        Throw ex
                                    End Try
                                End Sub, Nothing)
                        End If
                    End If
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' マクロ文を解釈して値に展開したものを返す
    ''' </summary>
    Public Function ParseMacro(ByVal vText As String) As String
        Try
            ' Clears tokenizer state left by the previous parse and turns escape mode off before
            ' loading the new text, so each call starts from the same state.
            mSt.Clear()
            mSt.EscapeMode = False
            mSt.Text = vText
            ' Entry parses the text and returns the macro-expanded result.
            Return mParse.Entry
        Catch ex As AppException
            ' AppExceptions pass through unchanged. Other exceptions are wrapped with a title and
            ' the source text as detail, so the message shows which macro failed.
            Throw ex
        Catch ex As Exception
            Throw New AppException(ex.Message) With {.TitleMessage = "マクロ文の解析でエラー", .DetailMessage = vText}
        End Try
    End Function


    ''' <summary>
    ''' Sends a start message, then lets FileSystemClass.OpenCheck wait up to aOpenCheckTime. A
    ''' timeout is reported as an error and returns False.
    ''' </summary>
    Public Function FileOpenCheck(ByVal aFilePath As String, ByVal aBatchName As String, ByVal aOpenCheckTime As Integer) As Boolean

        mMsg.MessageOut(String.Format("{0}:オープンチェック ({1})", aBatchName, aFilePath), "正常", "")
        If Not FileSystemClass.OpenCheck(aFilePath, aOpenCheckTime) Then
            mMsg.MessageOut(String.Format("{0}:オープンチェックタイムアウト [{1}]", aBatchName, aFilePath), "エラー", "")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Works like FileOpenCheck, but asks FileSystemClass.FileSizeCheck whether the size check
    ''' passes within aSizeCheckTime; a failure is reported as a mismatch.
    ''' </summary>
    Public Function FileSizeCheck(ByVal aFilePath As String, ByVal aBatchName As String, ByVal aSizeCheckTime As Integer) As Boolean
        mMsg.MessageOut(String.Format("{0}:サイズチェック ({1})", aBatchName, aFilePath), "正常", "")
        If Not FileSystemClass.FileSizeCheck(aFilePath, aSizeCheckTime) Then
            mMsg.MessageOut(String.Format("{0}:サイズチェック不一致 [{1}]", aBatchName, aFilePath), "エラー", "")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' ログオブジェクトの登録
    ''' </summary>
    ''' <remarks>このソース 2015/12/21</remarks>
    Private Sub LogRegist()
        ' スケジュールの処理で起動された時
        '2015/09/10 スケジュールログがある時
        If Not String.IsNullOrWhiteSpace(mScheduleKey) Then
            ' Builds tree paths under the schedule node. For key S1, the enable flag is read from
            ' \Home\S1\ScheduleType\chkWriteLog\.
            Dim lScheduleKey As String = String.Format("\Home\{0}\ScheduleType\", mScheduleKey)
            Dim lChkWriteLogNoFile As String = String.Format("{0}chkWriteLog\", lScheduleKey)
            Dim lScheduleLogFilePath As String = String.Format("{0}txtScheduleLogFile\", lScheduleKey)
            Dim lScheduleErrLogFilePath As String = String.Format("{0}txtScheduleErrLogFile\", lScheduleKey)

            ' スケジュールログの書き込みをしない場合かどうか

            ' スケジュールのログファイルパスを設定
            Dim lWriteScheduleLog As Boolean = False
            ' Schedule logging is enabled only when Checked is the string "True" and both the log
            ' and error-log path entries exist. Otherwise the code falls through to the batch
            ' settings below.
            If gConfigSchedule.ExistsOfPath(lChkWriteLogNoFile) Then
                Dim lTreeDb As TreeDBClass = gConfigSchedule.ThreadOfPath(lChkWriteLogNoFile)
                If lTreeDb.Exists("Checked") AndAlso lTreeDb.DataType("Checked") = TreeDBClass.eDataType.StringData AndAlso
                lTreeDb.DataValue("Checked") = "True" AndAlso gConfigSchedule.ExistsOfPath(lScheduleLogFilePath) AndAlso
                gConfigSchedule.ExistsOfPath(lScheduleErrLogFilePath) Then lWriteScheduleLog = True
            End If

            If lWriteScheduleLog Then
                ' スケジュールログ
                Dim lScheduleThread As TreeDBClass = gConfigSchedule.ThreadOfPath(lScheduleKey)

                Try
                    ' Makes three registrations in turn. Error messages go to the error log (Log1,
                    ' Err suffix) and also to the normal log (Log2). Normal messages go to the
                    ' normal log (Log1). Each is wrapped on its own, so one failure does not block
                    ' the others.
                    CreateLogClass(lScheduleThread, "エラー", "Log1", "Schedule", "Err")
                Catch ex As Exception
                    Dim lMessage As String = GetErrorMessage(ex)
                    mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                End Try

                Try
                    CreateLogClass(lScheduleThread, "エラー", "Log2", "Schedule", "")
                Catch ex As Exception
                    Dim lMessage As String = GetErrorMessage(ex)
                    mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                End Try

                Try
                    CreateLogClass(lScheduleThread, "正常", "Log1", "Schedule", "")
                Catch ex As Exception
                    ' A failure here is first reported under "エラー", which can reach the error logs
                    ' registered just above. It falls back to screen-only output if that also
                    ' fails.
                    Try
                        Dim lMessage As String = GetErrorMessage(ex)
                        mMsg.MessageOut(lMessage, "エラー", "")
                    Catch ex2 As Exception
                        Dim lMessage As String = GetErrorMessage(ex2)
                        mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                    End Try

                End Try

                ' Schedule logging takes precedence: when it is enabled, the batch's own log
                ' settings are never read.
                Return
            End If
        End If
        ' バッチの処理で起動された時

        ' スケジュールキーがない場合、バッチのログファイルパスを設定
        If mCurrent.ExistsOfPath("\BatchType\cboBatchLog\") Then
            With mCurrent.Thread("BatchType").Thread("cboBatchLog")
                ' "None" and any value other than "Common" or "OutLog" register no log.
                If .DataValue("SelectedValue") <> "None" Then
                    If .DataValue("SelectedValue") = "Common" Then
                        Dim lChkCommonWriteLog As String = "\Home\HomeType\chkCommonWriteLog\"

                        ' 共通のログファイルパスを設定
                        Dim lWriteCommonLog As Boolean = False
                        ' Common logging needs Checked to be the string "True" and both common log
                        ' path entries under \Home\HomeType\. Otherwise the method returns without
                        ' registering anything.
                        If mConfig.ExistsOfPath(lChkCommonWriteLog) Then
                            With mConfig.ThreadOfPath(lChkCommonWriteLog)
                                If .Exists("Checked") AndAlso .DataType("Checked") = TreeDBClass.eDataType.StringData AndAlso
                                .DataValue("Checked") = "True" AndAlso mConfig.ExistsOfPath("\Home\HomeType\txtCommonLogFile\") AndAlso
                                mConfig.ExistsOfPath("\Home\HomeType\txtCommonErrLogFile\") Then lWriteCommonLog = True
                            End With
                        End If

                        If lWriteCommonLog = False Then Exit Sub
                        With mConfig.Thread("Home")


                            Try
                                ' Makes the same three registrations as the schedule branch,
                                ' taking settings from HomeType with the "Common" prefix.
                                CreateLogClass(.Thread("HomeType"), "エラー", "Log1", "Common", "Err")
                            Catch ex As Exception
                                Dim lMessage As String = GetErrorMessage(ex)
                                mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                            End Try
                            Try
                                CreateLogClass(.Thread("HomeType"), "エラー", "Log2", "Common", "")
                            Catch ex As Exception
                                Dim lMessage As String = GetErrorMessage(ex)
                                mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                            End Try
                            Try
                                CreateLogClass(.Thread("HomeType"), "正常", "Log1", "Common", "")
                            Catch ex As Exception
                                Try
                                    Dim lMessage As String = GetErrorMessage(ex)
                                    mMsg.MessageOut(lMessage, "エラー", "")
                                Catch ex2 As Exception
                                    Dim lMessage As String = GetErrorMessage(ex2)
                                    mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                                End Try
                            End Try
                        End With
                    ' "OutLog" reads the settings from the batch's own BatchType thread with the
                    ' "Batch" prefix.
                    ElseIf .DataValue("SelectedValue") = "OutLog" Then
                        With mCurrent
                            Try
                                CreateLogClass(.Thread("BatchType"), "エラー", "Log1", "Batch", "Err")
                            Catch ex As Exception
                                Dim lMessage As String = GetErrorMessage(ex)
                                mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                            End Try
                            Try
                                CreateLogClass(.Thread("BatchType"), "エラー", "Log2", "Batch", "")
                            Catch ex As Exception
                                Dim lMessage As String = GetErrorMessage(ex)
                                mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                            End Try
                            Try
                                CreateLogClass(.Thread("BatchType"), "正常", "Log1", "Batch", "")
                            Catch ex As Exception
                                Try
                                    Dim lMessage As String = GetErrorMessage(ex)
                                    mMsg.MessageOut(lMessage, "エラー", "")
                                Catch ex2 As Exception
                                    Dim lMessage As String = GetErrorMessage(ex2)
                                    mMsg.MessageOut(lMessage, "エラー画面のみ", "")
                                End Try
                            End Try
                        End With
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' ログオブジェクトの作成と登録
    ''' </summary>
    ''' <remarks>このソース 2015/12/24</remarks>
    Private Sub CreateLogClass(ByVal vData As TreeDBClass, ByVal vMsgName As String, ByVal vSubKey As String, ByVal vThreadName As String, ByVal vError As String)

        With vData
            ' Setting names are built from the prefix and suffix. For vThreadName "Schedule" and
            ' vError "Err", the path comes from txtScheduleErrLogFile. The charset, append flag,
            ' append type and cyclic limit use the Schedule prefix without the suffix. The path is
            ' expanded as macro text.
            Dim lFile As String = ParseMacro(.Thread("txt" & vThreadName & vError & "LogFile").DataValue("Text"))
            Dim lEncData As System.Text.Encoding
            ' Any charset value other than "SJIS", including an empty one, selects UTF-8.
            If .Thread("cbo" & vThreadName & "LogCharSet").DataValue("SelectedValue") = "SJIS" Then
                lEncData = System.Text.Encoding.GetEncoding("Shift_JIS")
            Else
                lEncData = System.Text.Encoding.GetEncoding("UTF-8")
            End If
            ' A path that expands to an empty string registers no log at all.
            If lFile.Length > 0 Then
                If .Thread("rdo" & vThreadName & "LogAppend").DataValue("Checked") = "True" Then
                    Dim lAppendType As String = .Thread("cbo" & vThreadName & "LogAppendType").DataValue("SelectedValue")
                    ' Day, Month and Year choose how often an append-mode file rolls over. Any
                    ' other append type creates no new entry. An existing entry for the same path
                    ' is reused instead of being replaced.
                    Select Case lAppendType
                        Case "Day"
                            If Not mLog.ContainsKey(lFile) Then
                                mLog.Add(lFile, New LogClass(lFile, LogClass.eLogType.Append, LogClass.eFileCycle.Day, lEncData))
                            End If
                        Case "Month"
                            If Not mLog.ContainsKey(lFile) Then
                                mLog.Add(lFile, New LogClass(lFile, LogClass.eLogType.Append, LogClass.eFileCycle.Month, lEncData))
                            End If
                        Case "Year"
                            If Not mLog.ContainsKey(lFile) Then
                                mLog.Add(lFile, New LogClass(lFile, LogClass.eLogType.Append, LogClass.eFileCycle.Year, lEncData))
                            End If
                    End Select
                Else
                    If Not mLog.ContainsKey(lFile) Then
                        ' Cyclic mode always uses the Day cycle. MaxLine is reassigned on every
                        ' call, so when two settings share a path, the last one's limit applies.
                        mLog.Add(lFile, New LogClass(lFile, LogClass.eLogType.Cyclic, LogClass.eFileCycle.Day, lEncData))
                    End If
                    mLog.Item(lFile).MaxLine = .Thread("txt" & vThreadName & "LogCyclicMax").DataValue("Text")
                End If
                ' Registers a writer for the message name and subkey. When two registrations share
                ' a path, they wrap the same LogClass.
                mMsg.RegisterObject(vMsgName, vSubKey, New LogClassMessage(CType(mLog.Item(lFile), LogClass)))
            End If
        End With
    End Sub

    ''' <summary>
    ''' データベースをオープンする
    ''' </summary>
    Private Sub OpenDatabase()
        'AppFileListClassのコンストラクタで、
        'context.xmlに記述されているログのパスを設定している    2014/12/15

        mFileList = New AppFileListClass(mDbFilePath)
        ' Needed when Exec reopens the database. During construction mAppMacro is still Nothing
        ' here, and the file list reaches it through the AppMacroClass constructor instead.
        If Not mAppMacro Is Nothing Then mAppMacro.FileList = mFileList
    End Sub

    ''' <summary>
    ''' Depth is the number of backslash-separated parts minus 4. For example, \A\B\C\D\ splits into
    ''' 6 parts, because the leading and trailing backslashes each add an empty part, giving 2.
    ''' </summary>
    Protected Function GetTreeLevel(vPath As String) As Integer
        Dim lTree() As String = vPath.Split("\"c)
        Return lTree.Length - 4
    End Function

    ''' <summary>
    ''' SQLite
    ''' C++ DocuWorksOfficeAutomationライブラリ
    ''' C# DocuWorksDesktopApiエラーをまとめる
    ''' </summary>
    Public Function GetErrorMessage(ByVal ex As Exception) As String
        'SQLiteの場合
        If TypeOf ex Is System.Data.SQLite.SQLiteException Then
            ' For SQLite errors, the last SQL text held by the file list is appended when a file
            ' list exists, so the failing statement appears in the message.
            If mFileList Is Nothing Then
                Return ex.Message
            Else
                Return ex.Message & Environment.NewLine & mFileList.SQL.SQL
            End If

            'C++ライブラリの場合
        ElseIf TypeOf ex Is DocuWorksException Then
            ' Turns a DocuWorks error into an AppException that carries the situation text, the
            ' API message and a Class.Method detail, then uses that exception's standard
            ' formatting.
            Dim lEx As DocuWorksException = DirectCast(ex, DocuWorksException)
            Dim lNewEx As New AppException(lEx.ErrorMessageSituation) With {.DwApi = lEx.ErrorMessage, .DetailMessage = lEx.ClassName & "." & lEx.MethodName}
            Return lNewEx.CreateMessage
            'C#ライブラリの場合
        ElseIf TypeOf ex Is AppException Then
            Return (CType(ex, AppException)).CreateMessage
        Else
            ' Exceptions of other types whose message mentions "SQLite" get the same SQL text
            ' added. The match is case-sensitive.
            If ex.Message.IndexOf("SQLite") > -1 Then
                If mFileList Is Nothing Then
                    Return ex.Message
                Else
                    Return ex.Message & Environment.NewLine & mFileList.SQL.SQL
                End If
            Else
                Return ex.Message
            End If
        End If

    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Exec reads this flag and returns at once on a disposed instance, without opening or touching
    ''' the database.
    ''' </summary>
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Cleanup runs only on the first call. The flag is set afterward even when disposing is
        ' False.
        If Not Me.disposedValue Then
            If disposing Then
                If Not mFileList Is Nothing Then mFileList.DisConnect()
                LogClose()
                ' Excel and PDF objects collected by the data manager during a run are disposed
                ' only if the manager reports that one of that type exists.
                If mDataManager.ExistsTypeByName(Nothing, AppDataManagerClass.enumObjectTypeByName.Excel) = True Then mDataManager.GetExcel?.Dispose()
                If mDataManager.ExistsTypeByName(Nothing, AppDataManagerClass.enumObjectTypeByName.Pdf) = True Then mDataManager.GetPdf?.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Calls Dispose(True); this class defines no finalizer.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップコードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
    End Sub
#End Region

End Class
