' Carries an error message together with optional context (title, macro name, processing name,
' DocuWorks API message and detail) and records which class and method created it. Callers set the
' context properties after construction. They then call CreateMessage to get a single line, with
' the non-empty parts separated by spaces and the detail after a tab.
Imports System.Text.RegularExpressions

Public Class AppException
	Inherits Exception

	Private mTitleMessage As String = ""
	Private mDetailMessage As String = ""
	Private mMacroName As String = ""
	Private mProcName As String = ""
	Private mDwApi As String = ""
	Private mCallerClassName As String = ""
	Private mCallerMethodName As String = ""

	Public Property TitleMessage As String
		Get
			Return mTitleMessage
		End Get
		Set(value As String)
			mTitleMessage = value
		End Set
	End Property

	Public Sub New(message As String)
		MyBase.New(message)
		Dim stackTrace As New StackTrace()
		' Frame 0 is this constructor, so frame 1 is the method that executed New AppException.
		' Its reflected type and method name later become the location part of CreateMessage.
		mCallerClassName = stackTrace.GetFrame(1).GetMethod().ReflectedType.Name
		mCallerMethodName = stackTrace.GetFrame(1).GetMethod().Name
	End Sub

	Public Property DwApi As String
		Get
			Return mDwApi
		End Get
		Set(value As String)
			mDwApi = value
		End Set
	End Property

	Public Property DetailMessage As String
		Get
			Return mDetailMessage
		End Get
		Set(value As String)
			mDetailMessage = value
		End Set
	End Property

	Public Property MacroName As String
		Get
			Return mMacroName
		End Get
		Set(value As String)
			mMacroName = value
		End Set
	End Property

	Public Property ProcName As String
		Get
			Return mProcName
		End Get
		Set(value As String)
			' Only the first non-empty assignment is kept and later sets are ignored, so the first
			' processing name given wins even if outer handlers set it again.
			If mProcName = "" Then
				mProcName = value
			End If
		End Set
	End Property

	Public Function CreateMessage() As String
		Dim result As String = ""
		Dim parts(1) As String
		parts(0) = result
		parts(1) = mTitleMessage
		' Each step joins the running text and the next part with a space and then trims, so empty
		' parts leave no stray spaces. With no title and Message "X", {"", ""} gives "" and {"",
		' "X"} gives "X".
		result = Trim(Join(parts, " "))
		parts(0) = result
		parts(1) = Message
		result = Trim(Join(parts, " "))
		parts(0) = result
		parts(1) = mMacroName
		If mMacroName <> "" Then
			parts(1) = "マクロ[" & mMacroName & "]"
		End If
		result = Trim(Join(parts, " "))
		parts(0) = result
		parts(1) = mProcName
		If mProcName <> "" Then
			parts(1) = "処理名[" & mProcName & "]"
		End If
		result = Trim(Join(parts, " "))
		parts(0) = result
		parts(1) = mDwApi
		If mDwApi <> "" Then
			parts(1) = "DocuWorksAPIのエラーメッセージ[" & mDwApi & "]"
		End If
		result = Trim(Join(parts, " "))
		parts(0) = result
		parts(1) = "発生場所[" & mCallerClassName & "." & mCallerMethodName & "]"
		result = Trim(Join(parts, " "))
		parts(0) = result
		parts(1) = mDetailMessage
		' The detail is separated by a tab, and the regex strips a lone leading or trailing tab,
		' so an empty detail leaves no trailing tab.
		result = Regex.Replace(Join(parts, vbTab), "^\t|\t$", "")
		Return result
	End Function
End Class
