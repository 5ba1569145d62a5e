' Keeps the paths of a per-user settings file, an optional schedule file and their copies in a
' shared all-users folder, and checks, deletes or refreshes those shared copies. The schedule file
' is involved only when ScheduleIniFileName is non-empty. In VB, Nothing also compares equal to
' "", so an unset name counts as empty. CopyToAllUsers first opens the shared settings through the
' global ModuleMain.gIni to look for sequential numbering that the copy would overwrite. It then
' replaces each shared file by deleting it and copying the per-user file over.
Imports System.Windows.Forms

Public Class AppIniFileClass
    Private mIniFileName As String
    Private mInfoIniFileName As String
    Private mScheduleIniFileName As String
    Private mCommonIniFileName As String

    Private mIniFileNameInAllUsers As String
    Private mIniFileNameInUsers As String

    Private mInfoIniFileNameInAllUsers As String
    Private mScheduleIniFileNameInAllUsers As String
    Private mScheduleIniFileNameInUsers As String

    Private mAllUsersFlag As Boolean = False

    Public Property AllUsersFlag As Boolean
        Get
            Return mAllUsersFlag
        End Get
        Set
            mAllUsersFlag = Value
        End Set
    End Property
    Public Property CommonIniFileName As String
        Get
            Return mCommonIniFileName
        End Get
        Set
            mCommonIniFileName = Value
        End Set
    End Property
    Public Property IniFileName As String
        Get
            Return mIniFileName
        End Get
        Set
            mIniFileName = Value
        End Set
    End Property

    Public Property InfoIniFileName As String
        Get
            Return mInfoIniFileName
        End Get
        Set
            mInfoIniFileName = Value
        End Set
    End Property

    Public Property ScheduleIniFileName As String
        Get
            Return mScheduleIniFileName
        End Get
        Set
            mScheduleIniFileName = Value
        End Set
    End Property
    Public Property IniFileNameInAllUsers As String
        Get
            Return mIniFileNameInAllUsers
        End Get
        Set
            mIniFileNameInAllUsers = Value
        End Set
    End Property
    Public Property IniFileNameInUsers As String
        Get
            Return mIniFileNameInUsers
        End Get
        Set
            mIniFileNameInUsers = Value
        End Set
    End Property
    Public Property ScheduleIniFileNameInAllUsers As String
        Get
            Return mScheduleIniFileNameInAllUsers
        End Get
        Set
            mScheduleIniFileNameInAllUsers = Value
        End Set
    End Property
    Public Property ScheduleIniFileNameInUsers As String
        Get
            Return mScheduleIniFileNameInUsers
        End Get
        Set
            mScheduleIniFileNameInUsers = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns True as soon as either shared file exists. It has no declared return type, so the
    ''' Boolean comes back boxed as Object.
    ''' </summary>
    Public Function ExistsDbInAllUsers()
        Dim ret As Boolean = False
        If System.IO.File.Exists(mIniFileNameInAllUsers) = True Then
            Return True
        End If
        ' The empty Then branch skips the shared schedule check when no schedule file is
        ' configured.
        If mScheduleIniFileName = "" Then
        ElseIf System.IO.File.Exists(mScheduleIniFileNameInAllUsers) = True Then
            Return True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Removes whichever shared copies exist, using the same rule as ExistsDbInAllUsers for the
    ''' schedule file.
    ''' </summary>
    Public Sub DeleteDbInAllUsers()
        If System.IO.File.Exists(mIniFileNameInAllUsers) = True Then
            FileSystemClass.DeleteFile(mIniFileNameInAllUsers, 5)
        End If
        If mScheduleIniFileName = "" Then
        ElseIf System.IO.File.Exists(mScheduleIniFileNameInAllUsers) = True Then
            FileSystemClass.DeleteFile(mScheduleIniFileNameInAllUsers, 5)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only in silent mode after the unshared-numbering warning was written. It
    ''' returns False on a normal copy or when the user cancels.
    ''' </summary>
    Public Function CopyToAllUsers(Optional ByVal silent As Boolean = False) As Boolean
        Dim silentEx As Boolean = False

        'AllUsersフォルダの設定ファイルにチェックフォルダ設定存在チェック
        Dim dbAllUsers As TreeDBClass
        ' The shared path is read from ModuleMain.gIni, not from this instance's own field.
        dbAllUsers = New TreeDBClass(ModuleMain.gIni.IniFileNameInAllUsers, 65536)

        Dim bExist As Boolean = False
        With dbAllUsers
            ' bExist becomes True if any entry under SequentialNumberList has chkSeqNumberShare
            ' stored as the text "False". Such entries keep their counters inside this file, so
            ' the copy would lose them.
            If .ExistsOfPath("\Home\SequentialNumberList\") = True Then
                With .ThreadOfPath("\Home\SequentialNumberList\")
                    For Each key As String In .Keys()
                        If .DataType(key) = TreeDBClass.eDataType.Thread Then
                            With .Thread(key)
                                If .Exists("SequentialNumberType") = True Then
                                    If .Thread("SequentialNumberType").DataValue("chkSeqNumberShare") = "False" Then
                                        bExist = True
                                    End If
                                End If
                            End With
                        End If
                    Next
                End With
            End If

        End With
        ' The tree is disconnected before the same file is deleted and overwritten below.
        dbAllUsers.Disconnect()

        ' In silent mode the warning goes to the console and the copy continues. Interactively,
        ' any answer other than OK stops before any file is touched.
        If bExist Then
            If silent Then
                Console.WriteLine("警告: AllUsersフォルダの設定ファイルに共有ファイルを使用していない連番設定が存在します。コピーにより連番情報がAppDataの設定ファイルの内容で上書きされます。(コピーは続行します)")
                silentEx = True
            Else
                If MessageBox.Show("AllUsersフォルダの設定ファイルに共有ファイルを使用していない連番設定が存在します。AllUsersフォルダに設定ファイルをコピーすると連番情報がAppDataの設定ファイルの情報で上書きされてしまいます。コピーしてもよろしいですか？", System.Windows.Forms.Application.ProductName, MessageBoxButtons.OKCancel) <> System.Windows.Forms.DialogResult.OK Then
                    MessageBox.Show("設定ファイルのコピーを行いませんでした。", Application.ProductName)
                    Return silentEx
                End If
            End If
        End If


        Try
            ' Creates the shared folder first so the copy can succeed when it does not exist yet.
            System.IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(mIniFileNameInAllUsers))

            If System.IO.File.Exists(mIniFileNameInAllUsers) = True Then
                FileSystemClass.DeleteFile(mIniFileNameInAllUsers, 5)
            End If
            Call FileSystemClass.CopyFile(mIniFileName, mIniFileNameInAllUsers, 5)
        Catch ex As Exception
            ' Silent callers receive the exception. Interactively the error is shown and execution
            ' still goes on to the schedule file.
            If silent Then Throw
            MsgBox(ex.Message)
        End Try
        If mScheduleIniFileName = "" Then
        Else
            ' The schedule copy has its own Try block, so a failed settings copy does not prevent
            ' it when interactive.
            Try
                If System.IO.File.Exists(mScheduleIniFileNameInAllUsers) = True Then
                    FileSystemClass.DeleteFile(mScheduleIniFileNameInAllUsers, 5)
                End If
                Call FileSystemClass.CopyFile(mScheduleIniFileName, mScheduleIniFileNameInAllUsers, 5)
            Catch ex As Exception
                If silent Then Throw
                MsgBox(ex.Message)
            End Try
        End If

        ' silentEx is True only if the warning was issued in silent mode.
        Return silentEx
    End Function

End Class
