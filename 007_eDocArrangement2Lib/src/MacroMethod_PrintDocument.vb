''' <summary>
''' Prints an XDW, XBD or PDF document by first rendering each page to an image file in a temporary
''' work folder, then passing that list of files to the image printer. XDW and XBD pages are
''' rendered through the DocuWorks document wrapper. PDFs are rendered by the data manager's PDF
''' module, whose result DataClass carries a result code, messages and the converted file names. The
''' work folder's Using block covers both rendering and printing. An AppException passes through
''' unchanged, and any other exception is rewrapped as an AppException naming the macro.
''' </summary>
Public Class MacroMethod_PrintDocument
    Inherits BaseMacroMethodClass

    Sub New(aMacroClass As AppMacroClass, aMacroName As String)
        MyBase.New(aMacroName)

        mMacroClass = aMacroClass
    End Sub

    Dim mMacroClass As AppMacroClass

    Public Overrides Function Method(aArg As List(Of String)) As String
        Method = ""

        ' Accepts one or two arguments: the document path and an optional printer name. With one
        ' argument, lPrinterName is Nothing and is passed to the printer calls as is.
        If aArg.Count < 1 OrElse 2 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Try
            Dim lFilePath As String = aArg(0)
            Dim lPrinterName As String = If(1 < aArg.Count, aArg(1), Nothing)

            ' The extension check ignores case, so "A.PDF" is accepted. It runs before the
            ' existence check, so a wrong type is reported even for a missing file.
            Dim lExt As String = IO.Path.GetExtension(lFilePath)
            Select Case lExt.ToLower()
                Case ".xdw", ".xbd", ".pdf"
                Case Else
                    Throw New AppException(String.Format("ドキュメントファイルはXDWファイル、XBDファイル、PDFファイルの何れかを指定してください。 {0}", lFilePath))
            End Select

            If Not IO.File.Exists(lFilePath) Then
                Throw New AppException(String.Format("指定されたドキュメントファイルが存在しません。 {0}", lFilePath))
            End If

            ' Page images are written inside this folder and must remain until printing ends,
            ' which is why the print step sits inside the same Using block.
            Using lSafeWorkFolder As New BelvoRo.DocuWorksIO.SafeWorkFolder(BelvoRo.DocuWorks.WorkFolder, "printDocument")

                Dim lImageFiles As New List(Of String)

                Select Case lExt.ToLower()
                    Case ".xdw", ".xbd"
                        '***************************************
                        ' XDW/XBD操作
                        '***************************************
                        Using lDocument As New BelvoRo.DocuWorksDocument(lFilePath, Nothing, Nothing)
                            ' Each page is rendered at 300 dpi in colour as a JPEG-compressed TIFF
                            ' named after its page number, for example page 3 becomes "3.tiff",
                            ' and is added to the list in page order.
                            Dim lOption As New BelvoRo.DocuWorksAPI.XDW_IMAGE_OPTION
                            lOption.Dpi.Any = 300
                            lOption.Color.Value = BelvoRo.DocuWorksAPI.XDW_IMAGE_COLOR.XDW_IMAGE_COLOR_COLOR
                            Dim lTiffOption As New BelvoRo.DocuWorksAPI.XDW_IMAGE_OPTION_TIFF
                            lTiffOption.Compress.Value = BelvoRo.DocuWorksAPI.XDW_COMPRESS_TIFF.XDW_COMPRESS_TIFF_JPEG
                            For Each lPage As BelvoRo.DocuWorksPage In lDocument.Pages
                                Dim lImageFilePath As String = IO.Path.Combine(lSafeWorkFolder.Path, $"{lPage.No}.tiff")
                                lPage.ConvertToImageFile(lImageFilePath, lOption, lTiffOption)
                                lImageFiles.Add(lImageFilePath)
                            Next
                        End Using

                    Case ".pdf"
                        '***************************************
                        ' PDF操作
                        '***************************************
                        Dim lPdf = mMacroClass.AppExec.AppMacro.DataManager.GetPdf()

                        Dim lPdfData As New BelvoRo.Data.DataClass
                        lPdfData = lPdf.ConvertToImage(lFilePath, lSafeWorkFolder.Path, 300, False, False, False)

                        ' A missing or non-numeric resultCode is an error. Zero continues. A
                        ' positive code throws with the message only, and a negative code adds the
                        ' ex detail on a new line, for example "m" + CRLF + "e".
                        Dim lResultCodeString As String = If(lPdfData.Exists("resultCode"), lPdfData.DataValue("resultCode"), String.Empty)
                        Dim lResultCode As Integer
                        If Not Integer.TryParse(lResultCodeString, lResultCode) Then
                            Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {lResultCodeString}")
                        End If
                        Dim lMessage As String = If(lPdfData.Exists("message"), lPdfData.DataValue("message"), String.Empty)
                        Dim lEx As String = If(lPdfData.Exists("ex"), lPdfData.DataValue("ex"), String.Empty)
                        lMessage = lMessage.Replace("フォルダー", "フォルダ")
                        If 0 < lResultCode Then
                            Throw New Exception(lMessage)
                        ElseIf lResultCode < 0 Then
                            Throw New Exception($"{lMessage}{vbCrLf}{lEx}")
                        End If

                        ' The file-name list is required even when the code is zero. Only Data
                        ' entries are used, in key order. These plain Exceptions are rewrapped by
                        ' the outer Catch.
                        If lPdfData.Exists("convertedImageFileNames") AndAlso lPdfData.DataType("convertedImageFileNames") = BelvoRo.Data.DataClass.eDataType.Thread Then
                            Dim lConvertedImageFileNames As BelvoRo.Data.DataClass = lPdfData.Thread("convertedImageFileNames")
                            For Each lKey As String In lConvertedImageFileNames.Key
                                If lConvertedImageFileNames.DataType(lKey) = BelvoRo.Data.DataClass.eDataType.Data Then
                                    lImageFiles.Add(lConvertedImageFileNames.DataValue(lKey))
                                End If
                            Next
                        Else
                            Throw New Exception("内部モジュールの結果データにイメージファイル名リストのキーが存在しません。")
                        End If

                End Select

                mMacroClass.OutputMessage($"ドキュメントファイルを印刷します。 {lFilePath}")

                Try
                    ' 印刷
                    Dim printOptions As New BelvoRo.Printing.PrintOptions() With {.DebugMode = True}
                    ' The printer's result is inspected rather than thrown. When Success is False,
                    ' the jobs are cleared and the errors are written to the console, and the
                    ' completion message below is still output.
                    Dim printResult As BelvoRo.Printing.PrintResult = BelvoRo.Printing.ImagePrinter.Print(lImageFiles, lPrinterName, printOptions)

                    ' 失敗した場合はプリントジョブクリア（成功時はバックグラウンドで実行）
                    If Not printResult.Success Then
                        BelvoRo.Printing.PrinterInfo.ClearAllPrintJobs(lPrinterName)
                    End If

                    ' エラー詳細を出力
                    For Each errMsg As String In printResult.Errors
                        ' With DebugMode on, Errors also carries lines starting with "[DEBUG]",
                        ' which are written unprefixed.
                        If errMsg.StartsWith("[DEBUG]") Then
                            Console.WriteLine(errMsg)
                        Else
                            Console.WriteLine("エラー: " & errMsg)
                        End If
                    Next
                Catch ex As Exception
                    ' 例外が発生した場合もジョブクリア
                    BelvoRo.Printing.PrinterInfo.ClearAllPrintJobs(lPrinterName)
                    ' After this one-second pause the exception is rethrown to the caller.
                    Threading.Thread.Sleep(1000)
                    Throw
                End Try

                mMacroClass.OutputMessage($"印刷しました。 {lFilePath}")

            End Using

        Catch ex As AppException
            ' An AppException already carries a user-facing message, so it passes through
            ' unwrapped.
            Throw ex

        Catch ex As Exception
            ' Only the original message text is carried into the new AppException; the inner
            ' exception is not attached.
            Throw New AppException($"{mMacroName}マクロでエラーが発生しました。{ex.Message}")

        End Try
    End Function

End Class
