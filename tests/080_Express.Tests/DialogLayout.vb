''' <summary>
''' The layout check of a dialog as shown: every visible control lies inside its container's client area,
''' covers no visible sibling, and a label's or button's text is there and fits (a label at least 17 high,
''' which Mono needs to draw a line).
''' </summary>
Public Module DialogLayout
    Public Sub AssertLaidOut(ByVal f As Form)
        Check(f)
    End Sub

    Private Sub Check(ByVal container As Control)
        Dim shown As Control() = container.Controls.Cast(Of Control)().Where(Function(c) c.Visible).ToArray()
        For Each c As Control In shown
            Assert.True(container.ClientRectangle.Contains(c.Bounds), c.Name & " " & c.Bounds.ToString() & " outside " & container.Name & " " & container.ClientRectangle.ToString())
            Dim covered As Control = shown.FirstOrDefault(Function(d) d IsNot c AndAlso d.Bounds.IntersectsWith(c.Bounds))
            Assert.True(covered Is Nothing, c.Name & " covers " & If(covered Is Nothing, "", covered.Name))
            If TypeOf c Is ButtonBase OrElse TypeOf c Is Label Then
                Assert.True(c.Text.Trim().Length > 0, c.Name & " has no text")
                ' A check box or option button draws its box left of the text; a label may wrap its text.
                Dim room As Integer = c.ClientSize.Width - If(TypeOf c Is CheckBox OrElse TypeOf c Is RadioButton, 20, If(TypeOf c Is Button, 6, 0))
                Dim need As Size = TextRenderer.MeasureText(c.Text, c.Font, New Size(room, Integer.MaxValue), If(TypeOf c Is Label, TextFormatFlags.WordBreak, TextFormatFlags.SingleLine))
                Assert.True(need.Width <= room AndAlso need.Height <= c.ClientSize.Height, c.Name & " needs " & need.ToString() & " for """ & c.Text & """ in " & c.ClientSize.ToString())
                Assert.True(Not TypeOf c Is Label OrElse c.Height >= 17, c.Name & " is " & c.Height & " high")
            End If
            Check(c)
        Next
    End Sub
End Module
