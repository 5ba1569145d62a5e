' Configuration dialog for the plugin. On load it fills a combo box and a list box from the batch
' entries under the Home\BatchList node of gConfig. It then restores the control states saved for
' the current plugin ID and makes the dependent panels' enabled state match them. OK saves the
' same named controls to gConfigPlugin, writes the alwaysExecutable flag to the per-plugin DLL
' settings and closes; Cancel closes without saving. Load and save must list the same control
' names so that each saved value finds its control again.
Imports eDocArrangement2Lib

Namespace eDocArrangement2DwPlugin
Public Class FormConfig

    ''' <summary>制御処理クラス</summary>
    Private WithEvents mCtrl As CtrlSaveLoadForTreeDBClass

    ''' <summary>共通メッセージ制御クラス</summary>
    Private WithEvents mMsg As MessageControlClass

    ''' <summary>
    ''' 画面ロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FormConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any exception during loading is reported through ErrorMessage, and the form stays open
        ' with whatever was filled before the failure.
        Try
            '共通メッセージ制御クラス初期化
            mMsg = New MessageControlClass
            With mMsg
                .Form = Me
                .RegisterObject("Err", "MsgBox1", New MsgboxMessage("eDocArrangement2", MessageBoxButtons.OK, MessageBoxIcon.Hand, Me))
            End With

            mCtrl = New CtrlSaveLoadForTreeDBClass(Me)

            ' ConboBox制御クラス初期化
            Dim ctrlComboBox As New ComboBoxClass(Me.cboSettingList)

            ' 処理マクロの情報を全て取得する
            Dim processList As List(Of KeyValuePair(Of String, String)) = GetProcList()

            ' コンボボックスへの表示データの追加
            For Each item In processList
                ' The combo box uses each entry's value both as its stored value and as its
                ' display text, while the list box below keeps key and value separate.
                ctrlComboBox.AddItem(item.Value, item.Value)
            Next

            ' コンボボックスへの選択値指定
            If processList.Count > 0 Then
                ' When there is at least one batch entry, the first entry is preselected; with
                ' none, the combo box has no selection.
                ctrlComboBox.BindData(processList(0).Key, ComboBoxClass.SelectType.selectedValue)
            End If

            ' コンボボックス制御クラスの破棄
            ctrlComboBox = Nothing

            ' ListBox制御クラス初期化
            Dim ctlList As New ListBoxClass(Me.lstSettingList)

            ' リストボックスへの表示データの追加
            For Each item In processList
                ' Both lists are filled before LoadFormSetting runs, so saved selections are
                ' restored into lists that already hold their items.
                ctlList.AddItem(item.Key, item.Value)
            Next

            ' 初期選択項目無し
            If processList.Count > 0 Then
                ' Binding Nothing leaves the list box without a selected item until the saved
                ' settings are restored.
                ctlList.BindData(Nothing)
            End If

            ' リスト制御クラスの破棄
            ctlList = Nothing

            ' 保存された情報を復元
            Call LoadFormSetting()

            ' The handlers are called directly because restoring the radio buttons may not raise
            ' CheckedChanged. This makes the setting panels match the restored state, and it works
            ' because the handlers ignore sender and e.
            rdoExecType1_CheckedChanged(Nothing, Nothing)
            rdoExecType2_CheckedChanged(Nothing, Nothing)

            ' The auto-close controls get the same treatment, since they depend on two restored
            ' check boxes.
            UpdateAutoCloseEnabled()

        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' OKボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' ダイアログ入力値の保存
            Call SaveFormSetting()

            ' The always-executable box is also stored as the string true or false under the
            ' plugin ID in the DLL settings, which are written out immediately.
            gConfigPluginDllSetting(gPluginID)("alwaysExecutable") = If(Me.chkAlwaysExecutable.Checked, "true", "false")
            gConfigPluginDllSetting.Save(Nothing, Nothing)

            ' OKを返却
            Me.DialogResult = DialogResult.OK
            ' If anything above throws, the error is shown and the dialog stays open without
            ' returning OK.
            Me.Close()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' キャンセルボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' 無処理で閉じる
            Me.DialogResult = DialogResult.Cancel
            ' Cancel skips SaveFormSetting, so none of the dialog's changes are written.
            Me.Close()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 処理マクロの情報を全て取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetProcList() As List(Of KeyValuePair(Of String, String))

        ' With no batch list, an empty list is returned rather than Nothing, so callers can loop
        ' and test Count directly.
        Dim processList As New List(Of KeyValuePair(Of String, String))

        ' バッチリストの存在チェック
        If Not gConfig.ExistsOfPath("\Home\BatchList\") Then
            ' バッチリスト（存在し無い場合は何もしない）
            Return processList
        End If

        ' 処理マクロ情報を格納
        Call GetProcListSub(gConfig.[Thread]("Home").[Thread]("BatchList"), processList)

        Return processList
    End Function

    ''' <summary>
    ''' 画面の保存情報を読み込み
    ''' </summary>
    Private Sub LoadFormSetting()
        Dim loader As New CtrlSaveLoadForTreeDBClass(Me)

        ' The form name is fixed before it is registered as a control name, so the form's own
        ' entry has the same key on every load and save.
        Me.Name = "FormConfig"

        'NOTE フォーム上のコントロールを取得し以下の方法で情報を取得する。
        Dim g As CtrlSaveLoadGroupClass = loader.Group("PluginConfigForm_" & gPluginID)

        g.AddControlName(Me.Name)
        g.AddControlName("rdoExecType1")
        g.AddControlName("rdoExecType2")
        g.AddControlName("lstSettingList")
        g.AddControlName("cboSettingList")
        g.AddControlName("chkNotShowResult")
        g.AddControlName("chkAutoCloseForm")
        g.AddControlName("txtAutoCloseFormTime")
        g.AddControlName("txtOptionString")
        g.AddControlName("chkMultiSelect")
        g.AddControlName("chkAlwaysExecutable")

        ' The key includes the plugin ID, so each plugin keeps its own saved dialog settings.
        loader.Load(gConfigPlugin, "PluginConfigForm_" & gPluginID, Me.Controls)

    End Sub

    ''' <summary>
    ''' 画面の入力情報を保存
    ''' </summary>
    Private Sub SaveFormSetting()
        Dim saver As New CtrlSaveLoadForTreeDBClass(Me)

        Dim g As CtrlSaveLoadGroupClass = saver.Group("PluginConfigForm_" & gPluginID)

        g.AddControlName(Me.Name)
        g.AddControlName("rdoExecType1")
        g.AddControlName("rdoExecType2")
        g.AddControlName("lstSettingList")
        g.AddControlName("cboSettingList")
        g.AddControlName("chkNotShowResult")
        g.AddControlName("chkAutoCloseForm")
        g.AddControlName("txtAutoCloseFormTime")
        g.AddControlName("txtOptionString")
        g.AddControlName("chkMultiSelect")
        g.AddControlName("chkAlwaysExecutable")

        'NOTE 設定画面は一つの画面に設定をまとめる用途のため、フォームが被らなくしてある。
        '     DBの保存先を変えずに複数の呼び出し元から画面を呼出、設定を行いたい場合は
        '     フォームIDを変えて実行する
        gConfigPlugin.BeginTransaction()
        ' The control states are written inside a transaction that is committed before the update
        ' date is written and the settings are copied to all users.
        saver.Save(gConfigPlugin, "PluginConfigForm_" & gPluginID, Me.Controls)
        gConfigPlugin.Commit()

        Call AppCommonClass.WriteUpdateDateAndCopyToAllUsers(gConfigPlugin, False)
    End Sub

    Private Sub rdoExecType1_CheckedChanged(sender As Object, e As EventArgs) Handles rdoExecType1.CheckedChanged
        Try
            ' The first execution type enables only PanelSetting1, and the second handler does the
            ' same for PanelSetting2.
            If Me.rdoExecType1.Checked Then
                Me.PanelSetting1.Enabled = True
            Else
                Me.PanelSetting1.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub rdoExecType2_CheckedChanged(sender As Object, e As EventArgs) Handles rdoExecType2.CheckedChanged
        Try
            If Me.rdoExecType2.Checked Then
                Me.PanelSetting2.Enabled = True
            Else
                Me.PanelSetting2.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both check boxes call the same update, so a change to either one recomputes both dependent
    ''' controls.
    ''' </summary>
    Private Sub chkAutoCloseForm_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoCloseForm.CheckedChanged
        Try
            UpdateAutoCloseEnabled()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkNotShowResult_CheckedChanged(sender As Object, e As EventArgs) Handles chkNotShowResult.CheckedChanged
        Try
            UpdateAutoCloseEnabled()
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With chkNotShowResult checked, the auto-close box and its time panel are both disabled. With
    ''' it unchecked and chkAutoCloseForm unchecked, only the box is enabled. With both set that way
    ''' and chkAutoCloseForm checked, both are enabled. Disabling the box does not clear its checked
    ''' state.
    ''' </summary>
    Private Sub UpdateAutoCloseEnabled()
        ' 「プラグイン実行時の処理結果を表示しない」チェック時は自動クローズ設定を無効
        Me.chkAutoCloseForm.Enabled = If(Me.chkNotShowResult.Checked, False, True)
        ' 「プラグイン実行時の処理結果を自動で閉じる」チェック時は自動クローズ時間を入力可能に
        Me.PanelAutoCloseFormSetting.Enabled = If(Me.chkNotShowResult.Checked OrElse Not Me.chkAutoCloseForm.Checked, False, True)
    End Sub
End Class
End Namespace
