' Draws intensity-duration curves for up to eight coefficient sets (MODULE1's B, D, E and F values
' shown under the labels 1 Yr through 100 Yr), first on the form's Pic control and then on
' MainMenu.Printer. PlotIDF evaluates each set at every whole minute from 2 to 60, using
' B/((T+D)^E) for the FHA IDF type and a cubic in ln(T) for any other type. It finds the largest
' intensity, builds a 7-tick Y scale and a 5-minute X scale, and draws the grid, axis labels, a
' legend and the curves. PrintPlot redraws the same chart on the printer from the scale values
' PlotIDF stores (SX1 to SY2, StartY, YSCALE, YScaleTicks, InterYScale, LIMIT, SCX) and does not
' compute them itself, so PlotIDF must run first. PrintPlot then adds a page frame and titles.
#Region "Imports"

Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
#End Region

Partial Friend Class IDFCOEFF
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Hydraflow Methods"
    ''' <summary>
    ''' Makes two passes over the eight sets: the first only finds the largest intensity to size the
    ''' Y axis, and the second draws the legend and curves with the finished scale.
    ''' </summary>
    Private Sub PlotIDF()
        Dim j As Object
        Dim J1, J2, III, X As Short
        Dim SY As Single
        Dim ASTR As String

        Dim cv As CoordinateConverter

        j = Nothing
        UPDATEBUT.Visible = False 'HIDE BUTTONS
        CLEARBUT.Visible = False
        CANCEL.Visible = False

        CANCELTABLE.Visible = False
        UPDATETABLE.Visible = False
        CLEARTABLE.Visible = False

        ' Starting YMAXV at -1000 lets the first computed intensity replace it; a set whose B, D
        ' and E are all zero contributes 0.
        YMAXV = -1000 'INIT MAXIMUM INTENSITY
        YMINV = 0     'INIT MINIMUM INTENSITY
        ' The X range of 0 to 60 matches the durations evaluated below, 2 to 60 minutes in steps
        ' of 1 (59 points per set).
        XMAXV = 60    'DURATION MAXIMUM
        XMINV = 0 'duration minimum

        ' The cases map to coefficient suffixes 1, 2, 3, 5, 10, 25, 50 and 100, in that order.
        For X = 1 To 8
            Select Case X
                Case 1
                    B = MODULE1.B1.EngValue
                    D = MODULE1.D1.EngValue
                    E = MODULE1.E1.EngValue
                    F = MODULE1.F1.EngValue
                Case 2
                    B = MODULE1.B2.EngValue
                    D = MODULE1.D2.EngValue
                    E = MODULE1.E2.EngValue
                    F = MODULE1.F2.EngValue
                Case 3
                    B = MODULE1.B3.EngValue
                    D = MODULE1.D3.EngValue
                    E = MODULE1.E3.EngValue
                    F = MODULE1.F3.EngValue
                Case 4
                    B = MODULE1.B5.EngValue
                    D = MODULE1.D5.EngValue
                    E = MODULE1.E5.EngValue
                    F = MODULE1.F5.EngValue
                Case 5
                    B = MODULE1.B10.EngValue
                    D = MODULE1.D10.EngValue
                    E = MODULE1.E10.EngValue
                    F = MODULE1.F10.EngValue
                Case 6
                    B = MODULE1.B25.EngValue
                    D = MODULE1.D25.EngValue
                    E = MODULE1.E25.EngValue
                    F = MODULE1.F25.EngValue
                Case 7
                    B = MODULE1.B50.EngValue
                    D = MODULE1.D50.EngValue
                    E = MODULE1.E50.EngValue
                    F = MODULE1.F50.EngValue
                Case 8
                    B = MODULE1.B100.EngValue
                    D = MODULE1.D100.EngValue
                    E = MODULE1.E100.EngValue
                    F = MODULE1.F100.EngValue
            End Select

            TCX = 2
            Do


                ' An all-zero set yields the point (0,0) at every duration instead of evaluating a
                ' formula.
                If B = 0 And D = 0 And E = 0 Then
                    Iy = 0
                    Ix = 0
                Else

                    If TCX < j Then
                        T = j
                    Else
                        T = TCX
                    End If

                    ' FHA example: B=100, D=10, E=0.8, T=2 gives 100/12^0.8 ≈ 100/7.30 ≈ 13.7.
                    Select Case MODULE1.IDFType
                        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
                            'FHA
                            Iy = B / ((T + D) ^ E)
                        Case Else
                            'BALLPARK
                            LnTCX = Math.Log(T) / Math.Log(2.718282)
                            ' Math.Log(T)/Math.Log(2.718282) is ln T up to the rounding of the
                            ' constant; at T=10 it is about 2.3026, so Iy ≈ B + 2.3026·D + 5.302·E
                            ' + 12.208·F.
                            Iy = B + D * LnTCX + E * LnTCX ^ 2 + F * LnTCX ^ 3
                    End Select

                    Ix = TCX
                End If

                If Iy > YMAXV Then YMAXV = Iy

                TCX = TCX + 1
            Loop Until TCX > 60


        Next

        'Y-AXIS
        If UnitConvertersManager.IsSI Then
            ' With SI units the maximum is truncated; otherwise it is pushed up to the next
            ' integer, so 13.7 becomes 13 (SI) or 14.
            YMAXV = Fix(YMAXV)
        Else
            YMAXV = Fix(YMAXV + 1)
        End If

        'SMALLER THE TICK MARK INCREMENT, BIGGER THE TICKS
        DATUM = YMINV
        ' The axis runs from DATUM (always 0 here, from YMINV) up to HT, the adjusted maximum.
        HT = YMAXV

        Pic.Font = VB6.FontChangeSize(Pic.Font, 8)
        Pic.DrawStyle = 0
        Pic.FillStyle = 0
        Pic.FillColor = RGB(0, 0, 255)
        Pic.Cls()
        PADX = (XMAXV) - (XMINV)
        Pic.DrawWidth = 1

        '-------------------------------------------------------------SET UP THE X SCALE
        'X-AXIS
        SCX = 5
        YScaleTicks = 7
        StartY = CShort(Fix(DATUM))
        ' Splits the range into 7 whole-number steps and rounds the step up if 7 steps fall short:
        ' HT=20 gives Fix(2.857)=2, and 2·7=14<20, so the step becomes 3 (covering 21); HT=14
        ' keeps 2.
        YSCALE = Fix((HT - StartY) / YScaleTicks)

        If (YSCALE * YScaleTicks) < (HT - StartY) Then
            YSCALE = YSCALE + 1
        End If

        ' InterYScale is taken from the increment before the converter runs and is not recomputed
        ' afterwards.
        InterYScale = YSCALE * 2

        ' The converter supplies the increment, tick count and start value that all later drawing
        ' and PrintPlot use, replacing the ones just computed.
        cv = New CoordinateConverter(IntensityInhr2Cmhr.Factor, StartY, YSCALE, YScaleTicks)
        YSCALE = cv.NewIncrement
        YScaleTicks = cv.NewNumOfTicks
        StartY = cv.NewStartValue

        ' Number of 5-minute X ticks; 60/5 gives 12 exactly, and a maximum that is not a multiple
        ' of 5 is rounded up to the next multiple.
        LIMIT = CShort(Int(XMAXV / SCX))
        If (LIMIT * SCX) < XMAXV Then
            LIMIT = LIMIT + 1
            If (LIMIT * SCX) >= XMAXV Then XMAXV = LIMIT * SCX
        End If

        PADX = (XMAXV) - (XMINV)
        ' The bottom margin is 0.12 of twice the axis span; e.g. StartY=0, YSCALE=3 and 7 ticks
        ' give 0.12·42 = 5.04, so PlotBottom = -5.04.
        PlotBottom = StartY - (0.12 * ((StartY + ((2 * YSCALE) * YScaleTicks)) - (StartY)))
        ' Margins of 14% left and 25% right: with X from 0 to 60, SX1 = -8.4 and SX2 = 75, leaving
        ' room for the legend written at X = LIMIT·SCX + 8.
        SX1 = XMINV - 0.14 * (PADX)
        SY1 = (StartY + 1.2 * ((YSCALE * YScaleTicks)))
        SX2 = XMAXV + 0.25 * (PADX)
        SY2 = PlotBottom
        ' SY1 is above SY2, so Y grows upward and intensities can be plotted directly as Y
        ' coordinates.
        Pic.Scale(SX1, SY1, SX2, SY2)
        Pic.ForeColor = QBColor(0)
        Pic.DrawWidth = 1
        Pic.FillStyle = 1
        '------------------------------------PLOT THE HORIZONTAL AREAS

        ' moved the rectangle drawing to another loop to avoid grid lines drawn over it
        'minimum 10 mmhr increment from trendline coefficient tool
        If InterYScale > 10 Then
            ' Halving first and then capping: InterYScale 6 stays 6, 16 becomes 8, and 10, 20 or
            ' 22 end up as 5.
            InterYScale = InterYScale / 2
        End If

        If InterYScale >= 10 Then
            InterYScale = 5
        End If

        ' For each major interval J1, the minor lines fall at J1 + k/InterYScale for k = 1 to
        ' InterYScale, so the last one lands on the next major tick; with InterYScale 6 they fall
        ' at 1/6, 2/6 … 1.
        For J1 = 0 To (YScaleTicks - 1)
            IncV = J1
            For J2 = 1 To InterYScale
                IncV = IncV + (1 / InterYScale)
                Pic.Line(XMINV, (StartY + (IncV * YSCALE)), (LIMIT * SCX), (StartY + (IncV * YSCALE)), RGB(200, 200, 200), False, False)
            Next
        Next

        '---------------------------------------PLOT THE VERTICAL MARKS
        Pic.ForeColor = QBColor(0)
        Pic.DrawWidth = 1


        ' One black vertical line per 5-minute tick from 0 to LIMIT·SCX, with its number centred
        ' just below the axis.
        For J1 = 0 To LIMIT
            Pic.Line((J1 * SCX), StartY, (J1 * SCX), (StartY + ((YSCALE * YScaleTicks))), RGB(0, 0, 0), False, False)
            Pic.CurrentX = J1 * SCX
            ' Str puts a leading space before non-negative numbers, which shifts the centring
            ' slightly.
            ASTR = Str((J1 * SCX))
            Pic.CurrentY = StartY - 0.5 * Math.Abs(Pic.TextHeight(ASTR))
            Pic.CurrentX = Pic.CurrentX - 0.5 * Pic.TextWidth(ASTR)
            Pic.Print(ASTR)
        Next J1

        '----------------------------------- PUT UP THE COMMENTS IN THE LAST LINE

        ASTR = My.Resources.idfcoeff_Int__ & UnitIntensity
        ' The Y-axis caption sits one increment above the top tick, to the left of X = -1.
        Pic.CurrentY = StartY + (YSCALE * (YScaleTicks + 1))
        Pic.CurrentX = (-1 - 0.75 * Math.Abs(Pic.TextWidth(ASTR)))
        Pic.Print(ASTR)

        ' Major lines overhang the plot by 1 unit on each side, and each value is printed at both
        ' the left and right ends.
        For J1 = 0 To YScaleTicks
            Pic.Line(XMINV - 1, StartY + J1 * YSCALE, (LIMIT * SCX) + 1, StartY + J1 * YSCALE, RGB(0, 0, 0), False, False)
            SY = StartY + J1 * YSCALE
            ' The label is the axis value times IntensityInhr2Cmhr.Factor, truncated (not rounded)
            ' to two decimals; a product of 3.456 gives Fix(345.6)/100 = 3.45.
            SY = Fix(SY * IntensityInhr2Cmhr.Factor * 100) / 100
            ASTR = VB6.Format(SY, "0.00")
            Pic.CurrentY = StartY + J1 * YSCALE + 0.5 * Math.Abs(Pic.TextHeight(ASTR))
            Pic.CurrentX = (XMINV - 1) - 1.25 * Pic.TextWidth(ASTR)
            Pic.Print(ASTR)
            Pic.CurrentY = StartY + J1 * YSCALE + 0.5 * Math.Abs(Pic.TextHeight(ASTR))
            Pic.CurrentX = (LIMIT * SCX) + 1 + Pic.TextWidth("A")
            Pic.Print(ASTR)

        Next J1

        ASTR = My.Resources.ExpressApp_Time__min_
        Pic.CurrentX = (LIMIT * SCX) - 0.5 * Math.Abs(Pic.TextWidth(ASTR))

        ' The time caption is placed 0.75 increments below the axis, under the minute numbers.
        Pic.CurrentY = StartY - 0.75 * YSCALE
        Pic.Print(ASTR)
        ' III counts legend rows down from the top; the first set that qualifies uses row III-1 =
        ' 7, at StartY + 7·YSCALE.
        III = 9
        ' Runs from case 8 down to case 1, so the legend lists sets in that order from the top.
        For X = 8 To 1 Step -1
            Select Case X
                Case 1
                    B = MODULE1.B1.EngValue
                    D = MODULE1.D1.EngValue
                    E = MODULE1.E1.EngValue
                    F = MODULE1.F1.EngValue
                    LColor = ColorTranslator.FromOle(RGB(102, 204, 51))
                    ASTR = My.Resources.idfcoeff_1_Yr
                Case 2
                    B = MODULE1.B2.EngValue
                    D = MODULE1.D2.EngValue
                    E = MODULE1.E2.EngValue
                    F = MODULE1.F2.EngValue
                    LColor = ColorTranslator.FromOle(RGB(0, 102, 0))
                    ASTR = My.Resources.idfcoeff_2_Yr
                Case 3
                    B = MODULE1.B3.EngValue
                    D = MODULE1.D3.EngValue
                    E = MODULE1.E3.EngValue
                    F = MODULE1.F3.EngValue
                    LColor = ColorTranslator.FromOle(RGB(62, 154, 222))
                    ASTR = My.Resources.idfcoeff_3_Yr
                Case 4
                    B = MODULE1.B5.EngValue
                    D = MODULE1.D5.EngValue
                    E = MODULE1.E5.EngValue
                    F = MODULE1.F5.EngValue
                    LColor = ColorTranslator.FromOle(RGB(0, 102, 204))
                    ASTR = My.Resources.idfcoeff_5_Yr
                Case 5
                    B = MODULE1.B10.EngValue
                    D = MODULE1.D10.EngValue
                    E = MODULE1.E10.EngValue
                    F = MODULE1.F10.EngValue
                    LColor = ColorTranslator.FromOle(RGB(51, 51, 102))
                    ASTR = My.Resources.idfcoeff_10_Yr
                Case 6
                    B = MODULE1.B25.EngValue
                    D = MODULE1.D25.EngValue
                    E = MODULE1.E25.EngValue
                    F = MODULE1.F25.EngValue
                    LColor = ColorTranslator.FromOle(RGB(153, 0, 0))
                    ASTR = My.Resources.idfcoeff_25_Yr
                Case 7
                    B = MODULE1.B50.EngValue
                    D = MODULE1.D50.EngValue
                    E = MODULE1.E50.EngValue
                    F = MODULE1.F50.EngValue
                    LColor = ColorTranslator.FromOle(RGB(255, 204, 0))
                    ASTR = My.Resources.idfcoeff_50_Yr
                Case 8
                    B = MODULE1.B100.EngValue
                    D = MODULE1.D100.EngValue
                    E = MODULE1.E100.EngValue
                    F = MODULE1.F100.EngValue
                    LColor = ColorTranslator.FromOle(RGB(153, 102, 0))
                    ASTR = My.Resources.idfcoeff_100_Yr
            End Select
            'PLOT ONLY IF VALUES ARE OTHER THAN ZERO
            If B <> 0 And E <> 0 Then
                ' The legend needs both B and E nonzero, while the curve below is skipped only
                ' when B, D and E are all zero; a set with zero B but nonzero D is drawn with no
                ' legend entry.
                III = III - 1
                Pic.ForeColor = ColorTranslator.ToOle(LColor)
                Pic.Font = VB6.FontChangeBold(Pic.Font, True)
                ' Each entry sits one increment below the previous one, raised half a text height
                ' so that it sits on its gridline.
                Pic.CurrentY = StartY + (III - 1) * YSCALE + 0.5 * Math.Abs(Pic.TextHeight(ASTR))
                Pic.CurrentX = LIMIT * SCX + 8
                Pic.Print(ASTR)
                Pic.Font = VB6.FontChangeBold(Pic.Font, False)

            End If

            ' The pen colour is set whether or not a legend entry was written, so every curve uses
            ' its own colour.
            Pic.ForeColor = ColorTranslator.ToOle(LColor)
            Pic.DrawWidth = 2
            TCX = 2
            Do


                ' Same evaluation as the first pass, so the curves reach at most YMAXV.
                If B = 0 And D = 0 And E = 0 Then
                    Iy = 0
                    Ix = 0
                Else

                    If TCX < j Then
                        T = j
                    Else
                        T = TCX
                    End If

                    Select Case MODULE1.IDFType
                        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
                            'FHA
                            Iy = B / ((T + D) ^ E)
                        Case Else
                            'BALLPARK
                            LnTCX = Math.Log(T) / Math.Log(2.718282)
                            Iy = B + D * LnTCX + E * LnTCX ^ 2 + F * LnTCX ^ 3
                    End Select

                    Ix = TCX
                End If

                'FILL THE FIRST POINT
                If TCX = 2 Then
                    ' The 2-minute point only positions the pen; nothing is drawn for it.
                    Pic.CurrentX = Ix
                    Pic.CurrentY = Iy
                Else
                    ' Each later minute extends the curve from the pen's current position to (Ix,
                    ' Iy).
                    Pic.Line(Ix, Iy, -1) 'DRAW THE LINE
                End If

                TCX = TCX + 1
            Loop Until TCX > 60
        Next X 'PLOT A NEW FEATURE

    End Sub

    ''' <summary>
    ''' Sends the chart to MainMenu.Printer, reusing the scale fields set by PlotIDF; in monochrome
    ''' mode it tells the curves apart by line style and width instead of colour.
    ''' </summary>
    Private Sub PrintPlot()
        Dim J1, J2, X, III As Short
        Dim SY As Single
        Dim ASTR, ASTR1 As String
        Dim j As Object
        Dim JS, JT As Short

        j = Nothing

        ' JS and JT hold DrawStyle and DrawWidth for the monochrome curves; here they start as
        ' solid and width 1.
        If PrintMono = 1 Then JS = 0 : JT = 1

        If PrintMono = 1 Then JS = 0 : JT = 1
        ' PrintLandscape = 1 selects landscape; any other value prints portrait.
        If PrintLandscape = 1 Then
            MainMenu.Printer.Orientation = PrinterObjectConstants.vbPRORLandscape
        Else
            MainMenu.Printer.Orientation = PrinterObjectConstants.vbPRORPortrait
        End If


        ' Uses the same world coordinates as the screen plot, so every position below matches
        ' PlotIDF.
        MainMenu.Printer.Scale(SX1, SY1, SX2, SY2)
        MainMenu.Printer.FontSize = 10
        MainMenu.Printer.ForeColor = QBColor(0)
        MainMenu.Printer.DrawWidth = 1
        MainMenu.Printer.DrawStyle = 0
        MainMenu.Printer.FillStyle = 1
        For J1 = 0 To (YScaleTicks - 1)
            IncV = J1
            For J2 = 1 To InterYScale
                IncV = IncV + (1 / InterYScale)
                MainMenu.Printer.Line(XMINV, (StartY + (IncV * YSCALE)), (LIMIT * SCX), (StartY + (IncV * YSCALE)), RGB(200, 200, 200), False, False)
            Next
        Next

        '-----------------------PLOT THE X TICK MARKS
        '-------------------------------------------------------------SET UP THE X SCALE
        MainMenu.Printer.ForeColor = QBColor(0)
        MainMenu.Printer.DrawWidth = 1

        For J1 = 0 To LIMIT
            MainMenu.Printer.Line(J1 * SCX, StartY, J1 * SCX, (StartY + (YSCALE * YScaleTicks)), RGB(0, 0, 0), False, False)
            MainMenu.Printer.CurrentX = J1 * SCX
            ASTR = Str((J1 * SCX))
            MainMenu.Printer.CurrentY = StartY - 0.5 * Math.Abs(MainMenu.Printer.TextHeight(ASTR))
            MainMenu.Printer.CurrentX = MainMenu.Printer.CurrentX - 0.5 * MainMenu.Printer.TextWidth(ASTR)
            MainMenu.Printer.Write(ASTR)
        Next J1
        ASTR = My.Resources.idfcoeff_Int__ & UnitIntensity
        ' Unlike the screen, the Y caption goes half an increment above the top tick and is
        ' shifted left by half its width.
        MainMenu.Printer.CurrentY = StartY + (YSCALE * (YScaleTicks + 0.5))
        MainMenu.Printer.CurrentX = XMINV - 1 - 0.5 * Math.Abs(MainMenu.Printer.TextWidth(ASTR))
        MainMenu.Printer.Write(ASTR)

        For J1 = 0 To YScaleTicks
            MainMenu.Printer.Line(XMINV - 1, StartY + J1 * YSCALE, (LIMIT * SCX) + 1, StartY + J1 * YSCALE, RGB(0, 0, 0), False, False)
            SY = StartY + J1 * YSCALE
            SY = Fix(SY * IntensityInhr2Cmhr.Factor * 100) / 100
            ASTR = VB6.Format(SY, "0.00")
            MainMenu.Printer.CurrentY = StartY + J1 * YSCALE + 0.5 * Math.Abs(MainMenu.Printer.TextHeight(ASTR))
            MainMenu.Printer.CurrentX = (XMINV - 1) - 1.25 * MainMenu.Printer.TextWidth(ASTR)
            MainMenu.Printer.Write(ASTR)

            MainMenu.Printer.CurrentY = StartY + J1 * YSCALE + 0.5 * Math.Abs(MainMenu.Printer.TextHeight(ASTR))
            MainMenu.Printer.CurrentX = (LIMIT * SCX) + 1 + MainMenu.Printer.TextWidth("A")
            MainMenu.Printer.Write(ASTR)
        Next J1

        ASTR = My.Resources.ExpressApp_Time__min_

        MainMenu.Printer.CurrentX = (LIMIT * SCX) - 0.5 * Math.Abs(MainMenu.Printer.TextWidth(ASTR))
        ' The time caption sits half an increment below the axis here, against 0.75 on screen.
        MainMenu.Printer.CurrentY = StartY - 0.5 * YSCALE
        MainMenu.Printer.Write(ASTR)

        III = 9
        For X = 8 To 1 Step -1
            Select Case X
                Case 1
                    B = MODULE1.B1.EngValue
                    D = MODULE1.D1.EngValue
                    E = MODULE1.E1.EngValue
                    F = MODULE1.F1.EngValue
                    ' DrawStyle 0 is solid, 1 dash, 2 dot, 3 dash-dot and 4 dash-dot-dot; cases 1,
                    ' 3, 7 and 8 are solid and differ by width (1, 3, 6, 6) and, for 7 and 8, by
                    ' grey level.
                    JS = 0 : JT = 1 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(102, 204, 51))
                    ASTR = My.Resources.idfcoeff_1_Yr
                Case 2
                    B = MODULE1.B2.EngValue
                    D = MODULE1.D2.EngValue
                    E = MODULE1.E2.EngValue
                    F = MODULE1.F2.EngValue
                    JS = 4 : JT = 1 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(0, 102, 0))
                    ASTR = My.Resources.idfcoeff_2_Yr
                Case 3
                    B = MODULE1.B3.EngValue
                    D = MODULE1.D3.EngValue
                    E = MODULE1.E3.EngValue
                    F = MODULE1.F3.EngValue
                    JS = 0 : JT = 3 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(62, 154, 222))
                    ASTR = My.Resources.idfcoeff_3_Yr
                Case 4
                    B = MODULE1.B5.EngValue
                    D = MODULE1.D5.EngValue
                    E = MODULE1.E5.EngValue
                    F = MODULE1.F5.EngValue
                    JS = 1 : JT = 1 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(0, 102, 204))
                    ASTR = My.Resources.idfcoeff_5_Yr
                Case 5
                    B = MODULE1.B10.EngValue
                    D = MODULE1.D10.EngValue
                    E = MODULE1.E10.EngValue
                    F = MODULE1.F10.EngValue
                    JS = 2 : JT = 1 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(51, 51, 102))
                    ASTR = My.Resources.idfcoeff_10_Yr
                Case 6
                    B = MODULE1.B25.EngValue
                    D = MODULE1.D25.EngValue
                    E = MODULE1.E25.EngValue
                    F = MODULE1.F25.EngValue
                    JS = 3 : JT = 1 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(153, 0, 0))
                    ASTR = My.Resources.idfcoeff_25_Yr
                Case 7
                    B = MODULE1.B50.EngValue
                    D = MODULE1.D50.EngValue
                    E = MODULE1.E50.EngValue
                    F = MODULE1.F50.EngValue
                    JS = 0 : JT = 6 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(255, 204, 0))
                    ASTR = My.Resources.idfcoeff_50_Yr
                Case 8
                    B = MODULE1.B100.EngValue
                    D = MODULE1.D100.EngValue
                    E = MODULE1.E100.EngValue
                    F = MODULE1.F100.EngValue
                    JS = 0 : JT = 6 'FOR MONOCHROME
                    LColor = ColorTranslator.FromOle(RGB(153, 102, 0))
                    ASTR = My.Resources.idfcoeff_100_Yr
            End Select

            'PLOT ONLY IF VALUES ARE OTHER THAN ZERO
            If B <> 0 And E <> 0 Then
                III = III - 1
                ' Any nonzero PrintMono prints the legend text in black.
                If PrintMono Then
                    MainMenu.Printer.ForeColor = QBColor(0)
                Else
                    MainMenu.Printer.ForeColor = ColorTranslator.ToOle(LColor)
                End If
                MainMenu.Printer.FontBold = True
                MainMenu.Printer.CurrentY = StartY + (III - 1) * YSCALE + 0.5 * Math.Abs(MainMenu.Printer.TextHeight(ASTR)) '3#: BUMP THEM UP FROM THE LINE
                MainMenu.Printer.CurrentX = LIMIT * SCX + 8
                MainMenu.Printer.Write(ASTR)
                MainMenu.Printer.FontBold = False
            End If

            TCX = 2
            Do

                If B = 0 And D = 0 And E = 0 Then
                    Iy = 0
                    Ix = 0
                Else

                    If TCX < j Then
                        T = j
                    Else
                        T = TCX
                    End If

                    Select Case MODULE1.IDFType
                        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
                            'FHA
                            Iy = B / ((T + D) ^ E)
                        Case Else
                            'BALLPARK
                            LnTCX = Math.Log(T) / Math.Log(2.718282)
                            Iy = B + D * LnTCX + E * LnTCX ^ 2 + F * LnTCX ^ 3
                    End Select

                    Ix = TCX
                End If

                'FILL THE FIRST POINT
                If TCX = 2 Then
                    MainMenu.Printer.CurrentX = Ix
                    MainMenu.Printer.CurrentY = Iy
                Else

                    ' Style and width are reapplied at every segment, because the legend swatch
                    ' and the other sets change them.
                    If PrintMono Then
                        MainMenu.Printer.DrawStyle = JS
                        MainMenu.Printer.DrawWidth = JT

                        ' Cases 7 and 8 share style and width, so they are told apart by grey
                        ' (QBColor 8) and dark grey (64,64,64); the others are black.
                        If X = 7 Then
                            LColor = ColorTranslator.FromOle(QBColor(8))
                        ElseIf X = 8 Then
                            LColor = ColorTranslator.FromOle(RGB(64, 64, 64))
                        Else
                            LColor = ColorTranslator.FromOle(QBColor(0))
                        End If

                        ' relativeStart True with offset (0,0) starts the segment at the current
                        ' pen position, joining it to the previous point.
                        MainMenu.Printer.Line(True, 0, 0, False, Ix, Iy, ColorTranslator.ToOle(LColor), False, False)
                        ' After the 60-minute segment, a short horizontal swatch is drawn in the
                        ' set's style from LIMIT·SCX + 5.75 to LIMIT·SCX + 8.25 at its legend row
                        ' (65.75 to 68.25 when the axis ends at 60); Ix and Iy are overwritten,
                        ' but the loop ends right after.
                        If TCX = 60 And B <> 0 And E <> 0 Then
                            MainMenu.Printer.CurrentY = StartY + (III - 1) * YSCALE
                            MainMenu.Printer.CurrentX = LIMIT * SCX + 5.75
                            Ix = LIMIT * SCX + 8.25
                            Iy = MainMenu.Printer.CurrentY
                            MainMenu.Printer.Line(True, 0, 0, False, Ix, Iy, ColorTranslator.ToOle(LColor), False, False)
                        End If
                    Else
                        MainMenu.Printer.DrawStyle = 0
                        MainMenu.Printer.DrawWidth = 9
                        MainMenu.Printer.Line(True, 0, 0, False, Ix, Iy, ColorTranslator.ToOle(LColor), False, False)
                    End If
                End If

                TCX = TCX + 1
            Loop Until TCX > 60
        Next X 'PLOT A NEW FEATURE


        '-----------------------------------------------------------------PLACE THE TEXT
        'SET FONTS


        MainMenu.Printer.FontName = "Arial"


        MainMenu.Printer.DrawWidth = 4
        MainMenu.Printer.ForeColor = QBColor(0)
        ' Switches to a 0-100 page grid with Y growing downward, so the frame and titles are
        ' placed in percent of the page, independent of the data scale.
        MainMenu.Printer.Scale(0, 0, 100, 100)
        MainMenu.Printer.FillStyle = 1
        ' Draws an unfilled frame from (3,5) to (98,96) around the chart.
        MainMenu.Printer.Line(3, 5, 98, 96, -1, True, False)

        MainMenu.Printer.FontSize = 10
        ASTR1 = My.Resources.idfcoeff_IDF_file__ & IDFTITLE
        MainMenu.Printer.FontBold = False
        ' Right-aligns the file caption at X = 98, measured at the 10-point size it is written in.
        MainMenu.Printer.CurrentX = 98 - MainMenu.Printer.TextWidth(ASTR1)
        MainMenu.Printer.CurrentY = 2
        MainMenu.Printer.FontSize = 10
        MainMenu.Printer.Write(ASTR1)

        MainMenu.Printer.FontSize = 8
        ' The application title is measured at 8 points and right-aligned at the bottom edge.
        MainMenu.Printer.CurrentX = 98 - MainMenu.Printer.TextWidth(My.Application.Info.Title)
        MainMenu.Printer.CurrentY = 97
        MainMenu.Printer.Write(My.Application.Info.Title)
        MainMenu.Printer.CurrentX = 3
        MainMenu.Printer.CurrentY = 1

        ' The main heading is written bold at 18 points from (3,1), the position set just above.
        MainMenu.Printer.FontBold = True
        MainMenu.Printer.FontSize = 18
        MainMenu.Printer.Write(My.Resources.idfcoeff_Hydraflow_IDF_Curves)

        MainMenu.Printer.FontSize = 10


    End Sub

#End Region

End Class
