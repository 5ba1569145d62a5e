' Macro methods that manage sequential-number settings. One deletes a named setting from the
' shared list, one selects or clears the separate settings file held in the globals gSeqNoSetting
' and gSeqNoSettingFileName, and two copy setting names or full setting values into user data
' threads. Each class keeps the AppMacroClass passed to its constructor, and the macro engine
' calls Method with the argument list. Every method except the file selector walks
' AppCommonClass.SequentialNumberListThread, and the file selector walks the same layout in the
' chosen file. In that layout each child thread other than "SequentialNumberListType" is one
' setting, with its display name as the "Text" value. Failures surface as AppException, and other
' exceptions are wrapped with the macro name and message.
Imports BelvoRo.Data
Imports BelvoRo.Logging
Imports BelvoRo.Logging.BaseListener
Imports BelvoRo.Text
#Region "自作マクロメソット定義"
#Region "連番設定用ファイル操作"
''' <summary>
''' 連番設定削除マクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_DeleteSeqNoSetting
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
        ' Exactly one argument is taken: the display name of the setting to delete. Any other
        ' count is rejected before the shared list is touched.
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If
        Dim SeqNoSettingText As String = aArg(0)
        Dim CommonDataProjectFile As TreeDBClass = AppCommonClass.SequentialNumberListThread

        ' The setting is found by its "Text" value through SearchEx rather than by key, and
        ' Nothing means no match.
        Dim seqNoSettingThread = CommonDataProjectFile.SearchEx(SeqNoSettingText, "Text")
        If seqNoSettingThread Is Nothing Then
            'スレッドが存在しない場合はfalseを返す。
            mMacroClass.Msg.MessageOut(String.Format("連番設定「{0}」は存在しません。", SeqNoSettingText), "正常", "")
            ' A missing setting is not treated as an error. A normal-status message is written and
            ' the string "False" is returned, so a calling macro can branch on the result.
            Return "False"
        Else
            Try
                ' The removal runs inside a transaction on the shared list, so a failure before
                ' Commit can be undone by the Rollback in the Catch block.
                CommonDataProjectFile.BeginTransaction()

                ' The found thread is removed from its own parent by its key name, so this works
                ' whatever level SearchEx matched it at.
                seqNoSettingThread.Parent.RemoveData(seqNoSettingThread.Name)

                CommonDataProjectFile.Commit()
                mMacroClass.Msg.MessageOut(String.Format("連番設定「{0}」を削除しました。", SeqNoSettingText), "正常", "")

            Catch ex As Exception
                ' Rollback runs for any failure, including one raised by Commit itself. After
                ' that, AppException passes through unchanged and anything else is wrapped with
                ' the macro name.
                CommonDataProjectFile.Rollback()
                If ex.GetType() Is GetType(AppException) Then
                    Throw ex
                Else
                    Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
                End If
            End Try
            ' "True" is returned only after a committed removal, because every failure leaves
            ' through the Throw statements above.
            Return "True"
        End If
    End Function
End Class

''' <summary>
''' 連番設定用ファイル設定マクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_SetSeqNoSettingFile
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
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If
        ' The path is trimmed, so an argument of only spaces counts as blank and clears the
        ' current file instead of opening one.
        Dim SeqNoSettingFileName As String = aArg(0).Trim
        Try
            If String.IsNullOrWhiteSpace(SeqNoSettingFileName) Then
                '現在の連番設定ファイルを解除する
                If Not gSeqNoSetting Is Nothing Then
                    ' Clearing closes any previously opened file before both globals are reset to
                    ' Nothing, so later code sees no settings file at all.
                    gSeqNoSetting.CloseTemporarily()
                End If
                gSeqNoSettingFileName = Nothing
                gSeqNoSetting = Nothing
                mMacroClass.Msg.MessageOut("連番設定ファイルを解除しました。", "正常", "")
            Else
                '連番設定用データファイルを開く
                Dim SeqNoSettingData = New TreeDBClass(SeqNoSettingFileName, 65536)
                '連番共有ファイルでないことの確認
                If SeqNoSettingData.Exists("連番") Then
                    ' The file that was just opened is closed before throwing, so a rejected file
                    ' is not left open. The globals are not touched on this path.
                    SeqNoSettingData.CloseTemporarily()
                    Throw New AppException(String.Format("{0}マクロの引数に指定された連番設定ファイル {1} は連番共有ファイルです。連番共有ファイルは連番設定ファイルとして使用できません。", mMacroName, SeqNoSettingFileName))
                End If
                ' Settings in the chosen file are read from Home/SequentialNumberList, the same
                ' per-setting layout used by the shared list in the other macros.
                Dim SeqNoSettingListThread = SeqNoSettingData.CreateThread("Home").CreateThread("SequentialNumberList")
                '共有設定される連番設定が連番設定用ファイルと重複しないことを確認する。
                For Each SeqNoSettingTypeThreadKey In SeqNoSettingListThread.Keys
                    ' Only thread children count as settings. Plain data entries and the
                    ' SequentialNumberListType thread are skipped, which is the same filter the
                    ' other macros in this file use.
                    If SeqNoSettingListThread.DataType(SeqNoSettingTypeThreadKey) = TreeDBClass.eDataType.Thread AndAlso SeqNoSettingTypeThreadKey <> "SequentialNumberListType" Then
                        Dim SeqNoSettingTypeThread = SeqNoSettingListThread.Thread(SeqNoSettingTypeThreadKey)
                        Dim NameText = SeqNoSettingTypeThread.DataValue("Text")
                        Dim SeqNoSettingNameThread = SeqNoSettingTypeThread.Thread("SequentialNumberType")
                        Dim SeqNoShareChecked = SeqNoSettingNameThread.Thread("chkSeqNumberShare").DataValue("Checked")
                        ' The clash check applies only when the share checkbox value is exactly
                        ' the string "True". Settings that are not shared are not compared.
                        If SeqNoShareChecked = "True" Then
                            ' The stored share path may contain macros, so it is expanded with
                            ' ParseMacro before comparing. The comparison ignores case, so
                            ' "C:\a.db" and "c:\A.DB" count as the same file.
                            Dim SeqNoShareFileName = mMacroClass.ParseMacro(SeqNoSettingNameThread.Thread("txtSeqNumberShareFilePath").DataValue("Text"))
                            If String.Compare(SeqNoSettingFileName, SeqNoShareFileName, True) = 0 Then
                                SeqNoSettingData.CloseTemporarily()
                                Throw New AppException(String.Format("{0}マクロの引数に指定された連番設定ファイル {1} に登録されている連番共有ファイルが連番設定ファイルと同じファイルです。連番共有ファイルと連番設定ファイルは別のファイルを指定してください。", mMacroName, SeqNoSettingFileName))
                            End If
                        End If
                    End If
                Next
                ' The old file is closed and replaced only after every check has passed, so a
                ' rejected file leaves the previous selection active.
                If Not gSeqNoSetting Is Nothing Then
                    gSeqNoSetting.CloseTemporarily()
                End If
                ' The name and the open data object are always set together, so the two globals
                ' describe the same file.
                gSeqNoSettingFileName = SeqNoSettingFileName
                gSeqNoSetting = SeqNoSettingData
                mMacroClass.Msg.MessageOut(String.Format("連番設定ファイル「{0}」を設定しました。", SeqNoSettingFileName), "正常", "")
            End If
        Catch ex As Exception
            ' An AppException raised by the checks above passes through unchanged. Any other
            ' failure, for example one while opening the file, is rewrapped with the macro name.
            If ex.GetType() Is GetType(AppException) Then
                Throw ex
            Else
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
            End If
        End Try
        ' The result is an empty string in both the set and clear cases, and the outcome is
        ' reported only through Msg.
        Return ""
    End Function
End Class

''' <summary>
''' 連番設定のリスト取得マクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_GetSeqNoSettingList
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
        If aArg.Count <> 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
        End If

        ' The argument names the user data thread that receives the list. It is trimmed but not
        ' checked for being blank.
        Dim ListUserDataName As String = aArg(0).Trim
        Try

            ' Names are added into this thread. Unlike the search macros, this method does not
            ' remove an existing thread of the same name first.
            Dim UserDataList = mMacroClass.UserDataMacro.UserData.CreateThread(ListUserDataName)

            Dim CommonDataProjectFile As TreeDBClass = AppCommonClass.SequentialNumberListThread

            ' Index counts only the accepted settings, starting at 1. For example, three settings
            ' are stored under keys "1", "2" and "3", in the shared list's key order, with their
            ' Text values.
            Dim Index As Integer = 1
            For Each SeqNoSettingTypeThreadKey In CommonDataProjectFile.Keys
                If CommonDataProjectFile.DataType(SeqNoSettingTypeThreadKey) = TreeDBClass.eDataType.Thread AndAlso SeqNoSettingTypeThreadKey <> "SequentialNumberListType" Then
                    Dim SeqNoSettingTypeThread = CommonDataProjectFile.Thread(SeqNoSettingTypeThreadKey)
                    Dim NameText = SeqNoSettingTypeThread.DataValue("Text")
                    UserDataList.AddData(NameText, Index.ToString())
                    Index = Index + 1
                End If
            Next
        Catch aex As AppException
            ' AppException is rethrown without wrapping, and other exceptions get the macro name
            ' added below.
            Throw aex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
        Return ""
    End Function
End Class

''' <summary>
''' 連番設定の値を取得する為のマクロメソッドクラス定義
''' </summary>
Public Class MacroMethod_GetSeqNoSetting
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
        ' The method takes one to three arguments: the user data name for the basic values, an
        ' optional user data name for the reset data, and an optional single setting name.
        If aArg.Count < 1 OrElse aArg.Count > 3 Then
            Throw New AppException(String.Format("{0}マクロの引数は1～3個指定してください。", mMacroName))
        End If

        Dim SeqNoSettingUserDataName As String = aArg(0).Trim
        ' An omitted optional argument becomes "". This empty value later selects the default
        ' layout, either a reset child under each entry or copying every setting.
        Dim SeqNoSettingResetUserDataName As String = If(aArg.Count >= 2, aArg(1).Trim, "")
        Dim SeqNoSettingName As String = If(aArg.Count >= 3, aArg(2).Trim, "")

        If String.IsNullOrWhiteSpace(SeqNoSettingUserDataName) Then
            Throw New AppException(String.Format("{0}マクロの引数の「連番設定(基本)格納用ユーザーデータ名」を指定してください。", mMacroName))
        End If

        ' An optional argument that is supplied but blank is an error, not a signal that it was
        ' omitted.
        If aArg.Count >= 2 AndAlso String.IsNullOrWhiteSpace(SeqNoSettingResetUserDataName) Then
            Throw New AppException(String.Format("{0}マクロの引数の「連番設定(リセット)格納用ユーザーデータ名」を指定してください。", mMacroName))
        End If

        If aArg.Count >= 3 AndAlso String.IsNullOrWhiteSpace(SeqNoSettingName) Then
            Throw New AppException(String.Format("{0}マクロの引数の「連番設定名」を指定してください。", mMacroName))
        End If

        Try
            ' Exists matters only when a setting name is given, and records whether a setting with
            ' that name was found.
            Dim Exists As Boolean = False

            Dim SeqNoSettingBasicUserDataList = mMacroClass.UserDataMacro.UserData.CreateThread(SeqNoSettingUserDataName)
            ' Without a reset user data name the reset list stays Nothing. In that case each
            ' setting's reset data goes into a "リセット" child of its own basic entry.
            Dim SeqNoSettingResetUserDataList = If(String.IsNullOrWhiteSpace(SeqNoSettingResetUserDataName), Nothing,
                                                    mMacroClass.UserDataMacro.UserData.CreateThread(SeqNoSettingResetUserDataName))

            Dim CommonDataProjectFile As TreeDBClass = AppCommonClass.SequentialNumberListThread

            ' Writes one setting's values. A blank name writes straight into the target threads,
            ' which is the single-setting case, while a non-blank name writes into a child thread
            ' named after the setting.
            Dim EachSeqNoSettingData =
                Sub(seqNoSettingNameText As String, seqNoTypeThread As TreeDBClass, seqNoResetThread As TreeDBClass)
                    Dim aSettingBasicUserDataList = If(String.IsNullOrWhiteSpace(seqNoSettingNameText), SeqNoSettingBasicUserDataList,
                                                            SeqNoSettingBasicUserDataList.CreateThread(seqNoSettingNameText))

                    ' Each field is copied as text under a Japanese key. Only the zero-padding and
                    ' share fields are conditional.
                    aSettingBasicUserDataList.AddData(seqNoTypeThread.Thread("txtSeqNumber").DataValue("Text"), "番号")
                    aSettingBasicUserDataList.AddData(seqNoTypeThread.Thread("txtSeqNumberStep").DataValue("Text"), "増分")
                    aSettingBasicUserDataList.AddData(seqNoTypeThread.Thread("txtSeqNumberInit").DataValue("Text"), "初期値")
                    aSettingBasicUserDataList.AddData(seqNoTypeThread.Thread("txtSeqNumberLimit").DataValue("Text"), "上限値")
                    ' "桁数" holds the length only when the zero-padding checkbox is "True". For
                    ' example, an unchecked box with a stored length of 5 gives "".
                    aSettingBasicUserDataList.AddData(If(seqNoTypeThread.Thread("chkSeqNumberZeroPadding").DataValue("Checked") = "True",
                                                                            seqNoTypeThread.Thread("txtSeqNumberLength").DataValue("Text"), ""), "桁数")
                    aSettingBasicUserDataList.AddData(If(seqNoTypeThread.Thread("chkSeqNumberShare").DataValue("Checked") = "True",
                                                                            seqNoTypeThread.Thread("txtSeqNumberShareFilePath").DataValue("Text"), ""), "連番共有ファイル")

                    ' The reset target is chosen three ways. With no reset user data it is the
                    ' basic entry's "リセット" child. With a blank setting name it is the reset user
                    ' data thread itself. Otherwise it is a child of that thread named after the
                    ' setting.
                    Dim aSettingResetUserDataList = If(SeqNoSettingResetUserDataList Is Nothing, aSettingBasicUserDataList.CreateThread("リセット"),
                                                            If(String.IsNullOrWhiteSpace(seqNoSettingNameText), SeqNoSettingResetUserDataList,
                        SeqNoSettingResetUserDataList.CreateThread(seqNoSettingNameText)))
                    ' Each thread row under the reset list becomes a numbered child "1", "2", and
                    ' so on, holding its unit and timing. Non-thread entries are skipped and do
                    ' not use up a number.
                    Dim ResetTiningIndex As Integer = 1
                    For Each resetSettingThreadKey In seqNoResetThread.Keys
                        If seqNoResetThread.DataType(resetSettingThreadKey) = TreeDBClass.eDataType.Thread Then
                            Dim resetSettingThread = seqNoResetThread.Thread(resetSettingThreadKey)
                            Dim aResetUserDataList = aSettingResetUserDataList.CreateThread(ResetTiningIndex.ToString())
                            aResetUserDataList.AddData(resetSettingThread.DataValue("Text"), "単位")
                            aResetUserDataList.AddData(resetSettingThread.Thread("SubItem").DataValue("Timing"), "タイミング")
                            ResetTiningIndex += 1
                        End If
                    Next
                    ' The last reset day is written once per setting, beside the numbered reset
                    ' rows rather than inside them.
                    aSettingResetUserDataList.AddData(seqNoTypeThread.Thread("txtSeqNumberLastResetDay").DataValue("Text"), "最終リセット日")
                End Sub

            For Each SeqNoSettingTypeThreadKey In CommonDataProjectFile.Keys
                If CommonDataProjectFile.DataType(SeqNoSettingTypeThreadKey) = TreeDBClass.eDataType.Thread AndAlso SeqNoSettingTypeThreadKey <> "SequentialNumberListType" Then
                    Dim SeqNoSettingTypeThread = CommonDataProjectFile.Thread(SeqNoSettingTypeThreadKey)
                    Dim NameText = SeqNoSettingTypeThread.DataValue("Text")
                    Dim SeqNoTypeThread = SeqNoSettingTypeThread.Thread("SequentialNumberType")
                    Dim SeqNoResetThread = SeqNoTypeThread.Thread("livSeqNumberReset").Thread("ListViewItem")
                    ' With no setting name, every setting is copied, each under its own name.
                    ' Otherwise only the setting whose Text equals the name is copied flat, using
                    ' String.Empty, and the loop stops at the first match.
                    If String.IsNullOrWhiteSpace(SeqNoSettingName) Then
                        EachSeqNoSettingData(NameText, SeqNoTypeThread, SeqNoResetThread)
                    ElseIf SeqNoSettingName = NameText Then
                        EachSeqNoSettingData(String.Empty, SeqNoTypeThread, SeqNoResetThread)
                        Exists = True
                        Exit For
                    End If
                End If
            Next
            ' When a requested setting name matched nothing, the call fails, even though the basic
            ' user data thread was already created above.
            If Not String.IsNullOrWhiteSpace(SeqNoSettingName) AndAlso Not Exists Then
                Throw New AppException(String.Format("{0}マクロの引数に指定された連番設定「{1}」は存在しません。", mMacroName, SeqNoSettingName))
            End If
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", mMacroName, ex.Message))
        End Try
        ' Results are delivered only through user data, so the return value is always empty on
        ' success.
        Return ""
    End Function
End Class
#End Region
#End Region
