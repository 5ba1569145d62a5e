Imports eDocArrangement2Lib

''' <summary>
''' sqlite_masterの読み込み結果を、設定画面のDBテーブル定義リストに1行ずつ出す
''' </summary>
Public Class DbTableListMessageHandler

    ''' <summary>一覧を持つ設定画面</summary>
    Public Property Owner As FormConfig

    ''' <summary>一覧への出力に使うメッセージ制御</summary>
    Public Property MessageControl As MessageControlClass

    Private mList As ListViewMessage

    ''' <summary>
    ''' 1レコードごとに呼ばれる。定義名を行の表示に、タイプとSQLをサブアイテムに出す
    ''' </summary>
    Public Sub HandleDbTableRead(ByVal args As BaseDatabase.EventArgsRead)
        If mList Is Nothing Then
            mList = New ListViewMessage(Owner.livDatabaseDbTableSql, "", ListViewMessage.eListSequence.Tail, -1)
            mList.NameOfMessage = "Name"
            MessageControl.RegisterObject("DBテーブルリスト", Owner.livDatabaseDbTableSql.Name, mList)
        End If
        Dim name As String = args.Field.GetString("name")
        mList.SetSubItemMessage("Type", args.Field.GetString("type"))
        mList.SetSubItemMessage("Sql", args.Field.GetString("sql"))
        MessageControl.MessageOut(name, "DBテーブルリスト", name)
    End Sub

End Class
