' Supports the settings form by expanding macros, converting yen signs to backslashes in a loaded
' settings tree, and syncing shared sequential-number files with the form. It also handles color
' picking and custom color combo entries, saving and restoring the form layout, and simple file
' and folder dialogs. LoadSeqNumberSetting must run before SaveSeqNumberShare. It fills
' mSeqNumberSettingPath and mSeqNumberDataWhenOpened with each shared file's path and its
' "number_lastreset" snapshot. UpdateSeqNumber compares the file against these before writing.
' mSequentialNoSaveMessageFlags is cleared at the start of each save run so that each warning kind
' appears at most once per run. ParseMacro depends on mSt and mParse working as a pair.
Imports System.IO
Imports System.ComponentModel
Imports eDocArrangement2Lib
Imports System.Text.RegularExpressions

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>文字列解析クラス</summary>
    Private mSt As StringTokenizerOfeDocArrangementClass
    ''' <summary>文字列解析クラス</summary>
    Private mParse As ParseOfeDocArrangementClass
    ''' <summary>設定画面用のマクロ（GET_GLOBAL_DATA等）</summary>
    Private mAppMacro As AppMacroInConfigClass


    ''' <summary>
    ''' Json文字の"¥"記号を"\"へ変換する関数（応急処置）
    ''' </summary>
    ''' <param name="aData"></param>
    ''' <remarks>20210205</remarks>
    Private Sub ReplaceUnicodeYenToBackSlash(aData As TreeDBClass)
        ' Walks every key of this node. String values that match one of the listed positions are
        ' rewritten in place, and child threads are recursed into, so one call on the root
        ' converts the whole tree.
        For Each CurrentKey As String In aData.Keys
            If aData.DataType(CurrentKey) = TreeDBClass.eDataType.StringData Then
                ' Any node whose Type is "TextBox" has its sibling Text value converted, whatever
                ' control it belongs to.
                If CurrentKey = "Type" AndAlso aData.DataValue(CurrentKey) = "TextBox" Then
                    aData.AddData(aData.DataValue("Text").Replace("¥", "\"), "Text")
                End If
                ' The list-view rules share one depth pattern. "Text" applies when this node is
                ' two levels below the named list view and the middle level is not "ColumnHeader".
                ' Sub-item keys such as "File" or "Value" apply three levels below it.
                If CurrentKey = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = NameOf(livArchiveTarget) AndAlso aData.Parent.Name <> "ColumnHeader" Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                If CurrentKey = "File" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livArchiveTarget) Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                If CurrentKey = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = NameOf(livOcrAreaRectsList) AndAlso aData.Parent.Name <> "ColumnHeader" Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                ' For the OCR area list, the Y, Height and Width values are converted at the
                ' sub-item depth, three levels down.
                If CurrentKey = "Y" OrElse CurrentKey = "Height" OrElse CurrentKey = "Width" Then
                    If aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livOcrAreaRectsList) Then
                        aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                    End If
                End If
                If CurrentKey = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = NameOf(livReadTextSkipList) AndAlso aData.Parent.Name <> "ColumnHeader" Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                ' Skip-list entries have both their item Text (above) and their sub-item "Value"
                ' converted.
                If CurrentKey = "Value" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livReadTextSkipList) Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                If CurrentKey = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = NameOf(livSearchFileFolderList) AndAlso aData.Parent.Name <> "ColumnHeader" Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                ' Both "File" and "FolderRegexp" sub-items of the search list are converted.
                If CurrentKey = "File" OrElse CurrentKey = "FolderRegexp" Then
                    If aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livSearchFileFolderList) Then
                        aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                    End If
                End If
                ' For the annotation list, only the sub-item "Value" is converted; no item Text
                ' rule exists for it.
                If CurrentKey = "Value" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livXdwGetAnnotationList) Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                If CurrentKey = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = NameOf(livGlobalDataList) AndAlso aData.Parent.Name <> "ColumnHeader" Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                ' Global and local data lists convert both the item Text and the sub-item "String"
                ' value.
                If CurrentKey = "String" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livGlobalDataList) Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                If CurrentKey = "Text" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Name = NameOf(livLocalDataList) AndAlso aData.Parent.Name <> "ColumnHeader" Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
                If CurrentKey = "String" AndAlso aData.Parent IsNot Nothing AndAlso aData.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent IsNot Nothing AndAlso aData.Parent.Parent.Parent.Name = NameOf(livLocalDataList) Then
                    aData.AddData(aData.DataValue(CurrentKey).Replace("¥", "\"), CurrentKey)
                End If
            ElseIf aData.DataType(CurrentKey) = TreeDBClass.eDataType.Thread Then
                'スレッドならその子もチェックする
                ReplaceUnicodeYenToBackSlash(aData.Thread(CurrentKey))
            End If
        Next
    End Sub


    ''' <summary>
    ''' 連番設定読み込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadSeqNumberSetting()
        '連番設定リストの読み込み処理
        Dim Tmp As TreeDBClass
        ' Both levels are checked first, so a settings tree without a sequential-number list
        ' simply loads nothing.
        If mSetting.Exists("Home") AndAlso mSetting.Thread("Home").Exists("SequentialNumberList") Then
            Dim lSeqSetting As TreeDBClass = mSetting.Thread("Home").Thread("SequentialNumberList")
            For Each lKey As String In lSeqSetting.Keys
                If lSeqSetting.DataType(lKey) = TreeDBClass.eDataType.Thread Then
                    Dim lChild As TreeDBClass = lSeqSetting.Thread(lKey)
                    ' Only children tagged "SequentialNumberType" are sequence settings. The
                    ' setting's name is the Text of that tagged child, reached through Parent.
                    If lChild.Exists("Tag") AndAlso lChild.DataValue("Tag") = "SequentialNumberType" Then
                        Dim lSeqespt As TreeDBClass = lChild.Thread("SequentialNumberType")
                        Dim lSettingName As String = lSeqespt.Parent.DataValue("Text")
                        ' The check state is stored as the string "True". Settings that are not
                        ' shared never touch a file here.
                        If lSeqespt.Thread("chkSeqNumberShare").DataValue("Checked") = "True" Then
                            Dim lFullPath As String = ""
                            Dim lDirectory As String = ""
                            Dim lSuccess As Boolean = True
                            ' If macro expansion or path parsing throws, this setting is skipped
                            ' silently at load time. SaveSeqNumberShare throws for the same
                            ' condition.
                            Try
                                lFullPath = ParseMacro(lSeqespt.Thread("txtSeqNumberShareFilePath").DataValue("Text"))
                                lDirectory = System.IO.Path.GetDirectoryName(lFullPath)
                            Catch ex As Exception
                                lSuccess = False
                            End Try
                            If lSuccess = True Then
                                ' The folder is created so the file can be opened at a path that
                                ' does not exist yet.
                                If System.IO.Directory.Exists(lDirectory) = False Then
                                    System.IO.Directory.CreateDirectory(lDirectory)
                                End If
                                Tmp = New TreeDBClass(lFullPath, 65536)
                                ' Records which file was read at open time. UpdateSeqNumber later
                                ' writes only if the same path is still configured.
                                mSeqNumberSettingPath.Add(lSettingName, lFullPath)
                                Try
                                    ' The read runs inside a transaction that is always rolled
                                    ' back, never committed, so any node that CreateThread adds
                                    ' while reading is not kept in the file.
                                    Tmp.BeginTransaction()
                                    '連番番号が無い場合は1に補正
                                    Dim lTmpChild As TreeDBClass = Tmp.CreateThread("連番").CreateThread(lSettingName)
                                    Dim lSeqNumber As String = lTmpChild.DataValue("番号")
                                    Dim lLastTime As String = lTmpChild.DataValue("最終リセット日")
                                    ' A file with no number yet shows 1 in the form.
                                    If lSeqNumber = "" Then
                                        lSeqNumber = "1"
                                    End If
                                    Tmp.Rollback()
                                    ' Snapshot for the concurrency check. For example, number "15"
                                    ' with an empty reset day stores "15_". If the file reads
                                    ' "16_" at save time, the write is refused.
                                    mSeqNumberDataWhenOpened.Add(lSettingName, lSeqNumber & "_" & lLastTime)
                                    ' Copies the file's values into the settings tree so the text
                                    ' boxes show the shared values, not locally stored ones.
                                    lSeqespt.Thread("txtSeqNumber").AddData(lSeqNumber, "Text")
                                    lSeqespt.Thread("txtSeqNumberLastResetDay").AddData(lLastTime, "Text")
                                Catch ex As Exception
                                    Tmp.Rollback()
                                    Throw ex
                                Finally
                                    ' Disconnect in Finally releases the file whether the read
                                    ' succeeded or threw.
                                    Tmp.Disconnect()
                                End Try
                            End If
                        End If
                        lSeqespt = Nothing
                    End If
                    lChild = Nothing
                End If
            Next
            lSeqSetting = Nothing

        End If
    End Sub

    ''' <summary>
    ''' 連番設定の保存処理(連番共有設定時)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveSeqNumberShare()
        Dim LoadSetting As TreeDBClass
        Dim lSeqSetting As TreeDBClass
        ' Reset once per save run, so the "a" and "b" warnings are each shown at most once,
        ' however many settings hit them.
        mSequentialNoSaveMessageFlags.Clear()
        ' Unlike LoadSeqNumberSetting, this method does not check first that Home and
        ' SequentialNumberList exist.
        lSeqSetting = mSetting.Thread("Home").Thread("SequentialNumberList")
        For Each lKey As String In lSeqSetting.Keys
            If lSeqSetting.DataType(lKey) = TreeDBClass.eDataType.Thread Then
                Dim lChild As TreeDBClass = lSeqSetting.Thread(lKey)
                If lChild.Exists("Tag") Then
                    If lChild.DataValue("Tag") = "SequentialNumberType" Then
                        '連番設定のとき
                        Dim lSeqespt As TreeDBClass = lChild.Thread("SequentialNumberType")
                        Dim lSettingName As String = lSeqespt.Parent.DataValue("Text")
                        If lSeqespt.Thread("chkSeqNumberShare").DataValue("Checked") = "True" Then
                            Dim lFullPath As String = ""
                            Dim lDirectory As String = ""
                            Try
                                lFullPath = ParseMacro(lSeqespt.Thread("txtSeqNumberShareFilePath").DataValue("Text"))
                                lDirectory = System.IO.Path.GetDirectoryName(lFullPath)
                            Catch ex As Exception
                                ' Selects the failing setting in the tree before throwing, so the
                                ' user sees which entry has the bad path. lDirectory in the
                                ' message is whatever was computed before the failure.
                                TreeView1.SelectedNode = mTreeCtrl.GetNode(lSeqespt.Parent.GetPathOfKey)
                                Throw New Exception("連番設定(" & lSettingName & ")の連番共有で指定されたフォルダが見つかりません。Path=""" & lDirectory & """")
                            End Try
                            If System.IO.Directory.Exists(lDirectory) = False Then
                                System.IO.Directory.CreateDirectory(lDirectory)
                            End If
                            ' Opens a new connection for each shared setting. UpdateSeqNumber
                            ' disconnects it in its Finally block.
                            LoadSetting = New TreeDBClass(lFullPath, 65536)
                            ' lSeqespt.Parent.Thread("SequentialNumberType") resolves back to
                            ' lSeqespt itself.
                            UpdateSeqNumber(lSeqespt.Parent.Thread("SequentialNumberType"), LoadSetting, lSettingName, lFullPath)
                        End If
                        lSeqespt = Nothing
                    End If
                End If
                lChild = Nothing
            End If
        Next
        lSeqSetting = Nothing
    End Sub
    
    ''' <summary>
    ''' 連番保存処理
    ''' </summary>
    ''' <param name="aCurrentThread"></param>
    ''' <param name="aSeqNumberSetting"></param>
    ''' <param name="aSettingName"></param>
    ''' <param name="aFullPath"></param>
    ''' <remarks></remarks>
    Private Sub UpdateSeqNumber(ByVal aCurrentThread As TreeDBClass, ByVal aSeqNumberSetting As TreeDBClass, ByVal aSettingName As String, ByVal aFullPath As String)
        With aCurrentThread
            Try
                ' Reading and writing happen in one transaction, so the conflict check and the
                ' write see the same file state.
                aSeqNumberSetting.BeginTransaction()
                Dim lTmpChild As TreeDBClass = aSeqNumberSetting.CreateThread("連番").CreateThread(aSettingName)
                Dim lSeqNumber As String = lTmpChild.DataValue("番号")
                Dim lLastTime As String = lTmpChild.DataValue("最終リセット日")
                ' The conflict checks run only when the file already holds a number. An empty
                ' number means a new or unused file, which is written directly.
                If lSeqNumber <> "" Then
                    ' A setting whose file was not read at load time, such as one switched to
                    ' sharing afterwards, gets warning "b" and is not written.
                    If mSeqNumberSettingPath.ContainsKey(aSettingName) Then
                        ' The path is the same as at load time, so the number and reset day are
                        ' compared with the snapshot taken then.
                        If mSeqNumberSettingPath(aSettingName) = aFullPath Then
                            '同じファイル(パス)が指定されている場合は同時操作のチェック
                            If mSeqNumberDataWhenOpened(aSettingName) <> lSeqNumber & "_" & lLastTime Then
                                '開いた後に他のプロセスより連番が更新されていた場合は書き込みなし
                                Dim lErrCode As String = "a"
                                ' Code "a" means another process changed the file after the form
                                ' opened. The message is suppressed if it was already shown in
                                ' this save run.
                                If Not mSequentialNoSaveMessageFlags.ContainsKey(lErrCode) Then
                                    mMsg.MessageOut("設定画面を開いてから、他のプロセスによって連番共有ファイルが更新されました。" & System.Environment.NewLine & System.Environment.NewLine & "連番共有ファイルの更新は行いません。再度、設定画面を開いて確認してください。", "Warning", "")
                                    mSequentialNoSaveMessageFlags.Add(lErrCode, True)
                                End If
                                ' Leaving here skips Commit, so nothing is written. Finally still
                                ' disconnects the file.
                                Exit Sub
                            End If
                        Else
                            '異なるファイル(パス)を指定している場合、メッセージを表示して既存のファイルは更新しない
                            Dim lErrCode As String = "b"
                            ' Code "b" means the configured path now points at a different file
                            ' that already holds a number, so that file is left untouched.
                            If Not mSequentialNoSaveMessageFlags.ContainsKey(lErrCode) Then
                                mMsg.MessageOut("連番共有ファイルに既存のファイルが新しく指定されました。" & System.Environment.NewLine & System.Environment.NewLine & "連番共有ファイルの更新は行いません。再度、設定画面を開いて確認してください。", "Warning", "")
                                mSequentialNoSaveMessageFlags.Add(lErrCode, True)
                            End If
                            Exit Sub
                        End If
                    Else
                        '同じファイル(パス)が存在しない場合、メッセージを表示して既存のファイルは更新しない
                        Dim lErrCode As String = "b"
                        ' Same handling as the different-path case: code "b", shown once, no
                        ' write.
                        If Not mSequentialNoSaveMessageFlags.ContainsKey(lErrCode) Then
                            mMsg.MessageOut("連番共有ファイルに既存のファイルが新しく指定されました。" & System.Environment.NewLine & System.Environment.NewLine & "連番共有ファイルの更新は行いません。再度、設定画面を開いて確認してください。", "Warning", "")
                            mSequentialNoSaveMessageFlags.Add(lErrCode, True)
                        End If
                        Exit Sub
                    End If
                End If

                ' The values written come from the form's settings tree, which means from what the
                ' text boxes hold, not from the file.
                lSeqNumber = .Thread("txtSeqNumber").DataValue("Text")
                lLastTime = .Thread("txtSeqNumberLastResetDay").DataValue("Text")
                ' CreateThread returns the existing node for this setting or creates one, so a
                ' first-time save also works.
                Dim lChild As TreeDBClass = aSeqNumberSetting.CreateThread("連番").CreateThread(aSettingName)
                lChild.AddData(lSeqNumber, "番号")
                lChild.AddData(lLastTime, "最終リセット日")
                ' The write is kept only here. Any exception before this point lands in the Catch
                ' and is rolled back.
                aSeqNumberSetting.Commit()
            Catch ex As Exception
                ' Discards a partial write and rethrows, so SaveSeqNumberShare and its caller see
                ' the failure.
                aSeqNumberSetting.Rollback()
                Throw ex
            Finally
                ' Runs on every exit, including the early Exit Sub paths.
                aSeqNumberSetting.Disconnect()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' [Cancel]ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント内容</param>
    ''' <remarks></remarks>
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Try
            ' Set before Close so the flag is already true while the form closes.
            mClickedCloseButton = True
            ' Callers that showed the form modally receive Cancel.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            'Cancelを行った場合は即切断
            mSetting.Rollback()
            If mSettingTool IsNot Nothing Then
                mSettingTool.Rollback()
            End If
        Catch ex As Exception
            ' Errors are reported to the user rather than propagated out of the event handler.
            ModuleMain.ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ファイル選択処理
    ''' </summary>
    ''' <param name="vDialog">OpenFileDialog</param>
    ''' <returns>選択されたファイル名</returns>
    ''' <remarks></remarks>
    Private Function OpenFile(ByVal vDialog As OpenFileDialog) As String
        Dim lDialog As New System.Windows.Forms.OpenFileDialog
        ' Configures and shows the dialog passed in, so any filter or initial folder the caller
        ' set is kept. Cancel returns "", which callers must test for.
        With vDialog
            .Title = "開くファイルを選択してください"
            .RestoreDirectory = True
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Return .FileName
            End If
            Return ""
        End With
    End Function

    ''' <summary>
    ''' ファイル選択処理
    ''' </summary>
    ''' <param name="vDialog">SaveFileDialog</param>
    ''' <returns>選択されたファイル名</returns>
    ''' <remarks></remarks>
    Private Function SaveFile(ByVal vDialog As System.Windows.Forms.SaveFileDialog) As String
        Dim lDialog As New System.Windows.Forms.OpenFileDialog
        ' Same pattern as OpenFile, for the save dialog passed in. Cancel yields "".
        With vDialog
            .Title = "出力するファイルを指定してください"
            .RestoreDirectory = True
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Return .FileName
            End If
            Return ""
        End With
    End Function

    ''' <summary>
    ''' カスタムカラー情報を取得する
    ''' </summary>
    ''' <param name="aColor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCustomColor(aColor As Color) As KeyValuePair(Of String, String)
        'カスタムカラーを生成する
        Dim lColor As String = "&h" & aColor.B.ToString("X2") & aColor.G.ToString("X2") & aColor.R.ToString("X2")
        ' Builds a VB hex literal in B,G,R order, which CInt parses into an integer. Pure red
        ' (R=255,G=0,B=0) gives "&h0000FF", which becomes 255. That integer, as a string, is the
        ' key paired with the label "カスタム".
        Return New KeyValuePair(Of String, String)(CInt(lColor), "カスタム")
    End Function

    ''' <summary>
    ''' カラーダイアログを表示するし結果を返す
    ''' </summary>
    ''' <param name="aPanel">前回表示したカラー取得のために使用するパネル</param>
    ''' <returns>選択した色</returns>
    Private Function DispColorDialog(aPanel As Panel) As Color
        ' ParentForm is set to this form before the dialog is shown.
        Dim dlg As New eDocArrangement2Lib.ColorDialogEx
        dlg.ParentForm = Me
        With dlg
            ' The dialog opens on the panel's current color.
            .Color = aPanel.BackColor
            .AllowFullOpen = True
            .SolidColorOnly = False
            .FullOpen = True
            ' An upper bound of 16 gives 17 slots. Slots with no saved color stay 0.
            Dim lCustomColors As Integer() = New Integer(16) {}
            ' Saved custom colors are read from the CustomColors thread in key order and applied
            ' only if that thread exists.
            If eDocArrangement2Lib.ModuleMain.gConfigInfo.Exists("CustomColors") Then
                With eDocArrangement2Lib.ModuleMain.gConfigInfo.Thread("CustomColors")
                    Dim index As Integer = 0
                    For Each lKey As String In .Keys
                        lCustomColors(index) = .DataValue(lKey)
                        index += 1
                    Next
                End With
                .CustomColors = lCustomColors
            End If

            ' Only OK updates the panel. The method still returns dlg.Color afterwards.
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then aPanel.BackColor = .Color
        End With
        'カスタムカラーを残す
        eDocArrangement2Lib.ModuleMain.gConfigInfo.CreateThread("CustomColors").Clear()
        Dim i As Integer
        i = 0
        For Each Color As Integer In dlg.CustomColors
            eDocArrangement2Lib.ModuleMain.gConfigInfo.Thread("CustomColors").AddData(Color.ToString, "")
            i = i + 1
        Next
        Return dlg.Color
    End Function

    ''' <summary>
    ''' 色パネル選択時の処理
    ''' </summary>
    ''' <param name="aPanel">前回表示したカラーに使用するパネル</param>
    ''' <param name="aComboBox">選択した結果を反映するコンボボックス</param>
    Private Sub ColorPanel_MouseClick(aPanel As Panel, aComboBox As ComboBox)
        ' Shows the color dialog, then maps the result onto the combo box: a standard annotation
        ' color by name, anything else through the trailing custom entry.
        Dim lColor As Color = DispColorDialog(aPanel)
        Dim lPropertyAttributeColor As New BelvoRo.DocuWorksAnnotationAttribute.PropertyAttributeColor(lColor)
        ' IsDefined means the color is one of PropertyAttributeColor's predefined colors, so its
        ' Japanese name (Ja) can be selected directly.
        If lPropertyAttributeColor.IsDefined Then
            'DocuWorks標準色の色
            aComboBox.Text = lPropertyAttributeColor.Ja
        Else
            'カスタムカラーの色
            Dim Custom As BindingList(Of KeyValuePair(Of String, String)) = aComboBox.DataSource
            ' Assumes the DataSource is a BindingList of pairs whose last item is the custom slot
            ' added by SetColorComboBoxCustom. That slot is replaced with the new color value,
            ' then selected by its label.
            Custom.RemoveAt(Custom.Count - 1)
            Custom.Add(New KeyValuePair(Of String, String)(lPropertyAttributeColor.Value, "カスタム"))
            aComboBox.Text = "カスタム"
        End If
    End Sub

    ''' <summary>
    ''' Appends the trailing "カスタム" entry that ColorPanel_MouseClick later replaces. The entry's key
    ''' is the saved custom color, or "-1" as a placeholder.
    ''' </summary>
    Private Sub SetColorComboBoxCustom(aComboBox As eDocArrangement2Lib.ComboBoxClass, aCurrnetPath As TreeDBClass, aPath As String)
        With aComboBox
            Dim ColorSelectedIndex As Integer
            ' If the saved SelectedValue is missing, the placeholder "-1" is used.
            If aCurrnetPath.ExistsOfPath(aPath) Then
                ' The stored SelectedValue string is converted implicitly to Integer, so a
                ' non-numeric value throws here.
                ColorSelectedIndex = aCurrnetPath.ThreadOfPath(aPath).DataValue("SelectedValue")

                Dim lColor As New BelvoRo.DocuWorksAnnotationAttribute.PropertyAttributeColor(ColorSelectedIndex)
                ' A saved value that is a predefined color is already in the list, so the custom
                ' slot stays a "-1" placeholder.
                If lColor.IsDefined Then
                    'DocuWorks標準色の色
                    .AddItem("-1", "カスタム")
                    Exit Sub
                End If
                ' A saved non-standard color becomes the custom entry's key, so it can be
                ' reselected when settings are bound.
                .AddItem(ColorSelectedIndex, "カスタム")
            Else
                .AddItem("-1", "カスタム")
            End If
        End With
    End Sub

    ''' <summary>
    ''' フォーム情報読み込み処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadFormSetting()
        ' The form and SplitContainer1 are the only controls registered in the "ConfigForm" group.
        Dim lCtrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)
        '読込
        Me.Name = "FormConfig"
        With lCtrlSaveLoad.Group("ConfigForm")
            .AddControlName(Me.Name)
            .AddControlName(SplitContainer1.Name)
        End With
        ' Restores the registered controls from gConfigInfo under "ConfigForm".
        lCtrlSaveLoad.Load(eDocArrangement2Lib.ModuleMain.gConfigInfo, "ConfigForm", Me.Controls)
    End Sub

    ''' <summary>
    ''' フォーム情報保存処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveFormSetting()
        ' Must register the same control names as LoadFormSetting, or the saved and loaded keys
        ' will not match.
        Dim lCtrlSaveLoad As New CtrlSaveLoadForTreeDBClass(Me)

        '保存
        With lCtrlSaveLoad.Group("ConfigForm")
            .AddControlName(Me.Name)
            .AddControlName(SplitContainer1.Name)
        End With

        ' The save is wrapped in a transaction on gConfigInfo, and the layout is kept only when
        ' Commit runs.
        eDocArrangement2Lib.ModuleMain.gConfigInfo.BeginTransaction()
        lCtrlSaveLoad.Save(eDocArrangement2Lib.ModuleMain.gConfigInfo, "ConfigForm", Me.Controls)
        eDocArrangement2Lib.ModuleMain.gConfigInfo.Commit()
    End Sub

    Private Sub SelectFolder(ByVal vTextBox As TextBox)
        'フォルダの検索ダイアログを使ってフォルダを取得する。

        Dim dlg As New System.Windows.Forms.FolderBrowserDialog
        dlg.Description = "フォルダを指定してください。"
        ' Browsing starts at the Desktop, and the user may create a new folder.
        dlg.RootFolder = System.Environment.SpecialFolder.Desktop
        dlg.ShowNewFolderButton = True
        ' On Cancel the text box keeps its current value.
        If dlg.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        vTextBox.Text = dlg.SelectedPath
    End Sub

    ''' <summary>
    ''' DocuWorksカラー定義文字列(00bbrr)をWindows色表現文字列(rrggbb)に変換する
    ''' </summary>
    ''' <param name="aDwColorString">DocuWorksカラー定義文字列</param>
    ''' <returns>Windows色表現文字列</returns>
    Private Function ConvertDocuWorksColorStringToWindowsColorString(aDwColorString As String) As String
        ' Swaps the first and third two-character pairs and keeps the middle pair. "0000FF"
        ' becomes "FF0000". Input shorter than six characters makes Substring throw, and
        ' characters after the sixth are dropped.
        Dim s As String = aDwColorString.Substring(4, 2)
        s &= aDwColorString.Substring(2, 2)
        s &= aDwColorString.Substring(0, 2)
        Return s
    End Function

    ''' <summary>
    ''' すべてのメニューの有効、無効を設定する
    ''' </summary>
    ''' <param name="aMenuSender">メニュー</param>
    ''' <param name="aEnabled">状態</param>
    ''' <remarks></remarks>
    Private Sub MenuEnabled(ByVal aMenuSender As Object, ByVal aEnabled As Boolean)
        ' Nothing is ignored. Any sender that is not a ToolStripMenuItem throws
        ' InvalidCastException at the CType.
        If aMenuSender IsNot Nothing Then
            CType(aMenuSender, ToolStripMenuItem).Enabled = aEnabled
        End If
    End Sub

    ''' <summary>
    ''' パース処理
    ''' </summary>
    ''' <param name="vText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParseMacro(ByVal vText As String) As String
        Try
            ' The tokenizer is cleared before the new text is set, so nothing from an earlier call
            ' remains. mParse.Entry takes no argument and works from the text just placed in mSt.
            mSt.Clear()
            mSt.Text = vText
            Return mParse.Entry()
        Catch ex As AppException
            Throw ex
        Catch ex As Exception
            ' Any other error is shown to the user and "" is returned, so callers receive an empty
            ' string rather than an exception.
            ModuleMain.ErrorMessage(ex)
            Return ""
        End Try
    End Function

#Region "プロパティー"

#End Region

End Class
