''' <summary>
''' Returns "True" only when the path is an existing directory with no files or subfolders. A
''' missing directory, or any error while listing its entries, yields "False".
''' </summary>
Public Class MacroMethod_IsFolderEmpty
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

		Dim lPath As String = aArg(0)

		If (System.IO.Directory.Exists(lPath) = False) Then
			Return "False"
		End If

		Try
			If (0 = System.IO.Directory.GetFileSystemEntries(lPath).Length) Then
				Return "True"
			End If
		Catch
		End Try

		Return "False"
	End Function

End Class
