Imports System.IO
Imports System.Threading

''' <summary>
''' 各プログラム共通の処理。設定ファイルの読込、一時フォルダー、ライセンス確認、
''' 起動日時と更新日時の照合、処理中止要求の受付を行う。
''' </summary>
Public Class AppCommonClass

    Private Const COMPANY_NAME As String = "BelvoRo"
    Private Const APPLICATION_NAME As String = "eDocArrangement2"
    Private Const SETTING_FILE_NAME As String = "eDocArrangement2.db"
    Private Const SCHEDULE_FILE_NAME As String = "eDocArrangement2Schedule.db"
    Private Const INFO_FILE_NAME As String = "eDocArrangement2Info.db"
    Private Const COMMON_FILE_NAME As String = "eDocArrangement2Common.db"
    Private Const CANCEL_STATE_FILE_NAME As String = "CancelState.db"

    Private Const BASIC_STATE As String = "BasicState"
    Private Const UPDATE_DATE_TIME As String = "UpdateDateTime"
    Private Const LAUNCH_DATE_TIME As String = "LaunchDateTime"
    Private Const DATE_TIME_FORMAT As String = "yyyy/MM/dd HH:mm:ss.fffffff"

    ''' <summary>
    ''' 試用期間（日）。初回起動日から数える。
    ''' </summary>
    Private Const TRIAL_DAYS As Integer = 30
    Private Const PRODUCT_CODE As String = "A2"
    Private Const PRODUCT_KEY_SECRET As String = "PRODUCT_KEY_SECRET_PLACEHOLDER"
    Private Const PRODUCT_KEY_SALT As String = "PRODUCT_KEY_SALT_PLACEHOLDER"
    Private Const PRODUCT_INFO As String = "ProductInfo"
    Private Const FIRST_LAUNCH_DATE As String = "FirstLaunchDate"

    ''' <summary>
    ''' 一時フォルダーの用途。用途ごとに一時フォルダー内のフォルダー名になる。
    ''' </summary>
    Public Enum TempFolderName
        ''' <summary>全ユーザー共通（watching.db、command_writing.db、中止要求DB）</summary>
        CommonData
        ''' <summary>DocuWorks の作業フォルダー</summary>
        DocuWorksWorkFolder
        ''' <summary>ファイルリストDB</summary>
        FileList
        convert_xdw_group
        tiff_split
        merge_xdw
        bmp
    End Enum

    ''' <summary>
    ''' プロダクトID入力画面を表示し、入力されたプロダクトID（キャンセル時は空文字）を返す。
    ''' </summary>
    Public Delegate Function ShowFormProductID() As String

    Private Shared mInvalidTemporaryFolder As Boolean = False
    Private Shared mLaunchStamp As String = Nothing
    Private Shared mTempFolderSerial As Integer = 0

#Region "設定ファイル"
    ''' <summary>
    ''' 設定ファイル（eDocArrangement2.db）を開く。vAllUserMode が真で AllUsers に設定ファイルがある時はそちらを使う。
    ''' 共通設定（AllUsers）は常に開き、vOpenInfo が真の時はユーザー毎の画面情報も開く。
    ''' </summary>
    Public Shared Sub SetIniFile(ByVal vAllUserMode As Boolean, ByVal vOpenInfo As Boolean)
        With CreateIniFilePath(SETTING_FILE_NAME)
            gIni.IniFileName = .GetIniFilePath(vAllUserMode)
            gIni.IniFileNameInAllUsers = .GetAllUsersAppDataIniFilePath()
            gIni.IniFileNameInUsers = .GetUserAppDataIniFilePath()
            gIni.AllUsersFlag = .AllUsersFlag
        End With
        gConfig = OpenTree(gIni.IniFileName)

        Dim commonPath As New IniFilePathClass With {.CompanyName = COMPANY_NAME, .ApplicationName = APPLICATION_NAME, .IniFileName = COMMON_FILE_NAME}
        gIni.CommonIniFileName = Path.Combine(commonPath.CreateFolderAllUsersAppData(), COMMON_FILE_NAME)
        gConfigCommon = OpenTree(gIni.CommonIniFileName)

        If vOpenInfo Then
            gIni.InfoIniFileName = CreateIniFilePath(INFO_FILE_NAME).GetIniFilePath(False)
            gConfigInfo = OpenTree(gIni.InfoIniFileName)
        End If
    End Sub

    ''' <summary>
    ''' スケジュール設定ファイル（eDocArrangement2Schedule.db）を開く。
    ''' </summary>
    Public Shared Sub SetScheduleIniFile(ByVal vAllUserMode As Boolean)
        With CreateIniFilePath(SCHEDULE_FILE_NAME)
            gIni.ScheduleIniFileName = .GetIniFilePath(vAllUserMode)
            gIni.ScheduleIniFileNameInAllUsers = .GetAllUsersAppDataIniFilePath()
            gIni.ScheduleIniFileNameInUsers = .GetUserAppDataIniFilePath()
        End With
        gConfigSchedule = OpenTree(gIni.ScheduleIniFileName)
    End Sub

    Private Shared Function CreateIniFilePath(ByVal vFileName As String) As IniFilePathClass
        Return New IniFilePathClass With {.CompanyName = COMPANY_NAME, .ApplicationName = APPLICATION_NAME, .IniFileName = vFileName}
    End Function

    Private Shared Function OpenTree(ByVal vFilePath As String) As TreeDBClass
        Dim tree As New TreeDBClass(vFilePath, 65536)
        tree.CloseTemporarily()
        Return tree
    End Function

    ''' <summary>
    ''' 処理を実行し、データベースがロックされていた場合は偽を返す。それ以外の例外はそのまま投げる。
    ''' </summary>
    Public Shared Function CatchDatabaseLockStatus(ByVal vAction As Action) As Boolean
        Try
            vAction.Invoke()
        Catch ex As Exception When IsDatabaseLocked(ex)
            Return False
        End Try
        Return True
    End Function

    Private Shared Function IsDatabaseLocked(ByVal ex As Exception) As Boolean
        Do While ex IsNot Nothing
            Dim sqliteEx = TryCast(ex, System.Data.SQLite.SQLiteException)
            If sqliteEx IsNot Nothing AndAlso (sqliteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.Busy OrElse sqliteEx.ResultCode = System.Data.SQLite.SQLiteErrorCode.Locked) Then
                Return True
            End If
            ' TreeDBClass と SQLiteClass は例外をメッセージだけ引き継いで包み直す
            If ex.Message.Contains("database is locked") OrElse ex.Message.Contains("database table is locked") Then
                Return True
            End If
            ex = ex.InnerException
        Loop
        Return False
    End Function

    ''' <summary>
    ''' AllUsers フォルダーにファイルを読み書きできるか確認する。
    ''' </summary>
    Public Shared Function CheckReadWriteAllUsers() As Boolean
        Try
            Dim folder As String = CreateIniFilePath(SETTING_FILE_NAME).CreateFolderAllUsersAppData()
            Dim testFile As String = Path.Combine(folder, "ReadWriteCheck_" & Process.GetCurrentProcess().Id & ".tmp")
            File.WriteAllText(testFile, "check")
            Dim text As String = File.ReadAllText(testFile)
            File.Delete(testFile)
            Return text = "check"
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 処理設定に指定名のバッチがあるか。BatchList 内のフォルダーも探す。
    ''' </summary>
    Public Shared Function ExistsSettingName(ByVal vName As String) As Boolean
        If gConfig Is Nothing OrElse Not gConfig.Exists("Home") Then Return False
        With gConfig.Thread("Home")
            If Not .Exists("BatchList") Then Return False
            Return ExistsSettingNameSub(.Thread("BatchList"), vName)
        End With
    End Function

    Private Shared Function ExistsSettingNameSub(ByVal vThread As TreeDBClass, ByVal vName As String) As Boolean
        For Each key As String In vThread.Keys()
            If vThread.DataType(key) = TreeDBClass.eDataType.Thread Then
                With vThread.Thread(key)
                    If .Exists("Tag") AndAlso .DataValue("Tag") = "BatchType" Then
                        If .Exists("Text") AndAlso .DataValue("Text") = vName Then Return True
                    ElseIf .Exists("Tag") AndAlso .DataValue("Tag") = "FolderType" Then
                        If ExistsSettingNameSub(vThread.Thread(key), vName) Then Return True
                    End If
                End With
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' スケジュール実行の終わりに設定ファイルを閉じる（次に使う時に開き直される）。
    ''' </summary>
    Public Shared Sub CloseDatabaseTemporarilyAtEndOfScheduleRunning()
        For Each tree As TreeDBClass In {gConfig, gConfigSchedule, gConfigCommon, gSeqNoSetting}
            If tree IsNot Nothing Then tree.CloseTemporarily()
        Next
        For Each tree As TreeDBClass In gSeqNoShareSettings
            tree.CloseTemporarily()
        Next
    End Sub
#End Region

#Region "起動日時・更新日時"
    ''' <summary>
    ''' 起動日時を設定ファイルに書き、その時点の更新日時を覚えておく。
    ''' </summary>
    Public Shared Function WriteLaunchDateTime() As Boolean
        Return WriteLaunchDateTimeSub(gConfig)
    End Function

    Public Shared Function WriteLaunchDateTimeForScheduler() As Boolean
        Return WriteLaunchDateTimeSub(gConfigSchedule)
    End Function

    Private Shared Function WriteLaunchDateTimeSub(ByVal vTree As TreeDBClass) As Boolean
        Return CatchDatabaseLockStatus(
            Sub()
                vTree.BeginTransaction()
                Try
                    vTree.CreateThread(BASIC_STATE).AddData(DateTime.Now.ToString(DATE_TIME_FORMAT), LAUNCH_DATE_TIME)
                    vTree.Commit()
                Catch
                    vTree.Rollback()
                    Throw
                End Try
                mLaunchStamp = ReadUpdateStamp()
                vTree.CloseTemporarily()
            End Sub)
    End Function

    ''' <summary>
    ''' 起動後（または自分の保存後）に他のプログラムが設定ファイルを更新していなければ真。
    ''' </summary>
    Public Shared Function CompareLaunchDateTime() As Boolean
        Return mLaunchStamp Is Nothing OrElse ReadUpdateStamp() = mLaunchStamp
    End Function

    Private Shared Function ReadUpdateStamp() As String
        Return ReadUpdateDateTime(gConfig) & "|" & ReadUpdateDateTime(gConfigSchedule)
    End Function

    Private Shared Function ReadUpdateDateTime(ByVal vTree As TreeDBClass) As String
        If vTree Is Nothing Then Return ""
        ' 他のプロセスが書いた値を読むためキャッシュを捨てる
        vTree.RemoveCache(BASIC_STATE)
        If Not vTree.Exists(BASIC_STATE) Then Return ""
        Return vTree.Thread(BASIC_STATE).DataValue(UPDATE_DATE_TIME)
    End Function

    ''' <summary>
    ''' 更新日時を書き、設定ファイル・スケジュール設定ファイルなら「設定ファイルをAllUsersフォルダにコピーする」に従ってコピーする。
    ''' コピーで警告が出た時（vSilent 指定時のみ）に真を返す。
    ''' </summary>
    Public Shared Function WriteUpdateDateAndCopyToAllUsers(ByVal vTree As TreeDBClass, ByVal vSilent As Boolean) As Boolean
        vTree.CreateThread(BASIC_STATE).AddData(DateTime.Now.ToString(DATE_TIME_FORMAT), UPDATE_DATE_TIME)
        Dim isSettingFile As Boolean = IsSameFile(vTree, gIni.IniFileName) OrElse IsSameFile(vTree, gIni.ScheduleIniFileName)
        If isSettingFile AndAlso mLaunchStamp IsNot Nothing Then
            mLaunchStamp = ReadUpdateStamp()
        End If
        vTree.CloseTemporarily()
        If isSettingFile AndAlso GetCopyAllUserChecked() = "True" AndAlso
            Not String.Equals(gIni.IniFileName, gIni.IniFileNameInAllUsers, StringComparison.OrdinalIgnoreCase) Then
            Directory.CreateDirectory(Path.GetDirectoryName(gIni.IniFileNameInAllUsers))
            Return gIni.CopyToAllUsers(vSilent)
        End If
        Return False
    End Function

    ''' <summary>
    ''' 「設定ファイルをAllUsersフォルダにコピーする」がオフで AllUsers に設定ファイルがあれば削除し、真を返す。
    ''' </summary>
    Public Shared Function DeleteAllUsersIfCopyOff() As Boolean
        If GetCopyAllUserChecked() = "False" AndAlso gIni.ExistsDbInAllUsers() AndAlso
            Not String.Equals(gIni.IniFileName, gIni.IniFileNameInAllUsers, StringComparison.OrdinalIgnoreCase) Then
            gIni.DeleteDbInAllUsers()
            Return True
        End If
        Return False
    End Function

    Private Shared Function GetCopyAllUserChecked() As String
        Const path As String = "\Home\HomeType\chkCommonCopyAllUser\"
        If gConfigSchedule Is Nothing OrElse Not gConfigSchedule.ExistsOfPath(path) Then Return ""
        Return gConfigSchedule.ThreadOfPath(path).DataValue("Checked")
    End Function

    Private Shared Function IsSameFile(ByVal vTree As TreeDBClass, ByVal vFilePath As String) As Boolean
        If String.IsNullOrEmpty(vFilePath) OrElse String.IsNullOrEmpty(vTree.DatabaseFilePath) Then Return False
        Return String.Equals(Path.GetFullPath(vTree.DatabaseFilePath), Path.GetFullPath(vFilePath), StringComparison.OrdinalIgnoreCase)
    End Function
#End Region

#Region "ライセンス"
    ''' <summary>
    ''' 共通設定のプロダクトIDを確認する。正しいプロダクトIDがあれば空文字、
    ''' なければ初回起動日から試用期間中か期限切れかを表す文字列を返す。
    ''' </summary>
    Public Shared Function CheckProductID() As String
        Return CheckProductID(gConfigCommon)
    End Function

    Private Shared Function CheckProductID(ByVal vCommon As TreeDBClass) As String
        Dim product As New ProductIdForTreeDBClass(vCommon, PRODUCT_CODE, PRODUCT_KEY_SECRET, PRODUCT_KEY_SALT)
        If product.ValidProductID(product.ProductID) Then Return ""

        Dim info As TreeDBClass = vCommon.CreateThread(PRODUCT_INFO)
        If Not info.Exists(FIRST_LAUNCH_DATE) Then
            info.AddData(DateTime.Today.ToString("yyyy/MM/dd"), FIRST_LAUNCH_DATE)
        End If
        Dim firstLaunch As DateTime
        Dim passed As Integer = TRIAL_DAYS
        If DateTime.TryParseExact(info.DataValue(FIRST_LAUNCH_DATE), "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, firstLaunch) AndAlso
            firstLaunch <= DateTime.Today Then
            passed = (DateTime.Today - firstLaunch).Days
        End If
        vCommon.CloseTemporarily()
        If passed < TRIAL_DAYS Then
            Return String.Format("試用期間中です。試用期間は残り{0}日です。", TRIAL_DAYS - passed)
        End If
        Return "試用期限を過ぎています。"
    End Function

    ''' <summary>
    ''' プロダクトIDを確認し、正しいプロダクトIDがなければ入力画面を表示する。
    ''' 試用期限を過ぎていて正しいプロダクトIDが入力されなかった時は偽を返す。
    ''' </summary>
    Public Shared Function CheckProductIDWithInputForm(ByVal vShowForm As ShowFormProductID, ByVal vCommon As TreeDBClass) As Boolean
        Dim result As String = CheckProductID(vCommon)
        If result = "" Then Return True

        Dim productID As String = vShowForm.Invoke()
        Dim product As New ProductIdForTreeDBClass(vCommon, PRODUCT_CODE, PRODUCT_KEY_SECRET, PRODUCT_KEY_SALT)
        If Not String.IsNullOrEmpty(productID) AndAlso product.ValidProductID(productID) Then
            product.ProductID = productID
            vCommon.CloseTemporarily()
            Return True
        End If

        If result.StartsWith("試用期間中です。") Then Return True
        MessageBox.Show(result, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function
#End Region

#Region "一時フォルダー"
    ''' <summary>
    ''' 共通設定で指定された一時フォルダーが無効だった時に真（GetTempFolder で判定）。
    ''' </summary>
    Public Shared ReadOnly Property InvalidTemporaryFolderHasBeenSpecified As Boolean
        Get
            Return mInvalidTemporaryFolder
        End Get
    End Property

    ''' <summary>
    ''' 共通設定で指定された一時フォルダー（未指定は空文字）。
    ''' </summary>
    Public Shared Function GetSpecifiedTempFolder() As String
        Const path As String = "\Home\HomeType\txtCommonTemporaryFolder\"
        If gConfig Is Nothing OrElse Not gConfig.ExistsOfPath(path) Then Return ""
        Return gConfig.ThreadOfPath(path).DataValue("Text").Trim()
    End Function

    ''' <summary>
    ''' 一時フォルダー（vSubFolder 指定時はその下のフォルダー）を返す。共通設定の指定が無効な時は既定の一時フォルダーを使う。
    ''' </summary>
    Public Shared Function GetTempFolder(ByVal vSubFolder As String, ByVal vCreate As Boolean) As String
        Dim root As String = Path.Combine(Path.GetTempPath(), APPLICATION_NAME & "_" & Environment.UserName)
        Dim specified As String = GetSpecifiedTempFolder()
        mInvalidTemporaryFolder = False
        If specified <> "" Then
            If IsLocalAbsolutePath(specified) Then
                root = specified
            Else
                mInvalidTemporaryFolder = True
            End If
        End If
        Dim folder As String = If(String.IsNullOrEmpty(vSubFolder), root, Path.Combine(root, vSubFolder))
        If vCreate Then Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Shared Function IsLocalAbsolutePath(ByVal vPath As String) As Boolean
        Try
            If Not Path.IsPathRooted(vPath) OrElse vPath.StartsWith("\\") OrElse vPath.StartsWith("//") Then Return False
            Dim root As String = Path.GetPathRoot(vPath)
            If root.Length >= 2 AndAlso root(1) = ":"c Then
                Return New DriveInfo(root).DriveType = DriveType.Fixed
            End If
            Return root <> "\"
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 一時フォルダーの用途別フォルダーの中に、呼び出し毎に新しい空のフォルダーを作って返す。
    ''' </summary>
    Public Shared Function CreateTempFolder(ByVal vName As TempFolderName) As String
        Dim parent As String = GetTempFolder(vName.ToString(), True)
        Dim folder As String
        Do
            folder = Path.Combine(parent, Process.GetCurrentProcess().Id & "_" & Interlocked.Increment(mTempFolderSerial).ToString("D4"))
        Loop While Directory.Exists(folder)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' 全ユーザー共通の一時フォルダー（AllUsers）の用途別フォルダーを返す。どのプロセスからも同じフォルダーになる。
    ''' </summary>
    Public Shared Function CreateTempFolderInAllusers(ByVal vName As TempFolderName) As String
        Dim folder As String = Path.Combine(CreateIniFilePath(SETTING_FILE_NAME).CreateFolderAllUsersAppData(), "Temp", vName.ToString())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' 中止要求を受け渡すデータベースのファイル名。
    ''' </summary>
    Public Shared Function GetCancelStateDatabaseFileName() As String
        Return Path.Combine(CreateTempFolderInAllusers(TempFolderName.CommonData), CANCEL_STATE_FILE_NAME)
    End Function

    ''' <summary>
    ''' フォルダー直下の、; 区切りのパターンに合うファイルを削除する。
    ''' </summary>
    Public Shared Sub DeleteFileInFolder(ByVal vFolder As String, ByVal vPatterns As String)
        If Not Directory.Exists(vFolder) Then Return
        For Each pattern As String In vPatterns.Split(";"c)
            If pattern.Trim() = "" Then Continue For
            For Each file As String In Directory.GetFiles(vFolder, pattern.Trim())
                FileSystemClass.DeleteFile(file, 5)
            Next
        Next
    End Sub
#End Region

#Region "連番設定"
    ''' <summary>
    ''' 連番設定の一覧。連番設定ファイルが指定されていればそのファイル、なければ設定ファイルのもの。
    ''' </summary>
    Public Shared ReadOnly Property SequentialNumberListThread As TreeDBClass
        Get
            Dim tree As TreeDBClass = If(gSeqNoSetting, gConfig)
            Return tree.CreateThread("Home").CreateThread("SequentialNumberList")
        End Get
    End Property

    Public Shared ReadOnly Property SequentialNumberSettingFileName As String
        Get
            Return gSeqNoSettingFileName
        End Get
    End Property
#End Region

    ''' <summary>
    ''' ファイルを選択する画面を表示し、選択されたファイル名をテキストボックスに入れる。
    ''' </summary>
    Public Shared Sub SelectFile(ByVal vTextBox As TextBox, ByVal vInitialDirectory As String, ByVal vFileName As String, ByVal vFilter As String)
        Using dialog As New OpenFileDialog
            dialog.InitialDirectory = vInitialDirectory
            dialog.FileName = vFileName
            dialog.Filter = vFilter
            dialog.CheckFileExists = False
            If dialog.ShowDialog(vTextBox.FindForm()) = DialogResult.OK Then
                vTextBox.Text = dialog.FileName
            End If
        End Using
    End Sub

#Region "処理の中止"
    ''' <summary>
    ''' 実行中の処理を中止要求データベースに登録し、別プロセス（Scheduler の中止画面）からの中止要求を常駐スレッドで受け取る。
    ''' </summary>
    Public Class ManagingCancel
        Public Enum ApplicationType
            Command
            Service
        End Enum

        Private Const POLLING_INTERVAL As Integer = 1000
        Private Shared ReadOnly mLock As New Object
        Private Shared mApplicationType As ApplicationType
        Private Shared mCancelDb As TreeDBClass
        Private Shared mThread As Thread
        Private Shared mStop As ManualResetEvent
        Private Shared mFileLoopCancelMethod As Action
        Private Shared mCancelMethod As Action
        Private Shared mRegistered As Boolean
        Private Shared mFileLoopCancelDone As Boolean
        Private Shared mCancelDone As Boolean
        Private Shared ReadOnly mProcessId As String = Process.GetCurrentProcess().Id.ToString()

        Public Shared Sub InitializeResidentThread(ByVal vApplicationType As ApplicationType)
            FinalizeResidentThread()
            SyncLock mLock
                mApplicationType = vApplicationType
                mCancelDb = New TreeDBClass(GetCancelStateDatabaseFileName(), 65536)
                mStop = New ManualResetEvent(False)
                mThread = New Thread(AddressOf WatchCancel) With {.IsBackground = True, .Name = "ManagingCancel"}
                mThread.Start()
            End SyncLock
        End Sub

        ''' <summary>
        ''' 生成していない状態で呼び出しても何もしない。
        ''' </summary>
        Public Shared Sub FinalizeResidentThread()
            Dim thread As Thread
            SyncLock mLock
                thread = mThread
                mThread = Nothing
                If mStop IsNot Nothing Then mStop.Set()
            End SyncLock
            If thread IsNot Nothing Then thread.Join()
            SyncLock mLock
                If mCancelDb IsNot Nothing Then
                    RemoveExecInfo()
                    mCancelDb.Disconnect()
                    mCancelDb = Nothing
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' 中止要求を受けた時の処理。vFileLoopCancel はファイルの繰り返しの中止、vCancel は即時中止。
        ''' </summary>
        Public Shared Sub RegisterCancelMethod(ByVal vFileLoopCancel As Action, ByVal vCancel As Action)
            SyncLock mLock
                mFileLoopCancelMethod = vFileLoopCancel
                mCancelMethod = vCancel
            End SyncLock
        End Sub

        Public Shared Sub RegisterExecInfo(ByVal vSettingName As String, ByVal vStatus As String)
            SyncLock mLock
                If mCancelDb Is Nothing Then Return
                mCancelDb.BeginTransaction()
                Try
                    With mCancelDb.CreateThread("CancelState").CreateThread(mProcessId)
                        .AddData(mApplicationType.ToString(), "ApplicationType")
                        .AddData(Environment.UserName, "UserName")
                        .AddData(vSettingName, "SettingName")
                        .AddData(vStatus, "Status")
                        .AddData("False", "Cancel")
                        .AddData("False", "FileLoopCancel")
                    End With
                    mCancelDb.Commit()
                Catch
                    mCancelDb.Rollback()
                    Throw
                End Try
                mRegistered = True
                mFileLoopCancelDone = False
                mCancelDone = False
            End SyncLock
        End Sub

        Public Shared Sub RemoveExecInfo()
            SyncLock mLock
                If mCancelDb Is Nothing OrElse Not mRegistered Then Return
                mRegistered = False
                mCancelDb.RemoveCache("CancelState")
                If mCancelDb.Exists("CancelState") Then
                    With mCancelDb.Thread("CancelState")
                        If .Exists(mProcessId) Then .RemoveData(mProcessId)
                    End With
                End If
                mCancelDb.CloseTemporarily()
            End SyncLock
        End Sub

        Private Shared Sub WatchCancel()
            Dim stopEvent As ManualResetEvent = mStop
            Do Until stopEvent.WaitOne(POLLING_INTERVAL)
                Dim runFileLoopCancel As Action = Nothing
                Dim runCancel As Action = Nothing
                Try
                    SyncLock mLock
                        If mRegistered AndAlso mCancelDb IsNot Nothing Then
                            mCancelDb.RemoveCache("CancelState")
                            If mCancelDb.ExistsOfPath("\CancelState\" & mProcessId & "\") Then
                                With mCancelDb.ThreadOfPath("\CancelState\" & mProcessId & "\")
                                    If Not mFileLoopCancelDone AndAlso .DataValue("FileLoopCancel") = "True" Then
                                        mFileLoopCancelDone = True
                                        runFileLoopCancel = mFileLoopCancelMethod
                                    End If
                                    If Not mCancelDone AndAlso .DataValue("Cancel") = "True" Then
                                        mCancelDone = True
                                        runCancel = mCancelMethod
                                    End If
                                End With
                            End If
                            mCancelDb.CloseTemporarily()
                        End If
                    End SyncLock
                Catch ex As Exception
                    ' 他のプロセスが書き込み中の時は次の確認で読む
                End Try
                If runFileLoopCancel IsNot Nothing Then runFileLoopCancel.Invoke()
                If runCancel IsNot Nothing Then runCancel.Invoke()
            Loop
        End Sub
    End Class
#End Region

End Class
