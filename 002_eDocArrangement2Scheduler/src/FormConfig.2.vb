' Holds the non-designer half of a settings form: a constructor that builds the designer controls,
' lookup tables that map panel and control names to Japanese display labels, and regexes for yen
' signs and one schedule combo-box path. Dispose releases the designer's component container
' before the base form.
Imports eDocArrangement2Lib
Imports System.Text.RegularExpressions

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first so the designer-created controls exist before anything
    ''' touches them.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    'Windows フォーム デザイナーで必要です。

    Private mControlList As DataClass = New DataClass

    Dim mUnicodeYen As String = "¥"
    Dim mBackSlash As String = "\"
    ''' <summary>
    ''' The yen sign is not a regex metacharacter, so this pattern matches each literal yen sign in
    ''' the input.
    ''' </summary>
    Dim mReUnicodeYen As Regex = New Regex(mUnicodeYen)
    ''' <summary>
    ''' VB strings don't escape backslashes, so each doubled backslash is one literal backslash. The
    ''' pattern is unanchored and can match inside a longer string: "X\ScheduleType\cmbTargetProc"
    ''' and "X\ScheduleType\cmbTargetProc\" both match.
    ''' </summary>
    Dim mReTargetProcComboBox As New Regex("\\ScheduleType\\cmbTargetProc\\?")

    ''' <summary>
    ''' Keys are panel type names, and values are their Japanese captions.
    ''' </summary>
    Private mPanelNameJP As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
        {"HomeType", "共通設定"},
        {"ScheduleType", "スケジュール設定"}
    }
    ''' <summary>
    ''' Keys are control names, and each tuple holds the Japanese caption and a flag. Every entry
    ''' shown carries True.
    ''' </summary>
    Private mItemNameJP As Dictionary(Of String, Tuple(Of String, Boolean)) = New Dictionary(Of String, Tuple(Of String, Boolean)) From {
        {"txtStartMacro", New Tuple(Of String, Boolean)("監視開始時マクロ", True)},
        {"txtEndMacro", New Tuple(Of String, Boolean)("監視終了時マクロ", True)},
        {"txtTime", New Tuple(Of String, Boolean)("指定時刻", True)},
        {"txtOutEndTime", New Tuple(Of String, Boolean)("除外終了時間", True)},
        {"txtOutStartTime", New Tuple(Of String, Boolean)("除外開始時間", True)},
        {"txtIntervalSecond", New Tuple(Of String, Boolean)("一定間隔(秒)", True)},
        {"txtIntervalMinute", New Tuple(Of String, Boolean)("一定間隔(分)", True)},
        {"txtIntervalHour", New Tuple(Of String, Boolean)("一定間隔(時)", True)},
        {"txtWatchFolderSearchFile", New Tuple(Of String, Boolean)("検索ファイル", True)},
        {"txtWatchFolder", New Tuple(Of String, Boolean)("監視フォルダ", True)},
        {"txtWatchFolderRegexp", New Tuple(Of String, Boolean)("対象フォルダ(正規表現)", True)},
        {"txtOpenCheckTime", New Tuple(Of String, Boolean)("オープンチェック秒", True)},
        {"txtSizeCheckTime", New Tuple(Of String, Boolean)("サイズチェック秒", True)},
        {"txtExecCondition", New Tuple(Of String, Boolean)("実行条件", True)},
        {"txtFileSearchErrorMacro", New Tuple(Of String, Boolean)("ファイル検索エラー時マクロ", True)},
        {"txtScheduleLogFile", New Tuple(Of String, Boolean)("実行ログファイル名", True)},
        {"txtScheduleErrLogFile", New Tuple(Of String, Boolean)("エラーログファイル名", True)},
        {"txtScheduleLogCyclicMax", New Tuple(Of String, Boolean)("ログサイクリック行数", True)},
        {"txtMaximumNumberOfFile", New Tuple(Of String, Boolean)("ファイル最大取得数", True)}
    }

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose call, and only if the designer
            ' created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base form dispose even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
