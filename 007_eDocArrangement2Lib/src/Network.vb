Imports System.Runtime.InteropServices

''' <summary>
''' ネットワーク資源（共有フォルダー）への接続と切断（mpr.dll）。
''' </summary>
Public Class Network

    Public Enum ResourceScope As Integer
        GLOBALNET = 2
    End Enum

    Public Enum ResourceType As Integer
        RESOURCETYPE_DISK = 1
    End Enum

    Public Enum DisplayType As Integer
        GENERIC = 0
    End Enum

    Public Enum ResourceUsage As Integer
        CONNECTABLE = 1
    End Enum

    Public Enum ConnectionOption As Integer
        NONE = 0
    End Enum

    ''' <summary>
    ''' 戻り値（Win32 エラーコード）。
    ''' </summary>
    Public Enum ErrorCode As Integer
        NO_ERROR = 0
        ERROR_ACCESS_DENIED = 5
        ERROR_BAD_NETPATH = 53
        ERROR_BAD_NET_NAME = 67
        ERROR_INVALID_PASSWORD = 86
        ERROR_SESSION_CREDENTIAL_CONFLICT = 1219
        ERROR_LOGON_FAILURE = 1326
        ERROR_EXTENDED_ERROR = 1208
        ERROR_NO_NETWORK = 1222
        ERROR_NOT_CONNECTED = 2250
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure NETRESOURCE
        Public dwScope As ResourceScope
        Public dwType As ResourceType
        Public dwDisplayType As DisplayType
        Public dwUsage As ResourceUsage
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure

    <DllImport("mpr.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function WNetAddConnection2(ByRef lpNetResource As NETRESOURCE, ByVal lpPassword As String, ByVal lpUsername As String, ByVal dwFlags As ConnectionOption) As ErrorCode
    End Function

    <DllImport("mpr.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function WNetCancelConnection2(ByVal lpName As String, ByVal dwFlags As ConnectionOption, ByVal fForce As Boolean) As ErrorCode
    End Function

End Class
