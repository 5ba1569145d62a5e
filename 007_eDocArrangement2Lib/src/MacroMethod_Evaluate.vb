' Evaluates the JSON condition tree built by the compare and operator macros and returns "True" or
' "False". Method parses the single argument and passes its top hash to EvaluateNode. EvaluateNode
' recurses: a compare node is tested by CreateCompare, and an operator node combines the results
' of its 条件 array with AND, OR or XOR. Any failure that is not an AppException, including a JSON
' syntax error, is rewrapped with the macro name.
Imports System.Globalization
Imports System.Text.RegularExpressions

Public Class MacroMethod_Evaluate
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (aArg.Count <> 1) Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		Dim lEval As Boolean
		Try
			Dim lJson As New JsonClass
			Try
				lJson.Parse(aArg(0), True)
			Catch ex As Exception
				Throw New Exception("josn文字列の構文エラー" & ex.Message)
			End Try
			' Without a top-level hash, lEval stays False, so the macro returns "False" rather
			' than an error.
			If (lJson.Data.Exists("hash") = True) Then
				Dim lData As DataClass = lJson.Data.Thread("hash")

				lEval = EvaluateNode(lData)
			End If

			If (lEval = True) Then
				Return "True"
			End If
			Return "False"
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try

	End Function

	Private Function EvaluateNode(aData As DataClass) As Boolean
		If (aData.Exists("type") = False) Then
			Throw New Exception("jsonデータのフォーマットが正しくありません。type が存在しません。")
		End If

		Select Case aData.Thread("type").DataValue("value")
			Case "compare"
				Return CreateCompare(aData.Thread("左辺").DataValue("value"), aData.Thread("比較演算式").DataValue("value"), aData.Thread("右辺").DataValue("value"))
			Case "operator"
				Dim lOperator As String = aData.Thread("演算子").DataValue("value")

				Dim lList As New List(Of Boolean)
				Dim lArr As DataClass = aData.Thread("条件").Thread("array")
				' Array elements without a hash are skipped, so they count neither as true nor as
				' false.
				For Each lArrNode As String In lArr.Key
					If (lArr.Thread(lArrNode).Exists("hash") = True) Then
						Dim lHash As DataClass = lArr.Thread(lArrNode).Thread("hash")
						lList.Add(EvaluateNode(lHash))
					End If
				Next

				' With an empty list, AND yields True while OR and XOR yield False. XOR is true
				' only when exactly one condition is true, so three true conditions give False.
				Select Case lOperator.ToUpper
					Case "AND"
						Return lList.All(Function(v) v)
					Case "OR"
						Return lList.Any(Function(v) v)
					Case "XOR"
						Return lList.Where(Function(v) v).Count = 1
				End Select
				Throw New Exception("jsonデータのフォーマットが正しくありません。未知の演算子: " & lOperator)
			Case Else
				Throw New Exception("jsonデータのフォーマットが正しくありません。未知のtype: " & aData.Thread("type").DataValue("value"))
		End Select
	End Function

	''' <summary>
	''' Compares numerically when both sides parse as Decimal under the invariant culture, and
	''' otherwise uses culture-sensitive string comparison. For example, "10" &lt; "9" is False as
	''' numbers, but "10" &lt; "9a" compares as strings and is True because '1' sorts before '9'.
	''' </summary>
	Private Function CreateCompare(aLeft As String, aOperator As String, aRight As String) As Boolean
		Dim lLeft As Decimal
		Dim lLeftNum As Boolean = Decimal.TryParse(aLeft, NumberStyles.Any, CultureInfo.InvariantCulture, lLeft)
		Dim lRight As Decimal
		Dim lRightNum As Boolean = Decimal.TryParse(aRight, NumberStyles.Any, CultureInfo.InvariantCulture, lRight)

		Select Case aOperator
			Case "<"
				If (lLeftNum = True AndAlso lRightNum = True) Then
					Return (lLeft < lRight)
				Else
					Return (String.Compare(aLeft, aRight) < 0)
				End If
			Case ">"
				If (lLeftNum = True AndAlso lRightNum = True) Then
					Return (lLeft > lRight)
				Else
					Return (String.Compare(aLeft, aRight) > 0)
				End If
			Case "<="
				If (lLeftNum = True AndAlso lRightNum = True) Then
					Return (lLeft <= lRight)
				Else
					Return (String.Compare(aLeft, aRight) <= 0)
				End If
			Case ">="
				If (lLeftNum = True AndAlso lRightNum = True) Then
					Return (lLeft >= lRight)
				Else
					Return (String.Compare(aLeft, aRight) >= 0)
				End If
			' "1,000" = "1000" is True because both sides parse to 1000; non-numeric sides use
			' plain string equality.
			Case "="
				If (lLeftNum = True AndAlso lRightNum = True) Then
					Return (lLeft = lRight)
				Else
					Return (aLeft = aRight)
				End If
			Case "!="
				If (lLeftNum = True AndAlso lRightNum = True) Then
					Return (lLeft <> lRight)
				Else
					Return (aLeft <> aRight)
				End If
			Case "正規表現"
				' The right side is the regular expression pattern. An invalid pattern throws, and
				' Method rewraps that as an AppException.
				Return Regex.IsMatch(aLeft, aRight)
			Case "部分一致"
				Return aLeft.Contains(aRight)
			Case "前方一致"
				Return aLeft.StartsWith(aRight)
			Case "後方一致"
				Return aLeft.EndsWith(aRight)
		End Select
		Throw New ArgumentException("jsonデータのフォーマットが正しくありません。無効な比較演算子です: " & aOperator)
	End Function

End Class
