' Prints a plot of pond depth against required orifice diameter through the VB6-compatible Printer
' object. It reads plot geometry and results that this routine does not set, such as QTarget,
' ReqDia, PStage, ReqTime and the X/Y scale values. Drawing runs in order: the page scale, the
' minor and major grid with axis labels, the curve from the first stage that has a positive
' diameter, and a legend line. The horizontal axis is diameter and the vertical axis is stage,
' with drawdown time labelled at each major tick on the right.
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''''''''''''''''''''''''''''''''''''''''''''' PCurve '''''''''''''''''''''''''''''''''''''''''''''
    Public Sub PrintHydPCurvePlot()
        Dim Temp As Single
        Dim I, J As Int16
        Dim D As Single
        Dim YN, I2, X2 As Int16

        ' A curve cannot be drawn without a positive target flow, so a message is centred on a
        ' 0–100 page scale and the routine returns.
        If QTarget(Sc).EngValue <= 0 Then
            Printer.Scale(0, 0, 100, 100)
            GridText = My.Resources.MainMenu_Plot_not_available__Target_Q_must_be_greater_than_0_
            Printer.CurrentX = 50 - Printer.TextWidth(GridText) * 0.5
            Printer.CurrentY = 50
            Printer.Write(GridText)
            Exit Sub
        End If
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = 1
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1
        Printer.DrawStyle = 0
        Printer.FontSize = 10
        ' The top edge is moved past SY1 by half the span SY1−SY2, which leaves room for the
        ' legend and labels. For example, SY1=0 and SY2=10 give a top edge of −5 and a height of
        ' 15.
        Printer.Scale(SX1, SY1 + (SY1 - SY2) * 0.5, SX2, SY2)
        ' Each major interval YN is split into InterYScale light-grey steps. IncV is counted in
        ' tick units, so with InterYScale=4 and YN=0 it takes the values 0.25, 0.5, 0.75 and 1.0,
        ' and the last step lands on the next major line.
        For YN = 0 To YScaleTicks - 1
            IncV = YN
            For I2 = 1 To InterYScale
                IncV = IncV + (1 / InterYScale)
                Printer.Line(XMINV, StartY + IncV * YSCALE, XMINV + LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next
        Next
        Printer.ForeColor = QBColor(0)
        Printer.DrawWidth = GridLineWidth
        ' Draws LIMIT+1 vertical lines. Each label is the diameter converted with
        ' LengthIn2MM.Factor and centred horizontally on its line.
        For X2 = 0 To LIMIT
            Printer.Line(XMINV + X2 * SCX, StartY, XMINV + X2 * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            Printer.CurrentX = XMINV + X2 * SCX
            GridText = VB6.Format((XMINV + X2 * SCX) * LengthIn2MM.Factor, "0")
            Printer.CurrentY = StartY - 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
        Next X2
        GridText = String.Format(My.Resources.MainMenu_Pond_Depth__0_, UnitFeet)
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - 0.75 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)
        GridText = String.Format(My.Resources.MainMenu_Drawdown__0_, UnitTime)
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth - 0.4 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)
        GridText = My.Resources.MainMenu_Pond_Depth_vs_Orifice_Diameter
        Printer.FontBold = True
        Printer.FontSize = 12
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 3 * Math.Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Printer.TextWidth(GridText))
        Printer.Write(GridText)
        Printer.FontSize = 10
        Printer.FontBold = False
        ' Each major line extends 2% of the page width past both plot edges. The left label is the
        ' stage truncated by Fix to two decimals (1.239 becomes 1.23) and then converted. The
        ' right label is ReqTime(I), divided by 60 when time is shown in hours.
        For I = 0 To YScaleTicks
            Printer.Line(XMINV - 0.02 * Printer.ScaleWidth, StartY + I * YSCALE, XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth, StartY + I * YSCALE, RGB(0, 0, 0), False, False)
            Temp = StartY + I * YSCALE
            Temp = Fix(Temp * 100) / 100
            GridText = VB6.Format(Temp * LengthFt2M.Factor, "0.0#")
            Printer.CurrentY = StartY + I * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText)
            Printer.Write(GridText)
            Printer.CurrentY = StartY + I * YSCALE + 0.5 * Math.Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV + LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A")
            If UnitTime = My.Resources.ExpressApp__hrs_ Then
                GridText = VB6.Format(ReqTime(I) / 60, "0.00")
            Else
                GridText = VB6.Format(ReqTime(I), "0.0")
            End If
            Printer.Write(GridText)
        Next I
        GridText = String.Format(My.Resources.MainMenu_Req__Orifice_Dia__0_, UnitIn)
        Printer.CurrentX = XMINV + (XMAXV - XMINV) - 0.5 * Printer.TextWidth(GridText)
        Printer.CurrentY = YMINV + 1.75 * Printer.TextHeight(GridText)
        Printer.Write(GridText)
        Printer.ForeColor = PCurveOcColor
        Printer.DrawWidth = 1
        Printer.DrawStyle = 0
        ' When the loop exits early, J holds the first stage with a positive diameter. If no stage
        ' has one, J ends at StageMax+1, so both the PSet and the drawing loop are skipped.
        For J = 1 To StageMax
            If ReqDia(J) > 0 Then
                H = ReqDia(J)
                K = PStage(J)
                Exit For
            End If
        Next J
        If J <= StageMax Then Printer.PSet(H, K)
        Printer.DrawWidth = LineWidth
        ' Each segment is drawn relative to the current point left by the PSet or by the previous
        ' segment. The first pass therefore draws a zero-length segment.
        For J = J To StageMax
            H = ReqDia(J)
            K = PStage(J)
            Printer.Line(True, 0, 0, False, H, K, PCurveOcColor, False, False)
        Next J
        ' The legend swatch is 5% of the page width long and sits 2.5 text heights below StartY.
        ' The text showing target Q and required storage is written in black after it.
        D = 0.05 * Printer.ScaleWidth
        GridText = My.Resources.MainMenu___Target_Q___ & VB6.Format(QTarget(Sc).Value, UnitFormat) & " " & UnitQ
        GridText = GridText & My.Resources.MainMenu___Req_Stor___ & VB6.Format(MSTOR(Sc).Value, "#,##0") & " " & UnitVol
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0
        H = XMINV
        K = StartY + 2.5 * Printer.TextHeight(GridText)
        Printer.Line(H, K, H + D, K, PCurveOcColor, False, False)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(0)
        Printer.Write(GridText)
    End Sub

End Class
