' Three macro commands read, write and remove one user attribute on a single DocuWorks page. Each
' checks the argument count by whether the first argument is "#page", lets DwMacroClass.PageCommon
' resolve the target page into local variables, and then works on that page's UserAttributes by
' key. DocuWorks errors inside the Try go to DocuWorksExceptionProc and yield an empty result.
' Other errors there are rethrown as AppException carrying the macro name.
Imports BelvoRo
Imports BelvoRo.DocuWorks

''' <summary>
''' ページユーザー属性設定
''' </summary>
Public Class MacroMethod_DwSetPageUserAttribute
	Inherits BaseMacroMethodClass

	''' <summary>
	''' Owning macro class, used to resolve the page, write progress messages and handle DocuWorks
	''' errors.
	''' </summary>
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
	''' ページユーザー属性設定
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>ページユーザー属性設定されたXDW文書(FQPN)</returns>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lDocX As String = ""
		Dim lPageX As Integer = 0
		Dim lSetPage As DocuWorksPage = Nothing
		Dim lDocumentX As Integer
		Dim lTargetDocumentFiles As New Dictionary(Of String, Integer)

		'引数の数をチェック
		If aArg(0).ToLower = "#page" Then
			If aArg.Count <> 5 Then
				Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は5個指定してください。")
			End If
			' The dictionary only maps a role to an argument index. For example, a 3-argument call
			' reads the key from index 1 and the value from index 2.
			lTargetDocumentFiles("key") = 3
			lTargetDocumentFiles("value") = 4
		Else
			If aArg.Count <> 3 Then
				Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は3個指定してください。")
			End If
			lTargetDocumentFiles("key") = 1
			lTargetDocumentFiles("value") = 2
		End If

		' PageCommon is relied on to leave the target page in lSetPage, which the Try block uses
		' directly. It runs outside the Try, so its exceptions reach the caller without the
		' macro-name prefix.
		mMacroClass.PageCommon(aArg, lDocX, lPageX, lSetPage, lDocumentX, 2)

		Dim key = aArg(lTargetDocumentFiles("key"))
		Dim value = aArg(lTargetDocumentFiles("value"))

		Try
			' The key and value are passed as given, with no check for empty text.
			lSetPage.UserAttributes(key) = value
			mMacroClass.OutputMessage($"ページユーザー属性({key})を設定しました。")

			Return ""
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try
	End Function

End Class

''' <summary>
''' ページユーザー属性取得
''' </summary>
Public Class MacroMethod_DwGetPageUserAttribute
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
	''' ページユーザー属性取得
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>設定されているページユーザー属性値</returns>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lDocX As String = ""
		Dim lPageX As Integer = 0
		Dim lPage As DocuWorksPage = Nothing
		Dim lDocumentX As Integer
		Dim lTargetDocumentFiles As New Dictionary(Of String, Integer)

		'引数の数をチェック
		If aArg(0).ToLower = "#page" Then
			If aArg.Count <> 4 Then
				Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は4個指定してください。")
			End If
			lTargetDocumentFiles("key") = 3
		Else
			If aArg.Count <> 2 Then
				Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は2個指定してください。")
			End If
			lTargetDocumentFiles("key") = 1
		End If

		mMacroClass.PageCommon(aArg, lDocX, lPageX, lPage, lDocumentX, 2)

		Dim key = aArg(lTargetDocumentFiles("key"))

		Try
			Dim result = ""
			' A missing key yields an empty string, so the caller cannot tell an absent attribute
			' from one set to empty text.
			If lPage.UserAttributes.ContainsKey(key) Then
				result = lPage.UserAttributes(key)
			End If
			mMacroClass.OutputMessage($"ページユーザー属性({key})を取得しました。")

			Return result
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try
	End Function

End Class

''' <summary>
''' ページユーザー属性削除
''' </summary>
Public Class MacroMethod_DwDeletePageUserAttribute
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
	''' ページユーザー属性削除
	''' </summary>
	''' <param name="aArg">引数</param>
	''' <returns>ページユーザー属性削除されたXDW文書(FQPN)</returns>
	Public Overrides Function Method(aArg As List(Of String)) As String
		Dim lDocX As String = ""
		Dim lPageX As Integer = 0
		Dim lSetPage As DocuWorksPage = Nothing
		Dim lDocumentX As Integer
		Dim lTargetDocumentFiles As New Dictionary(Of String, Integer)

		'引数の数をチェック
		If aArg(0).ToLower = "#page" Then
			If aArg.Count <> 4 Then
				Throw New AppException($"#Pageを指定した場合は{mMacroName}マクロの引数は4個指定してください。")
			End If
			lTargetDocumentFiles("key") = 3
		Else
			If aArg.Count <> 2 Then
				Throw New AppException($"#Pageを省略した場合は{mMacroName}マクロの引数は2個指定してください。")
			End If
			lTargetDocumentFiles("key") = 1
		End If

		mMacroClass.PageCommon(aArg, lDocX, lPageX, lSetPage, lDocumentX, 2)

		Dim key = aArg(lTargetDocumentFiles("key"))

		Try
			' Deleting an absent key is not an error, and the confirmation message is written
			' either way.
			If lSetPage.UserAttributes.ContainsKey(key) Then
				lSetPage.UserAttributes.Remove(key)
			End If
			mMacroClass.OutputMessage($"ページユーザー属性({key})を削除しました。")

			Return ""
		Catch ex As DocuWorksException
			mMacroClass.DocuWorksExceptionProc(ex, "")
			Return ""
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException($"{mMacroName}マクロでエラーが発生しました。 {ex.Message}")
		End Try
	End Function

End Class
