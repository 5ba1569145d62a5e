' Resolves a configured process-search setting name to a running Process through the data manager
' and returns one property of it, chosen by the second argument, as a string. The name must exist
' and be of Process type. These two checks throw before the Try, so their messages are not
' wrapped.
Imports BelvoRo

''' <summary>
''' GetProcessInfoマクロ
''' </summary>
Public Class MacroMethod_GetProcessInfo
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

		'引数の個数はARG_COUNTでなければエラー
		If aArg.Count <> ARG_COUNT Then
			Throw New AppException(String.Format("{0}マクロの引数は{1}個指定してください。", mMacroName, ARG_COUNT))
		End If

		'引数を取得
		Dim aProcName_arg As String = aArg(0)
		Dim aParam_arg As String = aArg(1)

		'引数の1番目はプロセス設定名か？
		If mMacroClass.DataManager.ExistsProcName(aProcName_arg) = False Then
			Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, aProcName_arg))
		End If

		If mMacroClass.DataManager.ExistsTypeByName(aProcName_arg, AppDataManagerClass.enumObjectTypeByName.Process) = False Then
			Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。プロセス検索処理名を指定してください。処理名=""{1}""", mMacroName, aProcName_arg))
		End If

		Dim aProcData As Process

		Dim aProcessName As String = ""
		' Everything in this Try is rewrapped with the process name, setting name and item name,
		' including the unknown-item AppException. aProcessName stays empty if the lookup itself
		' fails.
		Try
			'プロセス設定名から起動プロセスのデータを取得
			aProcData = mMacroClass.DataManager.GetProcessByName(aProcName_arg)
			aProcessName = aProcData.ProcessName

			'引数の項目名はあっているか？
			Select Case aParam_arg
				Case "ProcessName"
					Return aProcessName
				Case "FileName"
					' MainModule can throw when the process's module cannot be read, so FileName
					' and FileVersion yield an empty string instead of an error.
					Try
						Return aProcData.MainModule.FileName
					Catch
						Return ""
					End Try
				Case "FileVersion"
					Try
						Return aProcData.MainModule.FileVersionInfo.FileVersion
					Catch
						Return ""
					End Try
				Case "MainWindowTitle"
					Return XDesktop.ProcessWindow.MainWindowTitle(aProcData)
				Case "Id"
					Return aProcData.Id.ToString
				Case "PrivateMemorySize"
					' Memory values are 64-bit byte counts, e.g. "104857600" for 100 MB.
					Return aProcData.PrivateMemorySize64.ToString
				Case "WorkingSet"
					Return aProcData.WorkingSet64.ToString
				Case Else
					Throw New AppException(String.Format("{0}マクロの引数で指定されたメッセージ名が正しくありません。メッセージ名=""{1}""", mMacroName, aParam_arg))
			End Select
		Catch ex As Exception
			Throw New AppException(mMacroName & "マクロでエラーが発生しました。 プロセス名=" & aProcessName & " 処理名=" & aProcName_arg & " 項目名=" & aParam_arg & " " & ex.Message)
		End Try
	End Function

End Class
