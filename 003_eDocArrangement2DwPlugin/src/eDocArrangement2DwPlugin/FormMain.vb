' Shows a dialog where the user picks batch settings to run, and appends each chosen setting's
' value to gExecuteSettings. On load it reads this plugin's saved options in gConfigPlugin to
' choose between a checked list and a plain list. It fills both lists from the batch list in
' gConfig, keeping only previously checked entries, and then restores the saved control state.
' Execute collects the choices, saves the form state inside a transaction and closes with OK.
' Cancel closes with Cancel and adds nothing.
Imports eDocArrangement2Lib

Namespace eDocArrangement2DwPlugin
Public Class FormMain

#Region "メンバー変数"
  Private WithEvents mCtrl As CtrlSaveLoadForTreeDBClass
  Private WithEvents mMsg As MessageControlClass
#End Region

#Region "コンストラクタ"
  Public Sub New()

    ' この呼び出しはデザイナーで必要です。
    InitializeComponent()

    ' InitializeComponent() 呼び出しの後で初期化を追加します。

  End Sub
#End Region

#Region "フォームイベント"
#Region "フォームロードイベント"
  Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      ' メッセージコントロールを初期化する
      mMsg = New MessageControlClass
      With mMsg
        ' 基準フォームを指定する
        .Form = Me
        ' メッセージボックスのデフォルト値を作成し、基準フォームを指定する
        Dim msg As New MsgboxMessage("eDocStamper2", MessageBoxButtons.OK, MessageBoxIcon.Error, Me)
        ' "Err"分岐の"MsgBox1"キーに登録する
        .RegisterObject("Err", "MsgBox1", msg)
      End With
      ' セーブロードコントロールを作成する
      mCtrl = New CtrlSaveLoadForTreeDBClass(Me)

      '--------------------------------------------------------------------------------
      '最後に選択されているオプションを取得し、リストの表示を操作

      With gConfigPlugin
        ' The layout switch runs only when this plugin's config thread exists; otherwise both
        ' lists keep their designer settings.
        If .Exists("PluginConfigForm_" & gPluginID) Then
          With .Thread("PluginConfigForm_" & gPluginID)
            ' Values are compared with the string "True", so any other stored text counts as
            ' unchecked.
            If .Thread("rdoExecType1").DataValue("Checked") = "True" Then
              If .Thread("chkMultiSelect").DataValue("Checked") = "True" Then
                Me.chkListSettingList.Visible = True
                Me.chkListSettingList.Dock = DockStyle.Fill
                Me.lstSettingList.Visible = False
              Else
                Me.lstSettingList.Visible = True
                Me.lstSettingList.Dock = DockStyle.Fill
                Me.chkListSettingList.Visible = False
                ' The select-all and release-all buttons only act on the checked list, so they are
                ' hidden when the plain list is shown.
                Me.btnAllRelease.Visible = False
                Me.btnAllSelect.Visible = False
              End If
            ElseIf .Thread("rdoExecType2").DataValue("Checked") = "True" Then
            End If
          End With
        End If
      End With

      ' Both lists get the same items so that whichever one is visible works. SelectedIndex is set
      ' only when items exist, because index 0 is out of range on an empty list.
      Dim List As New ListBoxClass(chkListSettingList)
      Dim settingList As List(Of KeyValuePair(Of String, String)) = GetProcList()
      With List
        For Each item As KeyValuePair(Of String, String) In settingList
          .AddItem(item.Key, item.Value)
        Next
        If settingList.Count > 0 Then
          .BindData()
          chkListSettingList.SelectedIndex = 0
        End If
      End With


      Dim List2 As New ListBoxClass(lstSettingList)
      With List2
        For Each item As KeyValuePair(Of String, String) In settingList
          .AddItem(item.Key, item.Value)
        Next
        If settingList.Count > 0 Then
          .BindData()
          lstSettingList.SelectedIndex = 0
        End If
      End With

      ' Saved control state is applied last, after the lists are filled, so restored values land
      ' on populated controls.
      LoadFormSetting()
    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub
#End Region

#Region "フォームの設定を読み込みする"
  ''' <summary>
  ''' アプリケーション構成に最後に保存したフォームの設定を読み込む
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub LoadFormSetting()
    Dim ctrl As New CtrlSaveLoadForTreeDBClass(Me)
    ' Name is fixed before it is registered in the group, so the load and save keys match.
    ' SaveFormSetting reuses the same Name.
    Name = "FormMain"
    With ctrl
      .Group("PluginMainForm_" & gPluginID).AddControlName(Name)

      '"PluginMainForm_"のセーブ名にフォームの状態を読み込む（キー名と一致のみ）
      .Load(gConfigPlugin, "PluginMainForm_" & gPluginID, Me.Controls)
    End With
  End Sub
#End Region

#Region "フォームの設定を保存する"
  ''' <summary>
  ''' フォームの設定を保存する
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SaveFormSetting()
    Dim ctrl As New CtrlSaveLoadForTreeDBClass(Me)
    With ctrl
      .Group("PluginMainForm_" & gPluginID).AddControlName(Name)
      ' If Save throws, Commit is skipped and the exception reaches the handler in
      ' btnExecute_Click.
      gConfigPlugin.BeginTransaction()
      '"PluginMainForm_"のセーブ名にフォームの状態を保存する（キー名と一致のみ）
      .Save(gConfigPlugin, "PluginMainForm_" & gPluginID, Me.Controls)
      gConfigPlugin.Commit()
    End With
  End Sub
#End Region

#End Region

  ''' <summary>
  ''' 設定名と設定UUIDのKeyValuePairのリストを取得する
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function GetProcList() As List(Of KeyValuePair(Of String, String))
    Dim List As New List(Of KeyValuePair(Of String, String))

    ' A missing config or batch list path yields an empty list, so both lists stay empty and
    ' nothing is preselected.
    If gConfig Is Nothing = True OrElse gConfig.ExistsOfPath("\Home\BatchList\") = False Then
      'バッチリスト設定が存在しない場合は何かおかしいので処理なし
      Return List
    Else
      '紐付ける
      GetProcListSub(gConfig.Thread("Home").Thread("BatchList"), List)

      '前回開いた時の"Checked"がTrueの設定のみを出力する
      With gConfigPlugin
        If .Exists("PluginConfigForm_" & gPluginID) Then
          With .Thread("PluginConfigForm_" & gPluginID)
            With .Thread("lstSettingList").Thread("Checked")
              ' This collects the keys whose stored Checked value is "True". If none are, the
              ' filter is skipped and every batch setting is kept. For example, with A, B and C
              ' where only B is checked, the result is [B].
              Dim newList As New Dictionary(Of String, Boolean)

              For Each key In .Keys
                If .DataValue(key) = "True" Then
                  newList(key) = True
                End If
              Next

              If newList.Count > 0 Then
                ' Walking backwards lets RemoveAt run without shifting the indexes of items not
                ' yet visited.
                For i As Integer = List.Count - 1 To 0 Step -1
                  If newList.ContainsKey(List(i).Key) = False Then
                    List.RemoveAt(i)
                  End If
                Next
              End If
            End With
          End With
        End If
      End With
    End If
    Return List
  End Function

  ''' <summary>
  ''' 実行ボタンをクリックする動作
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnExecute_Click(sender As Object, e As EventArgs) Handles btnExecute.Click
    Try
      ' The visible list decides the source: checked items of the checked list, or selected items
      ' of the plain list. Each pair's Value is appended, not its Key.
      If chkListSettingList.Visible = True Then
        For Each item As KeyValuePair(Of String, String) In chkListSettingList.CheckedItems()
          gExecuteSettings.Add(item.Value)
        Next
      Else
        For Each item As KeyValuePair(Of String, String) In lstSettingList.SelectedItems
          gExecuteSettings.Add(item.Value)
        Next
      End If

      'フォームの設定を保存する
      SaveFormSetting()

      ' The caller reads DialogResult OK as the signal to run the collected settings.
      DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    Try
      DialogResult = Windows.Forms.DialogResult.Cancel
      Me.Close()
    Catch ex As Exception
      ErrorMessage(ex)
    End Try
  End Sub

  Private Sub btnAllSelect_Click(sender As Object, e As EventArgs) Handles btnAllSelect.Click
    With Me.chkListSettingList
      ' Every item is set, whatever its current state; the release handler below mirrors this with
      ' False.
      For i As Integer = 0 To .Items.Count - 1
        .SetItemChecked(i, True)
      Next
    End With
  End Sub

  Private Sub btnAllRelease_Click(sender As Object, e As EventArgs) Handles btnAllRelease.Click
    With Me.chkListSettingList
      For i As Integer = 0 To .Items.Count - 1
        .SetItemChecked(i, False)
      Next
    End With
  End Sub
End Class
End Namespace
