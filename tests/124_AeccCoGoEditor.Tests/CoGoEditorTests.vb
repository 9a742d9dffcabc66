Imports System.IO
Imports System.Windows.Forms
Imports AeccCoGoEditor
Imports CadApplication = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Land.DatabaseServices
Imports Xunit

''' <summary>
''' AeccCoGoEditor through the CadHost stand-in: COGO point 1 (handle 100) at 5000,5000 is the
''' control point of rectangle.trvx; the editor is driven as a user drives it.
''' </summary>
Public Class CoGoEditorTests

    ''' <summary>
    ''' Commands that create COGO point 1 at 5000,5000 (handle 100); the empty strings accept the
    ''' prompts that follow. Most runs put this in front, so the control point of rectangle.trvx
    ''' exists before the editor starts.
    ''' </summary>
    Private Shared ReadOnly PointOne() As String = {"CREATEPOINTS", "5000,5000,0", "", "", ""}

    ''' <summary>
    ''' Any file left over from an earlier run is deleted first, so a later read can only see what
    ''' this run wrote.
    ''' </summary>
    Private Shared Function Temp(name As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), "124-" & name)
        IO.File.Delete(file)
        Return file
    End Function

    ''' <summary>
    ''' Adjustment index 1 is the compass rule that the test name and the comment below refer to.
    ''' The closure numbers are consistent with each other: 700.0100 / 19414.7842 ≈ 0.03606, which
    ''' the report shows to three places as 0.036.
    ''' </summary>
    <Fact>
    Public Sub OpensATraverseChecksItsClosureAndSavesTheCompassAdjustmentReport()
        Dim report As String = Temp("report.txt")
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    SelectAdjustment(f, 1)
                                    Click(f, "CheckButton")
                                End Sub).ChooseFile(Sample("rectangle.trvx")) _
              .On("TraverseReports", Sub(r) Click(r, "SaveAsButton", "ToolStrip1")).ChooseFile(report) _
              .On("DialogBase", AddressOf CloseAll)
        ' After the point is created, the editor command opens DialogBase, and the handlers run in
        ' the order they were registered. Each ChooseFile answers the file dialog opened by the
        ' click before it.
        script.Run(PointOne.Concat({"AeccCoGoEditor"}).ToArray())

        ' Checked first, so a run whose forms were not all answered fails here and not later on a
        ' missing report file.
        Assert.False(script.TimedOut)
        Dim text As String = File.ReadAllText(report)
        Assert.Contains("AECCTRT_STR_TOTAL_TRAVERSE_LENGTH = 700.0100", text)
        Assert.Contains("AECCTRT_STR_ERROR_IN_CLOSURE = 0.036", text)
        Assert.Contains("AECCTRT_STR_CLOSURE_IS_ONE_PART_IN = 19414.7842", text)
        Assert.Contains("AECCTRT_STR_DIRECTION_OF_ERROR = N 03°41'24.24"" W", text)
        ' the compass rule brings the last corner onto the point of closure
        Assert.Contains("4925.002                5129.887", text)
        ' The report lists northing before easting: 4925.002, 5129.887 is the same corner as the
        ' polyline vertex 5129.8870,4925.0023 in the polyline test. The closing corner comes back
        ' exactly onto the start at 5000,5000.
        Assert.Contains("5000.000                5000.000", text)
    End Sub

    ''' <summary>
    ''' The three ChooseFile answers go, in order, to Open, the first Save As (new layout) and the
    ''' second Save As (old layout). The handle 101 on the command line answers the pick started by
    ''' clicking cell (2, 1).
    ''' </summary>
    <Fact>
    Public Sub SavesTheTraverseInTheNewAndTheOldFileLayout()
        Dim newLayout As String = Temp("saved.trvx")
        Dim oldLayout As String = Temp("saved.trv")
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    Click(f, "SaveAsButton")
                                    ClickCell(Grid(f, "dataGridPoints"), 2, 1)
                                    Click(f, "SaveAsButton")
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("rectangle.trvx")).ChooseFile(newLayout).ChooseFile(oldLayout)
        ' the point of closure is picked as COGO point 2 before the old layout is saved
        script.Run(PointOne.Concat({"CREATEPOINTS", "5300,5400,0", "", "", "", "AeccCoGoEditor", "101"}).ToArray())

        ' Saving the new layout unchanged reproduces the sample's text exactly.
        Assert.Equal(File.ReadAllText(Sample("rectangle.trvx")), File.ReadAllText(newLayout))
        ' The old layout starts with a header line, then the numbers of the points in rows 0 and 1
        ' of the points grid. Those rows are the point of beginning (1) and the point of closure
        ' (2) picked before the save.
        Assert.Equal({"""Record Data file""", """1""", """2"""}, File.ReadAllLines(oldLayout).Take(3))
    End Sub

    ''' <summary>
    ''' The sides from oldstyle.trv do not quite close: 200.00 against 200.03 and 150.00 against
    ''' 149.98. The editor shows them as read, without adjusting them.
    ''' </summary>
    <Fact>
    Public Sub OpensAnOldLayoutFileWithItsControlPointsAndSides()
        Dim rows As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    Dim points As DataGridView = Grid(f, "dataGridPoints")
                                    rows.Add(points(1, 0).Value & " " & points(3, 0).Value & "," & points(4, 0).Value)
                                    Dim sides As DataGridView = Grid(f)
                                    ' The loop stops at RowCount - 2 because the grid's last row
                                    ' is its empty new row.
                                    For row As Integer = 0 To sides.RowCount - 2
                                        rows.Add(sides(1, row).Value & " " & sides(2, row).Value)
                                    Next
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("oldstyle.trv"))
        script.Run(PointOne.Concat({"AeccCoGoEditor"}).ToArray())

        Assert.Equal({"1 5000.0000,5000.0000", "N 30 E 200.00", "S 60 E 150.00", "S 30 W 200.03", "N 60 W 149.98"}, rows)
    End Sub

    ''' <summary>
    ''' Clicking column 2 of row 0, then of row 1, picks COGO points: the answers 100 and 101 give
    ''' points 1 and 2. Clicking column 5 of row 0 picks the location 10,20 instead.
    ''' </summary>
    <Fact>
    Public Sub PicksTheControlPointsFromCogoPointsAndFromALocation()
        Dim seen As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Dim points As DataGridView = Grid(f, "dataGridPoints")
                                    Dim traverse As Traverse = CType(f, DialogBase).g_Traverse
                                    ClickCell(points, 2, 0)
                                    ClickCell(points, 2, 1)
                                    seen.Add(points(1, 0).Value & " " & XY(traverse.pPOB.pt) & " / " & points(1, 1).Value & " " & XY(traverse.pPOC.pt))
                                    ClickCell(points, 5, 0)
                                    ' After the location pick, the Yes answer to the prompt makes
                                    ' the point of closure the same location as the point of
                                    ' beginning. So both read 10,20, and column 3 of row 1 shows
                                    ' its X.
                                    seen.Add(XY(traverse.pPOB.pt) & " / " & XY(traverse.pPOC.pt) & " " & points(3, 1).Value)
                                    CloseAll(f)
                                End Sub).Answer(DialogResult.Yes)
        script.Run(PointOne.Concat({"CREATEPOINTS", "5300,5400,0", "", "", "", "AeccCoGoEditor", "100", "101", "10,20"}).ToArray())

        Assert.Equal({"1 5000.0000,5000.0000 / 2 5300.0000,5400.0000", "10.0000,20.0000 / 10.0000,20.0000 10.0000"}, seen)
        ' Only one message box appears, and its two message keys are joined by a line break. Its
        ' Yes is the answer registered by Answer.
        Assert.Equal({"AECCTRT_STR_USE_POB_AS_POC" & vbCrLf & "AECCTRT_STR_CREATE_CLOSED_TRAVERSE"}, script.Messages)
    End Sub

    ''' <summary>
    ''' The polyline and the COGO points come from the traverse after the compass adjustment (index
    ''' 1), not from the raw sides.
    ''' </summary>
    <Fact>
    Public Sub AddsTheAdjustedTraverseAsAPolylineAndItsCornersAsCogoPoints()
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    SelectAdjustment(f, 1)
                                    Click(f, "AddTraverseAsPolylineButton")
                                    Click(f, "AddCOGOPointsButton")
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("rectangle.trvx"))
        script.Run(PointOne.Concat({"AeccCoGoEditor"}).ToArray())

        Dim db As Database = CadApplication.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
            Dim pline As Polyline = ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline)().Single()
            ' There are five vertices because the last one repeats the start. The fourth vertex is
            ' the adjusted corner that the report test prints as 4925.002, 5129.887.
            Assert.Equal({"5000.0000,5000.0000", "5099.9993,5173.2154", "5229.9027,5098.2231", "5129.8870,4925.0023", "5000.0000,5000.0000"},
                         Enumerable.Range(0, pline.NumberOfVertices).Select(Function(i) XY(pline.GetPoint3dAt(i))))
            Dim cogo = CivilApplication.ActiveDocument.GetAllPointIds().Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), PointEntity)).ToList()
            ' Point 1 already existed and has no description. The new points are numbered on from
            ' 2, and the start gets its own point 6 as corner 1. Point 4, "tree", is not a
            ' polyline vertex.
            Assert.Equal({"1 5000.0000,5000.0000 ", "2 5099.9993,5173.2154 corner 2", "3 5229.9027,5098.2231 corner 3", "4 5229.9038,5148.2051 tree",
                          "5 5129.8870,4925.0023 corner 4", "6 5000.0000,5000.0000 corner 1"},
                         cogo.Select(Function(p) p.PointNumber & " " & XY(p.Location) & " " & p.RawDescription))
        End Using
    End Sub

    ''' <summary>
    ''' PLINE draws a closed polyline (handle 100), and the handler later adds an open 3D polyline
    ''' (handle 101). The two CreateFromPolyline clicks take them in that order from the answers 100
    ''' and 101.
    ''' </summary>
    <Fact>
    Public Sub BuildsTheTraverseFromAPolyline()
        Dim ends As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "CreateFromPolyline")
                                    ends.AddRange(Legs(f).Select(Function(leg) XY(leg.ePt)))
                                    ends.Add(XY(CType(f, DialogBase).g_Traverse.pPOC.pt))
                                    ' then an open 3D polyline (handle 101) in place of those sides
                                    Dim db As Database = CadApplication.DocumentManager.MdiActiveDocument.Database
                                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                                        Dim ms As BlockTableRecord = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForWrite), BlockTableRecord)
                                        ms.AppendEntity(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(100, 100, 5), New Point3d(130, 100, 7), New Point3d(130, 140, 9)}), False))
                                        tr.Commit()
                                    End Using
                                    ' For the open polyline every segment becomes a side, and the
                                    ' point of closure is its last vertex, 130,140. So the last
                                    ' side's end and the closure point coincide.
                                    Click(f, "CreateFromPolyline")
                                    ends.AddRange(Legs(f).Select(Function(leg) XY(leg.ePt)))
                                    ends.Add(XY(CType(f, DialogBase).g_Traverse.pPOC.pt))
                                    ' with polyline updating on, a longer second side moves its end vertex
                                    Click(f, "UpdatePolyline")
                                    ' The distance of the second side is raised from 40 to 50.
                                    ' Moving the current cell ends the edit and commits the value,
                                    ' as a DataGridView does when focus leaves a cell.
                                    TypeInto(Grid(f), 2, 1, "50")
                                    Grid(f).CurrentCell = Grid(f)(5, 1)
                                    CloseAll(f)
                                End Sub).Answer(DialogResult.Yes)
        script.Run("PLINE", "1000,1000", "1300,1000", "1300,1400", "C", "AeccCoGoEditor", "100", "101")
        Dim drawing As Database = CadApplication.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = drawing.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(drawing), OpenMode.ForRead), BlockTableRecord)
            ' The second side runs north from 130,100, so a length of 50 moves its end vertex from
            ' 130,140 to 130,150. The vertex keeps its elevation of 9.
            Assert.Equal(New Point3d(130, 150, 9), ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline3d)().Single().EndPoint)
        End Using

        ' a closed polyline: its closing side is not a row, its start is the point of closure
        Assert.Equal({"1300.0000,1000.0000", "1300.0000,1400.0000", "1000.0000,1000.0000",
                      "130.0000,100.0000", "130.0000,140.0000", "130.0000,140.0000"}, ends)
    End Sub

    ''' <summary>
    ''' The bulge of a polyline vertex is tan(Δ/4) for the arc that leaves it. A quarter circle
    ''' gives tan(22.5°) ≈ 0.4142, and rewriting the vertices must leave that value on the second
    ''' vertex.
    ''' </summary>
    <Fact>
    Public Sub UpdatingThePolylineReplacesItsVerticesAndKeepsItsArcs()
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    ' a side east, then a quarter circle to the north (handle 100)
                                    Dim db As Database = CadApplication.DocumentManager.MdiActiveDocument.Database
                                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                                        Dim pline As New Polyline()
                                        pline.AddVertexAt(0, New Point2d(1000, 1000), 0, 0, 0)
                                        pline.AddVertexAt(1, New Point2d(1300, 1000), Math.Tan(Math.PI / 8), 0, 0)
                                        pline.AddVertexAt(2, New Point2d(1300, 1400), 0, 0, 0)
                                        CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForWrite), BlockTableRecord).AppendEntity(pline)
                                        tr.Commit()
                                    End Using
                                    Click(f, "CreateFromPolyline")
                                    Click(f, "UpdatePolyline")
                                    CloseAll(f)
                                End Sub)
        ' No COGO point is created in this run, so the polyline drawn by the handler gets handle
        ' 100, which answers the pick.
        script.Run("AeccCoGoEditor", "100")

        ' Exactly one polyline remains, so the update rewrote the existing polyline rather than
        ' adding another one.
        Assert.Equal({"1000.0000,1000.0000 0.0000", "1300.0000,1000.0000 0.4142", "1300.0000,1400.0000 0.0000"}, Polylines().Single())
    End Sub

    <Fact>
    Public Sub APolylineKeepsTheArcOfACurveAfterASideShot()
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    Click(f, "AddTraverseAsPolylineButton")
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("sideshot.trvx"))
        ' The editor starts with no control point, and the sample alone places the traverse.
        script.Run("AeccCoGoEditor")

        ' line E 100, a side shot (no vertex), tangent curve R 100 Δ 90° to the left
        Assert.Equal({"1000.0000,1000.0000 0.0000", "1100.0000,1000.0000 0.4142", "1200.0000,1100.0000 0.0000"}, Polylines().Single())
    End Sub

    ''' <summary>Each polyline of the drawing as its vertices and their bulges.</summary>
    Private Shared Function Polylines() As List(Of String())
        ' Each vertex is formatted as its X,Y followed by the bulge to four places. The bulge at
        ' vertex i belongs to the segment from vertex i to vertex i + 1.
        Dim db As Database = CadApplication.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead), BlockTableRecord)
            Return ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline)().Select(
                Function(p) Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) XY(p.GetPoint3dAt(i)) & " " & p.GetBulgeAt(i).ToString("0.0000")).ToArray()).ToList()
        End Using
    End Function

    ''' <summary>
    ''' The distance precision combo is set twice, first to index 1 and then to index 4. The first
    ''' side's distance of 200 is read after each change.
    ''' </summary>
    <Fact>
    Public Sub SettingsChangeThePrecisionTheSidesAreShownWith()
        Dim shown As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    Click(f, "SettingsButton")
                                    shown.Add(CStr(Grid(f)(2, 0).Value))
                                    Click(f, "SettingsButton")
                                    shown.Add(CStr(Grid(f)(2, 0).Value))
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("rectangle.trvx")) _
              .On("SettingsForm", Sub(s)
                                      FormScript.Control(Of ComboBox)(s, "cboDistance").SelectedIndex = 1
                                      FormScript.Control(Of Button)(s, "OKButton").PerformClick()
                                  End Sub) _
              .On("SettingsForm", Sub(s)
                                      FormScript.Control(Of ComboBox)(s, "cboDistance").SelectedIndex = 4
                                      FormScript.Control(Of Button)(s, "OKButton").PerformClick()
                                  End Sub)
        script.Run(PointOne.Concat({"AeccCoGoEditor"}).ToArray())

        ' Index 1 showed one decimal and index 4 showed four, and the grid was redrawn each time
        ' OK closed the settings.
        Assert.Equal({"200.0", "200.0000"}, shown)
    End Sub

    ''' <summary>
    ''' Before the calculator opens, the current cell is set to row 1, column 3 of the sides grid,
    ''' which is the radius column of the second side. The calculator then works on that side.
    ''' </summary>
    <Fact>
    Public Sub CurveCalculatorSetsTheCurveOfTheCurrentSide()
        Dim arc As Double
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    Grid(f).CurrentCell = Grid(f)(3, 1)
                                    Click(f, "GridCalculatorButton", "GridToolStrip")
                                    arc = Legs(f)(1).Length()
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("curves.trvx")) _
              .On("CurveCalculator", Sub(c)
                                         ' the radius 100 of the side is held; an arc length of 200 makes the angle 2 radians
                                         Dim length As TextBox = FormScript.Control(Of TextBox)(c, "ArcLengthText")
                                         length.Text = "200"
                                         ' OnLeave is protected, so it is invoked through
                                         ' reflection. That runs the box's Leave handling as if
                                         ' focus had moved away, which a test cannot do by typing.
                                         GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(length, {EventArgs.Empty})
                                         FormScript.Control(Of Button)(c, "OKButton").PerformClick()
                                     End Sub)
        script.Run("AeccCoGoEditor")

        ' With the radius held at 100, an arc of 200 means an angle of 2 radians, and 100 × 2 =
        ' 200 is the length of the second leg.
        Assert.Equal(200.0, arc, 2)
    End Sub

    <Fact>
    Public Sub TypesTheStartPointAndTheSidesIntoTheGridsNewRow()
        Dim ends As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Dim points As DataGridView = Grid(f, "dataGridPoints")
                                    ' Columns 3 and 4 of the points grid's first row take the
                                    ' start's X and Y. Moving to row 1 commits them.
                                    TypeInto(points, 3, 0, "1000")
                                    TypeInto(points, 4, 0, "2000")
                                    points.CurrentCell = points(1, 1)
                                    Dim sides As DataGridView = Grid(f)
                                    TypeInto(sides, 1, 0, "N 90 E")
                                    TypeInto(sides, 2, 0, "300")
                                    TypeInto(sides, 1, 1, "N 0 E")
                                    TypeInto(sides, 2, 1, "200")
                                    ' BeginEdit(True) on the side-type cell creates the combo
                                    ' editing control, so SelectedIndex can be set as a user would
                                    ' choose it.
                                    sides.CurrentCell = sides(0, 2)
                                    sides.BeginEdit(True)
                                    CType(sides.EditingControl, ComboBox).SelectedIndex = 1 ' a tangent curve
                                    TypeInto(sides, 3, 2, "100")
                                    TypeInto(sides, 4, 2, "90")
                                    sides.CurrentCell = sides(5, 2)
                                    ends.AddRange(Legs(f).Select(Function(leg) XY(leg.ePt)))
                                    CloseAll(f)
                                End Sub)
        script.Run("AeccCoGoEditor")

        ' The sides are traced from 1000,2000. N 90 E 300 reaches 1300,2000, and N 0 E 200 reaches
        ' 1300,2200. The tangent curve of R 100 and Δ 90 turns left about 1200,2200 and ends at
        ' 1200,2300.
        Assert.Equal({"1300.0000,2000.0000", "1300.0000,2200.0000", "1200.0000,2300.0000"}, ends)
    End Sub

    <Fact>
    Public Sub ADirectionOfTheFirstSideGivenAsAnAngleIsRefused()
        Dim seen As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    ' typed into the new row, then over the bearing of the side
                                    TypeInto(Grid(f), 1, 0, "45")
                                    TypeInto(Grid(f), 2, 0, "300")
                                    Grid(f).CurrentCell = Grid(f)(5, 0)
                                    ' The refused "45" leaves the direction cell empty and creates
                                    ' no leg.
                                    seen.Add("[" & CStr(Grid(f)(1, 0).Value) & "] " & String.Join(" ", Legs(f).Select(Function(leg) XY(leg.ePt))))
                                    ' With no start point typed, the first side starts at 0,0, so
                                    ' N 90 E 300 ends at 300,0.
                                    TypeInto(Grid(f), 1, 0, "N 90 E")
                                    Grid(f).CurrentCell = Grid(f)(5, 0)
                                    TypeInto(Grid(f), 1, 0, "45")
                                    Grid(f).CurrentCell = Grid(f)(5, 0)
                                    ' The second refusal empties the cell again, but the leg keeps
                                    ' its earlier direction and still ends at 300,0.
                                    seen.Add("[" & CStr(Grid(f)(1, 0).Value) & "] " & String.Join(" ", Legs(f).Select(Function(leg) XY(leg.ePt))))
                                    CloseAll(f)
                                End Sub)
        script.Run("AeccCoGoEditor")

        Assert.Equal({"[] ", "[] 300.0000,0.0000"}, seen)
        ' Both refusals show the same message box, so there is only one distinct text.
        Assert.Equal("AECCTRT_STR_ANGLE_CANNOT_BE_SPECIFIED_FOR_FIRST_SIDE" & vbCrLf & "AECCTRT_STR_ENTER_DIRECTION_AT_ROW1", script.Messages.Distinct().Single())
    End Sub

    ''' <summary>
    ''' Only the first solution button is pressed. The expected ends follow from that choice.
    ''' </summary>
    <Fact>
    Public Sub UnknownDirectionsAreSolvedWithTheSolutionTheUserPicks()
        Dim ends As New List(Of String)
        Dim script As New FormScript()
        script.On("DialogBase", Sub(f)
                                    Click(f, "OpenButton")
                                    ' any edit makes the editor look for unknowns and solve them
                                    Type(Grid(f), 5, 0, "start")
                                    ' ePtA is read for each leg, not ePt.
                                    ends.AddRange(Legs(f).Select(Function(leg) XY(leg.ePtA)))
                                    CloseAll(f)
                                End Sub).ChooseFile(Sample("unknowns.trvx")) _
              .On("SolutionForm", Sub(s) FormScript.Control(Of Button)(s, "Solution1Button").PerformClick())
        script.Run("AeccCoGoEditor")

        Assert.False(script.TimedOut)
        ' sides of 400 and 500 close the 300 gap back to the start from either side of it
        Assert.Equal({"1212.1320,1212.1320", "1494.9747,929.2893", "1000.0000,1000.0000"}, ends)
    End Sub

    <Fact>
    Public Sub TheReportLayoutChoosesTheSectionsOfTheReport()
        Dim reports As New List(Of String)
        Dim script As New FormScript()
        ' Each click on ReportSettingsButton opens ReportLayoutForm, and the two layout handlers
        ' answer the first and second opening in turn.
        script.On("DialogBase", Sub(f) Click(f, "OpenButton")).ChooseFile(Sample("rectangle.trvx")) _
              .On("DialogBase", Sub(f) Click(f, "CheckButton")) _
              .On("TraverseReports", Sub(r)
                                         Click(r, "ReportSettingsButton", "ToolStrip1")
                                         ' gText is read through FormScript.Field after each
                                         ' layout change. It holds the report text that the
                                         ' section checks below search.
                                         reports.Add(CStr(FormScript.Field(r, "gText")))
                                         Click(r, "ReportSettingsButton", "ToolStrip1")
                                         reports.Add(CStr(FormScript.Field(r, "gText")))
                                         CloseAll(r)
                                     End Sub) _
              .On("ReportLayoutForm", Sub(l)
                                          ' take the input data (third) section out
                                          FormScript.Control(Of ListBox)(l, "listUsed").SelectedIndex = 2
                                          FormScript.Control(Of Button)(l, "buttonRemove").PerformClick()
                                          FormScript.Control(Of Button)(l, "buttonOK").PerformClick()
                                      End Sub) _
              .On("ReportLayoutForm", Sub(l)
                                          ' and put it back in its place
                                          FormScript.Control(Of ListBox)(l, "listAvailable").SelectedIndex = 0
                                          ' listAvailable index 0 is added back at the position
                                          ' selected in listUsed, index 2. That puts it before the
                                          ' traverse data again, as the last check confirms.
                                          FormScript.Control(Of ListBox)(l, "listUsed").SelectedIndex = 2
                                          FormScript.Control(Of Button)(l, "buttonAdd").PerformClick()
                                          FormScript.Control(Of Button)(l, "buttonOK").PerformClick()
                                      End Sub)
        script.Run(PointOne.Concat({"AeccCoGoEditor"}).ToArray())

        Assert.False(script.TimedOut)
        Assert.DoesNotContain("AECCTRT_STR_INPUT_DATA---", reports(0))
        Assert.Contains("AECCTRT_STR_TRAVERSE_DATA---", reports(0))
        Assert.Contains("AECCTRT_STR_INPUT_DATA---", reports(1))
        Assert.True(reports(1).IndexOf("AECCTRT_STR_INPUT_DATA---") < reports(1).IndexOf("AECCTRT_STR_TRAVERSE_DATA---"))
    End Sub
End Class
