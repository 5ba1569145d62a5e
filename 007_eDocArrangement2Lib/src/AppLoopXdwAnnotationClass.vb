' Walks the annotations in a named DocuWorks annotation search result, forwards or in reverse, and
' runs the child steps for each one. Exec keeps a local one-based index and moves one bound of a
' start/last window along with it, so a single Do While test covers both directions. The current
' annotation is published under the search-result name before the parent node runs one level
' deeper. An annotation stored under that name before the loop is restored when the loop ends
' normally.
Option Explicit On
Option Strict On

Imports BelvoRo
Imports BelvoRo.DocuWorks

Public Class AppLoopXdwAnnotationClass
    Inherits AppBaseFunctionClass

    ''' <summary>
    ''' Holds the collection index of the current annotation, not a pass number; when the loop runs
    ''' in reverse it counts down.
    ''' </summary>
    Private mLoopCount As Integer
    ''' <summary>
    ''' Number of annotations in the search result.
    ''' </summary>
    Private mCount As Integer

    Private Const PROC_TYPE As String = "アノテーションの繰り返し"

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
        ' Local index into the collection, starting at 1; it is copied to the field at the start
        ' of each pass.
        Dim mLoopCount As Integer = 1
        Dim mAnnotationSearchResultName As String = Me.mCurrent.Thread("cboLoopXdwAnnotationAnnotationReference").DataValue("SelectedValue")
        Dim mParentName As String = Me.mCurrent.Parent.DataValue("Text")
        Dim mLoopErrCatch As Boolean
        Dim mStart As Integer
        Dim mLast As Integer
        Dim mInc As Integer = 1
        Dim mAnnotation As DocuWorksAnnotation
        Dim mAnnotationNothing As DocuWorksAnnotation = Nothing

        Dim mLoopXdwAnnotation As TreeDBClass = Me.mCurrent

        If mLoopXdwAnnotation.Thread("chkLoopXdwAnnotationErrCatch").DataValue("Checked") = "True" Then
            mLoopErrCatch = True
        Else
            mLoopErrCatch = False
        End If
        ' Any direction value other than "Reverse" keeps the forward step of +1.
        If mLoopXdwAnnotation.Thread("cboLoopXdwAnnotationDirection").DataValue("SelectedValue") = "Reverse" Then mInc = -1
        ' Saves the annotation already published under this name so it can be restored after the
        ' loop.
        If Me.mData.ExistsTypeByName(mAnnotationSearchResultName, AppDataManagerClass.enumObjectTypeByName.DwAnnotation) Then mAnnotationNothing = Me.mData.GetDwAnotationByName(mAnnotationSearchResultName)
        Dim mAnnotationSearchResultCollection As DocuWorksAnnotationSearchResultCollection = Me.mData.GetDwAnotationSearchResultCollectionByName(mAnnotationSearchResultName)
        Me.mCount = mAnnotationSearchResultCollection.Count

        ' Forward: mStart follows the index up to Count. Reverse: the index starts at Count and
        ' mLast follows it down. For example, with Count=3 in reverse the indexes are 3, 2, 1;
        ' then mLast becomes 0, which is less than mStart=1, so the loop stops. With Count=0
        ' neither direction makes a pass.
        If mInc = 1 Then
            mStart = mLoopCount
            mLast = mAnnotationSearchResultCollection.Count
        Else
            mLoopCount = mAnnotationSearchResultCollection.Count
            mStart = 1
            mLast = mLoopCount
        End If

        ' Unlike the other loops, this setting is read without an Exists check.
        Dim mUntil As String = Me.mCurrent.Thread("txtLoopXdwAnnotationUntil").DataValue("Text")

        Do While mStart <= mLast
            Try
                Me.mLoopCount = mLoopCount
                If (mUntil <> "") AndAlso
                   (Me.ParseMacro(mUntil).ToLower = "true") Then
                    mMsg.MessageOut(Me.FormatMessage("XDW文書のアノテーションの繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                    Exit Do
                End If

                If Me.mAppExec.Cancel Then
                    mMsg.MessageOut(Me.FormatMessage("処理をキャンセルしました。"), "SBar", "")
                    mMsg.MessageOut(Me.FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                    Exit Sub
                End If

                ' The collection is addressed with one-based indexes, from 1 to Count.
                mAnnotation = mAnnotationSearchResultCollection.Item(mLoopCount)
                Me.mData.AddObjectByName(mAnnotationSearchResultName, mAnnotation, AppDataManagerClass.enumObjectTypeByName.DwAnnotation)

                Me.mAppExec.ExcProc(Me.mCurrent.Parent, Me.mProcLevel + 1, Me)

            Catch ex As Exception
                ' A failed pass goes to LoopErrProc; whether the loop continues depends on what
                ' that call does with the catch flag.
                Call Me.LoopErrProc("txtLoopXdwAnnotationErrorProc", "XDW文書のアノテーションの繰り返しのエラー処理でエラー", mLoopErrCatch, ex)
            Finally
                ' Stepping happens in Finally so that a caught error still moves to the next
                ' annotation instead of repeating the same index.
                mLoopCount = mLoopCount + mInc
                If mInc = 1 Then
                    mStart = mLoopCount
                Else
                    mLast = mLoopCount
                End If
            End Try
        Loop

        If mAnnotationNothing IsNot Nothing Then
            Me.mData.AddObjectByName(mAnnotationSearchResultName, mAnnotationNothing, AppDataManagerClass.enumObjectTypeByName.DwAnnotation)
        End If

    End Sub

End Class
