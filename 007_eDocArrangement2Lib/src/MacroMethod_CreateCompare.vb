' Builds the JSON text for a single comparison condition, which the evaluate macro later reads
' back. Method requires exactly three arguments: the left value, the operator and the right value.
' The operator must be one of the listed names. CreateCompare then writes them into a hash node
' whose type is compare. An AppException passes through unchanged, and any other failure is
' rewrapped with the macro name.
Imports BelvoRo.Text

Public Class MacroMethod_CreateCompare
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (aArg.Count <> 3) Then
			Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))
		End If

		Dim lOperators() As String = {"<", ">", "<=", ">=", "=", "!=", "正規表現", "部分一致", "前方一致", "後方一致"}
		If (lOperators.Contains(aArg(1)) = False) Then
			Throw New AppException(String.Format("{0}マクロの2番目の引数は次のいずれかを指定してください。{1}", mMacroName, String.Join(",", lOperators)))
		End If

		Dim lResult As String
		Try
			lResult = CreateCompare(aArg(0), aArg(1), aArg(2))
		Catch ex As AppException
			Throw ex
		Catch ex As Exception
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try

		Return lResult
	End Function

	''' <summary>
	''' The key names written here must match what MacroMethod_Evaluate.EvaluateNode reads: type,
	''' 左辺, 比較演算式 and 右辺, each with value and value_type.
	''' </summary>
	Private Function CreateCompare(left As String, op As String, right As String) As String
		Dim lJson As New JsonClass
		Dim lData As DataClass = lJson.Data.CreateThread("hash")
		Dim lTypeData As DataClass = lData.CreateThread("type")
		lTypeData.AddData("compare", "value")
		lTypeData.AddData("string", "value_type")

		Dim lLeftData As DataClass = lData.CreateThread("左辺")
		lLeftData.AddData(left, "value")
		lLeftData.AddData("string", "value_type")

		Dim lOpData As DataClass = lData.CreateThread("比較演算式")
		lOpData.AddData(op, "value")
		lOpData.AddData("string", "value_type")

		Dim lRightData As DataClass = lData.CreateThread("右辺")
		lRightData.AddData(right, "value")
		lRightData.AddData("string", "value_type")

		Return lJson.Stringify(vbTab)
	End Function

End Class
