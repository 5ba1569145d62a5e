' Event handlers that keep the conversion settings page consistent by switching dependent controls
' on or off whenever a combo box selection or checkbox changes. The only state they share is the
' Enabled flag of those controls, so each handler only ever sets flags and never changes a
' control's value. The size-pattern handler calls the size-file checkbox handler directly, which
' makes the checkbox handler the one place that decides the size textbox and label state. Every
' handler wraps its body in Try and passes any exception to ErrorMessage, so a failure while
' toggling controls is reported instead of escaping the UI event.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below bind these controls to their handler
    ''' methods.
    ''' </summary>
    Friend WithEvents PanelConvertXdw As Panel
    Friend WithEvents chkConvertXdwAutoRotation As CheckBox
    Friend WithEvents ConvertXdwGroupBox6 As GroupBox
    Friend WithEvents ConvertXdwGroupBox9 As GroupBox
    Friend WithEvents txtConvertXdwSizeFile As TextBox
    Friend WithEvents lblConvertXdwSizeFile As Label
    Friend WithEvents chkConvertXdwSizeFile As CheckBox
    Friend WithEvents ConvertXdwPanel30 As Panel
    Friend WithEvents cboConvertXdwSizeSelect As ComboBox
    Friend WithEvents lblConvertXdwSizeSelect As Label
    Friend WithEvents cboConvertXdwSizePattern As ComboBox
    Friend WithEvents ConvertXdwPanel29 As Panel
    Friend WithEvents cboConvertXdwCompress As ComboBox
    Friend WithEvents ConvertXdwLabel35 As Label
    Friend WithEvents ConvertXdwPanel12 As Panel
    Friend WithEvents cboConvertXdwOverlap As ComboBox
    Friend WithEvents ConvertXdwLabel11 As Label
    Friend WithEvents ConvertXdwPanel13 As Panel
    Friend WithEvents ConvertXdwGroupBox3 As GroupBox
    Friend WithEvents txtConvertXdwRename As TextBox
    Friend WithEvents ConvertXdwLabel28 As Label
    Friend WithEvents chkConvertXdwRename As CheckBox
    Friend WithEvents ConvertXdwPanel27 As Panel
    Friend WithEvents ConvertXdwPanel28 As Panel
    Friend WithEvents txtConvertXdwToFolder As TextBox
    Friend WithEvents ConvertXdwPanel78 As Panel
    Friend WithEvents btnConvertXdwRefToFolder As Button
    Friend WithEvents ConvertXdwLabel33 As Label
    Friend WithEvents ConvertXdwLabel34 As Label
    Friend WithEvents ConvertXdwPanel1 As Panel
    Friend WithEvents ConvertXdwPanel2 As Panel
    Friend WithEvents txtConvertXdwTargetFile As TextBox
    Friend WithEvents ConvertXdwPanel3 As Panel
    Friend WithEvents cboConvertXdwTargetFile As ComboBox
    Friend WithEvents ConvertXdwPanel4 As Panel
    Friend WithEvents ConvertXdwPanel5 As Panel
    Friend WithEvents ConvertXdwLabel1 As Label
    Friend WithEvents TabConvertXdw As TabControl
    Friend WithEvents TabConvertXdwFileName As TabPage
    Friend WithEvents TabConvertXdwOption As TabPage
    Friend WithEvents chkConvertXdwSetFileNameToUserData As CheckBox
    Friend WithEvents ConvertXdwLabel41 As Label
    Friend WithEvents txtConvertXdwBeforePdfToImageDpi As TextBox
    Friend WithEvents chkConvertXdwBeforePdfToImage As CheckBox
    Friend WithEvents ConvertXdwLabel40 As Label
    Friend WithEvents ConvertXdwGroupBox1 As GroupBox
    Friend WithEvents ConvertXdwGroupBox2 As GroupBox
    Friend WithEvents chkConvertXdwBeforePdfToImageAntiAliasingText As CheckBox
    Friend WithEvents chkConvertXdwBeforePdfToImageAntiAliasingPath As CheckBox
    Friend WithEvents chkConvertXdwBeforePdfToImageAntiAliasingImage As CheckBox

    ''' <summary>
    ''' The target-file textbox is editable only while the selected value is "FileName". Any other
    ''' value, or no selection, leaves it disabled.
    ''' </summary>
    Private Sub cboConvertXdwTargetFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboConvertXdwTargetFile.SelectedIndexChanged
        Try
            ' Disabling first makes disabled the default outcome, so a null SelectedValue or a
            ' non-matching value needs no separate branch.
            txtConvertXdwTargetFile.Enabled = False
            With cboConvertXdwTargetFile
                If .SelectedValue IsNot Nothing Then
                    Dim itemName = .SelectedValue.ToString
                    If itemName = "FileName" Then
                        txtConvertXdwTargetFile.Enabled = True
                    End If
                End If
            End With
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The destination folder textbox is handed to SelectFolder, and the folder choice is written
    ''' back through that control.
    ''' </summary>
    Private Sub btnConvertXdwRefToFolder_Click(sender As Object, e As EventArgs) Handles btnConvertXdwRefToFolder.Click
        Try
            SelectFolder(txtConvertXdwToFolder)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The rename textbox and its label are enabled or disabled together so that they always match
    ''' the checkbox.
    ''' </summary>
    Private Sub chkConvertXdwRename_CheckedChanged(sender As Object, e As EventArgs) Handles chkConvertXdwRename.CheckedChanged
        Try
            If chkConvertXdwRename.Checked = True Then
                txtConvertXdwRename.Enabled = True
                ConvertXdwLabel28.Enabled = True
            Else
                txtConvertXdwRename.Enabled = False
                ConvertXdwLabel28.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The size-pattern handler also calls this handler directly, passing Nothing for e, so it must
    ''' rely only on the checkbox's Checked state and never on its arguments.
    ''' </summary>
    Private Sub chkConvertXdwSizeFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkConvertXdwSizeFile.CheckedChanged
        Try
            If chkConvertXdwSizeFile.Checked = True Then
                lblConvertXdwSizeFile.Enabled = True
                txtConvertXdwSizeFile.Enabled = True
            Else
                lblConvertXdwSizeFile.Enabled = False
                txtConvertXdwSizeFile.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disabling ConvertXdwGroupBox2 also disables every control placed inside it, so the options
    ''' in that box follow the checkbox without being listed here one by one.
    ''' </summary>
    Private Sub chkConvertXdwBeforePdfToImage_CheckedChanged(sender As Object, e As EventArgs) Handles chkConvertXdwBeforePdfToImage.CheckedChanged
        Try
            If chkConvertXdwBeforePdfToImage.Checked = True Then
                txtConvertXdwBeforePdfToImageDpi.Enabled = True
                ConvertXdwLabel40.Enabled = True
                ConvertXdwLabel41.Enabled = True
                ConvertXdwGroupBox2.Enabled = True
            Else
                txtConvertXdwBeforePdfToImageDpi.Enabled = False
                ConvertXdwLabel40.Enabled = False
                ConvertXdwLabel41.Enabled = False
                ConvertXdwGroupBox2.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The size selector applies only to "DefinitionSize", and the size-file option applies only to
    ''' "NearSize" or "NearSizeFit". Any other pattern disables both groups of controls.
    ''' </summary>
    Private Sub cboConvertXdwSizePattern_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboConvertXdwSizePattern.SelectedIndexChanged
        Try
            Dim itemName As String
            ' SelectedValue may hold a whole KeyValuePair or a plain value, depending on how the
            ' list was bound. For example, a pair with key "NearSize" yields itemName "NearSize",
            ' while a plain string value is used as it stands.
            If TypeOf cboConvertXdwSizePattern.SelectedValue Is KeyValuePair(Of String, String) Then
                itemName = CType(cboConvertXdwSizePattern.SelectedValue, KeyValuePair(Of String, String)).Key
            Else
                ' With no selection, CStr gives Nothing. VB compares Nothing as an empty string,
                ' so both tests below fail and every dependent control is disabled.
                itemName = CStr(cboConvertXdwSizePattern.SelectedValue)
            End If
            If itemName = "DefinitionSize" Then
                lblConvertXdwSizeSelect.Enabled = True
                cboConvertXdwSizeSelect.Enabled = True
            Else
                lblConvertXdwSizeSelect.Enabled = False
                cboConvertXdwSizeSelect.Enabled = False
            End If
            ' After the checkbox is enabled again, its own handler is re-run so that the textbox
            ' and label follow its current Checked state. Without this call, they would stay
            ' disabled from an earlier non-near pattern even when the box is ticked.
            If itemName = "NearSize" OrElse itemName = "NearSizeFit" Then
                chkConvertXdwSizeFile.Enabled = True
                chkConvertXdwSizeFile_CheckedChanged(chkConvertXdwSizeFile, Nothing)
            Else
                ' Checked is left as it is, so the user's choice comes back unchanged when a
                ' near-size pattern is selected again.
                chkConvertXdwSizeFile.Enabled = False
                txtConvertXdwSizeFile.Enabled = False
                lblConvertXdwSizeFile.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

End Class
