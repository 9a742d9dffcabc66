Imports Microsoft.VisualBasic.Compatibility

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region "Chart Printing and Exporting to Files"

    Public Sub PrintChPCurve()

        'Routine to print performance curve at origin 'y' with start at the absolute coordinate 'x'
        'Calculates and draws horizontal and vertical axis.
        Printer.Scale(SX1 - (SX2 - SX1) * 0, CSng(SY1 + (SY1 - SY2) * 0.7), SX2, SY2 - (SY1 - SY2) * 0)

        Printer.FontSize = 10
        Printer.ForeColor = QBColor(0) 'Norme ASME: Black color for text and lines in standard nomogram-like charts.
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1

        Dim LengthKey As Single
        Dim g, j, subTick As Short
        Dim l, m As Single

        'NOTE: GridText is an auxiliary string used to print captions to chart grid.


        'Vertical and Horizontal grid lines and labels
        'The following code prints the horizontal graticule.
        For g = 0 To YScaleTicks - 1
            ' Each major band gets InterYScale evenly spaced grey lines. The last one lands on g +
            ' 1 and is redrawn later by the black major line. For example, InterYScale = 4 puts
            ' lines at 0.25, 0.5, 0.75 and 1.0.
            IncV = g
            For subTick = 1 To InterYScale
                IncV = IncV + 1 / InterYScale
                Printer.Line(XMINV, StartY + (IncV) * YSCALE, XMINV + LIMIT * SCX, StartY + (IncV) * YSCALE, RGB(200, 200, 200))
            Next subTick
        Next g
        Printer.ForeColor = QBColor(0) ''Norme ASME: Black color for text and lines in standard nomogram-like charts.
        Printer.DrawWidth = GridLineWidth

        'The following code prints the vertical graticule of the chart.
        For g = 0 To LIMIT
            Printer.Line(XMINV + (g) * SCX, StartY, XMINV + (g) * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0))
            Printer.CurrentX = XMINV + (g) * SCX
            ' The label is the x coordinate times the flow factor. For example, 2500 prints
            ' "2,500", 7.4 prints "7.4" and 350.6 prints "351".
            m = (XMINV + (g) * SCX) * FlowCfs2Cms.Factor
            If m >= 1000 Then
                GridText = VB6.Format(m, "#,##0")
            ElseIf m <= 10 Then
                GridText = VB6.Format(m, "0.0")
            Else
                GridText = VB6.Format(m, "0")
            End If
            ' Abs keeps the offset direction fixed whatever the sign of the scaled text height.
            Printer.CurrentY = StartY - 0.5 * System.Math.Abs(Printer.TextHeight(GridText))
            ' Centres the label horizontally on its grid line.
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
        Next g
        Printer.FontSize = 12
        GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.25 * System.Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - (1.25) * System.Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.25 * System.Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth + (0.15) * System.Math.Abs(Printer.TextWidth(GridText))
        GridText = String.Format(My.Resources.ExpressApp_Elev_format_0, UnitFeet)
        Printer.Write(GridText)
        GridText = My.Resources.MainMenu_Performance_Curve
        Printer.FontBold = True
        Printer.FontSize = 12
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.5 * System.Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * System.Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)
        Printer.FontSize = 10
        Printer.FontBold = False
        'Horizontal (left) grid lines and labels
        'Controls and represents the vertical depth axis.
        For g = 0 To YScaleTicks
            Printer.Line(XMINV - (0.02) * Printer.ScaleWidth, StartY + (g) * YSCALE, XMINV + LIMIT * SCX + (0.02) * Printer.ScaleWidth, StartY + (g) * YSCALE, RGB(0, 0, 0))
            l = StartY + (g) * YSCALE
            ' Fix truncates rather than rounds to two decimals, so 3.456 becomes 3.45.
            l = Fix(l * LengthFt2M.Factor * 100) / 100

            GridText = VB6.Format(l, UnitFormat)

            Printer.CurrentY = StartY + (g) * YSCALE + 0.5 * System.Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV - (0.02) * Printer.ScaleWidth - (1.25) * Printer.TextWidth(GridText)
            Printer.Write(GridText)
            Printer.CurrentY = StartY + (g) * YSCALE + 0.5 * System.Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV + LIMIT * SCX + (0.02) * Printer.ScaleWidth + Printer.TextWidth("A")
            ' The right axis shows elevation as invert elevation plus the truncated depth, so both
            ' axes share one grid line.
            GridText = VB6.Format(ChInvEl(Sc).Value + l, UnitFormat)
            Printer.Write(GridText)
        Next g
        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        Printer.CurrentX = XMINV + (XMAXV - XMINV)
        Printer.CurrentY = YMINV + 2 * Printer.TextHeight(GridText)

        Printer.Write(GridText)

        'Sets color and width for the performance curve line.
        Printer.ForeColor = PCurveOcColor
        Printer.DrawWidth = GridLineWidth
        ' False converts to 0, which is the solid style.
        Printer.DrawStyle = False
        H = XMINV
        K = YMINV
        ' When the first point already lies on YMINV, the curve starts at its flow, so no stray
        ' segment runs along the axis.
        If K = ChDepth(1).EngValue Then H = ChQ(1).EngValue

        Printer.PSet((H), (K))
        Printer.DrawWidth = LineWidth
        ' Points start at index 1; index 0 holds the normal-depth point drawn below.
        For j = 1 To ChNPoints
            H = (ChQ(j).EngValue)
            K = (ChDepth(j).EngValue)
            ' The start is taken from the current position, so each call continues the polyline
            ' from the previous point.
            Printer.Line((True), (0), (0), (False), (H), (K), PCurveOcColor)
        Next j
        ' On an error only the guide lines are skipped; the legend is still printed.
        If ErrorHGL = True Then GoTo Flach
        Printer.ForeColor = QBColor(0) ''Norme ASME: Black color for text and lines in standard nomogram-like charts.

        Printer.DrawWidth = 1
        ' Dotted style for the normal-depth guides.
        Printer.DrawStyle = 2
        ' The horizontal guide overhangs the grid by 1% of the scale width on each side.
        H = XMINV - (0.01) * Printer.ScaleWidth
        K = (ChDepth(0).EngValue)
        Printer.PSet((H), (K), QBColor(0))
        H = XMINV + LIMIT * SCX + (0.01) * Printer.ScaleWidth
        Printer.Line((True), (0), (0), (False), (H), (K), QBColor(0))
        H = ChQ(0).EngValue
        Printer.PSet((H), (K), QBColor(0))
        ' The vertical guide drops from the normal-depth point to just past YMINV.
        K = YMINV + (0.02) * Printer.ScaleHeight
        Printer.Line((True), (0), (0), (False), (H), (K), QBColor(0))
        Printer.DrawStyle = False
Flach:
        LengthKey = 0.05 * Printer.ScaleWidth
        GridText = My.Resources.MainMenu___Normal_Depth
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = False
        H = XMINV
        K = StartY + 2.5 * Printer.TextHeight(GridText)
        Printer.Line((H), (K), (H + LengthKey), (K), PCurveOcColor)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(0) ''Norme ASME: Black color for text and lines in standard nomogram-like charts.
        ' After Line, the current position is the key's right end, so the caption starts there.
        Printer.Write(GridText)
        Printer.DrawWidth = 1
    End Sub

#End Region

End Class
