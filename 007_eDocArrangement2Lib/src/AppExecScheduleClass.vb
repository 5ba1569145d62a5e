' Builds the input file list for one schedule key from the schedule configuration tree before a
' scheduled batch runs. The constructor only stores collaborators. BeforeExecProc evaluates the
' schedule's enable macro and reads the open/size check settings and the file limit. It then opens
' a new file list on the database path inside a transaction and adds matching files from each
' watched folder under one list name. After collection it runs the open and size checks on that
' list. Folder search errors and an invalid limit are reported through the message objects and the
' optional fallback macro instance, and the run goes on.
Imports BelvoRo.InOut

''' <summary>
''' Collects the files in a schedule's watched folders into the file list under InputFileList
''' before a batch runs.
''' </summary>
Public Class AppExecScheduleClass
    ''' <summary>
    ''' The same name is used when adding files and when running the open and size checks, so both
    ''' act on one list.
    ''' </summary>
    Private ReadOnly FILE_LIST_PROC_NAME As String = "InputFileList"

    ''' <summary>
    ''' Receives the open/size check messages; search and limit errors go through mAppExec.Msg
    ''' instead.
    ''' </summary>
    Private WithEvents mMsg As MessageControlClass
    ''' <summary>
    ''' Replaced in BeforeExecProc by a new list on mDbFilePath, so the instance passed to the
    ''' constructor is used only if the method leaves before that point.
    ''' </summary>
    Private mFileList As AppFileListClass
    Private mAppExec As AppExecClass

    'ファイル一覧に表示するデータベースファイルパス
    Private mDbFilePath As String
    Private mRunBatchName As String
    Private mRunScheduleKey As String


    '実行されなかった（有効でない）バッチ内のマクロを実施するためのインスタンス(2023/8/21追加)
    Private mAppMacroWhenNotExecuting As AppMacroWhenNotExecutingClass

    '2018/09/20追記
    'オープンチェック
    Private mOpenCheck As Boolean
    ''' <summary>
    ''' These stay False and 0 unless the schedule enables the checks, and are passed unchanged to
    ''' OpenCheckAndSizeCheck.
    ''' </summary>
    Private mOpenCheckTime As Integer
    Private mSizeCheck As Boolean
    Private mSizeCheckTime As Integer

    ''' <summary>
    ''' Only stores its arguments; nothing is read from configuration until BeforeExecProc. When
    ''' aAppMacroWhenNotExecuting is Nothing, the error paths skip the fallback macro because its
    ''' calls use ?.
    ''' </summary>
    Public Sub New(aMsg As MessageControlClass, aFileList As AppFileListClass, aAppExec As AppExecClass, aDbFilePath As String, aRunBatchName As String, aRunScheduleKey As String, Optional aAppMacroWhenNotExecuting As AppMacroWhenNotExecutingClass = Nothing)
        mMsg = aMsg
        mFileList = aFileList
        mAppExec = aAppExec
        mDbFilePath = aDbFilePath
        mRunBatchName = aRunBatchName
        mRunScheduleKey = aRunScheduleKey
        mAppMacroWhenNotExecuting = aAppMacroWhenNotExecuting
    End Sub

    ''' <summary>
    ''' スケジュール実行前処理
    ''' </summary>
    Public Sub BeforeExecProc()
        ' The outer catch only rethrows. Its Finally still commits and disconnects the file
        ' list on every exit, including the early return.
        Try
            '動作設定[共通設定]の[有効にする条件]のマクロ実行結果が"False"の場合は実行を許可しないため、ここで処理を終える
            Dim userMacro As String = gConfigSchedule.Thread("Home").Thread(mRunScheduleKey).Thread("ScheduleType").Thread("txtExecCondition").DataValue("Text")
            ' Only the exact result "False" stops the run. Any other text lets it continue.
            If mAppExec.ParseMacro(userMacro) = "False" Then
                ' mAppExec is disposed and the method leaves before a new file list is created, so
                ' the Finally block commits and disconnects whatever list the constructor
                ' received.
                mAppExec.Dispose()
                Exit Sub
            End If

            'グローバルパラメータ取得
            Dim scheduleParam = gConfigSchedule.Thread("Home").Thread(mRunScheduleKey).Thread("ScheduleType")
            'オープンチェック/サイズチェック関連項目取得
            If scheduleParam.Thread("chkOpenCheck").DataValue("Checked") = "True" Then
                mOpenCheck = True
                ' CInt throws on non-numeric text, which aborts the whole collection.
                mOpenCheckTime = CInt(scheduleParam.Thread("txtOpenCheckTime").DataValue("Text"))
            End If
            If scheduleParam.Thread("chkSizeCheck").DataValue("Checked") = "True" Then
                mSizeCheck = True
                mSizeCheckTime = CInt(scheduleParam.Thread("txtSizeCheckTime").DataValue("Text"))
            End If

            '関数処理用に使うグローバルパラメータは使用したら解放
            scheduleParam = Nothing


            'バッチ実行する最大ファイル数（グローバルパラメータ）取得
            Dim maximumFlag As Boolean = False
            'バッチを実行する最大ファイル数
            Dim maximumNumberOfFile As Integer = 0

            Dim cfg = gConfigSchedule.Thread("Home").Thread(mRunScheduleKey).Thread("ScheduleType")
            ' The limit is read only when both entries exist as expected. A configuration
            ' without them collects with no limit.
            If cfg.DataType("chkMaximumNumberOfFile") = TreeDBClass.eDataType.Thread AndAlso
               cfg.DataType("txtMaximumNumberOfFile") = TreeDBClass.eDataType.Thread Then

                Dim chk = cfg.Thread("chkMaximumNumberOfFile")
                Dim txt = cfg.Thread("txtMaximumNumberOfFile")

                If chk.DataType("Checked") = TreeDBClass.eDataType.StringData AndAlso
                   txt.DataType("Text") = TreeDBClass.eDataType.StringData Then

                    Dim checked = chk.DataValue("Checked")
                    Dim maximumNumberOfFileStr = txt.DataValue("Text")

                    If checked = "True" Then
                        maximumFlag = True
                        ' An invalid value leaves maximumFlag True with maximumNumberOfFile at 0
                        ' (TryParse failure) or at the parsed value, so the limit test in the file
                        ' loop is true at the first file. For example "abc" gives 0 <= 0 and "-3"
                        ' gives -3 <= 0, and no folder contributes any file.
                        If Not Integer.TryParse(maximumNumberOfFileStr, maximumNumberOfFile) OrElse
                           maximumNumberOfFile <= 0 Then
                            gErrorMessage = $"監視フォルダのファイル検索でエラーが発生しました。ファイル取得数は 1 以上の値を指定してください。 {mRunScheduleKey} {maximumNumberOfFileStr}"
                            mAppExec.Msg.MessageOut(gErrorMessage, "エラー", "")

                            'ファイル取得数は不正だが、マクロ実行は続けたいのでエラーにはしない(2023/8/21追加)
                            mAppMacroWhenNotExecuting?.ExecuteMacroWhenFileSearchError(mRunScheduleKey, mMsg)
                        End If
                    End If
                End If
            End If
            cfg = Nothing


            '除外データベースファイルパスの処理開始
            mFileList = New AppFileListClass(mDbFilePath)
            ' Every AddFileList call and the open/size checks below run inside this one
            ' transaction, which the Finally block commits.
            mFileList.BeginTransaction()

            '監視フォルダパス一覧を処理するフォルダパスとして返す
            Dim currentFolderInfo = gConfigSchedule.Thread("Home").Thread(mRunScheduleKey).Thread("ScheduleType").Thread("livWatchFolder").Thread("ListViewItem")

            ' Each key is a folder path that may contain macros. An error in one folder is
            ' logged and the next folder is still searched.
            For Each listViewKey As String In currentFolderInfo.Keys
                ' Set before the inner Try so the catch can name the folder; it is still empty if
                ' reading the settings or parsing the macro fails.
                Dim rootFolder As String = String.Empty

                Try
                    Dim currentFolderInfoItem = currentFolderInfo.Thread(listViewKey)
                    Dim file = currentFolderInfoItem.Thread("SubItem").DataValue("File")
                    rootFolder = mAppExec.ParseMacro(listViewKey)

                    '除外データベースに追加する処理
                    '------------ここから------------
                    '
                    '2021/1/15 追加
                    '処理フォルダー配下を処理するか設定されている場合は、
                    '今回処理フォルダと対象処理フォルダー階層が等しいフォルダーを追加
                    '
                    Dim underFolder As Boolean = False
                    '処理フォルダー配下のフォルダーを検索するための正規表現(v3.3.13 2023/06/06追加、WindowsのフォルダーはFolderオブジェクトを直接表現せず、FolderItemオブジェクトになるため正規表現でフォルダーとを判定する)
                    Dim folderRegexp As System.Text.RegularExpressions.Regex = Nothing
                    If currentFolderInfoItem.Thread("SubItem").DataValue("UnderFolder") = "する" Then
                        '今回処理した監視フォルダはサブフォルダを含む
                        underFolder = True
                        'v3.3.13 2023/06/06追加
                        '処理フォルダー配下のフォルダーを検索するための正規表現
                        Dim scheduleSettingThread = currentFolderInfoItem.Thread("SubItem")
                        If scheduleSettingThread.Exists("FolderRegexp") AndAlso scheduleSettingThread.DataType("FolderRegexp") = TreeDBClass.eDataType.StringData Then
                            ' An invalid pattern throws here, and the per-folder catch logs it and
                            ' moves on to the next folder.
                            folderRegexp = New System.Text.RegularExpressions.Regex(scheduleSettingThread.DataValue("FolderRegexp"))
                        End If
                    End If

                    ' The count restarts for each folder, so the limit applies per watched
                    ' folder, not to the schedule as a whole.
                    Dim fileCount As Integer = 0
                    ' Subfolders are searched only when the folder's setting is "する".
                    Dim searchOpt As Library.IO.SearchOption = Library.IO.SearchOption.TargetFile Or If(underFolder, Library.IO.SearchOption.AllFolders, Library.IO.SearchOption.TopFolderOnly)
                    ' 2024/10/21 ファイル名に"."を含む場合は、大文字小文字を含めた同名ファイルパスを列挙しない設定でファイルを列挙する
                    Dim fileInfos As IEnumerable(Of BelvoRo.InOut.Folder.FileInfo) = Folder.EnumerateGlobFileInfos(rootFolder, file, searchOpt, Nothing)
                    ' The test is made on the resolved folder path, not on the file pattern.
                    If Path.FileNameContainsDotToken(rootFolder) Then
                        fileInfos = Folder.EnumerateNormalizeUniqueFullPath(fileInfos)
                    End If
                    For Each dbFileInfo As BelvoRo.InOut.Folder.FileInfo In fileInfos
                        'キャンセルされていれば処理をしない
                        If mAppExec.FileLoopCancel OrElse mAppExec.Cancel Then
                            Exit For
                        End If

                        ' バッチを実行する最大ファイル数を指定している場合は、その数まで実行したら終了する
                        If maximumFlag AndAlso maximumNumberOfFile <= fileCount Then Exit For

                        ' The pattern is tested against each file's folder name. Files it
                        ' rejects do not count toward the limit.
                        If folderRegexp Is Nothing OrElse folderRegexp.IsMatch(dbFileInfo.FolderName) Then
                            '除外データベースに同じファイル名で作成
                            mFileList.AddFileList(FILE_LIST_PROC_NAME, dbFileInfo.FolderName, dbFileInfo.FileName, Nothing)
                            fileCount += 1
                        End If
                    Next dbFileInfo
                    '------------------ここまで-------------------

                Catch ex As Exception
                    ' Errors raised by the search itself or while the loop reads files both land
                    ' here, so one failing folder does not stop the others.
                    gErrorMessage = $"監視フォルダのファイル検索でエラーが発生しました。 {rootFolder} {ex.Message}"
                    mAppExec.Msg.MessageOut(gErrorMessage, "エラー", "")

                    'ファイル取得が不可能でもマクロ実行は続けたいのでエラーにはしない(2023/8/21追加)
                    mAppMacroWhenNotExecuting?.ExecuteMacroWhenFileSearchError(mRunScheduleKey, mMsg)
                End Try
            Next
            currentFolderInfo = Nothing

            '2018/09/20追記
            'オープンチェック/サイズチェック
            mFileList.OpenCheckAndSizeCheck(
                FILE_LIST_PROC_NAME,
                mOpenCheck,
                mOpenCheckTime,
                Sub(fileName)
                    mMsg.MessageOut($"{mRunBatchName}:オープンチェック ({fileName})", "正常", "")
                End Sub,
                Sub(fileName, situation)
                    If situation = "notExists" Then
                        mMsg.MessageOut($"{mRunBatchName}:オープンチェック ファイルが見つかりません [{fileName}]", "エラー", "")
                    Else
                        mMsg.MessageOut($"{mRunBatchName}:オープンチェック タイムアウト [{fileName}]", "エラー", "")
                    End If
                End Sub,
                mSizeCheck,
                mSizeCheckTime,
                Sub(fileName)
                    mMsg.MessageOut($"{mRunBatchName}:サイズチェック ({fileName})", "正常", "")
                End Sub,
                Sub(fileName, situation)
                    If situation = "notExists" Then
                        mMsg.MessageOut($"{mRunBatchName}:サイズチェック ファイルが見つかりません [{fileName}]", "エラー", "")
                    Else
                        mMsg.MessageOut($"{mRunBatchName}:サイズチェック 不一致 [{fileName}]", "エラー", "")
                    End If
                End Sub,
                Function() As Boolean
                    Return mAppExec.FileLoopCancel OrElse mAppExec.Cancel
                End Function
            )

        Catch ex As Exception
            Throw ex
        Finally
            ' On any exit before the new list is created, mFileList is still the constructor's
            ' argument and may be Nothing.
            If mFileList IsNot Nothing Then
                mFileList.Commit()
                mFileList.DisConnect()
            End If
        End Try
    End Sub

End Class
