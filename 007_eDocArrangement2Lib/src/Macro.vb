' Implements the string, number and date functions of a macro language, one subclass of
' BaseMacroMethodClass per function, each turning a list of already-evaluated argument strings
' into one result string through Method. Most classes first check the argument count and any
' numeric arguments, and raise AppException with a message built from mMacroName. The byte-based
' functions measure text in Shift_JIS bytes: LEFTB and RIGHTB rewrite their argument list and hand
' it to MIDB, which calls LENB when no length is given. Date output goes through FormatDate on the
' BasicMacroClass given to each constructor, and width and numeral conversions call the imported
' conversion helpers.
Imports eDocQRUty2
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Text.RegularExpressions
Imports BelvoRo.Text.Convert
Imports BelvoRo.Text.Common
Imports System.Text

Public Class MacroMethod_Trim
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If
		' The inner Replace removes the leading run and the outer one the trailing run; the "+"
		' makes each run go in one pass.
		Return Regex.Replace(Regex.Replace(aArg(0), "^(?: |　)+", ""), "(?: |　)+$", "")
	End Function
End Class

Public Class MacroMethod_Len
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If
		' Counts UTF-16 characters, so a full-width character counts 1 here but 2 in LENB.
		Return aArg(0).Length.ToString()
	End Function
End Class

Public Class MacroMethod_Left
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If
		' IsNumeric also accepts text such as "2.5", which CInt below rounds to an integer.
		If Not IsNumeric(aArg(1)) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If
		' VB Left returns the whole text when the count exceeds its length, e.g. Left("abc", 5)
		' gives "abc".
		Return Left(aArg(0), CInt(aArg(1)))
	End Function
End Class

Public Class MacroMethod_Mid
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Start position is 1-based as in VB Mid; without a third argument the rest of the text is
	''' returned.
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
		End If
		If Not IsNumeric(aArg(1)) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If

		Dim aSrc As String = aArg(0)
		Dim aStartPos As Integer
		' TryParse accepts only integers, so a decimal start such as "2.5" passes IsNumeric but is
		' rejected here.
		If Not Integer.TryParse(aArg(1), aStartPos) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If
		' A start past the end gives an empty result: for "abc", start 4 returns "" while start 3
		' returns "c".
		If (aSrc.Length < aStartPos) Then
			Return ""
		End If

		If aArg.Count < 3 Then
			Return aSrc.Substring(aStartPos - 1)
		End If
		If Not IsNumeric(aArg(2)) Then
			Throw New AppException(String.Format("{0}マクロの3番目の引数は数字を指定してください。", mMacroName))
		End If

		Dim aLen As Integer = Integer.Parse(aArg(2))
		' A length running past the end is cut to what is left: "abcdef", 3, 10 gives "cdef",
		' whereas "abcdef", 2, 3 gives "bcd".
		If aSrc.Length < aStartPos - 1 + aLen Then
			Return aSrc.Substring(aStartPos - 1)
		End If

		Return aSrc.Substring(aStartPos - 1, aLen)
	End Function
End Class

Public Class MacroMethod_Right
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If
		If Not IsNumeric(aArg(1)) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If
		' VB Right takes characters from the end, e.g. Right("abc", 2) gives "bc".
		Return Right(aArg(0), CInt(aArg(1)))
	End Function
End Class

Public Class MacroMethod_ToUpper
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If
		Return aArg(0).ToUpper()
	End Function
End Class

Public Class MacroMethod_ToLower
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If
		Return aArg(0).ToLower()
	End Function
End Class

Public Class MacroMethod_LenB
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If
		' Shift_JIS uses 1 byte for ASCII and half-width katakana and 2 bytes for full-width
		' characters, so "aあ" gives 3.
		Return Encoding.GetEncoding("shift_jis").GetByteCount(aArg(0)).ToString()
	End Function
End Class

Public Class MacroMethod_LeftB
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Rewrites the arguments into text, start 1, length n and delegates to MIDB, so byte cutting
	''' follows MIDB's rules. The caller's list is changed in place.
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If
		If Not IsNumeric(aArg(1)) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If

		' The count was already checked to be exactly 2, so this branch appends the length as the
		' third argument.
		If aArg.Count < 3 Then
			aArg.Add(aArg(1))
		Else
			aArg(2) = aArg(1)
		End If
		aArg(1) = 1.ToString()
		Return New MacroMethod_MidB(mMacroClass, "MIDB").Method(aArg)
	End Function
End Class

Public Class MacroMethod_MidB
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Start is a 1-based byte position and the third argument a byte length; without it the length
	''' is the whole text's LENB. A double-byte character split by either edge is left out, so the
	''' result can be shorter than the bytes asked for.
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
		End If
		If Not IsNumeric(aArg(1)) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If

		Dim aSrc As String = aArg(0)
		Dim aStartPos As Integer = Integer.Parse(aArg(1))
		Dim aLen As Integer

		If aArg.Count < 3 Then
			' Only the text is passed to LENB, and its string result is converted back to an
			' integer.
			aLen = CType(New MacroMethod_LenB(mMacroClass, "LENB").Method(aArg.GetRange(0, 1)), Integer)
		Else
			If Not IsNumeric(aArg(2)) Then
				Throw New AppException("MIDマクロの3番目の引数は数字を指定してください。")
			End If
			aLen = Integer.Parse(aArg(2))
		End If

		Dim sjis As Encoding = Encoding.GetEncoding("shift_jis")

		Dim aBytes As Byte() = sjis.GetBytes(aSrc)

		Dim aCharPos As Integer = 0
		Dim aBytePos As Integer = 0
		' Walks whole characters, adding each one's Shift_JIS width, until the byte offset reaches
		' start-1. When a double-byte character straddles the start the offset overshoots, so the
		' result begins at the next whole character. For "あいう" with start 2, "あ" moves the offset
		' to 2 and the result starts at "い".
		For i As Integer = 0 To (aSrc.Length - 1)
			If aBytePos >= aStartPos - 1 Then
				Exit For
			End If

			Dim aChar As String = aSrc.Substring(i, 1)
			Dim aCharByteCount As Integer = sjis.GetByteCount(aChar)
			aBytePos = aBytePos + aCharByteCount
			aCharPos = aCharPos + 1
		Next

		' The start lies beyond the last byte; for "ab" with start 4 the walk ends at offset 2,
		' which is below 3.
		If aBytePos < aStartPos - 1 Then
			Return ""
		End If

		' Clamps the byte length to the bytes remaining after the offset; zero or negative leaves
		' nothing to take.
		Dim aByteLen As Integer = aLen
		If aBytePos + aByteLen > aBytes.Length Then
			aByteLen = aBytes.Length - aBytePos
		End If
		If aByteLen <= 0 Then
			Return ""
		End If

		' Characters are taken from the source text, not from the decoded bytes, so the result
		' keeps its original characters. The decoded piece only supplies how many characters
		' to take, at most the characters left (a lone lead byte may decode to more).
		Dim aResult As String = aSrc.Substring(aCharPos, Math.Min(sjis.GetString(aBytes, aBytePos, aByteLen).Length, aSrc.Length - aCharPos))


		' Drops trailing characters while the piece needs more bytes than allowed, so a
		' double-byte character cut by the length is removed rather than split. For "あいう" from
		' start 1 with 3 bytes, only "あ" remains.
		While sjis.GetByteCount(aResult) > aByteLen
			aResult = aResult.Substring(0, aResult.Length - 1)
		End While

		Return aResult
	End Function
End Class

Public Class MacroMethod_RightB
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Turns "last n bytes" into a MIDB call whose start is LENB minus n plus 1 and whose length is
	''' n.
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If
		If Not IsNumeric(aArg(1)) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は数字を指定してください。", mMacroName))
		End If

		If aArg.Count < 3 Then
			aArg.Add(aArg(1))
		Else
			aArg(2) = aArg(1)
		End If
		Dim aLenB As New MacroMethod_LenB(mMacroClass, "LENB")
		' For "aあb" (4 bytes) and n = 2 the start is 3; MIDB skips the split "あ" and returns only
		' "b". When n exceeds LENB the start drops below 1, the length is clamped, and the whole
		' text comes back.
		aArg(1) = (Int32.Parse(aLenB.Method(aArg.GetRange(0, 1))) - Int32.Parse(aArg(2)) + 1).ToString()
		Return New MacroMethod_MidB(mMacroClass, "MIDB").Method(aArg)
	End Function
End Class

Public Class MacroMethod_Replace
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 3 Then
			Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
		End If
		Dim str As String = aArg(0)

		' Replaces every occurrence as plain text; String.Replace throws ArgumentException when
		' the search text is empty.
		Return str.Replace(aArg(1), aArg(2))
	End Function
End Class

Public Class MacroMethod_RegexReplace
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 3 Then
			Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
		End If
		' The second argument is a .NET pattern and the third a replacement that may use group
		' references such as $1.
		Return Regex.Replace(aArg(0), aArg(1), aArg(2))
	End Function
End Class

Public Class MacroMethod_RegexCapture
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Argument order is pattern first, then text; it returns capture group 1 of the first match,
	''' or "" when there is no match or the pattern has no group. Example: "id=(\d+)" on "x id=42"
	''' gives "42".
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
		End If
		Dim pattern As String = aArg(0)
		Dim src As String = aArg(1)
		Dim opts As RegexOptions = RegexOptions.None
		' Option letters are read only when there are exactly three arguments: "i" ignores case
		' and "m" makes ^ and $ match at each line; other letters are ignored.
		If aArg.Count = 3 Then
			If aArg(2).IndexOf("i") >= 0 Then
				opts = opts Or RegexOptions.IgnoreCase
			End If
			If aArg(2).IndexOf("m") >= 0 Then
				opts = opts Or RegexOptions.Multiline
			End If
		End If
		Dim match As Match = Regex.Match(src, pattern, opts)
		If match.Success AndAlso match.Groups.Count > 1 Then
			Return match.Groups(1).Value
		End If
		Return ""
	End Function
End Class

   Public Class MacroMethod_EscapeRegex
       Inherits BaseMacroMethodClass

       Private mMacroClass As BasicMacroClass

       Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)

           MyBase.New(aMacroName)
           mMacroClass = aMacroClass
       End Sub

       Public Overrides Function Method(aArg As List(Of String)) As String
           If (aArg.Count <> 1) Then
               Throw New AppException($"{mMacroName}マクロの引数は1個指定してください。")
           End If
           ' Escapes regex metacharacters so the text can be inserted literally into a pattern for
           ' the regex macros.
           Return Regex.Escape(aArg(0))
       End Function
   End Class

   Public Class MacroMethod_Format
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If

		Dim lngVal As Long
		' Tries Long before Double and date so whole numbers keep integer formatting; for example
		' "12" with "0000" gives "0012". Text that parses as a number is never treated as a date.
		If Long.TryParse(aArg(0), lngVal) = True Then
			Return Format(lngVal, aArg(1))
		End If

		Dim numVal As Double
		If Double.TryParse(aArg(0), numVal) = True Then
			Return Format(numVal, aArg(1))
		End If

		Dim dateVal As DateTime
		If DateTime.TryParse(aArg(0), dateVal) = True Then
			Return CommonLibClass.FormatDateTimeJp(dateVal, aArg(1))
		End If

		' Text that is neither a number nor a date is formatted as a plain object.
		Return Format(CType(aArg(0), Object), aArg(1))
	End Function
End Class

Public Class MacroMethod_String
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Repeats the first argument the given number of times: "ab" with 3 gives "ababab". A count of
	''' zero or below gives "".
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If

		Dim number As Integer
		If Not Int32.TryParse(aArg(1), number) Then
			Throw New AppException(String.Format("{0}マクロの引数の繰り返し回数は整数で指定してください。", mMacroName))
		End If
		Dim aStr As String = aArg(0)
		Dim aLen As Integer = CInt(aArg(1))
		If aLen < 0 Then
			Return ""
		End If
		' Text that is empty or longer than one character is built with a StringBuilder; a single
		' character goes to the String constructor.
		If aStr.Length <> 1 Then
			Dim sbuf As StringBuilder = New StringBuilder
			For i As Integer = 1 To (aLen)
				sbuf.Append(aStr)
			Next
			Return sbuf.ToString()
		End If
		Return New String(CType(aStr, Char), aLen)
	End Function
End Class

Public Class MacroMethod_StrConv
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If

		Dim number As Integer
		If Not Int32.TryParse(aArg(1), number) Then
			Throw New AppException(String.Format("{0}マクロの引数の変換種類は整数で指定してください。", mMacroName))
		End If

		' The integer is passed straight through as VbStrConv flags, for example 1 for Uppercase
		' or 4 for Wide, so combinations are given as the sum of the flag values.
		Return StrConv(aArg(0), CType(number, Microsoft.VisualBasic.VbStrConv))
	End Function
End Class

Public Class MacroMethod_StrConvZenHan
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		' Accepts one or two arguments; the second is a "|"-separated list of modes applied left
		' to right, each to the previous result.
		If aArg.Count < 1 OrElse 2 < aArg.Count Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If

		Dim result As String = aArg(0)
		Try
			' With no second argument, full-width letters, digits and symbols become half-width
			' and then half-width katakana become full-width.
			Dim aDoModes() As String = (If(aArg.Count > 1, aArg(1), "半角英数記号|全角カタカナ")).Split("|"c)
			For Each mode As String In aDoModes
				Select Case mode
					Case "半角英字"
						result = ZenAlphabetToHan(result)
					Case "半角数字"
						result = ZenNumeralToHan(result)
					Case "半角記号"
						result = ZenSymbolToHan(result)
					Case "半角カタカナ"
						result = ZenKatakanaToHan(result)
					Case "全角英字"
						result = HanAlphabetToZen(result)
					Case "全角数字"
						result = HanNumeralToZen(result)
					Case "全角記号"
						result = HanSymbolToZen(result)
					Case "全角カタカナ"
						result = HanKatakanaToZen(result)
					Case "半角英数記号"
						result = ZenAlphabetNumeralSymbolToHan(result)
					Case "全角英数記号"
						result = HanAlphabetNumeralSymbolToZen(result)
					Case Else
						Throw New AppException(String.Format("指定された変換後文字種は使用できません。 {0}", mode))
				End Select
			Next
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
		Return result
	End Function
End Class

Public Class MacroMethod_StrConvSpecChar
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 1 OrElse 2 < aArg.Count Then
			Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
		End If

		Dim result As String = aArg(0)
		Try
			' The default list first maps special characters to standard ones and then converts
			' long-vowel marks to minus signs.
			Dim aDoModes() As String = (If(aArg.Count > 1, aArg(1), "特殊を標準|長音をマイナス")).Split("|"c)
			For Each mode As String In aDoModes
				Select Case mode
					Case "ひらがなをカタカナ"
						result = ZenHiraganaToZenKatakana(result)
					Case "カタカナをひらがな"
						' Half-width katakana are widened first so the hiragana step also converts
						' them.
						result = HanKatakanaToZen(result)
						result = ZenKatakanaToZenHiragana(result)
					Case "特殊を標準"
						result = SpecialToStandard(result)
					Case "長音をマイナス"
						result = LongVowelThatIsNotKanaImmediatelyBeforeToMinus(result)
					Case Else
						Throw New AppException(String.Format("指定された変換内容は使用できません。 {0}", mode))
				End Select
			Next
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
		Return result
	End Function
End Class

Public Class MacroMethod_StrConvSujiToKansuji
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 1 OrElse 2 < aArg.Count Then
			Throw New AppException(String.Format("{0}マクロの引数は1～2個指定してください。", mMacroName))
		End If

		Dim result As String = aArg(0)
		Try
			' Only a second argument of exactly "大字" selects the Daiji form; any other value, or
			' none, uses the ordinary kanji numerals.
			If (If(aArg.Count > 1, aArg(1), "")) = "大字" Then
				result = SujiToKansujiDaiji(result)
			Else
				result = SujiToKansuji(result)
			End If
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
		Return result
	End Function
End Class

Public Class MacroMethod_StrConvKansujiToSuji
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		Dim result As String = aArg(0)
		Try
			' Any conversion error is rethrown with the macro name in the message.
			result = KansujiToSuji(result)
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
		Return result
	End Function
End Class

Public Class MacroMethod_Date
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Formats the current time through the owning macro class; a missing second argument is passed
	''' as "".
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", mMacroName))
		End If
		Dim date1 As DateTime = DateTime.Now
		If aArg.Count > 1 Then
			Return mMacroClass.FormatDate(date1, aArg(0), aArg(1))
		Else
			Return mMacroClass.FormatDate(date1, aArg(0), "")
		End If
	End Function
End Class

Public Class MacroMethod_DateAdd
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count < 2 Then
			Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
		End If
		Dim dateVal As DateTime
		If Not DateTime.TryParse(aArg(0), dateVal) Then
			Throw New AppException(String.Format("{0}マクロの引数の日付は日付形式で指定してください。", mMacroName))
		End If
		' The date already checked by TryParse is parsed again with CDate, then passed to
		' FormatDate with the second and optional third arguments.
		If aArg.Count > 2 Then
			Return mMacroClass.FormatDate(CDate(aArg(0)), aArg(1), aArg(2))
		Else
			Return mMacroClass.FormatDate(CDate(aArg(0)), aArg(1), "")
		End If
	End Function
End Class

Public Class MacroMethod_DateDiff
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 3 Then
			Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
		End If

		Dim dateVal1 As DateTime
		If Not DateTime.TryParse(aArg(0), dateVal1) Then
			Throw New AppException(String.Format("{0}マクロの引数の日時1は日時形式で指定してください。 {1}", mMacroName, aArg(0)))
		End If
		Dim dateVal2 As DateTime
		If Not DateTime.TryParse(aArg(1), dateVal2) Then
			Throw New AppException(String.Format("{0}マクロの引数の日時2は日時形式で指定してください。 {1}", mMacroName, aArg(1)))
		End If
		' The second date is subtracted from the first, so the result is positive when the first
		' date is later.
		Dim aDiff As TimeSpan = dateVal1 - dateVal2
		Dim result As Double = 0
		' Units are case-insensitive and "m" means minutes; totals keep fractions, so 10:00 minus
		' 08:30 in "h" gives 1.5.
		Select Case aArg(2).ToLower()
			Case "d"
				result = aDiff.TotalDays
			Case "h"
				result = aDiff.TotalHours
			Case "m"
				result = aDiff.TotalMinutes
			Case "s"
				result = aDiff.TotalSeconds
			Case Else
				Throw New AppException(String.Format("{0}マクロの引数の日時単位は使用できません。 {1}", mMacroName, aArg(2)))
		End Select

		Return result.ToString()
	End Function
End Class

Public Class MacroMethod_IsDate
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		If aArg.Count <> 1 Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		Dim dateVal As DateTime
		' Returns the literal strings "True" or "False", decided by DateTime.TryParse under the
		' current culture.
		If DateTime.TryParse(aArg(0), dateVal) Then
			Return "True"
		End If
		Return "False"
	End Function
End Class

Public Class MacroMethod_Calc
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(ByVal aMacroClass As BasicMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub

	''' <summary>
	''' Only the first argument is read and any others are ignored; the tokenizer splits the
	''' expression and the parser evaluates it from Entry.
	''' </summary>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		Dim tokenizer As New StringTokenizerOfCalc(aArg(0))
		Dim parse As ParseOfCalc = New ParseOfCalc(tokenizer)
		Return parse.Entry()
	End Function
End Class
