''' <summary>
''' 003 eDocArrangement2Plugin を DocuWorks Desk と同じく plugin フォルダーに ini を書いてから起動する
''' （起動時に画面の初期化があるため xvfb-run の下で）。設定は試験ごとの新しい HOME に置く。
''' </summary>
<Collection("Programs")>
Public Class SchedulerPluginTests

    <Fact>
    Public Sub PluginExec_WithoutPluginId_ReturnsMinus2()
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
        Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
            p.WaitForExit()
            ' 終了状態には Main の戻り値の下位1バイトが入る
            Assert.Equal(-2 And &HFF, p.ExitCode)
        End Using
    End Sub

End Class
