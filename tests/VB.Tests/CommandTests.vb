Imports eDocArrangement2Lib

''' <summary>
''' 001 eDocArrangement2Command をプロセスとして起動する。設定は試験ごとの新しい HOME に置く。
''' </summary>
<Collection("Programs")>
Public Class CommandTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "cmdtests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>HOME に Home ノードだけの設定ファイルを作り、そのパスを返す。</summary>
    Friend Shared Function CreateSettings(ByVal home As String) As String
        Dim file As String = Path.Combine(home, ".config", "BelvoRo", "eDocArrangement2", "eDocArrangement2.db")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim tree As New TreeDBClass(file, 65536)
        tree.CreateThread("Home").CreateThread("BatchList")
        tree.Disconnect()
        Return file
    End Function

    ''' <summary>ファイルを toFolder にコピー（移動）するバッチの JSON。</summary>
    Friend Shared Function BatchJson(ByVal name As String, ByVal stepTag As String, ByVal toFolder As String) As String
        Return "{""version"":""1.0"",""tree"":{""text"":""" & name & """,""tag"":""BatchType"",""children"":[" &
               "{""text"":""loop"",""tag"":""LoopFileType"",""children"":[" &
               "{""text"":""step"",""tag"":""" & stepTag & """,""controls"":{""txtMoveCopyFolderTo"":""" & toFolder & """}}]}]}}"
    End Function

    Friend Shared Function Run(ByVal home As String, ByVal exe As String, ByVal args As String, Optional ByRef output As String = Nothing) As Integer
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ -utf8 " & args) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub Help_ReturnsZero()
        Dim output As String = Nothing
        Assert.Equal(0, Run(mHome, "eDocArrangement2Command.exe", "-?", output))
        Assert.Contains("リターンコード", output)
    End Sub

    <Fact>
    Public Sub BatchRun_WithoutOrUnknownP_ReturnsErrorCodes()
        CreateSettings(mHome)
        Assert.Equal(-1, Run(mHome, "eDocArrangement2Command.exe", ""))
        Assert.Equal(-2, Run(mHome, "eDocArrangement2Command.exe", "-p nosuch"))
    End Sub

    <Fact>
    Public Sub ConfigBatch_ImportListExportRemove()
        CreateSettings(mHome)
        Dim json As String = Path.Combine(mHome, "b.json")
        File.WriteAllText(json, BatchJson("Copy", "FileCopyType", "/tmp/out"))
        Dim output As String = Nothing

        Assert.Equal(0, Run(mHome, "eDocArrangement2Command.exe", "-config batch import -json " & json))
        Assert.Equal(-14, Run(mHome, "eDocArrangement2Command.exe", "-config batch import -json " & json))
        Run(mHome, "eDocArrangement2Command.exe", "-config batch list", output)
        Assert.Contains("Copy", output)
        Assert.Equal(0, Run(mHome, "eDocArrangement2Command.exe", "-config batch export -name Copy", output))
        Assert.Contains("""txtMoveCopyFolderTo"": ""/tmp/out""", output)

        File.WriteAllText(json, output)
        Assert.Equal(0, Run(mHome, "eDocArrangement2Command.exe", "-config batch import -force -json " & json))
        Dim again As String = Nothing
        Run(mHome, "eDocArrangement2Command.exe", "-config batch export -name Copy", again)
        Assert.Equal(output, again)

        Assert.Equal(0, Run(mHome, "eDocArrangement2Command.exe", "-config batch remove -name Copy"))
        Assert.Equal(-13, Run(mHome, "eDocArrangement2Command.exe", "-config batch export -name Copy"))
    End Sub

    <Fact>
    Public Sub BatchRun_EachPSeesTheFiles()
        Dim settings As New TreeDBClass(CreateSettings(mHome), 65536)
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
        Assert.Equal(0, Run(mHome, "eDocArrangement2Command.exe", "-p Copy1 -p Copy2 -f " & Path.Combine(inFolder, "*.txt"), output))
        Assert.Contains("正常", output)
        For Each name As String In {"Copy1", "Copy2"}
            Assert.Equal({"a.txt", "b.txt"}, Directory.GetFiles(Path.Combine(mHome, name)).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Next
    End Sub

End Class
