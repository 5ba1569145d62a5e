' Uses an SQLite database file as a lock. The constructor opens a connection, DoLock holds the
' lock by starting a transaction, and DoUnlock releases it by dropping the transaction. Status
' reports whether a lock is held. DoLock and DoUnlock use the connection, so they only work before
' Dispose.
Option Explicit On
Option Strict On

Imports System.Data.SQLite

Public Class LockDbClass
    Implements IDisposable

    Private mConnectionStringBuilder As SQLiteConnectionStringBuilder
    Private mConnection As SQLiteConnection
    Private mTrans As SQLiteTransaction
    '-1:transaction中
    ' 0:null-transaction
    Private mStatus As Short = 0
    Private mFilePath As String = ""


    Public ReadOnly Property FilePath As String
        Get
            Return Me.mFilePath
        End Get
    End Property

    Public ReadOnly Property Status As Boolean
        Get
            Return Me.mStatus <> 0
        End Get
    End Property

    Public Sub New(ByVal aFilePath As String)
        Me.mFilePath = aFilePath

        ' Only the connection string gets each backslash pair doubled, so a path starting "\\"
        ' becomes "\\\\"; FilePath keeps the path as passed.
        aFilePath = aFilePath.Replace("\\", "\\\\")

        '-----------------------------------------------------------------------
        '接続情報
        '-----------------------------------------------------------------------
        Me.mConnectionStringBuilder = New SQLiteConnectionStringBuilder
        With Me.mConnectionStringBuilder
            .DataSource = aFilePath
            .DefaultTimeout = 0      'busy timeout
        End With

        '-----------------------------------------------------------------------
        '接続
        '-----------------------------------------------------------------------
        Me.mConnection = New SQLiteConnection(Me.mConnectionStringBuilder.ToString)
        With Me.mConnection
            ' At most five opens are tried: failures 1 to 4 pause and retry, and the fifth pauses
            ' and then throws with the path, so i never reaches 6.
            For i = 1 To 7
                Try
                    .Open()
                Catch ex As Exception
                    CommonLibClass.Sleep(100UI)
                    If 4 < i Then
                        Throw New Exception("SQLiteClass._New:" & ex.Message & " Path=""" & Me.mConnectionStringBuilder.DataSource & """")
                    End If
                    Continue For
                End Try
                Exit For
            Next
        End With
    End Sub

    Public Function DoLock() As Boolean
        ' Locks do not nest: a second DoLock while one is held returns False and leaves the
        ' existing transaction as it is.
        If Me.mTrans IsNot Nothing Then
            Return False
        End If
        Try
            Me.mTrans = Me.mConnection.BeginTransaction()
            Me.mStatus = -1
        Catch ex As Exception
            ' A failed begin leaves mTrans Nothing, so a later DoLock can try again.
            Me.mStatus = 0
            Return False
        End Try
        Return True
    End Function

    Public Sub DoUnlock()
        If Me.mTrans Is Nothing Then
            Return
        End If

        ' Disposing an uncommitted transaction rolls it back, so nothing written under the lock is
        ' kept.
        Me.mTrans.Dispose()
        Me.mStatus = 0
        Me.mTrans = Nothing
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Later calls do nothing.
        If Me.disposedValue Then Exit Sub

        If disposing Then
            If Me.mConnection IsNot Nothing Then
                Me.mConnection.Dispose()
                Me.mConnection = Nothing
            End If
        End If

        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
    End Sub
#End Region

End Class
