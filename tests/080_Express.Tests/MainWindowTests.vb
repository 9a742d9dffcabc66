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

    Private Shared ReadOnly WndProc As Reflection.MethodInfo = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

    ''' <summary>The control a user's pointer reaches at a point of the screen inside the window.</summary>
    Private Shared Function Reached(ByVal w As Form, ByVal screen As Point) As Control
        Assert.True(w.ClientRectangle.Contains(w.PointToClient(screen)), "outside the window: " & screen.ToString())
        Dim c As Control = w
        Do
            Dim k = c.GetChildAtPoint(c.PointToClient(screen), GetChildAtPointSkip.Invisible)
            If k Is Nothing Then Return c
            c = k
        Loop
    End Function

    ''' <summary>Clicks the window at a point of a control (its middle by default), which the pointer must reach there.</summary>
    Private Shared Sub Click(ByVal w As Form, ByVal target As Control, Optional ByVal at As Point? = Nothing)
        Dim p = If(at, New Point(target.Width \ 2, target.Height \ 2))
        Assert.Same(target, Reached(w, target.PointToScreen(p)))
        For Each msg In {&H200, &H201, &H202}
            WndProc.Invoke(target, {Message.Create(target.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((p.Y << 16) Or p.X))})
        Next
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub MainWindowPlacesEachControlWhereThePointerReachesIt()
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            ' The menu bar lies above the tool buttons: a click on File opens File.
            Dim file = menu.MNUFile.Bounds
            Click(w, menu.MainMenu1, New Point(file.X + file.Width \ 2, file.Y + file.Height \ 2))
            Assert.True(menu.MNUFile.DropDown.Visible)
            ' A second click closes it, as a user does (DropDown.Close() would leave it taking the keys of later tests).
            Click(w, menu.MainMenu1, New Point(file.X + file.Width \ 2, file.Y + file.Height \ 2))
            Assert.False(menu.MNUFile.DropDown.Visible)
            ' The culvert's results grid shows its three heading rows and three result rows.
            Assert.InRange(Enumerable.Range(0, 6).Sum(Function(r) menu.GridCR.RowHeight(r)), 1, menu.GridCR.ClientSize.Height)
            DialogLayout.AssertLaidOut(menu)
            ' Each page's section types are chosen by a click where they show.
            For Each task In {(menu.TaskBut1, menu.ChPanelGrid), (menu.TaskBut2, menu.InlPanelGrid), (menu.TaskBut3, menu.HydPanelGrid), (menu.TaskBut4, menu.WeirPanelGrid)}
                Click(w, task.Item1)
                Assert.True(task.Item2.Visible, task.Item1.Text)
                DialogLayout.AssertLaidOut(menu)
                For Each section As RadioButton In task.Item2.Controls
                    Click(w, section)
                    Assert.True(section.Checked, section.Text)
                Next
            Next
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
    Public Sub CulvertRunTakesTheInletEdgeAndStartChosenFromTheirLists()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut0)
            Enter(menu, 1, "100", 2, "50", 4, "100.15", 5, "24", 11, "106", 12, "20", 13, "40", 14, "10", 15, "20", 16, "5")
            ' Each Run takes the entry chosen just before. Inlet edge, at 20 cfs under submerged inlet control HW = INVU +
            ' D (c (Q / A D^0.5)^2 + Y - S / 2), Q / A D^0.5 = 4.50: Mitered (c 0.0463, Y 0.75) 103.52, Projecting (c 0.0317,
            ' Y 0.69) 102.81. Starting water surface at 10 cfs: Normal at the normal depth (Manning, 1.286 ft), (dc+D)/2 at
            ' the mean of the critical depth (A^3 / T = Q^2 / g: 1.131 ft) and the rise.
            For Each c In {(10, 1, 5, 9, "103.52"), (10, 0, 5, 9, "102.81"), (17, 2, 3, 7, "101.29"), (17, 3, 3, 7, "101.57")}
                Choose(menu, c.Item1, c.Item2)
                Run(menu)
                Assert.Equal(c.Item5, menu.GridCR.TextMatrix(c.Item3, c.Item4))
            Next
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
            ' The method chosen once stays in its cell and holds for the next Run: 60 cfs run 1.47 ft deep.
            Assert.Equal("ExpressApp_Known_Q", menu.Grid.TextMatrix(8, 2))
            Enter(menu, 9, "60")
            Run(menu)
            Assert.Equal({"1.47", "60.00"}, {menu.GridCR.TextMatrix(2, 0), menu.GridCR.TextMatrix(2, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub ChannelDepthTableGivesEachRowsOwnCriticalDepth()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut1)
            Page(w, menu.RadioButton1)
            Enter(menu, 3, "3;3", 4, "1", 5, "100", 6, "1.75", 7, "0.015")
            ' Compute by: the list's first entry, Q vs Depth.
            Choose(menu, 8, 0)
            Enter(menu, 9, "5")
            Run(menu)
            ' Triangular z 3;3, five rows to 1 ft at 1.75 % and n 0.015: at 0.20 ft Manning gives 0.327 cfs, whose
            ' critical depth (4.5 yc^5 = Q^2 / g) is 0.24 ft; at 0.40 ft, 2.076 cfs and 0.50 ft.
            Assert.Equal({"0.20", "0.327", "0.24"}, {menu.GridCR.TextMatrix(2, 0), menu.GridCR.TextMatrix(2, 1), menu.GridCR.TextMatrix(2, 5)})
            Assert.Equal({"0.40", "2.076", "0.50"}, {menu.GridCR.TextMatrix(3, 0), menu.GridCR.TextMatrix(3, 1), menu.GridCR.TextMatrix(3, 5)})
        End Using
    End Sub

    <Fact>
    Public Sub InletRunSplitsTheFlowIntoCapturedAndBypass()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut2)
            Enter(menu, 3, "10", 4, "6", 10, "2", 12, "2", 13, "0.013", 14, "ExpressApp_Known_Q", 15, "3")
            Choose(menu, 2, 1)
            Run(menu)
            ' 3 cfs on grade: captured plus bypass is the total, efficiency is captured / total.
            Assert.Equal({"3.00", "2.48", "0.52", "83"}, {menu.GridCR.TextMatrix(3, 0), menu.GridCR.TextMatrix(3, 1), menu.GridCR.TextMatrix(3, 2), menu.GridCR.TextMatrix(3, 4)})
            ' The gutter is filled with concrete, and the water laid over it not-xor (DrawMode 10).
            Assert.True(Pixels(menu, RGB(244, 244, 244)) > 1000)
            Assert.True(Pixels(menu, RGB(146 Xor 11, 219 Xor 11, 255 Xor 11)) > 1000)
            ' In a sag all is captured, at the depressed curb weir's depth (Q / (2.3 (L + 1.8 W)))^0.67 + a = 2.61 + 2 in.
            Choose(menu, 2, 0)
            Run(menu)
            Assert.Equal({"3.00", "3.00", "0.00", "4.61", "100"}, Enumerable.Range(0, 5).Select(Function(c) menu.GridCR.TextMatrix(3, c)))
            ' A curb of a foot or less is taken as 1 ft long, which the sag captures all of.
            Enter(menu, 3, "0.5")
            Run(menu)
            Assert.Equal({"3.00", "3.00", "0.00"}, Enumerable.Range(0, 3).Select(Function(c) menu.GridCR.TextMatrix(3, c)))
        End Using
    End Sub

    <Fact>
    Public Sub SyntheticStormHydrographPeaksAtTheHandValue()
        Using w = OpenMainWindow()
            Dim menu = Page(w, w.Panel1.TaskBut3)
            Page(w, menu.RadioButton13)
            ' Tc by the user's entry, the first of its list; Synthetic, the first of the distribution's.
            Choose(menu, 4, 0)
            Enter(menu, 2, "10", 3, "80", 5, "10")
            Choose(menu, 6, 0)
            Enter(menu, 7, "1")
            Run(menu)
            ' The 2-year IDF curve 56.2 / (t + 8.5)^0.79 in/h gives 1.99 in over the hour, in 1-min steps nested about
            ' the middle; CN 80 leaves 0.558 in of runoff; the triangular unit hydrograph rises to 484 A / Tp =
            ' 75.6 cfs/in at 6 min and ends at 16: the peak, 17.53 cfs, comes at 39 min.
            Assert.Equal({"39", "17.53"}, {menu.GridCR.TextMatrix(42, 0), menu.GridCR.TextMatrix(42, 1)})
            Assert.Equal(17.53, Math.Round(QPK(Sc).Value, 2), 2)
            ' A 1-min Tc puts the unit hydrograph's peak at 1 min, short of the two 1-min steps it needs: the run fails
            ' and the hydrograph is not current.
            Enter(menu, 5, "1")
            Assert.Contains(Answering(Sub() menu.RunBut.PerformClick()), Function(box) box.Contains("Module4_Cannot_compute_Unit_Hydrograph"))
            Assert.False(HydCurrentCalc(Sc))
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
