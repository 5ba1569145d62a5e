' Keeps the rectangle-annotation paste settings on the configuration form consistent. The border
' and fill check boxes enable or disable their dependent color, width and transparency controls,
' and each color combo box drives the swatch panel beside it. When a color entry is selected, its
' Key is formatted as six hex digits and shown as the panel's back color. Committing the entry
' whose text is カスタム runs the same handler a click on the panel would, and that handler passes the
' panel and its combo to the shared ColorPanel_MouseClick. Border and fill follow identical paths
' with separate controls, and every handler catches exceptions and passes them to ErrorMessage
' instead of letting them escape the event.
Partial Public Class FormConfig
    Inherits System.Windows.Forms.Form

    Private Sub chkPasteAnnoRectBorder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPasteAnnoRectBorder.CheckedChanged
        Try
            ' The check box state switches the border color panel, combo, width box and their two
            ' labels as one group, so they can be edited only while a border is wanted.
            If chkPasteAnnoRectBorder.Checked Then
                panelPasteAnnoRectBorderColor.Enabled = True
                cboPasteAnnoRectBorderColor.Enabled = True
                txtPasteAnnoRectBorderWidth.Enabled = True
                Label139.Enabled = True
                Label138.Enabled = True
            Else
                panelPasteAnnoRectBorderColor.Enabled = False
                cboPasteAnnoRectBorderColor.Enabled = False
                txtPasteAnnoRectBorderWidth.Enabled = False
                Label139.Enabled = False
                Label138.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub chkPasteAnnoRectFill_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPasteAnnoRectFill.CheckedChanged
        Try
            ' Same pattern for fill; the transparency check box is disabled along with the color
            ' controls, but its own Checked value is left as it was.
            If chkPasteAnnoRectFill.Checked Then
                panelPasteAnnoRectFillColor.Enabled = True
                cboPasteAnnoRectFillColor.Enabled = True
                chkPasteAnnoRectFillTransparent.Enabled = True
                Label140.Enabled = True
            Else
                panelPasteAnnoRectFillColor.Enabled = False
                cboPasteAnnoRectFillColor.Enabled = False
                chkPasteAnnoRectFillTransparent.Enabled = False
                Label140.Enabled = False
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoRectBorderColor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPasteAnnoRectBorderColor.SelectionChangeCommitted
        Try
            Dim objCombo As New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoRectBorderColor)
            ' The test is on the visible text, so only the entry labelled exactly カスタム opens the
            ' panel's handler. Passing Nothing works because that handler reads neither its sender
            ' nor its event data.
            If cboPasteAnnoRectBorderColor.Text = "カスタム" Then
                panelPasteAnnoRectBorderColor_MouseClick(Nothing, Nothing)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoRectBorderColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPasteAnnoRectBorderColor.SelectedIndexChanged
        Try
            Dim objCombo As New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoRectBorderColor)
            ' Key is converted to Integer and padded to six hex digits so FromHtml gets a full
            ' #RRGGBB string; for example, Key 255 gives "#0000FF", pure blue.
            panelPasteAnnoRectBorderColor.BackColor = System.Drawing.ColorTranslator.FromHtml("#" & CInt(objCombo.Key).ToString("X6"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub panelPasteAnnoRectBorderColor_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelPasteAnnoRectBorderColor.MouseClick
        Try
            ColorPanel_MouseClick(panelPasteAnnoRectBorderColor, cboPasteAnnoRectBorderColor)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoRectFillColor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPasteAnnoRectFillColor.SelectionChangeCommitted
        Try
            Dim objCombo As New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoRectFillColor)
            If cboPasteAnnoRectFillColor.Text = "カスタム" Then
                panelPasteAnnoRectFillColor_MouseClick(Nothing, Nothing)
            End If
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub cboPasteAnnoRectFillColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPasteAnnoRectFillColor.SelectedIndexChanged
        Try
            Dim objCombo As New eDocArrangement2Lib.ComboBoxClass(cboPasteAnnoRectFillColor)
            ' Same #RRGGBB conversion as the border swatch; if CInt cannot convert the Key, the
            ' exception is caught below and the panel keeps its previous color.
            panelPasteAnnoRectFillColor.BackColor = System.Drawing.ColorTranslator.FromHtml("#" & CInt(objCombo.Key).ToString("X6"))
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub panelPasteAnnoRectFillColor_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelPasteAnnoRectFillColor.MouseClick
        Try
            ColorPanel_MouseClick(panelPasteAnnoRectFillColor, cboPasteAnnoRectFillColor)
        Catch ex As Exception
            ErrorMessage(ex)
        End Try
    End Sub

End Class
