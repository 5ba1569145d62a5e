' Runs configured macros outside normal processing: at the start and end of monitoring, and on a
' schedule's pre-processing error or file search error. Each run looks up the macro text in the
' schedule settings and clears the shared user data. Unless the caller supplies a message control,
' it also registers the common log files on its own control. It then expands the text through a
' fresh AppMacroClass and closes the logs afterwards. Failures go to the exception handler
' delegate that the owner assigns. Macro names are resolved by the wrapped AppMacroClass, because
' this class's reserved-word table is empty.
Imports System.Collections.Generic

Public Class AppMacroWhenNotExecutingClass
  Inherits BaseMacroClass

  ''' <summary>
  ''' Left empty; this class adds no macro names of its own.
  ''' </summary>
  Private Shared mReservedWord As New Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String))()

  Private mpMacro As ParseOfeDocArrangementClass.Macro = AddressOf Macro

  Private mErrorMessage As String

  Private mUserData As DataClass
  Private mAppMacro As AppMacroClass
  Private mParse As ParseOfeDocArrangementClass

  Private mOutputErrorExceptionMethod As Action(Of Exception)
  Private mOutputErrorStringMethod As Action(Of String)

  ''' <summary>
  ''' Keyed by the expanded file name, so two log roles that point at the same file share one
  ''' LogClass.
  ''' </summary>
  Private mLog As Dictionary(Of String, LogClass) = New Dictionary(Of String, LogClass)

  '----------------------------------------------------------------------------------------

  Public Sub New(Optional aMsg As MessageControlClass = Nothing,
                 Optional aServiceMode As Boolean = False)
    ' The base receives no tokenizer and no message control; both are set right after.
    MyBase.New(Nothing, Nothing, aServiceMode, mReservedWord)

    mStringTokenizer = New StringTokenizerOfeDocArrangementClass

    ' Falls back to a new message control when none is given.
    mMsg = If(aMsg, New MessageControlClass)
    mUserData = New DataClass

    ' この段階では マクロ解析しかしないので、LogFileの登録などはせずに進める
    mAppMacro = New AppMacroClass(mStringTokenizer, mMsg, mServiceMode, Nothing, Nothing, Nothing, mUserData, String.Empty, "", gConfig)
    mParse = New ParseOfeDocArrangementClass(mStringTokenizer, mAppMacro.pMacro)
  End Sub

  '----------------------------------------------------------------------------------------

  '--- プロパティ ---

  Public ReadOnly Property ReservedWord() As Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String))
    Get
      Return mReservedWord
    End Get
  End Property

  Public Property ErrorMessage() As String
    Get
      Return mErrorMessage
    End Get
    Set(value As String)
      mErrorMessage = value
      ' Also copied to the global error message.
      gErrorMessage = value
    End Set
  End Property

  Public ReadOnly Property pMacro() As ParseOfeDocArrangementClass.Macro
    Get
      Return mpMacro
    End Get
  End Property

  Public Property OutputErrorExceptionMethod As Action(Of Exception)
    Get
      Return mOutputErrorExceptionMethod
    End Get
    Set(value As Action(Of Exception))
      mOutputErrorExceptionMethod = value
    End Set
  End Property

  Public Property OutputErrorStringMethod As Action(Of String)
    Get
      Return mOutputErrorStringMethod
    End Get
    Set(value As Action(Of String))
      mOutputErrorStringMethod = value
    End Set
  End Property

  '----------------------------------------------------------------------------------------

  Public Function Macro(aMacroName As String, aArg As List(Of String)) As String
    Dim tGetText As String = ""

    ' Unresolved names come back as written, e.g. FOO with x gives "{%FOO(x)}".
    If mAppMacro.Macro(aMacroName, aArg, tGetText) Then
      Return tGetText
    End If

    Return "{%" + aMacroName + "(" + Join(aArg.ToArray, ",") + ")}"
  End Function

  Public Function ParseMacro(aText As String) As String
    Try
      ' Each call gets its own tokenizer and AppMacroClass, which share this object's user data
      ' and message control. This way the nested expansion of log file names does not disturb an
      ' outer parse.
      Dim tS As New StringTokenizerOfeDocArrangementClass
      Dim tAppMacro As New AppMacroClass(tS, mMsg, mServiceMode, Nothing, Nothing, Nothing, mUserData, String.Empty, "", gConfig)
      Dim tPa As New ParseOfeDocArrangementClass(tS, tAppMacro.pMacro)
      tS.Text = aText
      Return tPa.Entry
    Catch ex As Exception When ex.GetType <> GetType(AppException)
      Throw New AppException(ex.Message) With {.TitleMessage = "マクロ文の解析でエラー", .DetailMessage = aText}
    End Try
  End Function

  Public Sub ExecuteMacroWhenMonitoringStarts()
    ExecuteMacroBase("\Home\HomeType\txtStartMacro\", "監視開始時のマクロ実行")
  End Sub

  Public Sub ExecuteMacroWhenMonitoringEnds()
    ExecuteMacroBase("\Home\HomeType\txtEndMacro\", "監視終了時のマクロ実行")
  End Sub

  Public Sub ExecuteMacroWhenBeforeExecProcError(runScheduleKey As String, Optional messageControl As MessageControlClass = Nothing)
    ' The schedule key becomes a path segment, e.g. "S1" gives
    ' \Home\S1\ScheduleType\txtBeforeExecProcErrorMacro\.
    ExecuteMacroBase($"\Home\{runScheduleKey}\ScheduleType\txtBeforeExecProcErrorMacro\", "前処理エラー時のマクロ実行", messageControl)
  End Sub

  Public Sub ExecuteMacroWhenFileSearchError(runScheduleKey As String, Optional messageControl As MessageControlClass = Nothing)
    ExecuteMacroBase($"\Home\{runScheduleKey}\ScheduleType\txtFileSearchErrorMacro\", "ファイル検索エラー時のマクロ実行", messageControl)
  End Sub

  Private Sub ExecuteMacroBase(macroThreadPath As String, execMacroMmessage As String, Optional specifiedMessageControl As MessageControlClass = Nothing)
    If gConfigSchedule.ExistsOfPath(macroThreadPath) Then
      Dim macroThread As TreeDBClass = gConfigSchedule.ThreadOfPath(macroThreadPath)
      ' Nothing runs unless the node exists and its Text is string data that is not blank.
      If macroThread.Exists("Text") AndAlso macroThread.DataType("Text") = TreeDBClass.eDataType.StringData Then
        Dim macro As String = macroThread.DataValue("Text")
        If Not String.IsNullOrWhiteSpace(macro) Then
          Dim messageControl As MessageControlClass = If(specifiedMessageControl, mMsg)
          Try
            ' Each run starts from empty user data.
            mUserData.Clear()

            ' Common logs are registered on this object's own message control, so a control
            ' supplied by the caller is used as it is.
            If specifiedMessageControl Is Nothing Then
              RegisterCommonLogFile()
            End If

            messageControl.MessageOut(execMacroMmessage, "正常")
            ParseMacro(macro)
          Catch ex As Exception
            messageControl.MessageOut(execMacroMmessage, "正常")
            ' Without an assigned handler the exception goes no further.
            mOutputErrorExceptionMethod?.Invoke(ex)
          Finally
            ' Matches the registration condition, so logs opened for this run are closed even
            ' after an error.
            If specifiedMessageControl Is Nothing Then
              DisposeCommonLogFile()
            End If
          End Try
        End If
      End If
    End If
  End Sub

  'Macro
  Private Sub RegisterCommonLogFile()
    ' Nothing is registered unless the common log file setting exists.
    If gConfig.ExistsOfPath("\Home\HomeType\txtCommonLogFile\") = False Then
      Return
    End If

    Dim tCurrent As TreeDBClass = gConfig.Thread("Home")

    Try
      ' Each registration has its own Try, so one failing log does not prevent the others.
      CreateLogClass(tCurrent.Thread("HomeType"), "エラー", "Log1", "Common", "Err")
    Catch ex As Exception
      Dim tMsg As String = GetErrorMessage(ex)
      mMsg.MessageOut(tMsg, "エラー画面のみ")
    End Try

    Try
      CreateLogClass(tCurrent.Thread("HomeType"), "エラー", "Log2", "Common", "")
    Catch ex As Exception
      Dim tMsg As String = GetErrorMessage(ex)
      mMsg.MessageOut(tMsg, "エラー画面のみ")
    End Try

    Try
      CreateLogClass(tCurrent.Thread("HomeType"), "正常", "Log1", "Common", "")
    Catch ex As Exception
      ' A failure here is first reported on the エラー channel, and on エラー画面のみ only if that report
      ' itself throws.
      Try
        Dim tMsg As String = GetErrorMessage(ex)
        mMsg.MessageOut(tMsg, "エラー")
      Catch ex1 As Exception
        Dim tMsg As String = GetErrorMessage(ex1)
        mMsg.MessageOut(tMsg, "エラー画面のみ")
      End Try
    End Try
  End Sub

  'Macro
  Private Sub CreateLogClass(aData As TreeDBClass, ByVal aMsgName As String, aSubKey As String, aThreadName As String, aError As String)
    Dim tWith As TreeDBClass = aData

    ' Setting names are built from the parts, e.g. Common and Err give txtCommonErrLogFile, while
    ' an empty error part gives txtCommonLogFile. The file name itself is macro-expanded.
    Dim tFileName As String = ParseMacro(tWith.Thread("txt" & aThreadName & aError & "LogFile").DataValue("Text"))
    Dim tEncoding As System.Text.Encoding
    ' SJIS selects Shift_JIS; any other value selects UTF-8.
    If tWith.Thread("cbo" & aThreadName & "LogCharSet").DataValue("SelectedValue") = "SJIS" Then
      tEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Else
      tEncoding = System.Text.Encoding.GetEncoding("UTF-8")
    End If

    ' An empty file name registers nothing.
    If 0 < tFileName.Length Then
      If tWith.Thread("rdo" & aThreadName & "LogAppend").DataValue("Checked") = "True" Then
        Select Case tWith.Thread("cbo" & aThreadName & "LogAppendType").DataValue("SelectedValue")
          Case "Day"
            If mLog.ContainsKey(tFileName) = False Then
              mLog(tFileName) = New LogClass(tFileName, LogClass.eLogType.Append, LogClass.eFileCycle.Day, tEncoding)
            End If
          Case "Month"
            If mLog.ContainsKey(tFileName) = False Then
              mLog(tFileName) = New LogClass(tFileName, LogClass.eLogType.Append, LogClass.eFileCycle.Month, tEncoding)
            End If
          Case "Year"
            If mLog.ContainsKey(tFileName) = False Then
              mLog(tFileName) = New LogClass(tFileName, LogClass.eLogType.Append, LogClass.eFileCycle.Year, tEncoding)
            End If
        End Select
      Else
        If mLog.ContainsKey(tFileName) = False Then
          mLog(tFileName) = New LogClass(tFileName, LogClass.eLogType.Cyclic, LogClass.eFileCycle.Day, tEncoding)
        End If
        ' The cyclic line limit is reapplied on each call, even to a LogClass already in the
        ' table.
        mLog(tFileName).MaxLine = tWith.Thread("txt" & aThreadName & "LogCyclicMax").DataValue("Text")
      End If

      ' The shared LogClass is wrapped and registered under the message name and sub key.
      mMsg.RegisterObject(aMsgName, aSubKey, New LogClassMessage(mLog(tFileName)))
    End If
  End Sub

  'Macro
  Private Sub DisposeCommonLogFile()
    If 0 < mLog.Count Then
      ' Every log is closed and the table is cleared, so the next run opens them anew.
      For Each tLog In mLog.Values
        tLog.Close()
      Next
    End If
    mLog.Clear()

    ' Also closes the wrapped macro object's configuration temporarily when it has one.
    mAppMacro.Config?.CloseTemporarily()
  End Sub

  ''' <summary>
  ''' Application exceptions supply their own composed message; other exceptions give their Message.
  ''' </summary>
  Public Function GetErrorMessage(ByVal ex As Exception) As String
    If TypeOf ex Is AppException Then
      Return CType(ex, AppException).CreateMessage
    Else
      Return ex.Message
    End If
  End Function

End Class
