' Closes an XDW document that an earlier step opened, identified by a macro-expanded id taken from
' this step's settings. First it sets where extracted files are inserted into a binder, then it
' saves if asked, closes the document, blanks the document's work-folder entry in mData and
' records success. On any exception it tries to close the document, records a failed result and
' rethrows as AppException.
Option Strict Off
Imports BelvoRo
Imports BelvoRo.DocuWorksAPI

Public Class AppCloseXdwClass
    Inherits AppBaseXdwFunctionClass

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
    Public Sub New(ByVal vAppExec As AppExecClass, _
                ByVal vBatchKey As String, _
                ByVal vCurrent As TreeDBClass, _
                ByVal vData As AppDataManagerClass, _
                ByVal vFileList As AppFileListClass, _
                ByVal vMsg As MessageControlClass, _
                ByVal vProcLevel As Integer, _
                ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
#End Region

    Private Const PROC_TYPE As String = "XDW文書クローズ" '処理名

    '/ <summary>
    '/ 処理実行
    '/ </summary>
    '/ <remarks></remarks>
    Public Overrides Sub Exec()
        Dim lDwDoc As DocuWorksDocument = Nothing
        Try
            Dim lDocId As String = ParseMacro(mCurrent.Thread("cboCloseXdwOpenReference").DataValue("SelectedValue"))

            ' GetDocuWorks throws if the id was never registered; a registered entry with no
            ' Handle means it is not open, which is reported as an error.
            lDwDoc = GetDocuWorks(lDocId).Documents(lDocId)
            If lDwDoc Is Nothing OrElse lDwDoc.Handle Is Nothing Then
                Throw New AppException(lDocId & "がオープンされていません。")
            End If

            ' The binder position defaults to last; only the exact value "先頭" (top) switches it to
            ' the start.
            Dim lAddPosition As BelvoRo.DocuWorksDocument.FILE_ADD_POSITION = DocuWorksDocument.FILE_ADD_POSITION.XDW_FILE_ADD_LAST
            If mCurrent.Thread("cboCloseXdwPositionToAddBinder").DataValue("SelectedValue") = "先頭" Then
                lAddPosition = DocuWorksDocument.FILE_ADD_POSITION.XDW_FILE_ADD_TOP
            End If
            ' The position applies only to extractions using direct file access; other access
            ' methods leave it untouched.
            If lDwDoc.DocumentAccessMethod = DocuWorksDocument.FILE_ACCESS_METHOD.XDW_FILE_ACCESS_DIRECT Then
                lDwDoc.ExtractDocumentFile.AddPosition = lAddPosition
            End If
            If lDwDoc.OriginalDataAccessMethod = DocuWorksDocument.FILE_ACCESS_METHOD.XDW_FILE_ACCESS_DIRECT Then
                lDwDoc.ExtractOriginalDataFile.AddPosition = lAddPosition
            End If

            With mCurrent.Thread("cboCloseXdwSaveFile")
                ' "NotSave" and any unrecognised value both skip saving, but the document is still
                ' closed below.
                If .DataValue("SelectedValue") = "NotSave" Then '保存しない
                ElseIf .DataValue("SelectedValue") = "Save" Then '保存する
                    ' Save returns how many retries it needed; a message is logged only when this
                    ' is above zero, e.g. 2 logs "2回リトライ".
                    Dim lRetryCount As Integer = lDwDoc.Save()
                    If 0 < lRetryCount Then
                        mMsg.MessageOut(FormatMessage(String.Format("XDW文書の保存でリトライが発生しました。 {0}回リトライ", lRetryCount)), "正常", "")
                    End If
                End If
            End With
            lDwDoc.Close()
            ' The work-folder entry for this document id is replaced with an empty string once the
            ' document is closed.
            mData.AddObjectByName(lDocId, "", AppDataManagerClass.enumObjectTypeByName.DwExtractWorkFolder)
            mMsg.MessageOut(FormatMessage(lDocId & "をクローズしました。"), "正常", "")
            '処理結果の登録
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As BelvoRo.DocuWorksException
            Try
                ' The close is attempted on a best-effort basis, and its own failure is ignored so
                ' the original exception is the one rethrown.
                If Not lDwDoc Is Nothing Then lDwDoc.Close()
            Catch
            End Try
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.ErrorMessageSituation) With {.DwApi = ex.ErrorMessage}
        Catch ex As AppException
            Try
                If Not lDwDoc Is Nothing Then lDwDoc.Close()
            Catch
            End Try
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            Try
                If Not lDwDoc Is Nothing Then lDwDoc.Close()
            Catch
            End Try
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}
        End Try
    End Sub

End Class
