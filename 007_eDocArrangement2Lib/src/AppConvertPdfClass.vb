' Turns image files, PDFs and .xdw/.xbd documents into a single PDF by one of two routes, chosen
' at the start of Exec. If the step has an output-file setting but no destination-folder setting,
' Exec_2_4_14_ collects page images into work folder "a", can fit each one onto a fixed paper size
' in folder "b", and hands that list to the shared PDF object. Otherwise Exec first reads the DPI,
' colour-reduction, compression and paper-size settings into fields. LoopGroupFiles or
' LoopFileName then call ConvertImage once per input to make page TIFFs,
' ColorReductionAndCompression re-encodes those pages, ConvertImageToPdf builds the PDF in a
' temporary folder, and Exec moves it to the destination. Progress goes to bars named after the
' top of mMsg.ProgressBarStack, and every failure reaches the caller as an AppException.
Imports eDocQRUty2.eDocQRUtyClass
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo.DocuWorksIO
Imports BelvoRo.Text
Imports BelvoRo.Drawing
Imports BelvoRo.Logger
Imports System.IO

''' <summary>
''' PDFに変換する
''' </summary>
Public Class AppConvertPdfClass
    Inherits AppBaseFunctionClass

#Region "2.4.14 イメージファイルを加工してPDFを作成する"
    ''' <summary>
    ''' Paper dimensions in millimetres for the 2.4.14 route. AdjustImage_2_4_14_ multiplies them by
    ''' MM_TO_INCH_2_4_14_ and a DPI to get pixel sizes. Swap returns a new instance with width and
    ''' height exchanged, so a landscape request never changes the shared dictionary entry.
    ''' </summary>
    Private Class PaperSize_2_4_14_
        Public Property Width As Double
        Public Property Height As Double
        Public Sub New(ByVal width_ As Integer, ByVal height_ As Integer)
            Me.Width = width_
            Me.Height = height_
        End Sub
        Public Function Swap() As PaperSize_2_4_14_
            Return New PaperSize_2_4_14_(Me.Height, Me.Width)
        End Function
    End Class
    ''' <summary>
    ''' There are 25.4 mm in an inch. The reciprocal on the next line turns the millimetre paper
    ''' sizes into inches, which are then multiplied by dots per inch.
    ''' </summary>
    Private Shared ReadOnly INCH_TO_MM_2_4_14_ As Double = 25.4
    Private Shared ReadOnly MM_TO_INCH_2_4_14_ As Double = 1 / INCH_TO_MM_2_4_14_

    ''' <summary>
    ''' Keyed by the SelectedValue of cboConvertPdfPageSize, parsed as an integer; any other key
    ''' makes AdjustImage_2_4_14_ throw. Every entry stores the smaller side as the width, and the
    ''' direction combo swaps the sides for landscape.
    ''' </summary>
    Private mPaperSize_2_4_14_ As New Dictionary(Of Integer, PaperSize_2_4_14_) From {
            {2, (New PaperSize_2_4_14_(297, 420))},
            {3, (New PaperSize_2_4_14_(210, 297))},
            {4, (New PaperSize_2_4_14_(148, 210))},
            {5, (New PaperSize_2_4_14_(257, 364))},
            {6, (New PaperSize_2_4_14_(182, 257))}
           }
    ''' <summary>
    ''' Work state shared by the 2.4.14 methods. Exec_2_4_14_ sets all of these at the start of each
    ''' run, and the helpers below rely on that having happened before they are called.
    ''' </summary>
    Private mSafeWorkFolder_2_4_14_ As SafeWorkFolder
    ''' <summary>
    ''' Folder "a" receives every extracted page image. Folder "b" briefly holds split TIFF frames
    ''' and then holds the adjusted images that actually go into the PDF.
    ''' </summary>
    Private mImageWorkFolderNameA_2_4_14_ As String
    Private mImageWorkFolderNameB_2_4_14_ As String
    ''' <summary>
    ''' PrepareImageFile_2_4_14_ fills the extracted list in order, and AdjustImage_2_4_14_ fills
    ''' the adjusted list, whose order is the page order of the PDF. Each list's current count plus
    ''' one is used as a numeric file-name prefix, which keeps names unique and in sequence.
    ''' </summary>
    Private mExtractedImageFileNames_2_4_14_ As List(Of String)
    Private mAdjustedImageFileNames_2_4_14_ As List(Of String)

    ''' <summary>
    ''' 2.4.14 イメージファイルを加工してPDFを作成する
    ''' </summary>
    Public Sub Exec_2_4_14_()
        ' Every exception becomes an AppException after False is recorded. True is written only
        ' after the using block ends, and that also happens when no image was extracted and no PDF
        ' was produced.
        Try
            ' The adjusted images in folder "b" are read by the PDF object inside this block, so
            ' the conversion must finish before the work folder is disposed.
            Using workFolder As New SafeWorkFolder(DocuWorks.WorkFolder, "convertPdf")
                mSafeWorkFolder_2_4_14_ = workFolder
                mImageWorkFolderNameA_2_4_14_ = Path.Combine(workFolder.Path, "a")
                mImageWorkFolderNameB_2_4_14_ = Path.Combine(workFolder.Path, "b")
                ' Both subfolders must exist before any copy or split writes into them.
                Directory.CreateDirectory(mImageWorkFolderNameA_2_4_14_)
                Directory.CreateDirectory(mImageWorkFolderNameB_2_4_14_)
                ' The lists are created fresh on every run, so a repeated execution on the same
                ' instance does not carry over pages from an earlier run.
                mExtractedImageFileNames_2_4_14_ = New List(Of String)
                mAdjustedImageFileNames_2_4_14_ = New List(Of String)

                '@PDF変換対象ファイル
                Select Case mCurrent.Thread("cboConvertPdfTargetFile").DataValue("SelectedValue")
                    Case "GroupFiles"
                        '出力先にグループ化ファイルがついている場合
                        LoopGroupFiles_2_4_14_()
                    Case "FileName"
                        'FileNameの場合
                        LoopFileName_2_4_14_()
                End Select

                ' The macro is expanded after all inputs have been gathered, and the same text is
                ' shown in the completion message.
                Dim outputFileName As String = ParseMacro(mCurrent.Thread("txtConvertPdfOutputFile").DataValue("Text"))
                ' Skipping when nothing was extracted means the converter is never called with an
                ' empty list.
                If 0 < mExtractedImageFileNames_2_4_14_.Count Then
                    'イメージファイルを加工する
                    For Each imageFileName In mExtractedImageFileNames_2_4_14_
                        ' Each extracted image adds at most one adjusted image, in the same order,
                        ' so the PDF pages follow the extraction order.
                        AdjustImage_2_4_14_(imageFileName)
                    Next

                    '加工完了のメッセージ、PDF化と結果報告
                    Dim resultCode As Integer = 0
                    ' The image paths are added as data entries with an empty second argument.
                    ' Their insertion order becomes the page order.
                    Dim convertFrom As New BelvoRo.Data.DataClass
                    For Each imageFileName In mAdjustedImageFileNames_2_4_14_
                        convertFrom.AddData(imageFileName, "")
                    Next

                    Dim convertTo As String = outputFileName
                    ' Converts with grayscale off and a fixed JPEG quality of 75. The colour and
                    ' compression fields that Exec fills for the other route are not used here.
                    Dim result As BelvoRo.Data.DataClass = mAppExec.AppMacro.DataManager.GetPdf.ConvertFromImage(convertFrom, convertTo, False, 75)
                    ' A missing or non-numeric resultCode is treated as a module failure rather
                    ' than as zero, so a result that cannot be parsed never counts as success.
                    Dim resultCodeString As String = If(result.Exists("resultCode"), result.DataValue("resultCode"), String.Empty)
                    If Not Integer.TryParse(resultCodeString, resultCode) Then
                        Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeString}")
                    End If
                    Dim message As String = If(result.Exists("message"), result.DataValue("message"), String.Empty)
                    Dim ex As String = If(result.Exists("ex"), result.DataValue("ex"), String.Empty)
                    ' Normalises one spelling in the module's message before the user sees it.
                    message = message.Replace("フォルダー", "フォルダ")
                    ' A positive code is a warning but still stops the step, with the message
                    ' only. A negative code adds the exception text after a line break. Only zero
                    ' reports the output file as normal.
                    If 0 < resultCode Then
                        '正常な警告
                        Throw New Exception(message)
                    ElseIf resultCode < 0 Then
                        'エラー
                        Throw New Exception($"{message}{vbCrLf}{ex}")
                    Else
                        '正常
                        mMsg.MessageOut(FormatMessage($"出力ファイル=""{outputFileName}"""), "正常", "")
                    End If
                End If
            End Using
            'ユーザデータに処理結果を格納
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch appEx As AppException
            ' AppException is rethrown unchanged, so the title and details set by deeper code
            ' survive.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw appEx
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Any other exception keeps its message and gets a title naming the process type and
            ' the step name.
            Throw New AppException(ex.Message) With {
                .TitleMessage = $"{mProcType} ({ProcName}) でエラー"
            }
        End Try
    End Sub
    ''' <summary>
    ''' 対象フォルダ中にグループ化ファイルがある場合のループ処理
    ''' </summary>
    Private Sub LoopGroupFiles_2_4_14_()
        ' The stack gives each nested progress bar its own number. An empty stack yields bar 1,
        ' and a stack whose top is 2 yields bar 3. The value pushed here is popped at the end, so
        ' the caller's bar becomes current again.
        If mMsg.ProgressBarStack.Count = 0 Then
            'プログレスバーのスタックが空の場合
            mMsg.ProgressBarStack.Push(1)
        Else
            'プログレスバーのスタックが空でない場合（ダイアログの中にダイアログ）
            'スタックの上から2番目を取得して1を加算して変数に設定する
            Dim i As Integer = mMsg.ProgressBarStack.Peek
            mMsg.ProgressBarStack.Push(i + 1)
        End If
        With mMsg.ProgressBarStack
            mMsg.Clear($"プログレスバー{.Peek}")
            ' The maximum is the record count of the file-list group at the tree level of the node
            ' two parents above the current one.
            mMsg.SetMax($"プログレスバー{.Peek}", GetFileListGroupRecordCount(GetTreeLevel(mCurrent.Parent.Parent.GetPathOfKey)))
        End With

        ReadCurrentLoopFileList(
           Sub(args As BaseDatabase.EventArgsRead)
               ' The Path and FileName fields are joined with a backslash, so the Path field is
               ' expected to have no trailing separator.
               Dim currentFileName As String = $"{args.Field.GetString("Path")}\{args.Field.GetString("FileName")}"
               'ファイルの種類に応じてイメージのみのファイル一覧を作成する
               PrepareImageFile_2_4_14_(currentFileName)
               With mMsg.ProgressBarStack
                   mMsg.CountUp($"プログレスバー{.Peek}", 1)
               End With
           End Sub
         )
        ' The pop is guarded, so an empty stack does not throw here.
        If 0 < mMsg.ProgressBarStack.Count Then
            mMsg.ProgressBarStack.Pop()
        End If
    End Sub
    ''' <summary>
    ''' 対象フォルダ中にグループ化ファイルがない場合のループ処理
    ''' </summary>
    Private Sub LoopFileName_2_4_14_()

        'プログレスバー
        Dim targetFileNameList() As String = ParseMacro(mCurrent.Thread("txtConvertPdfTargetFile").DataValue("Text")).Split("|")
        ' Targets come from txtConvertPdfTargetFile after macro expansion, split on "|". Empty
        ' text gives one empty entry, which matches no extension and only logs a message. This
        ' route always uses the fixed bar name プログレスバーSub instead of the stack.
        mMsg.Clear("プログレスバーSub")
        mMsg.SetMax("プログレスバーSub", (targetFileNameList).Length)
        For Each currentFileName In targetFileNameList

            'ファイルの種類に応じてイメージのみのファイル一覧を作成する
            PrepareImageFile_2_4_14_(currentFileName)

            mMsg.CountUp("プログレスバーSub", 1)
        Next
    End Sub
    ''' <summary>
    ''' ファイルの種類に応じてイメージのみのファイル一覧を作成する
    ''' </summary>
    Private Sub PrepareImageFile_2_4_14_(vFileName As String)
        ' ToUpper makes the extension match case-insensitive. An unlisted extension adds nothing,
        ' but still reaches the log line at the end.
        Dim extension As String = Path.GetExtension(vFileName).ToUpper
        Select Case extension
            ' A plain image is copied into folder "a" as <count+1>.<original name>; for example,
            ' when two images are already listed, photo.png becomes 3.photo.png. SeqNo picks
            ' another name if that one exists, which is why the list records DestinationFileName
            ' rather than the requested path.
            Case ".JPG", ".PNG", ".BMP", ".JPEG"
                '対象イメージファイルをコピーする
                Dim result As FileSystem2.Result = FileSystem2.CopyFile(vFileName, Path.Combine(mImageWorkFolderNameA_2_4_14_,
                                                               $"{mExtractedImageFileNames_2_4_14_.Count + 1}.{Path.GetFileName(vFileName)}"),
                                                        FileSystem2.BehaviorWhenFileExists.SeqNo, FileSystem2.DestinationType.File)
                mExtractedImageFileNames_2_4_14_.Add(result.DestinationFileName)
            ' Each frame from SplitImage is copied into folder "a" with the next count prefix and
            ' the source TIFF's file name, so frames of one file differ only by their prefix. The
            ' split copies left in folder "b" are deleted once every frame has been copied.
            Case ".TIF", ".TIFF"
                'tiffの1枚目に複数のイメージがある場合あり
                Dim splitFiles As String() = DocuWorks.SplitImage(vFileName, mImageWorkFolderNameB_2_4_14_)
                For Each f In splitFiles
                    Dim result As FileSystem2.Result = FileSystem2.CopyFile(f, Path.Combine(mImageWorkFolderNameA_2_4_14_, $"{mExtractedImageFileNames_2_4_14_.Count + 1}.{Path.GetFileName(vFileName)}"),
                                                        FileSystem2.BehaviorWhenFileExists.SeqNo, FileSystem2.DestinationType.File)
                    mExtractedImageFileNames_2_4_14_.Add(result.DestinationFileName)
                Next
                For Each f In splitFiles
                    FileSystemClass.DeleteFile(f, 3)
                Next
            ' An .xdw/.xbd document is rendered page by page into LZW-compressed TIFFs in folder
            ' "a", each named with the next count prefix and the document's base name.
            Case ".XDW", ".XBD"
                '対象イメージファイルを開く
                Using doc As New DocuWorksDocument(vFileName, Nothing, Nothing)
                    Dim filenameWithoutExtension As String = Path.GetFileNameWithoutExtension(vFileName)
                    For Each p As DocuWorksPage In doc.Pages
                        Dim outputFileName As String = Path.Combine(mImageWorkFolderNameA_2_4_14_, $"{mExtractedImageFileNames_2_4_14_.Count + 1}.{filenameWithoutExtension}.tiff")
                        Dim imageOption As New XDW_IMAGE_OPTION
                        Dim imageOptionTiff As New XDW_IMAGE_OPTION_TIFF
                        ' Image pages keep their own horizontal resolution; every other page type
                        ' is rendered at 200 dpi.
                        imageOption.Dpi.Value = If(p.Info.PageType.Value = XDW_PGT.XDW_PGT_IMAGE,
                                            p.Info.HorRes.Value, 200)
                        ' Black-and-white pages are rendered as monochrome, and all other pages as
                        ' full colour.
                        imageOption.Color.Value = If(p.ColorInfo.Color.Value = XDW_PC.XDW_PC_BW,
                            XDW_IMAGE_COLOR.XDW_COLOR_MONO,
                            XDW_IMAGE_COLOR.XDW_COLOR_FULL)
                        imageOptionTiff.Compress.Value = XDW_COMPRESS_TIFF.XDW_CT_TIFF_LZW
                        p.ConvertToImageFile(outputFileName, imageOption, imageOptionTiff)
                        mExtractedImageFileNames_2_4_14_.Add(outputFileName)
                    Next
                End Using
        End Select
        mMsg.MessageOut(FormatMessage($"対象ファイル=""{vFileName}"""), "正常", "")
    End Sub
    ''' <summary>
    ''' イメージを加工する
    ''' </summary>
    Private Sub AdjustImage_2_4_14_(vFileName As String)
        ' Every branch below writes a new path. A file whose extension is outside the list adds
        ' nothing to the adjusted list and so never reaches the PDF.
        Dim outputFileName As String = vFileName
        Dim extension As String = Path.GetExtension(outputFileName).ToUpper
        Select Case extension
            Case ".JPG", ".PNG", ".BMP", ".TIF", ".JPEG", ".TIFF"
                'PDFへの変換元イメージの用紙サイズもしくはDpiが指定されている場合
                If mCurrent.Thread("chkConvertPdfPageSize").DataValue("Checked") = "True" Then
                    Dim paperSizeIndex As Integer = CInt(mCurrent.Thread("cboConvertPdfPageSize").DataValue("SelectedValue"))
                    Dim paperSizeDirection As Integer = CInt(mCurrent.Thread("cboConvertPdfPageDirection").DataValue("SelectedValue"))
                    ' The index is checked before the bitmap is opened, so a bad index fails
                    ' without touching the file.
                    If Not mPaperSize_2_4_14_.ContainsKey(paperSizeIndex) Then
                        '存在しない用紙サイズの指定
                        Throw New Exception($"指定された用紙サイズのインデックスが不正な値です。")
                    End If
                    '用紙サイズは常に幅小さい、高さ大きい
                    Dim paperSize As PaperSize_2_4_14_ = mPaperSize_2_4_14_.Item(paperSizeIndex)
                    ' A direction of 0 keeps portrait and any positive value swaps to landscape.
                    ' Negative values also stay portrait.
                    If 0 < paperSizeDirection Then
                        '0で縦。0より大で横なので、横の場合は幅と高さを逆にする
                        paperSize = paperSize.Swap
                    End If
                    Dim width As Integer = paperSize.Width
                    Dim height As Integer = paperSize.Height
                    Using iBmp As New Bitmap(vFileName)
                        Dim horizontalResolution As Single = 0
                        Dim verticalResolution As Single = 0
                        ' A numeric txtConvertPdfDpi sets both resolutions. Non-numeric text, or a
                        ' value of 0, falls back to the bitmap's own resolution in the next check.
                        If mCurrent.Thread("chkConvertPdfDpi").DataValue("Checked") = "True" Then
                            Dim dpiString = ParseMacro(mCurrent.Thread("txtConvertPdfDpi").DataValue("Text"))
                            If IsNumeric(dpiString) Then
                                horizontalResolution = CDbl(dpiString)
                                verticalResolution = horizontalResolution
                            End If
                        End If
                        If horizontalResolution = 0 OrElse verticalResolution = 0 Then
                            horizontalResolution = iBmp.HorizontalResolution
                            verticalResolution = iBmp.VerticalResolution
                        End If
                        ' Pixel size is millimetres ÷ 25.4 × dpi, rounded when stored as an
                        ' Integer. For example, portrait 210 × 297 mm at 200 dpi gives 1654 × 2339
                        ' pixels.
                        Dim imageWidth As Integer = width * MM_TO_INCH_2_4_14_ * horizontalResolution
                        Dim imageHeight As Integer = height * MM_TO_INCH_2_4_14_ * verticalResolution

                        ' The file is named in folder "b" with the adjusted-count prefix.
                        ' ResizeImage_2_4_14_ may change the extension, so the path it returns is
                        ' the one recorded.
                        outputFileName = Path.Combine(mImageWorkFolderNameB_2_4_14_,
                            $"{mAdjustedImageFileNames_2_4_14_.Count + 1}.{Path.GetFileName(vFileName)}")
                        outputFileName = ResizeImage_2_4_14_(iBmp, imageWidth, imageHeight, horizontalResolution, verticalResolution, outputFileName)
                        mAdjustedImageFileNames_2_4_14_.Add(outputFileName)
                    End Using
                Else
                    '用紙サイズ・Dpiが指定されていない場合はそのままコピーする
                    Dim result As FileSystem2.Result = FileSystem2.CopyFile(vFileName, Path.Combine(mImageWorkFolderNameB_2_4_14_,
                                                                    $"{mAdjustedImageFileNames_2_4_14_.Count + 1}.{Path.GetFileName(vFileName)}"),
                                                                FileSystem2.BehaviorWhenFileExists.SeqNo, FileSystem2.DestinationType.File)
                    ' Without a paper size the image is copied into folder "b" unchanged, and the
                    ' name that SeqNo actually produced is recorded.
                    mAdjustedImageFileNames_2_4_14_.Add(result.DestinationFileName)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' リサイズ
    ''' </summary>
    Private Function ResizeImage_2_4_14_(vImage As Bitmap, vWidth As Integer, vHeight As Integer, horizontalResolution As Single, verticalResolution As Single, vFileName As String) As String
        ' Fits the whole image inside a white vWidth × vHeight canvas without distorting it, saves
        ' the result, and returns the path actually written.
        Dim saveFileName As String = vFileName

        Using resizedBmp As New Bitmap(vWidth, vHeight)
            Using g As Graphics = Graphics.FromImage(resizedBmp)
                g.InterpolationMode =
                    System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g.PixelOffsetMode =
                    System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
                g.CompositingQuality =
                    System.Drawing.Drawing2D.CompositingQuality.HighQuality

                'サイズに合うように描画
                Dim lScaleWidth As Double = vWidth / vImage.Width
                Dim lScaleHeight As Double = vHeight / vImage.Height
                Dim lImageWidth As Single = 0
                Dim lImageHeight As Single = 0

                ' The smaller scale is used so that both sides fit. For example, a 1000 × 2000
                ' image on a 1654 × 2339 canvas has scales of 1.654 and about 1.17, so it is drawn
                ' at about 1170 × 2339 and centred, with about 242 white pixels on each side.
                If lScaleWidth < lScaleHeight Then
                    'lScaleWidthを採用
                    lImageWidth = vImage.Width * lScaleWidth
                    lImageHeight = vImage.Height * lScaleWidth
                Else
                    'lScaleHeightを採用
                    lImageWidth = vImage.Width * lScaleHeight
                    lImageHeight = vImage.Height * lScaleHeight
                End If

                Dim left As Single = CSng((vWidth - lImageWidth) / 2)
                Dim up As Single = CSng((vHeight - lImageHeight) / 2)
                ' The canvas is painted white first, so the margins left by the fit are white
                ' rather than transparent.
                Using lBrush As New SolidBrush(Color.FromArgb(255, 255, 255))
                    g.FillRectangle(lBrush, 0, 0, resizedBmp.Width, resizedBmp.Height)
                End Using
                g.DrawImage(vImage, left, up, lImageWidth, lImageHeight)

                'Dpi設定
                resizedBmp.SetResolution(horizontalResolution, verticalResolution)

                ' Only .jpg and .jpeg stay JPEG. Every other input, such as BMP, PNG or TIFF, is
                ' written as PNG with its extension changed to match.
                Dim fileExt As String = Path.GetExtension(saveFileName).ToLower
                If fileExt = ".jpg" OrElse fileExt = ".jpeg" Then
                    'JPEGの場合、保存時にフォーマットを指定する
                    resizedBmp.Save(saveFileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                Else
                    'JPEG以外の場合、拡張子をpngに
                    saveFileName = Path.Combine(Path.GetDirectoryName(saveFileName), $"{Path.GetFileNameWithoutExtension(saveFileName)}.png")
                    '保存（拡張子に合わせて）
                    resizedBmp.Save(saveFileName, System.Drawing.Imaging.ImageFormat.Png)
                End If
            End Using
        End Using
        ' The caller must record this return value, because it can differ from vFileName.
        Return saveFileName
    End Function

#End Region

#Region "PDF化したファイルを参照"
    ''' <summary>
    ''' インスタンスを生成する
    ''' </summary>
    Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass, ByVal vData As AppDataManagerClass,
                       ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass, ByVal vProcLevel As Integer, ByVal vParent As Object)
        ' The arguments are passed on to the base class, and mProcType set here appears in every
        ' error title this class raises.
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
    Const PROC_TYPE As String = "PDF変換"

    ''' <summary>
    ''' 処理を実行する
    ''' </summary>
    Public Overrides Sub Exec()
        ' Exec reads every option into fields before any conversion starts, because ConvertImage
        ' and the later stages read only those fields. procStep names the phase shown in an error
        ' title, moving from pre-processing to pre-move to move.
        Dim temporaryFolder As String = ""
        Dim convertPdfToFolder As String = ""
        Dim outputFileName As String = ""
        Dim procStep As String = "PDF変換前処理"
        Try
            '2.4.14 イメージファイルを加工してPDFを作成する
            If mCurrent.Exists("txtConvertPdfOutputFile") AndAlso
                Not mCurrent.Exists("txtConvertPdfToFolder") Then
                ' The 2.4.14 route runs when an output file is configured without a destination
                ' folder. That route records its own result, so Exec stops here.
                Exec_2_4_14_()
                Exit Sub
            End If

            ' Clears earlier user data under this step's name before a new result may be added at
            ' the end.
            If mCurrent.Exists("chkConvertPdfSetFileNameToUserData") AndAlso mCurrent.Thread("chkConvertPdfSetFileNameToUserData").DataValue("Checked") = "True" Then
                mUserData.RemoveData(ProcName)
            End If
            'cboConvertPdfDpi入力チェック
            If mCurrent.Exists("cboConvertPdfDpi") AndAlso mCurrent.Thread("cboConvertPdfDpi").DataValue("SelectedValue") = "指定する" Then
                ' Once set, mSpecifiedDpi stays True for this instance. It makes ConvertImage use
                ' mDpi for every page instead of the source's own resolution.
                mSpecifiedDpi = True
            End If
            '5.7.17.	PDFへの変換対象画像のDpi
            If mCurrent.Exists("txtConvertPdfDpi") Then
                Dim dpi As String = ParseMacro(mCurrent.Thread("txtConvertPdfDpi").DataValue("Text"))
                ' The value is checked when DPI is forced or any text was given. "300" sets mDpi
                ' to 300, while "5", "700" or "abc" throws. Empty text without forcing keeps the
                ' default of 200, which still applies to PDF rasterising and to non-image .xdw
                ' pages.
                If mSpecifiedDpi OrElse Not String.IsNullOrEmpty(dpi) Then
                    If Not Double.TryParse(dpi, mDpi) OrElse Not (10 <= mDpi AndAlso mDpi <= 600) Then
                        Throw New AppException($"DPIは 10～600 の範囲で指定してください。 指定された値: {dpi}")
                    End If
                End If
            End If
            '5.7.15.	カラー減色機能
            If mCurrent.Exists("cboConvertPdfColorReduction") Then
                ' Unrecognised choices mean no reduction. The chosen value affects only the TIFF
                ' path of ColorReductionAndCompression and the grayscale flag passed to the PDF
                ' conversion.
                Select Case mCurrent.Thread("cboConvertPdfColorReduction").DataValue("SelectedValue")
                    Case "256色グレースケール"
                        mColorReduction = ColorReduction.GrayScale256
                    Case "白黒高画質"
                        mColorReduction = ColorReduction.MonoDithering2
                    Case "白黒"
                        mColorReduction = ColorReduction.Mono2
                    Case Else
                        mColorReduction = ColorReduction.None
                End Select
            End If
            '5.7.16.	PDF圧縮方式
            If mCurrent.Exists("cboConvertPdfCompress") Then
                ' NORMAL, HIGHQUALITY and HIGHCOMPRESS set JPEG quality to 75, 95 and 25. LOSSLESS
                ' and unknown values leave mJpegQuality unchanged, which is 75 unless something
                ' set it earlier.
                Select Case mCurrent.Thread("cboConvertPdfCompress").DataValue("SelectedValue")
                    Case "NORMAL"
                        mCompressMethod = CompressMethod.Normal
                        mJpegQuality = 75
                    Case "LOSSLESS"
                        mCompressMethod = CompressMethod.Lossless
                    Case "HIGHQUALITY"
                        mCompressMethod = CompressMethod.HighQuality
                        mJpegQuality = 95
                    Case "HIGHCOMPRESS"
                        mCompressMethod = CompressMethod.HighCompress
                        mJpegQuality = 25
                    Case Else
                        mCompressMethod = CompressMethod.Normal
                End Select
            End If
            'PDFをイメージに変換するオプションを取得する
            If mCurrent.Exists("chkConvertPdfBeforePdfToImageAntiAliasingText") AndAlso
                mCurrent.Thread("chkConvertPdfBeforePdfToImageAntiAliasingText").Exists("Checked") Then
                ' Each anti-aliasing flag is overwritten only when the Checked text parses as a
                ' Boolean. Otherwise the field keeps its default of False.
                Dim tempString As String = mCurrent.Thread("chkConvertPdfBeforePdfToImageAntiAliasingText").DataValue("Checked")
                Dim newValue As Boolean = False
                If Boolean.TryParse(tempString, newValue) Then
                    mPdfToImageAntiAliasingText = newValue
                End If
            End If
            If mCurrent.Exists("chkConvertPdfBeforePdfToImageAntiAliasingImage") AndAlso
                mCurrent.Thread("chkConvertPdfBeforePdfToImageAntiAliasingImage").Exists("Checked") Then
                Dim tempString As String = mCurrent.Thread("chkConvertPdfBeforePdfToImageAntiAliasingImage").DataValue("Checked")
                Dim newValue As Boolean = True
                If Boolean.TryParse(tempString, newValue) Then
                    mPdfToImageAntiAliasingImage = newValue
                End If
            End If
            If mCurrent.Exists("chkConvertPdfBeforePdfToImageAntiAliasingPath") AndAlso
                mCurrent.Thread("chkConvertPdfBeforePdfToImageAntiAliasingPath").Exists("Checked") Then
                Dim tempString As String = mCurrent.Thread("chkConvertPdfBeforePdfToImageAntiAliasingPath").DataValue("Checked")
                Dim newValue As Boolean = True
                If Boolean.TryParse(tempString, newValue) Then
                    mPdfToImageAntiAliasingPath = newValue
                End If
            End If

            '一時フォルダを作成
            temporaryFolder = AppCommonClass.GetTempFolder("", False)
            ' A fresh temporary folder holds the work folders and the finished PDF until the PDF
            ' is moved to its destination.
            Directory.CreateDirectory(temporaryFolder)

            ' The paper-size table is loaded before the loops, because SetPaperSize inside
            ' ConvertImage reads it for every page.
            LoadPaperSetting(mPaperSizeInfo)

            '変換先フォルダ
            convertPdfToFolder = ParseMacro(mCurrent.Thread("txtConvertPdfToFolder").DataValue("Text"))
            ' Characters not allowed in a path are removed after macro expansion.
            convertPdfToFolder = FileSystemClass.DeleteCanNotUseFilePath(convertPdfToFolder)

            Using workFolder As New SafeWorkFolder(temporaryFolder, "convertPdf")
                '変換対象ファイル
                Dim targetFile As String = mCurrent.Thread("cboConvertPdfTargetFile").DataValue("SelectedValue")
                ' Each loop returns the path of the temporary PDF. Any other selected value leaves
                ' outputFileName empty.
                Select Case targetFile
                    Case "GroupFiles"
                        '出力先にグループ化ファイルがついている場合
                        outputFileName = LoopGroupFiles(workFolder.Path, convertPdfToFolder)
                    Case "FileName"
                        'FileNameの場合
                        outputFileName = LoopFileName(workFolder.Path, convertPdfToFolder)
                End Select

                procStep = "移動前処理"
                'ファイル名称変更
                Dim renameFileName As String = Path.GetFileName(outputFileName)
                ' The rename text replaces only the file name, and unusable characters are removed
                ' after macro expansion.
                If mCurrent.Thread("chkConvertPdfRename").DataValue("Checked") = "True" Then
                    renameFileName = ParseMacro(mCurrent.Thread("txtConvertPdfRename").DataValue("Text"))
                    renameFileName = FileSystemClass.DeleteCanNotUseFileName(renameFileName)
                End If
                '同一ファイルがある時の動作
                Dim behaviorWhenFileExists As String = "SeqNo"      '枝番
                ' The comparison ignores case. Anything other than "overwrite" keeps SeqNo
                ' numbering.
                If mCurrent.Thread("cboConvertPdfOverlap").DataValue("SelectedValue").ToLower = "overwrite" Then
                    behaviorWhenFileExists = "Overwrite"            '上書き
                End If

                Dim moveToFileName As String = Path.Combine(convertPdfToFolder, renameFileName)
                '出力ファイル名が含まれている場合
                If mCurrent.Exists("txtConvertPdfOutputFile") Then
                    ' When txtConvertPdfOutputFile exists, its expanded text replaces both the
                    ' folder and the renamed file name.
                    moveToFileName = ParseMacro(mCurrent.Thread("txtConvertPdfOutputFile").DataValue("Text"))
                End If


                ' MoveFile returns the final destination name, which differs from the requested
                ' one when SeqNo numbering applies. That final name is the one recorded and
                ' reported.
                procStep = "移動処理"
                '変換先へ移動、上書き時は上書きコピーして一時フォルダも削除する
                moveToFileName = FileSystem2.MoveFile(outputFileName, moveToFileName, behaviorWhenFileExists, "File", "CopyDelete").DestinationFileName

                '原稿ファイル作成成功時の処理
                mData.AddObjectByName(ProcName, moveToFileName, AppDataManagerClass.enumObjectTypeByName.ConvertPdfFile)
                ' The output path and True are both recorded only after the move has succeeded.
                mData.AddObjectByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

                Dim stringFrom As String = ""
                ' The message names the single source, or the first source plus the count of the
                ' others; with three sources it shows the first followed by 他2個.
                If inputFileList.Count = 1 Then
                    stringFrom = inputFileList.Item(0)
                Else
                    stringFrom = inputFileList.Item(0) & $" 他{inputFileList.Count - 1}個のファイル"
                End If
                mMsg.MessageOut(
                    FormatMessage(
                        $"変換先=""{stringFrom}"" " & $"変換先=""{moveToFileName}"""
                    ), "正常", "")

                'ユーザデータ設定
                If mCurrent.Exists("chkConvertPdfSetFileNameToUserData") AndAlso mCurrent.Thread("chkConvertPdfSetFileNameToUserData").DataValue("Checked") = "True" Then
                    ' The final path is stored in a user-data thread named after the step, the
                    ' same thread that the start of Exec cleared.
                    mUserData.CreateThread(ProcName).AddData(moveToFileName, "")
                End If
            End Using
        Catch op As AppException
            ' AppException passes through unchanged, without a result being recorded here.
            Throw op
        Catch procEx As Exception
            ' Other exceptions record False and get a title that includes the phase held in
            ' procStep.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(procEx.Message) With {
                .TitleMessage = $"{mProcType} ({ProcName}) {procStep}でエラー"
            }
        End Try
    End Sub

    ''' <summary>
    ''' Converts every record of the current loop's file list into page TIFFs through ConvertImage,
    ''' re-encodes them, and builds one PDF in aTempFolder, named after the first record with .pdf,
    ''' then returns that path. The local inputFileList collects the page TIFFs that ConvertImage
    ''' adds, while Me.inputFileList collects the source paths for Exec's message. The progress bar
    ''' pushed at the start is popped in Finally.
    ''' </summary>
    Private Function LoopGroupFiles(aTempFolder As String, aConvertPdfToFolder As String) As String
        Dim outputFileName As String = ""
        Try
            ' fileNo starts at 1 and becomes the per-input prefix of the page TIFF names, so pages
            ' from different inputs never collide.
            Dim fileNo As Integer = 1
            Dim inputFileList As New List(Of String)
            If mMsg.ProgressBarStack.Count = 0 Then
                'プログレスバーのスタックが空の場合
                mMsg.ProgressBarStack.Push(1)
            Else
                'プログレスバーのスタックが空でない場合（ダイアログの中にダイアログ）
                'スタックの上から2番目を取得して1を加算して変数に設定する
                Dim i As Integer = mMsg.ProgressBarStack.Peek
                mMsg.ProgressBarStack.Push(i + 1)
            End If
            ' The record count is computed once and reapplied to the bar after each file, because
            ' ConvertImage resets this same bar for its own page count.
            Dim recCount As Integer = GetFileListGroupRecordCount(GetTreeLevel(mCurrent.Parent.Parent.GetPathOfKey))
            With mMsg.ProgressBarStack
                mMsg.Clear($"プログレスバー{.Peek}")
                mMsg.SetMax($"プログレスバー{.Peek}", recCount)
            End With

            Using workFolder As New SafeWorkFolder(aTempFolder, "loopGroupFiles")
                ReadCurrentLoopFileList(
                    Sub(args As BaseDatabase.EventArgsRead)
                        Dim convertFileName As String = System.IO.Path.Combine(args.Field.GetString("Path"), args.Field.GetString("FileName"))
                        Me.inputFileList.Add(convertFileName)

                        ' Only the first record gives the PDF its name.
                        If outputFileName = "" Then
                            outputFileName = $"{Path.GetFileNameWithoutExtension(convertFileName)}.pdf"
                        End If
                        ' ConvertImage writes the page TIFFs into aTempFolder and appends them to
                        ' the local inputFileList.
                        ConvertImage(convertFileName, fileNo, inputFileList, aTempFolder, aConvertPdfToFolder)
                        With mMsg.ProgressBarStack
                            ' Restores the file-level bar that ConvertImage reused for pages.
                            ' After file 2 of 5, for example, it sets the maximum to 5 and the
                            ' value to 1, then counts up to 2.
                            mMsg.SetMax($"プログレスバー{.Peek}", recCount)
                            mMsg.SetValue($"プログレスバー{.Peek}", fileNo - 1)
                            mMsg.CountUp($"プログレスバー{.Peek}", 1)
                        End With
                        fileNo += 1
                    End Sub
                    )

                ' The re-encoded copies go to their own work folder. Under the lossless method a
                ' copy has the same name as its page TIFF, such as 1_1.tiff, and would otherwise
                ' overwrite it.
                Using colorReductionWorkFolder As New SafeWorkFolder(aTempFolder, "colorReductionAndCompression")
                    Dim colorReducedFileNames As IEnumerable(Of String) = ColorReductionAndCompression(inputFileList, colorReductionWorkFolder.Path)

                    outputFileName = System.IO.Path.Combine(aTempFolder, outputFileName)
                    '減色・圧縮の処理
                    ConvertImageToPdf(colorReducedFileNames, outputFileName)

                End Using

            End Using

        Catch doEx As BelvoRo.DocuWorksException
            ' Only DocuWorksException is handled here, with its API message added. Other
            ' exceptions propagate, and the Finally pop still runs.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(doEx.ErrorMessageSituation) With {
                .TitleMessage = $"{mProcType} ({ProcName}) {"LoopGroupFiles"}でエラー",
                .DwApi = doEx.ErrorMessage,
                .DetailMessage = doEx.ErrorMessageSituation
            }
        Finally
            ' The pop is in Finally, so an error inside the loop still restores the caller's bar
            ' number.
            If 0 < mMsg.ProgressBarStack.Count Then
                mMsg.ProgressBarStack.Pop()
            End If
        End Try
        Return outputFileName
    End Function

    ''' <summary>
    ''' 対象フォルダ中にグループ化ファイルがない場合のループ処理
    ''' </summary>
    Private Function LoopFileName(aTempFolder As String, aConvertPdfToFolder As String) As String
        Dim outputFileName As String = ""
        Try

            If mMsg.ProgressBarStack.Count = 0 Then
                'プログレスバーのスタックが空の場合
                mMsg.ProgressBarStack.Push(1)
            Else
                'プログレスバーのスタックが空でない場合（ダイアログの中にダイアログ）
                'スタックの上から2番目を取得して1を加算して変数に設定する
                Dim i As Integer = mMsg.ProgressBarStack.Peek
                mMsg.ProgressBarStack.Push(i + 1)
            End If
            ' Each piece of the expanded text is one input path. An empty piece reaches
            ' ConvertImage and fails its extension check.
            Dim targetFileNameList() As String = ParseMacro(mCurrent.Thread("txtConvertPdfTargetFile").DataValue("Text")).Split("|")
            Dim recCount As Integer = targetFileNameList.Length
            With mMsg.ProgressBarStack
                mMsg.Clear($"プログレスバー{.Peek}")
                mMsg.SetMax($"プログレスバー{.Peek}", recCount)
            End With

            Dim copyFrom As String = ""
            Dim inputFileList As New List(Of String)
            Dim fileNo As Integer = 1
            Using workFolder As New SafeWorkFolder(aTempFolder, "loopFileName")
                For Each convertFileName As String In targetFileNameList
                    Me.inputFileList.Add(convertFileName)
                    Dim fileNameWithoutExtension As String = Path.GetFileNameWithoutExtension(convertFileName)
                    ' copyFrom holds only the PDF file name, taken from the first input.
                    If copyFrom = "" Then
                        copyFrom = $"{fileNameWithoutExtension}.pdf"
                    End If
                    ConvertImage(convertFileName, fileNo, inputFileList, workFolder.Path, aConvertPdfToFolder)
                    With mMsg.ProgressBarStack
                        mMsg.SetMax($"プログレスバー{.Peek}", recCount)
                        mMsg.SetValue($"プログレスバー{.Peek}", fileNo - 1)
                        mMsg.CountUp($"プログレスバー{.Peek}", 1)
                    End With
                    fileNo += 1
                Next
                Using colorReductionWorkFolder As New SafeWorkFolder(aTempFolder, "colorReductionAndCompression")
                    Dim colorReducedFileNames As IEnumerable(Of String) = ColorReductionAndCompression(inputFileList, colorReductionWorkFolder.Path)

                    outputFileName = System.IO.Path.Combine(aTempFolder, copyFrom)
                    '減色・圧縮の処理
                    ConvertImageToPdf(colorReducedFileNames, outputFileName)
                End Using
            End Using

        Catch doEx As BelvoRo.DocuWorksException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(doEx.ErrorMessageSituation) With {
                .TitleMessage = $"{mProcType} ({ProcName}) {"LoopFileName"}でエラー",
                .DwApi = doEx.ErrorMessage,
                .DetailMessage = doEx.ErrorMessageSituation
            }
        Finally
            If 0 < mMsg.ProgressBarStack.Count Then
                mMsg.ProgressBarStack.Pop()
            End If
        End Try
        Return outputFileName
    End Function

    ''' <summary>
    ''' PDFをイメージに変換する
    ''' </summary>
    ''' <param name="pdfFileName">PDFファイルのパス</param>
    ''' <param name="temporaryFolder">イメージファイル出力先となる作業用フォルダ</param>
    ''' <returns>変換して出力されたイメージファイルのパス（拡張子は問わない、JPEG/PNG/BMP/EMF/TIFFのいずれか、ページ番号順）</returns>
    Private Function ConvertPdfToImage(pdfFileName As String, temporaryFolder As String) As IEnumerable(Of String)
        ' Rasterises a PDF into temporaryFolder at mDpi, using the three anti-aliasing flags.
        ' Meanwhile a background task polls the PDF object every 100 ms to drive the current
        ' progress bar and to cancel the conversion when the app is cancelled. Returns the page
        ' image paths in the order of the result thread's keys.
        Dim result As String() = {}
        Dim pdfObject = mAppExec.AppMacro.DataManager.GetPdf
        Dim resultData As New BelvoRo.Data.DataClass

        '一度空の呼び出しを行わないと正しい値を返さない
        With mMsg.ProgressBarStack
            mMsg.Clear($"プログレスバー{.Peek}")
        End With
        pdfObject.WriteProgress(0, 0)
        ' This thread sets finished once ConvertToImage returns, which ends the poll loop. On
        ' cancel the poller also ends itself, after filling the bar.
        Dim finished As Boolean = False
        Task.Run(
            Sub()
                ' Exceptions in the poller are swallowed, so a progress-display error never fails
                ' the conversion.
                Try
                    Dim nowValue As Integer = 0
                    Dim maxValue As Integer = 0
                    While Not finished
                        If mAppExec.Cancel Then
                            pdfObject.Cancel()
                            With mMsg.ProgressBarStack
                                mMsg.SetValue($"プログレスバー{.Peek}", maxValue)
                            End With
                            Exit Sub
                        End If
                        Dim convertedCurrent As Integer = 0
                        Dim convertedMax As Integer = 0
                        pdfObject.GetProgress(convertedCurrent, convertedMax)
                        ' The bar's maximum is set only once, on the first positive total. Later
                        ' reports update only the value, and nothing is shown while the total is
                        ' still 0.
                        If nowValue <> convertedCurrent OrElse maxValue <> convertedMax Then
                            If maxValue = 0 AndAlso 0 < convertedMax Then
                                With mMsg.ProgressBarStack
                                    mMsg.SetMax($"プログレスバー{.Peek}", convertedMax)
                                End With
                                maxValue = convertedMax
                            End If
                            If 0 < maxValue Then
                                nowValue = convertedCurrent
                                maxValue = convertedMax
                                With mMsg.ProgressBarStack
                                    mMsg.SetValue($"プログレスバー{.Peek}", convertedCurrent)
                                End With
                            End If
                        End If
                        Task.Delay(100).Wait()
                    End While
                Catch
                End Try
            End Sub)
        ' The conversion runs synchronously on the calling thread; only the progress reporting
        ' runs concurrently.
        resultData = pdfObject.ConvertToImage(pdfFileName, temporaryFolder, mDpi, mPdfToImageAntiAliasingText, mPdfToImageAntiAliasingImage, mPdfToImageAntiAliasingPath)
        finished = True

        Dim resultCode As Integer = 0
        Dim resultCodeString As String = If(resultData.Exists("resultCode"), resultData.DataValue("resultCode"), String.Empty)
        ' A non-numeric code counts as failure, a positive code throws the message, and a negative
        ' code adds the exception text.
        If Not Integer.TryParse(resultCodeString, resultCode) Then
            Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeString}")
        End If
        Dim message As String = If(resultData.Exists("message"), resultData.DataValue("message"), String.Empty)
        Dim ex As String = If(resultData.Exists("ex"), resultData.DataValue("ex"), String.Empty)
        If 0 < resultCode Then
            '正常な警告
            Throw New Exception(message)
        ElseIf resultCode < 0 Then
            'エラー
            Throw New Exception($"{message}{vbCrLf}{ex}")
        Else
            ' On success the paths must be under convertedImageFileNames with DataType 2. Anything
            ' else is an error, even when the code is 0.
            If resultData.Exists("convertedImageFileNames") AndAlso resultData.DataType("convertedImageFileNames") = 2 Then
                Dim threadData As BelvoRo.Data.DataClass = resultData.Thread("convertedImageFileNames")
                Dim resultList As New List(Of String)
                For Each eachKey In threadData.Key
                    resultList.Add(threadData.DataValue(eachKey))
                Next
                result = resultList.ToArray
            Else
                Throw New Exception("イメージファイルのキーが見つかりません。")
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' イメージファイルからPDFを作成する
    ''' </summary>
    ''' <param name="imageFileNames">変換対象のイメージファイル一覧</param>
    ''' <param name="outputPdfFileName">変換後のPDFファイルパス</param>
    Private Sub ConvertImageToPdf(imageFileNames As IEnumerable(Of String), outputPdfFileName As String)
        ' Builds the PDF from the image list through the shared PDF object, with the same progress
        ' polling and cancel handling as ConvertPdfToImage. The order of the list becomes the page
        ' order.
        Dim imageFiles As New BelvoRo.Data.DataClass
        For Each f In imageFileNames
            imageFiles.AddData(f, "")
        Next

        Dim pdfObject = mAppExec.AppMacro.DataManager.GetPdf
        Dim resultData As New BelvoRo.Data.DataClass

        '一度空の呼び出しを行わないと正しい値を返さない
        With mMsg.ProgressBarStack
            mMsg.Clear($"プログレスバー{.Peek}")
        End With
        pdfObject.WriteProgress(0, 0)
        Dim finished As Boolean = False
        Task.Run(
            Sub()
                Try
                    Dim nowValue As Integer = 0
                    Dim maxValue As Integer = 0
                    While Not finished
                        If mAppExec.Cancel Then
                            pdfObject.Cancel()
                            With mMsg.ProgressBarStack
                                mMsg.SetValue($"プログレスバー{.Peek}", maxValue)
                            End With
                            Exit Sub
                        End If
                        Dim convertedCurrent As Integer = 0
                        Dim convertedMax As Integer = 0
                        pdfObject.GetProgress(convertedCurrent, convertedMax)
                        If nowValue <> convertedCurrent OrElse maxValue <> convertedMax Then
                            If maxValue = 0 AndAlso 0 < convertedMax Then
                                With mMsg.ProgressBarStack
                                    mMsg.SetMax($"プログレスバー{.Peek}", convertedMax)
                                End With
                                maxValue = convertedMax
                            End If
                            If 0 < maxValue Then
                                nowValue = convertedCurrent
                                maxValue = convertedMax
                                With mMsg.ProgressBarStack
                                    mMsg.SetValue($"プログレスバー{.Peek}", convertedCurrent)
                                End With
                            End If
                        End If
                        Task.Delay(100).Wait()
                    End While
                Catch
                End Try
            End Sub)
        ' Grayscale output is requested only for GrayScale256, and the JPEG quality comes from the
        ' compression choice.
        resultData = pdfObject.ConvertFromImage(imageFiles, outputPdfFileName, mColorReduction = ColorReduction.GrayScale256, mJpegQuality)
        finished = True

        Dim resultCode As Integer = 0
        Dim resultCodeString As String = If(resultData.Exists("resultCode"), resultData.DataValue("resultCode"), String.Empty)
        If Not Integer.TryParse(resultCodeString, resultCode) Then
            Throw New Exception($"内部モジュールの結果コードの取得に失敗しました。 {resultCodeString}")
        End If
        Dim message As String = If(resultData.Exists("message"), resultData.DataValue("message"), String.Empty)
        Dim ex As String = If(resultData.Exists("ex"), resultData.DataValue("ex"), String.Empty)
        ' On code 0 there is nothing to read back, because the caller already holds the output
        ' path.
        If 0 < resultCode Then
            '正常な警告
            Throw New Exception(message)
        ElseIf resultCode < 0 Then
            'エラー
            Throw New Exception($"{message}{vbCrLf}{ex}")
        End If
    End Sub

    ''' <summary xml:space="preserve">
    ''' ファイルを一時フォルダにコピーする
    ''' </summary>
    ''' <param name="aFilePath">ファイルパス</param>
    ''' <param name="aNo">番号（ループ回数）</param>
    ''' <param name="aFileList">ファイル一覧</param>
    ''' <param name="aTempFolder">一時フォルダ</param>
    Public Sub ConvertImage(aFilePath As String, aNo As Integer, aFileList As List(Of String), aTempFolder As String, aConvertPdfToFolder As String)
        ' Turns one input file into one TIFF per page in aTempFolder, named <aNo>_<page>.tiff, or
        ' <aNo>.tiff for a single image, and appends each path to aFileList in page order. Every
        ' page goes through saveAsSizeFalseAction, which may fit it to a paper size first. Any
        ' failure records False and is rethrown as an AppException whose detail names the source
        ' and the destination.
        Dim procStep As String = "前処理"
        Try

            '入力のチェック
            CheckError()

            ' The extension check runs after CheckError, so a missing destination folder is
            ' reported before an unsupported file type.
            Select Case Path.GetExtension(aFilePath).ToLower()
                Case ".tif", ".tiff", ".jpg", ".jpeg", ".png", ".bmp", ".pdf", ".xdw", ".xbd"
                    '対象なので変換を行う
                    'PDF変換
                Case Else
                    '対象拡張子になっていないのでエラー
                    Throw New Exception($"PDF変換の入力画像ファイルはTIFF,JPEG,PNG,BMPのいずれか、DocuWorks文書はXDW,XBDのいずれか、または、PDFファイルを指定してください。")
            End Select

            'ファイル名称変更
            If mCurrent.Thread("chkConvertPdfRename").DataValue("Checked") = "True" Then
                FileSystemClass.DeleteCanNotUseFileName(ParseMacro(mCurrent.Thread("txtConvertPdfRename").DataValue("Text")))
            End If

            ' These values are read once per file and captured by the lambda below.
            Dim t_cboConvertPdfSizePattern As String = mCurrent.Thread("cboConvertPdfSizePattern").DataValue("SelectedValue")
            Dim t_cboConvertPdfSizeSelect As String = mCurrent.Thread("cboConvertPdfSizeSelect").DataValue("SelectedValue")

            ' Saves one page as TIFF. For NearSizeFit and DefinitionSize the page is first
            ' stretched to the chosen paper at the page's DPI; otherwise it is saved unchanged. In
            ' both cases the resolution is then written into the file and the path is appended to
            ' aFileList.
            Dim saveAsSizeFalseAction As Action(Of Bitmap, String) =
                Sub(inputBmp, outputFileName)
                    Select Case t_cboConvertPdfSizePattern
                        Case "NearSizeFit", "DefinitionSize"
                            Dim createOpteion As New XDW_CREATE_OPTION_EX2
                            Select Case t_cboConvertPdfSizePattern
                                Case "NearSizeFit"
                                    SetPaperSize("最も近い定型サイズ", "", inputBmp, createOpteion)
                                Case "DefinitionSize"
                                    SetPaperSize("指定サイズ", t_cboConvertPdfSizeSelect, inputBmp, createOpteion)
                                Case Else
                            End Select

                            Dim dwHowRes As Double = inputBmp.HorizontalResolution
                            Dim dwVerRes As Double = inputBmp.VerticalResolution
                            ' Without a forced DPI the page's own resolution is used, so a 300 dpi
                            ' page stays at 300 dpi at its new pixel size.
                            If mSpecifiedDpi Then
                                dwHowRes = mDpi
                                dwVerRes = mDpi
                                ' The resized copy and the file carry the DPI its pixels are computed at.
                                inputBmp.SetResolution(CSng(mDpi), CSng(mDpi))
                            End If

                            ' Paper sizes are in hundredths of a millimetre. At 200 dpi, 21000 ×
                            ' 29700 gives CInt(210 × 200 / 25.4) = 1654 by CInt(297 × 200 / 25.4)
                            ' = 2339 pixels. ResizeImage stretches to exactly that size, so the
                            ' aspect ratio follows the paper rather than the image.
                            Dim resizeWidth As Integer = CInt(((createOpteion.Width.Value / 100) * dwHowRes) / 25.4)
                            Dim resizeHeight As Integer = CInt(((createOpteion.Height.Value / 100) * dwVerRes) / 25.4)
                            Using imgBmp As Bitmap = ResizeImage(inputBmp, resizeWidth, resizeHeight)
                                imgBmp.Save(outputFileName, System.Drawing.Imaging.ImageFormat.Tiff)
                            End Using
                        Case Else
                            ' Other patterns keep the page's pixel size.
                            inputBmp.Save(outputFileName, System.Drawing.Imaging.ImageFormat.Tiff)
                    End Select
                    ' The resolution is taken from inputBmp, which carries the forced DPI if one
                    ' was set.
                    WriteResolution(outputFileName, inputBmp)
                    aFileList.Add(outputFileName)
                End Sub

            Select Case Path.GetExtension(aFilePath).ToLower()
                '@変換元：PDF
                Case ".pdf"
                    '@作業用フォルダ
                    Using workFolder As New SafeWorkFolder(aTempFolder, "pdfToImageSafeWorkFolder")
                        ' Page images from the PDF object are read in page order. Each is saved
                        ' into aTempFolder as its own TIFF before the sub work folder is disposed.
                        Dim imageFiles As IEnumerable(Of String) = ConvertPdfToImage(aFilePath, workFolder.Path)
                        ' The current bar is reused for pages; the caller restores the file-level
                        ' values after this method returns.
                        Dim totalCount As Integer = imageFiles.Count
                        With mMsg.ProgressBarStack
                            mMsg.Clear($"プログレスバー{.Peek}")
                            mMsg.SetMax($"プログレスバー{.Peek}", totalCount)
                        End With

                        Dim pageNo As Integer = 1
                        For Each f In imageFiles
                            Using srcBmp As New Bitmap(f)
                                Dim outputFileName As String = Path.Combine(aTempFolder, $"{aNo}_{pageNo}.tiff")
                                saveAsSizeFalseAction(srcBmp, outputFileName)
                            End Using
                            With mMsg.ProgressBarStack
                                mMsg.CountUp($"プログレスバー{.Peek}", 1)
                            End With
                            pageNo += 1
                        Next
                    End Using
                    '@変換元：DocuWorks文書
                Case ".xdw", ".xbd"
                    '対象イメージファイルを開く
                    Using dwDoc As New DocuWorksDocument(aFilePath, Nothing, Nothing)
                        With mMsg.ProgressBarStack
                            mMsg.Clear($"プログレスバー{.Peek}")
                            mMsg.SetMax($"プログレスバー{.Peek}", dwDoc.Info.Pages.Value)
                        End With

                        For Each dwPage As DocuWorksPage In dwDoc.Pages

                            '@キャンセル処理
                            If mAppExec.Cancel Then
                                ' procStep is set just before throwing, so the error title names
                                ' this phase.
                                procStep = "DocuWorks文書ファイル変換処理"
                                Throw New Exception($"キャンセルされました。")
                            End If

                            Dim inputOptBase As New XDW_IMAGE_OPTION
                            ' Starts at 200 dpi in full colour. A forced DPI overrides this for
                            ' every page; otherwise image pages keep their native horizontal
                            ' resolution and all other pages use mDpi.
                            inputOptBase.Dpi.Value = 200
                            inputOptBase.Color.Value = XDW_IMAGE_COLOR.XDW_COLOR_FULL

                            If mSpecifiedDpi Then
                                inputOptBase.Dpi.Value = mDpi
                            Else
                                If dwPage.Info.PageType.Value = XDW_PGT.XDW_PGT_IMAGE Then
                                    '原寸でない場合の解像度を変更
                                    inputOptBase.Dpi.Value = dwPage.Info.HorRes.Value
                                Else
                                    inputOptBase.Dpi.Value = mDpi
                                End If
                            End If

                            '一時フォルダ内でコピーと移動
                            Using srcBmp As Bitmap = dwPage.ConvertToBitmap(inputOptBase)
                                ' Page numbers come from the document itself, so the file names
                                ' follow its numbering rather than a local counter.
                                Dim outputFileName As String = Path.Combine(aTempFolder, $"{aNo}_{dwPage.No}.tiff")
                                saveAsSizeFalseAction(srcBmp, outputFileName)
                            End Using

                            '@プログレスバーのカウントアップ
                            With mMsg.ProgressBarStack
                                Dim tempLog As String = $"プログレスバー{.Peek}"
                                mMsg.CountUp(tempLog, 1)
                            End With
                        Next
                    End Using
                Case ".tif", ".tiff"
                    'tiffの1枚目に複数のイメージがある場合あり
                    Using splitWorkFolder As New SafeWorkFolder(aTempFolder, "")
                        ' The TIFF is split into single-frame files in a nested work folder, so
                        ' each frame is opened as its own bitmap, and pageNo numbers the frames
                        ' from 1.
                        Dim splitFileList As String() = DocuWorks.SplitImage(aFilePath, splitWorkFolder.Path)

                        With mMsg.ProgressBarStack
                            mMsg.Clear($"プログレスバー{.Peek}")
                            mMsg.SetMax($"プログレスバー{.Peek}", splitFileList.Length)
                        End With

                        'ファイルの存在するフォルダが選択されている時は移動
                        Dim pageNo = 1
                        For Each iFile In splitFileList

                            '@キャンセル処理
                            If mAppExec.Cancel Then
                                procStep = "マルチフレームtiffファイル変換処理"
                                Throw New Exception($"キャンセルされました。")
                            End If
                            Dim outputFileName = Path.Combine(aTempFolder, $"{aNo}_{pageNo}.tiff")
                            Using srcBmp As New Bitmap(iFile)
                                saveAsSizeFalseAction(srcBmp, outputFileName)
                            End Using
                            '@プログレスバーのカウントアップ
                            With mMsg.ProgressBarStack
                                Dim tempLog As String = $"プログレスバー{.Peek}"
                                mMsg.CountUp(tempLog, 1)
                            End With

                            pageNo += 1
                        Next
                    End Using
                Case Else
                    ' Single-image formats (JPEG, PNG, BMP) produce one TIFF named only by aNo.
                    Dim outputFileName = Path.Combine(aTempFolder, $"{aNo}.tiff")
                    ' Read through a stream: MONO_IOMAP maps no path given to libgdiplus.
                    Dim bytes As Byte() = File.ReadAllBytes(aFilePath)
                    Using srcBmp As New Bitmap(New MemoryStream(bytes))
                        ' libgdiplus reads a BMP's resolution as 0: take the header's (pixels per metre), else 96 dpi.
                        Dim bmpDpi = Function(offset As Integer) If(BitConverter.ToInt32(bytes, offset) > 0, BitConverter.ToInt32(bytes, offset) * 0.0254F, 96.0F)
                        ' Applied only when the decoded format is BMP; other formats keep the
                        ' resolution their decoder reports.
                        If srcBmp.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Bmp) Then srcBmp.SetResolution(bmpDpi(38), bmpDpi(42))
                        saveAsSizeFalseAction(srcBmp, outputFileName)
                    End Using
            End Select

        Catch doEx As BelvoRo.DocuWorksException
            ' The exception's API message goes into DwApi, while the situation text becomes the
            ' main and detail message.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(doEx.ErrorMessageSituation) With {
                .TitleMessage = $"{mProcType} ({ProcName}) {procStep}でエラー",
                .DwApi = doEx.ErrorMessage,
                .DetailMessage = $"変換元=""{aFilePath}"" " & $"変換先=""{aConvertPdfToFolder}"""
            }
        Catch appEx As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw appEx
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {
                .TitleMessage = $"{mProcType} ({ProcName}) {procStep}でエラー",
                .DetailMessage = $"変換元=""{aFilePath}"" " & $"変換先=""{aConvertPdfToFolder}"""
            }
        End Try

    End Sub

    ''' <summary>
    ''' リサイズ
    ''' </summary>
    Private Function ResizeImage(inputBmp As Bitmap, resizeWidth As Integer, resizeHeight As Integer) As Bitmap

        ' Stretches the whole bitmap to exactly resizeWidth × resizeHeight as 24-bit RGB, without
        ' keeping the aspect ratio, and copies the input's resolution. The caller owns the
        ' returned bitmap and must dispose of it.
        Dim pixelFormat As New System.Drawing.Imaging.PixelFormat
        pixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb

        Dim resizedBmp As New Bitmap(resizeWidth, resizeHeight, pixelFormat)
        Using g As Graphics = Graphics.FromImage(resizedBmp)
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
            g.DrawImage(inputBmp, 0, 0, resizeWidth, resizeHeight)
        End Using

        '解像度も設定する
        resizedBmp.SetResolution(inputBmp.HorizontalResolution, inputBmp.VerticalResolution)
        Return resizedBmp
    End Function

    ''' <summary>
    ''' 保存した TIFF・JPEG・BMP・PNG ファイルに元の画像の解像度を書き込む。Mono の libgdiplus は BMP には常に 96dpi を
    ''' 書き、ほかには解像度を書かず、そのままでは PDF のページが 96dpi の大きさになる。
    ''' </summary>
    Friend Shared Sub WriteResolution(fileName As String, source As Image)
        ' Identifies the format from the leading bytes or from a .jpeg extension, then patches or
        ' re-saves the file in place. Resolutions are converted to pixels per metre by dividing
        ' dpi by 0.0254, so 200 dpi becomes 7874.
        Dim bytes As Byte() = System.IO.File.ReadAllBytes(fileName)
        Dim ppm As Byte()() = {BitConverter.GetBytes(CInt(source.HorizontalResolution / 0.0254)), BitConverter.GetBytes(CInt(source.VerticalResolution / 0.0254))}
        ' The pixels-per-metre fields are copied straight into the header, relying on
        ' BitConverter's byte order matching the little-endian BMP layout on a little-endian
        ' machine.
        If bytes(0) = AscW("B"c) AndAlso bytes(1) = AscW("M"c) Then
            'BMP は情報ヘッダーの横・縦の解像度 (pixels per metre)
            ppm(0).CopyTo(bytes, 38) : ppm(1).CopyTo(bytes, 42)
            System.IO.File.WriteAllBytes(fileName, bytes)
        ElseIf bytes(0) = &H89 Then
            'PNG は IHDR の後に pHYs チャンク (横・縦の pixels per metre、単位 1 = metre) を挟む。CRC は型とデータの CRC-32
            Dim chunk As Byte() = New Byte() {0, 0, 0, 9, &H70, &H48, &H59, &H73}.Concat(ppm(0).Reverse()).Concat(ppm(1).Reverse()).Concat({CByte(1)}).ToArray()
            ' The chunk is a 4-byte length of 9, a 4-byte type, two big-endian 32-bit values
            ' (hence the Reverse) and a unit byte of 1. The CRC follows the standard reflected
            ' CRC-32 over the type and data, starting from all ones and inverted at the end.
            Dim crc As UInteger = &HFFFFFFFFUI
            For Each b As Byte In chunk.Skip(4)
                crc = crc Xor b
                For k As Integer = 1 To 8 : crc = If((crc And 1UI) = 1UI, (crc >> 1) Xor &HEDB88320UI, crc >> 1) : Next
            Next
            ' The chunk is inserted after 33 bytes: the 8-byte PNG signature plus the 25-byte IHDR
            ' chunk, which must come first. The CRC follows the chunk in big-endian order.
            System.IO.File.WriteAllBytes(fileName, bytes.Take(33).Concat(chunk).Concat(BitConverter.GetBytes(Not crc).Reverse()).Concat(bytes.Skip(33)).ToArray())
        ElseIf Path.GetExtension(fileName) = ".jpeg" Then
            'JFIF の単位 (1 = dpi) と横・縦の密度
            If System.Text.Encoding.ASCII.GetString(bytes, 6, 5) = "JFIF" & vbNullChar Then
                ' In the JFIF header, byte 13 is the unit, bytes 14–15 hold the horizontal density
                ' and bytes 16–17 the vertical density, both big-endian. 200 dpi is stored as 0
                ' and 200, and 300 dpi as 1 and 44. Files without the identifier are left
                ' unchanged.
                bytes(13) = 1
                bytes(14) = CInt(source.HorizontalResolution) \ 256 : bytes(15) = CInt(source.HorizontalResolution) Mod 256
                bytes(16) = CInt(source.VerticalResolution) \ 256 : bytes(17) = CInt(source.VerticalResolution) Mod 256
                System.IO.File.WriteAllBytes(fileName, bytes)
            End If
        Else
            'TIFF は XResolution・YResolution (dpi/1 の分数)・ResolutionUnit (2 = inch) のタグを付けて保存し直す
            Using ms As New MemoryStream(bytes), img As Image = Image.FromStream(ms)
                ' PropertyItem has no public constructor, so the first existing tag is reused as a
                ' template and overwritten; the file must already carry at least one tag.
                Dim item As System.Drawing.Imaging.PropertyItem = img.PropertyItems(0)
                For Each tag In {(&H11A, source.HorizontalResolution), (&H11B, source.VerticalResolution)}
                    ' Type 5 is RATIONAL: two unsigned 32-bit values, the rounded dpi over 1, so
                    ' 200 dpi is stored as 200/1.
                    item.Id = tag.Item1 : item.Type = 5 : item.Len = 8
                    item.Value = BitConverter.GetBytes(CUInt(tag.Item2)).Concat(BitConverter.GetBytes(1UI)).ToArray()
                    img.SetPropertyItem(item)
                Next
                ' The unit tag is a 16-bit SHORT set after both resolution tags. The image is then
                ' saved over the same path from the in-memory copy, since the original bytes were
                ' already read.
                item.Id = &H128 : item.Type = 3 : item.Len = 2 : item.Value = BitConverter.GetBytes(CUShort(2))
                img.SetPropertyItem(item)
                img.Save(fileName, System.Drawing.Imaging.ImageFormat.Tiff)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Chosen from cboConvertPdfCompress. Lossless makes ColorReductionAndCompression write TIFF;
    ''' the other three values write JPEG at mJpegQuality.
    ''' </summary>
    Private Enum CompressMethod
        Normal
        Lossless
        HighQuality
        HighCompress
    End Enum

    ''' <summary>
    ''' Chosen from cboConvertPdfColorReduction. Mono2, MonoDithering2 and Color256 change pixels
    ''' only on the TIFF path, while GrayScale256 is passed to the PDF conversion as a flag.
    ''' </summary>
    Private Enum ColorReduction
        None
        Mono2
        MonoDithering2
        GrayScale256
        Color256
    End Enum

    ''' <summary>
    ''' Holds the source paths of the current run, used only for the completion message in Exec. The
    ''' loops add to this field while their same-named locals collect page TIFFs.
    ''' </summary>
    Private inputFileList As New List(Of String)
    ''' <summary>
    ''' Maps paper names to threads whose keys "1" and "2" hold width and height in millimetres.
    ''' LoadPaperSetting fills it and SetPaperSize reads it.
    ''' </summary>
    Private mPaperSizeInfo As New DataClass
    Private mSpecifiedDpi As Boolean = False
    ''' <summary>
    ''' Defaults to 200 dpi; Exec overwrites it only with a value that passed the 10–600 check.
    ''' </summary>
    Private mDpi As Double = 200
    Private mColorReduction As ColorReduction = ColorReduction.None
    Private mCompressMethod As CompressMethod = CompressMethod.Normal
    Private mJpegQuality As Integer = 75
    Private mPdfToImageAntiAliasingText As Boolean = False
    Private mPdfToImageAntiAliasingImage As Boolean = False
    Private mPdfToImageAntiAliasingPath As Boolean = False

    ''' <summary>
    ''' Re-encodes each page TIFF into outputFolderName under the same base name and returns the new
    ''' paths in input order. The JPEG methods ignore colour reduction; only Lossless keeps TIFF and
    ''' applies it. Every output gets the source bitmap's resolution through WriteResolution.
    ''' </summary>
    Private Function ColorReductionAndCompression(inputImageFileNames As IEnumerable(Of String), outputFolderName As String) As IEnumerable(Of String)
        '@プログレスバー
        With mMsg.ProgressBarStack
            mMsg.Clear($"プログレスバー{.Peek}")
            mMsg.SetMax($"プログレスバー{.Peek}", inputImageFileNames.Count)
        End With

        Dim outputFileExtension As String = ".jpeg"
        Dim outputImageFormat As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
        Select Case mCompressMethod
            Case CompressMethod.HighQuality
                outputFileExtension = ".jpeg"
                outputImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
            Case CompressMethod.Normal
                outputFileExtension = ".jpeg"
                outputImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
            Case CompressMethod.HighCompress
                outputFileExtension = ".jpeg"
                outputImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
            Case Else
                outputFileExtension = ".tiff"
                outputImageFormat = System.Drawing.Imaging.ImageFormat.Tiff
        End Select
        Dim resultFiles As New List(Of String)
        For Each inputFileName In inputImageFileNames
            ' The base name is kept, so 2_3.tiff becomes 2_3.jpeg, and page order and uniqueness
            ' carry over.
            Dim outputFileName As String = Path.Combine(outputFolderName, $"{Path.GetFileNameWithoutExtension(inputFileName)}{outputFileExtension}")
            Using iBmp As New Bitmap(inputFileName)
                If outputFileExtension = ".jpeg" Then
                    Using ep As New System.Drawing.Imaging.EncoderParameters(1)
                        ' Quality comes from the compression choice: 75, 95 or 25.
                        ep.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, mJpegQuality)
                        iBmp.Save(outputFileName, BelvoRo.Drawing.Convert.GetImageCodecInfo(outputImageFormat), ep)
                    End Using
                Else
                    Select Case mColorReduction
                        Case ColorReduction.Color256
                            Using oBmp As Bitmap = BelvoRo.Drawing.Dithering.FloydSteinbergDithering.Dither(iBmp, 256)
                                oBmp.Save(outputFileName, outputImageFormat)
                            End Using
                        Case ColorReduction.MonoDithering2
                            ' libgdiplus saves no indexed bitmap as TIFF: the black and white pixels go into a 32-bpp copy.
                            Using dBmp As Bitmap = BelvoRo.Drawing.Dithering.FloydSteinbergDithering.Dither(iBmp, 2), oBmp As New Bitmap(dBmp)
                                oBmp.Save(outputFileName, outputImageFormat)
                            End Using
                        Case ColorReduction.Mono2
                            ' Each pixel turns black or white at half brightness without dithering, unlike
                            ' MonoDithering2 (libgdiplus clones to no 1-bpp format). The resolution is set again on the copy.
                            Using dBmp As Bitmap = BelvoRo.Drawing.Dithering.FloydSteinbergDithering.Dither(iBmp, 2, False), oBmp As New Bitmap(dBmp)
                                oBmp.SetResolution(iBmp.HorizontalResolution, iBmp.VerticalResolution)
                                oBmp.Save(outputFileName, outputImageFormat)
                            End Using
                        Case Else
                            iBmp.Save(outputFileName, outputImageFormat)
                    End Select
                End If
                ' Written from iBmp, so the re-encoded page keeps the DPI its page TIFF carries.
                WriteResolution(outputFileName, iBmp)
            End Using
            resultFiles.Add(outputFileName)
            With mMsg.ProgressBarStack
                mMsg.CountUp($"プログレスバー{.Peek}", 1)
            End With
        Next
        Return resultFiles
    End Function

#Region "ConvertImageSub"

    ''' <summary>
    ''' Chooses a paper size in hundredths of a millimetre for the bitmap and writes it, with the
    ''' fit zoom, into createOpteion. With "指定サイズ" it looks up the named paper and orients it by a
    ''' trailing 縦 or 横, or else by the image. Any other option picks the table entry whose zoom is
    ''' closest to 100%, falling back to 21000 × 29700.
    ''' </summary>
    Private Sub SetPaperSize(aPaperSizeOption As String, aPaperSize As String, aTargetBmp As Bitmap, createOpteion As XDW_CREATE_OPTION_EX2)

        ' The physical image size in hundredths of a millimetre: 1654 pixels at 200 dpi gives 1654
        ' / 200 × 25.4 × 100 ≈ 21006.
        Dim dwWidth As Integer = CInt(((aTargetBmp.Width / aTargetBmp.HorizontalResolution) * 25.4) * 100)
        Dim dwHeight As Integer = CInt(((aTargetBmp.Height / aTargetBmp.VerticalResolution) * 25.4) * 100)

        Select Case aPaperSizeOption
            Case "指定サイズ"
                '用紙サイズIniファイルから検索
                Dim lPaperSize As String = Right(aPaperSize, 1)
                Dim lChoicePaperSize As String
                ' A trailing 縦 or 横 is stripped to form the table key and kept as the orientation.
                ' 縦 forces height ≥ width and 横 forces width ≥ height; with no suffix the paper
                ' turns to match the image.
                If lPaperSize = "縦" OrElse lPaperSize = "横" Then
                    lChoicePaperSize = aPaperSize.Substring(0, aPaperSize.Length - 1)
                Else
                    lPaperSize = String.Empty
                    lChoicePaperSize = aPaperSize
                End If

                Dim tImageWidth As Integer
                Dim tImageHeight As Integer
                Dim tPaperSizeDir As Boolean = False
                With mPaperSizeInfo
                    ' Only a thread entry that has both "1" and "2" counts. Otherwise
                    ' tPaperSizeDir stays False and the size is reported as missing.
                    If .Exists(lChoicePaperSize) AndAlso .DataType(lChoicePaperSize) = DataClass.eDataType.Thread Then
                        With .Thread(lChoicePaperSize)
                            If .Exists("1") AndAlso .Exists("2") Then
                                tPaperSizeDir = True
                                ' Millimetres are multiplied by 100 and rounded, so 210.5 becomes
                                ' 21050.
                                tImageWidth = System.Convert.ToInt32(CDec(.DataValue("1")) * 100)
                                tImageHeight = System.Convert.ToInt32(CDec(.DataValue("2")) * 100)

                                Dim tFlag As Boolean = False
                                Select Case lPaperSize
                                    Case "縦"
                                        If tImageHeight < tImageWidth Then tFlag = True
                                    Case "横"
                                        If tImageWidth < tImageHeight Then tFlag = True
                                    Case Else
                                        If dwWidth < dwHeight Then
                                            If tImageHeight < tImageWidth Then tFlag = True
                                        Else
                                            If tImageWidth < tImageHeight Then tFlag = True
                                        End If
                                End Select

                                If tFlag = True Then
                                    Standard.Swap(tImageWidth, tImageHeight)
                                End If
                            End If
                        End With
                    End If
                End With

                If tPaperSizeDir = False Then
                    Throw New Exception($"PaperSize.iniに指定のサイズ({aPaperSize})が存在しません。")
                End If

                SetCreateImageOption(tImageWidth, tImageHeight, dwWidth, dwHeight, createOpteion)
            Case Else
                '用紙サイズIniファイルから検索
                Dim minPaperName As String = ""
                ' minGap starts at 4000, so only entries whose zoom differs from 100 by less than
                ' that compete. The comparison is strict, so on a tie the first entry wins.
                Dim minGap As Decimal = 4000
                Dim minPaperWidth As Integer
                Dim minPaperHeight As Integer
                With mPaperSizeInfo
                    For Each paperKey In .Key
                        With .Thread(paperKey)
                            If .Exists("1") AndAlso .Exists("2") Then
                                Dim tImageWidth As Integer = System.Convert.ToInt32(CDec(.DataValue("1")) * 100)
                                Dim tImageHeight As Integer = System.Convert.ToInt32(CDec(.DataValue("2")) * 100)

                                Dim tFlag As Boolean = False
                                If dwWidth < dwHeight Then
                                    If tImageHeight < tImageWidth Then tFlag = True
                                Else
                                    If tImageWidth < tImageHeight Then tFlag = True
                                End If

                                If tFlag = True Then
                                    Standard.Swap(tImageWidth, tImageHeight)
                                End If

                                ' SetCreateImageOption is called for each candidate only to
                                ' compute its zoom. The final call after the loop leaves the
                                ' chosen paper in createOpteion.
                                SetCreateImageOption(tImageWidth, tImageHeight, dwWidth, dwHeight, createOpteion)

                                ' For example, a 21006 × 29704 image against 21000 × 29700 paper
                                ' gives a zoom of about 99.97 and a gap of about 0.03.
                                Dim calcMinGap As Decimal = Math.Abs(CDec(createOpteion.ZoomDetail.Any) - 100)
                                If calcMinGap < minGap Then
                                    minPaperName = paperKey
                                    minGap = calcMinGap
                                    minPaperWidth = tImageWidth
                                    minPaperHeight = tImageHeight
                                End If
                            End If
                        End With
                    Next
                End With

                '一番違い小さい用紙サイズに合わすため、強制退避
                If minPaperName = "" Then
                    ' When no entry qualifies, 21000 × 29700 is used, turned to match the image's
                    ' orientation.
                    minPaperWidth = 21000
                    minPaperHeight = 29700
                    Dim tFlag As Boolean = False
                    If dwWidth < dwHeight Then
                        If minPaperHeight < minPaperWidth Then tFlag = True
                    Else
                        If minPaperWidth < minPaperHeight Then tFlag = True
                    End If
                    If tFlag = True Then
                        Standard.Swap(minPaperWidth, minPaperHeight)
                    End If
                End If

                SetCreateImageOption(minPaperWidth, minPaperHeight, dwWidth, dwHeight, createOpteion)
        End Select

    End Sub

    ''' <summary>
    ''' Stores the paper size together with the zoom, in percent, that fits the whole image inside
    ''' it.
    ''' </summary>
    Private Sub SetCreateImageOption(
                                  aPaperWidth As Integer,
                                  aPaperHeight As Integer,
                                  originalImageWidth As Integer,
                                  originalImageHeight As Integer,
                                  createOpteion As XDW_CREATE_OPTION_EX2
                                  )

        ' The smaller of the two ratios wins. For example, a 42000 × 29700 image on 21000 × 29700
        ' paper gives min(50, 100) = 50.
        Dim zoom As Double = Math.Min(aPaperWidth / originalImageWidth, aPaperHeight / originalImageHeight) * 100

        With createOpteion
            .ZoomDetail.Any = zoom
            .Width.Value = aPaperWidth
            .Height.Value = aPaperHeight
        End With
    End Sub

    ''' <summary>
    ''' Fills aPaperSize from a tab-indented text file for the NearSize, NearSizeFit and
    ''' DefinitionSize patterns, and clears it for any other pattern. A line's leading tabs give its
    ''' depth. A line with one field opens a child thread named by that field, and a line with two
    ''' tab-separated fields adds an entry to the current thread.
    ''' </summary>
    Private Sub LoadPaperSetting(aPaperSize As DataClass)
        Dim fileName As String
        With mCurrent
            Select Case .Thread("cboConvertPdfSizePattern").DataValue("SelectedValue")
                Case "NearSize", "NearSizeFit", "DefinitionSize"
                    ' A custom file is used only for NearSize or NearSizeFit with the checkbox on.
                    ' DefinitionSize always reads PaperSize.ini from the running assembly's
                    ' folder.
                    If .Thread("cboConvertPdfSizePattern").DataValue("SelectedValue") <> "DefinitionSize" AndAlso
                    .Thread("chkConvertPdfSizeFile").DataValue("Checked") = "True" Then
                        fileName = .Thread("txtConvertPdfSizeFile").DataValue("Text")
                    Else
                        fileName = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), "PaperSize.ini")
                    End If
                Case Else
                    aPaperSize.Clear()
                    Exit Sub
            End Select
        End With

        '用紙サイズ定義ファイルの存在チェック
        If Not System.IO.File.Exists(fileName) Then
            ' This check sits outside the Try, so its message is not rewrapped with the
            ' read-failure text.
            Throw New Exception($"{fileName}が見つかりません。")
        End If

        Try
            Dim trans As Func(Of String, String) =
                Function(vText As String) As String
                    ' Escape tokens such as [!Tab] become real control characters. They are
                    ' applied after splitting, so they never act as separators.
                    Return Replace(Replace(Replace(Replace(vText, "[!Tab]", vbTab), "[!CrLf]", vbCrLf), "[!Cr]", vbCr), "[!Lf]", vbLf)
                End Function

            Dim inputString As String = fileName
            ' The encoding is detected from the file; when detection returns Nothing, the system
            ' default is used.
            Dim iniEncoding As System.Text.Encoding = BelvoRo.Text.Ude.DetectEncoding(inputString)

            If iniEncoding Is Nothing Then
                iniEncoding = System.Text.Encoding.Default
            End If

            Using filedata As New FileStreamClass
                filedata.Encoding = iniEncoding
                filedata.Read(inputString)

                Dim currentData As DataClass = aPaperSize
                Dim hierarchical As New List(Of DataClass)
                For Each eachData As String In filedata.Data
                    ' Pops back up the hierarchy until the line starts with as many tabs as the
                    ' current depth. Example: a line "A4", then "<tab>1<tab>210" and
                    ' "<tab>2<tab>297", then "A3". A4 opens a child of the root, the two indented
                    ' lines are added to it, and A3, having no tab, pops back to the root before
                    ' opening its own child.
                    Do Until hierarchical.Count = 0
                        If System.Text.RegularExpressions.Regex.IsMatch(eachData, $"^\t{{{hierarchical.Count}}}") Then
                            Exit Do
                        End If
                        currentData = hierarchical(hierarchical.Count - 1)
                        hierarchical.RemoveAt(hierarchical.Count - 1)
                    Loop

                    ' Exactly as many characters as the depth are removed before splitting. A line
                    ' with more tabs than its depth therefore gets an empty first field.
                    Dim trimmedVal As String() = eachData.Substring(hierarchical.Count).Split(vbTab)
                    If trimmedVal.Length = 1 Then
                        hierarchical.Add(currentData)
                        currentData = currentData.CreateThread(trans(trimmedVal(0)))
                    Else
                        ' The second field is passed first and the first field second, so a line
                        ' "1<tab>210" puts 210 under 1, the key SetPaperSize reads for the width.
                        currentData.AddData(trans(trimmedVal(1)), trans(trimmedVal(0)))
                    End If
                Next
            End Using
        Catch ex As Exception
            ' Any read or parse error is rethrown with the file name in front of the original
            ' message.
            Throw New Exception($"{fileName} の読み込みに失敗しました。 {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' チェック処理
    ''' </summary>
    Private Sub CheckError()
        ' Reports only the first failing rule, in this order: missing destination folder, missing
        ' rename text when renaming is on, then a missing size-file path for NearSize with a
        ' custom file. Whitespace-only text counts as empty, and ConvertImage runs this check for
        ' every input file.
        Dim errorMsg As String = ""
        With mCurrent
            'チェック項目
            If Trim(.Thread("txtConvertPdfToFolder").DataValue("Text")) = "" Then
                errorMsg = "変換先フォルダパスが入力されていません。"
            ElseIf .Thread("chkConvertPdfRename").DataValue("Checked") = "True" AndAlso Trim(.Thread("txtConvertPdfRename").DataValue("Text")) = "" Then
                errorMsg = "ファイル名が入力されていません。"
            ElseIf .Thread("cboConvertPdfSizePattern").DataValue("SelectedValue") = "NearSize" AndAlso
                    .Thread("chkConvertPdfSizeFile").DataValue("Checked") = "True" AndAlso Trim(.Thread("txtConvertPdfSizeFile").DataValue("Text")) = "" Then
                errorMsg = "用紙サイズ定義ファイルが入力されていません。"
            End If
        End With

        'エラーがある時エラーメッセージを表示
        If errorMsg <> "" Then
            Throw New Exception(errorMsg)
        End If
    End Sub

#End Region

#End Region

End Class
