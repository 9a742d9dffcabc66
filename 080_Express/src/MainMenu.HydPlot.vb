' Draws a hydrograph chart onto the Pic1 drawing surface for the current Sc. When
' HydCurrentCalc(Sc) is False or DiagBut is checked, it centres one stock Pic2 image instead and
' returns. When PCBut is checked, the performance-curve routine draws the chart. Otherwise, unless
' zoom is active, it derives axis ranges from the peak flow and point count, rounds the time and
' flow tick steps, and converts the flow scale through CoordinateConverter, leaving SX1..SY2,
' StartY, YSCALE and LIMIT in shared state for the drawing steps. It then draws the grid, labels,
' inflow curve, optional storage fill and outflow curve, selected-row markers, legend and an
' optional cumulative volume curve.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Public Sub PlotHyd()

        Dim XPIX As Single, YPIX As Single, JN As Single, JZ As Single, YPIX2 As Single
        Dim incPWU As Single, incPWD As Single
        Dim I As Short, IV As Short, IW As Short, PN As Short, Igrid As Short, KIN As Object, KOUT As Object, TPS As Object

        'Reset the PicWindow
        Pic1.CreateHydroGraphics()

        Dim FACT As Object = 1

        Dim GNum As String = "#,##0"
        Dim TimeFormat As String

        'Ploting colors of the runoff hydrograph area
        HydColorIn = RGB(0, 102, 204) 'Inflow
        HydColorOut = RGB(255, 51, 0) 'Ouflow
        HydReqStorColor = RGB(62, 154, 222) 'The required storage area between the hydrographs
        HydVolColor = RGB(153, 102, 0)

        ' Hides every Pic2 image so that at most the one chosen below is visible.
        For I = 0 To PicIndex
            Pic2(I).Visible = False
        Next I

        ' With no current result to plot, the chart area shows a placeholder picture rather than
        ' axes, and the zoom and redraw buttons are disabled.
        If (HydCurrentCalc(Sc) = False) Or (DiagBut.Checked = True) Then

            Me.SCROLLX.Visible = ImZoomed
            Me.SCROLLY.Visible = ImZoomed
            ScrollPanel.Visible = ImZoomed

            ZOOMOUTBUT.Enabled = False
            ZOOMBUT.Enabled = False
            REDRAW.Enabled = False

            Pic1.Width = Panel.Width
            Pic1.Height = TwipsToPixelsY(Pic1Ht)
            Pic1.Cls()
            Pic1.Scale()

            ' The placeholder image depends on the performance-curve option first, then on the
            ' hydrograph method; a method not listed leaves PictureIndex unchanged.
            If PCBut.Checked Then
                PictureIndex = 20
            Else
                Select Case HydType(Sc)
                    Case ExpressEnums.EnumHydType.ExpressApp_SCS
                        PictureIndex = 17
                    Case ExpressEnums.EnumHydType.ExpressApp_Rational
                        PictureIndex = 16
                    Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                        PictureIndex = 27
                End Select
            End If

            ' Centres the image by taking half the difference between the Pic1 and image sizes in
            ' twips, then converting back to pixels.
            Pic2(PictureIndex).Left = TwipsToPixelsX((PixelsToTwipsX(Pic1.Width) - PixelsToTwipsX(Pic2(PictureIndex).Width)) * 0.5)
            Pic2(PictureIndex).Top = TwipsToPixelsY((PixelsToTwipsY(Pic1.Height) - PixelsToTwipsY(Pic2(PictureIndex).Height)) * 0.5)

            Pic2(PictureIndex).Visible = True

            Exit Sub
        Else
            Pic1.Cls()
            REDRAW.Enabled = True
            ZOOMOUTBUT.Enabled = True
            ZOOMBUT.Enabled = True
        End If

        ' Errors raised before this point, including in the placeholder branch, are not routed to
        ' PlotHydError.
        On Error GoTo PlotHydError

        'Performance curve plots are drawn separately
        If PCBut.Checked = True Then
            HydPCurvePlot()
            Exit Sub
        End If

        'Set scales in Inch/(Flow/DT) scaling factors
        If ZoomOn = False And ImZoomed = False Then

            'Set the default Pic1.Scale parameters for plotting all the hydrograph components
            YMAXV = -1000
            YMINV = 0
            XMAXV = 0
            XMINV = TPS * SCX
            If XMINV < 0 Then XMINV = 0

            YMAXV = QPK(Sc).EngValue
            PN = HydNPoints
            XMAXV = PN

            QMx = YMAXV
            ' Rounds the peak up past the next whole unit. For example, a peak of 42.3 gives an
            ' axis top of 43.
            YMAXV = Fix(YMAXV + 1) 'Add 1 to the largest flow rate to provide "white space" on the y-axis
            DATUM = YMINV
            HT = YMAXV

            Pic1.Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(Pic1.Font, 8)
            Pic1.DrawStyle = 0 'solid line
            Pic1.FillStyle = 0 'solid fill
            Pic1.FillColor = RGB(0, 0, 255) 'blue fill color
            Pic1.Cls()

            PADX = XMAXV - XMINV
            Pic1.DrawWidth = 1

            ' Chooses the time tick spacing in points as about a tenth of the point count, rounded
            ' to tens, and to hours for long storms. For example, 720 points gives 72, then 70,
            ' then 60. CShort rounds halves to even, so a value such as 30 becomes 0 at the hour
            ' step and falls back to 5.
            If STDUR(Sc) >= 6 Then
                SCX = CShort(PN / 10)
                SCX = CShort(SCX / 10) * 10
                SCX = CShort(SCX / 60) * 60
                If SCX <= 0 Then SCX = 5
            Else
                SCX = CShort(PN / 10)
                SCX = CShort(SCX / 10) * 10
                If SCX <= 0 Then SCX = 5
            End If

            YScaleTicks = 7 'Number of tick marks on the vertical axis

            ' Picks a round flow step from about seven ticks. For a peak of 42.3 (HT 43), YSCALE
            ' is 6, then 7, then rounds to 10. YScaleTicks becomes 5, so the axis runs from 0 to
            ' 50. The later checks trim or add a tick so the top stays just above the peak.
            StartY = Fix(DATUM)
            YSCALE = Fix((HT - StartY) / YScaleTicks)
            If YSCALE * YScaleTicks < HT - StartY Then YSCALE += 1
            If YSCALE > 5 And YSCALE < 100 Then YSCALE = CShort(YSCALE / 10) * 10
            YScaleTicks = CShort((HT - StartY) / YSCALE) + 1
            If YSCALE * (YScaleTicks - 1) >= HT - StartY Then YScaleTicks = YScaleTicks - 1
            If YSCALE * YScaleTicks <= HT - StartY Then YScaleTicks = YScaleTicks + 1
            If YSCALE * (YScaleTicks - 1) > QMx And YScaleTicks > 1 Then YScaleTicks = YScaleTicks - 1

            'If flow rate is less than 1 or 0.5 cfs, recalculate YSCALE by multiplying by a factor of 10,
            'this should allow for better view of plot

            If YScaleTicks = 1 Then YScaleTicks = 10 : YSCALE = 0.1
            If YScaleTicks = 10 And QMx < 0.5 Then YScaleTicks = 10 : YSCALE = 0.05
            If YScaleTicks = 10 And QMx < 0.1 Then YScaleTicks = 10 : YSCALE = 0.01

            ' Keeps the step from before unit conversion. It later sets the number of minor grid
            ' lines.
            InterYScale = YSCALE

            'Convert the vertical scale to the display units
            Dim CVar As New CoordinateConverter(FlowCfs2Cms.Factor, StartY, YSCALE, YScaleTicks)

            YSCALE = CVar.NewIncrement
            YScaleTicks = CVar.NewNumOfTicks
            StartY = CVar.NewStartValue

            ' Rounds the time axis up to a whole number of ticks. For 288 points with SCX 30,
            ' LIMIT is 9, then 10, so the axis ends at 300.
            LIMIT = Int(XMAXV / SCX)
            If LIMIT * SCX < XMAXV Then
                LIMIT += 1
                If LIMIT * SCX >= XMAXV Then XMAXV = LIMIT * SCX
            End If

            LIMIT += KIN

            XMAXV = LIMIT * SCX 'Set the maximum value in the time scale to the approporate increment that matches the minor tick marks

            ' The time axis is capped at one less than Module1.PN, so the axis never passes that
            ' limit.
            PN = XMAXV
            If PN > (Module1.PN - 1) Then
                PN = Module1.PN - 1
                XMAXV = PN
            End If

            PADX = XMAXV - XMINV

            ' Leaves a third of the axis height below StartY for time labels and the legend.
            PlotBottom = StartY - 0.33 * (YSCALE * YScaleTicks)

            '(XMin , YMin , XMax , Ymax)
            SX1 = XMINV - 0.14 * PADX
            SY1 = StartY + 1.25 * (YSCALE * YScaleTicks)
            SX2 = XMAXV + 0.15 * PADX
            SY2 = PlotBottom

        End If

        'Set the Pic1 width
        If ImZoomed = False Then
            Pic1.Width = Panel.Width
            Pic1.Height = TwipsToPixelsY(Pic1Ht)
        Else
            ' When zoomed, Pic1 is narrowed to make room for the vertical scrollbar, and both
            ' scrollbars are laid along Pic1's right and bottom edges.
            Pic1.Width = TwipsToPixelsX(PixelsToTwipsX(Me.Width) - PixelsToTwipsX(Grid.Left) - PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * PixelsToTwipsX(Me.SCROLLY.Width))
            Pic1.Height = TwipsToPixelsY(Pic1Ht - PixelsToTwipsY(Me.SCROLLX.Height))

            SCROLLY.Left = TwipsToPixelsX(PixelsToTwipsX(Pic1.Left) + PixelsToTwipsX(Pic1.Width))
            SCROLLY.Top = Pic1.Top
            SCROLLY.Height = Pic1.Height

            SCROLLX.Left = Pic1.Left
            SCROLLX.Top = TwipsToPixelsY(PixelsToTwipsY(Pic1.Top) + PixelsToTwipsY(Pic1.Height))

            SCROLLX.Width = Pic1.Width
        End If

        Me.SCROLLX.Visible = ImZoomed
        Me.SCROLLY.Visible = ImZoomed

        ' ScrollPanel fills the corner where the two scrollbars meet.
        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height
        ScrollPanel.Visible = ImZoomed

        'Set the Pic1.Scale parameters for only the hydrograph components
        Pic1.Scale()
        Pic1.Scale(SX1, SY1, SX2, SY2)

        Pic1.ForeColor = QBColor(0) 'black

        'Draw the horizontal grid on Pic1
        Pic1.DrawWidth = 1

        Pic1.FillStyle = 1 'Transparent fill

        ' Limits the minor grid lines per flow step to at most 5. A step of 10 gives 5 lines, one
        ' every 2 units. A step of 1 with more than one tick also gets 5.
        If InterYScale > 6 Then InterYScale = YSCALE / 2
        If InterYScale > 6 Then InterYScale = YSCALE / 3
        If InterYScale > 5 Then InterYScale = 5
        If InterYScale = 1 And YScaleTicks > 1 Then InterYScale = 5

        ' Each pass adds 1/InterYScale of a step to IncV, so the light lines split each major flow
        ' step evenly and the last one falls on the next major line.
        For IV = 0 To YScaleTicks - 1
            IncV = IV
            'add lines to increase resolution of horizontal grid
            For IW = 1 To InterYScale
                IncV = IncV + (1 / InterYScale)
                Pic1.Line(XMINV, StartY + IncV * YSCALE, (LIMIT * SCX), StartY + IncV * YSCALE, RGB(200, 200, 200), , 0)
            Next IW
        Next IV

        'Set the time in hours or minutes
        If STDUR(Sc) >= 6 Then
            TimeUnit = 60
        Else
            TimeUnit = 1
        End If

        'Set the number format for the time axis numbers
        If TimeUnit = 60 Then
            ' Hour labels drop the decimal once the axis spans a day or more. For example, 300
            ' points at 5 minutes is 25 hours, so the format is "0".
            If (LIMIT * SCX - XMINV) * DUR(Sc) / TimeUnit >= 24 Then
                TimeFormat = "0"
            Else
                TimeFormat = "0.0"
            End If
        Else
            TimeFormat = "0"
        End If

        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1

        'Draw and label the horizontal axis
        For XPIX = 0 To LIMIT
            If (XPIX * SCX) >= XMINV Then
                Pic1.Line((XPIX * SCX), StartY, (XPIX * SCX), StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), , 0)
                Pic1.CurrentX = (XPIX * SCX)
                GridText = VB6.Format((XPIX * SCX) * DUR(Sc) / TimeUnit, TimeFormat)
                Pic1.CurrentY = StartY - 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = Pic1.CurrentX - 0.5 * Pic1.TextWidth(GridText)
                Pic1.Print(GridText)
            End If
        Next XPIX

        'Draw and label the vertical axis
        GridText = String.Format(My.Resources.Resources.ExpressApp_Q_format_0, UnitQ)
        Pic1.CurrentY = StartY + YSCALE * (YScaleTicks * 1.2) - 0.75 * System.Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV - 0.01 * PADX - System.Math.Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)

        ' Draws one horizontal axis line per flow tick. Each value is converted with
        ' FlowCfs2Cms.Factor and truncated to four decimals for the left-hand label.
        For YPIX = 0 To YScaleTicks
            Pic1.Line(XMINV - 0.01 * PADX, StartY + YPIX * YSCALE, (LIMIT * SCX) + 0.01 * PADX, StartY + YPIX * YSCALE, RGB(0, 0, 0), , 0) 'Vertical Axis
            JN = StartY + YPIX * YSCALE
            JN = Fix(JN * FlowCfs2Cms.Factor * 10000) / 10000
            GridText = VB6.Format(JN, UnitFormat)
            Pic1.CurrentY = StartY + YPIX * YSCALE + 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = XMINV - 0.01 * PADX - 1.25 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)

            Pic1.CurrentY = StartY + YPIX * YSCALE + 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
            ' The right-hand label repeats the flow, or shows a percentage of total volume when
            ' VolumeOn is set. With 5 ticks, that gives 0, 20, 40, 60, 80 and 100.
            Pic1.CurrentX = (LIMIT * SCX) + 0.01 * PADX + Pic1.TextWidth("A")
            If VolumeOn = True Then
                GridText = VB6.Format(CShort(YPIX / YScaleTicks * 100), "0")
            End If
            Pic1.Print(GridText)
        Next YPIX


        'Edit menu "Show Volume", chosen here
        If VolumeOn = True Then
            GridText = My.Resources.Resources.MainMenu_Vol____
        Else
            GridText = String.Format(My.Resources.Resources.ExpressApp_Q_format_0, UnitQ)
        End If

        ' Heads the right-hand column with either the volume caption or the flow units, matching
        ' the labels just printed.
        Pic1.CurrentY = StartY + YSCALE * (YScaleTicks * 1.2) - 0.75 * System.Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = (LIMIT * SCX) + 0.01 * PADX + Pic1.TextWidth("A")
        Pic1.Print(GridText)

        'Add the time units to the time axis near the maximum
        Dim TimeText As String
        If TimeUnit = 60 Then
            TimeText = My.Resources.Resources.MainMenu_Time__hrs_
        Else
            TimeText = My.Resources.Resources.ExpressApp_Time__min_
        End If
        GridText = TimeText
        ' The time unit caption sits at the right end of the time axis, below the tick numbers.
        Pic1.CurrentX = LIMIT * SCX
        Pic1.CurrentY = StartY - 1.5 * Math.Abs(Pic1.TextHeight(GridText))
        Pic1.Print(TimeText)

        'Add the name and the frequency to the top of the grid
        Pic1.Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(Pic1.Font, True)
        Pic1.Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(Pic1.Font, 10)
        GridText = HydName
        Pic1.CurrentY = StartY + YSCALE * (YScaleTicks * 1.25) - 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV + 0.5 * PADX - 0.5 * Pic1.TextWidth(GridText)
        Pic1.Print(GridText)

        Pic1.Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(Pic1.Font, False)

        Pic1.Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeSize(Pic1.Font, 8)
        GridText = String.Format(My.Resources.Resources.MainMenu__0__yr_frequency, Microsoft.VisualBasic.Compatibility.VB6.Format(FI(Sc), "0"))
        Pic1.CurrentY = StartY + YSCALE * (YScaleTicks * 1.15) - 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV + 0.5 * PADX - 0.5 * Pic1.TextWidth(GridText)
        Pic1.Print(GridText)

        'starting position of hyd
        Pic1.DrawWidth = 3
        ' Setting CurrentX and CurrentY first gives the single-point Line calls below their
        ' starting point, so the curve begins at XMINV.
        Pic1.CurrentX = XMINV
        Pic1.CurrentY = StartY + Hyd(XMINV)

        'Plot the inflow hydrograph
        For IW = XMINV To HydNPoints
            YPIX = StartY + Hyd(IW)
            XPIX = IW
            Pic1.Line(XPIX, YPIX, HydColorIn)
        Next IW

        ' The storage fill and outflow curve appear only when a positive target flow exists and
        ' ErrorCalcStop is False.
        If (QTarget(Sc).EngValue > 0) And (ErrorCalcStop = False) Then

            ' Draws the storage area as vertical strokes every SCX/6 points, with at least 1,
            ' wherever inflow lies above outflow. For example, SCX 30 gives a stroke every 5
            ' points.
            IV = SCX / 6
            If IV < 1 Then IV = 1
            'draws in the required storage area
            Pic1.DrawWidth = 1
            For IW = XMINV To HydNPoints Step IV
                YPIX = StartY + Hyd(IW)
                XPIX = IW
                YPIX2 = StartY + HOut(IW)
                If YPIX > YPIX2 Then
                    Pic1.Line(XPIX, YPIX, XPIX, YPIX2, HydReqStorColor, , 0)
                End If
            Next IW
            Pic1.DrawWidth = 3

            'starting position of hyd
            Pic1.CurrentX = XMINV
            Pic1.CurrentY = StartY + HOut(XMINV)
            ' The outflow curve uses every second point for the SCS method and every point
            ' otherwise.
            If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                IV = 2
            Else
                IV = 1
            End If

            'Plot the the outflow hydrograph
            For IW = XMINV To HydNPoints Step IV
                YPIX = StartY + HOut(IW)
                XPIX = IW
                Pic1.Line(XPIX, YPIX, HydColorOut)
            Next IW

        End If


        'Marks the point of the row selected in the grid
        IW = CShort(GridCR.RowSel - 3)
        If IW >= 0 Then
            If IW > HydNPoints Then IW = HydNPoints
            'Plots the inflow point
            Pic1.DrawWidth = 3
            Pic1.FillColor = HydColorOut
            Pic1.FillStyle = 0
            YPIX = StartY + Hyd(IW)
            XPIX = IW
            ' The marker radius is 0.4% of the scale width, so its size follows zoom. The inflow
            ' dot is filled with HydColorOut and the outflow dot with HydColorIn.
            Pic1.Circle(XPIX, YPIX, 0.004 * Pic1.ScaleWidth, HydColorOut, , , 1)
            If (QTarget(Sc).EngValue > 0) And (ErrorCalcStop = False) Then
                Pic1.DrawWidth = 3
                Pic1.FillColor = HydColorIn
                Pic1.FillStyle = 0
                YPIX = StartY + HOut(IW)
                XPIX = IW
                Pic1.Circle(XPIX, YPIX, 0.004 * Pic1.ScaleWidth, HydColorIn, , , 1)
            End If
        End If
        Pic1.DrawWidth = 3
        '***This plots the legend labels
        GridText = String.Format(My.Resources.Resources.MainMenu___Runoff_Hyd___Qp____0___1_, VB6.Format(QPK(Sc).Value, UnitFormat), UnitQ)
        ' Volume text is added to the inflow legend only when there is no target flow and the
        ' volume curve is off. Acre-feet are shown for non-SI units by dividing cubic feet by
        ' 43560.
        If QTarget(Sc).EngValue <= 0 And VolumeOn = False Then
            GridText = GridText & "; " & String.Format(My.Resources.Resources.MainMenu_Hyd__Volume____0___1_, VB6.Format(VOL(Sc).Value / FACT, GNum), UnitVol)
            If UnitConvertersManager.IsSI = False Then
                GridText = GridText & "; " & String.Format(My.Resources.Resources.MainMenu__0___acft_, VB6.Format(VOL(Sc).EngValue / 43560, "0.000"))
            End If
        End If

        ' The legend line sits 3.5 text heights below StartY, beginning with a colour sample 5% of
        ' the axis width long. Each entry then advances CurrentX past its text so the next entry
        ' follows on the same row.
        Pic1.CurrentY = StartY - 3.5 * System.Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV
        YPIX = Pic1.CurrentY
        XPIX = Pic1.CurrentX + 0.05 * PADX
        Pic1.Line(Pic1.CurrentX, Pic1.CurrentY, XPIX, YPIX, HydColorIn, , 0)
        Pic1.CurrentY = Pic1.CurrentY + 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
        Pic1.Print(GridText)


        Pic1.CurrentX = Pic1.CurrentX + Pic1.TextWidth(GridText)
        If QTarget(Sc).EngValue > 0 And ErrorCalcStop = False Then
            GridText = My.Resources.Resources.MainMenu___Outflow_Hyd_
            Pic1.CurrentY = StartY - 3.5 * System.Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = Pic1.CurrentX + 0.05 * PADX
            YPIX = Pic1.CurrentY
            XPIX = Pic1.CurrentX + 0.05 * PADX
            Pic1.Line(Pic1.CurrentX, Pic1.CurrentY, XPIX, YPIX, HydColorOut, , 0)
            Pic1.CurrentY = Pic1.CurrentY + 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
            Pic1.Print(GridText)
            Pic1.CurrentX = Pic1.CurrentX + Pic1.TextWidth(GridText)
            ' The storage swatch is a filled box 8% wide and 0.7 text heights tall. The fill
            ' settings are put back to solid blue at width 3 afterwards.
            Pic1.CurrentY = StartY - 3.8 * System.Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = Pic1.CurrentX + 0.05 * PADX
            YPIX = Pic1.CurrentY + 0.7 * System.Math.Abs(Pic1.TextHeight(GridText))
            XPIX = Pic1.CurrentX + 0.08 * PADX
            Pic1.FillColor = HydReqStorColor
            Pic1.FillStyle = 3
            Pic1.DrawWidth = 1
            Pic1.Line(Pic1.CurrentX, Pic1.CurrentY, XPIX, YPIX, HydColorIn, True, False)
            Pic1.FillStyle = 0
            Pic1.FillColor = RGB(0, 0, 255)
            Pic1.DrawWidth = 3
            GridText = String.Format(My.Resources.Resources.MainMenu___Req__Stor____0___1_, VB6.Format(MSTOR(Sc).Value, "#,##0"), UnitVol)
            Pic1.CurrentY = StartY - 3 * System.Math.Abs(Pic1.TextHeight(GridText))
            Pic1.Print(GridText)
            Pic1.CurrentX = Pic1.CurrentX + Pic1.TextWidth(GridText)
        End If

        ' The cumulative volume curve requires a positive total, which keeps the division below
        ' from hitting zero.
        If VolumeOn = True And VOL(Sc).EngValue > 0 Then
            JZ = 0
            ' Sums the flow times seconds for points before XMINV, so a zoomed view starts the
            ' curve at the volume already accumulated.
            For JN = 1 To XMINV
                JZ = JZ + Hyd(JN - 1) * DUR(Sc) * 60
            Next JN
            Pic1.CurrentX = XMINV
            Pic1.CurrentY = StartY + JZ / VOL(Sc).EngValue * YScaleTicks * YSCALE
            Pic1.DrawWidth = 2

            'starting position of volume
            For JN = XMINV + 1 To HydNPoints
                JZ = JZ + Hyd(JN - 1) * DUR(Sc) * 60
                ' Plots running volume as a fraction of the total across the full axis height.
                ' Half the volume, for example, lands at StartY plus half of YScaleTicks*YSCALE.
                YPIX = StartY + JZ / VOL(Sc).EngValue * YScaleTicks * YSCALE
                XPIX = JN
                Pic1.Line(XPIX, YPIX, HydVolColor)
            Next JN

            'This bit is launched by the Edit menu "Show Volume"
            If QTarget(Sc).EngValue = 0 Then
                GridText = My.Resources.Resources.MainMenu___Hyd_Volume___
                ' Volumes under 1000 show two decimals, and larger ones use thousands separators.
                ' The label sits 45% across the legend row.
                If VOL(Sc).EngValue < 1000 Then
                    GridText = GridText & String.Format("{0} {1}", VB6.Format(VOL(Sc).Value, "0.00"), UnitVol)
                Else
                    GridText = GridText & String.Format("{0} {1}", VB6.Format(VOL(Sc).Value, "#,###"), UnitVol)
                End If

                'Display Hydrograph Volume in Acre-Feet
                If UnitConvertersManager.IsSI = False Then
                    GridText = GridText & "; " & String.Format(My.Resources.Resources.MainMenu__0___acft_, VB6.Format(VOL(Sc).EngValue / 43560, "0.000"))
                End If

                Pic1.CurrentY = StartY - 3.5 * System.Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = XMINV + 0.45 * PADX
                YPIX = Pic1.CurrentY
                XPIX = Pic1.CurrentX + 0.05 * PADX
                Pic1.Line(Pic1.CurrentX, Pic1.CurrentY, XPIX, YPIX, HydVolColor, , 0)
                Pic1.CurrentY = Pic1.CurrentY + 0.5 * System.Math.Abs(Pic1.TextHeight(GridText))
                Pic1.Print(GridText)
            End If
        End If

        Cursor = System.Windows.Forms.Cursors.Default

        On Error GoTo 0
        Exit Sub
' On any error after the handler is set, shows a message box and restores the cursor instead of
' leaving a partly drawn chart silently.
PlotHydError:
        Msg = My.Resources.Resources.MainMenu_An_error_occurred_while_trying_to_plot__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.Resources.MainMenu_Plotting_Error)
        Cursor = System.Windows.Forms.Cursors.Default
        On Error GoTo 0
    End Sub


End Class
