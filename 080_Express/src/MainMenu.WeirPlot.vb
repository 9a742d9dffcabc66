' Draws a cross-section of the current weir into Pic1, or shows a stock picture when no
' calculation result exists for scenario Sc or DiagBut is checked, or hands off to WeirPCurvePlot
' when PCBut is checked. For the full section it sets the vertical range from the weir depth and
' calls SetScreen. It then draws the water area, the water surface and its marker, the weir edge
' and its surround, the fills, and an optional WeirEGL line. Each outline begins at a PSet point
' and continues through successive Line calls on the shared fields H and K, so the order of
' assignments is the path of the outline. Index 0 of WeirTopWid, WeirDepth and WeirEGL gives the
' water values drawn, while WeirL, WeirD, Weira, Weirx and Weirz are read at Sc.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.compatibility.VB6
Imports VB = Microsoft.VisualBasic


Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every path starts by clearing Pic1 and hiding the stock pictures. It then ends in one of
    ''' three ways: a centred stock picture, WeirPCurvePlot, or the drawn section.
    ''' </summary>
    Sub PlotWeir()
        ' Set for each weir type below. The surround at the end joins the opening's top corners at
        ' CX ± SECWID/2.
        Dim SECWID As Single 'Weirs Eff. Width above crest
        Dim I As Integer
        Dim TEXTWID As Single
        Dim CX As Single

        Pic1.Cls()
        ' Hides every stock picture from 0 through PicIndex, so at most the one chosen below is
        ' visible.
        For N As Short = 0 To PicIndex
            Pic2(N).Visible = False
        Next N


        ' Or evaluates both sides. Either condition leads to the stock picture, and the zoom,
        ' redraw, EGL and outline buttons are disabled because nothing is plotted.
        If WeirCurrentCalc(Sc) = False Or DiagBut.Checked = True Then
            ' The scroll controls follow the zoom state rather than being hidden outright.
            SCROLLX.Visible = ImZoomed
            SCROLLY.Visible = ImZoomed
            ScrollPanel.Visible = ImZoomed
            ZOOMOUTBUT.Enabled = False
            ZOOMBUT.Enabled = False
            REDRAW.Enabled = False
            EGLBUT.Enabled = False
            OutlineBut.Enabled = False

            Pic1.Width = Panel.Width
            Pic1.Height = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(Pic1Ht)
            Pic1.Cls()
            Pic1.Scale()

            ' PCBut takes precedence over the weir type. A type outside the six cases leaves
            ' PictureIndex at its previous value.
            If PCBut.Checked = True Then
                PictureIndex = 8
            Else
                Select Case WeirType(Sc)
                    Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                        PictureIndex = 21
                    Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                        PictureIndex = 22
                    Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                        PictureIndex = 23
                    Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                        PictureIndex = 24
                    Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                        PictureIndex = 25
                    Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                        PictureIndex = 26
                End Select
            End If

            ' Centres the picture as (Pic1 width − picture width) / 2, worked through twips. For
            ' example, a 600-pixel Pic1 and a 400-pixel picture give 100.
            Pic2(PictureIndex).Left = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(0.5 * (Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(Pic1.Width) - Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(Pic2(PictureIndex).Width)))
            Pic2(PictureIndex).Top = Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(0.5 * (Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Pic1.Height) - Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(Pic2(PictureIndex).Height)))
            Pic2(PictureIndex).Visible = True
            Exit Sub
        End If

        Pic1.Cls()

        REDRAW.Enabled = True
        ZOOMOUTBUT.Enabled = True
        ZOOMBUT.Enabled = True
        EGLBUT.Enabled = True
        OutlineBut.Enabled = True

        ' Only zoom and redraw stay enabled for the curve plot; EGL and outline are switched off
        ' again.
        If PCBut.Checked = True Then
            WeirPCurvePlot()
            EGLBUT.Enabled = False
            OutlineBut.Enabled = False
            Exit Sub
        End If

        ' Shared plotting fields are zeroed before CreateHydroScreenGraphics and SetScreen, so
        ' none keeps a value from an earlier plot.
        InterYScale = 0
        PADX = 0
        YScaleTicks = 0
        PlotBottom = 0
        DATUM = 0
        HT = 0
        IncV = 0
        SideSlopeD = 0
        SideSlopeU = 0
        LIMIT = 0
        XMINV = 0

        Pic1.CreateHydroScreenGraphics()

        Pic1.Cls()
        ' Sentinels. Each listed weir type overwrites both, so they remain only for a type outside
        ' the Select.
        YMAXV = -10000
        YMINV = 10000
        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_Circular, ExpressEnums.EnumWeirType.ExpressApp_Compound, ExpressEnums.EnumWeirType.ExpressApp_Proportional
                YMINV = 0
                YMAXV = WeirD(Sc).EngValue
                XMINV = 0
                XMAXV = WeirL(Sc).EngValue
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                YMINV = 0
                YMAXV = WeirD(Sc).EngValue
                XMINV = 0
                ' Uses a fixed side slope of 4 per unit depth on each side. WeirL 2 and WeirD 1
                ' give 2 + 1·4·2 = 10.
                XMAXV = WeirL(Sc).EngValue + WeirD(Sc).EngValue * 4 * 2
            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                YMINV = 0
                YMAXV = WeirD(Sc).EngValue
                XMINV = 0
                ' The extent assumes a fixed 120° notch. Since tan 60° ≈ 1.732, WeirD 1 gives
                ' about 3.46.
                XMAXV = WeirD(Sc).EngValue * Math.Tan(120 * (PI / 180) / 2) * 2

        End Select

        ' For positive values this picks the next whole number strictly above. For 1.5, Fix(2.5) −
        ' 1.5 = 0.5, so the result is 2. For exactly 2 the difference is 1, which is not above 1,
        ' so the result is 3.
        If Fix(YMAXV + 1) - YMAXV > 1 Then
            YMAXV = Fix(YMAXV)
        Else
            YMAXV = Fix(YMAXV + 1)
        End If
        ' YMINV is 0 for every listed type, and 0 − Fix(−1) = 1 is not above 1. So YMINV and DATUM
        ' become −1, leaving one unit below zero.
        If YMINV - Fix(YMINV - 1) > 1 Then
            YMINV = Fix(YMINV)
        Else
            YMINV = Fix(YMINV - 1)
        End If
        DATUM = YMINV
        HT = YMAXV
        ' SetScreen runs after DATUM and HT are set. SCX, LIMIT and StartY are used below but are
        ' never assigned in this method.
        SetScreen()

        ' Each case traces a closed outline in WaterFill, so the flood fill further down stops at
        ' it.
        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                SECWID = WeirL(Sc).EngValue
                H = 0
                K = 0
                ' Rectangular and compound openings start at x = SCX, so their centre is SCX plus
                ' half the width. The other types centre on LIMIT·SCX / 2.
                CX = SCX + WeirL(Sc).EngValue / 2
                Pic1.ForeColor = WaterFill
                Pic1.DrawWidth = 1
                ' The path runs from the left end of the surface down to the floor, across WeirL,
                ' up to the water depth, then back by the surface width.
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                K = 0
                Pic1.Line(H, K, -1)
                H = H + WeirL(Sc).EngValue
                Pic1.Line(H, K, -1)
                K = WeirDepth(0).EngValue
                Pic1.Line(H, K, -1)
                H = H - WeirTopWid(0).EngValue
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                SECWID = WeirL(Sc).EngValue
                H = 0
                K = 0
                CX = SCX + WeirL(Sc).EngValue / 2
                Pic1.ForeColor = WaterFill
                Pic1.DrawWidth = 1
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                ' Water above the lower step height Weira follows the stepped outline. Otherwise
                ' only the lower notch of width Weirx is wet. Each ledge is (WeirL − Weirx)/2
                ' wide, so WeirL 3 and Weirx 1 give 1.
                If WeirDepth(0).EngValue > Weira(Sc).EngValue Then
                    K = Weira(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    H = H + (WeirL(Sc).EngValue - Weirx(Sc).EngValue) / 2
                    Pic1.Line(H, K, -1)
                    K = 0
                    Pic1.Line(H, K, -1)
                    H = H + Weirx(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    K = Weira(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    H = H + (WeirL(Sc).EngValue - Weirx(Sc).EngValue) / 2
                    Pic1.Line(H, K, -1)
                    K = WeirDepth(0).EngValue
                    Pic1.Line(H, K, -1)
                    H = CX - WeirTopWid(0).EngValue / 2
                    Pic1.Line(H, K, -1)
                Else
                    K = 0
                    Pic1.Line(H, K, -1)
                    H = H + Weirx(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    K = WeirDepth(0).EngValue
                    Pic1.Line(H, K, -1)
                    H = H - WeirTopWid(0).EngValue
                    Pic1.Line(H, K, -1)
                End If

            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                SECWID = WeirL(Sc).EngValue
                CX = LIMIT * SCX / 2
                Pic1.ForeColor = WaterFill
                Pic1.DrawWidth = 2
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                ' K is the distance below the circle centre, which sits at height WeirL/2. The
                ' plotted height is WeirL/2 − K, so the arc runs from the water surface down to
                ' the invert in 0.01 steps. With radius 0.5 and depth 0.3, K starts at 0.2 and H =
                ' CX − √(0.25 − 0.04) ≈ CX − 0.458.
                For K = WeirL(Sc).EngValue / 2 - WeirDepth(0).EngValue To WeirL(Sc).EngValue / 2 Step 0.01
                    H = CX - Math.Pow((WeirL(Sc).EngValue / 2) ^ 2 - (K ^ 2), 0.5)
                    Pic1.Line(H, WeirL(Sc).EngValue / 2 - K, -1)
                Next K
                H = CX
                K = 0
                Pic1.Line(H, K, -1)

                H = CX + WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                ' The same arc, mirrored to the right of CX.
                For K = WeirL(Sc).EngValue / 2 - WeirDepth(0).EngValue To WeirL(Sc).EngValue / 2 Step 0.01
                    H = CX + Math.Pow((WeirL(Sc).EngValue / 2) ^ 2 - (K ^ 2), 0.5)
                    Pic1.Line(H, WeirL(Sc).EngValue / 2 - K, -1)
                Next K
                H = CX
                K = 0
                Pic1.Line(H, K, -1)

                ' Closes the water area with a line across the surface.
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                H = CX + WeirTopWid(0).EngValue / 2
                Pic1.Line(H, K, -1)

            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                ' Here WeirL holds the notch angle in degrees. For 90° and WeirD 0.5, the width is
                ' 0.5·tan 45°·2 = 1.
                SECWID = WeirD(Sc).EngValue * Math.Tan(WeirL(Sc).EngValue * (PI / 180) / 2) * 2
                H = 0
                K = 0
                CX = LIMIT * SCX / 2
                Pic1.ForeColor = WaterFill
                Pic1.DrawWidth = 1
                ' A triangle from the left end of the surface down to the vertex at (CX, 0), up to
                ' the right end and back.
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                K = 0
                H = CX
                Pic1.Line(H, K, -1)
                H = CX + WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.Line(H, K, -1)
                H = CX - WeirTopWid(0).EngValue / 2
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                ' Weirz is the horizontal run per unit height on each side. WeirL 2, WeirD 1 and
                ' Weirz 0.5 give 3.
                SECWID = WeirL(Sc).EngValue + WeirD(Sc).EngValue * Weirz(Sc) * 2
                H = 0
                K = 0
                CX = LIMIT * SCX / 2
                Pic1.ForeColor = WaterFill
                Pic1.DrawWidth = 1
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                K = 0
                H = CX - 0.5 * WeirL(Sc).EngValue
                Pic1.Line(H, K, -1)
                H = CX + 0.5 * WeirL(Sc).EngValue
                Pic1.Line(H, K, -1)
                H = CX + WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.Line(H, K, -1)
                H = CX - WeirTopWid(0).EngValue / 2
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                ' The width at height y above Weira is WeirL·(1 − 0.315·atan(√(y/Weira))), and
                ' here y = WeirD − Weira. With WeirL 1 and y equal to Weira, atan 1 ≈ 0.785 gives
                ' about 0.753.
                SECWID = WeirL(Sc).EngValue * (1 - 0.315 * Math.Atan(Math.Pow((WeirD(Sc).EngValue - Weira(Sc).EngValue) / Weira(Sc).EngValue, 0.5)))
                H = 0
                K = 0
                CX = LIMIT * SCX / 2
                Pic1.ForeColor = WaterFill
                Pic1.DrawWidth = 1
                H = CX - WeirTopWid(0).EngValue / 2
                K = WeirDepth(0).EngValue
                Pic1.PSet(H, K)
                H = CX + WeirTopWid(0).EngValue / 2
                Pic1.Line(H, K, -1)

                ' Above Weira the water fills both the rectangular base and the curved throat. The
                ' right wall is traced downward, then the base, then the left wall back up to the
                ' surface. Otherwise only the base rectangle is wet.
                If WeirDepth(0).EngValue > Weira(Sc).EngValue Then
                    For K = WeirDepth(0).EngValue - Weira(Sc).EngValue To 0 Step -0.01
                        H = WeirL(Sc).EngValue * (1 - 0.315 * Math.Atan(Math.Pow(K / Weira(Sc).EngValue, 0.5)))
                        H = CX + H / 2
                        Pic1.Line(H, K + Weira(Sc).EngValue, -1)
                    Next K
                    H = CX + WeirL(Sc).EngValue / 2
                    K = Weira(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    K = 0
                    Pic1.Line(H, K, -1)
                    H = H - WeirL(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    K = Weira(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    For K = 0 To WeirDepth(0).EngValue - Weira(Sc).EngValue Step 0.01
                        H = WeirL(Sc).EngValue * (1 - 0.315 * Math.Atan(Math.Pow(K / Weira(Sc).EngValue, 0.5)))
                        H = CX - H / 2
                        Pic1.Line(H, K + Weira(Sc).EngValue, -1)
                    Next K
                    H = CX - WeirTopWid(0).EngValue / 2
                    K = WeirDepth(0).EngValue
                    Pic1.Line(H, K, -1)
                Else
                    H = CX + WeirL(Sc).EngValue / 2
                    K = WeirDepth(0).EngValue
                    Pic1.PSet(H, K)
                    K = 0
                    Pic1.Line(H, K, -1)
                    H = H - WeirL(Sc).EngValue
                    Pic1.Line(H, K, -1)
                    K = WeirDepth(0).EngValue
                    Pic1.Line(H, K, -1)

                End If

        End Select

        ' Solid fill (FillStyle 0) with DrawMode 13. The seed is the mid-depth point on the centre
        ' line, inside the water outline.
        Pic1.FillColor = WaterFill
        Pic1.FillStyle = 0
        Pic1.DrawMode = 13
        H = CX
        K = WeirDepth(0).EngValue / 2
        If OutlineBut.Checked = True Then
            ConvertToPixels()
            ' GDI FloodFill spreads from the seed until it meets pixels of WaterFill, the colour
            ' the outline was drawn in. H and K are set before ConvertToPixels, and that order
            ' repeats for each fill below.
            I = FloodFill(Pic1.hdc, H, K, WaterFill)
        End If

        Pic1.ForeColor = WaterColor
        Pic1.DrawWidth = 2
        ' Drawn after the fill so the surface line stays on top.
        Pic1.Line(CX - WeirTopWid(0).EngValue / 2, WeirDepth(0).EngValue, CX + WeirTopWid(0).EngValue / 2, WeirDepth(0).EngValue)


        ' The surface width in inches decides whether the marker fits. A width of 0.2 inch or less
        ' skips it.
        TEXTWID = Pic1.ScaleX(WeirTopWid(0).EngValue, VB6Constants.vbUser, VB6Constants.vbInches)
        If TEXTWID > 0.2 Then
            TEXTWID = 0.5
            'Draw 2 Arrows
            H = CX
            ' The marker is a triangle 0.2 inch wide, with its tip 0.05 inch from the surface and
            ' its base 0.1 inch farther out. The inch offsets come from ScaleX and ScaleY, whose
            ' sign follows the picture's scale, which is why the Abs test below is needed.
            K = WeirDepth(0).EngValue - Pic1.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 1
            H = H - Pic1.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
            K = K - Pic1.ScaleY(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
            Pic1.Line(H, K, -1)
            H = H + 2 * Pic1.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
            Pic1.Line(H, K, -1)
            H = CX
            K = WeirDepth(0).EngValue - Pic1.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
            Pic1.Line(H, K, -1)

            If System.Math.Abs(Pic1.ScaleY(0.12, VB6Constants.vbInches, VB6Constants.vbUser)) < WeirDepth(0).EngValue Then
                K = WeirDepth(0).EngValue + Pic1.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
                H = H - Pic1.ScaleX(0.15, VB6Constants.vbInches, VB6Constants.vbUser)
                Pic1.PSet(H, K)
                H = H + Pic1.ScaleX(0.3, VB6Constants.vbInches, VB6Constants.vbUser)
                Pic1.Line(H, K, -1)
                K = WeirDepth(0).EngValue + Pic1.ScaleY(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
                H = CX
                H = H - Pic1.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
                Pic1.PSet(H, K)
                H = H + Pic1.ScaleX(0.2, VB6Constants.vbInches, VB6Constants.vbUser)
                Pic1.Line(H, K, -1)
            End If
        End If

        H = 0
        K = 0

        ' The weir edge is drawn in WeirColor to the full depth WeirD, over the water.
        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                Pic1.ForeColor = WeirColor
                Pic1.DrawWidth = 1
                H = SCX
                K = WeirD(Sc).EngValue
                Pic1.PSet(H, K)
                Pic1.DrawWidth = 2
                K = 0
                Pic1.Line(H, K, -1)
                H = H + WeirL(Sc).EngValue
                Pic1.Line(H, K, -1)
                K = WeirD(Sc).EngValue
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                Pic1.ForeColor = WeirColor
                Pic1.DrawWidth = 1
                H = SCX
                K = WeirD(Sc).EngValue
                Pic1.PSet(H, K)
                Pic1.DrawWidth = 2
                K = Weira(Sc).EngValue
                Pic1.Line(H, K, -1)
                H = H + (WeirL(Sc).EngValue - Weirx(Sc).EngValue) / 2
                Pic1.Line(H, K, -1)
                K = 0
                Pic1.Line(H, K, -1)
                H = H + Weirx(Sc).EngValue
                Pic1.Line(H, K, -1)
                K = Weira(Sc).EngValue
                Pic1.Line(H, K, -1)
                H = H + (WeirL(Sc).EngValue - Weirx(Sc).EngValue) / 2
                Pic1.Line(H, K, -1)
                K = WeirD(Sc).EngValue
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                ' The lower half of a circle of diameter WeirL. K runs from 0 to the radius and is
                ' plotted at height radius − K, ending at the invert at CX.
                CX = LIMIT * SCX / 2
                Pic1.ForeColor = WeirColor
                Pic1.DrawWidth = 2
                H = CX - WeirL(Sc).EngValue / 2
                K = CSng(WeirL(Sc).EngValue / 2)
                Pic1.PSet(H, K)

                For K = 0 To WeirL(Sc).EngValue / 2 Step 0.01
                    H = CX - Math.Pow((WeirL(Sc).EngValue / 2) ^ 2 - (K ^ 2), 0.5)
                    Pic1.Line(H, WeirL(Sc).EngValue / 2 - K, -1)
                Next K
                H = CX
                K = 0
                Pic1.Line(H, K, -1)

                H = CX + WeirL(Sc).EngValue / 2
                K = CSng(WeirL(Sc).EngValue / 2)

                Pic1.PSet(H, K)
                For K = 0 To WeirL(Sc).EngValue / 2 Step 0.01
                    H = CX + Math.Pow((WeirL(Sc).EngValue / 2) ^ 2 - (K ^ 2), 0.5)
                    Pic1.Line(H, WeirL(Sc).EngValue / 2 - K, -1)
                Next K
                H = CX
                K = 0
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                H = 0
                K = 0
                Pic1.ForeColor = WeirColor
                Pic1.DrawWidth = 1
                ' CX still holds the value from the water section. Each side reaches
                ' WeirD·tan(angle/2) from it.
                H = CX - WeirD(Sc).EngValue * Math.Tan(WeirL(Sc).EngValue * (PI / 180) / 2)
                K = WeirD(Sc).EngValue
                Pic1.PSet(H, K)
                Pic1.DrawWidth = 2
                K = 0
                H = CX
                Pic1.Line(H, K, -1)
                H = CX + WeirD(Sc).EngValue * Math.Tan(WeirL(Sc).EngValue * (PI / 180) / 2)
                K = WeirD(Sc).EngValue
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                Pic1.ForeColor = WeirColor
                Pic1.DrawWidth = 1
                ' The slanted sides meet the top at CX ± SECWID/2, the same corners the surround
                ' joins.
                H = CX - SECWID / 2
                K = WeirD(Sc).EngValue
                Pic1.PSet(H, K)
                Pic1.DrawWidth = 2
                K = 0
                H = CX - WeirL(Sc).EngValue * 0.5
                Pic1.Line(H, K, -1)
                H = CX + WeirL(Sc).EngValue * 0.5
                Pic1.Line(H, K, -1)
                H = CX + SECWID / 2
                K = WeirD(Sc).EngValue
                Pic1.Line(H, K, -1)
            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                Pic1.ForeColor = WeirColor
                ' Recomputed so the corners the surround joins match the throat width at WeirD.
                SECWID = WeirL(Sc).EngValue * (1 - 0.315 * Math.Atan(Math.Pow((WeirD(Sc).EngValue - Weira(Sc).EngValue) / Weira(Sc).EngValue, 0.5)))
                H = 0
                K = 0
                CX = LIMIT * SCX / 2
                Pic1.DrawWidth = 1
                H = CX - SECWID / 2
                K = WeirD(Sc).EngValue
                Pic1.PSet(H, K)
                Pic1.DrawWidth = 2
                ' Each wall is traced from WeirD down to Weira in 0.01 steps, then joined to a
                ' base corner. The base rectangle, WeirL wide and Weira high, is drawn afterwards.
                For K = WeirD(Sc).EngValue - Weira(Sc).EngValue To 0 Step -0.01
                    H = WeirL(Sc).EngValue * (1 - 0.315 * Math.Atan(Math.Pow(K / Weira(Sc).EngValue, 0.5)))
                    H = CX - H / 2
                    Pic1.Line(H, K + Weira(Sc).EngValue, -1)
                Next K
                H = CX - WeirL(Sc).EngValue * 0.5
                K = Weira(Sc).EngValue
                Pic1.Line(H, K, -1)
                H = CX + SECWID / 2
                K = WeirD(Sc).EngValue
                Pic1.DrawWidth = 1
                Pic1.PSet(H, K)
                Pic1.DrawWidth = 2
                For K = WeirD(Sc).EngValue - Weira(Sc).EngValue To 0 Step -0.01
                    H = WeirL(Sc).EngValue * (1 - 0.315 * Math.Atan(Math.Pow(K / Weira(Sc).EngValue, 0.5)))
                    H = CX + H / 2
                    Pic1.Line(H, K + Weira(Sc).EngValue, -1)
                Next K
                H = CX + WeirL(Sc).EngValue * 0.5
                K = Weira(Sc).EngValue
                Pic1.Line(H, K, -1)

                H = CX + WeirL(Sc).EngValue * 0.5
                K = Weira(Sc).EngValue
                Pic1.PSet(H, K)
                K = 0
                Pic1.Line(H, K, -1)
                H = H - WeirL(Sc).EngValue
                Pic1.Line(H, K, -1)
                K = Weira(Sc).EngValue
                Pic1.Line(H, K, -1)

        End Select

        ' The surround runs from the opening's left top corner out to XMINV, down to StartY,
        ' across to LIMIT·SCX, up to WeirD, and back to the right corner.
        Pic1.ForeColor = WeirColor
        Pic1.DrawWidth = 1
        H = CX - SECWID / 2
        K = WeirD(Sc).EngValue
        Pic1.PSet(H, K)
        Pic1.DrawWidth = 2
        H = XMINV
        Pic1.Line(H, K, -1)
        K = StartY
        Pic1.Line(H, K, -1)
        H = LIMIT * SCX
        Pic1.Line(H, K, -1)
        K = WeirD(Sc).EngValue
        Pic1.Line(H, K, -1)
        H = CX + SECWID / 2
        Pic1.Line(H, K, -1)

        ' The fill is done in two passes: solid white (QBColor 15) first, then a FillStyle 5 hatch
        ' in WeirColor over it. Both passes are bounded by the WeirColor outlines.
        Pic1.FillColor = QBColor(15)
        Pic1.FillStyle = 0

        If OutlineBut.Checked = True Then
            Pic1.DrawMode = 13
            ' The seeds sit at height 0, half of SCX in from x = 0 on the left and from LIMIT·SCX
            ' on the right, on either side of the opening.
            H = SCX / 2
            K = 0
            ConvertToPixels()
            I = FloodFill(Pic1.hdc, H, K, WeirColor)

            K = 0
            H = LIMIT * SCX - SCX / 2
            ConvertToPixels()
            I = FloodFill(Pic1.hdc, H, K, WeirColor)

            Pic1.FillColor = WeirColor
            Pic1.FillStyle = 5
            Pic1.DrawMode = 13

            H = SCX / 2
            K = 0
            ConvertToPixels()
            I = FloodFill(Pic1.hdc, H, K, WeirColor)

            K = 0
            H = LIMIT * SCX - SCX / 2
            ConvertToPixels()
            I = FloodFill(Pic1.hdc, H, K, WeirColor)
        End If


        ' A dashed black line (DrawStyle 1) at WeirEGL across the surface width. DrawStyle is
        ' reset to 0 so later drawing is solid.
        If EGLBUT.Checked = True Then
            Pic1.ForeColor = QBColor(0)
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 1
            Pic1.Line(CX - WeirTopWid(0).EngValue / 2, WeirEGL(0).EngValue, CX + WeirTopWid(0).EngValue / 2, WeirEGL(0).EngValue)
            Pic1.DrawStyle = 0
        End If

        Pic1.EndDraw()
    End Sub


End Class
