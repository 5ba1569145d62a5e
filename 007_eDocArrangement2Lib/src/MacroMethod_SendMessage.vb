' Asks a running process, found through a configured process-search setting name, to close its
' main window. Only the message name "CloseWindow" is accepted. The result is "True" when
' Process.CloseMainWindow reports that the close message was sent, and "False" otherwise, for
' example when the process has no main window.
Imports BelvoRo

''' <summary>
''' SendMessageマクロ
''' </summary>
Public Class MacroMethod_SendMessage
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
	''' <param name="aArg">マクロからの入力値</param>
	''' <returns>マクロの出力値</returns>
	''' <remarks></remarks>
	Public Overrides Function Method(ByVal aArg As List(Of String)) As String
		Const ARG_COUNT As Integer = 2

		'引数の数はARG_COUNTでなければエラー
		If aArg.Count <> ARG_COUNT Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個指定してください。", mMacroName, ARG_COUNT))
		End If

		'引数を取得
		Dim aProcName_arg As String = aArg(0)
		Dim aMsg_arg As String = aArg(1)

		'引数の処理名は存在するか？
		If mMacroClass.DataManager.ExistsProcName(aProcName_arg) = False Then
			Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, aProcName_arg))
		End If

		'引数の処理名はプロセスか？
		If mMacroClass.DataManager.ExistsTypeByName(aProcName_arg, AppDataManagerClass.enumObjectTypeByName.Process) = False Then
			Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。プロセス検索処理名を指定してください。処理名=""{1}""", mMacroName, aProcName_arg))
		End If

		Dim aProcData As Process

		Dim aProcessName As String = ""
		' Failures inside the Try are rethrown with the process, setting and message names,
		' including a wrong message name. The existence and type checks above throw unwrapped.
		Try
			'プロセス設定名から起動プロセスのデータを取得
			aProcData = mMacroClass.DataManager.GetProcessByName(aProcName_arg)
			aProcessName = aProcData.ProcessName

			'引数のメッセージはあっているか？
			If aMsg_arg = "CloseWindow" Then
				' CloseMainWindow only posts the request, so the process may still be running when
				' this returns.
				If aProcData.CloseMainWindow() = True Then
					Return "True"
				Else
					Return "False"
				End If
			Else
				Throw New AppException(String.Format("{0}マクロの引数で指定されたメッセージ名が正しくありません。メッセージ名=""{1}""", mMacroName, aProcName_arg))
			End If

		Catch ex As Exception
			Throw New AppException(mMacroName & "マクロでエラーが発生しました。 プロセス名=" & aProcessName & " 処理名=" & aProcName_arg & " メッセージ名=" & aMsg_arg & " " & ex.Message)
		End Try
	End Function

End Class
