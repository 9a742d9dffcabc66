Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Land.DatabaseServices
Imports Xunit
Imports S = Session

Public Class HecRasTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own Guid-named folder,
    ''' made in New and deleted with all its contents in Dispose.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "hf-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    ' creek.txt: surface "Valley" (100), z = 90 + 0.01 x + 0.1 |y - 50|; siteless alignment "Creek"
    ' (102) from (0,50) to (1000,50); sample line group "Sections" (103) with lines at stations 500,
    ' 100 and 900 (in that order), 40 units to each side (104-106).
    <Fact>
    Public Sub ExportWritesTheReachAndTheSampleLineSectionsOnTheSurface()
        ' This is the path without an extension; the export adds ".geo", which is the file read
        ' back below.
        Dim geo As String = Path.Combine(folder, "creek")
        Dim session As New Session
        ' One step fills the river name and then presses Export and OK on the same dialog; the
        ' script answers the export's path prompt with geo.
        session.On("AlignToHECRAS", Sub(f)
                                        S.Control(Of TextBox)(f, "EBRiverName").Text = "Clear Creek"
                                        S.Click(f, "Export")
                                        S.Click(f, "Button_OK")
                                    End Sub).
            Run(S.Script("creek.txt", "AeccExportHECRAS", geo))

        Dim lines As String() = File.ReadAllLines(geo & ".geo")
        ' The first line of the export is the river name typed into EBRiverName.
        Assert.Equal("Clear Creek", lines(0))
        Assert.Contains("NUMBER OF CROSS-SECTIONS: 3", lines)
        ' Reach ends: x, y, surface elevation, node; centerline points add their station.
        Assert.Equal({"Endpoint: 0, 50, 90, 1", "Endpoint: 1000, 50, 100, 2"}, lines.Where(Function(l) l.StartsWith("Endpoint:")))
        ' Both endpoints follow from z = 90 + 0.01 x + 0.1 |y - 50| with y = 50: at x = 0 the
        ' elevation is 90, and at x = 1000 it is 90 + 10 = 100, which this centerline point
        ' repeats before its station of 1000.
        Assert.Contains("1000, 50, 100, 1000", lines)
        ' Sections in station order, each with the reach length from the one before.
        Assert.Equal({"STATION: 100", "STATION: 500", "REACH LENGTHS: 400, 400, 400", "STATION: 900", "REACH LENGTHS: 400, 400, 400"},
                     lines.Where(Function(l) l.StartsWith("STATION:") OrElse l.StartsWith("REACH LENGTHS:")))
        ' The surface along the 500 section, left (y = 90) to right, with the grid-line crossings.
        Dim at500 As Integer = Array.IndexOf(lines, "STATION: 500")
        ' The search starts at the 500 station so that the SURFACE LINE of the earlier 100 section
        ' is skipped.
        Dim surface As Integer = Array.IndexOf(lines, "SURFACE LINE:", at500)
        ' At x = 500 the surface is 95 + 0.1 |y - 50|, so y = 90 gives 99, y = 75 gives 97.5, y =
        ' 50 gives 95, and the points mirror back down to 99 at y = 10; a blank line and END:
        ' close the block.
        Assert.Equal({"500, 90, 99", "500, 75, 97.5", "500, 50, 95", "500, 25, 97.5", "500, 10, 99", "", "END:"}, lines.Skip(surface + 1).Take(7))
    End Sub

    <Fact>
    Public Sub ExportWithBanksGivesTheirCrossingsAsFractionsOfEachSampleLine()
        ' Session takes one queued step per timer tick, so the three steps on the same dialog run
        ' in order, each after the previous one has been posted to the form.
        Dim geo As String = Path.Combine(folder, "banks")
        Dim session As New Session
        session.On("AlignToHECRAS", Sub(f)
                                        ' The polylines at y = 80 and y = 20 lie 10 and 70 units
                                        ' along each 80-unit sample line from its y = 90 end,
                                        ' which gives the bank fractions 10/80 = 0.125 and 70/80 =
                                        ' 0.875 expected in the export.
                                        S.Control(Of CheckBox)(f, "CHKBanks").Checked = True
                                        S.Control(Of CheckBox)(f, "TB_LeftBank").Checked = True
                                    End Sub).
            On("AlignToHECRAS", Sub(f)
                                    S.Control(Of CheckBox)(f, "TB_RightBank").Checked = True
                                End Sub).
            On("AlignToHECRAS", Sub(f)
                                    ' The script draws both polylines, each ended by an empty
                                    ' line, then answers the export's two prompts with their
                                    ' handles, 107 and 108, before the output path.
                                    S.Click(f, "Export")
                                    S.Click(f, "Button_OK")
                                End Sub).
            Run(S.Script("creek.txt", "PLINE", "0,80", "1000,80", "", "PLINE", "0,20", "1000,20", "", "AeccExportHECRAS", "107", "108", geo))

        ' Bank lines 10 units inside the 80-unit sample lines; the polylines became bank alignments.
        Assert.Equal(3, File.ReadAllLines(geo & ".geo").Count(Function(l) l = "BANK POSITIONS: 0.125, 0.875"))
        ' The transaction is only read from and never committed.
        Using tr As Transaction = S.Database.TransactionManager.StartTransaction()
            Dim names = CivilApplication.ActiveDocument.GetAlignmentIds().Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Alignment).Name).ToList()
            Assert.Contains("<--Creek", names)
            Assert.Contains("-->Creek", names)
        End Using
    End Sub

    ' creek.sdf: stream "Creek" from (1000,150) down to (0,50), sections at river stations 900, 500
    ' and 100, water surfaces "PF 1" and "PF 2".
    <Fact>
    Public Sub ImportCreatesTheStreamAlignmentAndOneProfilePerWaterSurface()
        ' The counts are captured inside the handler because the dialog has closed by the time Run
        ' returns.
        Dim counts As String = ""
        Dim session As New Session
        session.On("AeccHECRASImport", Sub(f)
                                           ' Layers of the stream and of a profile that are there already, in other letter case, are used.
                                           Using tr As Transaction = S.Database.TransactionManager.StartTransaction()
                                               ' The layers are committed before Browse, so the
                                               ' import finds them already present under
                                               ' differently cased names.
                                               Dim layers As LayerTable = CType(tr.GetObject(S.Database.LayerTableId, OpenMode.ForWrite), LayerTable)
                                               For Each name As String In {"CREEK", "creek-pf 2"}
                                                   Dim layer As New LayerTableRecord With {.Name = name}
                                                   layers.Add(layer)
                                                   tr.AddNewlyCreatedDBObject(layer, True)
                                               Next
                                               tr.Commit()
                                           End Using
                                           ' With FILEDIA set to 0, the import asks for its file
                                           ' at the command line, and the script's last line
                                           ' answers with the sample path.
                                           S.Click(f, "Browse")
                                           counts = S.Control(Of ComboBox)(f, "Streamnames").Text & " " & S.Control(Of TextBox)(f, "SectCount").Text & " " & S.Control(Of TextBox)(f, "ProfCount").Text.Trim()
                                           ' Import shows a message box, which the next step
                                           ' confirms; the import dialog then comes back and is
                                           ' closed with OK.
                                           S.Click(f, "ImportButton")
                                       End Sub).
            On("MessageBoxForm", AddressOf S.Ok).
            On("AeccHECRASImport", Sub(f) S.Click(f, "OKButton")).
            Run("SETVAR", "FILEDIA", "0", "AeccImportHECRAS", Path.Combine(S.Samples, "creek.sdf"))

        ' The stream name, its 3 sections and the 2 water surfaces "PF 1" and "PF 2".
        Assert.Equal("Creek 3 2", counts)
        Using tr As Transaction = S.Database.TransactionManager.StartTransaction()
            ' No drawing script is run in this session, so the first alignment is taken to be the
            ' imported stream.
            Dim creek As Alignment = CType(tr.GetObject(CivilApplication.ActiveDocument.GetAlignmentIds()(0), OpenMode.ForRead), Alignment)
            Assert.Equal("Creek", creek.Name)
            Assert.Equal("AeccHF_RASimport", CType(tr.GetObject(creek.SiteId, OpenMode.ForRead), Site).Name)
            ' Reversed after creation: stationing starts at the downstream end, as river stations do.
            Dim station, offset As Double
            ' (0,50) is the downstream end, so after the reversal it sits at station 0, checked to
            ' 6 decimals.
            creek.StationOffset(0, 50, station, offset)
            Assert.Equal(0.0, station, 6)
            ' Each profile has one PVI per section, at river stations 100, 500 and 900, with that
            ' water surface's elevation.
            Dim profiles As String() = creek.GetProfileIds().Cast(Of ObjectId)().
                Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Profile)).
                Select(Function(p) p.Name & ": " & String.Join(" ", p.PVIs.Cast(Of ProfilePVI)().Select(Function(v) v.Station & "/" & v.Elevation))).ToArray()
            Assert.Equal({"PF 1: 100/92.5 500/97.5 900/101.5", "PF 2: 100/93.5 500/98.75 900/102.25"}, profiles)
            ' One water-surface extent line per section and profile, on the stream's profile layer.
            Assert.Equal(3, S.Entities(Of Line)(tr).Where(Function(l) l.Layer = "creek-pf 2" AndAlso l.StartPoint.Z = l.EndPoint.Z).Count())
        End Using
    End Sub

    ' A geometry export without water surfaces: no line of a cross-section block is longer than its
    ' marker line, and each section is counted.
    <Fact>
    Public Sub BrowseCountsEachSectionOfAFileWithShortSectionLines()
        Dim sdf As String = Path.Combine(folder, "short.sdf")
        ' The file is built with no profiles and three cross-section blocks of three lines each,
        ' so none of their lines is longer than the marker line.
        File.WriteAllLines(sdf, {"# RAS export", "  NUMBER OF PROFILES: 0", "  PROFILE NAMES:", " STREAM ID: Creek", "ENDSTREAMNETWORK:"}.
            Concat(Enumerable.Repeat({"  CROSS-SECTION:", "    STREAM ID: Creek", "  END:"}, 3).SelectMany(Function(l) l)).Concat({"END CROSS-SECTIONS:"}))
        Dim counts As String = ""
        Dim session As New Session
        session.On("AeccHECRASImport", Sub(f)
                                           S.Click(f, "Browse")
                                           counts = S.Control(Of ComboBox)(f, "Streamnames").Text & " " & S.Control(Of TextBox)(f, "SectCount").Text
                                           ' OK closes the dialog without importing; only the
                                           ' counts that Browse filled in are checked.
                                           S.Click(f, "OKButton")
                                       End Sub).
            Run("SETVAR", "FILEDIA", "0", "AeccImportHECRAS", sdf)

        Assert.Equal("Creek 3", counts)
    End Sub

    <Fact>
    Public Sub ImportRejectsAFileThatIsNoRiverAnalysisExport()
        Dim shown As String = ""
        ' -1 differs from any item count, so a 0 read back shows that the handler really looked at
        ' the combo box.
        Dim streams As Integer = -1
        Dim session As New Session
        session.On("AeccHECRASImport", Sub(f)
                                           S.Click(f, "Browse")
                                           shown = S.Control(Of TextBox)(f, "FileName").Text
                                           streams = S.Control(Of ComboBox)(f, "Streamnames").Items.Count
                                           S.Click(f, "OKButton")
                                       End Sub).
            Run("SETVAR", "FILEDIA", "0", "AeccImportHECRAS", Path.Combine(S.Samples, "creek.txt"))

        ' Instead of a path, the file box shows the rejection message key, and no stream is
        ' listed.
        Assert.Equal("AeccHF_NotAHECRASExport", shown)
        Assert.Equal(0, streams)
    End Sub
End Class
