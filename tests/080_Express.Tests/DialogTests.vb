Imports Express

''' <summary>The dialogs, each opened and driven through its own controls as a user would.</summary>
Public Class DialogTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so Sc is 1 at the start of every test.
    ''' </summary>
    Public Sub New()
        StartBehindCheck()
        Sc = 1
    End Sub

    ''' <summary>Opens a dialog as the running program does (modal, from the main window), checks its layout and lets the
    ''' user act in it, then closes it.</summary>
    Private Shared Sub InDialog(Of T As Form)(ByVal open As Action, ByVal user As Action(Of T))
        ' open() does not return while the modal dialog is up, so the work runs from a timer
        ' started beforehand, whose ticks run inside the dialog's message loop; the results wait
        ' in these locals until open() returns.
        Dim failure As Exception = Nothing
        Dim shown As Boolean
        Dim active As Boolean
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The dialog is taken on the tick after the window manager has activated it (so that its
                                   ' Activated has run), or after 10 s without.
                                   Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   ' active is updated and this tick ends, so the work starts on a
                                   ' later tick even once the dialog is active.
                                   If Not active AndAlso clock.Elapsed.TotalSeconds < 10 Then active = IsActive(f) : Return
                                   ' The timer is stopped first, so ticks pumped during the user's
                                   ' steps cannot run the checks a second time.
                                   timer.Stop()
                                   shown = True
                                   Try
                                       AssertLaidOut(f)
                                       user(f)
                                   Catch ex As Exception
                                       ' An exception thrown in a tick would not reach the test,
                                       ' so it is kept and rethrown after the dialog closes; Close
                                       ' runs either way, so that open() returns.
                                       failure = ex
                                   End Try
                                   f.Close()
                               End Sub
        timer.Start()
        open()
        timer.Dispose()
        Assert.True(shown, GetType(T).Name & " did not open")
        ' failure.ToString() keeps the original stack trace in the message.
        If failure IsNot Nothing Then Throw New Xunit.Sdk.XunitException(failure.ToString())
    End Sub

    ''' <summary>The hydrograph page of a new main window, SCS or rational, with the Tc method chosen in its grid.</summary>
    Private Shared Function HydrographPage(ByVal w As MainWindow, ByVal scs As Boolean, ByVal tcMethod As String) As MainMenu
        ' w.Panel1 holds the pages; DoEvents lets the chosen section's page settle before the Tc
        ' method goes into row 4.
        Dim menu As MainMenu = w.Panel1
        menu.TaskBut3.PerformClick()
        CType(If(scs, menu.RadioButton13, menu.RadioButton12), RadioButton).PerformClick()
        Application.DoEvents()
        Enter(menu, 4, tcMethod)
        Return menu
    End Function

    <Fact>
    Public Sub TR55AddsSheetShallowAndChannelTravelTimes()
        Using w = OpenMainWindow()
            Dim menu = HydrographPage(w, True, "ExpressApp_TR55")
            ' Editing the value cell of row 5 opens the dialog, and its result comes back to that
            ' cell.
            InDialog(Of TR55)(Sub() menu.Grid.StartEditing(5, 2),
                              Sub(f)
                                  Assert.Equal("TR55_Sheet_flow_time___", f.SHEETPANEL.Text)
                                  f.SHEETN(0).Text = "0.24" : f.SHEETL(0).Text = "100" : f.SHEETP2(0).Text = "3.5" : f.SHEETS(0).Text = "2"
                                  f.SHALLOWL(0).Text = "500" : f.SHALLOWS(0).Text = "1" : f.SHALLOWV(0).Text = "TR55_Unpaved"
                                  f.CHANNELA(0).Text = "10" : f.CHANNELW(0).Text = "8" : f.CHANNELS(0).Text = "0.5" : f.CHANNELN(0).Text = "0.035" : f.CHANNELL(0).Text = "1000"
                                  f.COMPUTEBUT.PerformClick()
                                  ' Sheet 0.007 (nL)^0.8 / (P2^0.5 s^0.4) h, shallow L / (16.13 s^0.5), channel L / V (Manning).
                                  Assert.Equal({"13.64", "5.16", "4.77"}, {f.SheetFlow(0).Text, f.ShallowConc(0).Text, f.ChannelFlow(0).Text})
                                  ' The layout is checked again now that the result boxes hold
                                  ' text.
                                  AssertLaidOut(f)
                              End Sub)
            ' The three times add up to 13.64 + 5.16 + 4.77 = 23.57 min, which is stored whole as
            ' 24.
            Assert.Equal("24", menu.Grid.TextMatrix(5, 2))
        End Using
    End Sub

    <Fact>
    Public Sub FAAGivesTcFromLengthSlopeAndRunoffCoefficient()
        Using w = OpenMainWindow()
            Dim menu = HydrographPage(w, False, "MainMenu_FAA")
            InDialog(Of FAA)(Sub() menu.Grid.StartEditing(5, 2),
                             Sub(f)
                                 ' It opens on the page's runoff coefficient, with no Tc computed yet.
                                 Assert.Equal({menu.Grid.TextMatrix(3, 2), String.Empty}, {f.RUNOFFC.Text, f.ComputedTc.Text})
                                 f.FlowLength.Text = "300" : f.Slope.Text = "2" : f.RUNOFFC.Text = "0.5"
                                 f.COMPUTEBUT.PerformClick()
                                 ' 1.8 (1.1 - C) L^0.5 / S^0.333 = 14.85 min, stored whole.
                                 Assert.Equal("15", f.ComputedTc.Text)
                             End Sub)
            ' The coefficient typed in the dialog also goes back to row 3, with two decimals.
            Assert.Equal({"0.50", "15"}, {menu.Grid.TextMatrix(3, 2), menu.Grid.TextMatrix(5, 2)})
        End Using
    End Sub

    <Fact>
    Public Sub LagKirpichUsesKirpichOrTheLagFormulaByTcMethod()
        Using w = OpenMainWindow()
            Dim menu = HydrographPage(w, True, "MainMenu_Kirpich")
            InDialog(Of LagKirpich)(Sub() menu.Grid.StartEditing(5, 2),
                                    Sub(f)
                                        Assert.Equal("LagKirpich_Kirpich_Method", f.Frame2.Text)
                                        f.FlowLength.Text = "2500" : f.Slope.Text = "3"
                                        f.COMPUTEBUT.PerformClick()
                                    End Sub)
            ' Kirpich: 0.0078 L^0.77 (S / 100)^-0.385 = 12.5 min, stored whole.
            Assert.Equal("12", menu.Grid.TextMatrix(5, 2))
            ' With 80 in row 3, the lag formula's 1000 / 80 − 9 is 3.5, and the Tc method becomes
            ' Lag.
            Enter(menu, 2, "1", 3, "80", 4, "ExpressApp_Lag")
            ' Opened again, it shows the stored length and slope under the Lag method's caption.
            InDialog(Of LagKirpich)(Sub() menu.Grid.StartEditing(5, 2),
                                    Sub(f)
                                        ' The stored length comes back with two decimals.
                                        Assert.Equal({"2500.00", "3", "LagKirpich_Lag_Method"}, {f.FlowLength.Text, f.Slope.Text, f.Frame2.Text})
                                        f.COMPUTEBUT.PerformClick()
                                    End Sub)
            ' Lag: 1.67 L^0.8 (1000 / CN - 9)^0.7 / (1900 S^0.5) h = 38 min on the same length and slope.
            Assert.Equal("38", menu.Grid.TextMatrix(5, 2))
        End Using
    End Sub

    <Fact>
    Public Sub SCSPrecipKeepsTheEditedDepths()
        Using w = OpenMainWindow()
            InDialog(Of SCSPrecip)(Sub() w.Panel1.MNUSCSPrecip.PerformClick(),
                                   Sub(f)
                                       Type(f.Grid, 1, 1, "3.1")
                                       Type(f.Grid, 2, 8, "5.9")
                                       f.OKBUT.PerformClick()
                                   End Sub)
        End Using
        ' This is checked after the main window is disposed: the edited depths outlive it in SCSP
        ' and SCS6.
        Assert.Equal(3.1!, SCSP(1).Value)
        Assert.Equal(5.9!, SCS6(8).Value)
    End Sub

    <Fact>
    Public Sub COMPCWeighsTheCoefficientsByArea()
        Using w = OpenMainWindow()
            Dim menu = HydrographPage(w, False, "MainMenu_User")
            ' The coefficient cell, row 3, opens COMPC.
            InDialog(Of COMPC)(Sub() menu.Grid.StartEditing(3, 2),
                               Sub(f)
                                   f.Area1.Text = "2" : f.C1.Text = "0.9"
                                   f.Area2.Text = "3" : f.C2.Text = "0.3"
                                   ' Focus leaves C2 and pending messages run before OK, so the
                                   ' dialog has finished with the last field typed.
                                   f.ActiveControl = f.Area3 : Application.DoEvents()
                                   f.OKCOMP.PerformClick()
                               End Sub)
            ' The area total, 2 + 3 = 5.00, goes to row 2, and (2 × 0.9 + 3 × 0.3) / 5 = 0.54 goes
            ' to row 3.
            Assert.Equal({"5.00", "0.54"}, {menu.Grid.TextMatrix(2, 2), menu.Grid.TextMatrix(3, 2)})
        End Using
    End Sub

    <Fact>
    Public Sub TR55KeepsTheTypedFieldsWhenActivatedAgain()
        Using w = OpenMainWindow()
            Dim menu = HydrographPage(w, True, "ExpressApp_TR55")
            InDialog(Of TR55)(Sub() menu.Grid.StartEditing(5, 2),
                              Sub(f)
                                  f.SHEETL(0).Text = "100" : f.SHALLOWL(0).Text = "500"
                                  ' The user turns to another window and back.
                                  Dim activated As Boolean
                                  ' The handler is hooked before the other window shows, so the
                                  ' activation on returning is not missed.
                                  AddHandler f.Activated, Sub() activated = True
                                  Using other = Show(New Form())
                                  End Using
                                  ' Messages are pumped for up to 5 s, until the dialog's
                                  ' Activated has run.
                                  Dim clock As Stopwatch = Stopwatch.StartNew()
                                  Do Until activated OrElse clock.Elapsed.TotalSeconds > 5
                                      Application.DoEvents()
                                      Threading.Thread.Sleep(10)
                                  Loop
                                  Assert.True(activated)
                                  ' The typed fields survive the dialog's Activated.
                                  Assert.Equal({"100", "500"}, {f.SHEETL(0).Text, f.SHALLOWL(0).Text})
                              End Sub)
        End Using
    End Sub
End Class
