' Runs the child steps once for each page of a DocuWorks document opened earlier under a named
' open step, forwards or in reverse. Exec checks that the document is open, reads its page count,
' and pushes a new progress-bar level onto the message control's stack. The same index-and-window
' walk as in the annotation loop is used. Each page is published in the data manager and in the
' DocuWorksPage property, then the parent node runs one level deeper. The progress level is popped
' in a Finally block, and a page stored under the name before the loop is restored once the loop
' ends normally.
Option Explicit On
Option Strict On

Imports BelvoRo
Imports BelvoRo.DocuWorks

Public Class AppLoopXdwPageClass
    Inherits AppBaseFunctionClass

    ''' <summary>
    ''' Current one-based page number; when the loop runs in reverse it counts down from the last
    ''' page.
    ''' </summary>
    Private mLoopCount As Integer
    Private mCount As Integer
    ''' <summary>
    ''' Current page object, so child steps holding this loop as their parent can reach it directly.
    ''' </summary>
    Private mDocuWorksPage As DocuWorksPage

    Private Const PROC_TYPE As String = "ページの繰り返し"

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

    Public ReadOnly Property DocuWorksPage As DocuWorksPage
        Get
            Return Me.mDocuWorksPage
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
        ' Declared as Long but converted with CInt wherever it is used as a page index or a bound.
        Dim mLoopCount As Long = 1
        ' The open-step name may contain macros, and it is expanded before any lookup.
        Dim mDocuWorksName As String = Me.ParseMacro(Me.mCurrent.Thread("cboLoopXdwPageOpenReference").DataValue("SelectedValue"))
        Dim mParentName As String = Me.mCurrent.Parent.DataValue("Text")
        Dim mLoopErrCatch As Boolean
        Dim mStart As Integer
        Dim mLast As Integer
        Dim mInc As Integer = 1
        Dim mDocuWorks As DocuWorks
        Dim mDocuWorksInfo As DocuWorksAPI.XDW_DOCUMENT_INFO_V10
        Dim mDocuWorksPageNothing As DocuWorksPage = Nothing

        With Me.mCurrent

            If .Thread("chkLoopXdwPageErrCatch").DataValue("Checked") = "True" Then
                mLoopErrCatch = True
            Else
                mLoopErrCatch = False
            End If
            If .Thread("cboLoopXdwPageDirection").DataValue("SelectedValue") = "Reverse" Then mInc = -1

            If Me.mData.ExistsTypeByName(mDocuWorksName, AppDataManagerClass.enumObjectTypeByName.DwPage) Then mDocuWorksPageNothing = Me.mData.GetDwPageByName(mDocuWorksName)
            mDocuWorks = Me.mData.GetDocuWorks
            ' Fails before any progress or loop state is touched if no document is open under this
            ' name.
            If mDocuWorks.Documents.ContainsKey(mDocuWorksName) = False Then
                Throw New AppException("指定されたXDW文書オープン処理名が存在しません。処理名=""" _
                                & mDocuWorksName _
                                & """") With {
                    .TitleMessage = "XDW文書のページの繰り返しでエラー(ループ前)"
                }
            End If
            ' A DocuWorks API error is turned into an AppException that keeps both the situation
            ' text and the API message.
            Try
                mDocuWorksInfo = mDocuWorks.Documents(mDocuWorksName).Info
            Catch ex As DocuWorksException
                Throw New AppException(ex.ErrorMessageSituation) With {
                    .DwApi = ex.ErrorMessage
                }
            End Try

            ' Each active page loop owns one stack level, and its bar is named by level. A loop
            ' started with an empty stack uses bar 1; a loop nested inside it pushes 2 and uses
            ' bar 2.
            If Me.mMsg.ProgressBarStack.Count = 0 Then
                Me.mMsg.ProgressBarStack.Push(1)
            Else
                Me.mMsg.ProgressBarStack.Push(CInt(Me.mMsg.ProgressBarStack.Peek) + 1)
            End If
            ' The page count sets both Count and the bar's maximum.
            Me.mCount = mDocuWorksInfo.Pages.Value
            With Me.mMsg.ProgressBarStack
                Me.mMsg.Clear("プログレスバー" & CStr(.Peek))
                Me.mMsg.SetMax("プログレスバー" & CStr(.Peek), Me.mCount)
            End With

            ' Forward: start at page 1, and mStart follows the index until it exceeds the page
            ' count. Reverse: start at the last page, and mLast follows the index down until it
            ' falls below 1.
            If mInc = 1 Then
                mStart = CInt(mLoopCount)
                mLast = mDocuWorksInfo.Pages.Value
            Else
                mLoopCount = mDocuWorksInfo.Pages.Value
                mStart = 1
                mLast = CInt(mLoopCount)
            End If

            ' The outer Try makes sure the stack level is popped, even on a cancel (Exit Sub) or
            ' an exception that escapes LoopErrProc.
            Try
                Dim mUntil As String = .Thread("txtLoopXdwPageUntil").DataValue("Text")
                Do While mStart <= mLast
                    Try
                        Me.mLoopCount = CInt(mLoopCount)
                        If (mUntil <> "") AndAlso
                           (Me.ParseMacro(mUntil).ToLower = "true") Then
                            mMsg.MessageOut(Me.FormatMessage("XDW文書のページの繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                            Exit Do
                        End If

                        If Me.mAppExec.Cancel Then
                            mMsg.MessageOut(Me.FormatMessage("処理をキャンセルしました。"), "SBar", "")
                            mMsg.MessageOut(Me.FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                            Exit Sub
                        End If

                        ' Fetches the page once for the data manager and again for the property;
                        ' both point the child steps at the same page number.
                        mData.AddObjectByName(mDocuWorksName, mDocuWorks.Documents(mDocuWorksName).Pages(CInt(mLoopCount)), AppDataManagerClass.enumObjectTypeByName.DwPage)
                        Me.mDocuWorksPage = mDocuWorks.Documents(mDocuWorksName).Pages(CInt(mLoopCount))
                        Me.mAppExec.ExcProc(Me.mCurrent.Parent, Me.mProcLevel + 1, Me)

                        ' The bar is advanced only after the child steps succeed, so failed pages
                        ' are not counted.
                        With Me.mMsg.ProgressBarStack
                            Me.mMsg.CountUp("プログレスバー" & CStr(.Peek), 1)
                        End With

                    Catch ex As Exception
                        Call Me.LoopErrProc("txtLoopXdwPageErrorProc", "XDW文書のページの繰り返しのエラー処理でエラー", mLoopErrCatch, ex)
                    Finally
                        ' Stepping happens in Finally, so a failed page still moves the window on
                        ' and the loop cannot stall on one page.
                        mLoopCount = mLoopCount + mInc
                        If mInc = 1 Then
                            mStart = CInt(mLoopCount)
                        Else
                            mLast = CInt(mLoopCount)
                        End If
                    End Try
                Loop
            Finally
                ' Guards against popping an empty stack.
                If Me.mMsg.ProgressBarStack.Count > 0 Then
                    Me.mMsg.ProgressBarStack.Pop()
                End If
            End Try

        End With
        If mDocuWorksPageNothing IsNot Nothing Then
            Me.mData.AddObjectByName(mDocuWorksName, mDocuWorksPageNothing, AppDataManagerClass.enumObjectTypeByName.DwPage)
        End If

    End Sub

End Class
