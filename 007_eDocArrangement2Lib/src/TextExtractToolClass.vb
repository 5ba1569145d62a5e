' Builds self-contained HTML inspection pages, one per selected page of a PDF or XDW document,
' each showing the page image with the rectangles of the text found on it. Each Create function
' renders page images at TOOL_DPI and collects rectangles. Rectangles come from the PDF module's
' text extraction, from the text recognizer on XDW pages, or from OCR of a second rendering at the
' OCR resolution. The result is a list of (page number, image source, rectangles) handed to
' WritePages. WritePages fills the embedded template's data marker with JSON from BuildData, and
' it writes nothing if collection throws, including on cancellation. The PDF paths register the
' document under a unique key, and their Finally blocks close it and delete the temporary folder.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports BelvoRo
Imports BelvoRo.Pdf2.Compat

''' <summary>
''' テキスト抽出支援ツールの生成処理（２０２６年４月 追加）
''' </summary>
Public Class TextExtractToolClass
  ''' <summary>
  ''' 支援ツールの画像解像度
  ''' </summary>
  Public Const TOOL_DPI = 144

  ''' <summary>
  ''' 出力する矩形一覧
  ''' </summary>
  Public Class ToolRect
    ''' <summary>
    ''' Horizontal position as reported by the source: parsed from module text on the PDF extraction
    ''' path, rounded to two decimals by Round2 on the recognizer and OCR paths; BuildData writes it
    ''' unchanged.
    ''' </summary>
    Public Property X As Double
    Public Property Y As Double
    Public Property Width As Double
    Public Property Height As Double
    ''' <summary>
    ''' Null text is written as an empty JSON string by JsonString.
    ''' </summary>
    Public Property Text As String
  End Class

  ''' <summary>
  ''' テキスト抽出支援ツールのテンプレートの組込みリソース名
  ''' </summary>
  Private Const TEMPLATE_RESOURCE = "eDocArrangement2Lib.TextExtractTool.html"

  ''' <summary>
  ''' テンプレート内のデータの差し込み位置
  ''' </summary>
  Private Const DATA_MARK = "/*TOOL_DATA*/"

  ''' <summary>
  ''' PDFからテキスト抽出支援ツールを生成する
  ''' </summary>
  ''' <param name="aPdf">eDocに連携する統合PDF</param>
  ''' <param name="aPdfFileName">対象のPDFのファイル名　テキスト抽出結果の既定の出力先にも用いる</param>
  ''' <param name="aPage">処理を行うページ</param>
  ''' <param name="aOutputHtmlFileName">出力するテキスト抽出支援ツールのファイル名　未指定ならPDFファイル名に拡張子を htmlに変更したものとする</param>
  ''' <param name="aSuffixFormat">複数出力のときに付与するサフィックスの書式</param>
  ''' <param name="aMethod">テキスト抽出の処理パターン（1:矩形をまとめる処理なし  2:矩形をまとめる処理あり）</param>
  ''' <returns>出力したテキスト抽出支援ツールのファイル名のリスト</returns>
  Public Shared Function CreateFromPdf(aPdf As PdfObject, aPdfFileName As String, aPage As String, aOutputHtmlFileName As String,
    aSuffixFormat As String, Optional aMethod As Integer = 1) As List(Of String)
    ' Inputs are validated before Open, so a bad name leaves no registered key and no temporary
    ' folder behind.
    If String.IsNullOrWhiteSpace(aPdfFileName) Then
      Throw New Exception("PDFファイル名を指定してください。")
    End If
    If Not File.Exists(aPdfFileName) Then
      Throw New Exception(String.Format("指定されたPDFファイルが存在しません。 {0}", aPdfFileName))
    End If

    ' The GUID makes the key unique per call; it both identifies the open document inside aPdf and
    ' names the temporary folder, so concurrent calls do not share either.
    Dim key = "TextExtractTool_" + Guid.NewGuid().ToString("N")
    Dim tempDirectory = Path.Combine(Path.GetTempPath, key)
    '
    ' 一時フォルダに変換した各ページの画像とテキスト矩形
    '
    Dim pages As New List(Of Tuple(Of Integer, String, List(Of ToolRect)))
    ' Open runs before the Try, so if CheckResult throws here, Close is not called and no folder
    ' has been created yet.
    CheckResult(aPdf.Open(key, aPdfFileName))
    Try
      Directory.CreateDirectory(tempDirectory)
      '
      ' ページを画像に変換する
      '
      Dim imgResult = CheckResult(aPdf.ConvertPageToImage(key, aPage, tempDirectory, TOOL_DPI, False, False, False))
      '
      ' テキスト抽出（方式はユーザーの選択）
      '
      Dim extractTextResult = CheckResult(aPdf.ExtractText(key, aPage, Nothing, aMethod))
      '
      ' 抽出結果をページごとに並べる（画像には矩形のない白紙ページもある）
      '
      Dim imagesData = imgResult.Thread("convertedImageFileNames")
      ' With no textElements entry at all, every page still gets an image and an empty rectangle
      ' list.
      Dim textsData = If(extractTextResult.Exists("textElements"), extractTextResult.Thread("textElements"), Nothing)
      ' Pages are driven by the converted images, not by the text result, so blank pages with no
      ' text entries still produce an output file.
      For Each no In imagesData.Key
        ' The keys are page numbers as text; CInt turns them into the number used for the output
        ' file suffix.
        Dim page = CInt(no)
        '
        '  ページ内のテキストの座標の矩形を収集する
        '
        Dim rects As New List(Of ToolRect)
        ' Text results are keyed by the same page number text as the images.
        If Not textsData Is Nothing AndAlso textsData.Exists(no) Then
          Dim textData = textsData.Thread(no)
          For Each eid In textData.Key
            Dim elem = textData.Thread(eid)
            ' ParseNumber uses the invariant culture, so a value like "12.5" parses the same on
            ' any machine locale.
            rects.Add(New ToolRect With {
              .X = ParseNumber(elem.DataValue("X")), .Y = ParseNumber(elem.DataValue("Y")),
              .Width = ParseNumber(elem.DataValue("Width")), .Height = ParseNumber(elem.DataValue("Height")),
              .Text = elem.DataValue("Text")
            })
          Next
        End If
        ' Only the image path is stored; it is read and re-encoded to PNG later, inside
        ' WritePages.
        pages.Add(Tuple.Create(page, imagesData.DataValue(no), rects))
      Next

      ' WritePages runs inside the Try because the stored image paths point into the temporary
      ' folder that the Finally block deletes.
      Return WritePages("pdf", aPdfFileName, aOutputHtmlFileName, aSuffixFormat, pages, Function(aImageFileName As String) ReadImageAsPng(aImageFileName), aMethod)
    Finally
      Try
        ' Close errors are swallowed so they cannot replace the original exception or the already
        ' computed result.
        aPdf.Close(key, False)
      Catch
      End Try
      Try
        '
        '  ページ画像のキャッシュを削除する
        '
        If Directory.Exists(tempDirectory) Then
          ' Recursive delete removes every page image written by the conversion.
          Directory.Delete(tempDirectory, True)
        End If
      Catch
      End Try
    End Try
  End Function

  ''' <summary>
  ''' DocuWorks文書からテキスト抽出支援ツールを生成する　（２０２６年７月 追加）
  ''' </summary>
  ''' <param name="aXdwFileName">対象のDocuWorks文書のファイル名　テキスト抽出結果の既定の出力先にも用いる</param>
  ''' <param name="aPage">処理を行うページ</param>
  ''' <param name="aOutputHtmlFileName">出力するテキスト抽出支援ツールのファイル名　未指定ならDocuWorks文書のファイル名に拡張子を htmlに変更したものとする</param>
  ''' <param name="aSuffixFormat">複数出力のときに付与するサフィックスの書式</param>
  ''' <param name="aCancel">キャンセルのチェック</param>
  ''' <returns>出力したテキスト抽出支援ツールのファイル名のリスト</returns>
  Public Shared Function CreateFromXdw(aXdwFileName As String, aPage As String, aOutputHtmlFileName As String,
    aSuffixFormat As String, Optional aCancel As Func(Of Boolean) = Nothing) As List(Of String)
    If String.IsNullOrWhiteSpace(aXdwFileName) Then
      Throw New Exception("DocuWorks文書(XDW)のファイル名を指定してください。")
    End If
    If Not File.Exists(aXdwFileName) Then
      Throw New Exception(String.Format("指定されたDocuWorks文書(XDW)が存在しません。 {0}", aXdwFileName))
    End If
    ' ToLower makes the check case-insensitive, so ".XDW" is accepted too.
    If Path.GetExtension(aXdwFileName).ToLower <> ".xdw" Then
      Throw New Exception(String.Format("DocuWorks文書(XDW)を指定してください。 {0}", aXdwFileName))
    End If
    '
    ' XDWをその場で開き、各ページの画像とテキスト矩形を収集する
    '  データ取得結果をeDocの単一処理と同一にするため専用アルゴリズムを用いる
    '
    Dim pages As New List(Of Tuple(Of Integer, Byte(), List(Of ToolRect)))
    ' Opened read-only; the Using block closes the document even when cancellation throws
    ' mid-loop.
    Using doc As New DocuWorksDocument(aXdwFileName, New DocuWorksAPI.XDW_OPEN_MODE_EX(DocuWorksAPI.XDW_OPEN.XDW_OPEN_READONLY, DocuWorksAPI.XDW_AUTH.XDW_AUTH_NONE), Nothing)
      Dim pageCount = doc.Info.Pages.Value
      ' The page specification becomes the set of selected page numbers, checked against
      ' pageCount.
      Dim targetPages = TextRegionReaderClass.ParseTargetPages(aPage, pageCount)
      '
      ' 読み取り結果をeDocの単一処理と同一にするため専用アルゴリズムを用いる
      '
      Using recognizer As New BelvoRo.TextRecognition.TextRecognizer(Nothing)
        ' Walking 1 to pageCount means output is always in ascending page order and each page
        ' appears once, whatever order or repeats the specification has.
        For page = 1 To pageCount
          If Not targetPages.Contains(page) Then Continue For
          ' Cancellation is checked before each page; throwing here skips WritePages entirely, so
          ' no HTML file is written.
          If Not aCancel Is Nothing AndAlso aCancel.Invoke() Then
            Throw New Exception("キャンセルされました。")
          End If
          Dim xdwPage = doc.Pages(page)
          '
          '  ページにおけるテキストの座標の矩形を求める
          '
          Dim rects As New List(Of ToolRect)
          Dim pageText = recognizer.ExtractXdw(xdwPage, Nothing)
          For Each block In pageText.Blocks
            ' Recognizer coordinates are rounded to the two decimals the data is meant to carry.
            rects.Add(New ToolRect With {.X = Round2(block.X), .Y = Round2(block.Y), .Width = Round2(block.Width), .Height = Round2(block.Height), .Text = block.Text})
          Next
          '
          '  ページの画像（支援ツールの解像度で BMP から PNG に変換）
          '
          Dim [option] As New DocuWorksAPI.XDW_IMAGE_OPTION
          ' Rendering at TOOL_DPI keeps the image's pixel size consistent with the dpi value
          ' BuildData records.
          [option].Dpi.Value = TOOL_DPI
          [option].Color.Value = DocuWorksAPI.XDW_IMAGE_COLOR.XDW_IMAGE_COLOR_24
          Dim png As Byte()
          ' The bitmap is disposed right after encoding, but every page's PNG bytes stay in memory
          ' until WritePages finishes, so memory grows with the page count.
          Using bitmap = xdwPage.ConvertToBitmap([option])
            png = BitmapToPng(bitmap)
          End Using
          pages.Add(Tuple.Create(page, png, rects))
        Next
      End Using
    End Using

    ' Images are already PNG bytes, so the converter is the identity; the default method 1 and OCR
    ' dpi 0 leave both optional keys out of the JSON.
    Return WritePages("xdw", aXdwFileName, aOutputHtmlFileName, aSuffixFormat, pages, Function(aPng As Byte()) aPng)
  End Function

  ''' <summary>
  ''' PDFからOCRでテキスト抽出支援ツールを生成する
  ''' </summary>
  ''' <param name="aPdf">eDocに連携する統合PDF</param>
  ''' <param name="aPdfFileName">対象のPDFのファイル名　テキスト抽出結果の既定の出力先にも用いる</param>
  ''' <param name="aPage">処理を行うページ</param>
  ''' <param name="aOutputHtmlFileName">出力するテキスト抽出支援ツールのファイル名　未指定ならPDFファイル名に拡張子を htmlに変更したものとする</param>
  ''' <param name="aSuffixFormat">複数出力のときに付与するサフィックスの書式</param>
  ''' <param name="aOptions">OCRオプション</param>
  ''' <param name="aCancel">キャンセルのチェック</param>
  ''' <returns>出力したテキスト抽出支援ツールのファイル名のリスト</returns>
  Public Shared Function CreateFromPdfOcr(aPdf As PdfObject, aPdfFileName As String, aPage As String, aOutputHtmlFileName As String,
    aSuffixFormat As String, aOptions As OcrTextClass.OcrOptions, Optional aCancel As Func(Of Boolean) = Nothing) As List(Of String)
    If String.IsNullOrWhiteSpace(aPdfFileName) Then
      Throw New Exception("PDFファイル名を指定してください。")
    End If
    If Not File.Exists(aPdfFileName) Then
      Throw New Exception(String.Format("指定されたPDFファイルが存在しません。 {0}", aPdfFileName))
    End If
    '
    ' OCR機能の利用可否を確認する
    '
    OcrTextClass.CheckAvailable()

    Dim key = "TextExtractTool_" + Guid.NewGuid().ToString("N")
    Dim tempDirectory = Path.Combine(Path.GetTempPath, key)
    '
    ' 一時フォルダに変換した各ページの画像と、OCRで検出したテキスト矩形
    '
    Dim pages As New List(Of Tuple(Of Integer, String, List(Of ToolRect)))
    CheckResult(aPdf.Open(key, aPdfFileName))
    Try
      ' Separate subfolders keep the display renderings and the OCR renderings apart, since both
      ' conversions write page images into their target folder.
      Dim showDirectory = Path.Combine(tempDirectory, "show")
      Dim ocrDirectory = Path.Combine(tempDirectory, "ocr")
      Directory.CreateDirectory(showDirectory)
      Directory.CreateDirectory(ocrDirectory)
      '
      ' 表示用の画像
      '  矩形算出用の画像（OCR用の解像度）とはここで個別に出力することで、処理中のキャンセルチェックを行う
      '
      Dim imgResult = CheckResult(aPdf.ConvertPageToImage(key, aPage, showDirectory, TOOL_DPI, False, False, False))
      ' Display images for all selected pages are produced in one call; only the OCR renderings
      ' are made page by page.
      Dim imagesData = imgResult.Thread("convertedImageFileNames")

      Using recognizer As New BelvoRo.TextRecognition.TextRecognizer(Nothing)
        For Each no In imagesData.Key
          If Not aCancel Is Nothing AndAlso aCancel.Invoke() Then
            Throw New Exception("キャンセルされました。")
          End If
          ' Passing the single page key as the page specification renders just that page at the
          ' OCR resolution, and its file name is looked up under the same key.
          Dim ocrImageFileName = CheckResult(aPdf.ConvertPageToImage(key, no, ocrDirectory, aOptions.Dpi, False, False, False)).Thread("convertedImageFileNames").DataValue(no)

          Dim rects As List(Of ToolRect)
          Try
            '
            '  画像からテキストを取得する
            '
            Dim w = 0, h = 0
            OcrTextClass.GetImageSize(ocrImageFileName, w, h)
            ' Page size is derived from pixels as pixels × 25.4 / dpi; for example 2480 px at 300
            ' dpi gives 2480 × 25.4 / 300 ≈ 209.97 mm. The 25.4 is a Double, so there is no
            ' integer division.
            rects = OcrRects(recognizer, ocrImageFileName, w * 25.4 / aOptions.Dpi, h * 25.4 / aOptions.Dpi, aOptions)
          Finally
            ' The OCR image is deleted as soon as its page is recognized, even on failure, so at
            ' most one stays on disk at a time.
            DeleteFile(ocrImageFileName)
          End Try
          pages.Add(Tuple.Create(CInt(no), imagesData.DataValue(no), rects))
        Next
      End Using

      ' Method is fixed to 1 and the OCR dpi is passed, so the JSON carries an "ocr" entry with
      ' the resolution used.
      Return WritePages("pdf", aPdfFileName, aOutputHtmlFileName, aSuffixFormat, pages, Function(aImageFileName As String) ReadImageAsPng(aImageFileName), 1, aOptions.Dpi)
    Finally
      Try
        aPdf.Close(key, False)
      Catch
      End Try
      Try
        '
        '  変換の途中ファイル群のキャッシュを削除する
        '
        If Directory.Exists(tempDirectory) Then
          Directory.Delete(tempDirectory, True)
        End If
      Catch
      End Try
    End Try
  End Function

  ''' <summary>
  ''' DocuWorks文書からOCRでテキスト抽出支援ツールを生成する　（２０２６年７月 追加）
  ''' </summary>
  ''' <param name="aXdwFileName">対象のDocuWorks文書のファイル名　テキスト抽出結果の既定の出力先にも用いる</param>
  ''' <param name="aPage">処理を行うページ</param>
  ''' <param name="aOutputHtmlFileName">出力するテキスト抽出支援ツールのファイル名　未指定ならDocuWorks文書のファイル名に拡張子を htmlに変更したものとする</param>
  ''' <param name="aSuffixFormat">複数出力のときに付与するサフィックスの書式</param>
  ''' <param name="aOptions">OCRオプション（出力していったん再度読み込む解像度に用いる）</param>
  ''' <param name="aCancel">キャンセルのチェック</param>
  ''' <returns>出力したテキスト抽出支援ツールのファイル名のリスト</returns>
  Public Shared Function CreateFromXdwOcr(aXdwFileName As String, aPage As String, aOutputHtmlFileName As String,
    aSuffixFormat As String, aOptions As OcrTextClass.OcrOptions, Optional aCancel As Func(Of Boolean) = Nothing) As List(Of String)
    If String.IsNullOrWhiteSpace(aXdwFileName) Then
      Throw New Exception("DocuWorks文書(XDW)のファイル名を指定してください。")
    End If
    If Not File.Exists(aXdwFileName) Then
      Throw New Exception(String.Format("指定されたDocuWorks文書(XDW)が存在しません。 {0}", aXdwFileName))
    End If
    If Path.GetExtension(aXdwFileName).ToLower <> ".xdw" Then
      Throw New Exception(String.Format("DocuWorks文書(XDW)を指定してください。 {0}", aXdwFileName))
    End If
    '
    ' OCR機能の利用可否を確認する
    '
    OcrTextClass.CheckAvailable()

    '
    ' 各ページを表示用の画像（支援ツールの解像度）とOCR用の画像（OCRの解像度）に変換し、OCR用の画像からテキスト矩形を検出する
    '
    Dim pages As New List(Of Tuple(Of Integer, Byte(), List(Of ToolRect)))

    ' No PdfObject key is needed here; the GUID only makes the folder name unique.
    Dim tempDirectory = Path.Combine(Path.GetTempPath, "TextExtractTool_" + Guid.NewGuid().ToString("N"))
    Try
      ' The folder is created inside the Try, so the Finally cleanup also covers a failure after
      ' creation.
      Directory.CreateDirectory(tempDirectory)
      '
      ' OCR用のページ画像
      '
      Using doc As New DocuWorksDocument(aXdwFileName, New DocuWorksAPI.XDW_OPEN_MODE_EX(DocuWorksAPI.XDW_OPEN.XDW_OPEN_READONLY, DocuWorksAPI.XDW_AUTH.XDW_AUTH_NONE), Nothing)
        Dim pageCount = doc.Info.Pages.Value
        Dim targetPages = TextRegionReaderClass.ParseTargetPages(aPage, pageCount)
        '
        ' OCR用の画像を出力しながらテキスト検出するため専用処理を用い、テキスト検出結果をeDocの単一処理と同一にする
        '
        Using recognizer As New BelvoRo.TextRecognition.TextRecognizer(Nothing)
          For page = 1 To pageCount
            If Not targetPages.Contains(page) Then Continue For
            If Not aCancel Is Nothing AndAlso aCancel.Invoke() Then
              Throw New Exception("キャンセルされました。")
            End If
            Dim xdwPage = doc.Pages(page)

            Dim rects As List(Of ToolRect)
            ' Four-digit page numbering, e.g. page 7 becomes "P0007.png".
            Dim ocrImageFileName = Path.Combine(tempDirectory, String.Format("P{0:0000}.png", page))
            Try
              '
              ' OCR用の画像（OCRの解像度　矩形はこれにおけるものとする）
              '
              OcrTextClass.WriteXdwPageImage(xdwPage, aOptions.Dpi, ocrImageFileName)

              xdwPage.ClearInfo()
              ' Unlike the PDF OCR path, the page size given to the recognizer comes from the
              ' page's Width and Height info divided by 100, not from the image pixels.
              rects = OcrRects(recognizer, ocrImageFileName, xdwPage.Info.Width.Value / 100, xdwPage.Info.Height.Value / 100, aOptions)
            Finally
              '
              '  OCR用の画像（OCRの解像度）を削除する
              '
              DeleteFile(ocrImageFileName)
            End Try
            '
            ' 表示用の画像　支援ツールの解像度で BMP から PNG に変換
            '
            Dim [option] As New DocuWorksAPI.XDW_IMAGE_OPTION
            [option].Dpi.Value = TOOL_DPI
            [option].Color.Value = DocuWorksAPI.XDW_IMAGE_COLOR.XDW_IMAGE_COLOR_24
            Dim png As Byte()
            Using bitmap = xdwPage.ConvertToBitmap([option])
              png = BitmapToPng(bitmap)
            End Using
            pages.Add(Tuple.Create(page, png, rects))
          Next
        End Using
      End Using
    Finally
      '
      '  変換の途中ファイル群のキャッシュを削除する
      '
      Try
        If Directory.Exists(tempDirectory) Then
          Directory.Delete(tempDirectory, True)
        End If
      Catch
      End Try
    End Try

    ' WritePages can run after the temporary folder is deleted because this path holds PNG bytes,
    ' not file paths.
    Return WritePages("xdw", aXdwFileName, aOutputHtmlFileName, aSuffixFormat, pages, Function(aPng As Byte()) aPng, 1, aOptions.Dpi)
  End Function

  ''' <summary>
  ''' OCRの指定オプションでページのテキスト矩形を検出する
  ''' </summary>
  Private Shared Function OcrRects(aRecognizer As BelvoRo.TextRecognition.TextRecognizer, aImageFileName As String, aWidth As Double, aHeight As Double,
        aOptions As OcrTextClass.OcrOptions) As List(Of ToolRect)
    ' The recognizer takes both the image and the page size, so the returned block coordinates are
    ' in the same units as aWidth and aHeight.
    Dim pageText = OcrTextClass.RecognizePage(aRecognizer, aImageFileName, aWidth, aHeight, Nothing, aOptions)
    Dim result As New List(Of ToolRect)
    For Each block In pageText.Blocks
      ' The same two-decimal rounding as the non-OCR XDW path, so both produce data at the same
      ' precision.
      result.Add(New ToolRect With {.X = Round2(block.X), .Y = Round2(block.Y), .Width = Round2(block.Width), .Height = Round2(block.Height), .Text = block.Text})
    Next
    Return result
  End Function


  ''' <summary>
  ''' ファイルを削除する　失敗しても無視する
  ''' </summary>
  Private Shared Sub DeleteFile(aFileName As String)
    Try
      ' File.Exists is false for a null or empty name, so such calls do nothing; other errors are
      ' swallowed.
      If File.Exists(aFileName) Then
        File.Delete(aFileName)
      End If
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' 支援ツールのＨＴＭＬを書き出す　（２０２６年７月 PDF／DocuWorks文書の共通化）
  ''' </summary>
  ''' <typeparam name="T">ページの元になるデータの型　パスまたはPNGバイト列</typeparam>
  ''' <param name="aKind">支援ツールのデータ種別（"pdf" または "xdw"）</param>
  ''' <param name="aInputFileName">既定の出力先とするPDFまたはDocuWorks文書のファイル名</param>
  ''' <param name="aOutputHtmlFileName">出力するテキスト抽出支援ツールのファイル名　未指定なら由来のファイル名に拡張子を html に変えた名前とする</param>
  ''' <param name="aSuffixFormat">複数出力のときに付与するサフィックスの書式</param>
  ''' <param name="aPages">ページ番号、画像、テキスト矩形のリスト</param>
  ''' <param name="aToPng">ページの画像をPNGのバイト列に変換する関数</param>
  ''' <param name="aMethod">PDFのOCRなし抽出時のテキスト抽出方式　DocuWorks文書時には関わらない</param>
  ''' <param name="aOcrDpi">OCR時の解像度（OCRなし抽出時は0）</param>
  ''' <returns>出力したテキスト抽出支援ツールのファイル名のリスト</returns>
  Private Shared Function WritePages(Of T)(aKind As String, aInputFileName As String, aOutputHtmlFileName As String,
    aSuffixFormat As String, aPages As List(Of Tuple(Of Integer, T, List(Of ToolRect))), aToPng As Func(Of T, Byte()),
    Optional aMethod As Integer = 1, Optional aOcrDpi As Integer = 0) As List(Of String)
    Dim outputFileName = aOutputHtmlFileName
    If String.IsNullOrWhiteSpace(outputFileName) Then
      ' Example: input "docs\a.pdf" with no output name gives "docs\a.html" as the base.
      outputFileName = Path.Combine(Path.GetDirectoryName(aInputFileName), Path.GetFileNameWithoutExtension(aInputFileName) + ".html")
    End If

    Dim outputDirectory = Path.GetDirectoryName(outputFileName)
    Dim baseName = Path.GetFileNameWithoutExtension(outputFileName)
    Dim extension = Path.GetExtension(outputFileName)
    ' When the output name has no directory part, baseName stays bare and files are written
    ' relative to the current directory.
    If Not String.IsNullOrWhiteSpace(outputDirectory) Then
      baseName = Path.Combine(outputDirectory, baseName)
    End If
    ' A caller format is used only if it contains a "{0…}" placeholder, e.g. "_{0:000}" makes page
    ' 3 "_003". Otherwise, including null, ".{0}" is used, so "docs\a.html" becomes
    ' "docs\a.3.html" for page 3.
    Dim suffixFormat = If(Regex.IsMatch(If(aSuffixFormat, ""), "\{0.*?\}"), aSuffixFormat, ".{0}")
    If Not String.IsNullOrWhiteSpace(outputDirectory) AndAlso Not Directory.Exists(outputDirectory) Then
      Directory.CreateDirectory(outputDirectory)
    End If

    ' Loaded once per call; LoadTemplate has already verified that the marker exists.
    Dim template = LoadTemplate()
    Dim result As New List(Of String)
    For Each page In aPages
      Dim pageFileName = baseName + String.Format(suffixFormat, page.Item1) + extension
      '
      '  品質の確認のため、多量でもすべてのページを順に出力する（途中でのキャンセルは行わない）
      '
      Dim html = template.Replace(DATA_MARK, BuildData(aKind, aToPng(page.Item2), page.Item3, aMethod, aOcrDpi))
      ' Replace inserts the data at every marker occurrence; the file is written as UTF-8 with a
      ' byte order mark and overwrites any existing file of the same name.
      File.WriteAllText(pageFileName, html, New UTF8Encoding(True))
      result.Add(pageFileName)
    Next

    Return result
  End Function

  ''' <summary>
  ''' 支援ツールに埋め込むデータのJSONを作る
  ''' </summary>
  Private Shared Function BuildData(aKind As String, aPng As Byte(), aRects As List(Of ToolRect), Optional aMethod As Integer = 1, Optional aOcrDpi As Integer = 0) As String
    Dim width As Integer, height As Integer
    ' Decoding the PNG gives its pixel size, which is written alongside the dpi; bytes that are
    ' not a valid image throw here.
    Using stream As New MemoryStream(aPng)
      Using pngImage As Image = Image.FromStream(stream)
        width = pngImage.Width
        height = pngImage.Height
      End Using
    End Using

    Dim builder As New StringBuilder
    builder.Append("{""kind"":").Append(JsonString(aKind))
    '  基本は従来のデータ（キーなし）　抽出ツールの既定と異なるときのみヘッダーに持たせる
    If aMethod = 2 Then builder.Append(",""method"":2")
    ' The "ocr" object appears only for the OCR paths, which pass a positive resolution.
    If 0 < aOcrDpi Then builder.Append(",""ocr"":{""dpi"":").Append(aOcrDpi.ToString(CultureInfo.InvariantCulture)).Append("}")
    builder.Append(",""dpi"":").Append(TOOL_DPI.ToString(CultureInfo.InvariantCulture))
    builder.Append(",""width"":").Append(width.ToString(CultureInfo.InvariantCulture))
    builder.Append(",""height"":").Append(height.ToString(CultureInfo.InvariantCulture))
    ' The whole PNG is embedded as a base64 data URI, so each HTML file is about 4/3 the PNG size
    ' plus the rectangle data.
    builder.Append(",""image"":""").Append("data:image/png;base64,").Append(Convert.ToBase64String(aPng)).Append("""")
    builder.Append(",""rects"":[")
    ' Each rectangle is a compact five-element array [x, y, width, height, text], with a comma
    ' before every element except the first.
    For i = 0 To aRects.Count - 1
      If 0 < i Then builder.Append(",")
      Dim rect = aRects(i)
      builder.Append("[").Append(JsonNumber(rect.X)).Append(",").Append(JsonNumber(rect.Y)).Append(",")
      builder.Append(JsonNumber(rect.Width)).Append(",").Append(JsonNumber(rect.Height)).Append(",").Append(JsonString(rect.Text)).Append("]")
    Next
    builder.Append("]}")
    Return builder.ToString()
  End Function

  ''' <summary>
  ''' 座標等の数値をJSONの数値表現に整形する（文化情報に依存しない小数点）
  ''' </summary>
  Private Shared Function JsonNumber(aValue As Double) As String
    ' Invariant culture ensures a dot decimal separator, e.g. 12.5 stays "12.5" even where the
    ' locale uses a comma.
    Return aValue.ToString(CultureInfo.InvariantCulture)
  End Function

  ''' <summary>
  ''' 文字列をJSONの文字列として整形する
  ''' </summary>
  Private Shared Function JsonString(aValue As String) As String
    Dim builder As New StringBuilder("""")
    ' Null is treated as an empty string, giving "".
    For Each c In If(aValue, "")
      Select Case c
        Case """"c
          builder.Append("\""")
        Case "\"c
          builder.Append("\\")
        Case "<"c, ">"c, "&"c, ChrW(&H2028), ChrW(&H2029)
          builder.Append("\u").Append(AscW(c).ToString("x4"))
        Case Else
          If c < " "c Then
            builder.Append("\u").Append(AscW(c).ToString("x4"))
          Else
            builder.Append(c)
          End If
      End Select
    Next
    Return builder.Append("""").ToString()
  End Function

  ''' <summary>
  ''' テキスト抽出支援ツールのテンプレート（組込みリソース）を読み込む
  ''' </summary>
  Private Shared Function LoadTemplate() As String
    ' The name must match the embedded resource name exactly, including its namespace prefix;
    ' otherwise the stream is Nothing.
    Using stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(TEMPLATE_RESOURCE)
      If stream Is Nothing Then
        Throw New Exception(String.Format("テキスト抽出支援ツールのテンプレートがありません。 {0}", TEMPLATE_RESOURCE))
      End If
      Using reader As New StreamReader(stream, Encoding.UTF8)
        Dim template = reader.ReadToEnd()
        ' The marker is checked up front so that no page is written with the data missing.
        If template.IndexOf(DATA_MARK, StringComparison.Ordinal) < 0 Then
          Throw New Exception("テキスト抽出支援ツールのテンプレートにデータの差し込み位置がありません。")
        End If
        Return template
      End Using
    End Using
  End Function

  ''' <summary>
  ''' テキスト抽出結果の結果コードをチェックする
  ''' </summary>
  Private Shared Function CheckResult(aResult As BelvoRo.Data.DataClass) As BelvoRo.Data.DataClass
    ' A missing resultCode becomes an empty string, which fails TryParse and is reported as an
    ' unreadable code.
    Dim codeText = If(aResult.Exists("resultCode"), aResult.DataValue("resultCode"), String.Empty)
    Dim code As Integer
    If Not Integer.TryParse(codeText, code) Then
      Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", codeText))
    End If
    ' One spelling of the Japanese word for folder in the message is normalized to the shorter
    ' form.
    Dim message = If(aResult.Exists("message"), aResult.DataValue("message"), String.Empty).Replace("フォルダー", "フォルダ")
    ' Positive codes throw with the message alone; negative codes add the "ex" detail on a new
    ' line; zero returns the same object so calls can be chained.
    If 0 < code Then
      Throw New Exception(message)
    ElseIf code < 0 Then
      Throw New Exception(String.Format("{0}{1}{2}", message, vbCrLf, If(aResult.Exists("ex"), aResult.DataValue("ex"), String.Empty)))
    End If
    Return aResult
  End Function

  ''' <summary>
  ''' 画像ファイルをPNGのバイト列で読み込む
  ''' </summary>
  ''' <param name="aImageFileName">画像のファイル名</param>
  ''' <returns>PNGのバイト列</returns>
  Private Shared Function ReadImageAsPng(aImageFileName As String) As Byte()
    ' The converted image is re-encoded to PNG whatever format the conversion wrote. Disposing the
    ' bitmap releases its lock on the file before the temporary folder is deleted.
    Using bitmap As New Bitmap(aImageFileName)
      Return BitmapToPng(bitmap)
    End Using
  End Function

  ''' <summary>
  ''' ビットマップをPNGのバイト列に変換する
  ''' </summary>
  ''' <param name="aBitmap">ビットマップ</param>
  ''' <returns>PNGのバイト列</returns>
  Private Shared Function BitmapToPng(aBitmap As Bitmap) As Byte()
    Using stream As New MemoryStream()
      ' Encoding into memory avoids another temporary file.
      aBitmap.Save(stream, ImageFormat.Png)
      Return stream.ToArray()
    End Using
  End Function

  ''' <summary>
  ''' 数値テキストを数値に変換する
  ''' </summary>
  ''' <param name="aValue">数値テキスト</param>
  ''' <returns>数値</returns>
  Private Shared Function ParseNumber(aValue As String) As Double
    ' NumberStyles.Float accepts signs, a dot and exponents but not thousands separators, so
    ' "1,234" throws.
    Return Double.Parse(aValue, NumberStyles.Float, CultureInfo.InvariantCulture)
  End Function

  ''' <summary>
  ''' 座標としてデータに埋め込む精度（小数点以下第2位）にまるめる
  ''' </summary>
  Private Shared Function Round2(aValue As Double) As Double
    ' Rounding goes through the text form from F2 and back, so the stored value equals what F2
    ' prints, e.g. 12.3456 would become 12.35 if F2 gives two decimals.
    Return ParseNumber(TextExtractUserDataWriterClass.F2(aValue))
  End Function
End Class
