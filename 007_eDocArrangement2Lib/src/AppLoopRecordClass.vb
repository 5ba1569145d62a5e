' Runs a block of child steps once for each row of a result set produced by an earlier SQL step.
' Exec first checks that the referenced name holds a SQLite data reader and throws a configuration
' error otherwise. It then reads rows until the reader is exhausted, a stop condition is met or
' the run is cancelled. Each row is converted to a string array and published as a Record under
' the SQL step's name before the parent node is run one level deeper.
Option Explicit On
Option Strict On

Imports BelvoRo.Data

Public Class AppLoopRecordClass
    Inherits AppBaseFunctionClass

    ''' <summary>
    ''' One-based number of the row being processed; it also counts rows whose pass failed, because
    ''' it is advanced in Finally.
    ''' </summary>
    Private mLoopCount As Integer

    Private Const PROC_TYPE As String = "レコード繰り返し"

    Public ReadOnly Property LoopCount As Integer
        Get
            Return Me.mLoopCount
        End Get
    End Property

    Public Sub New(
                    ByVal vAppExec As AppExecClass, _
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
        Dim mSqlProcessName As String = Me.mCurrent.Thread("cboLoopRecordExecuteSqlReference").DataValue("SelectedValue")
        Dim mParentName As String = Me.mCurrent.Parent.DataValue("Text")

        ' Rejects a name that refers to an SQL step that returns no rows, before any loop state is
        ' set up.
        If Me.mData.ExistsTypeByName(mSqlProcessName, AppDataManagerClass.enumObjectTypeByName.SQLiteDataReader) = False Then
            Throw New Exception("設定に誤りがあります。" _
                              & mParentName & "で指定されたSQL実行処理名が適切ではありません。" _
                              & mSqlProcessName & "は結果を返すSQLの設定がされていません。")
        End If

        Dim mLoopErrCatch As Boolean
        If Me.mCurrent.Thread("chkLoopRecordErrCatch").DataValue("Checked") = "True" Then mLoopErrCatch = True Else mLoopErrCatch = False

        Me.mLoopCount = 1
        Dim mUntil As String = ""
        If Me.mCurrent.Exists("txtLoopRecordUntil") Then
            mUntil = Me.mCurrent.Thread("txtLoopRecordUntil").DataValue("Text")
        End If
        ' The Using block disposes the reader on every exit path, including a stop, a cancel or an
        ' exception thrown by LoopErrProc.
        Using mReader As MySQLiteDataReader = Me.mData.GetSQLiteDataReaderByName(mSqlProcessName)
            With mReader
                Do While .Read
                    Try
                        ' An empty condition is never evaluated, and a true condition stops the
                        ' loop before the current row is published.
                        If (0 < mUntil.Length) AndAlso (Me.ParseMacro(mUntil).ToLower = "true") Then
                            mMsg.MessageOut(Me.FormatMessage("繰り返しの中断条件を満たしたため中断しました。"), "正常", "")
                            Exit Do
                        End If
                        If Me.mAppExec.Cancel Then
                            mMsg.MessageOut(Me.FormatMessage("処理をキャンセルしました。"), "SBar", "")
                            mMsg.MessageOut(Me.FormatMessage("ユーザーによりキャンセルされました。"), "エラー", "")
                            Exit Sub
                        End If

                        ' Each column value goes through CStr in column order, so the published
                        ' array has one string per column; for example, a three-column row becomes
                        ' a three-element array.
                        Dim mRecord As New List(Of String)
                        For i As Integer = 0 To .Count - 1
                            mRecord.Add(CStr(.GetValue(i)))
                        Next
                        ' Child steps read the current row through the SQL step's name; each row
                        ' replaces the previous one.
                        Me.mData.AddObjectByName(mSqlProcessName, mRecord.ToArray, AppDataManagerClass.enumObjectTypeByName.Record)
                        Me.mAppExec.ExcProc(Me.mCurrent.Parent, Me.mProcLevel + 1, Me)
                    Catch ex As Exception
                        ' Errors from the row copy or the child steps are handed to LoopErrProc
                        ' together with the error-step setting and the catch flag.
                        Call Me.LoopErrProc("txtLoopRecordErrorProc", "レコードの繰り返しのエラー処理でエラー", mLoopErrCatch, ex)
                    Finally
                        Me.mLoopCount += 1
                    End Try
                Loop
            End With
        End Using
    End Sub

End Class
