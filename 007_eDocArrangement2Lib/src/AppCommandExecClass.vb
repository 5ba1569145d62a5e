' Runs an external executable named in the step's settings, passing macro-expanded arguments and
' environment variables. It can capture standard output and standard error through asynchronous
' line events into two StringBuilder fields, which Exec shares with the two handler methods. After
' the process exits, the captured text is stored in mData under the parent node's Text, the exit
' code is stored as well and success is recorded. An empty or missing executable path only logs an
' error and returns without recording any result.
Option Strict Off
Public Class AppCommandExecClass
    Inherits AppBaseFunctionClass

#Region "変数"
    ''' <summary>
    ''' Created only when the matching capture checkbox is on; the handlers and the final store rely
    ''' on the same checkbox test, so the builder exists whenever it is used.
    ''' </summary>
    Private mStandardOutput As System.Text.StringBuilder = Nothing
    Private mStandardErrOutput As System.Text.StringBuilder = Nothing
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">アプリケーション実行管理クラス</param>
    ''' <param name="vBatchKey">バッチ処理管理キー</param>
    ''' <param name="vCurrent">現在のバッチ登録カーソル</param>
    ''' <param name="vData">データ管理クラス</param>
    ''' <param name="vFileList">ファイルリスト管理クラス</param>
    ''' <param name="vMsg">メッセージコントロール</param>
    ''' <param name="vParent">親となるデータ管理ノード</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal vAppExec As AppExecClass, _
                ByVal vBatchKey As String, _
                ByVal vCurrent As TreeDBClass, _
                ByVal vData As AppDataManagerClass, _
                ByVal vFileList As AppFileListClass, _
                ByVal vMsg As MessageControlClass, _
                ByVal vProcLevel As Integer, _
                ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
#End Region

    Private Const PROC_TYPE As String = "コマンド実行" '処理名

#Region "Execのための処理"

    '/ <summary>
    '/ 処理実行
    '/ </summary>
    '/ <remarks></remarks>
    Public Overrides Sub Exec()
        Try
            Dim lParameter As String = ParseMacro(mCurrent.Thread("txtCommandParameter").DataValue("Text"))

            ' The raw text is tested before macro expansion, so a field holding only a macro that
            ' expands to empty passes this test and is then caught by File.Exists.
            If mCurrent.Thread("txtCommandExeFile").DataValue("Text").Length = 0 Then '実行ファイル指定なし
                mMsg.MessageOut(FormatMessage("実行ファイルが指定されていません。引数(" & lParameter & ")"), "エラー", "")
                Exit Sub
            End If

            Dim lCommand As String = ParseMacro(mCurrent.Thread("txtCommandExeFile").DataValue("Text"))

            ' File.Exists also returns False for a directory path or an unreadable location, so
            ' those cases take this branch as well.
            If System.IO.File.Exists(lCommand) = False Then
                mMsg.MessageOut(FormatMessage("実行ファイルが存在しません。(" & lCommand & ") 引数(" & lParameter & ")"), "エラー", "")
                Exit Sub
            End If

            Dim lProcessStartInfo As System.Diagnostics.ProcessStartInfo
            lProcessStartInfo = New System.Diagnostics.ProcessStartInfo
            lProcessStartInfo.FileName = lCommand
            'コンソール・ウィンドウを開かない
            lProcessStartInfo.CreateNoWindow = True
            'シェル機能を使用しない
            lProcessStartInfo.UseShellExecute = False

            With lProcessStartInfo
                '標準出力と標準エラー出力をリダイレクトする
                If mCurrent.Thread("chkCommandStandardOut").DataValue("Checked") = "True" Then
                    lProcessStartInfo.RedirectStandardOutput = True
                    mStandardOutput = New System.Text.StringBuilder
                End If
                If mCurrent.Thread("chkCommandStandardErrorOut").DataValue("Checked") = "True" Then
                    lProcessStartInfo.RedirectStandardError = True
                    mStandardErrOutput = New System.Text.StringBuilder
                End If
                '引数に渡すパラメータを指定する
                .Arguments = lParameter

            End With
            With mCurrent.Thread("livCommandEnvVar").Thread("ListViewItem")
                '環境変数の設定
                For Each lKey As String In .Keys
                    ' EnvironmentVariables starts with the current process environment. Setting a
                    ' name that is already present overrides its value, and names are
                    ' matched case-insensitively.
                    lProcessStartInfo.EnvironmentVariables(lKey) = ParseMacro(.Thread(lKey).Thread("SubItem").DataValue("Value"))
                Next
            End With

            mMsg.MessageOut(FormatMessage(lProcessStartInfo.FileName & " " & lProcessStartInfo.Arguments), "正常", "")
            Dim lExitCode As Integer = 0
            ' Using disposes the Process after the exit code has been read.
            Using lProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(lProcessStartInfo)
                'ストリームを読み取る(どちらか一方ならどちらか一方)
                If mCurrent.Thread("chkCommandStandardOut").DataValue("Checked") = "True" Then
                    ' The handler is attached before BeginOutputReadLine so the first lines are
                    ' not missed; the handlers run on other threads while this thread waits.
                    AddHandler lProcess.OutputDataReceived, AddressOf StandardOutputHandler
                    lProcess.BeginOutputReadLine()
                End If
                If mCurrent.Thread("chkCommandStandardErrorOut").DataValue("Checked") = "True" Then
                    AddHandler lProcess.ErrorDataReceived, AddressOf StandardErrOutputHandler
                    lProcess.BeginErrorReadLine()
                End If
                ' The parameterless WaitForExit blocks with no timeout and also waits for the
                ' redirected asynchronous streams to finish, so the builders are complete
                ' afterwards.
                lProcess.WaitForExit()
                lExitCode = lProcess.ExitCode
            End Using
            If mCurrent.Thread("chkCommandStandardOut").DataValue("Checked") = "True" Then
                ' The text is stored under the parent node's Text so later steps can refer to it
                ' by that name.
                mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), mStandardOutput.ToString(), AppDataManagerClass.enumObjectTypeByName.StdOut)
            End If
            If mCurrent.Thread("chkCommandStandardErrorOut").DataValue("Checked") = "True" Then
                mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), mStandardErrOutput.ToString(), AppDataManagerClass.enumObjectTypeByName.StdErrOut)
            End If
            mMsg.MessageOut(FormatMessage(String.Format("終了コード {0}", lExitCode)), "正常", "")
            '処理結果の登録
            mData.AddObjectByName(ProcName, lExitCode, AppDataManagerClass.enumObjectTypeByName.ProcExitCode)
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}
        End Try
    End Sub
    Private Sub StandardOutputHandler(ByVal sendingProcess As Object, ByVal outLine As System.Diagnostics.DataReceivedEventArgs)
        ' A Nothing Data marks the end of the stream, and empty lines are skipped too, so blank
        ' lines never appear in the captured text.
        If String.IsNullOrEmpty(outLine.Data) = False Then
            mStandardOutput.AppendLine(outLine.Data)
            ' Exists is checked first, so a step whose settings lack the log checkbox simply does
            ' not echo lines.
            If mCurrent.Exists("chkCommandStandardOutLog") Then
                If mCurrent.Thread("chkCommandStandardOutLog").DataValue("Checked") = "True" Then
                    mMsg.MessageOut(FormatMessage("標準出力 : " & outLine.Data), "正常", "")
                End If
            End If
        End If
    End Sub
    Private Sub StandardErrOutputHandler(ByVal sendingProcess As Object, ByVal outLine As System.Diagnostics.DataReceivedEventArgs)
        If String.IsNullOrEmpty(outLine.Data) = False Then
            ' Same as the output handler, but echoed lines are logged with error severity.
            mStandardErrOutput.AppendLine(outLine.Data)
            If mCurrent.Exists("chkCommandStandardErrorOutLog") Then
                If mCurrent.Thread("chkCommandStandardErrorOutLog").DataValue("Checked") = "True" Then
                    mMsg.MessageOut(FormatMessage("標準エラー出力 : " & outLine.Data), "エラー", "")
                End If
            End If
        End If
    End Sub
#End Region

End Class
