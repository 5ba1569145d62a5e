' Builds and runs two settings panels of this configuration form: a folder-creation panel whose
' controls are created in code, and a database panel where the user picks an SQLite file and
' maintains the table, view and index definitions inside it. The add, read and delete handlers
' each open their own SQLiteClass connection from the macro-expanded path in txtDatabaseUserDbPath
' and disconnect it in Finally. Adding classifies the SQL text by regex, refuses a name that
' already exists, executes the SQL and appends a list row. Reading lists sqlite_master rows, and
' deleting drops the selected object and then reloads the list. InitializeControlOnDatabaseType
' has to run first, because it creates the Name, Type and Sql columns that the other handlers look
' up by key.
Option Explicit On

Imports eDocArrangement2Lib
Imports System.Environment
Imports System.IO

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CreatePanelCreateFolder sets up this panel but does not create it, so it must already be
    ''' assigned before that method runs.
    ''' </summary>
    Friend WithEvents PanelCreateFolder As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents txtCreateFolderFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PanelDatabase As System.Windows.Forms.Panel
    Friend WithEvents splitDbTable As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel50 As System.Windows.Forms.Panel
    Friend WithEvents livDatabaseDbTableSql As System.Windows.Forms.ListView
    Friend WithEvents Panel52 As System.Windows.Forms.Panel
    Friend WithEvents btnDatabaseDbTableSqlDelete As System.Windows.Forms.Button
    Friend WithEvents Panel54 As System.Windows.Forms.Panel
    Friend WithEvents txtDatabaseDbTableSql As System.Windows.Forms.TextBox
    Friend WithEvents Panel53 As System.Windows.Forms.Panel
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Panel55 As System.Windows.Forms.Panel
    Friend WithEvents btnDatabaseDbTableSqlAdd As System.Windows.Forms.Button
    Friend WithEvents Panel47 As System.Windows.Forms.Panel
    Friend WithEvents txtDatabaseUserDbPath As System.Windows.Forms.TextBox
    Friend WithEvents Panel49 As System.Windows.Forms.Panel
    Friend WithEvents btnDatabaseUserDbPathRef As System.Windows.Forms.Button
    Friend WithEvents Panel46 As System.Windows.Forms.Panel
    Friend WithEvents btnDatabaseDbTableRead As System.Windows.Forms.Button
    Friend WithEvents lblCommonUserDb As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label

    ''' <summary>
    ''' The node argument is not read, so every node resets the folder text box to empty.
    ''' </summary>
    Private Sub InitializeControlOnCreateFolderType(ByVal vNode As TreeNode)
        txtCreateFolderFolder.Text = ""
    End Sub

    ''' <summary>
    ''' Creates the child controls, suspends layout while their properties are set, places the panel
    ''' in the right pane of SplitContainer1 and resumes layout.
    ''' </summary>
    Private Sub CreatePanelCreateFolder()
        Panel5 = New System.Windows.Forms.Panel
        txtCreateFolderFolder = New System.Windows.Forms.TextBox
        Label6 = New System.Windows.Forms.Label
        Label5 = New System.Windows.Forms.Label
        Me.PanelCreateFolder.SuspendLayout()
        Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCreateFolder
        '
        Me.PanelCreateFolder.Controls.Add(Panel5)
        ' Add order matters for docking, which is laid out from the last-added control. Label5
        ' takes the top strip, Label6 the left edge below it, and Panel5 the top of the remaining
        ' area, which matches its location of (81, 18).
        Me.PanelCreateFolder.Controls.Add(Label6)
        Me.PanelCreateFolder.Controls.Add(Label5)
        Me.PanelCreateFolder.Location = New System.Drawing.Point(161, 87)
        Me.PanelCreateFolder.Name = "PanelCreateFolder"
        Me.PanelCreateFolder.Size = New System.Drawing.Size(478, 276)
        Me.PanelCreateFolder.TabIndex = 4
        '
        'Panel5
        '
        Panel5.AutoSize = True
        Panel5.Controls.Add(txtCreateFolderFolder)
        Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Panel5.Location = New System.Drawing.Point(81, 18)
        Panel5.Name = "Panel5"
        Panel5.Padding = New System.Windows.Forms.Padding(10)
        Panel5.Size = New System.Drawing.Size(397, 47)
        Panel5.TabIndex = 5
        '
        'txtCreateFolderFolder
        '
        txtCreateFolderFolder.Dock = System.Windows.Forms.DockStyle.Top
        txtCreateFolderFolder.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        txtCreateFolderFolder.Location = New System.Drawing.Point(10, 10)
        txtCreateFolderFolder.Name = "txtCreateFolderFolder"
        txtCreateFolderFolder.Size = New System.Drawing.Size(377, 27)
        txtCreateFolderFolder.TabIndex = 0
        '
        'Label6
        '
        Label6.AutoSize = True
        Label6.Dock = System.Windows.Forms.DockStyle.Left
        Label6.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label6.Location = New System.Drawing.Point(0, 18)
        Label6.Name = "Label6"
        Label6.Padding = New System.Windows.Forms.Padding(10, 13, 10, 10)
        Label6.Size = New System.Drawing.Size(81, 43)
        Label6.TabIndex = 4
        Label6.Text = "フォルダ"
        '
        'Label5
        '
        Label5.BackColor = System.Drawing.Color.Gray
        Label5.Dock = System.Windows.Forms.DockStyle.Top
        Label5.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Label5.Location = New System.Drawing.Point(0, 0)
        Label5.Name = "Label5"
        Label5.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Label5.Size = New System.Drawing.Size(478, 18)
        Label5.TabIndex = 3
        Label5.Text = "フォルダ作成"
        Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormConfig
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCreateFolder)
        Me.PanelCreateFolder.ResumeLayout(False)
        Me.PanelCreateFolder.PerformLayout()
        Panel5.ResumeLayout(False)
        Panel5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Opens a file dialog seeded from the current path and writes the chosen file back into the
    ''' text box.
    ''' </summary>
    Private Sub btnDatabaseUserDbPathRef_Click(sender As Object, e As EventArgs) Handles btnDatabaseUserDbPathRef.Click
        Try
            Dim dialog As New OpenFileDialog

            With dialog
                ' The file name is prefilled only when the typed path names an existing file.
                If File.Exists(txtDatabaseUserDbPath.Text) Then
                    .FileName = Path.GetFileName(txtDatabaseUserDbPath.Text)
                End If
                ' The blank test runs first, so GetDirectoryName only receives a non-blank path,
                ' and the start folder is set only if that folder exists.
                If Not String.IsNullOrWhiteSpace(txtDatabaseUserDbPath.Text) AndAlso Directory.Exists(Path.GetDirectoryName(txtDatabaseUserDbPath.Text)) Then
                    .InitialDirectory = Path.GetDirectoryName(txtDatabaseUserDbPath.Text)
                End If
                .Filter = "DBファイル(*.db)|*.db|すべてのファイル(*.*)|*.*"
                .FilterIndex = 1
            End With

            Dim filepath As String

            filepath = OpenFile(dialog)
            ' An empty result from OpenFile is treated as a cancel and leaves the text box
            ' unchanged.
            If filepath.Length > 0 Then
                txtDatabaseUserDbPath.Text = filepath
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a table, view or index from the SQL in the text box and lists it. Every exit path,
    ''' including the early Exit Sub cases, still disconnects in Finally.
    ''' </summary>
    Private Sub btnDatabaseDbTableSqlAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabaseDbTableSqlAdd.Click
        Dim db As SQLiteClass = Nothing
        Try
            Dim tableName As String = ""
            Dim viewName As String = ""
            Dim indexName As String = ""
            Dim objtype As String = ""
            Dim objname As String = ""

            Dim appexe As New AppExecClass

            db = New SQLiteClass(ParseMacro(txtDatabaseUserDbPath.Text))

            ' The kinds are tried in order: table, then view, then index. For example, "create
            ' view v1 as select ..." has no table match, so it becomes type "view" named "v1".
            tableName = GetTableName(txtDatabaseDbTableSql.Text)
            If tableName.Length > 0 Then
                objtype = "table"
                objname = tableName
            Else
                viewName = GetViewName(txtDatabaseDbTableSql.Text)
                If viewName.Length > 0 Then
                    objtype = "view"
                    objname = viewName
                Else
                    indexName = GetIndexName(txtDatabaseDbTableSql.Text)
                    If indexName.Length > 0 Then
                        objtype = "index"
                        objname = indexName
                    Else
                        ' SQL that matches none of the three patterns is rejected before anything
                        ' is executed.
                        mMsg.MessageOut("SQLには以下の何れかを定義してください。" & NewLine &
                                        "create table" & NewLine &
                                        "create view" & NewLine &
                                        "create index" & NewLine,
                                        "Err", "")
                        Exit Sub
                    End If
                End If
            End If

            ' Only the lookup that fits the detected type is made, so a view that shares a name
            ' with an existing table is not caught here.
            If objtype = "table" Then
                If db.ExistsTable(tableName) Then
                    mMsg.MessageOut("既にテーブルが存在します。", "Err", "")
                    Exit Sub
                End If
            ElseIf objtype = "view" Then
                If db.ExistsView(viewName) Then
                    mMsg.MessageOut("既にビューが存在します。", "Err", "")
                    Exit Sub
                End If
            ElseIf objtype = "index" Then
                If db.ExistsIndex(indexName) Then
                    mMsg.MessageOut("既にインデックスが存在します。", "Err", "")
                    Exit Sub
                End If
            End If

            ' The text box contents are executed exactly as typed, not rebuilt from the parsed
            ' name.
            db.ExecuteNonQuery(txtDatabaseDbTableSql.Text)

            Dim msg As New MessageControlClass
            msg.Form = Me

            ' A ListViewMessage targeting the list's tail is registered under the group key
            ' "DBテーブルリスト" and the list view's name.
            Dim lmsg As New ListViewMessage(livDatabaseDbTableSql, "", ListViewMessage.eListSequence.Tail, -1)
            lmsg.NameOfMessage = "Name"
            msg.RegisterObject("DBテーブルリスト", livDatabaseDbTableSql.Name, lmsg)
            ' It is fetched back by the same two keys so its Type and Sql sub-item values can be
            ' set before MessageOut is sent with the object name.
            Dim lmsg1 As ListViewMessage = msg.GetObject("DBテーブルリスト", livDatabaseDbTableSql.Name)
            lmsg1.SetSubItemMessage("Type", objtype)
            lmsg1.SetSubItemMessage("Sql", txtDatabaseDbTableSql.Text)
            msg.MessageOut(objname, "DBテーブルリスト", objname)
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            If db IsNot Nothing Then
                db.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Sql sub-item of the selection into the editor. With several rows selected the
    ''' last one wins, and an empty selection leaves the text unchanged.
    ''' </summary>
    Private Sub livDatabaseDbTableSql_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles livDatabaseDbTableSql.SelectedIndexChanged
        Try
            With livDatabaseDbTableSql
                For Each item1 As ListViewItem In .SelectedItems
                    ' The "Sql" key works only because InitializeControlOnDatabaseType named the
                    ' column "Sql".
                    txtDatabaseDbTableSql.Text = item1.SubItems("Sql").Text
                Next
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the list from sqlite_master. Each returned row is passed to HandleDbTableRead, whose
    ''' Owner is this form.
    ''' </summary>
    Private Sub btnDatabaseDbTableRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabaseDbTableRead.Click
        Dim db As SQLiteClass = Nothing
        Try
            Dim handler As New DbTableListMessageHandler
            handler.Owner = Me
            handler.MessageControl = New MessageControlClass

            Dim appexe As New AppExecClass
            db = New SQLiteClass(ParseMacro(txtDatabaseUserDbPath.Text))
            Dim sqlcre As New SqlCreateClass(New SqlModuleSQLite, db)

            ' The list is cleared before the query, so a failed read leaves it empty instead of
            ' stale.
            livDatabaseDbTableSql.Items.Clear()
            sqlcre.AddTable("sqlite_master", False)
            sqlcre.PushItem("*")

            With sqlcre
                ' Adds a condition that the sql column is unequal to an empty string. The
                ' condition is placed in a block named "条件", which is then turned into the WHERE
                ' clause.
                .Block("and", "条件", "").AddOperator("sql", "!=", "", SqlCreateClass.enumDataType.T_STRING, "")
                .Where = .Block("条件", "SqlBlockClassNullString", "").CreateWhere
            End With
            db.Read(sqlcre.CreateSelect,
                    AddressOf handler.HandleDbTableRead,
                    Nothing)
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            If db IsNot Nothing Then
                db.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Drops the selected definition from the database, then re-reads the list so it matches the
    ''' database.
    ''' </summary>
    Private Sub btnDatabaseDbTableSqlDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabaseDbTableSqlDelete.Click
        Dim db As SQLiteClass = Nothing
        Try
            Dim vName As String = ""
            Dim vType As String = ""
            Dim vSql As String = ""

            Dim appexe As New AppExecClass
            db = New SQLiteClass(ParseMacro(txtDatabaseUserDbPath.Text))

            'リストから行を取得
            With livDatabaseDbTableSql
                ' The last selected row supplies the name and type.
                For Each item1 As ListViewItem In .SelectedItems
                    vName = item1.Text
                    vType = item1.SubItems("Type").Text
                Next
            End With
            ' An empty name means nothing was selected, so no SQL is built.
            If vName.Length = 0 Then
                mMsg.MessageOut("削除する行を選択してください。", "Err", "")
                Exit Sub
            End If
            ' For example, a row named "Foo" of type "table" gives "drop table Foo;".
            vSql = "drop " & vType & " " & vName & ";"
            'SQLを実行する
            db.ExecuteNonQuery(vSql)

            '一覧を更新する
            btnDatabaseDbTableRead_Click(Nothing, Nothing)

            '切断する
            db.Disconnect()
        Catch ex As Exception
            ErrorMessage(ex)
        Finally
            If db IsNot Nothing Then
                db.Disconnect()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Captures the text between "create table" and the first "(", case-insensitively, with
    ''' trailing spaces excluded by \s*. For example, "CREATE TABLE Foo (id int)" gives "Foo".
    ''' Callers treat an empty result as no match.
    ''' </summary>
    Private Function GetTableName(vSql As String)
        Return CommonLibClass.GetStringWithRegEx(vSql,
                                                 "create\s+table\s+(.+?)\s*\(",
                                                 System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' The lazy capture stops at the first whitespace followed by "as". For example, "create view
    ''' v1 as select * from t" gives "v1".
    ''' </summary>
    Private Function GetViewName(vSql As String)
        Return CommonLibClass.GetStringWithRegEx(vSql,
                                                 "create\s+view\s+(.+?)\s+as",
                                                 System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' This matches only when "index" follows "create" directly. For example, "create index idx1 on
    ''' t(a)" gives "idx1".
    ''' </summary>
    Private Function GetIndexName(vSql As String)
        Return CommonLibClass.GetStringWithRegEx(vSql,
                                                 "create\s+index\s+(.+?)\s+on",
                                                 System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Clear drops both the items and the columns, so running this again does not duplicate
    ''' columns. The column names Name, Type and Sql are the keys the sub-item lookups depend on.
    ''' </summary>
    Private Sub InitializeControlOnDatabaseType(ByVal vNode As TreeNode)
        'DBテーブル定義リスト
        With livDatabaseDbTableSql
            .Clear()
            '定義名
            With .Columns.Add("定義名")
                .Name = "Name"
                .Width = 80
                .TextAlign = HorizontalAlignment.Left
            End With
            'タイプ
            With .Columns.Add("タイプ")
                .Name = "Type"
                .Width = 80
                .TextAlign = HorizontalAlignment.Left
            End With
            'SQL
            With .Columns.Add("SQL")
                .Name = "Sql"
                .Width = 80
                .TextAlign = HorizontalAlignment.Left
            End With
        End With

        'User.dbパス
        txtDatabaseUserDbPath.Text = Path.GetDirectoryName(gIni.IniFileName) & "\" & "User.db"

        txtDatabaseDbTableSql.Text = ""

        ' Sets the height or width of the first pane of splitDbTable, depending on its
        ' orientation.
        splitDbTable.SplitterDistance = 120

    End Sub

End Class
