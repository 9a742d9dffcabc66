' Validates the input grid of the active calculation and runs it when the Run button is clicked,
' picking culvert, channel, inlet, hydrograph or weir work from Task. Each branch walks the grid
' rows in order in column 2, converting and range-checking each cell into Sc-indexed fields, and
' stops at the first bad cell with a message and focus back on the grid. Row order matters because
' later rows read values stored by earlier ones. The branch then sizes its result arrays and calls
' the matching compute routines over a range of flows or depths, or for a single case, copying
' each result into the next slot before calling the report and grid-setup routines. Per-task
' current-calculation flags record whether any result was produced and gate the Diagnostics
' button, while ErrorCalcStop is read after each compute call and reset here after use.
#Region "Imports"
Imports System.Math
Imports Express.ExpressEnums
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
#End Region

Partial Public Class MainMenu
    Inherits UserControl

#Region "Run Button"

    ''' <summary>
    ''' Every early exit in this handler follows a failed check or a compute failure. It leaves the
    ''' values already stored from earlier rows in place and skips the RunButClicked assignment at
    ''' the end.
    ''' </summary>
    Private Sub RunBut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RunBut.Click
        Dim I, J, K As Short
        Dim CoeffOfEff, CurbRise As Single

        Tips.Text = String.Empty
        Activating = True

        'Reset the 'Diagnostics' button to be unchecked
        DiagBut.Checked = False
        'Once pressed, Flags messages can be shown.
        DiagBut.Enabled = False
        Activating = False

        ' Xif, Yif and Dcrit change role by branch: trial water level in the culvert overtopping
        ' loop, radius, step and loop value for the circular channel, an error flag in the
        ' user-defined channel scan, and maximum depth, step and current depth in the channel and
        ' weir sweeps.
        Dim Xif As Single
        Dim Dcrit As Single
        Dim Yif As Single
        ' SWP is the trial flow of the inlet sweep and SXP the resulting inlet depth times
        ' InchPerFt.
        Dim SXP, SWP As Single
        ' Intermediates of the time-of-concentration formulas in the hydrograph branch.
        Dim CIJ, Temp1, Temp2 As Single
        ' Despite its name, this holds the largest MSTOR value found so far during the
        ' shape-factor search.
        Dim ExtractedFlow As Single

        ' Only Task values 1 to 5 run a calculation; any other value does nothing here but still
        ' reaches the RunButClicked assignment.
        Select Case Task 'Route to calculation to be performed.
            Case 1 'Execute the Culvert analysis.
                ' Cleared before validation, so a run that stops on bad input leaves no success
                ' flag from a previous run.
                CurrentCalc(Sc) = False
                Grid.Col = 2
                ' Culvert rows start at row 1, while the other branches start at row 2. Each case
                ' may read values stored by earlier rows, so the top-to-bottom order is required.
                For I = 1 To Grid.Rows - 1
                    ' Activating is True only while the row moves and False while the cell
                    ' is read and validated. The same pattern is used around every row move and
                    ' report call below.
                    Activating = True
                    Grid.Row = I
                    Activating = False
                    Select Case I
                        Case 1
                            ' On every failed check in this handler the message is shown, focus
                            ' goes back to the grid on the offending row, and the handler returns.
                            If HHVal(Grid.Text) <= 0.0! Then
                                Msg = My.Resources.MainMenu_Invert_Elev_Dn_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            INVD(Sc).Value = HHVal(Grid.Text)
                        Case 2
                            If HHVal(Grid.Text) <= 0.0! Then
                                Msg = My.Resources.MainMenu_Length_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            RLC(Sc).Value = HHVal(Grid.Text)
                        Case 3
                            ' Computed rather than read. It uses RLC, already checked positive on
                            ' row 2, and whatever INVU holds before row 4 is read, then shows the
                            ' result as a percent. Example: INVU 105, INVD 100 and RLC 250 give
                            ' 0.02, displayed as 2.
                            SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
                            Grid.Text = VB6.Format(SLINV(Sc) * 100.0!, UnitFormat)
                            'Specific to 'Slope' only.
                        Case 4
                            'Allow for the possibility that the 'Invert up' elevation is blank.
                            If HHVal(Grid.Text) <= 0.0! Then
                                ' A blank or non-positive upstream invert is stored as 0; row 6
                                ' then accepts that only for circular sections.
                                INVU(Sc).EngValue = 0.0!
                            Else
                                INVU(Sc).Value = HHVal(Grid.Text)
                            End If
                            ' Recomputed because row 3 ran before this row's INVU was read.
                            SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
                            'Pipe Rise (Size)
                        Case 5
                            If HHVal(Grid.Text) <= 0.0! Then
                                PRISE(Sc).EngValue = 0.0!   'All shape allowed if this input > 0.0
                            Else
                                ' The cell value is divided by InchPerFt × LengthIn2MM.Factor
                                ' before it is stored as the rise.
                                PRISE(Sc).EngValue = HHVal(Grid.Text) / (InchPerFt * LengthIn2MM.Factor)
                            End If
                        Case 6
                            ' If the conversion gives NONE, circular is used. A zero rise or zero
                            ' upstream invert is then accepted only for circular sections.
                            LType(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumLType), Grid.Text, True), ExpressEnums.EnumLType)
                            If LType(Sc) = ExpressEnums.EnumLType.NONE Then
                                LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Cir
                            End If
                            If Not LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Cir And (PRISE(Sc).EngValue = 0.0! Or INVU(Sc).EngValue = 0.0!) Then
                                Msg = My.Resources.MainMenu_Design_options_only_available_for_circular_sections_
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 7
                            ' The span is converted like the rise, then overridden: circular
                            ' sections or a blank span take the rise, and arches take twice the
                            ' rise (rise 3 gives span 6) whatever the cell says.
                            PSPAN(Sc).EngValue = HHVal(Grid.Text) / (InchPerFt * LengthIn2MM.Factor)
                            If HHVal(Grid.Text) <= 0.0! Or LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Cir Then
                                PSPAN(Sc).EngValue = PRISE(Sc).EngValue
                            End If
                            If LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Arch Then
                                PSPAN(Sc).EngValue = 2.0! * PRISE(Sc).EngValue
                            End If
                        Case 8
                            'Number of barrels
                            If HHVal(Grid.Text) <= 0.0! Then
                                ' A blank or non-positive count is rewritten in the cell as 1
                                ' before conversion, so an empty cell means one barrel.
                                Grid.Text = "1"
                            End If
                            NB(Sc) = CShort(HHVal(Grid.Text))
                        Case 9
                            'Specific for Manning 'n' value.
                            If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) > 0.1 Then
                                ' A Manning n outside (0, 0.1] is replaced in the cell with 0.013
                                ' before it is stored.
                                Grid.Text = (0.013).ToString
                            End If
                            NVC(Sc) = HHVal(Grid.Text)
                        Case 10
                            ' The entrance text is converted with the same StringToEnum call; no
                            ' fallback is applied here.
                            INLEDGE(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumINLEDGE), Grid.Text, True), ExpressEnums.EnumINLEDGE)
                        Case 11
                            ' The crown check uses the Value forms and applies only when both the
                            ' upstream invert and the rise are set. An invert of 100 with a rise
                            ' of 4 requires a top elevation above 104.
                            If HHVal(Grid.Text) <= INVU(Sc).Value + PRISE(Sc).Value And INVU(Sc).EngValue > 0.0! And PRISE(Sc).EngValue > 0.0! Then
                                Msg = My.Resources.MainMenu_Top_Elevation_must_be_greater_than_pipe_crown__ & VB6.Format(INVU(Sc).Value + PRISE(Sc).Value, UnitFormat) & ")"
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            TOPELEV(Sc).Value = HHVal(Grid.Text)
                        Case 12
                            ' Top width is compared with the pipe length through the Value forms
                            ' and must be strictly smaller.
                            If HHVal(Grid.Text) >= RLC(Sc).Value Then
                                Msg = My.Resources.MainMenu_Top_Width_must_be_less_than_pipe_length
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            TOPWIDTH(Sc).Value = HHVal(Grid.Text)
                        Case 13
                            If HHVal(Grid.Text) < 0.0! Then
                                ' A negative crest width becomes 0; zero is accepted here and is
                                ' only rejected in the sweep if the embankment is overtopped.
                                CRESTWIDTH(Sc).EngValue = 0.0!
                            Else
                                CRESTWIDTH(Sc).Value = HHVal(Grid.Text)
                            End If
                        Case 14
                            If HHVal(Grid.Text) < 0.0! Then
                                ' A negative minimum flow becomes 0; a zero flow is skipped in the
                                ' flow sweep.
                                QMIN(Sc).EngValue = 0.0!
                            Else
                                QMIN(Sc).Value = HHVal(Grid.Text)
                            End If
                        Case 15
                            ' A maximum at or below the minimum collapses the range to one flow:
                            ' QMax takes QMIN, the cell is rewritten and QINCR is set to 1. The
                            ' positive check that follows rejects a single flow of 0.
                            If HHVal(Grid.Text) <= QMIN(Sc).Value Then
                                QMax(Sc).EngValue = QMIN(Sc).EngValue
                                Grid.Text = VB6.Format(QMax(Sc).Value, UnitFormat)
                                QINCR(Sc).EngValue = 1.0!
                            Else
                                QMax(Sc).Value = HHVal(Grid.Text)
                            End If
                            If QMax(Sc).EngValue <= 0.0! Then   'Flow range to evaluate
                                Msg = My.Resources.MainMenu_Qmax_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 16
                            If HHVal(Grid.Text) <= 0.0! Then
                                ' A blank increment defaults to a tenth of the range. QMIN 10 and
                                ' QMax 50 give 4, which means 11 flows.
                                QINCR(Sc).EngValue = CSng((QMax(Sc).EngValue - QMIN(Sc).EngValue) * 0.1)
                            Else
                                QINCR(Sc).Value = HHVal(Grid.Text)
                            End If
                            If QMax(Sc).EngValue > QMIN(Sc).EngValue And QINCR(Sc).EngValue > 0.0! Then
                                ' Rejects more than 100 steps. QMIN 0, QMax 40 and an increment of
                                ' 0.3 give Round(133.3) = 133, which fails.
                                If Round((QMax(Sc).EngValue - QMIN(Sc).EngValue) / QINCR(Sc).EngValue) > 100 Then
                                    Msg = My.Resources.MainMenu_Range_of_Qs_cannot_exceed_100__Try_larger_increment_
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            End If
                        Case 17
                            If Grid.Text = String.Empty Then
                                ' A blank tailwater cell stores the resource text for normal depth
                                ' rather than a number.
                                StartHG(Sc) = My.Resources.ExpressApp_Normal
                            Else
                                StartHG(Sc) = Grid.Text
                            End If
                            'Top elevation of embankment must be greater HGL
                            If (HHVal(StartHG(Sc)) > TOPELEV(Sc).Value) Then
                                Msg = My.Resources.MainMenu_Tailwater_cannot_exceed_Top_Elevation_of_embankment_
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                    End Select
                Next I
                ' After row 15 collapses the range and row 16 defaults the increment to a tenth of
                ' zero, QINCR would be 0. Forcing 1 keeps the point count below from dividing by
                ' zero.
                If QMax(Sc).EngValue = QMIN(Sc).EngValue Then
                    'Yes! check this to evaluate only one Q.
                    QINCR(Sc).EngValue = 1.0!
                End If
                ' The point count is the number of steps plus one: (50 − 10) / 5 = 8, plus 1 gives
                ' 9. CShort rounds, so a range that is not a multiple of the increment gets the
                ' nearest whole step count.
                NPoints = CShort((QMax(Sc).EngValue - QMIN(Sc).EngValue) / QINCR(Sc).EngValue)
                NPoints = NPoints + 1
                Flow = 0.0!
                ' Result arrays are sized NPoints + 1 and filled from index 1 through J; index 0
                ' is not written in this branch.
                Q = New FlowCfs2Cms(NPoints) {}
                QT = New FlowCfs2Cms(NPoints) {}
                NoHGL = New Boolean(NPoints) {}
                VelD = New VelFts2Ms(NPoints) {}
                VelU = New VelFts2Ms(NPoints) {}
                DD = New LengthFt2M(NPoints) {}
                DU = New LengthFt2M(NPoints) {}
                HGD = New LengthFt2M(NPoints) {}
                HGU = New LengthFt2M(NPoints) {}
                HGE = New LengthFt2M(NPoints) {}
                HJ1 = New Single(NPoints) {}
                HJ2 = New Single(NPoints) {}
                ED = New Single(NPoints) {}
                EU = New Single(NPoints) {}
                EJ = New Single(NPoints) {}
                VHJ1 = New Single(NPoints) {}
                VHJ2 = New Single(NPoints) {}
                Jmp = New Boolean(NPoints) {}
                InlCtl = New Boolean(NPoints) {}
                InletCtl = New Single(NPoints) {}
                JmpL = New Single(NPoints) {}
                JmpTh = New Single(NPoints) {}
                'First, initialize the progress bar.
                ProgressBar.Minimum = 0
                ProgressBar.Maximum = 1
                ' The bar works in whole flows: for a single flow it runs from 0 to CInt(QMax),
                ' and for a range from CInt(QMIN) to CInt(QMax).
                If QMIN(Sc).EngValue = QMax(Sc).EngValue Then 'Only one Q.
                    ProgressBar.Maximum = CInt(QMax(Sc).EngValue)
                    ProgressBar.Minimum = 0
                Else
                    ProgressBar.Maximum = CInt(QMax(Sc).EngValue)
                    ProgressBar.Minimum = CInt(QMIN(Sc).EngValue)
                End If
                ' Called once before the sweep rather than once per flow.
                GetJLC() 'Get Jump Location Coefficient.
                CurrentCalc(Sc) = False 'Set 'False' before starting the 1st trial.
                J = 0
                ' VB evaluates the bounds and the step once, so the flows are QMIN, QMIN + QINCR
                ' and so on up to QMax. A run from 10 to 50 with step 5 visits nine flows.
                For Flow = QMIN(Sc).EngValue To QMax(Sc).EngValue Step QINCR(Sc).EngValue
                    ProgressBar.Value = CInt(Flow)
                    ' A zero flow, possible when QMIN is 0, is skipped and gets no result slot, so
                    ' J counts only computed flows.
                    If Flow > 0.0! Then
                        ' ComputeCulv works on the flow in one barrel: 90 in total over 3 barrels
                        ' gives 30.
                        QCH(Sc).EngValue = Flow / NB(Sc)
                        ComputeCulv()
                        'Check to see if top elevation is still higher
                        'than the invert up + wall height, if not, just
                        'set it to 2 times the wall height higher than the invert up.
                        If TOPELEV(Sc).EngValue <= INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                            TOPELEV(Sc).EngValue = INVU(Sc).EngValue + (2.0! * PRISE(Sc).EngValue)
                        End If
                        'Calculate the flow over the roadway
                        QTop(Sc).EngValue = 0.0!
                        ' When the HGJ left by ComputeCulv is above the embankment top, the trial
                        ' loop moves part of the flow over the road.
                        If HGJ(Sc).EngValue > TOPELEV(Sc).EngValue Then
                            If CRESTWIDTH(Sc).EngValue <= 0.0! Then 'Embankment width must be > 0
                                Msg = My.Resources.MainMenu_Overtopping_ocurred__Crest_Width_must_be_greater_than_0_
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                ' Focus goes to row 13, the crest width row, and the run is marked
                                ' not current.
                                Grid.Row = 13
                                Grid.Focus()
                                CurrentCalc(Sc) = False
                                Exit Sub
                            Else
                                ' QTotal recombines the barrel flows, which equal Flow at this
                                ' point, and stays fixed while the split between barrels and road
                                ' changes.
                                QTotal(Sc) = QCH(Sc).EngValue * NB(Sc)
                                Yif = TOPELEV(Sc).EngValue
                                ' Raises the trial level Yif from the embankment top in steps of
                                ' 0.002. Each pass puts QTop = Cbcw × crest width × head^1.5 over
                                ' the road, gives the rest to the barrels and reruns ComputeCulv,
                                ' which moves HGJ. The loop ends when Yif reaches HGJ or comes
                                ' within 0.01 of it. Example: a head of 0.1 and a crest width of
                                ' 20 give QTop = Cbcw × 20 × 0.0316.
                                Do Until Yif >= HGJ(Sc).EngValue Or Abs(Yif - HGJ(Sc).EngValue) <= 0.01 'Trial loop
                                    Yif = CSng(Yif + 0.002)
                                    QTop(Sc).EngValue = CSng(Cbcw * CRESTWIDTH(Sc).EngValue * ((Yif - TOPELEV(Sc).EngValue) ^ 1.5))
                                    QCH(Sc).EngValue = QTotal(Sc) - QTop(Sc).EngValue
                                    QCH(Sc).EngValue = QCH(Sc).EngValue / NB(Sc)
                                    'For several barrels.
                                    ComputeCulv()
                                    ' On a compute failure Yif is set to HGJ so the loop ends; the
                                    ' failure is then handled by the ErrorCalcStop check.
                                    If ErrorCalcStop Then
                                        Yif = HGJ(Sc).EngValue
                                    End If
                                Loop
                            End If
                        End If
                        ' For a successful flow, the results held in the Sc-indexed fields are
                        ' copied into slot J. Q gets the total flow and QT the part carried over
                        ' the road.
                        If Not ErrorCalcStop Then
                            CurrentCalc(Sc) = True
                            J = CShort(J + 1)
                            Q(J).EngValue = Flow
                            QT(J).EngValue = QTop(Sc).EngValue
                            VelD(J).EngValue = VDN(Sc).EngValue
                            VelU(J).EngValue = VUP(Sc).EngValue
                            DD(J).EngValue = DEPD(Sc)
                            DU(J).EngValue = DEPU(Sc)
                            HGD(J).EngValue = HGDN(Sc).EngValue
                            HGU(J).EngValue = HGUP(Sc).EngValue
                            HGE(J).EngValue = HGJ(Sc).EngValue
                            HJ1(J) = HGJ1(Sc)
                            HJ2(J) = HGJ2(Sc)
                            ED(J) = EGD(Sc)
                            EU(J) = EGU(Sc)
                            EJ(J) = EGJ(Sc)
                            VHJ1(J) = HVJ1(Sc)
                            VHJ2(J) = HVJ2(Sc)
                            Jmp(J) = Jump(Sc)
                            InlCtl(J) = InlControl(Sc)
                            InletCtl(J) = InletControl(Sc)
                            JmpL(J) = JmpLoc(Sc)
                            JmpTh(J) = JmpLen(Sc)
                            NoHGL(J) = False
                            ErrorHGL = False
                        Else
                            ' A failed flow still takes a slot, marked by NoHGL, and marks the
                            ' calculation current so the partial table is reported; then the sweep
                            ' ends. ErrorCalcStop is cleared so it does not carry into the next
                            ' run.
                            ErrorCalcStop = False
                            J = CShort(J + 1)
                            NoHGL(J) = True
                            CurrentCalc(Sc) = True
                            NPoints = J
                            ErrorHGL = True
                            Exit For    'Stop because the water surface is not found.
                        End If
                    End If
                Next
                'Resize the variables if errors are present.
                NPoints = J
                ProgressBar.Value = ProgressBar.Minimum
                Activating = True
                ' Report and grid setup run whether or not any flow succeeded; only the focus
                ' change and the Diagnostics button depend on CurrentCalc.
                CulvReport()    'Report header
                CulvGridSet()
                'Change tips if the Culvert design is achieved.
                If CurrentCalc(Sc) = True Then
                    GridCR.Focus()
                    Application.DoEvents()
                    Tips.Text = String.Empty
                    DiagBut.Enabled = True
                End If
                Activating = False
            Case 2 'Execute the Channel analysis.
                ChCurrentCalc(Sc) = False 'Set 'False' before starting the 1st trial.
                Grid.Col = 2
                ' Channel rows start at row 2; row 1 is not read in this branch.
                For I = 2 To Grid.Rows - 1
                    Activating = True
                    Grid.Row = I
                    Activating = False
                    Select Case I
                        Case 2
                            ' The cell is stored first, then zeroed for circular, user-defined and
                            ' triangular shapes. Rectangular and trapezoidal shapes need a
                            ' positive value, and a gutter uses the same row with its own
                            ' cross-slope message.
                            BWidth(Sc).Value = HHVal(Grid.Text)
                            'Handle different channel types (variables/name assignment)
                            If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Or ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Or ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Triangular Then
                                BWidth(Sc).EngValue = 0.0!
                            Else
                                If HHVal(Grid.Text) <= 0.0! And (ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Rectangular Or ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Trapezoidal) Then
                                    Msg = My.Resources.ExpressApp_Bottom_Width_must_be_gearer_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                If HHVal(Grid.Text) <= 0.0! And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    Msg = My.Resources.MainMenu_Roadway_Cross_Slope__Sx_must_be_greater_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            End If
                        Case 3
                            ' The left slope is read from the whole cell and clamped at 0.
                            SideSlopeL(Sc) = HHVal(Grid.Text)
                            'Prevent negative SideSlopeL(Sc)
                            If SideSlopeL(Sc) < 0.0! Then SideSlopeL(Sc) = 0.0!
                            ' For triangular and trapezoidal channels the right slope is the text
                            ' after a semicolon, so "2;1.5" gives 1.5. With several semicolons the
                            ' last one wins; with none, or a trailing one, the right slope stays
                            ' 0.
                            If ChType(Sc) = EnumChType.ExpressApp_Triangular Or ChType(Sc) = EnumChType.ExpressApp_Trapezoidal Then
                                SideSlopeR(Sc) = 0.0!
                                For J = 1 To Len(Grid.Text)
                                    If Mid(Grid.Text, J, 1) = ";" And J < Len(Grid.Text) Then
                                        SideSlopeR(Sc) = HHVal(Mid(Grid.Text, J + 1, Len(Grid.Text) - J))
                                    End If
                                Next J
                            End If
                            'For channel type allowed to enter only 1 side slope
                            If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Or ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Or ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Rectangular Then
                                SideSlopeL(Sc) = 0.0!
                                SideSlopeR(Sc) = 0.0!
                            Else
                                ' Triangular and trapezoidal channels need at least one slope
                                ' above 0, so either side alone may be 0.
                                If SideSlopeL(Sc) <= 0.0! And SideSlopeR(Sc) <= 0.0! And (ChType(Sc) = EnumChType.ExpressApp_Triangular Or ChType(Sc) = EnumChType.ExpressApp_Trapezoidal) Then
                                    Msg = My.Resources.MainMenu_At_least_one_Side_Slope_must_be_greater_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                ' The gutter check reads the raw cell rather than the clamped left
                                ' slope.
                                If HHVal(Grid.Text) <= 0.0! And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    Msg = My.Resources.MainMenu_Gutter_Cross_Slope__Sw_must_be_greater_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            End If
                        Case 4
                            'Channel Depths.
                            DepthDia(Sc).Value = HHVal(Grid.Text)
                            If ChType(Sc) = EnumChType.ExpressApp_User_defined Then
                                DepthDia(Sc).EngValue = 0.0!
                            Else
                                If HHVal(Grid.Text) <= 0.0! And ChType(Sc) = EnumChType.ExpressApp_Circular Then
                                    Msg = My.Resources.MainMenu_Diameter_must_be_greater_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                If HHVal(Grid.Text) <= 0.0! And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    Msg = My.Resources.MainMenu_Gutter_Width_must_be_greater_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                If HHVal(Grid.Text) <= 0.0! Then
                                    Msg = My.Resources.MainMenu_Depth_must_be_greater_than_0
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            End If
                            'The product of gutter width and Sw must not exceed the Standard Curb Height
                            If (DepthDia(Sc).EngValue * Sw(Sc)) > CurbHeight And ChType(Sc) = EnumChType.ExpressApp_Gutter Then
                                Msg = String.Format(My.Resources.MainMenu_Gutter_Width_x_Sw_exceeds_Standard_Curb_Height_of__0_, CurbHeight * LengthFt2M.Factor)
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 5
                            ' The invert elevation is stored before it is checked.
                            ChInvEl(Sc).Value = HHVal(Grid.Text)
                            If HHVal(Grid.Text) <= 0.0! Then
                                Msg = My.Resources.MainMenu_Invert_Elev_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 6
                            ' The channel slope is stored as entered, with no percent conversion,
                            ' unlike the inlet gutter slope.
                            ChSLINV(Sc) = HHVal(Grid.Text)
                            If HHVal(Grid.Text) <= 0.0! Then
                                Msg = My.Resources.ExpressApp_Slope_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 7
                            ' An n outside (0, 1) is replaced in the cell with 0.025.
                            If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) >= 1.0 Then
                                Grid.Text = (0.025).ToString
                            End If
                            ChNVC(Sc) = HHVal(Grid.Text)
                        Case 8
                            'Calculation method
                            ChMethod(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumChMethod), Grid.Text, True), ExpressEnums.EnumChMethod)
                        Case 9
                            ' Row 9 means a different thing for each method: an increment count, a
                            ' known flow or a known depth.
                            Select Case ChMethod(Sc)
                                Case ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth
                                    ' Fewer than 1 becomes 10 and more than 50 becomes 50, so
                                    ' ChNPoints lies between 1 and 50.
                                    If HHVal(Grid.Text) < 1.0! Then
                                        ChQINCR(Sc) = 10.0!
                                    Else
                                        ChQINCR(Sc) = HHVal(Grid.Text)
                                    End If
                                    If ChQINCR(Sc) > 50.0! Then ChQINCR(Sc) = 50.0!
                                    ChNPoints = CShort(ChQINCR(Sc))
                                Case ExpressEnums.EnumChMethod.ExpressApp_Known_Q
                                    ' A known flow sets the minimum and the maximum to the same
                                    ' value and asks for one point.
                                    ChQMIN(Sc).Value = HHVal(Grid.Text)
                                    ChQMax(Sc).Value = ChQMIN(Sc).Value
                                    ChNPoints = 1
                                Case ExpressEnums.EnumChMethod.ExpressApp_Known_Depth
                                    ChNPoints = 1
                                    ChKnownD(Sc).Value = HHVal(Grid.Text)
                                    ' For gutters the known depth is checked against CurbHeight
                                    ' here; the check against the channel depth waits until the
                                    ' geometry is built.
                                    If ChType(Sc) = EnumChType.ExpressApp_Gutter And ChKnownD(Sc).EngValue > CurbHeight Then
                                        Msg = String.Format(My.Resources.MainMenu_Known_depth_exceeds_standard_curb_height_of__0_, CurbHeight * LengthFt2M.Factor)
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                            End Select
                    End Select
                Next
                ' Builds or scans StaEl, where index 0 of the second dimension holds stations and
                ' index 1 holds elevations, as the assignments in each case show.
                Select Case ChType(Sc)
                    Case EnumChType.ExpressApp_User_defined
                        ' Scans the 50 user points. Elevations of 0 or less are ignored for the
                        ' invert, DepthDia becomes the highest elevation minus the lowest positive
                        ' one, and Xif becomes 1 if any used point after the first has an n
                        ' outside (0, 1). Example: elevations 102, 100 and 101 give an invert of
                        ' 100 and a depth of 2.
                        Xif = 0.0!
                        'Find the maximum Depth
                        DepthDia(Sc).EngValue = 0.0!
                        ' A large starting value, so the first positive elevation replaces it.
                        ChInvEl(Sc).EngValue = 100000.0!
                        For J = 1 To 50
                            If StaEl(J, 1, Sc).EngValue > DepthDia(Sc).EngValue Then
                                DepthDia(Sc).EngValue = StaEl(J, 1, Sc).EngValue
                            End If
                            If StaEl(J, 1, Sc).EngValue < ChInvEl(Sc).EngValue And StaEl(J, 1, Sc).EngValue > 0.0! Then
                                ChInvEl(Sc).EngValue = StaEl(J, 1, Sc).EngValue
                            End If
                            If J > 1 And StaEl(J, 1, Sc).EngValue > 0.0! Then
                                If ChUNVC(J, Sc) <= 0.0! Or ChUNVC(J, Sc) >= 1.0! Then
                                    Xif = 1.0!
                                End If
                            End If
                        Next J
                        DepthDia(Sc).EngValue = DepthDia(Sc).EngValue - ChInvEl(Sc).EngValue
                        ' Without a positive depth, for example when all points are blank or flat,
                        ' the data is rejected with focus on row 4.
                        If DepthDia(Sc).EngValue <= 0.0! Then
                            ChNPoints = 0
                            Xif = 0.0!
                            Msg = My.Resources.MainMenu_Invalid_User_defined_Channel_Data
                            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                            Grid.Row = 4
                            Grid.Focus()
                            Exit Sub
                        End If
                        ' Missing n values are reported with focus on row 7.
                        If Xif = 1 Then
                            ChNPoints = 0
                            Xif = 0.0!
                            Msg = My.Resources.MainMenu_Missing_User_defined_Channel_n_Value_s_
                            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                            Grid.Row = 7
                            Grid.Focus()
                            Exit Sub
                        End If
                    Case EnumChType.ExpressApp_Gutter
                        'Create a new dimension for gutter.
                        ReDim StaEl(50, 1, Max)
                        ' The gutter is drawn from four points: curb top at station 0, curb foot
                        ' at the invert, the gutter edge at GutterWidth raised by width × Sw, then
                        ' the road rising at Sx until it reaches curb height again.
                        StaEl(1, 0, Sc).EngValue = 0.0!
                        StaEl(1, 1, Sc).EngValue = ChInvEl(Sc).EngValue + CurbHeight
                        StaEl(2, 0, Sc).EngValue = 0.0!
                        StaEl(2, 1, Sc).EngValue = ChInvEl(Sc).EngValue
                        StaEl(3, 0, Sc).EngValue = StaEl(2, 0, Sc).EngValue + GutterWidth(Sc).EngValue
                        StaEl(3, 1, Sc).EngValue = ChInvEl(Sc).EngValue + (GutterWidth(Sc).EngValue * Sw(Sc))
                        'Need the gradient of the 'top elevation' of the gutter.
                        CurbRise = StaEl(1, 1, Sc).EngValue - StaEl(3, 1, Sc).EngValue
                        StaEl(4, 0, Sc).EngValue = StaEl(3, 0, Sc).EngValue + (CurbRise / Sx(Sc))
                        StaEl(4, 1, Sc).EngValue = ChInvEl(Sc).EngValue + CurbHeight
                    Case EnumChType.ExpressApp_Circular
                        'Create a new dimension for pipe.
                        ReDim StaEl(50, 1, Max)
                        ' The circle is drawn in two halves with radius Xif and step Yif = radius
                        ' / 12, which is 24 steps per half.
                        Xif = CSng(DepthDia(Sc).EngValue * 0.5) 'RADIUS.
                        'Fill elevation array with circular shape
                        K = 0
                        'Set proper values to avoid NOTCHING
                        Yif = CSng(Xif / 12.0!)
                        ' Left half: Dcrit runs from +radius to −radius, so elevations go from
                        ' crown to invert and stations go from the radius, through 0 at
                        ' mid-height, back to the radius. Example: diameter 2 gives radius 1, a
                        ' step of 1/12 and a first elevation of invert + 2.
                        For Dcrit = Xif To -Xif Step -Yif
                            K = CShort(K + 1)
                            StaEl(K, 1, Sc).EngValue = Dcrit + Xif + ChInvEl(Sc).EngValue
                            StaEl(K, 0, Sc).EngValue = CSng(-((Xif ^ 2 - Dcrit ^ 2) ^ 0.5) + Xif)
                        Next Dcrit
                        'Fill XS  - Right Hand Side
                        Yif = CSng(Xif / 12.0!)
                        ' Stepping K back by one makes the right half overwrite the invert point
                        ' where the left half ended, so that point is not stored twice.
                        K = CShort(K - 1)
                        ' The right half mirrors the left with stations at radius + √(r² − d²),
                        ' climbing from invert to crown; together the halves fill about 49 of the
                        ' 50 slots.
                        For Dcrit = -Xif To Xif Step Yif
                            K = CShort(K + 1)
                            StaEl(K, 1, Sc).EngValue = Dcrit + Xif + ChInvEl(Sc).EngValue
                            StaEl(K, 0, Sc).EngValue = CSng(((Xif ^ 2 - Dcrit ^ 2) ^ 0.5) + Xif)
                        Next Dcrit
                    Case Else
                        'Create a new dimension, XS.
                        ReDim StaEl(50, 1, Max)
                        ' Every other channel type gets four points: top left, left toe at
                        ' DepthDia × left slope, right toe after BWidth, and top right after
                        ' DepthDia × right slope. Example: depth 3, slopes 2 and 1.5 and width 10
                        ' give stations 0, 6, 16 and 20.5.
                        StaEl(1, 0, Sc).EngValue = 0.0!
                        StaEl(1, 1, Sc).EngValue = ChInvEl(Sc).EngValue + DepthDia(Sc).EngValue
                        StaEl(2, 0, Sc).EngValue = StaEl(1, 0, Sc).EngValue + (DepthDia(Sc).EngValue * SideSlopeL(Sc))
                        StaEl(2, 1, Sc).EngValue = ChInvEl(Sc).EngValue
                        StaEl(3, 0, Sc).EngValue = StaEl(2, 0, Sc).EngValue + BWidth(Sc).EngValue
                        StaEl(3, 1, Sc).EngValue = ChInvEl(Sc).EngValue
                        StaEl(4, 0, Sc).EngValue = StaEl(3, 0, Sc).EngValue + (DepthDia(Sc).EngValue * SideSlopeR(Sc))
                        StaEl(4, 1, Sc).EngValue = ChInvEl(Sc).EngValue + DepthDia(Sc).EngValue
                End Select
                'If the Channel Depth is > Total Depth.
                If ChMethod(Sc) = ExpressEnums.EnumChMethod.ExpressApp_Known_Depth And (ChKnownD(Sc).EngValue > DepthDia(Sc).EngValue Or ChKnownD(Sc).EngValue <= 0.0!) Then
                    Msg = My.Resources.MainMenu_Invalid_Known_Depth
                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                    Grid.Focus()
                    Exit Sub
                End If
                'In prevision for a later reload.
                SaveVariables(Task, CHANNEL_RADIO)
                ' Arrays hold ChNPoints + 1 entries. Slot 0 is set before and read back after each
                ' ComputeChannel call, and its values are copied into the slots from 1 on.
                ReDim ChQ(ChNPoints)
                ReDim ChDepth(ChNPoints)
                ReDim ChArea(ChNPoints)
                ReDim ChVel(ChNPoints)
                ReDim ChWp(ChNPoints)
                ReDim ChYc(ChNPoints)
                ReDim ChTopWid(ChNPoints)
                ReDim ChEGL(ChNPoints)
                'Initialize the progress bar.
                ProgressBar.Minimum = 0
                ProgressBar.Maximum = 1
                If ChMethod(Sc) = ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth Then
                    ProgressBar.Maximum = CInt(DepthDia(Sc).EngValue + 0.01)
                    ProgressBar.Minimum = 0
                Else
                    ProgressBar.Minimum = 0
                    ProgressBar.Maximum = 1
                End If
                ErrorCalcStop = False 'Notification Msgbox flag
                ChCurrentCalc(Sc) = False 'Set 'False' before starting the 1st trial.
                Select Case ChMethod(Sc)
                    Case ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth
                        K = 0
                        If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                            Yif = CurbHeight
                        Else
                            Yif = DepthDia(Sc).EngValue
                        End If
                        ' Depth sweep: the full depth, or CurbHeight for gutters, is split into
                        ' ChQINCR equal steps. A depth of 4 with 10 steps gives 0.4, 0.8 and so on
                        ' up to 4.0; the extra 0.001 on the limit keeps single-precision rounding
                        ' from dropping the last step.
                        Dcrit = CSng(Yif / ChQINCR(Sc))
                        For Xif = Dcrit To CSng(Yif + 0.001) Step Dcrit
                            ProgressBar.Value = CInt(Xif)
                            If Xif > 0.0! Then
                                ' ComputeChannel receives the depth, and its results in slot 0 are
                                ' copied to slot K.
                                ComputeChannel(Xif)
                                If Not ErrorCalcStop Then
                                    ChCurrentCalc(Sc) = True
                                    K = CShort(K + 1)
                                    ChQ(K) = ChQ(0)
                                    ChDepth(K) = ChDepth(0)
                                    ChArea(K) = ChArea(0)
                                    ChVel(K) = ChVel(0)
                                    ChWp(K) = ChWp(0)
                                    ChYc(K) = ChYc(0)
                                    ChTopWid(K) = ChTopWid(0)
                                    ChEGL(K) = ChEGL(0)
                                Else
                                    ErrorCalcStop = False 'Just in case to notice the next inputs
                                    K = CShort(K + 1)
                                    ChCurrentCalc(Sc) = True
                                    ChNPoints = K
                                    Exit For    ' Should the program exit the worst cases
                                End If
                            End If
                        Next Xif
                    Case ExpressEnums.EnumChMethod.ExpressApp_Known_Q
                        ' Known flow: the flow goes into ChQ(0) and a depth of 0 is passed.
                        ChQ(0).EngValue = ChQMax(Sc).EngValue
                        Xif = 0.0!
                        K = 1
                        ComputeChannel(Xif)
                        If Not ErrorCalcStop Then
                            ChCurrentCalc(Sc) = True
                            ChQ(K) = ChQ(0)
                            ChDepth(K) = ChDepth(0)
                            ChArea(K) = ChArea(0)
                            ChVel(K) = ChVel(0)
                            ChWp(K) = ChWp(0)
                            ChYc(K) = ChYc(0)
                            ChTopWid(K) = ChTopWid(0)
                            ChEGL(K) = ChEGL(0)
                        Else
                            ErrorCalcStop = False
                            ChCurrentCalc(Sc) = False
                        End If
                    Case ExpressEnums.EnumChMethod.ExpressApp_Known_Depth
                        ' Known depth: ChQ(0) is cleared and the known depth is passed.
                        ChQ(0).EngValue = 0.0!
                        Xif = CSng(ChKnownD(Sc).EngValue)
                        K = 1
                        ComputeChannel(Xif)
                        If Not ErrorCalcStop Then
                            ChCurrentCalc(Sc) = True
                            ChQ(K) = ChQ(0)
                            ChDepth(K) = ChDepth(0)
                            ChArea(K) = ChArea(0)
                            ChVel(K) = ChVel(0)
                            ChWp(K) = ChWp(0)
                            ChYc(K) = ChYc(0)
                            ChTopWid(K) = ChTopWid(0)
                            ChEGL(K) = ChEGL(0)
                        Else
                            ErrorCalcStop = False
                            ChCurrentCalc(Sc) = False
                        End If
                End Select
                ' ChNPoints becomes the number of filled slots: K from the sweep, or 1 for the
                ' single-value methods even when the calculation failed.
                ChNPoints = K
                ProgressBar.Value = ProgressBar.Minimum
                Activating = True
                ChannelReport() 'Report header
                ChannelGridSet() 'Report grid set.
                If ChCurrentCalc(Sc) = True Then
                    DiagBut.Enabled = True
                    GridCR.Focus()
                    Application.DoEvents()
                    Tips.Text = String.Empty
                End If
                Activating = False
            Case 3 'Execute Inlet
                InCurrentCalc(Sc) = False 'Set for the start
                Grid.Col = 2
                For I = 2 To Grid.Rows - 1
                    Activating = True
                    Grid.Row = I
                    Activating = False
                    Select Case I
                        Case 2
                            ' Sag inlets start with INGS at 0; row 12 later stores its own cell
                            ' value over it.
                            INLSAG(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumINLSAG), Grid.Text, True), ExpressEnums.EnumINLSAG)
                            If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                                INGS(Sc) = 0.0!
                            End If
                        Case 3
                            ' A negative length is rewritten in the cell as 0.
                            If HHVal(Grid.Text) < 0.0! Then Grid.Text = CStr(0)
                            INL(Sc).Value = HHVal(Grid.Text)
                        Case 4
                            ' The throat height is required only for curb, combination and drop
                            ' curb inlets.
                            If HHVal(Grid.Text) <= 0.0! And (InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb) Then
                                Msg = My.Resources.MainMenu_Throat_Height_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            INTH(Sc).Value = HHVal(Grid.Text)
                        Case 5
                            If HHVal(Grid.Text) < 0.0! Then Grid.Text = CStr(0)
                            GAREA(Sc).Value = HHVal(Grid.Text)
                        Case 6
                            ' The grate width is required for grate, combination, drop grate and
                            ' slotted inlets.
                            If HHVal(Grid.Text) <= 0.0! And (InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Slotted) Then
                                Msg = My.Resources.MainMenu_Grate_Width_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            GTW(Sc).Value = HHVal(Grid.Text)
                        Case 7
                            If HHVal(Grid.Text) < 0.0! Then Grid.Text = CStr(0)
                            ' For combination inlets the grate may not be longer than the row 3
                            ' length, compared through the Value forms.
                            If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination And HHVal(Grid.Text) > INL(Sc).Value Then
                                Msg = My.Resources.MainMenu_Grate_Length_must_be_smaller_than_or_equal_to_Length
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            GTL(Sc).Value = HHVal(Grid.Text)
                        Case 8
                            ' Sw is required except for drop grate, drop curb and slotted inlets;
                            ' row 9 sets Sw equal to Sx for those types.
                            If HHVal(Grid.Text) <= 0.0! And (Not InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate And Not InlType(Sc) = EnumInlType.ExpressApp_Drop_Curb And Not InlType(Sc) = EnumInlType.ExpressApp_Slotted) Then
                                Msg = My.Resources.MainMenu_Gutter_x_Slope__Sw_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            INSW(Sc) = HHVal(Grid.Text)
                        Case 9
                            If HHVal(Grid.Text) <= 0.0! Then
                                Msg = My.Resources.MainMenu_Gutter_x_Slope__Sx_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            INSX(Sc) = HHVal(Grid.Text)
                            If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = EnumInlType.ExpressApp_Slotted Then
                                INSW(Sc) = INSX(Sc)
                            End If
                        Case 10
                            ' The depression is stored and clamped at 0.
                            DEPINL(Sc).Value = HHVal(Grid.Text)
                            If DEPINL(Sc).EngValue < 0.0! Then
                                DEPINL(Sc).EngValue = 0.0!
                            End If
                        Case 11
                            'Initial gutter width
                            If HHVal(Grid.Text) <= 0.0! And Not InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb And Not InlType(Sc) = EnumInlType.ExpressApp_Slotted Then
                                Msg = My.Resources.MainMenu_Gutter_Width_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            INGW(Sc).Value = HHVal(Grid.Text)
                            'Specific condition for other blocked curb inlet or grate inlet
                            If (InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination) And Not INSX(Sc) = INSW(Sc) And DEPINL(Sc).EngValue = 0.0! Then 'No bypass/normal flow
                                Msg = String.Format(My.Resources.MainMenu_Depression_must_be_greater_than_or_equal_Sw_Sx___Gutter_Width_____0__1__, VB6.Format((INSW(Sc) - INSX(Sc)) * INGW(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat), LengthIn2MM.Unit)
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Row = Grid.Row - 1
                                Grid.Text = VB6.Format((INSW(Sc) - INSX(Sc)) * INGW(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 12
                            If HHVal(Grid.Text) <= 0.0! And Not INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                                Msg = My.Resources.MainMenu_Longitudinal_gutter_slope_must_be_greater_than_0_for_inlets_on_grade
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            ' Entered as a percent: 2 is stored as 0.02.
                            INGS(Sc) = HHVal(Grid.Text) / 100.0!
                        Case 13
                            ' The gutter n is required only for inlets on grade.
                            If HHVal(Grid.Text) <= 0.0! And Not INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                                Msg = My.Resources.MainMenu_Gutter_n_value_must_be_greater_than_0_for_inlets_on_grade
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            GUTTERNV(Sc) = HHVal(Grid.Text)
                        Case 14
                            'Calculation method
                            InlMethod(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumInlMethod), Grid.Text, True), ExpressEnums.EnumInlMethod)
                            'Just in case it is null.
                            If InlMethod(Sc) = ExpressEnums.EnumInlMethod.NONE Then InlMethod(Sc) = ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth
                        Case 15
                            ' For Q vs depth the maximum depth defaults to 6 and is capped at 36
                            ' in EngValue. A known flow sets the minimum and the maximum alike and
                            ' asks for one point.
                            Select Case InlMethod(Sc)
                                Case ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth
                                    If HHVal(Grid.Text) <= 0.0! Then
                                        InlMaxD(Sc).EngValue = 6.0!
                                    Else
                                        InlMaxD(Sc).Value = HHVal(Grid.Text)
                                    End If
                                    If InlMaxD(Sc).EngValue > 36.0! Then InlMaxD(Sc).EngValue = 36.0!
                                Case ExpressEnums.EnumInlMethod.ExpressApp_Known_Q
                                    InlQMIN(Sc).Value = HHVal(Grid.Text)
                                    InlQMax(Sc).EngValue = InlQMIN(Sc).EngValue
                                    InlNPoints = 1
                            End Select
                    End Select
                Next
                'Remember values.
                SaveVariables(Task, INLET_RADIO)
                InCurrentCalc(Sc) = False 'Set for the start
                'Different methods
                If InlMethod(Sc) = ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth Then
                    ' Flow sweep: SWP grows by 0.25 × increm / FlowCfs2Cms.Factor on each pass and
                    ' INLETCALC runs at each flow. The sweep ends once SXP passes the maximum
                    ' depth, after more than 200 points, or on a failure.
                    SXP = 0.0!
                    InlNPoints = 0
                    SWP = 0.0!
                    ProgressBar.Minimum = 0
                    ProgressBar.Maximum = CShort(InlMaxD(Sc).EngValue)
                    ProgressBar.Value = ProgressBar.Minimum
                    'initialize variables
                    If UnitConvertersManager.IsSI Then
                        increm = 0.02!
                    Else
                        increm = 1.0!
                    End If
                    Do Until SXP > InlMaxD(Sc).EngValue Or InlNPoints > 200
                        SWP = CSng(SWP + (0.25 * increm / FlowCfs2Cms.Factor))
                        INLETCALC(SWP)
                        ' SXP is the inlet depth times InchPerFt, and that scaled value is what is
                        ' compared with InlMaxD.
                        SXP = InletDepth(Sc) * InchPerFt
                        If Not ErrorCalcStop Then
                            InlNPoints = CShort(InlNPoints + 1)
                            ' The clamp keeps the bar within its maximum when the last depth
                            ' overshoots.
                            If CShort(SXP) > ProgressBar.Maximum Then
                                ProgressBar.Value = ProgressBar.Maximum
                            Else
                                ProgressBar.Value = CShort(SXP)
                            End If
                            'resize variables
                            ReDim Preserve InlQ(InlNPoints)
                            ReDim Preserve InlQC(InlNPoints)
                            ReDim Preserve InlQBY(InlNPoints)
                            ReDim Preserve InlISpread(InlNPoints)
                            ReDim Preserve InlIDepth(InlNPoints)
                            ReDim Preserve InlGSpread(InlNPoints)
                            ReDim Preserve InlGDepth(InlNPoints)
                            ReDim Preserve InlGVel(InlNPoints)
                            ReDim Preserve InlEff(InlNPoints)
                            ReDim Preserve InlBypDepth(InlNPoints)
                            ReDim Preserve InlBypSpread(InlNPoints)
                            'initialize variables
                            InlQ(InlNPoints).EngValue = SWP
                            InlQC(InlNPoints).EngValue = QC(Sc)
                            InlQBY(InlNPoints).EngValue = QBY(Sc)
                            InlISpread(InlNPoints) = InletSpread(Sc)
                            InlIDepth(InlNPoints).EngValue = InletDepth(Sc)
                            InlGSpread(InlNPoints).EngValue = GutterSpread(Sc)
                            InlGDepth(InlNPoints) = GutterDepth(Sc)
                            InlBypDepth(InlNPoints).EngValue = GDepth
                            InlBypSpread(InlNPoints).EngValue = GSpread
                            InlGVel(InlNPoints).EngValue = GutterVel
                            ' Efficiency is the captured flow over the total flow, in percent: QC
                            ' 0.75 of Q 1.0 gives 75.
                            InlEff(InlNPoints) = (QC(Sc) / InlQ(InlNPoints).EngValue) * 100.0!
                            InCurrentCalc(Sc) = True
                        Else
                            ' A failure ends the sweep and marks the run not current; points
                            ' already stored stay in the arrays and InlNPoints keeps their count.
                            ErrorCalcStop = False 'Just in case to notice the next inputs
                            InCurrentCalc(Sc) = False
                            Exit Do    ' Should the program exit the worst cases
                        End If
                    Loop
                Else
                    ' Known flow: one point, with the arrays rebuilt fresh and slot 1 filled.
                    InlNPoints = 1
                    ReDim InlQ(InlNPoints)
                    ReDim InlQC(InlNPoints)
                    ReDim InlQBY(InlNPoints)
                    ReDim InlISpread(InlNPoints)
                    ReDim InlIDepth(InlNPoints)
                    ReDim InlGSpread(InlNPoints)
                    ReDim InlGDepth(InlNPoints)
                    ReDim InlGVel(InlNPoints)
                    ReDim InlEff(InlNPoints)
                    ReDim InlBypDepth(InlNPoints)
                    ReDim InlBypSpread(InlNPoints)
                    'initialize variables
                    ProgressBar.Minimum = 0
                    ProgressBar.Maximum = 1
                    ProgressBar.Value = 0
                    InlQ(InlNPoints).EngValue = InlQMax(Sc).EngValue 'Flows
                    INLETCALC(InlQ(InlNPoints).EngValue)
                    ProgressBar.Value = 1
                    ' Results are copied before ErrorCalcStop is checked, so a failed run still
                    ' leaves its values in slot 1.
                    InlQC(InlNPoints).EngValue = QC(Sc)
                    InlQBY(InlNPoints).EngValue = QBY(Sc)
                    InlISpread(InlNPoints) = InletSpread(Sc)
                    InlIDepth(InlNPoints).EngValue = InletDepth(Sc)
                    InlGSpread(InlNPoints).EngValue = GutterSpread(Sc)
                    InlGDepth(InlNPoints) = GutterDepth(Sc)
                    InlBypDepth(InlNPoints).EngValue = GDepth
                    InlBypSpread(InlNPoints).EngValue = GSpread
                    InlGVel(InlNPoints).EngValue = GutterVel
                    InlEff(InlNPoints) = (QC(Sc) / InlQ(InlNPoints).EngValue) * 100.0!
                    If Not ErrorCalcStop Then
                        InCurrentCalc(Sc) = True
                    Else
                        ErrorCalcStop = False 'Just in case to notice the next inputs
                        InCurrentCalc(Sc) = False
                    End If
                End If
                ProgressBar.Value = ProgressBar.Minimum
                Activating = True
                InletReport()
                InletGridSet()
                If InCurrentCalc(Sc) = True Then
                    DiagBut.Enabled = True
                    GridCR.Focus()
                    Application.DoEvents()
                    Tips.Text = String.Empty
                End If
                Activating = False
            Case 4 'Execute the Hydrograph - Design storm analysis
                HydCurrentCalc(Sc) = False
                DUR(Sc) = 1 'Prevent from problems related to data input.
                Grid.Col = 2
                For I = 2 To Grid.Rows - 1
                    Activating = True
                    Grid.Row = I
                    Activating = False
                    Select Case I
                        Case 2
                            If HHVal(Grid.Text) <= 0 Then
                                Msg = My.Resources.MainMenu_Drainage_Area_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            AR(Sc).Value = HHVal(Grid.Text)
                        Case 3
                            ' Row 3 holds a curve number for SCS (0 < CN ≤ 99) and a runoff
                            ' coefficient for other types (0 < C ≤ 0.99); both are stored in
                            ' CN(Sc).
                            If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then 'Curve number
                                If (HHVal(Grid.Text) <= 0 Or HHVal(Grid.Text) > 99) Then
                                    Msg = My.Resources.MainMenu_Curve_No_is_out_of_range
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            Else 'Runoff Coeff.
                                If (HHVal(Grid.Text) <= 0 Or HHVal(Grid.Text) > 0.99) Then
                                    Msg = My.Resources.MainMenu_Runoff_Coefficient_is_out_of_range
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            End If
                            CN(Sc) = HHVal(Grid.Text)
                        Case 4
                            'Time of Concentration
                            TcMethod(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumTcMethod), Grid.Text, True), ExpressEnums.EnumTcMethod)
                        Case 5 'Calculate TC.
                            'Warning: TC is >IN SECS< therefore PN is calculated in it.
                            If TcMethod(Sc) = ExpressEnums.EnumTcMethod.ExpressApp_Lag Then
                                CIJ = CSng((1000.0! / CN(Sc)) - 10.0!) 'Max potential retention (In)
                                Temp1 = CSng((HYL(Sc).EngValue ^ 0.8) * ((CIJ + 1.0!) ^ 0.7) / (1900.0 * (BS(Sc) ^ 0.5)))
                                Temp2 = CSng(1.67 * Temp1) ' Lag= 0.6 * Tc
                                TC(Sc) = CShort(Temp2 * 60.0!)
                                Grid.Text = VB6.Format(TC(Sc), "0")
                            ElseIf TcMethod(Sc) = ExpressEnums.EnumTcMethod.MainMenu_FAA Then
                                'Time to Concentration by FAA method.
                                If (SHALLOWSLOPE(Sc, 1) <= 0.0!) Then 'Avoid zero slope.
                                    Msg = My.Resources.MainMenu_Invalid_basin_slope__Check_Tc_by_FAA_Method_data_
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                'FAA formula.
                                Temp2 = CSng(1.8 * (1.1 - CN(Sc)) * SHALLOWFL(Sc, 1).EngValue ^ 0.5)
                                Temp2 = CSng(Temp2 / (SHALLOWSLOPE(Sc, 1) ^ 0.333)) 'slope of the basin
                                If Temp2 < 0.0! Then Temp2 = 0.0!
                                TC(Sc) = CShort(Temp2)
                            End If
                            ' The range check reads the cell, which holds the computed TC after
                            ' the lag branch and the user's entry otherwise; it must lie strictly
                            ' between 0 and PN / 2.
                            If HHVal(Grid.Text) <= 0 Or HHVal(Grid.Text) >= (PN / 2) Then
                                Msg = My.Resources.MainMenu_Time_of_Concentration_is_out_of_range
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 6
                            'Do I need a Rainfall type?
                            If (Grid.Text = String.Empty Or Grid.Text = My.Resources.ExpressApp_Unnecessay_Input) And HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                                Msg = My.Resources.MainMenu_Invalid_Design_Storm_Distribution
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            DIST(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumDIST), Grid.Text, True), ExpressEnums.EnumDIST)
                        Case 7 'Storm durations.
                            'Only for SCS hydrographs.
                            If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                                Select Case DIST(Sc)
                                    Case EnumDIST.ExpressApp_Synthetic
                                        If HHVal(Grid.Text) < 0.25 Or HHVal(Grid.Text) > 24.0! Then
                                            Msg = My.Resources.MainMenu_Storm_Duration_must_be_greater_than_0_25_and_equal_or_less_than_24_Hrs
                                            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                            Grid.Focus()
                                            Exit Sub
                                        End If
                                        STDUR(Sc) = HHVal(Grid.Text)
                                    Case EnumDIST.ExpressApp_SCS_6_Hr
                                        STDUR(Sc) = 6.0!
                                    Case Else
                                        STDUR(Sc) = 24.0!
                                End Select
                            End If
                        Case 8 'Peak Shape Factor.
                            ' FindMax is cleared on each run. SCS falls back to 484 outside (0,
                            ' 1000), Rational to 1 outside (0, 10), and any other type to 1
                            ' outside (0, 20); only that last fallback sets FindMax, which
                            ' triggers the factor search.
                            FindMax = False
                            If HydType(Sc) = EnumHydType.ExpressApp_SCS Then 'SCS hydrographs
                                If (HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) >= 1000.0!) Then
                                    SHF(Sc) = 484.0!
                                Else
                                    SHF(Sc) = HHVal(Grid.Text)
                                End If
                            ElseIf HydType(Sc) = EnumHydType.ExpressApp_Rational Then 'Rational Method
                                If (HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) >= 10.0!) Then
                                    SHF(Sc) = 1.0!
                                Else
                                    SHF(Sc) = HHVal(Grid.Text)
                                End If
                            Else
                                If (HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) >= 20.0!) Then
                                    SHF(Sc) = 1.0!
                                    FindMax = True
                                Else
                                    SHF(Sc) = HHVal(Grid.Text)
                                    FindMax = False
                                End If
                            End If
                        Case 9
                            ' FI is turned into a slot with ReturnPeriodIndex, and SCS runs need a
                            ' nonzero 6-hour or 24-hour depth in that slot, matching the
                            ' distribution.
                            FI(Sc) = CShort(HHVal(Grid.Text))
                            'Only for SCS hydrographs
                            If HydType(Sc) = EnumHydType.ExpressApp_SCS Then
                                If DIST(Sc) = EnumDIST.ExpressApp_SCS_6_Hr And SCS6(ReturnPeriodIndex(FI(Sc))).EngValue = 0.0! Then
                                    Msg = My.Resources.MainMenu_SCS_6_Hour_Precipitation_must_be_greater_than_0__Check_Precipitation_Manager_
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                If (DIST(Sc) = EnumDIST.ExpressApp_Type_I Or DIST(Sc) = EnumDIST.ExpressApp_Type_II Or DIST(Sc) = EnumDIST.ExpressApp_Type_III Or DIST(Sc) = EnumDIST.ExpressApp_Type_IA) And SCSP(ReturnPeriodIndex(FI(Sc))).EngValue = 0.0! Then
                                    Msg = My.Resources.MainMenu_SCS_24_Hour_Precipitation_must_be_greater_than_0__Check_Precipitation_Manager_
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                            End If
                        Case 10
                            ' A negative target flow becomes 0, which skips the storage estimate.
                            If HHVal(Grid.Text) < 0 Then Grid.Text = CStr(0)
                            QTarget(Sc).Value = HHVal(Grid.Text)
                    End Select
                Next
                ' Saved only after every row passes.
                SaveVariables(Task, HYD_RADIO)
                'Calc Storm Hyetograph and Unit Hydrograph
                Select Case HydType(Sc)
                    Case EnumHydType.ExpressApp_Mod_Rational, EnumHydType.ExpressApp_Rational
                        RAT()
                    Case EnumHydType.ExpressApp_SCS
                        UnitHyd()
                        If ErrorCalcStop Then
                            HydCurrentCalc(Sc) = False
                        Else
                            SCSCALC()
                        End If
                End Select
                ' The shared flag decides success and is then cleared so it does not affect the
                ' next run.
                If Not ErrorCalcStop Then
                    HydCurrentCalc(Sc) = True
                Else
                    ErrorCalcStop = False 'Does not interfere with the next
                    HydCurrentCalc(Sc) = False
                End If
                'Adjust hydrograph points according to wheter the precip falls to fast or too slow.
                For J = 1 To PN
                    If Hydro(J) < 0.01 And (J * DUR(Sc)) > TPK(Sc) Then
                        Exit For 'Stop incrementing Npoin when some criteria are met.
                    End If
                Next J
                HydNPoints = J
                If HydNPoints > PN Then HydNPoints = PN
                'Exist a possibility to have a problem
                If HydNPoints <= 0 Then HydNPoints = 10
                'Update storm duration after HydNPoints.
                If HydType(Sc) = EnumHydType.ExpressApp_Rational Or HydType(Sc) = EnumHydType.ExpressApp_Mod_Rational Then
                    STDUR(Sc) = CSng((HydNPoints * DUR(Sc)) / 60)
                End If
                'For the hydrographs to continue
                ReDim PStage(StageMax)
                ReDim ReqDia(StageMax)
                ReDim ReqVel(StageMax)
                ReDim Hyd(HydNPoints)
                ReDim VOLIn(HydNPoints)
                ReDim HOut(HydNPoints)
                ReDim VOLOut(HydNPoints)
                ReDim ReqStor(HydNPoints)
                For J = 1 To HydNPoints
                    Hyd(J) = Hydro(J)
                    ' Cumulative inflow by the trapezoid rule: flows of 2 and 4 with DUR 1 add (2
                    ' + 4) × 0.5 × 1 × 60 = 180.
                    VOLIn(J) = CSng(VOLIn(J - 1) + ((Hydro(J - 1) + Hydro(J)) * 0.5 * DUR(Sc) * 60.0))
                Next
                ' Storage is estimated only when there is a positive target flow and the
                ' hydrograph succeeded.
                If (QTarget(Sc).EngValue > 0.0!) And HydCurrentCalc(Sc) Then 'Find initial storage
                    StorEstimate()
                    ' Shape-factor search for the modified rational method when the factor was
                    ' left to default. SHF rises from its start + 0.01 in steps of 0.01 up to 20,
                    ' and each pass rebuilds the hydrograph and arrays and reruns StorEstimate.
                    ' The SHF giving the largest MSTOR is kept in CoeffOfEff; from the default of
                    ' 1 that is up to about 1900 passes.
                    If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Mod_Rational And FindMax Then
                        ExtractedFlow = 0.0!
                        CoeffOfEff = SHF(Sc)
                        SHF(Sc) = CSng(SHF(Sc) + 0.01) 'Try a few methods.
                        Do Until SHF(Sc) > 20.0!  'Try until 20 in this modified rational method
                            RAT()
                            For J = 1 To PN
                                If Hydro(J) < 0.01 And (J * DUR(Sc)) > TPK(Sc) Then
                                    Exit For 'Stop incrementing Npoin when some criteria are met.
                                End If
                            Next J
                            HydNPoints = J
                            If HydNPoints > PN Then HydNPoints = PN
                            If HydNPoints <= 0 Then HydNPoints = 10
                            STDUR(Sc) = CSng((HydNPoints * DUR(Sc)) / 60) 'Update the storm duration afterwards.
                            'For the Hydrographs to continue
                            ReDim PStage(StageMax)
                            ReDim ReqDia(StageMax)
                            ReDim ReqVel(StageMax)
                            ReDim Hyd(HydNPoints)
                            ReDim VOLIn(HydNPoints)
                            ReDim HOut(HydNPoints)
                            ReDim VOLOut(HydNPoints)
                            ReDim ReqStor(HydNPoints)
                            For J = 1 To HydNPoints
                                Hyd(J) = Hydro(J)
                                VOLIn(J) = CSng(VOLIn(J - 1) + ((Hydro(J - 1) + Hydro(J)) * 0.5 * DUR(Sc) * 60.0))
                            Next
                            ' The search stops early once the target exceeds this pass's QPK, and
                            ' that pass is not compared.
                            If QTarget(Sc).EngValue > QPK(Sc).EngValue Then Exit Do 'Unable quit the loop.
                            StorEstimate() 'Computing the initial storage needed.
                            If MSTOR(Sc).EngValue > ExtractedFlow Then 'Find max storage value
                                ExtractedFlow = MSTOR(Sc).EngValue
                                CoeffOfEff = SHF(Sc)
                            End If
                            SHF(Sc) = SHF(Sc) + 0.01!
                        Loop
                        ' The best factor is restored, and the hydrograph, arrays and storage are
                        ' rebuilt with it, so the reported results match that factor rather than
                        ' the last one tried.
                        SHF(Sc) = CoeffOfEff 'Update the variable
                        FindMax = False 'Just stop the method before leaving the loop 
                        'This is the shortest way to update the JP / Npoints issue...
                        RAT()
                        For J = 1 To PN
                            If Hydro(J) < 0.01 And (J * DUR(Sc)) > TPK(Sc) Then
                                Exit For 'Stop incrementing Npoin when some criteria are met.
                            End If
                        Next J
                        HydNPoints = J
                        If HydNPoints > PN Then HydNPoints = PN
                        If HydNPoints <= 0 Then HydNPoints = 10
                        STDUR(Sc) = CSng((HydNPoints * DUR(Sc)) / 60) 'Update the storm duration afterwards.
                        'For the Hydrographs to continue
                        ReDim PStage(StageMax)
                        ReDim ReqDia(StageMax)
                        ReDim ReqVel(StageMax)
                        ReDim Hyd(HydNPoints)
                        ReDim VOLIn(HydNPoints)
                        ReDim HOut(HydNPoints)
                        ReDim VOLOut(HydNPoints)
                        ReDim ReqStor(HydNPoints)
                        For J = 1 To HydNPoints
                            Hyd(J) = Hydro(J)
                            VOLIn(J) = CSng(VOLIn(J - 1) + ((Hydro(J - 1) + Hydro(J)) * 0.5 * DUR(Sc) * 60.0))
                        Next
                        StorEstimate()
                    End If
                    If Not ErrorCalcStop Then
                        HydCurrentCalc(Sc) = True
                        ' Cumulative outflow adds HOut(J) × DUR × 60 per step, a rectangle per
                        ' step rather than the trapezoid used for inflow.
                        For J = 1 To HydNPoints
                            VOLOut(J) = VOLOut(J - 1) + (HOut(J) * DUR(Sc) * 60.0!)
                        Next
                    Else
                        ErrorCalcStop = False 'Does not interfere with the next
                        HydCurrentCalc(Sc) = False
                        FindMax = False
                    End If
                End If
                ProgressBar.Minimum = 0
                ' The bar's range is set to the point count before HydReport is called.
                ProgressBar.Maximum = CInt(HydNPoints)
                Activating = True
                HydReport() 'Running Hydrographs.
                ProgressBar.Value = ProgressBar.Minimum
                HydGridSet()
                Cursor = Cursors.Default
                'Change tips if the subroutine is achieved.
                If HydCurrentCalc(Sc) = True Then
                    DiagBut.Enabled = True
                    ' Focus goes to Pic1 here rather than to GridCR as in the other branches.
                    Pic1.Focus()
                    Application.DoEvents()
                    Tips.Text = String.Empty
                End If
                Activating = False
            Case 5 'Execute Weir.
                WeirCurrentCalc(Sc) = False 'Set for the start.
                Grid.Col = 2
                For I = 2 To Grid.Rows - 1
                    Activating = True
                    Grid.Row = I
                    Activating = False
                    Select Case I
                        Case 2
                            WeirCrest(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirCrest), Grid.Text, True), ExpressEnums.EnumWeirCrest)
                        Case 3 'Bottom Length
                            ' Row 3 limits depend on the weir type: the V-notch angle must be in
                            ' (0, 120] degrees, and a circular diameter or any other bottom length
                            ' must be above 0.
                            Select Case WeirType(Sc)
                                Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                                    If (HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) > 120.0!) Then
                                        Msg = My.Resources.MainMenu_Angle_must_be_greater_than_0_and_equal_or_less_than_120_degrees
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                                Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                                    If HHVal(Grid.Text) <= 0.0! Then
                                        Msg = My.Resources.MainMenu_Diameter_must_be_greater_than_0
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                                Case Else
                                    If HHVal(Grid.Text) <= 0.0! Then
                                        Msg = My.Resources.MainMenu_Bottom_Length_must_be_greater_than_0
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                            End Select
                            ' The V-notch angle is stored in EngValue directly, while the other
                            ' types store through Value.
                            If WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_V_Notch Then
                                WeirL(Sc).EngValue = HHVal(Grid.Text)
                            Else
                                WeirL(Sc).Value = HHVal(Grid.Text)
                            End If
                        Case 4
                            ' The total depth may be zero or blank only for circular weirs, whose
                            ' depth is then compared with half the diameter.
                            If HHVal(Grid.Text) <= 0.0! And Not WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Circular Then
                                Msg = My.Resources.MainMenu_Total_Depth_must_be_greater_than_0
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                Grid.Focus()
                                Exit Sub
                            End If
                            WeirD(Sc).Value = HHVal(Grid.Text)
                            ' A circular weir must be half its diameter deep, compared at the
                            ' displayed precision. On a mismatch the half diameter is stored and
                            ' shown, and the run stops so it can be run again with the corrected
                            ' value.
                            If Not VB6.Format(WeirD(Sc).Value, UnitFormat) = VB6.Format(WeirL(Sc).Value * 0.5, UnitFormat) And WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Circular Then
                                Msg = My.Resources.MainMenu_Total_Depth_must_be_1_2_diameter_
                                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                WeirD(Sc).EngValue = CSng(WeirL(Sc).EngValue * 0.5) 'Just in case
                                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                                Grid.Focus()
                                Exit Sub
                            End If
                        Case 5
                            Select Case WeirType(Sc)
                                Case EnumWeirType.ExpressApp_Compound
                                    ' Row 5 depends on the type: compound length x in (0, L],
                                    ' trapezoidal side slope z in (0, 4], and proportional depth a
                                    ' in (0, total depth).
                                    If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) > WeirL(Sc).Value Then
                                        Msg = My.Resources.MainMenu_Length__x_must_be_greater_than_0_and_less_than & VB6.Format(WeirL(Sc).Value, UnitFormat)
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                                    Weirx(Sc).Value = HHVal(Grid.Text)
                                Case EnumWeirType.ExpressApp_Trapezoidal
                                    If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) > 4.0! Then
                                        Msg = My.Resources.MainMenu_Side_Slope__z_must_be_greater_than_0_and_equal_or_less_than_4
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                                    Weirz(Sc) = HHVal(Grid.Text)
                                Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                                    If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) >= WeirD(Sc).Value Then
                                        Msg = My.Resources.ExpressApp_Depth__a_must_be_greater_than_0_and_less_ & VB6.Format(WeirD(Sc).Value, UnitFormat)
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                                    Weira(Sc).Value = HHVal(Grid.Text)
                            End Select
                        Case 6
                            ' Row 6 is read only for compound weirs, where a must lie in (0, total
                            ' depth).
                            If WeirType(Sc) = EnumWeirType.ExpressApp_Compound Then
                                If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) >= WeirD(Sc).Value Then
                                    Msg = My.Resources.ExpressApp_Depth__a_must_be_greater_than_0_and_less_ & VB6.Format(WeirD(Sc).Value, UnitFormat)
                                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                    Grid.Focus()
                                    Exit Sub
                                End If
                                Weira(Sc).Value = HHVal(Grid.Text)
                            End If
                        Case 7
                            WeirCoeff(Sc) = HHVal(Grid.Text)
                            ' A blank or non-positive coefficient is computed by GetWeirCoeff
                            ' after rows 2 to 6 have been stored.
                            If (WeirCoeff(Sc) <= 0.0!) Then
                                WeirCoeff(Sc) = GetWeirCoeff()
                            End If
                        Case 8
                            'Calculation method
                            WeirMethod(Sc) = CType(EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirMethod), Grid.Text, True), ExpressEnums.EnumWeirMethod)
                        Case 9
                            Select Case WeirMethod(Sc)
                                Case ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth
                                    ' Fewer than 1 increment becomes 10 and more than 50 becomes
                                    ' 50.
                                    If HHVal(Grid.Text) < 1.0! Then
                                        WeirQINCR(Sc) = 10
                                    Else
                                        WeirQINCR(Sc) = CShort(HHVal(Grid.Text))
                                    End If
                                    If WeirQINCR(Sc) > 50 Then WeirQINCR(Sc) = 50
                                    WeirNPoints = WeirQINCR(Sc)
                                Case EnumWeirMethod.ExpressApp_Known_Q
                                    If HHVal(Grid.Text) <= 0.0! Then
                                        Msg = My.Resources.MainMenu_Invalid_Known_Q
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                                    WeirQMax(Sc).Value = HHVal(Grid.Text)
                                    WeirNPoints = 1
                                Case EnumWeirMethod.ExpressApp_Known_Depth
                                    WeirNPoints = 1
                                    WeirKnownD(Sc).Value = HHVal(Grid.Text)
                                    ' An out-of-range known depth is reset to the total depth and
                                    ' written back to the cell before the run stops.
                                    If WeirKnownD(Sc).EngValue > WeirD(Sc).EngValue Or WeirKnownD(Sc).EngValue <= 0.0! Then
                                        Msg = My.Resources.MainMenu_Invalid_Known_Depth
                                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                                        WeirKnownD(Sc).EngValue = WeirD(Sc).EngValue
                                        Grid.Text = VB6.Format(WeirKnownD(Sc).Value, UnitFormat)
                                        Grid.Focus()
                                        Exit Sub
                                    End If
                            End Select
                    End Select
                Next I
                SaveVariables(Task, WEIR_RADIO)
                ' Slot 0 of each array receives ComputeWeir's output, which is copied into the
                ' slots from 1 on, as in the channel branch.
                ReDim WeirQ(WeirNPoints)
                ReDim WeirDepth(WeirNPoints)
                ReDim WeirTopWid(WeirNPoints)
                ReDim WeirArea(WeirNPoints)
                ReDim WeirVel(WeirNPoints)
                ReDim WeirEGL(WeirNPoints)
                ErrorCalcStop = False 'Notification MsgBox flag
                WeirCurrentCalc(Sc) = False 'Set for the start.
                Select Case WeirMethod(Sc)
                    Case ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth
                        ProgressBar.Minimum = 0
                        ProgressBar.Maximum = CInt(WeirD(Sc).EngValue + 0.01)
                        ' A depth sweep like the channel one: WeirD is split into WeirQINCR steps,
                        ' so a depth of 2 with 10 steps gives 0.2 up to 2.0.
                        Dcrit = CSng(WeirD(Sc).EngValue / WeirQINCR(Sc))
                        K = 0
                        For Xif = Dcrit To CSng(WeirD(Sc).EngValue + 0.001) Step Dcrit
                            ProgressBar.Value = CInt(Xif)
                            If Xif > 0.0! Then
                                ComputeWeir(Xif)
                                If Not ErrorCalcStop Then
                                    WeirCurrentCalc(Sc) = True
                                    K = CShort(K + 1)
                                    WeirQ(K).EngValue = WeirQ(0).EngValue
                                    WeirDepth(K).EngValue = WeirDepth(0).EngValue
                                    WeirTopWid(K).EngValue = WeirTopWid(0).EngValue
                                    WeirArea(K).EngValue = WeirArea(0).EngValue
                                    WeirVel(K).EngValue = WeirVel(0).EngValue
                                    WeirEGL(K).EngValue = WeirEGL(0).EngValue
                                Else
                                    ErrorCalcStop = False 'Just in case to notice the next inputs
                                    K = CShort(K + 1)
                                    WeirCurrentCalc(Sc) = True
                                    WeirNPoints = K
                                    Exit For 'Should the program exit the worst cases
                                End If
                            End If
                        Next Xif 'Use Xif as a 'depth'.
                    ' Known flow: the flow goes into WeirQ(0) and a depth of 0 is passed.
                    Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Q 'Alternative1, known Q
                        ProgressBar.Minimum = 0
                        ProgressBar.Maximum = CInt(WeirNPoints)
                        WeirQ(0).EngValue = WeirQMax(Sc).EngValue
                        Xif = 0.0! 'Just in case 'Xif' is out of step
                        K = 1
                        ComputeWeir(Xif)
                        If Not ErrorCalcStop Then
                            WeirCurrentCalc(Sc) = True
                            WeirQ(K).EngValue = WeirQ(0).EngValue
                            WeirDepth(K).EngValue = WeirDepth(0).EngValue
                            WeirTopWid(K).EngValue = WeirTopWid(0).EngValue
                            WeirArea(K).EngValue = WeirArea(0).EngValue
                            WeirVel(K).EngValue = WeirVel(0).EngValue
                            WeirEGL(K).EngValue = WeirEGL(0).EngValue
                        Else
                            ErrorCalcStop = False
                            WeirCurrentCalc(Sc) = False
                        End If
                    Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Depth 'Alternative2, known Depth
                        ProgressBar.Minimum = 0
                        ProgressBar.Maximum = CInt(WeirNPoints)
                        ' Known depth: WeirQ(0) is cleared and the known depth is passed.
                        WeirQ(0).EngValue = 0.0!
                        Xif = CSng(WeirKnownD(Sc).EngValue)
                        K = 1
                        ComputeWeir(Xif)
                        If Not ErrorCalcStop Then
                            WeirCurrentCalc(Sc) = True
                            WeirQ(K).EngValue = WeirQ(0).EngValue
                            WeirDepth(K).EngValue = WeirDepth(0).EngValue
                            WeirTopWid(K).EngValue = WeirTopWid(0).EngValue
                            WeirArea(K).EngValue = WeirArea(0).EngValue
                            WeirVel(K).EngValue = WeirVel(0).EngValue
                            WeirEGL(K).EngValue = WeirEGL(0).EngValue
                        Else
                            ErrorCalcStop = False
                            WeirCurrentCalc(Sc) = False
                        End If
                End Select
                ProgressBar.Value = ProgressBar.Minimum
                ' Every method branch has already cleared ErrorCalcStop, so this keeps
                ' WeirCurrentCalc as the branch left it.
                If Not ErrorCalcStop And WeirCurrentCalc(Sc) Then
                    WeirCurrentCalc(Sc) = True
                Else
                    ErrorCalcStop = False
                    WeirCurrentCalc(Sc) = False
                End If
                ProgressBar.Minimum = 0
                ' The bar's range is set to the point count before WeirReport is called.
                ProgressBar.Maximum = WeirNPoints
                Activating = True
                WeirReport()
                ProgressBar.Value = ProgressBar.Minimum
                WeirGridSet()
                Cursor = Cursors.Default
                If WeirCurrentCalc(Sc) = True Then
                    DiagBut.Enabled = True
                    GridCR.Focus()
                    Application.DoEvents()
                    Tips.Text = String.Empty
                End If
                Activating = False
        End Select
        ' Set only when the handler runs to its end; every validation exit returns before this.
        RunButClicked = True
    End Sub

#End Region

End Class
