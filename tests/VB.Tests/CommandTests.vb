Imports eDocArrangement2Lib

''' <summary>
''' 001 eDocArrangement2Command をプロセスとして起動する。HOME は試験ごとに新しいフォルダー、設定ファイルは -db で渡す
''' （-db 指定時はサービス・スケジューラーとの共有ロックを取らないので、並行する試験に左右されない）。
''' </summary>
<Collection("Programs")>
Public Class CommandTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "cmdtests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mDb As String = Path.Combine(mHome, "settings.db")

    ''' <summary>Home ノードだけの設定ファイルを作る。</summary>
    Friend Shared Function CreateSettings(ByVal file As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim tree As New TreeDBClass(file, 65536)
        tree.CreateThread("Home").CreateThread("BatchList")
        tree.Disconnect()
        Return file
    End Function

    ''' <summary>ファイルを toFolder にコピー（移動）するバッチの JSON。パスは円記号区切りで書く。</summary>
    Friend Shared Function BatchJson(ByVal name As String, ByVal stepTag As String, ByVal toFolder As String) As String
        Return "{""version"":""1.0"",""tree"":{""text"":""" & name & """,""tag"":""BatchType"",""children"":[" &
               "{""text"":""loop"",""tag"":""LoopFileType"",""children"":[" &
               "{""text"":""step"",""tag"":""" & stepTag & """,""controls"":{""txtMoveCopyFolderTo"":""" & toFolder.Replace("/", "\\") & """}}]}]}}"
    End Function

    Private Function Run(ByVal args As String, Optional ByRef output As String = Nothing) As Integer
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eDocArrangement2Command.exe") & """ -utf8 " & args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("HOME") = mHome
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(mHome, ".config")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            ' BOM を読み飛ばさずに読む（-utf8 の出力に BOM があれば先頭に U+FEFF が残る）
            output = New StreamReader(p.StandardOutput.BaseStream, New Text.UTF8Encoding(False), False).ReadToEnd()
            p.WaitForExit()
            ' 終了コードは 8 ビットで返るので、符号付きに戻す（255 → -1）
            Return If(p.ExitCode > 127, p.ExitCode - 256, p.ExitCode)
        End Using
    End Function

    <Fact>
    Public Sub Help_ReturnsZero()
        Dim output As String = Nothing
        Assert.Equal(0, Run("-?", output))
        Assert.StartsWith("使用方法", output, StringComparison.Ordinal)
        Assert.Contains("リターンコード", output)
    End Sub

    <Fact>
    Public Sub BatchRun_WithoutOrUnknownP_ReturnsErrorCodes()
        CreateSettings(mDb)
        Assert.Equal(-1, Run("-db " & mDb))
        Assert.Equal(-2, Run("-db " & mDb & " -p nosuch"))
    End Sub

    <Fact>
    Public Sub ConfigBatch_ImportExportRemoveRoundTrip()
        CreateSettings(mDb)
        Dim json As String = Path.Combine(mHome, "b.json")
        Dim exported As String = Path.Combine(mHome, "e.json")
        File.WriteAllText(json, BatchJson("Copy", "FileCopyType", "/tmp/out"))
        Dim output As String = Nothing

        Assert.Equal(0, Run("-db " & mDb & " -config batch import -json " & json))
        Assert.Equal(-14, Run("-db " & mDb & " -config batch import -json " & json))
        Run("-db " & mDb & " -config batch list", output)
        Assert.Contains("Copy", output)
        Assert.Equal(0, Run("-db " & mDb & " -config batch export -name Copy -json " & exported))
        Assert.Contains("""txtMoveCopyFolderTo"": ""\\tmp\\out""", File.ReadAllText(exported))

        Assert.Equal(0, Run("-db " & mDb & " -config batch remove -name Copy"))
        Assert.Equal(-13, Run("-db " & mDb & " -config batch export -name Copy"))
        Assert.Equal(0, Run("-db " & mDb & " -config batch import -json " & exported))
        Assert.Equal(0, Run("-db " & mDb & " -config batch export -name Copy -json " & json))
        Assert.Equal(File.ReadAllText(exported), File.ReadAllText(json))
    End Sub

    <Fact>
    Public Sub ConfigAll_ImportOverAnExistingFolder_IsRefusedWithoutForce()
        CreateSettings(mDb)
        Dim batch As String = BatchJson("Copy", "FileCopyType", "/tmp/out")
        Dim folder As String = "{""text"":""f"",""tag"":""FolderType"",""children"":[" & batch.Substring(24, batch.Length - 25) & "]}"
        Dim json As String = Path.Combine(mHome, "f.json")
        File.WriteAllText(json, "{""version"":""1.0"",""tree"":" & folder & "}")
        Assert.Equal(0, Run("-db " & mDb & " -config batch import -json " & json))
        File.WriteAllText(json, "{""type"":""eDocArrangement2AllConfig"",""batches"":[" & folder & "]}")
        Assert.Equal(-14, Run("-db " & mDb & " -config all import -json " & json))
    End Sub

    <Fact>
    Public Sub BatchRun_EachPSeesTheFiles()
        Dim settings As New TreeDBClass(CreateSettings(mDb), 65536)
        Dim manager As New ConfigManagerClass(settings)
        Dim inFolder As String = Path.Combine(mHome, "in")
        Directory.CreateDirectory(inFolder)
        File.WriteAllText(Path.Combine(inFolder, "a.txt"), "a")
        File.WriteAllText(Path.Combine(inFolder, "b.txt"), "b")
        For Each name As String In {"Copy1", "Copy2"}
            Directory.CreateDirectory(Path.Combine(mHome, name))
            manager.ImportBatch(BatchJson(name, "FileCopyType", Path.Combine(mHome, name)), False)
        Next
        settings.Disconnect()

        Dim output As String = Nothing
        Assert.Equal(0, Run("-db " & mDb & " -p Copy1 -p Copy2 -f " & Path.Combine(inFolder, "*.txt"), output))
        Assert.Contains("正常", output)
        For Each name As String In {"Copy1", "Copy2"}
            Assert.Equal({"a.txt", "b.txt"}, Directory.GetFiles(Path.Combine(mHome, name)).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Next
        ' -g is compiled with -r; a bad pattern ends the run with -5
        Assert.Equal(-5, Run("-db " & mDb & " -p Copy1 -r -g ( -f " & Path.Combine(inFolder, "*.txt")))
    End Sub

    ''' <summary>-scheduledb だけ別ファイルの batch 書き込みは共有の設定ファイルに書くので、スケジュール実行中（watching.db のロック中）は -93</summary>
    <Fact>
    Public Sub ConfigBatchImport_WithOwnScheduleDbWhileWatching_IsRefused()
        CreateSettings(Path.Combine(mHome, ".config", "BelvoRo", "eDocArrangement2", "eDocArrangement2.db"))
        Dim json As String = Path.Combine(mHome, "b.json")
        File.WriteAllText(json, BatchJson("Copy", "FileCopyType", "/tmp/out"))
        Using watching As New LockDbClass(Path.Combine(AppCommonClass.CreateTempFolderInAllusers(AppCommonClass.TempFolderName.CommonData), "watching.db"))
            Assert.True(watching.DoLock())
            Assert.Equal(-93, Run("-scheduledb " & CreateSettings(Path.Combine(mHome, "schedule.db")) & " -config batch import -json " & json))
        End Using
    End Sub

    ''' <summary>-db で別ファイルを指定した schedule の書き込みは、インストールされた設定ファイルにバージョンを書かない</summary>
    <Fact>
    Public Sub ConfigScheduleImport_WithOwnDb_LeavesTheInstalledSettingsAlone()
        Dim installed As String = CreateSettings(Path.Combine(mHome, ".config", "BelvoRo", "eDocArrangement2", "eDocArrangement2.db"))
        Dim json As String = Path.Combine(mHome, "s.json")
        File.WriteAllText(json, "{""version"":""1.0"",""type"":""eDocArrangement2ScheduleConfig"",""tree"":{""text"":""S"",""tag"":""ScheduleType"",""controls"":{""txtIntervalSecond"":""1""}}}")
        Assert.Equal(0, Run("-db " & CreateSettings(mDb) & " -config schedule import -json " & json))
        Dim tree As New TreeDBClass(installed, 65536)
        Assert.False(tree.Exists("BasicState") AndAlso tree.Thread("BasicState").Exists("Version"))
        tree.Disconnect()
    End Sub

    ''' <summary>-config の書き込みは、README のとおり mono で起動した eDocArrangement2 の間は -94、Scheduler の間は schedule で -93</summary>
    <Theory>
    <InlineData("eDocArrangement2.exe", "batch", -94)>
    <InlineData("eDocArrangement2Scheduler.exe", "schedule", -93)>
    Public Sub ConfigWrite_WhileTheWindowProgramRuns_IsRefused(program As String, target As String, expected As Integer)
        Directory.CreateDirectory(mHome)
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program) & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = mHome
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(mHome, ".config")
        Using window As Process = Process.Start(info)
            Try
                Assert.Equal(expected, Run("-config " & target & " import -json " & Path.Combine(mHome, "b.json")))
            Finally
                window.Kill()
            End Try
        End Using
    End Sub

End Class
