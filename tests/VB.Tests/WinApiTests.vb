Imports Folder = BelvoRo.InOut.Folder
Imports eDocArrangement2Lib

''' <summary>Windows API を呼ぶ仕事（ファイル検索・ジャンクション・ファイル種類）が Linux の代役ライブラリで動くこと</summary>
Public Class WinApiTests

    Private Shared Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Private Shared Function Names(infos As IEnumerable(Of Folder.FileInfo)) As String()
        Return infos.Select(Function(info) info.FileName).OrderBy(Function(name) name).ToArray()
    End Function

    <Fact>
    Public Sub EnumerateGlobFileInfos_FindsTxtFilesInFolderAndSubFolders()
        Dim root As String = TempFolder()
        Directory.CreateDirectory(Path.Combine(root, "sub"))
        File.WriteAllText(Path.Combine(root, "a.txt"), "12345")
        File.WriteAllText(Path.Combine(root, "b.doc"), "")
        File.WriteAllText(Path.Combine(root, "sub", "c.TXT"), "")

        Dim top = Folder.EnumerateGlobFileInfos(root, "*.txt", Library.IO.SearchOption.TargetFile, Nothing).ToList()
        Assert.Equal({"a.txt"}, Names(top))
        Assert.Equal(5L, top(0).Size)
        Assert.True(top(0).IsFile)
        Assert.Equal({"a.txt", "c.TXT"}, Names(Folder.EnumerateGlobFileInfos(root, "*.txt", Library.IO.SearchOption.TargetFile Or Library.IO.SearchOption.AllFolders, Nothing)))
        Assert.Equal({"sub"}, Names(Folder.EnumerateGlobFileInfos(root, "*", Library.IO.SearchOption.TargetFolder, Nothing)))
        ' 最後の部分が検索パターンになる形
        Assert.Equal({"a.txt"}, Names(Folder.EnumerateGlobFileInfos(Path.Combine(root, "*.txt"))))
    End Sub

    <Fact>
    Public Sub EnumerateGlobFileInfos_MissingFolderReportsSystemMessage()
        Dim missing As String = Path.Combine(TempFolder(), "missing")
        Dim ex = Assert.Throws(Of Exception)(Sub() Folder.EnumerateGlobFileInfos(missing, "*", Library.IO.SearchOption.TargetFile, Nothing).ToList())
        Assert.Contains(ex.Message.Trim(), {"The system cannot find the path specified.", "指定されたパスが見つかりません。"})
        ' IgnoreErrors ならエラーにしない
        Assert.Empty(Folder.EnumerateGlobFileInfos(missing, "*", Library.IO.SearchOption.TargetFile Or Library.IO.SearchOption.IgnoreErrors, Nothing))
    End Sub

    <Fact>
    Public Sub JunctionMacros_CreateCheckReadAndDelete()
        Dim root As String = TempFolder()
        Dim link As String = Path.Combine(root, "link")
        Dim target As String = Path.Combine(root, "target")

        Assert.Equal(link & "True", MacroTests.Parse("{%CREATE_JUNCTION(" & link & "," & target & ")}{%EXISTS_JUNCTION(" & link & ")}"))
        Assert.Equal(target, MacroTests.Parse("{%GET_JUNCTION_TARGET(" & link & ")}"))
        File.WriteAllText(Path.Combine(link, "via-link.txt"), "x")
        Assert.True(File.Exists(Path.Combine(target, "via-link.txt")))

        Assert.Equal(link & "False", MacroTests.Parse("{%DELETE_JUNCTION(" & link & ")}{%EXISTS_JUNCTION(" & link & ")}"))
        Assert.False(Directory.Exists(link))
        Assert.True(File.Exists(Path.Combine(target, "via-link.txt")))
        ' 普通のフォルダーはジャンクションではない
        Assert.Equal("False", MacroTests.Parse("{%EXISTS_JUNCTION(" & target & ")}"))
        Assert.Throws(Of AppException)(Sub() MacroTests.Parse("{%DELETE_JUNCTION(" & target & ")}"))
    End Sub

    <Fact>
    Public Sub FileInformation_GivesTypeNameOfFile()
        Dim file As String = Path.Combine(TempFolder(), "memo.txt")
        IO.File.WriteAllText(file, "")
        Dim typeName As String = New FileInformationClass(file, FileInformationClass.eArg.eTypeName).GetTypeName()
        Assert.Contains(typeName, {"TXT File", "TXT ファイル"})
        Assert.Equal("", New FileInformationClass(file & ".missing", FileInformationClass.eArg.eTypeName).GetTypeName() & "")
    End Sub

End Class
