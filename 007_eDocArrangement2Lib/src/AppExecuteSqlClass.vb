' Runs one user-entered SQL statement against a SQLite database that the data manager holds under
' a chosen name, either keeping a reader over the results or executing it as a non-query. After
' success it records a true ProcResult and passes control to mAppExec.ExcProc for the parent node,
' one level deeper. Because that call sits inside the Try, a failure in the later processing is
' also caught here, recorded as false and rethrown with this step's name.
Option Strict Off
Option Explicit On

Imports System.Printing
Imports BelvoRo.Excel

''' <summary>
''' SQL実行処理クラス
''' </summary>
Public Class AppExecuteSqlClass
    Inherits AppBaseFunctionClass

#Region "定数定義"
    ''' <summary>処理名</summary>
    Const PROC_TYPE As String = "SQL実行"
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
        ' Declared outside the Try so the Catch can tell whether the database lookup had succeeded
        ' before it adds that instance's SQL to the error message.
        Dim mSQLiteClass As SQLiteClass = Nothing

        Try

            Dim mSql As String                                      'SQL文
            Dim mDbName As String

            ' SQL文の取得
            mSql = Me.ParseMacro(mCurrent.Thread("txtExecuteSqlSql").DataValue("Text"))
            ' 出力先DB名を取得
            mDbName = mCurrent.Thread("cboExecuteSqlTargetDb").DataValue("SelectedValue")

            ' DBのインスタンス取得
            mSQLiteClass = mData.GetSQLiteClassByName(mDbName)

            ' The checkbox value is compared as text, so only the exact string "True" produces a
            ' reader; any other value runs the statement as a non-query.
            If mCurrent.Thread("chkExecuteSqlResultSql").DataValue("Checked") = "True" Then
                ' 結果を取得する SQL 文
                Dim mReader As MySQLiteDataReader = mSQLiteClass.GetReader(mSql)
                ' The open reader is stored under the parent node's Text so later steps can find
                ' it by that name, and nothing in this method closes it.
                mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), mReader, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader)
            Else
                ' 結果を取得しない SQL 文
                mSQLiteClass.ExecuteNonQuery(mSql)
            End If

            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

            ' 次の処理を実行
            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

        Catch excpt As Exception
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Dim mSqlString As String = ""
            If mSQLiteClass IsNot Nothing Then
                mSqlString = "SQL=" & mSQLiteClass.SQL
            End If
            ' The rethrown message carries the parent node's Text, the original error text and,
            ' when the database instance was obtained, its SQL, so the failing statement can be
            ' seen in the error.
            Throw New System.Exception("SQL実行でエラーが発生しました。処理名=""" & mCurrent.Parent.DataValue("Text") & """ " & excpt.Message & " " & mSqlString)
        End Try

    End Sub

#End Region

End Class
