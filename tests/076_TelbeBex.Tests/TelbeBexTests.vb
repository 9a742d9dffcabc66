Imports System.IO
Imports Xunit

''' <summary>
''' The TelbeBex subassemblies applied by the civil stand-in's corridor engine through CadHost:
''' samples/drawing.txt makes surface 100 (the plane z = 100 + 0.04 y), alignment 102 from 0,0 to
''' 100,0 with profiles 103 (100.5), 104 (99.2 to 99.7) and 107 (from station 50 only), and
''' alignment 106 at y = -8. Offsets are positive to the right (toward -y), so the ground falls to
''' the right.
''' </summary>
Public Class TelbeBexTests

  ''' <summary>
  ''' The plugin is the assembly that holds the subassemblies, and samples/drawing.txt is looked for
  ''' in that assembly's folder.
  ''' </summary>
  Private Shared ReadOnly Plugin As String = GetType(TelbeBex.DitchFra).Assembly.Location
  ''' <summary>
  ''' The drawing is read once for the class and put in front of each script, so every run starts
  ''' from the same surface, alignments and profiles.
  ''' </summary>
  Private Shared ReadOnly Drawing As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Plugin), "samples", "drawing.txt"))

  ''' <summary>
  ''' Line endings are folded to vbLf so that the expected texts, which are built with vbLf, match
  ''' whatever line ending the host writes.
  ''' </summary>
  Private Shared Function Run(script As String) As String
    Dim output As New StringWriter()
    CadHost.Host.Run({Plugin}, New StringReader(script), output)
    Return output.ToString().Replace(vbCrLf, vbLf)
  End Function

  ''' <summary>A region on alignment 102 / profile 103 (stations 0 and 100) of the subassemblies;
  ''' what the engine shows for station 0.</summary>
  Private Shared Function Station0(ParamArray subassemblies() As String) As String
    ' After CORRIDORREGION the answers go one per line: Road, 102, 103, 1000, then one subassembly
    ' per line; the closing empty line answers the subassembly prompt one last time and ends the
    ' list.
    Dim text As String = Run(Drawing & "CORRIDORREGION" & vbLf & "Road" & vbLf & "102" & vbLf & "103" & vbLf & "1000" & vbLf &
                             String.Join(vbLf, subassemblies) & vbLf & vbLf)
    ' The last prompt is the one that the empty line answers, so the cut from it to the Station
    ' 100.000 heading holds only what station 0 drew; if either text is missing, Substring or
    ' IndexOf throws and the test fails.
    Dim start As Integer = text.LastIndexOf("Subassembly class[;Name=value...]: " & vbLf)
    Return text.Substring(start, text.IndexOf("Station 100.000", start) - start)
  End Function

  ' Marks a at the baseline (0, 100.5), b 4 right and 2 down, c 3 further right.
  Private Shared ReadOnly ThreeMarks() As String = {"MarkPoint;PointName=a", "TelbeBex.LinkAngleDist;SlopeRef=-0.5;AngleFromSeg=0;LengthLink=4.47213595",
    "MarkPoint;PointName=b", "TelbeBex.Link2PtsDist;SlopeRef=0;LengthLink=3", "MarkPoint;PointName=c"}

  <Fact>
  Public Sub DitchFraInFillMeetsTheGroundAndOnTheLeftTakesItsBottomFromTheProfile()
    ' Profile 107 has no elevation at station 0: the ditch is built as without a profile.
    Dim fill As String = Station0("TelbeBex.DitchFra;TargetSurface=100;TargetVA=107")
    ' Point 4 lies on the ground plane, 100 − 0.04 × 2.541 = 99.898, which is 0.5 above the
    ' bottom; the bottom runs 0.5 wide, from 1.708 to 2.208.
    Assert.Contains("Point 1 1.000,100.460 DitchIn" & vbLf & "  Point 2 1.708,99.398 TrenchBottom" & vbLf &
                    "  Point 3 2.208,99.398 TrenchBottom" & vbLf & "  Point 4 2.541,99.898 TrenchBottom", fill)
    Assert.Contains("Link 3 3-4 Datum,Top,Ditch", fill)
    ' With Side=1 the offsets are negative, and the bottom sits at 99.200, profile 104 at station
    ' 0. Width=1 spans −1.840 to −2.840, and −3.466 meets the ground rising to the left: 100 +
    ' 0.04 × 3.466 = 100.139.
    Dim reuse As String = Station0("TelbeBex.DitchFra;TargetSurface=100;TargetVA=104;Side=1;Width=1")
    Assert.Contains("Point 2 -1.840,99.200 TrenchBottom" & vbLf & "  Point 3 -2.840,99.200 TrenchBottom" & vbLf &
                    "  Point 4 -3.466,100.139 TrenchBottom", reuse)
  End Sub

  <Fact>
  Public Sub DitchFraRecordsParameterErrorsAndDrawsNothingWithoutItsSurface()
    ' Width=-1 is reported, yet the ditch is still drawn: point 3 matches the fill case above.
    Dim text As String = Station0("TelbeBex.DitchFra;Width=-1;MinHeight=0.2;TargetSurface=100")
    Assert.Contains("DitchFRA Error (-2147221485): Width", text)
    Assert.Contains("DitchFRA Warning (-2147221481): MinHeight", text)
    Assert.Contains("Point 3 2.208,99.398 TrenchBottom", text)
    ' With no TargetSurface, the error names it and no point is drawn.
    text = Station0("TelbeBex.DitchFra")
    Assert.Contains("DitchFRA Error (-2147221499): TargetSurface", text)
    Assert.DoesNotContain("Point", text)
  End Sub

  <Fact>
  Public Sub ReportFraTestDrawsTheDitchLayout()
    ' This runs without the sample drawing. From 0,0 the layout drops 0.5 over 0.333, runs 0.5
    ' along the bottom, and climbs back over 0.333.
    Dim text As String = Run("ReportFraTest" & vbLf)
    Assert.Contains("Point 1 1.000,0.000 DitchIn" & vbLf & "  Point 2 1.333,-0.500 TrenchBottom" & vbLf &
                    "  Point 3 1.833,-0.500 TrenchBottom" & vbLf & "  Point 4 2.167,0.000 TrenchBottom", text)
  End Sub

  <Fact>
  Public Sub CodedLinkMulti2ChainsItsLinksIntoAShape()
    ' Each dW/dZ pair moves from the previous point, starting at 0,100.5: 3.5,−0.07 gives
    ' 3.500,100.430; 0.5,−0.2 gives 4.000,100.230; −4,0 returns to offset 0.
    Dim text As String = Station0("TelbeBex.CodedLinkMulti2;NoOfLinks=3;dW1=3.5;dZ1=-0.07;dW2=0.5;dZ2=-0.2;dW3=-4;dZ3=0")
    Assert.Contains("Point 0 0.000,100.500 P0" & vbLf & "  Point 1 3.500,100.430 P1" & vbLf & "  Point 2 4.000,100.230 P2" & vbLf & "  Point 3 0.000,100.230 P3", text)
    Assert.Contains("Link 2 2-3 L3" & vbLf & "  Shape 0,1,2 Beton", text)
    ' Without NoOfLinks nothing is drawn, and a negative NoOfLinks is reported as an error.
    Assert.DoesNotContain("Point", Station0("TelbeBex.CodedLinkMulti2"))
    Assert.Contains("LinkMulti Error (NoOfOcurrencesOutOfRange): NoOfLinks", Station0("TelbeBex.CodedLinkMulti2;NoOfLinks=-1"))
    ' A step of width zero on the left still moves outward, by 0.001.
    Assert.Contains("Point 2 -1.001,100.400 P2", Station0("TelbeBex.CodedLinkMulti2;Side=1;NoOfLinks=2;dW1=1;dZ1=0;dW2=0;dZ2=-0.1"))
  End Sub

  <Fact>
  Public Sub EastWestMtwyTakesItsRightWidthFromTheTargetAlignment()
    ' Alignment 106 lies at y = −8, that is 8 to the right, which is where the right travel-way
    ' point 6 lands.
    Dim text As String = Station0("TelbeBex.EastWestMtwy;TargetSurface=100;WidthRightAlign=106")
    Assert.Contains("Point 2 -12.300,100.193 ETW", text)
    Assert.Contains("Point 6 8.000,100.300 ETW", text)
    Assert.Contains("Point 62 11.100,100.176 EShR", text)
    Assert.Contains("Shape", text)
  End Sub

  <Fact>
  Public Sub GenericShapeJoinsTheMarkedPoints()
    ' Points 4 to 6 repeat a, b and c (0,100.5; 4,98.5; 7,98.5), and the shape is made of the two
    ' links between them.
    Dim text As String = Station0(ThreeMarks.Concat({"TelbeBex.GenericShape;MarkedPointNames=a,b,c;ShapeCodes=Fill"}).ToArray())
    Assert.Contains("Point 4 0.000,100.500" & vbLf & "  Point 5 4.000,98.500" & vbLf & "  Point 6 7.000,98.500", text)
    Assert.Contains("Link 2 4-5" & vbLf & "  Link 3 5-6" & vbLf & "  Shape 2,3 Fill", text)
  End Sub

  <Fact>
  Public Sub Inters4PtsIntersectsTheLinesThroughTheMarkedPoints()
    ' The extra link climbs 1:1 for 2 from c, to 7 + 2/√2 = 8.414. The line from there through a
    ' falls 0.586 over 8.414. It reaches the level line b–c at 98.5, 2 below a, at 2 × 8.414 /
    ' 0.586 ≈ 28.728, the X point.
    Dim text As String = Station0(ThreeMarks.Concat({"TelbeBex.Link2PtsDist;SlopeRef=1;LengthLink=2",
      "TelbeBex.Inters4Pts;Seg1PtExtremCode=a;Seg2PtOriginCode=b;Seg2PtExtremCode=c;CodePoint=X;Seg1LinkCode=Top;Seg2LinkCode=Datum"}).ToArray())
    Assert.Contains("Point 5 8.414,99.914" & vbLf & "  Point 6 8.414,99.914" & vbLf & "  Point 7 28.728,98.500 X" & vbLf & "  Point 8 4.000,98.500", text)
    Assert.Contains("Link 3 6-7 Top" & vbLf & "  Link 4 8-7 Datum", text)
    ' Here the line from c through b and the line through b and c both lie along z = 98.5, so they
    ' have no single crossing.
    Assert.Contains("Inters4Pts Error (GeometryTooComplicated)", Station0(ThreeMarks.Concat({"TelbeBex.Inters4Pts;Seg1PtExtremCode=b;Seg2PtOriginCode=b;Seg2PtExtremCode=c"}).ToArray()))
  End Sub

  <Fact>
  Public Sub Link2PtsDistRunsAtItsSlopeOrTowardItsMarkedPoint()
    ' 0.707 = 1/√2: with no parameters the link is 1 long at 45°, up and to the right.
    Assert.Contains("Point 1 0.707,101.207" & vbLf & "  Link 0 0-1 Top,Datum", Station0("TelbeBex.Link2PtsDist"))
    Dim text As String = Station0("MarkPoint;PointName=top", "TelbeBex.LinkAngleDist;SlopeRef=0;AngleFromSeg=0;LengthLink=2",
                                  "TelbeBex.Link2PtsDist;MarkedPointName=top;LengthLink=3;CodePoint=Toe")
    ' From 2,100.5 the link heads toward top at 0,100.5 and keeps its length 3, so it passes top
    ' and ends at −1.
    Assert.Contains("Point 3 -1.000,100.500 Toe", text)
  End Sub

  <Fact>
  Public Sub LinkAngleDistTurnsFromItsReferenceSlope()
    Assert.Contains("Point 1 0.707,101.207" & vbLf & "  Link 0 0-1 Top,Datum", Station0("TelbeBex.LinkAngleDist"))
    Assert.Contains("Point 1 0.960,100.218" & vbLf & "  Link 0 0-1 Top,Datum", Station0("TelbeBex.LinkAngleDist;AngleFromSeg=0.5"))
    Assert.Contains("Point 1 0.000,101.500 Crown", Station0("TelbeBex.LinkAngleDist;SlopeRef=0;CodePoint=Crown;OmitLink=1"))
    ' Aimed at a point marked 2 to its left, the link runs toward it.
    Assert.Contains("Point 3 -1.000,100.500", Station0("MarkPoint;PointName=top", "TelbeBex.LinkAngleDist;SlopeRef=0;AngleFromSeg=0;LengthLink=2",
                                                       "TelbeBex.LinkAngleDist;MarkedPointName=top;AngleFromSeg=0;LengthLink=3"))
  End Sub

End Class
