' Registers the DocuWorks macro names with the script tokenizer and sends each macro call to its
' own handler object. It also provides the argument-parsing and attribute-copying helpers that
' those handler objects call back into. The shared table maps each macro name to a small shared
' function; that function builds the matching MacroMethod_ object with this instance and the macro
' name, and returns the string its Execute produces. Handlers reach open documents, page loops and
' annotation search results through AppMacro.DataManager, and reach attribute values through
' AppMacro.UserData. The annotation attribute setters copy only the keys present in a named user
' data thread, then apply any custom attributes from that thread's Attributes child.
Imports BelvoRo.DocuWorksAPI

''' <summary>
''' Inherits BaseMacroClass and hands it the same reserved-word table in its constructor. An
''' instance is the context object that the constructor binds the DocuWorks handlers to, and it is
''' what each MacroMethod_ object receives.
''' </summary>
Public Class DwMacroClass
    Inherits BaseMacroClass


#Region "定数"

#End Region

#Region "列挙型"

#End Region

#Region "プロパティ"

#Region "マクロの定義"
    ''' <summary>
    ''' Shared by every instance, so all DwMacroClass objects register the very same dictionary
    ''' object. Keys are the macro names as written in scripts. A name added here needs a matching
    ''' shared function below and a MacroMethod_ class. Key and function names need not agree:
    ''' DW_GET_FILENAME_INSIDE_FROM_TEMP_FILENAME routes to DwGetFilenameOfTempFilename. Each
    ''' delegate receives the context object, the macro name as used, and the argument list, and
    ''' returns the macro's string result.
    ''' </summary>
    Private Shared mReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) = New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) From {
       {"DW_OPEN", AddressOf DwOpen},
       {"DW_CLOSE", AddressOf DwClose},
       {"DW_GET", AddressOf DwGet},
       {"DW_DOCUMENT_INFO", AddressOf DwDocumentInfo},
       {"DW_DOCUMENT_INFO_IN_BINDER", AddressOf DwDocumentInfoInBinder},
       {"DW_PAGE_INFO", AddressOf DwPageInfo},
       {"DW_PAGE_COLOR_INFO", AddressOf DwPageColorInfo},
       {"DW_BRIGHTNESS_RATIO", AddressOf DwBrightnessRatio},
       {"DW_OMR", AddressOf DwOmr},
       {"DW_REDUCE_PAGE_NOISE", AddressOf DwReducePageNoise},
       {"DW_ROTATE_PAGE", AddressOf DwRotatePage},
       {"DW_ROTATE_PAGE_AUTO", AddressOf DwRotatePageAuto},
       {"DW_SET_DOCUMENT_ATTRIBUTE", AddressOf DwSetDocumentAttribute},
       {"DW_GET_DOCUMENT_ATTRIBUTE", AddressOf DwGetDocumentAttribute},
       {"DW_EXISTS_DOCUMENT_ATTRIBUTE", AddressOf DwExistsDocumentAttribute},
       {"DW_DELETE_DOCUMENT_ATTRIBUTE", AddressOf DwDeleteDocumentAttribute},
       {"DW_DELETE_ALL_DOCUMENT_ATTRIBUTE", AddressOf DwDeleteAllDocumentAttribute},
       {"DW_SET_ALL_DOCUMENT_ATTRIBUTE", AddressOf DwSetAllDocumentAttribute},
       {"DW_GET_ALL_DOCUMENT_ATTRIBUTE", AddressOf DwGetAllDocumentAttribute},
       {"DW_DELETE_PAGE", AddressOf DwDeletePage},
       {"DW_INSERT_DOCUMENT", AddressOf DwInsertDocument},
       {"DW_GET_TEMP_FOLDER_FOR_EXTRACTION", AddressOf DwGetTempFolderForExtraction},
       {"DW_GET_FILENAME_INSIDE_FROM_TEMP_FILENAME", AddressOf DwGetFilenameOfTempFilename},
       {"DW_GET_TEMP_FILENAME_BY_NUMBER", AddressOf DwGetTempFilenameByNumber},
       {"DW_GET_FILENAME_INSIDE_BY_NUMBER", AddressOf DwGetFilenameInsideByNumber},
       {"DW_THUMBNAIL_IMAGE", AddressOf DwThumbnailImage},
       {"DW_GET_ANNOTATION_INFO", AddressOf DwGetAnnotationInfo},
       {"DW_REMOVE_ANNOTATION", AddressOf DwRemoveAnnotation},
       {"DW_SHOW_OR_HIDE_ANNOTATION", AddressOf DwShowOrHideAnnotation},
       {"DW_SET_ANNOTATION_POSITION", AddressOf DwSetAnnotationPosition},
       {"DW_SET_TEXT_ANNOTATION_ATTRIBUTE", AddressOf DwSetTextAnnotationAttribute},
       {"DW_SET_BITMAP_ANNOTATION_ATTRIBUTE", AddressOf DwSetBitmapAnnotationAttribute},
       {"DW_SET_DATESTAMP_ANNOTATION_ATTRIBUTE", AddressOf DwSetDateStampAnnotationAttribute},
       {"DW_SET_FUSEN_ANNOTATION_ATTRIBUTE", AddressOf DwSetFusenAnnotationAttribute},
       {"DW_SET_RECT_ANNOTATION_ATTRIBUTE", AddressOf DwSetRectAnnotationAttribute},
       {"DW_SET_ARC_ANNOTATION_ATTRIBUTE", AddressOf DwSetArcAnnotationAttribute},
       {"DW_SET_LINE_ANNOTATION_ATTRIBUTE", AddressOf DwSetLineAnnotationAttribute},
       {"DW_SET_LINK_ANNOTATION_ATTRIBUTE", AddressOf DwSetLinkAnnotationAttribute},
       {"DW_DELETE_ANNOTATION_ATTRIBUTE", AddressOf DwDeleteAnnotationAttribute},
       {"DW_DELETE_ALL_ANNOTATION_ATTRIBUTE", AddressOf DwDeleteAllAnnotationAttribute},
       {"DW_PASTE_TEXT_ANNOTATION", AddressOf DwPasteTextAnnotation},
       {"DW_PASTE_BITMAP_ANNOTATION", AddressOf DwPasteBitmapAnnotation},
       {"DW_PASTE_DATESTAMP_ANNOTATION", AddressOf DwPasteDateStampAnnotation},
       {"DW_PASTE_FUSEN_ANNOTATION", AddressOf DwPasteFusenAnnotation},
       {"DW_PASTE_RECT_ANNOTATION", AddressOf DwPasteRectAnnotation},
       {"DW_PASTE_ARC_ANNOTATION", AddressOf DwPasteArcAnnotation},
       {"DW_PASTE_LINE_ANNOTATION", AddressOf DwPasteLineAnnotation},
       {"DW_PASTE_LINK_ANNOTATION", AddressOf DwPasteLinkAnnotation},
       {"DW_PASTE_BARCODE_ANNOTATION", AddressOf DwPasteBarcodeAnnotation},
       {"DW_PASTE_ANNOTATION_TOOL_FILE", AddressOf DwPasteAnnotationToolFile},
       {"DW_COPY_ATTRIBUTE", AddressOf DwCopyAttribute},
       {"DW_COPY_ANNOTATION", AddressOf DwCopyAnnotation},
       {"DW_GET_PAPER_SIZE", AddressOf DwGetPaperSize},
       {"DW_GET_TEXT_POSITION", AddressOf DwGetTextPosition},
       {"DW_OUTPUT_TIFF_IMAGE", AddressOf DwOutputTiffImage},
       {"DW_OUTPUT_JPEG_IMAGE", AddressOf DwOutputJpegImage},
       {"DW_OUTPUT_BMP_IMAGE", AddressOf DwOutputBmpImage},
       {"DW_OUTPUT_PNG_IMAGE", AddressOf DwOutputPngImage},
       {"DW_OUTPUT_PDF_IMAGE", AddressOf DwOutputPdfImage},
       {"DW_EXTRACT_PAGE", AddressOf DwExtractPage},
       {"DW_SET_PAGE_USER_ATTRIBUTE", AddressOf DwSetPageUserAttribute},
       {"DW_GET_PAGE_USER_ATTRIBUTE", AddressOf DwGetPageUserAttribute},
       {"DW_DELETE_PAGE_USER_ATTRIBUTE", AddressOf DwDeletePageUserAttribute},
       {"DW_PROTECT_DOCUMENT", AddressOf DwProtectDocument},
       {"DW_SIGNATURE_COUNT", AddressOf DwSignatureCount},
       {"DW_SIGNATURE_INFO", AddressOf DwSignatureInfo},
       {"DW_UPDATE_SIGNATURE_STATUS", AddressOf DwUpdateSignatureStatus},
       {"DW_SIGN_DOCUMENT_WITH_STAMP", AddressOf DwSignDocumentWithStamp},
       {"DW_CREATE_BINDER", AddressOf DwCreateBinder},
       {"DW_INSERT_DOCUMENT_TO_BINDER", AddressOf DwInsertDocumentToBinder},
       {"DW_DELETE_DOCUMENT_IN_BINDER", AddressOf DwDeleteDocumentInBinder},
       {"DW_SET_BINDER_INFO", AddressOf DwSetBinderInfo},
       {"DW_GET_ANNOTATION_KEY_FOR_PROCESS", AddressOf DwGetAnnotationKeyForProcess},
       {"DW_GROUPING_ANNOTATION", AddressOf DwGroupingAnnotation},
       {"DW_UPDATE_PAGE_FORM", AddressOf DwUpdatePageForm},
       {"GET_IMAGE_INFORMATION", AddressOf GetImageInformation}
       }

    ''' <summary>
    ''' Hands out the shared dictionary itself rather than a copy. An entry added or removed through
    ''' this property is therefore seen by every instance and by every tokenizer the table was
    ''' registered with.
    ''' </summary>
    Public ReadOnly Property ReservedWord() As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))
        Get
            Return mReservedWord
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Assigned once in the constructor, after MyBase.New has returned, so it is still Nothing
    ''' while the base constructor runs. This public field and the AppMacro property expose the same
    ''' object, and the helpers below use both spellings for DataManager and UserData access.
    ''' </summary>
    Public mAppMacro As AppMacroClass
    Public ReadOnly Property AppMacro() As AppMacroClass
        Get
            Return mAppMacro
        End Get
    End Property

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' The tokenizer, message control and service-mode flag go straight to the base class together
    ''' with the shared table; only aAppMacro is stored by this class.
    ''' </summary>
    Public Sub New(ByVal aStringTokens As StringTokenizerOfeDocArrangementClass, ByVal aMsg As MessageControlClass, ByVal aServiceMode As Boolean, ByVal aAppMacro As AppMacroClass)
        MyBase.New(aStringTokens, aMsg, aServiceMode, mReservedWord)
        mAppMacro = aAppMacro
        ' Runs after the base constructor, whose tokenizer field is used here. It puts this
        ' class's macro names into the tokenizer's reserved-word list alongside whatever lists are
        ' already there.
        mStringTokenizer.ReservedWordList.Add(mReservedWord)
    End Sub
#End Region


#Region "DWマクロ"
#Region "DocuWorks"
    ''' <summary>
    ''' Every handler in this and the following regions has the same shape. It builds a new
    ''' MacroMethod_ object per call from this context and the macro name as written, and returns
    ''' that object's Execute result unchanged. Because the object is created per call, nothing
    ''' stored in it survives to the next macro invocation.
    ''' </summary>
    Private Shared Function DwOpen(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOpen(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwClose(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwClose(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGet(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGet(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

#End Region
#Region "DocuWorks Document"
    ''' <summary>
    ''' The regions group handlers only for reading. Dispatch goes solely through the keys of the
    ''' shared table, so a handler left out of the table is never called.
    ''' </summary>
    Private Shared Function DwDocumentInfo(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDocumentInfo(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwDocumentInfoInBinder(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDocumentInfoInBinder(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPageInfo(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPageInfo(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPageColorInfo(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPageColorInfo(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwBrightnessRatio(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwBrightnessRatio(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwOmr(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOmr(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwReducePageNoise(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwReducePageNoise(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwRotatePage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwRotatePage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwRotatePageAuto(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwRotatePageAuto(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwSetDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGetDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwExistsDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwExistsDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwDeleteDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeleteDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwDeleteAllDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeleteAllDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetAllDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetAllDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGetAllDocumentAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetAllDocumentAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwDeletePage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeletePage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwInsertDocument(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwInsertDocument(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwGetTempFolderForExtraction(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetTempFolderForExtraction(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    ''' <summary>
    ''' Reached through the key DW_GET_FILENAME_INSIDE_FROM_TEMP_FILENAME; the function name differs
    ''' from the key, so search the table by key when tracing a script call.
    ''' </summary>
    Private Shared Function DwGetFilenameOfTempFilename(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetFilenameOfTempFilename(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGetTempFilenameByNumber(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetTempFilenameByNumber(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGetFilenameInsideByNumber(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetFilenameInsideByNumber(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

#End Region

#Region "DocuWorks Annotation"
    Private Shared Function DwThumbnailImage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwThumbnailImage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function


    Private Shared Function DwGetAnnotationInfo(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetAnnotationInfo(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwRemoveAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwRemoveAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwShowOrHideAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwShowOrHideAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetAnnotationPosition(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetAnnotationPosition(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwSetTextAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetTextAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetBitmapAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetBitmapAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetDateStampAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetDateStampAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetFusenAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetFusenAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetRectAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetRectAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetArcAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetArcAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetLineAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetLineAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetLinkAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetLinkAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwDeleteAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeleteAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwDeleteAllAnnotationAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeleteAllAnnotationAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    ''' <summary>
    ''' Paste handlers are listed here in a different order from the table (date stamp before
    ''' bitmap). Lookup is by key, so the order of these functions has no effect.
    ''' </summary>
    Private Shared Function DwPasteTextAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteTextAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteDateStampAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteDateStampAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteBitmapAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteBitmapAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteFusenAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteFusenAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteRectAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteRectAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteArcAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteArcAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteLineAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteLineAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteLinkAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteLinkAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwPasteBarcodeAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteBarcodeAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwPasteAnnotationToolFile(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwPasteAnnotationToolFile(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwCopyAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwCopyAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwCopyAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwCopyAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
#End Region

#Region "DocuWorks Page"
    Private Shared Function DwGetPaperSize(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetPaperSize(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGetTextPosition(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetTextPosition(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
#End Region

#Region "DocuWorks OCR"

#End Region

#Region "DocuWorks Image Output"
    Private Shared Function DwOutputTiffImage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOutputTiffImage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwOutputJpegImage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOutputJpegImage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwOutputBmpImage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOutputBmpImage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwOutputPngImage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOutputPngImage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwOutputPdfImage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwOutputPdfImage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
#End Region

#Region "DocuWorks Others"

    Private Shared Function DwExtractPage(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwExtractPage(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwSetPageUserAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetPageUserAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwGetPageUserAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetPageUserAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwDeletePageUserAttribute(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeletePageUserAttribute(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwProtectDocument(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwProtectDocument(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwSignatureCount(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSignatureCount(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSignatureInfo(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSignatureInfo(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwUpdateSignatureStatus(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwUpdateSignatureStatus(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSignDocumentWithStamp(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSignDocumentWithStamp(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwCreateBinder(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwCreateBinder(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwInsertDocumentToBinder(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwInsertDocumentToBinder(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwDeleteDocumentInBinder(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwDeleteDocumentInBinder(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwSetBinderInfo(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwSetBinderInfo(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwGetAnnotationKeyForProcess(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGetAnnotationKeyForProcess(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

    Private Shared Function DwGroupingAnnotation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwGroupingAnnotation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
    Private Shared Function DwUpdatePageForm(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_DwUpdatePageForm(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function

#End Region

#Region "その他"
    ''' <summary>
    ''' Registered as GET_IMAGE_INFORMATION, the only key in the table without the DW_ prefix. It is
    ''' still dispatched the same way and receives this DocuWorks context.
    ''' </summary>
    Private Shared Function GetImageInformation(ByVal dwMacro As DwMacroClass, ByVal aMacroName As String, ByVal aArg As List(Of String)) As String
        Dim macro = New MacroMethod_GetImageInformation(dwMacro, aMacroName)
        Return macro.Execute(aArg)
    End Function
#End Region

#End Region

#Region "関数"
    ''' <summary>
    ''' framingアノテーションを除いたページ系のマクロで共通で使うコードです。
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <param name="procName"></param>
    ''' <param name="page"></param>
    ''' <param name="dwPage"></param>
    ''' <param name="nextIndex"></param>
    Public Sub PageCommon(ByVal aArg As List(Of String), ByRef procName As String, ByRef page As Integer, ByRef dwPage As BelvoRo.DocuWorksPage,
                          ByRef nextIndex As Integer, Optional ByVal pageIndex As Integer = 2)
        ' Two argument layouts are accepted, and the #page marker is matched in any letter case.
        ' With the marker, aArg(1) is an open-document process name and the page number sits at
        ' pageIndex. Without it, aArg(0) names a page loop and that loop's current page is used.
        ' nextIndex reports where the macro's remaining arguments begin. The reads of aArg before
        ' the Try are unguarded, so the caller must already have checked the argument count.
        If aArg(0).ToLower = "#page" Then
            ' Parsed as an unsigned number, so text such as "-1", "2.5" or "abc" fails here with
            ' the format message. "0" parses and is rejected later by the range check.
            If Not UInt32.TryParse(aArg(pageIndex), page) Then
                'ページの値の変換でエラーが出たら例外をthrow
                Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数(ページ)は数字を指定してください。")
            End If
            procName = aArg(1)
            ' Example: ("#page","doc1","3","x") with the default pageIndex 2 gives page 3,
            ' procName "doc1" and nextIndex 3. With pageIndex 3 the page follows one extra
            ' argument, as in ("#page","doc1","x","3"), and nextIndex 2 points back at that "x".
            nextIndex = If(pageIndex = 2, 3, 2)
        Else
            procName = aArg(0)
            ' Example: ("loop1","x") gives procName "loop1" and nextIndex 1; page stays unset
            ' until it is copied from the loop's current page below.
            nextIndex = 1
        End If
        'ドキュメントのオープン処理名が存在するか確認する。
        ExistsXdwOpenProc(procName)
        Try
            ' Indexing Documents by name cannot miss here, because ExistsXdwOpenProc has just
            ' confirmed the key.
            Dim xdwDoc = mAppMacro.DataManager.GetDocuWorks.Documents(procName)
            If aArg(0).ToLower = "#page" Then
                '指定されたページがドキュメントのページ数以内であることをチェックする
                If page < 1 OrElse page > xdwDoc.Info.Pages.Value Then
                    Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの開始ページは1～ドキュメントのページ数の範囲で指定してください。 {page}")
                End If
                ' The document's page collection is indexed with the same 1-based number that was
                ' checked above.
                dwPage = xdwDoc.Pages(page)
            Else
                ' Without #page, the process name must currently be registered as a DwPage object.
                ' This ties the short form to running inside that process's page loop; outside the
                ' loop there is no current page to take.
                If Not mAppMacro.DataManager.ExistsTypeByName(procName, AppDataManagerClass.enumObjectTypeByName.DwPage) Then
                    Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数で指定された処理のループ処理がないためカレントのページを取得できません。ページのループの中に記述するか、マクロの引き数にページを指定してください。 処理名=""{procName}""")
                End If
                dwPage = mAppMacro.DataManager.GetDwPageByName(procName)
                ' Copies the loop page's number back, so both layouts return page as well as
                ' dwPage and callers can treat them alike.
                page = dwPage.No
            End If
        Catch ex As BelvoRo.DocuWorksException
            ' DocuWorksExceptionProc always throws, so this branch never falls through. The
            ' DocuWorks error details travel in the properties it sets instead of in a rewrapped
            ' message.
            DocuWorksExceptionProc(ex)
        Catch ex As Exception
            ' Any other failure, including the range and page-loop AppExceptions thrown above,
            ' becomes a new AppException carrying only the macro name and the original message.
            ' Extra properties such as TitleMessage or DetailMessage on an inner AppException are
            ' not copied over.
            Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Xdwのopenをしていないと使えないマクロのチェックを行います。<br/>
    ''' Xdwのオープンはできているが引数で指定された処理がない場合はエラーにします。
    ''' </summary>
    ''' <param name="aProcName">チェックする処理名</param>
    Public Sub ExistsXdwOpenProc(ByVal aProcName As String)
        ' The empty name with the DocuWorks type asks whether the DocuWorks container has been
        ' created at all. Only then is the open-document dictionary consulted, so "no document
        ' opened yet" and "unknown process name" produce different messages.
        If mAppMacro.DataManager.ExistsTypeByName("", AppDataManagerClass.enumObjectTypeByName.DocuWorks) Then
            'ドキュメントのオープン処理名が存在するか確認する。
            If Not mAppMacro.DataManager.GetDocuWorks.Documents.ContainsKey(aProcName) Then
                Throw New AppException($"{mMacroName}マクロの引数で指定された処理名が見つかりません。処理名=""{aProcName}""")
            End If
        Else
            Throw New AppException($"{mMacroName}マクロを使用する場合はXDW文書オープンが必要です。")
        End If
    End Sub

    Public Sub ExistsXdwProc(ByVal aProcName As String)
        ' Same two-stage check as ExistsXdwOpenProc, but the second stage asks DataManager whether
        ' the name is any registered process name instead of a key of Documents. Names that are
        ' not open documents can therefore pass.
        If mAppMacro.DataManager.ExistsTypeByName("", AppDataManagerClass.enumObjectTypeByName.DocuWorks) Then
            If Not mAppMacro.DataManager.ExistsProcName(aProcName) Then
                Throw New AppException($"{mMacroName}マクロの引数で指定された処理名が見つかりません。処理名=""{aProcName}""")
            End If
        Else
            Throw New AppException($"{mMacroName}マクロを使用する場合はXDW文書オープンが必要です。")
        End If
    End Sub

    ''' <summary>
    ''' DocuWorksException発生時の処理
    ''' </summary>
    ''' <param name="aDwEx"></param>
    ''' <param name="message"></param>
    Public Sub DocuWorksExceptionProc(ByVal aDwEx As BelvoRo.DocuWorksException, Optional ByVal message As String = "")
        ' Always throws. The optional message is appended after a single space only when it is
        ' non-empty. With ErrorMessageSituation "S", an empty message gives text ending in "。 S",
        ' and the message "p=2" gives text ending in "S p=2". DwApi receives the API's own error
        ' text and DetailMessage the class and method name where the DocuWorks error arose.
        Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {aDwEx.ErrorMessageSituation}{If(message = "", "", " ")}{message}") With {
            .DwApi = aDwEx.ErrorMessage,
            .DetailMessage = aDwEx.ClassName & "." & aDwEx.MethodName
        }
    End Sub

    ''' <summary>
    ''' アノテーションキー付き貼り付け系マクロでアノテーションキーを指定する引き数に指定があるかないかで
    ''' 同じマクロでもエラーチェックのやり方が違うので調整する。
    ''' </summary>
    ''' <param name="aArg">チェック対象</param>
    ''' <param name="aWithAnnotationKey">true=アノテーションキーの指定アリの場合</param>
    ''' <param name="aAnnotationKeyIndex">アノテーションキーの引数の配列インデックス</param>
    Public Sub CheckAnnotationKeyFormPasteAnnotationMacro(ByVal aArg As List(Of String), ByRef aWithAnnotationKey As Boolean, ByRef aAnnotationKeyIndex As Integer)
        ' Uses the same case-insensitive #page test as PageCommon. With the marker the valid
        ' counts are 4 or 5; without it they are 2 or 3. The one optional extra argument is the
        ' annotation key and is always the last one.
        If aArg(0).ToLower = "#page" Then
            If aArg.Count < 4 OrElse aArg.Count > 5 Then
                Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は4～5個指定してください。")
            End If
            ' Example: ("#page","doc1","2","attrs","K1") sets aWithAnnotationKey True and
            ' aAnnotationKeyIndex 4. The ByRef outputs are written only when a key is present;
            ' with 4 (or 2) arguments the caller's initial values stand as the no-key result.
            If aArg.Count = 5 Then
                aWithAnnotationKey = True
                aAnnotationKeyIndex = 4
            End If
        Else
            If aArg.Count < 2 OrElse aArg.Count > 3 Then
                Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は2～3個指定してください。")
            End If
            ' Example: ("loop1","attrs","K1") sets the key index to 2; ("loop1","attrs") passes
            ' the count check and leaves both outputs untouched.
            If aArg.Count = 3 Then
                aWithAnnotationKey = True
                aAnnotationKeyIndex = 2
            End If
        End If

    End Sub

    ''' <summary>
    ''' set_annotationアノテーションアトリビュートマクロの変数()内を切り替えるとそれに合わせて
    ''' アノテーション取得部分のコードを変える必要があるので仕方なくマクロの中に以下処理をパラメーター数を見てそれ用の処理を通す必要があります。<br/>
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <param name="aUserDataName"></param>
    ''' <returns></returns>
    Public Function GetAnnotationFromSetAnnotationAttributeMacro(ByVal aArg As List(Of String), ByRef aUserDataName As String) As BelvoRo.DocuWorksAnnotation
        Dim result As BelvoRo.DocuWorksAnnotation = Nothing
        ' The marker in aArg(0) is compared case-sensitively here, unlike #page. Three layouts are
        ' handled: ("#AnnoNo", search process, number, user data), ("#AnnoKey", process, key, user
        ' data) and (annotation process, user data). aUserDataName is returned through ByRef in
        ' each layout.
        If aArg(0) = "#AnnoNo" Then
            '引数で指定されたDWアノテーション取得処理名のコレクションがあるか？
            If Not AppMacro.DataManager.ExistsTypeByName(aArg(1), AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection) Then
                ' This check, and the matching one in the #AnnoKey fallback, raises a plain
                ' Exception rather than an AppException.
                Throw New Exception($"引数の処理名は「DWアノテーション取得処理名」を指定してください。指定された処理名: {aArg(1)}")
            End If
            Dim annotations = AppMacro.DataManager.GetDwAnotationSearchResultCollectionByName(aArg(1))
            ' Assigned before the number is validated, so the caller's variable has already been
            ' overwritten if the parse below throws.
            aUserDataName = aArg(3)
            Dim annoNo As Integer
            If Not Integer.TryParse(aArg(2), annoNo) Then
                Throw New AppException($"アノテーション番号は整数を指定してください。")
            End If
            ' Example: ("#AnnoNo","search1","2","attrs") reads item 2 of the collection named
            ' search1 and returns "attrs" as the user data name. The base of the number and the
            ' out-of-range behavior are those of the collection's Item indexer.
            result = annotations.Item(annoNo)
        ElseIf aArg(0) = "#AnnoKey" Then
            'アノテーションのキーをアトリビュートマクロの1パラメーターに渡す場合
            'コレクションの指定なしでDWアノテーション取得処理名が判定対象になっている場合の処理
            Dim procName = aArg(1)
            ' The key is passed on as text exactly as written; no parsing or trimming is done.
            Dim annoKeyStr = aArg(2)
            aUserDataName = aArg(3)
            ' A search-result collection name takes priority. When the same name is a collection,
            ' the key is looked up there and the open documents are not consulted.
            If AppMacro.DataManager.ExistsTypeByName(procName, AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection) Then
                Dim collection = AppMacro.DataManager.GetDwAnotationSearchResultCollectionByName(procName)
                result = collection(annoKeyStr)
            Else
                '処理名がコレクションに見つからない場合、XDW文章オープン処理名であることを確認する必要がある
                Dim doc = AppMacro.DataManager.GetDocuWorks
                If Not doc.Documents.ContainsKey(procName) Then
                    Throw New Exception($"引数の処理名は「DWアノテーション取得処理名」または「XDW文章オープン処理名」を指定してください。指定された処理名: {procName}")
                End If
                ' Fallback for an open-document name: only annotations on page 1 are searched, so
                ' a key placed on any later page is not found through this form.
                Dim page1 = doc.Documents(procName).Pages(1)
                result = page1.Annotations(annoKeyStr)
            End If
        Else
            ' Plain form, such as ("anno1","attrs"). aArg(0) must pass ExistsXdwProc, and the
            ' annotation is whatever DataManager holds under that name.
            ExistsXdwProc(aArg(0))
            aUserDataName = aArg(1)
            result = AppMacro.DataManager.GetDwAnotationByName(aArg(0))
        End If
        Return result
    End Function

    ''' <summary>
    ''' アノテーションカスタム属性系マクロの引数からアノテーションを取得します。
    ''' </summary>
    ''' <param name="aArg"></param>
    ''' <returns></returns>
    Public Function GetAnnotationFromAnnotationCustomAttributeMacro(ByVal aArg As List(Of String)) As BelvoRo.DocuWorksAnnotation
        Dim annotations As BelvoRo.DocuWorksAnnotationSearchResultCollection
        Dim result As BelvoRo.DocuWorksAnnotation = Nothing
        ' Both markers require aArg(1) to be an annotation search-result collection. Unlike
        ' GetAnnotationFromSetAnnotationAttributeMacro, there is no fallback to page 1 of an open
        ' document and no user data name is read. Example: ("#AnnoKey","search1","K1") looks up
        ' key K1 in search1, and ("#AnnoNo","search1","2") looks up item 2.
        If aArg(0) = "#AnnoNo" Or aArg(0) = "#AnnoKey" Then
            If Not AppMacro.DataManager.ExistsTypeByName(aArg(1), AppDataManagerClass.enumObjectTypeByName.DwAnnotationSearchResultCollection) Then
                Throw New Exception($"引数の処理名は「DWアノテーション取得処理名」を指定してください。指定された処理名: {aArg(1)}")
            End If
            annotations = AppMacro.DataManager.GetDwAnotationSearchResultCollectionByName(aArg(1))
            If aArg(0) = "#AnnoNo" Then
                Dim annoNo As Integer
                ' Only whole numbers are accepted; "2.0" or an empty string raises the
                ' AppException below.
                If Not Integer.TryParse(aArg(2), annoNo) Then
                    Throw New AppException("アノテーション番号は整数を指定してください。")
                End If
                result = annotations(annoNo)
            ElseIf aArg(0) = "#AnnoKey" Then
                result = annotations(aArg(2))
            End If
        Else
            ' Without a marker, aArg(0) must pass ExistsXdwProc and names the annotation directly,
            ' with no index or key.
            ExistsXdwProc(aArg(0))
            result = AppMacro.DataManager.GetDwAnotationByName(aArg(0))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads the optional Attributes thread of the user data. Each child thread with a string Value
    ''' becomes a custom attribute named after the child's key. Its type comes from a string Type
    ''' child, or is "String" when Type is absent. Children that are not threads, or whose Value is
    ''' missing or not a string, are skipped without error. A missing or non-thread Attributes entry
    ''' does nothing.
    ''' </summary>
    Private Sub SetAnnotationCustomAttribute(ByVal annotation As BelvoRo.DocuWorksAnnotation, ByVal userData As DataClass)
        If userData.Exists("Attributes") AndAlso userData.DataType("Attributes") = DataClass.eDataType.Thread Then
            Dim attributesData = userData.Thread("Attributes")
            For Each key In attributesData.Key
                If attributesData.DataType(key) = DataClass.eDataType.Thread Then
                    Dim attrData = attributesData.Thread(key)
                    If attrData.Exists("Value") AndAlso attrData.DataType("Value") = DataClass.eDataType.String Then
                        Dim value As String = attrData.DataValue("Value")
                        Dim theType As String = "String"
                        ' A Type entry that exists but is not a string is ignored the same way as
                        ' a missing one, so the default "String" is kept.
                        If attrData.Exists("Type") AndAlso attrData.DataType("Type") = DataClass.eDataType.String Then
                            theType = attrData.DataValue("Type")
                        End If
                        ' Example: Attributes → Author → Value "abc" with no Type stores
                        ' Element("abc","String") under the key Author.
                        annotation.CustomAttributes(key) = New BelvoRo.DocuWorksAnnotationCustomAttribute.Element(value, theType)
                        ' One message is written per attribute actually set, so the output lists
                        ' exactly which custom keys were applied.
                        mAppMacro.OutputMessage($"アノテーション属性({key})を設定しました。")
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' テキストアノテーションアトリビュート設定マクロにあった処理を関数にしました
    ''' </summary>
    ''' <param name="aUserDataName"></param>
    ''' <param name="aDwAnnotation"></param>
    ''' <param name="aXyWithOut">初期値false xとyはxyデータになくてもエラーにしない場合true</param>
    ''' <returns></returns>
    Public Function SetTextAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation, ByVal aXyWithOut As Boolean) As String
        ' Precondition shared by all the attribute setters below: the named user data must exist,
        ' and its entries are keyed by XDW_ATN member names. Only keys that are present are
        ' applied; absent keys leave the annotation's current value untouched. Values are written
        ' through each attribute's Ja property.
        If Not mAppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException($"{mMacroName}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{aUserDataName}""が存在しません。")
        End If
        Dim result As String
        Dim attrUserData As DataClass = mAppMacro.UserData.Thread(aUserDataName)
        ' When aXyWithOut is True, any position keys in the user data are ignored, leaving the
        ' annotation where it already is.
        If Not aXyWithOut Then
            '''--- O_x
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString) Then
                aDwAnnotation.Attributes.HorPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString)
            End If
            '''--- O_y
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_VER_POS.ToString) Then
                aDwAnnotation.Attributes.VerPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_VER_POS.ToString)
            End If
        End If
        '''--- O_text
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_WITH_PHRASE.ToString) Then
            Dim text As String = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_WITH_PHRASE.ToString)
            ' An empty text is never written. aXyWithOut also decides how that case ends. When
            ' True, the annotation is removed and a skip message is returned before any further
            ' attributes are applied. When False, an AppException is thrown. A missing text key is
            ' not an error and leaves the text unchanged.
            If text <> "" Then
                aDwAnnotation.Attributes.Text.Ja = text
            Else
                If aXyWithOut Then '引き数で呼び出し元から指定された場合
                    ' A failure while removing is swallowed, so the caller still receives the skip
                    ' message.
                    Try
                        aDwAnnotation.Remove()
                    Catch

                    End Try
                    result = "テキストが空文字列の為、テキストアノテーションの貼り付けをスキップしました。"
                    Return result
                Else
                    ' DetailMessage is set to an empty string for this error, and the title reads
                    ' エラー.
                    Throw New AppException("貼り付けるテキストが空文字です。") With {
                        .TitleMessage = "エラー",
                        .DetailMessage = ""
                    }
                End If
            End If
        End If
        '''--- O_fontName
        If attrUserData.Exists(XDW_ATN.XDW_APO_FontName.ToString) Then
            aDwAnnotation.Attributes.FontName.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FontName.ToString)
        End If
        '''--- O_fontStyle
        If attrUserData.Exists(XDW_ATN.XDW_APO_FontStyle.ToString) Then
            aDwAnnotation.Attributes.FontStyle.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FontStyle.ToString)
        End If
        '''--- O_fontSize
        If attrUserData.Exists(XDW_ATN.XDW_APO_FontSize.ToString) Then
            aDwAnnotation.Attributes.FontSize.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FontSize.ToString)
        End If
        '''--- O_foreColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_ForeColor.ToString) Then
            aDwAnnotation.Attributes.ForeColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ForeColor.ToString)
        End If
        '''--- O_backColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_BACK_COLOR.ToString) Then
            aDwAnnotation.Attributes.BackColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BACK_COLOR.ToString)
        End If
        '''--- O_textDirection
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_DIRECTION.ToString) Then
            aDwAnnotation.Attributes.TextDirection.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_DIRECTION.ToString)
        End If
        '''--- O_lineSpace
        If attrUserData.Exists(XDW_ATN.XDW_APO_LINE_SPACE.ToString) Then
            aDwAnnotation.Attributes.LineSpace.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_LINE_SPACE.ToString)
        End If
        '''--- O_textSpacing
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_SPACE.ToString) Then
            aDwAnnotation.Attributes.TextSpacing.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_SPACE.ToString)
        End If
        '''--- O_textTopMargin
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_TOP_MARGIN.ToString) Then
            aDwAnnotation.Attributes.TextTopMargin.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_TOP_MARGIN.ToString)
        End If
        '''--- O_textRightMargin
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_RIGHT_MARGIN.ToString) Then
            aDwAnnotation.Attributes.TextRightMargin.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_RIGHT_MARGIN.ToString)
        End If
        '''--- O_textBottomMargin
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_BOTTOM_MARGIN.ToString) Then
            aDwAnnotation.Attributes.TextBottomMargin.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_BOTTOM_MARGIN.ToString)
        End If
        '''--- O_textLeftMargin
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_LEFT_MARGIN.ToString) Then
            aDwAnnotation.Attributes.TextLeftMargin.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_LEFT_MARGIN.ToString)
        End If
        '''--- O_wordWrap
        If attrUserData.Exists(XDW_ATN.XDW_APO_WORD_WRAP.ToString) Then
            aDwAnnotation.Attributes.WordWrap.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_WORD_WRAP.ToString)
        End If
        ' Tested after WordWrap may have been set from the user data, so the user data itself can
        ' turn on this branch. Width, height and auto-resize height are applied only here; without
        ' word wrap those keys are ignored.
        If aDwAnnotation.Attributes.WordWrap.Value = XDW_WW.XDW_WW_ON Then
            ' Remembers the current orientation so it can be put back after width and height have
            ' been written under horizontal orientation.
            Dim dwTextOrientation = aDwAnnotation.Attributes.TextOrientation.Value
            If dwTextOrientation <> XDW_TO.XDW_TO_HORIZONTAL Then
                aDwAnnotation.Attributes.TextOrientation.Value = XDW_TO.XDW_TO_HORIZONTAL
            End If
            '''--- O_textAutoResizeHeight ※テキストと幅選択時のみ
            If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_AUTO_RESIZE.ToString) Then
                aDwAnnotation.Attributes.TextAutoResizeHeight.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_AUTO_RESIZE.ToString)
            End If
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_WIDTH.ToString) Then
                aDwAnnotation.Attributes.Width.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_WIDTH.ToString)
            End If
            ' Evaluated after auto-resize may have been set from the same user data. With
            ' TextAutoResizeHeight on, a Height entry is ignored; only with it off is Height
            ' applied.
            If aDwAnnotation.Attributes.TextAutoResizeHeight.Value = XDW_TOGGLE.XDW_TOGGLE_OFF Then
                If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HEIGHT.ToString) Then
                    aDwAnnotation.Attributes.Height.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HEIGHT.ToString)
                End If
            End If
            ' Restores the saved orientation. Comparing against the saved value again means a
            ' horizontal annotation is never written a second time.
            If dwTextOrientation <> XDW_TO.XDW_TO_HORIZONTAL Then
                aDwAnnotation.Attributes.TextOrientation.Value = dwTextOrientation
            End If
        End If

        '''--- O_textOrientation(00:横書き／01:縦書き)
        If attrUserData.Exists(XDW_ATN.XDW_APO_TEXT_ORIENTATION.ToString) Then
            ' Applied after the word-wrap block, so an orientation given in the user data replaces
            ' the one just restored.
            aDwAnnotation.Attributes.TextOrientation.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TEXT_ORIENTATION.ToString)
        End If

        attrUserData = Nothing
        ' Custom attributes are taken from a fresh fetch of the same user data thread. They are
        ' applied only on this success path, not after the empty-text skip.
        SetAnnotationCustomAttribute(aDwAnnotation, mAppMacro.UserData.Thread(aUserDataName))
        ' An empty string tells the caller that all attributes were applied; a non-empty return is
        ' the skip message from the empty-text case.
        result = String.Empty
        Return result
    End Function


    ''' <summary>
    ''' 日付印アノテーションアトリビュート設定マクロにあった処理を関数にしました
    ''' </summary>
    ''' <param name="aUserDataName"></param>
    ''' <param name="aDwAnnotation"></param>
    Public Sub SetDateStampAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation, ByVal aXyWithOut As Boolean)
        '''--- 引数のユーザーデータが存在しない場合にエラー
        If Not mAppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException($"{mMacroName}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{aUserDataName}""が存在しません。")
        End If
        ' Same pattern as the text setter, but without a return value and without an empty-text
        ' case; here aXyWithOut only controls whether the position keys are applied.
        Dim attrUserData As DataClass = mAppMacro.UserData.Thread(aUserDataName)
        If Not aXyWithOut Then
            '''--- O_x
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString) Then
                aDwAnnotation.Attributes.HorPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString)
            End If
            '''--- O_y
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_VER_POS.ToString) Then
                aDwAnnotation.Attributes.VerPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_VER_POS.ToString)
            End If
        End If
        '''--- O_borderColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_COLOR.ToString) Then
            aDwAnnotation.Attributes.BorderColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_COLOR.ToString)
        End If
        '''--- O_topField
        If attrUserData.Exists(XDW_ATN.XDW_APO_TopField.ToString) Then
            aDwAnnotation.Attributes.TopField.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_TopField.ToString)
        End If
        '''--- O_bottomField
        If attrUserData.Exists(XDW_ATN.XDW_APO_BottomField.ToString) Then
            aDwAnnotation.Attributes.BottomField.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BottomField.ToString)
        End If
        '''--- O_dateStyle
        If attrUserData.Exists(XDW_ATN.XDW_APO_DateStyle.ToString) Then
            ' DateStyle and BasisYearStyle are separate keys from the individual year, month and
            ' day fields that follow, and any subset of them may be present.
            aDwAnnotation.Attributes.DateStyle.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_DateStyle.ToString)
        End If
        '''--- O_basisYearStyle
        If attrUserData.Exists(XDW_ATN.XDW_APO_BASIS_YEAR_STYLE.ToString) Then
            aDwAnnotation.Attributes.BasisYearStyle.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BASIS_YEAR_STYLE.ToString)
        End If
        '''--- O_dateField_Number
        If attrUserData.Exists(XDW_ATN.XDW_APO_BASIS_YEAR.ToString) Then
            aDwAnnotation.Attributes.BasisYear.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BASIS_YEAR.ToString)
        End If
        '''--- O_dateField_FirstChar
        If attrUserData.Exists(XDW_ATN.XDW_APO_DateField_FirstChar.ToString) Then
            aDwAnnotation.Attributes.DateField_FirstChar.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_DateField_FirstChar.ToString)
        End If
        '''--- O_yearField
        If attrUserData.Exists(XDW_ATN.XDW_APO_YearField.ToString) Then
            aDwAnnotation.Attributes.YearField.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_YearField.ToString)
        End If
        '''--- O_monthField
        If attrUserData.Exists(XDW_ATN.XDW_APO_MonthField.ToString) Then
            aDwAnnotation.Attributes.MonthField.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_MonthField.ToString)
        End If
        '''--- O_dayField
        If attrUserData.Exists(XDW_ATN.XDW_APO_DayField.ToString) Then
            aDwAnnotation.Attributes.DayField.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_DayField.ToString)
        End If
        '''--- O_dataFormat
        If attrUserData.Exists(XDW_ATN.XDW_APO_DATE_FORMAT.ToString) Then
            aDwAnnotation.Attributes.DateFormat.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_DATE_FORMAT.ToString)
        End If
        '''--- O_dataOrder
        If attrUserData.Exists(XDW_ATN.XDW_APO_DATE_ORDER.ToString) Then
            aDwAnnotation.Attributes.DateOrder.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_DATE_ORDER.ToString)
        End If
        '''--- O_StampID
        '更新処理にしか存在しないアトリビュート
        'DWのバージョンが变っても対応できるようにtryをさけてdwの関数（存在しない場合情報データが空）で存在を確認する
        If attrUserData.Exists(XDW_ATN.XDW_APO_STAMP_FUSEN_DATE.ToString) Then
            aDwAnnotation.Attributes.StampDate.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_STAMP_FUSEN_DATE.ToString)
        End If

        attrUserData = Nothing
        ' Custom attributes come last, after every standard date-stamp key present has been
        ' written.
        SetAnnotationCustomAttribute(aDwAnnotation, mAppMacro.UserData.Thread(aUserDataName))
    End Sub
    ''' <summary>
    ''' 付箋アノテーションアトリビュート設定マクロにあった処理を関数にしました
    ''' </summary>
    ''' <param name="aUserDataName"></param>
    ''' <param name="aDwAnnotation"></param>
    Public Sub SetFusenAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation, ByVal aXyWithOut As Boolean)
        '''--- 引数のユーザーデータが存在しない場合にエラー
        If Not mAppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException($"{mMacroName}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{aUserDataName}""が存在しません。")
        End If
        ' Copies only position, the fusen's own fill color and auto-resize, plus custom
        ' attributes. FillColorFusen is a different attribute from the FillColor used by the
        ' rectangle and arc setter.
        Dim attrUserData As DataClass = mAppMacro.UserData.Thread(aUserDataName)
        If Not aXyWithOut Then
            '''--- O_x
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString) Then
                aDwAnnotation.Attributes.HorPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString)
            End If
            '''--- O_y
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_VER_POS.ToString) Then
                aDwAnnotation.Attributes.VerPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_VER_POS.ToString)
            End If
        End If
        '''--- O_fillColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_FILL_COLOR_FUSEN.ToString) Then
            aDwAnnotation.Attributes.FillColorFusen.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FILL_COLOR_FUSEN.ToString)
        End If
        '''--- O_autoResize
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_AUTO_RESIZE.ToString) Then
            aDwAnnotation.Attributes.AutoResize.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_AUTO_RESIZE.ToString)
        End If

        attrUserData = Nothing
        SetAnnotationCustomAttribute(aDwAnnotation, mAppMacro.UserData.Thread(aUserDataName))
    End Sub
    ''' <summary>
    ''' 矩形・楕円アノテーションアトリビュート設定マクロにあった処理を関数にしました
    ''' </summary>
    ''' <param name="aUserDataName"></param>
    ''' <param name="aDwAnnotation"></param>
    Public Sub SetRectOrArcAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation, ByVal aXyWithOut As Boolean)
        '''--- 引数のユーザーデータが存在しない場合にエラー
        If Not mAppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException($"{mMacroName}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{aUserDataName}""が存在しません。")
        End If
        ' Shared by rectangle and arc annotations. The same keys are applied whichever kind
        ' aDwAnnotation is.
        Dim attrUserData As DataClass = mAppMacro.UserData.Thread(aUserDataName)
        If Not aXyWithOut Then
            '''--- O_x
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString) Then
                aDwAnnotation.Attributes.HorPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString)
            End If
            '''--- O_y
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_VER_POS.ToString) Then
                aDwAnnotation.Attributes.VerPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_VER_POS.ToString)
            End If
        End If
        '''--- O_borderStyle
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_STYLE.ToString) Then
            aDwAnnotation.Attributes.BorderStyle.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_STYLE.ToString)
        End If
        '''--- O_borderWidth
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_WIDTH.ToString) Then
            aDwAnnotation.Attributes.BorderWidth.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_WIDTH.ToString)
        End If
        '''--- O_borderColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_COLOR.ToString) Then
            aDwAnnotation.Attributes.BorderColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_COLOR.ToString)
        End If
        '''--- O_fillColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_FILL_COLOR.ToString) Then
            aDwAnnotation.Attributes.FillColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FILL_COLOR.ToString)
        End If
        '''--- O_isFillTransparent
        If attrUserData.Exists(XDW_ATN.XDW_APO_FILL_TRANSPARENT.ToString) Then
            ' FillTransparent and FillColor are separate keys, each written only when present;
            ' giving one does not change the other.
            aDwAnnotation.Attributes.FillTransparent.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FILL_TRANSPARENT.ToString)
        End If

        attrUserData = Nothing
        SetAnnotationCustomAttribute(aDwAnnotation, mAppMacro.UserData.Thread(aUserDataName))
    End Sub

    ''' <summary>
    ''' 線・矢印アノテーションアトリビュート設定マクロにあった処理を関数にしました
    ''' </summary>
    ''' <param name="aUserDataName"></param>
    ''' <param name="aDwAnnotation"></param>
    Public Sub SetLineAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation, ByVal aXyWithOut As Boolean)
        '''--- 引数のユーザーデータが存在しない場合にエラー
        If Not mAppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException($"{mMacroName}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{aUserDataName}""が存在しません。")
        End If
        Dim attrUserData As DataClass = mAppMacro.UserData.Thread(aUserDataName)
        ' For lines, aXyWithOut skips the horizontal and vertical vectors as well as the position,
        ' so when True the line keeps its current position and vectors.
        If Not aXyWithOut Then
            '''--- O_x
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString) Then
                aDwAnnotation.Attributes.HorPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString)
            End If
            '''--- O_y
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_VER_POS.ToString) Then
                aDwAnnotation.Attributes.VerPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_VER_POS.ToString)
            End If

            '''--- O_horVec
            If attrUserData.Exists(XDW_ATN.XDW_APO_LINE_HOR_VECTOR.ToString) Then
                aDwAnnotation.Attributes.HorVec.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_LINE_HOR_VECTOR.ToString)
            End If
            '''--- O_verVec
            If attrUserData.Exists(XDW_ATN.XDW_APO_LINE_VER_VECTOR.ToString) Then
                aDwAnnotation.Attributes.VerVec.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_LINE_VER_VECTOR.ToString)
            End If
        End If
        '''--- O_borderWidth
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_WIDTH.ToString) Then
            ' Line width and color use the same border keys as the rectangle and arc setter, so
            ' one user data thread can style either kind.
            aDwAnnotation.Attributes.BorderWidth.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_WIDTH.ToString)
        End If
        '''--- O_borderColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_COLOR.ToString) Then
            aDwAnnotation.Attributes.BorderColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_COLOR.ToString)
        End If
        '''--- O_borderTransparent
        If attrUserData.Exists(XDW_ATN.XDW_APO_BORDER_TRANSPARENT.ToString) Then
            aDwAnnotation.Attributes.BorderTransparent.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_BORDER_TRANSPARENT.ToString)
        End If
        '''--- O_arrowheadType
        If attrUserData.Exists(XDW_ATN.XDW_APO_UES_LINE_ARROWHEAD_TYPE.ToString) Then
            ' The arrowhead keys carry a UES prefix in XDW_ATN, unlike the other line keys.
            aDwAnnotation.Attributes.ArrowheadType.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_UES_LINE_ARROWHEAD_TYPE.ToString)
        End If
        '''--- O_arrowheadStyle
        If attrUserData.Exists(XDW_ATN.XDW_APO_UES_LINE_ARROWHEAD_FORM.ToString) Then
            aDwAnnotation.Attributes.ArrowheadStyle.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_UES_LINE_ARROWHEAD_FORM.ToString)
        End If
        '''--- O_borderType
        If attrUserData.Exists(XDW_ATN.XDW_APO_UES_BORDER_TYPE.ToString) Then
            aDwAnnotation.Attributes.BorderType.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_UES_BORDER_TYPE.ToString)
        End If

        attrUserData = Nothing
        SetAnnotationCustomAttribute(aDwAnnotation, mAppMacro.UserData.Thread(aUserDataName))
    End Sub

    ''' <summary>
    ''' リンクアノテーションアトリビュート設定マクロにあった処理を関数にしました
    ''' </summary>
    ''' <param name="aUserDataName"></param>
    ''' <param name="aDwAnnotation"></param>
    Public Sub SetLinkAnnotationAttribute(ByVal aUserDataName As String, ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation, ByVal aXyWithOut As Boolean)
        '''--- 引数のユーザーデータが存在しない場合にエラー
        If Not mAppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException($"{mMacroName}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{aUserDataName}""が存在しません。")
        End If
        ' Every present key is written whatever the LinkType value is, so target fields such as
        ' the URL, document path and mail address are each applied whenever the user data contains
        ' them.
        Dim attrUserData As DataClass = mAppMacro.UserData.Thread(aUserDataName)
        If Not aXyWithOut Then
            '''--- O_x
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString) Then
                aDwAnnotation.Attributes.HorPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_HOR_POS.ToString)
            End If
            '''--- O_y
            If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_VER_POS.ToString) Then
                aDwAnnotation.Attributes.VerPos.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_VER_POS.ToString)
            End If
        End If
        '''--- O_linkCaption
        If attrUserData.Exists(XDW_ATN.XDW_APO_LinkCaption.ToString) Then
            aDwAnnotation.Attributes.Caption.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_LinkCaption.ToString)
        End If
        '''--- O_showIcon
        If attrUserData.Exists(XDW_ATN.XDW_APO_SHOW_ICON.ToString) Then
            aDwAnnotation.Attributes.ShowIcon.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_SHOW_ICON.ToString)
        End If
        '''--- O_invisible
        If attrUserData.Exists(XDW_ATN.XDW_APO_INVISIBLE.ToString) Then
            aDwAnnotation.Attributes.Invisible.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_INVISIBLE.ToString)
        End If
        '''--- O_autoResize
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANO_AUTO_RESIZE.ToString) Then
            aDwAnnotation.Attributes.AutoResize.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANO_AUTO_RESIZE.ToString)
        End If
        '''--- O_tooltip
        If attrUserData.Exists(XDW_ATN.XDW_APO_LINK_TOOLTIP.ToString) Then
            aDwAnnotation.Attributes.Tooltip.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_LINK_TOOLTIP.ToString)
        End If
        '''--- O_linkType
        If attrUserData.Exists(XDW_ATN.XDW_APO_LinkType.ToString) Then
            ' LinkType is written after the caption, icon, visibility, auto-resize and tooltip
            ' keys, and before the target fields that follow it.
            aDwAnnotation.Attributes.LinkType.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_LinkType.ToString)
        End If
        '''--- O_url
        If attrUserData.Exists(XDW_ATN.XDW_APO_URL.ToString) Then
            aDwAnnotation.Attributes.Url.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_URL.ToString)
        End If
        '''--- O_anotherDocument_Path
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_PATH.ToString) Then
            ' Absolute and relative document paths are separate attributes; both are written when
            ' both keys are present.
            aDwAnnotation.Attributes.XdwPath.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_PATH.ToString)
        End If
        '''--- O_anotherDocument_Path_relative
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_PATH_RELATIVE.ToString) Then
            aDwAnnotation.Attributes.XdwPath_Relative.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_PATH_RELATIVE.ToString)
        End If
        '''--- O_anotherDocument_Link
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_LINK.ToString) Then
            aDwAnnotation.Attributes.XdwLink.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_LINK.ToString)
        End If
        '''--- O_anotherDocument_DocumentName
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_DOCUMENT_NAME.ToString) Then
            aDwAnnotation.Attributes.XdwNameInXbd.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_DOCUMENT_NAME.ToString)
        End If
        '''--- O_anotherDocument_Page
        If attrUserData.Exists(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_PAGE.ToString) Then
            aDwAnnotation.Attributes.XdwPage.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ANOTHER_DOCUMENT_PAGE.ToString)
        End If
        '''--- O_otherAnnotation_Title
        If attrUserData.Exists(XDW_ATN.XDW_APO_OTHER_ANNOTATION_TITLE.ToString) Then
            aDwAnnotation.Attributes.LinkAtn_Title.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_OTHER_ANNOTATION_TITLE.ToString)
        End If
        '''--- O_otherFile_Path
        If attrUserData.Exists(XDW_ATN.XDW_APO_OTHER_FILE_PATH.ToString) Then
            aDwAnnotation.Attributes.OtherFilePath.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_OTHER_FILE_PATH.ToString)
        End If
        '''--- O_otherFile_Path_relative
        If attrUserData.Exists(XDW_ATN.XDW_APO_OTHER_FILE_PATH_RELATIVE.ToString) Then
            aDwAnnotation.Attributes.OtherFilePath_Relative.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_OTHER_FILE_PATH_RELATIVE.ToString)
        End If
        '''--- O_mail_address
        If attrUserData.Exists(XDW_ATN.XDW_APO_MAIL_ADDRESS.ToString) Then
            aDwAnnotation.Attributes.MailAddress.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_MAIL_ADDRESS.ToString)
        End If
        '''--- O_fontName
        If attrUserData.Exists(XDW_ATN.XDW_APO_FontName.ToString) Then
            ' The font keys are the same XDW_ATN names the text setter uses, so one user data
            ' thread can carry font settings for either text or link annotations.
            aDwAnnotation.Attributes.FontName.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FontName.ToString)
        End If
        '''--- O_fontStyle
        If attrUserData.Exists(XDW_ATN.XDW_APO_FontStyle.ToString) Then
            aDwAnnotation.Attributes.FontStyle.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FontStyle.ToString)
        End If
        '''--- O_fontSize
        If attrUserData.Exists(XDW_ATN.XDW_APO_FontSize.ToString) Then
            aDwAnnotation.Attributes.FontSize.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_FontSize.ToString)
        End If
        '''--- O_foreColor
        If attrUserData.Exists(XDW_ATN.XDW_APO_ForeColor.ToString) Then
            aDwAnnotation.Attributes.ForeColor.Ja = attrUserData.DataValue(XDW_ATN.XDW_APO_ForeColor.ToString)
        End If

        attrUserData = Nothing
        ' Custom attributes from the same user data are applied last, as in the other setters.
        SetAnnotationCustomAttribute(aDwAnnotation, mAppMacro.UserData.Thread(aUserDataName))
    End Sub

#End Region

End Class
