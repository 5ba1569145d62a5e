''' <summary>
''' Checks that there is exactly one argument, then always throws an AppException that carries that
''' argument in its message, so a macro can stop with its own text.
''' </summary>
Public Class MacroMethod_RaiseError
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

		Throw New AppException(String.Format("{0}によるエラー {1}", mMacroName, aArg(0)))
	End Function

End Class
