' Paints each row's one-based number into its row header after the row is drawn, widening the
' headers when a number needs more room.
Imports System
Imports System.Windows.Forms
Imports System.Drawing

Public Class NumberedDataGrid
    Inherits EnterAsTabDataGrid

    Protected Overrides Sub OnRowPostPaint( _
        ByVal e As DataGridViewRowPostPaintEventArgs)

        Dim strIndex As String = _
            (e.RowIndex() + 1).ToString()

        Dim textSize As SizeF = _
            e.Graphics.MeasureString(strIndex, Me.Font)

        ' Width only grows: text measuring 30 needs 50, so narrower headers are widened and wider
        ' ones stay.
        If (Me.RowHeadersWidth < _
            CInt(textSize.Width + 20)) Then

            Me.RowHeadersWidth = _
                CInt(textSize.Width + 20)
        End If

        Dim b As Brush = SystemBrushes.ControlText

        ' Text starts 15 pixels in, inside the 20-pixel margin, and is centred vertically in the
        ' row.
        e.Graphics.DrawString(strIndex, Me.Font, b, _
            e.RowBounds.Location.X + 15, _
            e.RowBounds.Location.Y + ((e.RowBounds.Height - textSize.Height) / 2))

        MyBase.OnRowPostPaint(e)
    End Sub
End Class
