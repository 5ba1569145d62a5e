' Pastes an image annotation onto a page, or inside an existing annotation, using settings kept in
' a named user data entry. The image path, DPI handling and position go into the initial data
' before creation. Width and height are set on the created annotation afterwards, and a failure in
' either assignment removes the annotation again. Method returns the new key, or an empty string
' when a DocuWorksException was handled.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI

Public Class MacroMethod_DwPasteBitmapAnnotation
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        ' Fixed name used in this class's user data error messages in place of mMacroName.
        Dim OriMethodName As String = "DW_PASTE_BITMAP_ANNOTATION"
        Dim InitialData As New XDW_AA_BITMAP_INITIAL_DATA
        Dim UserDataNameIndex As Integer
        Dim ImagePath As String = ""
        Dim PageCommarntUserDataName As String = ""
        Dim PageCommarntUserDataValue As Integer = 0
        Dim Page As BelvoRo.DocuWorksPage = Nothing
        ' This call runs outside the Try, so its errors reach the caller unwrapped. Method relies
        ' on it to set Page and UserDataNameIndex.
        Call mMacroClass.PageCommon(aArg, PageCommarntUserDataName, PageCommarntUserDataValue, Page, UserDataNameIndex, 2)
        Dim pAnn As DocuWorksAnnotation
        Dim IsSelectAnnotation As Boolean = False
        Dim AnnotationKeyIndex As Integer = 0
        Call mMacroClass.CheckAnnotationKeyFormPasteAnnotationMacro(aArg, IsSelectAnnotation, AnnotationKeyIndex)
        ' Despite its name, ImagePath holds the user data entry name taken from the arguments. The
        ' file path comes from that entry's ImagePath key.
        ImagePath = aArg(UserDataNameIndex)
        Try
            '<Page>の指定がある場合とない場合と2種類ある。
            Call Me.SetBitmapAnnotationInitialData(ImagePath, InitialData, OriMethodName)
            If IsSelectAnnotation Then
                ' When an annotation key argument is given, the image becomes a child of that
                ' annotation rather than of the page.
                pAnn = Page.Annotations.Item(aArg(AnnotationKeyIndex)).Annotations.Add(InitialData, DocuWorksAnnotation.ORIGIN_TYPE.Standard, DocuWorksAnnotation.ORIGIN_TYPE.Standard, False)
            Else
                pAnn = Page.Annotations.Add(InitialData, DocuWorksAnnotation.ORIGIN_TYPE.Standard, DocuWorksAnnotation.ORIGIN_TYPE.Standard, False)
            End If

            ' SetBitmapAnnotationInitialData has already checked that the entry exists. A missing
            ' or empty width or height keeps the size chosen at creation.
            With mMacroClass.AppMacro.UserData.Thread(ImagePath)
                If .Exists(XDW_ATN.XDW_AN_ANNOTATION_WIDTH.ToString()) Then
                    Dim Data As String = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_WIDTH.ToString())
                    If String.IsNullOrEmpty(Data) = False Then
                        Dim Status As Boolean = False
                        ' Status turns True only after the cast and assignment succeed, so the
                        ' Finally removes the annotation exactly when they threw. Removal errors
                        ' are swallowed so the original exception still reaches the outer catches.
                        Try
                            DirectCast(pAnn.Attributes.Width, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = Data
                            Status = True
                        Finally
                            If Status = False Then
                                Try
                                    pAnn.Remove()
                                Catch
                                End Try
                            End If
                        End Try
                    End If
                End If
                If .Exists(XDW_ATN.XDW_AN_ANNOTATION_HEIGHT.ToString()) Then
                    Dim Data As String = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_HEIGHT.ToString())
                    If String.IsNullOrEmpty(Data) = False Then
                        Dim Status As Boolean = False
                        Try
                            ' This uses the same guard as the width, so a failed height removes
                            ' the annotation even when the width was already applied.
                            DirectCast(pAnn.Attributes.Height, DocuWorksAnnotationAttribute.PropertyAnnotationInfoInt).Ja = Data
                            Status = True
                        Finally
                            If Status = False Then
                                Try
                                    pAnn.Remove()
                                Catch
                                End Try
                            End If
                        End Try
                    End If
                End If
            End With
            Call mMacroClass.OutputMessage(String.Format("画像を貼り付けました。Page{0}", Page.No))
            Return pAnn.Key
        Catch ex As DocuWorksException
            ' A handled DocuWorks error yields an empty key. Any other exception is rethrown as
            ' AppException, prefixed with the macro name.
            Call mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New eDocArrangement2Lib.AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The entry and its ImagePath key are both required, and the absence of either throws
    ''' AppException.
    ''' </summary>
    Private Sub SetBitmapAnnotationInitialData(aUserDataName As String, aInitialData As XDW_AA_BITMAP_INITIAL_DATA, aMacroName As String)
        If mMacroClass.AppMacro.UserData.Exists(aUserDataName) = False Then
            Throw New eDocArrangement2Lib.AppException(aMacroName + "マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""" + aUserDataName + """が存在しません。")
        End If
        With mMacroClass.AppMacro.UserData.Thread(aUserDataName)
            If .Exists("ImagePath") = True Then
                aInitialData.ImagePath.Value = .DataValue("ImagePath")
            Else
                Throw New eDocArrangement2Lib.AppException(aMacroName + "マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ(" + aUserDataName + ")に""ImagePath""が存在しません。")
            End If

            ' A numeric value is taken as an explicit DPI: "300" parses to 300.0, sets ImageDpi
            ' and switches the handling text to 指定する. Other non-empty text is passed through as
            ' the handling with ImageDpi left Nothing, and an empty value sets neither field.
            If .Exists("ImageDpiHandling") = True Then
                Dim ImageDpiHandling As String = .DataValue("ImageDpiHandling")
                Dim ImageDpi As Object = Nothing
                Dim ImageDpiValue As Double = 0.0
                If Double.TryParse(ImageDpiHandling, ImageDpiValue) = True Then
                    ImageDpi = ImageDpiValue
                    ImageDpiHandling = "指定する"
                End If
                If String.IsNullOrEmpty(ImageDpiHandling) = False Then
                    aInitialData.ImageDpiHandling.Any = ImageDpiHandling
                    aInitialData.ImageDpi.Any = ImageDpi
                End If
            End If

            ' Keys are the XDW_ATN member's ToString text, and a missing key leaves the field at
            ' its default.
            If .Exists(XDW_ATN.XDW_AN_ANNOTATION_HORIZONTAL_POSITION.ToString()) = True Then
                aInitialData.HorPos.Ja = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_HORIZONTAL_POSITION.ToString())
            End If
            If .Exists(XDW_ATN.XDW_AN_ANNOTATION_VERTICAL_POSITION.ToString()) = True Then
                aInitialData.VerPos.Ja = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_VERTICAL_POSITION.ToString())
            End If

        End With
    End Sub
End Class
