' Deletes the file named by the current tree's "txtDeleteFileInputFile" Text value as one step of
' app execution, and records the outcome as a ProcResult boolean under ProcName in the shared
' AppDataManagerClass. The constructor passes all context to AppBaseFunctionClass. Exec expands
' macros in the path and treats a missing file as success. Otherwise it deletes the file, logs it
' and records True; any failure records False before an AppException leaves Exec.
Option Strict On
Option Explicit On
Option Infer Off

Imports eDocQRUty2

''' <summary>
''' アプリ実行のファイル削除クラス
''' </summary>
''' <remarks></remarks>
Public Class AppDeleteFileClass
    Inherits AppBaseFunctionClass

    Private Const PROC_TYPE As String = "ファイル削除"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">AppExec(AppExecClass)</param>
    ''' <param name="vBatchKey">バッチキー文字(string)</param>
    ''' <param name="vCurrent">カレントのツリービュー(TreeDBClass)</param>
    ''' <param name="vData">アプリのデータクラス(AppDataManagerClass)</param>
    ''' <param name="vFileList">ファイル一覧クラス(AppFileListClass)</param>
    ''' <param name="vMsg">メッセージクラス(MessageControlClass)</param>
    ''' <param name="vProcLevel">処理レベル(int)</param>
    ''' <param name="vParent">親スレッドのオブジェクト(AppBaseClass)</param>
    ''' <remarks></remarks>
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

    ''' <summary>
    ''' 処理実行
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Exec()
        Dim sInputFile As String = ""

        Try
            ' ParseMacro runs before the existence test, so the check, the deletion and the log
            ' all use the same resolved path.
            sInputFile = ParseMacro(mCurrent.Thread("txtDeleteFileInputFile").DataValue("Text"))
            If System.IO.File.Exists(sInputFile) = False Then
                ' ファイルがない場合はスキップする
                mMsg.MessageOut(FormatMessage("ファイルが見つからないためスキップします。 ファイル=""" & sInputFile & """"), "正常", "")
                ' A missing file counts as success: True is recorded and Exec returns without
                ' deleting, so running the step again after the file is gone still reports
                ' success.
                mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
                Exit Sub
            End If
            ' ファイル削除
            FileSystemClass.DeleteFile(sInputFile, 5)
            ' ログ出力
            mMsg.MessageOut(FormatMessage("ファイル=""" & sInputFile & """"), "正常", "")
            ' 処理結果 True
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As AppException
            ' 処理結果 False
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' An AppException is passed on unchanged; only the False result is written first.
            Throw ex
        Catch ex As Exception
            ' 処理結果 False
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Any other exception is wrapped so callers see only AppException. sInputFile is
            ' declared before Try, so it is usable here, and it is still empty if ParseMacro
            ' itself failed.
            Throw New AppException(ex.Message) With {.TitleMessage = "ファイル削除処理でエラー",
                                                     .DetailMessage = String.Format("ファイル名=""{0}""", sInputFile)}

        End Try
    End Sub

End Class
