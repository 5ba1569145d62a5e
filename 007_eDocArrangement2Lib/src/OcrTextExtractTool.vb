' Provides two macro commands that run OCR on pages of an open DocuWorks document.
' MacroMethod_DwOcrText resolves the page selection and any region definitions from user data,
' then renders each selected page to a temporary PNG and recognizes it. It writes every page
' result through TextExtractUserDataWriterClass into one tree, and that tree replaces the named
' user-data key at the end. MacroMethod_DwCreateOcrTool reads the same OCR options and hands the
' work to TextExtractToolClass.CreateFromXdwOcr, then reports the output names. In both, failures
' that are not AppException are rewrapped as AppException carrying the macro name, and
' DocuWorksException goes to the macro class's handler.
Imports System.IO
Imports BelvoRo.DocuWorksIO
Imports BelvoRo.TextRecognition

Public Class MacroMethod_DwOcrText
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments are positional: document name, page spec, target key, then an optional region key
    ''' and an optional options key. With exactly three arguments, `3 &lt; aArg.Count` is false, so
    ''' both optional values become empty strings.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count < 3 OrElse 5 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は3～5個指定してください。", mMacroName))
        End If

        Dim lDwName As String = aArg(0)     '処理名
        Dim lPageNo As String = aArg(1)     '処理ページ
        Dim lTarget As String = aArg(2)     '抽出済データ用ユーザーデータ名（必須）
        Dim lRegion As String = If(3 < aArg.Count, aArg(3), String.Empty)       '処理領域の指定があるユーザーデータ名（任意）
        Dim lOptions As String = If(4 < aArg.Count, aArg(4), String.Empty)      'OCRオプションのユーザーデータ名（任意）

        ' This check sits before the Try, so anything it throws reaches the caller without the
        ' AppException rewrapping below.
        mMacroClass.ExistsXdwOpenProc(lDwName)

        Try
            Dim lUserData As DataClass = mMacroClass.AppMacro.UserData
            Dim lRegionData As DataClass = TextRegionReaderClass.GetRegionData(lUserData, lRegion)
            Dim lOcrOptions As OcrTextClass.OcrOptions = OcrTextClass.ReadOptions(lUserData, lOptions)

            ' The blank-target check runs after region data and options are read, so a missing
            ' region key is reported first. This plain Exception is rewrapped by the last Catch.
            If String.IsNullOrWhiteSpace(lTarget) Then
                Throw New Exception("抽出済データ用ユーザーデータ名を指定してください。")
            End If

            'OCR エンジンの前提条件を確認する
            OcrTextClass.CheckAvailable()

            Dim lDwDoc As BelvoRo.DocuWorksDocument = mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDwName)
            Dim lPageCount As Integer = lDwDoc.Info.Pages.Value
            Dim lPageList As HashSet(Of Integer) = TextRegionReaderClass.ParseTargetPages(lPageNo, lPageCount)
            Dim lSpecs As List(Of TextRegionReaderClass.RegionSpec) = TextRegionReaderClass.ParseRegions(lRegionData, lPageCount)
            ' When any region spec exists, every selected page uses the per-region layout,
            ' including pages that no spec covers.
            Dim lWithRegions As Boolean = 0 < lSpecs.Count
            ' The root records Source "OCR", Version 2 and an Engine entry, which the non-OCR
            ' extraction does not write.
            Dim lTextInfo As DataClass = TextExtractUserDataWriterClass.CreateRoot(lDwDoc.FileName, lPageCount, "OCR", 2, "PaddleOCR PP-OCRv6_small")

            Dim lWorkPath As String = AppCommonClass.GetTempFolder("", False)
            ' CreateDirectory does nothing if the folder already exists, so repeated runs can
            ' reuse the same temp path.
            Directory.CreateDirectory(lWorkPath)

            ' Both the work folder and the recognizer are disposed when the loop finishes or
            ' throws.
            Using lWork As New SafeWorkFolder(lWorkPath, "ocrXdw"), lEngine As New TextRecognizer(Nothing)
                Dim lPngPath As String

                ' Pages are visited in ascending order from 1, so the Pages thread is ordered by
                ' page number whatever order the spec string used. The HashSet only filters.
                For i As Integer = 1 To lPageCount Step 1
                    If lPageList.Contains(i) Then
                        Dim lRegionList As List(Of BelvoRo.TextRecognition.TextRegion) = Nothing

                        If lWithRegions Then
                            lRegionList = TextRegionReaderClass.RegionsOfPage(lSpecs, i)

                            ' A selected page with no matching region still gets an empty Rect
                            ' entry and is never rendered.
                            If lRegionList.Count = 0 Then
                                TextExtractUserDataWriterClass.WritePage(lTextInfo, i, Nothing, True)
                                Continue For
                            End If
                        End If

                        Dim lPage As BelvoRo.DocuWorksPage = lDwDoc.Pages(i)
                        ' For example, page 7 becomes "P0007.png" inside the work folder.
                        lPngPath = Path.Combine(lWork.Path, String.Format("P{0:0000}.png", i))

                        Dim lPageText As BelvoRo.TextRecognition.PageText
                        Try
                            OcrTextClass.WriteXdwPageImage(lPage, lOcrOptions.Dpi, lPngPath)
                            lPage.ClearInfo()
                            ' Page width and height are divided by 100 before they reach the
                            ' recognizer, so a Width of 21000 is passed as 210.
                            lPageText = OcrTextClass.RecognizePage(lEngine, lPngPath, lPage.Info.Width.Value / 100, lPage.Info.Height.Value / 100, lRegionList, lOcrOptions)
                        Finally
                            ' Delete errors are swallowed so that a locked PNG cannot hide the
                            ' recognition result or the exception already in flight.
                            Try
                                If File.Exists(lPngPath) Then
                                    File.Delete(lPngPath)
                                End If
                            Catch
                            End Try
                        End Try

                        TextExtractUserDataWriterClass.WritePage(lTextInfo, i, lPageText, lWithRegions)
                    End If
                Next
            End Using

            ' Any old value under the target key is removed first, so the key ends up holding only
            ' this run's tree.
            If lUserData.Exists(lTarget) Then
                lUserData.RemoveData(lTarget)
            End If
            lUserData.SetThread(lTarget, lTextInfo)

            ' The count comes from the Warnings thread, which WritePage fills for every page that
            ' produced warnings.
            Dim lWarningCount As Integer = TextExtractUserDataWriterClass.WarningCount(lTextInfo)
            If lWarningCount = 0 Then
                mMacroClass.OutputMessage(String.Format("テキストを抽出しました。 処理名: {0}  ページ: {1}", lDwName, lPageNo))
            Else
                mMacroClass.OutputMessage(String.Format("テキストを抽出しました。 処理名: {0}  ページ: {1}  警告: {2}件 (抽出データの Warnings。最初の警告 {3})",
                                                        lDwName, lPageNo, lWarningCount, TextExtractUserDataWriterClass.FirstWarning(lTextInfo)))
            End If
        Catch ex As BelvoRo.DocuWorksException
            ' After the handler returns, execution continues and the method returns an empty
            ' string.
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception When TypeOf ex Is AppException = False
            ' AppException passes through untouched; any other exception is rewrapped with the
            ' macro name and the original message.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function
End Class

Public Class MacroMethod_DwCreateOcrTool
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Takes two to four arguments: document name, page spec, an optional output file name and an
    ''' optional options key. Omitted values become empty strings.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count < 2 OrElse 4 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2～4個指定してください。", mMacroName))
        End If

        Dim lDwName As String = aArg(0)     '処理名
        Dim lPageNo As String = aArg(1)     '処理ページ
        Dim lOutFileName As String = If(2 < aArg.Count, aArg(2), String.Empty)     '出力ファイル名
        Dim lOptions As String = If(3 < aArg.Count, aArg(3), String.Empty)         'OCRオプションのユーザーデータ名（任意）

        Try
            Dim lOcrOptions As OcrTextClass.OcrOptions = OcrTextClass.ReadOptions(mMacroClass.AppMacro.UserData, lOptions)

            Dim lOutNames As Generic.List(Of String) = TextExtractToolClass.CreateFromXdwOcr(lDwName, lPageNo, lOutFileName, "_P{0:0000}", lOcrOptions, Nothing)

            ' All returned output names are joined with ", " into a single message.
            mMacroClass.OutputMessage(String.Format("テキスト抽出支援ツールを作成しました。 XDWファイル名: {0}  ページ: {1}  htmlファイル名: {2}",
                                                    lDwName, lPageNo, String.Join(", ", lOutNames)))
        Catch ex As BelvoRo.DocuWorksException
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception When TypeOf ex Is AppException = False
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        Return String.Empty
    End Function
End Class
