' Opens a SQLite database described by a named definition in the application configuration. It
' finds the definition under Home/DatabaseList by its Text, expands the file path, and if the file
' is missing creates it by running the definition's table SQL. It registers the connection in
' mData under the parent node's Text and can begin a transaction. An unknown definition name only
' logs an error and returns without recording a result.
Option Strict Off
Imports BelvoRo.Data

Public Class AppDbConnectClass
    Inherits AppBaseFunctionClass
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

    Private Const PROC_TYPE As String = "DB接続" '処理名

#Region "プロパティー"

    Private mPageCount As Integer 'ページ数
#End Region

#Region "Execのための処理"

    '/ <summary>
    '/ 処理実行
    '/ </summary>
    '/ <remarks></remarks>
    Public Overrides Sub Exec()
        Try
            Dim lDbName As String = mCurrent.Thread("cboDbConnectDbReference").DataValue("SelectedValue")
            Dim lDefine As TreeDBClass = mAppExec.Config.Thread("Home").Thread("DatabaseList").SearchEx(lDbName, "Text")
            ' SearchEx returns Nothing when no definition's Text matches the selected name.
            If lDefine Is Nothing Then
                mMsg.MessageOut(FormatMessage("DB接続 : DB定義名(" & lDbName & ")が見つかりません。"), "エラー", "")
                Exit Sub
            End If
            Dim lDbFilePath As String = lDefine.Thread("DatabaseType").Thread("txtDatabaseUserDbPath").DataValue("Text")
            lDbFilePath = mAppExec.ParseMacro(lDbFilePath)
            If System.IO.File.Exists(lDbFilePath) = False Then
                CreateDatabase(lDbFilePath, lDefine.Thread("DatabaseType"))
            End If
            ' The connection is not disposed here; mData keeps it so later steps can use it
            ' together with any transaction begun below.
            Dim lSQLite As SQLiteClass = New SQLiteClass(lDbFilePath)
            mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), lSQLite, AppDataManagerClass.enumObjectTypeByName.SQLiteClass)
            If mCurrent.Thread("chkDbConnectTransactionStart").DataValue("Checked") = "True" Then
                lSQLite.BeginTransaction()
                mMsg.MessageOut(FormatMessage("DB接続 : トランザクション開始"), "正常", "")
            End If
            mMsg.MessageOut(FormatMessage("DB接続 : Connect " & lDbName & "(" & lDbFilePath & ")"), "正常", "")
            '処理結果の登録
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}
        End Try
    End Sub
    Private Sub CreateDatabase(ByVal aDbFilePath As String, ByVal aDbSetting As TreeDBClass)
        ' Parent folders are created first, because the database file is opened inside that
        ' directory.
        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(aDbFilePath))
        Dim lDb As SQLiteClass = New SQLiteClass(aDbFilePath)
        mMsg.MessageOut(FormatMessage(String.Format("DB接続 : データベースファイルが存在しないため新規作成します。({0})", aDbFilePath)), "正常", "")
        Try
        With aDbSetting.Thread("livDatabaseDbTableSql").Thread("ListViewItem")
            ' Each list item holds one SQL statement, run in key order; the key serves only as the
            ' name in the log message.
            For Each lKey As String In .Keys
                lDb.ExecuteNonQuery(.Thread(lKey).Thread("SubItem").DataValue("Sql"))
                mMsg.MessageOut(FormatMessage(String.Format("DB接続 : {0}を作成しました。", lKey)), "正常", "")
            Next
        End With
        Finally
            ' Disposing in Finally releases the file even when a statement throws; the exception
            ' then reaches Exec, which records failure.
            lDb.Dispose()
        End Try
    End Sub
#End Region

End Class
