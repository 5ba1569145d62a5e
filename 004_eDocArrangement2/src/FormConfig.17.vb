' Enables DecodeQrPanel15 only while chkDecodeQrSplitMark is ticked, updating it each time that
' box changes.
Option Strict On

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Private Sub chkDecodeQrSplitMark_CheckedChanged(
            sender As Object, e As EventArgs) _
            Handles chkDecodeQrSplitMark.CheckedChanged

        Try
            If chkDecodeQrSplitMark.Checked Then
                Me.DecodeQrPanel15.Enabled = True
            Else
                Me.DecodeQrPanel15.Enabled = False
            End If
        Catch ex As Exception
            ' Exceptions from the toggle go to ErrorMessage instead of escaping the event handler.
            ErrorMessage(ex)
        End Try
    End Sub
End Class
