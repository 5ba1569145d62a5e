' Builds the file list for this step by searching each folder listed in the settings with a glob
' pattern. The search can cover subfolders, optionally filtered by a folder-name regex. It then
' runs the optional open and size checks on the list. When that finishes it records success and
' runs the child steps under mCurrent.Parent. Cancellation checked through mAppExec stops both the
' search loop and the checks.
Imports System.Text.RegularExpressions
Imports BelvoRo

''' <summary>
''' ファイル検索
''' </summary>
Public Class AppSearchFileClass
    Inherits AppBaseFunctionClass

    Private Const PROC_TYPE As String = "ファイル検索"

    ''' <summary>
    ''' These check flags and times are read in Exec from the check settings and passed on to
    ''' OpenCheckAndSizeCheck.
    ''' </summary>
    Private mOpenCheck As Boolean
    Private mOpenCheckTime As Integer
    Private mSizeCheck As Boolean
    Private mSizeCheckTime As Integer

    Public Sub New(vAppExec As AppExecClass,
                   vBatchKey As String,
                   vCurrent As TreeDBClass,
                   vData As AppDataManagerClass,
                   vFileList As AppFileListClass,
                   vMsg As MessageControlClass,
                   vProcLevel As Integer,
                   vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        Try

            mMsg.MessageOut(FormatMessage("開始"), "正常")

            With mCurrent
                If .Thread("chkSearchFileOpenCheck").DataValue("Checked") = "True" Then
                    mOpenCheck = True
                    ' The text is converted implicitly to Integer. Non-numeric text throws, and
                    ' the general catch turns that into an AppException.
                    mOpenCheckTime = .Thread("txtSearchFileOpenCheckTime").DataValue("Text")
                End If
                If .Thread("chkSearchFileSizeCheck").DataValue("Checked") = "True" Then
                    mSizeCheck = True
                    mSizeCheckTime = .Thread("txtSearchFileSizeCheckTime").DataValue("Text")
                End If
            End With

            ' Clears the earlier list for this step so a repeated run does not accumulate files.
            mFileList.RemoveFileAll(ProcName)

            Dim sf = mCurrent.Thread("livSearchFileFolderList").Thread("ListViewItem")

            For Each k In sf.Keys
                Dim folderPath = ParseMacro(sf.Thread(k).DataValue("Text"))
                Dim filePattern = ParseMacro(sf.Thread(k).Thread("SubItem").DataValue("File"))

                ' 検索設定
                Dim underFolder = False
                Dim regex As Regex = Nothing
                ' Only the value "する" turns on the subfolder search, and the folder-name filter
                ' applies only in that case.
                If sf.Thread(k).Thread("SubItem").DataValue("UnderFolder") = "する" Then
                    underFolder = True
                    ' フォルダ名称の正規表現
                    With sf.Thread(k).Thread("SubItem")
                        ' The filter is built only when FolderRegexp exists as string data.
                        ' Otherwise every folder is accepted.
                        If .Exists("FolderRegexp") AndAlso .DataType("FolderRegexp") = TreeDBClass.eDataType.StringData Then
                            regex = New Regex(.DataValue("FolderRegexp"))
                        End If
                    End With
                End If

                ' Files are always searched. The folder scope is either all subfolders or the top
                ' folder only.
                Dim searchOption = Library.IO.SearchOption.TargetFile Or
                                   (If(underFolder, Library.IO.SearchOption.AllFolders, Library.IO.SearchOption.TopFolderOnly))

                Dim infos = InOut.Folder.EnumerateGlobFileInfos(folderPath, filePattern, searchOption, Nothing)

                If InOut.Path.FileNameContainsDotToken(folderPath) Then
                    infos = InOut.Folder.EnumerateNormalizeUniqueFullPath(infos)
                End If

                For Each oneInfo In infos

                    'ファイルループキャンセル状態「Cancel」するとファイル一覧の読み込みを終了する
                    If mAppExec.FileLoopCancel OrElse mAppExec.Cancel Then
                        ' Exit For leaves only this folder's file loop. The outer loop moves on to
                        ' the next folder entry, where the check stops it again at the first file.
                        Exit For
                    End If

                    ' The regex is tested against the file's folder name, not the file name.
                    If regex Is Nothing OrElse regex.IsMatch(oneInfo.FolderName) Then
                        mFileList.AddFileList(ProcName, oneInfo.FolderName, oneInfo.FileName)
                    End If
                Next
            Next

            ' The callbacks log each check. A situation of "notExists" is reported as a missing
            ' file, and any other failure as a timeout or a size mismatch. The last function lets
            ' the checks stop on cancellation.
            mFileList.OpenCheckAndSizeCheck(ProcName,
                                            mOpenCheck, mOpenCheckTime,
                                            Sub(fileName) mMsg.MessageOut($"{ProcName}:オープンチェック ({fileName})", "正常"),
                                            Sub(fileName, situation)
                                                If situation = "notExists" Then
                                                    mMsg.MessageOut($"{ProcName}:オープンチェック ファイルが見つかりません [{fileName}]", "エラー")
                                                Else
                                                    mMsg.MessageOut($"{ProcName}:オープンチェック タイムアウト [{fileName}]", "エラー")
                                                End If
                                            End Sub,
                                            mSizeCheck, mSizeCheckTime,
                                            Sub(fileName) mMsg.MessageOut($"{ProcName}:サイズチェック ({fileName})", "正常"),
                                            Sub(fileName, situation)
                                                If situation = "notExists" Then
                                                    mMsg.MessageOut($"{ProcName}:サイズチェック ファイルが見つかりません [{fileName}]", "エラー")
                                                Else
                                                    mMsg.MessageOut($"{ProcName}:サイズチェック 不一致 [{fileName}]", "エラー")
                                                End If
                                            End Sub,
                                            Function() mAppExec.FileLoopCancel OrElse mAppExec.Cancel)

            mMsg.MessageOut(FormatMessage("終了"), "正常")
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Child steps run only after the list and checks are complete. They run inside this
            ' Try, so their errors also mark this step False.
            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)
        Catch ex As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = $"{mProcType} ({ProcName}) でエラー"}
        End Try
    End Sub

End Class
