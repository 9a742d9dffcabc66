' Builds the channel rating table and draws the discharge-versus-depth curve, both from the shared
' channel arrays (ChDepth, ChQ, ChArea and the rest), which hold points 1 to ChNPoints; index 0
' holds one extra point that only the plot marks. ChannelReport copies each point with positive
' flow into GridCR. ChPCurvePlot works out axis ranges and tick steps, resizes Pic1 and its scroll
' bars, then draws the grid, labels, curve and legend. The plot writes module-level scale state
' (SX1, SY1, SX2, SY2, H, K). ConvertToPixels reads that state, so it gives meaningful results
' only after a plot has set the scale window.
Imports System.Math
Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Express.CommonRoutinesHGL
Imports Express.ModuleH

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


#Region " Fields "


#End Region

#Region " Functions - Channel Data Report "
    ''' <summary>
    ''' Rebuilds GridCR from scratch: two fixed header rows (names, then units) and one row per
    ''' point. Redraw stays off until the end, so the grid repaints only once.
    ''' </summary>
    Public Sub ChannelReport()

        GridCR.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
        GridCR.Clear()
        GridCR.Cols = 8
        GridCR.FixedCols = 0
        ' At least 10 rows are kept so the grid looks full; otherwise there is one row per point
        ' plus the two header rows.
        If ChNPoints < 5 Then
            GridCR.Rows = 10
        Else
            GridCR.Rows = ChNPoints + 2
        End If
        GridCR.FixedRows = 2
        GridCR.Height = (Bottom - Pic1.Bottom) * 0.8
        GridCR.Row = 0
        Dim J As Short
        For J = 0 To GridCR.Cols - 1
            GridCR.ColAlignment(J) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
            GridCR.FixedAlignment(J) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
            ' Column widths come from Pic1's width, so the table scales with the plot area beside
            ' it.
            GridCR.ColWidth(J) = VB6.PixelsToTwipsX(Pic1.Width) / (GridCR.Cols + 0.5) * 0.06F
        Next J
        GridCR.MergeCells = C1.Win.C1FlexGrid.Classic.MergeSettings.flexMergeFree
        GridCR.MergeRow(0) = False
        GridCR.MergeCol(0) = False
        GridCR.RowHeight(0) = GridRowHt * HMDFfactor
        GridCR.Col = 0
        GridCR.Text = My.Resources.MainMenu_Depth
        GridCR.Col = 1
        GridCR.Text = My.Resources.MainMenu_Q
        GridCR.Col = 2
        GridCR.Text = My.Resources.MainMenu_Area
        GridCR.Col = 3
        GridCR.Text = My.Resources.MainMenu_Veloc
        GridCR.Col = 4
        GridCR.Text = My.Resources.MainMenu_Wp
        GridCR.Col = 5
        GridCR.Text = My.Resources.MainMenu_Yc
        GridCR.Col = 6
        GridCR.Text = My.Resources.MainMenu_TopWidth
        GridCR.Col = 7
        GridCR.Text = My.Resources.MainMenu_Energy
        GridCR.Row = 1
        GridCR.RowHeight(1) = GridRowHt * HMDFfactor
        GridCR.Col = 0
        GridCR.Text = UnitFeet
        GridCR.Col = 1
        GridCR.Text = UnitQ
        GridCR.Col = 2
        GridCR.Text = UnitArea
        GridCR.Col = 3
        GridCR.Text = UnitVel
        GridCR.Col = 4
        GridCR.Text = UnitFeet
        GridCR.Col = 5
        GridCR.Text = UnitFeet
        GridCR.Col = 6
        GridCR.Text = UnitFeet
        GridCR.Col = 7
        GridCR.Text = UnitFeet
        ' The cursor is parked on the units row because the data loop increments Row before
        ' writing, so the first data point lands in row 2.
        GridCR.Row = 1

        If ChNPoints <> 0 Then
            For J = 1 To ChNPoints
                GridCR.RowHeight(J + 1) = GridRowHt * HMDFfactor
                ' Points with zero or negative flow are skipped and the row cursor does not move,
                ' so the shown rows stay contiguous and the unused rows at the bottom stay blank.
                If ChQ(J).Value > 0 Then
                    GridCR.Row = GridCR.Row + 1
                    GridCR.Col = 0
                    GridCR.Text = VB6.Format(ChDepth(J).Value, UnitFormat)
                    GridCR.Col = 1
                    GridCR.Text = VB6.Format(ChQ(J).Value, FormatTable(ChQ(J).Value))
                    GridCR.Col = 2
                    GridCR.Text = VB6.Format(ChArea(J).Value, FormatTable(ChArea(J).Value))
                    GridCR.Col = 3
                    GridCR.Text = VB6.Format(ChVel(J).Value, UnitFormat)
                    GridCR.Col = 4
                    GridCR.Text = VB6.Format(ChWp(J).Value, UnitFormat)
                    GridCR.Col = 5
                    GridCR.Text = VB6.Format(ChYc(J).Value, UnitFormat)
                    GridCR.Col = 6
                    GridCR.Text = VB6.Format(ChTopWid(J).Value, UnitFormat)
                    GridCR.Col = 7
                    GridCR.Text = VB6.Format(ChEGL(J).Value, UnitFormat)
                End If
            Next J
        End If

        ' Selects the first data cell and runs the grid's click handler as if the user had clicked
        ' it, then turns redraw back on.
        With GridCR
            .Col = 1
            .Row = 2
            GridCR_ClickEvent(GridCR, New System.EventArgs())
            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
        End With

    End Sub
#End Region

#Region " Functions - Channel section Plot "
    ''' <summary>
    ''' Draws the curve with flow on X and depth on Y. Scale and tick values are kept in engineering
    ''' units, while the labels are multiplied by the unit conversion factors.
    ''' </summary>
    Public Sub ChPCurvePlot()

        ' These shared scale variables are cleared first so that values left over from an earlier
        ' plot cannot leak into this one.
        InterYScale = 0
        PADX = 0
        YScaleTicks = 0
        PlotBottom = 0
        DATUM = 0
        HT = 0
        IncV = 0
        LIMIT = 0

        Pic1.CreateHydroGraphics()
        ' A curve needs at least two points; otherwise a message is centred on a fixed 0 to 100
        ' scale and nothing else is drawn.
        If ChNPoints < 2 Then
            Pic1.Scale(0, 0, 100, 100)
            Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Plot_not_available
            With Pic1
                .CurrentX = (50 - .TextWidth(GridText) * 0.5)
                .CurrentY = 50
                .Print(GridText)
            End With
            Exit Sub
        End If

        ' Sc indexes ChInvEl for the elevation labels below, so it is forced to a usable index.
        If Sc = 0 Then Sc = 1

        'Find the Max and Min Values for the X and Y Axis
        YMAXV = ChDepth(CInt(ChNPoints)).EngValue
        YMINV = ChDepth(1).EngValue
        ' The last point's depth is taken as the top and the first as the bottom, both rounded
        ' outward to whole units: depths 0.4 to 6.3 give an axis of 0 to 7.
        YMAXV = Fix(YMAXV + 1)
        YMINV = Fix(YMINV)

        DATUM = YMINV
        HT = YMAXV

        Dim J As Short
        Dim M As Short
        XMAXV = 0
        For J = 1 To ChNPoints
            If XMAXV < ChQ(J).EngValue Then XMAXV = ChQ(J).EngValue
        Next J
        XMINV = 0
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        Pic1.FillStyle = 0
        Pic1.FillColor = RGB(0, 0, 255)
        PADX = CType((XMAXV - XMINV), Single)

        Pic1.DrawStyle = 0
        Pic1.DrawWidth = 1
        ' Select Case takes the first matching range, so a shared boundary goes to the lower case:
        ' a span of exactly 20 gives SCX 1, not 2. A span under 1 falls to Case Else with SCX 10.
        Select Case XMAXV - XMINV
            Case 1 To 20
                SCX = 1
            Case 20 To 50
                SCX = 2
            Case 50 To 100
                SCX = 5
            Case 100 To 200
                SCX = 10
            Case 200 To 500
                SCX = 25
            Case 500 To 1000
                SCX = 50
            Case 1000 To 2000
                SCX = 200
            Case 2000 To 5000
                SCX = 500
            Case 5000 To 10000
                SCX = 1000
            Case 10000 To 20000
                SCX = 2000
            Case 20000 To 50000
                SCX = 5000
            Case 50000 To 100000
                SCX = 10000
            Case Is > 100000
                SCX = 20000
            Case Else
                SCX = 10
        End Select
        ' The depth span in whole units is halved at most twice to keep about 10 ticks or fewer.
        ' Short conversion rounds half to even, so a span of 25 gives 12, then 6.
        YScaleTicks = CType(YMAXV - YMINV, Short)

        If YScaleTicks > 10 Then YScaleTicks = CType(YScaleTicks / 2, Short)
        If YScaleTicks > 10 Then YScaleTicks = CType(YScaleTicks / 2, Short)
        StartY = DATUM
        ' The tick height is rounded up so the ticks cover the full span. For a span of 25 with 6
        ' ticks, Fix gives 4, and 4*6=24<25 raises it to 5, so the axis covers 30.
        YSCALE = Fix((HT - StartY) / YScaleTicks)
        If YSCALE * YScaleTicks < HT - StartY Then YSCALE = YSCALE + 1


        ' Same round-up for X: a span of 360 with SCX 25 gives Int 14, and 350<360 makes it 15
        ' ticks.
        LIMIT = CType(Int((XMAXV - XMINV) / SCX), Short)
        If XMINV + LIMIT * SCX < XMAXV Then LIMIT = LIMIT + 1

        InterYScale = YSCALE * 5

        ' CoordinateConverter's outputs replace the X start, step and tick count, using the same
        ' flow factor that the tick labels multiply by later.
        Dim converter = New CoordinateConverter(FlowCfs2Cms.Factor, XMINV, SCX, LIMIT)
        SCX = converter.NewIncrement
        LIMIT = CType(converter.NewNumOfTicks, Short)
        XMINV = converter.NewStartValue

        converter = New CoordinateConverter(LengthFt2M.Factor, StartY, YSCALE, YScaleTicks)
        YSCALE = converter.NewIncrement
        YScaleTicks = CType(converter.NewNumOfTicks, Short)
        StartY = converter.NewStartValue

        ' The X maximum is recomputed from the converted ticks, so the axis ends exactly on its
        ' last gridline.
        XMAXV = XMINV + (LIMIT * SCX)
        PADX = CType((XMAXV - XMINV), Single)

        ' This reduces to StartY - 0.22 * axis height, leaving room below the axis for the tick
        ' labels.
        PlotBottom = CType(StartY - 0.11 * (StartY + 2 * (YSCALE * YScaleTicks) - StartY), Single)
        ' The scale window is recomputed only when no zoom is active, so a zoomed view keeps the
        ' SX1..SY2 window it already has.
        If Not ZoomOn And Not ImZoomed Then
            SX1 = CType(XMINV - 0.16 * PADX, Single)
            SY1 = CType(StartY + 1.2 * (YSCALE * YScaleTicks), Single)
            SX2 = CType(XMAXV + 0.18 * PADX, Single)
            SY2 = PlotBottom
            SetScroll()
        End If
        ' Unzoomed, Pic1 takes the full panel width. Zoomed, it shrinks to make room for the
        ' scroll bars, which are placed along its right and bottom edges.
        Select Case ImZoomed
            Case False
                Pic1.Width = Panel.Width
                Pic1.Height = CType(VB6.TwipsToPixelsY(Pic1Ht), Int32)
            Case Else
                Pic1.Width = CType(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width)), Int32)
                Pic1.Height = CType(VB6.TwipsToPixelsY((Pic1Ht - VB6.PixelsToTwipsY(SCROLLX.Height))), Int32)
                SCROLLY.Left = CType(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width)), Int32)
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height
                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = CType(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height)), Int32)
                SCROLLX.Width = Pic1.Width
        End Select

        SCROLLX.Visible = ImZoomed
        SCROLLY.Visible = ImZoomed

        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height
        ' ScrollPanel fills the corner where the two scroll bars meet and is shown only with them.
        ScrollPanel.Visible = ImZoomed

        Pic1.Scale(SX1, SY1, SX2, SY2)
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        Pic1.FillStyle = 1
        ' Chooses how many light minor lines go in each major tick. For YSCALE 5: 25, halved to
        ' 12.5, then capped at 5. For YSCALE 3 the count is 6.
        If YSCALE = 3 Then InterYScale = YSCALE * 2
        If InterYScale > 10 Then InterYScale = InterYScale / 2
        If InterYScale >= 10 Then InterYScale = 5
        ' IncV steps by 1/InterYScale within each tick, so the last minor line of each tick lies
        ' on the next major line.
        For J = 0 To YScaleTicks - 1
            IncV = J
            For M = 1 To CType(InterYScale, Short)
                IncV = IncV + 1 / InterYScale
                Pic1.Line(XMINV, StartY + (IncV * YSCALE), XMINV + (LIMIT * SCX), StartY + (IncV * YSCALE), RGB(200, 200, 200), False, False)
            Next M
        Next J

        'Draw The Vertical Lines and Scale
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        ' There are LIMIT+1 vertical lines, one per flow tick, each labelled just below StartY.
        For J = 0 To LIMIT
            Pic1.Line(XMINV + J * SCX, StartY, XMINV + J * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            Pic1.CurrentX = XMINV + J * SCX
            Dim TempValue As Single = ((XMINV + J * SCX) * FlowCfs2Cms.Factor)
            ' The label format depends on size: 2500 shows as "2,500", 7.5 as "7.5", 250 as "250".
            If TempValue >= 1000 Then
                GridText = VB6.Format(TempValue, "#,##0")
            ElseIf TempValue <= 10 Then
                GridText = VB6.Format(TempValue, "0.0")
            Else
                GridText = VB6.Format(TempValue, "0")
            End If

            With Pic1
                .CurrentY = CType(StartY - 0.5 * Abs(.TextHeight(GridText)), Single)
                .CurrentX = CType(.CurrentX - 0.5 * .TextWidth(GridText), Single)
                .Print(GridText)
            End With
        Next J
        GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
        With Pic1
            .CurrentY = StartY + YSCALE * YScaleTicks + 2 * Abs(.TextHeight(GridText))
            .CurrentX = CType(((XMINV - 1.25 * Abs(.TextWidth(GridText)))), Single)
            .Print(GridText)
        End With
        GridText = String.Format(My.Resources.ExpressApp_Elev_format_0, UnitFeet)

        With Pic1
            .CurrentY = StartY + YSCALE * YScaleTicks + 2 * Abs(.TextHeight(GridText))
            .CurrentX = CType((XMINV + (LIMIT * SCX) + 0.02 * .ScaleWidth) + 0.15 * Abs(.TextWidth(GridText)), Single)
            .Print(GridText)
        End With
        GridText = ChannelName

        'Draw Title
        With Pic1
            .Font = VB6.FontChangeBold(Pic1.Font, True)
            .Font = VB6.FontChangeSize(Pic1.Font, 10)
            .CurrentY = StartY + (YSCALE * YScaleTicks) + 2 * Abs(.TextHeight(GridText))
            .CurrentX = CType(XMINV + 0.5 * (XMAXV - XMINV) - 0.5 * Abs(.TextWidth(GridText)), Single)
            .Print(GridText)
            .Font = VB6.FontChangeSize(Pic1.Font, 8)
            .Font = VB6.FontChangeBold(Pic1.Font, False)
        End With


        'Draw The Horizontal Lines and Scale
        For J = 0 To YScaleTicks
            ' Each major depth line extends 2% of the scale width past both sides of the plot,
            ' under the left and right labels.
            Pic1.Line(XMINV - 0.02 * Pic1.ScaleWidth, StartY + J * YSCALE, (XMINV + (LIMIT * SCX) + 0.02 * Pic1.ScaleWidth), StartY + J * YSCALE, RGB(0, 0, 0), False, False)
            'Depth at given y coordinate
            Dim deptV As Single = ((StartY + J * YSCALE) * LengthFt2M.Factor)
            ' The converted depth is cut (not rounded) to two decimals, and this same value feeds
            ' the elevation label: 2.5678 becomes 2.56.
            deptV = Fix(deptV * 100) / 100
            GridText = VB6.Format(deptV, UnitFormat)
            With Pic1
                .CurrentY = CType(StartY + J * YSCALE + 0.5 * Abs(.TextHeight(GridText)), Single)
                .CurrentX = CType(XMINV - 0.02 * .ScaleWidth - 1.25 * .TextWidth(GridText), Single)
                .Print(GridText)
                .CurrentY = CType(StartY + J * YSCALE + 0.5 * Abs(.TextHeight(GridText)), Single)
                .CurrentX = CType((XMINV + (LIMIT * SCX) + 0.02 * .ScaleWidth) + .TextWidth("A"), Single)
            End With
            ' The right-hand label is the invert elevation plus the depth: invert 100.00 and depth
            ' 2.50 give 102.50. It prints at the position set just above, inside the With block.
            GridText = VB6.Format(ChInvEl(CInt(Sc)).Value + deptV, UnitFormat)
            Pic1.Print(GridText)
        Next J

        'Draw the Q =
        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        With Pic1
            .CurrentX = XMINV + (XMAXV - XMINV)
            .CurrentY = YMINV + 1.5 * .TextHeight(GridText)
            .Print(GridText)
            .ForeColor = PCurveOcColor
            .DrawWidth = 1
            .DrawStyle = 0
        End With

        ' The curve starts at the axis origin. If the bottom of the axis equals the first depth,
        ' it starts at the first point's flow instead, which avoids a flat segment along the axis.
        H = XMINV
        K = YMINV

        If K = ChDepth(1).EngValue Then
            H = ChQ(1).EngValue
        End If

        Pic1.PSet(H, K)
        Pic1.DrawWidth = 2
        ' Each Line(H, K, -1) call continues from the point set by PSet or by the previous call,
        ' joining points 1 to ChNPoints in order.
        For J = 1 To ChNPoints
            H = ChQ(J).EngValue
            K = ChDepth(J).EngValue
            Pic1.Line(H, K, -1)
        Next J
        ' When ErrorHGL is False, the index-0 point is marked with a dashed horizontal line across
        ' the plot, a dashed drop line to just above the bottom of the axis, and a red dot.
        If ErrorHGL = False Then
            Pic1.ForeColor = QBColor(0)
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 2
            H = CType(XMINV - 0.01 * Pic1.ScaleWidth, Single)
            K = ChDepth(0).EngValue
            Pic1.PSet(H, K)
            H = CType((XMINV + (LIMIT * SCX) + 0.01 * Pic1.ScaleWidth), Single)
            Pic1.Line(H, K, -1)
            H = ChQ(0).EngValue
            Pic1.PSet(H, K)
            K = CType(YMINV + 0.02 * Pic1.ScaleHeight, Single)
            Pic1.Line(H, K, -1)
            H = ChQ(0).EngValue
            K = ChDepth(0).EngValue
            Pic1.DrawWidth = 3
            Pic1.FillColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red)
            Pic1.FillStyle = 0
            Pic1.Circle(H, K, CType((0.004 * Pic1.ScaleWidth), Single), VB6Constants.vbRed, Single.NaN, Single.NaN, 1.0F)
            Pic1.DrawStyle = 0
        End If
        ' The legend line is 5% of the scale width long, drawn from XMINV, and its text is printed
        ' where the line ends.
        Dim LegendStartPt As Single = CType((0.05 * Pic1.ScaleWidth), Single)
        GridText = My.Resources.MainMenu___Normal_Depth
        With Pic1
            .ForeColor = PCurveOcColor
            .DrawWidth = 2
            .DrawStyle = 0
            H = XMINV
            K = CType(StartY + 2.5 * .TextHeight(GridText), Single)
            .Line(H, K, H + LegendStartPt, K, -1, False, False)
            .CurrentY = CType(K - 0.5 * .TextHeight(GridText), Single)
            .ForeColor = QBColor(0)
            .Print(GridText)
        End With

    End Sub

    ''' <summary>
    ''' Converts H and K from plot units to pixels measured from the picture's top-left corner,
    ''' changing them in place.
    ''' </summary>
    Private Sub ConvertToPixels()
        H = Pic1.ScaleX(H, VB6Constants.vbUser, VB6Constants.vbPixels)
        H = H - Pic1.ScaleX(SX1, VB6Constants.vbUser, VB6Constants.vbPixels)
        ' Y is measured from SY2 and then flipped against the pixel height, because plot Y grows
        ' upward while pixel Y grows downward.
        K = Abs(Pic1.ScaleY(K, VB6Constants.vbUser, VB6Constants.vbPixels))
        K = K + Pic1.ScaleY(SY2, VB6Constants.vbUser, VB6Constants.vbPixels)
        ' Pixel mode is switched on only to read ScaleHeight in pixels; the user scale is restored
        ' straight after, so later drawing still uses plot units.
        Pic1.ScaleMode = VB6Constants.vbPixels
        K = Abs(Pic1.ScaleHeight) - K
        Pic1.Scale(SX1, SY1, SX2, SY2)
    End Sub

#End Region

End Class
