Imports System.Windows.Forms
Imports eDocArrangement2
Imports eDocArrangement2Lib

''' <summary>
''' 004 のメイン画面 FormMain にファイルをドロップし、バッチ選択画面でバッチを選んで実行する。X の画面（DISPLAY）が要る。
''' </summary>
<Collection("Programs")>
Public Class MainWindowTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "maintests_" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub Run_CopyThatCannotMakeItsFolder_ShowsTheErrorInTheLog()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(mHome, ".config"))
        AppCommonClass.SetIniFile(False, True)
        ModuleMain.gConfig.CreateThread("Home").CreateThread("BatchList")
        ' コピー先の親がファイルなので、コピー先フォルダーは作れない
        Dim input As String = Path.Combine(mHome, "a.txt")
        File.WriteAllText(input, "a")
        Call New ConfigManagerClass(ModuleMain.gConfig).ImportBatch(CommandTests.BatchJson("Bad", "FileCopyType", Path.Combine(input, "sub")), False)

        Dim form As New FormMain
        GetType(FormMain).Assembly.GetType("eDocArrangement2.ModuleMain").GetField("gFormMain").SetValue(Nothing, form)
        Dim find = Function(name As String) form.Controls.Find(name, True)(0)
        Dim boxes As New List(Of String)
        Dim errors As List(Of String) = Nothing
        Dim status As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot form).ToList()
                                           If TypeOf f Is FormBatchSelector Then
                                               Dim tree = CType(f.Controls.Find("treeBatch", True)(0), TreeView)
                                               tree.SelectedNode = tree.Nodes(0)
                                               CType(f.Controls.Find("lstBatchName", True)(0), ListBox).SelectedItem = "Bad"
                                               CType(f.Controls.Find("btnRun", True)(0), Button).PerformClick()
                                           Else
                                               boxes.Add(f.Text)
                                               f.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            form.Show()
            ' ファイル一覧へのドロップ
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(find("livFileList"),
                {New DragEventArgs(New DataObject(DataFormats.FileDrop, {input}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Dim run As ToolStripItem = CType(find("ToolStrip1"), ToolStrip).Items("tsBtnRun")
            run.PerformClick()
            Dim log = CType(find("livLogList"), ListView).Items
            ' 実行は別スレッド。終了行が出て実行ボタンが戻る（EndProc）まで画面を回す
            Dim deadline As Date = Now.AddSeconds(60)
            Do Until (log.Cast(Of ListViewItem).Any(Function(i) i.SubItems("Message").Text.StartsWith("Bad:終了")) AndAlso run.Enabled) OrElse Now > deadline
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            errors = log.Cast(Of ListViewItem).Where(Function(i) i.Text = "エラー").Select(Function(i) i.SubItems("Message").Text).ToList()
            status = CType(find("livFileList"), ListView).Items(0).SubItems("Status").Text
            form.Close()
        End Using
        Assert.Empty(boxes)
        Assert.True(form.IsDisposed)
        Assert.Contains(errors, Function(m) m.Contains("コピー先フォルダの作成に失敗しました。"))
        Assert.Equal("異常終了", status)
    End Sub

    <Fact>
    Public Sub Run_DoubleClickedBatch_EndsTheSelectorAndSavesItsSettings()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(mHome, ".config"))
        AppCommonClass.SetIniFile(False, True)
        Dim form As New FormMain
        GetType(FormMain).Assembly.GetType("eDocArrangement2.ModuleMain").GetField("gFormMain").SetValue(Nothing, form)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim f = Application.OpenForms.OfType(Of FormBatchSelector)().FirstOrDefault()
                                       If f Is Nothing OrElse Not f.Visible Then Return
                                       CType(f.Controls.Find("txtSearch", True)(0), TextBox).Text = "検索語"
                                       ' バッチ名一覧のダブルクリック
                                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.Controls.Find("lstBatchName", True)(0), {EventArgs.Empty})
                                   End Sub
            timer.Start()
            form.Show()
            CType(form.Controls.Find("ToolStrip1", True)(0), ToolStrip).Items("tsBtnRun").PerformClick()
            form.Close()
        End Using
        ' 選択画面が閉じた（Closed）ので、その設定が保存されている
        Assert.Equal("検索語", ModuleMain.gConfigInfo.Thread("FormBatchSelector").Thread("txtSearch").DataValue("Text"))
    End Sub

End Class
