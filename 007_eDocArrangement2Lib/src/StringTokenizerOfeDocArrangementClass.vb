' Splits the text in a StringBuilder into tokens, producing one token per MoveNext call and
' appending it to a growing list that Current, TokenIndex, Reset and ClearToken work over.
' Characters come from GetChar, which takes the push-back stack first and then the buffer at
' mIndex. Any lookahead that does not match is returned through UnGetChar or UnGetString, so the
' next read sees it again. Words are classified against three lists of dictionaries that callers
' can extend: built-in keywords get their own TokenDef and other listed words become eMACRO.
' Callers set Text, then call MoveNext and read Current.
Imports System.Text

Public Class StringTokenizerOfeDocArrangementClass
    ''' <summary>
    ''' Only the keys matter here and the values are Nothing: a key marks a word as a built-in
    ''' keyword, and GetToken then looks that word up in mDefineWord. The dictionary is Shared, so
    ''' every instance's ReservedWordList(0) is this same object, and a key added through one
    ''' tokenizer affects all of them.
    ''' </summary>
    Private Shared mReservedWord As New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) From
        {
                {"IF", Nothing},
                {"LOOP", Nothing},
                {"L_IDX", Nothing},
                {"LOOP_FILE", Nothing}
        }
    ''' <summary>
    ''' Searched first for every word; it starts with just mReservedWord. The property returns this
    ''' live list, so callers can add dictionaries, and a word found only in an added dictionary
    ''' becomes eMACRO. The Func values are never invoked by this class.
    ''' </summary>
    Private mReservedWordList As List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
    ''' <summary>
    ''' Searched second; a match gives eMACRO whatever EscapeMode is.
    ''' </summary>
    Private mReservedEscapeWordList As List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
    ''' <summary>
    ''' Searched last, and only while EscapeMode is True and the list is not empty; a match gives
    ''' eMACRO, otherwise the word is eIDENT.
    ''' </summary>
    Private mReservedWordListWhenEscape As List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
    Private mTokens As List(Of Token)
    ''' <summary>
    ''' GetToken indexes this only with words that are keys of mReservedWord, so every such key must
    ''' also appear here or the lookup throws KeyNotFoundException.
    ''' </summary>
    Private Shared mDefineWord As New Dictionary(Of String, TokenDef) From
        {
                {"NUMBER", TokenDef.eNUMBER},
                {"IF", TokenDef.eIF},
                {"LOOP", TokenDef.eLOOP},
                {"L_IDX", TokenDef.eLOOPINDEX},
                {"LOOP_FILE", TokenDef.eLOOP_FILE},
                {"IDENT", TokenDef.eIDENT},
                {"EQ", TokenDef.eEQ},
                {"LT", TokenDef.eLT},
                {"LE", TokenDef.eLE},
                {"GT", TokenDef.eGT},
                {"GE", TokenDef.eGE},
                {"NE", TokenDef.eNE},
                {"COMMA", TokenDef.eCOMMA},
                {"OPEN", TokenDef.eOPEN},
                {"BOPEN", TokenDef.eBOPEN},
                {"SOPEN", TokenDef.eSOPEN},
                {"SCLOSE", TokenDef.eSCLOSE},
                {"MOPEN", TokenDef.eMOPEN},
                {"MCLOSE", TokenDef.eMCLOSE},
                {"KCLOSE", TokenDef.eKCLOSE},
                {"KANJI", TokenDef.eKANJI},
                {"SPACE", TokenDef.eSPACE},
                {"SIGN", TokenDef.eSIGN},
                {"VBAR2", TokenDef.eVBAR2},
                {"VBCOMMA", TokenDef.eVBCOMMA},
                {"OTHER", TokenDef.eOTHER},
                {"EOF", TokenDef.eEOF}
        }
    ''' <summary>
    ''' Each Regex is matched against a single character converted to a one-character string, so
    ''' these are per-character tests on ASCII ranges.
    ''' </summary>
    Private Shared mReAlpha As New System.Text.RegularExpressions.Regex("[A-Za-z]")
    ''' <summary>
    ''' Characters matched here are never part of a sign run. Most have their own branch in
    ''' GetToken; a backslash has none and falls through to a single eOTHER token.
    ''' </summary>
    Private Shared mReSignA As New System.Text.RegularExpressions.Regex("[,{\|[()<>=\\]")
    ''' <summary>
    ''' ASCII punctuation ranges, which include the underscore. An underscore therefore cannot start
    ''' an identifier, although one can continue it.
    ''' </summary>
    Private Shared mReSignB As New System.Text.RegularExpressions.Regex("[!-/:-@\[-`{-~]")
    Private Shared mReDigit As New System.Text.RegularExpressions.Regex("[0-9]")
    ''' <summary>
    ''' Next unread buffer position. Pushed-back characters do not move it back, so while the stack
    ''' is non-empty the logical read position is behind mIndex.
    ''' </summary>
    Private mIndex As Integer
    ''' <summary>
    ''' -1 means no current token; Current throws until MoveNext has run.
    ''' </summary>
    Private mTokenIndex As Integer = -1
    Private mSt As StringBuilder
    Private mChar As Char
    Private mToken As Token
    ''' <summary>
    ''' Starts at 1 and rises by one for each CR consumed; Clear does not reset it.
    ''' </summary>
    Private mLineNo As Integer = 1
    Private mEscapeMode As Boolean = False
    Public Enum TokenDef
        eNUMBER
        eIF
        eLOOP
        eLOOPINDEX
        eLOOP_FILE
        eIDENT
        eEQ
        eLT
        eLE
        eGT
        eGE
        eNE
        eCOMMA
        eOPEN
        eBOPEN
        eSOPEN
        eSCLOSE
        eMOPEN
        eMCLOSE
        eKCLOSE
        eKANJI
        eSPACE
        eSIGN
        eVBAR2
        eVBCOMMA
        eTAB
        eCRETURN
        eLINEFEED
        eCRLF
        eMACRO
        eOTHER
        eEOF
    End Enum
    ''' <summary>
    ''' Pending characters are popped LIFO, so the last one pushed is read first. Replacing the
    ''' stack replaces whatever is pending.
    ''' </summary>
    Public Property PushBack() As Stack(Of Char)
        Get
            Return mPushBack
        End Get
        Set(value As Stack(Of Char))
            mPushBack = value
        End Set
    End Property
    Private mPushBack As New Stack(Of Char)
    ''' <summary>
    ''' str holds the source text the token consumed, in its original case; lineNo is the line
    ''' counter when the token began; type is never set by this class.
    ''' </summary>
    Public Class Token
        Public def As TokenDef
        Public str As String = ""
        Public type As String = ""
        Public lineNo As Integer
    End Class
    ''' <summary>
    ''' Throws ArgumentOutOfRangeException while TokenIndex is -1 or past the last token.
    ''' </summary>
    Public ReadOnly Property Current() As Token
        Get
            Return mTokens(mTokenIndex)
        End Get
    End Property
    ''' <summary>
    ''' Lets a caller step back into tokens already read. MoveNext still appends a newly read token
    ''' at the end but advances the index by only one, so after rewinding, Current walks through old
    ''' tokens.
    ''' </summary>
    Public Property TokenIndex() As Integer
        Get
            Return mTokenIndex
        End Get
        Set(value As Integer)
            mTokenIndex = value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return mIndex
        End Get
        Set(value As Integer)
            mIndex = value
        End Set
    End Property
    ''' <summary>
    ''' The setter swaps the buffer without resetting Index or the push-back stack, so call Clear
    ''' for a fresh start. GetChar dereferences mSt, so Text must be set before MoveNext.
    ''' </summary>
    Public Property Text() As String
        Get
            If mSt IsNot Nothing Then
                Return mSt.ToString()
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            mSt = New StringBuilder(value)
        End Set
    End Property
    ''' <summary>
    ''' Returns the list itself, so adding or removing dictionaries changes how later words are
    ''' classified.
    ''' </summary>
    Public ReadOnly Property ReservedWordList() As List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
        Get
            Return mReservedWordList
        End Get
    End Property
    Public ReadOnly Property ReservedEscapeWordList() As List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
        Get
            Return mReservedEscapeWordList
        End Get
    End Property
    Public ReadOnly Property ReservedWordListWhenEscape() As List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
        Get
            Return mReservedWordListWhenEscape
        End Get
    End Property
    ''' <summary>
    ''' Affects only the mReservedWordListWhenEscape lookup.
    ''' </summary>
    Public Property EscapeMode() As Boolean
        Get
            Return mEscapeMode
        End Get
        Set(value As Boolean)
            mEscapeMode = value
        End Set
    End Property

    Public Sub New()
        mTokens = New List(Of Token)
        mIndex = 0
        CreateWordData()
    End Sub

    ''' <summary>
    ''' Resets the reader and the token list but keeps Text, the line counter, EscapeMode and all
    ''' word lists.
    ''' </summary>
    Public Sub Clear()
        mPushBack = New Stack(Of Char)
        mTokens = New List(Of Token)
        mIndex = 0
        mTokenIndex = -1
    End Sub

    ''' <summary>
    ''' Each instance gets its own lists, but their first entry is the shared mReservedWord.
    ''' </summary>
    Private Sub CreateWordData()
        mReservedWordList = New List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))) From {mReservedWord}
        mReservedEscapeWordList = New List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
        mReservedWordListWhenEscape = New List(Of Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)))
    End Sub

    ''' <summary>
    ''' Dictionaries built with From and no comparer compare keys ordinally and case-sensitively, so
    ''' "if" is not the keyword "IF" and becomes eIDENT.
    ''' </summary>
    Private Function ExistsReservedWord(ByVal aKey As String) As Boolean
        For Each dictionary In mReservedWordList
            If dictionary.ContainsKey(aKey) Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function ExistsReservedEscapeWord(ByVal aKey As String) As Boolean
        For Each dictionary In mReservedEscapeWordList
            If dictionary.ContainsKey(aKey) Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function ExistsReservedWordWhenEscape(ByVal aKey As String) As Boolean
        For Each dictionary In mReservedWordListWhenEscape
            If dictionary.ContainsKey(aKey) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' At the end of the buffer it returns vbNullChar without advancing, so repeated calls keep
    ''' yielding it and GetToken reports eEOF. A literal null character in the text also ends
    ''' tokenizing. A CR is counted each time it is read, including a re-read after push-back;
    ''' UnGetChar cancels out each such extra count.
    ''' </summary>
    Private Function GetChar() As Char
        Dim vChar As Char

        If mPushBack.Count = 0 Then
            If mSt.Length > mIndex Then
                vChar = mSt.Chars(mIndex)
                mIndex += 1
            Else
                vChar = vbNullChar
            End If
        Else
            vChar = mPushBack.Pop()
        End If
        If vChar = vbCr Then
            mLineNo += 1
        End If
        Return vChar
    End Function

    ''' <summary>
    ''' Matches vString case-insensitively one character at a time. On the first mismatch it pushes
    ''' back everything read, including the mismatching character, and returns "". On success it
    ''' returns the source spelling, e.g. "&lt;crlf&gt;" matches "&lt;CrLf&gt;" and is returned as
    ''' "&lt;crlf&gt;".
    ''' </summary>
    Private Function GetString(ByVal vString As String) As String
        Dim vTmp As New StringBuilder(vString)
        Dim vChar As Char
        Dim vSt As New StringBuilder
        For i = 0 To vTmp.Length - 1
            vChar = GetChar()
            vSt.Append(vChar)
            If Char.ToUpper(vChar) <> Char.ToUpper(vTmp.Chars(i)) Then
                UnGetString(vSt.ToString)
                Return ""
            End If
        Next
        Return vSt.ToString()
    End Function

    ''' <summary>
    ''' Pushes in reverse so pops come back in the original order: "abc" pushes c, b, a, and the
    ''' next GetChar yields a.
    ''' </summary>
    Private Sub UnGetString(ByVal vString As String)
        Dim vTmp As New StringBuilder(vString)
        Dim vChar As Char
        For i = vTmp.Length - 1 To 0 Step -1
            vChar = vTmp.Chars(i)
            UnGetChar(vChar)
        Next
    End Sub

    ''' <summary>
    ''' Undoes the line increment GetChar made when it read this CR.
    ''' </summary>
    Private Sub UnGetChar(ByVal vChar As Char)
        If vChar = vbCr Then
            mLineNo -= 1
        End If
        mPushBack.Push(vChar)
    End Sub

    ''' <summary>
    ''' Dispatches on the first character and reads at most what the matched form needs. Each
    ''' two-character check pushes back the second character when it does not match. Branch order
    ''' matters: "!" must be tested before isSign, which would otherwise absorb it into a sign run.
    ''' </summary>
    Private Function GetToken() As Token

        mToken = New Token
        mToken.lineNo = mLineNo
        mChar = GetChar()
        ' "||" gives eVBAR2 and "|," gives eVBCOMMA. Otherwise "|" escapes one of the sequences
        ' below, which come back as eOTHER with the "|" dropped from str, e.g. "|<Tab>" gives str
        ' "<Tab>".
        If mChar = "|"c Then
            Dim tc As Char = GetChar()
            If tc = "|"c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eVBAR2
                Return mToken
            ElseIf tc = ","c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eVBCOMMA
                Return mToken
            Else
                ' Returned so that GetString starts its comparison at the character right after
                ' "|".
                UnGetChar(tc)
                Dim str As String = GetString("<CrLf>")
                If str.Length > 0 Then
                    mToken.str = str
                    mToken.def = TokenDef.eOTHER
                    Return mToken
                Else
                    str = GetString("<Cr>")
                    If str.Length > 0 Then
                        mToken.str = str
                        mToken.def = TokenDef.eOTHER
                        Return mToken
                    Else
                        str = GetString("<Lf>")
                        If str.Length > 0 Then
                            mToken.str = str
                            mToken.def = TokenDef.eOTHER
                            Return mToken
                        Else
                            str = GetString("<Tab>")
                            If str.Length > 0 Then
                                mToken.str = str
                                mToken.def = TokenDef.eOTHER
                                Return mToken
                            Else
                                str = GetString("{%")
                                If str.Length > 0 Then
                                    mToken.str = str
                                    mToken.def = TokenDef.eOTHER
                                    Return mToken
                                Else
                                    str = GetString(")}")
                                    If str.Length > 0 Then
                                        mToken.str = str
                                        mToken.def = TokenDef.eOTHER
                                        Return mToken
                                    Else

                                        'LOOPコマンドの中で<L_IDX>を待避したときの処理
                                        str = GetString("[L_IDX")
                                        If str.Length > 0 Then
                                            mToken.str = str
                                            mToken.def = TokenDef.eOTHER
                                            Return mToken
                                        Else
                                            ' A "|" followed by none of the forms above is a
                                            ' single-character eSIGN, e.g. "|x" gives "|" and then
                                            ' the identifier "x".
                                            mToken.str &= mChar
                                            mToken.def = TokenDef.eSIGN
                                            Return mToken
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf mChar = "{"c Then
            ' "{%" opens a macro as eMOPEN; any other "{" is eOPEN, and its follower is pushed
            ' back.
            Dim tc As Char = GetChar()
            If tc = "%"c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eMOPEN
                Return mToken
            Else
                mToken.str &= mChar
                mToken.def = TokenDef.eOPEN
                UnGetChar(tc)
                Return mToken
            End If
        ElseIf isAlpha(mChar) Then
            ' Identifiers are ASCII letters followed by letters or underscores; a digit ends them,
            ' so "L_IDX2" gives eLOOPINDEX "L_IDX" then eNUMBER "2".
            While isAlpha(mChar) OrElse mChar = "_"c
                mToken.str &= mChar
                mChar = GetChar()
            End While
            ' The character that ended the run belongs to the next token.
            UnGetChar(mChar)
            ' In mReservedWord the word maps to its keyword TokenDef; found in another dictionary
            ' of the first list, it is eMACRO.
            If ExistsReservedWord(mToken.str) Then
                If mReservedWord.ContainsKey(mToken.str) Then
                    mToken.def = mDefineWord(mToken.str)
                Else
                    mToken.def = TokenDef.eMACRO
                End If
            Else
                If ExistsReservedEscapeWord(mToken.str) Then
                    mToken.def = TokenDef.eMACRO
                Else
                    If mEscapeMode AndAlso 0 < mReservedWordListWhenEscape.Count Then
                        If ExistsReservedWordWhenEscape(mToken.str) Then
                            mToken.def = TokenDef.eMACRO
                        Else
                            mToken.def = TokenDef.eIDENT
                        End If
                    Else
                        mToken.def = TokenDef.eIDENT
                    End If
                End If
            End If
            Return mToken
        ElseIf isDigit(mChar) Then
            ' ASCII digits only, with no sign or decimal point: "12.5" gives eNUMBER "12", eSIGN
            ' ".", eNUMBER "5".
            While isDigit(mChar)
                mToken.str &= mChar
                mChar = GetChar()
            End While
            UnGetChar(mChar)
            mToken.def = TokenDef.eNUMBER
            Return mToken
        ElseIf isKanji(mChar) Then
            ' Consecutive characters accepted by CommonLibClass.IsKanji form one eKANJI token.
            While isKanji(mChar)
                mToken.str &= mChar
                mChar = GetChar()
            End While
            UnGetChar(mChar)
            mToken.def = TokenDef.eKANJI
            Return mToken
        ElseIf mChar = "("c Then
            mToken.str &= mChar
            mToken.def = TokenDef.eSOPEN
            Return mToken
        ElseIf mChar = ")"c Then
            ' ")}" closes a macro (eMCLOSE) and ")]" gives eKCLOSE; a lone ")" is eSCLOSE.
            Dim tc As Char = GetChar()
            If tc = "}"c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eMCLOSE
                Return mToken
            ElseIf tc = "]"c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eKCLOSE
                Return mToken
            Else
                mToken.str &= mChar
                mToken.def = TokenDef.eSCLOSE
                UnGetChar(tc)
                Return mToken
            End If
        ElseIf mChar = "["c Then
            mToken.str &= mChar
            mToken.def = TokenDef.eBOPEN
            Return mToken
        ElseIf mChar = "<"c Then
            ' "<=" gives eLE and "<>" gives eNE; otherwise the line-break and tab forms are tried.
            ' Their str omits the "<", e.g. "<Tab>" gives eTAB with str "Tab>".
            Dim tc As Char = GetChar()
            If tc = "="c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eLE
                Return mToken
            ElseIf tc = ">"c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eNE
                Return mToken
            Else
                UnGetChar(tc)
                Dim str As String = GetString("CrLf>")
                If str.Length > 0 Then
                    mToken.str = str
                    mToken.def = TokenDef.eCRLF
                    Return mToken
                Else
                    str = GetString("Cr>")
                    If str.Length > 0 Then
                        mToken.str = str
                        mToken.def = TokenDef.eCRETURN
                        Return mToken
                    Else
                        str = GetString("Lf>")
                        If str.Length > 0 Then
                            mToken.str = str
                            mToken.def = TokenDef.eLINEFEED
                            Return mToken
                        Else
                            str = GetString("Tab>")
                            If str.Length > 0 Then
                                mToken.str = str
                                mToken.def = TokenDef.eTAB
                                Return mToken
                            Else
                                ' Neither "<=", "<>" nor a line-break or tab form follows, so "<"
                                ' alone is eLT and the following character stays pushed back.
                                mToken.str &= mChar
                                mToken.def = TokenDef.eLT
                                Return mToken
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf mChar = ">"c Then
            Dim tc As Char = GetChar()
            If tc = "="c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eGE
                Return mToken
            Else
                mToken.str &= mChar
                mToken.def = TokenDef.eGT
                UnGetChar(tc)
                Return mToken
            End If
        ElseIf mChar = "="c Then
            mToken.str &= mChar
            mToken.def = TokenDef.eEQ
            Return mToken
        ElseIf mChar = "!"c Then
            ' "!=" is a second spelling of eNE; a lone "!" is eSIGN.
            Dim tc As Char = GetChar()
            If tc = "="c Then
                mToken.str = mChar & tc
                mToken.def = TokenDef.eNE
                Return mToken
            Else
                mToken.str &= mChar
                mToken.def = TokenDef.eSIGN
                UnGetChar(tc)
                Return mToken
            End If
        ElseIf mChar = ","c Then
            mToken.str &= mChar
            mToken.def = TokenDef.eCOMMA
            Return mToken
        ElseIf isWhiteSpace(mChar) Then
            ' Spaces, tabs, CR and LF merge into one eSPACE token.
            While isWhiteSpace(mChar)
                mToken.str &= mChar
                mChar = GetChar()
            End While
            UnGetChar(mChar)
            mToken.def = TokenDef.eSPACE
            mToken.lineNo = mLineNo
            Return mToken
        ElseIf isSign(mChar) Then
            ' Runs such as "%}" or ".." become one eSIGN token; any character in mReSignA ends the
            ' run.
            While isSign(mChar)
                mToken.str &= mChar
                mChar = GetChar()
            End While
            UnGetChar(mChar)
            mToken.def = TokenDef.eSIGN
            Return mToken
        ElseIf mChar = vbNullChar Then
            mToken.def = TokenDef.eEOF
            Return mToken
        Else
            ' Anything else, such as a backslash or a non-ASCII character that is not kanji,
            ' becomes a one-character eOTHER token.
            mToken.str &= mChar
            mToken.def = TokenDef.eOTHER
            Return mToken
        End If
    End Function

    Private Function isWhiteSpace(ByVal vChar As Char) As Boolean
        Return vChar = " "c OrElse _
               vChar = vbTab OrElse _
               vChar = vbLf OrElse _
               vChar = vbCr
    End Function

    Private Function isAlpha(ByVal vChar As Char) As Boolean
        Return mReAlpha.Match(vChar).Success
    End Function

    ''' <summary>
    ''' Punctuation that has its own branch is excluded first, so a sign run cannot swallow a
    ''' delimiter.
    ''' </summary>
    Private Function isSign(ByVal vChar As Char) As Boolean
        If mReSignA.Match(vChar).Success Then
            Return False
        Else
            Return mReSignB.Match(vChar).Success
        End If
    End Function

    Private Function isKanji(ByVal vChar As Char) As Boolean
        Return CommonLibClass.IsKanji(vChar)
    End Function

    Private Function isDigit(ByVal vChar As Char) As Boolean
        Return mReDigit.Match(vChar).Success
    End Function

    ''' <summary>
    ''' Always reads and appends one new token and returns True even for eEOF, so callers detect the
    ''' end by Current.def. Calls after eEOF append further eEOF tokens. It returns False only if
    ''' TokenIndex was set to the old count or beyond, e.g. with 3 tokens and TokenIndex 3 the count
    ''' becomes 4 and 3 &lt; 3 fails.
    ''' </summary>
    Public Function MoveNext() As Boolean
        mTokens.Add(GetToken())
        If mTokenIndex < mTokens.Count - 1 Then
            mTokenIndex += 1
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rewinds only the token cursor; stored tokens and the read position stay as they are.
    ''' </summary>
    Public Sub Reset()
        mTokenIndex = -1
    End Sub

    ''' <summary>
    ''' Keeps tokens 0 through vIndex and drops the rest, e.g. with 5 tokens ClearToken(1) removes
    ''' indices 2 to 4, and -1 removes all. Neither TokenIndex nor the read position changes.
    ''' </summary>
    Public Sub ClearToken(ByVal vIndex As Integer)
        If vIndex + 1 < mTokens.Count Then
            mTokens.RemoveRange(vIndex + 1, mTokens.Count - (vIndex + 1))
        End If
    End Sub

End Class
