''' <summary>
''' Implements a macro that runs OCR on chosen pages of a PDF held by the data manager, builds
''' per-page HTML files for a text-extraction helper and reports their names. The constructor keeps
''' the owning PdfMacroClass, which Method uses for user data, the PDF store and message output.
''' </summary>
Public Class MacroMethod_PdfCreateOcrTool
    Inherits BaseMacroMethodClass

    Private mMacroClass As PdfMacroClass
    Public Sub New(ByVal aMacroClass As PdfMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub
    Public Overrides Function Method(aArg As List(Of String)) As String

        ' The PDF key and pages are required. The file name and options data name are optional.
        If 2 > aArg.Count OrElse 4 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は2～4個指定してください。", mMacroName))
        End If

        Try
            Dim pdfKey As String = aArg(0)
            Dim pages As String = aArg(1)
            ' An omitted file name is passed on as an empty string.
            Dim fileName As String = If(2 < aArg.Count, aArg(2), "")
            Dim optionsDataName As String = If(3 < aArg.Count, aArg(3), String.Empty)

            ' Without a fourth argument, ReadOptions receives String.Empty as the data name.
            Dim options As OcrTextClass.OcrOptions = OcrTextClass.ReadOptions(mMacroClass.AppMacro.UserDataMacro.UserData, optionsDataName)

            ' This is the per-page suffix format. Page 7 formats as _P0007.
            Dim htmlFileNames As List(Of String) =
                TextExtractToolClass.CreateFromPdfOcr(mMacroClass.AppMacro.DataManager.GetPdf(), pdfKey, pages, fileName, "_P{0:0000}", options, Nothing)

            mMacroClass.OutputMessage(String.Format("PDFテキスト抽出支援ツールを作成しました。 PDFファイル名: {0}  ページ: {1}  htmlファイル名: {2}", pdfKey, pages, String.Join(", ", htmlFileNames)))

        Catch ex As Exception When TypeOf ex IsNot AppException
            ' Any other exception is rewrapped with the macro name, so callers only ever see
            ' AppException; an AppException raised inside passes through unchanged.
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
        End Try

        ' The macro yields no text of its own; its only visible result is the output message.
        Return String.Empty
    End Function

End Class
