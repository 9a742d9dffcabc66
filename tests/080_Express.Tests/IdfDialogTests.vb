Imports System.Reflection
Imports Express

''' <summary>
''' The IDF, print, about and update dialogs, each opened from the main window's menu as the program opens them,
''' checked laid out, filled through their boxes and closed by a click where a user sees the button; what they
''' hand back is what the main window reads.
''' </summary>
Public Class IdfDialogTests
    Private Shared ReadOnly WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)

    ''' <summary>Clicks the middle of a control as the pointer would, after checking that no other control covers it there.</summary>
    Private Shared Sub Click(ByVal c As Control, Optional ByVal at As Point? = Nothing)
        Dim screen As Point = c.PointToScreen(If(at, New Point(c.Width \ 2, c.Height \ 2)))
        Dim hit As Control = c.FindForm()
        Do
            Dim k As Control = hit.GetChildAtPoint(hit.PointToClient(screen), GetChildAtPointSkip.Invisible)
            If k Is Nothing Then Exit Do
            hit = k
        Loop
        Assert.True(hit Is c, c.Name & " is covered by " & hit.Name)
        Dim p As Point = c.PointToClient(screen)
        For Each msg As Integer In {&H201, &H202}
            WndProc.Invoke(c, {Message.Create(c.Handle, msg, CType(If(msg = &H201, 1, 0), IntPtr), CType((p.Y << 16) Or (p.X And &HFFFF), IntPtr))})
        Next
    End Sub

    ''' <summary>Types each text into its box, reached by a click.</summary>
    Private Shared Sub Fill(ByVal ParamArray boxesAndTexts() As Object)
        For i As Integer = 0 To boxesAndTexts.Length - 1 Step 2
            Click(CType(boxesAndTexts(i), Control))
            CType(boxesAndTexts(i), Control).Text = CStr(boxesAndTexts(i + 1))
        Next
    End Sub

    ''' <summary>Shows each page of a tab control by a click on its tab and checks the dialog laid out there.</summary>
    Private Shared Sub EachTab(ByVal tabs As TabControl)
        For i As Integer = 0 To tabs.TabCount - 1
            Dim r As Rectangle = tabs.GetTabRect(i)
            Click(tabs, New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
            Application.DoEvents()
            Assert.Equal(i, tabs.SelectedIndex)
            AssertLaidOut(tabs.FindForm())
        Next
    End Sub

    ''' <summary>Runs a menu command of the main window; while it runs, each step takes the dialog on top once it is the named one.</summary>
    Private Shared Sub Drive(ByVal command As Action, ByVal ParamArray steps() As KeyValuePair(Of String, Action(Of Form)))
        Dim queue As New Queue(Of KeyValuePair(Of String, Action(Of Form)))(steps)
        Dim failed As Exception = Nothing
        Dim seen As Form = Nothing
        Dim active As Form = Nothing
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                   ' A dialog is taken on the tick after the one that first finds it on top, once its Load has run,
                                   ' and after the one that finds it activated by the window manager, once its Activated has run.
                                   If top IsNot seen Then
                                       seen = top
                                       Return
                                   End If
                                   If top Is Nothing Then Return
                                   If failed Is Nothing AndAlso clock.Elapsed.TotalSeconds > 30 Then failed = New TimeoutException(top.Name & " is left open")
                                   If failed IsNot Nothing Then
                                       top.Close()
                                   ElseIf active IsNot top Then
                                       If IsActive(top) Then active = top
                                   ElseIf queue.Count > 0 AndAlso top.Name = queue.Peek().Key Then
                                       ' Run after the tick, so that a dialog the step opens is driven by the next ticks.
                                       Dim act As Action(Of Form) = queue.Dequeue().Value
                                       top.BeginInvoke(Sub()
                                                           Try
                                                               act(top)
                                                           Catch e As Exception
                                                               failed = e
                                                           End Try
                                                       End Sub)
                                   End If
                               End Sub
        timer.Start()
        Try
            command()
        Finally
            timer.Dispose()
        End Try
        If failed IsNot Nothing Then Throw New Exception(failed.Message, failed)
        Assert.Empty(queue)
    End Sub

    Private Shared Function [Step](ByVal name As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(name, action)
    End Function

    ''' <summary>Types a text into a grid's cell, reached by a click.</summary>
    Private Shared Sub Type(ByVal grid As DataGridView, ByVal col As Integer, ByVal row As Integer, ByVal text As String)
        Dim r As Rectangle = grid.GetCellDisplayRectangle(col, row, True)
        Click(grid, New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
        Assert.True(grid.BeginEdit(True))
        grid.EditingControl.Text = text
        grid.EndEdit()
    End Sub

    <Theory>
    <InlineData("MNUIDFEastern", "IDFH35", "MIN25=0.47 MIN215=0.97 MIN260=1.72 MIN1005=0.81 MIN10015=1.75 MIN10060=3.6")>
    <InlineData("MNUIDFWestern", "IDFWEST", "HR61=0.9 HR66=1.4 HR241=1.6 HR246=2.6 ELEV=5000")>
    Public Sub IDFBuiltFromTheTypedDepthsIsShownAndKept(ByVal command As String, ByVal dialog As String, ByVal depths As String)
        Using w = OpenMainWindow()
            Drive(Sub() CType(CallByName(w.Panel1, command, CallType.Get), ToolStripMenuItem).PerformClick(),
                  [Step](dialog, Sub(f)
                                     AssertLaidOut(f)
                                     For Each typed As String In depths.Split(" "c)
                                         Fill(f.Controls.Find(typed.Split("="c)(0), True)(0), typed.Split("="c)(1))
                                     Next
                                     Click(f.Controls.Find("OK", True)(0))
                                 End Sub),
                  [Step]("IDFCOEFF", Sub(f)
                                         Dim d = CType(f, IDFCOEFF)
                                         AssertLaidOut(d)
                                         ' It opens on the plot, drawn over the whole picture as laid out.
                                         Assert.Equal(d.Pic.Size, d.Pic.Image.Size)
                                         EachTab(d.SSTab1)
                                         Click(d.SSTab1, d.SSTab1.GetTabRect(0).Location + New Size(8, 8))
                                         Assert.Equal(Format(B2.Value, "0.000"), CStr(d.TDBGrid2(1, 1).Value))
                                         Click(d.OKIDF)
                                     End Sub))
        End Using
        Assert.Equal(EnumIDFType.ExpressApp_FHA, IDFType)
        Assert.True(B2.Value > 0 AndAlso B100.Value > B2.Value)
    End Sub

    <Fact>
    Public Sub ViewedIDFKeepsAnEditedCoefficientAndHandsThePrintChoiceOn()
        Using w = OpenMainWindow()
            IDFType = EnumIDFType.ExpressApp_FHA
            Drive(Sub() w.Panel1.MNUIDFView.PerformClick(),
                  [Step]("IDFCOEFF", Sub(f)
                                         Dim d = CType(f, IDFCOEFF)
                                         Click(d.SSTab1, d.SSTab1.GetTabRect(0).Location + New Size(8, 8))
                                         Type(d.TDBGrid2, 1, 1, "60")
                                         Click(d.UPDATEBUT)
                                         Click(d.IDFPRINT)
                                     End Sub),
                  [Step]("GRAPHPRINT", Sub(f)
                                           Dim d = CType(f, GRAPHPRINT)
                                           AssertLaidOut(d)
                                           Click(d.GRAFF) : Click(d.NUMERICAL) : Click(d.PRINTBUT)
                                       End Sub),
                  [Step]("", Sub(f) f.Close()),
                  [Step]("IDFCOEFF", Sub(f) Click(CType(f, IDFCOEFF).OKIDF)))
        End Using
        Assert.Equal(60.0!, B2.Value)
        Assert.Equal({0, 1}, {CInt(PrintGraph), CInt(PrintNumerical)})
    End Sub

    <Fact>
    Public Sub HelpMenuShowsThisVersionInTheAboutBoxAndTheUpdateCheck()
        Using w = OpenMainWindow()
            Drive(Sub() w.Panel1.MNUHELPAB.PerformClick(),
                  [Step]("HelpAbout", Sub(f)
                                          Dim d = CType(f, HelpAbout)
                                          AssertLaidOut(d)
                                          Assert.StartsWith("HelpAbout_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D" & vbCr & "HelpAbout_Version", d.TextBox.Text)
                                          Assert.Contains("HelpAbout_Trademarks", d.textabout.Text)
                                          Click(d.ExitBut)
                                      End Sub))
            ' No update is offered for this program; the box closes by its close box.
            Drive(Sub() w.Panel1.MNUWebUpdateCheck.PerformClick(),
                  [Step]("DownloadForm", Sub(f)
                                             AssertLaidOut(f)
                                             Assert.Contains(" This version = ", CType(f, DownloadForm).Label1.Text)
                                             Assert.False(CType(f, DownloadForm).cmdDownload.Enabled)
                                             f.Close()
                                         End Sub))
        End Using
    End Sub

    <Fact>
    Public Sub IntensityTableWithoutAFiveMinuteValueSolvesTheOtherRows()
        StartBehindCheck()
        IDFType = EnumIDFType.ExpressApp_FHA
        ' i = 60 / (t + 10)^0.8 at 5, 15, 30 and 60 minutes in every row; the first row's 5 minute value is then cleared.
        For i As Integer = 1 To 8
            MIN5(i).Value = 6.87! : MIN15(i).Value = 4.57! : MIN30(i).Value = 3.14! : MIN60(i).Value = 2.0!
        Next
        Using f = Show(New IDFCOEFF())
            Click(f.SSTab1, f.SSTab1.GetTabRect(1).Location + New Size(8, 8))
            Type(f.TDBGrid3, 1, 0, "0")
            Assert.Empty(Answering(Sub() Click(f.UPDATETABLE)))
        End Using
        Assert.Equal(0!, B1.Value)
        Assert.InRange(D2.Value, 9.0!, 12.0!)
    End Sub
End Class
