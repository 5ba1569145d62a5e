' Creates, inspects, lists and removes NTFS junctions by writing and reading mount point reparse
' data directly. Each operation opens the folder itself through OpenReparsePointHandle and issues
' FSCTL requests via DeviceIoControl on an unmanaged buffer, freeing the buffer and the handle in
' Finally blocks. Create makes sure the target exists, clears whatever sits at the link path and
' creates an empty folder, then lets SetMountPoint write the substitute and print names. Delete
' reverses this with UnsetMountPoint followed by RemoveDirectory. Exists and EnumerateJunctions
' count a folder as a junction only when it has the reparse attribute and its tag is the mount
' point tag.
Option Strict On
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel

''' <summary>
''' Windows NTFS ジャンクション（マウントポイント）の作成・経路確認・削除を行うユーティリティ。
''' mklink /J 相当の処理を .NET で直接実装している（mklink 依存なし）。
''' </summary>
Friend NotInheritable Class JunctionHelper

    ' リパースポイント定数
    Private Const IO_REPARSE_TAG_MOUNT_POINT As UInteger = &HA0000003UI
    ''' <summary>
    ''' Control codes passed to DeviceIoControl to write, read and remove a folder's reparse data.
    ''' </summary>
    Private Const FSCTL_SET_REPARSE_POINT As UInteger = &H900A4UI
    Private Const FSCTL_GET_REPARSE_POINT As UInteger = &H900A8UI
    Private Const FSCTL_DELETE_REPARSE_POINT As UInteger = &H900ACUI
    ''' <summary>
    ''' Access rights, share mode, creation mode and flags passed to CreateFile by
    ''' OpenReparsePointHandle.
    ''' </summary>
    Private Const GENERIC_READ As UInteger = &H80000000UI
    Private Const GENERIC_WRITE As UInteger = &H40000000UI
    Private Const FILE_SHARE_READ As UInteger = &H1UI
    Private Const FILE_SHARE_WRITE As UInteger = &H2UI
    Private Const OPEN_EXISTING As UInteger = 3UI
    Private Const FILE_FLAG_OPEN_REPARSE_POINT As UInteger = &H200000UI
    Private Const FILE_FLAG_BACKUP_SEMANTICS As UInteger = &H2000000UI

    ''' <summary>
    ''' GetMountPointTarget で読み込むリパースバッファの最大サイズ。
    ''' Windows のリパースデータ上限は 16 KB。
    ''' </summary>
    Private Const MAXIMUM_REPARSE_DATA_BUFFER_SIZE As Integer = 16 * 1024


    '--- リパースポイント・マウントポイントの基本操作 ---

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True, EntryPoint:="CreateFile")>
    Private Shared Function CreateFile(
        lpFileName As String, dwDesiredAccess As UInteger,
        dwShareMode As UInteger, lpSecurityAttributes As IntPtr,
        dwCreationDisposition As UInteger, dwFlagsAndAttributes As UInteger,
        hTemplateFile As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32.dll", SetLastError:=True, EntryPoint:="CloseHandle")>
    Private Shared Function CloseHandle(hObject As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", SetLastError:=True, EntryPoint:="DeviceIoControl")>
    Private Shared Function DeviceIoControl(
        hDevice As IntPtr, dwIoControlCode As UInteger,
        lpInBuffer As IntPtr, nInBufferSize As Integer,
        lpOutBuffer As IntPtr, nOutBufferSize As Integer,
        ByRef lpBytesReturned As Integer, lpOverlapped As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True, EntryPoint:="RemoveDirectory")>
    Private Shared Function RemoveDirectory(lpPathName As String) As Boolean
    End Function

    ''' <summary>
    ''' Value CreateFile returns on failure (-1); OpenReparsePointHandle turns it into an exception,
    ''' so other methods never receive it.
    ''' </summary>
    Private Shared ReadOnly INVALID_HANDLE_VALUE As IntPtr = New IntPtr(-1)

    '--- 公開メソッド ---

    ' ジャンクションを新規作成する。
    ' targetPath が未存在の場合は自動作成し、vTargetCreatedWarningOut を True にセットする。
    Public Shared Sub Create(linkPath As String, targetPath As String, ByRef vTargetCreatedWarningOut As Boolean)
        vTargetCreatedWarningOut = False

        ' Only the target is made absolute, because the reparse data stores a full path; linkPath
        ' is used as given. The out flag reports that the target folder had to be created.
        Dim vTargetAbsPath = System.IO.Path.GetFullPath(targetPath)
        If Not System.IO.Directory.Exists(vTargetAbsPath) Then
            System.IO.Directory.CreateDirectory(vTargetAbsPath)
            vTargetCreatedWarningOut = True
        End If

        ' Whatever occupies linkPath is removed first. A reparse folder goes through Delete, a
        ' file through File.Delete, and a plain folder through Directory.Delete with recursive
        ' False, which throws IOException when the folder is not empty. A failure here leaves a
        ' newly created target folder in place.
        If System.IO.Directory.Exists(linkPath) Then
            If IsReparsePoint(linkPath) Then
                Delete(linkPath)
            Else
                ' 通常フォルダーが存在する → 削除してからジャンクションを作成
                System.IO.Directory.Delete(linkPath, False)
            End If
        ElseIf System.IO.File.Exists(linkPath) Then
            System.IO.File.Delete(linkPath)
        End If

        ' 経路フォルダー（空のフォルダー）を作成してからリパースポイントを設定する
        System.IO.Directory.CreateDirectory(linkPath)
        ' The mount point can only be set on an existing empty folder, hence the CreateDirectory
        ' just above.
        SetMountPoint(linkPath, vTargetAbsPath)
    End Sub

    ' ジャンクションを削除する（マウントポイント解除 + フォルダー削除）
    ' フォルダーが存在しない場合は何もしない
    ' ジャンクション（リパースポイント）ではない通常フォルダーの場合は AppException をスローする
    Public Shared Sub Delete(linkPath As String)
        If IO.Directory.Exists(linkPath) Then
            ' Only the reparse attribute is checked here, not the tag; a missing folder is passed
            ' over without error.
            If Not IsReparsePoint(linkPath) Then
                Throw New AppException(linkPath & " はジャンクションではないため削除できません。")
            End If
            ' まずマウントポイントを解除
            UnsetMountPoint(linkPath)
            ' フォルダー（リパースポイント）を削除
            If Not RemoveDirectory(linkPath) Then
                ' Read immediately after RemoveDirectory fails, before another call can overwrite
                ' the thread's last error.
                Dim errCode As Integer = Marshal.GetLastWin32Error()
                Throw New AppException("ジャンクション削除に失敗しました。 " & linkPath & " (Win32 error " & errCode.ToString() & ")")
            End If
        Else
            ' 存在しない
        End If
    End Sub

    ' 指定パスがジャンクション（リパースポイント）であれば True を返す
    Public Shared Function Exists(path As String) As Boolean
        If Not System.IO.Directory.Exists(path) Then Return False
        ' AndAlso skips opening a handle when the attribute is missing; a folder whose handle
        ' cannot be opened makes GetMountPointTag throw AppException.
        Return IsReparsePoint(path) AndAlso GetMountPointTag(path) = IO_REPARSE_TAG_MOUNT_POINT
    End Function

    ' ジャンクションの経路先（絶対パス）を返す
    Public Shared Function GetTarget(linkPath As String) As String
        If Not IO.Directory.Exists(linkPath) Then
            Throw New AppException(linkPath & " が存在しません。")
        End If
        If Not Exists(linkPath) Then
            Throw New AppException(linkPath & " はジャンクションではありません。")
        End If
        Return GetMountPointTarget(linkPath)
    End Function

    ' 指定フォルダー内のジャンクション一覧を返す
    ' recursive=True のとき、サブフォルダー内で見つかったジャンクションはそこでは再帰しない
    Public Shared Function EnumerateJunctions(folderPath As String, recursive As Boolean) As IEnumerable(Of String)
        ' The result is a fully built list, so the whole walk finishes before the caller
        ' enumerates anything.
        Dim result As New List(Of String)
        EnumerateJunctionsCore(folderPath, recursive, result)
        Return result
    End Function

    '--- 内部実装 ---

    Private Shared Sub EnumerateJunctionsCore(folderPath As String, recursive As Boolean, vResult As List(Of String))
        If Not System.IO.Directory.Exists(folderPath) Then
            Return
        End If

        Dim vSubDirs() As String
        ' A folder that cannot be listed, for example for lack of access, is skipped instead of
        ' ending the whole walk.
        Try
            vSubDirs = System.IO.Directory.GetDirectories(folderPath)
        Catch
            Return
        End Try
        For Each dir As String In vSubDirs
            Dim vIsJunction As Boolean = False
            Dim vIsReparse As Boolean = False
            ' An error while reading a subfolder's tag only marks it as not a junction; vIsReparse
            ' may already be True, which still keeps the walk out of it.
            Try
                vIsReparse = IsReparsePoint(dir)
                vIsJunction = vIsReparse AndAlso GetMountPointTag(dir) = IO_REPARSE_TAG_MOUNT_POINT
            Catch
                vIsJunction = False
            End Try
            ' Junctions are listed but not entered, and other reparse points are neither listed
            ' nor entered, so the walk never follows a link into another tree.
            If vIsJunction Then
                vResult.Add(dir)
            ElseIf recursive AndAlso Not vIsReparse Then
                ' ジャンクションでない通常フォルダーにのみ再帰
                EnumerateJunctionsCore(dir, True, vResult)
            End If
        Next
    End Sub

    Private Shared Function IsReparsePoint(path As String) As Boolean
        Try
            ' Any error, including a path that does not exist, yields False rather than an
            ' exception.
            Return (System.IO.File.GetAttributes(path) And System.IO.FileAttributes.ReparsePoint) = System.IO.FileAttributes.ReparsePoint
        Catch
            Return False
        End Try
    End Function

    ' path のリパースタグを返す（失敗時 0）
    Private Shared Function GetMountPointTag(path As String) As UInteger
        ' OpenReparsePointHandle throws if the handle cannot be opened, so only a DeviceIoControl
        ' failure maps to the return value 0.
        Dim hDir As IntPtr = OpenReparsePointHandle(path, GENERIC_READ)
        Try
            Dim pBuffer As IntPtr = Marshal.AllocHGlobal(MAXIMUM_REPARSE_DATA_BUFFER_SIZE)
            Try
                Dim bytesReturned As Integer = 0
                If Not DeviceIoControl(hDir, FSCTL_GET_REPARSE_POINT,
                                       IntPtr.Zero, 0, pBuffer, MAXIMUM_REPARSE_DATA_BUFFER_SIZE,
                                       bytesReturned, IntPtr.Zero) Then
                    Return 0
                End If
                Dim tagBytes(3) As Byte
                Marshal.Copy(pBuffer, tagBytes, 0, 4)
                ' The tag occupies the first four bytes of the returned data; BitConverter reads
                ' them in the machine's byte order, little-endian on Windows.
                Return BitConverter.ToUInt32(tagBytes, 0)
            Finally
                Marshal.FreeHGlobal(pBuffer)
            End Try
        Finally
            CloseHandle(hDir)
        End Try
    End Function

    ' ジャンクションの経路先（絶対パス文字列）を返す
    Private Shared Function GetMountPointTarget(path As String) As String
        Dim hDir As IntPtr = OpenReparsePointHandle(path, GENERIC_READ)
        Try
            Dim pBuffer As IntPtr = Marshal.AllocHGlobal(MAXIMUM_REPARSE_DATA_BUFFER_SIZE)
            Try
                Dim bytesReturned As Integer = 0
                If Not DeviceIoControl(hDir, FSCTL_GET_REPARSE_POINT,
                                       IntPtr.Zero, 0, pBuffer, MAXIMUM_REPARSE_DATA_BUFFER_SIZE,
                                       bytesReturned, IntPtr.Zero) Then
                    Dim errCode As Integer = Marshal.GetLastWin32Error()
                    Throw New AppException("FSCTL_GET_REPARSE_POINT 失敗 (Win32 error " & errCode.ToString() & ")")
                End If

                ' タグを確認
                Dim tagBytes(3) As Byte
                Marshal.Copy(pBuffer, tagBytes, 0, 4)
                Dim tag As UInteger = BitConverter.ToUInt32(tagBytes, 0)
                If tag <> IO_REPARSE_TAG_MOUNT_POINT Then
                    Throw New AppException(path & " はフォルダージャンクションではありません。(Tag=" & tag.ToString("X") & ")")
                End If

                ' REPARSE_DATA_BUFFER_FULL 解析:
                '   Offset  0: ReparseTag       (UInt32, 4 bytes)
                '   Offset  4: ReparseDataLength (UInt16, 2 bytes)
                '   Offset  6: Reserved         (UInt16, 2 bytes)
                '   Offset  8: SubstituteNameOffset  (UInt16)
                '   Offset 10: SubstituteNameLength  (UInt16)
                '   Offset 12: PrintNameOffset  (UInt16)
                '   Offset 14: PrintNameLength  (UInt16)
                '   Offset 16: PathBuffer ...
                Dim subOff As Short = Marshal.ReadInt16(pBuffer, 12)
                ' The name whose offset and length sit at 12 and 14 is read first; SetMountPoint
                ' stores the plain target path there and the \??\-prefixed one at 8 and 10.
                ' Example: for C:\Data the 8/10 pair is 0 and 22 and the 12/14 pair is 24 and 14,
                ' so 7 characters starting at byte 40 give C:\Data.
                Dim subLen As Short = Marshal.ReadInt16(pBuffer, 14)
                Dim printOff As Short = Marshal.ReadInt16(pBuffer, 8)
                Dim printLen As Short = Marshal.ReadInt16(pBuffer, 10)

                Dim targetPath As String = ""
                ' Offsets are relative to the path buffer at byte 16 and lengths are in bytes, so
                ' dividing by 2 gives the count of UTF-16 characters.
                If subLen > 0 Then
                    targetPath = Marshal.PtrToStringUni(
                        IntPtr.Add(pBuffer, 16 + subOff), subLen \ 2)
                End If
                ' オフセット 12/14 の名前が空の場合はオフセット 8/10 の名前を使用
                If targetPath.Length = 0 AndAlso printLen > 0 Then
                    Dim printName As String = Marshal.PtrToStringUni(
                        IntPtr.Add(pBuffer, 16 + printOff), printLen \ 2)
                    ' "\??\" プレフィックスを除去
                    If printName.StartsWith("\??\") Then
                        printName = printName.Substring(4)
                    End If
                    targetPath = printName
                End If
                ' An empty string comes back when both names are empty.
                Return targetPath
            Finally
                Marshal.FreeHGlobal(pBuffer)
            End Try
        Finally
            CloseHandle(hDir)
        End Try
    End Function

    ' マウントポイントを設定する
    Private Shared Sub SetMountPoint(linkPath As String, targetAbsPath As String)
        ' The substitute name puts the \??\ prefix in front of the absolute target; the print name
        ' is the plain path.
        Dim substituteName As String = "\??\" & targetAbsPath
        Dim printName As String = targetAbsPath

        Dim subBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(substituteName)
        Dim printBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(printName)

        ' Each name is followed by a two-byte UTF-16 terminator that the zero fill supplies; the
        ' stored lengths exclude it. Example: target C:\Data gives 22 + 2 + 14 + 2 = 40 path bytes
        ' and a 56-byte buffer.
        Dim pathBufSize As Integer = subBytes.Length + 2 + printBytes.Length + 2
        ' ReparseDataLength counts the path bytes plus the four 2-byte offset and length fields,
        ' 48 in the example; CShort throws OverflowException once any of these values exceeds
        ' 32767.
        Dim bufSize As Integer = 16 + pathBufSize

        Dim pBuffer As IntPtr = Marshal.AllocHGlobal(bufSize)
        Try
            ' ゼロクリア
            For i = 0 To bufSize - 1
                ' Zeroing supplies Reserved and both terminators without separate writes.
                Marshal.WriteByte(pBuffer, i, 0)
            Next

            ' ReparseTag (UInt32 at offset 0)
            Marshal.Copy(BitConverter.GetBytes(IO_REPARSE_TAG_MOUNT_POINT), 0, pBuffer, 4)
            ' ReparseDataLength (UInt16 at offset 4)
            Marshal.WriteInt16(pBuffer, 4, CShort(pathBufSize + 8))
            ' Reserved (UInt16 at offset 6) = 0 （既にゼロ）
            ' SubstituteNameOffset (UInt16 at offset 8) = 0
            Marshal.WriteInt16(pBuffer, 8, 0)
            ' SubstituteNameLength (UInt16 at offset 10)
            Marshal.WriteInt16(pBuffer, 10, CShort(subBytes.Length))
            ' PrintNameOffset (UInt16 at offset 12)
            Marshal.WriteInt16(pBuffer, 12, CShort(subBytes.Length + 2))
            ' PrintNameLength (UInt16 at offset 14)
            Marshal.WriteInt16(pBuffer, 14, CShort(printBytes.Length))

            ' PathBuffer に文字列をコピー
            For i = 0 To subBytes.Length - 1
                Marshal.WriteByte(pBuffer, 16 + i, subBytes(i))
            Next
            For i = 0 To printBytes.Length - 1
                ' The print name starts right after the substitute name and its terminator,
                ' matching the offset written at byte 12.
                Marshal.WriteByte(pBuffer, 16 + subBytes.Length + 2 + i, printBytes(i))
            Next

            ' The buffer is filled before the handle is opened, and each has its own Finally, so
            ' both are released on every failure path.
            Dim hDir As IntPtr = OpenReparsePointHandle(linkPath, GENERIC_WRITE)
            Try
                Dim bytesReturned As Integer = 0
                If Not DeviceIoControl(hDir, FSCTL_SET_REPARSE_POINT,
                                       pBuffer, bufSize,
                                       IntPtr.Zero, 0,
                                       bytesReturned, IntPtr.Zero) Then
                    Dim errCode As Integer = Marshal.GetLastWin32Error()
                    Throw New AppException("FSCTL_SET_REPARSE_POINT 失敗 (Win32 error " & errCode.ToString() & ")")
                End If
            Finally
                CloseHandle(hDir)
            End Try
        Finally
            Marshal.FreeHGlobal(pBuffer)
        End Try
    End Sub

    ' マウントポイントを解除する
    Private Shared Sub UnsetMountPoint(linkPath As String)
        ' FSCTL_DELETE_REPARSE_POINT takes only the header, and its tag must match the folder's,
        ' so the mount point tag is written with a data length of 0.
        Dim headerSize As Integer = 8          ' tag(4) + dataLength(2) + reserved(2) のみ
        Dim pBuffer As IntPtr = Marshal.AllocHGlobal(headerSize)
        Try
            For i = 0 To headerSize - 1
                Marshal.WriteByte(pBuffer, i, 0)
            Next
            Marshal.Copy(BitConverter.GetBytes(IO_REPARSE_TAG_MOUNT_POINT), 0, pBuffer, 4)
            Marshal.WriteInt16(pBuffer, 4, 0)   ' ReparseDataLength = 0
            Marshal.WriteInt16(pBuffer, 6, 0)   ' Reserved = 0

            Dim hDir As IntPtr = OpenReparsePointHandle(linkPath, GENERIC_WRITE)
            Try
                Dim bytesReturned As Integer = 0
                If Not DeviceIoControl(hDir, FSCTL_DELETE_REPARSE_POINT,
                                       pBuffer, headerSize,
                                       IntPtr.Zero, 0,
                                       bytesReturned, IntPtr.Zero) Then
                    Dim errCode As Integer = Marshal.GetLastWin32Error()
                    Throw New AppException("FSCTL_DELETE_REPARSE_POINT 失敗 (Win32 error " & errCode.ToString() & ")")
                End If
            Finally
                CloseHandle(hDir)
            End Try
        Finally
            Marshal.FreeHGlobal(pBuffer)
        End Try
    End Sub

    ' リパースポイント操作用の CreateFile ラッパー
    Private Shared Function OpenReparsePointHandle(path As String, access As UInteger) As IntPtr
        ' Backup semantics let CreateFile open a directory, and the open-reparse-point flag makes
        ' the handle refer to the junction itself rather than its target.
        Dim handle As IntPtr = CreateFile(
            path,
            access,
            FILE_SHARE_READ Or FILE_SHARE_WRITE,
            IntPtr.Zero,
            OPEN_EXISTING,
            FILE_FLAG_BACKUP_SEMANTICS Or FILE_FLAG_OPEN_REPARSE_POINT,
            IntPtr.Zero)
        If handle = INVALID_HANDLE_VALUE Then
            Dim errCode As Integer = Marshal.GetLastWin32Error()
            Throw New AppException("リパースポイントのハンドル取得に失敗しました。 " & path & " (Win32 error " & errCode.ToString() & ")")
        End If
        Return handle
    End Function

End Class
