' Asks before closing the configuration form unless the close was flagged as coming from the close
' button, then tidies up once it has closed. It saves the form settings, rolls back the settings
' objects, and clears the global form reference.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Private WithEvents chkRunIfFileExists As System.Windows.Forms.CheckBox

    Private WithEvents mTreeCtrl As TreeAndPanelContorlForTreeDBClass
    Private WithEvents mMsg As MessageControlClass

    ''' <summary>
    ''' Setting this to True lets FormClosing skip the confirmation; FormClosing resets it to False
    ''' on each close it lets through.
    ''' </summary>
    Private Property mClickedCloseButton() As Boolean
        Get
            Return _mClickedCloseButton
        End Get
        Set(ByVal value As Boolean)
            _mClickedCloseButton = value
        End Set
    End Property
#Region "フォームイベントハンドル"
    Private Sub FormConfig_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mClickedCloseButton = False Then     '×で閉じた場合は処理を継続するか確認 
            mMsg.MessageOut("設定画面を閉じます。" & Environment.NewLine & Environment.NewLine & _
                                "変更内容は保存されません。" & Environment.NewLine & _
                               Environment.NewLine & "よろしいですか？", "MsgBoxYesNo", "")
            ' Any answer other than Yes cancels the close and leaves the flag as it was.
            If mMsg.MessageBoxResult <> MsgBoxResult.Yes Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        mClickedCloseButton = False
    End Sub

    Private Sub FormConfig_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            SaveFormSetting()

            mSetting.Rollback()
            ' mSettingTool may be Nothing, so it is rolled back only when present.
            If Not mSettingTool Is Nothing Then mSettingTool.Rollback()
            Me.DialogResult = DialogResult.Cancel

            ' If any earlier step throws, this line is skipped and the exception goes to
            ' ErrorMessage.
            gFormConfig = Nothing
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
#End Region

End Class
