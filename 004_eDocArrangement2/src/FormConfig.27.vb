' Sets the defaults for the Xdw imaging settings and lets each DPI text box be edited only while
' its resolution combo asks for an explicit value. InitializeControlOnImagingXdwType fills the
' colour and DPI-type choices for the application-Xdw and image-Xdw targets through ComboBoxClass.
' The two SelectedIndexChanged handlers read the chosen key back through a new ComboBoxClass
' wrapper and enable or disable the matching text box and label.
Imports eDocArrangement2Lib

Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach to the two DPI-type combo boxes.
    ''' </summary>
    Friend WithEvents ImagingXdwLabel4 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwLabel3 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwPanel3 As System.Windows.Forms.Panel
    Friend WithEvents ImagingXdwPanel1 As System.Windows.Forms.Panel
    Friend WithEvents txtImagingXdwInputFile As System.Windows.Forms.TextBox
    Friend WithEvents ImagingXdwLabel2 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwPanel13 As System.Windows.Forms.Panel
    Friend WithEvents cboImagingXdwDpiTypeForImageXdw As System.Windows.Forms.ComboBox
    Friend WithEvents ImagingXdwLabel13 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwLabel12 As System.Windows.Forms.Label
    Friend WithEvents ImagingXdwPanel12 As System.Windows.Forms.Panel
    Friend WithEvents cboImagingXdwDpiTypeForAppXdw As System.Windows.Forms.ComboBox

    Private Sub InitializeControlOnImagingXdwType(vNode As TreeNode)

        txtImagingXdwInputFile.Text = "{%GET(FullPathFileName)}"

        Dim objCboImagingXdwColorForAppXdw As New ComboBoxClass(cboImagingXdwColorForAppXdw)
        ' Keys are the stored codes: 1 for colour, 0 for monochrome and 2 for high-quality
        ' monochrome. BindData selects by key, so CStr(1) preselects colour even though it is not
        ' the lowest code.
        objCboImagingXdwColorForAppXdw.AddItem(CStr(1), "カラー")
        objCboImagingXdwColorForAppXdw.AddItem(CStr(0), "白黒")
        objCboImagingXdwColorForAppXdw.AddItem(CStr(2), "白黒高画質")
        objCboImagingXdwColorForAppXdw.BindData(CStr(1), ComboBoxClass.SelectType.selectedValue)

        Dim objCboImagingXdwDpiTypeForAppXdw As New ComboBoxClass(cboImagingXdwDpiTypeForAppXdw)
        ' Key and display text are the same string, so the handlers' Key test against "指定する"
        ' matches what the user sees.
        objCboImagingXdwDpiTypeForAppXdw.AddItem("指定する", "指定する")
        objCboImagingXdwDpiTypeForAppXdw.AddItem("元の解像度", "元の解像度")
        objCboImagingXdwDpiTypeForAppXdw.BindData("指定する", ComboBoxClass.SelectType.selectedValue)

        txtImagingXdwDpiForAppXdw.Text = "300"

        Dim objCboImagingXdwColorForImageXdw As New ComboBoxClass(cboImagingXdwColorForImageXdw)
        objCboImagingXdwColorForImageXdw.AddItem(CStr(1), "カラー")
        objCboImagingXdwColorForImageXdw.AddItem(CStr(0), "白黒")
        objCboImagingXdwColorForImageXdw.AddItem(CStr(2), "白黒高画質")
        objCboImagingXdwColorForImageXdw.BindData(CStr(1), ComboBoxClass.SelectType.selectedValue)

        Dim objCboImagingXdwDpiTypeForImageXdw As New ComboBoxClass(cboImagingXdwDpiTypeForImageXdw)
        objCboImagingXdwDpiTypeForImageXdw.AddItem("指定する", "指定する")
        objCboImagingXdwDpiTypeForImageXdw.AddItem("元の解像度", "元の解像度")
        ' The image target defaults to the original resolution, unlike the application target. Its
        ' 300 below is kept for when the user switches to an explicit DPI.
        objCboImagingXdwDpiTypeForImageXdw.BindData("元の解像度", ComboBoxClass.SelectType.selectedValue)

        txtImagingXdwDpiForImageXdw.Text = "300"

    End Sub

    Private Sub cboImagingXdwDpiTypeForAppXdw_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
        cboImagingXdwDpiTypeForAppXdw.SelectedIndexChanged

        Try
            ' Any key other than "指定する", including "元の解像度", disables the DPI box and its label.
            ' Exceptions go to ErrorMessage so they do not escape the event.
            If New ComboBoxClass(cboImagingXdwDpiTypeForAppXdw).Key = "指定する" Then
                txtImagingXdwDpiForAppXdw.Enabled = True
                ImagingXdwLabel12.Enabled = True
            Else
                txtImagingXdwDpiForAppXdw.Enabled = False
                ImagingXdwLabel12.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

    Private Sub cboImagingXdwDpiTypeForImageXdw_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
        cboImagingXdwDpiTypeForImageXdw.SelectedIndexChanged

        Try
            ' Mirrors the application-Xdw handler for the image-Xdw DPI box and its label.
            If New ComboBoxClass(cboImagingXdwDpiTypeForImageXdw).Key = "指定する" Then
                txtImagingXdwDpiForImageXdw.Enabled = True
                ImagingXdwLabel13.Enabled = True
            Else
                txtImagingXdwDpiForImageXdw.Enabled = False
                ImagingXdwLabel13.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try

    End Sub

End Class
