''' <summary>
''' Runs a configured loop step. It reads the mode, the condition and an optional stop text from the
''' current settings node. Each pass is handled by ProcInLoop, which checks the stop text and
''' cancellation first, then runs the parent node one level deeper with this loop as parent. While
''' and until modes expand the condition macro before every pass. Count mode expands it once into an
''' integer and advances a progress bar chosen from a nesting stack.
''' </summary>
Public Class AppLoopClass
  Inherits AppBaseFunctionClass

  ''' <summary>
  ''' Starts at 1 and grows by one after every pass attempt, including the attempt that stops the
  ''' loop, so three full passes leave it at 4.
  ''' </summary>
  Private mLoopCount As Integer
  Private mErrCatch As Boolean

  Private Const PROC_TYPE As String = "繰り返し"

  '----- プロパティ -----------------------------------------------------------------------

  Public ReadOnly Property LoopCount() As Integer
    Get
      Return mLoopCount
    End Get
  End Property

  '----- コンストラクタ -------------------------------------------------------------------

  ' vProcLevel: このクラスが属している配下構造のレベルを入力
  Public Sub New(
          ByVal vAppExec As AppExecClass,
          ByVal vBatchKey As String,
          ByVal vCurrent As TreeDBClass,
          ByVal vData As AppDataManagerClass,
          ByVal vFileList As AppFileListClass,
          ByVal vMsg As MessageControlClass,
          ByVal vProcLevel As Integer,
          ByVal vParent As Object)

    MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
    mProcType = PROC_TYPE
  End Sub

  '----- 処理実行 -------------------------------------------------------------------------

  Public Overrides Sub Exec()
    Dim tCurrent As TreeDBClass = mCurrent

    '--- エラー時処理実行有無 ---

    If tCurrent.Thread("chkLoopErrCatch").DataValue("Checked") = "True" Then
      mErrCatch = True
    Else
      mErrCatch = False
    End If

    '--- 繰り返し処理実行 ---

    mLoopCount = 1

    Dim tUntil As String = ""
    ' The stop setting is optional; when it is absent the stop test is skipped.
    If mCurrent.Exists("txtLoopUntil") Then
      tUntil = mCurrent.Thread("txtLoopUntil").DataValue("Text")
    End If

    ' Any other mode value runs no pass at all.
    If tCurrent.Thread("cboLoopMode").DataValue("SelectedValue") = "while" Then
      Do While ParseMacro(tCurrent.Thread("txtLoopCondition").DataValue("Text"))
        If ProcInLoop(tUntil) = False Then Exit Do
      Loop

    ElseIf tCurrent.Thread("cboLoopMode").DataValue("SelectedValue") = "until" Then
      Do Until ParseMacro(tCurrent.Thread("txtLoopCondition").DataValue("Text"))
        If ProcInLoop(tUntil) = False Then Exit Do
      Loop

    ElseIf tCurrent.Thread("cboLoopMode").DataValue("SelectedValue") = "count" Then
      Dim tMaxValue As Integer
      Dim tCountText As String = ParseMacro(tCurrent.Thread("txtLoopCondition").DataValue("Text"))
      tMaxValue = CheckInteger(tCountText, "回数には整数を指定してください。")

      ' Each nested count loop takes the next bar number: an outer loop uses bar 1 and a loop
      ' inside it uses bar 2.
      If mMsg.ProgressBarStack.Count = 0 Then
        mMsg.ProgressBarStack.Push(1)
      Else
        With mMsg.ProgressBarStack
          .Push(CInt(.Peek) + 1)
        End With
      End If
      With mMsg.ProgressBarStack
        mMsg.Clear("プログレスバー" & CStr(.Peek))
        mMsg.SetMax("プログレスバー" & CStr(.Peek), tMaxValue)
      End With
      Try
        For tCount As Integer = 1 To tMaxValue
          If ProcInLoop(tUntil) = False Then Exit For
          With mMsg.ProgressBarStack
            mMsg.CountUp("プログレスバー" & CStr(.Peek), 1)
          End With
        Next
      Finally
        ' Popped even when a pass throws, so the outer loop's bar number is back on top.
        If 0 < mMsg.ProgressBarStack.Count Then
          mMsg.ProgressBarStack.Pop()
        End If
      End Try
    End If
  End Sub

  Private Function ProcInLoop(ByVal aUntil As String) As Boolean
    Try
      ' Tested before the body, so a stop text that is already true skips even the first pass.
      If 0 < aUntil.Length Then
        If ParseMacro(aUntil).ToLower = "true" Then
          mMsg.MessageOut(FormatMessage("繰り返しの中断条件を満たしたため中断しました。"), "正常")
          Return False
        End If
      End If

      If mAppExec.Cancel Then
        mMsg.MessageOut(FormatMessage("処理をキャンセルしました。"), "SBar")
        mMsg.MessageOut(FormatMessage("ユーザーによりキャンセルされました。"), "エラー")
        Return False
      End If

      ' 繰り返しの中の処理を実行します。
      mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

    Catch ex As Exception
      ' When LoopErrProc returns, the function still reports True and the loop goes on.
      LoopErrProc("txtLoopErrorProc", "繰り返しのエラー処理でエラー", mErrCatch, ex)
    Finally
      mLoopCount += 1
    End Try

    Return True
  End Function

  '----------------------------------------------------------------------------------------

End Class
