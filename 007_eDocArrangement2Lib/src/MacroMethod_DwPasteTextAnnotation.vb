' Implements the macro that pastes a new text annotation and returns the new annotation's key. The
' parent DwMacroClass first resolves the target page and the argument index, then reports whether
' a containing annotation key was given. The text annotation is created either directly on the
' page or inside the annotation with that key. Its position comes from user data before creation,
' and the parent applies the remaining text attributes afterwards.
Option Strict On
Imports BelvoRo.DocuWorksAPI
Imports BelvoRo

''' <summary>
''' 引数利用するマクロメソッド
''' </summary>
Public Class MacroMethod_DwPasteTextAnnotation
    Inherits BaseMacroMethodClass

    Private mMacroClass As DwMacroClass

    ''' <summary>
    ''' 引数をとるメソッドのコンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">親</param>
    ''' <param name="aMacroName">マクロメソッド名</param>
    Public Sub New(ByVal aMacroClass As DwMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行
    ''' </summary>
    ''' <remarks>
    ''' テキストを貼り付けます。
    ''' 貼り付けたテキストの処理名を返します。
    ''' </remarks>
    Public Overrides Function Method(ByVal aArg As System.Collections.Generic.List(Of String)) As String

        'パラメータを取得する
        Dim argIdx As Integer
        Dim textInitialData As New XDW_AA_TEXT_INITIAL_DATA
        Dim userDataName As String = ""
        Dim targetProcName As String = ""
        Dim pageNo As Integer = 0
        Dim targetPage As DocuWorksPage = Nothing
        ' PageCommon yields targetPage and argIdx, the index of the user-data name read below.
        ' These calls sit outside the Try, so their exceptions propagate without the macro-name
        ' wrapping.
        mMacroClass.PageCommon(aArg, targetProcName, pageNo, targetPage, argIdx, 2)

        'アノテーションキーが指定されている場合は情報を取得する
        Dim dwa As DocuWorksAnnotation
        Dim oncaannoKeyFlg As Boolean = False
        Dim targetAnnoKeyPos As Integer = 0
        ' When oncaannoKeyFlg is set, targetAnnoKeyPos is the argument index that holds the key of
        ' the annotation which will contain the new one.
        mMacroClass.CheckAnnotationKeyFormPasteAnnotationMacro(aArg, oncaannoKeyFlg, targetAnnoKeyPos)

        '貼り付ける文を取得
        userDataName = aArg.Item(argIdx)

        Try
            'テキストをテキストアノテーションとして貼り付ける
            SetTextAnnotationInitialData(userDataName, textInitialData)
            If oncaannoKeyFlg = True Then
                dwa = targetPage.Annotations.Item(aArg.Item(targetAnnoKeyPos)).Annotations.Add(CType(textInitialData, XDW_AA_INITIAL_DATA_ABSTRACT),
                  DocuWorksAnnotation.ORIGIN_TYPE.ORIGIN_UPPER_LEFT, DocuWorksAnnotation.ORIGIN_TYPE.ORIGIN_UPPER_LEFT, False)
            Else
                dwa = targetPage.Annotations.Add(CType(textInitialData, XDW_AA_INITIAL_DATA_ABSTRACT),
                    DocuWorksAnnotation.ORIGIN_TYPE.ORIGIN_UPPER_LEFT, DocuWorksAnnotation.ORIGIN_TYPE.ORIGIN_UPPER_LEFT, False)
            End If

            ' An empty return means every attribute was applied, and the new key is returned as
            ' the result. Otherwise the message is output and the method ends with an empty
            ' string, leaving the created annotation in place.
            Dim errmsg As String = mMacroClass.SetTextAnnotationAttribute(userDataName, dwa, True)
            If errmsg = String.Empty Then
                mMacroClass.OutputMessage(String.Format("テキストを貼り付けました。Page{0}", targetPage.No))
                Return dwa.Key
            Else
                mMacroClass.OutputMessage(errmsg)
            End If
        Catch ex As DocuWorksException
            'マクロ実行は全て続行
            mMacroClass.DocuWorksExceptionProc(ex, "")
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try

        Return ""

    End Function

    Private Sub SetTextAnnotationInitialData(ByVal aUserDataName As String, ByVal aInitialData As XDW_AA_TEXT_INITIAL_DATA)

        ' Throws AppException when the named user data is absent.
        If Not mMacroClass.AppMacro.UserData.Exists(aUserDataName) Then
            Throw New AppException(String.Format("{0}マクロの引数(属性格納用ユーザーデータ名)で指定されたユーザーデータ""{1}""が存在しません。", mMacroName, aUserDataName))
        End If

        ' Copies JAH and JAV, when present, into the horizontal and vertical Ja positions of the
        ' initial data that is passed to Annotations.Add. Keys that are absent leave the values a
        ' new XDW_AA_TEXT_INITIAL_DATA starts with.
        Dim userData As DataClass = mMacroClass.AppMacro.UserData.Thread(aUserDataName)

        If userData.Exists(XDW_ATN.JAH.ToString()) Then
            CType(aInitialData, XDW_AA_INITIAL_DATA_ABSTRACT).HorPos.Ja = userData.DataValue(XDW_ATN.JAH.ToString())
        End If

        If userData.Exists(XDW_ATN.JAV.ToString()) Then
            CType(aInitialData, XDW_AA_INITIAL_DATA_ABSTRACT).VerPos.Ja = userData.DataValue(XDW_ATN.JAV.ToString())
        End If

        userData = Nothing


    End Sub

End Class
