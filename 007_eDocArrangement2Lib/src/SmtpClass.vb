Imports MailKit.Security
Imports MimeKit

''' <summary>
''' SMTP でメール（SmtpMailMessageClass）を送信する。
''' </summary>
Public Class SmtpClass

    Public Enum SmtpSecureType
        None
        ''' <summary>STARTTLS（ポート 587 等）</summary>
        StartTLS
        ''' <summary>SMTP over TLS/SSL（ポート 465）</summary>
        SmtpOverTLS
    End Enum

    Public Enum SmtpAuthMethod
        None
        Login
        CramMd5
    End Enum

    Public Property SmtpServer As String = ""
    Public Property Port As Integer = 25
    Public Property SecureType As SmtpSecureType = SmtpSecureType.None
    Public Property AuthMethod As SmtpAuthMethod = SmtpAuthMethod.None
    Public Property UserName As String = ""
    Public Property Password As String = ""
    ''' <summary>証明書のホスト名を確認しない</summary>
    Public Property NoCheckCertificateHostName As Boolean = False
    ''' <summary>ミリ秒</summary>
    Public Property SendTimeout As Integer = 100000
    ''' <summary>ミリ秒</summary>
    Public Property ReceiveTimeout As Integer = 100000

    Public Sub Send(ByVal aMail As SmtpMailMessageClass)
        Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(aMail.CharSet)
        Dim message As New MimeMessage
        message.From.Add(MailboxAddress.Parse(aMail.From))
        For Each address As String In aMail.To
            message.To.Add(MailboxAddress.Parse(address))
        Next
        For Each address As String In aMail.CC
            message.Cc.Add(MailboxAddress.Parse(address))
        Next
        For Each address As String In aMail.BCC
            message.Bcc.Add(MailboxAddress.Parse(address))
        Next
        message.Headers.Replace(HeaderId.Subject, encoding, If(aMail.Subject, ""))

        Dim text As New TextPart("plain")
        text.SetText(encoding, If(aMail.Body, ""))
        Dim streams As New List(Of System.IO.Stream)
        Try
            If aMail.Attachments.Count = 0 Then
                message.Body = text
            Else
                Dim mixed As New Multipart("mixed") From {text}
                For Each fileName As String In aMail.Attachments
                    Dim stream As System.IO.Stream = System.IO.File.OpenRead(fileName)
                    streams.Add(stream)
                    mixed.Add(New MimePart(MimeTypes.GetMimeType(fileName)) With {
                        .Content = New MimeContent(stream),
                        .ContentDisposition = New ContentDisposition(ContentDisposition.Attachment),
                        .ContentTransferEncoding = ContentEncoding.Base64,
                        .FileName = System.IO.Path.GetFileName(fileName)})
                Next
                message.Body = mixed
            End If

            Using client As New MailKit.Net.Smtp.SmtpClient
                client.Timeout = Math.Max(SendTimeout, ReceiveTimeout)
                If NoCheckCertificateHostName Then
                    client.ServerCertificateValidationCallback =
                        Function(sender, certificate, chain, errors) (errors And Not Net.Security.SslPolicyErrors.RemoteCertificateNameMismatch) = Net.Security.SslPolicyErrors.None
                End If
                Dim options As SecureSocketOptions = SecureSocketOptions.None
                If SecureType = SmtpSecureType.StartTLS Then
                    options = SecureSocketOptions.StartTls
                ElseIf SecureType = SmtpSecureType.SmtpOverTLS Then
                    options = SecureSocketOptions.SslOnConnect
                End If
                client.Connect(SmtpServer, Port, options)
                Dim credential As New Net.NetworkCredential(UserName, Password)
                If AuthMethod = SmtpAuthMethod.CramMd5 Then
                    client.Authenticate(New SaslMechanismCramMd5(credential))
                ElseIf AuthMethod = SmtpAuthMethod.Login Then
                    client.Authenticate(New SaslMechanismLogin(credential))
                End If
                client.Send(message)
                client.Disconnect(True)
            End Using
        Finally
            For Each stream As System.IO.Stream In streams
                stream.Dispose()
            Next
        End Try
    End Sub

End Class
