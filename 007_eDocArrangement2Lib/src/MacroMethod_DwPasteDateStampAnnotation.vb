' Pastes a date stamp annotation onto a page, or inside an existing annotation, from settings in a
' named user data entry. Method resolves the page, fills position and width from the entry, and
' adds the stamp. It then applies the remaining stamp attributes from the same entry and returns
' the new key.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI

Public Class MacroMethod_DwPasteDateStampAnnotation
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Shared macro context for page lookup, user data, messages and DocuWorks error handling.
    ''' </summary>
    Private mMacroClass As DwMacroClass

    Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim InitialData As New XDW_AA_STAMP_INITIAL_DATA
        Dim UserDataNameIndex As Integer
        Dim AttributeDataName As String = ""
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
        AttributeDataName = aArg(UserDataNameIndex)
        Try
            '<Page>の指定がある場合とない場合と2種類ある。
            Call Me.SetDateStampAnnotationInitialData(AttributeDataName, InitialData, mMacroName)
            If IsSelectAnnotation = True Then
                ' When an annotation key argument is given, the stamp becomes a child of that
                ' annotation rather than of the page.
                pAnn = Page.Annotations.Item(aArg(AnnotationKeyIndex)).Annotations.Add(InitialData, DocuWorksAnnotation.ORIGIN_TYPE.Standard, DocuWorksAnnotation.ORIGIN_TYPE.Standard, False)
            Else
                pAnn = Page.Annotations.Add(InitialData, DocuWorksAnnotation.ORIGIN_TYPE.Standard, DocuWorksAnnotation.ORIGIN_TYPE.Standard, False)
            End If
            Call mMacroClass.SetDateStampAnnotationAttribute(AttributeDataName, pAnn, True)
            Call mMacroClass.OutputMessage(String.Format("日付印を貼り付けました。Page{0}", Page.No))
            Return pAnn.Key
        Catch ex As DocuWorksException
            ' A handled DocuWorks error yields an empty key. Other exceptions become AppException,
            ' prefixed with the macro name.
            Call mMacroClass.DocuWorksExceptionProc(ex, "")
            Return ""
        Catch ex As Exception
            Throw New eDocArrangement2Lib.AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Only position and width are read, with no height. Keys are the XDW_ATN member's ToString
    ''' text, and missing ones leave defaults. An absent entry throws AppException.
    ''' </summary>
    Private Sub SetDateStampAnnotationInitialData(aUserDataName As String, aInitialData As XDW_AA_STAMP_INITIAL_DATA, aMacroName As String)
        If mMacroClass.AppMacro.UserData.Exists(aUserDataName) = False Then
            Throw New eDocArrangement2Lib.AppException(aMacroName + "マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""" + aUserDataName + """が存在しません。")
        End If
        With mMacroClass.AppMacro.UserData.Thread(aUserDataName)
            If .Exists(XDW_ATN.XDW_AN_ANNOTATION_HORIZONTAL_POSITION.ToString()) = True Then
                aInitialData.HorPos.Ja = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_HORIZONTAL_POSITION.ToString())
            End If
            If .Exists(XDW_ATN.XDW_AN_ANNOTATION_VERTICAL_POSITION.ToString()) = True Then
                aInitialData.VerPos.Ja = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_VERTICAL_POSITION.ToString())
            End If
            If .Exists(XDW_ATN.XDW_AN_ANNOTATION_WIDTH.ToString()) = True Then
                aInitialData.Width.Ja = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_WIDTH.ToString())
            End If
        End With
    End Sub
End Class
