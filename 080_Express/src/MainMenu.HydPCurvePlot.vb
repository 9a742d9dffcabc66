' Draws a chart in Pic1 of required orifice diameter (horizontal, from ReqDia) against stage
' (vertical, from PStage), with drawdown times from ReqTime down the right side. It first works
' out axis ranges and tick spacing from the stage and diameter arrays. Then it sets the picture's
' world window and size, which depend on the zoom flags, and draws gridlines, labels, the curve,
' the selected-row marker and a legend. It reads and writes many shared fields of MainMenu, and
' SetScroll relies on the window corners SX1..SY2 set here.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#End Region
    Public Sub HydPCurvePlot()

        ' Reset the shared layout fields first so that the early exit below leaves no values from
        ' a previous plot behind.
        InterYScale = 0
        PADX = 0
        YScaleTicks = 0
        PlotBottom = 0
        DATUM = 0
        HT = 0
        IncV = 0
        LIMIT = 0

        Pic1.CreateHydroGraphics()
        ' With a non-positive target flow, a centred message is drawn on a 0-100 scale and nothing
        ' else runs, so the zoom and scroll state stay as they were.
        If QTarget(Sc).EngValue <= 0 Then
            Pic1.Scale(0, 0, 100, 100)
            GridText = My.Resources.MainMenu_Plot_not_available__Target_Q_must_be_greater_than_0_
            Pic1.CurrentX = 50 - Pic1.TextWidth(GridText) * 0.5
            Pic1.CurrentY = 50
            Pic1.Print(GridText)
            Exit Sub
        End If

        If Sc = 0 Then
            Sc = 1
        End If

        ' increm scales the left-axis labels and mdf lifts each stage's point by index times mdf.
        ' In SI, stage 5 is drawn 5 * 0.016748 = 0.08374 higher; in other units mdf is 0, so there
        ' is no lift.
        If UnitConvertersManager.IsSI Then
            increm = 0.3R
            mdf = 0.016748
        Else
            mdf = 0.0R
            increm = 1.0R
        End If
        ' The vertical range runs from 0 to the stage at index StageMax, which is taken as the
        ' top.
        YMAXV = PStage(StageMax)
        YMINV = 0.0R
        DATUM = YMINV
        HT = YMAXV
        XMAXV = 0.0R
        Dim i As Short, j As Short, n As Short
        For j = 1 To StageMax
            If ReqDia(j) > XMAXV Then
                XMAXV = ReqDia(j)
            End If
        Next j
        ' XMINV becomes the smallest positive diameter, truncated. It stays at 1000 if no diameter
        ' is positive and below 1000.
        XMINV = 1000
        For j = 1 To StageMax
            If ReqDia(j) < XMINV And ReqDia(j) > 0.0R Then
                XMINV = ReqDia(j)
            End If
        Next j
        XMINV = Fix(XMINV)

        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        Pic1.FillStyle = 0
        Pic1.FillColor = RGB(0, 0, 255)
        PADX = XMAXV - XMINV
        Pic1.DrawStyle = 0
        Pic1.DrawWidth = 1
        ' The tick spacing is about a tenth of the range, rounded to an even whole number and at
        ' least 1. For a range of 37: 3.7 rounds to 4, halved to 2, doubled back to 4.
        SCX = Fix((XMAXV - XMINV) / 1)
        SCX = 1 * CShort(CShort((SCX / 10)) / 2) * 2
        If SCX <= 1.0R Then
            SCX = 1
        End If
        ' The stage count is halved at most twice to limit the major ticks. For 30 stages: 15,
        ' then CShort(7.5) = 8 by banker's rounding. StageMax must be at least 1, since YSCALE
        ' divides by it.
        YScaleTicks = StageMax
        If YScaleTicks > 10 Then
            YScaleTicks = CShort(YScaleTicks / 2.0R)
        End If
        If YScaleTicks > 10 Then
            YScaleTicks = CShort(YScaleTicks / 2.0R)
        End If
        StartY = DATUM
        ' YSCALE is the ceiling of height per tick. A height of 7.5 with 4 ticks gives Fix(1.875)
        ' = 1, raised to 2 because 4 < 7.5.
        YSCALE = Fix((HT - StartY) / YScaleTicks)
        If YSCALE * YScaleTicks < HT - StartY Then
            YSCALE = YSCALE + 1
        End If
        ' LIMIT counts the X intervals so that XMINV + LIMIT * SCX reaches XMAXV.
        LIMIT = Int((XMAXV - XMINV) / SCX)
        If XMINV + LIMIT * SCX < XMAXV Then
            LIMIT = LIMIT + 1
        End If
        InterYScale = YSCALE * 2.0R
        ' The converter's start, increment and count replace the computed ones, and XMAXV is
        ' rebuilt from them so the axis ends on a tick.
        Dim xts As New CoordinateConverter(LengthIn2MM.Factor, XMINV, SCX, LIMIT)
        SCX = xts.NewIncrement
        LIMIT = xts.NewNumOfTicks
        XMINV = xts.NewStartValue
        XMAXV = XMINV + LIMIT * SCX
        PADX = XMAXV - XMINV
        ' The StartY terms inside the brackets cancel, leaving StartY - 0.22 * YSCALE *
        ' YScaleTicks. With YSCALE 2 and 4 ticks, that is -1.76.
        PlotBottom = StartY - 0.11 * (StartY + 2 * (YSCALE * YScaleTicks) - StartY)
        ' The world window is recalculated only when not zoomed, with 16% margin left, 18% right
        ' and 20% above the top gridline. Zoomed plots keep their existing SX1..SY2.
        If ZoomOn = False And ImZoomed = False Then
            SX1 = XMINV - 0.16 * PADX
            SY1 = StartY + 1.2 * (YSCALE * YScaleTicks)
            SX2 = XMAXV + 0.18 * PADX
            SY2 = PlotBottom
            SetScroll()
        End If

        Pic1.Scale()
        ' When zoomed, the picture is narrowed to leave room for the grid and the vertical
        ' scrollbar, and both scrollbars and the corner panel are placed along its edges.
        Select Case ImZoomed
            Case False
                Pic1.Width = Panel.Width
                Pic1.Height = CInt(VB6.TwipsToPixelsY(Pic1Ht))
            Case True
                Pic1.Width = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width)))
                Pic1.Height = CInt(VB6.TwipsToPixelsY(Pic1Ht - VB6.PixelsToTwipsY(SCROLLX.Height)))
                SCROLLY.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width)))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height
                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height)))
                SCROLLX.Width = Pic1.Width
        End Select

        SCROLLX.Visible = ImZoomed
        SCROLLY.Visible = ImZoomed
        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height
        ScrollPanel.Visible = ImZoomed

        ' SY1 is above SY2, so Y grows upward.
        Pic1.Scale(SX1, SY1, SX2, SY2)
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        Pic1.FillStyle = 1
        ' Minor lines per interval start at twice YSCALE. They are halved if above 10 and then
        ' capped at 5. YSCALE 8 gives 16, then 8; YSCALE 12 gives 24, then 12, then 5.
        If InterYScale > 10 Then
            InterYScale = InterYScale / 2
        End If
        If InterYScale >= 10 Then
            InterYScale = 5
        End If
        ' IncV steps from i + 1/InterYScale to i + 1, so the last minor line of each interval
        ' falls on the next major line.
        For i = 0 To YScaleTicks - 1
            IncV = i
            For n = 1 To InterYScale
                IncV = IncV + 1 / InterYScale
                Pic1.Line(XMINV, StartY + IncV * YSCALE, XMINV + LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200))
            Next
        Next

        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        Dim VV As Single
        ' Vertical gridlines go at each tick, with labels showing the value times
        ' LengthIn2MM.Factor, centred on the tick at the baseline.
        For i = 0 To LIMIT
            Pic1.Line((XMINV + i * SCX), StartY, (XMINV + i * SCX), StartY + YSCALE * YScaleTicks, RGB(0, 0, 0))
            Pic1.CurrentX = XMINV + i * SCX
            GridText = VB6.Format((XMINV + i * SCX) * LengthIn2MM.Factor, FormatTable((XMINV + i * SCX) * LengthIn2MM.Factor))
            Pic1.CurrentY = StartY - 0.5 * Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = Pic1.CurrentX - 0.5 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)
        Next


        ' The three titles sit two text heights above the top gridline. The HydName title is bold
        ' at 10 point, and the font is returned to 8 point after it.
        GridText = String.Format(My.Resources.MainMenu_Pond_Depth__0_, UnitFeet)
        Pic1.CurrentY = CSng(StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Pic1.TextHeight(GridText)))
        Pic1.CurrentX = CSng(XMINV - 0.75 * Math.Abs(Pic1.TextWidth(GridText)))
        Pic1.Print(GridText)

        GridText = String.Format(My.Resources.MainMenu_Drawdown__0_, UnitTime)
        Pic1.CurrentY = CSng(StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Pic1.TextHeight(GridText)))
        Pic1.CurrentX = CSng(XMINV + LIMIT * SCX + 0.02 * Pic1.ScaleWidth - 0.4 * Math.Abs(Pic1.TextWidth(GridText)))
        Pic1.Print(GridText)

        GridText = HydName
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, True)
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 10)
        Pic1.CurrentY = CSng(StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Pic1.TextHeight(GridText)))
        Pic1.CurrentX = CSng(XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Pic1.TextWidth(GridText)))
        Pic1.Print(GridText)
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, False)
        ' Major lines extend 2% of the scale width past both sides. Left labels are the stage
        ' truncated to two decimals times increm. Right labels take ReqTime by tick number,
        ' divided by 60 when the time unit is hours.
        For i = 0 To YScaleTicks
            Pic1.Line(XMINV - 0.02 * Pic1.ScaleWidth, StartY + i * YSCALE, XMINV + LIMIT * SCX + 0.02 * Pic1.ScaleWidth, StartY + i * YSCALE, RGB(0, 0, 0))
            VV = CSng(StartY + i * YSCALE)
            VV = Fix(VV * 100) / 100
            GridText = VB6.Format(VV * increm, "0.0#")
            Pic1.CurrentY = CSng(StartY + i * YSCALE + 0.5 * Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = CSng(XMINV - 0.02 * Pic1.ScaleWidth - 1.25 * Pic1.TextWidth(GridText))
            Pic1.Print(GridText)
            If UnitTime = My.Resources.ExpressApp__hrs_ Then
                GridText = VB6.Format((ReqTime(i) / 60), "0.00")
            Else
                GridText = VB6.Format((ReqTime(i)), "0.0")
            End If
            Pic1.CurrentY = CSng(StartY + i * YSCALE + 0.5 * Math.Abs(Pic1.TextHeight(GridText)))
            Pic1.CurrentX = CSng(XMINV + LIMIT * SCX + 0.02 * Pic1.ScaleWidth + Pic1.TextWidth("A"))
            Pic1.Print(GridText)
        Next

        GridText = String.Format(My.Resources.MainMenu_Req__Orifice_Dia__0_, UnitIn)
        Pic1.CurrentX = CSng(XMINV + (XMAXV - XMINV) - 0.5 * Pic1.TextWidth(GridText))
        Pic1.CurrentY = CSng(YMINV + 1.75 * Pic1.TextHeight(GridText))
        Pic1.Print(GridText)

        Pic1.ForeColor = CInt(PCurveOcColor)
        Pic1.DrawWidth = 1
        Pic1.DrawStyle = 0
        ' The pen starts at the first stage with a positive diameter. The loop leaves i there so
        ' that the next loop carries on from that stage.
        For i = 1 To StageMax
            If ReqDia(i) > 0.0R Then
                H = ReqDia(i)
                K = PStage(i) + i * mdf
                Exit For
            End If
        Next
        Pic1.PSet(H, K)
        Pic1.DrawWidth = 2

        For i = i To StageMax
            H = ReqDia(i)
            K = PStage(i) + i * mdf
            Pic1.Line(H, K, -1)
        Next
        ' The stage picked in GridCR (Row - FixedRows + 1) is marked with a dashed line across the
        ' plot, a dashed drop from its curve point, and a filled circle.
        If ErrorHGL = False Then
            Pic1.ForeColor = QBColor(0)
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 2
            H = XMINV - 0.01 * Pic1.ScaleWidth
            K = PStage(GridCR.Row - GridCR.FixedRows + 1)
            Pic1.PSet(H, K + GridCR.Row * mdf)
            H = XMINV + LIMIT * SCX + 0.01 * Pic1.ScaleWidth
            Pic1.Line(H, K + GridCR.Row * mdf, -1)
            H = ReqDia(GridCR.Row - GridCR.FixedRows + 1)
            Pic1.PSet(H, K + GridCR.Row * mdf)
            K = YMINV + 0.02 * Pic1.ScaleHeight
            Pic1.ForeColor = CInt(HydColorOut)
            Pic1.Line(H, K + GridCR.Row * mdf, -1)
            Pic1.DrawStyle = 0
            H = ReqDia(GridCR.Row - GridCR.FixedRows + 1)
            K = PStage(GridCR.Row - GridCR.FixedRows + 1) + GridCR.Row * mdf
            Pic1.DrawWidth = 3
            Pic1.FillColor = CInt(HydColorOut)
            Pic1.FillStyle = 0
            Pic1.Circle(H, K, 0.004 * Pic1.ScaleWidth, CInt(HydColorOut))
            Pic1.ForeColor = QBColor(0)
        End If

        Dim V As Single
        V = 0.05 * Pic1.ScaleWidth
        GridText = String.Format(My.Resources.MainMenu___Target_Q____0___1_, VB6.Format(QTarget(Sc).Value, UnitFormat), UnitQ)
        GridText = String.Format(My.Resources.MainMenu__0___Req_Stor____1___2_, GridText, VB6.Format(MSTOR(Sc).Value, "#,##0"), UnitVol)
        Pic1.ForeColor = CInt(PCurveOcColor)
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        H = XMINV
        K = StartY + 2.5 * Pic1.TextHeight(GridText)
        Pic1.Line(H, K, H + V, K, -1, False)
        Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
        Pic1.ForeColor = QBColor(0)
        Pic1.Print(GridText)
    End Sub


End Class
