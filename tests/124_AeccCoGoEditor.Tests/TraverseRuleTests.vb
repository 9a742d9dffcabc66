Imports System.Windows.Forms
Imports AeccCoGoEditor
Imports Xunit

''' <summary>
''' The traverse rules on traverses computed by hand, read from sample files in the editor.
''' rectangle.trvx: a 200 × 150 rectangle turned 30°, from and back to 5000,5000, with the last two
''' sides measured 200.03 and 149.98 and a side shot at the third corner; it misses the start by
''' (-0.0023, +0.0360) over 700.01.
''' </summary>
Public Class TraverseRuleTests

    ''' <summary>Opens a sample, lets act work on the editor, returns what read gives.</summary>
    Private Shared Function WithTraverse(Of T)(file As String, read As Func(Of Form, T), Optional act As Action(Of Form) = Nothing) As T
        Dim result As T
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    If act IsNot Nothing Then act(f)
                                    result = read(f)
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample(file))
        script.Run("CREATEPOINTS", "5000,5000,0", "", "", "", "AeccCoGoEditor")
        Return result
    End Function

    Private Shared Function AdjustedEnds(f As Form) As String()
        Return Legs(f).Where(Function(leg) leg.eSideType <> SideType.eSideShot).Select(Function(leg) XY(leg.ePtA)).ToArray()
    End Function

    <Theory>
    <InlineData(0, "5100.0000,5173.2051", "5129.8888,4924.9740", "5000.0023,4999.9640")>
    <InlineData(2, "5099.9995,5173.2176", "5129.8871,4925.0046", "5000.0000,5000.0000")>
    <InlineData(3, "5100.0075,5173.2181", "5129.8951,4925.0050", "5000.0000,5000.0000")>
    Public Sub EachRuleSpreadsTheMisclosureItsOwnWay(rule As Integer, first As String, third As String, last As String)
        ' none; transit: by each side's |dx| and |dy|; Crandall: directions held, lengths changed
        ' with weights 1/length (compass, 1, is checked by the editor's closure and output tests)
        Dim ends As String() = WithTraverse("rectangle.trvx", AddressOf AdjustedEnds, Sub(f)
                                                                                      SelectAdjustment(f, rule)
                                                                                      Click(f, "CheckButton")
                                                                                  End Sub)
        Assert.Equal({first, third, last}, {ends(0), ends(2), ends(3)})
    End Sub

    <Fact>
    Public Sub RotateAndScaleTurnsAnOpenTraverseOntoTheKnownLine()
        ' POB 1000,1000 to POC 1000,1200: sides N 100 and E 100 end at 1100,1100, so the traverse
        ' is turned 45° and scaled by √2 about the POB
        Dim ends As String() = WithTraverse("open.trvx", AddressOf AdjustedEnds, Sub(f) SelectAdjustment(f, 4))
        Assert.Equal({"900.0000,1100.0000", "1000.0000,1200.0000"}, ends)
    End Sub

    <Fact>
    Public Sub CurvesFollowOnFromThePreviousSide()
        ' line E 100; tangent curve R 100 Δ 90° to the left; chord N 141.4214 of R 100 (Δ 90°);
        ' radial curve: centre 50 to the west, Δ 90° clockwise
        Dim found As String() = WithTraverse("curves.trvx",
            Function(f) Legs(f).Select(Function(leg) XY(leg.ePt) & " " & XY(leg.sPt + leg.Vector())).Concat(
                        Legs(f).OfType(Of TraverseLegCurve)().Select(Function(c) XY(c.cPt) & " " & c.dBulge.ToString("0.0000"))).ToArray())
        Assert.Equal({"1100.0000,1000.0000 1100.0000,1000.0000", "1200.0000,1100.0000 1200.0000,1100.0000",
                      "1200.0000,1241.4214 1200.0000,1241.4214", "1150.0000,1191.4214 1150.0000,1191.4214",
                      "1100.0000,1100.0000 0.4142", "1129.2893,1170.7107 0.4142", "1150.0000,1241.4214 -0.4142"}, found)
    End Sub

    <Fact>
    Public Sub BearingsDeflectionsAndAnglesGiveTheSideDirections()
        ' N 0 E; L 90 (deflection left); R 90 (right); 90 (angle from the back sight); S 45 W
        Dim ends As String() = WithTraverse("angles.trvx", Function(f) Legs(f).Select(Function(leg) XY(leg.ePt)).ToArray())
        Assert.Equal({"1000.0000,1100.0000", "900.0000,1100.0000", "900.0000,1200.0000", "800.0000,1200.0000", "700.0000,1100.0000"}, ends)
    End Sub

    <Fact>
    Public Sub LeastSquaresEndsEachSideOnItsOwnFittedPointPastASideShot()
        ' three points fit a parabola exactly, so each side ends where it was computed
        Dim ends As String() = WithTraverse("sideshot.trvx", AddressOf AdjustedEnds,
                                            Sub(f) CType(f, DialogBase).g_Traverse.Adjust("AECCTRT_STR_LEAST_SQUARES"))
        Assert.Equal({"1100.0000,1000.0000", "1200.0000,1100.0000"}, ends)
    End Sub
End Class
