Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' 文字列・日付・正規表現などの共通関数。
''' </summary>
Public Class CommonLibClass

    ''' <summary>
    ''' 現在のカルチャ（以後に作られるスレッドを含む）の暦を西暦にする。和暦設定の環境でも日付を西暦で扱うため。
    ''' </summary>
    Public Shared Sub SetGregorianCalendar()
        Dim culture As CultureInfo = CType(CultureInfo.CurrentCulture.Clone(), CultureInfo)
        If TypeOf culture.DateTimeFormat.Calendar IsNot GregorianCalendar Then
            culture.DateTimeFormat.Calendar = New GregorianCalendar()
        End If
        Threading.Thread.CurrentThread.CurrentCulture = culture
        CultureInfo.DefaultThreadCurrentCulture = culture
    End Sub

    Public Shared Sub Sleep(ByVal aMilliseconds As UInteger)
        Threading.Thread.Sleep(CInt(aMilliseconds))
    End Sub

    ''' <summary>
    ''' 成功するまで既定時間繰り返す（BelvoRo.Standard.Retry と同じ）。
    ''' </summary>
    Public Shared Function Retry(ByVal aMethod As Func(Of Boolean)) As Boolean
        Return BelvoRo.Standard.Retry(aMethod)
    End Function

    ''' <summary>
    ''' 成功するか中断されるか指定時間（ミリ秒）が経つまで繰り返す。
    ''' </summary>
    Public Shared Function Retry(ByVal aMethod As Func(Of Boolean), ByVal aCancel As Func(Of Boolean), ByVal aTimeoutMilliseconds As Integer) As Boolean
        Return BelvoRo.Standard.Retry(aMethod, aCancel, aTimeoutMilliseconds)
    End Function

    ''' <summary>
    ''' 正規表現に一致した部分を返す。グループがあれば最初のグループ、なければ一致全体。一致しなければ空文字。
    ''' </summary>
    Public Shared Function GetStringWithRegEx(ByVal aString As String, ByVal aPattern As String, Optional ByVal aOptions As RegexOptions = RegexOptions.None) As String
        Dim match As Match = Regex.Match(If(aString, ""), aPattern, aOptions)
        If Not match.Success Then Return ""
        If match.Groups.Count > 1 Then Return match.Groups(1).Value
        Return match.Value
    End Function

    ''' <summary>
    ''' 正規表現が正しければ空文字、誤りがあればそのメッセージを返す。
    ''' </summary>
    Public Shared Function ValidateRegex(ByVal aPattern As String) As String
        Try
            Dim regex As New Regex(aPattern)
        Catch ex As ArgumentException
            Return ex.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 値を書式化する。文字列は数値・日付として解釈できればその型として書式化する。
    ''' </summary>
    Public Shared Function FormatEx(ByVal aValue As Object, ByVal aFormat As String) As String
        If TypeOf aValue Is String Then
            Dim text As String = CStr(aValue)
            Dim number As Decimal
            If Decimal.TryParse(text, number) Then Return Format(number, aFormat)
            Dim dateValue As DateTime
            If DateTime.TryParse(text, dateValue) Then Return Format(dateValue, aFormat)
        End If
        Return Format(aValue, aFormat)
    End Function

    ''' <summary>
    ''' 日付を書式化する。書式に年号（g）があれば和暦で書式化する。
    ''' </summary>
    Public Shared Function FormatDateTimeJp(ByVal aDate As DateTime, ByVal aFormat As String) As String
        If aFormat.Contains("g") Then
            Dim culture As New CultureInfo("ja-JP")
            culture.DateTimeFormat.Calendar = New JapaneseCalendar()
            Return aDate.ToString(aFormat, culture)
        End If
        Return aDate.ToString(aFormat)
    End Function

    ''' <summary>
    ''' 漢字（CJK統合漢字、同拡張A、互換漢字、々〆〇）なら真。
    ''' </summary>
    Public Shared Function IsKanji(ByVal aChar As Char) As Boolean
        Dim code As Integer = AscW(aChar)
        Return (code >= &H4E00 AndAlso code <= &H9FFF) OrElse
               (code >= &H3400 AndAlso code <= &H4DBF) OrElse
               (code >= &HF900 AndAlso code <= &HFAFF) OrElse
               aChar = "々"c OrElse aChar = "〆"c OrElse aChar = "〇"c
    End Function

    ''' <summary>
    ''' Shift_JIS でのバイト数。
    ''' </summary>
    Public Shared Function LenB(ByVal aString As String) As Integer
        Return Encoding.GetEncoding("shift_jis").GetByteCount(If(aString, ""))
    End Function

    ''' <summary>
    ''' Shift_JIS でのバイト位置（1から）から指定バイト数に収まる文字列を返す。文字の途中では切らない。
    ''' </summary>
    Public Shared Function MidB(ByVal aString As String, ByVal aStart As Integer, ByVal aLength As Integer) As String
        Dim sjis As Encoding = Encoding.GetEncoding("shift_jis")
        Dim result As New StringBuilder
        Dim position As Integer = 1
        Dim taken As Integer = 0
        Dim elements As TextElementEnumerator = StringInfo.GetTextElementEnumerator(If(aString, ""))
        While elements.MoveNext()
            Dim element As String = elements.GetTextElement()
            Dim size As Integer = sjis.GetByteCount(element)
            If position >= aStart Then
                If taken + size > aLength Then Exit While
                result.Append(element)
                taken += size
            End If
            position += size
        End While
        Return result.ToString()
    End Function

End Class
