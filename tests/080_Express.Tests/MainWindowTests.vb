Imports Express

''' <summary>The main window, its menu and the four calculations it runs, driven through its grid and buttons.</summary>
Public Class MainWindowTests
    Private Shared Function Page(ByVal w As MainWindow, ByVal button As RadioButton) As MainMenu
        button.PerformClick()
        Application.DoEvents()
        Return w.Panel1
    End Function

    ''' <summary>Runs the page: the results, then the plot drawn on screen (through gdi32, stubs/gdi32), with no box.</summary>
    Private Shared Sub Run(ByVal menu As MainMenu)
        Assert.Empty(Answering(Sub() menu.RunBut.PerformClick()))
    End Sub

    ''' <summary>The pixels of an OLE colour in the picture's image, which is what a repaint shows.</summary>
    Private Shared Function Pixels(ByVal menu As MainMenu, ByVal oleColour As Integer) As Integer
        Dim image As New Bitmap(menu.Pic1.Image)
        Dim argb As Integer = ColorTranslator.FromOle(oleColour).ToArgb()
        Dim n As Integer
        For x As Integer = 0 To image.Width - 1
            For y As Integer = 0 To image.Height - 1
                If image.GetPixel(x, y).ToArgb() = argb Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub MainWindowShowsTheCulvertPageAndItsMenuOpensTheAboutBox()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            Assert.Equal(18, menu.Grid.Rows)
            Assert.Equal("MainMenu_Inv_Elev_Dn___", menu.Grid.TextMatrix(1, 1))
            Assert.Equal(10, Page(w, menu.TaskBut1).Grid.Rows)
            Dim boxes = Answering(Sub() menu.MNUHELPAB.PerformClick())
            Assert.Single(boxes)
        End Using
    End Sub

    <Fact>
    Public Sub CulvertRunListsEachFlowWithItsHeadwaterAndPlotsTheSection()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut0)
            Enter(menu, 1, "100", 2, "50", 4, "100.5", 5, "24", 11, "106", 12, "20", 13, "40", 14, "10", 15, "20", 16, "5")
            Run(menu)
            ' Three flows, 10 to 20 by 5; the headwater rises with the flow.
            Assert.Equal({"10.00", "15.00", "20.00"}, {menu.GridCR.TextMatrix(3, 0), menu.GridCR.TextMatrix(4, 0), menu.GridCR.TextMatrix(5, 0)})
            Assert.Equal("102.14", menu.GridCR.TextMatrix(3, 9))
            Assert.Equal("103.15", menu.GridCR.TextMatrix(5, 9))
            ' The section's concrete, water and embankment are flood-filled up to their outlines.
            Assert.All({RGB(225, 225, 228), RGB(146, 219, 255), RGB(204, 173, 0)}, Sub(c) Assert.True(Pixels(menu, c) > 1000))
            ' The hydrograph task, opened after, plots its inflow.
            Page(w, menu.TaskBut3)
            Enter(menu, 2, "10", 3, "0.5", 5, "10")
            Run(menu)
            Assert.True(Pixels(menu, RGB(0, 102, 204)) > 500)
        End Using
    End Sub

    <Fact>
    Public Sub ChannelRunGivesTheNormalDepthOfAKnownFlow()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut1)
            Enter(menu, 2, "4", 4, "3", 5, "100", 6, "1", 7, "0.013", 8, "ExpressApp_Known_Q", 9, "50")
            Run(menu)
            ' Manning: 50 cfs in a 4 ft rectangle at 1 % and n 0.013 runs 1.29 ft deep.
            Assert.Equal("1.29", menu.GridCR.TextMatrix(2, 0))
            Assert.Equal("50.00", menu.GridCR.TextMatrix(2, 1))
            Assert.True(Pixels(menu, RGB(146, 219, 255)) > 1000)
        End Using
    End Sub

    <Fact>
    Public Sub InletRunSplitsTheFlowIntoCapturedAndBypass()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut2)
            Enter(menu, 2, "MainMenu_On_grade", 3, "10", 4, "6", 10, "2", 12, "2", 13, "0.013", 14, "ExpressApp_Known_Q", 15, "3")
            Run(menu)
            ' 3 cfs on grade: captured plus bypass is the total, efficiency is captured / total.
            Assert.Equal({"3.00", "2.48", "0.52", "83"}, {menu.GridCR.TextMatrix(3, 0), menu.GridCR.TextMatrix(3, 1), menu.GridCR.TextMatrix(3, 2), menu.GridCR.TextMatrix(3, 4)})
            ' The gutter is filled with concrete, and the water laid over it not-xor (DrawMode 10).
            Assert.True(Pixels(menu, RGB(244, 244, 244)) > 1000)
            Assert.True(Pixels(menu, RGB(146 Xor 11, 219 Xor 11, 255 Xor 11)) > 1000)
        End Using
    End Sub

    <Fact>
    Public Sub WeirRunGivesTheHeadOfAKnownFlow()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut4)
            Enter(menu, 3, "10", 4, "2", 7, "3.33", 8, "ExpressApp_Known_Q", 9, "20")
            Run(menu)
            ' Q = C L H^1.5: 20 cfs over a 10 ft sharp crest with C 3.33 needs 0.71 ft of head.
            Assert.Equal("0.71", menu.GridCR.TextMatrix(2, 0))
            Assert.Equal("20.00", menu.GridCR.TextMatrix(2, 1))
            Assert.True(Pixels(menu, RGB(146, 219, 255)) > 1000)
        End Using
    End Sub
End Class
