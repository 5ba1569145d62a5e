' Two macro commands report on the signatures placed on one DocuWorks page: one returns how many
' there are, and the other copies the details of a chosen signature into a user-data thread. Both
' check the argument count by the "#page" form, let DwMacroClass.PageCommon resolve the page, and
' then read lSignaturePage.Signatures. The info command always writes an "Info" child thread, and
' adds a "StampInfo" or "PkiInfo" child only for stamp or PKI signature types. DocuWorks errors go
' to DocuWorksExceptionProc; other errors inside the Try become AppException with the macro name.
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksAPI

''' <summary>
''' 署名数取得
''' </summary>
Public Class MacroMethod_DwSignatureCount
	Inherits BaseMacroMethodClass

	Dim mMacroClass As DwMacroClass

	''' <summary>
	''' インスタンスの生成
	''' </summary>
	''' <param name="aMacroClass">マクロクラス</param>
	''' <param name="aMacroName">マクロクラスに登録されたマクロ名</param>
	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' 指定されたページの署名数
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>署名数</returns>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lDocX As String = ""
		Dim lPageX As Integer = 0
		Dim lSignaturePage As DocuWorksPage = Nothing
		Dim lDocumentX As Integer = 0

		'引数の数をチェック
		If aArg(0).ToLower = "#page" Then
			If aArg.Count <> 3 Then
				Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は3個指定してください。")
			End If
		Else
			If aArg.Count <> 1 Then
				Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は1個指定してください。")
			End If
		End If

		mMacroClass.PageCommon(aArg, lDocX, lPageX, lSignaturePage, lDocumentX, 2)

		Dim result As String
		Try
			' The count is returned as text, for example "0" for an unsigned page, or "" after a
			' handled DocuWorks error.
			result = lSignaturePage.Signatures.Count.ToString()
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			result = ""
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try

		Return result
	End Function

End Class

''' <summary>
''' 署名情報取得
''' </summary>
Public Class MacroMethod_DwSignatureInfo
	Inherits BaseMacroMethodClass

	Private mMacroClass As DwMacroClass

	''' <summary>
	''' インスタンスの生成
	''' </summary>
	''' <param name="aMacroClass">マクロクラス</param>
	''' <param name="aMacroName">マクロクラスに登録されたマクロ名</param>
	Public Sub New(aMacroClass As DwMacroClass, aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' 指定されたページに署名されている署名の情報を#userdataスレッドに作成します。
	''' </summary>
	''' <param name="aArg">引数</param>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lDocX As String = ""
		Dim lPageX As Integer = 0
		Dim lSignaturePage As DocuWorksPage = Nothing
		Dim lDocumentX As Integer = 0

		'引数の数をチェック
		If aArg(0).ToLower = "#page" Then
			' Two more arguments than the count macro: the signature number and the output thread
			' name.
			If aArg.Count <> 5 Then
				Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は5個指定してください。")
			End If
		Else
			If aArg.Count <> 3 Then
				Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は3個指定してください。")
			End If
		End If

		mMacroClass.PageCommon(aArg, lDocX, lPageX, lSignaturePage, lDocumentX, 2)
		' lDocumentX, left by PageCommon, is used as the index of the first argument after page
		' selection, and the thread name is read from the next index.
		Dim lSignatureNo = aArg(lDocumentX)
		Dim lOutDataThreadName = aArg(lDocumentX + 1)

		Dim lSignatureNoX = 0
		' Uses And, so both sides are evaluated. A non-numeric text leaves lSignatureNoX at 0,
		' which also fails the range test. For example, "abc" and "0" are rejected and "2" passes.
		If Not (Integer.TryParse(lSignatureNo, lSignatureNoX) And 1 <= lSignatureNoX) Then
			Throw New AppException($"{mMacroName}マクロの引数の署名Noは1以上の数値を指定してください。 ""{lSignatureNo}""")
		End If

		Try
			Dim lDoc = mMacroClass.AppMacro.DataManager.GetDocuWorks().Documents(lDocX)
			' Numbers from 1 up to Count are accepted and passed unchanged as the collection
			' index; with 2 signatures, 3 is rejected. The AppException thrown here is caught by
			' the generic handler below and rethrown with the macro-name prefix.
			If lSignaturePage.Signatures.Count < lSignatureNoX Then
				Throw New AppException($"指定された署名Noは存在しません。 ""{lSignatureNoX}""")
			End If
			Dim lSignature As DocuWorksSignature = lSignaturePage.Signatures(lSignatureNoX)
			' Turns a byte array into uppercase hex, two digits per byte, so {&H0A, &HFF} becomes
			' "0AFF". It is used only for the signer certificate.
			Dim BinaryToHexConverter As Func(Of Byte(), String) =
				Function(bytes As Byte())
					Dim sb As New System.Text.StringBuilder()
					For Each b As Byte In bytes
						sb.Append(b.ToString("X2"))
					Next
					Return sb.ToString()
				End Function
			' Creates the output thread named by the caller, with an "Info" child that holds the
			' fields common to every signature type under fixed data names.
			Dim lData = mMacroClass.AppMacro.UserData.CreateThread(lOutDataThreadName)
			Dim lDataInfo = lData.CreateThread("Info")
			lDataInfo.AddData(lSignature.Info.SignatureType.Ja, "SignatureType")
			lDataInfo.AddData(lSignature.Info.Page.Ja, "Page")
			lDataInfo.AddData(lSignature.Info.HorPos.Ja, "HorPos")
			lDataInfo.AddData(lSignature.Info.VerPos.Ja, "VerPos")
			lDataInfo.AddData(lSignature.Info.Width.Ja, "Width")
			lDataInfo.AddData(lSignature.Info.Height.Ja, "Height")
			lDataInfo.AddData(lSignature.Info.SignedTime.Ja, "SignedTime")
			' Stamp signatures get a "StampInfo" thread and both PKI variants share "PkiInfo". Any
			' other type gets only "Info". The status message fields are plain strings and are
			' stored as they are.
			Select Case lSignature.Info.SignatureType.Value
				Case XDW_SIGNATURE.XDW_SIGNATURE_STAMP
					Dim lStampInfo = lData.CreateThread("StampInfo")
					lStampInfo.AddData(lSignature.StampInfo.StampName.Ja, "StampName")
					lStampInfo.AddData(lSignature.StampInfo.OwnerName.Ja, "OwnerName")
					lStampInfo.AddData(lSignature.StampInfo.ValidDate.Ja, "ValidDate")
					lStampInfo.AddData(lSignature.StampInfo.Remarks.Ja, "Remarks")
					lStampInfo.AddData(lSignature.StampInfo.DocVerificationStatus.Ja, "DocVerificationStatus")
					lStampInfo.AddData(lSignature.StampInfo.DocVerificationStatusMessage, "DocVerificationStatusMessage")
					lStampInfo.AddData(lSignature.StampInfo.StampVerificationStatus.Ja, "StampVerificationStatus")
					lStampInfo.AddData(lSignature.StampInfo.StampVerificationStatusMessage, "StampVerificationStatusMessage")
				Case XDW_SIGNATURE.XDW_SIGNATURE_PKI, XDW_SIGNATURE.XDW_SIGNATURE_PKI_SHA256
					Dim lPkiInfo = lData.CreateThread("PkiInfo")
					lPkiInfo.AddData(lSignature.PkiInfo.Module.Ja, "Module")
					lPkiInfo.AddData(lSignature.PkiInfo.SubjectDN.Ja, "SubjectDN")
					lPkiInfo.AddData(lSignature.PkiInfo.Subject.Ja, "Subject")
					lPkiInfo.AddData(lSignature.PkiInfo.IssuerDN.Ja, "IssuerDN")
					lPkiInfo.AddData(lSignature.PkiInfo.Issuer.Ja, "Issuer")
					lPkiInfo.AddData(lSignature.PkiInfo.NotBefore.Ja, "NotBefore")
					lPkiInfo.AddData(lSignature.PkiInfo.NotAfter.Ja, "NotAfter")
					lPkiInfo.AddData(lSignature.PkiInfo.Serial.Ja, "Serial")
					lPkiInfo.AddData(BinaryToHexConverter(lSignature.PkiInfo.SignerCert), "SignerCert")
					lPkiInfo.AddData(lSignature.PkiInfo.Remarks.Ja, "Remarks")
					lPkiInfo.AddData(lSignature.PkiInfo.SigningTime.Ja, "SigningTime")
					lPkiInfo.AddData(lSignature.PkiInfo.DocVerificationStatus.Ja, "DocVerificationStatus")
					lPkiInfo.AddData(lSignature.PkiInfo.DocVerificationStatusMessage, "DocVerificationStatusMessage")
					lPkiInfo.AddData(lSignature.PkiInfo.CertVerificationType.Ja, "CertVerificationType")
					lPkiInfo.AddData(lSignature.PkiInfo.CertVerificationTypeMessage, "CertVerificationTypeMessage")
					lPkiInfo.AddData(lSignature.PkiInfo.CertVerificationStatus.Ja, "CertVerificationStatus")
					lPkiInfo.AddData(lSignature.PkiInfo.CertVerificationStatusMessage, "CertVerificationStatusMessage")
			End Select
			lData = Nothing
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try

		' Always returns an empty string; the result is delivered only through the user-data
		' thread.
		Return ""
	End Function

End Class
