Imports System.Windows.Forms
Imports eDocArrangement2Lib

''' <summary>
''' 007 の設定保存（TreeDBClass、DataSaveLoadClass、画面の CtrlSaveLoadForTreeDBClass）、SQL 文の組み立て（SqlCreateClass）、設定の入出力（ConfigManagerClass）、ライセンス確認（AppCommonClass）。
''' </summary>
Public Class LibSettingTests

    Private Shared Function TempDb() As String
        Return Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N") & ".db")
    End Function

    <Fact>
    Public Sub TreeDBClass_SavesAndLoadsTree()
        Dim file As String = TempDb()
        Dim tree As New TreeDBClass(file, 65536)
        With tree.CreateThread("Home")
            .AddData("共通設定", "Text")
            .CreateThread("B").AddData("2", "Value")
            .CreateThread("A").AddData("1", "Value")
        End With
        tree.Disconnect()

        Dim loaded As New TreeDBClass(file, 65536)
        Assert.Equal("共通設定", loaded.Thread("Home").DataValue("Text"))
        Assert.Equal({"Text", "B", "A"}, loaded.Thread("Home").Keys().ToArray())
        Assert.Equal("1", loaded.ThreadOfPath("\Home\A\").DataValue("Value"))
        loaded.Disconnect()
    End Sub

    <Fact>
    Public Sub TreeDBClass_MoveThread_KeepsADescendantOfTheSameName()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        tree.CreateThread("a").CreateThread("x").CreateThread("a").AddData("v", "k")
        tree.MoveThread("\a\", "\b\")
        Assert.Equal("v", tree.ThreadOfPath("\b\x\a\").DataValue("k"))
        tree.Disconnect()
    End Sub

    <Fact>
    Public Sub TreeDBClass_ThreadOfPath_KeysStartingOrEndingWithBackslash()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        For Each key As String In {"\tmp\x\in", "tmp\x\in\"}
            Dim row As TreeDBClass = tree.CreateThread("ListViewItem").CreateThread(key)
            row.CreateThread("SubItem").AddData(key, "Text")
            Assert.Equal(key, tree.ThreadOfPath(row.CurrentPath.Substring("\root".Length)).Thread("SubItem").DataValue("Text"))
        Next
        tree.Disconnect()
    End Sub

    <Fact>
    Public Sub TreeDBClass_SortExNonDestructiveKeepsOrder()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        tree.CreateThread("x").AddData("2", "Value")
        tree.CreateThread("y").AddData("1", "Value")
        tree.SortEx(New List(Of TreeDBClass.SortExArgument) From {New TreeDBClass.SortExArgument("Value")}, False)
        Assert.Equal({"x", "y"}, tree.Keys().ToArray())
        tree.Disconnect()
    End Sub

    <Fact>
    Public Sub CtrlSaveLoad_CheckedListBoxWithSavedItems_LoadsThemOnce()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        Using form As New Form
            Dim list As New CheckedListBox With {.Name = "chk"}
            form.Controls.Add(list)
            list.Items.AddRange({New KeyValuePair(Of String, String)("k1", "a"), New KeyValuePair(Of String, String)("k2", "b")})
            list.SetItemChecked(1, True)
            Dim ctrl As New CtrlSaveLoadForTreeDBClass(form)
            ctrl.AddListBoxOption("chk").SaveListItems = True
            ctrl.Save(tree)
            ctrl.Load(tree)
            Assert.Equal({"a", "b"}, list.Items.Cast(Of KeyValuePair(Of String, String)).Select(Function(p) p.Value))
            Assert.Equal({1}, list.CheckedIndices.Cast(Of Integer))
        End Using
        tree.Disconnect()
    End Sub

    <Fact>
    Public Sub CtrlSaveLoad_GridThatLetsUsersAddRows_KeepsItsRows()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        Using form As New Form
            Dim grid As New DataGridView With {.Name = "grid"}
            form.Controls.Add(grid)
            grid.Columns.Add("a", "a")
            grid.Rows.Add("x")
            Dim ctrl As New CtrlSaveLoadForTreeDBClass(form)
            ctrl.Save(tree)
            ctrl.Load(tree)
            ' "x" and the blank row for adding one
            Assert.Equal(2, grid.RowCount)
        End Using
        tree.Disconnect()
    End Sub

    <Fact>
    Public Sub DataSaveLoadClass_BinaryLoadReadsWhatBinarySaveWrote()
        Dim file As String = TempDb()
        Dim data As New BelvoRo.Data.DataClass
        data.CreateThread("Home").AddData("共通設定", "Text")
        DataSaveLoadClass.BinarySave(data, file)
        Dim loaded As New BelvoRo.Data.DataClass
        DataSaveLoadClass.BinaryLoad(loaded, file)
        Assert.Equal("共通設定", loaded.Thread("Home").DataValue("Text"))
    End Sub

    <Fact>
    Public Sub SqlCreateClass_InsertWithoutDatabase()
        Dim sql As New SqlCreateClass(New SqlModuleSQLite, Nothing)
        sql.AddTable("t")
        sql.PushItemAndValue("a", "x")
        Assert.Equal("insert into t (a) values ('x')", sql.CreateInsert())
    End Sub

    <Fact>
    Public Sub ConfigManagerClass_ImportMailServerKeepsPassword()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        tree.CreateThread("Home").CreateThread("MailServerList")
        Dim manager As New ConfigManagerClass(tree)
        manager.ImportItem("MailServerList", "MailServerType", "{""version"":""1.0"",""tree"":{""text"":""smtp"",""tag"":""MailServerType""," &
                           """controls"":{""txtMailServerSmtpAuthPassword"":""BM7F5LE5XQ7""}}}", "", False)
        Assert.Contains("""txtMailServerSmtpAuthPassword"": ""BM7F5LE5XQ7""", manager.ExportItem("MailServerList", "MailServerType", "smtp", ""))
    End Sub

    <Fact>
    Public Sub ConfigManagerClass_ExportThenImportBatch()
        Dim tree As New TreeDBClass(TempDb(), 65536)
        tree.CreateThread("Home").CreateThread("BatchList")
        Dim manager As New ConfigManagerClass(tree)
        manager.ImportBatch("{""version"":""1.0"",""tree"":{""text"":""Copy"",""tag"":""BatchType"",""children"":[" &
                            "{""text"":""step1"",""tag"":""FileCopyType"",""controls"":{""txtMoveCopyFolderTo"":""/tmp/out""}}]}}", False)
        Dim exported As String = manager.ExportBatch("Copy")
        Assert.Contains("""txtMoveCopyFolderTo"": ""/tmp/out""", exported)

        manager.RemoveBatch("Copy")
        Assert.Empty(manager.ListBatches())
        manager.ImportBatch(exported, False)
        Assert.Equal(exported, manager.ExportBatch("Copy"))
        Assert.Throws(Of InvalidOperationException)(Sub() manager.ImportBatch(exported, False))
    End Sub

    <Fact>
    Public Sub CheckProductID_TrialExpiredAndInvalidID()
        ModuleMain.gConfigCommon = New TreeDBClass(TempDb(), 65536)
        Assert.StartsWith("試用期間中です。", AppCommonClass.CheckProductID())

        ' 検査文字が合わないプロダクトIDは通らない
        Dim product As New ProductIdForTreeDBClass(ModuleMain.gConfigCommon, "A2", "PRODUCT_KEY_SECRET_PLACEHOLDER", "PRODUCT_KEY_SALT_PLACEHOLDER")
        product.ProductID = "A2AAA-AAAAA-AAAAA-AAAAA"
        Assert.StartsWith("試用期間中です。", AppCommonClass.CheckProductID())

        ModuleMain.gConfigCommon.Thread("ProductInfo").AddData(DateTime.Today.AddDays(-30).ToString("yyyy/MM/dd"), "FirstLaunchDate")
        Assert.Equal("試用期限を過ぎています。", AppCommonClass.CheckProductID())
    End Sub

End Class
