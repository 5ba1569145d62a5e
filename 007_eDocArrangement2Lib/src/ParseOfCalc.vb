''' <summary>
''' Evaluates an arithmetic expression from a token stream by recursive descent, supporting +, -, *,
''' / over Decimal values, parentheses and a sign before the first term of an expression. Entry
''' reads the first token and drives Calc, which descends through CalcList1 (addition and
''' subtraction), CalcList2 (multiplication and division) and CalcList3 (a parenthesized group or a
''' number). Operands travel on the innermost stack of mLevelStack, not through return values; each
''' operator pops two operands and pushes its result. Match only inspects mToken, while XMatch and
''' MoveNext advance it, so mToken holds the one-token lookahead.
''' </summary>
Public Class ParseOfCalc
    Private mStringTokenizer As StringTokenizerOfCalc
    ''' <summary>
    ''' Lookahead token, refreshed after each advance of the tokenizer.
    ''' </summary>
    Private mToken As StringTokenizerOfCalc.Token
    ''' <summary>
    ''' Stack of operand stacks; each open parenthesis gets its own level, so its result is reduced
    ''' separately before moving to the enclosing level.
    ''' </summary>
    Private mLevelStack As Stack
    ''' <summary>
    ''' Sign markers from UnaryOp: 0 for none, 1 for plus, -1 for minus; CalcList1 pops one per
    ''' call.
    ''' </summary>
    Private mUnaryStack As Stack

    Property StringTokenizer() As StringTokenizerOfCalc
        Get
            Return mStringTokenizer
        End Get
        Set(ByVal vStringTokens As StringTokenizerOfCalc)
            mStringTokenizer = vStringTokens
        End Set
    End Property

    Public Sub New(ByVal vStringTokens As StringTokenizerOfCalc)
        mStringTokenizer = vStringTokens
        mLevelStack = New Stack()
        mUnaryStack = New Stack()
    End Sub 'New 

    ''' <summary>
    ''' Pushes the outermost operand level before the first token is read, and requires end of input
    ''' afterwards so trailing tokens raise a syntax error. Any failure is rethrown wrapped with the
    ''' original message.
    ''' </summary>
    Function Entry() As String
        Try
            mLevelStack.Push(New Stack())
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current
            Dim Value As String = Calc()
            XMatch(StringTokenizerOfCalc.TokenDef.eEOF)
            'スタックをクリア
            mLevelStack.Clear()
            Return (Value)
        Catch e As System.Exception
            Throw (New Exception("実行エラー (" + e.Message + ")"))
        End Try
    End Function 'Entry 

    Private Function Calc() As String
        CalcList1()
        Return CStr(CType(mLevelStack.Peek(), Stack).Pop())
    End Function 'Calc 

    Private Function CalcList1() As String
        Dim Value As String = ""
        UnaryOp()
        CalcList2()
        ' Zero means no sign, so the term stays as it is; otherwise it is multiplied by the sign,
        ' e.g. "-2*3" reduces to 6 and then becomes -6.
        If mUnaryStack.Peek() = 0 Then
            mUnaryStack.Pop()
        Else
            CType(mLevelStack.Peek(), Stack).Push(mUnaryStack.Pop() * CType(mLevelStack.Peek(), Stack).Pop())
        End If
        ' The operator is captured before advancing so it still selects the operation after the
        ' right operand is parsed.
        Dim token As StringTokenizerOfCalc.Token = mToken
        Do While Match(StringTokenizerOfCalc.TokenDef.ePLUS) Or Match(StringTokenizerOfCalc.TokenDef.eMINUS)
            MoveNext()
            CalcList2()
            If token.def = StringTokenizerOfCalc.TokenDef.ePLUS Then
                CType(mLevelStack.Peek(), Stack).Push(CType(mLevelStack.Peek(), Stack).Pop() + CType(mLevelStack.Peek(), Stack).Pop())
            End If
            If token.def = StringTokenizerOfCalc.TokenDef.eMINUS Then
                ' The right operand is on top, so it is popped first: for "8-3" tmp1 is 3, tmp is
                ' 8, and 5 is pushed.
                Dim tmp1 As Decimal = CType(mLevelStack.Peek(), Stack).Pop()
                Dim tmp As Decimal = CType(mLevelStack.Peek(), Stack).Pop()
                CType(mLevelStack.Peek(), Stack).Push(tmp - tmp1)
            End If
            token = mToken
        Loop
        Return (Value)
    End Function 'CalcList1 

    Private Function CalcList2() As String
        Dim Value As String = ""
        CalcList3()
        Dim token As StringTokenizerOfCalc.Token = mToken
        Do While Match(StringTokenizerOfCalc.TokenDef.eMULT) Or Match(StringTokenizerOfCalc.TokenDef.eDIV)
            MoveNext()
            CalcList3()
            If token.def = StringTokenizerOfCalc.TokenDef.eMULT Then
                CType(mLevelStack.Peek(), Stack).Push(CType(mLevelStack.Peek(), Stack).Pop * CType(mLevelStack.Peek(), Stack).Pop)
            End If
            If token.def = StringTokenizerOfCalc.TokenDef.eDIV Then
                ' Same order as subtraction: "6/3" pops 3, then 6, and pushes 2.
                Dim tmp1 As Decimal = CType(mLevelStack.Peek(), Stack).Pop()
                Dim tmp As Decimal = CType(mLevelStack.Peek(), Stack).Pop()
                CType(mLevelStack.Peek(), Stack).Push(tmp / tmp1)
            End If
            token = mToken
        Loop
        Return (Value)
    End Function 'CalcList2 

    Private Function CalcList3() As String
        If Match(StringTokenizerOfCalc.TokenDef.eSOPEN) Then
            MoveNext()
            ' After the closing parenthesis, the group's single result is popped, its level
            ' discarded, and the value pushed onto the enclosing level.
            mLevelStack.Push(New Stack())
            Dim Value As String = CalcList1()
            XMatch(StringTokenizerOfCalc.TokenDef.eSCLOSE)
            Dim tmp As Decimal
            tmp = CType(mLevelStack.Peek(), Stack).Pop
            mLevelStack.Pop()
            CType(mLevelStack.Peek(), Stack).Push(tmp)
            Return (Value)
        Else
            Return Number()
        End If
    End Function 'CalcList3 

    Private Function Number() As String
        Dim Value As String = ""
        Value = mToken.str
        XMatch(StringTokenizerOfCalc.TokenDef.eNUMBER)
        CType(mLevelStack.Peek(), Stack).Push(CDec(Value))
        Return (Value)
    End Function 'Number 

    Private Function UnaryOp() As String
        Dim Value As String = ""
        If Match(StringTokenizerOfCalc.TokenDef.ePLUS) Then
            mUnaryStack.Push(1)
            MoveNext()
            Return (Value)
        End If
        If Match(StringTokenizerOfCalc.TokenDef.eMINUS) Then
            mUnaryStack.Push(-1)
            MoveNext()
            Return (Value)
        End If
        mUnaryStack.Push(0)
        Return (Value)
    End Function 'UnaryOp 

    ''' <summary>
    ''' Consumes the token only if it has the expected kind; otherwise throws a syntax error naming
    ''' the token text.
    ''' </summary>
    Private Sub XMatch(ByVal vNumber As Integer)
        If vNumber = mToken.def Then
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current
            Return
        End If
        Throw (New Exception("文法エラー:" + mToken.str))
    End Sub 'XMatch 

    Private Function Match(ByVal vNumber As Integer)
        If vNumber = mToken.def Then
            Return True
        End If
        Return False
    End Function 'Match 

    Private Sub MoveNext()
        mStringTokenizer.MoveNext()
        mToken = mStringTokenizer.Current
    End Sub 'MoveNext 
End Class 'ParseOfCalc 
