' Runs a block of child steps once for each process in a named process list. Exec reads the list
' name, the error-catch flag and an optional stop condition from the current settings node. For
' each process it publishes that process under the list name in the shared data manager and hands
' the parent node to ExcProc one level deeper. A process already stored under that name beforehand
' is put back once the loop ends normally.
Option Explicit On
Option Strict On

Public Class AppLoopProcessClass
    Inherits AppBaseFunctionClass

    ''' <summary>
    ''' One-based number of the current pass, readable by child steps through LoopCount; it is
    ''' advanced in the Finally block, so failed passes are counted too.
    ''' </summary>
    Private mLoopCount As Integer
    ''' <summary>
    ''' Size of the process list, fixed before the first pass.
    ''' </summary>
    Private mCount As Integer

    Private Const PROC_TYPE As String = "プロセスの繰り返し"

    Public ReadOnly Property LoopCount As Integer
        Get
            Return Me.mLoopCount
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Me.mCount
        End Get
    End Property

    Public Sub New(
                    ByVal vAppExec As AppExecClass,
                    ByVal vBatchKey As String,
                    ByVal vCurrent As TreeDBClass,
                    ByVal vData As AppDataManagerClass,
                    ByVal vFileList As AppFileListClass,
                    ByVal vMsg As MessageControlClass,
                    ByVal vProcLevel As Integer,
                    ByVal vParent As Object
                    )
        Call MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)

        Me.mProcType = PROC_TYPE
    End Sub

    Public Overrides Sub Exec()
        Dim mProcessName As String = Me.mCurrent.Thread("cboLoopProcessProcessSearchReference").DataValue("SelectedValue")
        Dim mParentName As String = Me.mCurrent.Parent.DataValue("Text")
        Dim mProcess As System.Diagnostics.Process = Nothing
        Dim mLoopErrCatch As Boolean
        If Me.mCurrent.Thread("chkLoopProcessErrCatch").DataValue("Checked") = "True" Then
            mLoopErrCatch = True
        Else
            mLoopErrCatch = False
        End If

        Me.mLoopCount = 1
        ' Keep the process already stored under this name, because each pass overwrites that slot
        ' with the current child.
        If mData.ExistsTypeByName(mProcessName, AppDataManagerClass.enumObjectTypeByName.Process) Then
            mProcess = mData.GetProcessByName(mProcessName)
        End If
        Dim mProcessList As ArrayList = Me.mData.GetProcessListByName(mProcessName)
        Me.mCount = mProcessList.Count

        Dim mUntil As String = ""
        ' The stop condition is optional; without its settings node mUntil stays empty and the
        ' check is skipped.
        If Me.mCurrent.Exists("txtLoopProcessUntil") Then
            mUntil = Me.mCurrent.Thread("txtLoopProcessUntil").DataValue("Text")
        End If
        For Each mChildProcess As System.Diagnostics.Process In mProcessList
            Try
                ' Tested before every pass, including the first, so a condition that is already
                ' true runs no child steps at all.
                If (0 < mUntil.Length) AndAlso
                   (Me.ParseMacro(mUntil).ToLower = "true") Then
                    mMsg.MessageOut(Me.FormatMessage("繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                    Exit For
                End If

                ' Cancellation is polled once per pass, and Exit Sub leaves before the stored
                ' process is restored.
                If Me.mAppExec.Cancel Then
                    mMsg.MessageOut(Me.FormatMessage("処理をキャンセルしました。"), "SBar", "")
                    mMsg.MessageOut(Me.FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                    Exit Sub
                End If
                ' Child steps reach the current process by looking up the list name, so this must
                ' happen before ExcProc.
                Me.mData.AddObjectByName(mProcessName, mChildProcess, AppDataManagerClass.enumObjectTypeByName.Process)
                ' Passing Me lets the child steps read LoopCount and Count from this loop.
                Me.mAppExec.ExcProc(Me.mCurrent.Parent, Me.mProcLevel + 1, Me)

            Catch ex As Exception
                ' Any failure in the stop check, the publish or the child steps goes to
                ' LoopErrProc with the error-step setting and the catch flag; the counter still
                ' advances.
                Call Me.LoopErrProc("txtLoopProcessErrorProc", "プロセスの繰り返しのエラー処理でエラー", mLoopErrCatch, ex)
            Finally
                Me.mLoopCount += 1
            End Try
        Next
        If mProcess IsNot Nothing Then
            mData.AddObjectByName(mProcessName, mProcess, AppDataManagerClass.enumObjectTypeByName.Process)
        End If

    End Sub

End Class
