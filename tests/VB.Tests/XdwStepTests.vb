Imports System.Drawing
Imports eDocArrangement2Lib

''' <summary>
''' DocuWorks・PDF・QR・OCR の各処理を、設定ファイルに取り込んだバッチとして AppExecClass で実行する
''' （Command プログラムと同じく、ファイルリストに入力ファイルを入れてから Exec(True)）。
''' </summary>
<Collection("Programs")>
Public Class XdwStepTests

    Private ReadOnly mHome As String = Path.Combine(Path.GetTempPath(), "xdwtests_" & Guid.NewGuid().ToString("N"))

    Private Function Folder(name As String) As String
        Dim f As String = Path.Combine(mHome, name)
        Directory.CreateDirectory(f)
        Return f
    End Function

    ''' <summary>文字を書いた白い画像を作る。</summary>
    Private Function MakeImage(name As String, text As String) As String
        Dim file As String = Path.Combine(Folder("in"), name)
        Using bmp As New Bitmap(800, 300), g As Graphics = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 60)
            bmp.SetResolution(200, 200)
            g.Clear(Color.White)
            g.DrawString(text, f, Brushes.Black, 20, 80)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>JSON の文字列値。パスは円記号区切りにする。</summary>
    Private Shared Function Q(value As String) As String
        Return """" & value.Replace("/", "\").Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    ''' <summary>手順 (名前, Tag, {コントロール名, 値, ...}) の JSON。</summary>
    Private Shared Function StepJson(name As String, tag As String, controls As String(), ParamArray children As String()) As String
        Dim c As New List(Of String)
        For i As Integer = 0 To controls.Length - 1 Step 2
            c.Add("""" & controls(i) & """:" & Q(controls(i + 1)))
        Next
        Return "{""text"":""" & name & """,""tag"":""" & tag & """,""controls"":{" & String.Join(",", c) & "}" &
               If(children.Length = 0, "", ",""children"":[" & String.Join(",", children) & "]") & "}"
    End Function

    ''' <summary>手順をバッチとして設定ファイルに取り込み、files をファイルリストに入れて実行する。</summary>
    Private Sub RunBatch(files As String(), ParamArray steps As String())
        Dim tree As New TreeDBClass(CommandTests.CreateSettings(Path.Combine(mHome, "settings.db")), 65536)
        Call New ConfigManagerClass(tree).ImportBatch("{""version"":""1.0"",""tree"":{""text"":""B"",""tag"":""BatchType"",""children"":[" & String.Join(",", steps) & "]}}", False)
        Dim listDb As String = Path.Combine(Folder("list"), "x_FileList.db")
        Dim fileList As New AppFileListClass(listDb)
        For Each file As String In files
            fileList.AddFileList("InputFileList", Path.GetDirectoryName(file), Path.GetFileName(file), Nothing)
        Next
        fileList.DisConnect()
        Using exec As New AppExecClass("B", "", New MessageControlClass(), listDb, tree, New AppIniFileClass(), True, "")
            exec.Exec(True)
        End Using
        tree.Disconnect()
    End Sub

    <Fact>
    Public Sub ConvertXdw_OfTwoImages_ThenConvertPdf_GivesTwoPagePdf()
        Dim files As String() = {MakeImage("a.png", "One"), MakeImage("b.png", "Two")}
        Dim xdw As String = Folder("xdw"), pdf As String = Folder("pdf")
        RunBatch(files, StepJson("loop", "LoopFileType", {"cboLoopFileGroup", "Folder"},
                     StepJson("toXdw", "ConvertXdwType", {"cboConvertXdwTargetFile", "GroupFiles", "txtConvertXdwToFolder", xdw, "chkConvertXdwRename", "False"}),
                     StepJson("toPdf", "ConvertPdfType", {"cboConvertPdfTargetFile", "FileName", "txtConvertPdfTargetFile", Path.Combine(xdw, "a.xdw"), "txtConvertPdfToFolder", pdf})))
        Assert.True(File.Exists(Path.Combine(xdw, "a.xdw")))
        Dim pdfText As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(pdf, "a.pdf")))
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(pdfText, "/Type\s*/Page\b").Count)
    End Sub

End Class
