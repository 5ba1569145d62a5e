' Wraps a single SQLite connection behind the BaseDatabase interface, and adapts SQLiteDataReader
' to BaseDataReader so callers read columns by name. The constructor opens the connection, and any
' data method that finds it Nothing reopens it, so calls can continue after Disconnect. Every
' database operation takes one shared lock and records its SQL text. Any failure is wrapped in a
' new Exception that names the method and the SQL. Reads pass each row to a caller delegate
' through EventArgsRead, and an optional second delegate runs only when no row was returned;
' prepared commands are cached per SQL text and discarded whenever the connection is closed.
Imports System.Data.SQLite
Imports System.Threading

Public Class SQLiteClass
  Inherits BaseDatabase
  Implements IDisposable

  ''' <summary>
  ''' Parameterless callback run by RunSeriesProcessing and RunWhenNotProcessing.
  ''' </summary>
  Public Delegate Sub DelegateRunBlock()

  Dim mConnectionStringBuilder As SQLiteConnectionStringBuilder
  ''' <summary>
  ''' Nothing after Disconnect or Dispose; each data method checks for this and calls _New, which
  ''' reopens with the saved builder settings.
  ''' </summary>
  Dim mConnection As SQLiteConnection

  ''' <summary>
  ''' The single open transaction, or Nothing; transactions do not nest, so a second
  ''' BeginTransaction while this is set is ignored.
  ''' </summary>
  Dim mTrans As SQLiteTransaction
  ''' <summary>
  ''' Last SQL text handed to an execute or read method; it is appended to error messages and
  ''' exposed through the SQL property.
  ''' </summary>
  Dim mSQL As String

  ''' <summary>
  ''' Prepared commands keyed only by SQL text; each is bound to the connection that existed when it
  ''' was created, which is why DisposePreparedCommands runs whenever that connection is disposed.
  ''' </summary>
  Private mPreparedCommands As New Dictionary(Of String, SQLiteCommand)
  ''' <summary>
  ''' Depth of RunSeriesProcessing calls currently running across all threads; it is touched only
  ''' through Interlocked, so it is read and changed without the lock.
  ''' </summary>
  Private mRunningCounter As Long

  Public ReadOnly Property Connection As SQLiteConnection
    Get
      Return mConnection
    End Get
  End Property

  ''' <summary>
  ''' 結果として出力するSQL。ただし省略してもよい。デバッグ用。
  ''' </summary>
  Public Property SQL As String
    Set(value As String)
      mSQL = value
    End Set
    Get
      Return mSQL
    End Get
  End Property

  ''' <summary>
  ''' aTimeOut becomes the builder's DefaultTimeout and defaults to 3.
  ''' </summary>
  Public Sub New(aFilePath As String, Optional aTimeOut As Integer = 3)
    Interlocked.Exchange(mRunningCounter, 0)
    ' Visual Basic strings have no escape sequences, so this replaces each pair of backslashes
    ' with four: "\\srv\db.sqlite" becomes "\\\\srv\db.sqlite", while a single backslash is left
    ' as it is.
    aFilePath = aFilePath.Replace("\\", "\\\\")
    mConnectionStringBuilder = New SQLiteConnectionStringBuilder() With {
      .DataSource = aFilePath,
      .DefaultTimeout = aTimeOut
    }
    ' Opens the connection at once, so a bad path fails in the constructor rather than on first
    ' use.
    _New()
  End Sub

  ''' <summary>
  ''' Builds a new connection from the saved builder and opens it, retrying on failure.
  ''' </summary>
  Private Sub _New()
    mConnection = New SQLiteConnection(mConnectionStringBuilder.ToString)
    With mConnection
      ' At most five attempts are made: each failure first calls CommonLibClass.Sleep(100),
      ' attempts 1 to 4 then retry, and a failure on attempt 5 (N > 4) throws with the data source
      ' path.
      For N As Integer = 1 To 7
        Try
          .Open()
        Catch ex As Exception
          'DBTool.FinalizeSQL() で許可されていない状況でデータベースが開かれた場合に発生する
          CommonLibClass.Sleep(100)
          If N > 4 Then
            Throw New Exception("SQLiteClass._New:" & ex.Message & " Path=""" & mConnectionStringBuilder.DataSource & """")
          Else
            Continue For
          End If
        End Try
        ' Reached only after Open succeeds.
        Exit For
      Next
    End With
  End Sub


#Region "IDisposable Support"
  ''' <summary>
  ''' Set after the first Dispose completes, so repeated Dispose calls do nothing.
  ''' </summary>
  Protected disposed As Boolean = False
  ''' <summary>
  ''' Single lock shared by Dispose, transaction control and every database call, so one instance
  ''' runs one statement at a time; the lock is re-entrant, which lets Read call GetReader while
  ''' already holding it.
  ''' </summary>
  Private meForLock As New Object()

  Public Sub Dispose() Implements IDisposable.Dispose
    SyncLock meForLock
      If disposed Then Exit Sub

      ' Prepared commands are disposed before the connection they were created on.
      Dispose(True)
      GC.SuppressFinalize(Me)
      disposed = True
    End SyncLock
  End Sub

  ''' <summary>
  ''' Only the disposing path releases anything; with disposing False nothing is done.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      DisposePreparedCommands()
      If mConnection IsNot Nothing Then
        mConnection.Dispose()
        mConnection = Nothing
      End If
    End If
  End Sub

  Public Overrides Sub BeginTransaction()
    SyncLock meForLock
      ' A transaction can begin on a connection reopened here after Disconnect.
      If mConnection Is Nothing Then _New()
      ' Calling BeginTransaction again inside a transaction keeps the existing one, so a single
      ' later Commit ends all the work.
      If mTrans IsNot Nothing Then Exit Sub
      mTrans = mConnection.BeginTransaction()
    End SyncLock
  End Sub

  Public Overrides Sub Commit()
    SyncLock meForLock
      If mTrans Is Nothing Then Exit Sub
      ' With no transaction the call is a no-op; clearing mTrans after Commit and Dispose lets the
      ' next BeginTransaction start a fresh transaction.
      mTrans.Commit()
      mTrans.Dispose()
      mTrans = Nothing
    End SyncLock
  End Sub

  Public Overrides Sub Rollback()
    SyncLock meForLock
      If mTrans Is Nothing Then Exit Sub
      ' The uncommitted transaction is released without an explicit Rollback call; disposing it
      ' undoes its work, and IsTransaction then turns False.
      mTrans.Dispose()
      mTrans = Nothing
    End SyncLock
  End Sub

  Public Overrides Sub ExecuteNonQuery(vSql As String)
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      ' A fresh command is built for each call; unlike ExecuteNonQueryPrepared, nothing is cached.
      Using SqlCmd = mConnection.CreateCommand
        Try
          mSQL = vSql
          SqlCmd.CommandText = vSql
          SqlCmd.ExecuteNonQuery()
        Catch ex As Exception
          Throw New Exception("SQLiteClass.ExecuteNonQuery:" & ex.Message & " SQL=""" & mSQL & """")
        End Try
      End Using
    End SyncLock
  End Sub

  ''' <summary>
  ''' Same as ExecuteNonQuery, but it returns the affected-row count that
  ''' SQLiteCommand.ExecuteNonQuery reports.
  ''' </summary>
  Public Function ExecuteNonQueryEx(vSql As String) As Integer
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Using SqlCmd = mConnection.CreateCommand
        Try
          mSQL = vSql
          SqlCmd.CommandText = vSql
          Return SqlCmd.ExecuteNonQuery()
        Catch ex As Exception
          Throw New Exception("SQLiteClass.ExecuteNonQueryEx:" & ex.Message & " SQL=""" & mSQL & """")
        End Try
      End Using
    End SyncLock
  End Function

  ''' <summary>
  ''' パラメータ付き実行。SQLインジェクション対策用。（レコード読込なし系）
  ''' </summary>
  Public Function ExecuteNonQueryP(vSql As String, ParamArray vParameters() As Object) As Integer
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Using SqlCmd = mConnection.CreateCommand
        Try
          mSQL = vSql
          SqlCmd.CommandText = vSql

          ' Values bind in array order; passing no values leaves the command without parameters.
          BindParameters(SqlCmd, vParameters)

          Return SqlCmd.ExecuteNonQuery()
        Catch ex As Exception
          Throw New Exception("SQLiteClass.ExecuteNonQueryP:" & ex.Message & " SQL=""" & mSQL & """")
        End Try
      End Using
    End SyncLock
  End Function

#End Region

#Region "パラメータクエリ"

  ''' <summary>
  ''' パラメータ付き単発読込（レコードは1つだけ）
  ''' </summary>
  Public Overloads Sub ReadOnceP(aSql As String, aReadFetch As DelegateReadFetchBlock, aParameters As Object(), Optional aReadNoneRecord As DelegateReadNoneRecordBlock = Nothing)
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Try
        ' Row counter; it ends as 0 or 1 because the loop leaves after the first row, and 0
        ' triggers aReadNoneRecord.
        Dim e = 0
        Using cmd As New SQLiteCommand(aSql, mConnection)
          BindParameters(cmd, aParameters)
          Using DaRd As SQLiteDataReader = cmd.ExecuteReader
            Dim aRdr As New MySQLiteDataReader(DaRd)
            While aRdr.Read
              e += 1
              Dim args As New EventArgsRead(aRdr, e)
              aReadFetch(args)
              ' Rows after the first are never read; disposing the reader discards them.
              Exit While
            End While
          End Using
        End Using

        If e = 0 AndAlso aReadNoneRecord IsNot Nothing Then
          aReadNoneRecord()
        End If
      Catch ex As Exception
        Throw New Exception("SQLiteClass.ReadOnceP:" & ex.Message & " SQL=""" & aSql & """")
      End Try
    End SyncLock
  End Sub

  ''' <summary>
  ''' Adds one unnamed parameter per value in array order, so values bind by position; Nothing
  ''' becomes DBNull.Value, so {5, Nothing} binds 5 and NULL. A Nothing array adds none.
  ''' </summary>
  Private Shared Sub BindParameters(cmd As SQLiteCommand, parameters As Object())
    If parameters IsNot Nothing Then
      For p = 0 To parameters.Length - 1
        Dim para = cmd.CreateParameter
        para.Value = If(parameters(p), DBNull.Value)
        cmd.Parameters.Add(para)
      Next
    End If
  End Sub

  ''' <summary>
  ''' インスタンスのスコープ内で再利用可能なSQLiteCommandを取得するか生成する
  ''' </summary>
  Private Function GetOrCreatePreparedCommand(vSql As String, paramCount As Integer) As SQLiteCommand
    ' キャッシュキーとなるSQLiteClassのインスタンスメンバーを用いる
    Dim cmd As SQLiteCommand = Nothing
    ' The key is the SQL text alone, so a hit ignores paramCount; callers must pass the same
    ' number of values each time they use the same SQL, because the parameter collection was sized
    ' on the first call.
    If mPreparedCommands.TryGetValue(vSql, cmd) Then
      ' キャッシュヒット
      Return cmd
    End If

    ' パラメータコレクションの事前用意
    cmd = New SQLiteCommand(vSql, mConnection)
    For i As Integer = 0 To paramCount - 1
      ' Placeholders are created empty and unnamed; callers set Value by index before each
      ' execute.
      cmd.Parameters.Add(cmd.CreateParameter)
    Next

    ' コマンド準備
    cmd.Prepare()
    ' Stored only after Prepare succeeds, so a statement that fails to prepare is not cached.
    mPreparedCommands(vSql) = cmd
    Return cmd
  End Function

  ''' <summary>
  ''' キャッシュ済みPreparedコマンドをすべて破棄
  ''' </summary>
  Private Sub DisposePreparedCommands()
    ' Returns at once when the cache is empty, for example on a second Disconnect.
    If mPreparedCommands Is Nothing OrElse mPreparedCommands.Count = 0 Then Return
    ' An error from one command's Dispose is ignored, so the remaining commands are still released
    ' and the cache is cleared afterwards.
    For Each cmd In mPreparedCommands.Values
      Try
        cmd.Dispose()
      Catch
        ' Dispose時は握り潰す
      End Try
    Next
    mPreparedCommands.Clear()
  End Sub

  ''' <summary>
  ''' 準備済みコマンドを利用した非クエリ実行：INSERT UPDATE DELETE 等
  ''' </summary>
  Public Function ExecuteNonQueryPrepared(vSql As String, ParamArray vParameters() As Object) As Integer
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Try
        mSQL = vSql
        ' A Nothing ParamArray counts as zero values, so the command is created with no
        ' parameters.
        Dim cnt As Integer = If(vParameters Is Nothing, 0, vParameters.Length)
        Dim cmd = GetOrCreatePreparedCommand(vSql, cnt)
        For i As Integer = 0 To cnt - 1
          ' Overwrites the values the previous call left on the cached command; Nothing becomes
          ' DBNull.Value.
          cmd.Parameters(i).Value = If(vParameters(i), DBNull.Value)
        Next
        Return cmd.ExecuteNonQuery()
      Catch ex As Exception
        Throw New Exception("SQLiteClass.ExecuteNonQueryPrepared:" & ex.Message & " SQL=""" & mSQL & """")
      End Try
    End SyncLock
  End Function

  ''' <summary>
  ''' 準備コマンド利用の通常読込
  ''' </summary>
  Public Overloads Sub ReadPrepared(aSql As String, aReadFetch As BaseDatabase.DelegateReadFetchBlock, aParameters As Object(), Optional aReadNoneRecord As BaseDatabase.DelegateReadNoneRecordBlock = Nothing)
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Try
        mSQL = aSql
        Dim cnt As Integer = If(aParameters Is Nothing, 0, aParameters.Length)
        Dim cmd = GetOrCreatePreparedCommand(aSql, cnt)
        For i As Integer = 0 To cnt - 1
          cmd.Parameters(i).Value = If(aParameters(i), DBNull.Value)
        Next

        Dim e = 0
        Using DaRd As SQLiteDataReader = cmd.ExecuteReader
          Dim aRdr As New MySQLiteDataReader(DaRd)
          While aRdr.Read
            e += 1
            Dim args As New EventArgsRead(aRdr, e)
            aReadFetch(args)
            ' The fetch delegate stops the scan by setting Cancel; e still counts the rows handed
            ' over, so aReadNoneRecord runs only when none came back.
            If args.Cancel Then Exit While
          End While
        End Using

        If e = 0 AndAlso aReadNoneRecord IsNot Nothing Then
          aReadNoneRecord()
        End If
      Catch ex As Exception
        Throw New Exception("SQLiteClass.ReadPrepared:" & ex.Message & " SQL=""" & mSQL & """")
      End Try
    End SyncLock
  End Sub

  ''' <summary>
  ''' 準備コマンド利用の単発読込（1レコード用）
  ''' </summary>
  Public Overloads Sub ReadOncePrepared(aSql As String, aReadFetch As BaseDatabase.DelegateReadFetchBlock, aParameters As Object(), Optional aReadNoneRecord As BaseDatabase.DelegateReadNoneRecordBlock = Nothing)
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Try
        mSQL = aSql
        Dim cnt As Integer = If(aParameters Is Nothing, 0, aParameters.Length)
        Dim cmd = GetOrCreatePreparedCommand(aSql, cnt)
        For i As Integer = 0 To cnt - 1
          cmd.Parameters(i).Value = If(aParameters(i), DBNull.Value)
        Next

        Dim e = 0
        Using DaRd As SQLiteDataReader = cmd.ExecuteReader
          Dim aRdr As New MySQLiteDataReader(DaRd)
          While aRdr.Read
            e += 1
            Dim args As New EventArgsRead(aRdr, e)
            aReadFetch(args)
            Exit While '1レコード用
          End While
        End Using

        If e = 0 AndAlso aReadNoneRecord IsNot Nothing Then
          aReadNoneRecord()
        End If
      Catch ex As Exception
        Throw New Exception("SQLiteClass.ReadOncePrepared:" & ex.Message & " SQL=""" & mSQL & """")
      End Try
    End SyncLock
  End Sub

#End Region

  ''' <summary>
  ''' 簡単なSQL文を直接記述し、リターンにデータリーダーを返す
  ''' </summary>
  Public Overrides Function GetReader(vSQL As String) As BaseDataReader
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      mSQL = vSQL
      ' The caller owns the returned MySQLiteDataReader and must dispose it; the lock is released
      ' on return, so reading from it happens outside the lock.
      Using SqlCmd = New SQLiteCommand(vSQL, mConnection)
        Try
          Return New MySQLiteDataReader(SqlCmd.ExecuteReader)
        Catch ex As Exception
          Throw New Exception("SQLiteClass.GetReader:" & ex.Message & " SQL=""" & mSQL & """")
        End Try
      End Using
    End SyncLock
  End Function


  ''' <summary>
  ''' 簡単なアクセス方法
  ''' </summary>
  ''' <param name="aSql">SQL文</param>
  Public Overrides Sub Read(aSql As String, aReadFetch As DelegateReadFetchBlock, Optional aReadNoneRecord As DelegateReadNoneRecordBlock = Nothing)
    SyncLock meForLock
      If mConnection Is Nothing Then _New()

      Try
        Dim e = 0
        Using DaRd As BaseDataReader = Me.GetReader(aSql)
          While DaRd.Read
            e += 1
            ' Each row gets a new EventArgsRead carrying the 1-based row number e.
            Dim args As New EventArgsRead(DaRd, e)
            aReadFetch(args)

            If args.Cancel Then Exit While
          End While
        End Using
        ' With three rows and no cancel, e is 3 and aReadNoneRecord is skipped; with an empty
        ' result e stays 0 and it runs.
        If e = 0 AndAlso aReadNoneRecord IsNot Nothing Then
          aReadNoneRecord()
        End If
      Catch ex As Exception
        Throw New Exception("SQLiteClass.Read:" & ex.Message & " SQL=""" & aSql & """")
      End Try
    End SyncLock
  End Sub

  Public Overrides Sub ReadOnce(aSql As String, aReadFetch As DelegateReadFetchBlock, Optional aReadNoneRecord As DelegateReadNoneRecordBlock = Nothing)
    ' Reuses Read and sets Cancel after the first row, so at most one row reaches aReadFetch;
    ' whatever Cancel value the delegate set is overwritten with True.
    Read(aSql, Sub(args As EventArgsRead)
                 aReadFetch(args)
                 args.Cancel = True
               End Sub,
         aReadNoneRecord
    )
  End Sub

  ''' <summary>
  ''' テーブルの存在確認
  ''' </summary>
  ''' <param name="vTableName">テーブル名</param>
  Public Overrides Function ExistsTable(vTableName As String) As Boolean
    ' Delegates to ExistsAny with the sqlite_master type value for tables.
    Return ExistsAny(vTableName, "table")
  End Function

  ''' <summary>
  ''' ビューの存在確認
  ''' </summary>
  ''' <param name="vViewName">ビュー名</param>
  Public Function ExistsView(vViewName As String) As Boolean
    Return ExistsAny(vViewName, "view")
  End Function

  ''' <summary>
  ''' インデックスの存在確認
  ''' </summary>
  ''' <param name="vIndexName">インデックス名</param>
  Public Function ExistsIndex(vIndexName As String) As Boolean
    Return ExistsAny(vIndexName, "index")
  End Function

  ''' <summary>
  ''' 存在確認
  ''' </summary>
  ''' <param name="vTypeName">table,view,index等種類を表す</param>
  Private Function ExistsAny(vName As String, vTypeName As String) As Boolean
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      ' SqlCreateClass builds the SELECT text for the SQLite dialect; the two conditions in the
      ' "条件" block are joined with and, so both type and name must match.
      Dim C As New SqlCreateClass(New SqlModuleSQLite, Me)
      Dim aResult As Boolean = False

      C.AddTable("sqlite_master", False)
      C.PushItem("count(*)")
      With C.Block("and", "条件", "")
        .AddOperator("type", "=", vTypeName, SqlCreateClass.enumDataType.T_STRING, "")
        .AddOperator("name", "=", vName, SqlCreateClass.enumDataType.T_STRING, "")
      End With
      C.Where = C.Block("条件", "SqlBlockClassNullString", "").CreateWhere
      Dim vSQL As String = C.CreateSelect
      Try
        Using SqlCmd = New SQLiteCommand(vSQL, mConnection)
          Using SqlRdr As SQLiteDataReader = SqlCmd.ExecuteReader
            With SqlRdr
              While .Read
                ' A count(*) query without grouping returns one row; any positive count means the
                ' object exists.
                aResult = 0 < .GetInt32(0)
              End While
            End With
          End Using
        End Using
      Catch ex As Exception
        Throw New Exception("SQLiteClass.GetTableList:" & ex.Message & " SQL=""" & C.SQL & """")
      End Try
      Return aResult
    End SyncLock
  End Function

  Public Overrides Function GetTableList() As Dictionary(Of String, String)
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Dim C As New SqlCreateClass(New SqlModuleSQLite, Me)
      Dim aResult As New Dictionary(Of String, String)

      C.AddTable("sqlite_master", False)
      C.PushItem("name")
      ' Joined with or, so rows of type table and of type view are both listed.
      With C.Block("or", "条件", "")
        .AddOperator("type", "=", "table", SqlCreateClass.enumDataType.T_STRING, "")
        .AddOperator("type", "=", "view", SqlCreateClass.enumDataType.T_STRING, "")
      End With
      C.Where = C.Block("条件", "SqlBlockClassNullString", "").CreateWhere
      Dim vSQL As String = C.CreateSelect
      Try
        Using DaRd As BaseDataReader = Me.GetReader(vSQL)
          With DaRd
            While .Read
              ' Names become keys with empty values, so the dictionary serves as a set of names.
              aResult.Add(.GetString("name"), "")
            End While
          End With
        End Using
      Catch ex As Exception
        Throw New Exception("SQLiteClass.GetTableList:" & ex.Message & " SQL=""" & C.SQL & """")
      End Try
      Return aResult
    End SyncLock
  End Function


  ''' <summary>
  ''' Expects a query whose first column in the first row is an integer, such as a count(*) select;
  ''' that value is returned, or 0 when no row comes back.
  ''' </summary>
  Public Overrides Function GetRecordCount(vSql As String) As Integer
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Try
        Using SqlCmd = New SQLiteCommand(vSql, mConnection)
          Using SqlRdr As SQLiteDataReader = SqlCmd.ExecuteReader
            With SqlRdr
              While .Read
                Return .GetInt32(0)
              End While
            End With
          End Using
        End Using
      Catch ex As Exception
        Throw New Exception("SQLiteClass.GetRecordCount:" & ex.Message & " SQL=""" & vSql & """")
      End Try
      Return 0
    End SyncLock
  End Function

  Public Overrides Function GetTableItemList(vTableName As String) As DataClass
    Return GetTableItemListSub(vTableName, Nothing)
  End Function

  Public Overrides Function GetTableItemList(vTableName As String, vData As DataClass) As DataClass
    Return GetTableItemListSub(vTableName, vData)
  End Function

  ''' <summary>
  ''' テーブルに設定されている項目一覧を得る
  ''' </summary>
  ''' <param name="vData">呼び出した側で用意したデータ格納場所（Nothingでイイ）</param>
  Private Function GetTableItemListSub(vTableName As String, vData As DataClass) As DataClass
    SyncLock meForLock
      If mConnection Is Nothing Then _New()
      Dim C As New SqlCreateClass(New SqlModuleSQLite, Me)
      Dim aData As DataClass
      If vData Is Nothing Then
        aData = New DataClass
      Else
        aData = vData
      End If

      '-- DB より最新のテーブル情報を読み込む。

      C.SQL = "PRAGMA table_info(" & vTableName & ");"
      Try
        Using DaRd As BaseDataReader = Me.GetReader(C.SQL)
          With DaRd
            While .Read
              ' One entry per column, keyed by column name, holds the name and the lower-cased
              ' declared type, so "INTEGER" is stored as "integer".
              With aData.CreateThread(DaRd.GetString("name"))
                .AddData(DaRd.GetString("name"), "name")
                .AddData(DaRd.GetString("type").ToLower, "type")
              End With
            End While
          End With
        End Using
      Catch ex As Exception
        Throw New Exception("SQLiteClass.GetTableItemList:" & ex.Message & " SQL=""" & C.SQL & """")
      End Try
      ' Returns the caller's vData when one was given, so the entries are added to whatever it
      ' already held.
      Return aData
    End SyncLock
  End Function

  ''' <summary>
  ''' Unlike Dispose, this leaves the disposed flag unset, so the next database call reopens the
  ''' connection through _New.
  ''' </summary>
  Public Overrides Sub Disconnect()
    SyncLock meForLock
      DisposePreparedCommands()
      If mConnection IsNot Nothing Then
        mConnection.Dispose()
        mConnection = Nothing
      End If
    End SyncLock
  End Sub

  ''' <summary>
  ''' 直列処理区間を開始する
  ''' </summary>
  Public Sub RunSeriesProcessing(runBlock As DelegateRunBlock)
    ' Not under the lock: the counter only marks that a series is running, so RunWhenNotProcessing
    ' can decline to run.
    Try
      Interlocked.Increment(mRunningCounter)
      runBlock()
    Finally
      Interlocked.Decrement(mRunningCounter)
    End Try
  End Sub

  ''' <summary>
  ''' 仕事してなければ実行する、していれば何もしない
  ''' </summary>
  Public Function RunWhenNotProcessing(runBlock As DelegateRunBlock) As Boolean
    SyncLock meForLock
      ' Checked and run under the lock, so no data call on this instance runs while runBlock does;
      ' RunSeriesProcessing takes no lock, so a series can still start on another thread
      ' meanwhile.
      If IsTransaction OrElse IsRunning Then Return False
      runBlock()
      Return True
    End SyncLock
  End Function

  ''' <summary>
  ''' 直列処理中？
  ''' </summary>
  Public ReadOnly Property IsRunning As Boolean
    Get
      ' True while at least one RunSeriesProcessing call, on any thread, has not yet returned.
      Return 0 < Interlocked.Read(mRunningCounter)
    End Get
  End Property

  ''' <summary>
  ''' トランザクションの中?
  ''' </summary>
  Public ReadOnly Property IsTransaction As Boolean
    Get
      ' Read without the lock; it turns False once Commit or Rollback clears mTrans.
      Return mTrans IsNot Nothing
    End Get
  End Property
End Class

''' <summary>
''' Adapts an SQLiteDataReader to BaseDataReader: Read, Close and Dispose go to the wrapped reader,
''' while column access by name or index is forwarded to a MySQLiteDataField built over that same
''' reader.
''' </summary>
Public Class MySQLiteDataReader
  Inherits BaseDataReader
  Implements IDisposable

  Private mSQLiteDataReader As SQLiteDataReader
  Private mMySQLiteDataField As MySQLiteDataField

  Sub New(aReader As SQLiteDataReader)
    mSQLiteDataReader = aReader
    ' Built once over the same reader; every Get method below forwards to it.
    mMySQLiteDataField = New MySQLiteDataField(mSQLiteDataReader)
  End Sub

  ''' <summary>
  ''' もとになったSQLiteDataReader
  ''' </summary>
  Public ReadOnly Property BaseSQLiteDataReader As SQLiteDataReader
    Get
      ' Exposes the wrapped reader for any access the wrapper does not provide.
      Return mSQLiteDataReader
    End Get
  End Property

  Public Overrides Function Read() As Boolean
    Return mSQLiteDataReader.Read
  End Function

  Public Overrides Sub Close()
    mSQLiteDataReader.Close()
  End Sub

  Public Overrides Sub Dispose()
    ' Disposing the wrapper disposes the wrapped reader, which the Using blocks in SQLiteClass
    ' rely on to release each query.
    mSQLiteDataReader.Dispose()
  End Sub

  Public Overrides ReadOnly Property Count As Integer
    Get
      Return mMySQLiteDataField.Count
    End Get
  End Property

  Public Overrides Function IsDBNull(aName As String) As Boolean
    Return mMySQLiteDataField.IsDBNull(aName)
  End Function

  Public Overrides Function GetString(aName As String) As String
    Return mMySQLiteDataField.GetString(aName)
  End Function

  Public Overrides Function GetInt16(aName As String) As Short
    Return mMySQLiteDataField.GetInt16(aName)
  End Function

  Public Overrides Function GetInt32(aName As String) As Integer
    Return mMySQLiteDataField.GetInt32(aName)
  End Function

  Public Overrides Function GetInt64(aName As String) As Long
    Return mMySQLiteDataField.GetInt64(aName)
  End Function

  Public Overrides Function GetBoolean(aName As String) As Boolean
    Return mMySQLiteDataField.GetBoolean(aName)
  End Function

  Public Overrides Function GetByte(aName As String) As Byte
    Return mMySQLiteDataField.GetByte(aName)
  End Function

  Public Overrides Function GetChar(aName As String) As Char
    Return mMySQLiteDataField.GetChar(aName)
  End Function

  Public Overrides Function GetDataTypeName(aName As String) As String
    Return mMySQLiteDataField.GetDataTypeName(aName)
  End Function

  Public Overrides Function GetDateTime(aName As String) As System.DateTime
    Return mMySQLiteDataField.GetDateTime(aName)
  End Function

  Public Overrides Function GetDecimal(aName As String) As Decimal
    Return mMySQLiteDataField.GetDecimal(aName)
  End Function

  Public Overrides Function GetDouble(aName As String) As Double
    Return mMySQLiteDataField.GetDouble(aName)
  End Function

  Public Overrides Function GetFieldType(aName As String) As Type
    Return mMySQLiteDataField.GetFieldType(aName)
  End Function

  Public Overrides Function GetFloat(aName As String) As Single
    Return mMySQLiteDataField.GetFloat(aName)
  End Function

  Public Overrides Function GetGuid(aName As String) As System.Guid
    Return mMySQLiteDataField.GetGuid(aName)
  End Function

  Public Overrides Function GetName(aName As String) As String
    Return mMySQLiteDataField.GetName(aName)
  End Function

  Public Overrides Function GetValue(aName As String) As Object
    Return mMySQLiteDataField.GetValue(aName)
  End Function

  ''' <summary>
  ''' Index overload for callers that address columns by position rather than by name.
  ''' </summary>
  Public Overrides Function GetValue(aIndex As Integer) As Object
    Return mMySQLiteDataField.GetValue(aIndex)
  End Function
End Class
