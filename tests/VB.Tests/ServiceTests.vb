Imports eDocArrangement2Lib

''' <summary>
''' 005 eDocArrangement2Service を mono-service で起動し、監視フォルダーのスケジュールが実行されるのを見る。
''' </summary>
<Collection("Programs")>
Public Class ServiceTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "svctests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' in の *.txt を outFolder へ移すバッチを 1 秒間隔で監視するスケジュールを置いてサービスを起動し、in に a.txt, b.txt を
    ''' 書いて done が真になるまで（最長 seconds 秒）待って止める。doNotOutputEventLog はスケジューラーの共通設定
    ''' 「設定実行時のエラーをイベントログに出力しない」の値（Nothing なら書かない）。
    ''' </summary>
    Private Sub RunService(ByVal outFolder As String, ByVal doNotOutputEventLog As String, ByVal done As Func(Of Boolean), ByVal seconds As Integer)
        Dim home As String = mHome
        Dim name As String = "Watch" & Guid.NewGuid().ToString("N")
        Dim inFolder As String = Path.Combine(home, "in")
        Directory.CreateDirectory(inFolder)

        Dim config As String = Path.Combine(home, ".config", "BelvoRo", "eDocArrangement2")
        Dim settings As New TreeDBClass(CommandTests.CreateSettings(Path.Combine(config, "eDocArrangement2.db")), 65536)
        Call New ConfigManagerClass(settings).ImportBatch(CommandTests.BatchJson("Move", "FileMoveType", outFolder), False)
        settings.Disconnect()

        Dim schedule As New TreeDBClass(Path.Combine(config, "eDocArrangement2Schedule.db"), 65536)
        schedule.CreateThread("Home")
        If doNotOutputEventLog IsNot Nothing Then
            schedule.Thread("Home").CreateThread("HomeType").CreateThread("chkDoNotOutputEventLog").AddData(doNotOutputEventLog, "Checked")
        End If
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
                Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
                Do While Not done() AndAlso DateTime.Now < limit
                    Threading.Thread.Sleep(500)
                Loop
            Finally
                Process.Start("kill", "-TERM " & service.Id).WaitForExit()
                Assert.True(service.WaitForExit(30000))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub IntervalSchedule_MovesWatchedFiles()
        Dim outFolder As String = Path.Combine(mHome, "out")
        Directory.CreateDirectory(outFolder)
        RunService(outFolder, Nothing, Function() Directory.GetFiles(outFolder).Length >= 2, 30)
        Assert.Equal({"a.txt", "b.txt"}, Directory.GetFiles(outFolder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.Empty(Directory.GetFiles(Path.Combine(mHome, "in")))
    End Sub

    ''' <summary>移動先がファイルの下にあるのでバッチはエラーになる。チェックなし（"False"）の時だけイベントログに出る。</summary>
    <Theory>
    <InlineData("False", True)>
    <InlineData("True", False)>
    Public Sub BatchError_ReachesEventLogOnlyWhenNotTicked(ByVal doNotOutputEventLog As String, ByVal logged As Boolean)
        Directory.CreateDirectory(mHome)
        File.WriteAllText(Path.Combine(mHome, "blocker"), "")
        Dim errorLogged As Func(Of Boolean) = Function() Directory.Exists(Path.Combine(mHome, "evlog")) AndAlso
            Directory.GetFiles(Path.Combine(mHome, "evlog"), "*", SearchOption.AllDirectories).Any(Function(f) File.ReadAllText(f).Contains(" エラー "))
        RunService(Path.Combine(mHome, "blocker", "out"), doNotOutputEventLog, errorLogged, If(logged, 30, 10))
        Assert.Equal(logged, errorLogged())
    End Sub

End Class
