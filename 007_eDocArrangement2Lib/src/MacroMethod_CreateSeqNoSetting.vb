' Creates a new sequential number setting from macro arguments and user data, and can also seed a
' shared sequence file. The first argument is the display name. The optional second and third
' arguments name user-data threads: one holds the number fields (番号, 増分, 初期値, 上限値, 桁数, 連番共有ファイル)
' and the other holds the reset schedule. Method validates the arguments, then opens a transaction
' on AppCommonClass.SequentialNumberListThread and builds a SequentialNumberType subtree. The
' count-up, reset and last-reset-date macros read and update that subtree's control-named nodes,
' such as txtSeqNumber, chkSeqNumberShare and livSeqNumberReset. A failure after the transaction
' starts rolls back the settings file and, if it was opened, the shared file.
Imports System.Text.RegularExpressions

Public Class MacroMethod_CreateSeqNoSetting
    Inherits BaseMacroMethodClass

    ''' <summary>マクロクラス</summary>
    Private mMacroClass As AppMacroClass

    Sub New(ByVal aMacroClass As AppMacroClass, ByVal aMacroName As String)
        MyBase.New(aMacroName)
        Me.mMacroClass = aMacroClass
    End Sub

    ''' <summary>
    ''' Returns "True" when the setting is created and "False" when a setting with the same display
    ''' name already exists; bad arguments or bad user data raise AppException instead of returning.
    ''' </summary>
    Public Overrides Function Method(aArg As List(Of String)) As String
        Dim ret As String

        ' Accepts one to three arguments: the setting name, then optional number-settings user
        ' data, then optional reset-timing user data. Zero arguments, or four or more, throw
        ' before anything is read.
        If aArg.Count() < 1 OrElse 3 < aArg.Count() Then
            Throw New AppException(String.Format("{0}マクロの引数は1～3個指定してください。", Me.mMacroName))
        End If

        Dim seqNoName As String = aArg(0)
        Dim sequenceSettings As TreeDBClass = AppCommonClass.SequentialNumberListThread
        ' Existence is decided by SearchEx on the Text value, which is the display name, and not
        ' on the internal SequentialNumberN key. Any setting already using the name therefore
        ' blocks creation.
        Dim SeqNoSetting As TreeDBClass = sequenceSettings.SearchEx(seqNoName, "Text")
        If SeqNoSetting IsNot Nothing Then
            '既に存在する連番設定を再度登録しようとしている
            Me.mMacroClass.Msg.MessageOut(String.Format("既に連番設定「{0}」が存在します。", seqNoName), "正常", "")
            ' A duplicate is reported as a normal message and returns "False" without throwing and
            ' without touching either file.
            ret = "False"
        Else
            Dim numberInit As String = ""
            Dim seqNumberDataThread As New DataClass
            If 1 < aArg.Count() Then
                numberInit = aArg(1)
                ' The named user data must exist and must be a Thread; a missing entry or a plain
                ' string throws before the transaction starts, so nothing needs rolling back. The
                ' third argument follows the same rule below.
                If Not (mMacroClass.UserDataMacro.UserData.Exists(numberInit) AndAlso mMacroClass.UserDataMacro.UserData.DataType(numberInit) = DataClass.eDataType.Thread) Then
                    Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータが見つかりません。 {1}", Me.mMacroName, numberInit))
                End If
                seqNumberDataThread = mMacroClass.UserDataMacro.UserData.Thread(numberInit)
            End If

            Dim intervalsInit As String = ""
            Dim intervalsDataThread As New DataClass
            If 2 < aArg.Count() Then
                intervalsInit = aArg(2)
                If Not (mMacroClass.UserDataMacro.UserData.Exists(intervalsInit) AndAlso mMacroClass.UserDataMacro.UserData.DataType(intervalsInit) = DataClass.eDataType.Thread) Then
                    Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータが見つかりません。 {1}", Me.mMacroName, intervalsInit))
                End If
                intervalsDataThread = mMacroClass.UserDataMacro.UserData.Thread(intervalsInit)
            End If

            ' Declared outside the Try so the Catch can roll back the shared file only when it was
            ' actually opened; the null-conditional Rollback skips it otherwise.
            Dim sharedSeqNumbers As TreeDBClass = Nothing
            Try
                ' Every node created below stays provisional until the Commit near the end of the
                ' Try.
                sequenceSettings.BeginTransaction()


                Dim settings As TreeDBClass = sequenceSettings
                Dim idx As Integer = 0
                Dim tmpName As String

                ' Candidate keys are tested with Exists against storage keys, separately from the
                ' Text duplicate check. For example, with SequentialNumber and SequentialNumber1
                ' taken, idx stops at 2 and the key becomes SequentialNumber2.
                Do
                    '連番設定のキー名は
                    'SequentialNumber
                    'SequentialNumber1
                    'の順に未使用のものを探す
                    tmpName = "SequentialNumber" & If(0 < idx, idx.ToString, "")
                    If Not settings.Exists(tmpName) Then
                        Exit Do
                    End If
                    idx += 1
                Loop
                SeqNoSetting = settings.CreateThread(tmpName)
                SeqNoSetting.AddData("Node", "ThreadType")
                ' Text carries the display name that SearchEx matches in each sequence macro here;
                ' the other values are the same constants for every created setting.
                SeqNoSetting.AddData(seqNoName, "Text")
                SeqNoSetting.AddData("Number16", "ImageKey")
                SeqNoSetting.AddData("Number16", "SelectedImageKey")
                SeqNoSetting.AddData("", "StateImageKey")
                SeqNoSetting.AddData("False", "IsExpanded")
                SeqNoSetting.AddData("SequentialNumberType", "Tag")

                ' Each child of SequentialNumberType is named after a form control and keeps its
                ' value in Text or Checked; the count-up, reset and last-reset-date macros look up
                ' these same names.
                Dim tmp As TreeDBClass = SeqNoSetting.CreateThread("SequentialNumberType")
                Dim tmpDate As DateTime = DateTime.Now '"yyyy/MM/dd"で出力するためのobj
                Dim tmpInt As Integer = 0               '数値判定用obj
                Dim tmpString As String = ""            '取得値一次保存
                Dim checkButtonValue As String = ""     'チェックボックスのチェック時の文字情報

                '番号
                tmpString = seqNumberDataThread.DataValue("番号").Trim()
                ' A blank 番号 defaults to "1", as do 増分 and 初期値 below. Values are stored as text
                ' and are not checked as numbers here, so a non-numeric entry fails only when the
                ' count-up macro parses it.
                If String.IsNullOrWhiteSpace(tmpString) Then
                    tmpString = "1"
                End If
                Dim classDefault As String = tmpString

                Dim classTmp As TreeDBClass
                classTmp = tmp.CreateThread("txtSeqNumber")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(tmpString, "Text")              'テキストボックス内文字列

                '増分
                tmpString = seqNumberDataThread.DataValue("増分").Trim()
                If String.IsNullOrWhiteSpace(tmpString) Then
                    tmpString = "1"
                End If

                classTmp = tmp.CreateThread("txtSeqNumberStep")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(tmpString, "Text")              'テキストボックス内文字列

                '初期値
                tmpString = seqNumberDataThread.DataValue("初期値").Trim()
                If String.IsNullOrWhiteSpace(tmpString) Then
                    tmpString = "1"
                End If

                classTmp = tmp.CreateThread("txtSeqNumberInit")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(tmpString, "Text")              'テキストボックス内文字列

                '上限値
                tmpString = seqNumberDataThread.DataValue("上限値").Trim()
                classTmp = tmp.CreateThread("txtSeqNumberLimit")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(tmpString, "Text")              'テキストボックス内文字列

                '桁数
                tmpString = seqNumberDataThread.DataValue("桁数").Trim()
                ' The zero-padding checkbox is checked exactly when 桁数 is non-blank. The digit
                ' count itself is stored unchecked and must parse as an integer when the count-up
                ' macro pads.
                If String.IsNullOrWhiteSpace(tmpString) Then
                    '未入力はisCheck = false
                    checkButtonValue = "False"
                Else
                    '入力ありはisCheck = true
                    checkButtonValue = "True"
                End If

                classTmp = tmp.CreateThread("chkSeqNumberZeroPadding")
                classTmp.AddData("CheckBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(checkButtonValue, "Checked")     'チェックボックスのチェック状態
                classTmp = tmp.CreateThread("txtSeqNumberLength")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(tmpString, "Text")              'テキストボックス内文字列

                '連番共有ファイル
                tmpString = seqNumberDataThread.DataValue("連番共有ファイル").Trim()
                If String.IsNullOrWhiteSpace(tmpString) Then
                    '未入力はisCheck = false
                    checkButtonValue = "False"
                Else
                    '入力ありはisCheck = true
                    checkButtonValue = "True"
                End If
                ' Sharing is enabled whenever 連番共有ファイル is non-blank, and the same flag gates
                ' writing the shared file below.
                Dim usingSeqNoShare As Boolean = checkButtonValue = "True"
                ' The path is macro-expanded for the comparison and for opening the file here, but
                ' the unexpanded text is what gets stored. The other macros expand it again each
                ' time they read it.
                Dim seqNoShare As String = Me.mMacroClass.ParseMacro(tmpString)
                Dim resetDay As String = ""
                ' Rejects a shared path equal to the settings file name, compared
                ' case-insensitively. The check is skipped when either side is blank.
                If String.IsNullOrWhiteSpace(seqNoShare) = False AndAlso String.IsNullOrWhiteSpace(AppCommonClass.SequentialNumberSettingFileName) = False AndAlso String.Compare(AppCommonClass.SequentialNumberSettingFileName, seqNoShare, True) = 0 Then
                    Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータの連番共有ファイル {1} が連番設定ファイルと同じファイルです。連番共有ファイルと連番設定ファイルは別のファイルを指定してください。", Me.mMacroName, tmpString))
                End If

                classTmp = tmp.CreateThread("chkSeqNumberShare")
                classTmp.AddData("CheckBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(checkButtonValue, "Checked")     'チェックボックスのチェック状態
                classTmp = tmp.CreateThread("txtSeqNumberShareFilePath")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData(tmpString, "Text")              'テキストボックス内文字列

                '最終リセット日
                classTmp = tmp.CreateThread("txtSeqNumberLastResetDay")
                classTmp.AddData("TextBox", "Type")              'オブジェクトタイプ
                classTmp.AddData("", "Text")              'テキストボックス内文字列

                '最終リセット日の項目は連番共有ファイルが設定されていない場合でも作成する

                'ListView
                Dim tmpListView As TreeDBClass = tmp.CreateThread("livSeqNumberReset")
                tmpListView.AddData("ListView", "Type")                'オブジェクトタイプ

                'ユーザーデータから連番のリセットタイミングを作成
                '単位: 年毎, 月毎, 日毎, 指定日
                '
                'タイミング:
                '年毎: 1～12 月
                '月毎: 1～31 日
                '日毎: なし(値は削除)
                '指定日: 2018/08/01のように 年月日

                Dim tmpColHeader As TreeDBClass = tmpListView.CreateThread("ColumnHeader")

                Dim tmpColHead As TreeDBClass = tmpColHeader.CreateThread("0")
                tmpColHead.AddData("Unit", "Name")
                tmpColHead.AddData("単位", "Text")
                tmpColHead.AddData("160", "Width")
                tmpColHead.AddData("0", "TextAlign")
                tmpColHead.AddData("-1", "ImageIndex")

                tmpColHead = tmpColHeader.CreateThread("1")
                tmpColHead.AddData("Timing", "Name")
                tmpColHead.AddData("タイミング", "Text")
                tmpColHead.AddData("100", "Width")
                tmpColHead.AddData("0", "TextAlign")
                tmpColHead.AddData("-1", "ImageIndex")


                Dim tmpListViewItem As TreeDBClass = tmpListView.CreateThread("ListViewItem")
                ' Iterates every entry of the reset-timing user data. String-valued entries such
                ' as 最終リセット日 are skipped here and handled after the loop.
                For Each key As String In intervalsDataThread.Key
                    '調べるユーザーデータはスレッドのみ
                    If intervalsDataThread.DataType(key) = DataClass.eDataType.Thread Then
                        Dim tmpData As DataClass = intervalsDataThread.Thread(key)
                        Dim unit As String = tmpData.DataValue("単位").Trim()
                        Dim timing As String = tmpData.DataValue("タイミング").Trim()
                        Dim timingCheck As Boolean = False
                        '単位で分岐
                        Select Case unit
                            Case "年毎"
                                ' 年毎 needs a number followed by 月: "2月" passes, "2" fails the
                                ' pattern, and "13月" fails the 1–12 range check.
                                Dim matchMonth As Match = Regex.Match(timing, "^(\d+)月$")
                                If matchMonth.Success AndAlso Integer.TryParse(matchMonth.Groups(1).Value, tmpInt) AndAlso 1 <= tmpInt AndAlso tmpInt <= 12 Then
                                    'マッチして1～12が設定された
                                    timingCheck = True
                                End If
                                If timingCheck = False Then
                                    Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータの年毎のタイミングは、1～12月を指定してください。 {1}", Me.mMacroName, timing))
                                End If

                            Case "月毎"
                                ' 月毎 takes a bare integer day such as "31"; "31日" fails TryParse.
                                ' A day beyond a short month is resolved later, when resetNumber
                                ' clamps it to the month end.
                                If Integer.TryParse(timing, tmpInt) AndAlso 1 <= tmpInt AndAlso tmpInt <= 31 Then
                                    '1～31が設定された
                                    timingCheck = True
                                End If
                                If timingCheck = False Then
                                    Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータの月毎のタイミングは、日(1～31)を指定してください。 {1}", Me.mMacroName, timing))
                                End If

                            Case "日毎"
                                'タイミングは不要なため消去する
                                timing = ""
                                timingCheck = True

                            Case "指定日"
                                ' 指定日 accepts anything DateTime.TryParse reads under the current
                                ' culture and normalizes it, so "2018/8/1" becomes "2018/08/01".
                                If DateTime.TryParse(timing, tmpDate) Then
                                    timing = tmpDate.ToString("yyyy/MM/dd")
                                    timingCheck = True
                                End If
                                If timingCheck = False Then
                                    Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータの指定日のタイミングは、年月日を yyyy/mm/dd の形式(例: 2017/01/01)で指定してさい。 {1}", Me.mMacroName, timing))
                                End If

                            Case Else
                                '上記に当てはまらない場合は、不正データ
                                Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータのリセット単位は、年毎、月毎、日毎、指定日の何れかを指定してください。 {1}", Me.mMacroName, unit))
                        End Select
                        Dim itemName As String = String.Format("{0}_{1}", unit, timing)
                        'キー名は単位とタイミングを組み合わせて設定
                        '「年毎_2月」といった具合になる
                        Dim tmpList As TreeDBClass = tmpListViewItem.CreateThread(itemName)
                        ' Text holds the unit that resetNumber switches on. The SubItem keeps the
                        ' unit under the item-name key and the normalized timing under Timing,
                        ' which resetNumber reads.
                        tmpList.AddData(unit, "Text")
                        tmpList.AddData("False", "Checked")

                        Dim tmpListViewSubItem As TreeDBClass = tmpList.CreateThread("SubItem")
                        tmpListViewSubItem.AddData(unit, itemName)
                        tmpListViewSubItem.AddData(timing, "Timing")
                    End If
                Next
                tmpListViewItem = Nothing
                'tmp listview終了

                '最終リセット日
                Dim LastResetThread As String = "最終リセット日"
                ' Only a plain string entry named 最終リセット日 is used; a Thread with that name is
                ' ignored and resetDay stays empty. A blank value is accepted and kept blank.
                If intervalsDataThread.Exists(LastResetThread) AndAlso intervalsDataThread.DataType(LastResetThread) = DataClass.eDataType.Str Then

                    'ユーザーデータに設定されていた場合設定
                    '記録されている最終リセット日を取得(変換)
                    resetDay = intervalsDataThread.DataValue(LastResetThread).Trim()
                    Dim dayChecked As Boolean = False
                    If String.IsNullOrWhiteSpace(resetDay) Then
                        dayChecked = True
                    ElseIf DateTime.TryParse(resetDay, tmpDate) Then
                        resetDay = tmpDate.ToString("yyyy/MM/dd")
                        dayChecked = True
                    End If

                    If dayChecked = False Then
                        Throw New AppException(String.Format("{0}マクロの引数に指定されたユーザーデータの最終リセット日は、年月日を yyyy/mm/dd の形式(例: 2017/01/01)で指定してさい。 {1}", Me.mMacroName, resetDay))
                    End If

                    ' Writes the normalized date under the same txtSeqNumberLastResetDay name that
                    ' was used earlier with empty Text.
                    tmp.CreateThread("txtSeqNumberLastResetDay").AddData(resetDay, "Text")
                End If

                If usingSeqNoShare Then
                    '連番共有ファイルが設定されている場合
                    '連番共有ファイルに番号と最終リセット日を記録する
                    sharedSeqNumbers = New TreeDBClass(seqNoShare, 65536)
                    ModuleMain.gSeqNoShareSettings.Add(sharedSeqNumbers)
                    sharedSeqNumbers.BeginTransaction()
                    Dim tmpSeqNumber As TreeDBClass = sharedSeqNumbers.CreateThread("連番").CreateThread(seqNoName)
                    tmpSeqNumber.AddData(classDefault, "番号")
                    tmpSeqNumber.AddData(resetDay, "最終リセット日")
                    sharedSeqNumbers.Commit()
                End If


                tmp = Nothing

                ' Commits the new setting only after every validation and the optional shared-file
                ' write have succeeded.
                sequenceSettings.Commit()

                Me.mMacroClass.Msg.MessageOut(String.Format("連番設定「{0}」を作成しました。", seqNoName), "正常", "")
            Catch ex As Exception
                ' Both stores are rolled back. An AppException is passed on unchanged, while any
                ' other exception is wrapped with the macro name and its message.
                sequenceSettings.Rollback()
                sharedSeqNumbers?.Rollback()
                If ex.GetType() Is GetType(AppException) Then
                    Throw ex
                End If
                Throw New AppException(String.Format("{0}マクロでエラーが発生しました。 {1}", Me.mMacroName, ex.Message))
            End Try
            ret = "True"
        End If
        Return ret
    End Function
End Class
