''' <summary>
''' オーナーのフォームを指定して表示するメッセージボックス。
''' </summary>
Public Class MessageBoxEx

    Public Shared Function Show(ByVal owner As System.Windows.Forms.IWin32Window,
                                ByVal text As String,
                                ByVal caption As String,
                                ByVal buttons As System.Windows.Forms.MessageBoxButtons,
                                ByVal icon As System.Windows.Forms.MessageBoxIcon,
                                ByVal defaultButton As System.Windows.Forms.MessageBoxDefaultButton) As System.Windows.Forms.DialogResult
        Return System.Windows.Forms.MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
    End Function

End Class
