''' <summary>
''' Asks the Windows shell, through SHGetFileInfoW, for a file's type name or icon once, in the
''' constructor, and keeps the filled SHFILEINFOW for GetTypeName and GetIcon. The flags passed in
''' decide which fields the shell fills, and the icon handle has to be released with DestroyIcon.
''' </summary>
Public Class FileInformationClass

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential,
   CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Private Structure SHFILEINFOW

        ''' <summary>
        ''' Set only when eIcon is requested, and it must be released through DestroyIcon.
        ''' </summary>
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As UInteger

        ''' <summary>
        ''' Fixed inline buffers of 260 and 80 UTF-16 characters, matching the native structure
        ''' layout.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr,
  SizeConst:=260)>
        Public szDisplayName As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr,
  SizeConst:=80)>
        Public szTypeName As String
    End Structure

    <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="SHGetFileInfoW", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Private Shared Function SHGetFileInfoW(
     ByVal pszPath As String,
     ByVal dwFileAttributes As UInteger,
     ByRef psfi As SHFILEINFOW,
     ByVal cbFileInfo As UInteger, ByVal uFlags As UInteger) As IntPtr
    End Function

    ''' <summary>
    ''' The values are shell flags and can be combined with Or: eIcon Or eSmallIcon asks for the
    ''' small icon, and eTypeName fills szTypeName.
    ''' </summary>
    Public Enum eArg As Integer

        ''' <summary>
        ''' 大きいアイコン
        ''' </summary>
        ''' <remarks></remarks>
        eIcon = &H100 'SHGFI_ICON

        ''' <summary>
        ''' ファイルタイプ
        ''' </summary>
        ''' <remarks></remarks>
        eTypeName = &H400 'SHGFI_TYPENAME

        ''' <summary>
        ''' 小さいアイコン
        ''' </summary>
        ''' <remarks></remarks>
        eSmallIcon = &H1 'SHGFI_SMALLICON

    End Enum

    '#################### private ####################
    Private mRet As IntPtr
    Private mShInfoW As SHFILEINFOW
    Private mIcon As System.Drawing.Icon
    Private mFullPathFileName As String

    '#################### public ####################
    Public Sub New(ByVal vFullPathFileName As String, ByVal vArg As eArg)
        Me.mFullPathFileName = vFullPathFileName

        mShInfoW = New SHFILEINFOW
        ' Marshal.SizeOf gives the structure size the native call expects; with file attributes 0
        ' and no attribute-only flag, the shell looks the path up on disk.
        mRet = SHGetFileInfoW(mFullPathFileName, 0, mShInfoW, System.Runtime.InteropServices.Marshal.SizeOf(mShInfoW), vArg)
    End Sub

    Public Function GetTypeName() As String
        Return mShInfoW.szTypeName
    End Function

    Public Function GetIcon() As System.Drawing.Icon

        If mShInfoW.hIcon <> 0 Then
            ' Icon.FromHandle does not take ownership of the handle, so disposing the Icon does
            ' not free it.
            mIcon = System.Drawing.Icon.FromHandle(mShInfoW.hIcon)
            Return mIcon
        Else
            Return Nothing
        End If

    End Function

    Public Sub DestroyIcon()
        'メモリリークを回避するために呼び出す必要がある
        If mShInfoW.hIcon <> 0 Then
            ' Calls the one-argument user32 declaration, not this Sub.
            DestroyIcon(mShInfoW.hIcon)
        End If
    End Sub

    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As Integer) As Integer

End Class
