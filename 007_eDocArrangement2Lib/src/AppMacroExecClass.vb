' Runs a macro step. Exec clears the lists of PDF and Excel keys recorded for this step, expands
' the macro text through ParseMacro, and records a true ProcResult under the step name. On any
' exception it records false and runs two cleanup actions. These close every PDF and Excel key
' registered for the step after the clear, ignoring their own errors. It then rethrows, wrapping
' non-AppException errors in an AppException with a title.
Option Explicit On
Option Strict On

Public Class AppMacroExecClass
    Inherits AppBaseFunctionClass

    Private Const PROC_TYPE As String = "マクロ実行"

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

        Me.mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        ' Cleanup for PDFs: it closes every key listed for this step, passing False to Close. Each
        ' close and the whole action swallow their own errors, so cleanup never hides the original
        ' failure.
        Dim xResultFalse As Action =
            Sub()
                Try
                    Dim mData As DataClass = Me.mData.GetPdfOpenKeyByName(Me.ProcName)
                    If 0 < mData.Count Then
                        Dim mPdf = Me.mData.GetPdf
                        If mPdf IsNot Nothing Then
                            For Each mKey As String In mData.Key
                                Try
                                    mPdf.Close(mKey, False)
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    End If

                Catch ex As Exception

                End Try
            End Sub

        ' The same cleanup for Excel workbooks registered under this step's name.
        Dim xResultFalse1 As Action =
            Sub()
                Try
                    Dim mData As DataClass = Me.mData.GetExcelOpenKeyByName(Me.ProcName)
                    If 0 < mData.Count Then
                        Dim mExcel = Me.mData.GetExcel
                        If mExcel IsNot Nothing Then
                            For Each mKey As String In mData.Key
                                Try
                                    mExcel.Close(mKey, False)
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    End If

                Catch ex As Exception

                End Try
            End Sub

        Try

            ' Clearing first means a later cleanup closes only files opened while this step's
            ' macro was being expanded.
            Me.mData.ClearPdfOpenKeyByName(Me.ProcName)
            Me.mData.ClearExcelOpenKeyByName(Me.ProcName)

            ' The macro work happens inside ParseMacro; its returned text is not used further
            ' here.
            Dim mMacroBody As String = Me.ParseMacro(Me.mCurrent.Thread("txtMacroSource").DataValue("Text"))

            ' The true result is recorded only after expansion completes without an exception.
            Me.mData.AddBooleanByName(Me.ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch ex As AppException
            ' An AppException already carries its own title, so it is rethrown after the false
            ' result is recorded and the cleanup has run.
            Me.mData.AddObjectByName(Me.ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            xResultFalse.Invoke
            xResultFalse1.Invoke
            Throw ex

        Catch ex As Exception
            Me.mData.AddObjectByName(Me.ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            xResultFalse.Invoke
            xResultFalse1.Invoke
            ' Other exceptions keep their message and get a title built from the step type and the
            ' step name.
            Throw New AppException(ex.Message) With {
                .TitleMessage = String.Format("{0} ({1}) でエラー", Me.mProcType, Me.ProcName)
            }
        End Try
    End Sub
End Class
