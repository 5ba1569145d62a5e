' Pastes an image as an annotation onto one page of an open DocuWorks document. The document,
' page, image file, position, DPI handling, size and base point all come from the procedure's
' settings tree mCurrent, after macro expansion. Exec fills the bitmap initial data through
' SetPosition, adds the annotation, and applies the remaining attributes in SetAttribute. On
' success it records the annotation and a True result in the shared AppDataManagerClass under the
' procedure name; any failure goes, with whatever annotation exists, to PasteAnnotationException.
Option Strict On
Option Explicit On
Public Class AppPasteImageAnnotationClass
    Inherits AppBaseXdwFunctionClass

    Private Const PROC_TYPE As String = "画像貼り付け"

    Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass, ByVal vData As AppDataManagerClass, ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass, ByVal vProcLevel As Integer, ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
    Public Overrides Sub Exec()
        Dim lPage As BelvoRo.DocuWorksPage
        Dim lDwAnnotation As BelvoRo.DocuWorksAnnotation
        Dim lDwFileName As String
        Dim lPageString As String
        Dim lPageNo As Integer
        Dim lInitialData As New BelvoRo.DocuWorksAPI.XDW_AA_BITMAP_INITIAL_DATA
        lPage = Nothing
        lDwAnnotation = Nothing
        Try
            ' Clears this procedure's stored annotation first, so a failure below leaves Nothing
            ' there rather than an annotation from an earlier run.
            mData.AddObjectByName(mProcName, Nothing, AppDataManagerClass.enumObjectTypeByName.DwAnnotation)
            lDwFileName = ParseMacro(mCurrent.Thread("cboPasteAnnoImageOpenReference").DataValue("SelectedValue"))
            lPageString = ParseMacro(mCurrent.Thread("txtPasteAnnoImagePage").DataValue("Text"))
            ' CheckInteger is given the message to use when the page text is not an integer.
            lPageNo = CheckInteger(lPageString, "ページには整数を指定してください。")
            ' The same file name selects both the DocuWorks object and the document within it.
            lPage = GetDocuWorks(lDwFileName).Documents.Item(lDwFileName).Pages.Item(lPageNo)

            SetPosition(lPage, lInitialData)
            lInitialData.ImagePath.Value = ParseMacro(mCurrent.Thread("txtPasteAnnoImageFile").DataValue("Text"))
            ' DPI settings are optional: each control is read only when it exists as a node and
            ' its text is not blank, and the DPI value is read only when the handling is "指定する".
            ' Otherwise these fields are left unset here.
            With mCurrent
                If .Exists("cboPasteAnnoImageDpiHandling") Then
                    If .DataType("cboPasteAnnoImageDpiHandling") = TreeDBClass.eDataType.Thread Then
                        Dim lHandling As String
                        lHandling = ParseMacro(.Thread("cboPasteAnnoImageDpiHandling").DataValue("SelectedValue"))
                        If Not String.IsNullOrWhiteSpace(lHandling) Then
                            lInitialData.ImageDpiHandling.Any = lHandling
                            If lHandling = "指定する" Then
                                If .Exists("txtPasteAnnoImageDpi") Then
                                    If .DataType("txtPasteAnnoImageDpi") = TreeDBClass.eDataType.Thread Then
                                        Dim lDpi As String
                                        lDpi = ParseMacro(.Thread("txtPasteAnnoImageDpi").DataValue("Text"))
                                        If Not String.IsNullOrWhiteSpace(lDpi) Then
                                            lInitialData.ImageDpi.Any = lDpi
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End With

            ' The selected base point decides the origin used when the annotation is placed.
            lDwAnnotation = lPage.Annotations.Add(lInitialData, GetOriginForFitOnPage(mCurrent.Thread("cboPasteAnnoImageBasePoint").DataValue("SelectedValue")))
            SetAttribute(lPage, lDwAnnotation)

            mMsg.MessageOut(FormatMessage("画像を貼り付けました。File=""" & lInitialData.ImagePath.Value & """"),
                            "正常", "")

            ' Reached only when every step has succeeded, so the stored annotation and the True
            ' result mark a completed paste.
            mData.AddObjectByName(mProcName, lDwAnnotation, AppDataManagerClass.enumObjectTypeByName.DwAnnotation)
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As Exception
            ' lDwAnnotation is still Nothing if the failure came before the annotation was added.
            PasteAnnotationException(ex, lDwAnnotation)
        End Try

    End Sub
    ''' <summary>
    ''' Applies hold, fit-on-page and the optional width and height once the annotation exists on
    ''' the page.
    ''' </summary>
    Private Sub SetAttribute(ByVal aDwPage As BelvoRo.DocuWorksPage, aDwAnnotation As BelvoRo.DocuWorksAnnotation)
        SetCommonAttribute(aDwPage, aDwAnnotation, "chkPasteAnnoImageHold")
        ' The checkbox state is compared as the text "True".
        aDwAnnotation.FitOnPage = (mCurrent.Thread("chkPasteAnnoImageInside").DataValue("Checked") = "True")

        With mCurrent
            If .Exists("txtPasteAnnoImageWidth") Then
                If .DataType("txtPasteAnnoImageWidth") = TreeDBClass.eDataType.Thread Then
                    Dim lValue As String
                    lValue = ParseMacro(CStr(.Thread("txtPasteAnnoImageWidth").DataValue("Text")))
                    ' An empty width leaves the annotation at the width it was created with.
                    If Not String.IsNullOrEmpty(lValue) Then
                        Dim lSuccess As Boolean = False
                        ' Uses Finally with a flag rather than Catch. When the width is rejected,
                        ' the annotation is removed from the page and the original exception still
                        ' propagates to Exec. Errors from Remove itself are swallowed so they do
                        ' not replace it.
                        Try
                            CType(aDwAnnotation.Attributes.Width, BelvoRo.DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = lValue
                            lSuccess = True
                        Finally
                            If Not lSuccess Then
                                Try
                                    aDwAnnotation.Remove()
                                Catch ex As Exception

                                End Try
                            End If
                        End Try
                    End If
                End If
            End If
            If .Exists("txtPasteAnnoImageHeight") Then
                If .DataType("txtPasteAnnoImageHeight") = TreeDBClass.eDataType.Thread Then
                    Dim lValue As String
                    lValue = ParseMacro(CStr(.Thread("txtPasteAnnoImageHeight").DataValue("Text")))
                    ' Height follows the same remove-on-failure rule as width.
                    If Not String.IsNullOrEmpty(lValue) Then
                        Dim lSuccess As Boolean = False
                        Try
                            CType(aDwAnnotation.Attributes.Height, BelvoRo.DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = lValue
                            lSuccess = True
                        Finally
                            If Not lSuccess Then
                                Try
                                    aDwAnnotation.Remove()
                                Catch ex As Exception

                                End Try
                            End If
                        End Try
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Reads the X and Y text after macro expansion and passes it to the four-argument SetPosition
    ''' overload.
    ''' </summary>
    Private Overloads Sub SetPosition(ByVal aDwPage As BelvoRo.DocuWorksPage, aInitialData As BelvoRo.DocuWorksAPI.XDW_AA_BITMAP_INITIAL_DATA)
        Dim lXstring As String
        Dim lYstring As String
        With mCurrent
            lXstring = ParseMacro(.Thread("txtPasteAnnoImageX").DataValue("Text"))
            lYstring = ParseMacro(.Thread("txtPasteAnnoImageY").DataValue("Text"))
        End With
        SetPosition(aDwPage, aInitialData, lXstring, lYstring)
    End Sub

End Class
