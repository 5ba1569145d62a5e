Imports eDocArrangement2Lib

''' <summary>
''' 005 eDocArrangement2Service を mono-service で起動し、監視フォルダーのスケジュールが実行されるのを見る。
''' </summary>
<Collection("Programs")>
Public Class ServiceTests

    <Fact>
    Public Sub IntervalSchedule_MovesWatchedFiles()
        Dim home As String = Path.Combine(Path.GetTempPath(), "svctests_" & Guid.NewGuid().ToString("N"))
        Dim name As String = "Watch" & Guid.NewGuid().ToString("N")
        Dim inFolder As String = Path.Combine(home, "in")
        Dim outFolder As String = Path.Combine(home, "out")
        Directory.CreateDirectory(inFolder)
        Directory.CreateDirectory(outFolder)

        Dim config As String = Path.Combine(home, ".config", "BelvoRo", "eDocArrangement2")
        Dim settings As New TreeDBClass(CommandTests.CreateSettings(Path.Combine(config, "eDocArrangement2.db")), 65536)
        Call New ConfigManagerClass(settings).ImportBatch(CommandTests.BatchJson("Move", "FileMoveType", outFolder), False)
        settings.Disconnect()

        Dim schedule As New TreeDBClass(Path.Combine(config, "eDocArrangement2Schedule.db"), 65536)
        schedule.CreateThread("Home")
        Dim manager As New ConfigManagerClass(schedule)
        manager.LoadScheduleSchema()
        manager.ImportSchedule("{""version"":""1.0"",""type"":""eDocArrangement2ScheduleConfig"",""tree"":{""text"":""" & name & """,""tag"":""ScheduleType"",""controls"":{" &
                               """cmbTargetProc"":""Move"",""txtIntervalSecond"":""1"",""livWatchFolder"":[{""Folder"":""" & inFolder & """,""File"":""*.txt"",""UnderFolder"":""しない""}]}}}", False)
        schedule.Disconnect()

        Dim common As New TreeDBClass(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "BelvoRo", "eDocArrangement2", "eDocArrangement2Common.db"), 65536)
        common.CreateThread("SchedeleState").CreateThread(name).AddData("有効", "状態")
        common.Disconnect()

        Dim info As New ProcessStartInfo("mono-service", "--no-daemon -l:" & Path.Combine(home, "service.lock") & " """ &
                                         Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eDocArrangement2Service.exe") & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Path.Combine(home, "evlog")
        Using service As Process = Process.Start(info)
            Try
                Threading.Thread.Sleep(3000)
                File.WriteAllText(Path.Combine(inFolder, "a.txt"), "a")
                File.WriteAllText(Path.Combine(inFolder, "b.txt"), "b")
                Dim limit As DateTime = DateTime.Now.AddSeconds(30)
                Do While Directory.GetFiles(outFolder).Length < 2 AndAlso DateTime.Now < limit
                    Threading.Thread.Sleep(500)
                Loop
            Finally
                Process.Start("kill", "-TERM " & service.Id).WaitForExit()
                Assert.True(service.WaitForExit(30000))
            End Try
        End Using
        Assert.Equal({"a.txt", "b.txt"}, Directory.GetFiles(outFolder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.Empty(Directory.GetFiles(inFolder))
    End Sub

End Class
