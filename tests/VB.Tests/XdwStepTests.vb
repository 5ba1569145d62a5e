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

    ''' <summary>文字を書いた白い画像 (BMP、既定 800 x 300 ピクセル) を作る。</summary>
    Private Function MakeImage(name As String, text As String, Optional width As Integer = 800, Optional height As Integer = 300) As String
        Dim file As String = Path.Combine(Folder("in"), name)
        Using bmp As New Bitmap(width, height), g As Graphics = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 60)
            bmp.SetResolution(200, 200)
            g.Clear(Color.White)
            g.DrawString(text, f, Brushes.Black, 20, 80)
            bmp.Save(file, Imaging.ImageFormat.Bmp)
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
        Dim msg As New MessageControlClass(), errors As New List(Of String)
        msg.RegisterObject("正常", "Console", Nothing)
        msg.RegisterObject("エラー", "Console", Nothing)
        AddHandler msg.eMessageOut, Sub(name, subName, text) If name <> "正常" Then errors.Add(text)
        Using exec As New AppExecClass("B", "", msg, listDb, tree, New AppIniFileClass(), True, "")
            exec.Exec(True)
        End Using
        tree.Disconnect()
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Fact>
    Public Sub ConvertXdw_OfTwoBitmaps_ThenConvertPdf_GivesTwoPagePdfOfTheirSizes_WhichConvertsBackToTwoPages()
        Dim files As String() = {MakeImage("a.bmp", "One"), MakeImage("b.bmp", "Two", 1433, 2023)}
        Dim xdw As String = Folder("xdw"), pdf As String = Folder("pdf")
        RunBatch(files, StepJson("loop", "LoopFileType", {"cboLoopFileGroup", "Folder"},
                     StepJson("toXdw", "ConvertXdwType", {"cboConvertXdwTargetFile", "GroupFiles", "txtConvertXdwToFolder", xdw, "chkConvertXdwRename", "False"}),
                     StepJson("toPdf", "ConvertPdfType", {"cboConvertPdfTargetFile", "FileName", "txtConvertPdfTargetFile", Path.Combine(xdw, "a.xdw"), "txtConvertPdfToFolder", pdf}),
                     StepJson("pdfToXdw", "ConvertXdwType", {"cboConvertXdwTargetFile", "FileName", "txtConvertXdwTargetFile", Path.Combine(pdf, "a.pdf"), "txtConvertXdwToFolder", pdf,
                                                            "chkConvertXdwRename", "False", "chkConvertXdwBeforePdfToImage", "True", "txtConvertXdwBeforePdfToImageDpi", "100"})))
        Assert.True(File.Exists(Path.Combine(xdw, "a.xdw")))
        Dim pdfText As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(pdf, "a.pdf")))
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(pdfText, "/Type\s*/Page\b").Count)
        ' 文書の頁は 200 dpi の 800 x 300 ピクセルを載せた A5 横と、1433 x 2023 ピクセルを載せた B5。PDF の頁もその大きさ (mm)
        Using pdfDoc As BelvoRo.Pdf2.PdfDocument = BelvoRo.Pdf2.PdfDocument.Open(Path.Combine(pdf, "a.pdf"), BelvoRo.Pdf2.PdfOpenMode.Read)
            Assert.Equal({210.0, 148.0, 182.0, 257.0}, pdfDoc.Pages.SelectMany(Function(p) {Math.Round(p.Width), Math.Round(p.Height)}))
        End Using
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(Path.Combine(pdf, "a.xdw"))
        Assert.Equal(2, doc.Pages.Count)
        doc.Close()
    End Sub

    <Fact>
    Public Sub ConvertPdf_OfABitmap_SizesPagesByItsResolutionOrTheGivenDpi_AndGivesBlackAndWhitePages()
        Dim file As String = Path.Combine(Folder("in"), "c.bmp"), pdf As String = Folder("pdf")
        Using bmp As New Bitmap(800, 300), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb(200, 60, 60))
            bmp.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        Dim toPdf = Function(name As String, controls As String()) StepJson(name, "ConvertPdfType", {"cboConvertPdfTargetFile", "FileName", "txtConvertPdfTargetFile", file, "txtConvertPdfToFolder", Folder(Path.Combine("pdf", name))}.Concat(controls).ToArray())
        RunBatch({file}, toPdf("near", {"cboConvertPdfSizePattern", "NearSizeFit"}),
                 toPdf("a4", {"cboConvertPdfDpi", "指定する", "txtConvertPdfDpi", "100", "cboConvertPdfSizePattern", "DefinitionSize", "cboConvertPdfSizeSelect", "A4"}),
                 toPdf("bw", {"cboConvertPdfSizePattern", "FIT", "cboConvertPdfCompress", "LOSSLESS", "cboConvertPdfColorReduction", "白黒"}),
                 toPdf("dither", {"cboConvertPdfSizePattern", "FIT", "cboConvertPdfCompress", "LOSSLESS", "cboConvertPdfColorReduction", "白黒高画質"}))
        ' 中央の行の画素: 白黒は黒だけ、白黒高画質は黒と白が混ざる (赤の明るさ 0.4)。灰色でない画素の数と明るさ
        Dim sizes As New List(Of Double), shades As New List(Of String)
        For Each name As String In {"near", "a4", "bw", "dither"}
            Using doc As BelvoRo.Pdf2.PdfDocument = BelvoRo.Pdf2.PdfDocument.Open(Path.Combine(pdf, name, "c.pdf"), BelvoRo.Pdf2.PdfOpenMode.Read),
                  page As New Bitmap(doc.Pages(0).Render(Folder(Path.Combine("render", name)), New BelvoRo.Pdf2.PdfRenderOptions With {.Dpi = 96}).Path)
                sizes.AddRange({Math.Round(doc.Pages(0).Width), Math.Round(doc.Pages(0).Height)})
                Dim row As Color() = Enumerable.Range(0, page.Width).Select(Function(x) page.GetPixel(x, page.Height \ 2)).ToArray()
                shades.Add($"{row.Count(Function(c) c.R <> c.G OrElse c.G <> c.B)} {Math.Round(row.Average(Function(c) c.R / 255.0), 1)}")
            End Using
        Next
        Assert.Equal({210.0, 148.0, 297.0, 210.0, 212.0, 79.0, 212.0, 79.0}, sizes)
        Assert.Equal({"0 0", "0 0.4"}, shades.Skip(2))
    End Sub

    <Fact>
    Public Sub PastedBarcodeAndQr_OutputPng_AndPdfOfOutputTiffPages_KeepTheirResolution()
        Dim png As String = Path.Combine(mHome, "p.png"), tif As String = Path.Combine(mHome, "t.tif"), pdf As String = Folder("pdf")
        RunBatch({MakeImage("a.bmp", "One"), MakeImage("b.bmp", "Two", 1433, 2023)}, StepJson("loop", "LoopFileType", {"cboLoopFileGroup", "Folder"},
            StepJson("toXdw", "ConvertXdwType", {"cboConvertXdwTargetFile", "GroupFiles", "txtConvertXdwToFolder", Folder("xdw"), "chkConvertXdwRename", "False"}),
            InXdw("doc", "ReadWrite", StepJson("qr", "PasteAnnoQrType", {"cboPasteAnnoQrOpenReference", "doc", "txtPasteAnnoQrPage", "1", "txtPasteAnnoQrText", "QR", "txtPasteAnnoQrCellSize", "3", "txtPasteAnnoQrDpi", "300"}),
                StepJson("mac", "MacroType", {"txtMacroSource", "{%SET_USER_DATA(bc,BarcodeType,CODE128)}{%SET_USER_DATA(bc,BarcodeData,ABC123)}{%SET_USER_DATA(bc,Width,40)}{%SET_USER_DATA(bc,Height,10)}" &
                    "{%DW_PASTE_BARCODE_ANNOTATION(#Page,doc,1,bc)}{%DW_OUTPUT_PNG_IMAGE(#Page,doc," & png & ",127,Color,1)}{%DW_OUTPUT_TIFF_IMAGE(#Page,doc," & tif & ",100,Color,1,2,NoCompress)}"})),
            StepJson("tifToPdf", "ConvertPdfType", {"cboConvertPdfTargetFile", "FileName", "txtConvertPdfTargetFile", tif, "txtConvertPdfToFolder", pdf, "cboConvertPdfSizePattern", "FIT"})))
        ' QR (セル 3 ピクセル) と 40 x 10 mm のバーコードは 300 dpi の大きさ (0.01 mm)
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(Path.Combine(mHome, "xdw", "a.xdw"))
        Assert.Equal({686, 686, 3996, 999}, doc.Pages(1).Annotations.SelectMany(Function(a) {a.Info.Width.Value, a.Info.Height.Value}))
        doc.Close()
        Using img As Image = Image.FromFile(png)
            Assert.Equal(127, CInt(img.HorizontalResolution))
        End Using
        Using pdfDoc As BelvoRo.Pdf2.PdfDocument = BelvoRo.Pdf2.PdfDocument.Open(Path.Combine(pdf, "t.pdf"), BelvoRo.Pdf2.PdfOpenMode.Read)
            Assert.Equal({210.0, 148.0, 182.0, 257.0}, pdfDoc.Pages.SelectMany(Function(p) {Math.Round(p.Width), Math.Round(p.Height)}))
        End Using
    End Sub

    ''' <summary>マクロ文を展開した値をユーザーデータに足してファイルに書き出す手順。</summary>
    Private Shared Function WriteOut(name As String, file As String, macro As String) As String
        Return StepJson(name, "MacroType", {"txtMacroSource", "{%ADD_USER_DATA(" & name & "," & macro & ")}{%WRITE_FILE(" & file & "," & name & ",UTF-8)}"})
    End Function

    ''' <summary>xdw\a.xdw を doc という名前で開き、手順を実行して閉じる。</summary>
    Private Function InXdw(doc As String, mode As String, ParamArray steps As String()) As String
        Return StepJson(doc, "OpenXdwType", {"txtOpenXdwInputFile", Path.Combine(mHome, "xdw", "a.xdw"), "cboOpenXdwOpenMode", mode, "cboOpenXdwOpenBinderSize", "3", "cboOpenXdwOpenBinderColor", "0"}, steps.Concat(
                        {StepJson("close" & doc, "CloseXdwType", {"cboCloseXdwOpenReference", doc, "cboCloseXdwSaveFile", If(mode = "ReadWrite", "Save", "NotSave")})}).ToArray())
    End Function

    ''' <summary>処理中のファイルを xdw フォルダーの文書にする手順。</summary>
    Private Function ToXdw() As String
        Return StepJson("toXdw", "ConvertXdwType", {"cboConvertXdwTargetFile", "FileName", "txtConvertXdwToFolder", Folder("xdw"), "chkConvertXdwRename", "False", "cboConvertXdwOverlap", "OverWrite"})
    End Function

    <Fact>
    Public Sub PastedAnnotations_AreSavedAndReadBackByGetAnnotationAndLoop()
        Dim out As String = Path.Combine(mHome, "out.txt"), text As String = Path.Combine(mHome, "text.txt")
        RunBatch({MakeImage("a.bmp", "One")}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadWrite", StepJson("pages", "LoopXdwPageType", {"cboLoopXdwPageOpenReference", "doc"},
                StepJson("text", "PasteAnnoTextType", {"cboPasteAnnoTextOpenReference", "doc", "txtPasteAnnoTextFormat", "Hello {%DW_GET(PageLoopCount)}", "txtPasteAnnoTextX", "10", "txtPasteAnnoTextY", "10", "cboPasteAnnoTextForeColor", "0", "cboPasteAnnoTextBackColor", "65793", "cboPasteAnnoTextDirection", "0", "txtPasteAnnoTextOrientation", "0", "txtPasteAnnoTextSpacing", "0", "txtPasteAnnoTextLineSpace", "1", "txtPasteAnnoTextTopMargin", "0", "txtPasteAnnoTextRightMargin", "0", "txtPasteAnnoTextBottomMargin", "0", "txtPasteAnnoTextLeftMargin", "0"}),
                StepJson("rect", "PasteAnnoRectType", {"cboPasteAnnoRectOpenReference", "doc", "txtPasteAnnoRectX", "20", "txtPasteAnnoRectY", "20", "txtPasteAnnoRectWidth", "30", "txtPasteAnnoRectHeight", "10", "chkPasteAnnoRectBorder", "True", "cboPasteAnnoRectBorderColor", "255", "txtPasteAnnoRectBorderWidth", "1"}),
                StepJson("line", "PasteAnnoStraightLineType", {"cboPasteAnnoStraightLineOpenReference", "doc", "txtPasteAnnoStraightLineX", "5", "txtPasteAnnoStraightLineY", "40", "txtPasteAnnoStraightLineHorVec", "50", "txtPasteAnnoStraightLineVerVec", "0", "txtPasteAnnoStraightLineBorderWidth", "1", "cboPasteAnnoStraightLineBorderColor", "0", "cboPasteAnnoStraightLineBorderType", "0", "cboPasteAnnoStraightLineArrowheadType", "0", "cboPasteAnnoStraightLineArrowheadStyle", "0"}),
                StepJson("image", "PasteAnnoImageType", {"cboPasteAnnoImageOpenReference", "doc", "txtPasteAnnoImageFile", MakeImage("stamp.bmp", "S"), "txtPasteAnnoImageX", "60", "txtPasteAnnoImageY", "5"})))),
            InXdw("doc2", "ReadOnly", StepJson("get", "XdwGetAnnotationType", {"cboXdwGetAnnotationOpenReference", "doc2", "txtXdwGetAnnotationPage", "1", "cboXdwGetAnnotationType", "ALL"},
                StepJson("each", "LoopXdwAnnotationType", {"cboLoopXdwAnnotationAnnotationReference", "get"},
                    WriteOut("types", out, "{%DW_GET(AnnotationLoopCount)}={%GET_USER_DATA(get,{%DW_GET(AnnotationLoopCount)},AnnotationType)}")),
                WriteOut("textOut", text, "{%GET_USER_DATA(get,1,Text)}"))))
        Assert.Equal({"1=テキスト", "2=矩形", "3=直線", "4=ビットマップ"}, File.ReadAllLines(out))
        Assert.Equal({"Hello 1"}, File.ReadAllLines(text))
    End Sub

    <Fact>
    Public Sub PastedQr_IsReadBackByDecodeQrAndDecodeQr2()
        Dim out As String = Path.Combine(mHome, "out.txt")
        ' A4 の頁に 2 つ: 速度優先も読み、最大検出個数 1 は 1 つ
        RunBatch({MakeImage("a.bmp", "One", 1654, 2339)}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadWrite", StepJson("qr", "PasteAnnoQrType", {"cboPasteAnnoQrOpenReference", "doc", "txtPasteAnnoQrPage", "1", "txtPasteAnnoQrText", "QR-123 テスト", "txtPasteAnnoQrX", "10", "txtPasteAnnoQrY", "5", "txtPasteAnnoQrCellSize", "4"}),
                StepJson("qr2", "PasteAnnoQrType", {"cboPasteAnnoQrOpenReference", "doc", "txtPasteAnnoQrPage", "1", "txtPasteAnnoQrText", "QR-456", "txtPasteAnnoQrX", "100", "txtPasteAnnoQrY", "150", "txtPasteAnnoQrCellSize", "4"})),
            InXdw("doc2", "ReadOnly", StepJson("dec2", "DecodeQr2Type", {"cboDecodeQr2OpenReference", "doc2", "txtDecodeQr2Page", "1", "cboDecodeQr2CharSet", "0", "cboDecodeQr2Mode", "SpeedPriority"}),
                StepJson("dec", "DecodeQrType", {"cboDecodeQrOpenReference", "doc2", "txtDecodeQrPage", "1", "cboDecodeCharSet", "0", "txtDecodeQrMaximunDetection", "1"}),
                WriteOut("result", out, "{%GET_USER_DATA(dec2,1,Data)};{%GET_USER_DATA(dec2,2,Data)};{%GET_USER_DATA(dec,1,Data)};{%EXISTS_USER_DATA(dec,2)}"))))
        Dim r As String() = File.ReadAllLines(out)(0).Split(";"c)
        Assert.Equal({"QR-123 テスト", "QR-456"}, r.Take(2).OrderBy(Function(t) t, StringComparer.Ordinal))
        Assert.Contains(r(2), r.Take(2))
        Assert.Equal("False", r(3))
    End Sub

    <Fact>
    Public Sub FileCopy_SplitsAtMarkedPages_IntoPartsOfTheCheckedPageCount()
        Dim files As String() = {MakeImage("p1.bmp", "1"), MakeImage("p2.bmp", "2"), MakeImage("p3.bmp", "3"), MakeImage("p4.bmp", "4")}
        Dim xdw As String = Path.Combine(Folder("xdw"), "p1.xdw"), out As String = Folder("out")
        RunBatch(files, StepJson("loop", "LoopFileType", {"cboLoopFileGroup", "Folder"},
                     StepJson("toXdw", "ConvertXdwType", {"cboConvertXdwTargetFile", "GroupFiles", "txtConvertXdwToFolder", Folder("xdw"), "chkConvertXdwRename", "False"})),
                 StepJson("marks", "MacroType", {"txtMacroSource", "{%SET_SPLIT_DATA(" & xdw & ",marks,1,A)}{%SET_SPLIT_DATA(" & xdw & ",marks,3,B)}"}),
                 StepJson("copy", "FileCopyType", {"txtMoveCopyFolderFrom", xdw, "txtMoveCopyFolderTo", out, "chkMoveCopySplit", "True", "chkMoveCopySplitPageCheck", "True", "txtMoveCopySplitPageCheck", "2"}))
        Assert.Equal(2, Directory.GetFiles(out).Length)
    End Sub

    <Fact>
    Public Sub ImagingXdw_BurnsAnnotationsIntoPageImage_AndPrintXdwKeepsIt()
        Dim xdw As String = Path.Combine(mHome, "xdw", "a.xdw")
        RunBatch({MakeImage("a.bmp", "One")}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadWrite", StepJson("rect", "PasteAnnoRectType", {"cboPasteAnnoRectOpenReference", "doc", "txtPasteAnnoRectPage", "1", "txtPasteAnnoRectWidth", "30", "txtPasteAnnoRectHeight", "10", "chkPasteAnnoRectFill", "True", "cboPasteAnnoRectFillColor", "0"})),
            StepJson("imaging", "ImagingXdwType", {"txtImagingXdwInputFile", xdw, "cboImagingXdwDpiTypeForImageXdw", "指定する", "txtImagingXdwDpiForImageXdw", "100", "cboImagingXdwColorForImageXdw", "1"}),
            StepJson("print", "PrintXdwType", {"txtPrintXdwInputFile", xdw})))
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(xdw)
        Assert.Equal(1, doc.Pages.Count)
        Assert.Equal(100, CInt(doc.Pages(1).Info.HorRes.Value))
        Assert.Equal(0, doc.Pages(1).Annotations.Count)
        doc.Close()
    End Sub

    <Fact>
    Public Sub Ocr_ReadsPrintedLatinTextOfAPage()
        Dim out As String = Path.Combine(mHome, "out.txt")
        RunBatch({MakeImage("a.bmp", "INVOICE 2024")}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadOnly", StepJson("ocr", "OcrType", {"cboOcrOpenReference", "doc", "txtOcrPage", "1", "rdoOcrRegexp", "True", "txtOcrRegexp", "[A-Z]+\s*(\d+)"}),
                WriteOut("result", out, "{%GET_USER_DATA(ocr,1)}"))))
        Assert.Equal({"2024"}, File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub RotatePageAuto_TurnsAnUpsideDownPageUpright_AndAnUprightPageStays()
        Dim image As String = MakeImage("a.bmp", "INVOICE 2024")
        Using b As Bitmap = CType(Drawing.Image.FromStream(New MemoryStream(File.ReadAllBytes(image))), Bitmap)
            b.RotateFlip(RotateFlipType.Rotate180FlipNone)
            b.Save(image, Imaging.ImageFormat.Bmp)
        End Using
        RunBatch({image}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadWrite", StepJson("auto", "MacroType", {"txtMacroSource", "{%DW_ROTATE_PAGE_AUTO(#page,doc,1)}{%DW_ROTATE_PAGE_AUTO(#page,doc,1)}"}))))
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(Path.Combine(mHome, "xdw", "a.xdw"))
        Assert.Equal(180, doc.Pages(1).Info.Degree.Value)
        doc.Close()
    End Sub

    <Fact>
    Public Sub Ocr_KeepsTheTextItReadInThePage_ForTextExtractionAndGetTextPositionAfterSave()
        Dim out As String = Path.Combine(mHome, "out.txt")
        RunBatch({MakeImage("a.bmp", "INVOICE 4711")}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadWrite", StepJson("ocr", "OcrType", {"cboOcrOpenReference", "doc", "txtOcrPage", "1", "rdoOcrRegexp", "True", "txtOcrRegexp", "\d+"})),
            InXdw("doc2", "ReadOnly", StepJson("text", "OcrType", {"cboOcrOpenReference", "doc2", "txtOcrPage", "1", "chkOcrTextExtraction", "True", "rdoOcrRegexp", "True", "txtOcrRegexp", "\d+"}),
                WriteOut("result", out, "{%GET_USER_DATA(text,1)} {%DW_GET_TEXT_POSITION(#page,doc2,1,4711,pos,0,0,0,0)}{%GET_USER_DATA_KEY_COUNT(pos)}"))))
        Assert.Equal({"4711 1"}, File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub PastedAtRightCorners_KeepTheirDistanceToThePageCorner_WithBlankValues()
        Dim xdw As String = Path.Combine(mHome, "xdw", "a.xdw")
        RunBatch({MakeImage("a.bmp", "One")}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadWrite",
                StepJson("text", "PasteAnnoTextType", {"cboPasteAnnoTextOpenReference", "doc", "txtPasteAnnoTextPage", "1", "txtPasteAnnoTextFormat", "Hello corner", "cboPasteAnnoTextBasePoint", "右上", "txtPasteAnnoTextX", "10", "txtPasteAnnoTextY", "10", "chkPasteAnnoTextInside", "False", "cboPasteAnnoTextForeColor", "0", "cboPasteAnnoTextBackColor", "65793", "cboPasteAnnoTextDirection", "0",
                         "txtPasteAnnoTextOrientation", "", "txtPasteAnnoTextSpacing", "", "txtPasteAnnoTextLineSpace", "", "txtPasteAnnoTextTopMargin", "", "txtPasteAnnoTextRightMargin", "", "txtPasteAnnoTextBottomMargin", "", "txtPasteAnnoTextLeftMargin", ""}),
                StepJson("line", "PasteAnnoStraightLineType", {"cboPasteAnnoStraightLineOpenReference", "doc", "txtPasteAnnoStraightLinePage", "1", "cboPasteAnnoStraightLineBasePoint", "右下", "txtPasteAnnoStraightLineX", "20", "txtPasteAnnoStraightLineY", "30", "txtPasteAnnoStraightLineHorVec", "50", "txtPasteAnnoStraightLineVerVec", "0", "txtPasteAnnoStraightLineBorderWidth", "", "cboPasteAnnoStraightLineBorderColor", "0", "cboPasteAnnoStraightLineBorderType", "0", "cboPasteAnnoStraightLineArrowheadType", "0", "cboPasteAnnoStraightLineArrowheadStyle", "0"}),
                StepJson("image", "PasteAnnoImageType", {"cboPasteAnnoImageOpenReference", "doc", "txtPasteAnnoImagePage", "1", "txtPasteAnnoImageFile", MakeImage("stamp.bmp", "S"), "cboPasteAnnoImageBasePoint", "右下", "txtPasteAnnoImageX", "5", "txtPasteAnnoImageY", "5", "txtPasteAnnoImageWidth", "40", "txtPasteAnnoImageHeight", "20", "chkPasteAnnoImageInside", "False"}))))
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(xdw)
        Dim page = doc.Pages(1)
        ' 頁の右端・上端または下端からの距離 (0.01 mm)
        Dim gaps = page.Annotations.Select(Function(a) {page.Info.Width.Value - a.Info.HorPos.Value - a.Info.Width.Value,
            If(a.Info.VerPos.Value < page.Info.Height.Value \ 2, a.Info.VerPos.Value, page.Info.Height.Value - a.Info.VerPos.Value - a.Info.Height.Value)}).ToList()
        doc.Close()
        Assert.Equal({1000, 1000, 2000, 3000, 500, 500}, gaps.SelectMany(Function(g) g))
    End Sub

    <Fact>
    Public Sub ConvertXdw_StoresAJpegPageAsTheCompressionSays()
        Dim jpeg As String = Path.Combine(Folder("in"), "a.jpg")
        Using bmp As New Bitmap(MakeImage("a.bmp", "One"))
            bmp.Save(jpeg, Imaging.ImageFormat.Jpeg)
        End Using
        Dim conv = Function(c As String) StepJson("to" & c, "ConvertXdwType", {"cboConvertXdwTargetFile", "FileName", "txtConvertXdwToFolder", Folder(c), "chkConvertXdwRename", "False", "cboConvertXdwCompress", c})
        RunBatch({jpeg}, StepJson("loop", "LoopFileType", {}, conv("LOSSLESS"), conv("HIGHCOMPRESS")))
        For Each c As String In {"LOSSLESS", "HIGHCOMPRESS"}
            Dim doc = New BelvoRo.DocuWorks().OpenDocument(Path.Combine(mHome, c, "a.xdw"))
            Assert.Equal(c, doc.Pages(1).Info.CompressType.Value.ToString())
            doc.Close()
        Next
    End Sub

    <Fact>
    Public Sub ImagingXdw_GivesApplicationPagesTheForAppXdwValues_MonoHighQualityHalftoned()
        ' 中間の灰色の画像から createDocumentFromAppFile で作った文書の頁はアプリケーション頁
        Dim image As String = Path.Combine(Folder("in"), "grey.png"), xdw As String = Path.Combine(Folder("xdw"), "a.xdw")
        Using bmp As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(bmp)
            bmp.SetResolution(200, 200)
            g.Clear(Color.FromArgb(100, 100, 100))
            bmp.Save(image, Imaging.ImageFormat.Png)
        End Using
        Using p As Process = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "createDocumentFromAppFile.exe"), "-i", image, "-o", xdw, "-wf", Folder("work")}.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
        RunBatch({}, StepJson("imaging", "ImagingXdwType", {"txtImagingXdwInputFile", xdw, "cboImagingXdwDpiTypeForImageXdw", "指定する", "txtImagingXdwDpiForImageXdw", "100", "cboImagingXdwColorForImageXdw", "1",
                                                               "cboImagingXdwDpiTypeForAppXdw", "指定する", "txtImagingXdwDpiForAppXdw", "150", "cboImagingXdwColorForAppXdw", "2"}))
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(xdw)
        Assert.Equal(150, CInt(doc.Pages(1).Info.HorRes.Value))
        Dim opt As New BelvoRo.DocuWorksAPI.XDW_IMAGE_OPTION()
        opt.Dpi.Value = 150
        Dim white As Integer = 0
        Using b As Bitmap = doc.Pages(1).ConvertToBitmap(opt)
            For x As Integer = 10 To 109
                For y As Integer = 10 To 109
                    If b.GetPixel(x, y).R > 127 Then white += 1
                Next
            Next
        End Using
        doc.Close()
        ' 誤差拡散: 灰色 100/255 は白と黒の点の混ざり (しきい値なら全部黒)
        Assert.InRange(white, 2500, 5500)
    End Sub

    <Fact>
    Public Sub Ocr_ReadsOnlyTheListedAreaOfThePage()
        Dim out As String = Path.Combine(mHome, "out.txt")
        ' 200 dpi の画像の 2 行目 "2024" は y 約 175 から 270 ピクセル (22 から 34 mm)。範囲はその行だけ
        Dim ocr As String = StepJson("ocr", "OcrType", {"cboOcrOpenReference", "doc", "txtOcrPage", "1", "rdoOcrRegexp", "True", "txtOcrRegexp", "(\d+)"}).Replace("}}", ",""livOcrAreaRectsList"":[{""X"":""0"",""Y"":""23"",""Width"":""80"",""Height"":""15""}]}}")
        RunBatch({MakeImage("a.bmp", "INVOICE" & vbLf & "2024")}, StepJson("loop", "LoopFileType", {}, ToXdw(),
            InXdw("doc", "ReadOnly", ocr, WriteOut("result", out, "{%GET_USER_DATA(ocr,1)}"))))
        Assert.Equal({"2024"}, File.ReadAllLines(out))
    End Sub

    <Fact>
    Public Sub CloseXdw_AddsADocumentPutIntoTheExtractedBinderAtTheChosenEnd()
        Dim binder As String = Path.Combine(Folder("xdw"), "b.xbd")
        Dim put = Function(name As String, position As String) StepJson("bind" & name, "OpenXdwType", {"txtOpenXdwInputFile", binder, "cboOpenXdwOpenMode", "ReadWrite", "cboOpenXdwOpenBinderSize", "3", "cboOpenXdwOpenBinderColor", "0", "chkOpenXdwExtract", "True"},
            StepJson("put" & name, "MacroType", {"txtMacroSource", "{%COPY_FILE(" & Path.Combine(mHome, "xdw", "a.xdw") & ",{%DW_GET_TEMP_FOLDER_FOR_EXTRACTION(bind" & name & ")}\" & name & ".xdw)}"}),
            StepJson("close" & name, "CloseXdwType", {"cboCloseXdwOpenReference", "bind" & name, "cboCloseXdwSaveFile", "Save", "cboCloseXdwPositionToAddBinder", position}))
        RunBatch({MakeImage("a.bmp", "One")}, StepJson("loop", "LoopFileType", {}, ToXdw()), put("first", "末尾"), put("second", "先頭"))
        Dim doc = New BelvoRo.DocuWorks().OpenDocument(binder)
        Assert.Equal({"second", "first"}, doc.InfosInBinder.Select(Function(i) i.Name))
        doc.Close()
    End Sub

End Class
