Imports System.Threading

''' <summary>
''' Puts the single argument on the clipboard from a separate STA thread and waits on Join before
''' returning an empty string. In service mode it does nothing.
''' </summary>
Public Class MacroMethod_SetClipboardText
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass
	Private mClipboardText As String

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (mMacroClass.ServiceMode) Then
			Return ""
		End If

		If (1 <> aArg.Count) Then
			Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
		End If

		mClipboardText = aArg(0)

		Dim lThread As New Thread(AddressOf SetClipboardText)
		lThread.SetApartmentState(System.Threading.ApartmentState.STA)
		lThread.Start()
		lThread.Join()

		Return ""
	End Function

	Private Sub SetClipboardText()
		' An empty argument leaves the clipboard as it was instead of clearing it.
		If (mClipboardText <> "") Then
			System.Windows.Forms.Clipboard.SetText(mClipboardText)
		End If
	End Sub

End Class
