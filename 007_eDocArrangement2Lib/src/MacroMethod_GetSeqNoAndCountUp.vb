''' <summary>
''' Hands out the current value of a named sequence and advances it. The stored number becomes
''' number plus step, or the initial value once the limit is passed. When sharing is on, the shared
''' file's number and last reset day are first copied into the setting. resetNumber then checks the
''' reset schedule against the start time, and the new number is written back to the shared file.
''' The returned value, zero-padded if configured, is recorded in the DataManager, and both stores
''' commit together at the end or roll back on any error.
''' </summary>
Public Class MacroMethod_GetSeqNoAndCountUp
    Inherits BaseMacroMethodClass

    ''' <summary>マクロクラス</summary>
    Private mMacroClass As AppMacroClass

    Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Takes the setting name and, optionally, the name of a recorded start time used as "now" for
    ''' reset decisions; arguments past the second are not read.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim ret As String = ""

        If aArg.Count < 1 Then
            Throw New AppException(String.Format("{0}マクロの引数は1個以上指定してください。", Me.mMacroName))
        End If

        Dim seqNoName As String = aArg(0)
        Dim sequenceSettings As TreeDBClass = AppCommonClass.SequentialNumberListThread
        Dim SeqNoSetting As TreeDBClass = sequenceSettings.SearchEx(seqNoName, "Text")
        If SeqNoSetting Is Nothing Then
            Throw New AppException(String.Format("{0}マクロの連番設定名に指定された連番設定({1})が見つかりません。", Me.mMacroName, seqNoName))
        End If

        ' Without a second argument, the reset check uses the current clock. With one, it must
        ' name a StartTime entry in the DataManager, whose text is parsed with DateTime.Parse.
        Dim startTime As DateTime = Now()
        If 1 < aArg.Count Then
            Dim startTimeName As String = aArg(1)
            If Me.mMacroClass.DataManager.ExistsTypeByName(startTimeName, AppDataManagerClass.enumObjectTypeByName.StartTime) Then
                startTime = DateTime.Parse(Me.mMacroClass.DataManager.GetStartTimneByName(startTimeName))
            Else
                Throw New AppException(String.Format("{0}マクロのリセット判定日時処理名に指定された処理名({1})が見つかりません。", Me.mMacroName, startTimeName))
            End If
        End If

        Dim seqNoSetType As TreeDBClass = SeqNoSetting.Thread("SequentialNumberType")
        Dim sharedSeqNumbers As TreeDBClass = Nothing
        Try
            sequenceSettings.BeginTransaction()

            '連番共有ファイルを使用する場合
            '連番共有ファイルの番号と最終リセット日を連番設定直下にコピーする
            If seqNoSetType.Thread("chkSeqNumberShare").DataValue("Checked") = "True" Then
                ' The expanded shared path must already exist. Its number and last reset day
                ' replace the local values before the reset check, so the shared file's state
                ' takes precedence.
                Dim filePath As String = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberShareFilePath").DataValue("Text"))
                If Not IO.File.Exists(filePath) Then
                    'エラー
                    Throw New AppException(String.Format("連番設定({0})で指定された共有ファイルが見つかりません。File=[{1}]", seqNoName, filePath))
                End If

                sharedSeqNumbers = New TreeDBClass(filePath, 65536)
                ModuleMain.gSeqNoShareSettings.Add(sharedSeqNumbers)
                sharedSeqNumbers.BeginTransaction()

                Dim tmpSeqNumber As TreeDBClass = sharedSeqNumbers.CreateThread("連番").CreateThread(seqNoName)
                Dim seqNo As String = tmpSeqNumber.DataValue("番号")
                Dim seqNoLastResetDay As String = tmpSeqNumber.DataValue("最終リセット日")

                ' An empty 番号 for this setting means the shared file has no usable entry, so the
                ' macro fails rather than counting from blank.
                If seqNo = "" Then
                    'エラー
                    Throw New AppException(String.Format("連番設定({0})で指定された共有ファイルが不正です。File=[{1}]", seqNoName, filePath))
                End If

                seqNoSetType.Thread("txtSeqNumber").AddData(seqNo, "Text")
                seqNoSetType.Thread("txtSeqNumberLastResetDay").AddData(seqNoLastResetDay, "Text")
            End If

            'ここでリセット判定を行う
            '連番共有ファイルの番号を取得した後に判定を行うことで
            'リセットのタイミングで連番共有ファイルを利用している場合でも初期値からの採番ができる
            '処理開始時間を引数で渡し、リセットタイミングを過ぎていたらリセットをかける
            'リセットを行った場合は最終リセット日を変更する
            resetNumber(SeqNoSetting, startTime)

            'カウントアップ前の番号を返す
            ret = seqNoSetType.Thread("txtSeqNumber").DataValue("Text")
            Dim noText As String = seqNoSetType.Thread("txtSeqNumber").DataValue("Text")
            '増分とかを全部数値として処理する
            Dim numStep As String = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberStep").DataValue("Text"))
            Dim numLimit As String = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberLimit").DataValue("Text"))

            Dim numbericNumber As Decimal
            If Decimal.TryParse(noText, numbericNumber) = False Then
                Throw New AppException(String.Format("連番設定({0})で指定された番号が数値ではありません。番号=[{1}]", seqNoName, noText))
            End If

            Dim numbericStep As Decimal
            If Decimal.TryParse(numStep, numbericStep) = False Then
                Throw New AppException(String.Format("連番設定({0})で指定された増分が数値ではありません。増分=[{1}]", seqNoName, numStep))
            End If

            ' Decimal arithmetic. With number "9", step "1" and limit "10", the stored number
            ' becomes 10. The next call returns 10 and computes 11, which exceeds the limit, so
            ' the expanded initial value is stored instead.
            numbericNumber += numbericStep

            noText = numbericNumber.ToString

            If Trim(numLimit) <> "" Then
                Dim numbericLimit As Decimal
                If Decimal.TryParse(numLimit, numbericLimit) = False Then
                    Throw New AppException(String.Format("連番設定({0})で指定された上限が数値ではありません。上限=[{1}]", seqNoName, numLimit))
                Else
                    Dim limitOver As Boolean = False
                    ' A positive step treats the limit as a ceiling, and a zero or negative step
                    ' treats it as a floor. For example, with number 1, step -1 and limit 0, the
                    ' result 0 is kept, and on the next call -1 wraps.
                    If Decimal.Zero < numbericStep Then
                        If numbericLimit < numbericNumber Then
                            '上限を超えている
                            limitOver = True
                        End If
                    Else
                        If numbericNumber < numbericLimit Then
                            '下限を超えている
                            limitOver = True
                        End If
                    End If

                    If limitOver Then
                        ' The initial value is stored as expanded text without a numeric check; a
                        ' non-numeric one fails on the following call, when the number is parsed.
                        noText = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberInit").DataValue("Text"))
                    End If
                End If
            End If

            ' The stored next number is never zero-padded; padding applies only to the returned
            ' value below.
            seqNoSetType.Thread("txtSeqNumber").AddData(noText, "Text")

            '連番共有ファイルを使用する場合は、次の番号と最終リセット日を連番共有ファイルに書き戻す
            If seqNoSetType.Thread("chkSeqNumberShare").DataValue("Checked") = "True" Then
                Dim lastResetDay As String = seqNoSetType.Thread("txtSeqNumberLastResetDay").DataValue("Text")
                Dim sharedSeqNumber As TreeDBClass = sharedSeqNumbers.CreateThread("連番").CreateThread(seqNoName)
                sharedSeqNumber.AddData(noText, "番号")
                sharedSeqNumber.AddData(lastResetDay, "最終リセット日")
            End If

            'ゼロパディングの指定があった場合は、この時点で前に0を埋める
            If seqNoSetType.Thread("chkSeqNumberZeroPadding").DataValue("Checked") = "True" Then
                Dim lengthText As String = Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberLength").DataValue("Text"))
                Dim length As Integer
                If Integer.TryParse(lengthText, length) = False Then
                    Throw New AppException(String.Format("連番設定({0})で指定された桁数が数値ではありません。桁数=[{1}]", seqNoName, lengthText))
                End If
                ' A 桁数 of 4 builds the pattern "0000" for FormatEx. A negative count makes the
                ' String constructor throw, and the Catch wraps that like any other error.
                Dim zeroText As String = New String("0"c, length)
                ret = CommonLibClass.FormatEx(CDec(ret), zeroText)
            End If

            ' Stores the returned, possibly padded, value under the setting name as a
            ' SequentialNumber entry; MacroMethod_GetLastSeqNo checks for and returns this entry.
            Me.mMacroClass.DataManager.AddStringByName(seqNoName, ret, AppDataManagerClass.enumObjectTypeByName.SequentialNumber)

            ' The shared file commits before the settings file; any exception before this point
            ' rolls both back.
            sharedSeqNumbers?.Commit()
            sequenceSettings.Commit()
        Catch ex As Exception
            ' Every exception, AppException included, becomes one generic AppException whose
            ' DetailMessage carries the original message.
            sequenceSettings.Rollback()
            sharedSeqNumbers?.Rollback()
            Throw New AppException(String.Format("{0}マクロで連番取得に失敗しました。", Me.mMacroName)) With {
                .DetailMessage = ex.Message
            }
        End Try
        seqNoSetType = Nothing

        Return ret
    End Function

    ''' <summary>
    ''' Checks every reset timing of the setting against aStartTime. If any has fallen due since the
    ''' last reset day, it restores the number to the expanded initial value and records the day.
    ''' All comparisons use fixed-width digit strings (yyyyMM or yyyyMMdd), whose string order
    ''' matches date order.
    ''' </summary>
    Private Sub resetNumber(ByVal aCurrent As TreeDBClass, ByVal aStartTime As DateTime)
        Dim currentTime As String = Format(aStartTime, "yyyy/MM/dd")
        ' For 2018/08/15, calcToday is "201808" and today is "20180815".
        Dim calcToday As String = currentTime.Substring(0, 4) & currentTime.Substring(5, 2)
        Dim today As String = currentTime.Substring(0, 4) & currentTime.Substring(5, 2) & currentTime.Substring(8, 2)
        Dim resetCheck As Boolean = False

        Dim seqNoSetType As TreeDBClass = aCurrent.Thread("SequentialNumberType")

        'リセットタイミング決定用に最終リセット日を取得
        Dim lastResetDayText As String = seqNoSetType.Thread("txtSeqNumberLastResetDay").DataValue("Text")
        ' A blank or unparseable last reset day becomes 19000101. On first use, any timing already
        ' reached then triggers a reset, and 日毎 always does.
        If lastResetDayText = "" OrElse IsDate(lastResetDayText) = False Then
            lastResetDayText = "19000101"
        Else
            lastResetDayText = CommonLibClass.FormatEx(lastResetDayText, "yyyyMMdd")
        End If

        'seqNoSetTypeに残っている設定されたリセットタイミングで処理を行う
        Dim timings As TreeDBClass = seqNoSetType.Thread("livSeqNumberReset").Thread("ListViewItem")
        Dim timingItems As TreeDBClass = Nothing
        ' resetCheck is set by any matching item and is never cleared, so several due timings
        ' still cause only one reset.
        For Each key As String In timings.Keys
            timingItems = timings.Thread(key)
            Select Case timingItems.DataValue("Text")
                Case "年毎"
                    '年毎の場合、今月が設定された月以降であれば今年の設定された月を、
                    'そうでなければ去年の設定された月を基準とし、
                    '最終リセット日がその月より前の場合はリセットを行う
                    Dim month As String = CommonLibClass.FormatEx(CDec(Replace(timingItems.Thread("SubItem").DataValue("Timing"), "月", "")), "00")
                    Dim fromNewYear As String = currentTime.Substring(0, 4) & month
                    Dim calcLast As String = lastResetDayText.Substring(0, 6)
                    If fromNewYear <= calcToday Then
                        '既に今年に該当月を過ぎているor該当月
                        If calcLast < fromNewYear Then
                            '最終リセットがまだ(今年の)該当月を通過していなかった場合
                            resetCheck = True
                        End If
                    Else
                        '今年に該当月を過ぎていない
                        Dim lastYear As String = CommonLibClass.FormatEx(CInt(currentTime.Substring(0, 4)) - 1, "0000") & month
                        If calcLast < lastYear Then
                            '最終リセットが去年の該当月を通過していなかった場合
                            resetCheck = True
                        End If
                    End If

                Case "月毎"
                    '月毎の場合、今月の指定日(存在しない日は月末)を過ぎていれば今月の指定日を、
                    'そうでなければ先月の指定日を基準とし、
                    '最終リセット日がその日より前の場合はリセットを行う
                    Dim dayText As String = timingItems.Thread("SubItem").DataValue("Timing")
                    Dim day As Integer
                    If Integer.TryParse(dayText, day) = False Then
                        'エラー
                        Throw New AppException("リセットで月毎を指定した場合の実行日は、1～31の数字を設定してください。")
                    Else
                        ' The range is checked again here on the stored timing, using the same
                        ' message for non-numeric and out-of-range days.
                        If day < 1 OrElse 31 < day Then
                            'エラー
                            Throw New AppException("リセットで月毎を指定した場合の実行日は、1～31の数字を設定してください。")
                        End If
                        dayText = CommonLibClass.FormatEx(day, "00")
                        ' GetLastDayOfThisMonth clamps to the month end. Day 31 on 2018/02/10
                        ' gives "20180228", which is after today, so the baseline becomes the
                        ' previous month's "20180131".
                        Dim lastDateOnThisMonth As String = GetLastDayOfThisMonth(currentTime.Substring(0, 4) & currentTime.Substring(5, 2) & dayText)
                        If lastDateOnThisMonth <= today Then
                            '今月の指定日を過ぎているor当日
                            If lastResetDayText < lastDateOnThisMonth Then
                                '最終リセットが今月の指定日より前
                                resetCheck = True
                            End If
                        Else
                            Dim lastMonth As String = CommonLibClass.FormatEx(DateAdd(DateInterval.Month, -1, CDate(currentTime)), "yyyyMM")
                            Dim lastDateOnLastMonth As String = GetLastDayOfThisMonth(lastMonth & dayText)
                            If lastResetDayText < lastDateOnLastMonth Then
                                '最終リセットが先月の指定日より前
                                resetCheck = True
                            End If
                        End If
                    End If

                ' Any difference from today resets, including a last reset day later than today.
                Case "日毎"
                    '日毎の場合、最終リセット日≠今日の時リセットを行う
                    If lastResetDayText <> today Then
                        resetCheck = True
                    End If
                Case "指定日"
                    '指定日の場合、現在日付が指定日を過ぎていて、最終リセット日が指定日より前の場合
                    'リセットを行う
                    Dim specifiedDay As String = timingItems.Thread("SubItem").DataValue("Timing")
                    If IsDate(specifiedDay) = False Then
                        'エラー
                        Throw New AppException("リセットで指定日を指定した場合の実行日は、yyyy/mm/ddの形式で設定してください。")
                    End If
                    specifiedDay = CommonLibClass.FormatEx(specifiedDay, "yyyyMMdd")
                    ' A specified day fires once. With 2018/08/01 and a last reset of 20180731, a
                    ' call on or after that date resets; after that, the recorded day is no longer
                    ' earlier than the specified day.
                    If specifiedDay <= today Then
                        '指定日に到達している
                        If lastResetDayText < specifiedDay Then
                            resetCheck = True
                        End If
                    End If
            End Select
            timingItems = Nothing
        Next
        timings = Nothing

        ' The recorded day comes from aStartTime, not from the clock, so a supplied start time
        ' also decides the stored last reset day.
        If resetCheck Then
            '最終リセット日に今日を記録
            seqNoSetType.Thread("txtSeqNumberLastResetDay").AddData(currentTime, "Text")
            '次に値をとる番号を初期値に戻す
            seqNoSetType.Thread("txtSeqNumber").AddData(Me.mMacroClass.ParseMacro(seqNoSetType.Thread("txtSeqNumberInit").DataValue("Text")), "Text")
            Me.mMacroClass.OutputMessage(aCurrent.DataValue("Text") & "をリセットしました。")
        End If
        seqNoSetType = Nothing
    End Sub

    ''' <summary>
    ''' Returns aDate (yyyyMMdd) when it is a real date, otherwise the last day of that month. For
    ''' example, "20180231" becomes 2018/3/01 minus one day, which is "20180228". The + binds before
    ''' &amp;, so the month is incremented numerically. Because days are limited to 1–31, the
    ''' fallback never runs for December.
    ''' </summary>
    Private Function GetLastDayOfThisMonth(ByVal aDate As String) As String
        Dim ret As String
        Dim year As String = aDate.Substring(0, 4)
        Dim month As String = aDate.Substring(4, 2)
        Dim day As String = aDate.Substring(6, 2)

        If IsDate(year & "/" & month & "/" & day) Then
            ret = aDate
        Else
            '来月1日から1日を引いて月末を取得
            ret = Format(DateAdd(DateInterval.Day, -1, CDate(year & "/" & CInt(month) + 1 & "/01")), "yyyyMMdd")
        End If

        Return ret
    End Function

End Class
