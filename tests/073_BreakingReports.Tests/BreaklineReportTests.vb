Imports System.Drawing
Imports System.Windows.Forms
Imports CadHost

' The reports run through CadHost: breaklines.txt draws surface Ground (handle 100) with the
' breaklines Ditch (0,50,100 - 60,50,101 - 100,50,130) and Curb (50,0,102 - 50,100,104), which cross
' at 50,50; NETRUN starts the report, whose dialog is filled in as it shows, as a user would.
Public Class BreaklineReportTests
    Private Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(BreaklineReportTests).Assembly.Location)
    Private Shared ReadOnly Plugin As String = Path.Combine(Folder, "BreakingReports.dll")
    Private Shared ReadOnly Samples As String = Path.Combine(Folder, "samples")
    ''' <summary>The captions of the message boxes the last run showed (each closed with OK).</summary>
    Private Shared ReadOnly Shown As New List(Of String)

    ''' <summary>Runs the report on the sample drawing; the dialog (named formName) gets the
    ''' surface source, the file and the settings, then Create Report and Done. Returns the file's text, if any.</summary>
    Private Shared Function RunReport(ByVal script As String, ByVal formName As String, ByVal settings As Action(Of Form), ByVal extension As String) As String
        Dim target As String = Path.Combine(Path.GetTempPath(), "breakline-report" & extension)
        File.Delete(target)
        Dim done As Boolean = False
        Dim cut As New List(Of String)
        Shown.Clear()
        Dim fill As EventHandler =
            Sub(s, e)
                Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                If box IsNot Nothing Then
                    Shown.Add(box.Text)
                    box.Controls.OfType(Of Button)().First().PerformClick()
                End If
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Name = formName)
                If dialog Is Nothing OrElse done Then Exit Sub
                done = True
                ' Each source's caption, wrapped beside its circle, shows whole (cut, the three read alike).
                For Each name As String In {"Radio_SurveyDB", "Radio_SurveyFig", "Radio_Surface"}
                    Dim radio As Control = dialog.Controls.Find(name, True)(0)
                    Dim text As Size = TextRenderer.MeasureText(radio.Text, radio.Font, New Size(radio.Width - 20, 0), TextFormatFlags.WordBreak)
                    If text.Height > radio.Height Then cut.Add(name & " " & text.ToString() & " in " & radio.Size.ToString())
                Next
                CType(dialog.Controls.Find("Radio_Surface", True)(0), RadioButton).Checked = True
                Dim list As ListView = dialog.Controls.Find("ListView_CheckSource", True)(0)
                list.Items(0).Checked = True
                ' The buttons, the check box and the list's headers show words, whole (they read as cut keys: Button_CreateRe, Button_, CheckBox1).
                For Each c As Control In {"Button_CreateReport", "Button_Save", "Button_Help", "Button_Done", "CheckBox1"}.Select(Function(n) dialog.Controls.Find(n, True)(0))
                    If c.Text = c.Name OrElse TextRenderer.MeasureText(c.Text, c.Font).Width > c.Width - If(TypeOf c Is CheckBox, 20, 8) Then cut.Add(c.Name & " '" & c.Text & "' in " & c.Size.ToString())
                Next
                For Each h As ColumnHeader In list.Columns
                    If TextRenderer.MeasureText(h.Text, list.Font).Width > h.Width Then cut.Add("column '" & h.Text & "' in " & h.Width)
                Next
                dialog.Controls.Find("TextBox_SaveReport", True)(0).Text = target
                settings(dialog)
                CType(dialog.Controls.Find("Button_CreateReport", True)(0), Button).PerformClick()
                CType(dialog.Controls.Find("Button_Done", True)(0), Button).PerformClick()
            End Sub
        AddHandler Application.Idle, fill
        Try
            Dim input As String = File.ReadAllText(Path.Combine(Samples, "breaklines.txt")) & File.ReadAllText(Path.Combine(Samples, script))
            Host.Run({Plugin}, New StringReader(input), New StringWriter())
        Finally
            RemoveHandler Application.Idle, fill
        End Try
        Assert.True(done)
        Assert.Empty(cut)
        Return If(File.Exists(target), File.ReadAllText(target), Nothing)
    End Function

    Private Shared Sub SetValue(ByVal dialog As Form, ByVal name As String, ByVal value As Decimal)
        CType(dialog.Controls.Find(name, True)(0), NumericUpDown).Value = value
    End Sub

    <Fact>
    Public Sub BreaklineCheckListsTheSegmentsThatBreakTheLimits()
        Dim html As String = RunReport("BreaklineCheck.txt", "UI_BreakingCheck",
            Sub(d)
                SetValue(d, "numericMaxLength", 50)
                SetValue(d, "numericDeltaZ", 10)
                SetValue(d, "numericMaxElev", 120)
            End Sub, ".html")
        Assert.Contains("BreakingCheck_Html_SurfaceName Ground", html)
        ' Ditch: 0-60 is too long; 60-100 steps 29 and reaches 130. Curb: 100 long.
        Assert.Contains("<td align=""left"">Ditch</td><td align=""left"">50.000</td><td align=""left"">0.000</td><td align=""left"">100.000</td><td align=""left"">50.000</td><td align=""left"">60.000</td><td align=""left"">101.000</td><td align=""left"">Segment longer than 50.000</td>", html)
        Assert.Contains("Elevation difference greater than 10.000; Elevation above 120.000", html)
        Assert.Contains("<td align=""left"">Curb</td>", html)
        Assert.Equal(3, html.Split({"<tr><td"}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub CrossingReportGivesWhereBreaklinesCrossAboveTheThreshold()
        ' At 50,50 Ditch is at 100 + 50/60 and Curb at 103: a difference of 2.167.
        Dim text As String = RunReport("CrossingBreakline.txt", "UI_CrossingBreakline", Sub(d) SetValue(d, "numericElevationDifferenceThreshold", 2), ".txt")
        Assert.Contains("Ditch" & vbTab & "Curb" & vbTab & "50.000" & vbTab & "50.000" & vbTab & "2.167", text)
        Assert.Empty(RunReport("CrossingBreakline.txt", "UI_CrossingBreakline", Sub(d) SetValue(d, "numericElevationDifferenceThreshold", 3), ".html").Split({"<tr><td"}, StringSplitOptions.None).Skip(1))
        ' A report that cannot be saved says so.
        Dim missing As String = Path.Combine(Path.GetTempPath(), "no-such-folder-" & Guid.NewGuid().ToString("N"), "report.html")
        Assert.Null(RunReport("CrossingBreakline.txt", "UI_CrossingBreakline", Sub(d) d.Controls.Find("TextBox_SaveReport", True)(0).Text = missing, ".html"))
        Assert.Equal({"ReportUtilitie_Msg_Title"}, Shown)
    End Sub
End Class
