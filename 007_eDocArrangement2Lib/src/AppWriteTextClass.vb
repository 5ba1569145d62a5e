' Writes one macro-expanded text to a StreamWriter that another step registered in the data
' manager under a reference name. The line-ending option is read from the settings node registered
' under that same name, not from this step's node. The writer is neither flushed nor closed here;
' closing is left to the close step, which fetches the writer by the same name. On success a true
' ProcResult is recorded and the method returns without starting further processing through
' mAppExec. Failures record false and are rethrown as AppException.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Printing
Imports BelvoRo.Excel

''' <summary>
''' テキスト書き込み
''' </summary>
Public Class AppWriteTextClass
    Inherits AppBaseFunctionClass

#Region "定数定義"
    ''' <summary>処理名</summary>
    Const PROC_TYPE As String = "テキスト書き込み"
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
        Try

            Dim mText As String
            Dim mRefName As String
            Dim mStreamWriter As StreamWriter
            Dim mDataCurrent As TreeDBClass
            Dim mNewLine As Boolean

            ' 出力文字列
            mText = ParseMacro(mCurrent.Thread("txtWriteTextOutputText").DataValue("Text"))

            ' 参照名
            mRefName = mCurrent.Thread("cboWriteTextOpenReference").DataValue("SelectedValue")

            ' StreamWriter（ファイル出力先）を取得
            mStreamWriter = mData.GetStreamWriterByName(mRefName)

            ' DataCurrent（出力元） の取得
            mDataCurrent = mData.GetDataCurrentByName(mRefName)

            ' StreamWriter に改行コードを設定
            mNewLine = True
            ' NewLine is set on the shared writer, so the choice also stays in force for later
            ' write steps that use it. "なし" writes with Write and adds no terminator, while
            ' "CRLF", "CR" and "LF" set the terminator that WriteLine uses, and a missing option
            ' means CRLF. An unrecognised value keeps the writer's current NewLine and still calls
            ' WriteLine.
            With mDataCurrent

                If .Exists("cboWriteTextNewLine") = True Then
                    With .Thread("cboWriteTextNewLine")
                        If .DataValue("SelectedValue") = "なし" Then
                            mNewLine = False
                        ElseIf .DataValue("SelectedValue") = "CRLF" Then
                            mStreamWriter.NewLine = vbCrLf
                        ElseIf .DataValue("SelectedValue") = "CR" Then
                            mStreamWriter.NewLine = vbCr
                        ElseIf .DataValue("SelectedValue") = "LF" Then
                            mStreamWriter.NewLine = vbLf
                        End If
                    End With
                Else
                    ' デフォルトは CRLF
                    mStreamWriter.NewLine = vbCrLf
                End If

            End With

            ' 出力＆改行
            If mNewLine = True Then
                ' Example: with "LF" selected and the text "abc", the writer receives a, b, c
                ' followed by a single line feed.
                mStreamWriter.WriteLine(mText)
            Else
                mStreamWriter.Write(mText)
            End If


            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)

        Catch excpt As AppException
            ' 既にAppExceptionでラップされていた場合
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            ' An AppException keeps its own message, while any other exception raised above is
            ' wrapped with a title naming this processing type and ProcName.
            Throw excpt

        Catch excpt As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(excpt.Message) With {
            .TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)
        }
        End Try
    End Sub
#End Region

End Class
