Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports CadHost

' ExportCFLS runs through CadHost on the sample script (corridor Road: codes CL, EOP left and right,
' DITCH; corridor Ramp: CL); its window is driven as it shows: pick a corridor, Export, Close.
Public Class ExportCflsTests
    ''' <summary>
    ''' The plugin and its samples folder are looked for beside the test assembly.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(ExportCflsTests).Assembly.Location)
    Private Shared ReadOnly Plugin As String = Path.Combine(Folder, "ExportCorridorFeatureLines.dll")

    ''' <summary>
    ''' The window is driven on Application.Idle. names doubles as a run-once flag, so the list is
    ''' read and Export and Close are pressed only on the first idle with the window shown; if the
    ''' window never shows, listed comes back Nothing.
    ''' </summary>
    Private Shared Function Export(ByVal corridor As String, ByRef listed As String()) As String
        Dim names As String() = Nothing
        Dim drive As EventHandler =
            Sub(s, e)
                Dim window As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = "FRM_ExportCorridorFL")
                If window Is Nothing OrElse names IsNot Nothing Then Exit Sub
                ' Controls(name) looks only among the window's direct children.
                Dim corridors As ComboBox = window.Controls("CBO_Corridors")
                names = corridors.Items.Cast(Of String)().ToArray()
                corridors.SelectedItem = corridor
                CType(window.Controls("BTN_Export"), Button).PerformClick()
                CType(window.Controls("BTN_Close"), Button).PerformClick()
            End Sub
        Dim output As New StringWriter()
        AddHandler Application.Idle, drive
        Try
            Host.Run({Plugin}, New StringReader(File.ReadAllText(Path.Combine(Folder, "samples", "ExportCFLS.txt"))), output)
        Finally
            ' The handler is removed in Finally, so later idle events, even after a failed run, do
            ' not drive another test's window.
            RemoveHandler Application.Idle, drive
        End Try
        listed = names
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Collects every 3D polyline in the working database's model space, read after the run.
    ''' </summary>
    Private Shared Function Polylines() As List(Of Polyline3d)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim modelSpace As BlockTableRecord = tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead)
            Return modelSpace.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline3d)().ToList()
        End Using
    End Function

    <Fact>
    Public Sub ExportDrawsEveryFeatureLineOfTheChosenCorridorAs3DPolylines()
        Dim listed As String() = Nothing
        Dim output As String = Export("Road", listed)
        ' Both corridors are offered, Road first.
        Assert.Equal({"Road", "Ramp"}, listed)
        Assert.Contains("4 3D polylines exported from corridor Road", output)
        Dim lines = Polylines()
        ' There is one polyline per code of Road: CL, EOP left, EOP right and DITCH.
        Assert.Equal(4, lines.Count)
        ' The CL line follows the baseline and its profile.
        Assert.Contains(lines, Function(p) p.StartPoint.ToString() = "(0,0,100)" AndAlso p.EndPoint.ToString() = "(200,50,108)")
    End Sub
End Class
