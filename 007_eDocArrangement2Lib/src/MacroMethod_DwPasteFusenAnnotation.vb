' Pastes a sticky-note annotation directly onto a page from settings in a named user data entry.
' Unlike the other paste macros, it enforces an exact argument count and takes no annotation key,
' so the note is always added to the page itself. After creation, the remaining attributes come
' from the same entry, and the new key is returned.
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI

Public Class MacroMethod_DwPasteFusenAnnotation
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
        Dim InitialData As New XDW_AA_FUSEN_INITIAL_DATA
        Dim UserDataNameIndex As Integer
        Dim AttributeData As String = ""
        Dim PageCommarntUserDataName As String = ""
        Dim PageCommarntUserDataValue As Integer = 0
        Dim Page As BelvoRo.DocuWorksPage = Nothing
        ' Method relies on PageCommon to set Page and UserDataNameIndex, and its errors reach the
        ' caller unwrapped.
        Call mMacroClass.PageCommon(aArg, PageCommarntUserDataName, PageCommarntUserDataValue, Page, UserDataNameIndex, 2)

        ' The check is case-insensitive and runs outside the Try. With #Page first, exactly four
        ' arguments are accepted, otherwise exactly two, and any other count throws AppException.
        If aArg(0).ToLower() = "#page" Then
            If aArg.Count <> 4 Then
                Throw New eDocArrangement2Lib.AppException(String.Format("#Pageを指定した場合は{0}マクロの引数は4個指定してください。", mMacroName))
            End If
        Else
            If aArg.Count <> 2 Then
                Throw New eDocArrangement2Lib.AppException(String.Format("#Pageを省略した場合は{0}マクロの引数は2個指定してください。", mMacroName))
            End If
        End If

        AttributeData = aArg(UserDataNameIndex)
        Try
            '<Page>の指定がある場合とない場合と2種類ある。
            Call Me.SetFusenAnnotationInitialData(AttributeData, InitialData, mMacroName)
            Dim Ann As DocuWorksAnnotation = Page.Annotations.Add(InitialData, DocuWorksAnnotation.ORIGIN_TYPE.Standard, DocuWorksAnnotation.ORIGIN_TYPE.Standard, False)
            Call mMacroClass.SetFusenAnnotationAttribute(AttributeData, Ann, True)
            Call mMacroClass.OutputMessage(String.Format("付箋を貼り付けました。Page{0}", Page.No))
            Return Ann.Key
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
    ''' Copies position and size. Keys are the XDW_ATN member's ToString text, and a missing key
    ''' leaves the field at its default. An absent entry throws AppException, which Method's Try
    ''' handles.
    ''' </summary>
    Private Sub SetFusenAnnotationInitialData(aUserDataName As String, aInitialData As XDW_AA_FUSEN_INITIAL_DATA, aMacroName As String)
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
            If .Exists(XDW_ATN.XDW_AN_ANNOTATION_HEIGHT.ToString()) = True Then
                aInitialData.Height.Ja = .DataValue(XDW_ATN.XDW_AN_ANNOTATION_HEIGHT.ToString())
            End If
        End With
    End Sub
End Class
