Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Land.DatabaseServices
Imports CadHost

' The import runs through CadHost: NETRUN starts PXYImportForm_FeatureLines.Run, and the dialog is
' filled in and confirmed as it shows, as a user would. survey.pxy holds the run 1.1-1.3 (BORD,
' closed by -1), the string 10-12 (AXE, closed by -1) and the string 20-21 (ARBRE, closed by -10).
Public Class PxyImportTests
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(PxyImportTests).Assembly.Location)
    Private Shared ReadOnly Plugin As String = Path.Combine(Folder, "ReportSWE.dll")
    Private Shared ReadOnly Samples As String = Path.Combine(Folder, "samples")
    Private Shared messageShown As Boolean

    ''' <summary>Runs NETRUN; the dialog gets the file name and OK (or Cancel) when it shows.</summary>
    Private Shared Sub Import(ByVal fileName As String, Optional ByVal button As String = "ButtonOK")
        Dim done As Boolean = False
        Dim shown As Form = Nothing
        Dim fill As EventHandler =
            Sub(s, e)
                Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                If box IsNot Nothing Then messageShown = True : box.Controls.OfType(Of Button)().First().PerformClick()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = "PXYImportForm_FeatureLines")
                If dialog Is Nothing OrElse done Then Exit Sub
                done = True
                shown = dialog
                dialog.Controls("FileNameEdit").Text = fileName
                CType(dialog.Controls(button), Button).PerformClick()
            End Sub
        messageShown = False
        AddHandler Application.Idle, fill
        Try
            Host.Run({Plugin}, New StringReader(File.ReadAllText(Path.Combine(Samples, "NETRUN.txt"))), New StringWriter())
        Finally
            RemoveHandler Application.Idle, fill
        End Try
        Assert.True(done)
        ' A dialog left to Mono's finalizer is laid out again after its fonts are gone, when it owned a
        ' message box, and the host crashes as it exits.
        Assert.True(shown.IsDisposed)
    End Sub

    Private Shared Function Points() As List(Of PointEntity)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Return CivilApplication.ActiveDocument.GetAllPointIds().Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), PointEntity)).ToList()
        End Using
    End Function

    Private Shared Function FeatureLines() As List(Of FeatureLine)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim site As Site = tr.GetObject(CivilApplication.ActiveDocument.GetSiteIds()(0), OpenMode.ForRead)
            Return site.GetFeaturelineIds().Cast(Of ObjectId)().Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), FeatureLine)).ToList()
        End Using
    End Function

    Private Shared Sub AssertSurvey()
        Dim pts = Points()
        Assert.Equal({"1.1", "1.2", "1.3", "10", "11", "12", "20", "21"}, pts.Select(Function(p) p.PointName))
        Assert.Equal({"BORD", "BORD", "BORD", "AXE", "AXE", "AXE", "ARBRE", "ARBRE"}, pts.Select(Function(p) p.RawDescription))
        ' Y comes before X in the file.
        Assert.Equal("(1000,2010,100.5)", pts(1).Location.ToString())

        Dim aecc As New Autodesk.AECC.Interop.Land.AeccDatabase
        aecc.Init(HostApplicationServices.WorkingDatabase.QuadatorDatabase)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim groups As New Dictionary(Of String, String)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For i As Integer = 0 To aecc.PointGroups.Count - 1
                Dim group As PointGroup = tr.GetObject(db.GetObjectId(False, New Handle(aecc.PointGroups.Item(i).ObjectID), 0), OpenMode.ForRead)
                groups(group.Name) = String.Join(" ", group.GetPointNumbers())
            Next
        End Using
        Assert.Equal("1 2 3", groups("BORD"))
        Assert.Equal("4 5 6", groups("AXE"))
        Assert.Equal("7 8", groups("ARBRE"))

        ' The BORD string, the run 1.1-1.3 (ended by point 10 of AXE, on its own BORD), the AXE string
        ' and the ARBRE string; the temporary 3D polylines are gone.
        Dim lines = FeatureLines()
        Assert.Equal({"BORD", "BORD", "AXE", "ARBRE"}, lines.Select(Function(f) f.Layer))
        Assert.Equal("(1000,2000,100)", lines(1).GetPoints()(0).ToString())
        Assert.Equal("(1000,2020,101)", lines(1).GetPoints()(lines(1).GetPoints().Count - 1).ToString())
        Assert.Equal("(1020,2015,98.5)", lines(3).GetPoints()(lines(3).GetPoints().Count - 1).ToString())
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim modelSpace As BlockTableRecord = tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead)
            Assert.DoesNotContain(modelSpace.Cast(Of ObjectId)(), Function(id) TypeOf tr.GetObject(id, OpenMode.ForRead) Is Polyline3d)
        End Using
    End Sub

    <Fact>
    Public Sub ImportMakesPointsGroupsLayersAndFeatureLines()
        Import(Path.Combine(Samples, "survey.pxy"))
        AssertSurvey()
    End Sub

    ' strings.pxy closes every string with a -10 line, and its run 5.1-5.4 changes from TALUD to
    ' PIED at 5.3. Each point is a vertex once; each string and each run is drawn on the layer of
    ' its first point's description.
    <Fact>
    Public Sub StringsClosedByMinusTenLinesHoldEachPointOnce()
        Import(Path.Combine(Samples, "strings.pxy"))
        Assert.Equal({"BORD 3", "BORD 3", "AXE 3", "TALUD 2", "TALUD 4", "ARBRE 2"}, FeatureLines().Select(Function(f) f.Layer & " " & f.GetPoints().Count))
    End Sub

    ' A -10 line after a string that -1 closed already draws nothing more.
    <Fact>
    Public Sub AMinusTenLineAfterAClosedStringDrawsItOnce()
        Dim file As String = Path.Combine(Path.GetTempPath(), "closed-twice.pxy")
        IO.File.WriteAllText(file, IO.File.ReadAllText(Path.Combine(Samples, "survey.pxy")).Replace("AXE       -1", "AXE       -1" & vbLf & "-10"))
        Import(file)
        IO.File.Delete(file)
        Assert.Equal({"BORD", "BORD", "AXE", "ARBRE"}, FeatureLines().Select(Function(f) f.Layer))
    End Sub

    ' strings.pxy cut after point 5.4: the file ends inside the run 5.1-5.4 and the TALUD string.
    <Fact>
    Public Sub AFileEndingInsideARunAndAStringDrawsBoth()
        Dim file As String = Path.Combine(Path.GetTempPath(), "open-end.pxy")
        IO.File.WriteAllLines(file, IO.File.ReadAllLines(Path.Combine(Samples, "strings.pxy")).Take(14))
        Import(file)
        IO.File.Delete(file)
        Assert.Equal({"BORD 3", "BORD 3", "AXE 3", "TALUD 4", "TALUD 2"}, FeatureLines().Select(Function(f) f.Layer & " " & f.GetPoints().Count))
    End Sub

    ' Point 11 has no elevation: it is reported and left out, not put at point 10's elevation.
    <Fact>
    Public Sub ALineWithoutAnElevationIsReportedAndAddsNoPoint()
        Dim file As String = Path.Combine(Path.GetTempPath(), "no-elevation.pxy")
        IO.File.WriteAllText(file, IO.File.ReadAllText(Path.Combine(Samples, "survey.pxy")).Replace("99.500", "      "))
        Import(file)
        IO.File.Delete(file)
        Assert.True(messageShown)
        Assert.Equal({"1.1", "1.2", "1.3", "10", "12", "20", "21"}, Points().Select(Function(p) p.PointName))
    End Sub

    <Fact>
    Public Sub AFileWithDecimalCommasReadsTheSameUnderACommaCulture()
        Dim file As String = Path.Combine(Path.GetTempPath(), "survey-comma.pxy")
        IO.File.WriteAllText(file, IO.File.ReadAllText(Path.Combine(Samples, "survey.pxy")).Replace(".", ","))
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Import(file)
        Finally
            Thread.CurrentThread.CurrentCulture = culture
            IO.File.Delete(file)
        End Try
        AssertSurvey()
    End Sub

    <Fact>
    Public Sub CancelImportsNothing()
        Import(Path.Combine(Samples, "survey.pxy"), "ButtonCancel")
        Assert.Empty(Points())
    End Sub
End Class
