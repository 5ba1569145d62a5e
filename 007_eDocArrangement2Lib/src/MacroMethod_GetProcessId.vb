' Returns the current process ID as a decimal string, accepting no real argument and rewrapping
' plain exceptions as AppException with the macro name.
Imports BelvoRo

''' <summary>
''' GetProcessIdマクロ
''' </summary>
Public Class MacroMethod_GetProcessId
	Inherits BaseMacroMethodClass

	Private mMacroClass As AppMacroClass

#Region "コンストラクタ"
	Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
		MyBase.New(aMacroName)
		mMacroClass = aMacroClass
	End Sub
#End Region

	''' <summary>
	''' マクロの処理を行う
	''' </summary>
	''' <param name="aArg">マクロの入力値</param>
	''' <returns>マクロの出力値</returns>
	''' <remarks></remarks>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		' A call without arguments must arrive as a list holding exactly one empty string.
		Const ARG_COUNT As Integer = 1

		'引数の数はARG_COUNTでなければエラー
		'引数があればエラー
		If aArg.Count <> ARG_COUNT OrElse aArg(0) <> "" Then
			Throw New AppException(String.Format("{0}マクロの引数は必要ありません。", mMacroName))
		End If

		' Only exceptions of exactly type Exception are rewrapped; derived types propagate
		' unchanged.
		Try
			'プロセスIDを戻り値に設定しリターン
			Dim aProcessId As Integer = Process.GetCurrentProcess.Id
			Return aProcessId.ToString
		Catch ex As Exception When ex.GetType Is GetType(Exception)
			Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
		End Try
	End Function

End Class
