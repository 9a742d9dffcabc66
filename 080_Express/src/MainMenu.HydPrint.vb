' Prints a one-page hydrograph report through the Printer object: a header block with the current
' hydrograph's input parameters, then a scaled plot of its runoff hydrograph. Text is laid out on
' an 80 by 105 unit page. After the volume line, either PrintHydPCurvePlot takes over, or the page
' is rescaled to SX1..SX2 and SY1..SY2 so that the grid, curves and legends are drawn directly in
' plot units. Every value is read from shared arrays indexed by Sc and from shared plot settings
' such as StartY, YSCALE, SCX, XMINV, LIMIT and HydNPoints. Any runtime error jumps to a single
' handler that shows a message box.
Imports System.Math
Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region "Printing..."

    ''' <summary>
    ''' Each two-column row writes its first three fields with Write, which keeps the pen on the
    ''' same line. It then writes the right-hand value with Print, which ends the row, so a row
    ''' whose last field is not printed with Print leaves the next row on the same line.
    ''' </summary>
    Sub PrintHyd()
        Dim TS As String
        Dim HydG As String
        Dim Buf As String
        Dim Include As Object
        Dim XT As Single
        Dim YT As Single
        ' Num is reused: first as the divisor of the printed volume (1), then as a plotted y
        ' value, then as a running volume sum. Inc is both a loop step and a plotted y value.
        Dim Num, Inc As Object
        Dim I, K As Short
        Dim TempNum As Short
        Dim NumFormat As String

        ' From here on, any runtime error lands at FatalError, which reports it and leaves the
        ' sub.
        On Error GoTo FatalError

        Num = 1
        NumFormat = "#,##0"
        ' TempNum holds the same index as Sc and is used only to read the time of concentration.
        TempNum = Sc

        Buf = String.Empty
        Printer.FontName = "Arial"
        Printer.FontSize = 8
        ' Header coordinates run 0 to 80 across and 0 to 105 down; the rules and right-aligned
        ' text use margins at 4 and 75.
        Printer.Scale(0, 0, 80, 105)
        Printer.DrawStyle = 0
        Printer.DrawWidth = 6
        Printer.FillStyle = 1
        Printer.FontBold = True
        Printer.FontSize = 18
        Printer.Line(4, 7, 75, 7, -1, False, False)
        Printer.DrawWidth = 3
        Printer.CurrentX = 4
        Printer.CurrentY = 3
        Printer.Write(My.Resources.MainMenu_Hydrology_Report)

        '.... Print out the Hydraflow Express Standard Logo heading
        Printer.FontSize = 8
        Printer.FontBold = False
        Buf = My.Resources.MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_
        Printer.CurrentX = 4
        Printer.CurrentY = 7.5
        Printer.Write(Buf)
        Buf = VB6.Format(Today, My.Resources.MainMenu_dddd__mmm_d_yyyy)
        ' Right-aligns the date on the 75 margin by subtracting its printed width.
        Printer.CurrentX = 75 - Printer.TextWidth(Buf)
        Printer.CurrentY = 7.5
        Printer.Write(Buf)
        Printer.FontBold = True
        Printer.FontSize = 14
        Printer.CurrentY = 11
        Printer.CurrentX = 4
        Printer.Write(HydName)
        Printer.FontSize = 12
        Printer.FontBold = False
        Printer.CurrentY = 16
        Printer.CurrentX = XLeftLabel
        Printer.Write(My.Resources.MainMenu_Hydrograph_type)
        Printer.CurrentX = XLeftValue
        Printer.Write($"=  {EnumFuncs.EnumToString(GetType(ExpressEnums.EnumHydType), HydType(Sc), True)}")
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Peak_discharge__0_, UnitQ))
        Printer.CurrentX = XRightValue
        ' Peaks below 10 get three decimals, tested on the same value that is printed.
        If QPK(Sc).Value < 10 Then
            Printer.Print($"= {VB6.Format(QPK(Sc).Value, "0.000")}")
        Else
            Printer.Print($"= {VB6.Format(QPK(Sc).Value, UnitFormat)}")
        End If
        Printer.CurrentX = XLeftLabel
        Printer.Write(My.Resources.MainMenu_Storm_frequency__yrs_)
        Printer.CurrentX = XLeftValue
        Printer.Write($"= {VB6.Format(FI(Sc), "0")}")
        Printer.CurrentX = XRightLabel
        Printer.Write(My.Resources.MainMenu_Time_interval__min_)
        Printer.CurrentX = XRightValue
        Printer.Print($"= {DUR(Sc)}")
        ' Only SCS and the two rational types print extra parameter rows; any other type goes
        ' straight to the volume line.
        Select Case HydType(Sc)
            Case ExpressEnums.EnumHydType.ExpressApp_SCS
                Printer.CurrentX = XLeftLabel
                Printer.Write(String.Format(My.Resources.MainMenu_Drainage_area__0_, UnitAcre))
                Printer.CurrentX = XLeftValue
                Printer.Write($"= {VB6.Format(AR(Sc).Value, "0.000")}")
                Printer.CurrentX = XRightLabel
                Printer.Write(My.Resources.MainMenu_Curve_number__CN_)
                Printer.CurrentX = XRightValue
                Printer.Print($"= {CN(Sc)}")
                Printer.CurrentX = XLeftLabel
                ' Which slope and length values appear depends on the Tc method; a method not
                ' listed here writes nothing on this row.
                Select Case TcMethod(Sc)
                    Case ExpressEnums.EnumTcMethod.ExpressApp_Lag, ExpressEnums.EnumTcMethod.MainMenu_Kirpich
                        Printer.Write(My.Resources.MainMenu_Basin_Slope____)
                        Printer.CurrentX = XLeftValue
                        Printer.Write($"= {VB6.Format(BS(Sc), "0.00")}")
                        Printer.CurrentX = XRightLabel
                        Printer.Write(String.Format(My.Resources.MainMenu_Hydraulic_length__0_, UnitFeet))
                        Printer.CurrentX = XRightValue
                        Printer.Print($"= {VB6.Format(HYL(Sc).Value, "0")}")
                    Case ExpressEnums.EnumTcMethod.MainMenu_User
                        Printer.Write(My.Resources.MainMenu_Basin_Slope____)
                        Printer.CurrentX = XLeftValue
                        Printer.Write(My.Resources.MainMenu____n_a)
                        Printer.CurrentX = XRightLabel
                        Printer.Write(String.Format(My.Resources.MainMenu_Hydraulic_length__0_, UnitFeet))
                        Printer.CurrentX = XRightValue
                        Printer.Print(My.Resources.MainMenu____n_a)
                    Case ExpressEnums.EnumTcMethod.ExpressApp_TR55
                        Printer.Write(My.Resources.MainMenu_Basin_Slope____)
                        Printer.CurrentX = XLeftValue
                        Printer.FontItalic = True
                        Printer.Write(My.Resources.MainMenu____See_Worksheet)
                        Printer.FontItalic = False
                        Printer.CurrentX = XRightLabel
                        Printer.Write(String.Format(My.Resources.MainMenu_Hydraulic_length__0_, UnitFeet))
                        Printer.CurrentX = XRightValue
                        Printer.FontItalic = True
                        Printer.Print(My.Resources.MainMenu____See_Worksheet)
                        Printer.FontItalic = False
                End Select
                Printer.CurrentX = XLeftLabel
                Printer.Write(My.Resources.MainMenu_Tc_method)
                Printer.CurrentX = XLeftValue

                Printer.Write($"=  {EnumFuncs.EnumToString(GetType(ExpressEnums.EnumTcMethod), TcMethod(Sc), True)}")

                Printer.CurrentX = XRightLabel
                Printer.Write(My.Resources.MainMenu_Time_of_conc___min_)
                Printer.CurrentX = XRightValue
                ' TempNum equals Sc, so this reads the same Tc entry as the rational branch reads
                ' with TC(Sc).
                Printer.Print($"= {VB6.Format(TC(TempNum), "0")}")
                Printer.CurrentX = XLeftLabel
                Printer.Write(String.Format(My.Resources.MainMenu_Total_precip___0_, UnitIn))
                Printer.CurrentX = XLeftValue
                ' Total precipitation comes from a different source for each distribution.
                ' Synthetic storms use TOTP, the 24-hour SCS types use the SCSP table, and the
                ' 6-hour type uses SCS6; both tables are looked up by the return period index of
                ' FI(Sc). Any other distribution leaves the value blank.
                Select Case DIST(Sc)
                    Case ExpressEnums.EnumDIST.ExpressApp_Synthetic
                        Printer.Write($"= {VB6.Format(TOTP(Sc), "0.00")}")
                    Case ExpressEnums.EnumDIST.ExpressApp_Type_I, ExpressEnums.EnumDIST.ExpressApp_Type_IA, ExpressEnums.EnumDIST.ExpressApp_Type_II, ExpressEnums.EnumDIST.ExpressApp_Type_III, ExpressEnums.EnumDIST.MainMenu_Type_II_FL
                        Printer.Write($"= {VB6.Format(SCSP(ReturnPeriodIndex(FI(Sc))).Value, "0.00")}")
                    Case ExpressEnums.EnumDIST.ExpressApp_SCS_6_Hr
                        Printer.Write($"= {VB6.Format(SCS6(ReturnPeriodIndex(FI(Sc))).Value, "0.00")}")
                End Select
                Printer.CurrentX = XRightLabel
                Printer.Write(My.Resources.MainMenu_Storm_Distribution)
                Printer.CurrentX = XRightValue
                Printer.Print($"=  {EnumFuncs.EnumToString(GetType(ExpressEnums.EnumDIST), DIST(Sc), True)}")
                Printer.CurrentX = XLeftLabel
                Printer.Write(My.Resources.MainMenu_Storm_duration__hrs_)
                Printer.CurrentX = XLeftValue
                ' Only the 6-hour and synthetic distributions have a variable duration; all others
                ' print 24. Durations under 6 hours also show minutes, so an STDUR of 0.5 prints
                ' 0.50 followed by 30 min.
                Select Case DIST(Sc)
                    Case ExpressEnums.EnumDIST.ExpressApp_SCS_6_Hr, ExpressEnums.EnumDIST.ExpressApp_Synthetic
                        Printer.Write($"= {VB6.Format(STDUR(Sc), "0.00")}")
                        If STDUR(Sc) < 6 Then
                            Printer.Write(String.Format(My.Resources.MainMenu____0__min_, VB6.Format(STDUR(Sc) * 60, "0")))
                        End If
                    Case Else
                        Printer.Write("=  24")
                End Select
                Printer.CurrentX = XRightLabel
                Printer.Write(My.Resources.MainMenu_Shape_factor)
                Printer.CurrentX = XRightValue
                Printer.Print($"= {VB6.Format(SHF(Sc), "0")}")
                Printer.Print()
                ' Closes the SCS block with a rule between the 4 and 75 margins, one blank row
                ' below the last parameter row.
                Printer.Line(4, Printer.CurrentY, 75, Printer.CurrentY, -1, False, False)

            Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational, ExpressEnums.EnumHydType.ExpressApp_Rational

                '.. Print Rational Information
                Printer.CurrentX = XLeftLabel
                Printer.Write(String.Format(My.Resources.MainMenu_Drainage_area__0_, UnitAcre))
                Printer.CurrentX = XLeftValue
                Printer.Write($"= {VB6.Format(AR(Sc).Value, "0.000")}")
                Printer.CurrentX = XRightLabel
                Printer.Write(My.Resources.MainMenu_Runoff_coeff___C__)
                Printer.CurrentX = XRightValue
                ' For rational hydrographs the runoff coefficient C is kept in the CN array.
                Printer.Print($"= {CN(Sc)}")
                Printer.CurrentX = XLeftLabel
                Printer.Write(My.Resources.MainMenu_Rainfall_Inten__in_hr_)
                Printer.CurrentX = XLeftValue
                Printer.Write($"= {VB6.Format(INTENS(Sc), "0.000")}")
                Printer.CurrentX = XRightLabel
                Printer.Write(String.Format(My.Resources.MainMenu_Tc_by__0___min_, EnumFuncs.EnumToString(GetType(ExpressEnums.EnumTcMethod), TcMethod(Sc), True)))
                Printer.CurrentX = XRightValue
                Printer.Print($"= {VB6.Format(TC(Sc), "0")}")
                Printer.CurrentX = XLeftLabel
                Printer.Write(My.Resources.MainMenu_IDF_Curve)
                Printer.CurrentX = XLeftValue
                Printer.Write($"=  {IDFTITLE}")
                Printer.CurrentX = XRightLabel
                ' SHF is labelled as a receding limb factor for Rational and as a storm duration
                ' factor for Modified Rational. Both print with two decimals, while the SCS shape
                ' factor prints as a whole number.
                If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Rational Then
                    Printer.Write(My.Resources.MainMenu_Rec_limb_factor)
                Else
                    Printer.Write(My.Resources.MainMenu_Storm_dur_factor)
                End If
                Printer.CurrentX = XRightValue
                Printer.Print($"= {VB6.Format(SHF(Sc), "0.00")}")
                Printer.Print()
                Printer.Line(4, Printer.CurrentY, 75, Printer.CurrentY, -1, False, False)
        End Select

        '.. Display the Runoff Hydrograph volumes
        Printer.FontSize = 8
        ' Num is still 1 at this point, so the volume prints unscaled in display units.
        Buf = String.Format(My.Resources.MainMenu_Hydrograph_Volume____0___1_, VB6.Format(VOL(Sc).Value / Num, NumFormat), UnitVol)
        ' In English units the volume is also given in acre-feet, at 43,560 cubic feet per
        ' acre-foot; for example, 87,120 cubic feet prints as 2.000.
        If Not UnitConvertersManager.IsSI Then
            Buf &= String.Format(My.Resources.MainMenu____0___acft_, VB6.Format(VOL(Sc).EngValue / 43560, "0.000"))
        End If

        ' Right-aligned on the 75 margin and placed three quarters of a text height below the
        ' current line.
        Printer.CurrentX = 75 - Printer.TextWidth(Buf)
        Printer.CurrentY = Printer.CurrentY + Printer.TextHeight(Buf) * (3 / 4)
        Printer.Write(Buf)
        ' With the P-curve option checked, PrintHydPCurvePlot draws the graph instead and none of
        ' the plot code below runs.
        If PCBut.Checked Then
            PrintHydPCurvePlot()
            Exit Sub
        End If

        '..Set the color,linewidth and text size for the grid
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1
        Printer.DrawStyle = 0
        Printer.FontSize = 10
        '.. Set the logical screen coordinates for the graphs
        Printer.Scale(SX1, SY1 + (SY1 - SY2) * 0.5, SX2, SY2)
        For I = 0 To CShort(YScaleTicks - 1)
            IncV = I
            For K = 1 To CShort(InterYScale)
                IncV = IncV + 1 / InterYScale
                Printer.Line(XMINV, StartY + IncV * YSCALE, LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next
        Next I

        '.. Decide on what the smallest tick interval size is to be usedto print grid numbers on x-axis.
        '.. If the number is <constant> the grid is ommited because of space
        If TimeUnit = 60 Then
            ' In hour mode, a plotted span of 24 hours or more gets whole-number labels and
            ' shorter spans get one decimal. For example, 300 points at a 6-minute interval give
            ' 300 × 6 / 60 = 30 hours, so the format is "0". Minute mode always uses whole
            ' numbers.
            If CInt((LIMIT * SCX - XMINV) * DUR(Sc) / TimeUnit) >= 24 Then
                TS = "0"
            Else
                TS = "0.0"
            End If
        Else
            TS = "0"
        End If

        '..Set the color,linewidth and text size for the grid numbers
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = GridLineWidth

        ' Vertical lines fall every SCX points, and positions left of XMINV are skipped. Each
        ' label converts a point index to time as index × DUR ÷ TimeUnit; with SCX 10, DUR 2,
        ' TimeUnit 60 and I 3, that is 30 × 2 / 60 = 1.0 hours.
        For I = 0 To LIMIT
            If I * SCX < XMINV Then GoTo Continue112
            Printer.Line(I * SCX, StartY, I * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            Printer.CurrentX = I * SCX
            GridText = VB6.Format(I * SCX * DUR(Sc) / TimeUnit, TS)
            ' Labels are centered on their line and offset half a text height from StartY. Abs
            ' keeps that offset a magnitude whatever sign TextHeight returns under this scale.
            Printer.CurrentY = StartY - 0.5 * Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
Continue112:
        Next I

        '.. Label the y-axis
        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        ' The flow-axis title sits at 1.1 times the full tick height, right-aligned just left of
        ' the axis.
        Printer.CurrentY = StartY + YSCALE * (YScaleTicks * 1.1) - 0.75 * Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - 0.01 * PADX - Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        ' One major line per tick, from 0 to YScaleTicks inclusive, each running 1% of PADX past
        ' both plot edges.
        For I = 0 To YScaleTicks
            '..This line is to make the grid numbers appear in the correct position and format

            Printer.Line(XMINV - 0.01 * PADX, StartY + I * YSCALE, LIMIT * SCX + 0.01 * PADX, StartY + I * YSCALE, RGB(0, 0, 0), False, False)
            YT = StartY + I * YSCALE
            ' The tick value is the line's own y coordinate, so plotted flows are in English
            ' units. That value is scaled by FlowCfs2Cms.Factor and truncated to four decimals;
            ' for example, 12.345678 with a factor of 1 becomes 12.3456.
            YT = Fix(YT * (FlowCfs2Cms.Factor) * 10000) / 10000
            GridText = VB6.Format(YT, UnitFormat)
            Printer.CurrentY = StartY + I * YSCALE + 0.5 * Abs(Printer.TextHeight(GridText))
            ' Left labels are right-aligned, with their right edge a quarter of their width short
            ' of the axis overhang.
            Printer.CurrentX = XMINV - 0.01 * PADX - (1.25 * Printer.TextWidth(GridText))
            Printer.Write(GridText)
            Printer.CurrentY = StartY + I * YSCALE + 0.5 * Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = LIMIT * SCX + 0.01 * PADX + Printer.TextWidth("A")
            ' With the volume curve on, right-hand labels become percentages of total volume; a
            ' YScaleTicks of 4 gives 0, 25, 50, 75 and 100. Otherwise they repeat the flow values.
            If VolumeOn Then GridText = VB6.Format(CShort(I / YScaleTicks * 100), "0")
            Printer.Write(GridText)
        Next I
        If VolumeOn Then
            GridText = My.Resources.MainMenu_Vol____
        Else
            GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        End If
        Printer.CurrentY = StartY + YSCALE * (YScaleTicks * 1.1) - 0.75 * Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = LIMIT * SCX + 0.01 * PADX + Printer.TextWidth("A")
        Printer.Write(GridText)
        If TimeUnit = 60 Then
            HydG = My.Resources.MainMenu_Time__hrs_
        Else
            HydG = My.Resources.ExpressApp_Time__min_
        End If
        GridText = HydG
        Printer.CurrentX = LIMIT * SCX
        Printer.CurrentY = StartY - 1.5 * Abs(Printer.TextHeight(GridText))
        Printer.Write(HydG)
        Printer.FontBold = True
        Printer.FontSize = 12
        GridText = My.Resources.MainMenu_Runoff_Hydrograph
        ' The graph title sits at 6/5 of the tick height and the frequency line at 1.1. Both are
        ' centered on XMINV plus half of PADX.
        Printer.CurrentY = StartY + YSCALE * (YScaleTicks * (6 / 5)) - 0.5 * Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + 0.5 * PADX - 0.5 * Printer.TextWidth(GridText)
        Printer.Write(GridText)
        Printer.FontBold = False
        Printer.FontSize = 10
        GridText = String.Format(My.Resources.MainMenu__0__yr_frequency, VB6.Format(FI(Sc), "0"))
        Printer.CurrentY = StartY + YSCALE * (YScaleTicks * 1.1) - 0.5 * Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + 0.5 * PADX - 0.5 * Printer.TextWidth(GridText)
        Printer.Write(GridText)

        '..Now graph the hydrograph
        Printer.DrawWidth = LineWidth
        Printer.CurrentX = XMINV
        ' The pen starts at the first plotted point. Each Line call below starts from the current
        ' pen position, so successive points join into one curve.
        Printer.CurrentY = StartY + Hyd(CInt(XMINV))

        For I = CShort(XMINV) To HydNPoints
            Num = StartY + Hyd(I)
            Include = I
            Printer.Line(True, 0, 0, False, Include, Num, HydColorIn, False, False)
        Next I

        'Print the hydrograph with reduced storage
        If QTarget(Sc).EngValue > 0 And Not ErrorCalcStop Then
            ' One vertical stroke is drawn every SCX/6 points, at least 1, so an SCX of 12 strokes
            ' every second point. Each stroke runs from the inflow down to the outflow wherever
            ' inflow exceeds outflow, shading the storage area between the curves.
            Inc = SCX / 6
            If Inc < 1 Then Inc = 1
            Printer.DrawWidth = 3
            For I = CShort(XMINV) To HydNPoints Step Inc
                Num = StartY + Hyd(I)
                Include = I
                Dim yVal As Object = StartY + HOut(I)

                If Num > yVal Then
                    Printer.Line(Include, Num, Include, yVal, HydReqStorColor, False, False)

                End If
            Next I

            '..Print the hydrograph with attenuated flow
            Printer.DrawWidth = LineWidth
            Printer.CurrentX = XMINV
            Printer.CurrentY = StartY + HOut(CInt(XMINV))
            ' The SCS outflow curve passes through every second point; other types pass through
            ' every point.
            If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                Inc = 2
            Else
                Inc = 1
            End If
            For I = CShort(XMINV) To HydNPoints Step Inc
                Num = StartY + HOut(I)
                Include = I
                Printer.Line(True, 0, 0, False, Include, Num, HydColorOut, False, False)

            Next I
        End If
        '..Page Header printed on form
        Printer.DrawWidth = LineWidth

        GridText = String.Format(My.Resources.MainMenu___Runoff_Hyd___Qp____0___1_,
        VB6.Format(QPK(Sc).Value, UnitFormat), UnitQ)

        ' The legend row sits 3.5 text heights from StartY. Its swatch is 0.05 × PADX long, and
        ' Line leaves the pen at the swatch end, so the label follows it after a half-height
        ' shift.
        Printer.CurrentY = StartY - 3.5 * (Abs(Printer.TextHeight(GridText)))
        Printer.CurrentX = XMINV
        YT = Printer.CurrentY
        XT = Printer.CurrentX + 0.05 * PADX
        Printer.Line(Printer.CurrentX, Printer.CurrentY, XT, YT, HydColorIn, False, False)
        Printer.CurrentY = Printer.CurrentY + 0.5 * (Abs(Printer.TextHeight(GridText)))
        Printer.Write(GridText)

        If QTarget(Sc).EngValue > 0 And Not ErrorCalcStop Then
            GridText = My.Resources.MainMenu___Outflow_Hyd__
            Printer.CurrentY = StartY - 3.5 * (Abs(Printer.TextHeight(GridText)))
            ' The outflow legend starts just after the point where the inflow label ended.
            Printer.CurrentX = Printer.CurrentX + 0.05 * PADX
            YT = Printer.CurrentY
            XT = Printer.CurrentX + 0.05 * PADX
            Printer.Line(Printer.CurrentX, Printer.CurrentY, XT, YT, HydColorOut, False, False)
            Printer.CurrentY = Printer.CurrentY + 0.5 * (Abs(Printer.TextHeight(GridText)))
            Printer.Write(GridText)
            Printer.CurrentY = StartY - 3.8 * (Abs(Printer.TextHeight(GridText)))
            Printer.CurrentX = Printer.CurrentX + 0.05 * PADX
            YT = Printer.CurrentY + 0.7 * (Abs(Printer.TextHeight(GridText)))
            XT = Printer.CurrentX + 0.08 * PADX
            ' The storage swatch is a box filled with the vertical-line pattern (FillStyle 3) in
            ' HydReqStorColor; the fill settings are changed again right after it.
            Printer.FillColor = HydReqStorColor
            Printer.FillStyle = 3
            Printer.DrawWidth = 1
            Printer.Line(Printer.CurrentX, YT, XT, Printer.CurrentY, HydColorIn, True, False)
            Printer.FillStyle = 0
            Printer.FillColor = RGB(0, 0, 255)
            Printer.DrawWidth = LineWidth
            GridText = String.Format(My.Resources.MainMenu___Req__Stor____0___1___, VB6.Format(MSTOR(Sc).Value, NumFormat), UnitVol)
            Printer.CurrentY = StartY - 3 * (Abs(Printer.TextHeight(GridText)))
            ' Print ends the storage line and the empty Print adds a blank row, so the italic note
            ' starts two rows lower at XMINV.
            Printer.Print(GridText)
            Printer.Print()
            Printer.CurrentX = XMINV
            Printer.FontItalic = True
            GridText = My.Resources.MainMenu___Estimated
            Printer.Write(GridText)
            Printer.FontItalic = False
        End If

        ' The cumulative volume curve is drawn only when volume display is on and the total is
        ' positive, which also keeps the division below off zero. Volume is summed as flow × DUR ×
        ' 60 seconds per step, starting with the points before XMINV, so the curve begins at the
        ' volume already passed.
        If VolumeOn And VOL(Sc).EngValue > 0 Then
            Num = 0
            For I = 1 To CShort(XMINV)
                Num = Num + Hyd(I - 1) * DUR(Sc) * 60
            Next

            Printer.CurrentX = XMINV
            ' The fraction of total volume maps onto YScaleTicks × YSCALE above StartY. A complete
            ' volume therefore lands on the top major line, labelled 100, and half the volume
            ' lands on the 50 line.
            Printer.CurrentY = StartY + ((Num / VOL(Sc).EngValue) * YScaleTicks * YSCALE)
            Printer.DrawWidth = 6

            For I = CShort(XMINV + 1) To HydNPoints
                Num = Num + Hyd(I - 1) * DUR(Sc) * 60
                Inc = StartY + ((Num / VOL(Sc).EngValue) * YScaleTicks * YSCALE)
                Include = I
                Printer.Line(True, 0, 0, False, Include, Inc, HydVolColor, False, False)
            Next I

            ' The volume legend appears only when there is no target outflow.
            If QTarget(Sc).EngValue = 0 Then
                GridText = My.Resources.MainMenu___Hyd_Volume___
                ' The threshold is tested on the English value while the display-unit value is
                ' printed. Below 1000 it shows two decimals; otherwise it shows thousands
                ' separators and no decimals.
                If VOL(Sc).EngValue < 1000 Then
                    GridText = GridText & $"{VB6.Format(VOL(Sc).Value, "0.00")} {UnitVol}"
                Else
                    GridText = GridText & VB6.Format(VOL(Sc).Value, "#,###") & " " & UnitVol
                End If
                Printer.CurrentY = StartY - 3.5 * (Abs(Printer.TextHeight(GridText)))
                Printer.CurrentX = XMINV + 0.45 * PADX
                YT = Printer.CurrentY
                XT = Printer.CurrentX + 0.05 * PADX
                Printer.DrawWidth = 6
                Printer.Line(Printer.CurrentX, Printer.CurrentY, XT, YT, HydVolColor, False, False)
                Printer.CurrentY = Printer.CurrentY + 0.5 * (Abs(Printer.TextHeight(GridText)))
                Printer.Write(GridText)
            End If
        End If
        On Error GoTo 0
        Exit Sub
        '...Error trapping routine
FatalError:
        ' Shows a critical message box, restores the default cursor and clears the error trap
        ' before leaving.
        Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Printing_Error)
        Cursor = Cursors.Default
        On Error GoTo 0
    End Sub

#End Region

End Class
