' Terminates the running process found through a configured process-search setting name, after
' checking that the name exists and refers to a Process entry. Returns an empty string on success.
' Any failure from the lookup or from Kill is rethrown as an AppException carrying the process and
' setting names.
Imports BelvoRo

''' <summary>
''' KillProcessマクロ
''' </summary>
Public Class MacroMethod_KillProcess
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
		Const ARG_COUNT As Integer = 1

		'引数の数はARG_COUNTでなければエラー
		If aArg.Count <> ARG_COUNT Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個指定してください。", mMacroName, ARG_COUNT))
		End If

		'引数を取得
		Dim aProcName_arg As String = aArg(0)

		'引数の処理名は存在するか？
		If mMacroClass.DataManager.ExistsProcName(aProcName_arg) = False Then
			Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, aProcName_arg))
		End If

		'引数の処理名はプロセスか？
		If mMacroClass.DataManager.ExistsTypeByName(aProcName_arg, AppDataManagerClass.enumObjectTypeByName.Process) = False Then
			Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。プロセス検索処理名を指定してください。処理名=""{1}""", mMacroName, aProcName_arg))
		End If

		' Declared outside the Try and preset to empty so the error message can include the
		' process name once the lookup has succeeded, and an empty name if it has not.
		Dim aProcessName As String = ""
		Try
			'プロセス設定名から起動プロセスのプロセスデータを取得
			Dim aProcData As Process = mMacroClass.DataManager.GetProcessByName(aProcName_arg)
			aProcessName = aProcData.ProcessName

			'プロセスデータからプロセスを終了
			aProcData.Kill()

			Return ""
		Catch ex As Exception
			Throw New AppException(mMacroName & "マクロでエラーが発生しました。 プロセス名=" & aProcessName & " 処理名=" & aProcName_arg & " " & ex.Message)
		End Try
	End Function

End Class
