Imports Express

''' <summary>The printed reports, drawn through the Printer stand-in onto pages kept as bitmaps.</summary>
Public Class PrintTests
    ''' <summary>The pixels of a page in an OLE colour (or in it faded into the paper, as anti-aliasing leaves a line's
    ''' edge) that lie in a straight run of 40 or more across or down, as lines leave them and text does not.</summary>
    Private Shared Function LinePixels(ByVal page As Bitmap, ByVal oleColour As Integer) As Integer
        Dim c = ColorTranslator.FromOle(oleColour)
        Dim inColour(page.Width - 1, page.Height - 1), onLine(page.Width - 1, page.Height - 1) As Boolean
        For x As Integer = 0 To page.Width - 1
            For y As Integer = 0 To page.Height - 1
                Dim p = page.GetPixel(x, y)
                Dim w = (765.0 - (CInt(p.R) + p.G + p.B)) / (765.0 - (CInt(c.R) + c.G + c.B))
                inColour(x, y) = w >= 0.4 AndAlso w <= 1.1 AndAlso Math.Abs(p.R - (w * c.R + (1 - w) * 255)) + Math.Abs(p.G - (w * c.G + (1 - w) * 255)) + Math.Abs(p.B - (w * c.B + (1 - w) * 255)) < 30
            Next
        Next
        For Each across In {True, False}
            Dim lines = If(across, page.Height, page.Width), length = If(across, page.Width, page.Height)
            For i As Integer = 0 To lines - 1
                Dim run As Integer = 0
                For j As Integer = 0 To length
                    If j < length AndAlso If(across, inColour(j, i), inColour(i, j)) Then
                        run += 1
                        Continue For
                    End If
                    If run >= 40 Then
                        For k As Integer = j - run To j - 1
                            If across Then onLine(k, i) = True Else onLine(i, k) = True
                        Next
                    End If
                    run = 0
                Next
            Next
        Next
        Return onLine.Cast(Of Boolean).Count(Function(b) b)
    End Function

    ''' <summary>The rule under a report's title, Line(4, 7, 75, 7) on an 80 x 105 page, is inked along its whole row.</summary>
    Private Shared Sub AssertTitleRule(ByVal page As Bitmap)
        Dim y As Integer = CInt(page.Height * 7 / 105)
        Dim x1 As Integer = CInt(page.Width * 4 / 80) + 2, x2 As Integer = CInt(page.Width * 75 / 80) - 2
        Dim gaps = Enumerable.Range(x1, x2 - x1).Count(Function(x) page.GetPixel(x, y).GetBrightness() >= 0.3)
        Assert.True(gaps = 0, gaps & " pixels of row " & y & " without the rule")
    End Sub

    <Fact>
    Public Sub TR55WorksheetPrintsOnePage()
        StartBehindCheck()
        Sc = 1
        Dim pages = CapturePrinter()
        Using f = Show(New TR55())
            f.SHEETN(0).Text = "0.24" : f.SHEETL(0).Text = "100" : f.SHEETP2(0).Text = "3.5" : f.SHEETS(0).Text = "2"
            f.COMPUTEBUT.PerformClick()
            ' What PRINTBut runs once a printer is chosen.
            PRINTTR55.TR55PRINT()
            MainMenu.Printer.EndDoc()
        End Using
        Assert.Single(pages.Pages)
        Assert.True(pages.Inked(0) > 500)
    End Sub

    <Fact>
    Public Sub WeirReportPrintsTheResultsAndTheSection()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            menu.TaskBut4.PerformClick() : Application.DoEvents()
            Enter(menu, 3, "10", 4, "2", 7, "3.33", 8, "ExpressApp_Known_Q", 9, "20")
            Assert.Empty(Answering(Sub() menu.RunBut.PerformClick()))
            Dim pages = CapturePrinter()
            Assert.Empty(Answering(Sub()
                                       menu.PrintWeir()
                                       MainMenu.Printer.EndDoc()
                                   End Sub))
            Assert.Single(pages.Pages)
            Assert.True(pages.Inked(0) > 500)
            ' The title's rule, the section's grey and black grid lines, the weir and the water line in their colours.
            AssertTitleRule(pages.Pages(0))
            Assert.All({RGB(200, 200, 200), RGB(0, 0, 0), RGB(51, 51, 102), RGB(49, 106, 197)}, Sub(c) Assert.True(LinePixels(pages.Pages(0), c) > 300, Hex(c)))
            ' The date printed right of the title line is left in the page's Text.
            Assert.Equal(Today.ToString("dddd MMM d, yyyy"), menu.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ChannelReportPrintsTheSectionWithItsLines()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            menu.TaskBut1.PerformClick() : Application.DoEvents()
            Enter(menu, 2, "4", 4, "3", 5, "100", 6, "1", 7, "0.013", 8, "ExpressApp_Known_Q", 9, "50")
            Assert.Empty(Answering(Sub() menu.RunBut.PerformClick()))
            Dim pages = CapturePrinter()
            menu.PrintChannel()
            MainMenu.Printer.EndDoc()
            Assert.Single(pages.Pages)
            ' The title's rule, the section's grey and black grid lines, the embankment and the water line in their colours.
            AssertTitleRule(pages.Pages(0))
            Assert.All({RGB(200, 200, 200), RGB(0, 0, 0), RGB(0, 153, 0), RGB(49, 106, 197)}, Sub(c) Assert.True(LinePixels(pages.Pages(0), c) > 300, Hex(c)))
        End Using
    End Sub

    <Fact>
    Public Sub IDFReportPrintsTheCoefficientTable()
        StartBehindCheck()
        IDFType = EnumIDFType.ExpressApp_FHA
        B2.Value = 56.2!
        Dim pages = CapturePrinter()
        Using f = Show(New IDFCOEFF())
            f.IDFReport()
            MainMenu.Printer.EndDoc()
        End Using
        Assert.Single(pages.Pages)
        Assert.True(pages.Inked(0) > 500)
    End Sub
End Class
