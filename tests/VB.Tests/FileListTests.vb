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

End Class
