' Reads the conversion settings for the image document and the app document from the current tree
' node's controls and passes them to ImagedDocument, with its last four arguments left as Nothing.
' On success it writes a 正常 message for the input file and then stores True under ProcName. On
' failure it stores False and throws an AppException, whatever exception type was caught.
Option Explicit On
Option Strict On

Imports BelvoRo
Imports BelvoRo.DocuWorks

''' <summary>
''' Step that converts the input document into an image document and records True or False under
''' ProcName.
''' </summary>
Public Class AppImagingXdwClass
    Inherits AppBaseXdwFunctionClass

    Private Const PROC_TYPE As String = "イメージXDW変換"

    Public Sub New(
        ByVal vAppExec As AppExecClass,
        ByVal vBatchKey As String,
        ByVal vCurrent As TreeDBClass,
        ByVal vData As AppDataManagerClass, _
        ByVal vFileList As AppFileListClass,
        ByVal vMsg As MessageControlClass, _
        ByVal vProcLevel As Integer,
        ByVal vParent As Object
    )
        Call MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)

        ' Set after the base constructor has run, so this step's type is the fixed conversion
        ' label in PROC_TYPE.
        Me.mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        Try
            ' Only the input path goes through ParseMacro; the colour, DPI type and DPI text
            ' values below are passed exactly as read.
            Dim mInputFile As String = Me.ParseMacro(Me.mCurrent.Thread("txtImagingXdwInputFile").DataValue("Text"))
            Dim mColorForImageXdw = Me.mCurrent.Thread("cboImagingXdwColorForImageXdw").DataValue("SelectedValue")
            Dim mDpiTypeForImageXdw = Me.mCurrent.Thread("cboImagingXdwDpiTypeForImageXdw").DataValue("SelectedValue")
            ' Any DPI type other than "指定する", including an empty selection, becomes "継承する". Only
            ' those two values reach ImagedDocument.
            If mDpiTypeForImageXdw <> "指定する" Then mDpiTypeForImageXdw = "継承する"
            Dim mDpiForImageXdw = Me.mCurrent.Thread("txtImagingXdwDpiForImageXdw").DataValue("Text")
            Dim mColorForAppXdw = Me.mCurrent.Thread("cboImagingXdwColorForAppXdw").DataValue("SelectedValue")
            Dim mDpiTypeForAppXdw = Me.mCurrent.Thread("cboImagingXdwDpiTypeForAppXdw").DataValue("SelectedValue")
            ' The same two-value normalization applies to the app document's DPI type.
            If mDpiTypeForAppXdw <> "指定する" Then mDpiTypeForAppXdw = "継承する"
            Dim mDpiForAppXdw = Me.mCurrent.Thread("txtImagingXdwDpiForAppXdw").DataValue("Text")

            ' For DPI type, DPI and colour, ImagedDocument takes the app-document value before the
            ' image-document value, the reverse of the order they were read in. Swapping a pair
            ' would apply that setting to the other document.
            ImagedDocument(
                    mInputFile,
                    mDpiTypeForAppXdw,
                    mDpiTypeForImageXdw,
                    mDpiForAppXdw,
                    mDpiForImageXdw,
                    mColorForAppXdw,
                    mColorForImageXdw,
                    Nothing,
                    Nothing,
                    Nothing,
                    Nothing)

            Me.mMsg.MessageOut(Me.FormatMessage(mInputFile), "正常", "")

            ' Recorded only after the conversion and the message have both completed.
            Me.mData.AddBooleanByName(Me.ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As DocuWorksException
            Me.mData.AddBooleanByName(Me.ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' The DocuWorks situation text becomes the exception message, and the API's own error
            ' text is kept separately in DwApi.
            Throw New AppException(ex.ErrorMessageSituation) With {
                .DwApi = ex.ErrorMessage
            }
        Catch ex As AppException
            Me.mData.AddBooleanByName(Me.ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            ' Any other exception is wrapped with a fixed title, so callers only ever see
            ' AppException.
            Me.mData.AddBooleanByName(Me.ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {
                .TitleMessage = "イメージXdw変換でエラー"
            }
        End Try

    End Sub

End Class
