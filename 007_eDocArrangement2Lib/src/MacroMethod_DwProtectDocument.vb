' Applies DocuWorks security to an existing .xdw or .xbd file, taking its settings from a named
' user-data thread. The extension, the file's existence and the thread are checked first. Optional
' thread entries then fill a protection type and a password option object before
' DocuWorks.ProtectDocument is called on the file in place.
Imports System.IO
Imports BelvoRo
Imports BelvoRo.DocuWorks
Imports BelvoRo.DocuWorksAPI

''' <summary>
''' セキュリティ設定
''' </summary>
Public Class MacroMethod_DwProtectDocument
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
	''' XDW文書にセキュリティを設定します
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>パスワードを設定されたXDW文書(FQPN)</returns>
	Public Overrides Function Method(aArg As List(Of String)) As String
		'引数の数をチェック
		If aArg.Count <> 2 Then
			Throw New AppException($"{mMacroName}マクロの引数は2個指定してください。")
		End If
		Dim lDocumentFileName = aArg(0)
		Dim lOptionName = aArg(1)

		Dim lExt = Path.GetExtension(lDocumentFileName).ToLower
		' The extension check ignores case, so "A.XBD" passes.
		If lExt <> ".xdw" AndAlso lExt <> ".xbd" Then
			Throw New AppException($"{mMacroName}マクロの引数で指定されたファイル ""{lDocumentFileName}"" はXDW文書ファイルではありません。")
		End If
		If Not File.Exists(lDocumentFileName) Then
			Throw New AppException($"{mMacroName}マクロの引数で指定された文書ファイル ""{lDocumentFileName}"" が存在しません。")
		End If
		If Not mMacroClass.AppMacro.UserData.Exists(lOptionName) Then
			Throw New AppException($"{mMacroName}マクロの引数(オプション格納用ユーザーデータ名)で指定されたユーザーデータ""{lOptionName}""が存在しません。")
		End If

		Try
			Dim lOptionDataClass As DataClass = mMacroClass.AppMacro.UserData.Thread(lOptionName)
			Dim lProtectType As New PropertyProtectType
			Dim lOption As New XDW_SECURITY_OPTION_PSWD
			' Each entry is optional; a missing entry leaves the value as New created it.
			If lOptionDataClass.Exists("ProtectType") Then
				lProtectType.Any = lOptionDataClass.DataValue("ProtectType")
			End If

			If lOptionDataClass.Exists("Permission") Then
				lOption.Permission.Any = lOptionDataClass.DataValue("Permission")
			End If
			If lOptionDataClass.Exists("OpenPassword") Then
				' The entry holds the path of a file, not the password itself. The file's content
				' is decrypted by CryptString.DecryptFileToString and used as the password.
				Dim lFileName = lOptionDataClass.DataValue("OpenPassword")
				If Not File.Exists(lFileName) Then
					Throw New AppException($"{mMacroName}マクロのオプションに指定されたオープンパスワードファイル ""{lFileName}"" が見つかりません。")
				End If
				lOption.OpenPswd.Value = CryptString.DecryptFileToString(lFileName)
			End If
			If lOptionDataClass.Exists("FullAccessPassword") Then
				Dim lFileName = lOptionDataClass.DataValue("FullAccessPassword")
				If Not File.Exists(lFileName) Then
					Throw New AppException($"{mMacroName}マクロのオプションに指定されたフルアクセスパスワードファイル ""{lFileName}"" が見つかりません。")
				End If
				lOption.FullAccessPswd.Value = CryptString.DecryptFileToString(lFileName)
			End If
			If lOptionDataClass.Exists("Comment") Then
				lOption.Comment.Value = lOptionDataClass.DataValue("Comment")
			End If
			DocuWorks.ProtectDocument(lDocumentFileName, lProtectType.Value, lOption)
			mMacroClass.OutputMessage($"XDW文書ファイルにセキュリティを設定しました。")
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try
		' Returns an empty string both when security was set and when a DocuWorks error was
		' handled.
		Return ""
	End Function

End Class
