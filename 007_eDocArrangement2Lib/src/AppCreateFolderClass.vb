' Creates the folder at a macro-expanded path when it does not yet exist, logging a message only
' when it was actually created. Directory.CreateDirectory also creates any missing parent folders.
' A folder that already exists still counts as success. Any failure records a false result and is
' rethrown as an AppException titled with the step type and name.
Option Strict Off

Public Class AppCreateFolderClass
    Inherits AppBaseFunctionClass

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vAppExec">アプリケーション実行管理クラス</param>
    ''' <param name="vBatchKey">バッチ処理管理キー</param>
    ''' <param name="vCurrent">現在のバッチ登録カーソル</param>
    ''' <param name="vData">データ管理クラス</param>
    ''' <param name="vFileList">ファイルリスト管理クラス</param>
    ''' <param name="vMsg">メッセージコントロール</param>
    ''' <param name="vParent">親となるデータ管理ノード</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal vAppExec As AppExecClass, _
                ByVal vBatchKey As String, _
                ByVal vCurrent As TreeDBClass, _
                ByVal vData As AppDataManagerClass, _
                ByVal vFileList As AppFileListClass, _
                ByVal vMsg As MessageControlClass, _
                ByVal vProcLevel As Integer, _
                ByVal vParent As Object)
        MyBase.New(vAppExec, vBatchKey, vCurrent, vData, vFileList, vMsg, vProcLevel, vParent)
        mProcType = PROC_TYPE
    End Sub
#End Region

    Private Const PROC_TYPE As String = "フォルダ作成" '処理名

#Region "Execのための処理"

    '/ <summary>
    '/ 処理実行
    '/ </summary>
    '/ <remarks></remarks>
    Public Overrides Sub Exec()
        Try
            Dim lCreateFolder As String = ParseMacro(mCurrent.Thread("txtCreateFolderFolder").DataValue("Text"))

            If System.IO.Directory.Exists(lCreateFolder) = False Then
                System.IO.Directory.CreateDirectory(lCreateFolder)
                mMsg.MessageOut(FormatMessage("フォルダ=""" & lCreateFolder & """"), "正常", "")
            End If
            '処理結果の登録
            mData.AddBooleanByName(ProcName, True, AppDataManagerClass.enumObjectTypeByName.ProcResult)
        Catch ex As AppException
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw ex
        Catch ex As Exception
            mData.AddObjectByName(ProcName, False, AppDataManagerClass.enumObjectTypeByName.ProcResult)
            Throw New AppException(ex.Message) With {.TitleMessage = String.Format("{0} ({1}) でエラー", mProcType, ProcName)}
        End Try
    End Sub

#End Region

End Class
