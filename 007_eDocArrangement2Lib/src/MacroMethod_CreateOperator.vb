''' <summary>
''' Builds the JSON text for a logical node that combines conditions with AND, OR or XOR. Method
''' requires the operator plus at least one condition. CreateOperator writes the type, 演算子 and a 条件
''' array holding each remaining argument as one element. Method then parses that output and
''' stringifies it again to produce the returned text.
''' </summary>
Public Class MacroMethod_CreateOperator
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (aArg.Count < 2) Then
			Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
		End If

		Dim lOperators() As String = {"AND", "OR", "XOR"}
		' ToUpper affects only this check, and the original spelling is stored. EvaluateNode
		' upper-cases the operator again when it evaluates, so "and" works as well as "AND".
		If (lOperators.Contains(aArg(0).ToUpper) = False) Then
			Throw New AppException(String.Format("{0}マクロの1番目の引数は次のいずれかを指定してください。{1}", mMacroName, String.Join(",", lOperators)))
		End If

		Dim lResult As String
		Try
			Dim lFirstData As String = aArg.First
			Dim lSecondList As IEnumerable(Of String) = aArg.Skip(1)

			Dim lJson As New JsonClass
			lJson.Parse(CreateOperator(lFirstData, lSecondList), True)
			lResult = lJson.Stringify(vbTab)
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try

		Return lResult
	End Function

	Private Function CreateOperator(aOperator As String, aCompareStrings As IEnumerable(Of String)) As String
		Dim lJson As New JsonClass
		Dim lData As DataClass = lJson.Data.CreateThread("hash")
		Dim lTypeData As DataClass = lData.CreateThread("type")
		lTypeData.AddData("operator", "value")
		lTypeData.AddData("string", "value_type")

		Dim lOperatorData As DataClass = lData.CreateThread("演算子")
		lOperatorData.AddData(aOperator, "value")
		lOperatorData.AddData("string", "value_type")

		Dim lArrData As DataClass = lData.CreateThread("条件").CreateThread("array")
		For Each nCompare As String In aCompareStrings
			Dim lCompare As DataClass = lArrData.CreateThread("")
			lCompare.AddData(nCompare, "value")
			lCompare.AddData("", "value_type")
		Next
		' EscapeType.None writes each condition text without escaping before Method re-parses the
		' result. EvaluateNode only evaluates array elements that hold a hash.
		Return lJson.Stringify(vbTab, JsonClass.EscapeType.None)
	End Function

End Class
