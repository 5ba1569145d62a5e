' Splits a string into pieces and stores each piece in one DataClass, always with a blank second
' argument to AddData. The constructor creates that instance, and every split method clears it,
' fills it and returns the same object, so a result from an earlier call is overwritten by the
' next call. The methods differ only in how they cut: by a plain delimiter, a regular expression,
' quoted fields, a character count, or a byte count measured through CommonLibClass.
Imports System.Text.RegularExpressions

Public Class SplitClass
	Private mData As DataClass
	Public ReadOnly Property Data As DataClass
		Get
			If mData Is Nothing Then mData = New DataClass
			Return mData
		End Get
	End Property

	' 区切り文字（Delimiter）で分離
	' vText: 分離する文字列
	' vDelimiter: 区切り文字
	Public Function SplitD(vText As String, Optional vDelimiter As String = ",") As DataClass
		' Split gives one piece per delimiter occurrence plus one, so adjacent delimiters or a
		' trailing delimiter give empty pieces.
		mData.Clear()
		For Each wStr As String In Split(vText, vDelimiter)
			mData.AddData(wStr, "")
		Next
		Return mData
	End Function

	' 区切り文字（Regex）で分離
	' vText: 分離する文字列
	' vDelimiter: 区切り文字
	Public Function SplitRegex(vText As String, Optional vDelimiter As String = ",") As DataClass
		mData.Clear()
		For Each wStr As String In Regex.Split(vText, vDelimiter)
			mData.AddData(wStr, "")
		Next
		Return mData
	End Function

	' 区切り文字で分離(Advanced)
	' 文字が " で囲まれていた場合
	'   " は取り除く
	'   "" は " にする
	'   "～"以外の区切り文字は文字として判定
	Public Function SplitDQ(vText As String, Optional vDelimiter As String = ",") As DataClass
		mData.Clear()
		' vDelimiter is escaped before it goes into the pattern, both inside the
		' character class and after it.
		Dim wDelim As String = Regex.Escape(vDelimiter)
		' Group 1 is either a quoted field, which may contain doubled quotes, or a run of
		' characters not in the delimiter. The delimiter appended to the text on the next line
		' lets the last field match too, so "a,b",c gives a,b and c.
		Dim pattern As Regex = New Regex("(""[^""]*(?:""""[^""]*)*""|[^" & wDelim & "]*)" & wDelim)
		Dim wMatch As Match = pattern.Match(vText & vDelimiter)
		Do While wMatch.Success
			Dim mGroups As GroupCollection = wMatch.Groups
			If mGroups.Count >= 2 Then
				Dim wMatch1 As Match = Regex.Match(mGroups(1).Value, "^""(.*)""$")
				If wMatch1.Success Then
					Dim wGroups As GroupCollection = wMatch1.Groups
					If wGroups.Count >= 2 Then
						' Each pair of quotes becomes one quote, so a""b gives a"b.
						mData.AddData(Regex.Replace(wGroups(1).Value, """""", """"), "")
					End If
					wGroups = Nothing
				Else
					mData.AddData(mGroups(1).Value, "")
				End If
				wMatch1 = Nothing
			End If
			mGroups = Nothing

			' 次に一致するものを検索する
			wMatch = wMatch.NextMatch()
		Loop

		Return mData
	End Function

	' 指定した文字数ごとに分離
	' vText: 分離する文字列
	' vCount: 半角文字で指定
	Public Function SplitC(vText As String, vCount As Integer) As DataClass
		Dim wByteIndex As Integer = 0
		Dim i As Integer = 1
		Dim wFixLen As Integer

		mData.Clear()
		If vText = "" Or vCount < 1 Then
			Return mData
		End If

		' With 7 characters and vCount 3 this gives abc and def, then the leftover length 1 gives
		' g.
		wFixLen = vText.Length Mod vCount
		For i = 1 To vText.Length \ vCount
			mData.AddData(vText.Substring(wByteIndex, vCount), "")
			wByteIndex += vCount
		Next
		If wFixLen > 0 Then
			mData.AddData(vText.Substring(wByteIndex, wFixLen), "")
		End If

		Return mData
	End Function

	' 指定したバイト数ごとに分離
	' vText: 分離する文字列
	' vCount: 半角文字で指定
	Public Function SplitSjisC(vText As String, vCount As Integer) As DataClass
		Dim i As Integer = 1
		Dim wByte As Integer

		wByte = CommonLibClass.LenB(vText)
		mData.Clear()
		If vText = "" Or vCount < 1 Then
			Return mData
		End If

		Do
			Dim wStr As String = CommonLibClass.MidB(vText, i, vCount)
			mData.AddData(wStr, "")
			' i is a 1-based byte position and advances by the byte length of the piece actually
			' returned. The loop runs while a full vCount bytes remain, and the check below adds
			' whatever is left.
			i += CommonLibClass.LenB(wStr)
		Loop While wByte >= i + vCount

		If wByte - (i - 1) > 0 Then
			mData.AddData(CommonLibClass.MidB(vText, i, wByte - (i - 1)), "")
		End If

		Return mData
	End Function

	Public Sub New()
		mData = New DataClass
	End Sub
End Class
