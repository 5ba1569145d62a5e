''' <summary>
''' Registers the PDF_ macro keywords and routes each to a command object. A shared table maps every
''' keyword to a function that takes the calling macro instance, the macro name and the argument
''' list, creates the matching MacroMethod_Pdf object bound to that instance, and returns the result
''' of its Execute. The table is shared by all instances. The constructor hands it to the base class
''' and also adds it to the tokenizer's reserved-word list, so the keywords are recognized while
''' tokens are read. State such as the application macro and PdfKey lives on this instance, while
''' the command objects are created fresh for each call.
''' </summary>
Public Class PdfMacroClass
    Inherits BaseMacroClass

    ''' <summary>
    ''' Set once in the constructor and also readable through the AppMacro property.
    ''' </summary>
    Public mAppMacro As AppMacroClass
#Region "public"

    Public Property PdfKey As String

#End Region
#Region "protected"
#End Region
#Region "private"

    ''' <summary>
    ''' Maps each keyword to its handler. Each lambda receives a BaseMacroClass, but the handlers
    ''' take PdfMacroClass, so the first argument is converted when called. It must really be a
    ''' PdfMacroClass, or the conversion fails.
    ''' </summary>
    Private Shared mReservedWord As New Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String)) From {
        {"PDF_OPEN", Function(a0, a1, a2) PdfOpen(a0, a1, a2)},
        {"PDF_CLOSE", Function(a0, a1, a2) PdfClose(a0, a1, a2)},
        {"PDF_EXTRACT_TEXT", Function(a0, a1, a2) PdfExtractText(a0, a1, a2)},
        {"PDF_DECODE_QR", Function(a0, a1, a2) PdfDecodeQr(a0, a1, a2)},
        {"PDF_GET_DOCUMENT_INFO", Function(a0, a1, a2) PdfGetDocumentInfo(a0, a1, a2)},
        {"PDF_SET_DOCUMENT_ATTRIBUTE", Function(a0, a1, a2) PdfSetDocumentAttribute(a0, a1, a2)},
        {"PDF_GET_DOCUMENT_ATTRIBUTE", Function(a0, a1, a2) PdfGetDocumentAttribute(a0, a1, a2)},
        {"PDF_EXISTS_DOCUMENT_ATTRIBUTE", Function(a0, a1, a2) PdfExistsDocumentAttribute(a0, a1, a2)},
        {"PDF_DELETE_DOCUMENT_ATTRIBUTE", Function(a0, a1, a2) PdfDeleteDocumentAttribute(a0, a1, a2)},
        {"PDF_DELETE_PAGE", Function(a0, a1, a2) PdfDeletePage(a0, a1, a2)},
        {"PDF_SPLIT_PAGE", Function(a0, a1, a2) PdfSplitPage(a0, a1, a2)},
        {"PDF_MERGE_FILES", Function(a0, a1, a2) PdfMergeFiles(a0, a1, a2)},
        {"PDF_CREATE_TOOL", Function(a0, a1, a2) PdfCreateTool(a0, a1, a2)}
        }

    ''' <summary>
    ''' Returns the shared table itself, so a change made through this property affects every
    ''' instance.
    ''' </summary>
    Public ReadOnly Property ReservedWord As Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String))
        Get
            Return mReservedWord
        End Get
    End Property

    Public ReadOnly Property AppMacro As AppMacroClass
        Get
            Return mAppMacro
        End Get
    End Property

    Public Sub New(aStringTokens As StringTokenizerOfeDocArrangementClass, aMsg As MessageControlClass, aServiceMode As Boolean, aAppMacro As AppMacroClass)
        ' The same shared table is given to the base class and added to the tokenizer's
        ' reserved-word list; the order of these two steps is fixed by the MyBase.New rule.
        MyBase.New(aStringTokens, aMsg, aServiceMode, mReservedWord)
        mAppMacro = aAppMacro
        mStringTokenizer.ReservedWordList.Add(mReservedWord)
    End Sub

    ''' <summary>
    ''' PDFをオープン
    ''' </summary>
    Private Shared Function PdfOpen(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        ' Every handler follows this pattern: a new command object per call, bound to the calling
        ' instance and the keyword used, so the command object carries nothing between calls.
        Dim macroMethod_PdfOpen As New MacroMethod_PdfOpen(pdfMacro, aMacroName)
        Return macroMethod_PdfOpen.Execute(aArg)
    End Function

    ''' <summary>
    ''' PDFをクローズ
    ''' </summary>
    Private Shared Function PdfClose(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfClose As New MacroMethod_PdfClose(pdfMacro, aMacroName)
        Return macroMethod_PdfClose.Execute(aArg)
    End Function


    ''' <summary>
    ''' 【PDF】テキストの抽出
    ''' </summary>
    Private Shared Function PdfExtractText(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        ' Like every handler, returns whatever Execute returns, which becomes the macro's result.
        Dim macroMethod_PdfExtractText As New MacroMethod_PdfExtractText(pdfMacro, aMacroName)
        Return macroMethod_PdfExtractText.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】QRコードの認識
    ''' </summary>
    Private Shared Function PdfDecodeQr(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfDecodeQr As New MacroMethod_PdfDecodeQr(pdfMacro, aMacroName)
        Return macroMethod_PdfDecodeQr.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ドキュメント情報を取得
    ''' </summary>
    Private Shared Function PdfGetDocumentInfo(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfGetDocumentInfo As New MacroMethod_PdfGetDocumentInfo(pdfMacro, aMacroName)
        Return macroMethod_PdfGetDocumentInfo.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ドキュメント属性（値を持った設定）を設定する
    ''' </summary>
    Private Shared Function PdfSetDocumentAttribute(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfSetDocumentAttribute As New MacroMethod_PdfSetDocumentAttribute(pdfMacro, aMacroName)
        Return macroMethod_PdfSetDocumentAttribute.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ドキュメント属性（値を持った設定）を取得する
    ''' </summary>
    Private Shared Function PdfGetDocumentAttribute(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfGetDocumentAttribute As New MacroMethod_PdfGetDocumentAttribute(pdfMacro, aMacroName)
        Return macroMethod_PdfGetDocumentAttribute.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ドキュメント属性（値を持った設定）が存在するかどうかを返す
    ''' </summary>
    Private Shared Function PdfExistsDocumentAttribute(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfExistsDocumentAttribute As New MacroMethod_PdfExistsDocumentAttribute(pdfMacro, aMacroName)
        Return macroMethod_PdfExistsDocumentAttribute.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ドキュメント属性（値を持った設定）を削除する
    ''' </summary>
    Private Shared Function PdfDeleteDocumentAttribute(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfDeleteDocumentAttribute As New MacroMethod_PdfDeleteDocumentAttribute(pdfMacro, aMacroName)
        Return macroMethod_PdfDeleteDocumentAttribute.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ページを削除
    ''' </summary>
    Private Shared Function PdfDeletePage(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfDeletePage As New MacroMethod_PdfDeletePage(pdfMacro, aMacroName)
        Return macroMethod_PdfDeletePage.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】ページを分割し、ページでユーザーデータに登録し返す処理
    ''' </summary>
    Private Shared Function PdfSplitPage(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        ' Only dispatches: the page splitting and any user data registration happen in the command
        ' object, not here.
        Dim macroMethod_PdfSplitPage As New MacroMethod_PdfSplitPage(pdfMacro, aMacroName)
        Return macroMethod_PdfSplitPage.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】PDFファイルの結合
    ''' </summary>
    Private Shared Function PdfMergeFiles(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        Dim macroMethod_PdfMergeFiles As New MacroMethod_PdfMergeFiles(pdfMacro, aMacroName)
        Return macroMethod_PdfMergeFiles.Execute(aArg)
    End Function

    ''' <summary>
    ''' 【PDF】PDFデータ・書類管理ツールに送信する
    ''' </summary>
    Private Shared Function PdfCreateTool(pdfMacro As PdfMacroClass, aMacroName As String, aArg As List(Of String)) As String
        ' Last entry of the table. A new keyword needs both a table entry and a shared handler
        ' with this same signature.
        Dim macroMethod_PdfCreateTool As New MacroMethod_PdfCreateTool(pdfMacro, aMacroName)
        Return macroMethod_PdfCreateTool.Execute(aArg)
    End Function


#End Region

End Class
