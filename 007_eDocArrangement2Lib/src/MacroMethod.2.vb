''' <summary>
''' Implements a set of macro functions, each of which takes the parsed argument strings and returns
''' the text that replaces the macro call. Split stores the pieces of a string as numbered entries
''' in a new user-data thread, and Join walks a path of nested user-data threads and returns all
''' values of a named item. Get dispatches on its first argument to return details of the file being
''' processed, loop counters, process results and batch settings. It finds the current file either
''' from the top of the macro class's file-loop context stack or by climbing the Parent chain of the
''' running process object. GetGlobalData, GetLocalData and GetFolderData read list-view items
''' stored in configuration trees and pass the stored string back through ParseMacro, so stored
''' values may themselves contain macros; GetLine returns the current record of a named text-reader
''' process.
''' </summary>
Public Class MacroMethod_Split
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' Owning macro class, through which each method here reaches user data, the running execution
    ''' object and the data manager.
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' mMacroName, used in the error messages, is not declared in this class, so it comes from the
    ''' base class that receives aMacroName.
    ''' </summary>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments are the source string, the delimiter and the name of the thread to create under
    ''' the user data. Each token is added to that thread together with its 1-based position as a
    ''' string.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String

        If aArg.Count <> 3 Then Throw New AppException(String.Format("{0}マクロの引数は3個指定してください。", mMacroName))

        Dim NewData As DataClass = mMacroClass.UserDataMacro.UserData.CreateThread(aArg(2))

        ' Wrapping the delimiter in an array selects the String.Split overload that treats the
        ' whole string as one separator, so a delimiter such as "::" is not split into single
        ' characters.
        Dim Delimiter() As String = {aArg(1)}
        Dim i As Integer = 1
        ' StringSplitOptions.None keeps empty tokens, so positions stay aligned with the source:
        ' "a,b,,c" split on "," gives positions 1 to 4 with "" at position 3.
        For Each Token As String In aArg(0).Split(Delimiter, StringSplitOptions.None)
            NewData.AddData(Token, i.ToString)
            i += 1
        Next
        NewData = Nothing

        ' The macro expands to nothing; its only effect is the data stored in the new thread.
        Return ""
    End Function
End Class

Public Class MacroMethod_Join
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' All arguments except the last form a path of nested thread names starting at the user-data
    ''' root, and the last names the item to read. For example, Join("A","B","Val") walks UserData,
    ''' then A, then B, and returns GetAllDataValue("Val"). The minimum of two arguments guarantees
    ''' at least one path step.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String

        If aArg.Count < 2 Then Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))

        Dim Args As IEnumerable(Of String) = aArg.Take(aArg.Count - 1)
        Dim DataName As String = aArg.Last
        Dim CurData As DataClass = mMacroClass.UserDataMacro.UserData
        For Each Name As String In Args
            ' Each step must both exist and be a thread; a plain value with the same name stops
            ' the walk just like a missing one.
            If CurData.Exists(Name) AndAlso CurData.DataType(Name) = DataClass.eDataType.Thread Then
                CurData = CurData.Thread(Name)

            Else
                ' The message lists the whole requested path rather than only the step that
                ' failed.
                Throw New AppException(String.Format("{0}マクロで指定されたユーザーデータが存在しません。[{1}]", mMacroName, String.Join(", ", Args)))

            End If
        Next
        Return CurData.GetAllDataValue(DataName)
    End Function
End Class

Public Class MacroMethod_Get
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' A missing first argument gives an empty key, which matches no case and ends in the
    ''' undefined-name exception below.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        Dim KeyString As String = If(0 < aArg.Count, aArg.Item(0), "")

        Select Case KeyString
            Case "FileName"
                Return System.IO.Path.GetFileName(GetCurrentFileName)

            Case "FullPathFileName" ' #544
                Return GetCurrentFileName()

            Case "Files"
                ' When group 0 of the current process object's file list has no records, only the
                ' single current file name is returned and the remaining arguments are ignored.
                ' Otherwise aArg(1) is the delimiter, aArg(2) an optional quote and aArg(3) an
                ' optional closing quote. For example, GET(Files, ",", "[", "]") over a.txt and
                ' b.txt gives "[a.txt],[b.txt]".
                If CType(mMacroClass.AppExec.CurrentProcObject, AppBaseFunctionClass).GetCurrentFileListGroupRecordCount(0) = 0 Then
                    Return System.IO.Path.GetFileName(GetCurrentFileName)
                Else
                    If aArg.Count >= 3 Then
                        If aArg.Count >= 4 Then
                            Return GetCurrentLoopFileList(aArg(1), KeyString, aArg(2), aArg(3))
                        Else
                            Return GetCurrentLoopFileList(aArg(1), KeyString, aArg(2))
                        End If
                    Else
                        ' With a non-empty file list, the delimiter argument is required.
                        If aArg.Count < 2 Then Throw New AppException("GET(" & KeyString & ")マクロの引数で区切り文字を指定してください。")
                        Return GetCurrentLoopFileList(aArg(1), KeyString)
                    End If
                End If

            ' Takes the same arguments as Files, but returns full paths; the fallback returns the
            ' current file's full path.
            Case "FullPathFiles"
                If CType(mMacroClass.AppExec.CurrentProcObject, AppBaseFunctionClass).GetCurrentFileListGroupRecordCount(0) = 0 Then
                    Return GetCurrentFileName()
                Else
                    If aArg.Count >= 3 Then
                        If aArg.Count >= 4 Then
                            Return GetCurrentLoopFileList(aArg(1), KeyString, aArg(2), aArg(3))
                        Else
                            Return GetCurrentLoopFileList(aArg(1), KeyString, aArg(2))
                        End If
                    Else
                        If aArg.Count < 2 Then Throw New AppException("GET(" & KeyString & ")マクロの引数で区切り文字を指定してください。")
                        Return GetCurrentLoopFileList(aArg(1), KeyString)
                    End If
                End If

            ' Climbs Level directory levels from the file path, using 1 by default or a numeric
            ' second argument. For example, C:\a\b\c.txt with level 2 gives C:\a. A level of 0 or
            ' below skips the loop and returns the file path itself.
            Case "FolderPath"
                Dim CurrentFileName As String = GetCurrentFileName()
                Dim Level As Integer = 1
                If aArg.Count = 2 AndAlso IsNumeric(aArg(1)) Then Level = CInt(aArg(1))
                For i As Integer = 0 To Level - 1
                    CurrentFileName = System.IO.Path.GetDirectoryName(CurrentFileName)
                    ' GetDirectoryName yields an empty result once the root is passed, so climbing
                    ' too far returns "".
                    If String.IsNullOrEmpty(CurrentFileName) Then Return ""
                Next
                Return CurrentFileName

            Case "FolderName"
                ' Splitting the directory on both "\" and the platform separator gives the folder
                ' names from the outermost to the innermost.
                Dim FolderPath() As String = System.IO.Path.GetDirectoryName(GetCurrentFileName).Split(New Char() {"\"c, System.IO.Path.DirectorySeparatorChar})
                ' Levels count from the innermost folder: for C:\a\b\c.txt the parts are "C:", "a"
                ' and "b", so level 1 gives "b", level 3 gives "C:", and level 0 or 4 gives "".
                If aArg.Count = 2 AndAlso IsNumeric(aArg(1)) Then

                    Dim Level As Integer = CInt(aArg(1))
                    If 0 < Level AndAlso Level <= FolderPath.Length Then
                        Return FolderPath(FolderPath.Length - Level)
                    Else
                        Return ""
                    End If
                Else
                    Return FolderPath(FolderPath.Length - 1)
                End If

            Case "FileNameWithoutExtension"
                Return System.IO.Path.GetFileNameWithoutExtension(GetCurrentFileName)

            Case "Extension"
                Return System.IO.Path.GetExtension(GetCurrentFileName)

            Case "CreationTime"
                ' The three time cases require an existing file and format the timestamp as
                ' yyyy/MM/dd HH:mm:ss. GetCurrentFileName is resolved again on each call.
                If String.IsNullOrWhiteSpace(GetCurrentFileName) OrElse
                   Not System.IO.File.Exists(GetCurrentFileName) Then Throw New AppException("GET(CreationTime)マクロで処理中ファイルが見つかりません。")
                Return Format(System.IO.File.GetCreationTime(GetCurrentFileName), "yyyy/MM/dd HH:mm:ss")

            Case "LastWriteTime"
                If String.IsNullOrWhiteSpace(GetCurrentFileName) OrElse
                   Not System.IO.File.Exists(GetCurrentFileName) Then Throw New AppException("GET(LastWriteTime)マクロで処理中ファイルが見つかりません。")
                Return Format(System.IO.File.GetLastWriteTime(GetCurrentFileName), "yyyy/MM/dd HH:mm:ss")

            Case "LastAccessTime"
                If String.IsNullOrWhiteSpace(GetCurrentFileName) OrElse
                   Not System.IO.File.Exists(GetCurrentFileName) Then Throw New AppException("GET(LastAccessTime)マクロで処理中ファイルが見つかりません。")
                Return Format(System.IO.File.GetLastAccessTime(GetCurrentFileName), "yyyy/MM/dd HH:mm:ss")

            Case "SettingName"
                Return mMacroClass.BatchName

            Case "ProcName"
                Return mMacroClass.GetProcName

            Case "OptionString"
                Return mMacroClass.OptionString

            ' Each counter comes from the nearest enclosing loop of its kind, or "0" when no such
            ' loop encloses the current process.
            Case "LoopCount"
                Return GetLoopCount()

            Case "FileLoopCount"
                Return GetFileLoopCount()

            Case "FileCount"
                Return GetFileCount()

            Case "TextLoopCount"
                Return GetTextLoopCount()

            Case "RecordLoopCount"
                Return GetRecordLoopCount()

            Case "ProcessLoopCount"
                Return GetProcessLoopCount()

            Case "ProcessCount"
                ' With a process name, this returns the item count of that named process list.
                ' Without one, it returns the Count of the nearest enclosing process loop.
                If aArg.Count = 2 Then
                    If Not mMacroClass.AppExec.DataManager.ExistsTypeByName(aArg(1), AppDataManagerClass.enumObjectTypeByName.ProcessList) Then
                        Throw New AppException("GET(ProcessCount)マクロの引数で指定された処理名が見つかりません。処理名=""" & aArg(1) & """")
                    Else
                        Return CStr(mMacroClass.DataManager.GetProcessListByName(aArg(1)).Count)
                    End If
                Else
                    Return GetProcessCount()
                End If

            Case "ErrorMessage"
                Return mMacroClass.ErrorMessage

            Case "CurrentErrorCount"
                Return mMacroClass.DataManager.GetCurrentErrorCount().ToString()

            Case "ProcResult"       ' #627
                ' With any argument count other than two, this case falls through to the final
                ' Return "", as do ProcExitCode and ConvertXdwFile.
                If aArg.Count = 2 Then
                    If Not mMacroClass.AppExec.DataManager.ExistsTypeByName(aArg(1), AppDataManagerClass.enumObjectTypeByName.ProcResult) Then
                        Throw New AppException("GET(ProcResult)マクロの引数で指定された処理名が見つかりません。処理名=""" & aArg(1) & """")
                    Else
                        Try
                            ' Any exception while reading the stored result turns into "" rather
                            ' than "True" or "False".
                            If mMacroClass.AppExec.DataManager.GetProcResultByName(aArg(1)) Then
                                Return "True"
                            Else
                                Return "False"
                            End If
                        Catch ex As Exception
                            Return ""
                        End Try
                    End If
                End If

            Case "ProcExitCode"     ' #627
                If aArg.Count = 2 Then
                    If Not mMacroClass.AppExec.DataManager.ExistsTypeByName(aArg(1), AppDataManagerClass.enumObjectTypeByName.ProcExitCode) Then
                        Throw New AppException("GET(ProcExitCode)マクロの引数で指定された処理名が見つかりません。処理名=""" & aArg(1) & """")
                    Else
                        Try
                            Return mMacroClass.AppExec.DataManager.GetProcExitCodeByName(aArg(1)).ToString
                        Catch ex As Exception
                            Return ""
                        End Try
                    End If
                End If

            ' Returns the string that the data manager holds for the named process, or "" if
            ' reading it throws.
            Case "ConvertXdwFile"   ' #674
                If aArg.Count = 2 Then
                    If Not mMacroClass.AppExec.DataManager.ExistsTypeByName(aArg(1), AppDataManagerClass.enumObjectTypeByName.ConvertXdwFile) Then
                        Throw New AppException("GET(ConvertXdwFile)マクロの引数で指定された適切な処理名が見つかりません。処理名=""" & aArg(1) & """")
                    Else
                        Try
                            Return mMacroClass.AppExec.DataManager.GetConvertXdwFileByName(aArg(1))
                        Catch ex As Exception
                            Return ""
                        End Try
                    End If
                End If

            Case Else
                Throw New AppException("GETマクロの引数で指定された名前が未定義です。名前=""" & KeyString & """")
        End Select

        ' Only reached from ProcResult, ProcExitCode or ConvertXdwFile when they are not given
        ' exactly two arguments; every other case returns or throws.
        Return ""
    End Function

    ''' <summary>
    ''' ファイルループ連番の取得。実行分岐中の場合もループ中の場合も対応。
    ''' </summary>
    ''' <returns>実行分岐中の場合もループ中の場合もファイルループ連番。0始まり。</returns>
    Private Function GetFileLoopCount() As String
        ' An entry on the file-loop context stack takes priority over the process tree. Its
        ' LoopCount is returned plus one, while the tree walk returns the AppLoopFileClass
        ' LoopCount unchanged.
        If 0 < mMacroClass.FileLoopContextStack.Count Then
            Return (mMacroClass.FileLoopContextStack.Peek.LoopCount + 1).ToString
        Else
            Dim CurrentLoopFile As Object = mMacroClass.AppExec.CurrentProcObject
            ' The walk starts at the current process object itself and climbs Parent until it
            ' reaches the AppExecClass root. The first AppLoopFileClass found is therefore the
            ' innermost file loop.
            While Not TypeOf CurrentLoopFile Is AppExecClass

                If TypeOf CurrentLoopFile Is AppLoopFileClass Then
                    Return CType(CurrentLoopFile, AppLoopFileClass).LoopCount.ToString
                End If
                CurrentLoopFile = CType(CurrentLoopFile, AppBaseFunctionClass).Parent
            End While
        End If
        Return "0"
    End Function

    ''' <summary>
    ''' ファイル総数の取得。実行分岐中の場合もループ中の場合も対応。
    ''' </summary>
    ''' <returns>ファイル総数。1始まり。</returns>
    Private Function GetFileCount() As String
        ' Resolved in the same order as GetFileLoopCount: stack top first, then the innermost
        ' AppLoopFileClass, and "0" when neither exists.
        If 0 < mMacroClass.FileLoopContextStack.Count Then
            Return mMacroClass.FileLoopContextStack.Peek.FileCount.ToString
        Else
            Dim CurrentLoopFile As Object = mMacroClass.AppExec.CurrentProcObject
            While Not TypeOf CurrentLoopFile Is AppExecClass

                If TypeOf CurrentLoopFile Is AppLoopFileClass Then
                    Return CType(CurrentLoopFile, AppLoopFileClass).Count.ToString
                End If
                CurrentLoopFile = CType(CurrentLoopFile, AppBaseFunctionClass).Parent
            End While
        End If
        Return "0"
    End Function

    ''' <summary>
    ''' 処理対象のファイルパスの取得。実行分岐中の場合もループ中の場合も対応。
    ''' </summary>
    ''' <returns>実行分岐中のファイルパス。または処理対象のファイルパス</returns>
    Private Function GetCurrentFileName() As String
        ' Every file-based case in Method depends on this resolution. When there is neither a
        ' stacked context nor an enclosing file loop, the result is "", so FileName and Extension
        ' also yield "".
        If 0 < mMacroClass.FileLoopContextStack.Count Then
            Return mMacroClass.FileLoopContextStack.Peek.CurrentFilePath
        Else
            Dim CurrentLoopFile As Object = mMacroClass.AppExec.CurrentProcObject
            While Not TypeOf CurrentLoopFile Is AppExecClass

                If TypeOf CurrentLoopFile Is AppLoopFileClass Then
                    Return CType(CurrentLoopFile, AppLoopFileClass).CurrentFilePath
                End If
                CurrentLoopFile = CType(CurrentLoopFile, AppBaseFunctionClass).Parent
            End While
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the LoopCount of the innermost AppLoopTextClass ancestor. Unlike the file functions,
    ''' this one does not consult the file-loop context stack.
    ''' </summary>
    Private Function GetTextLoopCount() As String
        Dim CurrentLoopText As Object = mMacroClass.AppExec.CurrentProcObject
        While Not TypeOf CurrentLoopText Is AppExecClass

            If TypeOf CurrentLoopText Is AppLoopTextClass Then
                Return CType(CurrentLoopText, AppLoopTextClass).LoopCount.ToString
            End If
            CurrentLoopText = CType(CurrentLoopText, AppBaseFunctionClass).Parent
        End While
        Return "0"
    End Function

    Private Function GetRecordLoopCount() As String
        Dim CurrentLoopRecord As Object = mMacroClass.AppExec.CurrentProcObject
        While Not TypeOf CurrentLoopRecord Is AppExecClass

            If TypeOf CurrentLoopRecord Is AppLoopRecordClass Then
                Return CType(CurrentLoopRecord, AppLoopRecordClass).LoopCount.ToString
            End If
            CurrentLoopRecord = CType(CurrentLoopRecord, AppBaseFunctionClass).Parent
        End While
        Return "0"
    End Function

    Private Function GetProcessLoopCount() As String
        Dim CurrentLoopProcess As Object = mMacroClass.AppExec.CurrentProcObject
        While Not TypeOf CurrentLoopProcess Is AppExecClass

            If TypeOf CurrentLoopProcess Is AppLoopProcessClass Then
                Return CType(CurrentLoopProcess, AppLoopProcessClass).LoopCount.ToString
            End If
            CurrentLoopProcess = CType(CurrentLoopProcess, AppBaseFunctionClass).Parent
        End While
        Return "0"
    End Function

    Private Function GetProcessCount() As String
        Dim CurrentLoopProcess As Object = mMacroClass.AppExec.CurrentProcObject
        While Not TypeOf CurrentLoopProcess Is AppExecClass

            If TypeOf CurrentLoopProcess Is AppLoopProcessClass Then
                Return CType(CurrentLoopProcess, AppLoopProcessClass).Count.ToString
            End If
            CurrentLoopProcess = CType(CurrentLoopProcess, AppBaseFunctionClass).Parent
        End While
        Return "0"
    End Function

    ''' <summary>
    ''' Matches the nearest ancestor, or the current object, that is an AppLoopClass, independent of
    ''' the more specific loop types checked by the other counters.
    ''' </summary>
    Private Function GetLoopCount() As String
        Dim CurrentLoop As Object = mMacroClass.AppExec.CurrentProcObject
        While Not TypeOf CurrentLoop Is AppExecClass

            If TypeOf CurrentLoop Is AppLoopClass Then
                Return CType(CurrentLoop, AppLoopClass).LoopCount.ToString
            End If
            CurrentLoop = CType(CurrentLoop, AppBaseFunctionClass).Parent
        End While
        Return "0"
    End Function

    ''' <summary>
    ''' vMode selects the field layout and must be "Files" or "FullPathFiles"; any other mode
    ''' appends nothing. If only a start quote is given, it is used on both sides, and a separate
    ''' end quote overrides the closing side.
    ''' </summary>
    Private Function GetCurrentLoopFileList(ByVal vDelimiter As String, ByVal vMode As String, Optional ByVal vStartQuart As String = Nothing, Optional ByVal vEndQuart As String = Nothing) As String
        Dim sList As String = ""

        Dim qStart As String = ""
        Dim qEnd As String = ""
        If vStartQuart IsNot Nothing Then
            qStart = vStartQuart
            qEnd = vStartQuart
        End If
        If vEndQuart IsNot Nothing Then qEnd = vEndQuart

        ' sList is captured by the lambda, so the trim below sees every entry appended while
        ' ReadCurrentLoopFileList runs.
        CType(mMacroClass.AppExec.CurrentProcObject, AppBaseFunctionClass).ReadCurrentLoopFileList(
            Sub(args As BaseDatabase.EventArgsRead)
                Select Case vMode
                    Case "Files"
                        sList &= qStart & args.Field.GetString("FileName") & qEnd & vDelimiter

                    Case "FullPathFiles"
                        ' Path and FileName are joined with a backslash. For example, Path "C:\in"
                        ' and FileName "a.txt" give "C:\in\a.txt".
                        Dim sFilePath As String = args.Field.GetString("Path") & "\" & args.Field.GetString("FileName")
                        sList &= qStart & sFilePath & qEnd & vDelimiter

                End Select
            End Sub)

        Dim retValue As String
        ' Every entry ends with the delimiter, so one trailing delimiter is cut. For example,
        ' "a,b," becomes "a,b", and an empty list stays "".
        If sList.Length >= vDelimiter.Length Then
            retValue = Left(sList, sList.Length - vDelimiter.Length)
        Else
            retValue = ""
        End If
        Return retValue
    End Function

End Class

Public Class MacroMethod_GetGlobalData
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Takes exactly one key. A missing GlobalData or key returns "". A found item's SubItem/String
    ''' value is expanded with ParseMacro before it is returned.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count <> 1 Then Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))

        Dim KeyString As String = aArg(0)

        If mMacroClass.GlobalData IsNot Nothing Then
            With mMacroClass.GlobalData
                If .Exists(KeyString) Then
                    Return mMacroClass.ParseMacro(.Thread(KeyString).Thread("SubItem").DataValue("String"))
                End If
            End With
        End If
        Return ""
    End Function

End Class

Public Class MacroMethod_GetLocalData
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count <> 1 Then Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))

        Dim KeyString As String = aArg(0)

        ' Reads the batch's local data list from the top batch thread under
        ' BatchType/livLocalDataList/ListViewItem, and returns "" for an unknown key.
        With mMacroClass.AppExec.BatchTopThread.Thread("BatchType").Thread("livLocalDataList").Thread("ListViewItem")
            If .Exists(KeyString) Then
                Return mMacroClass.ParseMacro(.Thread(KeyString).Thread("SubItem").DataValue("String"))
            End If
        End With

        Return ""
    End Function
End Class

Public Class MacroMethod_GetFolderData
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Arguments are the data name and an optional folder path. Unlike the global and local
    ''' variants, a missing item throws instead of returning "".
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count < 1 OrElse
           2 < aArg.Count Then
            Throw New AppException(String.Format("{0}マクロの引数は1個又は2個指定してください。", mMacroName))
        End If

        Dim FolderDataName As String = aArg(0)
        Dim FolderPath As String = ""
        If aArg.Count = 2 Then
            FolderPath = aArg(1)
        End If

        Dim FolderThread As TreeDBClass
        ' An empty second argument behaves as if it were omitted and falls back to the current
        ' folder.
        If FolderPath = "" Then
            FolderThread = mMacroClass.AppExec.CurrentFolderThread
            If FolderThread Is Nothing Then
                Throw New AppException(String.Format(
                    "{0}マクロ : カレント設定フォルダがありません。" & Environment.NewLine &
                    "設定フォルダに属さない設定では、設定フォルダパスを指定してください。", mMacroName))
            End If
        Else
            FolderThread = SearchFolder(FolderPath)
            If FolderThread Is Nothing Then
                Throw New AppException(String.Format("{0}マクロ : 設定フォルダ「{1}」が見つかりません。", mMacroName, FolderPath))
            End If
        End If

        ' Each level from FolderType down to ListViewItem is checked with Exists, so any missing
        ' level ends at the not-found exception below.
        If FolderThread.Exists("FolderType") Then
            With FolderThread.Thread("FolderType")
                If .Exists("livFolderDataList") Then
                    With .Thread("livFolderDataList")
                        If .Exists("ListViewItem") Then
                            With .Thread("ListViewItem")
                                If .Exists(FolderDataName) Then
                                    Return mMacroClass.ParseMacro(.Thread(FolderDataName).Thread("SubItem").DataValue("String"))
                                End If
                            End With
                        End If
                    End With
                End If
            End With
        End If
        Throw New AppException(String.Format("{0}マクロ : 設定フォルダデータ「{1}」が見つかりません。", mMacroName, FolderDataName))
    End Function


    ''' <summary>
    ''' Starts at Config Home/BatchList and descends one level per backslash-separated name. Empty
    ''' segments are skipped, so "\Sales\Monthly" and "Sales\Monthly\" find the same folder.
    ''' </summary>
    Private Function SearchFolder(ByVal aFolderPath As String) As TreeDBClass

        Dim SearchThread As TreeDBClass = mMacroClass.AppExec.Config.Thread("Home").Thread("BatchList")
        Dim isLastFolder As Boolean = False

        For Each FolderName As String In aFolderPath.Split("\"c)
            If FolderName <> "" Then
                SearchThread = SearchFolderName(SearchThread, FolderName)
                If SearchThread Is Nothing Then Return Nothing
                isLastFolder = True
            End If
        Next
        ' A path with no non-empty segment, such as "\" or "", returns Nothing instead of the
        ' BatchList root.
        If isLastFolder = False Then Return Nothing
        Return SearchThread
    End Function

    ''' <summary>
    ''' A child thread counts as a folder only if its Tag is "FolderType" and its Text equals aName.
    ''' The first match in Keys order wins, so among duplicate folder names the first one is found.
    ''' </summary>
    Private Function SearchFolderName(ByVal aThread As TreeDBClass, ByVal aName As String) As TreeDBClass
        With aThread
            For Each Key As String In .Keys
                If .DataType(Key) = TreeDBClass.eDataType.Thread Then
                    With .Thread(Key)
                        If .Exists("Tag") AndAlso .DataValue("Tag") = "FolderType" AndAlso
                           .Exists("Text") AndAlso .DataValue("Text") = aName Then

                            Return aThread.Thread(Key)
                        End If
                    End With
                End If
            Next
        End With
        Return Nothing
    End Function
End Class

Public Class MacroMethod_GetLine
    Inherits BaseMacroMethodClass

    Private mMacroClass As AppMacroClass

    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.new(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Takes exactly one process name. An unknown name and a name that is not a text-reader process
    ''' raise different errors; otherwise the result is that reader's GetRecord.
    ''' </summary>
    Public Overrides Function Method(ByVal aArg As Generic.List(Of String)) As String
        If aArg.Count <> 1 Then Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))

        Dim ProcName As String = aArg(0)
        If Not mMacroClass.DataManager.ExistsProcName(ProcName) Then
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が見つかりません。処理名=""{1}""", mMacroName, ProcName))
        End If

        If mMacroClass.DataManager.ExistsTypeByName(ProcName, AppDataManagerClass.enumObjectTypeByName.SvReader) Then
            Return mMacroClass.DataManager.GetSvReaderByName(ProcName).GetRecord
        Else
            Throw New AppException(String.Format("{0}マクロの引数で指定された処理名が適切ではありません。テキスト読み込み処理名を指定してください。処理名=""{1}""", mMacroName, ProcName))
        End If
    End Function

End Class
