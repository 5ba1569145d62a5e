Imports eDocArrangement2Lib
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' バッチの処理ステップを、004 の編集画面と同じ形で設定ファイルに取り込んだバッチとして AppExecClass で実行する。
''' </summary>
<Collection("Programs")>
Public Class StepTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "steptests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>ノード 1 個の JSON。controls は " を ' で、' を ` で書く。</summary>
    Friend Shared Function Node(ByVal tag As String, ByVal text As String, ByVal controls As String, ByVal ParamArray children() As String) As String
        Return "{""text"":""" & text & """,""tag"":""" & tag & """,""controls"":{" & controls.Replace("'", """").Replace("`", "'") & "},""children"":[" & String.Join(",", children) & "]}"
    End Function

    ''' <summary>設定の中のパスは円記号区切り（JSON では \\）で書く。</summary>
    Friend Shared Function Bs(ByVal path As String) As String
        Return path.Replace("/", "\\")
    End Function

    ''' <summary>バッチを取り込んで実行し、"エラー" に出たメッセージを返す。</summary>
    Friend Shared Function RunBatch(ByVal settingsFile As String, ByVal ParamArray steps() As String) As List(Of String)
        Dim tree As New TreeDBClass(CommandTests.CreateSettings(settingsFile), 65536)
        Dim errors As New List(Of String)
        Call New ConfigManagerClass(tree).ImportBatch("{""version"":""1.0"",""tree"":" & Node("BatchType", "b", "", steps) & "}", False)
        Dim msg As New MessageControlClass()
        msg.RegisterObject("エラー", "test", Nothing)
        AddHandler msg.eMessageOut, Sub(name, control, message) errors.Add(message)
        Using exec As New AppExecClass("b", "", msg, settingsFile & ".list.db", tree, New AppIniFileClass(), True, "")
            exec.Exec()
        End Using
        tree.Disconnect()
        Return errors
    End Function

    Private Function Folder(ByVal name As String, ByVal ParamArray files() As String) As String
        Dim dir As String = Path.Combine(mHome, name)
        Directory.CreateDirectory(dir)
        For Each f As String In files
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, f)))
            File.WriteAllText(Path.Combine(dir, f), f)
        Next
        Return dir
    End Function

    Private Function Run(ByVal ParamArray steps() As String) As List(Of String)
        Return RunBatch(Path.Combine(mHome, "settings.db"), steps)
    End Function

    ''' <summary>user data "log" をファイルに書き出すマクロステップ</summary>
    Private Function DumpLog(ByVal file As String) As String
        Return Node("MacroType", "dump", "'txtMacroSource':'{%WRITE_FILE(" & Bs(file) & ",log,UTF-8)}'")
    End Function

    Private mAdds As Integer

    Private Function Add(ByVal value As String) As String
        mAdds += 1
        Return Node("MacroType", "add" & mAdds, "'txtMacroSource':'{%ADD_USER_DATA(log," & value & ")}'")
    End Function

    <Fact>
    Public Sub FlowSteps_IfLoopMacroCommentAndLoopFileSortAndGroup()
        Dim flat As String = Folder("flat", "f10.txt", "f9.txt", "f1.txt")
        Dim grouped As String = Folder("grp", "a/x1.txt", "a/x2.txt", "b/y1.txt")
        Dim log As String = Path.Combine(mHome, "log.txt")
        Dim keep As String = "'chkLoopFileSort':true,'cboLoopFileSortTarget':'File','txtLoopFileUserDataNotCleared':'log'"
        Dim errors = Run(Node("CommentType", "note", "'txtCommentText':'x'"),
                         Add("start"),
                         Node("LoopType", "loop", "'cboLoopMode':'count','txtLoopCondition':'2'", Add("loop")),
                         Node("IfType", "if1", "'rdoIfError':false,'rdoIfCondition':true,'txtIfCondition':'{%IF(1=1,True,False)}'",
                              Node("IfThenType", "t", "", Add("then")), Node("IfElseType", "e", "", Add("else"))),
                         Node("IfType", "if2", "'rdoIfError':false,'rdoIfCondition':true,'txtIfCondition':'False'",
                              Node("IfThenType", "t", "", Add("then2")), Node("IfElseType", "e", "", Add("else2"))),
                         Node("SearchFileType", "flat", "'livSearchFileFolderList':[{'Folder':'" & Bs(flat) & "','File':'*.txt','UnderFolder':'しない'}]",
                              Node("LoopFileType", "nat", "'cboLoopTarget':'flat','cboLoopFileSortOrder':'NaturalAscending'," & keep, Add("{%GET(FileName)}")),
                              Node("LoopFileType", "desc", "'cboLoopTarget':'flat','cboLoopFileSortOrder':'Descending'," & keep, Add("{%GET(FileName)}"))),
                         Node("SearchFileType", "grp", "'livSearchFileFolderList':[{'Folder':'" & Bs(grouped) & "','File':'*.txt','UnderFolder':'する'}]",
                              Node("LoopFileType", "g", "'cboLoopTarget':'grp','cboLoopFileGroup':'Folder'," & keep, Add("{%GET(FileName)}:{%GET(Files,/)}"))),
                         DumpLog(log))
        Assert.Empty(errors)
        Assert.Equal({"start", "loop", "loop", "then", "else2", "f1.txt", "f9.txt", "f10.txt", "f9.txt", "f10.txt", "f1.txt",
                      "x1.txt:x1.txt/x2.txt", "y1.txt:y1.txt"}, File.ReadAllLines(log))
    End Sub

    <Fact>
    Public Sub FileSteps_CopyMoveDeleteCreateFolderArchiveAndMissingInput()
        Dim input As String = Folder("in", "a.txt", "b.txt", "c.txt")
        Dim out As String = Path.Combine(mHome, "out")
        Dim zip As String = Path.Combine(mHome, "zip", "copies.zip")
        Dim password As String = CryptRc4Class.CryptString("secret", AppArchiveClass.ZIP_PASS)
        Dim errors = Run(Node("SearchFileType", "find", "'livSearchFileFolderList':[{'Folder':'" & Bs(input) & "','File':'*.txt','UnderFolder':'しない'}]",
                              Node("LoopFileType", "each", "'cboLoopTarget':'find'",
                                   Node("CreateFolderType", "mk", "'txtCreateFolderFolder':'" & Bs(out) & "\\{%STR_CONV(copy,1)}'"),
                                   Node("FileCopyType", "copy", "'txtMoveCopyFolderTo':'" & Bs(out) & "\\{%STR_CONV(copy,1)}'"),
                                   Node("FileMoveType", "move", "'txtMoveCopyFolderTo':'" & Bs(out) & "\\moved'"))),
                         Node("DeleteFileType", "del", "'txtDeleteFileInputFile':'" & Bs(out) & "\\moved\\b.txt'"),
                         Node("ArchiveType", "zip", "'livArchiveTarget':[{'Folder':'" & Bs(out) & "\\COPY','File':'*.*','UnderFolder':'する'}]," &
                              "'txtArchiveSaveFile':'" & Bs(zip) & "','cboArchiveEncryption':'WinZipAes256','txtArchivePassword':'" & password & "'"))

        Assert.Empty(Directory.GetFiles(input))
        Assert.Equal({"a.txt", "c.txt"}, Directory.GetFiles(Path.Combine(out, "moved")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Using z As New ZipFile(zip)
            z.Password = "secret"
            Assert.Equal({"COPY/a.txt", "COPY/b.txt", "COPY/c.txt"}, z.Cast(Of ZipEntry)().Where(Function(e) e.IsFile).Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray())
            Dim entry As ZipEntry = z.GetEntry("COPY/b.txt")
            Assert.True(entry.IsCrypted)
            Using r As New StreamReader(z.GetInputStream(entry))
                Assert.Equal("b.txt", r.ReadToEnd())
            End Using
        End Using
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub CommandStep_EnvironmentVariableOverridesAnInheritedOne()
        Directory.CreateDirectory(mHome)
        Dim out As String = Path.Combine(mHome, "env.txt")
        Dim errors = Run(Node("CommandType", "cmd", "'txtCommandExeFile':'/bin/sh','txtCommandParameter':'-c env>" & out & "'," &
                              "'livCommandEnvVar':[{'Name':'HOME','Value':'/edoc-home'}]"))
        Assert.Empty(errors)
        Assert.Contains("HOME=/edoc-home", File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub TextSteps_ShiftJisCsvIsWrittenBackAsUtf8_AndMissingInputFails()
        Directory.CreateDirectory(mHome)
        Dim csv As String = Path.Combine(mHome, "in.csv")
        Dim sjis = Text.Encoding.GetEncoding("shift_jis")
        File.WriteAllText(csv, "番号,名前" & vbCrLf & "1,""山田,太郎""" & vbCrLf & "2,鈴木" & vbCrLf, sjis)
        Dim out As String = Path.Combine(mHome, "out", "names.txt")
        Dim errors = Run(Node("WriteTextOpenType", "w", "'txtWriteTextOpenFilePath':'" & Bs(out) & "','cboWriteTextOpenEncoding':'UTF-8','cboWriteTextNewLine':'LF'"),
                         Node("ReadTextType", "csv", "'txtReadTextInputFile':'" & Bs(csv) & "','txtReadTextHeaderLine':'1','txtReadTextDataLine':'2'",
                              Node("LoopTextType", "rows", "'cboLoopTextReadTextOpenReference':'csv'",
                                   Node("WriteTextType", "line", "'cboWriteTextOpenReference':'w','txtWriteTextOutputText':'{%GET_FIELD_VALUE_BY_NAME(csv,名前)}={%GET_FIELD_VALUE(csv,1)}'"))),
                         Node("WriteTextCloseType", "c", "'cboWriteTextCloseOpenReference':'w'"),
                         Node("ReadTextType", "lost", "'txtReadTextInputFile':'" & Bs(mHome) & "\\nosuch.csv'"))
        Assert.Equal(2, errors.Count)
        Assert.StartsWith("テキスト読み込み (lost) でエラー", errors(0))
        Assert.Contains("nosuch.csv", errors(0))
        Assert.StartsWith("処理の一部でエラーが発生しました。", errors(1))
        Assert.Equal("山田,太郎=1" & vbLf & "鈴木=2" & vbLf, File.ReadAllText(out, New Text.UTF8Encoding(False, True)))
    End Sub

    <Fact>
    Public Sub DatabaseSteps_InsertThenLoopRecords_AndLoopOverAnInsertFails()
        Dim db As String = Path.Combine(mHome, "user", "data.db")
        Dim log As String = Path.Combine(mHome, "log.txt")
        Dim settings As String = Path.Combine(mHome, "settings.db")
        Dim tree As New TreeDBClass(CommandTests.CreateSettings(settings), 65536)
        tree.Thread("Home").CreateThread("DatabaseList")
        Call New ConfigManagerClass(tree).ImportItem("DatabaseList", "DatabaseType", "{""version"":""1.0"",""tree"":" &
            Node("DatabaseType", "userdb", "'txtDatabaseUserDbPath':'" & Bs(db) & "','livDatabaseDbTableSql':[{'Name':'t','Type':'table','Sql':'create table t(id integer, name text)'}]") & "}", "", False)
        tree.Disconnect()
        Dim errors = Run(Node("DbConnectType", "conn", "'cboDbConnectDbReference':'userdb'"),
                         Node("ExecuteSqlType", "ins", "'cboExecuteSqlTargetDb':'conn','chkExecuteSqlResultSql':false,'txtExecuteSqlSql':'insert into t values (1,`a`),(2,`{%STR_CONV(b,1)}`)'"),
                         Node("ExecuteSqlType", "sel", "'cboExecuteSqlTargetDb':'conn','txtExecuteSqlSql':'select id, name from t order by id'",
                              Node("LoopRecordType", "recs", "'cboLoopRecordExecuteSqlReference':'sel'", Add("{%GET_FIELD_VALUE(sel,1)}{%GET_FIELD_VALUE(sel,2)}"))),
                         DumpLog(log),
                         Node("LoopRecordType", "norows", "'cboLoopRecordExecuteSqlReference':'ins'"))
        Assert.Contains(errors, Function(m) m.Contains("insは結果を返すSQLの設定がされていません。"))
        Assert.Equal({"1a", "2B"}, File.ReadAllLines(log))
    End Sub

    <Fact>
    Public Sub ProcessSteps_CommandOutputAndProcessLoop()
        Dim log As String = Path.Combine(mHome, "log.txt")
        Dim self As String = Process.GetCurrentProcess().ProcessName
        Dim errors = Run(Node("CommandType", "cmd", "'txtCommandExeFile':'/bin/echo','txtCommandParameter':'hello {%STR_CONV(x,1)}','chkCommandStandardOut':true"),
                         Add("{%GET_COMMAND_OUTPUT(cmd,STD_OUT)}"),
                         Node("SearchProcessType", "procs", "'txtProsessModuleCondition':'" & self & "'",
                              Node("LoopProcessType", "each", "'cboLoopProcessProcessSearchReference':'procs'",
                                   Node("IfType", "me", "'rdoIfError':false,'rdoIfCondition':true,'txtIfCondition':'{%IF({%GET_PROCESS_INFO(procs,Id)}={%GET_PROCESS_ID()},True,False)}'",
                                        Node("IfThenType", "t", "", Add("{%GET_PROCESS_INFO(procs,ProcessName)}"))))),
                         Node("CommandType", "missing", "'txtCommandExeFile':'" & Bs(mHome) & "\\nosuch'"),
                         DumpLog(log))
        Assert.Equal({"hello X", self}, File.ReadAllLines(log).Where(Function(l) l <> "").ToArray())
        Assert.Contains(errors, Function(m) m.Contains("実行ファイルが存在しません。"))
    End Sub

    ''' <summary>プロセス検索のウィンドウタイトル条件と GET_PROCESS_INFO(...,MainWindowTitle) は X ウィンドウの題名を読む
    ''' （_NET_WM_PID の無いウィンドウも、X サーバーが知るプロセスで）</summary>
    <Fact>
    Public Sub SearchProcess_ByWindowTitle_FindsAnotherProgramsXWindow()
        Dim log As String = Path.Combine(mHome, "log.txt")
        Using other As Process = MacroTests.XWindow("vDwin84"), bare As Process = MacroTests.XWindow("vDwin84", False)
            Dim errors = Run(Node("SearchProcessType", "procs", "'txtProsessTitleCondition':'vDwin84','cboProsessTitleCompareMode':'='",
                                  Node("LoopProcessType", "each", "'cboLoopProcessProcessSearchReference':'procs'",
                                       Add("{%GET_PROCESS_INFO(procs,Id)}:{%GET_PROCESS_INFO(procs,MainWindowTitle)}"))),
                             DumpLog(log))
            other.Kill()
            bare.Kill()
            Assert.Empty(errors)
            Assert.Equal({other.Id & ":vDwin84", bare.Id & ":vDwin84"}.OrderBy(Function(l) l), File.ReadAllLines(log).OrderBy(Function(l) l))
        End Using
    End Sub

End Class
