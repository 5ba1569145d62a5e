''' <summary>
''' Returns the target of the junction at the given path, or an empty string when
''' JunctionHelper.Exists reports no junction there. Failures from GetTarget that are not an
''' AppException are rewrapped with the link path.
''' </summary>
Public Class MacroMethod_GetJunctionTarget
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

		If (Not JunctionHelper.Exists(aArg(0))) Then
			Return ""
		End If

		Try
			Return JunctionHelper.GetTarget(aArg(0))
		Catch ex As Exception When (ex.GetType IsNot GetType(AppException))
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1} リンク {2}", mMacroName, ex.Message, aArg(0)))
		End Try
	End Function

End Class
