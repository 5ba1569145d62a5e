Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.BelvoRo.Control

    ''' <summary>
    ''' 無効にできるボタンセルの列
    ''' </summary>
    Public Class CustomDataGridViewDisableButtonColumn
        Inherits DataGridViewButtonColumn

        Public Sub New()
            Me.CellTemplate = New CustomDataGridViewDisableButtonCell()
        End Sub

    End Class

    ''' <summary>
    ''' Enabled を False にすると灰色で描かれるボタンセル（クリックの扱いは呼び出し側で Enabled を見る）
    ''' </summary>
    Public Class CustomDataGridViewDisableButtonCell
        Inherits DataGridViewButtonCell

        Public Property Enabled As Boolean = True

        Public Overrides Function Clone() As Object
            Dim cell As CustomDataGridViewDisableButtonCell = CType(MyBase.Clone(), CustomDataGridViewDisableButtonCell)
            cell.Enabled = Me.Enabled
            Return cell
        End Function

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer,
                                      elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String,
                                      cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            If Enabled Then
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                Return
            End If
            If (paintParts And DataGridViewPaintParts.Background) = DataGridViewPaintParts.Background Then
                Using back As New SolidBrush(cellStyle.BackColor)
                    graphics.FillRectangle(back, cellBounds)
                End Using
            End If
            If (paintParts And DataGridViewPaintParts.Border) = DataGridViewPaintParts.Border Then
                PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
            End If
            Dim buttonArea As Rectangle = BorderWidths(advancedBorderStyle)
            buttonArea = New Rectangle(cellBounds.X + buttonArea.X + 2, cellBounds.Y + buttonArea.Y + 2,
                                       cellBounds.Width - buttonArea.X - buttonArea.Width - 4, cellBounds.Height - buttonArea.Y - buttonArea.Height - 4)
            If buttonArea.Width > 0 AndAlso buttonArea.Height > 0 Then
                ControlPaint.DrawButton(graphics, buttonArea, ButtonState.Inactive)
                If TypeOf formattedValue Is String Then
                    TextRenderer.DrawText(graphics, CStr(formattedValue), cellStyle.Font, buttonArea, SystemColors.GrayText)
                End If
            End If
        End Sub

    End Class

End Namespace
