' Sends one mail through a server setting stored in the configuration under Home/MailServerList.
' The arguments are the setting name, To key, From address, CC key, BCC key, subject and body,
' then an optional attachments key and an optional error key. Recipient and attachment lists are
' read from user-data threads, one entry per value. Server options are copied from the setting and
' checked for port and TLS combinations before sending. Any error is rethrown as an AppException
' unless an error key turns send failures into a "False" result.
Imports BelvoRo

''' <summary>
''' SendMailマクロ
''' </summary>
Public Class MacroMethod_SendMail
	Inherits BaseMacroMethodClass

	Private mMacroClass As AppMacroClass

	''' <summary>
	''' Key handed to CryptRc4Class.DecryptString to recover the password stored in the setting's
	''' text field when no password file is used.
	''' </summary>
	Public Const SMTP_PASS As String = "<SMTP_PASSWORD_KEY>"

#Region "コンストラクタ"
	Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub
#End Region

	''' <summary>
	''' マクロの処理を行う
	''' </summary>
	''' <param name="aArg">マクロの入力値</param>
	''' <returns>マクロの出力値</returns>
	''' <remarks></remarks>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		Const ARG_COUNT1 As Integer = 7
		Const ARG_COUNT2 As Integer = 9

		'引数の数はARG_COUNT1以降でなければエラー
		If aArg.Count < ARG_COUNT1 Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個以上指定してください。", mMacroName, ARG_COUNT1))
		End If

		Try
			'メールサーバー設定を取得
			Dim aMailServerName As String = aArg(0)
			' SearchEx finds the server entry whose "Text" value matches the given name. Nothing
			' means there is no such setting.
			Dim aMailSetting As TreeDBClass = mMacroClass.Config.Thread("Home").Thread("MailServerList").SearchEx(aMailServerName, "Text")
			If aMailSetting Is Nothing Then
				Throw New AppException(String.Format("{0}マクロのメールサーバー設定名に指定されたメールサーバー設定({1})が見つかりません。", mMacroName, aMailServerName))
			End If

			'メールメッセージを作成
			Dim aMail As New SmtpMailMessageClass

			'ユーザーデータを取得
			Dim aTo_arg As String = aArg(1)
			Dim aCC_arg As String = aArg(3)
			Dim aBCC_arg As String = aArg(4)

			'送信設定
			With aMail
				'----------------------------------------
				'差出人
				'----------------------------------------
				.From = aArg(2)

				'----------------------------------------
				'件名
				'----------------------------------------
				.Subject = aArg(5)

				'----------------------------------------
				'本文
				'----------------------------------------
				.Body = aArg(6)

				Dim aUserData As DataClass = mMacroClass.UserDataMacro.UserData
				Dim data As DataClass
				Dim key As String

				'----------------------------------------
				'宛先
				'----------------------------------------
				If aUserData.Exists(aTo_arg) = True Then
					data = aUserData.Thread(aTo_arg)
					For Each key In data.Key
						aMail.To.Add(data.DataValue(key))
					Next
					data = Nothing

					'宛先が空ならエラー
					If aMail.To.Count = 0 Then
						Throw New AppException(String.Format("{0}マクロの宛先に指定されたユーザーデータに1つもメールアドレスが設定されていません。", mMacroName))
					End If
				Else
					Throw New AppException(String.Format("{0}マクロの宛先に指定されたユーザーデータが存在しません。ユーザーデータ名=""{1}""", mMacroName, aTo_arg))
				End If

				'----------------------------------------
				'CC
				'----------------------------------------
				If aCC_arg <> "" Then
					If aUserData.Exists(aCC_arg) = True Then
						data = aUserData.Thread(aCC_arg)
						For Each key In data.Key
							aMail.CC.Add(data.DataValue(key))
						Next
						data = Nothing
					Else
						Throw New AppException(String.Format("{0}マクロのCCに指定されたユーザーデータが存在しません。ユーザーデータ名=""{1}""", mMacroName, aCC_arg))
					End If
				End If

				'----------------------------------------
				'BCC
				'----------------------------------------
				If aBCC_arg <> "" Then
					If aUserData.Exists(aBCC_arg) = True Then
						data = aUserData.Thread(aBCC_arg)
						For Each key In data.Key
							aMail.BCC.Add(data.DataValue(key))
						Next
						data = Nothing
					Else
						Throw New AppException(String.Format("{0}マクロのBCCに指定されたユーザーデータが存在しません。ユーザーデータ名=""{1}""", mMacroName, aBCC_arg))
					End If
				End If

				'----------------------------------------
				'添付ファイル
				'----------------------------------------
				If 8 <= aArg.Count Then
					Dim aAttachments_arg As String = aArg(7)
					If aAttachments_arg <> "" Then
						If aUserData.Exists(aAttachments_arg) = True Then
							data = aUserData.Thread(aAttachments_arg)
							For Each key In data.Key
								aMail.Attachments.Add(data.DataValue(key))
							Next
							data = Nothing
						Else
							Throw New AppException(String.Format("{0}マクロの添付ファイルに指定されたユーザーデータのキーが存在しません。キー=""{1}""", mMacroName, aAttachments_arg))
						End If
					End If
				End If
			End With

			'メール
			Dim aSmtp As New SmtpClass
			aSmtp.SendTimeout = 30000
			aSmtp.ReceiveTimeout = 30000

			' Options come from the MailServerType child of the chosen entry. A non-numeric port
			' stops the send before any connection is made.
			With aMailSetting.Thread("MailServerType")
				Dim tryPort As Integer
				If Integer.TryParse(.Thread("txtMailServerSmtpPort").DataValue("Text"), tryPort) Then
					aSmtp.Port = tryPort
				Else
					Throw New AppException(String.Concat("メールサーバー設定(", aMailServerName, ")のポートは数字を入力してください。"))
				End If

				Dim aSecureType As String = .Thread("cboMailServerSecureType").DataValue("SelectedValue")
				' A secure-type value other than STARTTLS or TLS/SSL leaves SmtpClass's own
				' default in place.
				If aSecureType = "STARTTLS" Then
					aSmtp.SecureType = SmtpClass.SmtpSecureType.StartTLS
				ElseIf aSecureType = "TLS/SSL" Then
					aSmtp.SecureType = SmtpClass.SmtpSecureType.SmtpOverTLS
				End If

				' A setting without this checkbox counts as "False", so NoCheckCertificateHostName
				' becomes False.
				Dim aNoCheckCertificateHostName As String = If(.Exists("chkMailServerNoCheckHost"), .Thread("chkMailServerNoCheckHost").DataValue("Checked"), "False")
				aSmtp.NoCheckCertificateHostName = (aNoCheckCertificateHostName = "True")

				aSmtp.SmtpServer = .Thread("txtMailServerSmtpServer").DataValue("Text")

				'認証を行うか判断する処理
				If .Thread("chkMailServerSmtpAuth").DataValue("Checked") = "True" Then

					If .Thread("cboMailServerSmtpAuthMode").DataValue("SelectedValue") = "CramMd5" Then
						aSmtp.AuthMethod = SmtpClass.SmtpAuthMethod.CramMd5
					Else
						aSmtp.AuthMethod = SmtpClass.SmtpAuthMethod.Login
					End If

					aSmtp.UserName = .Thread("txtMailServerSmtpAuthUser").DataValue("Text")
					If .Exists("chkMailServerUseCryptFile") AndAlso .Thread("chkMailServerUseCryptFile").DataValue("Checked") = "True" Then
						Dim aCryptFilePath As String = .Thread("txtMailServerSmtpAuthPasswordFile").DataValue("Text")
						If IO.File.Exists(aCryptFilePath) = False Then
							Throw New Exception(String.Format("パスワードファイル ""{0}"" が見つかりません。", aCryptFilePath))
						End If
						aSmtp.Password = CryptString.DecryptFileToString(aCryptFilePath)
					Else
						aSmtp.Password = CryptRc4Class.DecryptString(.Thread("txtMailServerSmtpAuthPassword").DataValue("Text"), SMTP_PASS)
					End If
				Else
					aSmtp.AuthMethod = SmtpClass.SmtpAuthMethod.None
				End If
			End With

			' Port 465 expects TLS from the start, while 25 and 587 expect STARTTLS, so mismatched
			' pairs are rejected here. Other ports accept either mode.
			If aSmtp.Port = 465 AndAlso aSmtp.SecureType = SmtpClass.SmtpSecureType.StartTLS Then
				Throw New Exception("ポート 465 を指定した時は STARTTLS を指定できません。SMTP over TLS/SSL を指定してください。")
			End If
			If aSmtp.Port = 25 OrElse aSmtp.Port = 587 Then
				If aSmtp.SecureType = SmtpClass.SmtpSecureType.SmtpOverTLS Then
					Throw New Exception("ポート 25 または 587 を指定した時は SMTP over TLS/SSL を指定できません。STARTTLS を指定してください。")
				End If
			End If

			' With exactly nine arguments, a send failure is written as "Message" under the error
			' key and "False" is returned. Validation errors raised earlier still throw.
			If aArg.Count = ARG_COUNT2 Then
				Dim errorOutKey_arg As String = aArg(8)
				If errorOutKey_arg = "" Then
					Throw New AppException(String.Format("{0}マクロのエラー取得用ユーザーデータが空文字です。", mMacroName, aCC_arg))
				End If
				Try
					aSmtp.Send(aMail)
				Catch ex As Exception
					mMacroClass.UserDataMacro.UserData.CreateThread(errorOutKey_arg).AddData(String.Format("{0}マクロでエラー。{1}", mMacroName, ex.Message), "Message")
					Return "False"
				End Try
			Else
				aSmtp.Send(aMail)
			End If

			mMacroClass.OutputMessage("メールを送信しました。")

			Return "True"

		Catch ex As Exception
			' Every failure is rewrapped with the macro's error prefix, including the
			' AppExceptions thrown above.
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。{1}", mMacroName, ex.Message))
		End Try
	End Function

End Class
