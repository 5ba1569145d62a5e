' Provides the shared base for processing steps that work on DocuWorks (XDW) documents. Subclasses
' call CreateDocuWorks to get the DocuWorks object kept in mData, or GetDocuWorks when a document
' key must already be registered in its Documents. Annotation helpers then copy step settings onto
' annotations and their initial data. When pasting an annotation fails, PasteAnnotationException
' records a failed result, removes the half-built annotation and rethrows the error as an
' AppException titled with the step name, so callers see one exception type.
Option Strict Off
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI

Public MustInherit Class AppBaseXdwFunctionClass
    Inherits AppBaseFunctionClass

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">アプリケーション実行管理クラス</param>
    ''' <param name="vBatchKey">バッチ処理管理キー</param>
    ''' <param name="vCurrent">現在のバッチ登録カーソル</param>
    ''' <param name="vData">データ管理クラス</param>
    ''' <param name="vFileList">ファイルリスト管理クラス</param>
    ''' <param name="vMsg">メッセージコントロール</param>
    ''' <param name="vParent">親となるデータ管理ノード</param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal vAppExec As AppExecClass, _
                      ByVal vBatchKey As String, _
                      ByVal vCurrent As TreeDBClass, _
                      ByVal vData As AppDataManagerClass, _
                      ByVal vFileList As AppFileListClass, _
                      ByVal vMsg As MessageControlClass, _
                      ByVal vProcLevel As Integer, _
                      ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
    End Sub
#End Region

#Region "処理クラス用メソッド"

    '/ <summary>
    '/ DWオブジェクトを取得する
    '/ </summary>
    '/ <param name="aKey"></param>
    '/ <returns></returns>
    '/ <remarks></remarks>
    Public Function GetDocuWorks(ByVal aKey As String) As BelvoRo.DocuWorks
        ' The object comes from mData, so every step in the batch sees the same open documents;
        ' the key check only guards the caller's later Documents(aKey) lookup.
        Dim lDwApp As BelvoRo.DocuWorks = mData.GetDocuWorks()

        If lDwApp.Documents.ContainsKey(aKey) = False Then
            Throw New AppException("指定されたXDW文書オープン処理名が存在しません。処理名=""" & aKey & """") With {.TitleMessage = mProcName & "でエラー"}
        End If

        Return lDwApp
    End Function

    '''/ <summary>
    '''/ アノテーションを削除する
    '''/ </summary>
    '''/ <param name="aDwAnnotation">削除するアノテーション</param>
    '''/ <remarks></remarks>
    Protected Sub DeleteAnnotation(ByVal aDwAnnotation As BelvoRo.DocuWorksAnnotation)
        ' Removal errors are ignored so that, when called from PasteAnnotationException, the
        ' original paste error is the one reported rather than a cleanup failure.
        If aDwAnnotation Is Nothing Then Exit Sub
        Try
            aDwAnnotation.ParentAnnotations.Remove(aDwAnnotation.No)
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub SetCommonAttribute(aDwPage As BelvoRo.DocuWorksPage, aDwAnnotation As BelvoRo.DocuWorksAnnotation, aCtrlHold As String)
        ' Only the exact string "True" turns starch on; any other value of the referenced checkbox
        ' turns it off.
        If mCurrent.Thread(aCtrlHold).DataValue("Checked") = "True" Then '台紙尚あり
            aDwAnnotation.Starch(XDW_STARCH.XDW_STARCH_ON)
        Else
            aDwAnnotation.Starch(XDW_STARCH.XDW_STARCH_OFF)
        End If
    End Sub

    Protected Sub SetPosition(aDwPage As BelvoRo.DocuWorksPage, aInitialData As XDW_AA_INITIAL_DATA_ABSTRACT, aStrX As String, aStrY As String)
        ' The strings are stored unchanged; nothing here parses or range-checks them.
        aInitialData.HorPos.Ja = aStrX
        aInitialData.VerPos.Ja = aStrY
    End Sub

    Protected Sub SetPositionAttribute(aDwPage As BelvoRo.DocuWorksPage, aAnnotation As BelvoRo.DocuWorksAnnotation, aStrX As String, aStrY As String)
        aAnnotation.Attributes.HorPosOrigin.Ja = aStrX
        aAnnotation.Attributes.VerPosOrigin.Ja = aStrY
    End Sub

    Protected Sub PasteAnnotationException(ex As Exception, aDwAnnotation As BelvoRo.DocuWorksAnnotation)
        mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        DeleteAnnotation(aDwAnnotation)
        ' DocuWorks errors keep their API message in DwApi, an AppException keeps its own message
        ' but gets the step title, and any other exception is wrapped using its Message.
        If TypeOf ex Is BelvoRo.DocuWorksException Then
            Throw New AppException(DirectCast(ex, BelvoRo.DocuWorksException).ErrorMessageSituation) With {.TitleMessage = mProcName & "でエラー", .DwApi = DirectCast(ex, BelvoRo.DocuWorksException).ErrorMessage}
        ElseIf TypeOf ex Is AppException Then
            DirectCast(ex, AppException).TitleMessage = mProcName & "でエラー"
            Throw ex
        Else
            Throw New AppException(ex.Message) With {.TitleMessage = mProcName & "でエラー"}
        End If
    End Sub

    Protected Function GetOriginForFitOnPage(aValue As String) As BelvoRo.DocuWorksAnnotation.ORIGIN_TYPE
        ' Maps the four corner labels (upper-left, upper-right, lower-left, lower-right) to
        ' origins; any other text, such as an empty value, falls back to LEFT_TOP.
        Select Case aValue
            Case "左上"
                GetOriginForFitOnPage = DocuWorksAnnotation.ORIGIN_TYPE.LEFT_TOP
            Case "右上"
                GetOriginForFitOnPage = DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_TOP
            Case "左下"
                GetOriginForFitOnPage = DocuWorksAnnotation.ORIGIN_TYPE.LEFT_BOTTOM
            Case "右下"
                GetOriginForFitOnPage = DocuWorksAnnotation.ORIGIN_TYPE.RIGHT_BOTTOM
            Case Else
                GetOriginForFitOnPage = DocuWorksAnnotation.ORIGIN_TYPE.LEFT_TOP
        End Select
    End Function

    Protected Function CreateDocuWorks() As BelvoRo.DocuWorks
        ' The DocuWorks object is created only once; later calls find it registered and return the
        ' same instance through mData.GetDocuWorks.
        If Not mData.ExistsTypeByName("", AppDataManagerClass.enumObjectTypeByName.DocuWorks) Then
            mData.AddObjectByName("", New BelvoRo.DocuWorks, AppDataManagerClass.enumObjectTypeByName.DocuWorks)
        End If
        CreateDocuWorks = mData.GetDocuWorks()
    End Function

#End Region

End Class
