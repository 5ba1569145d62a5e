''' <summary>
''' Implements the conditional-branch step: Exec decides whether to jump, then runs one of two
''' sibling nodes, "IfThen" or "IfElse", found under the parent of the step's settings node. The
''' chosen node runs one level deeper, with this instance as its parent. A branch whose node does
''' not exist is skipped without error. Any failure that is not already an AppException is rewrapped
''' as an AppException titled "エラー".
''' </summary>
Public Class AppIfClass
    Inherits AppBaseFunctionClass

    Private mFileListAfterEdit As DataClass

    Private Const PROC_TYPE As String = "条件分岐"

    Public Sub New(ByVal vAppExec As AppExecClass, ByVal vBatchKey As String, ByVal vCurrent As TreeDBClass,
                   ByVal vData As AppDataManagerClass, ByVal vFileList As AppFileListClass, ByVal vMsg As MessageControlClass,
                   ByVal vProcLevel As Integer, ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        Dim isJump As Boolean = False

        Try
            If mCurrent.Thread("rdoIfError").DataValue("Checked") = "True" Then
                ' In error mode, a count selection of "0" jumps only when the current error count
                ' is zero; any other selection jumps when at least one error has been recorded.
                If mCurrent.Thread("cboIfErrorCount").DataValue("SelectedValue") = "0" Then
                    If mData.GetCurrentErrorCount() = 0 Then
                        isJump = True
                    End If
                Else
                    If 0 < mData.GetCurrentErrorCount() Then
                        isJump = True
                    End If
                End If
            Else
                ' In condition mode, the condition text is expanded by ParseMacro, and the step
                ' jumps only when the result is exactly the string "True".
                If ParseMacro(mCurrent.Thread("txtIfCondition").DataValue("Text")) = "True" Then
                    isJump = True
                End If
            End If

            ' ジャンプ判定となったものを実行する
            If isJump = True Then
                If mCurrent.Parent.Exists("IfThen") Then
                    mAppExec.ExcProc(mCurrent.Parent.Thread("IfThen"), mProcLevel + 1, Me)
                End If
            Else
                If mCurrent.Parent.Exists("IfElse") Then
                    mAppExec.ExcProc(mCurrent.Parent.Thread("IfElse"), mProcLevel + 1, Me)
                End If
            End If
        Catch byErr As AppException
            Throw byErr
        Catch ex As Exception
            Throw New AppException(ex.Message) With {.TitleMessage = "エラー"}
        End Try

    End Sub

End Class
