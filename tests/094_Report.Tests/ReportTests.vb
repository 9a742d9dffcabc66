Imports System.Windows.Forms
Imports CadHost

' The reports run through CadHost: road.txt draws surface Ground (handle 100: the plane rising from
' 100 at y = -50 to 130 at y = 250, with a knoll of 110 at 100,100), corridor Road (104) along the
' alignment Road - Baseline (102: 0,0 - 100,0 - 100,100) and its profile (103: 101, 111, 116 at
' 0, 100, 200) with edge points at 3.5 and daylight points at 8 either side, the ground profile
' Terrain (105) and sample lines SL-1 to SL-3 at 0, 50 and 150, 10 either side (group Stations);
' NETRUN starts a report, whose dialog is worked as it shows, as a user would.
Public Class ReportTests
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(ReportTests).Assembly.Location)
    Private Shared ReadOnly Plugin As String = Path.Combine(Folder, "Report.dll")
    Private Shared ReadOnly Samples As String = Path.Combine(Folder, "samples")

    ''' <summary>The titles of the message boxes a run showed (each is closed as it shows).</summary>
    Friend Shared ReadOnly Messages As New List(Of String)

    ''' <summary>Runs a report's start on the drawing of road.txt (after the commands in before);
    ''' when its dialog (formName) shows, act works it as a user would and closes it. Message boxes
    ''' are noted and closed. edit, if given, changes road.txt's text first.</summary>
    Friend Shared Sub WithDialog(ByVal method As String, ByVal formName As String, ByVal act As Action(Of Form), Optional ByVal before As String = "", Optional ByVal edit As Func(Of String, String) = Nothing)
        Messages.Clear()
        Dim done As Boolean = False
        Dim handler As EventHandler =
            Sub(s, e)
                For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm").ToList()
                    Messages.Add(box.Text)
                    box.Close()
                Next
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = formName)
                If dialog Is Nothing OrElse done Then Exit Sub
                done = True
                act(dialog)
            End Sub
        AddHandler Application.Idle, handler
        Try
            Dim road As String = File.ReadAllText(Path.Combine(Samples, "road.txt"))
            Dim input As String = before & If(edit Is Nothing, road, edit(road)) & "NETRUN" & vbLf & method & vbLf
            Host.Run({Plugin}, New StringReader(input), New StringWriter())
        Finally
            RemoveHandler Application.Idle, handler
        End Try
        Assert.True(done, String.Join(", ", Messages))
    End Sub

    Private Shared Sub Click(ByVal dialog As Form, ByVal button As String)
        CType(dialog.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The editable file name box of a file dialog.</summary>
    Private Shared Function NameBox(ByVal c As Control) As ComboBox
        For Each child As Control In c.Controls
            Dim box As ComboBox = TryCast(child, ComboBox)
            If box Is Nothing OrElse box.DropDownStyle <> ComboBoxStyle.DropDown Then box = NameBox(child)
            If box IsNot Nothing Then Return box
        Next
        Return Nothing
    End Function

    ''' <summary>Runs a report whose dialog saves to a file: fill prepares the dialog, then the
    ''' file is set, Create and Quit are pressed. Returns the file's text.</summary>
    Friend Shared Function RunReport(ByVal method As String, ByVal formName As String, Optional ByVal fill As Action(Of Form) = Nothing, Optional ByVal before As String = "", Optional ByVal edit As Func(Of String, String) = Nothing) As String
        Dim target As String = Path.Combine(Path.GetTempPath(), "civil-report.html")
        File.Delete(target)
        WithDialog(method, formName,
            Sub(dialog)
                If fill IsNot Nothing Then fill(dialog)
                dialog.Controls.Find("tbxReportName", True)(0).Text = target
                Click(dialog, "butCreate")
                Click(dialog, "butQuit")
            End Sub, before, edit)
        Return File.ReadAllText(target)
    End Function

    <Fact>
    Public Sub PlanReportListsTheTangentsOfTheAlignment()
        Dim html As String = RunReport("Report.Dlg_InfoAxe.AxePlan_RunReport", "Dlg_InfoAxe")
        Assert.Contains("AxePlan_Html_Align_Name Road - Baseline<br>", html)
        ' The start point, then each tangent (direction, length) and its end station and X, Y.
        Assert.Contains("<td align=""left"">0+00.000</td><td align=""left"">0.000</td><td align=""left"">0.000</td></tr>" & vbCrLf &
                        "<tr><td align=""left"">DR1</td><td align=""left"">ANG=90.0000</td><td align=""left"">100.000</td>", html.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
        Assert.Contains("<td align=""left"">DR2</td><td align=""left"">ANG=0.0000</td>", html)
        Assert.Contains("<td align=""left"">2+00.000</td><td align=""left"">100.000</td><td align=""left"">100.000</td>", html)
    End Sub

    <Fact>
    Public Sub ProfileReportListsTheGradesBetweenPVIs()
        Dim html As String = RunReport("Report.Dlg_InfoProfil.InfoProfil_RunReport", "Dlg_InfoProfil")
        Assert.Contains("Profil_Fra_Html_Profil_Name Road - Profile<br>", html)
        Assert.Contains("<td align=""left"">D1</td><td align=""left"">PENTE= 10.00%</td><td align=""right"">100.000</td>", html)
        Assert.Contains("<td align=""left"">D2</td><td align=""left"">PENTE= 5.00%</td>", html)
        Assert.Contains("<td align=""right"">2+00.000</td><td align=""right"">116.000</td>", html)
    End Sub

    <Fact>
    Public Sub GroundTableGivesEachSampleLinesSectionOfTheSurface()
        Dim html As String = RunReport("Report.Dlg_TabulTN.TabulTN_RunReport", "Dlg_TabulTN")
        Assert.Contains("PROFIL N° SL-3 : S=1+50.000 ZTN=106.667  X=100.000 Y=50.000", html)
        Assert.Contains("<td align=""left"">COTE</td><td align=""right"">104.333</td><td align=""right"">103.333</td><td align=""right"">102.667</td>", html)
        Assert.Equal(3, html.Split({" / TERRAIN 3 POINTS"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub AStationTypedForTheSelectedRowLimitsItsRange()
        Dim html As String = RunReport("Report.Dlg_TabulTN.TabulTN_RunReport", "Dlg_TabulTN",
            Sub(d)
                Dim box As Control = d.Controls.Find("StartStaEdit", True)(0)
                box.Focus()
                box.Text = "0+40"
                d.Controls.Find("ListView", True)(0).Focus()
            End Sub)
        Assert.Contains("TabulTN_Html_Plage_Abscisse 0+40.000 2+00.000", html)
        Assert.DoesNotContain("SL-1", html)
        Assert.Contains("SL-2", html)
    End Sub

    <Fact>
    Public Sub DesignTableGivesGroundDesignAndCrossfalls()
        ' At 0+50 the ground profile is 103.333 and the corridor's 106; the edges are 0.07 below
        ' the axis 3.5 away: 2.0% (edge to axis) both sides.
        Dim html As String = RunReport("Report.Dlg_TabulPR.TabulPR_RunReport", "Dlg_TabulPR")
        Assert.Contains("<td align=""right"">SL-2</td><td align=""right"">0+50.000</td><td align=""right"">103.333</td><td align=""right"">106.000</td><td align=""right"">50.000</td><td align=""right"">0.000</td><td align=""right"">2.0%</td><td align=""right"">2.0%</td>", html)
        ' A right edge 1.75 below the axis 3.5 away falls 1 in 2.
        html = RunReport("Report.Dlg_TabulPR.TabulPR_RunReport", "Dlg_TabulPR", edit:=Function(road) road.Replace("chaussée,3.5,-0.07", "chaussée,3.5,-1.75"))
        Assert.Contains("<td align=""right"">2.0%</td><td align=""right"">1:2.00</td>", html)
    End Sub

    <Fact>
    Public Sub DaylightReportGivesWhereTheCorridorMeetsTheGround()
        ' The daylight points are 8 either side; their level is the surface's there.
        Dim html As String = RunReport("Report.Dlg_Daylight.Daylight_RunReport", "Dlg_Daylight")
        Assert.Contains("<td align=""right"">SL-1</td><td align=""right"">-8.000</td><td align=""right"">0.000</td><td align=""right"">8.000</td><td align=""right"">104.133</td><td align=""right"">8.000</td><td align=""right"">0.000</td><td align=""right"">-8.000</td><td align=""right"">102.800</td>", html)
    End Sub

    <Fact>
    Public Sub SectionBookAnalysisSaysWhichLayoutsASampleLineFits()
        ' Each sample line is 20 wide (SL-1 crosses the drawing's origin); an A4 sheet at 1:100
        ' takes 17, at 1:200 33.
        Dim rows As New List(Of String)
        WithDialog("Report.dlgPTrav.CahierPTrav_RunReport", "dlgPTrav",
            Sub(d)
                Click(d, "butAnalyse")
                For Each row As DataGridViewRow In CType(d.Controls.Find("dgvSampleLine", True)(0), DataGridView).Rows
                    rows.Add(String.Join(" ", row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))))
                Next
                Click(d, "butQuit")
            End Sub)
        Assert.Equal({"SL-1 0.00 20.00 NON OK OK OK OK OK OK OK", "SL-2 50.00 20.00 NON OK OK OK OK OK OK OK", "SL-3 150.00 20.00 NON OK OK OK OK OK OK OK"}, rows)
    End Sub
    <Fact>
    Public Sub QuantityReportPricesTheMaterialsOfItsSettingsFile()
        ' The materials come from C3D_Fra.cqm in the roamable folder: curbs, counted at the
        ' corridor's two edge points and carried over each sample line's length (25, 75 and 50).
        Dim folder As String = Path.Combine(Path.GetTempPath(), "quantity-roaming") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        File.WriteAllText(folder & "C3D_Fra.cqm", "[Quantity_File_Ini_Section]" & vbLf & "NbMateriau=1" & vbLf & "[Quantity_File_Ini_Section_Material 1]" & vbLf &
                          "Nom=Bordure" & vbLf & "Code=Point : Bord de chaussée" & vbLf & "Type=0" & vbLf & "PrixU=10" & vbLf)
        Dim html As String = RunReport("Report.Dlg_Quantity.Quantity_RunReport", "Dlg_Quantity", before:="SETVAR" & vbLf & "ROAMABLEROOTPREFIX" & vbLf & folder & vbLf)
        Assert.Contains("<td align=""left"">Bordure</td><td align=""right"">ml</td><td align=""right"">---</td><td align=""right"">300.000</td><td align=""right"">10.00</td><td align=""right"">3000.00</td>", html)
        Assert.Contains("<td align=""left"">Bordure</td><td align=""right"">ml</td><td align=""right"">2.000</td><td align=""right"">150.000</td><td align=""right"">10.00</td><td align=""right"">1500.00</td>", html)
        ' Without SL-1, SL-2 (0+50) comes first and carries only half the way to SL-3: 50 and 50.
        html = RunReport("Report.Dlg_Quantity.Quantity_RunReport", "Dlg_Quantity", before:="SETVAR" & vbLf & "ROAMABLEROOTPREFIX" & vbLf & folder & vbLf,
                         edit:=Function(road) road.Replace("Stations" & vbLf & "0,10,10" & vbLf, "Stations" & vbLf))
        Assert.Contains("<td align=""left"">Bordure</td><td align=""right"">ml</td><td align=""right"">---</td><td align=""right"">200.000</td><td align=""right"">10.00</td><td align=""right"">2000.00</td>", html)
    End Sub

    <Fact>
    Public Sub SectionBookSettingsShowTheLayoutsOfTheSettingsFile()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ptrav-roaming") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        File.WriteAllText(folder & "PTrav_File_DefaultName", "[PTrav_Ini_Section]" & vbLf & "PTrav_Ini_NbLayout=1" & vbLf & "[PTrav_Ini_Layout 1]" & vbLf &
                          "PTrav_Ini_Name=A1 50e" & vbLf & "PTrav_Ini_Width=800" & vbLf & "PTrav_Ini_Scale=50" & vbLf)
        Dim rows As New List(Of String)
        Dim reloaded As Integer
        Dim settings As EventHandler =
            Sub(s, e)
                ' The template file chosen in the open dialog is the settings file itself.
                Dim open As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = "FileDialog_PTrav")
                If open IsNot Nothing Then
                    NameBox(open).Text = folder & "PTrav_File_DefaultName"
                    open.AcceptButton.PerformClick()
                End If
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = "dlgPTravParam")
                If dialog Is Nothing OrElse rows.Count > 0 Then Exit Sub
                Dim grid As DataGridView = CType(dialog.Controls.Find("dgvParam", True)(0), DataGridView)
                For Each row As DataGridViewRow In grid.Rows
                    rows.Add(String.Join(" ", row.Cells.Cast(Of DataGridViewCell)().Take(8).Select(Function(c) Convert.ToString(c.Value))))
                Next
                Click(dialog, "butLoadTemplate")
                reloaded = grid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow)
                Click(dialog, "butCancel")
            End Sub
        AddHandler Application.Idle, settings
        Try
            WithDialog("Report.dlgPTrav.CahierPTrav_RunReport", "dlgPTrav",
                Sub(d)
                    Click(d, "butParam")
                    Click(d, "butQuit")
                End Sub, "SETVAR" & vbLf & "ROAMABLEROOTPREFIX" & vbLf & folder & vbLf)
        Finally
            RemoveHandler Application.Idle, settings
        End Try
        ' Keys missing from the layout take the A3 1:100 values.
        Assert.Equal("A1 50e 256 800 50 87 15 20 65", rows(0))
        ' Loading a template replaces the layouts shown, not adds to them.
        Assert.Equal(1, reloaded)
    End Sub
End Class
