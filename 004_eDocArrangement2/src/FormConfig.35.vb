' Drives the mail server page of the configuration form: showing the encrypted password file
' controls or the plain password box, enabling the SMTP authentication controls, choosing a
' password file, and sending a test mail. InitializeControlOnMailServerType fills the two combo
' boxes with key/value pairs, resets every field to its default, and then runs both checkbox
' handlers so that visibility and enabled state match the reset values. The test send builds an
' SmtpMailMessageClass from the test fields and an SmtpClass from the server fields, and rejects a
' clashing port and security choice before sending. Each handler catches its own exceptions and
' reports them through ErrorMessage.
Option Explicit On
Imports System.Collections.Generic
Imports System.IO
Imports eDocArrangement2Lib

#Region "雛形定義:Config"
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses in this class bind to controls such as
    ''' chkMailServerUseCryptFile and btnMailServerRefCryptoFile.
    ''' </summary>
    Friend WithEvents MailServerPanel70 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel71 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerTestFrom As System.Windows.Forms.TextBox
    Friend WithEvents MailServerLabel50 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel68 As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel69 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerTestTo As System.Windows.Forms.TextBox
    Friend WithEvents MailServerLabel49 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel67 As System.Windows.Forms.Panel
    Friend WithEvents MailServerLabel30 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel1 As System.Windows.Forms.Panel
    Friend WithEvents cboMailServerSecureType As System.Windows.Forms.ComboBox
    Friend WithEvents MailServerLabel53 As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel94 As System.Windows.Forms.Panel
    Friend WithEvents txtMailServerSmtpPort As System.Windows.Forms.TextBox
    Friend WithEvents MailServerLabel72 As System.Windows.Forms.Label
    Friend WithEvents chkMailServerNoCheckHost As System.Windows.Forms.CheckBox
    Friend WithEvents btnMailServerRefCryptoFile As System.Windows.Forms.Button
    Friend WithEvents chkMailServerUseCryptFile As System.Windows.Forms.CheckBox
    Friend WithEvents txtMailServerSmtpAuthPasswordFile As System.Windows.Forms.TextBox
    Friend WithEvents MailServerPanel120 As System.Windows.Forms.Panel
    Friend WithEvents lblMailServerSmtpAuthMode As System.Windows.Forms.Label
    Friend WithEvents MailServerPanel122 As System.Windows.Forms.Panel
    Friend WithEvents lblMailServerSmtpAuthPassword As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the file reference button, and is visible only while the encrypted password file
    ''' option is checked.
    ''' </summary>
    Friend WithEvents MailServerPanelRefCryptoFile As System.Windows.Forms.Panel
    Friend WithEvents MailServerPanel121 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Both password boxes are docked Fill in the same place, so showing one and hiding the other
    ''' swaps the input in place. Checked shows the file path box and the browse panel; unchecked
    ''' shows the typed password box.
    ''' </summary>
    Private Sub chkMailServerUseCryptFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMailServerUseCryptFile.CheckedChanged
        Try
            Me.txtMailServerSmtpAuthPassword.Dock = DockStyle.Fill
            Me.txtMailServerSmtpAuthPasswordFile.Dock = DockStyle.Fill
            If Me.chkMailServerUseCryptFile.Checked Then
                Me.MailServerPanelRefCryptoFile.Visible = True
                Me.txtMailServerSmtpAuthPassword.Visible = False
                Me.txtMailServerSmtpAuthPasswordFile.Visible = True
            Else
                Me.MailServerPanelRefCryptoFile.Visible = False
                Me.txtMailServerSmtpAuthPassword.Visible = True
                Me.txtMailServerSmtpAuthPasswordFile.Visible = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a file picker for the encrypted password file. It starts in the folder of the current
    ''' path when that folder exists, and otherwise in the INI file's folder.
    ''' </summary>
    Private Sub btnMailServerRefCryptoFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMailServerRefCryptoFile.Click
        Try
            Dim vInitDirectory As String = ""
            Dim vFileName As String = ""
            '***** ファイルが存在するなら、ファイルのあるフォルダにしたいのでフォルダ名を取り出す
            Dim vPath As String = ""
            ' GetDirectoryName throws on a malformed path. The empty catch leaves vPath as "" so
            ' the INI folder fallback applies, and a bare file name with no folder also falls back
            ' that way.
            Try
                vPath = Path.GetDirectoryName(txtMailServerSmtpAuthPasswordFile.Text)
            Catch ex As Exception

            End Try
            '***** ファイルが存在するなら、ファイルのあるフォルダにしたい
            If vPath <> "" AndAlso Directory.Exists(vPath) Then
                '***** ディレクトリが存在するなら
                vInitDirectory = vPath
            Else
                '***** ファイルが存在しないので、INIファイルのあるフォルダにする
                vInitDirectory = Path.GetDirectoryName(gIni.IniFileName)
            End If
            '***** ファイル名
            If txtMailServerSmtpAuthPasswordFile.Text.Length > 0 Then
                '***** 名前
                vFileName = Path.GetFileName(txtMailServerSmtpAuthPasswordFile.Text)
            Else
                ' With an empty box the picker suggests password.dat. Otherwise it keeps the typed
                ' file name, even when its folder was not found.
                vFileName = "password.dat"
            End If
            '***** ファイルを指定
            AppCommonClass.SelectFile(Me.txtMailServerSmtpAuthPasswordFile, vInitDirectory, vFileName, "DATファイル(*.dat;)|*.dat;")
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' SMTP 認証のチェックを外したら SMTP 認証関連コントロールを使用不可にする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkMailServerSmtpAuth_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMailServerSmtpAuth.CheckedChanged
        ' This only changes Enabled, while chkMailServerUseCryptFile_CheckedChanged only changes
        ' Visible, so both must run to give the page its full state.
        Try
            If Me.chkMailServerSmtpAuth.Checked Then
                Me.txtMailServerSmtpAuthUser.Enabled = True
                Me.txtMailServerSmtpAuthPassword.Enabled = True
                Me.cboMailServerSmtpAuthMode.Enabled = True
                Me.lblMailServerSmtpAuthUser.Enabled = True
                Me.lblMailServerSmtpAuthPassword.Enabled = True
                Me.lblMailServerSmtpAuthMode.Enabled = True
                Me.chkMailServerUseCryptFile.Enabled = True
                Me.txtMailServerSmtpAuthPasswordFile.Enabled = True
                Me.btnMailServerRefCryptoFile.Enabled = True
            Else
                Me.txtMailServerSmtpAuthUser.Enabled = False
                Me.txtMailServerSmtpAuthPassword.Enabled = False
                Me.cboMailServerSmtpAuthMode.Enabled = False
                Me.lblMailServerSmtpAuthUser.Enabled = False
                Me.lblMailServerSmtpAuthPassword.Enabled = False
                Me.lblMailServerSmtpAuthMode.Enabled = False
                Me.chkMailServerUseCryptFile.Enabled = False
                Me.txtMailServerSmtpAuthPasswordFile.Enabled = False
                Me.btnMailServerRefCryptoFile.Enabled = False
            End If

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnMailServerTestSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMailServerTestSend.Click
        Try
            ' Button2 makes No the default, so pressing Enter does not send by accident.
            If MessageBoxEx.Show(Me, "テストメールを送信します。よろしいですか？", _
                            "eDocArrangement2", _
                            MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            Dim vSmtpMailMessage As New SmtpMailMessageClass
            ''***** 差出人
            vSmtpMailMessage.From = Me.txtMailServerTestFrom.Text
            ''***** 件名
            vSmtpMailMessage.Subject = Me.txtMailServerTestSubject.Text
            ''***** 本文
            vSmtpMailMessage.Body = Me.txtMailServerTestBody.Text
            ' Recipients are comma separated and empty pieces are skipped. For example,
            ' "a@x,,b@y," gives two recipients, but spaces are not trimmed, so "a@x, b@y" adds "
            ' b@y" with its leading space.
            Dim vTos As String() = Me.txtMailServerTestTo.Text.Split(","c)
            For Each v As String In vTos
                If v <> "" Then
                    vSmtpMailMessage.To.Add(v)
                End If
            Next

            ' Both timeouts are in milliseconds, so 30000 is 30 seconds.
            Dim vSmtp As New SmtpClass
            '***** サーバータイムアウトは適当に 30 秒にしておく
            vSmtp.SendTimeout = 30000   '送信の時だけであろうか
            '***** クライアントタイムアウトは適当に 30 秒にしておく
            vSmtp.ReceiveTimeout = 30000    '受信の時だけであろうか

            '***** サーバーのIPを指定
            '***** ポートをセット
            Dim vSmtpPort As Integer
            ' A non-numeric port throws here. The outer catch shows the message, and nothing is
            ' sent.
            If Integer.TryParse(Me.txtMailServerSmtpPort.Text, vSmtpPort) = True Then
                vSmtp.Port = vSmtpPort
            Else
                Throw New Exception("ポートは数字を入力してください。")
            End If

            '***** 通信方式は、
            '***** STARTTLS が 587 に相当する
            '***** SMTP over TLS/SSLが 465 に相当する
            '***** ポート 25 は平文である
            If Me.cboMailServerSecureType.SelectedValue = "STARTTLS" Then
                ' SelectedValue holds the combo key, not the display text, so it is matched
                ' against "STARTTLS" and "TLS/SSL". "NONE" matches neither and leaves SecureType
                ' as SmtpClass sets it by default.
                vSmtp.SecureType = SmtpClass.SmtpSecureType.StartTLS
            ElseIf Me.cboMailServerSecureType.SelectedValue = "TLS/SSL" Then
                vSmtp.SecureType = SmtpClass.SmtpSecureType.SmtpOverTLS
            End If

            '***** 証明書のホスト名とチェックしない
            vSmtp.NoCheckCertificateHostName = Me.chkMailServerNoCheckHost.Checked

            '***** SMTPサーバーのドメインを指定
            vSmtp.SmtpServer = Me.txtMailServerSmtpServer.Text

            '***** SMTPサーバーに対する認証方法の指定がある
            If Me.chkMailServerSmtpAuth.Checked Then
                '***** 認証ありのメソッドを指定
                If Me.cboMailServerSmtpAuthMode.SelectedValue = "CramMd5" Then
                    '***** CRAM-MD5
                    vSmtp.AuthMethod = SmtpClass.SmtpAuthMethod.CramMd5
                Else
                    '***** LOGIN
                    vSmtp.AuthMethod = SmtpClass.SmtpAuthMethod.Login
                End If

                '***** ユーザー
                vSmtp.UserName = Me.txtMailServerSmtpAuthUser.Text

                '***** パスワード
                If Me.chkMailServerUseCryptFile.Checked Then
                    ' In file mode the password comes only from decrypting this file, and whatever
                    ' is in the plain password box is ignored.
                    Dim vCryptFilePath As String = Me.txtMailServerSmtpAuthPasswordFile.Text
                    If File.Exists(vCryptFilePath) = False Then
                        Throw New Exception(String.Format("パスワードファイル ""{0}"" が見つかりません。", vCryptFilePath))
                    End If
                    ' The file must exist first, otherwise the explicit exception above reports
                    ' the missing path by name.
                    vSmtp.Password = CryptString.DecryptFileToString(vCryptFilePath)
                Else
                    vSmtp.Password = Me.txtMailServerSmtpAuthPassword.Text
                End If
            Else
                ' With authentication off, the user name and password are never set, even if the
                ' boxes still hold text.
                vSmtp.AuthMethod = SmtpClass.SmtpAuthMethod.None
            End If

            '***** ポートと暗号化の組み合わせに問題があればエラー
            If vSmtp.Port = 465 AndAlso vSmtp.SecureType = SmtpClass.SmtpSecureType.StartTLS Then
                ' Only two fixed clashes are checked. For example, port 465 with STARTTLS throws,
                ' while another port such as 2525 passes with any security type.
                Throw New Exception("ポート 465 を指定した時は STARTTLS を指定できません。SMTP over TLS/SSL を指定してください。")
            End If
            ' Port 25 or 587 combined with SMTP over TLS/SSL throws, while 587 with STARTTLS or
            ' with none goes through.
            If vSmtp.Port = 25 OrElse vSmtp.Port = 587 Then
                If vSmtp.SecureType = SmtpClass.SmtpSecureType.SmtpOverTLS Then
                    Throw New Exception("ポート 25 または 587 を指定した時は SMTP over TLS/SSL を指定できません。STARTTLS を指定してください。")
                End If
            End If

            ' Send runs on the UI thread, so the form waits until the send finishes or a timeout
            ' is reached. A failure skips the success message and goes to ErrorMessage.
            vSmtp.Send(vSmtpMailMessage)

            MessageBoxEx.Show(Me, "テストメールを送信しました。", "eDocArrangement2", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.None, _
                            MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the mail server page to its defaults. The vNode argument is not read here.
    ''' </summary>
    Private Sub InitializeControlOnMailServerType(ByVal vNode As TreeNode)
        ' Each item is a KeyValuePair. With DisplayMember set to Value and ValueMember set to Key,
        ' the user sees labels such as "CRAM-MD5", while SelectedValue returns keys such as
        ' "CramMd5" for btnMailServerTestSend_Click to compare.
        Dim vDataByteAuthModeList As New ArrayList
        With vDataByteAuthModeList
            .Add(New KeyValuePair(Of String, String)("Login", "LOGIN"))
            .Add(New KeyValuePair(Of String, String)("CramMd5", "CRAM-MD5"))
        End With
        With Me.cboMailServerSmtpAuthMode
            .DataSource = vDataByteAuthModeList
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' The default is CRAM-MD5, and LOGIN is the only other choice. The test send treats
            ' any key other than "CramMd5" as LOGIN.
            .SelectedValue = "CramMd5"
        End With

        Dim vDataSecureType As New ArrayList
        With vDataSecureType
            .Add(New KeyValuePair(Of String, String)("NONE", "使用しない"))
            .Add(New KeyValuePair(Of String, String)("STARTTLS", "STARTTLS"))
            .Add(New KeyValuePair(Of String, String)("TLS/SSL", "SMTP over TLS/SSL"))
        End With
        With Me.cboMailServerSecureType
            .DataSource = vDataSecureType
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' The default is no encryption. Together with the default port 587 this passes the
            ' clash checks in the test send.
            .SelectedValue = "NONE"
        End With

        Me.txtMailServerSmtpServer.Text = ""
        ' 587 is entered as text, because the port is parsed from this box only when the test mail
        ' is sent.
        Me.txtMailServerSmtpPort.Text = "587"
        Me.chkMailServerSmtpAuth.Checked = False
        Me.txtMailServerSmtpAuthUser.Text = ""
        Me.txtMailServerSmtpAuthPassword.Text = ""
        Me.txtMailServerSmtpAuthPasswordFile.Text = ""
        Me.chkMailServerUseCryptFile.Checked = False

        Me.txtMailServerTestTo.Text = ""
        Me.txtMailServerTestFrom.Text = ""
        Me.txtMailServerTestSubject.Text = "[eDocArrangement2]テストメール"
        Me.txtMailServerTestBody.Text = "このメールはeDocArrangement2から送信されたテストメールです。"

        Me.chkMailServerNoCheckHost.Checked = False

        '***** イベント発生
        Me.chkMailServerSmtpAuth_CheckedChanged(Nothing, Nothing)
        ' Setting Checked to False above raises no CheckedChanged event if the box was already
        ' unchecked. Both handlers are therefore called directly, with Nothing arguments that they
        ' never read, so the enabled and visible state always matches the reset values.
        Me.chkMailServerUseCryptFile_CheckedChanged(Nothing, Nothing)

    End Sub

End Class
#End Region
