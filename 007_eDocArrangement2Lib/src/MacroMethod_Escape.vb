''' <summary>
''' Returns all macro arguments joined with commas; for example, a, b and c give "a,b,c".
''' </summary>
Public Class MacroMethod_Escape
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String

		Return String.Join(",", aArg)

	End Function

End Class
