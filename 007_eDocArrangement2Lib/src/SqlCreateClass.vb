'**********************************************************************************
'　　SqlCreateClass.vb　　　　　　　　　　　　　　　　　　　　　　　　　　　
'　　　　Oracle,Sql Serverの両方に適用されるSql発行用クラス
'**********************************************************************************
Imports System.Text

''' <summary>
''' Builds INSERT, UPDATE, DELETE, SELECT and rank-count SQL text from state that callers fill in
''' step by step. AddTable sets the target table and, when checking is on and a database is given,
''' loads the table list and column list used to validate every name later passed to PushItem,
''' PushItemAndValue and AddOrder. Column names and escaped values go into two parallel lists that
''' the Create methods pair up by position, while Where, OtherOption and UpdateFrom are appended as
''' raw text. Each Create method stores its result in SQL as well as returning it, and AllClear
''' resets everything, including switching name checking off until the next AddTable.
''' </summary>
Public Class SqlCreateClass
    'クラス内で使用する変数
    Private mTableName As String
    Private mWhere As String
    Private mOtherOption As String
    Private mSQL As String
    Private mUpdateFrom As String
    Private mBlockData As DataClass
    ''' <summary>
    ''' Column names in push order; CreateUpdate pairs entry i with mValue entry i, so both lists
    ''' must stay aligned.
    ''' </summary>
    Private mItem As ArrayList = New ArrayList
    ''' <summary>
    ''' Values already escaped by mSqlModule for their data type, in push order.
    ''' </summary>
    Private mValue As ArrayList = New ArrayList
    ''' <summary>
    ''' Maps each column name to its 1-based slot in mItem, stored as a string, so a name pushed
    ''' twice reuses its slot instead of adding a column.
    ''' </summary>
    Private mIndex As Hashtable = New Hashtable
    ''' <summary>
    ''' Parallel to mOrderbyOrder: entry i of each list gives one ORDER BY term.
    ''' </summary>
    Private mOrderbyName As ArrayList = New ArrayList
    Private mOrderbyOrder As ArrayList = New ArrayList
    '列挙体定義
    Public Enum enumDataType												'PushItemAndValueの際のデータタイプ
        T_STRING = 0
        T_NUMERIC = 1
        T_DATE = 2
    End Enum

    Public Enum enumOrder
        ASC = 0
        DESC = 1
    End Enum
    '　　　mItemCheck:項目名の妥当性判定をする（デフォルト:true）
    Private mSqlModule As SqlModuleInterface
    Private mTableList As Dictionary(Of String, String)	            'データベースのテーブル一覧
    Private mItemList As DataClass                                  '指定されているテーブルの全項目情報
    Private mDatabase As BaseDatabase
    Private mItemCheck As Boolean = True

    Public Property Where() As String
        Get
            Where = mWhere
        End Get
        Set(ByVal Value As String)
            mWhere = Value
        End Set
    End Property

    '他オプションを指定するとき用のプロパティ
    Public Property OtherOption() As String
        Get
            OtherOption = mOtherOption
        End Get
        Set(ByVal Value As String)
            mOtherOption = Value
        End Set
    End Property

    Public Property SQL() As String
        Get
            SQL = mSQL
        End Get
        Set(ByVal Value As String)
            mSQL = Value
        End Set
    End Property

    'アップデート・デリート用
    Public Property UpdateFrom() As String
        Get
            UpdateFrom = mUpdateFrom
        End Get
        Set(ByVal Value As String)
            mUpdateFrom = Value
        End Set
    End Property


    '項目　配列添え字1から呼び出し可能
    Default Public ReadOnly Property Item(ByVal vIndex As Integer) As String
        Get
            ' Indexing is 1-based: 0, negatives and anything past the count give "" instead of
            ' throwing, e.g. with two items Item(3) is "".
            If vIndex > mItem.Count Or vIndex <= 0 Then
                Item = ""
            Else
                Item = mItem(vIndex - 1)
            End If
        End Get
    End Property

    '項目数
    Public ReadOnly Property ItemCount() As Short
        Get
            ItemCount = mItem.Count
        End Get
    End Property

    '値　配列添え字1から呼び出し可能
    Public ReadOnly Property Value(ByVal vIndex As Integer) As String
        Get
            ' Same 1-based rule as Item: out-of-range indexes give "".
            If vIndex > mValue.Count Or vIndex <= 0 Then
                Return ""
            Else
                Return mValue(vIndex - 1)
            End If
        End Get
    End Property

    '値　数
    Public ReadOnly Property ValueCount() As Integer
        Get
            Return mValue.Count
        End Get
    End Property


    Public ReadOnly Property SqlModule() As SqlModuleInterface
        Get
            Return mSqlModule
        End Get
    End Property


    'テーブルリスト
    Public ReadOnly Property TableList() As Dictionary(Of String, String)
        Get
            Return mTableList
        End Get
    End Property

    'アイテムリスト
    Public ReadOnly Property ItemList() As DataClass
        Get
            Return mItemList
        End Get
    End Property

    '項目名チェックをする、しないの取得
    Public ReadOnly Property ItemCheck() As Boolean
        Get
            Return mItemCheck
        End Get
    End Property

#Region "コンストラクト／デストラクタ"
    ''' <summary>
    ''' mDatabase may be Nothing; then AddTable loads no lists even when checking is asked for, and
    ''' PushItem and AddOrder check no names while mItemList stays Nothing.
    ''' </summary>
    Public Sub New(aSqlModule As SqlModuleInterface, vDatabase As BaseDatabase)
        mBlockData = New DataClass
        mSqlModule = aSqlModule
        mDatabase = vDatabase
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Unlike the narrower Clear methods, this also drops the loaded table and column lists and
    ''' turns checking off, so names pushed before the next AddTable are not validated.
    ''' </summary>
    Public Sub AllClear()
        mTableName = ""
        mWhere = ""
        mOtherOption = ""
        mSQL = ""
        mUpdateFrom = ""
        mItem.Clear()
        mValue.Clear()
        mIndex.Clear()
        mBlockData.Clear()
        ClearOder()
        mTableList = Nothing
        mItemList = Nothing
        mItemCheck = False
    End Sub

    Public Sub ClearValue()
        mValue.Clear()
    End Sub

    ''' <summary>
    ''' mIndex is cleared together with mItem because its positions point into mItem; clearing only
    ''' one would send later pushes to stale slots.
    ''' </summary>
    Public Sub ClearItem()
        mItem.Clear()
        mIndex.Clear()
    End Sub

    Public Sub ClearItemAndValue()
        mItem.Clear()
        mIndex.Clear()
        mValue.Clear()
    End Sub

    Public Sub ClearOder()
        mOrderbyName.Clear()
        mOrderbyOrder.Clear()
    End Sub
    Public Sub AddTable(vTable As String)
        AddTableSub(vTable, True)
    End Sub
    Public Sub AddTable(vTable As String, vCheck As Boolean)
        AddTableSub(vTable, vCheck)
    End Sub
    ''' <summary>
    ''' With vCheck False nothing is loaded and earlier lists are kept. With vCheck True and a
    ''' database, an unknown table name throws before the column list is read.
    ''' </summary>
    Public Sub AddTableSub(vTable As String, vCheck As Boolean)
        mTableName = vTable
        mItemCheck = vCheck
        If mItemCheck Then
            If mDatabase IsNot Nothing Then
                mTableList = mDatabase.GetTableList
                If Not mTableList.ContainsKey(mTableName) Then
                    Throw New Exception("SqlCreateClass:存在しないテーブルをSQLに指定しました。")
                End If

                mItemList = mDatabase.GetTableItemList(mTableName)
                With mItemList
                    ' Pseudo-entries "*" and "count(*)" with an empty type are added so that
                    ' PushItem accepts them as select items when checking is on.
                    Dim thred As DataClass = .CreateThread("*")
                    thred.AddData("*", "name")
                    thred.AddData("", "type")

                    thred = .CreateThread("count(*)")
                    thred.AddData("count(*)", "name")
                    thred.AddData("", "type")
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets a name that is not one of the table's columns pass the checks in PushItem,
    ''' PushItemAndValue and AddOrder; mItemList must already be loaded by a checked AddTable or
    ''' CreateRank, otherwise there is nothing to add to.
    ''' </summary>
    Public Sub AddItemOfCheckItemList(vName As String,
                                      vType As String)
        With mItemList.CreateThread(vName)
            .AddData(vName, "name")
            .AddData(vType, "type")
        End With
    End Sub

    Public Sub PushItem(ByVal vItem As String)
        If mItemCheck AndAlso mItemList IsNot Nothing Then
            If Not mItemList.Exists(vItem) Then
                Throw New Exception("SqlCreateClass(PushItem):存在しない項目をSQLに指定しました。項目名=""" & vItem & """")
            End If
        End If
        ' A new name gets the next slot (count + 1); a known name keeps its slot, so AddArrayList
        ' overwrites it in place. Pushing A, B, A leaves mItem as A, B.
        If mIndex.Contains(vItem) Then
            AddHashString(mIndex, mIndex(vItem), vItem)
        Else
            AddHashString(mIndex, mIndex.Count + 1, vItem)
        End If
        AddArrayList(mItem, vItem, mIndex(vItem))
    End Sub


    ''' <summary>
    ''' The value goes to the next free position, so values line up with items only when pushed in
    ''' the same order.
    ''' </summary>
    Public Sub PushValue(ByVal vValue As String, Optional ByVal vDataType As enumDataType = enumDataType.T_STRING)
        AddDataSub(vValue, mValue.Count + 1, vDataType)
    End Sub

    Public Sub PushItemAndValue(ByVal vItem As String, ByVal vValue As String, Optional ByVal vDataType As enumDataType = enumDataType.T_STRING)
        If mItemCheck AndAlso mItemList IsNot Nothing Then
            If Not mItemList.Exists(vItem) Then
                Throw New Exception("SqlCreateClass(PushItemAndValue):存在しない項目をSQLに指定しました。項目名=""" & vItem & """")
            End If
        End If

        ' A repeated name keeps its slot in mItem while the value below is still appended, so the
        ' item and value counts then differ and Check rejects the next CreateInsert or
        ' CreateUpdate.
        If mIndex.Contains(vItem) Then
            AddHashString(mIndex, mIndex(vItem), vItem)
        Else
            AddHashString(mIndex, mIndex.Count + 1, vItem)
        End If
        AddArrayList(mItem, vItem, mIndex(vItem))
        AddDataSub(vValue, mValue.Count + 1, vDataType)
    End Sub

    '並び順の追加
    Public Sub AddOrder(ByVal aName As String, ByVal aOrder As enumOrder)
        If mItemCheck AndAlso mItemList IsNot Nothing Then
            If Not mItemList.Exists(aName) Then
                Throw New Exception("SqlCreateClass(AddOrder):存在しない項目をSQLに指定しました。項目名=""" & aName & """")
            End If
        End If

        mOrderbyName.Add(aName)
        mOrderbyOrder.Add(aOrder)
    End Sub

    '内部処理
    Private Sub AddDataSub(ByVal vValue As String, ByVal vIndex As Integer, ByVal vDataType As enumDataType)
        ' A data type outside the three enum members adds no value at all.
        If vDataType = enumDataType.T_STRING Then
            AddArrayList(mValue, mSqlModule.EscapeString(vValue), vIndex)
        Else
            If vDataType = enumDataType.T_NUMERIC Then
                AddArrayList(mValue, mSqlModule.EscapeNumeric(vValue), vIndex)
            Else
                If vDataType = enumDataType.T_DATE Then
                    AddArrayList(mValue, mSqlModule.EscapeDateTime(vValue), vIndex)
                End If
            End If
        End If
    End Sub

    Public Function CreateInsert() As String
        Dim strSQL As StringBuilder = New StringBuilder
        Dim intCount As Integer = 0

        '必須データのチェック
        Check()

        'INSERT文の生成
        strSQL.Append("insert into ")
        strSQL.Append(mTableName)
        strSQL.Append(" (")
        ' The For Each copies into an array only so that String.Join can separate the names with
        ' ", ".
        Dim strItems = New String(mItem.Count - 1) {}

        For Each Wk_Item As String In mItem
            strItems(intCount) = Wk_Item
            intCount = intCount + 1
        Next
        strSQL.Append(String.Join(", ", strItems))

        strSQL.Append(") values (")
        Dim strValues = New String(mValue.Count - 1) {}
        intCount = 0
        For Each Wk_Value As String In mValue
            strValues(intCount) = Wk_Value
            intCount = intCount + 1
        Next

        strSQL.Append(String.Join(", ", strValues))
        strSQL.Append(")")
        mSQL = strSQL.ToString
        CreateInsert = mSQL
    End Function

    ''' <summary>
    ''' Each column is paired with the value at the same position: items A, B and values 1, 'x' give
    ''' "update T set A=1, B='x'". Where is appended whole here, without the ";" split used by
    ''' CreateSelect.
    ''' </summary>
    Public Function CreateUpdate() As String
        Dim strSQL As StringBuilder = New StringBuilder
        Dim intCount As Integer = 0

        '必須データのチェック
        Check()

        'update文の生成
        strSQL.Append("update ")
        strSQL.Append(mTableName)
        strSQL.Append(" set ")
        Dim strUpdates = New String(mItem.Count - 1) {}
        For Each Item As String In mItem
            strUpdates(intCount) = Item & "=" & mValue(intCount)
            intCount = intCount + 1
        Next
        strSQL.Append(String.Join(", ", strUpdates))
        ' UpdateFrom and Where are skipped when empty or only spaces; Trim treats Nothing as
        ' empty, so unset fields also count as absent.
        If Trim(mUpdateFrom) <> "" Then
            strSQL.Append(" From ")
            strSQL.Append(mUpdateFrom)
        End If
        If Trim(mWhere) <> "" Then
            strSQL.Append(" where ")
            strSQL.Append(mWhere)
        End If
        mSQL = strSQL.ToString
        CreateUpdate = mSQL
    End Function

    ''' <summary>
    ''' Items, values and Check are not used; an empty Where yields a delete of every row.
    ''' </summary>
    Public Function CreateDelete() As String
        Dim strSQL As String = ""
        Dim strWhere As String = ""
        strSQL = "delete from " & mTableName
        If Trim(mWhere) <> "" Then
            strWhere = " where " & mWhere
        End If
        mSQL = strSQL & strWhere
        CreateDelete = mSQL
    End Function

    Public Function CreateSelect() As String
        Dim strSQL As StringBuilder = New StringBuilder
        Dim intCount As Integer = 0

        '項目のチェック
        If mItem.Count = 0 Then
            Throw New Exception("SqlCreateClass:Itemに何も設定されていません")
        End If

        strSQL.Append("select ")
        Dim strItems = New String(mItem.Count - 1) {}
        For Each Wk_Item As String In mItem
            strItems(intCount) = Wk_Item
            intCount = intCount + 1
        Next
        strSQL.Append(String.Join(", ", strItems))

        strSQL.Append(" from ")
        strSQL.Append(mTableName)
        If Trim(mWhere) <> "" Then
            strSQL.Append(" where ")
            ' Only the text before the first ";" becomes the WHERE clause, e.g. Where "a=1;note"
            ' gives " where a=1"; a Where with no ";" is used whole.
            Dim Wk_where() As String = mWhere.Split(";"c)
            strSQL.Append(Wk_where(0))              '実行情報;WHERE句の形で、間に;をはさまれているものは何もせず通す
        End If
        If mOrderbyName.Count > 0 Then
            Dim strOrderbys = New String(mOrderbyName.Count - 1) {}
            intCount = 0
            For Each Wk_orderByName As String In mOrderbyName
                Dim strOrderByOption As String
                If mOrderbyOrder(intCount) = enumOrder.ASC Then
                    strOrderByOption = " asc"
                Else
                    strOrderByOption = " desc"
                End If
                strOrderbys(intCount) = Wk_orderByName & strOrderByOption
                intCount = intCount + 1
            Next
            ' The ORDER BY terms are joined with "," and then cut at the first ";" in the same
            ' way, e.g. names "A", "B" with ASC, DESC give " order by A asc,B desc".
            Dim Wk_orderBy() As String = String.Join(",", strOrderbys).Split(";"c)
            strSQL.Append(" order by " & Wk_orderBy(0))

        End If

        If Trim(mOtherOption) <> "" Then
            ' OtherOption is cut at its first ";" and appended after ORDER BY with a leading
            ' space.
            Dim Wk_OtherOption() As String = mOtherOption.Split(";"c)
            strSQL.Append(" " & Wk_OtherOption(0))
        End If

        mSQL = strSQL.ToString
        CreateSelect = mSQL
    End Function

    '最大＆最小構文取得
    Public Function Block(ByVal vValue1 As String, Optional ByVal vValue2 As String = "SqlBlockClassNullString", Optional ByVal vValue3 As String = "") As SqlBlockClass
        If vValue2 = "SqlBlockClassNullString" Then
            If mBlockData.Exists(vValue1) Then
                Return mBlockData.DataReference(vValue1)
            Else
                Return Nothing
            End If
        Else
            If mBlockData.Exists(vValue2) Then
                Block = mBlockData.DataReference(vValue2)
            Else
                Dim sqlblock As SqlBlockClass = New SqlBlockClass(Me)
                mBlockData.AddReference(sqlblock, vValue2)
                Block = sqlblock
            End If
            Block.LogicalOperator = vValue1
            If vValue3 <> "" Then
                Block.OptionValue = vValue3
            End If

        End If
    End Function

    '順位指定用文字列生成
    Public Function CreateRank(ByVal vTable As String, ByVal vUniqueKeyItem As String, vUniqueValue As String, vSortItem() As String, vSortOrder() As enumOrder, vTargetRecordSetSql As String) As String
        Dim strSQL As StringBuilder = New StringBuilder
        Dim strSQlBlock As StringBuilder = New StringBuilder

        ' The column list is read before the table is confirmed to exist; the existence check runs
        ' regardless of mItemCheck, the column checks only when it is on.
        mTableList = mDatabase.GetTableList
        mItemList = mDatabase.GetTableItemList(vTable)
        If mTableList.ContainsKey(vTable) = False Then
            Throw New Exception("SqlCreateClass(CreateRank):存在しないテーブル又はビューをSQLに指定しました。")
        End If

        'ユニークキーの妥当性チェック
        If mItemCheck Then
            If Not mItemList.Exists(vUniqueKeyItem) Then
                Throw New Exception("SqlCreateClass(CreateRank):存在しない項目をSQLに指定しました。項目名=""" & vUniqueKeyItem & """")
            End If
        End If

        'ソート項目の妥当性チェック
        For Each itemDoc As String In vSortItem
            If mItemCheck Then
                If Not mItemList.Exists(itemDoc) Then
                    Throw New Exception("SqlCreateClass(CreateRank):存在しない項目をSQLに指定しました。項目名=""" & itemDoc & """")
                End If
            End If
        Next

        strSQL.Append("select count(").Append("T1.").Append(vUniqueKeyItem).Append(") as 順位 ").Append("from ").Append(vTable)
        strSQL.Append(" as T1").Append(",").Append(vTable).Append(" as T2 ")
        strSQL.Append("where (")

        ' Term idx compares the first idx sort columns. With sort items A ASC and B DESC and key K
        ' = 5 it builds "(T1.K = 5 and T1.A >= T2.A) or (T1.K = 5 and T1.A >= T2.A and T1.B <=
        ' T2.B)".
        For idx = 1 To vSortItem.Length
            If strSQlBlock.Length > 0 Then
                strSQlBlock.Append(" or ")
            End If
            strSQlBlock.Append("(").Append("T1.").Append(vUniqueKeyItem).Append(" = ").Append(vUniqueValue)

            Dim i = 1
            For Each item As String In vSortItem
                strSQlBlock.Append(" and ").Append("T1.").Append(item)
                If vSortOrder(i - 1) = enumOrder.ASC Then
                    strSQlBlock.Append(" >= ")
                Else
                    strSQlBlock.Append(" <= ")
                End If
                strSQlBlock.Append("T2.").Append(item)

                ' Stops the inner loop after idx columns, so each term uses a longer prefix of the
                ' sort list than the one before.
                If idx = i Then
                    Exit For
                End If
                i = i + 1
            Next
            strSQlBlock.Append(")")
        Next
        ' Closes the parenthesis opened by "where (" above, then limits T2 to the keys returned by
        ' vTargetRecordSetSql, which is inserted as raw SQL.
        strSQlBlock.Append(") and ")
        strSQlBlock.Append("T2.").Append(vUniqueKeyItem).Append(" in (").Append(vTargetRecordSetSql).Append(")")

        strSQL.Append(strSQlBlock.ToString())

        Return strSQL.ToString
    End Function

#End Region    '"Metodos"

#Region "ローカルメソッド"
    ''' <summary>
    ''' Used by CreateInsert and CreateUpdate: both lists must be non-empty and of equal length,
    ''' since entries are paired by position.
    ''' </summary>
    Private Sub Check()
        If mItem.Count = 0 Then
            Throw New Exception("SqlCreateClass:Itemに何も設定されていません")
        End If
        If mValue.Count = 0 Then
            Throw New Exception("SqlCreateClass:Valueに何も設定されていません")
        End If

        If mItem.Count <> mValue.Count Then
            Throw New Exception("SqlCreateClass:ItemとValueの数が一致しません")
        End If

    End Sub

    ''' <summary>
    ''' A Hashtable Add throws on an existing key, so an existing entry is removed first and then
    ''' re-added with the new value.
    ''' </summary>
    Private Sub AddHashString(ByVal vHash As Hashtable,
                              ByVal vValue As String,
                              ByVal vName As String)
        With vHash
            If Not .Contains(vName) Then
                .Add(vName, vValue)
            Else
                .Remove(vName)
                .Add(vName, vValue)
            End If
        End With
    End Sub

    ''' <summary>
    ''' vIndex is 1-based: a position within the list is overwritten, and anything beyond is
    ''' appended at the end whatever its number. For a list of two, index 2 replaces the second
    ''' entry, while index 3 or 7 adds a third.
    ''' </summary>
    Private Sub AddArrayList(ByVal vArray As ArrayList,
                             ByVal vValue As String,
                             ByVal vIndex As Integer)
        With vArray
            If .Count >= vIndex Then
                .Item(vIndex - 1) = vValue
            Else
                .Add(vValue)
            End If
        End With
    End Sub

#End Region
End Class
