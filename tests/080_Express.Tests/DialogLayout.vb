''' <summary>The layout check of a screen.</summary>
Module DialogLayout
    ''' <summary>Every visible control lies inside its container's client area, covers no visible sibling and is what
    ''' the pointer reaches at its middle; a button or a label without a border has text that fits it; a label is
    ''' tall enough for Mono to draw its text (17).</summary>
    Public Sub AssertLaidOut(ByVal container As Control)
        Dim shown = container.Controls.Cast(Of Control)().Where(Function(c) c.Visible).ToArray()
        For Each c In shown
            Assert.True(container.ClientRectangle.Contains(c.Bounds), c.Name & " " & c.Bounds.ToString() & " outside " & container.Name & " " & container.ClientRectangle.ToString())
            Dim covered = shown.FirstOrDefault(Function(d) d IsNot c AndAlso d.Bounds.IntersectsWith(c.Bounds))
            Assert.True(covered Is Nothing, c.Name & " covers " & covered?.Name)
            Dim middle = c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2))
            Dim reached As Control = c.FindForm()
            Dim k As Control = reached
            Do While k IsNot Nothing
                reached = k
                k = reached.GetChildAtPoint(reached.PointToClient(middle), GetChildAtPointSkip.Invisible)
            Loop
            Assert.True(reached Is c OrElse c.Contains(reached), "the pointer on " & c.Name & " reaches " & reached.Name)
            If TypeOf c Is ButtonBase OrElse (TypeOf c Is Label AndAlso CType(c, Label).BorderStyle = BorderStyle.None) Then
                Assert.True(c.Text.Trim().Length > 0, c.Name & " has no text")
                Assert.True(TextRenderer.MeasureText(c.Text, c.Font).Width <= c.Width, c.Name & " is too narrow for " & c.Text)
            End If
            Assert.True(Not TypeOf c Is Label OrElse c.Height >= 17, c.Name & " is " & c.Height & " high")
            If TypeOf c Is GroupBox OrElse TypeOf c Is Panel OrElse TypeOf c Is TabControl Then AssertLaidOut(c)
        Next
    End Sub
End Module
