Imports ClosedXML.Excel
Imports eDocArrangement2Lib

Public Class MacroTests

    ''' <summary>AppExecClass の作るのと同じ組（トークナイザ・AppMacroClass・パーサー）でマクロ文を展開する</summary>
    Friend Shared Function Parse(text As String, Optional serviceMode As Boolean = False) As String
        Dim exec As New AppExecClass()
        Dim tokens As New StringTokenizerOfeDocArrangementClass()
        Dim macro As New AppMacroClass(tokens, New MessageControlClass(), serviceMode, exec, exec.DataManager, Nothing, exec.UserData, "", "", Nothing)
        Dim parser As New ParseOfeDocArrangementClass(tokens, macro.pMacro)
        parser.OnFileLoopExecute = AddressOf macro.ExecuteFileLoop
        tokens.Text = text
        Return parser.Entry()
    End Function

    Private Shared Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "vbtests_" & Guid.NewGuid().ToString("N") & extension)
    End Function

    <Fact>
    Public Sub ControlStatements_Expand()
        Assert.Equal("yes", Parse("{%IF({%LEN(abc)}=3,yes,no)}"))
        Assert.Equal("t", Parse("{%IF(a<>b,t,f)}"))
        Assert.Equal("123", Parse("{%LOOP k 3([L_IDX(k)])}"))
        Assert.Equal("{%NO_SUCH_MACRO(a,b)}", Parse("{%NO_SUCH_MACRO(a,b)}"))
    End Sub

    <Fact>
    Public Sub IfFalseBranch_DoesNotRunAnEscapeMacro()
        Assert.Equal("[]", Parse("{%IF(a=b,{%TRY_CATCH({%SET_USER_DATA(k,a,x)})},)}[{%GET_USER_DATA(k,a)}]"))
    End Sub

    <Fact>
    Public Sub LoopOfZero_SkipsAnEmptyBodyOrOneStartingWithAMacro()
        Assert.Equal("ab2c", Parse("a{%LOOP k 0()}b{%LEN(xy)}c"))
        Assert.Equal("ab", Parse("a{%LOOP k 0({%LEN(x)}y)}b"))
    End Sub

    <Fact>
    Public Sub LoopOfANegativeCount_SkipsItsBody()
        Assert.Equal("ab", Parse("a{%LOOP k {%CALC(0-1)}(x)}b"))
    End Sub

    <Fact>
    Public Sub TryCatch_RunsCatchTextKeepingEscapedComma()
        Assert.Equal("caught,ok", Parse("{%TRY_CATCH({%RAISE_ERROR(x)},caught|,ok)}"))
        Assert.Equal("12", Parse("{%TRY_CATCH({%LOOP k 2([L_IDX(k)])})}"))
        Assert.Equal("a,b", Parse("{%TRY_CATCH({%REPLACE(a-b,-,|,)})}"))
    End Sub

    <Fact>
    Public Sub StringAndMathMacros()
        Assert.Equal("7", Parse("{%CALC(1+2*3)}"))
        Assert.Equal("a+b", Parse("{%REPLACE(a-b,-,+)}"))
        Assert.Equal("ABC", Parse("{%STR_CONV(abc,1)}"))
        Assert.Equal("A1ガ", Parse("{%STR_CONV_ZEN_HAN(Ａ１ｶﾞ)}"))
        Assert.Equal("百二十三", Parse("{%STR_CONV_SUJI_TO_KANSUJI(123)}"))
        Assert.Equal("2024", Parse("{%STR_CONV_KANSUJI_TO_SUJI(二千二十四)}"))
        Assert.Equal("a dog", Parse("{%SET_USER_DATA(map,cat,dog)}{%STR_CONV_BY_USER_DATA(a cat,map)}"))
        Assert.Equal("い  ab", Parse("{%MIDB(あいう,3,3)} {%MIDB(aあ,2,1)} {%LEFTB(abあ,3)}"))
        Assert.Equal("0.07 0.57 2.01 1.15", Parse("{%ROUND_UP(0.07,2)} {%ROUND_DOWN(0.57,2)} {%ROUND_DOWN(2.01,2)} {%ROUND_DOWN(1.15,2)}"))
        Assert.Equal("0.5 0.5", Parse("{%ROUND_UP(0.5,10)} {%ROUND_DOWN(0.5,10)}"))
        Assert.Contains("エンコーディングに使用できない値", Assert.ThrowsAny(Of Exception)(Function() Parse("{%LOAD_MACRO(" & GetType(MacroTests).Assembly.Location & ",BOGUS)}")).Message)
    End Sub

    <Fact>
    Public Sub WriteFile_IsReadBackByReadFile()
        Dim file As String = TempFile(".txt")
        Dim result As String = Parse("{%ADD_USER_DATA(lines,one)}{%ADD_USER_DATA(lines,two)}{%WRITE_FILE(" & file & ",lines,UTF-8)}" &
                                     "{%READ_FILE(" & file & ",back,UTF-8,LINE)}{%GET_USER_DATA(back,2)}")
        Assert.EndsWith("two", result)
        Assert.Equal({"one", "two"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub WriteCsvFile_IsReadBackByReadCsvFile()
        Dim file As String = TempFile(".csv")
        Dim result As String = Parse("{%SET_USER_DATA(t,1,1,a)}{%SET_USER_DATA(t,1,2,b|,c)}{%WRITE_CSV_FILE(" & file & ",t,UTF-8)}" &
                                     "{%READ_CSV_FILE(" & file & ",u,UTF-8,0,1,0,番号)}{%GET_USER_DATA(u,1,2)}")
        Assert.Equal({"a,""b,c"""}, IO.File.ReadAllLines(file))
        Assert.EndsWith("b,c", result)
        ' 改行だけを含む値も囲まれ、読み戻しで 1 レコードのまま
        Dim lf As String = Parse("{%SET_USER_DATA(t,1,1,a" & vbLf & "b)}{%SET_USER_DATA(t,1,2,c)}{%WRITE_CSV_FILE(" & file & ",t,UTF-8)}" &
                                 "{%READ_CSV_FILE(" & file & ",w,UTF-8,0,1,0,番号)}{%GET_USER_DATA(w,1,1)}:{%GET_USER_DATA(w,1,2)}")
        Assert.EndsWith(":c", lf)
    End Sub

    <Fact>
    Public Sub ExcelMacros_RoundTripACellInARealBookInABatch()
        Dim file As String = TempFile(".xlsx")
        Using book As New XLWorkbook()
            book.AddWorksheet("Sheet1")
            book.SaveAs(file)
        End Using
        Dim tree As New TreeDBClass(TempFile(".db"), 65536)
        tree.CreateThread("Home").CreateThread("BatchList")
        Dim macro As String = "{%EXCEL_OPEN_BOOK(" & file & ")}{%EXCEL_SET_CELL_VALUES(Sheet1,B2,42)}" &
                              "{%EXCEL_GET_CELL_VALUES(Sheet1,B2,そのまま,v)}{%EXCEL_SET_CELL_VALUES(Sheet1,C2,{%GET_USER_DATA(v,1,1)}0)}{%EXCEL_CLOSE_BOOK()}"
        Call New ConfigManagerClass(tree).ImportBatch("{""version"":""1.0"",""tree"":{""text"":""Excel"",""tag"":""BatchType"",""children"":[" &
                                                      "{""text"":""m"",""tag"":""MacroType"",""controls"":{""txtMacroSource"":""" & macro & """}}]}}", False)
        Using exec As New AppExecClass("Excel", "", New MessageControlClass(), TempFile(".db"), tree, New AppIniFileClass(), True, "")
            exec.Exec()
        End Using
        Using book As New XLWorkbook(file)
            Assert.Equal(42.0, book.Worksheet("Sheet1").Cell("B2").GetDouble())
            Assert.Equal(420.0, book.Worksheet("Sheet1").Cell("C2").GetDouble())
        End Using
    End Sub

    ''' <summary>設定ツリーにマクロ一つのバッチを取り込み、AppExecClass で実行する</summary>
    Private Shared Sub RunBatch(tree As TreeDBClass, macro As String)
        tree.CreateThread("Home").CreateThread("BatchList")
        Call New ConfigManagerClass(tree).ImportBatch("{""version"":""1.0"",""tree"":{""text"":""B"",""tag"":""BatchType"",""children"":[" &
                                                      "{""text"":""m"",""tag"":""MacroType"",""controls"":{""txtMacroSource"":""" & macro & """}}]}}", False)
        Using exec As New AppExecClass("B", "", New MessageControlClass(), TempFile(".db"), tree, New AppIniFileClass(), True, "")
            exec.Exec()
        End Using
    End Sub

    ''' <summary>stubs/ の代役サーバーを空きポートで起動し、"listening" を待つ</summary>
    Private Shared Function StartStub(exe As String, ByRef port As Integer, ParamArray args() As String) As Process
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ " & port & " " & String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Dim p As Process = Process.Start(info)
        Assert.StartsWith("listening", p.StandardOutput.ReadLine())
        Return p
    End Function

    <Fact>
    Public Sub DateMacros()
        Dim wareki As String = TempFile(".ini")
        IO.File.WriteAllText(wareki, "2019/05/01,令和,R" & vbCrLf & "1989/01/08,平成,H" & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
        Assert.Equal("2024/02/29", Parse("{%DATE_ADD(2024/01/31,yyyy/MM/dd,+1M)}"))
        Assert.Equal("1.5 False", Parse("{%DATE_DIFF(2024/01/02 12:00,2024/01/01,d)} {%IS_DATE(2024/02/30)}"))
        Assert.Equal("2024/01/09", Parse("{%SET_USER_DATA(hol,2024/1/8,x)}{%SET_USER_DATA(wk,土,x)}{%SET_USER_DATA(wk,日,x)}{%BUSINESS_DATE(2024/01/05,1,hol,wk)}"))
        Assert.Equal("令和6", Parse("{%CALENDAR_JP(2024/05/01,j," & wareki & ")}{%GET_USER_DATA(j,元号)}{%GET_USER_DATA(j,年)}"))
        Dim out As String = TempFile(".txt")
        Parse("{%COMMAND(/usr/bin/mono," & CommandRun("{%CALENDAR_JP(1989/01/07,j)}{%CALENDAR_JP(1912/07/29,k)}{%ADD_USER_DATA(o,{%GET_USER_DATA(j,元号)}{%GET_USER_DATA(j,年)} " &
                                                     "{%GET_USER_DATA(k,元号)}{%GET_USER_DATA(k,年)})}{%WRITE_FILE(" & out & ",o,UTF-8)}") & ")}")
        Assert.Equal({"昭和64 明治45"}, IO.File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub FileAndFolderMacros()
        Dim folder As String = TempFile(""), source As String = TempFile(".txt")
        IO.File.WriteAllText(source, "12345")
        Assert.Equal("True True 5 False True", Parse("{%NULL({%CREATE_FOLDER(" & folder & "/a)})}{%IS_FOLDER_EMPTY(" & folder & "/a)} " &
            "{%NULL({%COPY_FILE(" & source & "," & folder & "/a/x.txt)})}{%EXISTS_FILE(" & folder & "/a/x.txt)} {%GET_FILE_SIZE(" & folder & "/a/x.txt)} " &
            "{%NULL({%MOVE_FILE(" & folder & "/a/x.txt," & folder & "/y.txt)})}{%EXISTS_FILE(" & folder & "/a/x.txt)} {%EXISTS_FILE(" & folder & "/y.txt)}"))
        Assert.Equal("2020/01/02 03:04:05", Parse("{%CHANGE_LAST_WRITE_TIME(" & folder & "/y.txt,2020/01/02 03:04:05)}{%GET_LAST_WRITE_TIME(" & folder & "/y.txt)}"))
        Parse("{%DELETE_FILE(" & folder & "/y.txt)}{%DELETE_FOLDER(" & folder & "/a)}{%DELETE_FOLDER(" & folder & ")}")
        Assert.False(Directory.Exists(folder))
    End Sub

    <Fact>
    Public Sub UserDataMacros_SortSaveAndLoad()
        Dim file As String = TempFile(".txt")
        Assert.Equal("2 a10", Parse("{%SET_USER_DATA(s,b,2)}{%SET_USER_DATA(s,a,10)}{%GET_USER_DATA_COUNT(s)} " &
                                   "{%SORT_USER_DATA(s,asc,key,natural)}{%GET_USER_DATA_KEY_BY_NUMBER(s,1)}{%GET_USER_DATA_BY_NUMBER(s,1)}"))
        Assert.Equal("False 1 2", Parse("{%SET_USER_DATA(s,a,1)}{%SET_USER_DATA(s,b,c,2)}{%NULL({%SAVE_USER_DATA(" & file & ",s,UTF-8)})}{%DELETE_USER_DATA(s)}" &
                                        "{%EXISTS_USER_DATA(s)} {%NULL({%LOAD_USER_DATA(" & file & ",s,,UTF-8)})}{%GET_USER_DATA(s,a)} {%GET_USER_DATA(s,b,c)}"))
    End Sub

    <Fact>
    Public Sub SequenceNumberMacros_CountUpAndReset()
        ModuleMain.gConfig = New TreeDBClass(TempFile(".db"), 65536)
        Assert.Equal("TrueTrue 1 2 2 1 TrueFalse", Parse("{%CREATE_SEQ_NO_SETTING(n)}{%EXISTS_SEQ_NO_SETTING(n)} {%GET_SEQ_NO_AND_COUNT_UP(n)} {%GET_SEQ_NO_AND_COUNT_UP(n)} " &
                                                 "{%GET_LAST_SEQ_NO(n)} {%RESET_SEQ_NO(n)}{%GET_SEQ_NO_AND_COUNT_UP(n)} {%DELETE_SEQ_NO_SETTING(n)}{%EXISTS_SEQ_NO_SETTING(n)}"))
    End Sub

    <Fact>
    Public Sub LockMacros_SecondLockWaitsAndFails()
        Dim file As String = TempFile(".lock")
        Assert.Equal("True False True", Parse("{%LOCK(" & file & ",1)} {%LOCK(" & file & ",1)} {%UNLOCK(" & file & ")}{%LOCK(" & file & ",1)}{%UNLOCK(" & file & ")}"))
    End Sub

    <Fact>
    Public Sub FolderNameMacros_SplitTheSystemsSeparator()
        Dim folder As String = TempFile(""), out As String = TempFile(".txt")
        Directory.CreateDirectory(folder & "/x")
        IO.File.WriteAllText(folder & "/x/c.txt", "c")
        Assert.Equal("x tmp", Parse("{%GET_FOLDER_NAME(\tmp\x\c.txt)} {%GET_FOLDER_NAME(\tmp\x\c.txt,2)}"))
        StepTests.RunBatch(TempFile(".db"), StepTests.Node("SearchFileType", "s", "'livSearchFileFolderList':[{'Folder':'" & StepTests.Bs(folder & "/x") & "','File':'*.txt','UnderFolder':'しない'}]",
            StepTests.Node("LoopFileType", "l", "'cboLoopTarget':'s'", StepTests.Node("MacroType", "m", "'txtMacroSource':'{%ADD_USER_DATA(o,{%GET(FolderName)} {%GET(FolderName,2)})}{%WRITE_FILE(" & out & ",o,UTF-8)}'"))))
        Assert.Equal({"x " & Path.GetFileName(folder)}, IO.File.ReadAllLines(out))
    End Sub

    ''' <summary>マクロ一つのバッチを設定ファイルに取り込み、それを 001 のコマンドで実行する引数（COMMAND で mono に渡す）を返す</summary>
    Private Shared Function CommandRun(macro As String) As String
        Dim db As String = CommandTests.CreateSettings(TempFile(".db"))
        Dim tree As New TreeDBClass(db, 65536)
        Call New ConfigManagerClass(tree).ImportBatch("{""version"":""1.0"",""tree"":" & StepTests.Node("BatchType", "B", "", StepTests.Node("MacroType", "m", "'txtMacroSource':'" & macro & "'")) & "}", False)
        tree.Disconnect()
        Return """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eDocArrangement2Command.exe") & """ -db " & db & " -p B"
    End Function

    <Fact>
    Public Sub LockMacro_HoldsAgainstAnotherProgram()
        Dim file As String = TempFile(".lock"), out As String = TempFile(".txt")
        Parse("{%LOCK(" & file & ",1)}{%COMMAND(/usr/bin/mono," & CommandRun("{%ADD_USER_DATA(o,{%LOCK(" & file & ",1)})}{%WRITE_FILE(" & out & ",o,UTF-8)}") & ")}{%UNLOCK(" & file & ")}")
        Assert.Equal({"False"}, IO.File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub ProcessMacros()
        Assert.Equal(Process.GetCurrentProcess().Id.ToString() & " 3", Parse("{%GET_PROCESS_ID()} {%COMMAND(/bin/sh,-c ""exit 3"")}"))
    End Sub

    <Fact>
    Public Sub WindowMacros_AreSkippedInServiceMode()
        Assert.Equal("", Parse("{%MSGBOX(hi)}{%INPUTBOX(hi)}{%SET_CLIPBOARD_TEXT(abc)}{%GET_CLIPBOARD_TEXT()}", True))
    End Sub

    <Fact>
    Public Sub SendMail_ReachesTheSmtpStandInWithCramMd5()
        Dim mails As String = TempFile(""), port As Integer
        Using server As Process = StartStub("SmtpServer.exe", port, mails, "user", "secret")
            Try
                Dim tree As New TreeDBClass(TempFile(".db"), 65536)
                Dim setting As TreeDBClass = tree.CreateThread("Home").CreateThread("MailServerList").CreateThread("1")
                setting.AddData("local", "Text")
                With setting.CreateThread("MailServerType")
                    .CreateThread("txtMailServerSmtpPort").AddData(port.ToString(), "Text")
                    .CreateThread("cboMailServerSecureType").AddData("", "SelectedValue")
                    .CreateThread("txtMailServerSmtpServer").AddData("127.0.0.1", "Text")
                    .CreateThread("chkMailServerSmtpAuth").AddData("True", "Checked")
                    .CreateThread("cboMailServerSmtpAuthMode").AddData("CramMd5", "SelectedValue")
                    .CreateThread("txtMailServerSmtpAuthUser").AddData("user", "Text")
                    .CreateThread("txtMailServerSmtpAuthPassword").AddData(CryptRc4Class.CryptString("secret", MacroMethod_SendMail.SMTP_PASS), "Text")
                End With
                RunBatch(tree, "{%SET_USER_DATA(to,1,b@example.com)}{%SEND_MAIL(local,to,a@example.com,,,Hello,Body text)}")
                Dim mail As String = IO.File.ReadAllText(Path.Combine(mails, "1.eml"))
                Assert.Contains("X-Envelope-To: <b@example.com>", mail)
                Assert.Contains("Subject: Hello", mail)
            Finally
                server.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DownloadMacros_FetchFromALocalListener()
        Dim listener As New Net.HttpListener(), port As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start() : port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port : probe.Stop()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim serve = Task.Run(Sub()
                                 For i As Integer = 1 To 2
                                     Dim context As Net.HttpListenerContext = listener.GetContext()
                                     Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes("本文" & context.Request.Url.AbsolutePath)
                                     context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                     context.Response.Close()
                                 Next
                             End Sub)
        Dim file As String = TempFile(".txt")
        Assert.Equal("0本文/a 0", Parse("{%DOWNLOAD_DATA(http://127.0.0.1:" & port & "/a,UTF8,d)}{%GET_USER_DATA(d,Data)} {%DOWNLOAD_FILE(http://127.0.0.1:" & port & "/b," & file & ",f)}"))
        Assert.Equal("本文/b", IO.File.ReadAllText(file))
        serve.Wait(5000)
        listener.Close()
    End Sub

    <Fact>
    Public Sub AiMacros_AnswerFromTheImageSentToTheStandIn()
        Dim config As String = TempFile(""), image As String = TempFile(".png"), port As Integer
        Using bitmap As New Drawing.Bitmap(4, 3)
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bitmap)
                g.Clear(Drawing.Color.FromArgb(200, 10, 10))
            End Using
            bitmap.Save(image, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim oldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Using server As Process = StartStub("AiServer.exe", port, TempFile(""), "k1")
            Try
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
                Directory.CreateDirectory(Path.Combine(config, "BelvoRo", "eDocAIServer"))
                Dim settings As New TreeDBClass(Path.Combine(config, "BelvoRo", "eDocAIServer", "eDocAIServer.db"), 65536)
                With settings.CreateThread("Client")
                    .AddData("127.0.0.1", "host")
                    .AddData(port.ToString(), "port")
                    .AddData("k1", "api_key")
                End With
                settings.Disconnect()
                Assert.Equal("ok ok 4x3 #c80a0a dark", Parse("{%AI_HEALTH()} {%AI_ANALYZE_IMAGE(" & image & ",p,r)} {%GET_USER_DATA(r,width)}x{%GET_USER_DATA(r,height)} " &
                                                          "{%GET_USER_DATA(r,mean_color)} {%GET_USER_DATA(r,brightness)}"))
                Assert.Equal("ok 24 32", Parse("{%SET_USER_DATA(l,1," & image & ")}{%SET_USER_DATA(l,2," & image & ")}{%AI_ANALYZE_IMAGES(l,p,t,together)} " &
                                               "{%GET_USER_DATA(t,total_pixels)} {%LEN({%AI_ANALYZE_IMAGES_ASYNC(l,p,t,e,client,each)})}"))
            Finally
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", oldConfig)
                server.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>PNG から DocuWorks 代役で文書を作る</summary>
    Private Shared Function MakeXdw() As String
        Dim image As String = TempFile(".png"), xdw As String = TempFile(".xdw")
        Using bitmap As New Drawing.Bitmap(400, 200)
            bitmap.SetResolution(100, 100)
            bitmap.Save(image, Drawing.Imaging.ImageFormat.Png)
        End Using
        BelvoRo.DocuWorks.CreateDocumentFromImageFile(image, xdw, Nothing)
        Return xdw
    End Function

    <Fact>
    Public Sub DwMacros_PastedTextAnnotationIsSavedAndReadBack()
        Dim xdw As String = MakeXdw()
        Assert.Equal("True 1", Parse("{%DW_OPEN(d," & xdw & ")}{%SET_USER_DATA(t,XDW_APO_TEXT_WITH_PHRASE,Hello)}" &
                                     "{%IF({%LEN({%DW_PASTE_TEXT_ANNOTATION(#page,d,1,t)})}>0,True,False)}{%DW_CLOSE(d)} " &
                                     "{%DW_OPEN(e," & xdw & ")}{%DW_PAGE_INFO(#page,e,1,i)}{%GET_USER_DATA(i,Annotations)}{%DW_CLOSE(e)}"))
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(xdw)
        Assert.Equal("Hello", doc.Pages(1).Annotations.First().Attributes.Text.Value)
        doc.Close()
    End Sub

    <Fact>
    Public Sub DwOpen_Extract_GivesABindersDocumentsAndADocumentsOriginalData()
        Dim xdw As String = MakeXdw(), png As String = TempFile(".png"), orig As String = TempFile(".xdw"), xbd As String = TempFile(".xbd")
        Using bitmap As New Drawing.Bitmap(40, 20)
            bitmap.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        BelvoRo.DocuWorks.CreateDocumentFromAppFileAsync(png, orig, True, New BelvoRo.DocuWorksAPI.XDW_BEGIN_CREATE_OPTION()).Dispose()
        Assert.Equal("バインダー True ドキュメント True", Parse("{%ADD_USER_DATA(l," & xdw & ")}{%DW_CREATE_BINDER(" & xbd & ",A4縦,青,l)}{%SET_USER_DATA(o,Extract,する)}" &
            "{%DW_OPEN(b," & xbd & ",o)}{%DW_DOCUMENT_INFO(b,i)}{%GET_USER_DATA(i,DocType)} {%EXISTS_FILE({%DW_GET_TEMP_FOLDER_FOR_EXTRACTION(b)}/001_" & Path.GetFileName(xdw) & ")}{%DW_CLOSE(b)} " &
            "{%DW_OPEN(d," & orig & ",o)}{%DW_DOCUMENT_INFO(d,j)}{%GET_USER_DATA(j,DocType)} {%EXISTS_FILE({%DW_GET_TEMP_FOLDER_FOR_EXTRACTION(d)}/001_" & Path.GetFileName(png) & ")}{%DW_CLOSE(d)}"))
    End Sub

    <Fact>
    Public Sub DwPasteBitmapAnnotation_AtThePagesDpi_SizesTheImageByThePage()
        Dim xdw As String = MakeXdw(), png As String = TempFile(".png")
        Using bitmap As New Drawing.Bitmap(40, 20)
            bitmap.SetResolution(50, 50)
            bitmap.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        Parse("{%DW_OPEN(d," & xdw & ")}{%SET_USER_DATA(b,ImagePath," & png & ")}{%SET_USER_DATA(b,ImageDpiHandling,ページのdpiにあわせる)}{%DW_PASTE_BITMAP_ANNOTATION(#page,d,1,b)}{%DW_CLOSE(d)}")
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(xdw)
        Assert.Equal(Math.Round(40 * 2540 / doc.Pages(1).Info.HorRes.Value), doc.Pages(1).Annotations.First().Info.Width.Value)
        doc.Close()
    End Sub

    <Fact>
    Public Sub DwPageColorInfo_TakesTheDepthOfA1BitG4TiffAndAGreyPng()
        ' 16 x 8 pixels: a 1-bit G4 TIFF and an 8-bit grey PNG (colour type 0)
        Dim result As String = ""
        For Each image In {Tuple.Create(".tif", "SUkqABAAAADLj/8cAEAEABAAAAEDAAEAAAAQAAAAAQEDAAEAAAAIAAAAAgEDAAEAAAABAAAAAwEDAAEAAAAEAAAABgEDAAEAAAAAAAAACgEDAAEAAAABAAAAEQEEAAEAAAAIAAAAEgEDAAEAAAABAAAAFQEDAAEAAAABAAAAFgEDAAEAAAAIAAAAFwEEAAEAAAAHAAAAGgEFAAEAAADWAAAAGwEFAAEAAADeAAAAHAEDAAEAAAABAAAAKAEDAAEAAAACAAAAKQEDAAIAAAAAAAEAAAAAAGQAAAABAAAAZAAAAAEAAAA="),
                          Tuple.Create(".png", "iVBORw0KGgoAAAANSUhEUgAAABAAAAAICAAAAADVHSBLAAAAGklEQVQI12NgQAOMKmgCLBgCqpSrYPyPJgAAVooB8IfFCuwAAAAASUVORK5CYII=")}
            Dim file As String = TempFile(image.Item1), xdw As String = TempFile(".xdw")
            IO.File.WriteAllBytes(file, Convert.FromBase64String(image.Item2))
            BelvoRo.DocuWorks.CreateDocumentFromImageFile(file, xdw, Nothing)
            result &= Parse("{%DW_OPEN(d," & xdw & ")}{%DW_PAGE_COLOR_INFO(#page,d,1,c)}{%GET_USER_DATA(c,Color)}/{%GET_USER_DATA(c,ImageDepth)} {%DW_CLOSE(d)}")
        Next
        Assert.Equal("白黒/1 グレー/8 ", result)
    End Sub

    <Fact>
    Public Sub PdfMacros_SetAttributeIsSavedAndReadBackInABatch()
        Dim xdw As String = MakeXdw(), pdf As String = TempFile(".pdf"), out As String = TempFile(".txt")
        Parse("{%DW_OPEN(d," & xdw & ")}{%DW_OUTPUT_PDF_IMAGE(#page,d," & pdf & ",100,Color,1,,NORMAL)}{%DW_CLOSE(d)}")
        RunBatch(New TreeDBClass(TempFile(".db"), 65536), "{%NULL({%PDF_OPEN(" & pdf & ")})}{%PDF_SET_DOCUMENT_ATTRIBUTE(Title,Hello)}{%PDF_CLOSE()}" &
                 "{%NULL({%PDF_OPEN(" & pdf & ")})}{%PDF_GET_DOCUMENT_INFO(i)}{%ADD_USER_DATA(o,{%GET_USER_DATA(i,Pages)} {%PDF_GET_DOCUMENT_ATTRIBUTE(Title)})}" &
                 "{%PDF_CLOSE()}{%WRITE_FILE(" & out & ",o,UTF-8)}")
        Assert.Equal({"1 Hello"}, IO.File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub PrintMacros_PrintToTheCupsPdfQueue_MissingPrinterIsReportedAndOtherFilesRefused()
        ' The CUPS queue "PDF" (cups-pdf) that .ci/run adds writes each job as a PDF into ~/PDF.
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), start As Date = Date.Now.AddSeconds(-1)
        Assert.Equal("True", Parse("{%PRINTER_IS_ENABLED(PDF)}"))
        Parse("{%PRINT_DOCUMENT(" & MakeXdw() & ",PDF)}")
        Dim printed As Func(Of Boolean) = Function() Directory.Exists(folder) AndAlso Directory.GetFiles(folder, "*.pdf").Any(Function(f) File.GetLastWriteTime(f) >= start)
        For i As Integer = 1 To 120
            If printed() Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.True(printed(), "no PDF from the print job in " & folder)
        Assert.Equal("False", Parse("{%PRINTER_IS_ENABLED(No Such Printer)}"))
        Dim console As New StringWriter(), old As TextWriter = System.Console.Out
        System.Console.SetOut(console)
        Try
            Assert.Equal("", Parse("{%PRINT_DOCUMENT(" & MakeXdw() & ",No Such Printer)}"))
        Finally
            System.Console.SetOut(old)
        End Try
        Assert.Contains("エラー: プリンターが見つかりません。 No Such Printer", console.ToString())
        Assert.Equal("refused refused", Parse("{%TRY_CATCH({%PRINT_DOCUMENT(" & TempFile(".txt") & ")},refused)} {%TRY_CATCH({%PRINT_DOCUMENT(" & TempFile(".pdf") & ")},refused)}"))
    End Sub

    ''' <summary>
    ''' 別のプログラムの X ウィンドウ（題名 title、netWmPid なら _NET_WM_PID 付き）を python3 と libX11 で開く。押されたキーの文字を
    ''' 標準出力に書き、Enter で改行して終わる（15 秒で終わる）。
    ''' </summary>
    Friend Shared Function XWindow(title As String, Optional netWmPid As Boolean = True) As Process
        Dim script As String = TempFile(".py")
        File.WriteAllText(script, String.Join(vbLf,
            "import ctypes as c, os, signal, sys",
            "signal.alarm(15)",
            "x = c.CDLL('libX11.so.6'); V, U = c.c_void_p, c.c_ulong",
            "x.XOpenDisplay.restype = V; x.XDefaultRootWindow.restype = U; x.XCreateSimpleWindow.restype = U; x.XInternAtom.restype = U",
            "x.XDefaultRootWindow.argtypes = [V]; x.XCreateSimpleWindow.argtypes = [V, U, c.c_int, c.c_int, c.c_uint, c.c_uint, c.c_uint, U, U]",
            "x.XStoreName.argtypes = [V, U, c.c_char_p]; x.XInternAtom.argtypes = [V, c.c_char_p, c.c_int]",
            "x.XChangeProperty.argtypes = [V, U, U, U, c.c_int, c.c_int, V, c.c_int]; x.XSelectInput.argtypes = [V, U, c.c_long]",
            "x.XMapWindow.argtypes = [V, U]; x.XSync.argtypes = [V, c.c_int]; x.XNextEvent.argtypes = [V, V]; x.XLookupString.argtypes = [V, V, c.c_int, V, V]",
            "d = x.XOpenDisplay(None); w = x.XCreateSimpleWindow(d, x.XDefaultRootWindow(d), 0, 0, 100, 100, 0, 0, 0)",
            "x.XStoreName(d, w, sys.argv[1].encode()); pid = c.c_long(os.getpid())",
            "if sys.argv[2] == 'True': x.XChangeProperty(d, w, x.XInternAtom(d, b'_NET_WM_PID', 0), 6, 32, 0, c.byref(pid), 1)",
            "x.XSelectInput(d, w, 1); x.XMapWindow(d, w); x.XSync(d, 0); print('ready', flush=True)",
            "e = c.create_string_buffer(192); b = c.create_string_buffer(8)",
            "while True:",
            "    x.XNextEvent(d, e)",
            "    n = x.XLookupString(e, b, 8, None, None) if c.cast(e, c.POINTER(c.c_int))[0] == 2 else 0",
            "    k = b.raw[:n].decode()",
            "    if k == '\r': break",
            "    print(k, end='', flush=True)",
            "print(flush=True)"))
        Dim p As Process = Process.Start(New ProcessStartInfo("python3", """" & script & """ " & title & " " & netWmPid) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.Equal("ready", p.StandardOutput.ReadLine())
        Return p
    End Function

    ''' <summary>SET_FOREGROUND_WINDOW は別のプログラムのウィンドウを題名で前面に出し、SEND_KEYS はそこへキーを打つ（X の画面が要る）</summary>
    <Fact>
    Public Sub SetForegroundWindowAndSendKeys_ReachAnotherProgramsWindow()
        Using other As Process = XWindow("other78")
            Assert.Equal("True", Parse("{%SET_FOREGROUND_WINDOW(other78)}"))
            Parse("{%SEND_KEYS(hi78{ENTER})}")
            Assert.Equal("hi78", other.StandardOutput.ReadLine())
        End Using
    End Sub

End Class
