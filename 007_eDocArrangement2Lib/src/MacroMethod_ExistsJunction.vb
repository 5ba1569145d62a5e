''' <summary>
''' Returns "True" when JunctionHelper.Exists reports a junction at the single given path and
''' "False" otherwise, with no error wrapping around the check.
''' </summary>
Public Class MacroMethod_ExistsJunction
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (1 <> aArg.Count) Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		If (JunctionHelper.Exists(aArg(0)) = True) Then
			Return "True"
		End If
		Return "False"
	End Function

End Class
