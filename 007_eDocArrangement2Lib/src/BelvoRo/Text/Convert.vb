Imports System.Text

Namespace Global.BelvoRo.Text

    ''' <summary>
    ''' 全角・半角、ひらがな・カタカナ、特殊文字、長音、漢数字の変換
    ''' </summary>
    Public Class Convert

        ''' <summary>半角カタカナ U+FF61～U+FF9F に順に対応する全角文字</summary>
        Private Const ZEN_KANA As String = "。「」、・ヲァィゥェォャュョッーアイウエオカキクケコサシスセソタチツテトナニヌネノハヒフヘホマミムメモヤユヨラリルレロワン゛゜"
        Private Const KANSUJI As String = "〇一二三四五六七八九"
        Private Const KANSUJI_DAIJI As String = "〇壱弐参四伍六七八九"

        Public Shared Function ZenAlphabetToHan(s As String) As String
            Return Map(s, Function(c) If((c >= "Ａ"c AndAlso c <= "Ｚ"c) OrElse (c >= "ａ"c AndAlso c <= "ｚ"c), ChrW(AscW(c) - &HFEE0), c))
        End Function

        Public Shared Function ZenNumeralToHan(s As String) As String
            Return Map(s, Function(c) If(c >= "０"c AndAlso c <= "９"c, ChrW(AscW(c) - &HFEE0), c))
        End Function

        Public Shared Function ZenSymbolToHan(s As String) As String
            Return Map(s, Function(c) If(c = "　"c, " "c, If(IsSymbol(AscW(c) - &HFEE0), ChrW(AscW(c) - &HFEE0), c)))
        End Function

        Public Shared Function HanAlphabetToZen(s As String) As String
            Return Map(s, Function(c) If((c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c), ChrW(AscW(c) + &HFEE0), c))
        End Function

        Public Shared Function HanNumeralToZen(s As String) As String
            Return Map(s, Function(c) If(c >= "0"c AndAlso c <= "9"c, ChrW(AscW(c) + &HFEE0), c))
        End Function

        Public Shared Function HanSymbolToZen(s As String) As String
            Return Map(s, Function(c) If(c = " "c, "　"c, If(IsSymbol(AscW(c)), ChrW(AscW(c) + &HFEE0), c)))
        End Function

        Public Shared Function ZenAlphabetNumeralSymbolToHan(s As String) As String
            Return ZenSymbolToHan(ZenNumeralToHan(ZenAlphabetToHan(s)))
        End Function

        Public Shared Function HanAlphabetNumeralSymbolToZen(s As String) As String
            Return HanSymbolToZen(HanNumeralToZen(HanAlphabetToZen(s)))
        End Function

        ''' <summary>
        ''' 全角カタカナ（と句読点・長音・濁点）を半角にする。濁音・半濁音は2文字になる（ガ → ｶﾞ）。
        ''' </summary>
        Public Shared Function ZenKatakanaToHan(s As String) As String
            If s Is Nothing Then Return s
            Dim sb As New StringBuilder()
            For Each c As Char In s
                Dim d As String = If(c >= "ァ"c AndAlso c <= "ヺ"c, c.ToString().Normalize(NormalizationForm.FormD), c.ToString())
                Dim i As Integer = ZEN_KANA.IndexOf(d(0))
                If i < 0 Then
                    sb.Append(c)
                    Continue For
                End If
                sb.Append(ChrW(&HFF61 + i))
                If d.Length > 1 Then
                    sb.Append(If(d(1) = ChrW(&H3099), "ﾞ"c, "ﾟ"c))
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 半角カタカナを全角にする。後ろの濁点・半濁点は前の文字と合わせる（ｶﾞ → ガ）。
        ''' </summary>
        Public Shared Function HanKatakanaToZen(s As String) As String
            If s Is Nothing Then Return s
            Dim sb As New StringBuilder()
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If c < ChrW(&HFF61) OrElse c > ChrW(&HFF9F) Then
                    sb.Append(c)
                    Continue For
                End If
                Dim z As Char = ZEN_KANA(AscW(c) - &HFF61)
                If i + 1 < s.Length AndAlso (s(i + 1) = "ﾞ"c OrElse s(i + 1) = "ﾟ"c) Then
                    Dim composed As String = (z & If(s(i + 1) = "ﾞ"c, ChrW(&H3099), ChrW(&H309A))).Normalize(NormalizationForm.FormC)
                    If composed.Length = 1 Then
                        sb.Append(composed)
                        i += 1
                        Continue For
                    End If
                End If
                sb.Append(z)
            Next
            Return sb.ToString()
        End Function

        Public Shared Function ZenHiraganaToZenKatakana(s As String) As String
            Return Map(s, Function(c) If((c >= "ぁ"c AndAlso c <= "ゖ"c) OrElse c = "ゝ"c OrElse c = "ゞ"c, ChrW(AscW(c) + &H60), c))
        End Function

        Public Shared Function ZenKatakanaToZenHiragana(s As String) As String
            Return Map(s, Function(c) If((c >= "ァ"c AndAlso c <= "ヶ"c) OrElse c = "ヽ"c OrElse c = "ヾ"c, ChrW(AscW(c) - &H60), c))
        End Function

        ''' <summary>
        ''' 機種依存の特殊文字（丸数字、ローマ数字、単位記号、㈱、№ など）を標準の文字に分解する（① → 1、㈱ → (株)）。
        ''' </summary>
        Public Shared Function SpecialToStandard(s As String) As String
            If s Is Nothing Then Return s
            Dim sb As New StringBuilder()
            For Each c As Char In s
                Dim u As Integer = AscW(c)
                If (u >= &H2100 AndAlso u <= &H218F) OrElse (u >= &H2460 AndAlso u <= &H24FF) OrElse (u >= &H3200 AndAlso u <= &H33FF) Then
                    sb.Append(c.ToString().Normalize(NormalizationForm.FormKC))
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 直前がかなでない長音記号をマイナスにする（全角ー → －、半角ｰ → -）。
        ''' </summary>
        Public Shared Function LongVowelThatIsNotKanaImmediatelyBeforeToMinus(s As String) As String
            If s Is Nothing Then Return s
            Dim chars As Char() = s.ToCharArray()
            For i As Integer = 0 To chars.Length - 1
                If (chars(i) = "ー"c OrElse chars(i) = "ｰ"c) AndAlso (i = 0 OrElse Not IsKana(s(i - 1))) Then
                    chars(i) = If(chars(i) = "ー"c, "－"c, "-"c)
                End If
            Next
            Return New String(chars)
        End Function

        ''' <summary>
        ''' 数字の並びを漢数字にする（123 → 百二十三、0始まりは一桁ずつ）。
        ''' </summary>
        Public Shared Function SujiToKansuji(s As String) As String
            Return ReplaceDigits(s, False)
        End Function

        ''' <summary>
        ''' 数字の並びを大字の漢数字にする（123 → 壱百弐拾参）。
        ''' </summary>
        Public Shared Function SujiToKansujiDaiji(s As String) As String
            Return ReplaceDigits(s, True)
        End Function

        ''' <summary>
        ''' 漢数字の並びを数字にする（百二十三 → 123、二〇二四 → 2024、壱萬 → 10000）。
        ''' </summary>
        Public Shared Function KansujiToSuji(s As String) As String
            If s Is Nothing Then Return s
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < s.Length
                If KansujiValue(s(i)) < 0 AndAlso UnitValue(s(i)) = 0 Then
                    sb.Append(s(i))
                    i += 1
                    Continue While
                End If
                Dim total As Decimal = 0
                Dim section As Decimal = 0
                Dim current As Decimal = -1
                Dim hasUnit As Boolean = False
                Dim digits As New StringBuilder()
                While i < s.Length AndAlso (KansujiValue(s(i)) >= 0 OrElse UnitValue(s(i)) > 0)
                    Dim d As Integer = KansujiValue(s(i))
                    Dim u As Decimal = UnitValue(s(i))
                    If d >= 0 Then
                        current = If(current < 0, 0, current) * 10 + d
                        digits.Append(ChrW(AscW("0"c) + d))
                    ElseIf u < 10000 Then
                        hasUnit = True
                        section += If(current < 0, 1, current) * u
                        current = -1
                    Else
                        hasUnit = True
                        total += (section + If(current < 0, 0, current)) * u
                        section = 0
                        current = -1
                    End If
                    i += 1
                End While
                sb.Append(If(hasUnit, (total + section + If(current < 0, 0, current)).ToString(), digits.ToString()))
            End While
            Return sb.ToString()
        End Function

        Private Shared Function ReplaceDigits(s As String, daiji As Boolean) As String
            If s Is Nothing Then Return s
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < s.Length
                If Not IsDigit(s(i)) Then
                    sb.Append(s(i))
                    i += 1
                    Continue While
                End If
                Dim run As New StringBuilder()
                While i < s.Length AndAlso IsDigit(s(i))
                    run.Append(ChrW(AscW("0"c) + DigitValue(s(i))))
                    i += 1
                End While
                sb.Append(ToKansuji(run.ToString(), daiji))
            End While
            Return sb.ToString()
        End Function

        Private Shared Function ToKansuji(digits As String, daiji As Boolean) As String
            Dim nums As String = If(daiji, KANSUJI_DAIJI, KANSUJI)
            If digits.Length > 1 AndAlso digits(0) = "0"c OrElse digits.Length > 20 Then
                Return String.Concat(digits.Select(Function(c) nums(AscW(c) - AscW("0"c))))
            End If
            If digits = "0" Then Return nums(0).ToString()
            Dim smallUnits As String() = If(daiji, {"", "拾", "百", "千"}, {"", "十", "百", "千"})
            Dim bigUnits As String() = If(daiji, {"", "萬", "億", "兆", "京"}, {"", "万", "億", "兆", "京"})
            Dim sb As New StringBuilder()
            Dim groupCount As Integer = (digits.Length + 3) \ 4
            Dim padded As String = digits.PadLeft(groupCount * 4, "0"c)
            For g As Integer = 0 To groupCount - 1
                Dim group As String = padded.Substring(g * 4, 4)
                If group = "0000" Then Continue For
                For p As Integer = 0 To 3
                    Dim d As Integer = AscW(group(p)) - AscW("0"c)
                    If d = 0 Then Continue For
                    If d <> 1 OrElse p = 3 OrElse daiji Then sb.Append(nums(d))
                    sb.Append(smallUnits(3 - p))
                Next
                sb.Append(bigUnits(groupCount - 1 - g))
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Map(s As String, f As Func(Of Char, Char)) As String
            If s Is Nothing Then Return s
            Return New String(s.Select(f).ToArray())
        End Function

        Private Shared Function IsSymbol(u As Integer) As Boolean
            Return (u >= &H21 AndAlso u <= &H2F) OrElse (u >= &H3A AndAlso u <= &H40) OrElse (u >= &H5B AndAlso u <= &H60) OrElse (u >= &H7B AndAlso u <= &H7E)
        End Function

        Private Shared Function IsKana(c As Char) As Boolean
            Return (c >= ChrW(&H3041) AndAlso c <= ChrW(&H30FF)) OrElse (c >= ChrW(&HFF66) AndAlso c <= ChrW(&HFF9F))
        End Function

        Private Shared Function IsDigit(c As Char) As Boolean
            Return (c >= "0"c AndAlso c <= "9"c) OrElse (c >= "０"c AndAlso c <= "９"c)
        End Function

        Private Shared Function DigitValue(c As Char) As Integer
            Return If(c <= "9"c, AscW(c) - AscW("0"c), AscW(c) - AscW("０"c))
        End Function

        Private Shared Function KansujiValue(c As Char) As Integer
            Dim i As Integer = KANSUJI.IndexOf(c)
            If i < 0 Then i = KANSUJI_DAIJI.IndexOf(c)
            If i < 0 AndAlso c = "零"c Then i = 0
            Return i
        End Function

        Private Shared Function UnitValue(c As Char) As Decimal
            Select Case c
                Case "十"c, "拾"c : Return 10
                Case "百"c : Return 100
                Case "千"c : Return 1000
                Case "万"c, "萬"c : Return 10000D
                Case "億"c : Return 100000000D
                Case "兆"c : Return 1000000000000D
                Case "京"c : Return 10000000000000000D
                Case Else : Return 0
            End Select
        End Function

    End Class

End Namespace
