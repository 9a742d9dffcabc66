' Prints two worksheets onto MainMenu.Printer through the VB6 compatibility printer object: a
' short FAA formula sheet and a TR55 sheet with sheet flow, shallow concentrated flow and channel
' flow sections. Both subs read module-level arrays indexed by Sc and, for TR55, by segment column
' 1 to 3, and never write to them. Text is placed on an 80 by 105 user scale using fixed X
' columns. Write keeps the cursor on the current line and Print ends it, which is how a label and
' its values share one row. FAAPrint only shows stored values, while TR55PRINT recomputes each
' segment's travel time for display but prints the stored TC(Sc) as the final total.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility

Module PRINTTR55
    ' *******************PRINTS FAA Runoff formula Tc worksheet******************
    Public Sub FAAPrint()
        With MainMenu.Printer
            Dim I As Short
            Dim B As Short

            .FontName = "Arial"
            ' Every CurrentX and CurrentY below is in these user units: the left margin is at 5
            ' and the title rule ends at 75, inside the 80-unit width.
            .Scale(0, 0, 80, 105)
            .DrawStyle = VB6.DrawStyleConstants.vbSolid
            .DrawWidth = 6
            .FillStyle = VB6.FillStyleConstants.vbFSTransparent
            B = 1

            .FontSize = 18
            .FontBold = True
            .DrawStyle = VB6.DrawStyleConstants.vbSolid
            .DrawWidth = 6
            .FillStyle = VB6.FillStyleConstants.vbFSTransparent
            .Line(5, 7, 75, 7, -1, False, False)

            .DrawWidth = 3
            .CurrentX = 5
            .CurrentY = 3
            .Write(My.Resources.PRINTTR5_FAA_Formula_Tc_Worksheet)
            .FontSize = 8
            .FontBold = False
            .CurrentX = 5
            .CurrentY = 7.5
            .Write(My.Resources.PRINTTR5_Tc___1_8_1_1___C__x_Flow_length_0_5___Watercourse_slope_0_333)
            Dim hydraflow As String
            hydraflow = My.Resources.PRINTTR5_Hydraflow_Express_by_Peldevo
            ' Right-aligns the credit text so it ends at x=75, under the end of the rule; for
            ' example, text 12 units wide starts at 63.
            .CurrentX = 75 - .TextWidth(hydraflow)
            .CurrentY = 7.5
            .Write(hydraflow)

            .FontBold = True
            .FontSize = 14
            .CurrentY = 10
            .CurrentX = 5

            .Write(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumHydType), HydType(Sc), True))
            .FontSize = 12
            .FontBold = False
            .CurrentY = 13
            .CurrentX = 5
            .Write(HydName)
            .CurrentY = 15
            .CurrentX = 5
            ' A Print with no argument ends the current line, so the next output starts one text
            ' line lower.
            .Print()
            .FontBold = True
            .FontUnderline = True
            .CurrentX = 5
            .Print(My.Resources.PRINTTR5_Description)
            .FontUnderline = False
            .FontBold = False
            .Print()
            .CurrentX = 5
            ' Each row puts its label at x=5 and its value at x=28, with "=  " in front; the
            ' trailing Print closes the row.
            .Write(String.Format(My.Resources.PRINTTR5_Flow_length__0_, UnitFeet))
            .CurrentX = 28
            .Print("=  " & VB6.Format(SHALLOWFL(Sc, 1).Value, "0.00"))
            .CurrentX = 5
            .Write(My.Resources.PRINTTR5_Watercourse_slope____)
            .CurrentX = 28
            .Print("=  " & VB6.Format(SHALLOWSLOPE(Sc, 1), "0.00"))
            .CurrentX = 5
            .Write(My.Resources.PRINTTR5_Runoff_coefficient__C_)
            .CurrentX = 28
            .Print("=  " & VB6.Format(CN(Sc), "0.00"))
            .Print()
            .FontBold = True
            .CurrentX = 5
            .Write(My.Resources.PRINTTR5_Time_of_Conc___min_)
            .CurrentX = 28
            ' Format "0" rounds to a whole number, so a stored 12.6 prints as 13.
            .Print("=  " & VB6.Format(TC(Sc), "0"))
            .FontBold = False
        End With
    End Sub
    Public Sub TR55PRINT()
        With MainMenu.Printer
            Dim I, B, A As Short
            Dim hydnumber As Object
            Dim hydarea As Object = 0
            ' v and tchannel are declared with upper bound 3 and only indexes 1 to 3 are used, one
            ' per segment column.
            Dim v(3) As Single
            Dim t As Single = 0
            Dim tsheetsum As Single = 0
            Dim tshallow As Single = 0
            Dim tchannel(3) As Single
            Dim vel As Single

            .FontName = "Arial"
            .Scale(0, 0, 80, 105)
            .DrawStyle = VB6.DrawStyleConstants.vbSolid
            .DrawWidth = 6
            .FillStyle = VB6.FillStyleConstants.vbFSTransparent
            B = 1

            .FontSize = 18
            .FontBold = True
            .DrawStyle = VB6.DrawStyleConstants.vbSolid
            .DrawWidth = 6
            .FillStyle = VB6.FillStyleConstants.vbFSTransparent
            .Line(5, 7, 75, 7, -1, False, False)

            .DrawWidth = 3
            .CurrentX = 5
            .CurrentY = 3
            .Write(My.Resources.PRINTTR5_TR55_Tc_Worksheet)
            .FontSize = 8
            .FontBold = False
            Dim hydraflow As String
            hydraflow = My.Resources.PRINTTR5_Hydraflow_Express_by_Peldevo
            .CurrentX = 75 - .TextWidth(hydraflow)
            .CurrentY = 7.5
            .Write(hydraflow)

            .FontBold = True
            .FontSize = 14
            .CurrentY = 10
            .CurrentX = 5

            .Write(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumHydType), HydType(Sc), True))
            .FontSize = 12
            .FontBold = False
            .CurrentY = 13
            .CurrentX = 5
            .Write(HydName)
            .CurrentY = 15
            .CurrentX = 5
            .Print()
            .FontBold = True
            .FontUnderline = True
            .CurrentX = 5
            .Write(My.Resources.PRINTTR5_Description)
            ' Column headers sit at x=30, 40 and 50 for the three segments and at x=60 for totals.
            ' The first segment's value is written at 28 with "=  " so that its number lines up
            ' near 30.
            .CurrentX = 30
            .Write(My.Resources.ExpressApp_A)
            .CurrentX = 40
            .Write(My.Resources.ExpressApp_B)
            .CurrentX = 50
            .Write(My.Resources.ExpressApp_C)
            .CurrentX = 60
            .Print(My.Resources.PRINTTR5_Totals)
            .FontUnderline = False
            .Print()

            '**************SHEET FLOW***********
            .FontBold = True
            .CurrentX = 5
            .Print(My.Resources.PRINTTR5_Sheet_Flow)
            .FontBold = False
            .CurrentX = 6
            .Write(My.Resources.PRINTTR5_Manning_s_n_value)
            .CurrentX = 28
            ' Each input row follows the same pattern: segment 1 at x=28, segment 2 at x=40 and
            ' segment 3 at x=50, with the last one printed so the row ends.
            .Write("=  " & VB6.Format(SHEETNV(Sc, 1), "0.000"))
            .CurrentX = 40
            .Write(VB6.Format(SHEETNV(Sc, 2), "0.000"))
            .CurrentX = 50
            .Print(VB6.Format(SHEETNV(Sc, 3), "0.000"))
            .CurrentX = 6
            .Write(String.Format(My.Resources.PRINTTR5_Flow_length__0_, UnitFeet))
            .CurrentX = 28
            .Write("=  " & VB6.Format(SHEETFL(Sc, 1).Value, "0.0"))
            .CurrentX = 40
            .Write(VB6.Format(SHEETFL(Sc, 2).Value, "0.0"))
            .CurrentX = 50
            .Print(VB6.Format(SHEETFL(Sc, 3).Value, "0.0"))

            .CurrentX = 6
            ' The precipitation label takes its unit text from LengthIn2CM.Unit rather than from a
            ' fixed string.
            .Write(String.Format(My.Resources.PRINTTR5_Two_year_24_hr_precip____0__, "(" & LengthIn2CM.Unit & ")"))
            .CurrentX = 28
            .Write("=  " & VB6.Format(SHEETPRECIP(Sc, 1).Value, "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(SHEETPRECIP(Sc, 2).Value, "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(SHEETPRECIP(Sc, 3).Value, "0.00"))
            .CurrentX = 6
            .Write(My.Resources.PRINTTR5_Land_slope____)
            .CurrentX = 28
            .Write("=  " & VB6.Format(SHEETSLOPE(Sc, 1), "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(SHEETSLOPE(Sc, 2), "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(SHEETSLOPE(Sc, 3), "0.00"))
            .Print()
            .CurrentX = 5
            .FontBold = True
            .Write(My.Resources.PRINTTR5_Travel_Time__min_)
            .CurrentX = 28
            .Write("=")
            For I = 1 To 3
                ' Time is computed only when precipitation and slope are both positive, because
                ' either being zero makes the denominator zero. Otherwise the segment counts as 0
                ' minutes. Both conditions are always evaluated because And does not
                ' short-circuit.
                If SHEETPRECIP(Sc, I).EngValue > 0 And SHEETSLOPE(Sc, I) > 0 Then
                    ' Sheet flow time in hours is 0.007(nL)^0.8 / (P^0.5 s^0.4), with slope
                    ' changed from percent to a fraction, then multiplied by 60 to get minutes.
                    ' Example: n=0.24, L=100, P=3.5, slope 2 gives 0.0890/(1.871*0.209) = 0.228 h,
                    ' which prints as 13.66 min.
                    t = 0.007 * (SHEETNV(Sc, I) * SHEETFL(Sc, I).EngValue) ^ 0.8
                    t = t / (SHEETPRECIP(Sc, I).EngValue ^ 0.5 * _
                    (SHEETSLOPE(Sc, I) / 100) ^ 0.4)
                    t = t * 60
                Else
                    t = 0
                End If
                ' tsheetsum collects all three segment times for the total printed at x=60.
                tsheetsum = tsheetsum + t
                .CurrentX = 20 + 10 * I
                .Write(VB6.Format(t, "0.00"))
                ' Each operator goes five units right of the value's start plus half its width.
                ' For I=1 with a 4-unit-wide value, the value starts at 30 and the sign at 37.
                ' Segments 1 and 2 get "+" and segment 3 gets "=".
                .CurrentX = 20 + 10 * I + 5 + 0.5 * .TextWidth(VB6.Format(t, "0.00"))
                If I = 3 Then
                    .Write("=")
                Else
                    .Write("+")
                End If
            Next I
            .CurrentX = 60
            .Print(VB6.Format(tsheetsum, "0.00"))
            .Print()

            '****************SHALLOW CONCENTRATED FLOW*********************
            .FontBold = True
            .CurrentX = 5
            .Print(My.Resources.PRINTTR5_Shallow_Concentrated_Flow)
            .FontBold = False
            .CurrentX = 6
            .Write(String.Format(My.Resources.PRINTTR5_Flow_length__0_, UnitFeet))
            .CurrentX = 28
            .Write("=  " & VB6.Format(SHALLOWFL(Sc, 1).Value, "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(SHALLOWFL(Sc, 2).Value, "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(SHALLOWFL(Sc, 3).Value, "0.00"))
            .CurrentX = 6
            .Write(My.Resources.PRINTTR5_Watercourse_slope____)
            .CurrentX = 28
            .Write("=  " & VB6.Format(SHALLOWSLOPE(Sc, 1), "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(SHALLOWSLOPE(Sc, 2), "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(SHALLOWSLOPE(Sc, 3), "0.00"))
            .CurrentX = 6
            .Write(My.Resources.PRINTTR5_Surface_description)
            .CurrentX = 28
            .Write("=  " & EnumFuncs.EnumToString(GetType(ExpressEnums.EnumSHALLOWVEL), SHALLOWVEL(Sc, 1), True))
            .CurrentX = 40
            .Write(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumSHALLOWVEL), SHALLOWVEL(Sc, 2), True))
            .CurrentX = 50
            .Print(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumSHALLOWVEL), SHALLOWVEL(Sc, 3), True))
            .CurrentX = 6
            .Write(String.Format(My.Resources.PRINTTR5_Average_velocity__0_, UnitVel))
            For I = 1 To 3
                Dim surfaceType As ExpressEnums.EnumSHALLOWVEL
                surfaceType = SHALLOWVEL(Sc, I)
                Select Case surfaceType
                    Case ExpressEnums.EnumSHALLOWVEL.ExpressApp_Paved
                        ' Shallow flow velocity is a coefficient times the square root of slope as
                        ' a fraction. Paved uses 20.3282 and every other surface type uses
                        ' 16.1345. At 1 percent slope these give 2.03 and 1.61.
                        vel = 20.3282 * ((SHALLOWSLOPE(Sc, I) / 100) ^ 0.5)
                    Case Else
                        vel = 16.1345 * ((SHALLOWSLOPE(Sc, I) / 100) ^ 0.5)
                End Select
                ' Time in minutes is length divided by 60 times velocity. A zero slope gives zero
                ' velocity, and the time is then set to 0 instead of dividing. Example: 500 at
                ' 1.61 gives 500/96.6, about 5.18 min.
                If vel > 0 Then
                    tshallow = (SHALLOWFL(Sc, I).EngValue / (60 * vel))
                Else
                    tshallow = 0
                End If
                ' Times are kept in v so they can be printed on the next row, after the velocity
                ' row has been finished.
                v(I) = tshallow
                If I = 1 Then
                    .CurrentX = 28
                    .Write("=  " & VB6.Format(vel, "0.00"))
                Else
                    .CurrentX = 20 + 10 * I
                    .Write(VB6.Format(vel, "0.00"))
                End If
            Next I
            ' The first Print ends the velocity row, which was built only with Write calls, and
            ' the second leaves a blank line.
            .Print()
            .Print()
            .CurrentX = 5
            .FontBold = True
            .Write(My.Resources.PRINTTR5_Travel_Time__min_)
            .CurrentX = 28
            .Write("=")
            For I = 1 To 3
                .CurrentX = 20 + 10 * I
                .Write(VB6.Format(v(I), "0.00"))
                .CurrentX = 20 + 10 * I + 5 + 0.5 * .TextWidth(VB6.Format(v(I), "0.00"))
                If I = 3 Then
                    .Write("=")
                Else
                    .Write("+")
                End If
            Next I
            .CurrentX = 60
            ' The shallow flow total is the sum of the three stored segment times, each one
            ' already 0 when its velocity was not positive.
            .Print(VB6.Format(v(1) + v(2) + v(3), "0.00"))
            .Print()
            .FontBold = True
            .CurrentX = 5
            .Print(My.Resources.PRINTTR5_Channel_Flow)
            .FontBold = False
            .CurrentX = 6
            .Write(String.Format(My.Resources.PRINTTR5_X_sectional_flow_area___0__, UnitArea))
            .CurrentX = 28
            .Write("=  " & VB6.Format(CHANNELAREA(Sc, 1).Value, "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(CHANNELAREA(Sc, 2).Value, "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(CHANNELAREA(Sc, 3).Value, "0.00"))
            .CurrentX = 6
            .Write(String.Format(My.Resources.PRINTTR5_Wetted_perimeter___0__, UnitFeet))
            .CurrentX = 28
            .Write("=  " & VB6.Format(CHANNELWP(Sc, 1).Value, "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(CHANNELWP(Sc, 2).Value, "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(CHANNELWP(Sc, 3).Value, "0.00"))
            .CurrentX = 6
            .Write(My.Resources.PRINTTR5_Channel_slope____)
            .CurrentX = 28
            .Write("=  " & VB6.Format(CHANNELSLOPE(Sc, 1), "0.00"))
            .CurrentX = 40
            .Write(VB6.Format(CHANNELSLOPE(Sc, 2), "0.00"))
            .CurrentX = 50
            .Print(VB6.Format(CHANNELSLOPE(Sc, 3), "0.00"))
            .CurrentX = 6
            .Write(My.Resources.PRINTTR5_Manning_s_n_value)
            .CurrentX = 28
            .Write("=  " & VB6.Format(CHANNELNV(Sc, 1), "0.000"))
            .CurrentX = 40
            .Write(VB6.Format(CHANNELNV(Sc, 2), "0.000"))
            .CurrentX = 50
            .Print(VB6.Format(CHANNELNV(Sc, 3), "0.000"))
            .CurrentX = 6
            .Write(String.Format(My.Resources.ExpressApp_Velocity__0_, UnitVel))
            For I = 1 To 3
                ' hydnumber is area divided by wetted perimeter, and it is kept at 0 when the
                ' perimeter is not positive so the division is skipped.
                If CHANNELWP(Sc, I).EngValue > 0 Then
                    hydnumber = CHANNELAREA(Sc, I).EngValue / CHANNELWP(Sc, I).EngValue
                Else
                    hydnumber = 0
                End If
                If hydnumber > 0 And CHANNELNV(Sc, I) > 0 Then
                    ' Velocity is 1.49 R^0.67 s^0.5 / n, with slope as a fraction. Example: area
                    ' 10, perimeter 8 gives R=1.25. Slope 0.5 and n=0.015 then give
                    ' 1.49*1.161*0.0707/0.015, about 8.15.
                    vel = 1.49 * (hydnumber ^ 0.67) * (((CHANNELSLOPE(Sc, I) / 100)) ^ 0.5)
                    vel = vel / CHANNELNV(Sc, I)
                    ' Channel time uses CHANNELFL here, although the flow length row is printed
                    ' only after the velocity row. Example: 1000 at 8.15 gives about 2.04 min.
                    tchannel(I) = CHANNELFL(Sc, I).EngValue / (60 * vel)
                Else
                    vel = 0
                    tchannel(I) = 0
                End If
                ' Only the first segment gets the "=  " prefix at x=28; the others sit at 40 and
                ' 50, matching the input rows above.
                If I = 1 Then
                    .CurrentX = 28
                    .Write("=  " & VB6.Format(vel, "0.00"))
                Else
                    .CurrentX = 20 + 10 * I
                    .Write(VB6.Format(vel, "0.00"))
                End If
            Next I
            .Print()
            .CurrentX = 6
            .Write(String.Format(My.Resources.PRINTTR5_Flow_length__0_, UnitFeet))
            .CurrentX = 28
            .Write("=  " & VB6.Format(CHANNELFL(Sc, 1).Value, "0.0"))
            .CurrentX = 40
            .Write(VB6.Format(CHANNELFL(Sc, 2).Value, "0.0"))
            .CurrentX = 50
            .Print(VB6.Format(CHANNELFL(Sc, 3).Value, "0.0"))
            .Print()

            '******************TOTALS**************************
            .CurrentX = 5
            .FontBold = True
            .Write(My.Resources.PRINTTR5_Travel_Time__min_)
            .CurrentX = 28
            .Write("=")
            For I = 1 To 3
                .CurrentX = 20 + 10 * I
                .Write(VB6.Format(tchannel(I), "0.00"))

                .CurrentX = 20 + 10 * I + 5 + 0.5 * .TextWidth(VB6.Format(tchannel(I), "0.00"))
                If I = 3 Then
                    .Write("=")
                Else
                    .Write("+")
                End If
            Next I
            .CurrentX = 60
            ' The channel total is the sum of the three segment times computed in the velocity
            ' loop.
            .Print(VB6.Format( _
            tchannel(1) + _
            tchannel(2) + _
            tchannel(3) _
            , "0.00"))
            .Print()
            .CurrentX = 5
            .Write(My.Resources.ExpressApp_Total_Travel_Time__Tc_)
            .CurrentX = 60
            ' The final figure is TC(Sc) as stored, not the sum of the three section totals above,
            ' so changing the formulas here changes only the displayed breakdown and not this
            ' total.
            .Write(String.Format(My.Resources.PRINTTR5__0__min, VB6.Format(TC(Sc), "0.00")))
            .FontBold = False
        End With
    End Sub
End Module
