' Holds state shared across the whole process. This covers the settings file, the configuration
' tree roots, the schedule, the service-mode flag, the sequence-number settings, the event log
' source names and a table of process-scope variables. It also provides helpers that write errors
' to the Windows event log.
Imports System.Reflection
Imports BelvoRo.Data
Imports BelvoRo.DocuWorks
Imports BelvoRo.Excel
Imports BelvoRo.Pdf
Imports BelvoRo.Text
Imports BelvoRo.Printing

Public Module ModuleMain
	Public gIni As New AppIniFileClass
	Public gConfig As TreeDBClass
	Public gConfigInfo As TreeDBClass    ' 設定集計結果
	Public gConfigSchedule As TreeDBClass    ' スケジュールフォルダのルートノード
	Public gConfigCommon As TreeDBClass    ' 設定内のような名称のフォルダのルートノード
	Public gConfigTool As TreeDBClass    ' ツール設定のルートノード
	Public gSchedule As ScheduleClass    ' スケジューラー・サービスの実行予定
	Public gServiceMode As Boolean = False
	Public gSeqNoSettingFileName As String
	Public gSeqNoSetting As TreeDBClass

	Public Const EDOCARRANGEMENT2_SERVICE_NAME As String = "eDocArrangement2 Service"
	Public Const EDOCARRANGEMENT2_EVENT_SOURCE As String = "eDocArrangement2"
	Public Const EDOCARRANGEMENT2_SCHEDULER_EVENT_SOURCE As String = "eDocArrangement2Scheduler"
	Public Const EDOCARRANGEMENT2_SERVICE_EVENT_SOURCE As String = "eDocArrangement2Service"
	Public Const EDOCARRANGEMENT2_COMMAND_EVENT_SOURCE As String = "eDocArrangement2Command"
	Public ReadOnly gSeqNoShareSettings As New List(Of TreeDBClass)

	Public gErrorMessage As String = String.Empty

#Region "ログ出力書式"
	''' <summary>
	''' ログ出力書式を記録する設定キー名称
	''' </summary>
	Public Const LOG_FORMAT_KEY As String = "LogFormat"

#End Region

#Region "プロセス間変数"

	''' <summary>
	''' プロセス間変数の集合
	''' </summary>
	Public ReadOnly gProcessScopeVariables As New Dictionary(Of String, String)
#End Region
#Region "イベントログ出力"
	''' <summary>
	''' スケジューラー・サービスのエラーを、実行中のプログラム名をソースにしてイベントログに書き込む。
	''' </summary>
	Public Sub WriteEventLogError(ByVal ex As Exception)
		' Combines the message and the stack trace into a single entry, then uses the string
		' overload.
		WriteEventLogError(ex.Message & Environment.NewLine & ex.StackTrace.ToString)
	End Sub

	Public Sub WriteEventLogError(ByVal vMsg As String)
		' The event source is the entry assembly's file name without extension, so entries are
		' attributed to whichever executable is running. EventLog.WriteEntry creates an
		' unregistered source on first use, which requires administrative rights.
		EventLog.WriteEntry(System.IO.Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location), vMsg, EventLogEntryType.Error)
	End Sub
#End Region
End Module
