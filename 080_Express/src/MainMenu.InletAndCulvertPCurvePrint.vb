' Prints two performance plots on the VB6-compatible Printer object. The first plots inlet spread
' against flow, and adds an efficiency curve when the inlet is on grade. The second plots culvert
' headwater elevation against flow. Both follow one sequence: set a user scale with extra room
' above, draw minor and major grid lines with labels, then the data polylines, optional dotted
' limit lines and a legend. They read scale values, point arrays and the index Sc from shared
' state, and they reuse the GridText, H and K fields as scratch. Each polyline relies on Printer's
' current pen position: PSet places the start and each Line call continues from the previous end.
Imports C1.Win.C1FlexGrid
Imports System.Management
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


    '   Plot Scaling variables

    '----------------------------------------------------------------
    '   RoutingSubs
    '
    '   This subroutine creates the performance and hgl plots
    '----------------------------------------------------------------

    Sub PrintInlPCurve()

        Dim I As Short, N As Short, J As Short

        ' With fewer than two points there is no curve, so the page is rescaled to 0–100 each way
        ' and only a notice is written, centered on XRightLabel at mid-height.
        If InlNPoints < 2 Then
            Printer.Scale(0, 0, 100, 100)
            Me.Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Plot_not_available
            Printer.CurrentX = XRightLabel - Printer.TextWidth(GridText) * 0.5
            Printer.CurrentY = 50
            Printer.Write(GridText)
            Exit Sub
        End If

        ' Sc indexes INLSAG below, so a value of 0 is treated as the first entry.
        If Sc = 0 Then Sc = 1
        Printer.DrawStyle = 0
        Printer.FillStyle = 0
        Printer.FillColor = RGB(0, 0, 255)
        ' The terms multiplied by 0 vanish, so x runs from SX1 to SX2 and y from SY2 up to SY1
        ' plus 70 percent of the span; for example SY1 = 10 and SY2 = 0 give a top of 17.
        Printer.Scale(SX1 - (SX2 - SX1) * 0, SY1 + (SY1 - SY2) * 0.7, SX2, SY2 - (SY1 - SY2) * 0)
        Printer.FontSize = 10
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1

        ' Minor grid: IncV steps from J by 1/InterYScale, so InterYScale = 4 draws gray lines at J
        ' + 0.25, 0.5, 0.75 and 1.0 bands; the last one falls on the next major line, which is
        ' drawn later in black.
        For J = 0 To YScaleTicks - 1
            IncV = J
            For I = 1 To InterYScale
                IncV = IncV + 1 / InterYScale
                Printer.Line(XMINV, StartY + IncV * YSCALE, XMINV + LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next
        Next

        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = GridLineWidth

        ' One vertical line per flow division, SCX apart and spanning the full grid height, each
        ' with its flow value centered on the StartY end.
        For J = 0 To LIMIT
            Printer.Line(XMINV + J * SCX, StartY, XMINV + J * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            Printer.CurrentX = XMINV + J * SCX
            ' Positions are in cfs; SI mode converts the label to cms with up to three decimals,
            ' otherwise it shows a whole number.
            If UnitConvertersManager.IsSI Then
                GridText = VB6.Format(((XMINV + J * SCX) * FlowCfs2Cms.Factor), "0.00#")
            Else
                GridText = VB6.Format(XMINV + J * SCX, "0")
            End If
            Printer.CurrentY = StartY - 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
        Next

        GridText = String.Format(My.Resources.MainMenu_Spread_format_0, UnitFeet)
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - 1.25 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        ' Only on-grade inlets set an efficiency caption; otherwise GridText still holds the
        ' spread caption, and that text is written at the right-hand position.
        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
            GridText = My.Resources.MainMenu_Efficiency____
        End If

        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + LIMIT * SCX
        Printer.Write(GridText)

        GridText = My.Resources.MainMenu_Performance_Curve
        Printer.FontBold = True
        Printer.FontSize = 12
        Printer.CurrentY = YMAXV + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        Printer.FontSize = 10
        Printer.FontBold = False
        Dim Y As Single

        ' SFactor spreads efficiencies from the last point's value up to 100 over the full grid
        ' height; YSCALE = 1, YScaleTicks = 5 and a last efficiency of 60 give 5 / 40 = 0.125, so
        ' 100 percent plots at 40 * 0.125 = 5. The denominator is zero when that last efficiency
        ' is 100.
        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
            SFactor = YSCALE * YScaleTicks / (100 - InlEff(InlNPoints))
        Else
            SFactor = 1
        End If

        For J = 0 To YScaleTicks
            'Draw Y axis
            Printer.Line(XMINV - 0.02 * Printer.ScaleWidth, StartY + J * YSCALE, _
                         XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth, StartY + J * YSCALE, RGB(0, 0, 0), False, False)

            'Place left y labels
            Y = StartY + J * YSCALE        'With Converter, Adjust text value
            ' Converts to display length units and truncates rather than rounds: 1.2389 becomes
            ' Fix(123.89) / 100 = 1.23.
            Y = Fix(Y * LengthFt2M.Factor * 100) / 100
            GridText = VB6.Format(Y, "0.0#")
            Printer.CurrentY = StartY + J * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText)
            Printer.Write(GridText)

            Printer.CurrentY = StartY + J * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A")
            ' Reverses the SFactor mapping: with SFactor 0.125, a last efficiency of 60 and a
            ' length factor of 1, Y = 5 gives 5 / 0.125 + 60 = 100. Off grade the left label text
            ' is repeated on the right.
            If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                GridText = VB6.Format(Y / (SFactor * LengthFt2M.Factor) + InlEff(InlNPoints), "0")
            End If
            Printer.Write(GridText)
        Next

        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        Printer.CurrentX = XMINV + (XMAXV - XMINV)
        Printer.CurrentY = YMINV + 1.5 * Printer.TextHeight(GridText)
        Printer.Write(GridText)
        Printer.DrawWidth = GridLineWidth

        Printer.DrawStyle = 0
        H = XMINV
        K = YMINV
        ' If the first spread equals YMINV, the pen starts at the first flow, so the first segment
        ' collapses to a point instead of rising from XMINV.
        If K = InlGSpread(1).EngValue Then H = InlQ(1).EngValue
        Printer.PSet(H, K, PCurveOcColor)
        Printer.DrawWidth = LineWidth

        ' A relative start of (0, 0) begins at the pen position, so each pass adds one segment
        ' ending at point J and leaves the pen there.
        For J = 1 To InlNPoints
            H = InlQ(J).EngValue : K = InlGSpread(J).EngValue
            Printer.Line(True, 0, 0, False, H, K, PCurveOcColor, False, False)
        Next

        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then

            'PLOT INLET EFFICIENCY CURVE
            Printer.DrawWidth = GridLineWidth
            Printer.DrawStyle = 0
            H = XMINV
            ' Efficiencies are offset by the last point's value, so that point plots at height 0
            ' and each percent above it rises by SFactor.
            K = (InlEff(1) - InlEff(InlNPoints)) * SFactor
            Printer.PSet(H, K, WaterColor)
            Printer.DrawWidth = LineWidth

            For J = 1 To InlNPoints
                H = InlQ(J).EngValue : K = (InlEff(J) - InlEff(InlNPoints)) * SFactor
                Printer.Line(True, 0, 0, False, H, K, WaterColor, False, False)
            Next
        End If

        '----------------------------------------------------------------------------------
        '   Draw the Spillway Limit lines
        '----------------------------------------------------------------------------------
        If ErrorHGL = False Then
            Printer.ForeColor = QBColor(0)
            Printer.DrawWidth = 1
            ' DrawStyle 2 gives dotted limit lines; solid style is restored at the end of the
            ' block.
            Printer.DrawStyle = 2
            ' Set the HGL line at the downstream limit
            H = XMINV - 0.01 * Printer.ScaleWidth
            ' The horizontal line runs at height InlGSpread(0) from just left of the axis to flow
            ' InlQ(0), then drops to 2 percent of the scale height beyond YMINV.
            K = InlGSpread(0).EngValue : Printer.PSet(H, K)
            ' Draw the hgl line to the upstream limit
            H = InlQ(0).EngValue
            Printer.Line(H, K)
            ' Draw the critical depth line, first set to the end of the hgl line
            Printer.PSet(H, K)
            K = YMINV + 0.02 * Printer.ScaleHeight    ' Move down for the critical depth line
            Printer.Line(H, K)
            Printer.DrawStyle = 0
        End If

        Dim DL As Single
        ' DL, 5 percent of the scale width, is the length of each legend swatch.
        DL = 0.05 * Printer.ScaleWidth

        GridText = My.Resources.MainMenu___Q_vs_Spread

        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0
        ' The caption is written at the pen position that the swatch line leaves behind, raised
        ' half a text height to center it on the swatch.
        H = XMINV : K = StartY + 2.5 * Printer.TextHeight(GridText)
        Printer.Line(H, K, H + DL, K, PCurveOcColor, False, False)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(0)
        Printer.Write(GridText)

        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
            'PLOT INLET EFFICIENCY Q vs. EFF
            GridText = My.Resources.MainMenu___Q_vs_Efficiency
            Printer.DrawWidth = LineWidth
            Printer.DrawStyle = 0
            ' The second swatch is placed on the same row, 5 percent of PADX past the printer's
            ' current x position.
            H = Printer.CurrentX + 0.05 * PADX : K = StartY + 2.5 * Printer.TextHeight(GridText)
            Printer.Line(H, K, H + DL, K, WaterColor, False, False)
            Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
            Printer.ForeColor = QBColor(0)
            Printer.Write(GridText)
        End If

        Printer.DrawWidth = 1

    End Sub

    ''' <summary>
    ''' Draws headwater elevation against flow on the same grid as PrintInlPCurve. It adds
    ''' embankment and culvert-crown reference lines and colors each segment by control type and
    ''' overtopping.
    ''' </summary>
    Sub PrintPCurve()

        '   This subroutine draws the performance curve and the DSWSELs
        Dim I As Short, J As Short, N As Integer
        Dim P As Short

        Printer.Scale(SX1 - (SX2 - SX1) * 0, SY1 + (SY1 - SY2) * 0.7, SX2, SY2 - (SY1 - SY2) * 0)
        Printer.FontSize = 10
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1

        For J = 0 To YScaleTicks - 1
            IncV = J
            For I = 1 To InterYScale
                IncV = IncV + 1 / InterYScale
                Printer.Line(XMINV, StartY + IncV * YSCALE, XMINV + LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next
        Next

        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = GridLineWidth

        For J = 0 To LIMIT
            Printer.Line(XMINV + J * SCX, StartY, XMINV + J * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            Printer.CurrentX = XMINV + J * SCX
            If UnitConvertersManager.IsSI Then
                GridText = VB6.Format(((XMINV + J * SCX) * FlowCfs2Cms.Factor), "0.00#")
            Else
                GridText = VB6.Format(XMINV + J * SCX, "0")
            End If
            Printer.CurrentY = StartY - 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
        Next

        GridText = String.Format(My.Resources.ExpressApp_Hw_format_0, UnitFeet)
        Printer.CurrentY = YSCALE * YScaleTicks + StartY + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - 1.5 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        GridText = String.Format(My.Resources.ExpressApp_Hw_Depth_format_0, UnitFeet)
        Printer.CurrentY = YSCALE * YScaleTicks + StartY + 2 * Math.Abs(Printer.TextHeight(GridText))
        ' The right caption is headwater depth and sits just past the grid's right edge, above the
        ' depth labels written in the loop below.
        Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth - 0.25 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        GridText = My.Resources.MainMenu_Performance_Curve
        Printer.FontBold = True
        Printer.FontSize = 12
        Printer.CurrentY = YSCALE * YScaleTicks + StartY + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)

        Printer.FontSize = 10
        Printer.FontBold = False
        Dim Y As Single

        For J = 0 To YScaleTicks
            'Draw Y axis
            Printer.Line(XMINV - 0.02 * Printer.ScaleWidth, StartY + J * YSCALE, _
                         XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth, StartY + J * YSCALE, RGB(0, 0, 0), False, False)

            'Place left y labels
            Y = StartY + J * YSCALE        'With Converter, Adjust text value
            Y = Fix(Y * LengthFt2M.Factor * 100) / 100
            GridText = VB6.Format(Y, "0.0")
            Printer.CurrentY = StartY + J * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
            Printer.CurrentY = StartY + J * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A")
            ' Depth labels subtract the upstream invert from the truncated elevation, e.g. 105.25
            ' with an invert of 100 gives 5.25, formatted with UnitFormat.
            GridText = VB6.Format(Y - INVU(Sc).Value, UnitFormat)
            Printer.Write(GridText)
        Next

        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        Printer.CurrentX = XMINV + (XMAXV - XMINV)
        Printer.CurrentY = StartY + 1.5 * Printer.TextHeight(GridText)
        Printer.Write(GridText)

        ' Drawn only when the embankment lies within YMAXV, as a thick line overhanging the grid
        ' by 1 percent of the width on each side.
        If TOPELEV(Sc).EngValue <= YMAXV Then

            ' Draw the embankment line
            Printer.ForeColor = EmbankColor
            Printer.DrawWidth = 6
            Printer.DrawStyle = 0
            H = XMINV - 0.01 * Printer.ScaleWidth
            K = TOPELEV(Sc).EngValue : Printer.PSet(H, K)
            Printer.DrawWidth = 6
            H = XMINV + LIMIT * SCX + 0.01 * Printer.ScaleWidth
            Printer.Line(H, K)
            Printer.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Top_of_Embankment
            Printer.CurrentY = K + 1.25 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV + 0.02 * Printer.ScaleWidth
            Printer.Write(GridText)
        End If

        ' The crown, invert plus rise, is drawn only above StartY, and its caption ends half its
        ' own width short of the line's right end.
        If INVU(Sc).EngValue + PRISE(Sc).EngValue > StartY Then
            ' Draw the pipe line
            Printer.ForeColor = PipeOutline
            Printer.DrawWidth = 6
            Printer.DrawStyle = 0
            H = XMINV - 0.01 * Printer.ScaleWidth
            K = INVU(Sc).EngValue + PRISE(Sc).EngValue : Printer.PSet(H, K)
            Printer.DrawWidth = 6
            H = XMINV + LIMIT * SCX + 0.01 * Printer.ScaleWidth
            Printer.Line(H, K)
            Printer.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Top_of_Culvert
            Printer.CurrentY = K + 1.25 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = H - 1.5 * Math.Abs(Printer.TextWidth(GridText))
            Printer.Write(GridText)
        End If

        Printer.ForeColor = PCurveIcColor
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0
        ' FillStyle 0 makes the Circle markers below filled rather than outlined.
        Printer.FillStyle = 0

        H = Q(1).EngValue : K = HGE(1).EngValue
        Printer.DrawStyle = 0

        ' N holds the color of the segment leaving point 1: inlet control, outlet control, or dark
        ' red when overtopping flow QT(1) is positive.
        If InlCtl(1) Then
            N = PCurveIcColor
        Else
            N = PCurveOcColor
        End If

        If QT(1).EngValue > 0 Then N = RGB(153, 0, 0)

        Printer.PSet(H, K, N)

        If InlCtl(1) = False Then
            Printer.Circle(H, K, 0.003 * Printer.ScaleWidth, N)
        End If

        ' Each segment uses the color N set for its start point P - 1, and the end marker depends
        ' on InlCtl(P - 1) too; N is recomputed for point P only after drawing.
        For P = 2 To NPoints
            H = Q(P).EngValue
            K = HGE(P).EngValue
            Printer.Line(True, 0, 0, False, H, K, N, False, False)
            If InlCtl(P - 1) = False Then
                Printer.Circle(H, K, 0.003 * Printer.ScaleWidth, N)
            End If

            If InlCtl(P) Then
                N = PCurveIcColor
            Else
                N = PCurveOcColor
            End If

            ' From point 2 onward, headwater above the embankment top also turns the following
            ' segment dark red.
            If QT(P).EngValue > 0 Or HGE(P).EngValue > TOPELEV(Sc).EngValue Then
                N = RGB(153, 0, 0)
            End If
        Next

        '----------------------------------------------------------------------------------
        '   Draw the Spillway Limit lines
        '----------------------------------------------------------------------------------

        If ErrorHGL = False Then
            Printer.ForeColor = QBColor(0)
            Printer.DrawWidth = 1
            Printer.DrawStyle = 2

            ' Set the HGL line at the downstream limit
            H = XMINV - 0.01 * Printer.ScaleWidth
            ' Dotted line at HGJ(Sc) across the grid with 1 percent overhang on each side, then a
            ' vertical drop at flow QCH(Sc) to 1 percent of the height beyond YMINV.
            K = HGJ(Sc).EngValue : Printer.PSet(H, K, QBColor(0))

            ' Draw the hgl line to the upstream limit
            H = XMINV + LIMIT * SCX + 0.01 * Printer.ScaleWidth : Printer.Line(True, 0, 0, False, H, K, QBColor(0), False, False)

            ' Draw the critical depth line, first set to the end of the hgl line
            H = QCH(Sc).EngValue : Printer.PSet(H, K, QBColor(0))
            K = YMINV + 0.01 * Printer.ScaleHeight    ' Move down for the critical depth line
            Printer.Line(True, 0, 0, False, H, K, QBColor(0), False, False)
            Printer.DrawStyle = 0
        End If
        Printer.FillStyle = 0

        Dim DL As Single
        DL = 0.05 * Printer.ScaleWidth

        GridText = My.Resources.MainMenu___Outlet_Control

        N = PCurveOcColor
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0
        ' The outlet-control entry gets a marker at its swatch midpoint, matching the curve's
        ' outlet-control points.
        H = XMINV : K = StartY + 3 * Printer.TextHeight(GridText)
        Printer.Circle(H + DL * 0.5, K, 0.003 * Printer.ScaleWidth, N)
        Printer.Line(H, K, H + DL, K, N, False, False)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(0)
        Printer.Write(GridText)

        ' Fill returns to transparent for the rest of the legend.
        Printer.FillStyle = 1
        N = PCurveIcColor
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0
        ' The inlet swatch starts after the first swatch, the outlet caption and a gap of DL.
        H = XMINV + DL + Printer.TextWidth(GridText) + 1 * DL
        K = StartY + 3 * Printer.TextHeight(GridText)
        Printer.Line(H, K, H + DL, K, N, False, False)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(0)

        GridText = My.Resources.MainMenu___Inlet_Control
        Printer.Write(GridText)

        ' An overtopping entry is added only if some point from 2 to NPoints has positive QT. Exit
        ' For keeps it to a single entry.
        For P = 2 To NPoints
            If QT(P).EngValue > 0 Then
                ' The outlet caption is measured again from the resource because GridText has
                ' since been overwritten.
                H = XMINV + DL + Printer.TextWidth(My.Resources.MainMenu___Outlet_Control) + 1 * DL
                ' GridText now holds the inlet-control label, so its width is added to place the
                ' third swatch.
                H = H + DL + Printer.TextWidth(GridText) + 1 * DL
                K = StartY + 3 * Printer.TextHeight(GridText)
                Printer.Line(H, K, H + DL, K, RGB(153, 0, 0), False, False)
                Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
                Printer.ForeColor = QBColor(0)
                GridText = My.Resources.MainMenu___Overtopping
                Printer.Write(GridText)
                Exit For
            End If
        Next

    End Sub

End Class
