Imports eDocArrangement2Lib

Public Class FileListTests

    <Fact>
    Public Sub AppFileListClass_SortsFileNamesInNaturalOrder()
        Dim fileList As New AppFileListClass(Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N") & "_FileList.db"))
        For Each name As String In {"file10.txt", "file2.txt", "file1.txt"}
            fileList.AddFileList("InputFileList", "/tmp", name, Nothing)
        Next
        Dim names As New List(Of String)
        fileList.SQL.Read("select FileName from FileList order by FileName collate 'NATURAL' asc",
                          Sub(args) names.Add(args.Field.GetString("FileName")))
        fileList.DisConnect()
        Assert.Equal({"file1.txt", "file2.txt", "file10.txt"}, names.ToArray())
    End Sub

    <Fact>
    Public Sub OpenCheck_DropsAFileAnotherProcessHoldsOpen()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "free.txt"), "a")
        File.WriteAllText(Path.Combine(dir, "held.txt"), "b")
        Dim locked As New List(Of String)
        Using holder As Process = Process.Start(New ProcessStartInfo("sh", "-c ""exec 3<held.txt; echo; sleep 30""") With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True})
            holder.StandardOutput.ReadLine()
            Dim fileList As New AppFileListClass(Path.Combine(dir, "x_FileList.db"))
            fileList.AddFileList("search", dir, "free.txt", Nothing)
            fileList.AddFileList("search", dir, "held.txt", Nothing)
            fileList.OpenCheckAndSizeCheck("search", True, 1, Nothing, Sub(file, situation) locked.Add(Path.GetFileName(file) & " " & situation))
            fileList.DisConnect()
            holder.Kill()
        End Using
        Assert.Equal({"held.txt locked"}, locked)
    End Sub

    <Fact>
    Public Sub SizeCheck_KeepsUnchangedFilesListedAfterAMissingOne()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "a.txt"), "a")
        File.WriteAllText(Path.Combine(dir, "c.txt"), "cc")
        File.WriteAllText(Path.Combine(dir, "d.txt"), "ddd")
        Dim reported As New List(Of String)
        Dim fileList As New AppFileListClass(Path.Combine(dir, "x_FileList.db"))
        For Each name As String In {"a.txt", "b.txt", "c.txt", "d.txt"}
            fileList.AddFileList("search", dir, name, Nothing)
        Next
        fileList.OpenCheckAndSizeCheck("search", False, 1, Nothing, Nothing, True, 1, Nothing, Sub(file, situation) reported.Add(Path.GetFileName(file) & " " & situation))
        fileList.DisConnect()
        Assert.Equal({"b.txt notExists"}, reported)
    End Sub

End Class
