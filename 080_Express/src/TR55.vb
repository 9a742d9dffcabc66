' Collects up to three segments each of sheet flow, shallow concentrated flow and channel flow for
' the current scenario Sc, and turns them into travel times and a total time of concentration
' TC(Sc). Activated fills the boxes once from the scenario arrays, which are indexed (Sc, 1..3),
' while the control arrays are indexed 0..2. Entering any box calls EDITHYD, which re-enables
' Compute and disables Print. Compute clamps and checks the input, writes it back to the arrays,
' shows each time and the totals, and only then enables Print. FormClosed clears FieldsLoaded so
' the next showing reloads from the arrays.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class TR55
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Scratch travel times, in minutes, for the segment being computed; only COMPUTEBUT_Click
    ''' writes them, and each pass of its loop overwrites them.
    ''' </summary>
    Dim CHANNELTt As Single
    Dim SHALLOWTt As Single
    Dim SHEETTt As Single
    ''' <summary>
    ''' Set by the first Activated after the form is shown and cleared on FormClosed, so later
    ''' re-activations do not overwrite what the user typed.
    ''' </summary>
    Dim FieldsLoaded As Boolean
    ''' <summary>
    ''' Any edit makes the shown times stale, so Print stays off until Compute is run again.
    ''' </summary>
    Private Sub EDITHYD()

        COMPUTEBUT.Enabled = True
        PRINTBut.Enabled = False
        EXITBUT.Enabled = True

    End Sub
    ''' <summary>
    ''' Each Enter handler finds which row of its control array got focus, selects the text so
    ''' typing replaces it, and marks the results stale.
    ''' </summary>
    Private Sub CHANNELA_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CHANNELA.Enter
        Dim Index As Short = CHANNELA.GetIndex(eventSender)
        CHANNELA(Index).SelectAll()
        EDITHYD()
    End Sub
    Private Sub CHANNELL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CHANNELL.Enter
        Dim Index As Short = CHANNELL.GetIndex(eventSender)
        CHANNELL(Index).SelectAll()
        EDITHYD()
    End Sub
    ''' <summary>
    ''' This one does not call SelectAll, unlike the text boxes around it.
    ''' </summary>
    Private Sub CHANNELN_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CHANNELN.Enter
        Dim Index As Short = CHANNELN.GetIndex(eventSender)
        EDITHYD()
    End Sub
    Private Sub CHANNELS_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CHANNELS.Enter
        Dim Index As Short = CHANNELS.GetIndex(eventSender)
        CHANNELS(Index).SelectAll()
        EDITHYD()
    End Sub
    Private Sub CHANNELW_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CHANNELW.Enter
        Dim Index As Short = CHANNELW.GetIndex(eventSender)
        CHANNELW(Index).SelectAll()
        EDITHYD()
    End Sub
	
	Private Sub COMPUTEBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles COMPUTEBUT.Click
        Dim Foo As Object
        Dim TW As Object
        Dim Idx As Short
        Dim SheetTc As Single
        Dim ShallowTc As Single
        Dim ChannelTc As Single

        'check for dirty screen and ask to save

        INeedSaved = True

        ' First pass over all three rows: a Manning n outside 0..1 is reset to the first list
        ' item, and any other negative entry becomes 0. Nothing is stored until every row passes,
        ' so an overlong sheet length leaves the arrays untouched.
        For Idx = 0 To 2
            If HHVal(SHEETN(Idx).Text) < 0 Or HHVal(SHEETN(Idx).Text) > 1 Then
                SHEETN(Idx).Text = VB6.GetItemString(SHEETN(Idx), 0)
            End If
            If HHVal(SHEETL(Idx).Text) < 0 Then
                SHEETL(Idx).Text = CStr(0)
            End If
            ' The limit is 300 ft, or 300 times the feet-to-metres factor truncated by Fix in SI;
            ' a factor of 0.3048, for example, gives Fix(91.44) = 91. TR55_Load uses the same
            ' expression for its label, so change both together.
            Dim FlowLenLimit As Short = VB.IIf(UnitConvertersManager.IsSI, Fix(300 * LengthFt2M.Factor), 300)
            If HHVal(SHEETL(Idx).Text) > FlowLenLimit Then
                Msg = String.Format(My.Resources.TR55_Flow_lengths_greater_than_0_1_are_not_applicable_to_sheet_flow_, FlowLenLimit, LengthFt2M.Unit)
                MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.ExpressApp_Data_Error)
                SHEETL(Idx).Focus()
                Exit Sub
            End If
            If HHVal(SHEETP2(Idx).Text) < 0 Then
                SHEETP2(Idx).Text = CStr(0)
            End If
            If HHVal(SHEETS(Idx).Text) < 0 Then
                SHEETS(Idx).Text = CStr(0)
            End If
            If HHVal(SHALLOWL(Idx).Text) < 0 Then
                SHALLOWL(Idx).Text = CStr(0)
            End If
            If HHVal(SHALLOWS(Idx).Text) < 0 Then
                SHALLOWS(Idx).Text = CStr(0)
            End If
            If HHVal(SHALLOWV(Idx).Text) < 0 Then
                SHALLOWV(Idx).Text = CStr(0)
            End If
            If HHVal(CHANNELA(Idx).Text) < 0 Then
                CHANNELA(Idx).Text = CStr(0)
            End If
            If HHVal(CHANNELW(Idx).Text) < 0 Then
                CHANNELW(Idx).Text = CStr(0)
            End If
            If HHVal(CHANNELS(Idx).Text) < 0 Then
                CHANNELS(Idx).Text = CStr(0)
            End If
            If HHVal(CHANNELN(Idx).Text) < 0 Then
                CHANNELN(Idx).Text = CStr(0)
            End If
            If HHVal(CHANNELL(Idx).Text) < 0 Then
                CHANNELL(Idx).Text = CStr(0)
            End If
        Next Idx

        ' Second pass copies the checked boxes into row Idx+1 of the scenario arrays; measured
        ' quantities go in through .Value, and the formulas below read .EngValue.
        For Idx = 0 To 2
            SHEETNV(Sc, Idx + 1) = HHVal(SHEETN(Idx).Text)
            SHEETFL(Sc, Idx + 1).Value = HHVal(SHEETL(Idx).Text)
            SHEETPRECIP(Sc, Idx + 1).Value = HHVal(SHEETP2(Idx).Text)
            SHEETSLOPE(Sc, Idx + 1) = HHVal(SHEETS(Idx).Text)
            SHALLOWFL(Sc, Idx + 1).Value = HHVal(SHALLOWL(Idx).Text)
            SHALLOWSLOPE(Sc, Idx + 1) = HHVal(SHALLOWS(Idx).Text)
            SHALLOWVEL(Sc, Idx + 1) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumSHALLOWVEL), SHALLOWV(Idx).Text, True), ExpressEnums.EnumSHALLOWVEL)
            CHANNELAREA(Sc, Idx + 1).Value = HHVal(CHANNELA(Idx).Text)
            CHANNELWP(Sc, Idx + 1).Value = HHVal(CHANNELW(Idx).Text)
            CHANNELSLOPE(Sc, Idx + 1) = HHVal(CHANNELS(Idx).Text)
            CHANNELNV(Sc, Idx + 1) = HHVal(CHANNELN(Idx).Text)
            CHANNELFL(Sc, Idx + 1).Value = HHVal(CHANNELL(Idx).Text)
        Next Idx

        ' The totals restart at zero on each Compute, so running it twice never double-counts.
        SheetTc = 0
        ShallowTc = 0
        ChannelTc = 0
        For Idx = 1 To 3

            ' Sheet flow time in hours is 0.007(nL)^0.8 / (P2^0.5 · s^0.4), with the slope typed
            ' as a percent and then converted to minutes. It needs rainfall and slope above zero,
            ' otherwise the time is 0. Example: n 0.24, L 100, P2 3.6, slope 1%: 0.007·24^0.8 =
            ' 0.0890, divided by 1.897·0.1585 = 0.296 h, which is 17.8 min.
            If SHEETPRECIP(Sc, Idx).EngValue > 0 And SHEETSLOPE(Sc, Idx) > 0 Then
                SHEETTt = 0.007 * (SHEETNV(Sc, Idx) * SHEETFL(Sc, Idx).EngValue) ^ 0.8
                SHEETTt = SHEETTt / (((SHEETPRECIP(Sc, Idx).EngValue) ^ 0.5) * (SHEETSLOPE(Sc, Idx) / 100) ^ 0.4)
                SHEETTt = SHEETTt * 60
            Else
                SHEETTt = 0
            End If

            SheetFlow(Idx - 1).Text = VB6.Format(SHEETTt, "0.00")
            SheetTc = SheetTc + SHEETTt

            ' Shallow flow velocity is a coefficient times the square root of the slope fraction:
            ' 20.3282 for paved, 16.1345 for every other choice. Foo is a late-bound Object
            ' because Option Strict is off.
            Select Case SHALLOWVEL(Sc, Idx)
                Case ExpressEnums.EnumSHALLOWVEL.ExpressApp_Paved
                    Foo = 20.3282 * (SHALLOWSLOPE(Sc, Idx) / 100) ^ 0.5
                Case Else
                    Foo = 16.1345 * (SHALLOWSLOPE(Sc, Idx) / 100) ^ 0.5
            End Select

            ' The time in minutes is length / (60·V). Example: unpaved at 1% gives V = 1.613, so
            ' 500 gives 500/96.8 = 5.17 min. A zero slope gives V = 0, and the time becomes 0
            ' instead of dividing by zero.
            If Foo > 0 Then
                SHALLOWTt = SHALLOWFL(Sc, Idx).EngValue / (60 * Foo)
            Else
                SHALLOWTt = 0
            End If
            ShallowConc(Idx - 1).Text = VB6.Format(SHALLOWTt, "0.00")
            ShallowTc = ShallowTc + SHALLOWTt
            ' TW is the hydraulic radius, area / wetted perimeter; a zero perimeter leaves it at
            ' 0, and the channel segment then counts as 0.
            If CHANNELWP(Sc, Idx).EngValue > 0 Then
                TW = CHANNELAREA(Sc, Idx).EngValue / CHANNELWP(Sc, Idx).EngValue
            Else
                TW = 0
            End If

            ' Manning velocity is 1.49·r^0.67·s^0.5 / n. Example: A 10, WP 10, slope 1%, n 0.05
            ' gives V = 1.49·1·0.1/0.05 = 2.98, and a length of 1000 then takes 1000/178.8 = 5.59
            ' min.
            If (TW > 0 And CHANNELNV(Sc, Idx) > 0) Then
                Foo = (1.49 * ((TW) ^ 0.67)) * ((CHANNELSLOPE(Sc, Idx) / 100) ^ 0.5)
                Foo = Foo / CHANNELNV(Sc, Idx)
            Else
                Foo = 0
            End If

            If Foo > 0 Then
                CHANNELTt = CHANNELFL(Sc, Idx).EngValue / (60 * Foo)
            Else
                CHANNELTt = 0
            End If
            ChannelFlow(Idx - 1).Text = VB6.Format(CHANNELTt, "0.00")
            ChannelTc = ChannelTc + CHANNELTt
        Next Idx
        ' CShort rounds the sum to whole minutes, so TCPANEL always shows ".0". Example: 17.75 +
        ' 5.17 + 5.59 = 28.51, stored as 29.
        TC(Sc) = CShort(ChannelTc + SheetTc + ShallowTc)
        If TC(Sc) < 0 Then TC(Sc) = 0
        'Show Sheet Flow Time & Shallow Conc and Flow Time and Total Concentration Time
        SHEETPANEL.Text = String.Format(My.Resources.TR55_Sheet_flow_time____0__min, VB6.Format(SheetTc, "0.00"))
        SHALLOWPANEL.Text = String.Format(My.Resources.TR55_Shallow_conc__flow_time____0__min, VB6.Format(ShallowTc, "0.00"))
        CHANNELPANEL.Text = String.Format(My.Resources.TR55_Channel_flow_time____0__min, VB6.Format(ChannelTc, "0.00"))
        TCPANEL.Text = String.Format(My.Resources.TR55_Time_of_conc___Tc____0__min, VB6.Format(TC(Sc), "0.0"))
        ' Results are now current, so Compute is turned off and Print on until the next edit.
        COMPUTEBUT.Enabled = False
        PRINTBut.Enabled = True
        EXITBUT.Enabled = True

        'Clear out previous results
        TcMethod(Sc) = ExpressEnums.EnumTcMethod.ExpressApp_TR55
        BS(Sc) = 0
        HYL(Sc).EngValue = 0

        ' Reached only on the success path, after the arrays and TC(Sc) hold the new values.
        SaveTR55(4, HYD_RADIO)
    End Sub
	
	' Return in an open list takes its entry and keeps the dialog; Mono would pass it on to Compute as well.
	Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
		' Returning False passes Return to the dropped-down combo instead of treating it as a
		' dialog key.
		If keyData = Keys.Return AndAlso TypeOf ActiveControl Is ComboBox AndAlso CType(ActiveControl, ComboBox).DroppedDown Then Return False
		Return MyBase.ProcessDialogKey(keyData)
	End Function

	''' <summary>
	''' Closing raises FormClosed, which clears FieldsLoaded for the next showing.
	''' </summary>
	Private Sub EXITBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EXITBUT.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	
	''' <summary>
	''' Activated runs every time the form regains focus. Only the first time after the form is
	''' shown are the boxes reloaded from the scenario arrays and the shown times cleared.
	''' </summary>
	Private Sub TR55_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		Dim Idx As Short
		If FieldsLoaded Then Exit Sub
		FieldsLoaded = True
		
		'For Back Calc
		For Idx = 1 To 3
			' A zero in the arrays means "not entered": both Manning n boxes fall back to their
			' first list item, and the measured fields show blank instead of 0.
			If SHEETNV(Sc, Idx) = 0 Then
                SHEETN(Idx - 1).Text = VB6.GetItemString(SHEETN(Idx - 1), 0)
			Else
                SHEETN(Idx - 1).Text = CStr(SHEETNV(Sc, Idx))
			End If
			If SHEETFL(Sc, Idx).EngValue > 0 Then
				SHEETL(Idx - 1).Text = CStr(SHEETFL(Sc, Idx).Value)
			Else
				SHEETL(Idx - 1).Text = String.Empty
			End If
			If SHEETPRECIP(Sc, Idx).EngValue > 0 Then
				SHEETP2(Idx - 1).Text = CStr(SHEETPRECIP(Sc, Idx).Value)
			Else
				SHEETP2(Idx - 1).Text = String.Empty
			End If
			If SHEETSLOPE(Sc, Idx) > 0 Then
				SHEETS(Idx - 1).Text = CStr(SHEETSLOPE(Sc, Idx))
			Else
				SHEETS(Idx - 1).Text = String.Empty
			End If
			If SHALLOWFL(Sc, Idx).EngValue > 0 Then
				SHALLOWL(Idx - 1).Text = CStr(SHALLOWFL(Sc, Idx).Value)
			Else
				SHALLOWL(Idx - 1).Text = String.Empty
			End If
			If SHALLOWSLOPE(Sc, Idx) > 0 Then
				SHALLOWS(Idx - 1).Text = CStr(SHALLOWSLOPE(Sc, Idx))
			Else
				SHALLOWS(Idx - 1).Text = String.Empty
			End If

            ' Only Unpaved selects item 1; any other value shows item 0. This relies on the item
            ' order built in TR55_Load.
            Select Case SHALLOWVEL(Sc, Idx)
                Case ExpressEnums.EnumSHALLOWVEL.TR55_Unpaved
                    SHALLOWV(Idx - 1).Text = VB6.GetItemString(SHALLOWV(Idx - 1), 1)
                Case Else
                    SHALLOWV(Idx - 1).Text = VB6.GetItemString(SHALLOWV(Idx - 1), 0)
            End Select

			If CHANNELAREA(Sc, Idx).EngValue > 0 Then
				CHANNELA(Idx - 1).Text = CStr(CHANNELAREA(Sc, Idx).Value)
			Else
                CHANNELA(Idx - 1).Text = String.Empty
			End If
			If CHANNELWP(Sc, Idx).EngValue > 0 Then
				CHANNELW(Idx - 1).Text = CStr(CHANNELWP(Sc, Idx).Value)
			Else
                CHANNELW(Idx - 1).Text = String.Empty
			End If
			If CHANNELSLOPE(Sc, Idx) > 0 Then
				CHANNELS(Idx - 1).Text = CStr(CHANNELSLOPE(Sc, Idx))
			Else
                CHANNELS(Idx - 1).Text = String.Empty
			End If
			If CHANNELNV(Sc, Idx) > 0 Then
				CHANNELN(Idx - 1).Text = CStr(CHANNELNV(Sc, Idx))
			Else
                CHANNELN(Idx - 1).Text = VB6.GetItemString(CHANNELN(Idx - 1), 0)
			End If
			If CHANNELFL(Sc, Idx).EngValue > 0 Then
				CHANNELL(Idx - 1).Text = CStr(CHANNELFL(Sc, Idx).Value)
			Else
                CHANNELL(Idx - 1).Text = String.Empty
			End If

            ' The per-segment times and panels are cleared so results from an earlier showing do
            ' not appear beside reloaded input.
            SheetFlow(Idx - 1).Text = String.Empty
            ShallowConc(Idx - 1).Text = String.Empty
            ChannelFlow(Idx - 1).Text = String.Empty

		Next Idx

        SHEETPANEL.Text = My.Resources.TR55_Sheet_flow_time___
        SHALLOWPANEL.Text = My.Resources.TR55_Shallow_conc__flow_time___
        CHANNELPANEL.Text = My.Resources.TR55_Channel_flow_time___
        TCPANEL.Text = My.Resources.TR55_Time_of_conc___Tc___
		SHEETN(0).Focus()
	End Sub
	
	Private Sub TR55_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		FieldsLoaded = False
	End Sub

	Private Sub TR55_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Val As Short
		Dim F As String

        ' Centres the form on the primary screen, working in twips and converting back to pixels;
        ' only the location is changed, not the size.
        Me.SetBounds(VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - VB6.PixelsToTwipsX(Me.Width)) / 2), VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - VB6.PixelsToTwipsY(Me.Height)) / 2), 0, 0, System.Windows.Forms.BoundsSpecified.Location)

        ' Each of the three rows gets its own copy of the lists. Item 0 of SHEETN and CHANNELN is
        ' the fallback that Compute and Activated use, and SHALLOWV must stay in the order Paved
        ' then Unpaved.
        For Val = 0 To 2
            'Populate Manning N combos With Defaults
            SHEETN(Val).Items.Clear()
            ' Sheet n values are added with ToString, while channel n values below are formatted
            ' to three decimals.
            SHEETN(Val).Items.Add((0.011).ToString())
            SHEETN(Val).Items.Add((0.013).ToString())
            SHEETN(Val).Items.Add((0.016).ToString())
            SHEETN(Val).Items.Add((0.05).ToString())
            SHEETN(Val).Items.Add((0.06).ToString())
            SHEETN(Val).Items.Add((0.13).ToString())
            SHEETN(Val).Items.Add((0.15).ToString())
            SHEETN(Val).Items.Add((0.17).ToString())
            SHEETN(Val).Items.Add((0.24).ToString())
            SHEETN(Val).Items.Add((0.4).ToString())
            SHEETN(Val).Items.Add((0.41).ToString())
            SHEETN(Val).Items.Add((0.8).ToString())

            SHALLOWV(Val).Items.Clear()
            SHALLOWV(Val).Items.Add(My.Resources.ExpressApp_Paved)
            SHALLOWV(Val).Items.Add(My.Resources.TR55_Unpaved)

            CHANNELN(Val).Items.Clear()
            CHANNELN(Val).Items.Add(VB6.Format(0.015, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.016, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.017, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.018, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.019, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.02, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.025, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.03, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.035, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.04, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.045, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.05, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.055, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.06, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.065, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.07, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.075, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.08, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.085, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.09, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.1, "0.000")) 'Best guess for building manning's N value = Not Given in Reference
            CHANNELN(Val).Items.Add(VB6.Format(0.2, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.3, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.4, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.5, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.6, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.7, "0.000"))
            CHANNELN(Val).Items.Add(VB6.Format(0.8, "0.000"))
        Next Val

        Dim MaxFlowLen As Short = 0

        ' Same limit expression as the sheet-length check in COMPUTEBUT_Click, shown here in the
        ' label text.
        MaxFlowLen = VB.IIf(UnitConvertersManager.IsSI, Fix(300 * LengthFt2M.Factor), 300)
        Label_SheetFlowLength.Text = String.Format(My.Resources.TR55_SheetFlowLength_Text, LengthFt2M.Unit, MaxFlowLen)
        Label_2Yr24HrRain.Text = String.Format(My.Resources.TR55_2Yr24HrRain_Text, "(" & LengthIn2CM.Unit & ")")

        ' Shallow and channel lengths share one label text built with UnitFeet.
        F = String.Format(My.Resources.TR55_ShallowChannelFlowLength_Text, UnitFeet)
        Label_ShallowFlowLength.Text = F
        Label_ChannelFlowLength.Text = F
        Label_XSecArea.Text = String.Format(My.Resources.TR55_XSecArea_Text, UnitArea)
        Label_WettedPerimeter.Text = String.Format(My.Resources.TR55_WettedPerimeter_Text, UnitFeet)
	End Sub
	
	Private Sub LookUpBut_Click(ByRef Index As Short)
	End Sub
	
    ''' <summary>
    ''' The chosen printer is made the default before printing. A cancelled dialog clears
    ''' PrintCancel and leaves without printing. After a successful print, control falls through to
    ''' Whoa, where Err.Number is 0, so no message appears.
    ''' </summary>
    Private Sub PRINTBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PRINTBut.Click

10:     On Error GoTo Whoa
40:     PrinterSelect.SetDefaultPrinter(PrinterSelect.ShowPrinter(Me))

50:     If PrinterSelect.PrintCancel Then
60:         PrinterSelect.PrintCancel = False
70:         Exit Sub
80:     End If

90:     PRINTTR55.TR55PRINT()

100:    MainMenu.Printer.EndDoc()

Whoa:
        If Err.Number <> 0 Then
            MsgBox("Error - " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "frmTR55-PrintBut-Click")
        End If
	End Sub
	
	Private Sub SHALLOWL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHALLOWL.Enter
		Dim Index As Short = SHALLOWL.GetIndex(eventSender)
		SHALLOWL(Index).SelectAll()
		EDITHYD()
	End Sub
	Private Sub SHALLOWS_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHALLOWS.Enter
		Dim Index As Short = SHALLOWS.GetIndex(eventSender)
		SHALLOWS(Index).SelectAll()
		EDITHYD()
	End Sub
	
	Private Sub SHALLOWV_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHALLOWV.Enter
		Dim Index As Short = SHALLOWV.GetIndex(eventSender)
		EDITHYD()
	End Sub
	Private Sub SHEETL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHEETL.Enter
		Dim Index As Short = SHEETL.GetIndex(eventSender)
		SHEETL(Index).SelectAll()
		EDITHYD()
	End Sub
	Private Sub SHEETN_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHEETN.Enter
		Dim Index As Short = SHEETN.GetIndex(eventSender)
		SHEETN(Index).SelectAll()
		EDITHYD()
	End Sub
    Private Sub SHEETP2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHEETP2.Enter
        Dim Index As Short = SHEETP2.GetIndex(eventSender)
        ' An empty or non-positive rainfall box is prefilled from SCSP(2), formatted with
        ' UnitFormat, before the text is selected, so the user can accept or overtype it.
        If HHVal(SHEETP2(Index).Text) <= 0 Then SHEETP2(Index).Text = VB6.Format(SCSP(2).Value, UnitFormat)
        SHEETP2(Index).SelectAll()
        EDITHYD()
    End Sub
    Private Sub SHEETS_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SHEETS.Enter
        Dim Index As Short = SHEETS.GetIndex(eventSender)
        SHEETS(Index).SelectAll()
        EDITHYD()
    End Sub
End Class
