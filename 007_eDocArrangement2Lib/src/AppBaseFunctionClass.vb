' Provides the shared base for processing steps: the constructor captures one step's collaborators
' and records its start time under the step's name, and derived classes supply Exec. Loop helpers
' climb the chain of running steps through Parent to the nearest loop-file step, turn its key path
' into a tree level and query the file list at that level. Error handling runs an optional error
' macro, reports messages prefixed with the step type and name, and then either rethrows or marks
' the parent node as abnormally ended. Validation helpers raise AppException carrying the
' offending value.
Option Strict Off
Option Explicit On

Public MustInherit Class AppBaseFunctionClass
   Protected mFilePath As String
   Protected mBatchKey As String
   Protected mMsg As MessageControlClass
   Protected mData As AppDataManagerClass
   Protected mCurrent As TreeDBClass
   Protected mAppExec As AppExecClass
   Protected mUserData As DataClass
   Protected mProcLevel As Integer
   Protected mFileList As AppFileListClass
   Protected mParent As Object
   Protected mProcName As String
   Protected mProcType As String
   Public MustOverride Sub [Exec]()

   Public Sub New(vAppExec As AppExecClass, vBatchKey As String, vCurrent As TreeDBClass,
                  vData As AppDataManagerClass, vFileList As AppFileListClass, vMsg As MessageControlClass,
                  vProcLevel As Integer, vParent As Object)

      mAppExec = vAppExec
      mBatchKey = vBatchKey
      mData = vData
      mFileList = vFileList
      mMsg = vMsg
      mCurrent = vCurrent
      mUserData = vAppExec.UserData
      mProcLevel = vProcLevel
      mParent = vParent

      ' The step name is the Text of the parent node, so mCurrent must have a parent. The
      ' start-time entry is keyed by this name, so steps with the same Text share one key.
      mProcName = mCurrent.Parent.DataValue("Text")
      mData.AddStringByName(mProcName, CommonLibClass.FormatEx(Now, "yyyy/MM/dd HH:mm:ss.fff"), AppDataManagerClass.enumObjectTypeByName.StartTime)
   End Sub

   Public ReadOnly Property ProcName As String
      Get
         Return mProcName
      End Get
   End Property

   Public ReadOnly Property Current As TreeDBClass
      Get
         Return mCurrent
      End Get
   End Property

   Public ReadOnly Property Parent As Object
      Get
         Return mParent
      End Get
   End Property

   Protected Function ParseMacro(vText As String) As String
      Return mAppExec.ParseMacro(vText)
   End Function

   ''' <summary>
   ''' ループファイル実行子の場合、カレントのループファイルの読込を行います
   ''' </summary>
   ''' <param name="readLoopBlock"></param>
   Public Sub ReadCurrentLoopFileList(readLoopBlock As BaseDatabase.DelegateReadFetchBlock)

      '５．ファイルリストSetGroup（新規追加時はレコード追加処理を行う）
      '５−０−０ 親の処理をたどって、カレントでループファイルを実行している子があるかを検索する
      Dim filekey = ""

      ' Climb from the currently running step through Parent until reaching the AppExecClass root;
      ' the first AppLoopFileClass met wins. Every object in the chain other than the root must be
      ' an AppBaseFunctionClass, or the DirectCast fails.
      Dim parent As Object = mAppExec.CurrentProcObject
      While Not TypeOf parent Is AppExecClass
         If TypeOf parent Is AppLoopFileClass Then
            filekey = DirectCast(parent, AppLoopFileClass).Current.GetPathOfKey()
            Exit While
         End If
         parent = DirectCast(parent, AppBaseFunctionClass).Parent
      End While

      ' When no loop-file step encloses the current one, nothing is read.
      If filekey <> "" Then
         Dim vLevel = GetTreeLevel(filekey)
         mFileList.ReadCurrentLoopFileList(vLevel, readLoopBlock)
      End If

   End Sub

   ''' <summary>
   ''' 親の処理をたどって、ループファイルを実行している子があるかを検索し
   ''' 最初に見つかったループファイルのグループ数を求めます
   ''' </summary>
   ''' <returns>最初に見つかったループファイルのグループ数を返します</returns>
   Public Function GetCurrentFileListGroupRecordCount(Optional vLevel As Integer = 0) As Integer

      Dim filekey = ""

      ' Same upward search as in ReadCurrentLoopFileList.
      Dim parent As Object = mAppExec.CurrentProcObject
      While Not TypeOf parent Is AppExecClass
         If TypeOf parent Is AppLoopFileClass Then
            filekey = DirectCast(parent, AppLoopFileClass).Current.GetPathOfKey()
            Exit While
         End If
         parent = DirectCast(parent, AppBaseFunctionClass).Parent
      End While

      ' No enclosing loop-file step gives a count of 0 without consulting the file list.
      If filekey = "" Then
         Return 0
      End If

      Return GetFileListGroupRecordCount(GetTreeLevel(filekey))
   End Function

   ''' <summary>
   ''' ファイルリストのグループ数を求めます
   ''' </summary>
   ''' <param name="vLevel">ループファイルの treeレベル（ユーザ定義シート サブフォルダから数える）</param>
   ''' <returns>該当のグループのグループ数を返します</returns>
   Public Function GetFileListGroupRecordCount(Optional vLevel As Integer = 0) As Integer


      ' The default level 0 means the level of this step's own node is used instead.
      If vLevel = 0 Then
         vLevel = GetTreeLevel(mCurrent.GetPathOfKey())
      End If

      Return mFileList.GetFileListGroupRecordCount(vLevel)
   End Function


   ''' <summary>
   ''' ツリーのレベルを得ます
   ''' </summary>
   ''' <param name="vPath">ツリーのID Path</param>
   ''' <returns></returns>
   Public Function GetTreeLevel(vPath As String) As Integer
      ' Counts backslash-separated segments and subtracts 4; for example, "a\b\c\d\e" has 5
      ' segments and gives level 1. A path of four segments gives 0, which
      ' GetFileListGroupRecordCount treats as "use the current node".
      Return vPath.Split("\"c).Length - 4
   End Function

   ''' <summary>
   ''' ループエラー処理
   ''' </summary>
   ''' <param name="aErrorProcTextBox">エラー処理テキストボックス名</param>
   ''' <param name="aErrorTitle">エラータイトル文字列</param>
   ''' <param name="aErrCatch">エラー処理の場合 true</param>
   ''' <param name="aEx">例外オブジェクト</param>
   Public Sub LoopErrProc(aErrorProcTextBox As String,
                          aErrorTitle As String,
                          aErrCatch As Boolean,
                          aEx As Exception)

      ' A DocuWorks error raised by the error macro is converted and propagates out, skipping the
      ' rest of this method. Any other error is reported and the method carries on.
      Try
         If mCurrent.Exists(aErrorProcTextBox) Then

            Dim retEx As TreeDBClass = mCurrent.Thread(aErrorProcTextBox)
            If retEx.DataValue("Text") <> "" Then
               ' The parsed result is discarded; the call is made for the effect of evaluating the
               ' macro.
               ParseMacro(retEx.DataValue("Text"))
            End If
         End If
      Catch expt As BelvoRo.DocuWorksException
         Throw New AppException(expt.ErrorMessageSituation) With {.DwApi = expt.ErrorMessage,
                                                                  .DetailMessage = expt.ClassName & "." & expt.MethodName
                                         }
      Catch vapp As AppException
         vapp.TitleMessage = aErrorTitle
         mMsg.MessageOut(FormatMessage(vapp.CreateMessage), "エラー", "")
         ' 継続する
      Catch xx As Exception
         Dim zzz As New AppException(xx.Message)
         zzz.TitleMessage = aErrorTitle
         mMsg.MessageOut(FormatMessage(zzz.CreateMessage), "エラー", "")
      End Try
      ' With aErrCatch set, the original exception goes to the caller and nothing more is reported
      ' here.
      If aErrCatch Then
         Throw aEx
      End If

      Dim vMsg = aErrorTitle & " " & mAppExec.GetErrorMessage(aEx)
      mMsg.MessageOut(FormatMessage(vMsg), "エラー", "")
      ' Marks the parent node as abnormally ended.
      mAppExec.MessageOut(mCurrent.Parent, "異常終了")
   End Sub

   Protected Function CheckInteger(aStr As String, aErrorMessage As String) As Integer
      Dim n As Integer
      ' TryParse uses the current culture; on failure the AppException detail shows the raw input.
      If Integer.TryParse(aStr, n) = False Then
         Throw New AppException(aErrorMessage) With {.TitleMessage = "エラー",
                                                     .DetailMessage = "指定された値 [" & aStr & "]"}
      End If
      Return n
   End Function

   Protected Function CheckDouble(aStr As String, aErrorMessage As String) As Double
      Dim n As Double
      ' Parsed the same way as CheckInteger, but as a Double.
      If Double.TryParse(aStr, n) = False Then
         Throw New AppException(aErrorMessage) With {.TitleMessage = "エラー",
                                                     .DetailMessage = "指定された値 [" & aStr & "]"}
      End If
      Return n
   End Function

   Protected Sub CheckRange(aValue As Integer, aStartValue As Integer, aEndValue As Integer,
                                          aErrorMessage As String)

      ' Both bounds are inclusive: with a range of 1 to 10, values 1 and 10 pass and 0 or 11
      ' throw.
      If aValue < aStartValue Or aEndValue < aValue Then
         Throw New AppException(aErrorMessage) With {.TitleMessage = "エラー",
                                                     .DetailMessage = "指定された値 [" & aValue & "]"}
      End If

   End Sub

   Protected Function FormatMessage(aMessage As String) As String

      ' The step type comes first and the step name last, in brackets after the label 処理名.
      Return String.Format("{0} : {1} 処理名[{2}]", mProcType, aMessage, ProcName)
   End Function

End Class
