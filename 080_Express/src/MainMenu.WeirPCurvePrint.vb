' Prints the weir performance curve, with depth on the vertical axis and flow on the horizontal
' axis, onto the shared Printer surface. It sets the scale, then draws the grey minor grid, the
' vertical flow lines with their labels, the axis captions, and the black depth lines labelled on
' both sides. It then traces the WeirQ/WeirDepth points, draws dashed lines at the point at index
' 0 unless ErrorHGL is set, and ends with a legend line and the weir title.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu

	Inherits System.Windows.Forms.UserControl

    '=========================================================================
    ' Prints Performance Curve of Weir for given H list
    '=========================================================================
   Public Sub PrintWeirPCurve()
        Dim I As Short
        Dim J As Short
        Dim VInch As Short

        ' The top coordinate adds 0.7 of (SY1 - SY2) to SY1, which stretches the vertical range
        ' and leaves extra room below the plot.
        Printer.Scale(SX1 - (SX2 - SX1) * 0.0F, CSng(SY1 + (SY1 - SY2) * 0.7), SX2,
		SY2 - (SY1 - SY2) * 0.0F) 'Adjustment for lower margin 17.2

        Printer.FontSize = 10.0F
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = IntGridLineWidth

		Printer.FillStyle = 1

		' Each major band is split into InterYScale grey lines; with InterYScale = 4 and VInch =
		' 0, IncV reaches 0.25, 0.5, 0.75 and 1.0.
		For VInch = 0 To YScaleTicks - 1
			IncV = VInch
			For I = 1 To InterYScale
				IncV = IncV + 1.0F / InterYScale
				Printer.Line(XMINV, StartY + (IncV) * YSCALE, XMINV + LIMIT * SCX, StartY + (IncV) * YSCALE, RGB(200, 200, 200))
			Next I
		Next VInch
		Printer.ForeColor = QBColor(0)
		Printer.DrawWidth = GridLineWidth

		For VInch = 0 To LIMIT
			Printer.Line(XMINV + VInch * SCX, StartY, XMINV + VInch * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0))
			Printer.CurrentX = XMINV + VInch * SCX
			If UnitConvertersManager.IsSI Then
				' Tick labels show the flow at that tick, converted with two decimals in SI or as
				' a whole number otherwise.
				GridText = VB6.Format(((XMINV + VInch * SCX) * FlowCfs2Cms.Factor), "0.00")
			Else
				GridText = VB6.Format((XMINV + VInch * SCX), "0")
			End If
			' Math.Abs keeps the offset positive whatever sign the scaled text height has, so the
			' label sits half a line off StartY and is centred on its tick.
			Printer.CurrentY = StartY - 0.5 * Math.Abs(Printer.TextHeight(GridText))
			Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
			Printer.Write(GridText)
		Next VInch
		Printer.FontSize = 12.0F
		' The depth caption is written twice, once left of the plot and once right of it, at the
		' same height.
		GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, Module1.UnitFeet)
		Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Printer.TextHeight(GridText))
		Printer.CurrentX = XMINV - 1.25 * Math.Abs(Printer.TextWidth(GridText))
		Printer.Write(GridText)
		Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Printer.TextHeight(GridText))
		Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth + 0.15 * Math.Abs(Printer.TextWidth(GridText))
		Printer.Write(GridText)
        GridText = My.Resources.MainMenu_Performance_Curve
        Printer.FontBold = True
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.0F * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)
        Printer.FontSize = 10.0F
        Printer.FontBold = False

		Dim VSingle As Single
		For VInch = 0 To YScaleTicks
			Printer.Line(XMINV - 0.02 * Printer.ScaleWidth, StartY + VInch * YSCALE, XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth, StartY + VInch * YSCALE, RGB(0, 0, 0))
			VSingle = StartY + VInch * YSCALE
			' Fix truncates rather than rounds: a converted value of 1.0537 gives Fix(105.37) =
			' 105, which prints as 1.05.
			VSingle = Fix(VSingle * LengthFt2M.Factor * 100.0F) / 100.0F
			GridText = VB6.Format(VSingle, UnitFormat)
			Printer.CurrentY = StartY + VInch * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
			Printer.CurrentX = XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText)
			Printer.Write(GridText)
			Printer.CurrentY = StartY + VInch * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
			Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A")
            GridText = VB6.Format(VSingle, UnitFormat)
            Printer.Write(GridText)
        Next

        Printer.FontSize = 12.0F
        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, Module1.UnitQ)
        Printer.CurrentX = XMINV + (XMAXV - XMINV)
        Printer.CurrentY = YMINV + 1.5 * Printer.TextHeight(GridText)
        Printer.Write(GridText)

		Printer.FontSize = 10.0F
		Printer.DrawWidth = 1
		Printer.DrawStyle = 0
		H = XMINV
		K = YMINV


        ' When the axis minimum equals the first depth, the pen starts at the first flow instead
        ' of the axis corner.
        If K = WeirDepth(1).EngValue Then
            H = WeirQ(1).EngValue
        End If
		Printer.PSet(H, K, PCurveOcColor)

		'Connect Points with lines
		Printer.DrawWidth = LineWidth
		' Each Line call carries on from the last plotted point to (H, K), which joins points 1 to
		' WeirNPoints in order.
		For J = 1 To WeirNPoints Step 1
			H = WeirQ(J).EngValue
			K = WeirDepth(J).EngValue
            Printer.Line(True, 0.0F, 0.0F, False, H, K, PCurveOcColor)
        Next J

		If Not ErrorHGL Then
			'Connect 'V' points with lines
			Printer.ForeColor = QBColor(0)
			Printer.DrawWidth = 1
			Printer.DrawStyle = 2
			' A dotted horizontal line at WeirDepth(0) runs 1% of the width past both plot edges.
			' A vertical line then drops from WeirQ(0) to just above YMINV.
			H = XMINV - 0.01 * Printer.ScaleWidth
			K = WeirDepth(0).EngValue

            Printer.PSet(H, K, QBColor(0))
            H = XMINV + LIMIT * SCX + 0.01 * Printer.ScaleWidth
            Printer.Line(True, 0.0F, 0.0F, False, H, K, QBColor(0))
            H = WeirQ(0).EngValue

            Printer.PSet(H, K, QBColor(0))
            K = YMINV + 0.02 * Printer.ScaleHeight
            Printer.Line(True, 0.0F, 0.0F, False, H, K, QBColor(0))
            Printer.DrawStyle = 0
        End If
		Dim ty As Single

		' The legend sample line is 5% of the page width long.
		ty = 0.05 * Printer.ScaleWidth
		'Plot Title
        If WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_V_Notch Then
            ' For V-notch weirs, the title begins with WeirL(Sc) shown as a whole number.
            GridText = "  " & VB6.Format(WeirL(Sc).EngValue, "0") & String.Format(My.Resources.MainMenu__Deg__0__Weir, EnumToString(GetType(ExpressEnums.EnumWeirType), WeirType(Sc), True))
        Else
            GridText = String.Format(My.Resources.MainMenu____0__Weir, EnumToString(GetType(ExpressEnums.EnumWeirType), WeirType(Sc), True))
        End If

		Printer.DrawWidth = LineWidth
		Printer.DrawStyle = 0
		H = XMINV
		K = StartY + 2.5 * Printer.TextHeight(GridText)
        ' Line leaves CurrentX at the end of the sample line, so the title starts right after it;
        ' CurrentY moves up half a line to centre the text.
        Printer.Line(H, K, H + ty, K, PCurveOcColor)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(0)
        Printer.Write(GridText)
        Printer.DrawWidth = 1S
    End Sub
End Class
