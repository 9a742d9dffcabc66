Imports Express

''' <summary>The dialogs, each opened and driven through its own controls as a user would.</summary>
Public Class DialogTests
    Public Sub New()
        StartBehindCheck()
        Sc = 1
    End Sub

    <Fact>
    Public Sub TR55AddsSheetShallowAndChannelTravelTimes()
        Using f = Show(New TR55())
            f.SHEETN(0).Text = "0.24" : f.SHEETL(0).Text = "100" : f.SHEETP2(0).Text = "3.5" : f.SHEETS(0).Text = "2"
            f.SHALLOWL(0).Text = "500" : f.SHALLOWS(0).Text = "1" : f.SHALLOWV(0).Text = "TR55_Unpaved"
            f.CHANNELA(0).Text = "10" : f.CHANNELW(0).Text = "8" : f.CHANNELS(0).Text = "0.5" : f.CHANNELN(0).Text = "0.035" : f.CHANNELL(0).Text = "1000"
            f.COMPUTEBUT.PerformClick()
            ' Sheet 0.007 (nL)^0.8 / (P2^0.5 s^0.4) h, shallow L / (16.13 s^0.5), channel L / V (Manning).
            Assert.Equal({"13.64", "5.16", "4.77"}, {f.SheetFlow(0).Text, f.ShallowConc(0).Text, f.ChannelFlow(0).Text})
            Assert.Equal(24S, TC(Sc))
            Assert.Equal(EnumTcMethod.ExpressApp_TR55, TcMethod(Sc))
        End Using
    End Sub

    <Fact>
    Public Sub FAAGivesTcFromLengthSlopeAndRunoffCoefficient()
        Using f = Show(New FAA())
            f.FlowLength.Text = "300" : f.Slope.Text = "2" : f.RUNOFFC.Text = "0.5"
            f.COMPUTEBUT.PerformClick()
            ' 1.8 (1.1 - C) L^0.5 / S^0.333 = 14.85 min, stored whole.
            Assert.Equal("15", f.ComputedTc.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LagKirpichUsesKirpichOrTheLagFormulaByTcMethod()
        TcMethod(Sc) = EnumTcMethod.MainMenu_Kirpich
        Using f = Show(New LagKirpich())
            f.FlowLength.Text = "1000" : f.Slope.Text = "1"
            f.COMPUTEBUT.PerformClick()
            Assert.Equal("9", f.ComputedTc.Text)
            TcMethod(Sc) = EnumTcMethod.ExpressApp_Lag
            CN(Sc) = 80
            f.COMPUTEBUT.PerformClick()
            Assert.Equal("32", f.ComputedTc.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SCSPrecipKeepsTheEditedDepths()
        Using f = Show(New SCSPrecip())
            Type(f.Grid, 1, 1, "3.1")
            Type(f.Grid, 2, 8, "5.9")
            f.OKBUT.PerformClick()
        End Using
        Assert.Equal(3.1!, SCSP(1).Value)
        Assert.Equal(5.9!, SCS6(8).Value)
    End Sub

    <Fact>
    Public Sub StaElevTakesTheLowestPointAsTheInvert()
        Using f = Show(New StaElev())
            Type(f.GridStaElev, 1, 1, "0") : Type(f.GridStaElev, 1, 2, "105")
            Type(f.GridStaElev, 2, 1, "10") : Type(f.GridStaElev, 2, 2, "100.5")
            Type(f.GridStaElev, 3, 1, "20") : Type(f.GridStaElev, 3, 2, "104")
            f.OKButton.PerformClick()
        End Using
        Assert.Equal(10.0!, StaEl(2, 0, Sc).Value)
        Assert.Equal(100.5!, ChInvEl(Sc).Value)
    End Sub

    <Fact>
    Public Sub COMPCWeighsTheCoefficientsByArea()
        Using w = OpenMainWindow()
            HydType(Sc) = EnumHydType.ExpressApp_Rational
            Using f = Show(New COMPC())
                f.Area1.Text = "2" : f.C1.Text = "0.9"
                f.Area2.Text = "3" : f.C2.Text = "0.3"
                f.ActiveControl = f.Area3 : Application.DoEvents()
                f.OKCOMP.PerformClick()
            End Using
        End Using
        Assert.Equal(0.54!, CN(Sc))
        Assert.Equal(5.0!, AR(Sc).Value)
    End Sub
End Class
