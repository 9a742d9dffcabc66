' Validates and stores each edit made in the value column of a parameter grid, where the meaning
' of each row depends on Task (inlet conduit, channel, grate inlet, hydrology or weir). For the
' edited row it reads the cell text through HHVal or StringToEnum, applies defaults, limits or
' derived values, stores the result in the matching (Sc) entry such as INVD(Sc), and rewrites the
' cell from the stored value so the grid shows what was actually kept. Some rows also refresh
' other rows by moving Grid.Row and writing Grid.Text, because Grid.Text always refers to the
' grid's current Row and Col. Quantities that expose Value and EngValue take typed input through
' Value, while zeros, defaults and derived figures are written to EngValue. After the channel,
' grate inlet, hydrology and weir sections, SaveVariables runs with the section number and the
' radio index for the current type.
Imports VB = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
	Inherits System.Windows.Forms.UserControl
	''' <summary>
	''' Runs after the C1FlexGrid commits a cell edit; eventArgs.Row picks which parameter was
	''' changed and eventArgs.Col tells whether it was the editable value column.
	''' </summary>
	Private Sub Grid_AfterEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.AfterEdit

        ' The flag is set before the column check, so an edit in any column marks the data as
        ' needing to be saved, even when nothing below runs.
        INeedSaved = True

        ' Only column 2 holds values; column 1 holds labels, which this handler rewrites itself
        ' for the method rows.
        If eventArgs.Col <> 2 Then Exit Sub
        ' The grid's current cell is pointed at the edited cell so every Grid.Text read below
        ' returns the newly entered text.
        Grid.Col = eventArgs.Col
        Grid.Row = eventArgs.Row
        Dim AryStr() As String

        Select Case Task
            Case 1	'******************** Inlet Conduit *********************
                Select Case eventArgs.Row
                    Case 1
                        ' A zero or negative entry clears the stored value through EngValue; the
                        ' cell is then rewritten from Value, so it shows the zero rather than what
                        ' was typed.
                        If HHVal(Grid.Text) <= 0.0! Then
                            INVD(Sc).EngValue = 0.0!
                        Else
                            INVD(Sc).Value = CSng(HHVal(Grid.Text))
                        End If
                        Grid.Text = VB.Format(INVD(Sc).Value, UnitFormat)
                    Case 2
                        ' Unlike row 1, zero is accepted here; only a negative entry is replaced
                        ' by 0.
                        If HHVal(Grid.Text) < 0.0! Then
                            RLC(Sc).EngValue = 0.0!
                        Else
                            RLC(Sc).Value = CSng(HHVal(Grid.Text))
                        End If
                        Grid.Text = VB.Format(RLC(Sc).Value, UnitFormat)
                    Case 3
                        ' Rows 3 and 4 are two views of the same slope. A zero or negative slope
                        ' clears both the slope and the upstream value, and both cells show the
                        ' Design label instead of a number.
                        If HHVal(Grid.Text) <= 0.0! Then
                            SLINV(Sc) = 0.0!
                            INVU(Sc).EngValue = 0.0!
                            Grid.Text = My.Resources.MainMenu_Design
                            Grid.Row = 4
                            Grid.Text = My.Resources.MainMenu_Design
                        Else
                            ' The slope is typed as a percentage and kept as a fraction. Example:
                            ' typing 2 stores 0.02; with INVD at 100 and RLC at 50 in EngValue
                            ' terms, INVU becomes 100 + 50 × 0.02 = 101, and row 4 is refreshed to
                            ' show it.
                            SLINV(Sc) = HHVal(Grid.Text) / 100

                            Grid.Text = VB.Format(CSng(SLINV(Sc) * 100), UnitFormat)
                            INVU(Sc).EngValue = CSng(INVD(Sc).EngValue + RLC(Sc).EngValue * SLINV(Sc))
                            ' The current row is left on 4 after the upstream cell is refreshed.
                            Grid.Row = 4
                            Grid.Text = VB.Format(INVU(Sc).Value, UnitFormat)
                        End If
                    Case 4
                        ' Entering zero or less for the upstream value clears both it and the
                        ' slope and puts the Design label in rows 3 and 4, the same result as
                        ' clearing row 3.
                        If HHVal(Grid.Text) <= 0.0! Then
                            INVU(Sc).EngValue = 0.0!
                            SLINV(Sc) = 0.0!
                            Grid.Text = My.Resources.MainMenu_Design
                            Grid.Row = 3
                            Grid.Text = My.Resources.MainMenu_Design
                            Grid.Row = 4
                        Else
                            ' The slope is derived back from the typed upstream value. Example:
                            ' INVU 101, INVD 100 and RLC 50 give (101 − 100) / 50 = 0.02, shown in
                            ' row 3 as 2.
                            INVU(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(INVU(Sc).Value, UnitFormat)
                            ' A zero RLC would make the division fail, so the slope is set to 0 in
                            ' that case.
                            If RLC(Sc).EngValue <> 0.0! Then
                                SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
                            Else
                                SLINV(Sc) = 0.0!
                            End If
                            ' Row 3 is refreshed, and then the current row is moved back to 4, the
                            ' row that was edited.
                            Grid.Row = 3
                            Grid.Text = VB.Format(CSng(SLINV(Sc) * 100), UnitFormat)
                            Grid.Row = 4
                        End If
                    Case 5
                        If HHVal(Grid.Text) <= 0.0! Then
                            PRISE(Sc).EngValue = 0.0!
                            Grid.Text = My.Resources.MainMenu_Design
                        Else
                            ' Here the conversion is done explicitly: the typed number is divided
                            ' by InchPerFt × LengthIn2MM.Factor to get EngValue, and the cell
                            ' shows EngValue multiplied by the same product. With a product k,
                            ' typing 24 stores 24/k and displays 24 again.
                            PRISE(Sc).EngValue = CSng(HHVal(Grid.Text)) / (InchPerFt * LengthIn2MM.Factor)
                            Grid.Text = VB.Format(CSng(PRISE(Sc).EngValue * InchPerFt * LengthIn2MM.Factor), UnitFormat)
                        End If
                    Case 6
                        ' The type name in the cell is turned into an EnumLType; a NONE result is
                        ' replaced by ExpressApp_Cir.
                        LType(Sc) = StringToEnum(GetType(EnumLType), Grid.Text, True)
                        If LType(Sc) = EnumLType.NONE Then LType(Sc) = EnumLType.ExpressApp_Cir
                    Case 7
                        ' Uses the same explicit conversion as row 5. A span of zero or less, or
                        ' any circular shape, takes the rise value. An arch always gets twice the
                        ' rise. The arch check comes last, so it overrides the typed span.
                        PSPAN(Sc).EngValue = CSng(HHVal(Grid.Text)) / (InchPerFt * LengthIn2MM.Factor)
                        If HHVal(Grid.Text) <= 0.0! Or LType(Sc) = EnumLType.ExpressApp_Cir Then _
                        PSPAN(Sc).EngValue = PRISE(Sc).EngValue
                        If LType(Sc) = EnumLType.ExpressApp_Arch Then _
                        PSPAN(Sc).EngValue = 2 * PRISE(Sc).EngValue
                        Grid.Text = VB.Format(PSPAN(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
                    Case 8
                        ' A zero or negative count is replaced by "1" in the cell before it is
                        ' read. CShort then rounds any fraction to the nearest whole number, with
                        ' halves going to even (2.5 becomes 2).
                        If HHVal(Grid.Text) <= 0.0! Then _
                        Grid.Text = "1"
                        NB(Sc) = CShort(HHVal(Grid.Text))
                    Case 9
                        ' Values outside the range (0, 0.1] are replaced by 0.013 in the cell. The
                        ' cell is then read back and shown with three decimals.
                        If HHVal(Grid.Text) <= 0.0! Or HHVal(Grid.Text) > 0.1 Then _
                        Grid.Text = (0.013).ToString
                        NVC(Sc) = (HHVal(Grid.Text))
                        Grid.Text = VB.Format(NVC(Sc), "0.000")
                    Case 10
                        ' Whatever the cell holds is passed to StringToEnum; no range or default
                        ' check follows.
                        INLEDGE(Sc) = StringToEnum(GetType(EnumINLEDGE), Grid.Text, True)
                    Case 11
                        ' Rows 11 to 14 share one pattern: a negative value becomes zero through
                        ' EngValue, otherwise the typed value is stored through Value, and the
                        ' cell is rewritten from Value.
                        If HHVal(Grid.Text) < 0.0! Then
                            TOPELEV(Sc).EngValue = 0.0!
                        Else
                            TOPELEV(Sc).Value = CSng(HHVal(Grid.Text))
                        End If
                        Grid.Text = VB.Format(TOPELEV(Sc).Value, UnitFormat)
                    Case 12
                        If HHVal(Grid.Text) < 0.0! Then
                            TOPWIDTH(Sc).EngValue = 0.0!
                        Else
                            TOPWIDTH(Sc).Value = CSng(HHVal(Grid.Text))
                        End If
                        Grid.Text = VB.Format(TOPWIDTH(Sc).Value, UnitFormat)
                    Case 13
                        If HHVal(Grid.Text) < 0.0! Then
                            CRESTWIDTH(Sc).EngValue = 0.0!
                        Else
                            CRESTWIDTH(Sc).Value = CSng(HHVal(Grid.Text))
                        End If
                        Grid.Text = VB.Format(CRESTWIDTH(Sc).Value, UnitFormat)
					Case 14
						If HHVal(Grid.Text) < 0.0! Then
							QMIN(Sc).EngValue = 0.0!
						Else
							QMIN(Sc).Value = CSng(HHVal(Grid.Text))
						End If
						Grid.Text = VB.Format(QMIN(Sc).Value, UnitFormat)
					Case 15
						' A maximum at or below the current minimum is replaced by the minimum.
						' The increment in row 16 is then zeroed, since a single flow needs no
						' stepping, and the current row stays on 16.
						If HHVal(Grid.Text) <= HHVal(QMIN(Sc).Value) Then
							QMax(Sc).EngValue = QMIN(Sc).EngValue
							Grid.Text = VB.Format(QMax(Sc).Value, UnitFormat)
							Grid.Row = 16
							QINCR(Sc).EngValue = 0.0!
							Grid.Text = VB.Format(QINCR(Sc).Value, UnitFormat)
						Else
							QMax(Sc).Value = CSng(HHVal(Grid.Text))
							Grid.Text = VB.Format(QMax(Sc).Value, UnitFormat)
						End If
					Case 16
						' A zero or negative increment defaults to a tenth of the range. Example:
						' QMax 100 and QMIN 10 in EngValue terms give (100 − 10) × 0.1 = 9.
						If HHVal(Grid.Text) <= 0.0! Then
							QINCR(Sc).EngValue = CSng((QMax(Sc).EngValue - QMIN(Sc).EngValue) * 0.1)
						Else
							QINCR(Sc).Value = CSng(HHVal(Grid.Text))
						End If
						Grid.Text = VB.Format(QINCR(Sc).Value, UnitFormat)
					Case 17
						' The cell text is stored as it stands, with no parsing or reformatting.
						StartHG(Sc) = Grid.Text
				End Select

			Case 2	'******************* Channel Carrying ********************
				Select Case eventArgs.Row
					Case 2
						' Triangular and circular channels have no base width, so the cell is
						' forced to "0" before it is read. Gutters reuse this row for Sx(Sc),
						' shown with three decimals.
						If ChType(Sc) = EnumChType.ExpressApp_Triangular Or ChType(Sc) = EnumChType.ExpressApp_Circular Then Grid.Text = "0"
						If ChType(Sc) = EnumChType.ExpressApp_Gutter Then
							Sx(Sc) = CSng(HHVal(Grid.Text))
							Grid.Text = VB.Format(Sx(Sc), "0.000")
						Else
							BWidth(Sc).Value = CSng(HHVal(Grid.Text))
							Grid.Text = VB.Format(BWidth(Sc).Value, UnitFormat)
                        End If
                        ' In this single-line If, both statements after Then run only for
                        ' rectangular or circular channels. They mark row 3 as not needed and
                        ' leave the current row on 3.
                        If ChType(Sc) = EnumChType.ExpressApp_Rectangular Or ChType(Sc) = EnumChType.ExpressApp_Circular Then _
                        Grid.Row = 3 : Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                    Case 3
                        ' Rectangular and circular channels have no side slope, so the cell is
                        ' forced to "0". SideSlopeR starts at zero for every type and is set again
                        ' only in the sloped branch below.
                        If ChType(Sc) = EnumChType.ExpressApp_Rectangular Or ChType(Sc) = EnumChType.ExpressApp_Circular Then _
                        Grid.Text = "0"
                        SideSlopeL(Sc) = CSng(HHVal(Grid.Text))
                        SideSlopeR(Sc) = 0.0!
                        If ChType(Sc) = EnumChType.ExpressApp_Triangular Or ChType(Sc) = EnumChType.ExpressApp_Trapezoidal Then
                            ' Triangular and trapezoidal channels accept "left;right". Example:
                            ' "2;3" stores 2 and 3 and shows "2.0; 3.0". A single number such as
                            ' "2.5" sets only the left slope and shows "2.5; 0.0".
                            AryStr = Grid.Text.Split(";"c)
                            If AryStr.Length = 1 Then
                                SideSlopeL(Sc) = CSng(HHVal(AryStr(0)))
                            ElseIf AryStr.Length >= 2 Then
                                SideSlopeL(Sc) = CSng(HHVal(AryStr(0)))
                                SideSlopeR(Sc) = CSng(HHVal(AryStr(1)))
                            End If
                            Grid.Text = String.Format("{0}; {1}", VB.Format(SideSlopeL(Sc), "0.0#"), VB.Format(SideSlopeR(Sc), "0.0#"))
                        ElseIf ChType(Sc) = EnumChType.ExpressApp_Gutter Then

                            ' Gutters reuse row 3 for Sw(Sc) instead of a side slope.
                            Sw(Sc) = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(Sw(Sc), "0.000")
                        Else
                            Grid.Text = VB.Format(SideSlopeL(Sc), "0.0#")
                        End If
                    Case 4
                        DepthDia(Sc).Value = CSng(HHVal(Grid.Text))
                        Grid.Text = VB.Format(DepthDia(Sc).Value, UnitFormat)
                        ' For gutters the depth/diameter entry also serves as the gutter width,
                        ' copied through EngValue.
                        If ChType(Sc) = EnumChType.ExpressApp_Gutter Then _
                        GutterWidth(Sc).EngValue = DepthDia(Sc).EngValue
                    Case 5
                        ChInvEl(Sc).Value = CSng(HHVal(Grid.Text))
                        Grid.Text = VB.Format(ChInvEl(Sc).Value, UnitFormat)
                    Case 6
                        ChSLINV(Sc) = CSng(HHVal(Grid.Text))
                        Grid.Text = VB.Format(ChSLINV(Sc), UnitFormat)
                    Case 7
                        ChNVC(Sc) = CSng(HHVal(Grid.Text))
                        Grid.Text = VB.Format(ChNVC(Sc), "0.000")
                    Case 8
                        ' Picking a method rewrites the label in column 1 and the value in column
                        ' 2 of row 9. The ComboList there is cleared so the label cell no longer
                        ' offers a drop-down.
                        ChMethod(Sc) = StringToEnum(GetType(EnumChMethod), Grid.Text, True)
                        Grid.Col = 1
                        Grid.Row = 9
                        Grid.ComboList = String.Empty
                        Select Case ChMethod(Sc)
                            Case EnumChMethod.ExpressApp_Q_vs_Depth
                                Grid.Text = My.Resources.MainMenu_Increments___
                                Grid.Col = 2
                                ' After Grid.Col is set to 2, Grid.Text reads the existing row 9
                                ' value. The increment count defaults to 10 and is cut to a whole
                                ' number capped at 50. Example: 72.6 becomes 72 and then 50, and 0
                                ' becomes 10.
                                If HHVal(Grid.Text) <= 0.0! Then
                                    ChQINCR(Sc) = 10
                                Else : ChQINCR(Sc) = CSng(Int(HHVal(Grid.Text)))
                                End If
                                If ChQINCR(Sc) > 50 Then ChQINCR(Sc) = 50
                                Grid.Text = VB.Format(ChQINCR(Sc), "0")
                            Case EnumChMethod.ExpressApp_Known_Depth
                                Grid.Text = String.Format(My.Resources.MainMenu_Depth__0____, UnitFeet)
                            Case EnumChMethod.ExpressApp_Known_Q
                                Grid.Text = String.Format(My.Resources.MainMenu_Q__0____, UnitQ)
                            ' For any other method, row 9 keeps its old label.
                            Case Else
                        End Select
                    Case 9
                        ' How row 9 is read depends on the method stored for row 8, so row 8 has
                        ' to be set first.
                        Select Case ChMethod(Sc)
                            Case EnumChMethod.ExpressApp_Q_vs_Depth
                                If HHVal(Grid.Text) <= 0.0! Then
                                    ChQINCR(Sc) = 10
                                Else : ChQINCR(Sc) = CSng(Int(HHVal(Grid.Text)))
                                End If
                                If ChQINCR(Sc) > 50 Then ChQINCR(Sc) = 50
                                Grid.Text = VB.Format(ChQINCR(Sc), "0")
                            ' A known flow is stored as both minimum and maximum, which makes the
                            ' flow range a single value.
                            Case EnumChMethod.ExpressApp_Known_Q
                                ChQMIN(Sc).Value = CSng(HHVal(Grid.Text))
                                ChQMax(Sc).Value = ChQMIN(Sc).Value
                            ' Any other method, known depth included, stores the entry as the
                            ' known depth.
                            Case Else
                                ChKnownD(Sc).Value = CSng(HHVal(Grid.Text))
                        End Select
                End Select
				' This runs after every channel row edit, including rows that no case handles.
				SaveVariables(2, GetRadioIndex(2, ChType(Sc)))

			Case 3	'******************* Grate Inlet *********************
				Select Case eventArgs.Row
					Case 2
						' In the check below, the comparison INLSAG(Sc) = ExpressApp_Sag is
						' evaluated first and then compared with False, so the test is true for a
						' drop curb inlet that is not in a sag.
						INLSAG(Sc) = StringToEnum(GetType(EnumINLSAG), Grid.Text, True)
                        If (InlType(Sc) = EnumInlType.ExpressApp_Drop_Curb) And (INLSAG(Sc) = EnumINLSAG.ExpressApp_Sag = False) Then
                            ' A drop curb on grade is forced to sag, an error box is shown, and
                            ' the handler exits. This skips the row refreshes below and the
                            ' SaveVariables call at the end of the section.
                            INLSAG(Sc) = EnumINLSAG.ExpressApp_Sag
                            Msg = My.Resources.MainMenu_Drop_Curb_inlets_are_for_Sag_only
                            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                            Grid.Row = 2
                            Grid.Text = My.Resources.ExpressApp_Sag
                            Grid.Focus()
                            Exit Sub
                        ElseIf INLSAG(Sc) = EnumINLSAG.ExpressApp_Sag Then
                            ' In a sag, grated types show their grate area in row 5, while the
                            ' on-grade inputs in rows 12 and 13 are marked as not needed. The
                            ' current row goes back to 2.
                            Grid.Row = 5
                            If InlType(Sc) = EnumInlType.ExpressApp_Grate _
                            Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate _
                            Or InlType(Sc) = EnumInlType.ExpressApp_Combination Then
                                Grid.Text = VB.Format(GAREA(Sc).Value, UnitFormat)
                            Else
                                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            End If
                            Grid.Row = 12
                            Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            Grid.Row = 13
                            Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            Grid.Row = 2
                        Else
                            ' On grade, row 5 is not needed. The value in row 12 is read again as
                            ' a percentage and stored as a fraction (2 becomes 0.02). Row 13 shows
                            ' GUTTERNV, or DGutterNv when GUTTERNV is not positive, but GUTTERNV
                            ' itself is not changed here.
                            Grid.Row = 5
                            Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            Grid.Row = 12
                            INGS(Sc) = CSng(HHVal(Grid.Text)) / 100.0!
                            Grid.Text = VB.Format(INGS(Sc) * 100.0!, UnitFormat)
                            Grid.Row = 13
                            Grid.Text = VB.Format(GUTTERNV(Sc), "0.000")
                            If GUTTERNV(Sc) <= 0.0! Then _
                            Grid.Text = VB.Format(DGutterNv, "0.000")
                            Grid.Row = 2
                        End If
                        ' Grate-only inlets have no curb length or throat height, so rows 3 and 4
                        ' are marked. On grade the current row ends on 5, in a sag on 4.
                        If InlType(Sc) = EnumInlType.ExpressApp_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate Then
                            Grid.Row = 3
                            Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            Grid.Row = 4
                            Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            If INLSAG(Sc) <> EnumINLSAG.ExpressApp_Sag Then Grid.Row = 5
                        End If
                    Case 3
                        ' For curb types, an entry of exactly 0 shows the Design label and leaves
                        ' INL unchanged. A negative or any other entry is stored as typed.
                        If ((InlType(Sc) = EnumInlType.ExpressApp_Curb) Or (InlType(Sc) = EnumInlType.ExpressApp_Drop_Curb) Or _
                        (InlType(Sc) = EnumInlType.ExpressApp_Combination)) And HHVal(Grid.Text) = 0.0! Then
                            Grid.Text = My.Resources.MainMenu_Design
                        Else
                            INL(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(INL(Sc).Value, UnitFormat)
                        End If
                    Case 4
                        If HHVal(Grid.Text) <= 0.0! Then
                            ' Rows 4, 6, 10 and 11 share a pattern: zero or less takes a
                            ' D-prefixed default through EngValue, and the cell is rewritten from
                            ' Value in both branches.
                            INTH(Sc).EngValue = DThroatHt
                            Grid.Text = VB.Format(INTH(Sc).Value, UnitFormat)
                        Else
                            INTH(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(INTH(Sc).Value, UnitFormat)
                        End If
                    Case 5
                        ' A grate area of zero or less is shown as Design only for grated inlets
                        ' in a sag. Otherwise the typed value is stored, even when it is not
                        ' positive.
                        If INLSAG(Sc) = EnumINLSAG.ExpressApp_Sag And (InlType(Sc) = EnumInlType.ExpressApp_Grate _
                        Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Combination) _
                        And HHVal(Grid.Text) <= 0.0! Then
                            Grid.Text = My.Resources.MainMenu_Design
                        Else
                            GAREA(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(GAREA(Sc).Value, UnitFormat)
                        End If
                    Case 6
                        If HHVal(Grid.Text) <= 0.0! Then
                            GTW(Sc).EngValue = DGrateWidth
                            Grid.Text = VB.Format(GTW(Sc).Value, UnitFormat)
                        Else
                            GTW(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(GTW(Sc).Value, UnitFormat)
                        End If
                    Case 7
                        ' For grated and slotted types, an entry of exactly 0 shows Design and
                        ' leaves GTL unchanged.
                        If (InlType(Sc) = EnumInlType.ExpressApp_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate _
                        Or InlType(Sc) = EnumInlType.ExpressApp_Combination Or InlType(Sc) = EnumInlType.ExpressApp_Slotted) And HHVal(Grid.Text) = 0.0! Then
                            Grid.Text = My.Resources.MainMenu_Design
                        Else
                            GTL(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(GTL(Sc).Value, UnitFormat)
                        End If
                    Case 8
                        If HHVal(Grid.Text) <= 0.0! Then
                            ' Zero or less takes the default DSw. The value is shown with three
                            ' decimals in both branches.
                            INSW(Sc) = DSw
                            Grid.Text = VB.Format(INSW(Sc), "0.000")
                        Else
                            INSW(Sc) = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(INSW(Sc), "0.000")
                        End If
                        ' Drop inlets use one cross slope for both rows, so row 9 is set to match
                        ' row 8. DSx is replaced by DSw as well, which changes the default that
                        ' row 9 falls back to. The current row then returns to 8.
                        If InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Curb Then
                            Grid.Row = 9
                            DSx = DSw : INSX(Sc) = INSW(Sc) : Grid.Text = VB.Format(INSX(Sc), "0.000") : Grid.Row = 8
                        End If
                    Case 9
                        If HHVal(Grid.Text) <= 0.0! Then
                            INSX(Sc) = DSx
                            Grid.Text = VB.Format(INSX(Sc), "0.000")
                        Else
                            INSX(Sc) = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(INSX(Sc), "0.000")
                        End If
                        ' This mirrors row 8: row 8 and the DSw default are set from this row, and
                        ' the current row returns to 9.
                        If InlType(Sc) = EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = EnumInlType.ExpressApp_Drop_Curb Then
                            Grid.Row = 8
                            DSw = DSx : INSW(Sc) = INSX(Sc) : Grid.Text = VB.Format(INSW(Sc), "0.000") : Grid.Row = 9
                        End If
                    Case 10
                        If HHVal(Grid.Text) <= 0.0! Then
                            DEPINL(Sc).EngValue = DDepression
                            Grid.Text = VB.Format(DEPINL(Sc).Value, UnitFormat)
                        Else
                            DEPINL(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(DEPINL(Sc).Value, UnitFormat)
                        End If
                    Case 11
                        If HHVal(Grid.Text) <= 0.0! Then
                            INGW(Sc).EngValue = DGutterWidth
                            Grid.Text = VB.Format(INGW(Sc).Value, UnitFormat)
                        Else
                            INGW(Sc).Value = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(INGW(Sc).Value, UnitFormat)
                        End If
                    Case 12
                        ' The slope is typed as a percentage and kept as a fraction. Zero or less
                        ' is stored as 0.
                        If HHVal(Grid.Text) <= 0.0! Then
                            INGS(Sc) = 0.0!
                            Grid.Text = VB.Format(INGS(Sc) * 100.0!, UnitFormat)
                        Else
                            INGS(Sc) = CSng(HHVal(Grid.Text)) / 100.0!
                            Grid.Text = VB.Format(INGS(Sc) * 100.0!, UnitFormat)
                        End If
                    Case 13
                        If HHVal(Grid.Text) <= 0.0! Then
                            ' Zero or less stores and shows DGutterNv.
                            GUTTERNV(Sc) = DGutterNv
                            Grid.Text = VB.Format(DGutterNv, "0.000")
                        Else
                            GUTTERNV(Sc) = CSng(HHVal(Grid.Text))
                            Grid.Text = VB.Format(GUTTERNV(Sc), "0.000")
                        End If
                    Case 14
                        ' As on the channel and weir pages, the method choice rewrites the label
                        ' and value of row 15 and clears its drop-down.
                        InlMethod(Sc) = StringToEnum(GetType(EnumInlMethod), Grid.Text, True)
                        Grid.Col = 1
                        Grid.Row = 15
                        Grid.ComboList = String.Empty
                        Select Case InlMethod(Sc)
                            Case EnumInlMethod.ExpressApp_Q_vs_Depth
                                Grid.Text = String.Format(My.Resources.MainMenu_Max_Depth__0____, UnitIn)
                                Grid.Col = 2
                                ' For flow against depth, the maximum depth defaults to 6 when
                                ' empty or not positive. It is written into the cell first, so the
                                ' cell and InlMaxD agree.
                                If HHVal(Grid.Text) <= 0.0! Then
                                    Grid.Text = CStr(6)
                                End If
                                InlMaxD(Sc).Value = CSng(HHVal(Grid.Text))
                            Case EnumInlMethod.ExpressApp_Known_Q
                                Grid.Text = String.Format(My.Resources.MainMenu_Q__0____, UnitQ)
                                Grid.Col = 2
                                ' For a known flow, an empty or non-positive cell shows the
                                ' current InlQMIN. InlQMax is then copied from InlQMIN, not from
                                ' the cell.
                                If HHVal(Grid.Text) <= 0.0! Then
                                    Grid.Text = VB.Format(InlQMIN(Sc).Value, UnitFormat)
                                End If
                                InlQMax(Sc).Value = InlQMIN(Sc).Value
                        End Select
                    Case 15
                        Select Case InlMethod(Sc)
                            Case EnumInlMethod.ExpressApp_Q_vs_Depth
                                If HHVal(Grid.Text) <= 0.0! Then
                                    Grid.Text = CStr(6)
                                End If
                                InlMaxD(Sc).Value = CSng(HHVal(Grid.Text))
                            Case Else
                                ' Zero or less only restores the display of the existing InlQMIN.
                                ' A positive entry sets both the minimum and the maximum, giving a
                                ' single flow.
                                If HHVal(Grid.Text) <= 0.0! Then
                                    Grid.Text = VB.Format(InlQMIN(Sc).Value, UnitFormat)
                                Else
                                    InlQMIN(Sc).Value = CSng(HHVal(Grid.Text))
                                    InlQMax(Sc).Value = InlQMIN(Sc).Value
                                End If
                        End Select
                End Select
                SaveVariables(3, GetRadioIndex(3, InlType(Sc)))

            Case 4	'******************* Hydrology *********************
                Select Case eventArgs.Row
                    Case 2
                        ' The area is stored through Value and shown with three decimals.
                        AR(Sc).Value = CSng(HHVal(Grid.Text))
                        Grid.Text = VB.Format(CSng(AR(Sc).Value), "0.000")
                    Case 3
                        ' The cell is formatted by type: UnitFormat for the rational methods,
                        ' whole numbers for the others. It is then read back, so the stored value
                        ' matches what is shown. Example: for a non-rational type, 72.6 is shown
                        ' as "73" and CN becomes 73.
                        CN(Sc) = CSng(HHVal(Grid.Text))
                        If HydType(Sc) = EnumHydType.ExpressApp_Rational Or HydType(Sc) = EnumHydType.ExpressApp_Mod_Rational _
                        Then Grid.Text = VB.Format(CN(Sc), UnitFormat) Else Grid.Text = VB.Format(CN(Sc), "0")
                        CN(Sc) = CSng(HHVal(Grid.Text))
                    Case 4
                        ' The cell text is turned into an EnumTcMethod with no default applied.
                        TcMethod(Sc) = StringToEnum(GetType(EnumTcMethod), Grid.Text, True)
                    Case 5
                        ' CShort rounds to the nearest whole number, with halves going to even,
                        ' and the cell shows that integer.
                        TC(Sc) = CShort(HHVal(Grid.Text))
                        Grid.Text = VB.Format(CShort(TC(Sc)), "0")
                    Case 6
                        ' The distribution is read only for the SCS type. For other types the cell
                        ' is marked as not needed and STDUR is cleared.
                        If HydType(Sc) = EnumHydType.ExpressApp_SCS Then DIST(Sc) = StringToEnum(GetType(EnumDIST), Grid.Text, True) Else Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                        If HydType(Sc) = EnumHydType.ExpressApp_SCS Then
                            ' Fixed distributions set their standard duration (6 or 24) as soon as
                            ' they are picked. A synthetic distribution keeps its current duration
                            ' until row 7 is edited.
                            Select Case DIST(Sc)
                                Case EnumDIST.ExpressApp_Synthetic
                                Case EnumDIST.ExpressApp_SCS_6_Hr
                                    STDUR(Sc) = 6.0!
                                Case EnumDIST.ExpressApp_Type_I, EnumDIST.ExpressApp_Type_IA, EnumDIST.ExpressApp_Type_II, EnumDIST.ExpressApp_Type_III
                                    STDUR(Sc) = 24.0!
                            End Select
                        Else
                            STDUR(Sc) = 0.0!
                        End If
                    Case 7
                        If HydType(Sc) = EnumHydType.ExpressApp_SCS Then
                            ' The synthetic duration comes from the cell with two decimals; the
                            ' fixed distributions override whatever was typed. The final read
                            ' stores the cell as displayed. A distribution outside these cases
                            ' leaves the cell as typed, and it is stored as it is.
                            Select Case DIST(Sc)
                                Case EnumDIST.ExpressApp_Synthetic
                                    STDUR(Sc) = CSng(HHVal(Grid.Text))
                                    Grid.Text = VB.Format(STDUR(Sc), "0.00")
                                Case EnumDIST.ExpressApp_SCS_6_Hr
                                    STDUR(Sc) = 6.0!
                                    Grid.Text = VB.Format(STDUR(Sc), "0")
                                Case EnumDIST.ExpressApp_Type_I, EnumDIST.ExpressApp_Type_IA, EnumDIST.ExpressApp_Type_II, EnumDIST.ExpressApp_Type_III
                                    STDUR(Sc) = 24.0!
                                    Grid.Text = VB.Format(STDUR(Sc), "0")
                            End Select
                            STDUR(Sc) = CSng(HHVal(Grid.Text))
                        Else
                            Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                        End If
                    Case 8
                        SHF(Sc) = CSng(HHVal(Grid.Text))
                        ' The cell shows whole numbers for SCS and two decimals otherwise. SHF
                        ' keeps the unrounded typed value.
                        If HydType(Sc) = EnumHydType.ExpressApp_SCS Then Grid.Text = VB.Format(SHF(Sc), "0") Else Grid.Text = VB.Format(CSng(SHF(Sc)), "0.00")
                    Case 9
                        ' CShort rounds to the nearest whole number, halves to even.
                        FI(Sc) = CShort(HHVal(Grid.Text))
                        Grid.Text = VB.Format(FI(Sc), "0")
                    Case 10
                        QTarget(Sc).Value = CSng(HHVal(Grid.Text))
                        Grid.Text = VB.Format(QTarget(Sc).Value, UnitFormat)
                End Select

                SaveVariables(4, GetRadioIndex(4, HydType(Sc)))

            Case 5	'******************* Weir ***************************
                Select Case eventArgs.Row
                    Case 2
                        ' A new crest type changes the coefficient. GetWeirCoeff is called again,
                        ' row 7 is refreshed, and the current row returns to 2.
                        WeirCrest(Sc) = StringToEnum(GetType(EnumWeirCrest), Grid.Text, True)
                        WeirCoeff(Sc) = GetWeirCoeff()
                        Grid.Row = 7 : Grid.Text = VB.Format(WeirCoeff(Sc), UnitFormat) : Grid.Row = 2
                    Case 3
                        WeirL(Sc).Value = CSng(HHVal(Grid.Text))
                        ' For a circular weir, the value in row 4 is always half of this entry.
                        ' Example: 2 gives 1, shown in row 4 before the current row returns to 3.
                        If WeirType(Sc) = EnumWeirType.ExpressApp_Circular Then
                            WeirD(Sc).EngValue = CSng(WeirL(Sc).EngValue * 0.5) : Grid.Row = 4 : Grid.Text = VB.Format(WeirD(Sc).Value, UnitFormat) : Grid.Row = 3
                        End If
                        ' For a V-notch, the typed number is also written straight to EngValue,
                        ' replacing what Value set above. The coefficient in row 7 is then
                        ' recalculated, since it depends on this entry.
                        If WeirType(Sc) = EnumWeirType.ExpressApp_V_Notch Then WeirL(Sc).EngValue = CSng(HHVal(Grid.Text)) : WeirCoeff(Sc) = GetWeirCoeff() : Grid.Row = 7 : Grid.Text = VB.Format(WeirCoeff(Sc), UnitFormat) : Grid.Row = 3
                    Case 4
                        ' For a circular weir, row 4 is derived from row 3, so edits here are
                        ' ignored and the cell is left as typed.
                        If WeirType(Sc) <> EnumWeirType.ExpressApp_Circular Then WeirD(Sc).Value = CSng(HHVal(Grid.Text)) : Grid.Text = VB.Format(WeirD(Sc).Value, UnitFormat)
                    Case 5
                        ' Row 5 means something different for each weir type: Weirx for compound,
                        ' Weirz for trapezoidal, Weira for proportional. Circular and V-notch
                        ' weirs use none of these.
                        If Not WeirType(Sc) = EnumWeirType.ExpressApp_Circular And Not WeirType(Sc) = EnumWeirType.ExpressApp_V_Notch Then
                            If WeirType(Sc) = EnumWeirType.ExpressApp_Compound Then
                                Weirx(Sc).Value = CSng(HHVal(Grid.Text))
                                Grid.Text = VB.Format(Weirx(Sc).Value, UnitFormat)
                            End If
                            If WeirType(Sc) = EnumWeirType.ExpressApp_Trapezoidal Then
                                Weirz(Sc) = CSng(HHVal(Grid.Text))
                                Grid.Text = VB.Format(Weirz(Sc), UnitFormat)
                            End If
                            If WeirType(Sc) = EnumWeirType.ExpressApp_Proportional Then
                                Weira(Sc).Value = CSng(HHVal(Grid.Text))
                                Grid.Text = VB.Format(Weira(Sc).Value, UnitFormat)
                            End If
                        End If
                    Case 6
                        If Not WeirType(Sc) = EnumWeirType.ExpressApp_Circular And Not WeirType(Sc) = EnumWeirType.ExpressApp_V_Notch Then
                            ' Only compound weirs use row 6, and it sets Weira there.
                            If WeirType(Sc) = EnumWeirType.ExpressApp_Compound Then
                                Weira(Sc).Value = CSng(HHVal(Grid.Text))
                                Grid.Text = VB.Format(Weira(Sc).Value, UnitFormat)
                            End If
                        End If
                    Case 7
                        ' Zero or less recalculates the coefficient. A positive entry stays in the
                        ' cell but is not copied into WeirCoeff here.
                        If HHVal(Grid.Text) <= 0.0! Then
                            WeirCoeff(Sc) = GetWeirCoeff()
                            Grid.Text = VB.Format(WeirCoeff(Sc), UnitFormat)
                        End If
                    Case 8
                        WeirMethod(Sc) = StringToEnum(GetType(EnumWeirMethod), Grid.Text, True)
                        Grid.Col = 1
                        Grid.Row = 9
                        Grid.ComboList = String.Empty
                        Select Case WeirMethod(Sc)
                            Case EnumWeirMethod.ExpressApp_Q_vs_Depth
                                Grid.Text = My.Resources.MainMenu_Increments___
                                Grid.Col = 2
                                ' Same increment rule as the channel page (default 10, whole
                                ' number, capped at 50), except the value is converted with
                                ' CShort.
                                If HHVal(Grid.Text) <= 0.0! Then
                                    WeirQINCR(Sc) = 10
                                Else : WeirQINCR(Sc) = CShort(Int(HHVal(Grid.Text)))
                                End If
                                If WeirQINCR(Sc) > 50 Then WeirQINCR(Sc) = 50
                                Grid.Text = VB.Format(WeirQINCR(Sc), "0")
                            Case EnumWeirMethod.ExpressApp_Known_Depth
                                Grid.Text = String.Format(My.Resources.MainMenu_Depth__0____, UnitFeet)
                            Case EnumWeirMethod.ExpressApp_Known_Q
                                Grid.Text = String.Format(My.Resources.MainMenu_Q__0____, UnitQ)
                            Case Else
                        End Select
                    Case 9
                        Select Case WeirMethod(Sc)
                            Case EnumWeirMethod.ExpressApp_Q_vs_Depth
                                If HHVal(Grid.Text) <= 0.0! Then
                                    WeirQINCR(Sc) = 10
                                Else : WeirQINCR(Sc) = CShort(Int(HHVal(Grid.Text)))
                                End If
                                If WeirQINCR(Sc) > 50 Then WeirQINCR(Sc) = 50
                                Grid.Text = VB.Format(WeirQINCR(Sc), "0")
                            Case EnumWeirMethod.ExpressApp_Known_Q
                                ' A known flow is stored in QPK and copied to WeirQMax in EngValue
                                ' terms.
                                QPK(Sc).Value = CSng(HHVal(Grid.Text))
                                WeirQMax(Sc).EngValue = QPK(Sc).EngValue
                            Case Else
                                WeirKnownD(Sc).Value = CSng(HHVal(Grid.Text))
                        End Select
                End Select
				SaveVariables(5, GetRadioIndex(5, WeirType(Sc)))
			' For any other Task, the only effect of an edit is the saved flag set at the top.
			Case Else
		End Select
	End Sub
End Class
