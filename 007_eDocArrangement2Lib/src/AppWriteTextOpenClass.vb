' Opens a text file for writing from the step's settings and leaves the open writer registered in
' mData. The path is expanded with ParseMacro and its folder is created. The append option and the
' encoding selection then decide how the StreamWriter is built. The writer and this step's
' settings node are registered under the Text value of the parent node, and a ProcResult of True
' or False is recorded under ProcName. Failures other than AppException are rethrown as an
' AppException titled with the process type and name.
Option Explicit On

Imports System.Printing
Imports System.Windows.Forms
Imports System.IO.Compression
Imports System.Threading
Imports BelvoRo.Data
Imports BelvoRo.DocuWorks
Imports BelvoRo.Text.Csv
Imports BelvoRo.QrUtility
Imports BelvoRo.Pdf

''' <summary>
''' テキスト書き込み用にテキストを開く処理
''' </summary>
Public Class AppWriteTextOpenClass

    Inherits AppBaseFunctionClass

    ''' <summary>基本のプロセス名</summary>
    Private Const PROC_TYPE As String = "テキスト書き込みオープン"

    ''' <summary>
    ''' 基本のコンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">アプリケーション固有のデータ</param>
    ''' <param name="vBatchKey">バッチのキー</param>
    ''' <param name="vCurrent">ジョブ依頼ファイルの処理番号に対応する実行部分のアクセスチェーン</param>
    ''' <param name="vData">アプリケーションデータ(相対パス)</param>
    ''' <param name="vFileList">アプリケーションデータ(相対パス)</param>
    ''' <param name="vMsg">メッセージコントロール</param>
    ''' <param name="vParent">データ検索の始点となる親テキストのオブジェクト</param>
    ''' <param name="vProcLevel">処理レベル</param>
    Public Sub New(vAppExec As AppExecClass, vBatchKey As String, vCurrent As TreeDBClass,
                       vData As AppDataManagerClass, vFileList As AppFileListClass, vMsg As MessageControlClass, vProcLevel As Integer, vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub

    ''' <summary>
    ''' テキスト書き込み用にテキストを開く。
    ''' </summary>
    Public Overrides Sub Exec()
        Dim WkFileName As String

        Try
            Dim AddMode As Boolean
            Dim ModeStr As String
            Dim EncodeStr As System.Text.Encoding
            Dim StreamWriter As IO.StreamWriter
            Dim DataKey As String

            ' The path may contain macros, so it is expanded before any folder or file work.
            WkFileName = ParseMacro(mCurrent.Thread("txtWriteTextOpenFilePath").DataValue("Text"))
            '親フォルダが無ければ作成する。
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(WkFileName))
            '追記モードの取得
            ModeStr = mCurrent.Thread("rdoWriteTextOpenWriteModeAppend").DataValue("Checked")
            ' Only "True" appends. Any other value makes the StreamWriter overwrite the file.
            If ModeStr = "True" Then
                AddMode = True
            Else
                AddMode = False
            End If
            ' Shift_JIS is used when the selection matches none of the values below.
            EncodeStr = System.Text.Encoding.GetEncoding("shift_jis")
            With mCurrent.Thread("cboWriteTextOpenEncoding")
                If .DataValue("SelectedValue") = "SJIS" Then
                    EncodeStr = System.Text.Encoding.GetEncoding("shift_jis")
                ElseIf .DataValue("SelectedValue") = "UTF-8" Then
                    ' The BOM option is read only when the chkWriteTextBom node exists. Without
                    ' it, UTF-8 and both UTF-16 forms are written without a BOM.
                    If mCurrent.Exists("chkWriteTextBom") AndAlso mCurrent.Thread("chkWriteTextBom").DataValue("Checked") = "True" Then
                        EncodeStr = New System.Text.UTF8Encoding(True)
                    Else
                        EncodeStr = New System.Text.UTF8Encoding(False)
                    End If
                ElseIf .DataValue("SelectedValue") = "UTF-16" Then
                    If mCurrent.Exists("chkWriteTextBom") AndAlso mCurrent.Thread("chkWriteTextBom").DataValue("Checked") = "True" Then
                        ' UnicodeEncoding takes the big-endian flag first and the BOM flag second,
                        ' so plain UTF-16 here is little-endian.
                        EncodeStr = New System.Text.UnicodeEncoding(False, True)
                    Else
                        EncodeStr = New System.Text.UnicodeEncoding(False, False)
                    End If
                ElseIf .DataValue("SelectedValue") = "UTF-16BE" Then
                    If mCurrent.Exists("chkWriteTextBom") AndAlso mCurrent.Thread("chkWriteTextBom").DataValue("Checked") = "True" Then
                        EncodeStr = New System.Text.UnicodeEncoding(True, True)
                    Else
                        EncodeStr = New System.Text.UnicodeEncoding(True, False)
                    End If
                ElseIf .DataValue("SelectedValue") = "EUC" Then
                    EncodeStr = System.Text.Encoding.GetEncoding("euc-jp")
                ElseIf .DataValue("SelectedValue") = "JIS" Then
                    EncodeStr = System.Text.Encoding.GetEncoding("iso-2022-jp")
                End If
            End With
            ' The writer stays open after this step and is reachable only through mData.
            StreamWriter = New IO.StreamWriter(WkFileName, AddMode, EncodeStr)

            ' The parent node's Text is the key under which the writer and this settings node are
            ' found in mData.
            DataKey = mCurrent.Parent.DataValue("Text")
            mData.AddObjectByName(DataKey, StreamWriter, AppDataManagerClass.enumObjectTypeByName.StreamWriter)
            mData.AddObjectByName(DataKey, mCurrent, AppDataManagerClass.enumObjectTypeByName.DataCurrent)
            mMsg.MessageOut(FormatMessage("オープン(" & WkFileName & ")"), "正常", "")
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As AppException
            ' The result is recorded as False before rethrowing, so a ProcResult exists on failure
            ' too. An AppException keeps its own message and title.
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}
        End Try
    End Sub

End Class
