Imports System.Windows.Forms
Imports eDocArrangement2
Imports eDocArrangement2Lib
Imports N = VB.Tests.StepTests

''' <summary>
''' 004 の設定画面 FormConfig を FormMain と同じ形で開き、各編集パネルを開いて OK で保存する。X の画面（DISPLAY）が要る。
''' </summary>
<Collection("Programs")>
Public Class ConfigEditorTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "cfgtests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mMessages As New List(Of String)
    Private mTree As TreeView

    ''' <summary>設定画面を開いて act を行い、OK で閉じる。出たメッセージボックスは文を記録して閉じる。</summary>
    Private Sub RunConfig(ByVal act As Action)
        Dim form As New FormConfig With {.AllowSaveSetting = True}
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).ToList()
                                           mMessages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(box)))
                                           box.DialogResult = DialogResult.Yes
                                       Next
                                   End Sub
            timer.Start()
            form.Show()
            Application.DoEvents()
            mTree = CType(form.Controls.Find("TreeView1", True)(0), TreeView)
            act()
            CType(form.Controls.Find("ButtonOK", True)(0), Button).PerformClick()
            Application.DoEvents()
        End Using
        Assert.True(form.IsDisposed, String.Join(vbLf, mMessages))
    End Sub

    Private Function Nodes(ByVal parent As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return parent.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    ''' <summary>tag のノードを選び、右クリックメニューの menuTag の項目を押す。</summary>
    Private Sub Menu(ByVal nodeTag As String, ByVal menuTag As String)
        mTree.SelectedNode = Nodes(mTree.Nodes).First(Function(n) CStr(n.Tag) = nodeTag)
        Dim items = mTree.ContextMenuStrip.Items.OfType(Of ToolStripMenuItem)
        Dim down = Function(l As IEnumerable(Of ToolStripMenuItem)) l.SelectMany(Function(i) i.DropDownItems.OfType(Of ToolStripMenuItem))
        items.Concat(down(items)).Concat(down(down(items))).First(Function(i) CStr(i.Tag) = menuTag).PerformClick()
    End Sub

    Private Shared Function S(ByVal tag As String, ByVal ParamArray children() As String) As String
        Return N.Node(tag, tag, "", children)
    End Function

    <Fact>
    Public Sub EveryEditorPanel_OpensLoadsAndSavesWhatTheCommandWrote()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(mHome, ".config"))
        AppCommonClass.SetIniFile(False, True)
        AppCommonClass.SetScheduleIniFile(False)

        ' 新しい設定: 既定の木に連番・データベース・メールサーバーを右クリックメニューで足す
        RunConfig(Sub()
                      Menu("SequentialNumberListType", "AddSequentialNumber")
                      Menu("DatabaseListType", "AddDatabase")
                      Menu("MailServerListType", "AddMailServer")
                      Menu("ToolReplaceListType", "AddToolReplace")
                      Menu("ToolReplaceListType", "AddToolFolder")
                  End Sub)
        ' データベースの追加は、無い DB ファイルを作るか尋ねる（はいで作る）
        Assert.StartsWith("DBファイルが存在しません。", Assert.Single(mMessages))
        mMessages.Clear()

        ' 全種類のステップを持つバッチ（フォルダー内）をコマンドと同じ取り込みで入れる
        Dim simple = {"Comment", "Command", "ConvertPdf", "Macro", "WriteTextOpen", "WriteText", "WriteTextClose", "DbConnect",
                      "Loop", "CloseXdw", "PasteAnnoText", "PasteAnnoQr", "PasteAnnoImage", "PasteAnnoRect", "PasteAnnoStraightLine",
                      "PrintXdw", "ImagingXdw", "DecodeQr", "DecodeQr2", "Ocr", "ConvertXdw"}.Select(Function(t) S(t & "Type"))
        ' アーカイブのパスワードは暗号化した形で保存される（画面は復号して見せ、暗号化して戻す）
        Dim archive = N.Node("ArchiveType", "ArchiveType", "'txtArchivePassword':'" & CryptRc4Class.CryptString("pw", AppArchiveClass.ZIP_PASS) & "'")
        ' 円記号は OK で \ に置き換わる（「置換しない」は既定でオフ）
        Dim steps = simple.Concat({archive, N.Node("CreateFolderType", "CreateFolderType", "'txtCreateFolderFolder':'C:¥yen'"), S("ReadTextType", S("LoopTextType")), S("ExecuteSqlType", S("LoopRecordType")),
                                   S("IfType", S("IfThenType"), S("IfElseType")), S("SearchProcessType", S("LoopProcessType")),
                                   S("OpenXdwType", S("LoopXdwPageType")), S("XdwGetAnnotationType", S("LoopXdwAnnotationType")),
                                   S("SearchFileType", S("LoopFileType", S("FileMoveType"), S("FileCopyType"), S("DeleteFileType")))})
        Dim manager As New ConfigManagerClass(ModuleMain.gConfig)
        manager.ImportBatch("{""version"":""1.0"",""tree"":" & N.Node("FolderType", "f", "", N.Node("BatchType", "all", "", steps.ToArray())) & "}", False)
        Dim before As String = manager.ExportAll()

        ' 全ノードのパネルを順に開き（前のパネルはその時に保存される）、OK で保存
        Dim tags As New List(Of String)
        RunConfig(Sub()
                      For Each n As TreeNode In Nodes(mTree.Nodes).ToList()
                          mTree.SelectedNode = n
                          Application.DoEvents()
                          tags.Add(CStr(n.Tag))
                      Next
                  End Sub)
        Assert.Equal("", String.Join(vbLf & vbLf, mMessages))
        ' 分割位置は画面の大きさで変わる
        Dim layoutFree = Function(json As String) Text.RegularExpressions.Regex.Replace(json, """spl\w+"": \d+", "")
        Assert.Equal(layoutFree(before).Replace("C:¥yen", "C:\\yen"), layoutFree(manager.ExportAll()))
        ' 登録された全種類（設定 51 + 開発ツール 4）のノードを 1 つずつ開いた
        Assert.Equal(55, tags.Distinct().Count())

        ' ステップのコピーと直後への貼り付け、削除、名前の変更
        RunConfig(Sub()
                      Menu("FileCopyType", "CopyProc")
                      Menu("FileCopyType", "PasteProcAfter")
                      Menu("FileMoveType", "DeleteProc")
                      Menu("DeleteFileType", "RenameProc")
                      Application.DoEvents()
                      mTree.Controls.OfType(Of TextBox).Single().Text = "del"
                      mTree.SelectedNode.EndEdit(False)
                  End Sub)
        Assert.Equal("", String.Join(vbLf & vbLf, mMessages))
        Dim batch As String = manager.ExportBatch("all")
        Assert.DoesNotContain("FileMoveType", batch)
        Assert.Contains("""text"": ""FileCopyType1""", batch)
        Assert.Contains("""text"": ""del""", batch)
    End Sub

    <Fact>
    Public Sub AddPrintXdw_BatchWithMoveAndDelete_GoesBeforeTheMove()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(mHome, ".config"))
        AppCommonClass.SetIniFile(False, True)
        AppCommonClass.SetScheduleIniFile(False)
        RunConfig(Sub()
                  End Sub)
        Dim manager As New ConfigManagerClass(ModuleMain.gConfig)
        manager.ImportBatch("{""version"":""1.0"",""tree"":" & N.Node("FolderType", "f", "", N.Node("BatchType", "b", "", S("CommentType"), S("FileMoveType"), S("DeleteFileType"))) & "}", False)

        ' コピーが無ければ、再DocuWorks化は移動の前（削除より移動が強い）に入る
        RunConfig(Sub() Menu("BatchType", "AddPrintXdw"))
        Assert.Equal("", String.Join(vbLf & vbLf, mMessages))
        Dim batch As String = manager.ExportBatch("b")
        Assert.InRange(batch.IndexOf("""tag"": ""PrintXdw"), 0, batch.IndexOf("""tag"": ""FileMoveType"""))
    End Sub

    <Fact>
    Public Sub AnnotationImport_BrowseButton_DrawsItsCaption()
        Using form As New FormAnnoImport
            form.Show()
            Application.DoEvents()
            Dim button = form.Controls.Find("btnImportFileRef", True)(0)
            Using bmp As New Drawing.Bitmap(button.Width, button.Height)
                button.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, button.Width, button.Height))
                ' 枠の内側に濃い点があれば「参照...」が描かれている
                Dim inner = Enumerable.Range(5, button.Width - 10).SelectMany(Function(x) Enumerable.Range(5, button.Height - 10).Select(Function(y) bmp.GetPixel(x, y)))
                Assert.Contains(inner, Function(c) c.GetBrightness() < 0.3)
            End Using
        End Using
    End Sub

End Class
