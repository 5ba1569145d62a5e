' Shared helpers for small console tools: parsing and rebuilding command-line arguments, splitting
' command strings, Python-style integer ranges and enumeration, sentinel-driven generators, null
' checks, swaps, timed retries, locks, console stream encoding control and wildcard file-name
' matching. Argument data is a dictionary from lower-case switch name to its list of values, and
' the empty name holds positional values. ParseArgs produces that dictionary,
' ConvertParameterToArgumentsString turns it back into a command line, and the SimpleArgumets pair
' writes it to tab and newline text and reads it back. ParseArgs walks its input through
' Enumerate, the executable splitter walks characters through Range, and ReversedRange is computed
' on top of Range. The file-based Lock waits for its file through Retry with no time limit, and
' Lock and ManageStandardInputOutputEncoding undo in Dispose what their constructors set up.
Option Strict On
Option Explicit On
Imports eDocArrangement2Lib
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Global.BelvoRo
''' <summary>
''' 標準クラス
''' </summary>
Public Class Standard

#Region "コマンドライン引数操作サブルーチン"

    ''' <summary>コマンドラインの引数を連想配列にパラメータとして格納する</summary>
    ''' <param name="args">コマンドライン引数</param>
    ''' <param name="switchSpecifications">
    ''' スイッチ仕様<br/>
    ''' null の場合、すべてのスイッチ付きのコマンドライン引数は、スイッチ名の後にデータが続くものと判断します。<br/>
    ''' 指定した場合、キーにスイッチ名を、値にスイッチの取り得る項目数（可変長の場合は Integer.MaxValue）を格納します。<br/>
    ''' コマンドライン引数のスイッチ名は小文字に変換して照合するため、スイッチ名は、すべて小文字を格納します。<br/>
    ''' スイッチ仕様に存在しないスイッチが指定された場合、そのコマンドライン引数はデータとして判断します。<br/>
    ''' なお、スイッチ名は先頭の ‘-’ を含めるべきではありません。
    ''' </param>
    ''' <param name="excludedSwitches">
    ''' スイッチ仕様に存在しないスイッチが指定された場合、そのスイッチ名（小文字、重複なし）が格納されます。<br/>
    ''' 命令は実行前に一旦このリストをクリアする点に留意してください。
    ''' </param>
    ''' <param name="detectInvalidSwitchesForVarargs">
    ''' こちらが true の場合、可変長なスイッチの値の途中でも無効なスイッチを検出します。
    ''' </param>
    ''' <returns>
    ''' 解析されたコマンドライン引数<br/>
    ''' キーにコマンドライン引数のスイッチ名（スイッチが指定されていない場合、空文字列 (String.Empty)）、
    ''' 値に指定されたコマンドライン引数を格納します。<br/>
    ''' スイッチが指定されていないコマンドライン引数がない場合、キーに空文字列 (String.Empty) は含まれません。<br/>
    ''' 同じスイッチ名が 2 回以上指定された場合、その値は同じリストに順に追加されます。<br/>
    ''' スイッチ名は小文字で格納されます。
    ''' </returns>
    Public Shared Function ParseArgs(
        args As IEnumerable(Of String),
        Optional switchSpecifications As Dictionary(Of String, Integer) = Nothing,
        Optional excludedSwitches As List(Of String) = Nothing,
        Optional detectInvalidSwitchesForVarargs As Boolean = False) As Dictionary(Of String, List(Of String))

        ' A count of Integer.MaxValue marks a variable-length switch. The fixed-count branch below
        ' requires a smaller count, so this value is never decremented and the switch keeps
        ' collecting values until another recognised switch appears.
        Const MAX_COUNT As Integer = Integer.MaxValue
        Const EMPTY_SWITCH_NAME As String = ""
        Const PARAMETER_SEPARATOR As String = "--"

        ' Once a "--" separator sets this, every remaining element goes to the positional list,
        ' including elements that start with "-".
        Dim parameterValueOnly As Boolean = False
        ' Values of variable-length switches lose this quote at both ends. When no specification
        ' is given, every value does.
        Dim stringQuote As String = "'"

        ' currentName and currentCount track the switch now receiving values and how many more it
        ' takes. The empty name means values are positional.
        Dim currentName As String = EMPTY_SWITCH_NAME
        Dim currentCount As Integer = 0
        ' Used as a set, so an invalid switch given several times is reported once.
        Dim invalidSwitchNames As New Dictionary(Of String, Boolean)
        ' The positional list is created up front so values can be appended without checks. It is
        ' removed at the end if nothing landed in it.
        Dim enumCollection As New Dictionary(Of String, List(Of String)) From {{EMPTY_SWITCH_NAME, New List(Of String)}}

        For Each key As Standard.IndexValuePair(Of String) In Enumerate(args)
            Dim index As Integer = key.Index
            Dim element As String = key.Value

            If parameterValueOnly Then
                ' args にはパラメータの値を追加
                enumCollection(EMPTY_SWITCH_NAME).Add(element)
            ElseIf 0 < currentCount AndAlso currentCount < Integer.MaxValue Then
                ' args には直後の数のパラメータの値のみ追加
                enumCollection(currentName).Add(element)
                ' A fixed-count switch takes the next N elements verbatim, with no switch
                ' detection and no quote stripping. With {"n": 2}, the input -n -x 'y' gives n =
                ' ["-x", "'y'"].
                currentCount -= 1
                ' After its last expected value, further values go back to the positional list.
                If currentCount <= 0 Then currentName = EMPTY_SWITCH_NAME
            ElseIf switchSpecifications Is Nothing AndAlso element = PARAMETER_SEPARATOR Then
                parameterValueOnly = True
            Else
                ' Any element starting with "-" is a switch candidate, and its name is the rest in
                ' lower case, so "-Out" and "-out" share one entry. Without a specification, a
                ' bare "-" yields the empty name, so the values after it join the positional list.
                Dim isSwitch = element.StartsWith("-")
                If isSwitch Then
                    Dim switchName As String = element.Substring(1).ToLower
                    If switchSpecifications Is Nothing Then
                        currentName = switchName
                        ' Without a specification every switch is variable-length.
                        currentCount = MAX_COUNT
                    ElseIf switchSpecifications.ContainsKey(switchName) Then
                        currentName = switchName
                        ' A count of 0 makes a flag switch, which is finished after its list is
                        ' created below.
                        currentCount = switchSpecifications(currentName)
                    Else
                        ' 無効なスイッチ
                        isSwitch = False
                        ' 可変長なスイッチの値の途中では、detectInvalidSwitchesForVarargs が真の場合だけ無効なスイッチを検出する
                        If detectInvalidSwitchesForVarargs OrElse currentCount < Integer.MaxValue Then
                            ' 大文字小文字を除き同一の値を安全に上書きする
                            invalidSwitchNames(switchName) = True
                        End If
                    End If
                End If
                ' Every recognised switch therefore appears in the result even with no values. A
                ' flag switch with count 0, for example, maps to an empty list.
                If Not enumCollection.ContainsKey(currentName) Then
                    ' args を初期化
                    enumCollection(currentName) = New List(Of String)
                End If
                If isSwitch Then
                    ' A flag switch consumes nothing, so later values return to the positional
                    ' list.
                    If currentCount = 0 Then
                        currentName = EMPTY_SWITCH_NAME
                    End If
                Else
                    ' A data element goes to the current switch, or to the positional list when
                    ' currentName is empty.
                    Dim str As String = element
                    ' Quote stripping applies to every value when there is no specification. With
                    ' a specification it applies only to values of variable-length switches, so
                    ' positional values stay as given unless the specification maps the empty name
                    ' to Integer.MaxValue. 'a b' becomes a b, while a lone ' is kept because the
                    ' length must exceed 1.
                    If switchSpecifications Is Nothing OrElse
                        switchSpecifications.ContainsKey(currentName) AndAlso switchSpecifications(currentName) = Integer.MaxValue Then
                        If 1 < str.Length AndAlso str.StartsWith(stringQuote) AndAlso str.EndsWith(stringQuote) Then str = str.Substring(1, str.Length - 2)
                    End If
                    enumCollection(currentName).Add(str)
                End If
            End If
        Next

        If enumCollection.ContainsKey(EMPTY_SWITCH_NAME) AndAlso enumCollection(EMPTY_SWITCH_NAME).Count = 0 Then
            enumCollection.Remove(EMPTY_SWITCH_NAME)
        End If

        ' 無効なスイッチを収集
        If excludedSwitches IsNot Nothing Then
            excludedSwitches.Clear()
            If 0 < invalidSwitchNames.Count Then
                excludedSwitches.AddRange(invalidSwitchNames.Keys)
            End If
        End If

        Return enumCollection
    End Function

    ''' <summary>
    ''' Windows OS コマンド文字列を実行ファイル名とパラメータ文字列に分割する<br/>
    ''' 実行ファイル名はダブルクォートで囲むことができます。<br/>
    ''' 配列の個数は 2 個以下です。
    ''' </summary>
    ''' <param name="command">Windows OS コマンド文字列</param>
    ''' <returns>実行ファイル名とパラメータ文字列の配列を返す</returns>
    Public Shared Function SplitExecuteFileNameAndParametersInCommandString(command As String) As String()
        ' cmdWord collects the executable name without its quotes. PositionAmongParameters becomes
        ' the index just after the name's end (a space or the closing quote), and the scan stops
        ' on the next iteration.
        Dim cmdWord As New StringBuilder
        Dim PositionAmongParameters As Integer = 0
        Dim isInString As Boolean = False
        command = command.Trim
        ' Example: for "dir\a b.exe" -x 1 with the quotes, the opening quote starts quoted mode
        ' and characters up to the closing quote are collected. The position becomes the index
        ' after that quote, and the trimmed rest gives ["dir\a b.exe", "-x 1"].
        For Each I As Integer In Range(command.Length)
            ' パラメータ文字列に到達したら処理を打ち切る
            If 0 < PositionAmongParameters Then Exit For

            Dim elm As Char = command(I)
            If isInString Then
                ' Inside quotes only a closing quote ends the name, so spaces are kept. An
                ' unclosed quote leaves the position at 0, so the whole rest becomes the name and
                ' no parameter string is returned.
                If elm = """"c Then
                    PositionAmongParameters = I + 1
                Else
                    cmdWord.Append(elm)
                End If
            Else
                ' Only a space separates here; a tab stays part of the name. A quote met outside
                ' quotes, even in mid-word, switches to quoted mode and is dropped, so ab"c d" x
                ' yields "abc d" and "x".
                If elm = " "c Then
                    PositionAmongParameters = I + 1
                    Continue For
                ElseIf elm = """"c Then
                    isInString = True
                    Continue For
                End If
                cmdWord.Append(elm)
            End If
        Next

        Dim result As New List(Of String)
        Dim exeFileName As String = cmdWord.ToString
        ' An empty name yields an empty array even when parameters follow, as for a leading pair
        ' of quotes with nothing between them. The result therefore has 0, 1 or 2 items.
        If 0 < exeFileName.Length Then
            result.Add(exeFileName)
            If 0 < PositionAmongParameters Then
                ' Trimming removes the separating spaces. A remainder of only spaces adds no
                ' second item.
                Dim cmdParameter As String = command.Substring(PositionAmongParameters).Trim
                If 0 < cmdParameter.Length Then
                    result.Add(cmdParameter)
                End If
            End If
        End If

        Return result.ToArray
    End Function

    ''' <summary>単一のコマンド文字列を個々の文字列に分割する<br/>
    ''' ダブルクォートで囲まれた部分の内部の空白文字は区切りとしません。<br/>
    ''' ダブルクォート内で連続する 2 つのダブルクォートは、ダブルクォート自体を表します。<br/>
    ''' ダブルクォートはすべて消えます。（両端に存在しても消えます）
    ''' </summary>
    ''' <param name="command">単一のコマンド文字列</param>
    ''' <returns>分割されたコマンドを各項目に格納した配列</returns>
    Public Shared Function SplitCommandString(command As String) As String()
        ' Tab, CR and LF separate tokens as well as this space.
        Const SEPARATOR As Char = " "c
        Const DQUOTE As Char = """"c

        ' The scanner has three states: Raw is inside an unquoted token, DoubleQuote is inside
        ' quotes, and Separator is between tokens. Scanning starts in Raw because the trimmed
        ' string begins with a non-whitespace character.
        Dim result As New List(Of String)
        Dim splitString As New StringBuilder
        Dim status As SplitStringStatus = SplitStringStatus.Raw
        command = command.Trim
        For i As Integer = 0 To command.Length - 1
            Dim chr As Char = command.Chars(i)
            ' NullChar stands for "no next character", so a closing quote at the very end falls
            ' into the Case Else branch below.
            Dim nextChar As Char = If(i < command.Length - 1, command.Chars(i + 1), ControlChars.NullChar)

            Select Case status
                Case SplitStringStatus.DoubleQuote
                    If chr = DQUOTE Then
                        Select Case nextChar
                            ' A closing quote followed by whitespace ends the token at once, which
                            ' keeps an empty quoted token: "" a gives ["", "a"].
                            Case ControlChars.Tab, ControlChars.Lf, ControlChars.Cr, SEPARATOR
                                status = SplitStringStatus.Separator
                                result.Add(splitString.ToString)
                                splitString.Clear()
                                Continue For
                            Case DQUOTE
                                ' エスケープされたダブルクォート
                                splitString.Append(chr)
                                ' Advancing the loop variable skips the second quote of the pair,
                                ' so "a""b" yields a"b.
                                i += 1
                                Continue For
                            ' A quote followed by any other character returns to Raw and keeps
                            ' building the same token, so "ab"cd yields abcd.
                            Case Else
                                ' ダブルクォートの終わり
                                status = SplitStringStatus.Raw
                        End Select
                    Else
                        ' ダブルクォート内は空白文字も区切りとしない
                        splitString.Append(chr)
                    End If
                ' Runs of whitespace between tokens produce no empty tokens.
                Case SplitStringStatus.Separator
                    Select Case chr
                        Case ControlChars.Tab, ControlChars.Lf, ControlChars.Cr, SEPARATOR
                            Continue For
                        Case DQUOTE
                            status = SplitStringStatus.DoubleQuote
                            Continue For
                        Case Else
                            status = SplitStringStatus.Raw
                            splitString.Append(chr)
                    End Select
                ' In Raw, whitespace ends the token and a quote opens a quoted section inside the
                ' same token, so a"b c"d yields "ab cd".
                Case Else
                    Select Case chr
                        Case ControlChars.Tab, ControlChars.Lf, ControlChars.Cr, SEPARATOR
                            status = SplitStringStatus.Separator
                            result.Add(splitString.ToString)
                            splitString.Clear()
                        Case DQUOTE
                            status = SplitStringStatus.DoubleQuote
                        Case Else
                            splitString.Append(chr)
                    End Select
            End Select
        Next
        ' The last token is added only if it is non-empty. A lone "" therefore gives an empty
        ' array, while "" a keeps its empty first token. An unclosed quote runs to the end of the
        ' string.
        If 0 < splitString.Length Then result.Add(splitString.ToString)

        Return result.ToArray
    End Function

    Private Enum SplitStringStatus
        Raw
        DoubleQuote
        Separator
    End Enum

    ''' <summary>コマンドラインの引数を表す連想配列をコマンドライン引数文字列に変換する<br/>
    ''' 値はダブルクォートで囲み、値の中のダブルクォートと末尾の ‘\’ はエスケープします。
    ''' </summary>
    ''' <param name="param">コマンドラインの引数を表す連想配列</param>
    ''' <param name="oneByOne">
    ''' true の場合、値ごとにスイッチを繰り返す（-a "x" -a "y"）<br/>
    ''' false の場合、スイッチの後に値を並べる（-a "x" "y"）
    ''' </param>
    ''' <returns>コマンドライン引数文字列</returns>
    Public Shared Function ConvertParameterToArgumentsString(param As Dictionary(Of String, List(Of String)), Optional oneByOne As Boolean = False) As String
        ' Matches the run of backslashes at the very end of a value.
        Dim replaceRegex As New Regex("\\+$")
        Dim stringTypeReference As Func(Of String, String) =
            Function(elem_ As String) As String
                ' Each trailing run of backslashes is doubled, so a\ becomes a\\ and the run just
                ' before the added closing quote has an even length.
                Return replaceRegex.Replace(elem_, Function(m As Match)
                                                       Dim backslashes As String = m.Groups(0).Value
                                                       Return backslashes & backslashes
                                                   End Function)
            End Function
        Dim stringValue As Func(Of String, String) =
            Function(elem_ As String) As String
                ' Quotes are doubled first, then trailing backslashes, and then the value is
                ' wrapped. He said "hi" becomes "He said ""hi""", which matches the pair rule of
                ' SplitCommandString.
                Return """" & stringTypeReference(elem_.Replace("""", """""")) & """"
            End Function

        Dim lst = New List(Of String)
        For Each P As KeyValuePair(Of String, List(Of String)) In param
            ' Every key becomes "-key", including the empty positional key, which becomes a bare
            ' "-". ParseArgs without a specification reads a bare "-" back as the empty name.
            Dim sset = New List(Of String) From {String.Format("-{0}", P.Key)}
            ' A key with no values is emitted as the switch alone.
            If 0 < P.Value.Count Then
                If oneByOne Then
                    ' Joining with " -key " repeats the switch between values. Key a with values x
                    ' and y gives -a "x" -a "y" instead of -a "x" "y".
                    sset.Add(String.Join(String.Format(" -{0} ", P.Key), P.Value.Select(stringValue)))
                Else
                    sset.AddRange(P.Value.Select(stringValue))
                End If
            End If
            lst.Add(String.Join(" ", sset))
        Next

        ' Entries follow the dictionary's enumeration order.
        Return String.Join(" ", lst)
    End Function

    ''' <summary>コマンドラインの引数を表す文字列を連想配列に変換する<br/>
    ''' ConvertParameterToSimpleArgumetsFormat の逆変換</summary>
    ''' <param name="simpleArgumets">コマンドラインの引数を表す文字列</param>
    ''' <returns>コマンドラインの引数を表す連想配列</returns>
    Public Shared Function ConvertSimpleArgumetsFormatToParameter(simpleArgumets As String) As Dictionary(Of String, List(Of String))
        Dim result As New Dictionary(Of String, List(Of String))
        ' There is one line per key, split on LF. The first tab-separated field is the key and the
        ' rest are values. A later line with the same key replaces the earlier one, and an empty
        ' input yields a single empty key with no values.
        For Each line As String In simpleArgumets.Trim.Split(CChar(vbLf))
            Dim elms As String() = line.Split(CChar(vbTab))
            result(elms(0)) = elms.Skip(1).Select(
                Function(elem_ As String) As String
                    ' A stored \\ is parked as NUL before the other escapes are expanded, so \\n
                    ' becomes a backslash followed by n rather than a newline. NUL is then turned
                    ' back into one backslash.
                    Dim v As String = elem_.Replace("\\", vbNullChar).Replace("\n", vbLf).Replace("\r", vbCr).Replace("\t", vbTab).Replace(vbNullChar, "\")
                    Return v
                End Function).ToList
        Next
        Return result
    End Function

    ''' <summary>コマンドラインの引数を表す連想配列を文字列に変換する<br/>
    ''' 文字列は行間が改行文字、列間がタブ文字で、値の中の ‘\’ や改行文字などはエスケープして表す
    ''' </summary>
    ''' <param name="param">コマンドラインの引数を表す連想配列</param>
    ''' <returns>コマンドラインの引数を表す文字列</returns>
    Public Shared Function ConvertParameterToSimpleArgumetsFormat(param As Dictionary(Of String, List(Of String))) As String
        Dim lst = New List(Of String)
        For Each P As KeyValuePair(Of String, List(Of String)) In param
            ' Keys are written as they are; only values are escaped.
            Dim sset = New List(Of String) From {P.Key}
            sset.AddRange(P.Value.Select(
                          Function(elem_ As String) As String
                              ' Backslashes are doubled first so that the backslashes added for
                              ' \t, \r and \n are not doubled again. A value a<tab>b\ is written
                              ' as a\tb\\, which the reverse conversion restores.
                              Return elem_.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
                          End Function))
            lst.Add(String.Join(vbTab, sset))
        Next
        Return String.Join(vbLf, lst)
    End Function

#End Region

#Region "数列操作"

    ''' <summary>プログラミング言語 Python における range と等価の数列を提供する（※後置排他法）</summary>
    ''' <param name="stop">最大値（の次）</param>
    ''' <returns>数列</returns>
    Public Shared Function Range([stop] As Integer) As IEnumerable(Of Integer)
        ' Range(0, stop) picks step -1 when stop is not positive. So Range(5) yields 0 to 4,
        ' Range(-3) yields 0, -1, -2, and Range(0) is empty.
        Return Range(0, [stop])
    End Function

    ''' <summary>プログラミング言語 Python における range と等価の数列を提供する（※後置排他法）</summary>
    ''' <param name="start">最小値</param>
    ''' <param name="stop">最大値（の次）</param>
    ''' <returns>数列</returns>
    Public Shared Function Range(start As Integer, [stop] As Integer) As IEnumerable(Of Integer)
        ' The step sign follows the direction, so Range(3, 0) yields 3, 2, 1.
        Return Range(start, [stop], If(start < [stop], 1, -1))
    End Function

    ''' <summary>プログラミング言語 Python における range と等価の数列を逆順に提供する（※後置排他法）</summary>
    ''' <param name="stop">最大値（の次）</param>
    ''' <returns>数列</returns>
    Public Shared Function ReversedRange([stop] As Integer) As IEnumerable(Of Integer)
        ' ReversedRange(5) yields 4, 3, 2, 1, 0.
        Return ReversedRange(0, [stop])
    End Function

    ''' <summary>プログラミング言語 Python における range と等価の数列を逆順に提供する（※後置排他法）</summary>
    ''' <param name="start">最小値</param>
    ''' <param name="stop">最大値（の次）</param>
    ''' <returns>数列</returns>
    Public Shared Function ReversedRange(start As Integer, [stop] As Integer) As IEnumerable(Of Integer)
        Return ReversedRange(start, [stop], If(start < [stop], 1, -1))
    End Function

    ''' <summary>プログラミング言語 Python における range と等価の数列を逆順に提供する（※後置排他法）</summary>
    ''' <param name="start">最小値</param>
    ''' <param name="stop">最大値（の次）</param>
    ''' <param name="step">増分（0を除く整数）</param>
    ''' <returns>数列</returns>
    Public Shared Function ReversedRange(start As Integer, [stop] As Integer, [step] As Integer) As IEnumerable(Of Integer)
        ' The remainder is the distance from the forward range's last element to stop. VB Mod
        ' takes the dividend's sign, so this also works for negative steps. (0, 10, 3) gives 10
        ' Mod 3 = 1, so the call is Range(9, -1, -3) = 9, 6, 3, 0. (10, 0, -3) gives -10 Mod -3 =
        ' -1, so the call is Range(1, 11, 3) = 1, 4, 7, 10.
        Dim unitSteps As Integer = ([stop] - start) Mod [step]
        ' An exact multiple leaves remainder 0, which is replaced by step. (0, 9, 3) therefore
        ' starts at 6, the last element of 0, 3, 6.
        If unitSteps = 0 Then unitSteps = [step]
        ' The new stop is start moved one unit past it, so start itself is included. Equal bounds
        ' or wrong-direction inputs stay empty: (5, 5, 1) becomes Range(4, 4, -1). A step of 0
        ' raises DivideByZeroException from the Mod at call time.
        Return Range([stop] - unitSteps, start - (If(0 < [step], 1, -1)), [step] * -1)
    End Function

    ''' <summary>プログラミング言語 Python における range と等価の数列を提供する（※後置排他法）</summary>
    ''' <param name="start">最小値</param>
    ''' <param name="stop">最大値（の次）</param>
    ''' <param name="step">増分（0を除く整数）</param>
    ''' <returns>数列</returns>
    Public Shared Iterator Function Range(start As Integer, [stop] As Integer, [step] As Integer) As IEnumerable(Of Integer)
        ' Because this is an iterator, the check runs on the first MoveNext rather than when Range
        ' is called.
        If [step] = 0 Then Throw New Exception("step は 0 以外の整数を指定してください。")
        ' The sequence is empty when the bounds are equal or the step points away from stop.
        If start = [stop] OrElse start < [stop] AndAlso [step] < 0 OrElse [stop] < start AndAlso 0 < [step] Then Exit Function

        ' For ... To includes its end, so the sentinel is one short of stop. Range(0, 10, 3) uses
        ' 9 and yields 0, 3, 6, 9; Range(10, 0, -3) uses 1 and yields 10, 7, 4, 1.
        Dim sentinel As Integer = If(0 < [step], [stop] - 1, [stop] + 1)

        For counter As Integer = start To sentinel Step [step]
            Yield counter
        Next
    End Function

    ''' <summary>列挙のインデックスと値を格納した構造体</summary>
    ''' <typeparam name="T">格納する値の型</typeparam>
    Public Structure IndexValuePair(Of T)
        ''' <summary>
        ''' An immutable pair built by Enumerate. Deconstruct copies both values out through ByRef
        ''' arguments.
        ''' </summary>
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Value As T
        Public Sub New(index As Integer, value As T)
            Me.Index = index
            Me.Value = value
        End Sub
        Public Sub Deconstruct(ByRef index As Integer, ByRef value As T)
            index = Me.Index
            value = Me.Value
        End Sub
    End Structure

    ''' <summary>列挙のインデックスと値を提供する</summary>
    ''' <typeparam name="T">値の型</typeparam>
    ''' <param name="elements">列挙オブジェクト</param>
    ''' <param name="start">インデックスを開始する値</param>
    ''' <returns>列挙結果</returns>
    Public Shared Iterator Function Enumerate(Of T)(elements As IEnumerable(Of T), Optional start As Integer = 0) As IEnumerable(Of Standard.IndexValuePair(Of T))
        ' The sequence is lazy: the index starts at start and grows by one per element as it is
        ' enumerated. Start 1 over a, b gives (1, a), (2, b).
        Dim index As Integer = start
        For Each elm As T In elements
            Yield New Standard.IndexValuePair(Of T)(index, elm)
            index += 1
        Next
    End Function

    ''' <summary>列挙のインデックスと値を提供する</summary>
    ''' <typeparam name="T">値の型</typeparam>
    ''' <param name="elements">列挙オブジェクト</param>
    ''' <param name="start">インデックスを開始する値</param>
    ''' <returns>列挙結果</returns>
    Public Shared Function Enumerate(Of T)(elements As IEnumerable, Optional start As Integer = 0) As IEnumerable(Of Standard.IndexValuePair(Of T))
        ' Each element is cast to T as it is enumerated, so an element of another type raises
        ' InvalidCastException at that point.
        Return Enumerate(Of T)(elements.Cast(Of T), start)
    End Function

#End Region

#Region "Ieterate メソッド等"

    ''' <summary>
    ''' 指定したメソッドの戻り値が終了判定を満たすまでメソッドを実行するジェネレータ
    ''' </summary>
    ''' <param name="iterateMethod">繰り返し実行するメソッド</param>
    ''' <param name="sentinelMethod">終了判定を行うメソッド<br/>
    ''' iterateMethod が返却した値に対して真を返した場合、繰り返し処理を終了する
    ''' </param>
    ''' <returns>列挙オブジェクト<br/>
    ''' sentinelMethod が真を返した値は列挙対象にはしない
    ''' </returns>
    Public Shared Iterator Function Iterate(Of T)(iterateMethod As Func(Of T), sentinelMethod As Func(Of T, Boolean)) As IEnumerable(Of T)
        ' Each MoveNext calls iterateMethod once and tests the result. The sequence ends only when
        ' sentinelMethod returns True, and that value is not yielded.
        Do
            Dim elm As T = iterateMethod.Invoke
            If sentinelMethod.Invoke(elm) Then Exit Do
            Yield elm
        Loop
    End Function

    ''' <summary>
    ''' 終了判定を満たすまでメソッドを実行するジェネレータ
    ''' </summary>
    ''' <param name="sentinelMethod">終了判定を行うメソッド<br/>
    ''' iterateMethod の実行前に呼ばれ、真を返した場合、繰り返し処理を終了する
    ''' </param>
    ''' <param name="iterateMethod">繰り返し実行するメソッド</param>
    ''' <returns>列挙オブジェクト</returns>
    Public Shared Iterator Function Iterate(Of T)(sentinelMethod As Func(Of Boolean), iterateMethod As Func(Of T)) As IEnumerable(Of T)
        ' The condition is checked before every call, so if it is already True nothing runs and
        ' the sequence is empty.
        Do Until sentinelMethod.Invoke
            Dim elm As T = iterateMethod.Invoke
            Yield elm
        Loop
    End Function

    ''' <summary>
    ''' Casting wrapper for non-generic sequences; each element is cast when it is reached.
    ''' </summary>
    Public Shared Iterator Function Iterate(Of T)(elements As IEnumerable) As IEnumerable(Of T)
        For Each elm As T In elements.Cast(Of T)
            Yield elm
        Next
    End Function


#End Region


#Region "インスタンスの特性"
    ''' <summary>
    ''' 値が参照型の Null、かつ、Nullable 値型ではないか？<br/>
    ''' ※真でない場合、既定のインスタンスである可能性、Null 許容値（Nullable 値型）である可能性があります。
    ''' </summary>
    ''' <param name="value">判断する値</param>
    ''' <returns>判定結果</returns>
    Public Shared Function IsNull(value As Object) As Boolean
        ' IsNothing tests for a null reference. A value such as 0 is boxed into a non-null object
        ' and yields False.
        Return IsNothing(value)
    End Function

    ''' <summary>
    ''' 値が参照型の Null、または、長さ 0（空文字列 <c>String.Empty</c> など）か？
    ''' </summary>
    ''' <param name="value">値が Empty か null（<c>Nothing</c>） かどうかを示す論理型の値を判定します。</param>
    ''' <returns>判定結果</returns>
    Public Shared Function IsNullOrEmpty(value As Object) As Boolean
        ' Only strings are checked for length. Any other non-null object, even an empty array or
        ' list, yields False.
        Dim str As String = TryCast(value, String)
        Return (value Is Nothing) OrElse (str IsNot Nothing AndAlso String.IsNullOrEmpty(str))
    End Function

    ''' <summary>
    ''' 値が参照型の Null、長さ 0、または、空白文字だけを含んでいる文字列か？
    ''' </summary>
    ''' <param name="value">値が空か null（<c>Nothing</c>） かどうかを示す論理型の値を判定します。</param>
    ''' <returns>判定結果</returns>
    Public Shared Function IsNullOrWhiteSpace(value As Object) As Boolean
        ' Same rule as IsNullOrEmpty: non-string objects count only when they are Nothing.
        Dim str As String = TryCast(value, String)
        Return (value Is Nothing) OrElse (str IsNot Nothing AndAlso String.IsNullOrWhiteSpace(str))
    End Function

#End Region

#Region "ジェネリックなインスタンススワップ"

    ''' <summary>2 つのオブジェクトの参照元を入れ替える</summary>
    ''' <typeparam name="T">オブジェクトの型</typeparam>
    ''' <param name="a">オブジェクト A</param>
    ''' <param name="b">オブジェクト B</param>
    Public Shared Sub [Swap](Of T)(ByRef a As T, ByRef b As T)
        ' Works for any type through ByRef. For reference types the variables are re-pointed and
        ' the objects themselves are not copied.
        Dim temp As T = a
        a = b
        b = temp
    End Sub

    ''' <summary>2 つの値を入れ替える</summary>
    Public Shared Sub [Swap](ByRef a As Integer, ByRef b As Integer)
        ' Exchange stores b into a and returns a's old value, which then goes into b.
        b = Interlocked.Exchange(a, b)
    End Sub

    ''' <summary>2 つの値を入れ替える</summary>
    Public Shared Sub [Swap](ByRef a As Long, ByRef b As Long)
        b = Interlocked.Exchange(a, b)
    End Sub

    ''' <summary>2 つの値を入れ替える</summary>
    Public Shared Sub [Swap](ByRef a As Single, ByRef b As Single)
        b = Interlocked.Exchange(a, b)
    End Sub

    ''' <summary>2 つの値を入れ替える</summary>
    Public Shared Sub [Swap](ByRef a As Double, ByRef b As Double)
        b = Interlocked.Exchange(a, b)
    End Sub

    ''' <summary>2 つの文字列を入れ替える</summary>
    Public Shared Sub [Swap](ByRef a As String, ByRef b As String)
        ' The same pattern for strings, through the generic Exchange.
        b = Interlocked.Exchange(Of String)(a, b)
    End Sub

#End Region

#Region "Retry メソッド等"

    ''' <summary>リトライする間隔（ミリ秒）</summary>
    Private Const RETRY_WAIT_TIME As Integer = 200

    ''' <summary>リトライする最大回数（初回実行を除く）</summary>
    Private Const RETRY_MAX_COUNT As Integer = 15

    ''' <summary>リトライする最大時間（初回実行は除く）</summary>
    Private Const RETRY_MAX_TIMEOUT As Integer = 3000

    ''' <summary>指定されたメソッドが成功するまで既定時間実行する<br/>
    ''' 実行間隔（初回実行は除く）は 200 ミリ秒<br/>
    ''' 最大時間（初回実行を除く）は 3 秒
    ''' </summary>
    ''' <param name="targetMethod">実行対象のメソッド</param>
    ''' <returns>成否（真: 成功、偽: 失敗）</returns>
    Public Shared Function Retry(targetMethod As Func(Of Boolean)) As Boolean
        ' Uses the defaults: a 3000 ms limit, a 200 ms interval and no cancel check.
        Return Retry(targetMethod, Nothing, RETRY_MAX_TIMEOUT, RETRY_WAIT_TIME)
    End Function

    ''' <summary>
    ''' 指定されたメソッドが成功するまで指定された時間実行する<br/>
    ''' </summary>
    ''' <param name="targetMethod">実行対象のメソッド</param>
    ''' <param name="retryTimeoutMilliSeconds">最大時間（ミリ秒）（初回実行は除く）を経過しても失敗した場合打ち切る<br/>
    ''' （負数の場合は無制限に実行）</param>
    ''' <param name="retryWaitTimeMilliSeconds">実行間隔（ミリ秒）<br/>
    ''' 0 以下の場合は規定時間（200 ミリ秒）</param>
    ''' <returns>成否（真: 成功、偽: 失敗）</returns>
    Public Shared Function Retry(targetMethod As Func(Of Boolean),
                                 retryTimeoutMilliSeconds As Integer,
                                 Optional retryWaitTimeMilliSeconds As Integer = 0) As Boolean
        ' Passing Nothing for cancelMethod selects the never-cancel default of the main overload.
        Return Retry(targetMethod, Nothing, retryTimeoutMilliSeconds, retryWaitTimeMilliSeconds)
    End Function

    ''' <summary>
    ''' 成功する又は中断する、若しくは指定時間実行するまでもう一方のメソッドを実行する<br/>
    ''' </summary>
    ''' <param name="targetMethod">実行対象のメソッド</param>
    ''' <param name="cancelMethod">中断を行うメソッド<br/>
    ''' 省略した場合、中断しないメソッドが指定されたものと見做す。</param>
    ''' <param name="retryTimeoutMilliSeconds">最大時間（ミリ秒）（初回実行は除く）を経過しても失敗した場合打ち切る<br/>
    ''' （負数の場合は無制限に実行）</param>
    ''' <param name="retryWaitTimeMilliSeconds">実行間隔（ミリ秒）<br/>
    ''' 0 以下の場合は規定時間（200 ミリ秒）</param>
    ''' <returns>成否（真: 成功、偽: 失敗）</returns>
    Public Shared Function Retry(targetMethod As Func(Of Boolean), cancelMethod As Func(Of Boolean),
                                 retryTimeoutMilliSeconds As Integer,
                                 Optional retryWaitTimeMilliSeconds As Integer = 0) As Boolean
        ' A missing cancel check becomes one that never cancels.
        If cancelMethod Is Nothing Then cancelMethod = Function() False

        Dim result As Boolean = False
        Dim shortCircuits As Boolean = False

        Dim timeoutMilliSeconds As Integer = retryTimeoutMilliSeconds
        If retryWaitTimeMilliSeconds <= 0 Then retryWaitTimeMilliSeconds = RETRY_WAIT_TIME
        ' Every later attempt begins with a wait, so the limit for starting another round is the
        ' timeout minus one interval. With the defaults, a wait-and-attempt round begins only
        ' while elapsed time is under 2800 ms. The value is clamped at 0, and a negative timeout
        ' is handled in the loop condition.
        timeoutMilliSeconds -= retryWaitTimeMilliSeconds
        If timeoutMilliSeconds < 0 Then timeoutMilliSeconds = 0

        ' tryCount only moves from 0 to 1. It marks that the first attempt happened, so that
        ' attempt always runs and later ones are preceded by the delay.
        Dim tryCount As Integer = 0
        Dim sw As Stopwatch = Stopwatch.StartNew

        ' ※終了条件※ 成功、中断、若しくはタイムアウトであり、cancelMethod は成功判定の後に実行する
        Do While (tryCount = 0) OrElse (retryTimeoutMilliSeconds < 0 OrElse (sw.ElapsedMilliseconds < timeoutMilliSeconds))
            If 0 < tryCount Then
                ' Blocks the calling thread for the interval.
                Task.Delay(retryWaitTimeMilliSeconds).Wait()
            End If
            ' Exceptions from targetMethod or cancelMethod are not caught here and leave Retry.
            result = targetMethod.Invoke
            If result Then Exit Do
            ' Cancel is checked only after a failed attempt, so a success on the same attempt
            ' wins.
            shortCircuits = cancelMethod.Invoke
            If shortCircuits Then Exit Do
            If tryCount < 1 Then tryCount += 1
        Loop

        ' On a plain timeout the call is padded to return about one millisecond before the full
        ' timeout. For example, a timeout of 3000 with 2850 ms elapsed waits 149 ms. Success,
        ' cancellation, and unlimited or zero timeouts return at once.
        If Not (result OrElse shortCircuits) AndAlso 0 < (retryTimeoutMilliSeconds) Then
            Dim timeoutRest As Integer = CInt(retryTimeoutMilliSeconds - sw.ElapsedMilliseconds)
            timeoutRest -= 1  ' なくても動作に問題ないが、挙動がわかりやすくなる（リトライ時間と GC 等の処理時間の分、少し短くした方がいい）
            If 0 < timeoutRest Then Task.Delay(timeoutRest).Wait()
        End If
        sw.Stop()

        Return result
    End Function

#End Region

#Region "lock 操作"

    ''' <summary>
    ''' 指定オブジェクトを Lock し、メソッドを実行し戻り値を返す
    ''' </summary>
    ''' <typeparam name="T">値の型</typeparam>
    ''' <param name="lockObject">Lock 対象のオブジェクト</param>
    ''' <param name="action">Lock 中に実行するメソッド</param>
    ''' <returns>メソッド実行結果として返却される値</returns>
    Public Shared Function LockExecute(Of T)(lockObject As Object, action As Func(Of T)) As T
        ' SyncLock releases the lock even when action throws, and the exception reaches the
        ' caller.
        SyncLock lockObject
            Return action.Invoke
        End SyncLock
    End Function

    ''' <summary>
    ''' 指定オブジェクトを Lock し、メソッドを実行する
    ''' </summary>
    ''' <param name="lockObject">Lock 対象のオブジェクト</param>
    ''' <param name="action">Lock 中に実行するメソッド</param>
    Public Shared Sub LockExecute(lockObject As Object, action As Action)
        SyncLock lockObject
            action.Invoke()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Lock between processes backed by a file opened with FileShare.None: while one instance holds
    ''' the stream, other opens of the file fail. The constructor blocks until it gets the file, and
    ''' Dispose releases and deletes it.
    ''' </summary>
    Public Class Lock
        Implements IDisposable

        Private mFileName As String
        Private mStream As FileStream

        ''' <summary>
        ''' The default ".lock" resolves against the current directory. Its directory part is empty,
        ''' so no directory is created.
        ''' </summary>
        Public Sub New(Optional fileName As String = ".lock")
            mFileName = fileName
            Dim dir As String = Path.GetDirectoryName(mFileName)
            If 0 < dir.Length AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            ' A timeout of -1 makes Retry try every 200 ms with no limit, so the constructor
            ' returns only once the exclusive open succeeds. Any exception counts as a failed
            ' attempt, so a path that can never be opened keeps it waiting.
            Retry(Function()
                      Try
                          mStream = New FileStream(mFileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                      Catch ex As Exception
                          Return False
                      End Try
                      Return True
                  End Function, -1)
        End Sub

        ''' <summary>
        ''' disposed and thisForLock make Dispose run its cleanup once, even when it is called from
        ''' several threads.
        ''' </summary>
        Private disposed As Boolean = False
        Private ReadOnly thisForLock As New Object

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock thisForLock
                If disposed Then Exit Sub

                Dispose(True)
                GC.SuppressFinalize(Me)

                disposed = True
            End SyncLock
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            Try
                ' Closing the stream first releases the exclusive handle before the file is
                ' deleted. Errors are swallowed, so Dispose does not throw.
                mStream?.Dispose()
                File.Delete(mFileName)
            Catch ex As Exception

            End Try
        End Sub
    End Class

    ''' <summary>
    ''' <see cref="Console.OpenStandardXXXX()"/> と、
    ''' <see cref="Console.Set{IN|OUT|ERROR}(TextReader)"/> に代表される標準入出力ストリームの
    ''' エンコーディングプロパティの設定をスレッドセーフに行う<br/>
    ''' Dispose で元の標準入出力ストリームを復元します。<br/>
    ''' （Dispose 自体は例外を投げません）
    ''' </summary>
    Public Class ManageStandardInputOutputEncoding
        Implements IDisposable
        ''' <summary>
        ''' Chunk size for copying redirected standard input into memory.
        ''' </summary>
        Private Const READ_SIZE As Integer = 65536

        ''' <summary>
        ''' Encodings reported by the properties. They start as the console's current ones and
        ''' change only when a stream is replaced or detection runs.
        ''' </summary>
        Private mInputEncoding As System.Text.Encoding
        Private mOutputEncoding As System.Text.Encoding
        Private mErrorEncoding As System.Text.Encoding

        ''' <summary>
        ''' Original reader and writers are kept so Dispose can put them back. Nothing means that
        ''' stream was not replaced.
        ''' </summary>
        Private mStdinOriginalTextReader As TextReader
        Private mStdoutOriginalTextWriter As TextWriter
        Private mStderrOriginalTextWriter As TextWriter

        ''' <summary>
        ''' Replacement objects owned by this instance and disposed in Dispose.
        ''' </summary>
        Private mStdinMemoryStream As MemoryStream
        Private mStdinStreamReader As StreamReader
        Private mStdoutStreamWriter As StreamWriter
        Private mStderrStreamWriter As StreamWriter

        ''' <summary>
        ''' NewLine values to restore. Nothing means the newline was not changed.
        ''' </summary>
        Private mStdoutOriginalNewLine As String
        Private mStderrOriginalNewLine As String

        ''' <summary>
        ''' 標準入出力ストリームのエンコーディングを制御する
        ''' </summary>
        ''' <param name="stdinEncoding">標準入力エンコーディング<br/>
        ''' null の場合、Console.InputEncoding を入力ストリームに適用しない<br/>
        ''' ただし、encodingDetector に null 以外を指定している場合で Console.IsInputRedirected が True の場合
        ''' この処理の中で入力ストリームをすべて読み取っている都合上、判定したエンコーディングで再度 Console.SetIn メソッドが呼ばれる<br/>
        ''' </param>
        ''' <param name="stdoutEncoding">標準出力エンコーディング<br/>
        ''' null の場合、Console.OutputEncoding を適用しない</param>
        ''' <param name="stderrEncoding">標準エラーエンコーディング<br/>
        ''' null の場合、Console.OutputEncoding を適用しない</param>
        ''' <param name="encodingDetector">標準入力エンコーディング自動判定メソッド<br/>
        ''' null の場合、自動判定を行わない<br/>
        ''' 標準入力ストリーム自体は判定処理のため、メモリストリーム内に保存した後、閉じてしまいます。<br/>
        ''' 戻り値と InputEncoding プロパティは等価となります。<br/>
        ''' Console.IsInputRedirected が False の場合、Console.InputEncoding が適用されます。
        ''' </param>
        ''' <param name="outputLineFeed">
        ''' 標準出力と標準エラーの改行文字を Line Feed にするか<br/>
        ''' リダイレクトされている場合のみ適用されます。
        ''' </param>
        Public Sub New(Optional stdinEncoding As System.Text.Encoding = Nothing,
                       Optional stdoutEncoding As System.Text.Encoding = Nothing,
                       Optional stderrEncoding As System.Text.Encoding = Nothing,
                       Optional encodingDetector As Func(Of Stream, System.Text.Encoding) = Nothing,
                       Optional outputLineFeed As Boolean = False)
            mInputEncoding = Console.InputEncoding
            mOutputEncoding = Console.OutputEncoding
            mErrorEncoding = Console.Error.Encoding

            mStdinOriginalTextReader = Nothing
            mStdoutOriginalTextWriter = Nothing
            mStderrOriginalTextWriter = Nothing

            mStdinMemoryStream = Nothing
            mStdinStreamReader = Nothing
            mStdoutStreamWriter = Nothing
            mStderrStreamWriter = Nothing

            mStdoutOriginalNewLine = Nothing
            mStderrOriginalNewLine = Nothing

            ' Standard input is changed only when it is redirected. An interactive console keeps
            ' its reader, and InputEncoding stays Console.InputEncoding.
            If Console.IsInputRedirected Then
                ' Detection runs only when no explicit stdinEncoding is given. An explicit
                ' encoding takes the ElseIf branch even if a detector is also passed.
                If stdinEncoding Is Nothing AndAlso encodingDetector IsNot Nothing Then
                    ' 入力ストリームのエンコーディングを自動検出する場合
                    mStdinOriginalTextReader = Console.In
                    mStdinMemoryStream = New MemoryStream
                    Using subst As New BinaryReader(Console.OpenStandardInput())
                        While True
                            ' ReadBytes returns an empty array only at the end of the stream,
                            ' which ends the copy. The whole input is held in memory.
                            Dim stdInBuffer As Byte() = subst.ReadBytes(READ_SIZE)
                            If stdInBuffer.Length = 0 Then Exit While
                            ' 入力ストリームをメモリストリームに待避
                            mStdinMemoryStream.Write(stdInBuffer, 0, stdInBuffer.Length)
                        End While
                    End Using
                    ' The stream is rewound before and after detection so the detector and the new
                    ' reader both start at the first byte, however far the detector read.
                    mStdinMemoryStream.Position = 0
                    ' 入力ストリームから自動検出
                    mInputEncoding = encodingDetector.Invoke(mStdinMemoryStream)
                    mStdinMemoryStream.Position = 0
                    ' 入力ストリームをメモリストリームでラップ
                    mStdinStreamReader = New StreamReader(mStdinMemoryStream, If(mInputEncoding Is Nothing, System.Text.Encoding.Default, mInputEncoding))
                    Console.SetIn(mStdinStreamReader)
                ElseIf stdinEncoding IsNot Nothing AndAlso Not ReferenceEquals(Console.InputEncoding, stdinEncoding) Then
                    ' 入力ストリームのエンコーディングの変更する場合
                    mStdinOriginalTextReader = Console.In
                    ' Reached only when the given encoding is a different instance from
                    ' Console.InputEncoding. An equal but separate instance still installs a new
                    ' reader over the raw input stream.
                    mStdinStreamReader = New StreamReader(Console.OpenStandardInput(), stdinEncoding)
                    Console.SetIn(mStdinStreamReader)
                    mInputEncoding = stdinEncoding
                End If
            End If

            If Console.IsOutputRedirected Then
                ' 出力ストリームのエンコーディングの変更する場合
                If stdoutEncoding IsNot Nothing AndAlso Not ReferenceEquals(Console.OutputEncoding, stdoutEncoding) Then
                    mStdoutOriginalTextWriter = Console.Out
                    ' The new writer wraps the raw output stream with the requested encoding.
                    ' Console.Out goes through it until Dispose restores the original.
                    mStdoutStreamWriter = New StreamWriter(Console.OpenStandardOutput(), stdoutEncoding)
                    Console.SetOut(mStdoutStreamWriter)
                    mOutputEncoding = stdoutEncoding
                End If
                ' 標準出力の改行文字の変更
                If outputLineFeed Then
                    ' The NewLine change applies to whichever writer is Console.Out at this point,
                    ' which is the replacement if one was just installed. It also applies when the
                    ' encoding is left unchanged.
                    mStdoutOriginalNewLine = Console.Out.NewLine
                    Console.Out.NewLine = vbLf
                End If
            End If

            If Console.IsErrorRedirected Then
                ' 標準エラーのエンコーディングの変更する場合
                If stderrEncoding IsNot Nothing AndAlso Not ReferenceEquals(Console.Error.Encoding, stderrEncoding) Then
                    mStderrOriginalTextWriter = Console.Error
                    ' The same steps as for standard output, applied to the error stream.
                    mStderrStreamWriter = New StreamWriter(Console.OpenStandardError(), stderrEncoding)
                    Console.SetError(mStderrStreamWriter)
                    mErrorEncoding = stderrEncoding
                End If
                If outputLineFeed Then
                    mStderrOriginalNewLine = Console.Error.NewLine
                    Console.Error.NewLine = vbLf
                End If
            End If
        End Sub

        ''' <summary>
        ''' オプション（encodingDetector）がある場合、メモリーストリームを適用する入力ストリームを提供します
        ''' </summary>
        Public ReadOnly Property InputStream As Stream
            Get
                ' After detection the real standard input has been read to its end, so the
                ' buffered copy is returned instead. Otherwise a fresh raw standard input stream
                ' is returned.
                Return If(mStdinMemoryStream Is Nothing, Console.OpenStandardInput, mStdinMemoryStream)
            End Get
        End Property

        Public ReadOnly Property InputEncoding As System.Text.Encoding
            Get
                Return mInputEncoding
            End Get
        End Property

        Public ReadOnly Property OutputStream As Stream
            Get
                ' Writes to this stream bypass Console.Out and any encoding or newline set above.
                Return Console.OpenStandardOutput
            End Get
        End Property

        Public ReadOnly Property OutputEncoding As System.Text.Encoding
            Get
                Return mOutputEncoding
            End Get
        End Property

        Public ReadOnly Property ErrorStream As Stream
            Get
                Return Console.OpenStandardError
            End Get
        End Property

        Public ReadOnly Property ErrorEncoding As System.Text.Encoding
            Get
                Return mErrorEncoding
            End Get
        End Property

        Private disposed As Boolean = False
        Private ReadOnly thisForLock As New Object

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock thisForLock
                If disposed Then Exit Sub

                Dispose(True)
                GC.SuppressFinalize(Me)

                disposed = True
            End SyncLock
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            Try
                ' Each stream is restored in this order: newline, then Console's reader or writer,
                ' then the replacement is disposed. The newline goes first so it is applied to the
                ' same writer that was changed, and Console points back at the original before its
                ' replacement is disposed. Each step has its own Try so one failure does not skip
                ' the rest.
                If mStderrOriginalNewLine IsNot Nothing Then Console.Error.NewLine = mStderrOriginalNewLine
            Catch ex As Exception

            End Try
            Try
                If mStderrOriginalTextWriter IsNot Nothing Then Console.SetError(mStderrOriginalTextWriter)
            Catch ex As Exception

            End Try
            Try
                ' Disposing the replacement writer flushes pending output and closes the standard
                ' error stream it wraps.
                mStderrStreamWriter?.Dispose()
            Catch ex As Exception

            End Try

            Try
                If mStdoutOriginalNewLine IsNot Nothing Then Console.Out.NewLine = mStdoutOriginalNewLine
            Catch ex As Exception

            End Try
            Try
                If mStdoutOriginalTextWriter IsNot Nothing Then Console.SetOut(mStdoutOriginalTextWriter)
            Catch ex As Exception

            End Try
            Try
                mStdoutStreamWriter?.Dispose()
            Catch ex As Exception

            End Try

            Try
                If mStdinOriginalTextReader IsNot Nothing Then Console.SetIn(mStdinOriginalTextReader)
            Catch ex As Exception

            End Try
            Try
                mStdinStreamReader?.Dispose()
            Catch ex As Exception

            End Try
            Try
                mStdinMemoryStream?.Dispose()
            Catch ex As Exception

            End Try
        End Sub
    End Class
#End Region

#Region "MatchFileName - ワイルドカード"

    ''' <summary>
    ''' ‘*’ や ‘?’ と言ったワイルドカードに対応した正規表現マッチングのためのクラス
    ''' </summary>
    Public Class MatchFileName
        ''' <summary>
        ''' Puts a backslash before each regex metacharacter in the class, so a pattern is literal
        ''' except for * and ?, which are turned into regex afterwards.
        ''' </summary>
        Private Shared ReadOnly mEscapeMetaCharRegex As New Regex("([\.\$\^\{\[\(\|\)\*\+\?\\])")
        ''' <summary>
        ''' One compiled regex per distinct pattern; an empty array means no pattern is set.
        ''' </summary>
        Private mFileNamePatternRegexes As Regex()

        Public Sub New()
            mFileNamePatternRegexes = New Regex() {}
        End Sub

        Public Overloads Sub ChangePattern()
            ' CStr(Nothing) selects the String overload, which clears all patterns.
            SetPattern(CStr(Nothing))
        End Sub

        Public Overloads Sub ChangePattern(args As IEnumerable(Of String))
            SetPattern(args)
        End Sub

        Public Overloads Sub ChangePattern(arg As String)
            SetPattern(arg)
        End Sub

        Public Overloads Sub SetPattern(args As IEnumerable(Of String))
            If args Is Nothing Then
                mFileNamePatternRegexes = New Regex() {}
            Else
                Dim regexes As New Dictionary(Of String, Regex)
                For Each arg As String In args
                    ' Null and whitespace-only entries are ignored.
                    If String.IsNullOrWhiteSpace(arg) Then Continue For
                    ' After escaping, ** becomes .* and can cross / and \, * becomes any run
                    ' within one path segment, and ? becomes one such character. The **
                    ' replacement must come before the * one. (?i) ignores case, and the match
                    ' must start at the beginning or after a separator and reach the end, so a.txt
                    ' matches dir/a.txt but not ba.txt.
                    Dim r As String =
                        String.Format("(?i)(?:^|[\\/]){0}$",
                                      mEscapeMetaCharRegex.Replace(arg, "\$1").Replace("\*\*", ".*").Replace("\*", "[^\\/]*").Replace("\?", "[^\\/]"))
                    ' Keying by the generated regex text removes duplicates, so Count can be
                    ' smaller than the number of patterns given.
                    If Not regexes.ContainsKey(r) Then
                        Try
                            ' A regex that fails to build is left out without notice.
                            regexes(r) = New Regex(r)
                        Catch
                        End Try
                    End If
                Next
                mFileNamePatternRegexes = regexes.Values.ToArray
            End If
        End Sub

        Public Overloads Sub SetPattern(arg As String)
            If arg Is Nothing Then
                mFileNamePatternRegexes = New Regex() {}
            Else
                ' A single pattern takes the same path, so a whitespace-only string also leaves no
                ' patterns.
                SetPattern({arg})
            End If
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mFileNamePatternRegexes.Length
            End Get
        End Property

        ''' <summary>
        ''' Tries each regex until one matches. Exceptions, such as ArgumentNullException for a
        ''' Nothing fileName, are swallowed and count as no match. With no patterns the result is
        ''' False.
        ''' </summary>
        Public Function IsMatch(fileName As String) As Boolean
            Dim result As Boolean = False
            For Each reg As Regex In mFileNamePatternRegexes
                Try
                    If reg.IsMatch(fileName) Then
                        result = True
                        Exit For
                    End If
                Catch
                End Try
            Next
            Return result
        End Function

        Public Function IsMatchOrNotSpecifiedPattern(fileName As String) As Boolean
            ' Unlike IsMatch, an empty pattern set matches every name here.
            Return Count = 0 OrElse IsMatch(fileName)
        End Function
    End Class

#End Region

End Class
End Namespace
