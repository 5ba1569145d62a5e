''' <summary>
''' Splits JSON text into tokens one at a time: MoveNext calls GetToken, which reads characters
''' through GetChar and can push lookahead back with UnGetChar onto a stack that GetChar drains
''' before it reads the buffer again. GetChar also advances line and column counters, which
''' SetPosition copies onto each token for error messages. Quoted strings are decoded, including
''' escapes and surrogate pairs, when escaping is enabled. Any other unquoted run becomes true,
''' false, null or otherwise a number token. Every token produced is kept in a list, and Current
''' returns the one at the cursor that MoveNext advances.
''' </summary>
Public Class StringTokenizerOfJson
	Public Enum TokenDef
		eIDENT
		eCOLON
		eSTRING
		eNUMBER
		eTRUE
		eFALSE
		eNULL
		eCOMMA
		eSPACE
		eCRLF
		eEOF
		eBRACKET_L
		eBRACKET_R
		eBRACE_L
		eBRACE_R
	End Enum

	Private mTokens As ArrayList
	Private mSt As Text.StringBuilder
	Private mIndex As Integer = 0
	''' <summary>
	''' Starts at -1 so the first MoveNext moves the cursor onto token 0.
	''' </summary>
	Private mTokenIndex As Integer = -1
	Private mChar As Char
	''' <summary>
	''' Holds characters returned by UnGetChar; GetChar pops from here before it reads mSt.
	''' </summary>
	Private mPushBack As Stack
	''' <summary>
	''' Lines count from 1; the column is 0 at the start of each line and is incremented before a
	''' character is returned.
	''' </summary>
	Private mLineCount As Integer = 1
	Private mColumnCount As Integer = 0
	Private mSkipSpace As Boolean = True
	Private mSkipComment As Boolean = True
	Private mAnyString As Hashtable = New Hashtable
	Private mPreviousChar As Char
	''' <summary>
	''' While mStringMemoryFlag is set, GetChar appends every character it returns here and
	''' UnGetChar removes the last one, so the buffer matches what was consumed.
	''' </summary>
	Private mStringMemory As New Text.StringBuilder
	Private mStringMemoryFlag As Boolean
	Private mDoEscape As Boolean

	Public Class Token
		Public Def As TokenDef
		Public Str As String = ""
		Public Type As String = ""
		Public StartPoint As Integer
		Public LineCount As Integer
		Public ColumnCount As Integer
	End Class

	Public Sub New(ByVal vText As String)
		Call Initialize(vText)
		Me.mDoEscape = True
	End Sub

	''' <summary>
	''' With aDoEscape False, a backslash is kept as an ordinary character, so a quote right after
	''' it still closes the string.
	''' </summary>
	Public Sub New(ByVal vText As String, ByVal aDoEscape As Boolean)
		Call Initialize(vText)
		Me.mDoEscape = aDoEscape
	End Sub

	Private Sub Initialize(ByVal vText As String)
		mPushBack = New Stack
		mTokens = New ArrayList
		mSt = New System.Text.StringBuilder(vText)
		mIndex = 0
	End Sub

	Private Function GetToken() As Token
		Dim aWkToken As New Token
		Dim aWkString As New Text.StringBuilder
		Dim aWkPreviousChar1 As Char = ""
		Dim aWkPreviousChar2 As Char = ""

		mChar = GetChar()
		' Because mSkipSpace starts True, spaces, tabs, CR and LF in front of a token are consumed
		' here.
		If mSkipSpace = True Then
			While isWhiteSpace(mChar) = True Or mChar = vbCr Or mChar = vbLf
				mChar = GetChar()
			End While
		End If

		' mIndex is already past the token's first character, so for input `  "a"` StartPoint is 3
		' even though the quote sits at index 2.
		Call SetPosition(aWkToken)

		Dim 前にEscape As Boolean
		If mChar = """" Then
			' Replaces the opening quote so the loop test does not treat it as the closing one.
			mChar = "x" 'dummy
			aWkPreviousChar1 = ""
			aWkPreviousChar2 = ""
			前にEscape = False
			' Ends at an unescaped quote or when GetChar reports end of input with vbNullChar.
			Do Until (mChar = """" AndAlso 前にEscape = False) OrElse mChar = vbNullChar
				前にEscape = False
				aWkPreviousChar2 = aWkPreviousChar1
				aWkPreviousChar1 = mChar
				mChar = GetChar()
				If mChar = "\"c Then '\になったときのアレ
					If mDoEscape Then
						aWkPreviousChar2 = aWkPreviousChar1
						aWkPreviousChar1 = mChar
						mChar = GetChar
						Select Case mChar
							Case "r"c
								aWkString.Append(vbCr)
								Continue Do
							Case "n"c
								aWkString.Append(vbLf)
								Continue Do
							Case "t"c
								aWkString.Append(vbTab)
								Continue Do
							Case "b"c
								aWkString.Append(vbBack)
								Continue Do
							Case "f"c
								aWkString.Append(vbFormFeed)
								Continue Do
							Case "/"c
								aWkString.Append("/")
								Continue Do
							Case "\"c
								aWkString.Append("\")
								Continue Do
							' mChar stays a quote here, so the flag set below keeps the loop test
							' from treating it as the closing quote; the next pass clears it.
							Case """"c
								aWkString.Append("""")
								前にEscape = True
								Continue Do
							Case "u"c
								Dim tWkStr As String = ""
								' Reads up to four hex digits into tWkStr and stops at the first
								' non-hex character, which is left consumed in mChar.
								tWkStr = GetHexString(mChar, aWkPreviousChar1, aWkPreviousChar2)
								Select Case tWkStr.Length
									Case 4
										Dim intNum As Integer = Convert.ToInt32(tWkStr, 16)
										If Char.IsHighSurrogate(Convert.ToChar(intNum)) Then
											'上位サロゲート(D800～DBFF)なので
											'下位サロゲートの方を想定。
											aWkPreviousChar2 = aWkPreviousChar1
											aWkPreviousChar1 = mChar
											mChar = GetChar()
											If mChar = "\"c Then
												aWkPreviousChar2 = aWkPreviousChar1
												aWkPreviousChar1 = mChar
												mChar = GetChar()
												If mChar = "u"c Then
													Dim sb As String = ""
													sb = GetHexString(mChar, aWkPreviousChar1, aWkPreviousChar2)
													If sb.Length = 4 Then
														Dim intNum2 = Convert.ToInt32(sb, 16)
														' ConvertToUtf32 throws ArgumentOutOfRangeException
														' if the second unit is not a low surrogate.
														Dim sc As String = Char.ConvertFromUtf32(Char.ConvertToUtf32(Convert.ToChar(intNum), Convert.ToChar(intNum2)))
														Call aWkString.Append(sc)
														Continue Do
													Else
														aWkString.Append("\" & "u" & tWkStr & "\" & "u" & sb)
														Call UnGetChar(mChar)
														mChar = aWkPreviousChar1
														aWkPreviousChar1 = aWkPreviousChar2
														aWkPreviousChar2 = ""
														Continue Do
													End If
												Else
													Call SetPosition(aWkToken)
													Throw New System.Exception(GetErrorString("上位サロゲート(" & "\" & "u" & tWkStr & ")に続く文字コードが記述されていません。", aWkToken))
												End If
											Else
												Call SetPosition(aWkToken)
												Throw New System.Exception(GetErrorString("上位サロゲート(" & "\" & "u" & tWkStr & ")に続く文字コードが記述されていません。", aWkToken))
											End If
										End If

										' Once the high-surrogate case has returned or thrown, a
										' low surrogate here has no partner, so it is rejected;
										' any other value is a BMP character and is appended as
										' is.
										If Char.IsLowSurrogate(Convert.ToChar(intNum)) Then
											'下位サロゲート(DC00～DFFF)は上位サロゲートがない場合、
											'不正文字となる。通常はイコール「?」
											Call SetPosition(aWkToken)
											Throw New System.Exception(GetErrorString("下位サロゲート(" & "\" & "u" & tWkStr & ")が最初に記述されています。", aWkToken))
										End If

										'BMP内の文字なのでそのまま取り込む
										Dim s As String = Char.ConvertFromUtf32(intNum)
										aWkString.Append(s)
										Continue Do
									Case Else
										aWkString.Append("\" & "u" & tWkStr)
										Call UnGetChar(mChar)
										mChar = aWkPreviousChar1
										aWkPreviousChar1 = aWkPreviousChar2
										aWkPreviousChar2 = ""
										Continue Do
								End Select
							Case Else
								Call SetPosition(aWkToken)
								Throw New System.Exception(GetErrorString("未定義のエスケープ文字を検出しました。(\" & mChar & ")", aWkToken))
						End Select
					Else
						aWkString.Append(mChar)
						Continue Do
					End If
				End If
				' The closing quote ends the loop but is not part of the value.
				If mChar <> """" Then aWkString.Append(mChar)
			Loop
			' Input ran out before the closing quote; the partial text goes into the error
			' message.
			If mChar = vbNullChar Then
				aWkToken.Str = aWkString.ToString
				Throw New System.Exception(GetErrorString("""が閉じられていません。", aWkToken))
			End If
			aWkToken.Def = TokenDef.eSTRING
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = "[" Then
			Call SetPosition(aWkToken)
			aWkString.Append(mChar)
			aWkToken.Def = TokenDef.eBRACKET_L
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = "]" Then
			Call SetPosition(aWkToken)
			aWkString.Append(mChar)
			aWkToken.Def = TokenDef.eBRACKET_R
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = "{" Then
			Call SetPosition(aWkToken)
			aWkString.Append(mChar)
			aWkToken.Def = TokenDef.eBRACE_L
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = "}" Then
			Call SetPosition(aWkToken)
			aWkString.Append(mChar)
			aWkToken.Def = TokenDef.eBRACE_R
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = ":" Then
			Call SetPosition(aWkToken)
			aWkString.Append(mChar)
			aWkToken.Def = TokenDef.eCOLON
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = "," Then
			Call SetPosition(aWkToken)
			aWkString.Append(mChar)
			aWkToken.Def = TokenDef.eCOMMA
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		' Collects a run of spaces and tabs, then pushes back the first other character so the
		' next token starts there.
		If isWhiteSpace(mChar) Then
			Call SetPosition(aWkToken)
			While isWhiteSpace(mChar)
				aWkString.Append(mChar)
				mChar = GetChar()
			End While
			Call UnGetChar(mChar)
			aWkToken.Def = TokenDef.eSPACE
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = vbCr Then
			Call SetTokenOfCr(aWkToken)
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		If mChar = vbLf Then
			Call SetTokenOfLf(aWkToken)
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If
		' MoveNext returns True on every call, so callers detect the end from this eEOF token,
		' which repeats on later calls.
		If mChar = vbNullChar Then
			Call SetPosition(aWkToken)
			aWkToken.Def = TokenDef.eEOF
			aWkToken.Str = aWkString.ToString
			Return aWkToken
		End If

		'クォートなし文字はすべてIdent
		Call SetPosition(aWkToken)
		' An unquoted run stops at a comma, closing bracket or brace, space, tab, line break or
		' end of input; ':' and '{' do not stop it. For "12.5}" the token is "12.5" and "}" is
		' pushed back.
		aWkString.Append(mChar)
		mChar = GetChar()
		While mChar <> "," AndAlso
			mChar <> "}" AndAlso
			mChar <> "]" AndAlso
			mChar <> " " AndAlso
			mChar <> vbTab AndAlso
			mChar <> vbCr AndAlso
			mChar <> vbLf AndAlso
			mChar <> vbNullChar
			aWkString.Append(mChar)
			mChar = GetChar()
		End While
		Call UnGetChar(mChar)

		aWkToken.Str = aWkString.ToString
		' Comparison ignores case, so "TRUE" or "Null" are recognised too.
		If aWkToken.Str.ToLower = "true" Then
			aWkToken.Def = TokenDef.eTRUE
		ElseIf aWkToken.Str.ToLower = "false" Then
			aWkToken.Def = TokenDef.eFALSE
		ElseIf aWkToken.Str.ToLower = "null" Then
			aWkToken.Def = TokenDef.eNULL
		Else
			aWkToken.Def = TokenDef.eNUMBER
		End If
		Return aWkToken
	End Function

	''' <summary>
	''' The parameter named mChar hides the field, but callers pass the field ByRef, so the last
	''' character read ends up in it.
	''' </summary>
	Private Function GetHexString(ByRef mChar As String, ByRef WkPreviousChar1 As String, ByRef WkPreviousChar2 As String) As String
		Dim tWkStr As String = ""
		For i = 1 To 4
			WkPreviousChar2 = WkPreviousChar1
			WkPreviousChar1 = mChar
			mChar = GetChar()
			If (mChar >= "0" And mChar <= "9") _
				 Or (mChar >= "a" And mChar <= "f") _
				 Or (mChar >= "A" And mChar <= "F") Then
				tWkStr += mChar
			Else
				Exit For
			End If
		Next
		Return tWkStr
	End Function

	Public Sub ClearStringMemory()
		mStringMemory = Nothing
		mStringMemory = New Text.StringBuilder
	End Sub

	''' <summary>
	''' CR starts a new line and an LF right after CR does not count again: for "a\r\nb" the line
	''' goes from 1 to 2 at CR and stays 2. Pushed-back characters do not move the counters a second
	''' time.
	''' </summary>
	Private Function GetChar() As Char
		If mPushBack.Count = 0 Then
			If mSt.Length > mIndex Then
				Dim Wk As String = mSt(mIndex)
				mIndex += 1
				mColumnCount += 1
				If Wk = vbCr Then
					mLineCount += 1
					mColumnCount = 0
				End If
				If Wk = vbLf And mPreviousChar <> vbCr Then
					mLineCount += 1
					mColumnCount = 0
				End If
				mPreviousChar = Wk
				If mStringMemoryFlag = True Then
					mStringMemory.Append(Wk)
				End If
				Return Wk
			Else
				mPreviousChar = vbNullChar
				Return vbNullChar
			End If
		Else
			Dim WWk As String = mPushBack.Pop
			mPreviousChar = WWk
			If mStringMemoryFlag = True Then
				mStringMemory.Append(WWk)
			End If
			Return WWk
		End If
	End Function

	''' <summary>
	''' Matches vString case-insensitively at the current position; on a mismatch, everything read
	''' is pushed back and "" is returned.
	''' </summary>
	Private Function GetString(ByVal vString As String) As String
		Dim aWkString As New System.Text.StringBuilder(vString)
		Dim aWkChar As Char

		Dim stb As New System.Text.StringBuilder
		For i As Integer = 0 To aWkString.Length - 1
			aWkChar = GetChar()
			stb.Append(aWkChar)
			If Char.ToUpper(aWkChar) <> Char.ToUpper(aWkString.Chars(i)) Then
				UnGetString(stb.ToString)
				Return ""
			End If
		Next
		Return stb.ToString
	End Function

	Private Sub UnGetChar(ByVal vChar As Char)
		Call mPushBack.Push(vChar)
		If mStringMemoryFlag = True Then
			Call mStringMemory.Remove(mStringMemory.Length - 1, 1)
		End If
	End Sub

	Private Sub UnGetString(ByVal vString As String)
		Dim aWkString As New System.Text.StringBuilder(vString)
		' Pushes in reverse order so the stack pops the characters back in their original order.
		For i As Integer = aWkString.Length - 1 To 0 Step -1
			Call UnGetChar(aWkString.Chars(i))
		Next
	End Sub

	''' <summary>
	''' A CR alone or a CR followed by LF both give a CR+LF token; a character other than LF is
	''' pushed back.
	''' </summary>
	Private Sub SetTokenOfCr(ByRef vToken As Token)
		Call SetPosition(vToken)
		Dim Wk As Char = GetChar()
		mColumnCount = 0
		If Wk = vbLf Then
			vToken.Str = mChar & Wk
			vToken.Def = TokenDef.eCRLF
		Else
			vToken.Str = mChar & vbLf
			vToken.Def = TokenDef.eCRLF
			Call UnGetChar(Wk)
		End If
	End Sub

	Private Sub SetTokenOfLf(ByRef vToken As Token)
		mColumnCount = 0
		Call SetPosition(vToken)
		'LFのみ(LFは通常ないはず。あっても無視)
		vToken.Str = vbCr & mChar
		vToken.Def = TokenDef.eCRLF
	End Sub

	Private Sub SetPosition(ByRef vToken As Token)
		With vToken
			.StartPoint = mIndex
			.LineCount = mLineCount
			.ColumnCount = mColumnCount
		End With
	End Sub

	Private Function isWhiteSpace(ByRef vChar As Char) As Boolean
		If vChar = " " Or vChar = vbTab Then
			Return True
		Else
			Return False
		End If
	End Function

	Private Function isReturn(ByRef vChar As Char) As Boolean
		If vChar = vbLf Or vChar = vbCr Then
			Return True
		Else
			Return False
		End If
	End Function

	Public Function MoveNext() As Boolean
		' A token is read and stored on every call, so the cursor always moves to the newest one.
		mTokens.Add(GetToken())
		If mTokenIndex < mTokens.Count - 1 Then
			mTokenIndex += 1
			Return True
		End If
		Return False
	End Function

	Public ReadOnly Property Current() As Token
		Get
			' Before the first MoveNext the index is -1, and ArrayList.Item throws
			' ArgumentOutOfRangeException.
			Return CType(mTokens.Item(mTokenIndex), Token)
		End Get
	End Property

	Private Function GetErrorString(ByVal vMeassage As String, ByRef vToken As Token) As String
		Dim aSrc As String
		' Caps the quoted source at 200 characters to keep long string values out of the message.
		If vToken.Str.Length > 200 Then
			aSrc = Left(vToken.Str, 200)
		Else
			aSrc = vToken.Str
		End If
		Return "文法エラー:" & vMeassage & "対象:" & aSrc & " 行:" & vToken.LineCount & " 列:" & vToken.ColumnCount
	End Function

End Class
