' Expands a template token stream into text by recursive descent, evaluating `{%IF(...)}`, `{%LOOP
' ...}`, `{%LOOP_FILE ...}`, macro calls and `[L_IDX(...)]` while passing other tokens through.
' Entry resets state and primes the first token, then Statlist keeps calling Statement until
' GetConditionByStatus sees a token that ends the current context, which is named by the top frame
' of the mStatus stack. Loops replay their body by saving the tokenizer position and restoring it
' before each pass. A non-empty mIfFalse means a branch is parsed only to consume its tokens, so
' macros are not invoked and loops do not iterate. While mEscape holds a macro name for which the
' tokenizer's ExistsReservedEscapeWord returned true, nested constructs are rebuilt as source text
' and handed to that macro instead of being evaluated.
Option Explicit On
Option Strict On

Public Class ParseOfeDocArrangementClass

    ''' <summary>
    ''' Receives a macro name and its argument strings and returns the text that replaces the whole
    ''' macro call.
    ''' </summary>
    Delegate Function Macro(vMacroName As String, vArray As List(Of String)) As String
    ''' <summary>
    ''' Invoked for each macro call that is not inside a suppressed IF branch.
    ''' </summary>
    Private mMacro As Macro

    ''' <summary>
    ''' FileLoop処理を実行するデリゲート
    ''' </summary>
    ''' <param name="userDataKey">userDataの値</param>
    ''' <param name="loopIdent">ループ識別子</param>
    ''' <param name="bodyExecutor">FileLoop本体を実行するデリゲート</param>
    ''' <returns>FileLoopの実行結果(失敗した場合Nothing)</returns>
    Delegate Function FileLoopExecuteDelegate(userDataKey As String, loopIdent As String, bodyExecutor As Func(Of Integer, String)) As String


    Private mStringTokenizer As StringTokenizerOfeDocArrangementClass
    ''' <summary>
    ''' Current token; MoveNext and XMatch keep it equal to the tokenizer's Current, and the loops
    ''' restore it from a snapshot before each pass.
    ''' </summary>
    Private mToken As StringTokenizerOfeDocArrangementClass.Token
    ''' <summary>
    ''' Stack of context frames, one per construct being parsed, each holding its status under the
    ''' key "St"; an empty stack means top-level "Literal".
    ''' </summary>
    Private mStatus As DataClass
    ''' <summary>
    ''' Maps a loop key to its current 1-based index for L_IDX; the entry is removed when the loop
    ''' finishes, and a nested loop with the same key overwrites it.
    ''' </summary>
    Private mLoopCount As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Only the count matters (every push is True): while it is above zero, output is discarded,
    ''' macros are not invoked and loop bodies run once without iterating.
    ''' </summary>
    Private mIfFalse As Stack(Of Boolean)
    ''' <summary>
    ''' Holds at most one name, because a push happens only when it is empty; it is cleared when
    ''' that escaping macro finishes.
    ''' </summary>
    Private mEscape As Stack(Of String)
    ''' <summary>
    ''' Status depth of the escaping macro's own argument frame; Literal compares against it to tell
    ''' that macro's arguments from constructs nested inside them.
    ''' </summary>
    Private mEscapeDepth As Integer
    ''' <summary>
    ''' Optional; when Nothing, LOOP_FILE bodies are skipped without output.
    ''' </summary>
    Private mFileLoopExecute As FileLoopExecuteDelegate

    Public Property StringTokenizer As StringTokenizerOfeDocArrangementClass
        Set(value As StringTokenizerOfeDocArrangementClass)
            Me.mStringTokenizer = value
        End Set
        Get
            Return Me.mStringTokenizer
        End Get
    End Property

    Public Property OnFileLoopExecute As FileLoopExecuteDelegate
        Set(value As FileLoopExecuteDelegate)
            Me.mFileLoopExecute = value
        End Set
        Get
            Return Me.mFileLoopExecute
        End Get
    End Property

    ''' <summary>
    ''' Entry calls MoveNext before reading Current, so the tokenizer is expected to sit before its
    ''' first token.
    ''' </summary>
    Public Sub New(vStringTokens As StringTokenizerOfeDocArrangementClass, vMacro As Macro)
        mStringTokenizer = vStringTokens
        mMacro = vMacro
        mStatus = New DataClass
        mLoopCount = New Dictionary(Of String, Integer)
        mIfFalse = New Stack(Of Boolean)
        mEscape = New Stack(Of String)
    End Sub

    ''' <summary>
    ''' mEscapeDepth is not reset here; it is only read while mEscape is non-empty, and it is set
    ''' each time a name is pushed.
    ''' </summary>
    Private Sub Clear()
        mStatus = New DataClass
        mLoopCount = New Dictionary(Of String, Integer)
        mIfFalse = New Stack(Of Boolean)
        mEscape = New Stack(Of String)
    End Sub

    Public Function Entry() As String
        Clear()
        ' Primes mToken; every parsing method assumes mToken already holds the next unconsumed
        ' token.
        mStringTokenizer.MoveNext()
        mToken = mStringTokenizer.Current
        Return Program()
    End Function

    Private Function Program() As String
        Return Statlist("")
    End Function


    ''' <summary>
    ''' Parses at least one Statement even when the current token already ends the context; Literal
    ''' then returns "" without consuming anything, which is how an empty argument yields "".
    ''' </summary>
    Private Function Statlist(vRet As String) As String
        Dim work As String
        Statlist = vRet

        work = Statement()
        Statlist = Statlist & work

        ' Stops at EOF or at the terminator of the current status; the terminator itself is left
        ' for the caller to XMatch.
        While GetConditionByStatus()
            work = Statement()
            Statlist = Statlist & work
        End While
    End Function

    ''' <summary>
    ''' Terminator table per status: at top level only EOF ends the text, LFactor stops at any
    ''' relational operator, LoopCount stops at the opening parenthesis token, MacroArg stops at a
    ''' comma or the macro close. An unknown status returns False, so Statlist stops after a single
    ''' statement.
    ''' </summary>
    Private Function GetConditionByStatus() As Boolean
        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eEOF) Then
            '終端
            Return False
        End If

        Dim status As String = Me.GetStatus()
        Select Case status
            Case "Literal"
                Return True
            Case "LFactor"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eEQ) = False AndAlso
                       Match(StringTokenizerOfeDocArrangementClass.TokenDef.eNE) = False AndAlso
                       Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLT) = False AndAlso
                       Match(StringTokenizerOfeDocArrangementClass.TokenDef.eGT) = False AndAlso
                       Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLE) = False AndAlso
                       Match(StringTokenizerOfeDocArrangementClass.TokenDef.eGE) = False
            Case "RFactor"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA) = False
            Case "Arg"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA) = False
            Case "EndArg"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE) = False
            Case "LoopIdent"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSPACE) = False
            Case "LoopCount", "LoopIndex"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN) = False
            Case "LoopIdentK"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eKCLOSE) = False
            Case "MacroArg"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA) = False AndAlso
                       Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE) = False
            Case "FileLoopIdent"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN) = False
            Case "FileLoopArg"
                Return Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSCLOSE) = False
            Case Else
                Return False
        End Select
    End Function

    Private Function Statement() As String
        Statement = ""
        ' After the macro opener, the keyword chooses the construct; an unrecognised keyword
        ' re-emits "{%" with only the opener consumed, and the next token is then handled as
        ' ordinary text.
        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMOPEN) Then
            MoveNext()
            If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eIF) Then
                MoveNext()
                Statement = IfStatement("")
                Return Statement
            ElseIf Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLOOP) Then
                MoveNext()
                Statement = LoopStatement("")
                Return Statement
            ElseIf Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLOOP_FILE) Then
                MoveNext()
                Statement = FileLoopStatement("")
                Return Statement
            ElseIf Match(StringTokenizerOfeDocArrangementClass.TokenDef.eIDENT) OrElse Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMACRO) Then
                ' No MoveNext here, because MacroStatment reads the name from the current token
                ' itself.
                Statement = MacroStatment("")
                Return Statement
            Else
                Statement = "{%"
                Return Statement
            End If
        ElseIf Match(StringTokenizerOfeDocArrangementClass.TokenDef.eBOPEN) Then
            ' An opening bracket is special only when followed by the loop-index keyword;
            ' otherwise "[" is emitted and parsing continues from the following token.
            MoveNext()
            If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLOOPINDEX) Then
                MoveNext()
                Statement = LoopIndexStatement("")
                Return Statement
            Else
                Statement = "["
                Return Statement
            End If
        Else
            ' Literal consumes one token only when it does not end the current context, so a
            ' terminator reached here produces "" and stays current.
            Statement = Statement & Literal()
        End If
    End Function


    ''' <summary>
    ''' Parses `name(arg, ...)` with each argument in MacroArg status. Empty arguments are kept:
    ''' `F(a,,b)` gives ["a","","b"], a trailing comma in `F(a,)` adds a final "", and `F()` gives
    ''' [""]. Without a parenthesis, the name is emitted as text.
    ''' </summary>
    Private Function MacroStatment(vRet As String) As String
        Dim name As String = Me.mToken.str
        Dim array As New List(Of String)
        Me.MoveNext()
        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN) Then
            Me.PushStatus()
            MoveNext()
            Me.SetStatus("MacroArg")
            Dim escapeFlag As Boolean = False
            ' Escape mode starts only at the outermost escaping macro; mEscapeDepth records this
            ' macro's frame depth, and the tokenizer's EscapeMode stays on until the arguments are
            ' parsed.
            If Me.mEscape.Count = 0 AndAlso mStringTokenizer.ExistsReservedEscapeWord(name) Then
                Me.mEscape.Push(name)
                mEscapeDepth = mStatus.Count
                escapeFlag = True
                Me.mStringTokenizer.EscapeMode = True
            End If
            If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE) Then
                array.Add("")
            End If
            While Not Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE)
                array.Add(Statlist(""))
                If Not Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE) Then
                    XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)
                    ' While escaping, commas are kept as separate "," entries so that nested macro
                    ' text can be rebuilt with its commas and the outer macro's arguments can be
                    ' split again below.
                    If 0 < Me.mEscape.Count Then
                        array.Add(",")
                    End If
                    If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE) Then
                        array.Add("")
                    End If
                End If
            End While
            Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE)
            Me.PopStatus()
            ' Splits the collected entries on the "," markers; for `{%X(a,,b)}` the array
            ' ["a",",","",",","b"] becomes ["a","","b"]. mEscape is cleared first so that later
            ' statements are evaluated normally again.
            If escapeFlag Then
                Me.mEscape.Clear()
                Dim macro_arg_array As New List(Of String)
                Dim builder As New System.Text.StringBuilder
                For Each item In array
                    If item = "," Then
                        macro_arg_array.Add(builder.ToString())
                        builder.Clear()
                    Else
                        builder.Append(item)
                    End If
                Next
                macro_arg_array.Add(builder.ToString())
                If Me.mIfFalse.Count = 0 Then
                    vRet = vRet & Me.mMacro.Invoke(name, macro_arg_array)
                End If
                Me.mStringTokenizer.EscapeMode = False
            ElseIf 0 < Me.mEscape.Count Then
                vRet = vRet & "{%" & name & "(" & String.Join("", array) & ")}"
            ElseIf Me.mIfFalse.Count = 0 Then
                vRet = vRet & Me.mMacro.Invoke(name, array)
            Else
                '何もしない
            End If
        Else
            ' No argument list follows: emit the opener and name as text, plus at most one
            ' following literal token.
            vRet = vRet & "{%" & name
            vRet = vRet & Literal()
            Return vRet
        End If
        Return vRet
    End Function

    ''' <summary>
    ''' Syntax is `{%LOOP key count(body)}`: the key runs up to a space, the count up to the opening
    ''' parenthesis, and the body up to the macro close. Inside the body, L_IDX(key) gives 1, 2, …
    ''' count.
    ''' </summary>
    Private Function LoopStatement(vRet As String) As String
        Dim key As String
        Dim ks As String
        Dim ki = 1

        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSPACE) Then
            'LOOPマクロの場合
            Me.PushStatus()
            MoveNext()
            ' Inside an escaping macro, the loop is rebuilt as source text with its spaces and
            ' parentheses restored, leaving evaluation to that macro.
            If 0 < Me.mEscape.Count Then
                'LOOPマクロしない
                Dim repeat_str As New List(Of String) From {
                    "{%LOOP", " "}
                Me.SetStatus("LoopIdent")
                repeat_str.Add(Statlist(""))
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSPACE)
                repeat_str.Add(" ")
                Me.SetStatus("LoopCount")
                repeat_str.Add(Statlist(""))
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN)
                repeat_str.Add("(")
                Me.SetStatus("EndArg")
                repeat_str.Add(Statlist(""))
                repeat_str.Add(")}")
                vRet = String.Join("", repeat_str)
            Else
                Me.SetStatus("LoopIdent")
                key = Statlist("")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSPACE)
                Me.SetStatus("LoopCount")
                ks = Statlist("")
                ' An empty count means zero. IsNumeric also accepts values such as "2.5", which
                ' CInt rounds to even, giving 2.
                If ks = "" Then
                    ks = "0"
                End If
                If IsNumeric(ks) = False Then
                    Throw New Exception("マクロ実行エラー LOOPマクロの繰り返し回数が数字ではありません。" & ":" & ks)
                End If
                If Me.mIfFalse.Count = 0 Then
                    Me.mLoopCount(key) = ki
                End If
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN)
                If Me.mIfFalse.Count = 0 Then
                    ' Snapshot of the tokenizer position at the body start: token index, character
                    ' index, a copy of the pushback stack, and the current token.
                    Dim t = Me.mStringTokenizer.TokenIndex
                    Dim i = Me.mStringTokenizer.Index
                    Dim p = StackClone(Me.mStringTokenizer.PushBack)
                    Dim count As Integer = CInt(ks)
                    Dim tk = Me.mToken

                    ' Each pass restores the snapshot and clears the tokenizer's cached tokens
                    ' from t, so the body is tokenized and evaluated again from the same point.
                    ' The pushback stack is cloned again each pass so the snapshot itself is never
                    ' consumed. With count 3, the passes see L_IDX 1, 2 and 3, and the last pass
                    ' leaves the tokenizer at the body's close.
                    For ki = 1 To count
                        Me.mStringTokenizer.TokenIndex = t
                        Me.mStringTokenizer.Index = i
                        Me.mStringTokenizer.PushBack = StackClone(p)
                        Me.mStringTokenizer.ClearToken(t)
                        Me.mToken = tk

                        Me.SetStatus("EndArg")
                        vRet = vRet & Statlist("")
                        Me.mLoopCount(key) = ki + 1
                    Next
                    Me.mLoopCount.Remove(key)
                Else
                    'これはループ回数０の判定の可能性がある
                    Me.SetStatus("EndArg")
                    vRet = vRet & Statlist("")
                End If
                ' With a count of zero or below the body was never parsed, so its tokens are skipped up to
                ' the matching close before the closing XMatch. An empty count was turned into
                ' zero above.
                If Me.mIfFalse.Count = 0 AndAlso CInt(ks) <= 0 Then
                    Me.SkipStringToNextMacroClose()
                End If
            End If
            ' Every path above ends with the macro close as the current token, so this consumes it
            ' and drops the frame pushed for this loop.
            Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE)
            Me.PopStatus()
        Else
            ' LOOP not followed by a space is treated as plain text.
            vRet = vRet & "{%LOOP"
        End If
        Return vRet
    End Function

    ''' <summary>
    ''' Syntax is `{%LOOP_FILE ident(arg)(body)}`. The delegate decides how many passes run, and
    ''' each pass parses the body with L_IDX(ident) set to loopIndex + 1.
    ''' </summary>
    Private Function FileLoopStatement(vRet As String) As String
        Dim loop_ident As String
        Dim user_data_value As String

        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSPACE) Then
            'ファイルループ(ファイルデータやエクセルシート)の場合
            Me.PushStatus()
            MoveNext()
            If 0 < Me.mEscape.Count Then
                'ファイルループマクロ
                Dim repeat_str As New List(Of String) From {
                    "{%LOOP_FILE", " "}
                ' Inside an escaping macro, the file loop is rebuilt as source text with both
                ' parenthesised parts restored.
                Me.SetStatus("FileLoopIdent")
                repeat_str.Add(Statlist(""))
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN)
                repeat_str.Add("(")
                Me.SetStatus("FileLoopArg")
                repeat_str.Add(Statlist(""))
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSCLOSE)
                repeat_str.Add(")")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN)
                repeat_str.Add("(")
                Me.SetStatus("EndArg")
                repeat_str.Add(Statlist(""))
                repeat_str.Add(")}")
                vRet = String.Join("", repeat_str)
            Else
                'ループ識別子取得
                Me.SetStatus("FileLoopIdent")
                loop_ident = Statlist("")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN)
                'ループ識別子に対応するユーザーデータを取得するためのキーを取得
                Me.SetStatus("FileLoopArg")
                user_data_value = Statlist("")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSCLOSE)
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN)
                'ループ本体の初期LOOP_INDEX=1をセット
                If Me.mIfFalse.Count = 0 Then
                    Me.mLoopCount(loop_ident) = 1
                End If

                ' The executor closure captures the snapshot and loop_ident; each call restores
                ' the position and evaluates the body once. If the delegate calls it with 0 and 1,
                ' the body sees L_IDX 1 and then 2. A non-Nothing result is appended as is, and
                ' the closing XMatch then expects the last pass to have left the tokenizer at the
                ' body's close.
                If Me.mIfFalse.Count = 0 AndAlso Me.mFileLoopExecute IsNot Nothing Then
                    Dim t = Me.mStringTokenizer.TokenIndex
                    Dim i = Me.mStringTokenizer.Index
                    Dim p = StackClone(Me.mStringTokenizer.PushBack)
                    Dim tk = Me.mToken
                    'ファイル、またはシートのループ本体の処理を呼び出す
                    Dim repeated_str As String = Me.mFileLoopExecute.Invoke(user_data_value, loop_ident,
                        Function(loopIndex As Integer) As String
                            'ファイル、シートループ本体の[L_IDX]参照は0オフセット（[L_INDEX]=1となる)
                            Me.mLoopCount(loop_ident) = loopIndex + 1 'ループ変数を更新する

                            Me.mStringTokenizer.TokenIndex = t
                            Me.mStringTokenizer.Index = i
                            Me.mStringTokenizer.PushBack = StackClone(p)
                            Me.mStringTokenizer.ClearToken(t)
                            Me.mToken = tk

                            Me.SetStatus("EndArg")

                            Return Me.Statlist("")

                        End Function)

                    ' Nothing means no passes apply, so the unparsed body is skipped up to its
                    ' close.
                    If repeated_str Is Nothing Then
                        'ファイル繰り返し対象データが見つからなかった場合
                        SkipStringToNextMacroClose()
                    Else
                        vRet = vRet & repeated_str
                    End If

                    ' The key is removed even when Nothing was returned, because it was set to 1
                    ' before the call.
                    Me.mLoopCount.Remove(loop_ident)
                ElseIf 0 < Me.mIfFalse.Count Then
                    'これはループ回数０の判定の可能性がある
                    Me.SetStatus("EndArg")
                    vRet = vRet & Statlist("")
                Else
                    'ファイル繰り返しが設定と異なっていた場合
                    SkipStringToNextMacroClose()
                End If
            End If
            Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE)
            Me.PopStatus()
        Else
            vRet = vRet & "{%LOOP_FILE"
        End If
        Return vRet
    End Function


    ''' <summary>
    ''' CopyTo lists the elements from top to bottom and the Stack constructor pushes in list order,
    ''' so reversing preserves the order. Pushed a,b,c (top c) → copied [c,b,a] → reversed [a,b,c] →
    ''' pushed again, top c.
    ''' </summary>
    Private Function StackClone(Of T)(original As Stack(Of T)) As Stack(Of T)
        If original.Count = 0 Then
            Return New Stack(Of T)
        End If
        Dim arr(original.Count - 1) As T
        original.CopyTo(arr, 0)
        Array.Reverse(arr)
        Return New Stack(Of T)(arr)
    End Function


    ''' <summary>
    ''' Consumes tokens up to the macro close at the current nesting level, or EOF, leaving that
    ''' close current for the caller. A nested opener recurses and then steps past the inner close:
    ''' for `a{%X(b)}c` followed by the close, the skip stops at the outer close.
    ''' </summary>
    Private Sub SkipStringToNextMacroClose()
        While True
            If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMOPEN) Then
                Me.MoveNext()
                SkipStringToNextMacroClose()
            ElseIf Match(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE) OrElse
                    Match(StringTokenizerOfeDocArrangementClass.TokenDef.eEOF) Then
                Exit While
            End If
            MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Parses `[L_IDX(key)]` with the key in LoopIdentK status, ending at the closing bracket
    ''' token. Outside escape mode, an unknown key raises an error unless the statement is in a
    ''' suppressed branch, where nothing is emitted.
    ''' </summary>
    Private Function LoopIndexStatement(vRet As String) As String
        Dim key As String
        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN) Then
            MoveNext()
            Me.PushStatus()
            If 0 < Me.mEscape.Count Then
                'ループインデックスマクロ
                Me.SetStatus("LoopIdentK")
                key = Statlist("")
                ' Under TRY_CATCH, an index whose loop is active now is resolved immediately,
                ' because that loop's entry is removed before the escaping macro runs the text;
                ' any other key is re-emitted as `[L_IDX(key)]`.
                If Me.mEscape.Peek() = "TRY_CATCH" AndAlso Me.mLoopCount.ContainsKey(key) Then
                    'TRY_CATCHの中にLOOP_INDEXの引数がループ変数だた場合、実行済みただし
                    If Me.mIfFalse.Count = 0 Then
                        vRet = vRet & Me.mLoopCount(key)
                    End If
                Else
                    '判定に失敗した場合はTRY_CATCHであってもIFやループのマクロを含む可能性があるため、
                    'マクロ全体を評価するためのマクロ文字列を設定する。
                    vRet = "[L_IDX(" & key & ")]"
                End If
            Else
                Me.SetStatus("LoopIdentK")
                key = Statlist("")
                If Me.mIfFalse.Count = 0 Then
                    If Me.mLoopCount.ContainsKey(key) Then
                        vRet = vRet & Me.mLoopCount(key)
                    Else
                        Throw New Exception("マクロ実行エラー L_IDXで指定されたループキーワード(" & key & ")が存在しません。")
                    End If
                End If
            End If
            Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eKCLOSE)
            Me.PopStatus()
        Else
            ' L_IDX without an argument list is plain text followed by at most one literal token.
            vRet = vRet & "[L_IDX"
            vRet = vRet & Literal()
        End If
        Return vRet
    End Function

    ''' <summary>
    ''' Syntax is `{%IF(left op right, then, else)}`. Both branches are always parsed to keep the
    ''' token stream in step; the branch not taken is parsed with mIfFalse pushed, and its result is
    ''' discarded.
    ''' </summary>
    Private Function IfStatement(vRet As String) As String
        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eSOPEN) Then
            Me.PushStatus()
            MoveNext()
            ' Inside an escaping macro, the condition and both branches are rebuilt as text, with
            ' the operator token's text kept as written.
            If 0 < Me.mEscape.Count Then
                '比較文節を必要なコメントアウトを含めてテキスト出力する
                Dim repeat_str As New List(Of String) From {
                    "{%IF("}

                Me.SetStatus("LFactor")
                repeat_str.Add(Factor())

                repeat_str.Add(RelOp())

                Me.SetStatus("RFactor")
                repeat_str.Add(Factor())

                Me.SetStatus("Arg")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)
                repeat_str.Add(",")
                repeat_str.Add(Statlist(""))

                Me.SetStatus("EndArg")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)
                repeat_str.Add(",")
                repeat_str.Add(Statlist(""))
                repeat_str.Add(")}")
                vRet = String.Join("", repeat_str)
            ElseIf Me.Relation() Then
                Me.SetStatus("Arg")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)
                'Statlistの再帰呼び出し
                vRet = vRet & Statlist("")

                Me.SetStatus("EndArg")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)

                '条件式が真の場合、偽の場合の引数は読み飛ばす
                Me.mIfFalse.Push(True)
                Me.Statlist("")
                Me.mIfFalse.Pop()
            Else
                Me.SetStatus("Arg")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)
                'IfFalseを評価スタックに積んでStatlistの再帰呼び出し
                Me.mIfFalse.Push(True)
                Statlist("")
                'IfFalseを評価スタックからPOP
                Me.mIfFalse.Pop()
                Me.SetStatus("EndArg")
                Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eCOMMA)
                'Statlistの再帰呼び出し
                vRet = vRet & Statlist("")
            End If
            Me.XMatch(StringTokenizerOfeDocArrangementClass.TokenDef.eMCLOSE)
            Me.PopStatus()
        Else
            vRet = vRet & "{%IF"
            vRet = vRet & Literal()
        End If
        Return vRet
    End Function

    ''' <summary>
    ''' LFactor status ends the left operand at the first relational operator, and RFactor ends the
    ''' right operand at the comma before the branches.
    ''' </summary>
    Private Function Relation() As Boolean
        Dim left As String
        Dim right As String
        Dim fugo As String
        Me.SetStatus("LFactor")
        left = Factor()
        fugo = RelOp()
        Me.SetStatus("RFactor")
        right = Factor()
        '条件判定
        Return Compare(left, fugo, right)
    End Function

    ''' <summary>
    ''' Compares as decimals when both sides are numeric, otherwise as strings, so "10" &gt; "9" is
    ''' True but "10a" &gt; "9" is False because '1' sorts before '9'. Len counts every character,
    ''' signs and decimal points included. The operator is trimmed, both orders of &gt;=, &lt;= are
    ''' accepted, and an unknown operator gives False.
    ''' </summary>
    Private Function Compare(vLeftString As String, vFugo As String, vRightString As String) As Boolean
        Dim vret As Boolean
        If IsNumeric(vLeftString) AndAlso IsNumeric(vRightString) Then
            If Len(vLeftString) > 18 OrElse Len(vRightString) > 18 Then
                Throw New Exception("マクロの比較式で19桁以上の数字の比較をすることができません。文字として比較したい場合はオペランドに数字以外の文字を含めてください。")
            End If
            Select Case Trim(vFugo)
                Case ">"
                    vret = CDec(vLeftString) > CDec(vRightString)
                Case "<"
                    vret = CDec(vLeftString) < CDec(vRightString)
                Case ">=", "=>"
                    vret = CDec(vLeftString) >= CDec(vRightString)
                Case "<=", "=<"
                    vret = CDec(vLeftString) <= CDec(vRightString)
                Case "="
                    vret = CDec(vLeftString) = CDec(vRightString)
                Case "!=", "<>"
                    vret = CDec(vLeftString) <> CDec(vRightString)
                Case Else
                    vret = False
            End Select
        Else
            Select Case Trim(vFugo)
                Case ">"
                    vret = vLeftString > vRightString
                Case "<"
                    vret = vLeftString < vRightString
                Case ">=", "=>"
                    vret = vLeftString >= vRightString
                Case "<=", "=<"
                    vret = vLeftString <= vRightString
                Case "="
                    vret = vLeftString = vRightString
                Case "!=", "<>"
                    vret = vLeftString <> vRightString
                Case Else
                    vret = False
            End Select
        End If
        Return vret
    End Function

    ''' <summary>
    ''' The operand ends where the caller's status says: at a relational operator for the left side,
    ''' at the comma for the right side.
    ''' </summary>
    Private Function Factor() As String
        Return Statlist("")
    End Function

    ''' <summary>
    ''' Requires a relational operator token, advances past it and returns its raw text; any other
    ''' token is a syntax error quoting its text.
    ''' </summary>
    Private Function RelOp() As String
        RelOp = ""
        If Match(StringTokenizerOfeDocArrangementClass.TokenDef.eEQ) _
            OrElse Match(StringTokenizerOfeDocArrangementClass.TokenDef.eNE) _
            OrElse Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLT) _
            OrElse Match(StringTokenizerOfeDocArrangementClass.TokenDef.eGT) _
            OrElse Match(StringTokenizerOfeDocArrangementClass.TokenDef.eLE) _
            OrElse Match(StringTokenizerOfeDocArrangementClass.TokenDef.eGE) _
        Then
            RelOp = RelOp & mToken.str
            MoveNext()
        Else
            Throw New System.Exception("文法エラー:" & mToken.str)
        End If
    End Function

    ''' <summary>
    ''' In argument statuses, escaped bar and comma tokens become "|" and ","; they keep their raw
    ''' text only while escaping and nested deeper than the escaping macro's own frame, so the
    ''' rebuilt text stays escaped when that macro parses it again. Tab and line-break tokens become
    ''' control characters; other statuses pass the raw token text.
    ''' </summary>
    Private Function Literal() As String
        Literal = ""
        If GetConditionByStatus() Then
            Select Case GetStatus()
                Case "LFactor", "RFactor", "Arg", "EndArg", "MacroArg"
                    If mToken.def = StringTokenizerOfeDocArrangementClass.TokenDef.eVBAR2 Then
                        Literal = Literal & If(0 < Me.mEscape.Count AndAlso mEscapeDepth < mStatus.Count, mToken.str, "|")
                    ElseIf mToken.def = StringTokenizerOfeDocArrangementClass.TokenDef.eVBCOMMA Then
                        Literal = Literal & If(0 < Me.mEscape.Count AndAlso mEscapeDepth < mStatus.Count, mToken.str, ",")
                    ElseIf mToken.def = StringTokenizerOfeDocArrangementClass.TokenDef.eTAB Then
                        Literal = Literal & vbTab
                    ElseIf mToken.def = StringTokenizerOfeDocArrangementClass.TokenDef.eCRETURN Then
                        Literal = Literal & vbCr
                    ElseIf mToken.def = StringTokenizerOfeDocArrangementClass.TokenDef.eLINEFEED Then
                        Literal = Literal & vbLf
                    ElseIf mToken.def = StringTokenizerOfeDocArrangementClass.TokenDef.eCRLF Then
                        Literal = Literal & vbCrLf
                    Else
                        Literal = Literal & mToken.str
                    End If
                Case Else
                    Literal = Literal & mToken.str
            End Select
            MoveNext()
        End If
    End Function

    ''' <summary>
    ''' Consumes the expected token or throws an error naming the expected and actual tokens, the
    ''' text and the line number.
    ''' </summary>
    Private Sub XMatch(vNumber As Integer)
        If vNumber = mToken.def Then
            mStringTokenizer.MoveNext()
            mToken = mStringTokenizer.Current
        Else
            Dim msg As String
            msg = "文法エラー:次のトークン=""" & CType(vNumber, StringTokenizerOfeDocArrangementClass.TokenDef).ToString() & " 現在のトークン=""" & mToken.def.ToString & """"
            msg = msg _
                & " 文字列=""" & mToken.str & """" _
                & " 行数=" & mToken.lineNo
            Throw New System.Exception(msg)
        End If
    End Sub

    ''' <summary>
    ''' Tests the current token without consuming it.
    ''' </summary>
    Private Function Match(vNumber As Integer) As Boolean
        Return vNumber = mToken.def
    End Function

    Private Sub MoveNext()
        mStringTokenizer.MoveNext()
        mToken = mStringTokenizer.Current
    End Sub


    ''' <summary>
    ''' Thread numbers start at 1, so ThreadOfNumber(Count) is the top frame.
    ''' </summary>
    Private Function GetStatus() As String
        If mStatus.Count = 0 Then
            Return "Literal"
        Else
            Return mStatus.ThreadOfNumber(mStatus.Count).DataValue("St")
        End If
    End Function


    ''' <summary>
    ''' Writes the status into the top frame; callers push a frame first and then set it again as
    ''' they move through a construct's parts, for example LoopIdent → LoopCount → EndArg.
    ''' </summary>
    Private Sub SetStatus(vSt As String)
        mStatus.ThreadOfNumber(mStatus.Count).AddData(vSt, "St")
    End Sub

    ''' <summary>
    ''' The new frame has no status until SetStatus is called.
    ''' </summary>
    Private Sub PushStatus()
        mStatus.CreateThread("")
    End Sub

    ''' <summary>
    ''' Removes the top frame; popping an empty stack does nothing.
    ''' </summary>
    Private Sub PopStatus()
        If mStatus.Count <> 0 Then
            mStatus.RemoveDataOfNumber(mStatus.Count)
        End If
    End Sub


End Class
