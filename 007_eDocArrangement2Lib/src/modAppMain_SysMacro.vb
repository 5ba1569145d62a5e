' Macro methods for system-level tasks. They read, shift and store the start time recorded for a
' named process in DataManager, load and expand a macro file, run an external program, and list
' files, folders or junctions into user data. Each class keeps the AppMacroClass given to its
' constructor and checks its argument count first, with the search macros also checking their
' option words, and raises AppException with the macro name on bad input. The two search macros
' follow one pattern: blank options take defaults, the target user data thread is removed and
' recreated, and hits are stored under keys "1", "2", and so on. SetStartDate writes times in a
' fixed text form that StartDate reads back with DateTime.Parse.
Imports System.Text.RegularExpressions
''' <summary>
''' 開始時刻に関するマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_StartDate
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' アプリケーションマクロクラスへの参照
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">アプリケーションマクロクラスへの参照</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行関数
    ''' </summary>
    ''' <param name="aArg">マクロメソッドの引数リスト</param>
    ''' <returns>マクロメソッドで帰す戻り値文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' At least two arguments are required: the process name and an output format. An optional
        ' third argument gives a shift such as "+3d", and any arguments beyond the third are
        ' accepted but ignored.
        If aArg.Count < 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個以上指定してください。", mMacroName))
        End If

        Dim ProcessingName As String = aArg(0)

        ' The name must exist in DataManager as a StartTime entry before its stored text is read.
        If Not mMacroClass.DataManager.ExistsTypeByName(ProcessingName, AppDataManagerClass.enumObjectTypeByName.StartTime) Then
            Throw New AppException(String.Format("{0}マクロの処理名({1})が存在しないか、対応していない処理名です。", mMacroName, ProcessingName))
        End If

        Dim StartTime As DateTime = DateTime.Now()
        ' The stored text is parsed with the current culture. SetStartDate stores this text as
        ' "yyyy/MM/dd HH:mm:ss.fff".
        StartTime = DateTime.Parse(mMacroClass.DataManager.GetStartTimneByName(ProcessingName))
        If aArg.Count > 2 Then
            ' The pattern must be exactly a sign, digits and one unit letter: q, y, M, d, w, h, m
            ' or s. Case matters, so "M" means months and "m" means minutes. A third argument that
            ' does not match is ignored, and the stored time is used unchanged.
            Dim match = Regex.Match(aArg(2), "^([+-])(\d+)([qyMdwhms])$")
            If match.Success Then
                Dim condDirection As Integer = 1
                ' A run of digits too large for Integer makes Integer.Parse throw an
                ' OverflowException, and this method does not convert that into an AppException.
                Dim condValue As Integer = Integer.Parse(match.Groups(2).Value)
                Dim condUnit As String = match.Groups(3).Value
                If match.Groups(1).Value = "-" Then
                    condDirection = condDirection * -1
                End If
                Select Case condUnit
                    Case "q"
                        ' A quarter is applied as three months, so "-2q" becomes AddMonths(-6).
                        StartTime = StartTime.AddMonths(condValue * 3 * condDirection)
                    Case "y"
                        StartTime = StartTime.AddYears(condValue * 1 * condDirection)
                    Case "M"
                        StartTime = StartTime.AddMonths(condValue * 1 * condDirection)
                    Case "d"
                        StartTime = StartTime.AddDays(condValue * 1 * condDirection)
                    Case "w"
                        ' A week is applied as seven days, so "+1w" becomes AddDays(7).
                        StartTime = StartTime.AddDays(condValue * 7 * condDirection)
                    Case "h"
                        StartTime = StartTime.AddHours(condValue * 1 * condDirection)
                    Case "m"
                        StartTime = StartTime.AddMinutes(condValue * 1 * condDirection)
                    Case "s"
                        StartTime = StartTime.AddSeconds(condValue * 1 * condDirection)
                End Select
            End If
        End If

        ' The possibly shifted time is formatted with the second argument through
        ' FormatDateTimeJp, and that text is the macro's result.
        Return CommonLibClass.FormatDateTimeJp(StartTime, aArg(1))
    End Function
End Class


''' <summary>
''' 開始時刻を設定するマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_SetStartDate
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' アプリケーションマクロクラスへの参照
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">アプリケーションマクロクラスへの参照</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行関数
    ''' </summary>
    ''' <param name="aArg">マクロメソッドの引数リスト</param>
    ''' <returns>マクロメソッドで帰す戻り値文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Exactly two arguments are required: the process name and the time text to store.
        If aArg.Count <> 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個指定してください。", mMacroName))
        End If

        Dim ProcessingName As String = aArg(0)
        Dim StartTimeText As String = aArg(1)

        If Not mMacroClass.DataManager.ExistsTypeByName(ProcessingName, AppDataManagerClass.enumObjectTypeByName.StartTime) Then
            Throw New AppException(String.Format("{0}マクロの処理名({1})が存在しないか、対応していない処理名です。", mMacroName, ProcessingName))
        End If

        Dim StartTime As DateTime
        ' The text is parsed with the current culture, and text that cannot be parsed is rejected
        ' before anything is stored.
        If Not DateTime.TryParse(StartTimeText, StartTime) Then
            Throw New AppException(String.Format("{0}マクロの日付書式 {1} は対応していない日付書式です。", mMacroName, StartTimeText))
        End If

        ' The time is stored in a fixed format with milliseconds ("fff"), so StartDate can parse
        ' it back without losing sub-second precision.
        mMacroClass.DataManager.AddStringByName(ProcessingName, CommonLibClass.FormatEx(StartTime, "yyyy/MM/dd HH:mm:ss.fff"), AppDataManagerClass.enumObjectTypeByName.StartTime)

        ' The time is stored as a side effect only, so the macro expands to an empty string.
        Return ""
    End Function
End Class

''' <summary>
''' マクロファイルを読み込む為のマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_LoadMacro
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' アプリケーションマクロクラスへの参照
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">アプリケーションマクロクラスへの参照</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行関数
    ''' </summary>
    ''' <param name="aArg">マクロメソッドの引数リスト</param>
    ''' <returns>マクロメソッドで帰す戻り値文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        If aArg.Count < 1 OrElse aArg.Count > 2 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個または2個指定してください。", mMacroName))
        End If

        Dim MacroFileName As String = aArg(0)
        ' The encoding defaults to "SJIS" when the second argument is absent, but an empty second
        ' argument means auto-detect instead.
        Dim MacroStream As String = If(aArg.Count > 1, aArg(1), "SJIS")
        Dim MacroText As String = ""

        ' A missing file is reported before any encoding is resolved.
        If Not System.IO.File.Exists(MacroFileName) Then
            Throw New AppException(String.Format("{0}マクロの引数のマクロファイルが見つかりません。 {1}", mMacroName, MacroFileName))
        End If

        Dim MacroFileEncoding As System.Text.Encoding = Nothing

        ' "自動", "auto" or an empty value, in any case, detect the encoding from the file's
        ' content. If detection returns Nothing, Encoding.Default is used.
        Select Case MacroStream.ToLower
            Case "自動", "auto", ""
                MacroFileEncoding = BelvoRo.Text.Ude.DetectEncoding(MacroFileName)
                If MacroFileEncoding Is Nothing Then
                    MacroFileEncoding = System.Text.Encoding.Default
                End If
            Case Else
                Try
                    ' Any other value is treated as an encoding name, and any failure to resolve
                    ' it becomes an AppException that names the value.
                    MacroFileEncoding = BelvoRo.Text.Encoding.GetEncoding(MacroStream)
                Catch
                    Throw New AppException(String.Format("{0}マクロの引数のエンコーディングに使用できない値が指定されています。 {1}", mMacroName, MacroStream))
                End Try

        End Select
        ' The whole file is read and then expanded with ParseMacro, so the macros inside it run
        ' now and the expanded text is this macro's result.
        Using ms = New System.IO.StreamReader(MacroFileName, MacroFileEncoding)
            MacroText = ms.ReadToEnd()
        End Using
        Return mMacroClass.ParseMacro(MacroText)
    End Function
End Class

''' <summary>
''' コマンドの実行を行う為のマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_Command
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' アプリケーションマクロクラスへの参照
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">アプリケーションマクロクラスへの参照</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行関数
    ''' </summary>
    ''' <param name="aArg">マクロメソッドの引数リスト</param>
    ''' <returns>マクロメソッドで帰す戻り値文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Two or three arguments are taken: the program path, one argument string, and an optional
        ' "async" in any case. Any other third value means wait for the program to finish.
        If aArg.Count < 2 OrElse aArg.Count > 3 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個または3個指定してください。", mMacroName))
        End If

        Dim CommandFileName As String = aArg(0)
        Dim Arguments As String = aArg(1)
        Dim AsyncStartFlg As Boolean = If(aArg.Count > 2 AndAlso aArg(2).ToLower = "async", True, False)
        ' The path is checked with File.Exists, so it must name an existing file, and a relative
        ' path is resolved against the current directory.
        If System.IO.File.Exists(CommandFileName) = False Then
            Throw New AppException(String.Format("{0}マクロの引数の実行ファイルが見つかりません。 {1}", mMacroName, CommandFileName))
        End If

        ' Without shell execute and without a window, the program is started directly, and the
        ' arguments are passed through as the single string given.
        Dim psInf As New System.Diagnostics.ProcessStartInfo() With
            {
                .FileName = CommandFileName,
                .Arguments = Arguments,
                .CreateNoWindow = True,
                .UseShellExecute = False
            }

        ' The full command line is logged before the start, so it appears even if the start fails.
        mMacroClass.Msg.MessageOut(String.Format("{0}マクロ : {1}", mMacroName, psInf.FileName & " " & psInf.Arguments), "正常", "")
        Dim retExitCode = 0
        ' アプリケーションを起動する
        Using p = System.Diagnostics.Process.Start(psInf)
            ' In async mode there is no wait and "0" is returned at once. The Using block only
            ' disposes the Process object and does not stop the program.
            If Not AsyncStartFlg Then
                ' 終了するまで待機する
                p.WaitForExit()
                ' The exit code becomes the macro's result as text. For example, a program ending
                ' with code 2 gives "2".
                retExitCode = p.ExitCode
                mMacroClass.Msg.MessageOut(String.Format("{0}マクロ : 終了コード {1}", mMacroName, retExitCode), "正常", "")
            End If
        End Using

        Return retExitCode.ToString()
    End Function
End Class

''' <summary>
''' ファイルを検索する為のマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_SearchFile
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' アプリケーションマクロクラスへの参照
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">アプリケーションマクロクラスへの参照</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行関数
    ''' </summary>
    ''' <param name="aArg">マクロメソッドの引数リスト</param>
    ''' <returns>マクロメソッドで帰す戻り値文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Three to six arguments are taken: folder, name pattern, user data name, then optional
        ' subfolder mode, target kind and result form.
        If aArg.Count < 3 OrElse aArg.Count > 6 Then
            Throw New AppException(String.Format("{0}マクロの引数は3個～6個指定してください。", mMacroName))
        End If

        Dim FolderPath As String = aArg(0)
        Dim FileName As String = aArg(1)
        Dim SaveUserDataName As String = aArg(2)
        Dim SubFolderSearch As String = If(aArg.Count > 3, aArg(3), "Current")
        Dim SearchItem As String = If(aArg.Count > 4, aArg(4), "File")
        Dim ResultType As String = If(aArg.Count > 5, aArg(5), "Full")
        ' An empty folder means "." and an empty pattern means "*", so only the user data name is
        ' truly required.
        If FolderPath.Length = 0 Then
            FolderPath = "."
        End If
        If FileName.Length = 0 Then
            FileName = "*"
        End If
        If SubFolderSearch.Length = 0 Then
            SubFolderSearch = "current"
        End If

        ' The option words are compared without regard to case. An empty Case body simply accepts
        ' the value, and anything else is rejected before the search starts.
        Select Case SubFolderSearch.ToLower()
            Case "sub", "current"
            Case Else
                Throw New AppException(String.Format("{0}マクロのサブフォルダ検索指定は Sub または Current を指定してください。 {1}", mMacroName, SubFolderSearch))
        End Select

        If SearchItem.Length = 0 Then
            SearchItem = "file"
        End If

        Select Case SearchItem.ToLower()
            Case "file", "folder"
            Case Else
                Throw New AppException(String.Format("{0}マクロのフォルダ検索指定は File または Folder を指定してください。 {1}", mMacroName, SearchItem))
        End Select

        If ResultType.Length = 0 Then
            ResultType = "full"
        End If

        Select Case ResultType.ToLower()
            Case "full", "name"
            Case Else
                Throw New AppException(String.Format("{0}マクロの検索結果の形式は Full または Name を指定してください。 {1}", mMacroName, ResultType))
        End Select

        Try

            If SearchItem.ToLower() = "file" Then
                mMacroClass.OutputMessage(String.Format("ファイルの検索開始 FolderPath:{0} FileName:{1}", FolderPath, FileName))
            Else
                mMacroClass.OutputMessage(String.Format("フォルダの検索開始 FolderPath:{0} FolderName:{1}", FolderPath, FileName))
            End If

            Dim UserDataList As BelvoRo.Data.DataClass = mMacroClass.UserData

            ' Results already stored under the same name are removed first, so the list holds only
            ' the hits from this search.
            If UserDataList.Exists(SaveUserDataName) Then
                UserDataList.RemoveData(SaveUserDataName)
            End If
            Dim aSeqNoSettingList = UserDataList.CreateThread(SaveUserDataName)

            ' EnableMultiPattern is always set. One flag is added from each option: TopFolderOnly
            ' or AllFolders, and TargetFile or TargetFolder.
            Dim fileSearchOption As Library.IO.SearchOption = Library.IO.SearchOption.EnableMultiPattern
            fileSearchOption = fileSearchOption Or If(SubFolderSearch.ToLower() = "current", Library.IO.SearchOption.TopFolderOnly, Library.IO.SearchOption.AllFolders)
            fileSearchOption = fileSearchOption Or If(SearchItem.ToLower() = "file", Library.IO.SearchOption.TargetFile, Library.IO.SearchOption.TargetFolder)

            Dim FileList As System.Collections.Generic.IEnumerable(Of String) = BelvoRo.InOut.Folder.EnumerateGlobFiles(FolderPath, FileName, fileSearchOption, Nothing)

            If BelvoRo.InOut.Path.FileNameContainsDotToken(FolderPath) Then
                FileList = BelvoRo.InOut.Folder.EnumerateNormalizeUniqueFullPath(FileList)
            End If

            Dim FullPathFlg As Boolean = ResultType.ToLower() = "full"

            ' Enumerate pairs each path with an index counting from 1, which becomes the key. For
            ' example, the second hit is stored under "2" as a full path, or only its last name
            ' when the result form is "name".
            For Each aFileDir In BelvoRo.Standard.Enumerate(FileList, 1)
                Dim aIndex = aFileDir.Index
                Dim aFileName = aFileDir.Value
                aSeqNoSettingList.AddData(If(FullPathFlg, aFileName, IO.Path.GetFileName(aFileName)), aIndex.ToString())
            Next
            If SearchItem.ToLower() = "file" Then
                mMacroClass.OutputMessage(String.Format("ファイルの検索終了"))
            Else
                mMacroClass.OutputMessage(String.Format("フォルダの検索終了"))
            End If
        Catch ex As Exception When ex.GetType() Is GetType(System.Exception)
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
        Return ""
    End Function
End Class

''' <summary>
''' ジャンクションを検索する為のマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_SearchJunction
    Inherits BaseMacroMethodClass

    ''' <summary>
    ''' アプリケーションマクロクラスへの参照
    ''' </summary>
    Private mMacroClass As AppMacroClass

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="aMacroClass">アプリケーションマクロクラスへの参照</param>
    ''' <param name="aMacroName">マクロ名</param>
    Public Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' マクロメソッド実行関数
    ''' </summary>
    ''' <param name="aArg">マクロメソッドの引数リスト</param>
    ''' <returns>マクロメソッドで帰す戻り値文字列</returns>
    Public Overrides Function Method(ByVal aArg As List(Of String)) As String
        ' Two to four arguments are taken: folder, user data name, then optional subfolder mode
        ' and result form.
        If aArg.Count < 2 OrElse aArg.Count > 4 Then
            Throw New AppException(String.Format("{0}マクロの引数は2個～4個指定してください。", mMacroName))
        End If

        Dim FolderPath As String = aArg(0)
        Dim SaveUserDataName As String = aArg(1)
        Dim SubFolderSearch As String = If(aArg.Count > 2, aArg(2), "Current")
        Dim ResultType As String = If(aArg.Count > 3, aArg(3), "Full")
        If FolderPath.Length = 0 Then
            FolderPath = "."
        End If
        If SubFolderSearch.Length = 0 Then
            SubFolderSearch = "current"
        End If

        Select Case SubFolderSearch.ToLower()
            Case "sub", "current"
            Case Else
                Throw New AppException(String.Format("{0}マクロのサブフォルダ検索指定は Sub または Current を指定してください。 {1}", mMacroName, SubFolderSearch))
        End Select

        If ResultType.Length = 0 Then
            ResultType = "full"
        End If

        Select Case ResultType.ToLower()
            Case "full", "name"
            Case Else
                Throw New AppException(String.Format("{0}マクロの検索結果の形式は Full または Name を指定してください。 {1}", mMacroName, ResultType))
        End Select

        Try

            mMacroClass.OutputMessage(String.Format("ジャンクションの検索開始 FolderPath:{0}", FolderPath))

            Dim UserDataList As BelvoRo.Data.DataClass = mMacroClass.UserData

            If UserDataList.Exists(SaveUserDataName) Then
                UserDataList.RemoveData(SaveUserDataName)
            End If
            Dim aSeqNoSettingList = UserDataList.CreateThread(SaveUserDataName)

            ' The subfolder mode "sub" asks EnumerateJunctions to search below the folder, while
            ' "current" keeps it to the folder itself.
            Dim SubFlg As Boolean = SubFolderSearch.ToLower() = "sub"
            Dim FullPathFlg As Boolean = ResultType.ToLower() = "full"
            ' Count supplies the keys starting at 1, and after the loop Count - 1 is the number
            ' found. For example, three junctions give keys "1" to "3" and the log shows 件数:3.
            Dim Count As Integer = 1
            For Each path In JunctionHelper.EnumerateJunctions(FolderPath, SubFlg)
                Dim name = If(FullPathFlg, path, System.IO.Path.GetFileName(path))
                aSeqNoSettingList.AddData(name, Count.ToString())
                Count += 1
            Next
            mMacroClass.OutputMessage(String.Format("ジャンクションの検索終了 件数:{0}", (Count - 1).ToString()))
        Catch ex As Exception When ex.GetType() Is GetType(System.Exception)
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
        Return ""
    End Function
End Class
