''' <summary>
''' Runs OCR over chosen pages of an open PDF and stores the recognized text as a thread in the user
''' data, under a name the caller supplies. Method first pads the argument list so that the PDF key,
''' page spec, result name, region data name and options data name always sit at fixed indexes. It
''' then reads the regions and options, gets the page count from the PDF object, and renders each
''' target page to an image in a temporary work folder. A single shared recognizer reads each image,
''' the image is deleted, and the page result is added to a root built by
''' TextExtractUserDataWriterClass. CheckModuleResult follows every PDF module call, and any
''' exception that is not an AppException is rethrown as an AppException that names the macro.
''' </summary>
Public Class MacroMethod_PdfOcrText
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Supplies the default PDF key, the user data, the data manager's PDF object and message
    ''' output.
    ''' </summary>
    Private mMacroClass As PdfMacroClass
    Public Sub New(ByVal aMacroClass As PdfMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Copies the list so that padding it never changes the caller's list.
        Dim arg As New List(Of String)(aArg)
        If 0 < arg.Count AndAlso arg(0) = "#Key" Then
            ' With "#Key" first, arg(1) is the PDF key and arg(2) to arg(5) are pages, result
            ' name, and the optional region and options names.
            If arg.Count < 4 OrElse arg.Count > 6 Then
                Throw New AppException(String.Format("#Keyを指定した場合は{0}マクロの引数は4～6個指定してください。", mMacroName))
            End If
        Else
            If arg.Count >= 2 AndAlso arg.Count <= 4 Then
                ' Two empty slots keep the indexes the same as the #Key form: {"1-3","Out"}
                ' becomes {"","","1-3","Out"}, and since arg(0) is not "#Key", the next lines use
                ' mMacroClass.PdfKey.
                arg.InsertRange(0, {"", ""})
            Else
                Throw New AppException(String.Format("#Keyを省略した場合は{0}マクロの引数は2～4個指定してください。", mMacroName))
            End If
        End If

        Try
            Dim pdfKey As String = If(arg(0) = "#Key", arg(1), mMacroClass.PdfKey)
            Dim pages As String = arg(2)
            Dim userDataName As String = arg(3)
            ' Omitted optional names become empty strings before they reach GetRegionData and
            ' ReadOptions.
            Dim regionDataName As String = If(4 < arg.Count, arg(4), String.Empty)
            Dim optionsDataName As String = If(5 < arg.Count, arg(5), String.Empty)

            Dim data As DataClass = mMacroClass.AppMacro.UserDataMacro.UserData

            '文字領域のユーザーデータを取得
            Dim regionData As DataClass = TextRegionReaderClass.GetRegionData(data, regionDataName)
            Dim options As OcrTextClass.OcrOptions = OcrTextClass.ReadOptions(data, optionsDataName)

            ' This check runs after the region and options reads, so errors from those reads are
            ' reported first.
            If String.IsNullOrWhiteSpace(userDataName) Then
                Throw New Exception("抽出済データ用ユーザーデータ名を指定してください。")
            End If

            OcrTextClass.CheckAvailable()

            Dim pdf As BelvoRo.Pdf2.Compat.PdfObject = mMacroClass.AppMacro.DataManager.GetPdf()

            Dim dataPdfInfo As BelvoRo.Data.DataClass = pdf.GetDocumentInfo(pdfKey)
            CheckModuleResult(dataPdfInfo)

            'ページ数情報を取得
            Dim tPageCount As Integer = 0
            ' A missing or non-numeric pageCount leaves tPageCount at 0, which the check below
            ' turns into an error.
            Int32.TryParse(If(dataPdfInfo.Exists("pageCount"), dataPdfInfo.DataValue("pageCount"), String.Empty), tPageCount)
            If tPageCount < 1 Then
                Throw New Exception("内部モジュールの結果データからPDFファイルのページ数を取得できませんでした。")
            End If

            'PDFページ番号の設定を取得
            Dim targetPages As HashSet(Of Integer) = TextRegionReaderClass.ParseTargetPages(pages, tPageCount)
            'ページを認識する領域の設定を取得
            Dim regions As List(Of TextRegionReaderClass.RegionSpec) = TextRegionReaderClass.ParseRegions(regionData, tPageCount)
            ' An empty region list means whole pages are recognized and pageRegions stays Nothing.
            Dim useRegions As Boolean = 0 < regions.Count

            Dim resultData As DataClass = TextExtractUserDataWriterClass.CreateRoot(GetPdfFileName(pdf, pdfKey),
                                                                                    tPageCount, "OCR", 2, "PaddleOCR PP-OCRv6_small")

            Dim tempFolderPath As String = AppCommonClass.GetTempFolder("", False)

            ' The folder must exist before SafeWorkFolder uses it; CreateDirectory does nothing if
            ' it is already there.
            IO.Directory.CreateDirectory(tempFolderPath)

            Using safeFolder As New BelvoRo.DocuWorksIO.SafeWorkFolder(tempFolderPath, "ocrPdf")

                '文字認識は複数ページをまとめてよりも、1ページずつの方が速かったため、1ページずつ
                Using recognizer As New BelvoRo.TextRecognition.TextRecognizer(Nothing)

                    ' Pages are visited in ascending order, so results are written in page order
                    ' whatever order the spec uses; pages outside targetPages get no entry at all.
                    For page As Integer = 1 To tPageCount
                        '指定ページ以外は処理しない
                        If Not targetPages.Contains(page) Then
                            Continue For
                        End If

                        '対象領域が指定されているが、このページ上に領域が無かったら何もしない
                        Dim pageRegions As List(Of BelvoRo.TextRecognition.TextRegion) = Nothing
                        If useRegions Then
                            pageRegions = TextRegionReaderClass.RegionsOfPage(regions, page)
                            If pageRegions.Count = 0 Then
                                ' In region mode, a page with no regions is still written, with no
                                ' text, so it appears in the result.
                                TextExtractUserDataWriterClass.WritePage(resultData, page, Nothing, useRegions)
                                Continue For
                            End If
                        End If

                        ' options.Dpi sets the render resolution and is reused below to convert
                        ' pixels to millimetres.
                        Dim imageData As BelvoRo.Data.DataClass = pdf.ConvertPageToImage(pdfKey, page, safeFolder.Path, options.Dpi, False, False, False)
                        CheckModuleResult(imageData)

                        ' The result must hold a "convertedImageFileNames" thread that has an
                        ' entry keyed by this page number.
                        If Not imageData.Exists("convertedImageFileNames") OrElse imageData.DataType("convertedImageFileNames") <> BelvoRo.Data.DataClass.eDataType.Thread OrElse
                            Not imageData.Thread("convertedImageFileNames").Exists(page) Then
                            Throw New Exception($"ページのイメージファイルへの変換に失敗しました。 ページ: {page}")
                        End If

                        Dim tIamgeFileName As String = imageData.Thread("convertedImageFileNames").DataValue(page)

                        Dim widthPx, heightPx As Integer
                        Dim pageText As BelvoRo.TextRecognition.PageText

                        Try

                            'テキスト領域の検出をOCR無しで行う場合に、画像サイズを寸法に変換するために必要
                            OcrTextClass.GetImageSize(tIamgeFileName, widthPx, heightPx)

                            ' Converts pixels to millimetres as px × 25.4 / dpi; for example, 2480
                            ' px at 300 dpi gives about 209.97 mm.
                            pageText = OcrTextClass.RecognizePage(recognizer, tIamgeFileName, widthPx * 25.4 / options.Dpi, heightPx * 25.4 / options.Dpi, pageRegions, options)

                        Finally
                            ' Runs even if recognition throws, so no image is left behind; a
                            ' delete failure is ignored so it cannot replace the recognition
                            ' error.
                            Try
                                If IO.File.Exists(tIamgeFileName) Then IO.File.Delete(tIamgeFileName)
                            Catch
                            End Try
                        End Try

                        ' Reached only when recognition succeeded for this page.
                        TextExtractUserDataWriterClass.WritePage(resultData, page, pageText, useRegions)
                    Next
                End Using
            End Using


            ' The old entry is replaced only after every page has succeeded, so a failure leaves
            ' the previous data untouched.
            If data.Exists(userDataName) Then data.RemoveData(userDataName)
            data.SetThread(userDataName, resultData)

            Dim warningCount As Integer = TextExtractUserDataWriterClass.WarningCount(resultData)
            If warningCount = 0 Then
                mMacroClass.OutputMessage(String.Format("テキストを抽出しました。 PDFファイル識別子: {0}  ページ: {1}", pdfKey, pages))
            Else
                ' Reports the warning count and only the first warning.
                mMacroClass.OutputMessage(String.Format("テキストを抽出しました。 PDFファイル識別子: {0}  ページ: {1}  警告: {2}件 (抽出データの Warnings。最初の警告 {3})",
                                                        pdfKey, pages, warningCount, TextExtractUserDataWriterClass.FirstWarning(resultData)))
            End If
        Catch ex As Exception When TypeOf ex IsNot AppException
            ' Because of the When filter, an AppException passes through unchanged; any other
            ' exception is wrapped with the macro name and its message.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        ' The extracted data goes into user data, so the return value is always empty.
        Return String.Empty
    End Function

    ''' <summary>
    ''' PDFオブジェクトから文書情報を取得してPDFファイル名を取得する
    ''' </summary>
    ''' <param name="aPdf"></param>
    ''' <param name="aPdfKey"></param>
    ''' <returns></returns>
    Private Function GetPdfFileName(aPdf As BelvoRo.Pdf2.Compat.PdfObject, aPdfKey As String) As String
        ' Looks up the key in the "pdfInfos" thread and returns empty if that thread or the key is
        ' missing, or if the entry is not a plain Data value.
        Dim data As BelvoRo.Data.DataClass = aPdf.GetPdfInfos()
        CheckModuleResult(data)

        If data.Exists("pdfInfos") AndAlso data.DataType("pdfInfos") = BelvoRo.Data.DataClass.eDataType.Thread Then
            Dim data2 As BelvoRo.Data.DataClass = data.Thread("pdfInfos")

            If data2.Exists(aPdfKey) AndAlso data2.DataType(aPdfKey) = BelvoRo.Data.DataClass.eDataType.Data Then
                Return data2.DataValue(aPdfKey)
            End If
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' PDF関連モジュールの実行結果を確認してエラーの場合はスローする
    ''' </summary>
    ''' <param name="aResultData"></param>
    Private Sub CheckModuleResult(aResultData As BelvoRo.Data.DataClass)
        ' A missing resultCode becomes an empty string, which fails the parse and throws; a code
        ' of zero passes, a positive code throws the message alone, and a negative code adds the
        ' "ex" detail on a new line.
        Dim tResultCodeStr As String = If(aResultData.Exists("resultCode"), aResultData.DataValue("resultCode"), String.Empty)
        Dim tResultCode As Integer = 0
        If Not Int32.TryParse(tResultCodeStr, tResultCode) Then
            Throw New Exception(String.Format("内部モジュールの結果コードの取得に失敗しました。 {0}", tResultCodeStr))
        End If
        Dim tMessage As String = If(aResultData.Exists("message"), aResultData.DataValue("message"), String.Empty).Replace("フォルダー", "フォルダ")
        Dim tEx As String = If(aResultData.Exists("ex"), aResultData.DataValue("ex"), String.Empty)
        If 0 < tResultCode Then
            Throw New Exception(tMessage)
        ElseIf tResultCode < 0 Then
            Throw New Exception(String.Format("{0}{1}{2}", tMessage, vbNewLine, tEx))
        End If
    End Sub
End Class
