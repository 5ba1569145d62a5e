' Scans the running processes and keeps those whose process name and main window title meet the
' configured conditions. Each condition is tested by exact equality when its mode is "=" and by
' regular expression otherwise. The two results are combined with AND or OR, and an empty
' condition counts as not given. Matching Process objects are stored as an ArrayList under the
' parent node's Text, a true ProcResult is recorded and control passes on through
' mAppExec.ExcProc. Failures record false and surface as AppException.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Diagnostics
Imports System.Printing
Imports BelvoRo.Excel

''' <summary>
''' プロセス検索処理クラス
''' </summary>
Public Class AppSearchProcessClass
    Inherits AppBaseFunctionClass

#Region "定数定義"
    ''' <summary>処理名</summary>
    Const PROC_TYPE As String = "プロセス検索"
#End Region

#Region "変数定義"
    ''' <summary>出力ページ数</summary>
    Private mPageCount As Integer
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">実行クラス</param>
    ''' <param name="vBatchKey">バッチキー</param>
    ''' <param name="vCurrent">処理モジュールTreeDB</param>
    ''' <param name="vData">アプリケーションデータ管理クラス</param>
    ''' <param name="vFileList">ファイルリスト</param>
    ''' <param name="vMsg">メッセージクラス</param>
    ''' <param name="vProcLevel">処理の階層</param>
    ''' <param name="vParent">親処理クラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal vAppExec As AppExecClass,
                   ByVal vBatchKey As String,
                   ByVal vCurrent As TreeDBClass,
                   ByVal vData As AppDataManagerClass,
                   ByVal vFileList As AppFileListClass,
                   ByVal vMsg As MessageControlClass,
                   ByVal vProcLevel As Integer,
                   ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

#End Region

#Region "実行"
    ''' <summary>
    ''' 実行
    ''' </summary>
    ''' <remarks>処理を実行する</remarks>
    Public Overrides Sub Exec()

        Dim mOutputList As ArrayList                'プロセス検索結果出力リスト

        Try

            Dim mCommentText As String
            Dim mProcessModuleCondStr As String     'プロセスモジュール名条件式
            Dim mProcessTitleCondStr As String      'プロセスタイトル（ウィンドウタイトル）条件式
            Dim mProcessModuleCompare As String     'プロセスモジュール名比較条件
            Dim mProcessTitleCompare As String      'プロセスタイトル（ウィンドウタイトル）比較条件
            Dim mSearchCondition As String          '条件
            Dim mProcessModuleMatchFlag As Boolean  'プロセスモジュール名一致したか？
            Dim mProcessTitleMatchFlag As Boolean   'プロセスタイトルが一致したか？
            Dim mMatchFlag As Boolean               '一致したか？
            mCommentText = mCurrent.Parent.DataValue("Text")

            '## 取得 #################################

            ' プロセス名
            mProcessModuleCondStr = Me.ParseMacro(mCurrent.Thread("txtProsessModuleCondition").DataValue("Text"))

            ' プロセスタイトル
            mProcessTitleCondStr = Me.ParseMacro(mCurrent.Thread("txtProsessTitleCondition").DataValue("Text"))

            ' 比較モード
            mProcessModuleCompare = mCurrent.Thread("cboProsessModuleCompareMode").DataValue("SelectedValue")

            ' 比較モード
            mProcessTitleCompare = mCurrent.Thread("cboProsessTitleCompareMode").DataValue("SelectedValue")

            '## 処理の実施  #################################
            mProcessModuleMatchFlag = False
            mProcessTitleMatchFlag = False
            mOutputList = New ArrayList

            mMsg.MessageOut(FormatMessage("開始"), "正常", "")

            ' パラメターが存在している場合
            If mCurrent.Exists("cboProsessCondition") = True Then
                ' If the node lacks this combo box, OR is used; further down, any value other than
                ' exactly "AND" also behaves as OR.
                mSearchCondition = mCurrent.Thread("cboProsessCondition").DataValue("SelectedValue")
            Else
                mSearchCondition = "OR"
            End If

            ' プロセスの検索
            For Each vProcess As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses()

                ' The flags are reset for each process; otherwise a match on an earlier process
                ' would carry over to later ones.
                mProcessModuleMatchFlag = False
                mProcessTitleMatchFlag = False

                ' 一覧の取得後に終了したプロセスは対象外
                Dim vProcessName As String
                ' A process can exit between GetProcesses and this read, which makes ProcessName
                ' throw InvalidOperationException. The When filter skips only that case, and any
                ' other failure reaches the outer Catch and stops the whole search.
                Try
                    vProcessName = vProcess.ProcessName
                Catch ex As InvalidOperationException When vProcess.HasExited
                    Continue For
                End Try

                ' プロセスモジュール名の条件を比較
                If mProcessModuleCondStr <> "" Then
                    ' Only the exact mode "=" means equality; every other mode value, an empty one
                    ' included, treats the condition as a .NET regular expression, so an invalid
                    ' pattern throws and stops the step.
                    If mProcessModuleCompare = "=" Then
                        ' 等号
                        If vProcessName = mProcessModuleCondStr Then
                            mProcessModuleMatchFlag = True
                        End If
                    Else
                        ' 等号以外
                        If Regex.Match(vProcessName, mProcessModuleCondStr).Success = True Then
                            ' Regex.Match is unanchored and case-sensitive by default, so the
                            ' condition "note" matches a process named "notepad", while "^pad"
                            ' does not.
                            mProcessModuleMatchFlag = True
                        End If
                    End If
                End If

                ' プロセスタイトル（ウィンドウタイトル）の条件を比較
                If mProcessTitleCondStr <> "" Then
                    ' The window title is read only when a title condition is given, and it
                    ' follows the same "=" versus regex rule as the module name.
                    If mProcessTitleCompare = "=" Then
                        ' 等号
                        If XDesktop.ProcessWindow.MainWindowTitle(vProcess) = mProcessTitleCondStr Then
                            mProcessTitleMatchFlag = True
                        End If
                    Else
                        ' 等号以外
                        If Regex.Match(XDesktop.ProcessWindow.MainWindowTitle(vProcess), mProcessTitleCondStr).Success = True Then
                            mProcessTitleMatchFlag = True
                        End If
                    End If
                End If

                ' モジュール名、タイトル双方とも空白だった場合、比較しない
                If mProcessModuleCondStr = "" And mProcessTitleCondStr = "" Then
                    ' With both conditions empty, every process whose name could still be read is
                    ' added.
                    mMatchFlag = True
                Else
                    ' Under OR, an empty condition leaves its flag False, so a process matches
                    ' when the other, given condition matches.
                    If mSearchCondition = "AND" Then
                        ' 検索条件が AND の場合
                        If mProcessModuleCondStr = "" Then
                            ' Under AND, an empty condition counts as met, so only the given one
                            ' decides. Example: module "=" "notepad" with an empty title keeps
                            ' exactly the processes named notepad.
                            mProcessModuleMatchFlag = True
                        End If
                        If mProcessTitleCondStr = "" Then
                            mProcessTitleMatchFlag = True
                        End If
                        mMatchFlag = mProcessModuleMatchFlag And mProcessTitleMatchFlag
                    Else
                        ' 検索条件が OR の場合
                        mMatchFlag = mProcessModuleMatchFlag Or mProcessTitleMatchFlag
                    End If
                End If

                ' 一致している場合は、リストに追加
                If mMatchFlag = True Then
                    ' The Process reference itself is stored, so later steps work with the live
                    ' process rather than a copy of its name or title.
                    mOutputList.Add(vProcess)
                End If

            Next

            ' The list is stored even when nothing matched, keyed by the parent node's Text.
            mData.AddObjectByName(mCurrent.Parent.DataValue("Text"), mOutputList, AppDataManagerClass.enumObjectTypeByName.ProcessList)

            mMsg.MessageOut(FormatMessage("終了"), "正常", "")
            mData.AddBooleanByName(mCommentText, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

            ' 次の処理を実行
            mAppExec.ExcProc(mCurrent.Parent, mProcLevel + 1, Me)

        Catch excpt As AppException
            ' 既にAppExceptionでラップされていた場合
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' An AppException raised here, or by the later processing started through ExcProc,
            ' passes through unchanged after the failure is recorded.
            Throw excpt

        Catch excpt As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' Any other exception becomes an AppException whose title combines the processing type
            ' and ProcName, such as "プロセス検索 (name) でエラー".
            Throw New AppException(excpt.Message) With {
            .TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)
        }
        End Try

    End Sub

#End Region

End Class
