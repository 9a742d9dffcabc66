' Draws the NPoints pairs Q(i), HGE(i) on Pic1 as a line chart, with a labelled grid, reference
' lines and a legend, or a centred message when there are too few points. All inputs and layout
' values are shared class fields, so callers must fill NPoints, Q, HGE, QT, InlCtl and the
' Sc-indexed arrays before calling. The Y range comes from HGE and the X range from QMIN/QMax at
' index Sc. Two CoordinateConverter calls then adjust the tick layout. Later drawing steps and the
' zoom or scroll code read the resulting XMINV, SCX, LIMIT, StartY, YSCALE, YScaleTicks and
' SX1..SY2.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl
    '********************************************************************************************************
    '------------------------------------------------------------------------------------------------------

    Sub PCurvePlot()

        ' Shared layout fields are zeroed first, so the early return for too few points leaves no
        ' values from the previous plot behind.
        InterYScale = 0

        PADX = 0
        YScaleTicks = 0
        PlotBottom = 0
        DATUM = 0
        HT = 0
        IncV = 0
        LIMIT = 0

        Pic1.CreateHydroGraphics()

        ' A single point cannot form a segment, so the resource message is centred on a fixed
        ' 0–100 scale instead of drawing a chart.
        If NPoints < 2 Then
            Pic1.Scale(0, 0, 100, 100)
            Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Plot_not_available
            Pic1.CurrentX = 50 - (Pic1.TextWidth(GridText) * 0.5)
            Pic1.CurrentY = 50
            Pic1.Print(GridText)

            Return
        End If

        ' Sc indexes the arrays from 1, so 0 is treated as the first entry.
        If Sc = 0 Then Sc = 1
        ' HGE(NPoints) is taken as the top and HGE(1) as the bottom, which assumes the points are
        ' ordered by rising HGE.
        YMAXV = HGE(NPoints).EngValue
        YMINV = HGE(1).EngValue
        ' Both limits are snapped to whole units, with the top rounded outward. For example,
        ' 100.3..108.6 becomes 100..109.
        YMAXV = Fix(YMAXV + 1)
        YMINV = Fix(YMINV)
        'of 6/1/2022: DATUM now contains the minimum elevation, YMINV may have been modified.
        DATUM = YMINV
        HT = YMAXV
        XMAXV = QMax(Sc).EngValue
        XMINV = QMIN(Sc).EngValue
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        Pic1.FillStyle = 0
        Pic1.FillColor = RGB(0, 0, 255)
        Dim filW As Single = XMAXV - XMINV
        PADX = XMAXV - XMINV
        Pic1.DrawStyle = 0
        Pic1.DrawWidth = 1
        '---------- find max and Min of X and Y axis -------------
        'note: use chart page scale factor x to come up with a reasonable scale maximum and minimum value in X axis

        If filW >= 1 And filW <= 20 Then
            SCX = 1
        ElseIf filW >= 20 And filW <= 50 Then
            SCX = 2
        ElseIf filW >= 50 And filW <= 100 Then
            SCX = 5
        ElseIf filW > 100 Then
            SCX = 10
        Else
            SCX = 2
        End If
        ' The span is a whole number here, so there is one tick per unit. For 100..109 that is 9
        ' ticks with YSCALE 1.
        YScaleTicks = CShort(CDbl(CSng(YMAXV - YMINV)))


        StartY = DATUM
        YSCALE = Fix((HT - StartY) / (YScaleTicks))
        If YSCALE * (YScaleTicks) < HT - StartY Then YSCALE = YSCALE + 1

        ' Ticks are rounded up to cover XMAXV. A span of 0..37 with SCX 2 gives Int(18.5) = 18,
        ' and 36 < 37 raises it to 19.
        LIMIT = CShort(Int((XMAXV - XMINV) / SCX))

        If XMINV + (LIMIT * SCX) < XMAXV Then LIMIT = LIMIT + 1

        ' This uses YSCALE before the converter changes it. It sets how many light sub-grid lines
        ' each Y tick gets.
        InterYScale = YSCALE * 5


        ' The converters may replace the start, step and tick count for both axes. XMAXV is
        ' therefore rebuilt from their results so the grid edge matches the last tick.
        Dim convStartX = New CoordinateConverter(FlowCfs2Cms.Factor, XMINV, SCX, LIMIT)
        SCX = convStartX.NewIncrement
        LIMIT = convStartX.NewNumOfTicks
        XMINV = CSng(convStartX.NewStartValue)

        Dim convStartY = New CoordinateConverter(LengthFt2M.Factor, StartY, YSCALE, YScaleTicks)
        YSCALE = convStartY.NewIncrement
        YScaleTicks = convStartY.NewNumOfTicks
        StartY = CSng(convStartY.NewStartValue)
        XMAXV = XMINV + (LIMIT * SCX)

        PADX = XMAXV - XMINV

        ' StartY cancels inside the brackets, so the bottom margin is 22% of the Y grid height
        ' below StartY. For a 9-unit grid starting at 100, this gives 98.02.
        PlotBottom = StartY - (0.11 * (StartY + (2 * (YSCALE * YScaleTicks)) - StartY))

        ' The view window is recomputed only when not zooming, so a zoomed view keeps its own
        ' SX1..SY2. The left margin is 16% and the right margin 18% of the X span, and the top is
        ' 1.2 grid heights above StartY.
        If Not ZoomOn And Not ImZoomed Then
            SX1 = CSng(XMINV - (0.16 * PADX))
            SY1 = CSng(StartY + (1.2 * (YSCALE * YScaleTicks)))
            SX2 = CSng(XMAXV + (0.18 * PADX))
            SY2 = PlotBottom
            SetScroll()
        End If
        Pic1.Scale()

        ' Unzoomed, the picture fills the panel. Zoomed, its width leaves room for the grid and
        ' the vertical scrollbar, and its height leaves room for the horizontal scrollbar.
        Select Case ImZoomed
            Case False
                Pic1.Width = Panel.Width
                Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht)
            Case Else
                Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(DirectCast(Grid, System.Windows.Forms.Control).Left) - VB6.PixelsToTwipsX(DirectCast(Grid, System.Windows.Forms.Control).Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))
                Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht - VB6.PixelsToTwipsY(SCROLLX.Height))
        End Select
        SCROLLX.Visible = ImZoomed
        SCROLLY.Visible = ImZoomed
        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height
        ScrollPanel.Visible = ImZoomed
        ' SY1 is larger than SY2, so Y values increase upward on screen.
        Pic1.Scale(SX1, SY1, SX2, SY2)
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        Pic1.FillStyle = 1
        ' This caps the sub-grid density. For example, 20 is halved to 10 and then forced to 5,
        ' while 15 becomes 7.5.
        If InterYScale > 10 Then InterYScale = InterYScale / 2
        If InterYScale >= 10 Then InterYScale = 5
        Dim iy, iX As Short
        ' Each tick row gets InterYScale grey lines at fractional steps, ending on the next tick
        ' line.
        For iy = 0 To YScaleTicks - 1
            IncV = iy
            For iX = 1 To CShort(InterYScale)
                IncV = IncV + (1 / InterYScale)
                Pic1.Line(XMINV, StartY + (IncV * YSCALE), XMINV + (LIMIT * SCX), StartY + (IncV * YSCALE), RGB(200, 200, 200), False, False)
            Next iX

        Next iy
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        ' Vertical grid lines and flow labels are drawn at every tick from 0 to LIMIT. SI labels
        ' are multiplied by FlowCfs2Cms.Factor and keep decimals, while other labels are whole
        ' numbers.
        For iX = 0 To LIMIT
            Pic1.Line(XMINV + (iX * SCX), StartY, XMINV + (iX * SCX), StartY + (YSCALE * YScaleTicks), RGB(0, 0, 0), False, False)
            Pic1.CurrentX = XMINV + (iX * SCX)
            If UnitConvertersManager.IsSI Then
                GridText = VB6.Format((XMINV + (iX * SCX)) * FlowCfs2Cms.Factor, "0.00#")
            Else
                GridText = VB6.Format(XMINV + (iX * SCX), "0")
            End If
            ' Abs is used because text height can come back negative under the upward Y scale.
            Pic1.CurrentY = StartY - (0.5 * System.Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = Pic1.CurrentX - (0.5 * Pic1.TextWidth(GridText))
            Pic1.Print(GridText)
        Next iX

        GridText = String.Format(My.Resources.ExpressApp_Hw_format_0, UnitFeet)
        Pic1.CurrentY = (YSCALE * YScaleTicks) + StartY + (2 * System.Math.Abs(Pic1.TextHeight(GridText)))

        Pic1.CurrentX = XMINV - (1.5 * System.Math.Abs(Pic1.TextWidth(GridText)))
        Pic1.Print(GridText)
        GridText = String.Format(My.Resources.ExpressApp_Hw_Depth_format_0, UnitFeet)
        Pic1.CurrentY = (YSCALE * YScaleTicks) + StartY + (2 * System.Math.Abs(Pic1.TextHeight(GridText)))

        Pic1.CurrentX = XMINV + (LIMIT * SCX) + (0.02 * Pic1.ScaleWidth) - (0.35 * System.Math.Abs(Pic1.TextWidth(GridText)))
        Pic1.Print(GridText)

        GridText = CulvName
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, True)
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 10)
        Pic1.CurrentY = (YSCALE * YScaleTicks) + StartY + (2 * System.Math.Abs(Pic1.TextHeight(GridText)))

        Pic1.CurrentX = XMINV + ((XMAXV - XMINV) * 0.5) - (0.5 * System.Math.Abs(Pic1.TextWidth(GridText)))
        Pic1.Print(GridText)

        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, False)
        Dim c As Single
        Dim r As Short
        ' Each tick line extends 2% of the scale width past both sides. The left label is the tick
        ' value times LengthFt2M.Factor, truncated to hundredths before formatting. The right
        ' label is that value minus INVU(Sc).Value.
        For r = 0 To YScaleTicks
            Pic1.Line(XMINV - (0.02 * Pic1.ScaleWidth), CDbl(StartY + (r * YSCALE)), XMINV + (LIMIT * SCX) + (0.02 * Pic1.ScaleWidth), CDbl(StartY + (r * YSCALE)), RGB(0, 0, 0), False, False)
            c = (StartY + (r * YSCALE)) * LengthFt2M.Factor
            c = Fix(c * 100) / 100
            GridText = VB6.Format(c, "0.0")
            Pic1.CurrentY = StartY + (r * YSCALE) + (0.5 * System.Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = XMINV - (0.02 * Pic1.ScaleWidth) - (1.25 * Pic1.TextWidth(GridText))
            Pic1.Print(GridText)
            Pic1.CurrentY = StartY + (r * YSCALE) + (0.5 * System.Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = XMINV + (LIMIT * SCX) + (0.02 * Pic1.ScaleWidth) + Pic1.TextWidth("A")
            GridText = VB6.Format(c - INVU(Sc).Value, UnitFormat)
            Pic1.Print(GridText)

        Next r

        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        Pic1.CurrentX = XMINV + (XMAXV - XMINV)
        Pic1.CurrentY = StartY + (1.5 * Pic1.TextHeight(GridText))
        Pic1.Print(GridText)

        ' The resource-labelled horizontal line at TOPELEV is drawn only when it falls within the
        ' Y range.
        If TOPELEV(Sc).EngValue <= YMAXV Then
            Pic1.ForeColor = EmbankColor
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 0
            H = XMINV - (0.01 * Pic1.ScaleWidth)
            K = TOPELEV(Sc).EngValue
            Pic1.PSet((H), (K))
            Pic1.DrawWidth = 2
            H = XMINV + (LIMIT * SCX) + (0.01 * Pic1.ScaleWidth)
            Pic1.Line((H), (K), -1)
            Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Top_of_Embankment
            Pic1.CurrentY = K + (1.25 * System.Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = XMINV + (0.02 * Pic1.ScaleWidth)
            Pic1.Print(GridText)
        End If

        ' The horizontal line at INVU + PRISE is drawn only when it lies above the bottom of the
        ' grid.
        If INVU(Sc).EngValue + PRISE(Sc).EngValue > StartY Then
            Pic1.ForeColor = PipeOutline
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 0
            H = XMINV - (0.01 * Pic1.ScaleWidth)
            K = INVU(Sc).EngValue + PRISE(Sc).EngValue
            Pic1.PSet((H), (K))
            Pic1.DrawWidth = 2
            H = XMINV + (LIMIT * SCX) + (0.01 * Pic1.ScaleWidth)
            Pic1.Line((H), (K), -1)
            Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Top_of_Culvert
            Pic1.CurrentY = K + (1.25 * System.Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = H - (1.5 * System.Math.Abs(Pic1.TextWidth(GridText)))
            Pic1.Print(GridText)
        End If

        'of 3/31/10: plot the controlling flow (from inlet) as lighter...
        Pic1.ForeColor = PCurveIcColor
        Pic1.DrawWidth = 1
        Pic1.DrawStyle = 0
        H = Q(1).EngValue
        K = HGE(1).EngValue
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        ' The colour for the first segment comes from point 1. A positive QT overrides it with
        ' dark red.
        If InlCtl(1) Then
            Pic1.ForeColor = PCurveIcColor
        Else
            Pic1.ForeColor = PCurveOcColor
        End If
        If QT(1).EngValue > 0 Then Pic1.ForeColor = RGB(153, 0, 0)

        Pic1.PSet((H), (K))
        Dim i As Short
        ' Each segment is drawn with the colour chosen at the previous point, so point i decides
        ' the colour of the segment from i to i+1. Dark red wins when QT is positive or HGE is
        ' above TOPELEV(Sc).
        For i = 2 To NPoints
            H = Q(i).EngValue
            K = HGE(i).EngValue
            Pic1.Line((H), (K), -1)
            If InlCtl(i) Then
                Pic1.ForeColor = PCurveIcColor
            Else
                Pic1.ForeColor = PCurveOcColor
            End If
            If QT(i).EngValue > 0 Or HGE(i).EngValue > TOPELEV(Sc).EngValue Then Pic1.ForeColor = RGB(153, 0, 0)
        Next i

        ' The dashed horizontal line at HGJ(Sc) and the vertical drop from QCH(Sc) are drawn only
        ' when ErrorHGL is False. The red circle marks where the two lines meet, with a radius of
        ' 0.4% of the scale width.
        If Not ErrorHGL Then
            Pic1.ForeColor = QBColor(0)
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 2
            H = XMINV - (0.01 * Pic1.ScaleWidth)
            K = HGJ(Sc).EngValue
            Pic1.PSet((H), (K))
            H = XMINV + (LIMIT * SCX) + (0.01 * Pic1.ScaleWidth)
            Pic1.Line((H), (K), -1)

            H = QCH(Sc).EngValue
            Pic1.PSet((H), (K))
            K = YMINV + (0.02 * Pic1.ScaleHeight)
            Pic1.Line((H), (K), -1)
            H = QCH(Sc).EngValue
            K = HGJ(Sc).EngValue
            Pic1.DrawWidth = 3
            Pic1.FillColor = VB6Constants.vbRed
            Pic1.FillStyle = 0
            Pic1.Circle(H, K, 0.004F * Pic1.ScaleWidth, VB6Constants.vbRed, Single.NaN, Single.NaN, 1)
            Pic1.DrawStyle = 0
        End If
        Dim XINC As Single
        ' XINC is the length of a legend swatch, and it is also the gap between legend entries.
        XINC = 0.05 * Pic1.ScaleWidth
        '----------------------------------------------
        GridText = My.Resources.MainMenu___Outlet_Control
        Pic1.ForeColor = PCurveOcColor
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        H = XMINV
        K = StartY + (2.5 * Pic1.TextHeight(GridText))
        Pic1.Line((H), (K), H + XINC, (K), -1, False, False)
        Pic1.CurrentY = K - (0.5 * Pic1.TextHeight(GridText))
        Pic1.ForeColor = QBColor(0)
        Pic1.Print(GridText)

        Pic1.ForeColor = PCurveIcColor
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        ' The second legend entry starts after the first swatch, the first label's width and one
        ' more gap.
        H = XMINV + XINC + Pic1.TextWidth(GridText) + (1 * XINC)
        K = StartY + (2.5 * Pic1.TextHeight(GridText))
        Pic1.Line((H), (K), H + XINC, (K), -1, False, False)
        Pic1.CurrentY = K - (0.5 * Pic1.TextHeight(GridText))
        Pic1.ForeColor = QBColor(0)
        GridText = My.Resources.MainMenu___Inlet_Control
        Pic1.Print(GridText)
        'Scenario 205 moved to print after Inlet control lines.

        Dim im As Short
        ' The third legend entry is added at most once, at the first point after point 1 with
        ' positive QT. Its position is offset twice from the left, using the width of the second
        ' label then held in GridText.
        For im = 2 To NPoints
            If QT(im).EngValue > 0 Then
                H = XMINV + XINC + Pic1.TextWidth(GridText) + (1 * XINC)
                H = H + XINC + Pic1.TextWidth(GridText) + (1 * XINC)
                K = StartY + (2.5 * Pic1.TextHeight(GridText))
                Pic1.Line((H), (K), H + XINC, (K), RGB(153, 0, 0), False, False)
                Pic1.CurrentY = K - (0.5 * Pic1.TextHeight(GridText))
                Pic1.ForeColor = QBColor(0)
                GridText = My.Resources.MainMenu___Overtopping
                Pic1.Print(GridText)
                Exit For
            End If
        Next im
    End Sub
End Class
