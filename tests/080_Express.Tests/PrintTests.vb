Imports Express

''' <summary>The printed reports, drawn through the Printer stand-in onto pages kept as bitmaps.</summary>
Public Class PrintTests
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
            ' The date printed right of the title line is left in the page's Text.
            Assert.Equal(Today.ToString("dddd MMM d, yyyy"), menu.Text)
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
