' Prints a one-page channel report through the shared Printer object. It starts with a header and
' the section's inputs and computed results as two text columns, then adds either PrintChPCurve's
' output or a scaled drawing of the cross section with its water surface. Inputs are read from
' per-scenario arrays indexed by Sc, while results come from slot 0 of arrays such as ChDepth, ChQ
' and ChEGL. Placement depends on the Printer's current Scale, font and CurrentX/CurrentY, so each
' step sets these before writing and the order of calls matters. The plot reads class fields such
' as SX1, SY1, SY2, SCX, StartY, YSCALE and LIMIT that are not set here, and reuses the fields H,
' K and SX2 as working values.
#Region "Imports"

Imports Microsoft.VisualBasic.PowerPacks
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

#End Region

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region " Print Channel "

    ''' <summary>
    ''' Any runtime error jumps to PrintHandler, which shows a message box and restores the default
    ''' cursor; both the pressure-curve branch and the normal end clear the handler before Exit Sub.
    ''' </summary>
    Sub PrintChannel()
        On Error GoTo PrintHandler

        Dim SectionWidth As Single
        Dim Found As Boolean
        Dim DownStream As Boolean
        Dim NoOnPage As Short ' Number of stations on the printed line
        Dim SectionColor As Integer
        Dim StaX As Single
        Dim StaY As Single
        Dim StaX2 As Single
        Dim yDepth As String = String.Empty

        '   Initialize printer
        Printer.Orientation = 1
        Printer.FontName = "Arial"
        Printer.FontSize = 8

        '   Left part (numbers) of page
        Printer.Scale(0.0#, 0.0#, 80.0#, 105.0#)
        ' Scale maps the page to 80 units wide by 105 tall from a top-left origin, so every text
        ' position until the profile's own Scale call is in these units; DrawStyle 0 gives solid
        ' lines and FillStyle 1 transparent fills.
        Printer.DrawStyle = 0
        Printer.DrawWidth = 6

        Printer.FillStyle = 1
        Printer.FontBold = True
        Printer.FontSize = 18
        ' A rule across x 4 to 75 at y 7 separates the title, written at y 3, from the subtitle
        ' and date row at y 7.5.
        Printer.Line(4.0#, 7.0#, 75.0#, 7.0#)
        Printer.DrawWidth = 6

        '   Title
        Printer.CurrentX = 4.0#
        Printer.CurrentY = 3.0#
        Printer.Write(My.Resources.MainMenu_Channel_Report)
        Printer.FontSize = 8
        Printer.FontBold = False
        ' yDepth is reused as scratch text, first for the subtitle and then for the date.
        yDepth = My.Resources.MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_

        Printer.CurrentX = 4.0#
        Printer.CurrentY = 7.5!
        Printer.Write(yDepth)
        yDepth = VB6.Format(Today, My.Resources.MainMenu_dddd__mmm_d_yyyy)
        ' The date is measured with TextWidth at the current 8-point font and placed so it ends at
        ' x 75, flush with the end of the rule.
        Printer.CurrentX = 75.0# - Printer.TextWidth(yDepth)
        Printer.CurrentY = 7.5!
        Printer.Write(yDepth)

        '   Scenario and channel title
        Printer.FontBold = True
        Printer.FontSize = 14
        Printer.CurrentY = 11.0#
        Printer.CurrentX = 4.0#
        Printer.Write(ChannelName)

        Printer.FontSize = 12
        Printer.CurrentY = 15.0#
        Printer.CurrentX = 4.0#
        ' Print, unlike Write, ends the line, so the next CurrentY is one text row lower; the rows
        ' below rely on this to stack.
        Printer.Print(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumChType), ChType(Sc), True))

        '   Section
        Printer.FontBold = False
        Printer.CurrentX = 4.0#

        ' Each listed section type fills exactly three rows, with blank Print calls padding the
        ' rectangular, triangular and circular cases, so the invert row below always starts at the
        ' same height; user-defined sections print nothing here.
        Select Case ChType(Sc)
            Case ExpressEnums.EnumChType.ExpressApp_Rectangular
                ' The label goes at x 4 via Write, then CurrentX jumps to XLeftValue so every "=
                ' value" lines up in one column, and Print ends the row.
                Printer.Write(String.Format(My.Resources.MainMenu_Bottom_Width_format_0, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(BWidth(Sc).Value, UnitFormat)))
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Total_Depth_format_0, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(DepthDia(Sc).Value, UnitFormat)))
                Printer.Print()

            Case ExpressEnums.EnumChType.ExpressApp_Triangular
                Printer.Write(My.Resources.MainMenu_Side_Slopes__z_1_)
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}, {1}", VB6.Format(SideSlopeL(Sc), UnitFormat), _
                              VB6.Format(SideSlopeR(Sc), UnitFormat)))
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Total_Depth_format_0, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(DepthDia(Sc).Value, UnitFormat)))
                Printer.Print()

            Case ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                Printer.Write(String.Format(My.Resources.MainMenu_Bottom_Width_format_0, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(BWidth(Sc).Value, UnitFormat)))
                Printer.CurrentX = 4.0#
                Printer.Write(My.Resources.MainMenu_Side_Slopes__z_1_)
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}, {1}", VB6.Format(SideSlopeL(Sc), UnitFormat), _
                              VB6.Format(SideSlopeR(Sc), UnitFormat)))
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Total_Depth_format_0, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(DepthDia(Sc).Value, UnitFormat)))

            Case ExpressEnums.EnumChType.ExpressApp_Circular
                Printer.Write(String.Format(My.Resources.ExpressApp_Diameter_format_0, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(DepthDia(Sc).Value, UnitFormat)))
                Printer.Print()
                Printer.Print()

            Case ExpressEnums.EnumChType.ExpressApp_Gutter
                Printer.Write(String.Format(My.Resources.MainMenu_Cross_Sl__Sx__0_, UnitSlope))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Sx(Sc), UnitFormat)))
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Cross_Sl__Sw__0_w, UnitSlope))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Sw(Sc), UnitFormat)))
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Gutter_Width__0_, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(GutterWidth(Sc).Value, UnitFormat)))

            Case ExpressEnums.EnumChType.ExpressApp_User_defined
        End Select


        '   Invert and slope
        Printer.CurrentX = 4.0#
        Printer.Write(String.Format(My.Resources.MainMenu_Invert_Elev__0_, UnitFeet))
        Printer.CurrentX = XLeftValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChInvEl(Sc).Value, UnitFormat)))

        Printer.CurrentX = 4.0#
        Printer.Write(My.Resources.MainMenu_Slope_____)
        Printer.CurrentX = XLeftValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChSLINV(Sc), UnitFormat)))

        Printer.CurrentX = 4.0#
        Printer.Write(My.Resources.MainMenu_N_Value_)
        Printer.CurrentX = XLeftValue
        ' For a user-defined section computed by Q vs Depth a composite label replaces the number;
        ' every other combination prints ChNVC with three decimals.
        If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined And ChMethod(Sc) = ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth Then
            Printer.Print(My.Resources.MainMenu___Composite)
        Else
            Printer.Print(String.Format("= {0}", VB6.Format(ChNVC(Sc), "0.000")))
        End If

        '   Compute by Method
        Printer.Print()
        Printer.CurrentX = 4.0#
        Printer.FontBold = True
        Printer.Print(My.Resources.MainMenu_Calculations)

        Printer.FontBold = False
        Printer.CurrentX = 4.0#
        Printer.Write(My.Resources.MainMenu_Compute_by_colon)
        Printer.CurrentX = XLeftValue
        Printer.Print(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumChMethod), ChMethod(Sc), True))

        ' Only one extra row depends on the method; Known Q reads ChQ(0), the same slot printed
        ' later as the highlighted Q, not an Sc-indexed input.
        Select Case ChMethod(Sc)
            Case ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth
                Printer.CurrentX = 4.0#
                Printer.Write(My.Resources.MainMenu_No__Increments_)
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(ChQINCR(Sc), "0")))

            Case ExpressEnums.EnumChMethod.ExpressApp_Known_Q
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Known_Q__0_, UnitQ))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("=  {0}", VB6.Format(ChQ(0).Value, UnitFormat)))

            Case ExpressEnums.EnumChMethod.ExpressApp_Known_Depth
                Printer.CurrentX = 4.0#
                Printer.Write(String.Format(My.Resources.MainMenu_Known_Depth__0_, UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(ChKnownD(Sc).Value, UnitFormat)))
        End Select

        '   Statations and N-value
        If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
            Printer.Print()
            Printer.CurrentX = 4.0#
            Printer.FontBold = True
            Printer.Write(My.Resources.MainMenu__Sta__El__n___Sta__El__n____)
            Printer.FontBold = False
            Printer.CurrentX = 4.0#
            Printer.FontSize = 8
            ' The first point is written without an n-value and counts as 1; each later point is
            ' prefixed with a dash and carries its ChUNVC(x, Sc) value.
            NoOnPage = 1
            Printer.Write(String.Format("( {0}, {1})", VB6.Format(StaEl(1, 0, Sc).Value, UnitFormat), _
                                  VB6.Format(StaEl(1, 1, Sc).Value, UnitFormat)))

            ' Points 2 to 50 print only when both station and elevation are above zero, so zeroed
            ' slots are skipped. The line breaks when the count reaches 7 and the count restarts
            ' at 0, so the first line holds the first seven valid points and later lines seven
            ' more each; 10 valid points give lines of 7 and 3.
            For x As Short = 2 To 50
                If StaEl(x, 0, Sc).EngValue > 0.0# And StaEl(x, 1, Sc).EngValue > 0.0# Then
                    NoOnPage = NoOnPage + 1
                    Printer.Write(String.Format("-({0}, {1}, {2})", _
                                              VB6.Format(StaEl(x, 0, Sc).Value, UnitFormat), _
                                              VB6.Format(StaEl(x, 1, Sc).Value, UnitFormat), _
                                              VB6.Format(ChUNVC(x, Sc), "0.000")))
                    If NoOnPage = 7 Then
                        Printer.Print()
                        Printer.CurrentX = 4.0#
                        NoOnPage = 0
                    End If
                End If
            Next
            ' Restores the 12-point size used by the result rows.
            Printer.FontSize = 12
        End If

        '   Highlighted results
        Printer.CurrentY = 15.0#
        Printer.CurrentX = XRightLabel
        Printer.FontBold = True
        Printer.Print(My.Resources.MainMenu_Highlighted)

        '   Depth
        Printer.FontBold = False
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChDepth(0).Value, UnitFormat)))

        '   Q
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ))
        Printer.CurrentX = XRightValue
        ' The format is chosen from the same display value it is applied to. Under
        ' 10 it gets three decimals, so 8.5 prints "8.500". At 1000 or more it gets a thousands
        ' separator and no decimals, so 1234.6 prints "1,235".
        If ChQ(0).Value < 10.0# Then
            Printer.Print(String.Format("= {0}", VB6.Format(ChQ(0).Value, "0.000")))
        ElseIf ChQ(0).Value >= 1000.0# Then
            Printer.Print(String.Format("= {0}", VB6.Format(ChQ(0).Value, "#,##0")))
        Else
            Printer.Print(String.Format("= {0}", VB6.Format(ChQ(0).Value, UnitFormat)))
        End If

        '   Area
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Area__0_, UnitArea))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChArea(0).Value, UnitFormat)))

        '   Velocity
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.ExpressApp_Velocity__0_, UnitVel))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChVel(0).Value, UnitFormat)))

        '   Wetted Perimeter
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Wetted_Perim__0_, UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChWp(0).Value, UnitFormat)))

        '   Critical Depth
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Crit_Depth__Yc__0_, UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChYc(0).Value, UnitFormat)))

        '   Top Width
        Printer.CurrentX = XRightLabel

        ' Gutters label this row as spread width; ChTopWid(0) is printed in either case.
        If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
            Printer.Write(String.Format(My.Resources.MainMenu_Spread_Width__0_, UnitFeet))
        Else
            Printer.Write(String.Format(My.Resources.MainMenu_Top_Width__0_, UnitFeet))
        End If

        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChTopWid(0).Value, UnitFormat)))

        '   EGL
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_EGL__0_, UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(ChEGL(0).Value, UnitFormat)))

        ' With PCBut checked the report ends with PrintChPCurve's output and no section profile is
        ' drawn.
        If PCBut.Checked Then
            '   Print pressure channel
            PrintChPCurve()
            On Error GoTo 0
            Exit Sub
        End If

        '   Now the fun! Plot the profile.
        If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Then SX2 = SX1 + (SY1 + (SY1 - SY2) * 0.7 - SY2) * (Printer.Width / Printer.Height)

        ' TOP
        Printer.Scale(SX1, SY1 + (SY1 - SY2) * 0.7, SX2, SY2)
        ' The Scale call above puts SY2 on the bottom edge and moves the top edge 70% of the SY1
        ' to SY2 span beyond SY1, so that span fills the lower 1/1.7 (about 59%) of the page; SY1
        ' = 110 and SY2 = 100 give a top of 117. For circular channels SX2 was first set so the
        ' horizontal span equals the vertical span times the page's width-to-height ratio, making
        ' one unit the same length both ways so the pipe prints round.
        Printer.FontSize = 10
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1

        '   Horizontal interior grid lines
        For y As Short = 0 To YScaleTicks - 1
            IncV = y
            For y1 As Short = 1 To InterYScale
                IncV = IncV + (1.0! / InterYScale)
                Printer.Line(XMINV, StartY + (IncV * YSCALE), LIMIT * SCX, StartY + (IncV * YSCALE), RGB(200, 200, 200), False)
            Next
        Next

        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = GridLineWidth

        '   Vertical grid lines
        For y As Short = 0 To LIMIT
            Printer.Line((y * SCX), StartY, (y * SCX), StartY + (YSCALE * YScaleTicks), RGB(0, 0, 0), False)
            Printer.CurrentX = (y * SCX)

            If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                GridText = Str((y * SCX - SCX) * LengthFt2M.Factor)
            Else
                GridText = Str(y * SCX * LengthFt2M.Factor)
            End If

            ' The label is placed half a text height from StartY and centred horizontally on its
            ' grid line.
            Printer.CurrentY = StartY - 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)

            Printer.Write(GridText)
        Next

        Printer.FontSize = 12
        GridText = String.Format(My.Resources.ExpressApp_Elev_format_0, UnitFeet)

        ' The axis titles sit 2.5 text heights past the last grid level: elevation just left of
        ' XMINV and depth just right of the grid, with the bold Section title centred between
        ' XMINV and XMAXV at 2 heights.
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.5 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - 1.0! * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.5 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = LIMIT * SCX + 0.02 * Pic1.ScaleWidth
        Printer.Write(GridText)

        GridText = My.Resources.MainMenu_Section
        Printer.FontBold = True
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.0 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        Printer.FontSize = 10
        Printer.FontBold = False

        ' Each of the YScaleTicks + 1 major levels gets a line reaching 2% of the page width past
        ' both grid edges, an elevation label on the left and a depth label on the right.
        For x As Short = 0 To YScaleTicks

            '   Ticks on vertical bar
            Printer.Line(XMINV - 0.02 * Printer.ScaleWidth, StartY + (x * YSCALE), LIMIT * SCX + 0.02 * Printer.ScaleWidth, StartY + (x * YSCALE), RGB(0, 0, 0), False)

            ' Elev
            StaY = StartY + (x * YSCALE)
            ' The elevation is converted by LengthFt2M.Factor and truncated, not rounded, to two
            ' decimals, so 101.239 becomes 101.23. The depth label is that value minus the invert,
            ' so an invert of 100.00 gives 1.23.
            StaY = Fix(StaY * LengthFt2M.Factor * 100.0!) / 100.0!
            GridText = VB6.Format(StaY, UnitFormat)

            Printer.CurrentY = StartY + (x * YSCALE) + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText)
            Printer.Write(GridText)

            ' Depth
            Printer.CurrentY = StartY + (x * YSCALE) + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A")
            GridText = VB6.Format(StaY - ChInvEl(Sc).Value, UnitFormat)
            Printer.Write(GridText)
        Next

        Printer.FontSize = 12
        ' User-defined sections label the horizontal axis as stations and other types as reach;
        ' the title sits three text heights from StartY, centred between XMINV and XMAXV.
        If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
            GridText = String.Format(My.Resources.MainMenu_Sta__0_, UnitFeet)
        Else
            GridText = String.Format(My.Resources.MainMenu_Reach__0_, UnitFeet)
        End If

        Printer.CurrentY = StartY + 3.0! * Printer.TextHeight(GridText)
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Printer.TextWidth(GridText))

        Printer.Write(GridText)

        Printer.FontSize = 10

        H = 0.0#
        K = 0.0#
        ' WSEL is the water-surface elevation, the result depth plus the invert in engineering
        ' units. The loop walks the section points to find where that level meets the ground. A
        ' Found crossing's station is later stored in StaX2 and a DownStream crossing's in StaX,
        ' and each such pair yields one water line. H and K hold the latest crossing or point.
        Dim WSEL As Single = ChDepth(0).EngValue + ChInvEl(Sc).EngValue
        For x As Short = 1 To 50
            ' A point counts here when either coordinate is above zero, unlike the station list
            ' above, which needs both.
            If StaEl(x, 0, Sc).EngValue > 0.0# Or StaEl(x, 1, Sc).EngValue > 0.0# Then
                If WSEL > StaEl(x, 1, Sc).EngValue And x > 1 Then
                    If WSEL <= StaEl(x - 1, 1, Sc).EngValue Then
                        '   Upstream channel is lower than downstream channel and flowing backwards
                        SectionWidth = StaEl(x, 0, Sc).EngValue - StaEl(x - 1, 0, Sc).EngValue
                        SectionWidth = SectionWidth * (WSEL - StaEl(x, 1, Sc).EngValue)
                        SectionWidth = SectionWidth / Math.Abs(StaEl(x, 1, Sc).EngValue - StaEl(x - 1, 1, Sc).EngValue)
                        K = WSEL
                        H = StaEl(x, 0, Sc).EngValue - SectionWidth
                        Found = True
                    Else
                        ' Both this point and the previous one are below WSEL, so H and K simply
                        ' track the current submerged point.
                        K = StaEl(x, 1, Sc).EngValue
                        H = StaEl(x, 0, Sc).EngValue
                        If K = WSEL Then Found = True
                    End If
                ElseIf WSEL <= StaEl(x, 1, Sc).EngValue And x > 1 And WSEL > StaEl(x - 1, 1, Sc).EngValue Then
                    '   Downstream channel is lower than upstream channel
                    If WSEL < StaEl(x, 1, Sc).EngValue Then
                        ' The ground rises from below WSEL at x-1 to at or above it at x, so the
                        ' crossing is interpolated forward from station x-1. Continuing the
                        ' example, (30, 105) after (20, 100) gives 10 * (102 - 100) / 5 = 4, so H
                        ' = 24; an exact match at x uses point x itself.
                        SectionWidth = StaEl(x, 0, Sc).EngValue - StaEl(x - 1, 0, Sc).EngValue
                        SectionWidth = SectionWidth * (WSEL - StaEl(x - 1, 1, Sc).EngValue)
                        SectionWidth = SectionWidth / (StaEl(x, 1, Sc).EngValue - StaEl(x - 1, 1, Sc).EngValue)
                        K = WSEL
                        H = StaEl(x - 1, 0, Sc).EngValue + SectionWidth
                        DownStream = True
                    Else
                        K = StaEl(x, 1, Sc).EngValue
                        H = StaEl(x, 0, Sc).EngValue
                        DownStream = True
                    End If
                ElseIf WSEL = StaEl(x, 1, Sc).EngValue Then
                    '   No slope between these stations
                    K = StaEl(x, 1, Sc).EngValue
                    ' A point lying exactly at WSEL, reached without rising from below, is taken
                    ' as a Found crossing at the point itself.
                    H = StaEl(x, 0, Sc).EngValue
                    Found = True
                End If

                Printer.DrawWidth = 1

                If H > 0.0# Or K > 0.0# Then
                    If Found Then
                        ' The Found crossing's station is kept in StaX2, and H and K move to the
                        ' current point so they stay non-zero; in the example StaX2 becomes 16.
                        StaX2 = H
                        K = StaEl(x, 1, Sc).EngValue
                        H = StaEl(x, 0, Sc).EngValue
                        Found = False
                    End If
                    If DownStream Then
                        ' A DownStream crossing closes the pair. The water line runs from StaX2 to
                        ' StaX at WSEL, both shifted by SCX like the section points; in the
                        ' example it runs from 16 + SCX to 24 + SCX at elevation 102.
                        StaX = H
                        DownStream = False

                        '   Plot the WSEL now.
                        Printer.DrawWidth = LineWidth

                        Printer.Line(((StaX2 + SCX)), WSEL, ((StaX + SCX)), WSEL, WaterColor)

                        '   Draw the EGL
                        If EGLBUT.Checked Then
                            ' The optional energy grade line uses the same ends at invert plus
                            ' ChEGL(0), drawn dashed with DrawStyle 1, and DrawStyle is then set
                            ' back to solid.
                            Printer.ForeColor = QBColor(0)
                            Printer.DrawWidth = 1
                            Printer.DrawStyle = 1
                            Printer.Line(((StaX2 + SCX)), ChInvEl(Sc).EngValue + ChEGL(0).EngValue, ((StaX + SCX)), ChInvEl(Sc).EngValue + ChEGL(0).EngValue, QBColor(0))
                            Printer.DrawStyle = 0
                        End If

                        ' The water-surface symbol is drawn only when the line is longer than 0.2
                        ' inch. A circular section whose WSEL equals invert plus diameter is
                        ' flowing full, so the loop stops after its water line and no symbol is
                        ' added.
                        If Pic1.ScaleX((StaX - StaX2), VB6Constants.vbUser, VB6Constants.vbInches) > 0.2 Then
                            If WSEL = DepthDia(Sc).EngValue + ChInvEl(Sc).EngValue And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Then
                                '   Circular channel is pressurized (full to the crown)
                                '   Exit the for loop
                                Exit For
                            Else
                                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    ' The symbol sits 40% along a gutter's water line and at
                                    ' mid-length for every other type.
                                    SectionWidth = 0.4!
                                Else
                                    SectionWidth = 0.5!
                                End If

                                ' The apex is placed along the water line at that fraction and
                                ' offset 0.05 inch from it, with ScaleX and ScaleY converting the
                                ' inch sizes to plot units.
                                H = StaX2 + SCX + (StaX - StaX2) * SectionWidth
                                K = WSEL - Printer.ScaleY(0.05!, VB6Constants.vbInches, VB6Constants.vbUser)
                                Printer.DrawWidth = 1
                                Printer.PSet(H, K, WaterColor)

                                ' Draw the water surface triangle
                                Printer.DrawWidth = LineWidth
                                H = H - Printer.ScaleX(0.1!, VB6Constants.vbInches, VB6Constants.vbUser)
                                K = K - Printer.ScaleY(0.1!, VB6Constants.vbInches, VB6Constants.vbUser)
                                ' Line with a relative zero start continues from the current pen
                                ' position, so these three calls trace apex, left corner, right
                                ' corner and back to the apex, giving a triangle 0.2 inch wide and
                                ' 0.1 inch tall.
                                Printer.Line(True, 0.0!, 0.0!, False, H, K, WaterColor)
                                H = H + 2 * Printer.ScaleX(0.1!, VB6Constants.vbInches, VB6Constants.vbUser)
                                Printer.Line(True, 0.0!, 0.0!, False, H, K, WaterColor)
                                H = StaX2 + SCX + (StaX - StaX2) * SectionWidth
                                K = WSEL - Printer.ScaleY(0.05!, VB6Constants.vbInches, VB6Constants.vbUser)
                                Printer.Line(True, 0.0!, 0.0!, False, H, K, WaterColor)

                                ' Draw the lines below the water surface if the
                                ' depth exceeds the symbol height and the channel
                                ' type is not a gutter
                                If Math.Abs(Printer.ScaleY(0.12!, VB6Constants.vbInches, VB6Constants.vbUser)) < ChDepth(0).EngValue And ChType(Sc) <> ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    ' Two short lines are drawn on the other side of the water
                                    ' line, 0.05 and 0.1 inch from it. The first is 0.3 inch wide
                                    ' and centred on the apex; the second is 0.2 inch wide and
                                    ' centred at mid-length.
                                    K = WSEL + Printer.ScaleY(0.05!, VB6Constants.vbInches, VB6Constants.vbUser)
                                    H = H - Printer.ScaleX(0.15!, VB6Constants.vbInches, VB6Constants.vbUser)
                                    Printer.PSet(H, K, WaterColor)

                                    ' Second, shorter line
                                    H = H + Printer.ScaleX(0.3!, VB6Constants.vbInches, VB6Constants.vbUser)
                                    Printer.Line(True, 0.0!, 0.0!, False, H, K, WaterColor)
                                    K = WSEL + Printer.ScaleY(0.1!, VB6Constants.vbInches, VB6Constants.vbUser)
                                    H = StaX2 + SCX + (StaX - StaX2) * 0.5
                                    H = H - Printer.ScaleX(0.1!, VB6Constants.vbInches, VB6Constants.vbUser)
                                    Printer.PSet(H, K, WaterColor)
                                    H = H + Printer.ScaleX(0.2!, VB6Constants.vbInches, VB6Constants.vbUser)
                                    Printer.Line(True, 0.0!, 0.0!, False, H, K, WaterColor)
                                End If

                                H = 0.0#
                                K = 0.0#
                            End If
                        End If

                        ' H and K are cleared so the next pair starts fresh; StaX2 keeps its value
                        ' until a new Found crossing replaces it.
                        H = 0.0#
                        K = 0.0#
                    End If
                End If
            End If

        Next x

        ' These are reset before the outline is drawn, which reuses H and K as pen coordinates.
        StaX2 = 0.0#
        StaX = 0.0#
        H = 0.0#
        K = 0.0#

        ' Print channel section now.

        Select Case ChType(Sc)

            Case ExpressEnums.EnumChType.ExpressApp_Circular
                Printer.DrawWidth = 1
                ' The pipe is traced from its first point through every point with a non-zero
                ' coordinate, each shifted by SCX, and the final Line returns to the first point.
                H = StaEl(1, 0, Sc).EngValue + SCX
                K = StaEl(1, 1, Sc).EngValue
                Printer.PSet(H, K, PipeOutline)
                Printer.DrawWidth = LineWidth

                For x As Short = 1 To 50
                    H = StaEl(x, 0, Sc).EngValue
                    K = StaEl(x, 1, Sc).EngValue

                    If H > 0.0# Or K > 0.0# Then
                        Printer.Line(True, 0.0!, 0.0!, False, H + SCX, K, PipeOutline)
                    End If
                Next

                '   Close the arc
                H = StaEl(1, 0, Sc).EngValue + SCX
                K = StaEl(1, 1, Sc).EngValue
                Printer.Line(True, 0.0!, 0.0!, False, H, K, PipeOutline)

            Case Else
                ' Gutters and other open sections differ only in the outline colour.
                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                    SectionColor = GutterColor
                Else
                    SectionColor = EmbankColor
                End If

                Printer.DrawWidth = 1
                ' The pen starts at point 1 without the SCX shift, so the first Line draws a level
                ' run SCX long to point 1's plotted position; a station of 10 with SCX 5 runs from
                ' 10 to 15.
                H = StaEl(1, 0, Sc).EngValue
                K = StaEl(1, 1, Sc).EngValue
                Printer.PSet(H, K, SectionColor)

                Printer.DrawWidth = LineWidth

                For x As Short = 1 To 50
                    H = StaEl(x, 0, Sc).EngValue
                    K = StaEl(x, 1, Sc).EngValue
                    If H > 0.0# Or K > 0.0# Then Printer.Line(True, 0.0!, 0.0!, False, H + SCX, K, SectionColor)
                Next
                ' After the last point a final level run of SCX continues at the pen's elevation,
                ' so the outline ends with a flat segment on each side.
                Printer.Line(True, 0.0!, 0.0!, False, Printer.CurrentX + SCX, Printer.CurrentY, SectionColor)
        End Select
        On Error GoTo 0
        Exit Sub


PrintHandler:
        ' Reached from any runtime error after the On Error at the top; the message text and
        ' caption both come from resources.
        Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Printing_Error)
        Cursor = Cursors.Default
        On Error GoTo 0

    End Sub

#End Region

End Class
