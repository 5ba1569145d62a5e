' Stores a tree of keyed string values and nested threads in one SQLite table, TreeData. Each row
' holds the escaped parent path (such as \root\a\), the escaped key, the value, a real sortorder,
' and a type of 1 for string data or 2 for a thread. A TreeDBClass instance stands for one thread:
' its CurrentPath selects the rows it sees, and Thread and CreateThread return new instances that
' share the same SQLiteClass and Cache but point at a child Cache.Node. Positions (No.) are
' 1-based and follow ascending sortorder; new rows get the current maximum plus one, moves place a
' row halfway between neighbours, and RenumberSortOrder rewrites them to 1..n once they grow too
' many digits. Reads try the per-thread cache first and fill it from the database, all inside
' mSqlite.RunSeriesProcessing callbacks, while writes either adjust the cached counts and maximum
' sortorder or clear the affected cache so later reads go back to the database.
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.IO
Imports System.Collections.Specialized
''' <summary>
''' Instances for child threads are created only through the second constructor, which does not set
''' mDatabaseFilePath, so DatabaseFilePath and DatabaseFile are only filled on the instance opened
''' from a file.
''' </summary>
Public Class TreeDBClass
    Private mDatabaseFilePath As String
    Private mSqlite As SQLiteClass
    ''' <summary>
    ''' Escaped path of this thread including the trailing separator, e.g. \root\ for the root or
    ''' \root\a\\b\ for a child whose key is a\b; it is the itempath value of all children of this
    ''' thread.
    ''' </summary>
    Private mCurrentPath As String
    ''' <summary>
    ''' Shared by every instance reached from the same root; SwapData and MoveThread clear its
    ''' RootNode, which drops the cached state of every thread at once.
    ''' </summary>
    Private mCache As Cache
    ''' <summary>
    ''' Cache node of this thread only, keyed by unescaped keys; it holds values, the
    ''' position-to-key index, the two counts and the maximum sortorder.
    ''' </summary>
    Private mCacheNode As Cache.Node
    Public ReadOnly Property DatabaseFilePath() As String
        Get
            Return mDatabaseFilePath
        End Get
    End Property
    Public ReadOnly Property DatabaseFile() As String
        Get
            Return Path.GetFileName(mDatabaseFilePath)
        End Get
    End Property
    ''' <summary>
    ''' Setting it does not touch mCacheNode, so the path must belong to the node given to the
    ''' constructor; Thread and CreateThread always set both together.
    ''' </summary>
    Public Property CurrentPath() As String
        Get
            Return mCurrentPath
        End Get
        Set(ByVal Value As String)
            mCurrentPath = Value
        End Set
    End Property
    Public ReadOnly Property Sqlite() As SQLiteClass
        Get
            Return mSqlite
        End Get
    End Property
    ''' <summary>
    ''' Takes the last key of CurrentPath and unescapes it: \root\a\ gives a, and the root instance
    ''' gives root.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return UnEscapeKey(SplitPathAndKey(CurrentPath)(1))
        End Get
    End Property
    ''' <summary>
    ''' Number of all child rows, string data and threads together; a cached value of -1 means
    ''' unknown, so the first call queries and stores it, and AddData, CreateThread, RemoveData and
    ''' RemoveCache adjust it afterwards.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Try
                Dim cnt As Integer
                With Me
                    cnt = .mCacheNode.Count
                    If cnt >= 0 Then
                        Return cnt
                    End If
                    Dim cnt_c As Integer
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select count(itempath) as record_count from TreeData where itempath = ?",
                                Sub(args)
                                    cnt_c = args.Field.GetInt32("record_count")
                                End Sub,
                                New Object() {.mCurrentPath}, Nothing)
                        End Sub)
                    ' The setter ignores the value when caching is off (DataMaxCount of 0 or
                    ' less), so every call then queries again.
                    .mCacheNode.Count = cnt_c
                    Return cnt_c
                End With
            Catch e As System.Exception
                Throw New System.Exception("Count:" + e.Message + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Counts only type 1 rows; otherwise it works like Count and shares its -1-means-unknown
    ''' convention.
    ''' </summary>
    Public ReadOnly Property DataCount() As Integer
        Get
            Try
                Dim cnt As Integer
                With Me
                    cnt = .mCacheNode.DataCount
                    If cnt >= 0 Then
                        Return cnt
                    End If
                    Dim cnt_c As Integer
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select count(itempath) as record_count from TreeData where itempath = ? and type = 1",
                                Sub(args)
                                    cnt_c = args.Field.GetInt32("record_count")
                                End Sub,
                                New Object() {.mCurrentPath}, Nothing)
                        End Sub)
                    .mCacheNode.DataCount = cnt_c
                    Return cnt_c
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataCount:" + e.Message + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    'No.をデータキーから取得
    Default Public ReadOnly Property DataNo(ByVal aKey As String) As Double
        Get
            Try
                With Me
                    ' Position is one plus the number of siblings with a smaller sortorder, or -1
                    ' when no row has the key; with sortorders 1, 1.5 and 2 the key at 2 gives 3.
                    ' The cache is not consulted.
                    Dim aKey_e As String = EscapeKey(aKey)
                    Dim no As Double = -1
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select case when (select sortorder from TreeData where itempath = ? and itemkey = ?) is null then -1 else (select count(*) + 1 from TreeData where itempath = ? and sortorder < (select sortorder from TreeData where itempath = ? and itemkey = ?)) end as idx",
                                Sub(args)
                                    no = args.Field.GetInt32("idx")
                                End Sub,
                                New Object() {.mCurrentPath, aKey_e, .mCurrentPath, .mCurrentPath, aKey_e}, Nothing)
                        End Sub)
                    Return no
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataNo:" + e.Message + "No.:" + aKey + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    'データキーをNo.から取得
    Public ReadOnly Property DataKeyOfNumber(ByVal aIndex As Integer) As String
        Get
            Try
                With mCacheNode
                    ' Position aIndex is 1-based and becomes offset aIndex - 1 in sortorder order.
                    Dim key As String = .Index(aIndex)
                    If key IsNot Nothing Then
                        Return key
                    End If
                    Dim key_c As String = ""
                    mSqlite.RunSeriesProcessing(
                        Sub()
                            mSqlite.ReadOncePrepared("select itemkey from TreeData where itempath = ? order by sortorder limit 1 offset ?",
                                 Sub(args)
                                     With args.Field
                                         key_c = UnEscapeKey(.GetString("itemkey"))
                                     End With
                                 End Sub,
                                 New Object() {mCurrentPath, aIndex - 1}, Nothing)
                        End Sub)
                    ' A number past the end leaves key_c as "" and that "" is cached under the
                    ' number like a real key until ClearIndex runs.
                    .Index(aIndex) = key_c
                    Return key_c
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataKeyOfNumber:" + e.Message + "No.:" + CStr(aIndex) + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    'データ内容をキーから取得
    Public Property DataValue(ByVal aKey As String) As String
        Get
            Try
                With Me
                    ' A cache hit needs a non-Nothing Value: the missing marker written by Exists
                    ' has Value Nothing and so still goes to the database, while a thread element
                    ' has Value "" and returns "".
                    Dim val As Cache.Element = .mCacheNode(aKey)
                    If val?.Value IsNot Nothing Then
                        Return val.Value
                    End If
                    ' Stays "" when no row matches, so a missing key and an empty value read the
                    ' same.
                    Dim val_c As String = ""
                    Dim key_e = EscapeKey(aKey)
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select type, itemkey, itemvalue from TreeData where itempath = ? and itemkey = ?",
                                Sub(args)
                                    With args.Field
                                        Dim type = .GetInt32("type")
                                        Dim nkey = UnEscapeKey(.GetString("itemkey"))
                                        Dim nvalue = .GetString("itemvalue")
                                        val_c = nvalue
                                        ' Caches type and value under the unescaped key read back,
                                        ' matching how callers name items.
                                        mCacheNode(nkey) = New Cache.Element() With {.Type = type, .Value = nvalue}
                                    End With
                                End Sub,
                                New Object() {.mCurrentPath, key_e}, Nothing)
                        End Sub)
                    Return val_c
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataValue:" + e.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
        ' 値の書き換え（キーが無ければ追加）
        Set(ByVal value As String)
            ' Writing goes through AddData, so a new key is appended at the end, and an existing
            ' key keeps its position and type and only gets a new value.
            AddData(value, aKey)
        End Set
    End Property
    'データ内容をフルパスから取得
    Public ReadOnly Property DataValueOfPath(ByVal aPath As String) As String
        Get
            Try
                With Me
                    ' aPath is relative to this thread and ends with a separator, e.g. \sub\key\
                    ' splits into \sub\ and key; the parent part is appended to CurrentPath
                    ' without its trailing separator to form the itempath.
                    Dim key As String() = SplitPathAndKey(aPath)
                    Dim path = Left(mCurrentPath, Len(mCurrentPath) - 1)
                    ' Only a key directly under this thread (parent part \ or empty) is looked up
                    ' in and written to this thread's cache; deeper keys always query the
                    ' database.
                    Dim val As Cache.Element = If(key(0) = "\" OrElse key(0) = "", .mCacheNode(key(1)), Nothing)
                    If val?.Value IsNot Nothing Then
                        Return val.Value
                    End If
                    Dim val_c As String = ""
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select type, itemkey, itemvalue from TreeData where itempath = ? and itemkey = ?",
                                Sub(args)
                                    With args.Field
                                        Dim type = .GetInt32("type")
                                        Dim nkey = UnEscapeKey(.GetString("itemkey"))
                                        Dim nvalue = .GetString("itemvalue")
                                        val_c = nvalue
                                        If key(0) = "\" OrElse key(0) = "" Then mCacheNode(nkey) = New Cache.Element() With {.Type = type, .Value = nvalue}
                                    End With
                                End Sub,
                                New Object() {path + key(0), key(1)}, Nothing)
                        End Sub)
                    Return val_c
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataValueOfPath:" + e.Message + "Path:" + aPath + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    'データ内容をNo.から取得
    Public ReadOnly Property DataValueOfNumber(ByVal aIndex As Integer) As String
        Get
            Try
                With Me
                    ' Uses the position index and the value cache together; a miss in either falls
                    ' back to one query that fills both.
                    Dim key As String = .mCacheNode.Index(aIndex)
                    If key IsNot Nothing Then
                        Dim val As Cache.Element = .mCacheNode(key)
                        If val?.Value IsNot Nothing Then
                            Return val.Value
                        End If
                    End If
                    Dim val_c As String = ""
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select type, itemkey, itemvalue from TreeData where itempath = ? order by sortorder limit 1 offset ?",
                                Sub(args)
                                    With args.Field
                                        Dim type = .GetInt32("type")
                                        Dim nkey = UnEscapeKey(.GetString("itemkey"))
                                        Dim nvalue = .GetString("itemvalue")
                                        val_c = nvalue
                                        mCacheNode.Index(aIndex) = nkey
                                        mCacheNode(nkey) = New Cache.Element() With {.Type = type, .Value = nvalue}
                                    End With
                                End Sub,
                                New Object() {.mCurrentPath, aIndex - 1}, Nothing)
                        End Sub)
                    Return val_c
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataValueOfNumber:" + e.Message + "No.:" + CStr(aIndex) + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    'データの種類をキーから取得 0,なし 1,文字列データ 2,スレッド
    Public ReadOnly Property DataType(ByVal aKey As String) As eDataType
        Get
            Try
                With Me
                    Dim type_c As Integer
                    ' The cached type is trusted only for entries with a value; when no row exists
                    ' type_c stays 0, the 'none' value named in the comment above.
                    Dim val As Cache.Element = .mCacheNode(aKey)
                    If val?.Value IsNot Nothing Then
                        Return CType(val.Type, eDataType)
                    End If
                    Dim key_e = EscapeKey(aKey)
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ReadOncePrepared("select type, itemkey, itemvalue from TreeData where itempath = ? and itemkey = ?",
                                Sub(args)
                                    Dim type As Integer
                                    With args.Field
                                        type = .GetInt32("type")
                                        Dim nkey = UnEscapeKey(.GetString("itemkey"))
                                        Dim nvalue = .GetString("itemvalue")
                                        type_c = type
                                        mCacheNode(nkey) = New Cache.Element() With {.Type = type, .Value = nvalue}
                                    End With
                                End Sub,
                                New Object() {.mCurrentPath, key_e}, Nothing)
                        End Sub)
                    Return CType(type_c, eDataType)
                End With
            Catch e As System.Exception
                Throw New System.Exception("DataType:" + e.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    'キーをスレッド名としてスレッドを返す
    Public ReadOnly Property Thread(ByVal aKey As String) As TreeDBClass
        Get
            Try
                With Me
                    Dim aKey_e As String = EscapeKey(aKey)
                    ' The cache lookup uses the unescaped key while the child path uses the
                    ' escaped one.
                    Dim nodeElement As Cache.Element = .mCacheNode(aKey)
                    ' A cached element without a Node (string data, the missing marker, or nothing
                    ' cached) sends the check to the database, which accepts only a type 2 row.
                    If nodeElement?.Node Is Nothing Then
                        'キャッシュにノードがなかったらデータベースを調べる
                        Dim e_nothread As Boolean = False
                        .mSqlite.RunSeriesProcessing(
                            Sub()
                                .mSqlite.ReadOncePrepared("select count(*) as cnt from TreeData where itempath = ? and itemkey = ? and type = ?",
                                    Sub(args)
                                        e_nothread = args.Field.GetInt32("cnt") > 0
                                    End Sub,
                                    New Object() {.mCurrentPath, aKey_e, 2}, Nothing)
                            End Sub)

                        If Not e_nothread Then
                            ' A missing thread is signalled with ArgumentException, which the
                            ' outer Catch rethrows unchanged so ThreadOfNumber can tell it from
                            ' other failures.
                            Throw New ArgumentException("スレッドが存在しません。Key:" + aKey + " CurrentPath:" + .mCurrentPath)
                        End If

                        ' Stored through the Data setter, which also puts it in the node
                        ' dictionary that FIFO eviction never trims, so the child's cache survives
                        ' even when its value entry is evicted.
                        nodeElement = New Cache.Element() With {.Type = 2, .Value = "", .Node = New Cache.Node(mCache.DataMaxCount)}
                        .mCacheNode(aKey) = nodeElement
                    End If

                    ' Each call returns a new wrapper, but wrappers for the same key share the
                    ' cached Node while it stays in the parent's node dictionary.
                    Dim tree As New TreeDBClass(.mSqlite, .mCache, nodeElement.Node) With {
                        .CurrentPath = mCurrentPath + aKey_e + "\",
                        .Parent = Me
                    }
                    Return tree
                End With
            Catch e As ArgumentException
                Throw e
            Catch e As System.Exception
                Throw New System.Exception("Thread:" + e.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    '/区切りのパスでスレッドを開いて返す
    Public ReadOnly Property ThreadOfPath(ByVal aPath As String) As TreeDBClass
        Get
            Dim vtree As TreeDBClass
            ' Split unescapes each segment and Thread escapes it again; empty segments, such as
            ' those from the leading and trailing separator in \a\b\, are skipped.
            Dim pathKeys As String() = Split(aPath)
            Try
                vtree = Me
                For Each key As String In pathKeys
                    If key <> "" Then
                        ' A missing thread anywhere along the way raises, and the error is
                        ' rewrapped with the full path.
                        vtree = vtree.Thread(key)
                    End If
                Next key
            Catch e As System.Exception
                Throw New System.Exception("ThreadOfPath:" + e.Message + "Path:" + aPath + " CurrentPath:" + mCurrentPath)
            End Try
            Return vtree
        End Get
    End Property
    'No.をスレッド名としてスレッドを返す
    Public ReadOnly Property ThreadOfNumber(ByVal aKey As Integer) As TreeDBClass
        Get
            Try
                ' The key is looked up again only after a failure: an empty key means the number
                ' is past the end, reported as a plain Exception, while a real key that is not a
                ' thread keeps the ArgumentException.
                Return Thread(DataKeyOfNumber(aKey))
            Catch e As ArgumentException
                If DataKeyOfNumber(aKey) = "" Then
                    Throw New System.Exception("ThreadOfNumber:" + "スレッドが存在しません。" +
                                              "Key:" + CStr(aKey) + " CurrentPath:" + mCurrentPath)
                Else
                    Throw e
                End If
            Catch e As System.Exception
                Throw New System.Exception("ThreadOfNumber:" + e.Message + "Key:" + CStr(aKey) + " CurrentPath:" + mCurrentPath)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Set by Thread and CreateThread to the instance that opened this one; Nothing for the root
    ''' instance.
    ''' </summary>
    Private mParent As TreeDBClass = Nothing
    Public Property Parent() As TreeDBClass
        Get
            Return mParent
        End Get
        Set(ByVal value As TreeDBClass)
            mParent = value
        End Set
    End Property
    Public ReadOnly Property LevelNo() As Integer
        Get
            ' Split of \root\ gives "", root and "", so the root is level 1 and \root\a\ is level
            ' 2.
            Return Split(mCurrentPath).Length - 2
        End Get
    End Property
    ''' <summary>
    ''' Opens the root thread at \root\ and creates the schema on first use; the cache size given
    ''' here applies to every node of this tree.
    ''' </summary>
    Sub New(aDatabaseFilePath As String, Optional cacheDataMaxCount As Integer = 65536)
        mDatabaseFilePath = aDatabaseFilePath
        mCurrentPath = "\root\"
        mSqlite = New SQLiteClass(aDatabaseFilePath, 3)
        mSqlite.RunSeriesProcessing(
            Sub()
                With mSqlite
                    If Not .ExistsTable("TreeData") Then
                        ' The primary key on (itempath, itemkey) is what makes 'insert or ignore'
                        ' in AddData and CreateThread report 0 rows for an existing key.
                        .ExecuteNonQuery("create table TreeData ( itempath text,itemkey text,itemvalue text,sortorder real,type integer,primary key (itempath,itemkey))")
                        .ExecuteNonQuery("create index idx1 on TreeData(sortorder)")
                        .ExecuteNonQuery("create index idx2 on TreeData(itempath,sortorder)")
                        .ExecuteNonQuery("create index idx3 on TreeData(itempath,itemkey,itemvalue)")
                        ' The view numbers rows 1..n per itempath by sortorder; RenumberSortOrder
                        ' reads these numbers as the new sortorders.
                        .ExecuteNonQuery("create view TreeDataWithIndex as select *, row_number() over (partition by itempath order by sortorder) as idx from TreeData")
                    End If
                    If Not .ExistsTable("RenumberSortOrder") Then
                        ' Scratch table that RenumberSortOrder fills and empties within one call.
                        .ExecuteNonQuery("create table RenumberSortOrder ( itempath text,itemkey text,sortorder real,primary key (itempath,itemkey))")
                    End If
                End With
            End Sub)
        mCache = New Cache(cacheDataMaxCount)
        mCacheNode = mCache.RootNode
    End Sub
    ''' <summary>
    ''' Used for child threads and for sharing one SQLiteClass; CurrentPath is not set here, so
    ''' callers must assign it, as Thread and CreateThread do in an object initializer. Without a
    ''' cache a new one of 65536 entries is made, and without a node a fresh node is made that no
    ''' other instance shares.
    ''' </summary>
    Sub New(aSQLite As SQLiteClass, Optional cache As Cache = Nothing, Optional cacheNode As Cache.Node = Nothing)
        mSqlite = aSQLite
        mCache = If(cache, New Cache(65536))
        mCacheNode = If(cacheNode, New Cache.Node(mCache.DataMaxCount))
    End Sub
    ''' <summary>
    ''' Loads the whole position index of this thread in one ordered read, so Keys, Values and
    ''' KeysAndValues avoid one query per position; the read is skipped when the thread is empty or
    ''' the index already holds at least Count positions.
    ''' </summary>
    Private Sub CreateAllIndexCache()
        With Me
            If 0 >= Count Then
                Return
            End If
            If .mCacheNode.IndexCount >= Count Then
                Return
            End If
            .mSqlite.RunSeriesProcessing(
                Sub()
                    .mSqlite.ReadPrepared("select type, itemkey, itemvalue from TreeData where itempath = ? order by sortorder",
                        Sub(args)
                            With args.Field
                                Dim type = .GetInt32("type")
                                Dim nkey = UnEscapeKey(.GetString("itemkey"))
                                Dim nvalue = .GetString("itemvalue")
                                ' The index is keyed by args.LineCounter and later read back by
                                ' DataKeyOfNumber at positions 1 to Count.
                                mCacheNode.Index(CInt(args.LineCounter)) = nkey
                                ' Only string data is cached here; thread elements need a Node and
                                ' are left for Thread to create, and entries already cached are
                                ' not overwritten.
                                If type = eDataType.StringData AndAlso mCacheNode(nkey) Is Nothing Then
                                    mCacheNode(nkey) = New Cache.Element() With {.Type = type, .Value = nvalue}
                                End If
                            End With
                        End Sub,
                        New Object() {.mCurrentPath}, Nothing)
                End Sub)
        End With
    End Sub
    'データの追加
    Public Sub AddData(ByVal aData As String,
                       Optional ByVal aKey As String = "")
        Try
            With Me
                ' An empty key is replaced by the next sortorder as text, so with sortorders 1, 2
                ' and 3 the new item gets key 4 and sortorder 4.
                Dim aKey_e As String = EscapeKey(aKey)
                Dim maxsortorder As String = .GetMaxSortOrder(EscapeString(mCurrentPath))
                If aKey_e = "" Then
                    aKey_e = maxsortorder
                End If
                Dim sortOrder As Double
                ' GetMaxSortOrder returns at least "1", so the fallback to 1 applies only when its
                ' text does not parse.
                If Double.TryParse(maxsortorder, sortOrder) = False Then
                    sortOrder = 1
                End If
                Dim count_i As Boolean = False
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        ' The insert reports 1 only for a new (itempath, itemkey); for an existing
                        ' key, whether data or thread, only the value is updated, and the row
                        ' keeps its sortorder and type.
                        If (.mSqlite.ExecuteNonQueryPrepared("insert or ignore into TreeData values (?, ?, ?, ?, 1);",
                            New Object() {.mCurrentPath, aKey_e, aData, sortOrder}) = 1) Then
                            count_i = True
                        Else
                            .mSqlite.ExecuteNonQueryPrepared("update TreeData set itemvalue = ? where itempath = ? and itemkey = ?;",
                                New Object() {aData, .mCurrentPath, aKey_e})
                        End If
                    End Sub)
                ' The cached element is dropped rather than updated, so the next read fetches the
                ' stored value.
                .mCacheNode.RemoveData(aKey)
                If count_i Then
                    ' IncrementDataCount also raises Count, and both move only when they are
                    ' already known.
                    .mCacheNode.IncrementDataCount()
                    Dim sortOrderDouble As Double
                    If Double.TryParse(maxsortorder, sortOrderDouble) = True Then
                        ' The parsed value is the sortorder just given to the new row, which is
                        ' now the thread's maximum.
                        .mCacheNode.MaxSortOrder = sortOrderDouble
                    Else
                        .mCacheNode.ClearMaxSortOrder()
                    End If
                End If
            End With
        Catch ex As Exception
            Throw New Exception("AddData:" + ex.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub

    'スレッドの追加
    Public Function CreateThread(Optional ByVal aKey As String = "") As TreeDBClass
        Try
            With Me
                ' Fast path: a cached Node for the key means the thread was already opened or
                ' created, so no database work is done.
                If aKey <> "" Then
                    Dim create_nodeElement As Cache.Element = .mCacheNode(aKey)
                    If create_nodeElement?.Node IsNot Nothing Then
                        Dim create_tree As TreeDBClass
                        Dim create_strpath = EscapeKey(aKey)
                        create_tree = New TreeDBClass(.mSqlite, .mCache, create_nodeElement.Node) With {
                            .CurrentPath = mCurrentPath + create_strpath + "\",
                            .Parent = Me
                        }
                        Return create_tree
                    End If
                End If

                ' An empty key becomes the next sortorder as text, as in AddData.
                Dim maxsortorder As String = .GetMaxSortOrder(EscapeString(mCurrentPath))
                If aKey = "" Then
                    aKey = maxsortorder
                End If
                Dim aKey_e = EscapeKey(aKey)
                Dim sortOrder As Double
                If Double.TryParse(maxsortorder, sortOrder) = False Then
                    sortOrder = 1
                End If
                Dim count_i As Boolean = False
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        ' Inserts a type 2 row with an empty value; if the key already exists
                        ' nothing is written and the existing row stays as it is.
                        If (.mSqlite.ExecuteNonQueryPrepared("insert or ignore into TreeData values (?, ?, '', ?, 2);",
                            New Object() {.mCurrentPath, aKey_e, sortOrder}) = 1) Then
                            count_i = True
                        End If
                    End Sub)
                ' Reuses a cached Node when present, so all wrappers for this thread share one
                ' node.
                Dim nodeElement As Cache.Element = .mCacheNode(aKey)
                If nodeElement?.Node Is Nothing Then
                    nodeElement = New Cache.Element() With {.Type = 2, .Value = "", .Node = New Cache.Node(mCache.DataMaxCount)}
                    .mCacheNode(aKey) = nodeElement
                End If
                If count_i Then
                    ' A thread raises only Count, not DataCount.
                    .mCacheNode.IncrementCount()
                    Dim sortOrderDouble As Double
                    If Double.TryParse(maxsortorder, sortOrderDouble) = True Then
                        .mCacheNode.MaxSortOrder = sortOrderDouble
                    Else
                        .mCacheNode.ClearMaxSortOrder()
                    End If
                End If
                Dim tree As New TreeDBClass(.mSqlite, .mCache, nodeElement.Node) With {
                    .CurrentPath = mCurrentPath + aKey_e + "\",
                    .Parent = Me
                }
                Return tree
            End With
        Catch e As System.Exception
            Throw New System.Exception("CreateThread:" + e.Message +
                        "Key:" + aKey + " CurrentPath:" + mCurrentPath)
        End Try
    End Function
    '/区切りのパスでスレッドを作成
    Public Function CreateThreadOfPath(ByVal aPath As String) As TreeDBClass
        ' Walks the segments from this thread, creating missing threads and opening existing ones;
        ' a segment that exists as string data sets the result to Nothing.
        Dim threads() As String = Split(aPath)
        Dim tempTree As TreeDBClass = Me
        For Each _thread As String In threads
            If _thread.Length > 0 Then
                If Not tempTree.Exists(_thread) Then
                    tempTree = tempTree.CreateThread(_thread)
                ElseIf tempTree.DataType(_thread) = eDataType.Thread Then
                    tempTree = tempTree.Thread(_thread)
                Else
                    tempTree = Nothing
                End If
            End If
        Next
        Return tempTree
    End Function
    'データの挿入
    Public Sub InsertData(ByVal aIndex As Integer,
                          ByVal aData As String,
                          Optional ByVal aKey As String = "")
        Try
            ' The default key is computed here rather than in AddData because MoveData needs to
            ' know it; GetMaxSortOrder takes the path as a quoted SQL literal and returns the next
            ' sortorder as text.
            If aKey = "" Then aKey = GetMaxSortOrder(EscapeString(mCurrentPath))
            AddData(aData, aKey)
            ' Move places the new last item just before the item currently at aIndex, and leaves
            ' it at the end when aIndex is beyond Count.
            MoveData(aKey, aIndex)
        Catch e As System.Exception
            Throw New System.Exception("InsertData:" + e.Message + "Key:" + aKey + "Index:" + CStr(aIndex) + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub
    'スレッドの挿入
    Public Function InsertThread(ByVal aIndex As Integer,
                              Optional ByVal aKey As String = "") As TreeDBClass
        Try
            Dim vTreeDB As TreeDBClass = CreateThread(aKey)
            ' Moves by Name, the unescaped key of the new thread, which also covers the generated
            ' numeric key when aKey is empty.
            MoveThread(vTreeDB.Name, aIndex)
            Return vTreeDB
        Catch e As System.Exception
            Throw New System.Exception("InsertThread:" + e.Message + "Key:" + aKey + "Index:" + CStr(aIndex) + " CurrentPath:" + mCurrentPath)
        End Try
    End Function
    'データの存在確認
    Public Function Exists(ByVal aKey As String) As Boolean
        Try
            With Me
                Dim exists_c As Boolean
                ' A cached element decides without a query: Value Nothing is the missing marker,
                ' and anything else, including a thread's "", means present.
                Dim val As Cache.Element = .mCacheNode(aKey)
                If val IsNot Nothing Then
                    Return val.Value IsNot Nothing
                End If
                Dim key_e = EscapeKey(aKey)
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.ReadOncePrepared("select type, itemkey, itemvalue from TreeData where itempath = ? and itemkey = ?",
                                Sub(args)
                                    With args.Field
                                        exists_c = True
                                        Dim type = .GetInt32("type")
                                        Dim nkey = UnEscapeKey(.GetString("itemkey"))
                                        Dim nvalue = .GetString("itemvalue")
                                        mCacheNode(nkey) = New Cache.Element() With {.Type = type, .Value = nvalue}
                                    End With
                                End Sub,
                                New Object() {.mCurrentPath, key_e},
                                Sub()
                                    ' The no-row callback caches a type 0 marker with Value
                                    ' Nothing, so repeated checks for the same missing key stay in
                                    ' memory; AddData removes it and CreateThread replaces it when
                                    ' the key is written.
                                    .mCacheNode(aKey) = New Cache.Element() With {.Type = 0, .Value = Nothing}
                                End Sub)
                    End Sub)
                Return exists_c
            End With
        Catch e As System.Exception
            Throw New System.Exception("Exists:" + e.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
        End Try
    End Function
    'データの存在確認(パス指定)
    Public Function ExistsOfPath(ByVal aPath As String) As Boolean
        Try
            With Me
                ' Checks whether any row has the thread path of aPath, i.e. whether that thread
                ' has at least one child; for current \root\ and aPath \a\b the path tested is
                ' \root\a\, and the key b itself is not looked at.
                Dim path = Left(mCurrentPath, Len(mCurrentPath) - 1)
                Dim pathkey = path + aPath.Substring(0, aPath.LastIndexOf("\") + 1)
                Dim exists_c As Boolean = False
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.ReadOncePrepared("select itemvalue from TreeData where itempath = ?",
                                                  Sub(args)
                                                      exists_c = True
                                                  End Sub,
                                                  New Object() {pathkey}, Nothing)
                    End Sub)
                Return exists_c
            End With
        Catch ex As Exception
            Throw New Exception("ExistsOfPath:" + ex.Message + "Path:" + aPath + " CurrentPath:" + mCurrentPath)
        End Try
    End Function
    'データの削除
    Public Sub RemoveData(ByVal aKey As String)
        Try
            'キーの存在確認と、ついでに値をキャッシュする
            Exists(aKey)
            ' With caching on, Exists has just stored an element, so DataType is called only when
            ' caching is off; type 0 means the key is absent and nothing is deleted.
            Dim type As Cache.Element = If(mCacheNode(aKey), New Cache.Element() With {.Type = DataType(aKey)})
            If 0 < type.Type Then
                With Me
                    Dim link_e As String = EscapeKey(aKey)
                    ' Like pattern for every itempath below the removed key, with \, % and _
                    ' escaped so they match literally; for a thread this removes all of its
                    ' descendants.
                    Dim fullkey_e As String = .EscapeLikePatternRaw(.mCurrentPath + link_e + "\") + "%"
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath = ? and itemkey = ?",
                                    New Object() {.mCurrentPath, link_e})
                            .mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath like ? escape '\'",
                                    New Object() {fullkey_e})
                        End Sub)
                    ' Positions after the removed item shift, so the index is cleared, and the
                    ' maximum sortorder may have belonged to this item.
                    .mCacheNode.ClearIndex()
                    .mCacheNode.ClearMaxSortOrder()
                    .mCacheNode.RemoveData(aKey)
                    Select Case type.Type
                        ' DecrementDataCount also lowers Count.
                        Case eDataType.StringData : .mCacheNode.DecrementDataCount()
                        Case eDataType.Thread : .mCacheNode.DecrementCount()
                    End Select
                End With
            End If

        Catch e As System.Exception
            Throw New System.Exception("RemoveData:" + e.Message + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub
    'データの削除(パス指定)
    Public Sub RemoveDataOfPath(ByVal aPath As String)
        Try
            ' Split yields "" first for the leading separator, so pathKeys(1) is the first segment
            ' below this thread, and only that segment is checked with Exists.
            Dim pathKeys() As String = Split(aPath)
            If pathKeys.Length < 2 Then
                Return
            End If
            Dim key As String = pathKeys(1)
            'キーの存在確認と、ついでに値をキャッシュする
            Exists(key)
            Dim type As Cache.Element = mCacheNode(key)
            If 0 < type.Type Then
                With Me
                    ' The target row is located by SplitPathAndKey, so aPath needs its trailing
                    ' separator; e.g. from the root, \a\b\ deletes key b under \root\a\ and
                    ' everything under \root\a\b\.
                    Dim link() As String = SplitPathAndKey(aPath)
                    Dim path = Left(mCurrentPath, Len(mCurrentPath) - 1)
                    Dim link_e As String = link(1)
                    Dim fullkey_e As String = .EscapeLikePatternRaw(path + link(0) + link(1) + "\") + "%"
                    .mSqlite.RunSeriesProcessing(
                        Sub()
                            .mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath = ? and itemkey = ?",
                                    New Object() {path + link(0), link_e})
                            .mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath like ? escape '\'",
                                    New Object() {fullkey_e})
                        End Sub)
                    ' Adjusts the cache of the thread that held the key: this one for a direct
                    ' child, otherwise the thread opened through ThreadOfPath, which shares the
                    ' same cache tree.
                    If link(0) = "\" OrElse link(0) = "" Then
                        .RemoveCache(link(1))
                    Else
                        .ThreadOfPath(link(0)).RemoveCache(link(1))
                    End If
                End With
            End If

        Catch ex As Exception
            Throw New Exception("RemoveDataOfPath:" + ex.Message + " CurrentPath:" + Me.mCurrentPath)
        End Try
    End Sub

    'データの削除(No指定)

    Public Sub RemoveDataOfNumber(ByVal aIndex As Integer)
        Try
            Dim path = EscapeString(mCurrentPath)
            ' Resolves the number to a key first; a number past the end yields "", and RemoveData
            ' then looks for an empty key.
            RemoveData(DataKeyOfNumber(aIndex))
        Catch e As System.Exception
            Throw New System.Exception("RemoveDataOfNumber:" + e.Message + "No.:" + CStr(aIndex) + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub
    'データの入れ替え
    Public Sub SwapData(ByVal aKey1 As String, ByVal aKey2 As String)
        Try
            With Me
                Dim key1_e As String = EscapeKey(aKey1)
                Dim key2_e As String = EscapeKey(aKey2)
                Dim seq1 As Double
                Dim seq2 As Double
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        ' A missing key raises ArgumentException from the no-row callback before
                        ' either update runs.
                        .mSqlite.ReadOncePrepared("select sortorder from TreeData where itempath = ? and itemkey = ?",
                                Sub(args)
                                    seq1 = args.Field.GetDouble("sortorder")
                                End Sub,
                                New Object() {.mCurrentPath, key1_e},
                                Sub()
                                    Throw New ArgumentException("SwapData:Key1:""" + aKey1 + """が見つかりません。 CurrentPath:" + .mCurrentPath)
                                End Sub)

                        .mSqlite.ReadOncePrepared("select sortorder from TreeData where itempath = ? and itemkey = ?",
                                Sub(args)
                                    seq2 = args.Field.GetDouble("sortorder")
                                End Sub,
                                New Object() {.mCurrentPath, key2_e},
                                Sub()
                                    Throw New ArgumentException("SwapData:Key2:""" + aKey2 + """が見つかりません。 CurrentPath:" + .mCurrentPath)
                                End Sub)

                        ' Exchanging the two sortorders swaps the positions without touching any
                        ' other sibling.
                        .mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = ? where itempath = ? and itemkey = ?",
                                    New Object() {seq1, .mCurrentPath, key2_e})
                        .mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = ? where itempath = ? and itemkey = ?",
                                    New Object() {seq2, .mCurrentPath, key1_e})
                    End Sub)
                ' Clears the whole shared cache from the root as well as this node's index.
                .mCache.RootNode.Clear()
                .mCacheNode.ClearIndex()
            End With
        Catch e1 As ArgumentException
            Throw e1
        Catch e As System.Exception
            Throw New System.Exception("SwapData:" + e.Message + "Key1:" + aKey1 + " Key2:" + aKey2 + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub
    'スレッドの削除(子スレッドも)
    Public Sub Clear()
        Try
            With Me
                ' The pattern CurrentPath% matches this thread's children and every deeper row;
                ' the thread's own row in its parent stays, and the parent's cached counts are not
                ' changed.
                Dim path = .EscapeLikePatternRaw(.mCurrentPath) + "%"
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath like ? escape '\'",
                                New Object() {path})
                    End Sub)
                .mCacheNode.Clear()
            End With
        Catch e As System.Exception
            Throw New System.Exception("Clear:" + e.Message + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub
    'ソート
    Public Enum eSortOrder As Integer
        Ascending = 0
        Descending = 1
    End Enum
    ''' <summary>
    ''' Chooses whether Sort orders by itemvalue or by itemkey.
    ''' </summary>
    Public Enum eItemType As Integer
        Value = 0
        Key = 1
    End Enum
    ''' <summary>
    ''' _String compares the text as stored; Numeric casts it to real first.
    ''' </summary>
    Public Enum eValueType As Integer
        _String = 0
        Numeric = 1
    End Enum
    ''' <summary>
    ''' Values stored in the type column; DataType returns 0 for a missing key, which has no member
    ''' here.
    ''' </summary>
    Public Enum eDataType As Integer
        StringData = 1
        Thread = 2
    End Enum

    ''' <summary>
    ''' Renumbers this thread's sortorders 1..n in the chosen order of value or key, keeping the
    ''' keys and values untouched.
    ''' </summary>
    Public Sub Sort(Optional ByVal aSortOrder As eSortOrder = eSortOrder.Ascending,
                    Optional ByVal aType As eItemType = eItemType.Value,
                    Optional ByVal aCompareType As eValueType = eValueType._String)
        Try
            With Me
                ' With fewer than two children there is nothing to reorder.
                If 2 > Count Then
                    Return
                End If
                Dim path = EscapeString(mCurrentPath)
                Dim data As Integer = 1
                Dim strSortItemName As String
                If aCompareType = eValueType._String Then
                    If aType = eItemType.Value Then
                        strSortItemName = "itemvalue"
                    Else
                        strSortItemName = "itemkey"
                    End If
                Else
                    If aType = eItemType.Value Then
                        strSortItemName = "cast (itemvalue as real)"
                    Else
                        strSortItemName = "cast (itemkey as real)"
                    End If
                End If
                If aSortOrder = eSortOrder.Ascending Then
                    strSortItemName = strSortItemName + " asc"
                Else
                    strSortItemName = strSortItemName + " desc"
                End If
                Dim sql = "select itemkey from TreeData where itempath = ? order by " + strSortItemName
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.ReadPrepared(sql,
                                Sub(args)
                                    With args.Field
                                        ' Each row read is written back with the running counter,
                                        ' so the first key in the chosen order gets sortorder 1;
                                        ' keys are passed in their stored, escaped form.
                                        mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = ? where itempath = ? and itemkey = ?",
                                                                         New Object() {data, mCurrentPath, .GetString("itemkey")})
                                        data = data + 1
                                    End With
                                End Sub,
                            New Object() {.mCurrentPath}, Nothing)
                    End Sub)
                ' Positions and the maximum change, but cached values stay valid, so only these
                ' two are cleared.
                .mCacheNode.ClearIndex()
                .mCacheNode.ClearMaxSortOrder()
            End With
        Catch e As System.Exception
            Throw New System.Exception("Sort:" + e.Message + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub

    ''' <summary>
    ''' Names an item that each child thread holds, such as a name inside every record thread,
    ''' together with how to order by it.
    ''' </summary>
    Public Class SortExArgument
        Public Key As String
        Public SortOrder As eSortOrder
        Public CompareType As eValueType
        Public Sub New(aKey As String, Optional aSortOrder As eSortOrder = eSortOrder.Ascending, Optional aCompareType As eValueType = eValueType._String)
            Me.Key = aKey
            Me.SortOrder = aSortOrder
            Me.CompareType = aCompareType
        End Sub
    End Class

    ''' <summary>
    ''' Returns child keys in SortEx order without changing the stored sortorders.
    ''' </summary>
    Public Function GetSortExList(aSortExArguments As List(Of SortExArgument)) As List(Of String)
        Return SortExSub(aSortExArguments, False)
    End Function

    Public Sub SortEx(aSortExArguments As List(Of SortExArgument), Optional aDestructive As Boolean = True)
        SortExSub(aSortExArguments, aDestructive)
    End Sub

    ''' <summary>
    ''' Builds one query over the direct children of this thread, with an extra column per sort item
    ''' taken from the same-named item inside each child thread, and orders by those columns and
    ''' then by sortorder; a destructive run writes 1..n back as sortorder, otherwise the keys are
    ''' collected in that order.
    ''' </summary>
    Private Function SortExSub(aSortExArguments As List(Of SortExArgument), Optional aDestructive As Boolean = True) As List(Of String)
        Dim sql As String = ""
        Dim returnKeys As New List(Of String)
        Try
            With Me
                If .Count = 0 Then
                    Return returnKeys
                End If
                Dim sqlKeys As New List(Of String)
                Dim sqlJoins As New List(Of String)
                Dim sqlOrder As New List(Of String)
                Dim path = .EscapeString(mCurrentPath)
                Dim seq As Integer = 1
                ' Adds the ifnull(...) columns, the left joins and the order terms, with sortorder
                ' asc appended last as tie breaker; children without the item get ''.
                .CreateVirtualTableView(aSortExArguments, sqlKeys, sqlOrder, , sqlJoins)

                .mSqlite.RunSeriesProcessing(
                    Sub()
                        ' The path is inlined as a quoted SQL literal; with no sort items the
                        ' select and order reduce to td1.* and sortorder asc.
                        sql = String.Format("select td1.*" + If(sqlKeys.Count = 0, "", ",{0}") + " from TreeData td1 " +
                                If(sqlJoins.Count = 0, "", String.Join(" ", sqlJoins.ToArray) + " ") +
                                "where td1.itempath = " + path + " order by {1}",
                                String.Join(",", sqlKeys.ToArray), String.Join(",", sqlOrder.ToArray))
                        .mSqlite.Read(sql,
                            Sub(args)
                                With args.Field
                                    Dim key As String = UnEscapeKey(.GetString("itemkey"))
                                    Dim path2 As String = .GetString("itempath")
                                    If aDestructive Then
                                        ' The key is escaped again for the update because
                                        ' UnEscapeKey was applied when it was read.
                                        mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = ? where itempath = ? and itemkey = ?",
                                                                     New Object() {seq, path2, TreeDBClass.EscapeKey(key)})
                                    Else
                                        returnKeys.Add(key)
                                    End If
                                    seq = seq + 1
                                End With
                            End Sub)
                    End Sub)
                If aDestructive Then
                    .mCacheNode.ClearIndex()
                    .mCacheNode.ClearMaxSortOrder()
                End If
                Return returnKeys
            End With
        Catch e As System.Exception
            Throw New System.Exception("SortEx:" + e.Message + "SQL:" + sql + " CurrentPath:" + mCurrentPath)
        End Try

    End Function

    ''' <summary>
    ''' Returns the first child thread, in position order, whose item aTargetKey has the value
    ''' aSearchString, or Nothing; each child is opened separately, so the cost grows with the
    ''' number of children.
    ''' </summary>
    Public Function SearchEx(ByVal aSearchString As String,
                             ByVal aTargetKey As String) As TreeDBClass
        For Each itemkey As String In Keys()
            If DataType(itemkey) = eDataType.Thread AndAlso
                Thread(itemkey).DataValue(aTargetKey) = aSearchString Then
                Return Thread(itemkey)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the keys of child threads that pass aWhere, an SQL expression that can name each
    ''' item in aItemList as a quoted column such as "name". aSortExArguments orders the result
    ''' (sortorder otherwise), aLimit is appended verbatim after the order by clause, and
    ''' aFetchItems adds further joined columns.
    ''' </summary>
    Public Function SearchEx(ByVal aItemList As List(Of String),
                             ByVal aWhere As String,
                             Optional aSortExArguments As List(Of SortExArgument) = Nothing,
                             Optional ByVal aLimit As String = "",
                             Optional ByVal aFetchItems As List(Of String) = Nothing) As List(Of String)
        Dim sql As String = ""
        Dim returnKeys As New List(Of String)
        Try
            With Me
                If .Count = 0 Then
                    Return returnKeys
                End If
                Dim sqlKeys As New List(Of String)
                Dim sqlItemNames As New OrderedDictionary
                Dim sqlOrder As New List(Of String)
                Dim sqlJoins As New List(Of String)
                Dim path = .EscapeString(mCurrentPath)
                ' CreateVirtualTableView records its items in sqlItemNames, so the next calls skip
                ' them and no join alias appears twice.
                If aSortExArguments IsNot Nothing Then
                    .CreateVirtualTableView(aSortExArguments, sqlKeys, sqlOrder, sqlItemNames, sqlJoins)
                Else
                    sqlOrder.Add("sortorder asc")
                End If
                .CreateVirtualTableViewWhere(aItemList, sqlKeys, sqlItemNames, sqlJoins)
                If aFetchItems IsNot Nothing Then
                    .CreateVirtualTableViewWhere(aFetchItems, sqlKeys, sqlItemNames, sqlJoins)
                End If

                .mSqlite.RunSeriesProcessing(
                    Sub()
                        ' aWhere is wrapped in parentheses so that an or inside it cannot escape
                        ' the itempath condition.
                        sql = String.Format("select td1.*" + If(sqlKeys.Count = 0, "", ",{0}") + " from TreeData td1 " +
                                If(sqlJoins.Count = 0, "", String.Join(" ", sqlJoins.ToArray) + " ") +
                                "where td1.itempath = " + path + If(aWhere = "", "", " and (" + aWhere + ")") +
                                " order by {1} {2}",
                                String.Join(",", sqlKeys.ToArray), String.Join(",", sqlOrder.ToArray), aLimit)
                        .mSqlite.Read(sql,
                            Sub(args)
                                With args.Field
                                    Dim key As String = UnEscapeKey(.GetString("itemkey"))
                                    returnKeys.Add(key)
                                End With
                            End Sub)
                    End Sub)

                Return returnKeys

            End With
        Catch e As System.Exception
            Throw New System.Exception("SearchEx:" + e.Message + "SQL:" + sql + " CurrentPath:" + mCurrentPath)
        End Try
    End Function

    ''' <summary>
    ''' Counts the children that pass aWhere, using the same joined columns as SearchEx; aLimit is
    ''' appended after the where clause.
    ''' </summary>
    Public Function SearchExCount(ByVal aItemList As List(Of String),
                             ByVal aWhere As String,
                             Optional ByVal aLimit As String = "") As Integer
        Dim sql As String = ""
        Dim returnCount As Integer
        Try
            With Me
                If .Count = 0 Then
                    Return 0
                End If
                Dim sqlKeys As New List(Of String)
                Dim sqlItemNames As New OrderedDictionary
                Dim sqlJoins As New List(Of String)
                Dim path = .EscapeString(mCurrentPath)
                .CreateVirtualTableViewWhere(aItemList, sqlKeys, sqlItemNames, sqlJoins)

                .mSqlite.RunSeriesProcessing(
                    Sub()
                        sql = String.Format("select count(*) as 件数" + If(sqlKeys.Count = 0, "", ",{0}") + " from TreeData td1 " +
                                If(sqlJoins.Count = 0, "", String.Join(" ", sqlJoins.ToArray) + " ") +
                                "where td1.itempath = " + path + If(aWhere = "", "", " and (" + aWhere + ")") +
                                " {1}",
                                String.Join(",", sqlKeys.ToArray), aLimit)
                        .mSqlite.Read(sql,
                            Sub(args)
                                With args.Field
                                    returnCount = .GetInt32("件数")
                                End With
                            End Sub)
                    End Sub)

                Return returnCount

            End With
        Catch e As System.Exception
            Throw New System.Exception("SearchExCount:" + e.Message + "SQL:" + sql + " CurrentPath:" + mCurrentPath)
        End Try
    End Function

    ''' <summary>
    ''' Returns the 1-based rank of aSearchItemKey in the SearchEx result for the same filter and
    ''' order, computed in SQL as one plus the number of rows that sort before it; it is 0 when the
    ''' thread is empty or the key is not in the filtered set.
    ''' </summary>
    Public Function GetLineNumber(ByVal aSearchItemKey As String,
                                  ByVal aItemList As List(Of String),
                                  ByVal aWhere As String,
                                  ByVal aSortExArguments As List(Of SortExArgument)
                                  ) As Integer
        Dim sql As New StringBuilder
        Dim where As New StringBuilder
        Try
            With Me
                Dim returnLineNumber As Integer
                If .Count = 0 Then
                    Return returnLineNumber
                End If
                Dim sqlKeys As New List(Of String)
                Dim sqlItemNames As New OrderedDictionary
                Dim sqlOrder As New List(Of String)
                Dim sqlJoins As New List(Of String)
                Dim path = .EscapeString(mCurrentPath)
                Dim seq As Integer = 1
                If aSortExArguments IsNot Nothing Then
                    .CreateVirtualTableView(aSortExArguments, sqlKeys, sqlOrder, sqlItemNames, sqlJoins)
                Else
                    sqlOrder.Add("sortorder asc")
                    ' An empty list makes the rank depend on sortorder alone.
                    aSortExArguments = New List(Of SortExArgument)
                End If
                .CreateVirtualTableViewWhere(aItemList, sqlKeys, sqlItemNames, sqlJoins)
                ' Filtered child set used twice: as T1 for the rows counted and as T2 for the
                ' searched row.
                Dim sqlBase As String = String.Format("(select td1.*" + If(sqlKeys.Count = 0, "", ",{0}") + " from TreeData td1 " +
                        If(sqlJoins.Count = 0, "", String.Join(" ", sqlJoins.ToArray) + " ") +
                        "where td1.itempath = " + path + If(aWhere = "", "", " and (" + aWhere + ")") +
                        ") ",
                        String.Join(",", sqlKeys.ToArray))

                sql.Append("select (select count(*)+1 from ").Append(sqlBase).Append(" as T1 where (")
                ' For n sort items this builds n terms; term i requires the first i-1 items to be
                ' equal and item i to be smaller (ascending) or larger (descending). With A
                ' ascending and B descending this yields (T1.A < T2.A) or (T1.A = T2.A and T1.B >
                ' T2.B).
                For i As Integer = 1 To aSortExArguments.Count
                    If where.Length > 0 Then
                        where.Append(" or (")
                    End If
                    Dim j As Integer = 1
                    For Each sae In aSortExArguments
                        If j <> 1 Then
                            where.Append(" and ")
                        End If
                        where.Append(CastReal("T1." + QuoteIdentifier(sae.Key), sae.CompareType))
                        If j = i Then
                            If aSortExArguments(j - 1).SortOrder = eSortOrder.Ascending Then
                                where.Append(" < ")
                            Else
                                where.Append(" > ")
                            End If
                        Else
                            where.Append(" = ")
                        End If
                        where.Append(CastReal("T2." + QuoteIdentifier(sae.Key), sae.CompareType))
                        If i = j Then
                            Exit For
                        End If
                        j = j + 1
                    Next
                    where.Append(")")
                Next
                ' The last term settles full ties on all items by sortorder, matching the
                ' sortorder asc tie breaker of SearchEx; with no sort items it is the only
                ' condition.
                where.Append(If(where.Length > 0, " or (", ""))
                Dim k As Integer = 1
                For Each sae In aSortExArguments
                    If k <> 1 Then
                        where.Append(" and ")
                    End If
                    where.Append(CastReal("T1." + QuoteIdentifier(sae.Key), sae.CompareType))
                    where.Append(" = ")
                    where.Append(CastReal("T2." + QuoteIdentifier(sae.Key), sae.CompareType))
                    k = k + 1
                Next
                where.Append(If(k > 1, " and ", "") + "T1.sortorder < T2.sortorder")
                where.Append(")")
                ' Closes the term group and the scalar subquery; the outer select picks the row of
                ' aSearchItemKey, given as a quoted SQL literal.
                where.Append(") as 順位 from ").Append(sqlBase).Append(" as T2 ")
                where.Append(" where T2.itemkey = ").Append(EscapeString(aSearchItemKey))
                sql.Append(where.ToString)

                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.Read(sql.ToString,
                            Sub(args)
                                With args.Field
                                    ' Example: A values 1, 2 and 2, with the searched row having A
                                    ' = 2 and the larger sortorder; two rows sort before it, so
                                    ' the rank is 3.
                                    returnLineNumber = .GetInt32("順位")
                                    seq = seq + 1
                                End With
                            End Sub)
                    End Sub)

                Return returnLineNumber

            End With
        Catch e As System.Exception
            Throw New System.Exception("GetLineNumber:" + e.Message + "SQL:" + sql.ToString + " CurrentPath:" + mCurrentPath)
        End Try
    End Function

    ''' <summary>
    ''' Quotes each key as an SQL string literal with doubled single quotes and joins them with
    ''' spaces; a and it's give 'a' 'it''s'.
    ''' </summary>
    Public Shared Function CreateKeyForVirtualTable(ByVal aKeyList As List(Of String))
        Dim newkeyList = New List(Of String)
        For Each itemkey In aKeyList
            newkeyList.Add("'" + itemkey.Replace("'", "''") + "'")
        Next
        Return String.Join(" ", newkeyList.ToArray)
    End Function

    ''' <summary>
    ''' Runs aSql as given and returns, for each row, the columns named in aItemNames read as
    ''' strings, in that order.
    ''' </summary>
    Public Function CustomSelect(ByVal aSql As String,
                             ByVal aItemNames As List(Of String)
                             ) As List(Of List(Of String))
        Dim sql As String = aSql
        Dim returnValue As New List(Of List(Of String))
        Try
            With Me
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.Read(sql,
                            Sub(args)
                                With args.Field
                                    Dim row As New List(Of String)
                                    For Each itemName In aItemNames
                                        row.Add(.GetString(itemName))
                                    Next
                                    returnValue.Add(row)
                                End With
                            End Sub)
                    End Sub)
                Return returnValue
            End With
        Catch e As System.Exception
            Throw New System.Exception("CustomQuery:" + e.Message + "SQL:" + sql + " CurrentPath:" + mCurrentPath)
        End Try
    End Function

    ''' <summary>
    ''' Wraps a column in cast(... as real) for numeric comparison, so 10 sorts after 9 instead of
    ''' before it as text.
    ''' </summary>
    Private Function CastReal(ByVal aItemName As String, ByVal aType As eValueType) As String
        Dim castedItem As String
        If aType = eValueType.Numeric Then
            castedItem = String.Format("cast ({0} as real)", aItemName)
        Else
            castedItem = aItemName
        End If
        Return castedItem
    End Function

    ''' <summary>
    ''' For each sort item, adds a column that reads the item's value from inside each child thread,
    ''' a left join that supplies it, and an order term; the join alias is the quoted name t_ plus
    ''' the key.
    ''' </summary>
    Private Sub CreateVirtualTableView(ByVal aSortExArguments As List(Of SortExArgument),
                                       ByRef aItems As List(Of String),
                                       ByRef aOrder As List(Of String),
                                       Optional ByRef aItemNames As OrderedDictionary = Nothing,
                                       Optional ByRef aJoins As List(Of String) = Nothing)
        For Each sortEx As SortExArgument In aSortExArguments
            If aItemNames IsNot Nothing Then
                aItemNames.Add(sortEx.Key, sortEx.Key)
            End If
            Dim tblName As String = QuoteIdentifier("t_" + sortEx.Key)
            Dim colName As String = QuoteIdentifier(sortEx.Key)
            aItems.Add(String.Format("ifnull({0}.itemvalue,'') as {1}", tblName, colName))
            If aJoins IsNot Nothing Then
                ' A child's own items live at the child's itempath, td1.itempath || td1.itemkey ||
                ' '\'; the left join keeps children that lack the item.
                aJoins.Add(String.Format("left join TreeData {0} on {0}.itempath = td1.itempath || td1.itemkey" +
                    " || '\' and {0}.itemkey = {1}", tblName, EscapeString(sortEx.Key)))
            End If
            Dim sortorder As String
            If sortEx.SortOrder = eSortOrder.Ascending Then
                sortorder = "asc"
            Else
                sortorder = "desc"
            End If
            If sortEx.CompareType = eValueType._String Then
                aOrder.Add(String.Format("{0} {1}", colName, sortorder))
            Else
                aOrder.Add(String.Format("cast ({0} as real) {1}", colName, sortorder))
            End If
        Next
        ' Final tie breaker, so equal values keep their stored order.
        aOrder.Add("sortorder asc")
    End Sub

    ''' <summary>
    ''' Double-quotes an SQL identifier and doubles any embedded double quote, so keys with spaces
    ''' or quotes can serve as column names.
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal aName As String) As String
        Return """" + aName.Replace("""", """""") + """"
    End Function

    ''' <summary>
    ''' Adds a joined column for each item not yet in aItemNames; aItemNames must not be Nothing
    ''' because Contains is called on it, and unlike CreateVirtualTableView no order terms are
    ''' added.
    ''' </summary>
    Private Sub CreateVirtualTableViewWhere(ByVal aItemList As List(Of String),
                                       ByRef aItems As List(Of String),
                                       Optional ByRef aItemNames As OrderedDictionary = Nothing,
                                       Optional ByRef aJoins As List(Of String) = Nothing)
        For Each key In aItemList
            If aItemNames.Contains(key) = False Then
                aItemNames.Add(key, key)
                Dim tblName = QuoteIdentifier("t_" + key)
                aItems.Add(String.Format("ifnull({0}.itemvalue,'') as {1}", tblName, QuoteIdentifier(key)))
                If aJoins IsNot Nothing Then
                    aJoins.Add(String.Format("left join TreeData {0} on {0}.itempath = td1.itempath || td1.itemkey" +
                    " || '\' and {0}.itemkey = {1}", tblName, EscapeString(key)))
                End If
            End If
        Next
    End Sub

    'スレッド(フォルダを含む)を移動する
    Public Sub MoveThread(ByVal aFromPath As String,
                          ByVal aToPath As String)
        ' Both paths are relative to this thread and end with a separator; from the root, \a\b\ is
        ' key b under \root\a\, and SplitPathAndKey gives the parent part and the key of each.
        Dim fromPathKeys() As String
        fromPathKeys = SplitPathAndKey(aFromPath)
        Dim toPathKeys() As String
        toPathKeys = SplitPathAndKey(aToPath)
        Dim err_c As Boolean = False
        Dim type = 0
        Try
            With Me
                If aFromPath = aToPath Then
                    Throw New Exception("移動元と移動先のパスが同じです。")
                End If
                ' A destination that starts with the source path lies inside the subtree being
                ' moved, so it is refused.
                If aToPath.IndexOf(aFromPath) = 0 Then
                    Throw New Exception("子階層には移動できません。")
                End If
                ' CurrentPath without its trailing separator, so relative paths that start with \
                ' can be appended.
                Dim parentPath = Left(mCurrentPath, Len(mCurrentPath) - 1)
                Dim destpath = parentPath + fromPathKeys(0)
                Dim destkey = fromPathKeys(1)
                ' Like pattern for the source thread's own children and everything below them.
                Dim currentEsc = .EscapeLikePatternRaw(parentPath + aFromPath) + "%"
                Dim createThreadPath = parentPath + toPathKeys(0)
                Dim createThreadKey = toPathKeys(1)
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        'キーが重複しているかチェック
                        .mSqlite.ReadOncePrepared("select type from TreeData where itempath = ? and itemkey = ?",
                        Sub(args)
                            type = args.Field.GetInt32("type")
                            err_c = True
                        End Sub,
                        New Object() {createThreadPath, createThreadKey}, Nothing)
                        ' If the destination key is already present, string data blocks the move;
                        ' an existing thread is kept, the source row is deleted, and the source
                        ' children are merged into it below.
                        If err_c Then
                            'キーが重複している
                            If type <> eDataType.Thread Then
                                Throw New Exception("移動先に同名のキーを持つデータがあり、移動できません。")
                            Else
                                'スレッドならば、重複するキーだけ削除して、その下位にデータを移す
                                .mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath = ? and itemkey = ?",
                                        New Object() {destpath, destkey})
                            End If
                        Else
                            ' Otherwise the destination parent threads are created as needed, and
                            ' the source row is renamed to the destination key and appended at the
                            ' end of its new siblings.
                            .CreateThreadOfPath(toPathKeys(0))
                            Dim seq As Double
                            If Double.TryParse(.GetMaxSortOrder(EscapeString(createThreadPath)), seq) = False Then
                                seq = 1
                            End If
                            .mSqlite.ExecuteNonQueryPrepared("update TreeData set itempath = ?, itemkey = ?, sortorder = ? where itempath = ? and itemkey = ?",
                                    New Object() {createThreadPath, createThreadKey, seq, destpath, destkey})
                        End If

                        ' Rehomes every row under the source by swapping the path prefix; moving
                        ' \a\b\ to \c\ from the root turns \root\a\b\x\ into \root\c\x\.
                        .mSqlite.ReadPrepared("select * from TreeData where itempath like ? escape '\'",
                            Sub(args)
                                Dim oldcount As Integer = -1
                                With args.Field
                                    Dim nowItemPath = .GetString("itempath")
                                    Dim itemkey = .GetString("itemkey")
                                    Dim value = .GetString("itemvalue")
                                    Dim newItemPath = parentPath + aToPath + nowItemPath.Substring(parentPath.Length + aFromPath.Length)
                                    mSqlite.ReadOncePrepared("select count(itempath) as record_count from TreeData where itempath = ? and itemkey = ?",
                                        Sub(countargs)
                                            With countargs.Field
                                                oldcount = .GetInt32("record_count")
                                            End With
                                        End Sub,
                                        New Object() {newItemPath, itemkey}, Nothing
                                    )

                                    ' A row that already exists at the new place gets its value
                                    ' overwritten, and the source row is deleted, so merged rows
                                    ' keep the destination's sortorder; otherwise the row moves
                                    ' and is appended after the existing rows at its new path.
                                    If oldcount > 0 Then
                                        mSqlite.ExecuteNonQueryPrepared("update TreeData set itemvalue = ? where itempath = ? and itemkey = ?",
                                            (New Object() {value, newItemPath, itemkey})
                                        )
                                        mSqlite.ExecuteNonQueryPrepared("delete from TreeData where itempath = ? and itemkey = ?",
                                            (New Object() {nowItemPath, itemkey})
                                        )
                                    Else
                                        Dim seq As Double
                                        If Double.TryParse(GetMaxSortOrder(EscapeString(newItemPath)), seq) = False Then
                                            seq = 1
                                        End If
                                        mSqlite.ExecuteNonQueryPrepared("update TreeData set itempath = ?, sortorder = ? where itempath = ? and itemkey = ?",
                                            (New Object() {newItemPath, seq, nowItemPath, itemkey})
                                        )
                                    End If
                                End With
                            End Sub,
                            (New Object() {currentEsc}), Nothing)
                    End Sub)
                ' Paths of whole subtrees changed, so the shared cache is cleared from the root.
                .mCache.RootNode.Clear()
            End With
        Catch e As System.Exception
            Throw New System.Exception("MoveThread:" + e.Message + " FromPath:" + aFromPath + " ToPath:" + aToPath)
        End Try
    End Sub

    'スレッドの移動
    Public Function MoveThread(ByVal aKey As String,
                               ByVal aIndex As Integer) As TreeDBClass

        ' Repositions a child thread among its siblings and returns a wrapper for it; Thread
        ' raises if the key is not a thread.
        Try
            Move(aKey, aIndex)
            Return Thread(aKey)
        Catch e As System.Exception
            Throw New System.Exception("MoveThread:" + e.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
        End Try
    End Function
    'データの移動
    Public Sub MoveData(ByVal aKey As String,
                        ByVal aIndex As Integer)
        Try
            Move(aKey, aIndex)
        Catch e As System.Exception
            Throw New System.Exception("MoveData:" + e.Message + "Key:" + aKey + " CurrentPath:" + mCurrentPath)
        End Try
    End Sub
    ''' <summary>
    ''' Gives aKey a sortorder just before the item at position aIndex, counted before the move:
    ''' halfway between the sortorders at aIndex-1 and aIndex, or half the first sortorder for
    ''' aIndex &lt;= 1. With sortorders 1, 2, 3, a move to 2 gives 1.5, to 1 gives 0.5, and moving
    ''' the first item to 3 gives 2.5, the second position. An index beyond Count appends at the
    ''' end, and a missing key does nothing.
    ''' </summary>
    Private Sub Move(ByVal aKey As String,
                     ByVal aIndex As Integer)
        With Me
            Dim link_e As String = EscapeKey(aKey)
            .mSqlite.RunSeriesProcessing(
            Sub()
                Dim count_d As Boolean = False
                .mSqlite.ReadOncePrepared("select count(*) as cnt from TreeData where itempath = ? and itemkey = ?",
                    Sub(args)
                        count_d = args.Field.GetInt32("cnt") > 0
                    End Sub,
                    New Object() {.mCurrentPath, link_e}, Nothing)
                If Not count_d Then
                    Return
                End If
                If .Count < aIndex Then
                    Dim aSortOrder As Double
                    If Double.TryParse(.GetMaxSortOrder(.EscapeString(.mCurrentPath)), aSortOrder) = False Then
                        aSortOrder = 1
                    End If
                    .mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = ? where itempath = ? and itemkey = ?",
                            New Object() {aSortOrder, .mCurrentPath, link_e})
                Else
                    Dim aFromSortOrder As Double
                    Dim aToSortOrder As Double
                    Dim aMoveSortOrder As Double
                    If aIndex <= 1 Then
                        aMoveSortOrder = (.GetSortOrder(.mCurrentPath, TreeDBClass.EscapeKey(.DataKeyOfNumber(1))) / 2)
                    Else
                        aToSortOrder = .GetSortOrder(.mCurrentPath, TreeDBClass.EscapeKey(.DataKeyOfNumber(aIndex)))
                        aFromSortOrder = .GetSortOrder(.mCurrentPath, TreeDBClass.EscapeKey(.DataKeyOfNumber(aIndex - 1)))
                        aMoveSortOrder = (aToSortOrder - aFromSortOrder) / 2 + aFromSortOrder
                    End If

                    .mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = ? where itempath = ? and itemkey = ?",
                            New Object() {aMoveSortOrder, .mCurrentPath, link_e})

                    ' Repeated halving lengthens the sortorders; once the new value has more than
                    ' 13 digits, the whole thread is renumbered 1..n in the same order.
                    If .NumberOfDigitsInIntegerAndDecimalParts(aMoveSortOrder) > 13 Then
                        RenumberSortOrder()
                    End If
                End If
                ' Also runs on the append branch, since positions and the maximum change in both
                ' cases.
                .mCacheNode.ClearIndex()
                .mCacheNode.ClearMaxSortOrder()
            End Sub)
        End With
    End Sub
    ''' <summary>
    ''' Counts the digits of value.ToString() without sign, leading zeros and trailing zeros: 1.5
    ''' gives 2, 0.25 gives 2 and 100 gives 1.
    ''' </summary>
    Private Function NumberOfDigitsInIntegerAndDecimalParts(value As Double) As Integer
        Dim signChar As Char() = {"0"c, "+"c, "-"c}
        Dim wholeNumParts As String = value.ToString().TrimStart(signChar).TrimEnd("0"c)

        Dim pointIndex As Integer = wholeNumParts.IndexOf("."c)
        If pointIndex >= 0 Then
            Return wholeNumParts.Length - 1
        End If
        Return wholeNumParts.Length
    End Function
    ''' <summary>
    ''' Rewrites this thread's sortorders as 1..n in their current order, using the row numbers of
    ''' TreeDataWithIndex staged in RenumberSortOrder so the update reads fixed values; 0.5, 1, 1.5
    ''' become 1, 2, 3.
    ''' </summary>
    Private Sub RenumberSortOrder()
        mSqlite.RunSeriesProcessing(
            Sub()
                ' Emptied first so the insert cannot hit existing (itempath, itemkey) keys.
                mSqlite.ExecuteNonQueryPrepared("delete from RenumberSortOrder where itempath = ?",
                    New Object() {mCurrentPath})
                mSqlite.ExecuteNonQueryPrepared("insert into RenumberSortOrder (itempath, itemkey, sortorder) select itempath, itemkey, idx from TreeDataWithIndex where itempath = ? order by sortorder",
                    New Object() {mCurrentPath})
                mSqlite.ExecuteNonQueryPrepared("update TreeData set sortorder = (select sortorder from RenumberSortOrder where RenumberSortOrder.itempath = TreeData.itempath and RenumberSortOrder.itemkey = TreeData.itemkey) where TreeData.itempath = ?",
                    New Object() {mCurrentPath})
                mSqlite.ExecuteNonQueryPrepared("delete from RenumberSortOrder where itempath = ?",
                    New Object() {mCurrentPath})
            End Sub)
    End Sub
    'スレッド(フォルダを含む)をほかの場所にコピーする
    Public Sub CopyThread(ByVal aFromPath As String,
                          ByVal aToPath As String)
        ' Copies within this same tree instance.
        CopyThread(aFromPath, aToPath, Me)
    End Sub

    ''' <summary>
    ''' Copies the thread aFromPath of this tree, with everything below it, to aToPath relative to
    ''' aToTreeDB, which may use another database; the same-path and into-itself checks apply only
    ''' when both are this instance.
    ''' </summary>
    Public Sub CopyThread(ByVal aFromPath As String,
                          ByVal aToPath As String,
                          ByVal aToTreeDB As TreeDBClass)
        Dim fromPathKeys() As String
        fromPathKeys = SplitPathAndKey(aFromPath)
        Dim toPathKeys() As String
        toPathKeys = SplitPathAndKey(aToPath)
        Dim err_c As Boolean = False
        Dim type = 0
        Try
            With Me
                If Me Is aToTreeDB Then
                    If aFromPath = aToPath Then
                        Throw New Exception("コピー元とコピー先のパスが同じです。")
                    End If
                    If aToPath.IndexOf(aFromPath) = 0 Then
                        Throw New Exception("子階層にはコピーできません。")
                    End If
                End If
                Dim parentPath = Left(mCurrentPath, Len(mCurrentPath) - 1)
                Dim currentpath2 = Left(aToTreeDB.CurrentPath, Len(aToTreeDB.CurrentPath) - 1)
                Dim createThreadPath = currentpath2 + toPathKeys(0)
                Dim createThreadKey = toPathKeys(1)
                Dim currentEsc = .EscapeLikePatternRaw(parentPath + aFromPath) + "%"
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        'キーが重複しているかチェック
                        aToTreeDB.Sqlite.ReadOncePrepared("select type from TreeData where itempath = ? and itemkey = ?",
                        Sub(args)
                            type = args.Field.GetInt32("type")
                            err_c = True
                        End Sub,
                        New Object() {createThreadPath, createThreadKey}, Nothing)
                        ' An existing destination thread is merged into, while existing string
                        ' data blocks the copy.
                        If err_c Then
                            'キーが重複している
                            If type <> eDataType.Thread Then
                                Throw New Exception("コピー先に同名のキーを持つデータがあり、コピーできません。")
                            End If
                        Else
                            ' Otherwise destination parents are created, and the destination
                            ' thread row is inserted at the end of its siblings.
                            aToTreeDB.CreateThreadOfPath(toPathKeys(0))
                            Dim seq As Double
                            If Double.TryParse(aToTreeDB.GetMaxSortOrder(EscapeString(createThreadPath)), seq) = False Then
                                seq = 1
                            End If
                            aToTreeDB.Sqlite.ExecuteNonQueryPrepared("insert into TreeData values (?, ?, '', ?, 2)",
                                    New Object() {createThreadPath, createThreadKey, seq})
                        End If

                        ' Regex.Escape makes the source prefix literal so its backslashes are not
                        ' read as regex syntax, and the ^ anchor replaces only the leading prefix.
                        Dim currentpath_re = Regex.Escape(parentPath + fromPathKeys(0) + fromPathKeys(1) + "\")
                        Dim newpath = currentpath2 + toPathKeys(0) + toPathKeys(1) + "\"
                        ' Rows are read in sortorder, so as each one is appended at the end of its
                        ' new path, siblings keep their relative order.
                        .mSqlite.ReadPrepared("select * from TreeData where itempath like ? escape '\' order by sortorder",
                            Sub(args)
                                Dim oldcount As Integer = 0
                                With args.Field
                                    Dim nowItemPath = .GetString("itempath")
                                    Dim itemkey = .GetString("itemkey")
                                    Dim value = .GetString("itemvalue")
                                    Dim itemType = .GetInt32("type")
                                    Dim newItemPath = Regex.Replace(nowItemPath, "^" + currentpath_re, newpath)
                                    aToTreeDB.Sqlite.ReadOncePrepared("select count(itempath) as record_count from TreeData where itempath = ? and itemkey = ?",
                                        Sub(countargs)
                                            With countargs.Field
                                                oldcount = .GetInt32("record_count")
                                            End With
                                        End Sub,
                                        New Object() {newItemPath, itemkey}, Nothing
                                    )

                                    ' Existing rows at the destination only get their value
                                    ' overwritten; new rows keep their type.
                                    If oldcount > 0 Then
                                        aToTreeDB.Sqlite.ExecuteNonQueryPrepared("update TreeData set itemvalue = ? where itempath = ? and itemkey = ?",
                                            (New Object() {value, newItemPath, itemkey})
                                        )
                                    Else
                                        Dim seq As Double
                                        If Double.TryParse(aToTreeDB.GetMaxSortOrder(EscapeString(newItemPath)), seq) = False Then
                                            seq = 1
                                        End If
                                        aToTreeDB.Sqlite.ExecuteNonQueryPrepared("insert into TreeData values (?, ?, ?, ?, ?)",
                                            (New Object() {newItemPath, itemkey, value, seq, itemType})
                                        )
                                    End If
                                End With
                            End Sub,
                            (New Object() {currentEsc}), Nothing)
                    End Sub)
                ' Only the destination instance's node is cleared; other wrappers on the same
                ' cache keep their entries.
                aToTreeDB.ClearCache()
            End With
        Catch e As System.Exception
            Throw New System.Exception("CopyThread:" + e.Message + " FromPath:" + aFromPath + " ToPath:" + aToPath)
        End Try
    End Sub

    ''' <summary>
    ''' \root\a\b\ becomes \a\b\; keys stay in escaped form.
    ''' </summary>
    Public Function GetPathOfKey() As String
        Return Regex.Replace(mCurrentPath, "^\\root\\", "\")
    End Function

    ''' <summary>
    ''' Visitor hook: Accept calls the delegate once with this instance.
    ''' </summary>
    Public Delegate Sub DelegateVisit(ByVal vObj As TreeDBClass)
    Public Sub Accept(ByVal pDelegateVisit As DelegateVisit)
        pDelegateVisit.Invoke(Me)
    End Sub

    'パスとキーの分割
    Public Function SplitPathAndKey(ByVal aPath As String) As String()
        Try
            ' Scans backwards for the second single separator from the end, skipping escaped \\
            ' pairs, and splits there: \root\abc\ gives \root\ and abc, and \x\ gives \ and x. The
            ' key keeps its escaped form, and the last character is taken as the trailing
            ' separator and left out.
            Dim position As Integer = aPath.Length - 1
            Dim slashCount As Integer = 0
            While (position > 0)
                If aPath.Substring(position, 1) = "\" Then
                    ' A doubled backslash belongs to an escaped key, not a separator, so both
                    ' characters are skipped.
                    If aPath.Substring(position - 1, 1) = "\" Then
                        position = position - 2
                    Else
                        slashCount = slashCount + 1
                        position = position - 1
                    End If
                Else
                    position = position - 1
                End If
                If slashCount = 2 Then
                    position = position + 1
                    Exit While
                End If
            End While
            Dim pathkey(1) As String
            ' When the scan runs past the start, both parts are returned as Nothing.
            If position < 0 Then
                Return pathkey
            End If
            pathkey(0) = aPath.Substring(0, position + 1)
            pathkey(1) = aPath.Substring(position + 1, (aPath.Length - position) - 2)
            Return pathkey
        Catch ex As Exception
            Throw New Exception("SplitPathAndKey:" + ex.Message + "Path:" + aPath)
        End Try
    End Function
    'インポート
    Public Sub ImportData(ByVal aTreeDb As TreeDBClass,
                          ByVal aDataClass As DataClass)
        ' Copies a DataClass into aTreeDb recursively: threads become threads through
        ' CreateThread, and string items are added with AddData.
        With aTreeDb
            For Each key As String In aDataClass.Key
                Select Case aDataClass.DataType(key)
                    Case DataClass.eDataType.Thread : ImportData(.CreateThread(key), aDataClass.Thread(key))
                    Case DataClass.eDataType.StringData : .AddData(aDataClass.DataValue(key), key)
                End Select
            Next key
        End With
    End Sub

    'スレッドの内容をDataClassに落とす
    Public Function ThreadOfDataClass(ByVal aData As DataClass) As DataClass
        ' Reverse of ImportData: walks this thread's keys in position order, writes them into
        ' aData, recurses into child threads, and returns aData.
        For Each key As String In Keys()
            Select Case DataType(key)
                Case eDataType.Thread
                    Thread(key).ThreadOfDataClass(aData.CreateThread(key))
                Case eDataType.StringData
                    aData.AddData(DataValue(key), key)
            End Select
        Next key
        Return aData
    End Function

    ''' <summary>
    ''' In-memory mirror of parts of the tree with one Node per opened thread; the Cache itself
    ''' holds only the size limit and the root node.
    ''' </summary>
    Public Class Cache
        ''' <summary>
        ''' Type 1 or 2 with the stored value, or Type 0 with Value Nothing as the missing marker
        ''' written by Exists; Node is set only for threads.
        ''' </summary>
        Public Class Element
            Public Type As Integer
            Public Value As String
            Public Node As Node
        End Class

        ''' <summary>
        ''' Per-thread cache. Values sit in mCacheData with FIFO eviction by write order up to
        ''' mCacheDataMaxCount, and elements that carry a Node are also kept in mCacheNode, which
        ''' eviction does not touch; a limit of 0 or less turns storing off.
        ''' </summary>
        Public Class Node
            Private mCacheDataMaxCount As Integer
            Private mCacheData As Dictionary(Of String, Element)
            ''' <summary>
            ''' Keys in order of their last write; index 0 is evicted first.
            ''' </summary>
            Private mCacheDataOrder As List(Of String)
            Private mCacheNode As Dictionary(Of String, Element)
            ''' <summary>
            ''' Maps a 1-based position to its unescaped key.
            ''' </summary>
            Private mCacheIndex As Dictionary(Of Integer, String)
            ''' <summary>
            ''' -1 means unknown; this counts all children, data and threads alike.
            ''' </summary>
            Private mCacheCount As Integer
            Private mCacheDataCount As Integer
            ''' <summary>
            ''' NaN means unknown; otherwise it is the largest sortorder among the thread's
            ''' children.
            ''' </summary>
            Private mCacheMaxSortOrder As Double
            Public Sub New(Optional ByVal cacheDataMaxCount As Integer = 65536)
                mCacheDataMaxCount = cacheDataMaxCount
                mCacheData = New Dictionary(Of String, Element)
                mCacheDataOrder = New List(Of String)
                mCacheNode = New Dictionary(Of String, Element)
                mCacheIndex = New Dictionary(Of Integer, String)
                mCacheCount = -1
                mCacheDataCount = -1
                mCacheMaxSortOrder = Double.NaN
            End Sub
            Public ReadOnly Property HasMaxSortOrder As Boolean
                Get
                    Return Not Double.IsNaN(mCacheMaxSortOrder)
                End Get
            End Property
            Public Property MaxSortOrder As Double
                Get
                    Return mCacheMaxSortOrder
                End Get
                Set(value As Double)
                    mCacheMaxSortOrder = value
                End Set
            End Property
            Public Sub ClearMaxSortOrder()
                mCacheMaxSortOrder = Double.NaN
            End Sub
            Public ReadOnly Property DataMaxCount As Integer
                Get
                    Return mCacheDataMaxCount
                End Get
            End Property
            ''' <summary>
            ''' Value entries are checked before thread nodes, so an evicted thread is still found
            ''' through mCacheNode.
            ''' </summary>
            Default Public Property Data(ByVal key As String) As Element
                Get
                    If 0 >= mCacheDataMaxCount Then
                        Return Nothing
                    End If
                    If mCacheData.ContainsKey(key) Then
                        Return mCacheData(key)
                    End If
                    If mCacheNode.ContainsKey(key) Then
                        Return mCacheNode(key)
                    End If
                    Return Nothing
                End Get
                Set(value As Element)
                    If 0 >= mCacheDataMaxCount Then
                        Return
                    End If
                    ' At the limit, rewriting a present key only moves it to the end, while a new
                    ' key evicts the oldest value entry; with a limit of 2, writing a, b, then c
                    ' drops a.
                    If mCacheDataMaxCount <= mCacheDataOrder.Count Then
                        If mCacheData.ContainsKey(key) Then
                            mCacheDataOrder.Remove(key)
                        Else
                            mCacheData.Remove(mCacheDataOrder(0))
                            mCacheDataOrder.RemoveAt(0)
                        End If
                    ElseIf mCacheData.ContainsKey(key) Then
                        mCacheDataOrder.Remove(key)
                    End If
                    mCacheDataOrder.Add(key)
                    mCacheData(key) = value
                    ' Thread nodes are also kept apart from the evictable value entries.
                    If value.Node IsNot Nothing Then
                        mCacheNode(key) = value
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Removes the key from both dictionaries, so a thread's node is dropped too.
            ''' </summary>
            Public Sub RemoveData(ByVal key As String)
                If 0 >= mCacheDataMaxCount Then
                    Return
                End If
                If mCacheData.ContainsKey(key) Then
                    mCacheDataOrder.Remove(key)
                    mCacheData.Remove(key)
                End If
                If mCacheNode.ContainsKey(key) Then
                    mCacheNode.Remove(key)
                End If
            End Sub
            Public ReadOnly Property IndexCount As Integer
                Get
                    Return mCacheIndex.Count
                End Get
            End Property
            Public Property Index(ByVal index_ As Integer) As String
                Get
                    If mCacheIndex.ContainsKey(index_) Then
                        Return mCacheIndex(index_)
                    End If
                    Return Nothing
                End Get
                Set(value As String)
                    If 0 >= mCacheDataMaxCount Then
                        Return
                    End If
                    mCacheIndex(index_) = value
                End Set
            End Property
            Public Sub ClearIndex()
                If 0 >= mCacheIndex.Count Then
                    Return
                End If
                mCacheIndex.Clear()
            End Sub
            Public Property Count As Integer
                Get
                    Return mCacheCount
                End Get
                Set(value As Integer)
                    If 0 >= mCacheDataMaxCount Then
                        Return
                    End If
                    mCacheCount = value
                End Set
            End Property
            ''' <summary>
            ''' Adjusts only a known count, so an unknown -1 stays unknown.
            ''' </summary>
            Public Sub IncrementCount()
                If 0 <= mCacheCount Then
                    mCacheCount += 1
                End If
            End Sub
            Public Sub DecrementCount()
                If 0 <= mCacheCount Then
                    mCacheCount -= 1
                End If
            End Sub
            Public Sub ClearCount()
                ClearDataCount()
                mCacheCount = -1
            End Sub
            Public Property DataCount As Integer
                Get
                    Return mCacheDataCount
                End Get
                Set(value As Integer)
                    If 0 >= mCacheDataMaxCount Then
                        Return
                    End If
                    mCacheDataCount = value
                End Set
            End Property
            ''' <summary>
            ''' A new data item raises DataCount and, through IncrementCount, Count as well.
            ''' </summary>
            Public Sub IncrementDataCount()
                If 0 <= mCacheDataCount Then
                    mCacheDataCount += 1
                End If
                IncrementCount()
            End Sub
            Public Sub DecrementDataCount()
                If 0 <= mCacheDataCount Then
                    mCacheDataCount -= 1
                End If
                DecrementCount()
            End Sub
            Public Sub ClearDataCount()
                mCacheDataCount = -1
                mCacheCount = -1
            End Sub
            ''' <summary>
            ''' Resets everything, thread nodes included, so later Thread calls create fresh child
            ''' nodes, while instances already holding the old nodes keep them.
            ''' </summary>
            Public Sub Clear()
                If 0 >= mCacheDataMaxCount Then
                    Return
                End If
                mCacheDataCount = -1
                mCacheCount = -1
                mCacheIndex.Clear()
                mCacheNode.Clear()
                mCacheDataOrder.Clear()
                mCacheData.Clear()
                mCacheMaxSortOrder = Double.NaN
            End Sub
        End Class

        Private mCacheDataMaxCount As Integer
        Private mCacheRootNode As Node

        ''' <summary>
        ''' Every node created through this cache reads its limit from DataMaxCount.
        ''' </summary>
        Public Sub New(Optional cacheDataMaxCount As Integer = 65536)
            mCacheDataMaxCount = cacheDataMaxCount
            mCacheRootNode = New Node(mCacheDataMaxCount)
        End Sub
        Public ReadOnly Property DataMaxCount As Integer
            Get
                Return mCacheDataMaxCount
            End Get
        End Property
        Public ReadOnly Property RootNode As Node
            Get
                Return mCacheRootNode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fills the index in one query, then yields positions 1..Count; the For bound is evaluated
    ''' once when the loop starts, and nothing runs until the caller begins enumerating.
    ''' </summary>
    Public Iterator Function Keys() As IEnumerable(Of String)
        Try
            With Me
                .CreateAllIndexCache()
                For i As Integer = 1 To .Count
                    Yield .DataKeyOfNumber(i)
                Next
            End With
        Catch e As Exception
            Throw New System.Exception("Keys:" + e.Message + " CurrentPath:" + mCurrentPath)
        End Try
    End Function

    ''' <summary>
    ''' Threads yield "" as their value.
    ''' </summary>
    Public Iterator Function Values() As IEnumerable(Of String)
        Try
            With Me
                .CreateAllIndexCache()
                For i As Integer = 1 To .Count
                    Yield .DataValueOfNumber(i)
                Next
            End With
        Catch e As Exception
            Throw New System.Exception("Values:" + e.Message + " CurrentPath:" + mCurrentPath)
        End Try
    End Function

    Public Iterator Function KeysAndValues() As IEnumerable(Of KeyValuePair(Of String, String))
        Try
            With Me
                .CreateAllIndexCache()
                For i As Integer = 1 To .Count
                    Yield New KeyValuePair(Of String, String)(.DataKeyOfNumber(i), .DataValueOfNumber(i))
                Next
            End With
        Catch e As Exception
            Throw New System.Exception("KeysAndValues:" + e.Message + " CurrentPath:" + mCurrentPath)
        End Try
    End Function
    'キーを入れ替える
    Public Function ReplaceKey(ByVal aKeyFrom As String,
                               ByVal aKeyTo As String) As Boolean
        ' Renames a child key in place, keeping its sortorder; it returns False without changes
        ' when aKeyFrom is missing or aKeyTo is taken.
        Try
            With Me
                If Not Exists(aKeyFrom) OrElse Exists(aKeyTo) Then
                    Return False
                End If
                Dim type As eDataType = DataType(aKeyFrom)
                Dim e_orgkey = EscapeKey(aKeyFrom)
                Dim e_newkey = EscapeKey(aKeyTo)
                Dim path = .EscapeString(mCurrentPath)
                Dim orgkey = .EscapeString(e_orgkey)
                Dim newkey = .EscapeString(e_newkey)
                Dim orgpath = .EscapeString(mCurrentPath + e_orgkey + "\")
                Dim newpath = .EscapeString(mCurrentPath + e_newkey + "\")
                ' Quoted like pattern, with its escape clause, for every path under the old
                ' thread.
                Dim keypath = .EscapeLike(mCurrentPath + e_orgkey + "\", "{0}%")
                Dim orgpath_sub = mCurrentPath + e_orgkey + "\"
                .mSqlite.RunSeriesProcessing(
                    Sub()
                        .mSqlite.ExecuteNonQuery(
                               String.Format("update TreeData set itemkey = {0} where itempath = {1} and itemkey = {2}", newkey, path, orgkey))
                        If type = eDataType.Thread Then
                            ' Keeps each descendant path's tail after the old prefix; substr is
                            ' 1-based, so renaming a to b under \root\ (prefix \root\a\, 8
                            ' characters) turns \root\a\x\ into \root\b\x\.
                            .mSqlite.ExecuteNonQuery(
                                   String.Format("update TreeData set itempath = {0} || substr(itempath, {1}) where itempath like {2}", newpath, orgpath_sub.Length + 1, keypath))
                        End If
                    End Sub)
                ' The whole node is cleared because the old key, the index and the cached child
                ' node are all stale.
                .mCacheNode.Clear()
            End With
        Catch e As System.Exception
            Throw New System.Exception("ReplaceKey:" + e.Message + "KeyFrom:" + aKeyFrom + " KeyTo:" + aKeyTo + " CurrentPath:" + mCurrentPath)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds a quoted SQL string literal by doubling single quotes: it's gives 'it''s'.
    ''' </summary>
    Public Shared Function EscapeString(ByVal aValue As String) As String
        Return "'" + Replace(aValue, "'", "''") + "'"
    End Function
    ''' <summary>
    ''' Escapes \ first, so the escapes added afterwards are not doubled, then ', % and _, applies
    ''' aLikeFormat such as {0}%, and returns a quoted literal with its escape clause.
    ''' </summary>
    Public Shared Function EscapeLike(ByVal aValue As String, Optional ByVal aLikeFormat As String = "") As String
        Dim esc As String = aValue.Replace("\", "\\").Replace("'", "''").Replace("%", "\%").Replace("_", "\_")
        If aLikeFormat <> "" Then
            esc = String.Format(aLikeFormat, esc)
        End If
        Return "'" + esc + "' escape '\'"
    End Function
    ''' <summary>
    ''' Same escaping without quoting, for patterns passed as parameters with escape '\'; \root\a_b\
    ''' becomes \\root\\a\_b\\.
    ''' </summary>
    Public Shared Function EscapeLikePatternRaw(ByVal aValue As String) As String
        Return aValue.Replace("\", "\\").Replace("%", "\%").Replace("_", "\_")
    End Function
    ''' <summary>
    ''' Doubles backslashes so a key can sit in a path where single backslashes separate levels: a\b
    ''' is stored as a\\b.
    ''' </summary>
    Public Shared Function EscapeKey(ByVal aKey As String) As String
        Return aKey.Replace("\", "\\")
    End Function
    ''' <summary>
    ''' Reverse of EscapeKey: a\\b becomes a\b.
    ''' </summary>
    Public Function UnEscapeKey(ByVal aKey As String) As String
        Return aKey.Replace("\\", "\")
    End Function

    ''' <summary>
    ''' Splits a path on single backslashes and turns each escaped \\ back into one backslash:
    ''' \a\\b\c gives "", a\b and c.
    ''' </summary>
    Public Function Split(ByVal aString As String) As String()
        Dim al As New ArrayList
        Dim nextChar As String
        Dim buffer As String = ""
        Dim i As Integer = 0
        While i <> aString.Length
            If i < aString.Length - 1 Then
                nextChar = aString.Substring(i + 1, 1)
            Else
                nextChar = ""
            End If
            If (aString.Substring(i, 1) = "\") Then
                ' 奇数個続く \ は区切りを 1 つ含む: 途中では区切りが先（\ で始まるキー）、末尾では最後（\ で終わるキー）
                Dim rest As String = aString.Substring(i).TrimStart("\"c)
                ' In a run of backslashes, pairs are escaped characters; an odd run also holds one
                ' separator, taken first when more text follows (\a\\\b gives a and \b) and last
                ' at the end of the string (\a\\\ gives a\ and "").
                If (nextChar = "\") AndAlso Not ((aString.Length - i - rest.Length) Mod 2 = 1 AndAlso rest <> "") Then
                    buffer = buffer + aString.Substring(i, 1)
                    i = i + 2
                Else
                    al.Add(buffer)
                    buffer = ""
                    i = i + 1
                End If
            Else
                buffer = buffer + aString.Substring(i, 1)
                i = i + 1
            End If
        End While
        ' The last segment is always added, so a trailing separator yields a final empty string.
        al.Add(buffer)
        Return DirectCast(al.ToArray(GetType(String)), String())
    End Function

    Public Sub BeginTransaction()
        mSqlite.BeginTransaction()
    End Sub
    Public Sub Commit()
        mSqlite.Commit()
    End Sub
    ''' <summary>
    ''' Cached values may reflect writes that were rolled back, so this thread's cache is cleared.
    ''' </summary>
    Public Sub Rollback()
        mSqlite.Rollback()
        ClearCache()
    End Sub
    ''' <summary>
    ''' The cache of this thread is cleared along with the connection.
    ''' </summary>
    Public Sub Disconnect()
        mSqlite.Disconnect()
        ClearCache()
    End Sub
    ''' <summary>
    ''' Disconnects only through RunWhenNotProcessing and returns its Boolean result.
    ''' </summary>
    Public Function CloseTemporarily() As Boolean
        Return mSqlite.RunWhenNotProcessing(
            Sub()
                mSqlite.Disconnect()
            End Sub
            )
    End Function

    ''' <summary>
    ''' Returns the next free sortorder as text: the largest sortorder under aPath plus one, or "1"
    ''' for an empty path. aPath is a quoted SQL literal as made by EscapeString, and for this
    ''' thread's own path the maximum is cached so AddData and CreateThread can skip the query.
    ''' </summary>
    Private Function GetMaxSortOrder(ByVal aPath As String) As String
        With Me
            Dim maxsortorder As String
            Dim isCurrentPath As Boolean = (aPath = EscapeString(mCurrentPath))
            If isCurrentPath AndAlso mCacheNode.HasMaxSortOrder Then
                Return CStr(mCacheNode.MaxSortOrder + 1)
            End If
            Dim ivalue As Double = 0
            Dim maxSortOrder_c As String = "1"
            Dim path = UnEscapeSqlString(aPath)
            .mSqlite.RunSeriesProcessing(
            Sub()
                .mSqlite.ReadOncePrepared("select sortorder from TreeData where itempath = ? order by sortorder desc limit 1",
                    Sub(args)
                        With args.Field
                            ivalue = .GetDouble("sortorder")
                            ' CStr uses the current culture, as does Double.TryParse in the
                            ' callers, so the text round-trips.
                            maxSortOrder_c = CStr(ivalue + 1)
                        End With
                    End Sub,
                    New Object() {path}, Nothing)
                End Sub)
            ' An empty thread caches 0, so the next call still returns 1.
            If isCurrentPath Then
                .mCacheNode.MaxSortOrder = ivalue
            End If
            maxsortorder = maxSortOrder_c
            Return maxsortorder
        End With
    End Function

    ''' <summary>
    ''' Undoes EscapeString by stripping the surrounding quotes and halving doubled quotes; Nothing
    ''' gives "", and text without surrounding quotes is returned unchanged.
    ''' </summary>
    Private Shared Function UnEscapeSqlString(ByVal aEscapedSqlString As String) As String
        If aEscapedSqlString Is Nothing OrElse aEscapedSqlString.Length < 2 Then
            Return If(aEscapedSqlString, "")
        End If
        If aEscapedSqlString(0) = "'"c AndAlso aEscapedSqlString(aEscapedSqlString.Length - 1) = "'"c Then
            Return aEscapedSqlString.Substring(1, aEscapedSqlString.Length - 2).Replace("''", "'")
        End If
        Return aEscapedSqlString
    End Function

    ''' <summary>
    ''' Sortorder of a key given in escaped form, or 1 when no row matches.
    ''' </summary>
    Private Function GetSortOrder(ByVal aRawPath As String, ByVal aRawKey As String) As Double
        Dim sortOrder As Double = 1
        With Me
            .mSqlite.RunSeriesProcessing(
                Sub()
                    .mSqlite.ReadOncePrepared("select sortorder from TreeData where itempath = ? and itemkey = ?",
                        Sub(args)
                            With args.Field
                                sortOrder = .GetDouble("sortorder")
                            End With
                        End Sub,
                        New Object() {aRawPath, aRawKey}, Nothing)
                End Sub)
            Return sortOrder
        End With
    End Function
    ''' <summary>
    ''' Clears only this thread's node, not its parent's counts or other threads.
    ''' </summary>
    Public Sub ClearCache()
        mCacheNode.Clear()
    End Sub
    ''' <summary>
    ''' Drops a cached key and adjusts this node's counts as RemoveData does, without touching the
    ''' database; a key that is not cached leaves the counts and index unchanged.
    ''' </summary>
    Public Sub RemoveCache(ByVal key As String)
        With mCacheNode
            Dim val As Cache.Element = .Data(key)
            If val Is Nothing Then
                Return
            End If
            .RemoveData(key)
            Select Case val.Type
                Case TreeDBClass.eDataType.StringData : .DecrementDataCount()
                Case TreeDBClass.eDataType.Thread : .DecrementCount()
            End Select
            .ClearIndex()
        End With
    End Sub
End Class
