' Re-creates one DocuWorks file in place by merge, as a batch step. The path comes from this
' node's "txtPrintXdwInputFile" text after ParseMacro. Success is logged and recorded as True
' under ProcName. Any failure records False and leaves as an AppException.
Option Explicit On
Imports BelvoRo.Printing
Imports BelvoRo.Text
Imports BelvoRo.Exceptions
Imports System.Threading
Imports BelvoRo
Public Class AppPrintXdwClass
    Inherits AppBaseXdwFunctionClass
    Private Const PROC_TYPE As String = "再DocuWorks化"
    Public Sub New(vAppExec As AppExecClass, vBatchKey As String,
                   vCurrent As TreeDBClass,
                   vData As AppDataManagerClass,
                   vFileList As AppFileListClass,
                   vMsg As MessageControlClass,
                   vProcLevel As Integer,
                   vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        Try
            ' The configured text is passed through ParseMacro, so the merge receives the expanded
            ' path rather than the raw setting.
            Dim targetFile As String = ParseMacro(mCurrent.Thread("txtPrintXdwInputFile").DataValue("Text"))
            DocuWorks.ReDocumentUsingMerge(targetFile)
            mMsg.MessageOut(FormatMessage(targetFile), "正常")
            ' True is written only after both the merge and the log call return; each catch below
            ' writes False under the same name before rethrowing.
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As DocuWorksException
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' The situation text becomes the message, while the API's own message is kept
            ' separately in DwApi.
            Throw New AppException(ex.ErrorMessageSituation) With {.DwApi = ex.ErrorMessage}
        Catch ex As AppException
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddBooleanByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Any other exception is wrapped with a fixed title naming this step.
            Throw New AppException(ex.Message) With {.TitleMessage = "再DocuWorks化でエラー"}
        End Try
    End Sub
End Class
