Imports System.IO
Imports Express

''' <summary>Saving and opening the program's files: projects (.hxp), the project handed over at start (.exp), IDF curves (.idf).</summary>
Public Class ProjectFileTests
    Private Shared Sub EnterCulvert(ByVal menu As MainMenu)
        Enter(menu, 1, "100", 2, "50", 4, "100.5", 5, "24", 11, "106", 12, "20", 13, "40", 14, "10", 15, "20", 16, "5")
        Record.Exception(Sub() Answering(Sub() menu.RunBut.PerformClick()))
    End Sub

    <Fact>
    Public Sub ProjectSavedFromTheFileMenuOpensAgain()
        Dim file = Path.Combine(Harness.DataDir, "Sample.hxp")
        IO.File.Delete(file)
        Using w = OpenMainWindow()
            Dim menu As MainMenu = w.Panel1
            EnterCulvert(menu)
            ' A save into a missing folder fails with a message and leaves file number 1 free for the next.
            FILN = Path.Combine(Harness.DataDir, "missing", "Sample.hxp")
            Answering(Sub() menu.MNUSave.PerformClick())
            FILN = file
            Assert.Contains("FileModule__0__saved", Answering(Sub() menu.MNUSave.PerformClick())(0))
            Assert.True(IO.File.Exists(file))
            INVD(Sc).Value = 0
            INeedSaved = False
            Answering(Sub() menu.MNUOpen.PerformClick(), file)
            Assert.Equal(100.0!, INVD(Sc).Value)
            Assert.Equal("Sample.hxp", Title)
        End Using
    End Sub

    <Fact>
    Public Sub ProjectHandedOverAtStartIsLoaded()
        Dim file = Path.Combine(Harness.DataDir, "Sample.exp")
        Using w = OpenMainWindow()
            EnterCulvert(w.Panel1)
            FILN = file
            Answering(Sub() FileModule.SaveFile())
        End Using
        INVD(Sc).Value = 0
        Sc = 0
        ' MyApplication_Startup sets FILN from argument 3 once the file is found valid.
        FILN = file
        Using w = OpenMainWindow()
            Assert.Equal(100.0!, INVD(Sc).Value)
            Assert.Equal("100.00", w.Panel1.Grid.TextMatrix(1, 2))
        End Using
    End Sub

    <Fact>
    Public Sub IDFCurvesSaveAndOpen()
        StartBehindCheck()
        Dim file = Path.Combine(Harness.DataDir, "Sample.idf")
        Dim metric = Path.Combine(Harness.DataDir, "Metric.idf")
        IO.File.Delete(file)
        IO.File.Delete(metric)
        IDFType = EnumIDFType.ExpressApp_FHA
        B2.Value = 61.5!
        ' A file saved in SI units, and one in US units.
        UnitConvertersManager.IsSI = True
        IDFFILN = metric
        Using f = Show(New IDFCOEFF())
            Answering(Sub() f.SAVEIDF.PerformClick())
        End Using
        UnitConvertersManager.IsSI = False
        IDFFILN = file
        Using f = Show(New IDFCOEFF())
            Answering(Sub() f.SAVEIDF.PerformClick())
            Assert.True(IO.File.Exists(file))
            B2.Value = 0
            Answering(Sub() f.OPENIDF.PerformClick(), file)
            ' Declining to convert the SI file opens nothing: the curves, their name and the next save's file stay.
            Answering(Sub() f.OPENIDF.PerformClick(), metric, declining:=True)
            Assert.Equal("Sample.idf", f.FILNAM.Text)
        End Using
        Assert.Equal(61.5!, B2.Value)
        Assert.Equal("Sample.idf", IDFTITLE)
        Assert.Equal("Sample.idf", Path.GetFileName(IDFFILN))
    End Sub
End Class
