Imports System.ServiceProcess

Namespace Global.eDocArrangement2ServiceLib
    ''' <summary>
    ''' Windows サービスの状態を調べる。
    ''' </summary>
    Public Class ServiceControlClass

        Public Enum enStatus
            eStatus_Unknown
            eStatus_Stopped
            eStatus_StartPending
            eStatus_StopPending
            eStatus_Running
            eStatus_ContinuePending
            eStatus_PausePending
            eStatus_Paused
        End Enum

        Private mController As ServiceController

        ''' <summary>
        ''' 指定名のサービスを扱えるようにする。サービスがない（調べられない）時は偽を返す。
        ''' </summary>
        Public Function CreateContoller(ByVal aServiceName As String) As Boolean
            Try
                Dim controller As New ServiceController(aServiceName)
                controller.Refresh()
                Dim status As ServiceControllerStatus = controller.Status
                mController = controller
                Return True
            Catch ex As Exception
                mController = Nothing
                Return False
            End Try
        End Function

        Public ReadOnly Property Status As enStatus
            Get
                If mController Is Nothing Then Return enStatus.eStatus_Unknown
                Try
                    mController.Refresh()
                    Return CType(CInt(mController.Status), enStatus)
                Catch ex As Exception
                    Return enStatus.eStatus_Unknown
                End Try
            End Get
        End Property

    End Class
End Namespace
