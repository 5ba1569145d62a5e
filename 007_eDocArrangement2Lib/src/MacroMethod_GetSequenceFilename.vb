''' <summary>
''' Returns the given path unchanged if no file exists there; otherwise it returns the first free
''' numbered variant in the same folder.
''' </summary>
Public Class MacroMethod_GetSequenceFilename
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

		Dim lFilePath As String = aArg(0)

		If (System.IO.File.Exists(lFilePath) = False) Then
			Return lFilePath
		End If

		Dim lChangedFilePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(lFilePath), _
			System.IO.Path.GetFileNameWithoutExtension(lFilePath))
		Dim lExtension As String = System.IO.Path.GetExtension(lFilePath)
		' For a.txt, the candidates are a_0001.txt through a_9999.txt in the same folder. If all
		' of them exist, the macro returns an empty string.
		For lNo As Integer = 1 To 9999
			Dim lNewChangedFilePath As String = lChangedFilePath & "_" & lNo.ToString("D4") & lExtension
			If (System.IO.File.Exists(lNewChangedFilePath) = False) Then
				Return lNewChangedFilePath
			End If
		Next

		Return ""
	End Function

End Class
