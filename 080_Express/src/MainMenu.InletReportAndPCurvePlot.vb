Option Strict Off
Option Explicit On

Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Fills GridCR with the inlet results, one row per computed point from row 3 on, below three
    ''' fixed header rows, as GridCR_ClickEvent reads them back (point = row - 2).
    ''' </summary>
    Sub InletReport()
        ' Redraw stays off while every cell is written, so the grid repaints once when it is
        ' switched back on at the end.
        With GridCR
            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
            .Clear()
            .Cols = 9
            .FixedCols = 0
            ' The grid keeps at least 10 rows, so with 3 points rows 3 to 5 hold data and rows 6
            ' to 9 stay blank. Otherwise each point gets one row below the three header rows, so
            ' 12 points give 15 rows.
            If InlNPoints < 5 Then
                .Rows = 10
            Else
                .Rows = InlNPoints + 3
            End If
            .FixedRows = 3
            ' The grid takes 80% of the space between the bottom of Pic1 and the bottom of the
            ' control.
            .Height = (Bottom - Pic1.Bottom) * 0.8
            Dim i As Short
            For i = 0 To .Cols - 1
                .set_ColAlignment(i, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
                .set_FixedAlignment(i, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
                ' Each column gets the same width: Pic1's width in twips divided by 9.5, then
                ' scaled by 0.06. For example, 15000 twips gives 15000 / 9.5 * 0.06, about 94.7.
                .set_ColWidth(i, VB6.PixelsToTwipsX(Pic1.Width) / (.Cols + 0.5) * 0.06F)
            Next i
            ' Only row 0 is flagged for merging, so the three Q headings in columns 0 to 2 join
            ' into one span. The two Gutter cells in row 1 stay separate.
            .MergeCells = C1.Win.C1FlexGrid.Classic.MergeSettings.flexMergeFree
            .set_MergeRow(0, True)

            .Row = 0
            .set_RowHeight(0, GridRowHt * HMDFfactor)
            .Col = 0 : .Text = My.Resources.MainMenu_Q
            .Col = 1 : .Text = My.Resources.MainMenu_Q
            .Col = 2 : .Text = My.Resources.MainMenu_Q
            .Col = 3 : .Text = My.Resources.MainMenu_Depth
            .Col = 4 : .Text = My.Resources.MainMenu_Efficiency
            .Col = 5 : .Text = My.Resources.MainMenu_Spread
            .Col = 6 : .Text = My.Resources.MainMenu_Velocity
            .Col = 7 : .Text = My.Resources.MainMenu_Spread
            .Col = 8 : .Text = My.Resources.MainMenu_Depth

            .Row = 1
            .set_RowHeight(1, GridRowHt * HMDFfactor)
            .Col = 0 : .Text = My.Resources.MainMenu_Total
            .Col = 1 : .Text = My.Resources.MainMenu_Captured
            .Col = 2 : .Text = My.Resources.MainMenu_Bypass
            ' Column 4 of this row gets no text, so it stays empty after the Clear above.
            .Col = 3 : .Text = My.Resources.MainMenu_Inlet
            .Col = 5 : .Text = My.Resources.ExpressApp_Gutter
            .Col = 6 : .Text = My.Resources.ExpressApp_Gutter
            .Col = 7 : .Text = My.Resources.MainMenu_Bypass
            .Col = 8 : .Text = My.Resources.MainMenu_Bypass

            .Row = 2
            .set_RowHeight(2, GridRowHt * HMDFfactor)
            .Col = 0 : .Text = UnitQ
            .Col = 1 : .Text = UnitQ
            .Col = 2 : .Text = UnitQ
            .Col = 3 : .Text = UnitIn
            .Col = 4 : .Text = "(%)"
            .Col = 5 : .Text = UnitFeet
            .Col = 6 : .Text = UnitVel
            .Col = 7 : .Text = UnitFeet
            .Col = 8 : .Text = UnitIn

            Dim R As Short
            ' Point R goes to row R + 2, and index 0 is not listed here. The plot routine uses
            ' index 0 as the selected point.
            For R = 1 To InlNPoints
                .Row = R + 2
                .set_RowHeight(R + 2, GridRowHt * HMDFfactor)
                .Col = 0 : .Text = VB6.Format(InlQ(R).Value, UnitFormat)
                .Col = 1 : .Text = VB6.Format(InlQC(R).Value, UnitFormat)
                .Col = 2 : .Text = VB6.Format(InlQBY(R).Value, UnitFormat)
                ' Unlike the other columns, the two depth columns start from EngValue in feet.
                ' They convert to inches and then apply LengthIn2MM.Factor themselves.
                .Col = 3 : .Text = VB6.Format(InlIDepth(R).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
                ' Efficiency gets no unit conversion and is shown as a whole number.
                .Col = 4 : .Text = VB6.Format(InlEff(R), "0")
                .Col = 5 : .Text = VB6.Format(InlGSpread(R).Value, UnitFormat)
                .Col = 6 : .Text = VB6.Format(InlGVel(R).Value, UnitFormat)
                .Col = 7 : .Text = VB6.Format(InlBypSpread(R).Value, UnitFormat)
                .Col = 8 : .Text = VB6.Format(InlBypDepth(R).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
            Next R

            ' Selecting row 3, column 1 and calling the click handler picks the first point as if
            ' it had been clicked. This happens before redraw is turned back on.
            .Col = 1 : .Row = 3
            GridCR_ClickEvent(GridCR, New EventArgs())
            .Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
        End With
    End Sub

    ''' <summary>
    ''' Draws the inlet performance curve: gutter spread against Q and, on grade, the efficiency
    ''' curve scaled onto the right axis. It sets the plot scale PrintInlPCurve prints with.
    ''' </summary>
    Sub InPCurvePlot()
        Dim J, M As Short
        Pic1.CreateHydroGraphics()
        ' A curve needs at least two points, so the message is centred on a 0-100 scale. The
        ' routine exits before Sc or the axes are touched.
        If InlNPoints < 2 Then
            Pic1.Scale(0, 0, 100, 100)
            Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Plot_not_available
            Pic1.CurrentX = 50 - Pic1.TextWidth(GridText) * 0.5
            Pic1.CurrentY = 50
            Pic1.Print(GridText)
            Exit Sub
        End If
        ' A zero Sc is replaced by 1, so the INLSAG(Sc) checks below read entry 1.
        If Sc = 0 Then Sc = 1

        ' Axes: Q from 0 to the largest flow, spread in whole units around the computed spreads.
        XMINV = 0 : XMAXV = 0
        YMINV = InlGSpread(1).EngValue : YMAXV = YMINV
        For J = 1 To InlNPoints
            If XMAXV < InlQ(J).EngValue Then XMAXV = InlQ(J).EngValue
            If YMAXV < InlGSpread(J).EngValue Then YMAXV = InlGSpread(J).EngValue
            If YMINV > InlGSpread(J).EngValue Then YMINV = InlGSpread(J).EngValue
        Next J
        ' Fix truncates, so spreads from 2.6 to 7.3 give an axis from 2 to 8. A maximum of exactly
        ' 7.0 still rises to 8.
        YMAXV = Fix(YMAXV + 1)
        YMINV = Fix(YMINV)
        ' The first matching Case wins, so a range of exactly 5 gives 0.5 and exactly 20 gives 1.
        Select Case XMAXV - XMINV
            Case 0 To 5
                SCX = 0.5
            Case 5 To 20
                SCX = 1
            Case 20 To 50
                SCX = 2
            Case 50 To 100
                SCX = 5
            Case Else
                SCX = 10
        End Select
        ' A span of 30 is halved to 15, then to 8, because CShort rounds 7.5 to the even 8.
        YScaleTicks = CShort(YMAXV - YMINV)
        If YScaleTicks > 10 Then YScaleTicks = CShort(YScaleTicks / 2)
        If YScaleTicks > 10 Then YScaleTicks = CShort(YScaleTicks / 2)
        StartY = YMINV
        ' YSCALE is rounded up so the ticks cover the span. With a span of 15 and 8 ticks, Fix
        ' gives 1, and 8 is less than 15, so YSCALE becomes 2 and the top is StartY + 16.
        YSCALE = Fix((YMAXV - StartY) / YScaleTicks)
        If YSCALE * YScaleTicks < YMAXV - StartY Then YSCALE = YSCALE + 1
        ' With XMAXV 13.2 and SCX 1, Int gives 13. That falls short, so LIMIT becomes 14 and XMAXV
        ' is widened to 14.
        LIMIT = CShort(Int((XMAXV - XMINV) / SCX))
        If XMINV + LIMIT * SCX < XMAXV Then LIMIT = LIMIT + 1
        XMAXV = XMINV + LIMIT * SCX
        PADX = XMAXV - XMINV
        InterYScale = 5
        ' While zooming or zoomed, the window set by the zoom click is kept. SY1 is the top edge,
        ' so it lies 20% above the axis top and SY2 lies 22% below the base.
        If Not ZoomOn And Not ImZoomed Then
            SX1 = XMINV - 0.16 * PADX
            SY1 = StartY + 1.2 * YSCALE * YScaleTicks
            SX2 = XMAXV + 0.18 * PADX
            SY2 = StartY - 0.22 * YSCALE * YScaleTicks
            SetScroll()
        End If
        Pic1.Scale(SX1, SY1, SX2, SY2)
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.DrawStyle = 0
        Pic1.DrawWidth = 1
        Pic1.FillStyle = 1

        ' Each tick gets five minor lines at fifths, and the fifth one lands on the next major
        ' line.
        For J = 0 To YScaleTicks - 1
            IncV = J
            For M = 1 To CShort(InterYScale)
                IncV = IncV + 1 / InterYScale
                Pic1.Line(XMINV, StartY + IncV * YSCALE, XMAXV, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next M
        Next J

        Pic1.ForeColor = QBColor(0)
        ' X positions stay in engineering units, and only the labels are multiplied by
        ' FlowCfs2Cms.Factor.
        For J = 0 To LIMIT
            Pic1.Line(XMINV + J * SCX, StartY, XMINV + J * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            GridText = VB6.Format((XMINV + J * SCX) * FlowCfs2Cms.Factor, "0.0#")
            Pic1.CurrentY = StartY - 0.5 * Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = XMINV + J * SCX - 0.5 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)
        Next J

        ' SFactor stretches efficiencies from the last point's value up to 100 over the full Y
        ' height. For example, with a last efficiency of 60 and a height of 16, SFactor is 0.4.
        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
            SFactor = YSCALE * YScaleTicks / (100 - InlEff(InlNPoints))
        Else
            SFactor = 1
        End If
        For J = 0 To YScaleTicks
            Pic1.Line(XMINV - 0.02 * Pic1.ScaleWidth, StartY + J * YSCALE, XMAXV + 0.02 * Pic1.ScaleWidth, StartY + J * YSCALE, RGB(0, 0, 0), False, False)
            ' Left labels are converted with LengthFt2M.Factor and truncated to two decimals.
            Dim Y As Single = Fix((StartY + J * YSCALE) * LengthFt2M.Factor * 100) / 100
            GridText = VB6.Format(Y, "0.0#")
            Pic1.CurrentY = StartY + J * YSCALE + 0.5 * Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = XMINV - 0.02 * Pic1.ScaleWidth - 1.25 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)
            If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                ' This is the inverse of the efficiency mapping below. With StartY 2, SFactor 0.4
                ' and a last efficiency of 60, the bottom label reads 2 / 0.4 + 60 = 65.
                GridText = VB6.Format((StartY + J * YSCALE) / SFactor + InlEff(InlNPoints), "0")
                Pic1.CurrentY = StartY + J * YSCALE + 0.5 * Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = XMAXV + 0.02 * Pic1.ScaleWidth + Pic1.TextWidth("A")
                Pic1.Print(GridText)
            End If
        Next J

        GridText = String.Format(My.Resources.MainMenu_Spread_format_0, UnitFeet)
        Pic1.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV - 1.25 * Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)
        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
            GridText = My.Resources.MainMenu_Efficiency____
            Pic1.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = XMAXV
            Pic1.Print(GridText)
        End If
        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        Pic1.CurrentX = XMAXV
        Pic1.CurrentY = StartY + 1.5 * Pic1.TextHeight(GridText)
        Pic1.Print(GridText)

        ' Q against gutter spread, then efficiency, each from point 1 on.
        Pic1.DrawWidth = 2
        ' PSet places the first point, and each three-argument Line continues from the previous
        ' point, forming one connected curve.
        Pic1.PSet(InlQ(1).EngValue, InlGSpread(1).EngValue, PCurveOcColor)
        For J = 2 To InlNPoints
            Pic1.Line(InlQ(J).EngValue, InlGSpread(J).EngValue, PCurveOcColor)
        Next J
        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
            ' The efficiency curve sits at zero height for the last point's efficiency. It is not
            ' offset by StartY, which matches the right-axis labels.
            Pic1.PSet(InlQ(1).EngValue, (InlEff(1) - InlEff(InlNPoints)) * SFactor, WaterColor)
            For J = 2 To InlNPoints
                Pic1.Line(InlQ(J).EngValue, (InlEff(J) - InlEff(InlNPoints)) * SFactor, WaterColor)
            Next J
        End If

        ' Dotted lines to the selected point (index 0).
        If ErrorHGL = False Then
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 2
            ' This is skipped while ErrorHGL is True, which Pic1_MouseUp sets while it replots
            ' performance curves. The lines run from just left of the axis across to the selected
            ' point, then down to StartY.
            Pic1.PSet(XMINV - 0.01 * Pic1.ScaleWidth, InlGSpread(0).EngValue, QBColor(0))
            Pic1.Line(InlQ(0).EngValue, InlGSpread(0).EngValue, QBColor(0))
            Pic1.Line(InlQ(0).EngValue, StartY, QBColor(0))
            Pic1.DrawStyle = 0
        End If
        ' The width goes back to 1 for whatever draws on Pic1 next.
        Pic1.DrawWidth = 1
    End Sub

End Class
