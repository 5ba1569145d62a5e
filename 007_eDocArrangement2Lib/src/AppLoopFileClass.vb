' Runs a group of child steps once for each file, or once for each group of files, in a
' SQLite-backed file list. Exec picks a source: the main input list, a search result list, an
' enclosing loop's current group, or another named list. ExecBeforeProc copies that source into
' FileListAfterEdit, tagged with this loop's tree level and ProcNo, and computes group and sort
' keys for each row. Exec then reads the rows back in GetSortOrder's order. In File mode each row
' is registered in mData and mCurrent.Parent is run right away; in Folder or RegExp mode rows
' collect in FileListGroup and the children run whenever the group key changes, plus once after
' the last row. Nesting is tracked through stacks on mAppExec and mMsg, which Exec pushes on entry
' and pops in Finally blocks.
Imports System.IO
Imports BelvoRo.Ui
Imports BelvoRo.Data
Imports System.Text.RegularExpressions
Imports BelvoRo.Pdf
Imports BelvoRo.QrUtility
Imports BelvoRo.DocuWorks
Imports BelvoRo.Drawing
Imports BelvoRo
Imports BelvoRo.Excel
''' <summary>
''' mCurrent is the settings node whose Thread entries decide every choice below; check box values
''' are compared with the string "True".
''' </summary>
Public Class AppLoopFileClass
    Inherits AppBaseFunctionClass

    Private mFileListAfterEdit As DataClass

    ''' <summary>
    ''' Label that the constructor stores in the base mProcType.
    ''' </summary>
    Private Const PROC_TYPE As String = "ファイルの繰り返し"
    Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String _
                   , ByVal vCurrent As TreeDBClass _
                   , ByVal vData As AppDataManagerClass _
                   , ByVal vFileList As AppFileListClass _
                   , ByVal vMsg As MessageControlClass _
                   , ByVal vProcLevel As Integer _
                   , ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)

        MyBase.mProcType = PROC_TYPE
    End Sub

    ''' <summary>
    ''' Every query on FileList, FileListAfterEdit and FileListGroup filters on this value, so Exec
    ''' must set it before ExecBeforeProc or any other helper runs.
    ''' </summary>
    Private mProcNo As String
    ''' <summary>
    ''' In File mode this holds the current row's path; in grouped modes it holds the group's first
    ''' file, set when the group key changes.
    ''' </summary>
    Private mCurrentFilePath As String
    Public ReadOnly Property CurrentFilePath() As String
        Get
            Return mCurrentFilePath
        End Get
    End Property

    ''' <summary>
    ''' Advanced once per row in the row Finally. In grouped mode it is reset to 0 after each group
    ''' runs, so it gives a file's 0-based position in FileListGroup; while a group's children run
    ''' it holds the group number instead.
    ''' </summary>
    Private mLoopCount As Integer = 0
    Public ReadOnly Property LoopCount() As Integer
        Get
            ' Gives a 1-based value. For example, during the third file in File mode mLoopCount is
            ' 2, so this returns 3; during the first group's children mLoopCount is GroupNo 0, so
            ' it returns 1.
            Return mLoopCount + 1
        End Get
    End Property

    ''' <summary>
    ''' Number of FileListAfterEdit rows for this loop, set by Exec before the read and also used as
    ''' the progress bar maximum.
    ''' </summary>
    Private mCount As Integer
    Public ReadOnly Property Count() As Integer
        Get
            Return mCount
        End Get
    End Property

    Public Overrides Sub Exec()
        ' Its Finally pops the marker pushed next. With that marker counted, a
        ' LoopFileProcStack.Count of 1 later means this is the outermost file loop running.
        Try
            Dim FilesCount As Integer = mAppExec.LoopFileProcStack.Count

            '繰り返し中を意味する
            mAppExec.LoopFileProcStack.Push(True)

            '同じ繰り返し処理の中にいることを意味する
            Dim LastGroupName As String = ""

            ' Passed to LoopErrProc for each row that throws.
            Dim LoopFileErrMsg As Boolean

            '(2009.07.08)
            Dim ProcessExc As Boolean = False

            '2022/11/18
            mMsg.MessageOut("", "SBar", "")

            ' Only this branch sets ProcessExc, so the "実行済み" status mark is limited to the main
            ' input list. The Like patterns in the next branches match any value ending in
            ' SearchFile or LoopFile.
            If mCurrent.Thread("cboLoopTarget").DataValue("SelectedValue") = "MainFileList" Then
                mProcNo = mFileList.GetProcNo("InputFileList")
                ExecBeforeProc(AddressOf ReadSqlOfFileList)
                '2009.07.27
                ProcessExc = True
            ElseIf DirectCast(mCurrent.Thread("cboLoopTarget").DataValue("SelectedValue"), String) Like "*SearchFile" Then
                ' For search lists, the selected value is a config path, and that path's Text
                ' names the list passed to GetProcNo.
                mProcNo = mFileList.GetProcNo(mAppExec.Config.ThreadOfPath(DirectCast(mCurrent.Thread("cboLoopTarget").DataValue("SelectedValue"), String)).DataValue("Text"))
                ExecBeforeProc(AddressOf ReadSqlOfFileList)
            ElseIf DirectCast(mCurrent.Thread("cboLoopTarget").DataValue("SelectedValue"), String) Like "*LoopFile" Then
                '２重以上のループファイルの場合は、現在のファイルリストでなく、
                '親のファイルリストでループすることを意味する
                mProcNo = mFileList.GetProcNo("InputFileList")
                ' Reads the enclosing loop's current group instead of a full list (see
                ' ReadParentLoopFileList).
                ExecBeforeProc(AddressOf ReadParentLoopFileList)
            Else
                mProcNo = mFileList.GetProcNo(mCurrent.Thread("cboLoopTarget").DataValue("SelectedValue"))
                ExecBeforeProc(AddressOf ReadSqlOfFileList)

            End If
            If mCurrent.Thread("chkLoopFileErrCatch").DataValue("Checked") = "True" Then
                LoopFileErrMsg = True
            Else
                LoopFileErrMsg = False
            End If

            ' Removes any group rows left at this level and ProcNo, so they cannot join the first
            ' group of this run.
            ClearGroupFileList()
            Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)

            ' The outermost loop uses bar 1 and each nested loop uses the next number. For
            ' example, a loop inside a loop that pushed 1 pushes 2 and drives "プログレスバー2".
            If mMsg.ProgressBarStack.Count = 0 Then
                mMsg.ProgressBarStack.Push(1)
            Else
                mMsg.ProgressBarStack.Push(CInt(mMsg.ProgressBarStack.Peek) + 1)
            End If

            ' Uses the same Level and ProcNo filter as the select below, so the bar's maximum
            ' matches the number of rows the loop reads.
            mCount = GetFileListAfterEditRecordCount(GetTreeLevel(mCurrent.GetPathOfKey()))

            'ProgressBar１を初期化(必要あり)
            mMsg.Clear("プログレスバー" & CStr(mMsg.ProgressBarStack.Peek))
            'プログレスバーの最大値を設定
            mMsg.SetMax("プログレスバー" & CStr(mMsg.ProgressBarStack.Peek), mCount)

            Dim UserDataClear As Boolean = False

            Dim dicUserDataNotCleared As New Dictionary(Of String, Integer)

            With mCurrent
                ' Exists is checked first because the node may lack this entry; without it, user
                ' data is left untouched.
                If .Exists("chkLoopFileClearUserData") AndAlso .Thread("chkLoopFileClearUserData").DataValue("Checked") = "True" Then
                    UserDataClear = True

                    ' Names are split on commas without trimming, so "a, b" keeps "a" and " b". A
                    ' repeated name just overwrites the same dictionary entry.
                    For Each us In .Thread("txtLoopFileUserDataNotCleared").DataValue("Text").Split(","c)
                        dicUserDataNotCleared(us) = 0
                    Next
                End If
            End With

            ' An empty expression means no stop condition.
            Dim UntilExpression As String = ""
            If mCurrent.Exists("txtLoopFileUntil") Then
                UntilExpression = mCurrent.Thread("txtLoopFileUntil").DataValue("Text")
            End If

            ' Reads this loop's FileListAfterEdit rows in GetSortOrder's order; Using disposes the
            ' reader on every exit, including Exit Sub.
            Using vReader As MySQLiteDataReader = DirectCast(mFileList.SQL.GetReader(GetSelectSqlOfFileList()), MySQLiteDataReader)
                ' Declared outside the row Try so the row Finally can pass it to
                ' DeleteSplitPageData.
                Dim CurrentFullPath As String = ""
                ' 0-based number of the group being collected; it is incremented after each group
                ' runs.
                Dim GroupNo As Integer = 0

                With vReader
                    Try
                        ' FileLoopCancel is acted on only by the outermost loop. Inside the row
                        ' Try the order is: clear user data, test the Until expression, test
                        ' Cancel. As a result, the Until expression sees only the kept user-data
                        ' names from earlier files.
                        Do While .Read
                            '2023/10/19
                            If mAppExec.FileLoopCancel AndAlso mAppExec.LoopFileProcStack.Count = 1 Then
                                'キャンセルと同じく、子処理を終了
                                mMsg.MessageOut(FormatMessage("処理をキャンセルしました。"), "SBar", "")
                                mMsg.MessageOut(FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                                Exit Do
                            End If

                            Try
                                If UserDataClear Then
                                    ' Keys are gathered first so that mUserData.Key is not changed
                                    ' while it is being enumerated.
                                    Dim lstRemoveKey As New List(Of String)
                                    Dim key As String
                                    For Each key In mUserData.Key
                                        If Not dicUserDataNotCleared.ContainsKey(key) Then
                                            lstRemoveKey.Add(key)
                                        End If
                                    Next

                                    Dim RemoveKeyName As String
                                    For Each RemoveKeyName In lstRemoveKey
                                        mUserData.RemoveData(RemoveKeyName)
                                    Next
                                End If

                                ' Checked before the row is processed, so the row that makes it
                                ' true is not run. In grouped mode the group already collected
                                ' still runs after the loop, because only Cancel skips that step.
                                If UntilExpression.Length > 0 AndAlso ParseMacro(UntilExpression).ToLower = "true" Then
                                    mMsg.MessageOut(FormatMessage("繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                                    Exit Do
                                End If

                                ' Unlike FileLoopCancel, Cancel is honoured at every nesting
                                ' level.
                                If mAppExec.Cancel Then
                                    'キャンセルされた場合
                                    mMsg.MessageOut(FormatMessage("処理をキャンセルしました。"), "SBar", "")
                                    mMsg.MessageOut(FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                                    Exit Do
                                End If

                                ' Built from the row's Path and FileName columns; the Finally also
                                ' uses it.
                                CurrentFullPath = Path.Combine(vReader.GetString("Path"), vReader.GetString("FileName"))

                                ' Read for every row, but it is constant for the run; GetSortOrder
                                ' has ordered rows by the same setting.
                                Dim LoopType As String = mCurrent.Thread("cboLoopFileGroup").DataValue("SelectedValue")

                                Select Case LoopType
                                    ' The file is registered under the parent's path key before
                                    ' mAppExec.ExcProc runs mCurrent.Parent one level deeper with
                                    ' this object as parent, so the children see this file.
                                    Case "File"
                                        'ファイル名単位の場合、その都度処理
                                        mData.AddDataByPathKey(mCurrent.Parent.GetPathOfKey, CurrentFullPath, AppDataManagerClass.enumObjectTypeByPathKey.FileName)

                                        '2009.09.08
                                        mCurrentFilePath = CurrentFullPath


                                        mMsg.MessageOut(FormatMessage(CurrentFullPath & "を処理します。"), "正常", "")

                                        '処理を実行
                                        mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

                                        ' The bar advances by one per file.
                                        mMsg.CountUp("プログレスバー" & CStr(mMsg.ProgressBarStack.Peek), 1)
                                        '2023/08/29
                                        If Not (mAppExec.Cancel Or mAppExec.FileLoopCancel) AndAlso ProcessExc AndAlso mAppExec.LoopFileProcStack.Count = 1 Then
                                            ' Marked only when neither cancel flag is set, the
                                            ' source is the main input list and this is the
                                            ' outermost loop.
                                            mMsg.MessageOut("実行済み", "状態", CurrentFullPath)
                                        End If
                                    ' The Folder key is the Path column; the RegExp key is Group1,
                                    ' computed in ExecBeforeProc. A group ends whenever the key
                                    ' differs from the previous row's, which is why GetSortOrder
                                    ' puts the group key first: unsorted rows would split one
                                    ' folder into several groups.
                                    Case "Folder", "RegExp"
                                        Dim CurrentLoopGroupByFolder As String
                                        If LoopType = "Folder" Then
                                            CurrentLoopGroupByFolder = vReader.GetString("Path")
                                        Else
                                            CurrentLoopGroupByFolder = vReader.GetString("Group1")
                                        End If
                                        '2009.09.08
                                        'フォルダ単位の場合、フォルダが変わる場合に処理
                                        If CurrentLoopGroupByFolder <> LastGroupName Then
                                            ' On the first row LastGroupName is empty, so there is
                                            ' no previous group to run yet.
                                            If LastGroupName.Length <> 0 Then
                                                'ファイルの繰り返し処理

                                                '2009.09.08
                                                'ファイルの繰り返しで使用するメインファイル
                                                Dim SaveLoopCount As Integer = mLoopCount
                                                ' Trace: group 0 has three files inserted with No 0,
                                                ' 1, 2. On the fourth row the key changes, the
                                                ' children run with mLoopCount 0 (LoopCount 1),
                                                ' mLoopCount is reset to 0, and the new head is
                                                ' inserted with No 0.
                                                mLoopCount = GroupNo
                                                mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)
                                                mLoopCount = 0

                                                GroupNo += 1
                                                ' The count is taken before ClearGroupFileList
                                                ' empties the group rows.
                                                mMsg.CountUp("プログレスバー" & CStr(mMsg.ProgressBarStack.Peek), GetFileListGroupRecordCount(0))

                                                ClearGroupFileList()
                                            End If

                                            ' Only the group's first file is registered in mData
                                            ' and CurrentFilePath; the other files reach the
                                            ' children through FileListGroup.
                                            mData.AddDataByPathKey(mCurrent.Parent.GetPathOfKey, CurrentFullPath, AppDataManagerClass.enumObjectTypeByPathKey.FileName)

                                            '2009.09.08
                                            mCurrentFilePath = CurrentFullPath


                                            mMsg.MessageOut(FormatMessage(CurrentFullPath & "(グループ先頭ファイル)を処理します。"), "正常", "")

                                        End If

                                        ' Every row, including the head, goes into the group table
                                        ' with No equal to its position in the group.
                                        InsertFileInGroupFileList(vReader, mLoopCount)

                                        LastGroupName = CurrentLoopGroupByFolder
                                End Select
                            Catch ex As Exception
                                ' A failing row is handed to LoopErrProc with the name of the
                                ' error-handling entry instead of ending the loop here.
                                LoopErrProc("txtLoopFileErrorProc", "ファイルの繰り返しのエラー処理でエラー", LoopFileErrMsg, ex)
                            Finally
                                ' Runs even when the row failed or left through Exit Do.
                                mLoopCount += 1

                                ' If the row exits before CurrentFullPath is assigned, this
                                ' deletes data for the previous row's path, or for an empty path
                                ' on the first row.
                                mData.DeleteSplitPageData(CurrentFullPath)
                            End Try
                        Loop

                        ' Nothing pending runs after Cancel. On FileLoopCancel the outermost loop
                        ' returns without running the pending group, and the Finally blocks still
                        ' pop both stacks.
                        If Not mAppExec.Cancel Then
                            If mAppExec.FileLoopCancel AndAlso mAppExec.LoopFileProcStack.Count = 1 Then
                                Exit Sub
                            End If

                            ' Runs the last group, which has no following key change to trigger
                            ' it. In File mode nothing is inserted into FileListGroup after the
                            ' initial clear.
                            If GetFileListGroupRecordCount(0) > 0 Then
                                '最終ループの場合処理
                                mLoopCount = GroupNo
                                mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

                                '2009.09.08
                                mMsg.CountUp("プログレスバー" & CStr(mMsg.ProgressBarStack.Peek), GetFileListGroupRecordCount(0))

                                ClearGroupFileList()
                            End If
                        End If
                    Finally
                        ' Pops the progress entry this Exec pushed, so an enclosing loop's bar
                        ' number is current again.
                        If mMsg.ProgressBarStack.Count > 0 Then
                            mMsg.ProgressBarStack.Pop()
                        End If
                    End Try
                End With

            End Using

        Finally
            ' Pops the loop marker even when an exception escapes.
            mAppExec.LoopFileProcStack.Pop()
        End Try
    End Sub

    ''' <summary>
    ''' Shared signature of ReadSqlOfFileList and ReadParentLoopFileList, so Exec can choose the
    ''' source while ExecBeforeProc fills FileListAfterEdit the same way from either.
    ''' </summary>
    Private Delegate Sub DelegateRead(ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)

    ''' <summary>
    ''' Counts FileListAfterEdit rows for the given level and mProcNo; Level is compared as a string
    ''' and ProcNo as a number.
    ''' </summary>
    Private Function GetFileListAfterEditRecordCount(ByVal vLevel As Integer) As Integer
        Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
        With Comp
            .AddTable("FileListAfterEdit")
            .PushItem("count(*)")

            With .Block("and", "条件", "")
                .AddOperator("Level", "=", CStr(vLevel), SqlCreateClass.enumDataType.T_STRING, "")
                '2009.08.10
                .AddOperator("ProcNo", "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()


        End With

        Return mFileList.SQL.GetRecordCount(Comp.CreateSelect())
    End Function

    ''' <summary>
    ''' Deletes only this level's rows. An inner loop reading through ReadParentLoopFileList uses
    ''' the level minus one rows, so those must stay until this loop clears them.
    ''' </summary>
    Private Sub ClearGroupFileList()
        Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)

        'FileListGroupをクリア
        With Comp
            .AddTable("FileListGroup")

            'SQLを作成 と where
            With .Block("and", "条件", "")
                '2009.08.10
                .AddOperator("Level", "=", CStr(GetTreeLevel(mCurrent.GetPathOfKey)), SqlCreateClass.enumDataType.T_STRING, "")
                .AddOperator("ProcNo", "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()

            mFileList.SQL.ExecuteNonQuery(.CreateDelete())
        End With
    End Sub

    ''' <summary>
    ''' Adds one row of the current group; Group1 and Group2 are left blank because ordering is
    ''' already done.
    ''' </summary>
    Private Sub InsertFileInGroupFileList(ByVal vReader As MySQLiteDataReader, ByVal vNo As Integer)
        Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)

        With Comp
            .AddTable("FileListGroup")
            .PushItemAndValue("Level", CStr(GetTreeLevel(mCurrent.GetPathOfKey)), SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("ProcNo", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC)
            .PushItemAndValue("Path", vReader.GetString("Path"), SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("FileName", vReader.GetString("FileName"), SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("No", CStr(vNo), SqlCreateClass.enumDataType.T_NUMERIC)
            .PushItemAndValue("Group1", "", SqlCreateClass.enumDataType.T_STRING)
            .PushItemAndValue("Group2", "", SqlCreateClass.enumDataType.T_STRING)

            mFileList.SQL.ExecuteNonQuery(.CreateInsert())
        End With
    End Sub

    ''' <summary>
    ''' Empties, then refills, this loop's FileListAfterEdit rows from whichever reader func is.
    ''' </summary>
    Private Sub ExecBeforeProc(ByVal func As DelegateRead)
        With mCurrent

            Dim GroupTypeRegExp As String = ""    'グループ用の正規表現
            Dim SortTypeRegExp As String = ""     'ソート用の正規表現
            Dim SortTarget As String = ""
            Dim StringLastCreatedForGroup As String = ""
            ' The group regex is used only in RegExp mode; the sort regex is used only when
            ' sorting is on and the target is RegExp.
            If DirectCast(.Thread("cboLoopFileGroup").DataValue("SelectedValue"), String) = "RegExp" Then
                GroupTypeRegExp = .Thread("txtLoopFileGroupRegEx").DataValue("Text")
            End If

            If .Thread("chkLoopFileSort").DataValue("Checked") = "True" Then
                SortTarget = .Thread("cboLoopFileSortTarget").DataValue("SelectedValue")
                If DirectCast(SortTarget, String) = "RegExp" Then
                    SortTypeRegExp = .Thread("txtLoopFileSortRegEx").DataValue("Text")

                End If
            End If


            'FileListAfterEditの初期化
            Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
            With Comp
                .AddTable("FileListAfterEdit")

                With .Block("and", "条件", "")
                    '2009.08.10
                    .AddOperator("Level", "=", CStr(GetTreeLevel(mCurrent.GetPathOfKey)), SqlCreateClass.enumDataType.T_STRING, "")
                    .AddOperator("ProcNo", "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC, "")
                End With
                .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()

                ' Deleting first keeps a rerun of the same loop from adding duplicate rows.
                mFileList.SQL.ExecuteNonQuery(.CreateDelete())
            End With


            ' Captured by the lambda and incremented per row, so No is 1, 2, 3 in read order;
            ' GetSortOrder falls back to it.
            Dim Order As Integer = 1

            ' func invokes this lambda once for each fetched row.
            func(Sub(args As BaseDatabase.EventArgsRead)

                     Dim InsertComp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)

                     With InsertComp
                         .AddTable("FileListAfterEdit")

                         .PushItemAndValue("Level", CStr(GetTreeLevel(mCurrent.GetPathOfKey)), SqlCreateClass.enumDataType.T_STRING)
                         .PushItemAndValue("ProcNo", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC)
                         .PushItemAndValue("Path", args.Field.GetString("Path"), SqlCreateClass.enumDataType.T_STRING)
                         .PushItemAndValue("FileName", args.Field.GetString("FileName"), SqlCreateClass.enumDataType.T_STRING)
                         .PushItemAndValue("No", CStr(Order), SqlCreateClass.enumDataType.T_STRING)


                         ' The regexes are applied to the full path joined with a backslash, not
                         ' to the file name alone.
                         Dim sTarget As String = args.Field.GetString("Path") & "\" & args.Field.GetString("FileName")

                         If GroupTypeRegExp.Length > 0 Then
                             .PushItemAndValue("Group1", CommonLibClass.GetStringWithRegEx(sTarget, GroupTypeRegExp, RegexOptions.None), SqlCreateClass.enumDataType.T_STRING)

                         Else
                             .PushItemAndValue("Group1", "", SqlCreateClass.enumDataType.T_STRING)
                         End If


                         ' A sort regex takes priority; file dates are used only when there is
                         ' none.
                         If SortTypeRegExp.Length > 0 Then
                             .PushItemAndValue("Group2", CommonLibClass.GetStringWithRegEx(sTarget, SortTypeRegExp, RegexOptions.None), SqlCreateClass.enumDataType.T_STRING)

                         Else
                             If SortTarget = "UpdateDate" OrElse SortTarget = "CreateDate" Then
                                 StringLastCreatedForGroup = Path.Combine(args.Field.GetString("Path"), args.Field.GetString("FileName"))
                             End If
                             If SortTarget = "UpdateDate" Then
                                 ' The time is read from disk when the row is copied and formatted
                                 ' as fixed-width, zero-padded, year first, so text ordering of
                                 ' Group2 follows time order.
                                 .PushItemAndValue("Group2", Format(File.GetLastWriteTime(StringLastCreatedForGroup), "yyyy/MM/dd HH:mm:ss"), SqlCreateClass.enumDataType.T_STRING)
                             ElseIf SortTarget = "CreateDate" Then
                                 .PushItemAndValue("Group2", Format(File.GetCreationTime(StringLastCreatedForGroup), "yyyy/MM/dd HH:mm:ss"), SqlCreateClass.enumDataType.T_STRING)
                             Else
                                 .PushItemAndValue("Group2", "", SqlCreateClass.enumDataType.T_STRING)
                             End If


                         End If

                         mFileList.SQL.ExecuteNonQuery(.CreateInsert())

                     End With

                     Order += 1

                 End Sub)


        End With

    End Sub

#Region "SQL作成系"
    ''' <summary>
    ''' Selects every column of this loop's rows, ordered by GetSortOrder.
    ''' </summary>
    Private Function GetSelectSqlOfFileList() As String
        Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)

        With Comp
            .AddTable("FileListAfterEdit")
            .PushItem("*")

            'SQLを作成 と where
            With .Block("and", "条件", "")
                '2009.08.10
                .AddOperator("Level", "=", CStr(GetTreeLevel(mCurrent.GetPathOfKey)), SqlCreateClass.enumDataType.T_STRING, "")
                .AddOperator("ProcNo", "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()

            .OtherOption = GetSortOrder()

            Return .CreateSelect()
        End With
    End Function

    '2009/08/10
    'ファイルリストのSQLでの読み込み
    Public Sub ReadSqlOfFileList(ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)
        ' Reads FileList rows with this ProcNo at any level, in No order.
        With New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)
            .AllClear()
            .AddTable("FileList")
            'ファイルリストを返すSQLを作る
            '"select * from ファイルリスト"
            .PushItem("*")
            'SQLを作成 と where
            With .Block("and", "条件", "")
                .AddOperator("ProcNo", "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()
            .OtherOption = "order by No asc"

            'ファイルリストの全部を読み込む
            mFileList.SQL.Read(.CreateSelect(), readLoopBlock, Nothing)

        End With

    End Sub


    '親のファイルリストでの読み込み
    Public Sub ReadParentLoopFileList(ByVal readLoopBlock As BaseDatabase.DelegateReadFetchBlock)
        Dim Comp As New SqlCreateClass(New SqlModuleSQLite(), mFileList.SQL)

        With Comp
            .AddTable("FileListGroup")

            .PushItem("*")

            'SQLを作成 と where
            With .Block("and", "条件", "")
                ' The rows at level minus one are the ones the enclosing loop's
                ' InsertFileInGroupFileList holds for its current group; ProcNo must match as
                ' well.
                .AddOperator("Level", "=", CStr(GetTreeLevel(mCurrent.GetPathOfKey) - 1), SqlCreateClass.enumDataType.T_STRING, "")
                .AddOperator("ProcNo", "=", mProcNo, SqlCreateClass.enumDataType.T_NUMERIC, "")
            End With
            .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere()
            .OtherOption = "order by No asc"

            mFileList.SQL.Read(.CreateSelect(), readLoopBlock, Nothing)

        End With

    End Sub


    'ソート順を取得
    Private Function GetSortOrder() As String
        ' Clauses are collected with the group key first and the within-group sort after it.
        Dim DataOrderBy As New DataClass
        With mCurrent
            'グループが正規表現の場合は、Groupの順
            Select Case DirectCast(.Thread("cboLoopFileGroup").DataValue("SelectedValue"), String)
                ' File mode adds no group clause.
                Case "File"
                Case "Folder"
                    Dim GroupSortOrder As String = (.Thread("cboLoopFileGroupSortOrder").DataValue("SelectedValue"))
                    Select Case DirectCast(GroupSortOrder, String)
                        Case "Ascending"

                            DataOrderBy.AddData("Path asc", "")
                        Case "NaturalAscending"

                            DataOrderBy.AddData("Path collate 'NATURAL' asc", "")
                        Case "Descending"

                            DataOrderBy.AddData("Path desc", "")
                        Case "NaturalDescending"

                            DataOrderBy.AddData("Path collate 'NATURAL' desc", "")
                    End Select

                Case "RegExp"
                    Dim GroupSortOrder As String = (.Thread("cboLoopFileGroupSortOrder").DataValue("SelectedValue"))
                    Select Case DirectCast(GroupSortOrder, String)
                        Case "Ascending"

                            DataOrderBy.AddData("Group1 asc", "")
                        Case "NaturalAscending"

                            DataOrderBy.AddData("Group1 collate 'NATURAL' asc", "")
                        Case "Descending"

                            DataOrderBy.AddData("Group1 desc", "")
                        Case "NaturalDescending"

                            DataOrderBy.AddData("Group1 collate 'NATURAL' desc", "")
                    End Select

            End Select

            ' The within-group sort is appended after the group clause, so it orders files inside
            ' each group without breaking the groups up.
            If .Thread("chkLoopFileSort").DataValue("Checked") = "True" Then
                Select Case DirectCast(.Thread("cboLoopFileSortTarget").DataValue("SelectedValue"), String)
                    Case "File"
                        Dim SortOrder As String = (.Thread("cboLoopFileSortOrder").DataValue("SelectedValue"))
                        Select Case DirectCast(SortOrder, String)
                            Case "Ascending"

                                DataOrderBy.AddData("FileName asc", "")
                            Case "NaturalAscending"

                                DataOrderBy.AddData("FileName collate 'NATURAL' asc", "")
                            Case "Descending"

                                DataOrderBy.AddData("FileName desc", "")
                            Case "NaturalDescending"

                                DataOrderBy.AddData("FileName collate 'NATURAL' desc", "")
                        End Select
                    Case "FullPath"
                        Dim SortOrder As String = (.Thread("cboLoopFileSortOrder").DataValue("SelectedValue"))
                        Select Case DirectCast(SortOrder, String)
                            Case "Ascending"

                                DataOrderBy.AddData("Path asc, FileName asc", "")
                            Case "NaturalAscending"

                                DataOrderBy.AddData("Path collate 'NATURAL' asc, FileName collate 'NATURAL' asc", "")
                            Case "Descending"

                                DataOrderBy.AddData("Path desc, FileName desc", "")
                            Case "NaturalDescending"

                                DataOrderBy.AddData("Path collate 'NATURAL' desc, FileName collate 'NATURAL' desc", "")
                        End Select
                    ' These three targets all sort on the Group2 value prepared in ExecBeforeProc.
                    Case "RegExp", "UpdateDate", "CreateDate"
                        Dim SortOrder As String = (.Thread("cboLoopFileSortOrder").DataValue("SelectedValue"))
                        Select Case DirectCast(SortOrder, String)
                            Case "Ascending"

                                DataOrderBy.AddData("Group2 asc", "")
                            Case "NaturalAscending"

                                DataOrderBy.AddData("Group2 collate 'NATURAL' asc", "")
                            Case "Descending"

                                DataOrderBy.AddData("Group2 desc", "")
                            Case "NaturalDescending"

                                DataOrderBy.AddData("Group2 collate 'NATURAL' desc", "")
                        End Select

                End Select

            End If

            Dim TargetString As String = DataOrderBy.GetAllDataValue(",")
            ' With no clause, rows keep the order they were copied in, since ExecBeforeProc
            ' numbered them with Order.
            If TargetString.Length = 0 Then
                Return "order by No asc"
            Else

                Return "order by " & TargetString
            End If

        End With
    End Function
#End Region
#Region "フォーム削除系"
    '2022/07/26
    'Pdfをクリアにする
    Private Sub AllClosePdf()
        ' Any exception is swallowed, so a failure to close never reaches the caller.
        Try

            If mData.ExistsTypeByName(Nothing, AppDataManagerClass.enumObjectTypeByName.Pdf) Then
                Dim pdf As BelvoRo.Pdf.Object = mData.GetPdf()
                If pdf IsNot Nothing Then
                    Try
                        pdf.CloseAll(False)
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try
    End Sub
    'Excelの終了
    Private Sub AllCloseExcel()
        ' Same pattern as AllClosePdf: the object is looked up only if mData reports one, and
        ' every exception is swallowed.
        Try
            If mData.ExistsTypeByName(Nothing, AppDataManagerClass.enumObjectTypeByName.Excel) Then

                Dim Excel As BelvoRo.Excel.Object = mData.GetExcel()
                If Excel IsNot Nothing Then
                    Try
                        Excel.CloseAll(False)
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try

    End Sub
    'クローズ
    Private Sub AllCloseDw()
        ' Unlike the PDF and Excel variants, there is no ExistsTypeByName check; only a null test
        ' guards CloseAllDocuments.
        Try
            Dim dw As BelvoRo.DocuWorks = mData.GetDocuWorks()
            If dw IsNot Nothing Then
                Try
                    dw.CloseAllDocuments()
                Catch
                End Try
            End If
        Catch

        End Try
    End Sub
#End Region

End Class
