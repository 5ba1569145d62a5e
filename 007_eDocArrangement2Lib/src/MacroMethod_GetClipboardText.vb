Imports System.Threading

''' <summary>
''' Reads the clipboard text on a separate STA thread, as Windows Forms clipboard access requires,
''' and returns it. In service mode it returns an empty string before any argument check. The worker
''' stores its result or exception in the two fields, and Method reads them only after Join.
''' </summary>
Public Class MacroMethod_GetClipboardText
	Inherits BaseMacroMethodClass

	Private mMacroClass As BasicMacroClass
	Private mClipboardText As String
	Private mClipboardError As Exception

	Public Sub New(aMacroClass As BasicMacroClass, aMacroName As String)
		MyBase.New(aMacroName)

		mMacroClass = aMacroClass
	End Sub

	Public Overrides Function Method(aArg As List(Of String)) As String
		If (mMacroClass.ServiceMode) Then
			Return ""
		End If

		' Only a list holding a single empty argument is accepted.
		If (1 <> aArg.Count) Then
			Throw New AppException(String.Format("{0}マクロの引数は指定しないでください。", mMacroName))
		End If
		If (aArg(0) <> "") Then
			Throw New AppException(String.Format("{0}マクロの引数は指定しないでください。", mMacroName))
		End If

		Dim lThread As New Thread(AddressOf GetClipboardText)
		lThread.SetApartmentState(System.Threading.ApartmentState.STA)
		lThread.Start()
		lThread.Join()

		If (mClipboardError IsNot Nothing) Then
			Throw New AppException(String.Format("{0}マクロでクリップボードを読み取れませんでした。{1}", mMacroName, mClipboardError.Message))
		End If

		Return mClipboardText
	End Function

	Private Sub GetClipboardText()
		mClipboardError = Nothing
		Try
			mClipboardText = System.Windows.Forms.Clipboard.GetText()
		Catch ex As Exception
			mClipboardError = ex
		End Try
	End Sub

End Class
