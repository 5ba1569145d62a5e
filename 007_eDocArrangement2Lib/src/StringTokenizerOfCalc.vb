' Breaks an arithmetic expression into tokens one at a time. GetChar reads from a StringBuilder
' copy of the text at Index, takes any pushed-back character first, and returns NUL once the text
' is used up. GetToken skips whitespace and classifies what follows as a number, bracket, period,
' operator, word or end of input. MoveNext appends each new token to a list and moves TokenIndex,
' which Current reads. Reset and ClearToken let a caller rewind over that list or drop tokens
' after a point.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections

Public Class StringTokenizerOfCalc
	Public Class Token
		Public def As TokenDef
		Public str As String = ""
		Public [type] As String = ""
	End Class

	Enum TokenDef
		eNUMBER = 0
		eSOPEN = 1
		eSCLOSE = 2
		ePERIOD = 3
		ePLUS = 4
		eMINUS = 5
		eMULT = 6
		eDIV = 7
		eOTHER = 8
		eEOF = 9
	End Enum

	Private mWordData As DataClass
	Private mTokens As ArrayList
	Private mSt As StringBuilder
	Private mIndex As Integer
	Private mTokenIndex As Integer = -1
	Private mChar As Char
	Private mPushBack As Stack = New Stack()
	Public Property PushBack As Stack
		Get
			Return mPushBack
		End Get
		Set(value As Stack)
			mPushBack = value
		End Set
	End Property

	Public Property WordData As DataClass
		Get
			Return mWordData
		End Get
		Set(value As DataClass)
			mWordData = value
		End Set
	End Property

	Public ReadOnly Property Current As Token
		Get
			Return mTokens(mTokenIndex)
		End Get
	End Property

	Public Property TokenIndex As Integer
		Get
			Return mTokenIndex
		End Get
		Set(value As Integer)
			mTokenIndex = value
		End Set
	End Property

	Public Property Index As Integer
		Get
			Return mIndex
		End Get
		Set(value As Integer)
			mIndex = value
		End Set
	End Property

	Public Sub New(vText As String)
		mTokens = New ArrayList()
		mSt = New StringBuilder(vText)
		mIndex = 0
		CreateWordData()
	End Sub

	''' <summary>
	''' Thread "Def" pairs each TokenDef value with its name, and "Str" is filled by copying every
	''' key of "Def" with that key's DataValue.
	''' </summary>
	Private Sub CreateWordData()
		mWordData = New DataClass
		With mWordData
			'     番号　列　配列     戻り値
			With .CreateThread("Def")
				.AddData(TokenDef.eNUMBER, "NUMBER")
				.AddData(TokenDef.eSOPEN, "SOPEN")
				.AddData(TokenDef.eSCLOSE, "SCLOSE")
				.AddData(TokenDef.ePERIOD, "PERIOD")
				.AddData(TokenDef.ePLUS, "PLUS")
				.AddData(TokenDef.eMINUS, "MINUS")
				.AddData(TokenDef.eMULT, "MULT")
				.AddData(TokenDef.eDIV, "DIV")
				.AddData(TokenDef.eOTHER, "OTHER")
				.AddData(TokenDef.eEOF, "EOF")
			End With
			' パターン名　列　配列　戻り値配列
			With .CreateThread("Str")
				For Each wPattern As String In mWordData.Thread("Def").Key
					.AddData(wPattern, mWordData.Thread("Def").DataValue(wPattern))
				Next
			End With
		End With
	End Sub

	' 一文字取得
	Private Function GetChar() As Char
		If mPushBack.Count = 0 Then
			If mSt.Length > mIndex Then
				Dim wStr As String = mSt(mIndex)
				mIndex += 1
				Return wStr
			Else
				' NUL stands for end of input. Reading past the end keeps returning it, so
				' GetToken yields eEOF again on each later call.
				Return ChrW(0)
			End If
		Else
			Return CStr(mPushBack.Pop())
		End If
	End Function

	Private Sub UnGetChar(vChar As Char)
		mPushBack.Push(vChar)
	End Sub

	' 単語取得
	Private Function GetToken() As Token
		Dim wToken As Token = New Token()

		mChar = GetChar()
		While isWhiteSpace(mChar)
			mChar = GetChar()
		End While

		If isDigit(mChar) Then
			' Digits and dots are gathered together, so 12.5+3 gives 12.5 and 1.2.3 is also one
			' number. The character that ended the run is pushed back for the next call.
			Do While isDigit(mChar) Or mChar = "." ' (数値)
				wToken.str += CStr(mChar)
				mChar = GetChar()
			Loop
			UnGetChar(mChar)
			wToken.def = TokenDef.eNUMBER
			Return wToken
		ElseIf mChar = "." Then							' .
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.ePERIOD
			Return wToken
		ElseIf mChar = "(" Then							' (
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.eSOPEN
			Return wToken
		ElseIf mChar = ")" Then							' )
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.eSCLOSE
			Return wToken
		ElseIf mChar = "+" Then							' +
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.ePLUS
			Return wToken
		ElseIf mChar = "-" Then							' -
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.eMINUS
			Return wToken
		ElseIf mChar = "*" Then							' *
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.eMULT
			Return wToken
		ElseIf mChar = "/" Then							' /
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.eDIV
			Return wToken
		ElseIf isAlpha(mChar) Or isKanji(mChar) Or isSign(mChar) Then
			Do While isAlpha(mChar) Or isKanji(mChar) Or isSign(mChar)
				wToken.str += CStr(mChar)
				mChar = GetChar()
			Loop
			UnGetChar(mChar)
			wToken.def = TokenDef.eOTHER
			Return wToken
		ElseIf mChar = vbNullChar Then
			wToken.def = TokenDef.eEOF
			Return wToken
		Else
			wToken.str += CStr(mChar)
			wToken.def = TokenDef.eOTHER
			Return wToken
		End If

		Return wToken
	End Function

	Private Function isWhiteSpace(vChar As Char) As Boolean
		If vChar = " " Or vChar = vbTab Or vChar = vbLf Or vChar = vbCr Then
			Return True
		Else
			Return False
		End If
	End Function

	Private Function isAlpha(vChar As Char) As Boolean
		Return Regex.Match(CStr(vChar), "[A-Za-z]").Success
	End Function

	Private Function isSign(vChar As Char) As Boolean
		' Operator, bracket and period characters are excluded so they remain separate tokens. All
		' other ASCII punctuation counts as a sign.
		If Regex.Match(vChar, "[()+\-*/.]").Success Then
			Return False
		Else
			Return Regex.Match(vChar, "[!-/:-@\[-`{-~]").Success
		End If
	End Function

	Private Function isKanji(vChar As Char) As Boolean
		Return CommonLibClass.IsKanji(vChar)
	End Function

	Private Function isDigit(vChar As Char) As Boolean
		Return Regex.Match(vChar, "[0-9]").Success
	End Function

	''' <summary>
	''' Each call reads one more token from the input and appends it, while TokenIndex moves on by
	''' only one. After Reset, Current therefore steps through the stored tokens from the start as
	''' new ones pile up at the end. End of input shows as Current.def being eEOF; the result stays
	''' True unless TokenIndex was set at or past the list's end.
	''' </summary>
	Public Function MoveNext() As Boolean
		Dim wToken As Token = GetToken()

		mTokens.Add(wToken)
		If mTokenIndex < mTokens.Count - 1 Then
			mTokenIndex += 1
			Return True
		End If

		Return False
	End Function

	Public Sub Reset()
		mTokenIndex = -1
	End Sub

	''' <summary>
	''' Keeps tokens 0 to vIndex and removes the rest, so five tokens with vIndex 1 leaves two.
	''' TokenIndex and the read position are left unchanged.
	''' </summary>
	Public Sub ClearToken(vIndex As Integer)
		Dim wCount As Integer = mTokens.Count

		If mTokens.Count > vIndex + 1 Then
			mTokens.RemoveRange(vIndex + 1, wCount - (vIndex + 1))
		End If
	End Sub
End Class
