Public Class FormAboutBox

    Private Sub FormAboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' 表示内容はアセンブリ情報から取得する（タイトルが無い場合はアセンブリ名）
            Dim title As String = If(My.Application.Info.Title <> "", My.Application.Info.Title, My.Application.Info.AssemblyName)
            Me.Text = title & " のバージョン情報"
            Me.picLogo.Image = My.Resources.AboutPic
            Me.lblProductName.Text = "eDocArrangement2 Scheduler"
            Me.lblVersion.Text = "バージョン " & My.Application.Info.Version.ToString()
            Me.lblCopyright.Text = My.Application.Info.Copyright
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub
End Class
