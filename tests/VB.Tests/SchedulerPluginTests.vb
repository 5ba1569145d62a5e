''' <summary>
''' 003 eDocArrangement2Plugin を DocuWorks Desk と同じく plugin フォルダーに ini を書いてから起動する
''' （起動時に画面の初期化があるため xvfb-run の下で）。設定は試験ごとの新しい HOME に置く。
''' </summary>
<Collection("Programs")>
Public Class SchedulerPluginTests

    ''' <summary>プラグインIDなしは -2。別のプロセスが同名の排他（Library.Tasks.Mutex）を持っている間は、その前に -1 で終わる。</summary>
    <Theory>
    <InlineData(False, -2)>
    <InlineData(True, -1)>
    Public Sub PluginExec_WithoutPluginIdOrWhileRunning(ByVal running As Boolean, ByVal expected As Integer)
        Dim home As String = Path.Combine(Path.GetTempPath(), "plugintests_" & Guid.NewGuid().ToString("N"))
        Dim folder As String = Path.Combine(home, ".config", "BelvoRo", "eDocArrangement2", "plugin")
        Directory.CreateDirectory(folder)
        ' exec モードでは [pluggedin] ps_pszFunction がプラグインIDになる。ここでは書かない。
        File.WriteAllText(Path.Combine(folder, "pluginParameter.ini"),
                          "[option]" & vbLf & "mode=exec" & vbLf & "[pluggedin.ps_pszFiles]" & vbLf & "0=" & Path.Combine(home, "a.txt") & vbLf)

        Dim info As New System.Diagnostics.ProcessStartInfo("xvfb-run", "-a mono """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eDocArrangement2Plugin.exe") & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("HOME") = home
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(home, ".config")
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using first As New Library.Tasks.Mutex("eDocArrangement2Plugin")
            If running Then Assert.True(first.WaitOne(0))
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
                p.WaitForExit()
                ' 終了状態には Main の戻り値の下位1バイトが入る
                Assert.Equal(expected And &HFF, p.ExitCode)
            End Using
        End Using
    End Sub

End Class
