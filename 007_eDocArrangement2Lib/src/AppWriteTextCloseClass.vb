' Closes the StreamWriter registered under a chosen reference name, ending a text-writing sequence
' that earlier steps wrote to by the same name; StreamWriter.Close flushes the buffered text
' first. The close is logged with the reference name and a true ProcResult is recorded. The method
' then returns without starting further processing through mAppExec, and failures record false and
' are rethrown as AppException.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Printing
Imports BelvoRo.Excel

''' <summary>
''' テキスト書き込みクローズ処理クラス
''' </summary>
Public Class AppWriteTextCloseClass
    Inherits AppBaseFunctionClass

#Region "定数定義"
    ''' <summary>処理名</summary>
    Const PROC_TYPE As String = "テキスト書き込みクローズ"
#End Region

#Region "変数定義"
    ''' <summary>出力ページ数</summary>
    Private mPageCount As Integer
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">実行クラス</param>
    ''' <param name="vBatchKey">バッチキー</param>
    ''' <param name="vCurrent">処理モジュールTreeDB</param>
    ''' <param name="vData">アプリケーションデータ管理クラス</param>
    ''' <param name="vFileList">ファイルリスト</param>
    ''' <param name="vMsg">メッセージクラス</param>
    ''' <param name="vProcLevel">処理の階層</param>
    ''' <param name="vParent">親処理クラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal vAppExec As AppExecClass,
                   ByVal vBatchKey As String,
                   ByVal vCurrent As TreeDBClass,
                   ByVal vData As AppDataManagerClass,
                   ByVal vFileList As AppFileListClass,
                   ByVal vMsg As MessageControlClass,
                   ByVal vProcLevel As Integer,
                   ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

#End Region

#Region "実行"
    ''' <summary>
    ''' 実行
    ''' </summary>
    ''' <remarks>処理を実行する</remarks>
    Public Overrides Sub Exec()
        Try

            Dim mRefName As String
            Dim mStreamWriter As StreamWriter

            ' 参照名
            mRefName = mCurrent.Thread("cboWriteTextCloseOpenReference").DataValue("SelectedValue")

            ' StreamWriter（ファイル出力先）を取得
            mStreamWriter = mData.GetStreamWriterByName(mRefName)

            ' クローズ
            mStreamWriter.Close()

            ' Nothing here removes the writer from the data manager, and writing to a closed
            ' StreamWriter throws ObjectDisposedException, so write steps that use this name must
            ' run before this one.
            mMsg.MessageOut(FormatMessage("クローズ(" & mRefName & ")"), "正常", "")

            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch excpt As AppException
            ' 既にAppExceptionでラップされていた場合
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' A failed lookup or close is recorded as false under ProcName; an AppException keeps
            ' its message, and any other exception is wrapped with a title naming this processing
            ' type.
            Throw excpt

        Catch excpt As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(excpt.Message) With {
            .TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)
        }
        End Try
    End Sub
#End Region

End Class
