' Draws the inlet view for the scenario indexed by Sc on Pic1. The view is one of three: a centred
' placeholder image from Pic2, the InPCurvePlot curve, or a scaled drawing of road, inlet body,
' water and red dimension marks. PlotInlet sizes a world window from the InlISpread and InlIDepth
' entries at InlNPoints. It then fills vertex tables (Gut, Inlet, Depr, Water, SideGrate, Grate)
' whose columns hold x, y and z. Unless ThreeDBut is checked, each vertex is projected toward (Xu,
' Yu) by its z, giving a perspective view; otherwise z is ignored and a flat section results.
' Outlines are drawn in a border colour before FloodFill fills them from a seed vertex.
#Region " Option Statements "
Option Strict Off
Option Explicit On

#End Region

#Region " Imports Statements "

Imports System
Imports C1.Win.C1FlexGrid
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

#End Region

Partial Class MainMenu
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Chooses what to show and then draws it. Index 0 of the Inl result arrays supplies the
    ''' plotted values, while the entry at InlNPoints only sizes the window. The method returns
    ''' early after showing a Pic2 image or after InPCurvePlot, and on those paths
    ''' CreateHydroScreenGraphics and EndDraw are never reached. Values such as ScaleXX, ScaleYY,
    ''' Xu, Yu, Zu, ZMin, ZMax, WedgeX, the colours and the vertex tables are declared outside the
    ''' method, so they keep what this call leaves in them.
    ''' </summary>
    Sub PlotInlet()
        Dim Width As Single, Ht As Single, HtDepr As Single
        Dim HtCurb As Single, e As Single, Message As String, x As Short
        ' FillResult only receives FloodFill return values; no later decision in the method reads
        ' it. Jags and XJag count grate bar vertices, and SF multiplies the fixed 3-unit offset
        ' used for the top of the curb.
        Dim FillResult As Object, Jags As Short, XJag As Short, SF As Single
        Dim AbsGutter As Single, Xb As Single, SR As Single
        Dim TextW As String
        Dim ScaleAjf As Single
        Dim Bh As Single, LabelX As Single, Jag As Short
        ' Redimensioned to Jags by 3 each time a grate is drawn; the code fills rows 1 to Jags and
        ' columns 1 to 3, so index 0 in both dimensions stays unused.
        Dim SideGrate(,) As Single

        ' Every placeholder image from 0 to PicIndex is hidden first, so at most the one picked
        ' below becomes visible again.
        For counter As Int16 = 0 To PicIndex
            Pic2(counter).Visible = False
        Next counter

        ' The view controls follow the PCBut state on every call, disabled while it is checked and
        ' re-enabled otherwise, so no earlier call's setting survives.
        If PCBut.Checked Then
            ThreeDBut.Enabled = False
            SPINSCALEUP.Enabled = False
            SPINSCALEDOWN.Enabled = False
            SPINXLEFT.Enabled = False
            SPINXRIGHT.Enabled = False
            REDO.Enabled = False
        Else
            ThreeDBut.Enabled = True
            SPINSCALEUP.Enabled = True
            SPINSCALEDOWN.Enabled = True
            SPINXLEFT.Enabled = True
            SPINXRIGHT.Enabled = True
            REDO.Enabled = True
        End If

        ' EGLBUT and OutlineBut are disabled on every call, and nothing later in this method
        ' enables them again.
        EGLBUT.Enabled = False
        OutlineBut.Enabled = False
        ' With no current result for Sc, or with DiagBut checked, only a static picture is shown.
        ' Both operands of Or are evaluated, so InCurrentCalc(Sc) runs even when DiagBut is
        ' checked.
        If InCurrentCalc(Sc) = False Or DiagBut.Checked Then
            ' The scroll bars and their corner panel still follow ImZoomed on this path, so a
            ' zoomed state stays visible over the picture.
            SCROLLX.Visible = ImZoomed
            SCROLLY.Visible = ImZoomed
            ScrollPanel.Visible = ImZoomed

            ZOOMOUTBUT.Enabled = False
            ZOOMBUT.Enabled = False
            REDRAW.Enabled = False

            ' Pic1 is reset to the panel width and to Pic1Ht, which is held in twips and
            ' converted, then cleared and given a default scale so the picture sits on a blank
            ' surface.
            Pic1.Width = Panel.Width
            Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht)
            Pic1.Cls()
            Pic1.Scale()

            ' PictureIndex is 8 for PCBut and 9 to 14 for the six inlet types. A type outside
            ' those six leaves PictureIndex at whatever value it had before.
            If PCBut.Checked Then
                PictureIndex = 8
            Else
                Select Case InlType(Sc)
                    Case ExpressEnums.EnumInlType.ExpressApp_Curb
                        PictureIndex = 9
                    Case ExpressEnums.EnumInlType.ExpressApp_Grate
                        PictureIndex = 10
                    Case ExpressEnums.EnumInlType.ExpressApp_Combination
                        PictureIndex = 11
                    Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                        PictureIndex = 12
                    Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                        PictureIndex = 13
                    Case ExpressEnums.EnumInlType.ExpressApp_Slotted
                        PictureIndex = 14
                End Select
            End If

            ' The picture is centred by halving the size difference in twips and converting back.
            ' For example, with Pic1 600 pixels wide and the picture 200 pixels wide, Left becomes
            ' 200.
            Pic2(PictureIndex).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Pic1.Width) - VB6.PixelsToTwipsX(Pic2(PictureIndex).Width)) * 0.5)
            Pic2(PictureIndex).Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Pic1.Height) - VB6.PixelsToTwipsY(Pic2(PictureIndex).Height)) * 0.5)

            Pic2(PictureIndex).Visible = True
            ' Returning here skips every drawing step below, including CreateHydroScreenGraphics.
            Exit Sub
        Else
            ' On the drawing path Pic1 is cleared and the zoom and redraw buttons are usable.
            Pic1.Cls()
            REDRAW.Enabled = True
            ZOOMOUTBUT.Enabled = True
            ZOOMBUT.Enabled = True

        End If

        ' The L1 handler covers only the InPCurvePlot call. On Error GoTo 0 follows immediately,
        ' so an error raised later in the drawing is not sent to L1 and leaves the method.
        On Error GoTo L1
        If PCBut.Checked Then
            InPCurvePlot()
            Exit Sub
        End If
        On Error GoTo 0
        ' Both factors multiply the window size further down. A zero factor would give Pic1.Scale
        ' a window of zero width or height, and a negative one would mirror it, so any value not
        ' above zero is treated as 1.
        If YScaleFactor <= 0 Then YScaleFactor = 1
        If XScaleFactor <= 0 Then XScaleFactor = 1
        ' HtCurb is a fixed 0.333 of SIFeet. It is added on top of the throat height, so the drawn
        ' curb stands above the opening by that amount.
        HtCurb = 0.333 * SIFeet
        SF = 1#
        ' A zero scenario index is raised to 1 before the arrays are read for drawing.
        If Sc = 0 Then Sc = 1
        ' The view controls are made visible on every drawing call, even if another view hid them.
        ThreeDBut.Visible = True
        SPINSCALEUP.Visible = True
        SPINSCALEDOWN.Visible = True
        SPINXLEFT.Visible = True
        SPINXRIGHT.Visible = True
        REDO.Visible = True
        EGLBUT.Visible = True
        ZOOMBUT.Visible = True
        ZOOMOUTBUT.Visible = True
        REDRAW.Visible = True

        ' A new drawing session starts here and is closed by Pic1.EndDraw at the end. Pen state is
        ' reset to solid lines of width 2 with a black fill colour before clearing.
        Pic1.CreateHydroScreenGraphics()
        Pic1.DrawStyle = 0
        Pic1.FillStyle = 1
        Pic1.DrawWidth = 2
        Pic1.FillColor = RGB(0, 0, 0)
        Pic1.Cls()

        Pic1.Scale()
        ' The window size depends on the inlet family. For Slotted, Curb, Grate and Combination,
        ' the width is 1.25 times the larger of InlISpread(InlNPoints) and 5 SIFeet. The height is
        ' 2.75 times the largest of 1 SIFeet, InlIDepth(InlNPoints) and DesignD. Taking SIFeet as
        ' 1, a spread of 8 with depths 0.4 and DesignD 0.5 gives ScaleXX 10 and ScaleYY 2.75. The
        ' inner Select repeats the outer cases, so its test always passes here.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                e = 0.0#
                Select Case InlType(Sc)
                    Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                        If InlISpread(InlNPoints) > e Then e = InlISpread(InlNPoints)
                End Select
                If e < 5 * SIFeet Then e = 5 * SIFeet
                ScaleXX = e * 1.25
                e = 1 * SIFeet
                Select Case InlType(Sc)
                    Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                        If InlIDepth(InlNPoints).EngValue > e Then e = InlIDepth(InlNPoints).EngValue
                End Select
                If e < DesignD Then e = DesignD
                ScaleYY = e * 2.75
            ' For the two drop types, the width covers the whole symmetric layout. For Drop_Curb
            ' it is twice the spread plus a quarter of INL(Sc); for Drop_Grate it is the spread
            ' alone, capped at 30 SIFeet. With spread 3 and INL 8, Drop_Curb gets ScaleXX 6 + 2 =
            ' 8.
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                e = 0.0#
                Select Case InlType(Sc)
                    Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                        If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Then
                            e = InlISpread(InlNPoints) * 2 + INL(Sc).EngValue * 0.25
                        Else
                            e = InlISpread(InlNPoints)
                        End If
                End Select
                If e > 30 * SIFeet Then e = 30 * SIFeet
                ScaleXX = e * 1.0#
                e = 0.0#
                If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Then
                    e = InlIDepth(InlNPoints).EngValue
                End If
                ' The height is at least DesignD, scaled by 4 for On_grade and 6 otherwise. With
                ' depth 0.5 at Sag this gives ScaleYY 3.
                If e < DesignD Then e = DesignD
                If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                    ScaleYY = e * 4
                Else
                    ScaleYY = e * 6
                End If
        End Select

        Pic1.Scale()
        ' Unzoomed, Pic1 fills the panel. Zoomed, it is narrowed to leave room for the grid and
        ' one and a half scroll-bar widths, and shortened by the horizontal scroll bar's height.
        If Not ImZoomed Then
            Pic1.Width = Panel.Width
            Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht)
        Else
            Pic1.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(Grid.Left) - VB6.PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * VB6.PixelsToTwipsX(SCROLLY.Width))

            Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht - VB6.PixelsToTwipsY(SCROLLX.Height))

            ' The vertical bar is placed against Pic1's right edge and the horizontal bar under
            ' its bottom edge, each matching Pic1's extent.
            SCROLLY.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic1.Left) + VB6.PixelsToTwipsX(Pic1.Width))
            SCROLLY.Top = Pic1.Top
            SCROLLY.Height = Pic1.Height

            SCROLLX.Left = Pic1.Left
            SCROLLX.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Pic1.Top) + VB6.PixelsToTwipsY(Pic1.Height))
            SCROLLX.Width = Pic1.Width
        End If

        SCROLLX.Visible = ImZoomed
        SCROLLY.Visible = ImZoomed

        ' ScrollPanel fills the square where the two scroll bars meet, using the bars' thicknesses
        ' as its size.
        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height
        ScrollPanel.Visible = ImZoomed
        ' User factors are applied after the base size is chosen, so they scale whatever the inlet
        ' family produced.
        ScaleYY = ScaleYY * YScaleFactor
        ScaleXX = ScaleXX * XScaleFactor
        ' The default window is set only when neither zoom flag is on; otherwise SX1 to SY2 keep
        ' their earlier zoomed values. With ScaleXX 10 the x range is -5 to 15. With ScaleYY 2.75
        ' the top is 2.75 and the bottom -0.6875, so y grows upward.
        If ZoomOn = False And ImZoomed = False Then

            SX1 = -0.5 * ScaleXX
            SX2 = ScaleXX * 1.5
            SY1 = ScaleYY
            SY2 = -0.25 * ScaleYY
            SetScroll()
        End If
        Pic1.Scale(SX1, SY1, SX2, SY2)

        ' The underlined title is drawn only for the flat section (ThreeDBut checked) when not
        ' zoomed. It is centred on ScaleLeft plus half ScaleWidth, minus half the text width.
        If ImZoomed = False And ThreeDBut.Checked = True Then
            Pic1.Font = VB6.FontChangeSize(Pic1.Font, 10)
            Pic1.Font = VB6.FontChangeBold(Pic1.Font, True)
            Pic1.Font = VB6.FontChangeUnderline(Pic1.Font, True)
            Pic1.ForeColor = QBColor(0)
            Message = My.Resources.MainMenu_Inlet_Section
            Pic1.CurrentX = Pic1.ScaleLeft + Pic1.ScaleWidth * 0.5 - 0.5 * Pic1.TextWidth(Message)
            ' The vertical position is measured down from ScaleTop by 95 percent of the window
            ' height, plus one text height. Math.Abs keeps this independent of the sign
            ' ScaleHeight carries in a y-up window.
            Pic1.CurrentY = Pic1.ScaleTop - Math.Abs(Pic1.ScaleHeight * 0.95) - 1 * Pic1.TextHeight(Message)
            Pic1.Print(Message)
            ' The second, smaller caption is added only for On_grade inlets, directly under the
            ' title position.
            If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
                Pic1.Font = VB6.FontChangeBold(Pic1.Font, False)
                Pic1.Font = VB6.FontChangeUnderline(Pic1.Font, False)
                Pic1.ForeColor = QBColor(0)
                Message = My.Resources.MainMenu_Looking_downstream
                Pic1.CurrentX = Pic1.ScaleLeft + Pic1.ScaleWidth * 0.5 - 0.5 * Pic1.TextWidth(Message)
                Pic1.CurrentY = Pic1.ScaleTop - Math.Abs(Pic1.ScaleHeight * 0.95)
                Pic1.Print(Message)
            End If
        End If

        ' The spin buttons drive projection factors when the perspective view is shown and scale
        ' factors in the flat section, so their tool tips are swapped to match.
        If ThreeDBut.Checked = False Then
            ToolTip1.SetToolTip(SPINSCALEUP, My.Resources.MainMenu_Adjust_Y_Projection)
            ToolTip1.SetToolTip(SPINSCALEDOWN, My.Resources.MainMenu_Adjust_Y_Projection)
            ToolTip1.SetToolTip(SPINXLEFT, My.Resources.MainMenu_Adjust_X_Projection)
            ToolTip1.SetToolTip(SPINXRIGHT, My.Resources.MainMenu_Adjust_X_Projection)
        Else
            ToolTip1.SetToolTip(SPINSCALEUP, My.Resources.MainMenu_Adjust_Y_Scale)
            ToolTip1.SetToolTip(SPINSCALEDOWN, My.Resources.MainMenu_Adjust_Y_Scale)
            ToolTip1.SetToolTip(SPINXLEFT, My.Resources.MainMenu_Adjust_X_Scale)
            ToolTip1.SetToolTip(SPINXRIGHT, My.Resources.MainMenu_Adjust_X_Scale)
        End If
        ' Pen width and font are reset after the title so the dimension labels below use the plain
        ' 8-point font.
        Pic1.DrawWidth = 2
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, False)
        Pic1.Font = VB6.FontChangeUnderline(Pic1.Font, False)
        ' Width is the x position of the curb face and Bh lifts the road a quarter of the height
        ' above y = 0. With ScaleXX 10 the face sits at x = 2.5, 37.5 percent across the default
        ' window from -5 to 15.
        Width = ScaleXX * 0.25
        Bh = ScaleYY * 0.25

        ' WaterColor is also the border colour for every water FloodFill. The water outlines drawn
        ' with the literal RGB(49, 106, 197) carry the same value, so those fills stop at them.
        Concrete = RGB(244, 244, 244)
        GutterColor = RGB(100, 100, 100)
        WaterFill = RGB(146, 219, 255)
        WaterColor = RGB(49, 106, 197)
        InletColor = RGB(50, 50, 50)

        ' The projection factors get type-specific defaults only while they are zero, so a value
        ' set earlier, for example by the spin buttons, survives redraws.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                If PFactorX = 0 Then PFactorX = 0.55
                If PFactorY = 0 Then PFactorY = 0.65
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                If PFactorX = 0 Then PFactorX = 0.7
                If PFactorY = 0 Then PFactorY = 0.85
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                If PFactorX = 0 Then
                    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                        PFactorX = 0.5
                    Else
                        PFactorX = 0.7
                    End If
                End If
                If PFactorY = 0 Then
                    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                        PFactorY = 0.65
                    Else
                        PFactorY = 0.85
                    End If
                End If
        End Select

        ' Xu and Yu are the point deep vertices converge toward. With ScaleXX 10 and PFactorX
        ' 0.55, Xu is 5.5.
        Xu = ScaleXX * PFactorX
        Yu = ScaleYY * PFactorY

        ' Zu sets the depth of the projection centre, normally -6. Drop_Curb uses -25, and
        ' Drop_Grate at Sag uses -18. In both of those, Zu is pushed further out to -InlISpread(0)
        ' when the spread exceeds that magnitude, for example -30 for a spread of 30.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                Zu = -25
                If Math.Abs(Zu) < InlISpread(0) Then Zu = InlISpread(0) * -1
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                    Zu = -18
                    If Math.Abs(Zu) < InlISpread(0) Then Zu = InlISpread(0) * -1
                Else
                    Zu = -6
                End If
            Case Else
                Zu = -6
        End Select

        ' ZMin lies just in front of Zu and ZMax far behind. With Zu = -6, ZMin is -5.4 and ZMax
        ' is 48, so clamped z values can never equal Zu in the projection denominator.
        ZMin = 0.9 * Zu
        ZMax = -8 * Zu
        Xn = 0 : Yn = 0 : Zn = 0
        ' With a nonzero DEPINL, Xb adds the depression height divided by INGW to INSX, and
        ' AbsGutter holds that height converted through InchPerFt. With DEPINL zero, Xb equals
        ' INSW, so every INGW * (INSW - Xb) offset below becomes zero and the gutter line sits at
        ' Bh.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                If DEPINL(Sc).EngValue <> 0 Then
                    Xb = INSX(Sc) + DEPINL(Sc).EngValue / InchPerFt / INGW(Sc).EngValue
                    AbsGutter = DEPINL(Sc).EngValue / InchPerFt
                Else
                    Xb = INSW(Sc)
                    AbsGutter = 0
                End If

        End Select

        ' For Curb and Combination the drawn curb height is the depression, the throat height INTH
        ' converted through InchPerFt, and HtCurb. Other types use InlIDepth(0). Any result below
        ' half of SIFeet is raised to that.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Combination
                Ht = AbsGutter + INTH(Sc).EngValue / InchPerFt + HtCurb

            Case Else
                Ht = InlIDepth(0).EngValue
        End Select

        If Ht < 0.5 * SIFeet Then Ht = 0.5 * SIFeet
        ' XRed sets the length of the pavement run beyond the gutter as a fraction of ScaleXX, at
        ' least 0.75. A spread of 8 with ScaleXX 10 gives 0.84, so the run is 8.4 long.
        XRed = InlISpread(0) * 1.05 / ScaleXX

        If XRed < 0.75 Then XRed = 0.75
        HtDepr = 0

        ' Curb-side inlets are drawn with the curb face at x = Width and the road extending to the
        ' right, with z running along the street.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                Select Case InlType(Sc)
                    Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Combination
                        ' HtDepr is the drawn inlet length along z: INL for Curb and Combination,
                        ' GTL for Slotted and Grate, falling back to DInletLength when zero.
                        ' ScaleAjf adds 1 SIFeet of curb before and after it.
                        HtDepr = INL(Sc).EngValue
                        ScaleAjf = 1 * SIFeet

                    Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Grate
                        HtDepr = GTL(Sc).EngValue
                        ScaleAjf = 1 * SIFeet
                End Select

                If HtDepr = 0 Then HtDepr = DInletLength

                ' Gut rows trace the curb top from ZMin to ZMax (1 to 4), down the curb face (5 to
                ' 10), along the gutter edge (11, 12) and out to the pavement end (13, 14). Rows
                ' 15 and 16 mark depression edges, and row 17 is the fill seed.
                Gut(1, 1) = Width - 3 * SF
                Gut(1, 2) = Bh + Ht
                Gut(1, 3) = ZMin
                Gut(2, 1) = Width - 3 * SF
                Gut(2, 2) = Bh + Ht
                Gut(2, 3) = ZMax
                Gut(3, 1) = Width
                Gut(3, 2) = Bh + Ht
                Gut(3, 3) = ZMax
                Gut(4, 1) = Width
                Gut(4, 2) = Bh + Ht
                Gut(4, 3) = ZMin
                Gut(5, 1) = Width
                Gut(5, 2) = Bh
                Gut(5, 3) = ZMin
                Gut(6, 1) = Width
                Gut(6, 2) = Bh
                Gut(6, 3) = -ScaleAjf
                Gut(7, 1) = Width
                ' This height offset is zero when there is no depression, because Xb then equals
                ' INSW.
                Gut(7, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb)
                Gut(7, 3) = 0
                Gut(8, 1) = Width
                Gut(8, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb)
                Gut(8, 3) = HtDepr
                Gut(9, 1) = Width
                Gut(9, 2) = Bh
                Gut(9, 3) = HtDepr + ScaleAjf
                Gut(10, 1) = Width
                Gut(10, 2) = Bh
                Gut(10, 3) = ZMax
                Gut(11, 1) = Width + INGW(Sc).EngValue
                Gut(11, 2) = Bh + INGW(Sc).EngValue * INSW(Sc)
                Gut(11, 3) = ZMax
                Gut(12, 1) = Width + INGW(Sc).EngValue
                Gut(12, 2) = Bh + INGW(Sc).EngValue * INSW(Sc)
                Gut(12, 3) = ZMin
                ' The pavement end lies ScaleXX * XRed beyond the gutter and rises by INSX over
                ' that run.
                Gut(13, 1) = Width + INGW(Sc).EngValue + ScaleXX * XRed
                Gut(13, 2) = Gut(12, 2) + ScaleXX * XRed * INSX(Sc)
                Gut(13, 3) = ZMin
                Gut(14, 1) = Width + INGW(Sc).EngValue + ScaleXX * XRed
                Gut(14, 2) = Gut(13, 2)
                Gut(14, 3) = ZMax
                ' Without a depression, rows 15 and 16 copy row 14, so any line drawn to them
                ' collapses to a point.
                If DEPINL(Sc).EngValue > 0 Then
                    Gut(15, 1) = Width + INGW(Sc).EngValue
                    Gut(15, 2) = Bh + INGW(Sc).EngValue * INSW(Sc)
                    Gut(15, 3) = 0
                    Gut(16, 1) = Width + INGW(Sc).EngValue
                    Gut(16, 2) = Bh + INGW(Sc).EngValue * INSW(Sc)
                    Gut(16, 3) = HtDepr
                Else
                    Gut(15, 1) = Gut(14, 1)
                    Gut(15, 2) = Gut(14, 2)
                    Gut(15, 3) = Gut(14, 3)
                    Gut(16, 1) = Gut(14, 1)
                    Gut(16, 2) = Gut(14, 2)
                    Gut(16, 3) = Gut(14, 3)
                End If
                ' The seed point works out to Gut(13, 1) in x, at the height of Gut(5) and at
                ' depth 0.
                Gut(17, 1) = Gut(5, 1) + (Gut(13, 1) - Gut(5, 1))
                Gut(17, 2) = Gut(5, 2)
                Gut(17, 3) = 0
                ' Each vertex is projected with x' = (Xu*Zt - Xt*Zu) / (Zt - Zu), and the same for
                ' y. At Zt = 0 a point is unchanged. With Xu 5.5, Zu -6 and Xt 2.5, Zt = 6 gives
                ' 4, halfway to Xu, and Zt = 48 gives about 5.17.
                If ThreeDBut.Checked = False Then
                    For x = 1 To 17
                        Xt = Gut(x, 1)
                        Yt = Gut(x, 2)
                        Zt = Gut(x, 3)
                        ' Clamping to ZMin keeps Zt - Zu positive. With Zu -6 the denominator
                        ' never drops below 0.6 instead of reaching zero.
                        If Zt < ZMin Then Zt = ZMin
                        Gut(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                        Gut(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                    Next x
                End If

                ' In the perspective view the road outline is traced as one closed path. Each
                ' three-argument Line continues from the previous point, and the path ends back at
                ' Gut(1), so the flood fill from row 17 stays inside it.
                If ThreeDBut.Checked = False Then
                    Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(2, 1), Gut(2, 2), GutterColor, , 0)
                    Pic1.Line(Gut(3, 1), Gut(3, 2), GutterColor)
                    Pic1.Line(Gut(10, 1), Gut(10, 2), GutterColor)
                    Pic1.Line(Gut(11, 1), Gut(11, 2), GutterColor)
                    Pic1.Line(Gut(14, 1), Gut(14, 2), GutterColor)
                    Pic1.Line(Gut(13, 1), Gut(13, 2), GutterColor)
                    Pic1.Line(Gut(12, 1), Gut(12, 2), GutterColor)
                    Pic1.Line(Gut(5, 1), Gut(5, 2), GutterColor)
                    Pic1.Line(Gut(4, 1), Gut(4, 2), GutterColor)
                    Pic1.Line(Gut(1, 1), Gut(1, 2), GutterColor)
                    Pic1.DrawMode = 13
                    Pic1.FillColor = Concrete
                    Pic1.FillStyle = 0
                    ' The seed is loaded into H and K and passed through ConvertToPixels before
                    ' FloodFill uses it with Pic1.hdc. Every fill in this method keeps that order.
                    H = Gut(17, 1)
                    K = Gut(17, 2)
                    ConvertToPixels()
                    FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                    Pic1.FillColor = QBColor(15)
                End If

                ' These edges are drawn in both views. In the perspective view they sit on top of
                ' the filled concrete, and in the flat section they are the only road lines.
                Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(2, 1), Gut(2, 2), GutterColor, , 0)
                Pic1.Line(Gut(4, 1), Gut(4, 2), Gut(3, 1), Gut(3, 2), GutterColor, , 0)
                Pic1.Line(Gut(5, 1), Gut(5, 2), Gut(6, 1), Gut(6, 2), GutterColor, , 0)
                Pic1.Line(Gut(7, 1), Gut(7, 2), GutterColor)
                Pic1.Line(Gut(8, 1), Gut(8, 2), GutterColor)
                Pic1.Line(Gut(9, 1), Gut(9, 2), GutterColor)
                Pic1.Line(Gut(10, 1), Gut(10, 2), GutterColor)
                Pic1.Line(Gut(12, 1), Gut(12, 2), Gut(11, 1), Gut(11, 2), GutterColor, , 0)
                Pic1.Line(Gut(13, 1), Gut(13, 2), Gut(14, 1), Gut(14, 2), GutterColor, , 0)
                Pic1.Line(Gut(2, 1), Gut(2, 2), Gut(3, 1), Gut(3, 2), GutterColor, , 0)
                Pic1.Line(Gut(10, 1), Gut(10, 2), GutterColor)
                Pic1.Line(Gut(11, 1), Gut(11, 2), GutterColor)
                Pic1.Line(Gut(14, 1), Gut(14, 2), GutterColor)

                Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(4, 1), Gut(4, 2), GutterColor, , 0)
                Pic1.Line(Gut(5, 1), Gut(5, 2), GutterColor)
                Pic1.Line(Gut(12, 1), Gut(12, 2), GutterColor)
                Pic1.Line(Gut(13, 1), Gut(13, 2), GutterColor)
                ' Depression edges are drawn with a thin pen only when DEPINL is positive, then
                ' the width goes back to 2.
                If DEPINL(Sc).EngValue > 0 Then
                    Pic1.DrawWidth = 1
                    Pic1.Line(Gut(6, 1), Gut(6, 2), Gut(15, 1), Gut(15, 2), GutterColor, , 0)
                    Pic1.Line(Gut(7, 1), Gut(7, 2), GutterColor)
                    Pic1.Line(Gut(8, 1), Gut(8, 2), Gut(16, 1), Gut(16, 2), GutterColor, , 0)
                    Pic1.Line(Gut(9, 1), Gut(9, 2), GutterColor)
                    Pic1.DrawWidth = 2
                End If
                ' The Inlet rows trace the curb body. Rows 1 to 3 run from the curb top down the
                ' face at z = -ScaleAjf, rows 4 to 7 cover the opening between z = 0 and HtDepr,
                ' and rows 8 to 10 return along the top at HtDepr + ScaleAjf.
                Inlet(1, 1) = Width - 3 * SF
                Inlet(1, 2) = Bh + Ht
                Inlet(1, 3) = -ScaleAjf
                Inlet(2, 1) = Width
                Inlet(2, 2) = Bh + Ht
                Inlet(2, 3) = Inlet(1, 3)
                Inlet(3, 1) = Width
                Inlet(3, 2) = Bh
                Inlet(3, 3) = Inlet(1, 3)
                Inlet(4, 1) = Width
                Inlet(4, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb)
                Inlet(4, 3) = 0
                ' Curb and Combination get an opening whose top lies HtCurb below the curb top.
                ' Row 11, the fill seed, is halfway up the opening at half the length.
                Select Case InlType(Sc)
                    Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Combination
                        Inlet(5, 1) = Width
                        Inlet(5, 2) = Bh + Ht - HtCurb
                        Inlet(5, 3) = 0
                        Inlet(6, 1) = Width
                        Inlet(6, 2) = Inlet(5, 2)
                        Inlet(6, 3) = HtDepr
                        Inlet(11, 1) = Inlet(5, 1)
                        Inlet(11, 2) = Inlet(4, 2) + (Inlet(5, 2) - Inlet(4, 2)) * 0.5
                        Inlet(11, 3) = HtDepr * 0.5
                    ' Other types have no curb opening, so rows 5 and 6 collapse onto row 4. The
                    ' seed moves to halfway between the gutter line and the curb top.
                    Case Else
                        Inlet(5, 1) = Inlet(4, 1)
                        Inlet(5, 2) = Inlet(4, 2)
                        Inlet(5, 3) = Inlet(4, 3)
                        Inlet(6, 1) = Inlet(4, 1)
                        Inlet(6, 2) = Inlet(4, 2)
                        Inlet(6, 3) = Inlet(4, 3)
                        Inlet(11, 1) = Inlet(4, 1)
                        Inlet(11, 2) = Inlet(4, 2) + (Inlet(2, 2) - Inlet(4, 2)) * 0.5
                        Inlet(11, 3) = HtDepr * 0.5
                End Select
                Inlet(7, 1) = Width
                Inlet(7, 2) = Inlet(4, 2)
                Inlet(7, 3) = HtDepr
                Inlet(8, 1) = Width
                Inlet(8, 2) = Bh
                Inlet(8, 3) = HtDepr + ScaleAjf
                Inlet(9, 1) = Width
                Inlet(9, 2) = Bh + Ht
                Inlet(9, 3) = HtDepr + ScaleAjf
                Inlet(10, 1) = Width - 3 * SF
                Inlet(10, 2) = Bh + Ht
                Inlet(10, 3) = HtDepr + ScaleAjf

                For x = 12 To 22
                    Inlet(x, 1) = 0
                    Inlet(x, 2) = 0
                    Inlet(x, 3) = 0
                Next x
                ' Unlike the Gut loops, these points are projected without clamping Zt at ZMin.
                If ThreeDBut.Checked = False Then
                    For x = 1 To 11
                        Xt = Inlet(x, 1)
                        Yt = Inlet(x, 2)
                        Zt = Inlet(x, 3)


                        Inlet(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                        Inlet(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)

                    Next x
                End If

                ' Consecutive rows 1 to 10 are joined, then the loop is closed back to row 1 and
                ' the opening bottom edge from 4 to 7 is added.
                For x = 1 To 9
                    Pic1.Line(Inlet(x, 1), Inlet(x, 2), Inlet(x + 1, 1), Inlet(x + 1, 2), InletColor, , 0)
                Next x

                Pic1.Line(Inlet(10, 1), Inlet(10, 2), Inlet(1, 1), Inlet(1, 2), InletColor, , 0)
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), Inlet(7, 1), Inlet(7, 2), InletColor, , 0)

                ' In the perspective view the enclosed curb face is filled with near-white,
                ' bounded by InletColor.
                If ThreeDBut.Checked = False Then
                    Pic1.DrawMode = 13
                    Pic1.FillColor = RGB(254, 254, 254)
                    Pic1.FillStyle = 0
                    H = Inlet(11, 1)
                    K = Inlet(11, 2)
                    ConvertToPixels()
                    FillResult = FloodFill(Pic1.hdc, H, K, InletColor)
                    Pic1.FillColor = QBColor(15)
                End If

                ' The top back edge from 9 to 2 is drawn only after the fill, so it does not split
                ' the area reached from the seed.
                Pic1.Line(Inlet(9, 1), Inlet(9, 2), Inlet(2, 1), Inlet(2, 2), InletColor, , 0)

                ' In the flat section a dashed line marks the opening top across the curb width
                ' for Curb and Combination.
                If ThreeDBut.Checked And (InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination) Then
                    Pic1.DrawWidth = 1
                    Pic1.DrawStyle = 2
                    Pic1.Line(Inlet(5, 1), Inlet(5, 2), Inlet(1, 1), Inlet(5, 2), InletColor, , 0)
                    Pic1.DrawStyle = 0
                    Pic1.DrawWidth = 2
                End If

                ' In the flat section the depression is shown by two dashed lines across the
                ' gutter width, one at z = 0 and one at HtDepr.
                If DEPINL(Sc).EngValue <> 0 And ThreeDBut.Checked = True Then
                    Depr(1, 1) = Width
                    Depr(1, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + AbsGutter
                    Depr(1, 3) = 0
                    Depr(2, 1) = Width + INGW(Sc).EngValue
                    Depr(2, 2) = Depr(1, 2) + INGW(Sc).EngValue * INSX(Sc)
                    Depr(2, 3) = 0
                    Depr(3, 1) = Width
                    Depr(3, 2) = Depr(1, 2)
                    Depr(3, 3) = HtDepr
                    Depr(4, 1) = Width + INGW(Sc).EngValue
                    Depr(4, 2) = Depr(2, 2)
                    Depr(4, 3) = HtDepr
                    If ThreeDBut.Checked = False Then
                        For x = 1 To 4
                            Xt = Depr(x, 1)
                            Yt = Depr(x, 2)
                            Zt = Depr(x, 3)
                            Depr(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                            Depr(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                        Next x
                    End If

                    Pic1.DrawWidth = 1
                    Pic1.DrawStyle = 2
                    Pic1.Line(Depr(1, 1), Depr(1, 2), Depr(2, 1), Depr(2, 2), GutterColor, , 0)
                    Pic1.Line(Depr(3, 1), Depr(3, 2), Depr(4, 1), Depr(4, 2), GutterColor, , 0)
                    Pic1.DrawStyle = 0
                End If
                ' The Water rows trace the surface. Row 1 is the approach at ZMin with
                ' InlGDepth(0), rows 2 and 7 are the inlet start at z = 0 with InlIDepth(0), rows
                ' 3 to 6 run from HtDepr to ZMax with the InlBypDepth and InlBypSpread values, and
                ' row 8 returns upstream.
                If InCurrentCalc(Sc) Then
                    Water(1, 1) = Width
                    Water(1, 2) = Bh + InlGDepth(0)
                    Water(1, 3) = ZMin
                    Water(2, 1) = Width
                    Water(2, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue
                    Water(2, 3) = 0
                    Water(3, 1) = Width
                    Water(3, 2) = Bh + InlBypDepth(0).EngValue
                    Water(3, 3) = HtDepr
                    Water(4, 1) = Width
                    Water(4, 2) = Bh + InlBypDepth(0).EngValue
                    Water(4, 3) = ZMax
                    Water(5, 1) = Width + InlBypSpread(0).EngValue
                    Water(5, 2) = Bh + InlBypDepth(0).EngValue
                    Water(5, 3) = ZMax
                    Water(6, 1) = Width + InlBypSpread(0).EngValue
                    Water(6, 2) = Bh + InlBypDepth(0).EngValue
                    Water(6, 3) = HtDepr
                    Water(7, 1) = Width + InlISpread(0)
                    Water(7, 2) = Water(2, 2)
                    Water(7, 3) = 0
                    ' For Sag the upstream corner reuses the inlet-start spread. For On_grade it
                    ' uses InlGSpread(0) and InlGDepth(0).
                    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                        Water(8, 1) = Water(7, 1)
                        Water(8, 2) = Water(7, 2)
                        Water(8, 3) = ZMin
                    Else
                        Water(8, 1) = Width + InlGSpread(0).EngValue
                        Water(8, 2) = Bh + InlGDepth(0)
                        Water(8, 3) = ZMin
                    End If
                    ' At Sag, rows 3 to 6 are pulled onto rows 2 and 7, so the surface beyond the
                    ' inlet start collapses onto the inlet-start line.
                    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                        Water(3, 2) = Water(2, 2)
                        Water(4, 1) = Water(2, 1)
                        Water(4, 2) = Water(2, 2)
                        Water(5, 1) = Water(7, 1)
                        Water(5, 2) = Water(7, 2)
                        Water(6, 1) = Water(7, 1)
                        Water(6, 2) = Water(7, 2)
                    End If
                    ' The seed sits midway across the surface at z = 0.
                    Water(9, 1) = Water(2, 1) + (Water(7, 1) - Water(2, 1)) * 0.5
                    Water(9, 2) = Water(2, 2)
                    Water(9, 3) = 0
                    Pic1.DrawWidth = 2
                    If ThreeDBut.Checked = False Then
                        For x = 1 To 9
                            Xt = Water(x, 1)
                            Yt = Water(x, 2)
                            Zt = Water(x, 3)
                            Water(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                            Water(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                        Next x

                        Pic1.Line(Water(1, 1), Water(1, 2), Water(2, 1), Water(2, 2), RGB(49, 106, 197), , 0)
                        Pic1.Line(Water(3, 1), Water(3, 2), RGB(49, 106, 197))
                        ' The far edges through rows 4 and 5 are traced only when
                        ' InlQBY(0).EngValue is positive or the inlet is at Sag.
                        If InlQBY(0).EngValue > 0 Or INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                            Pic1.Line(Water(4, 1), Water(4, 2), RGB(49, 106, 197))
                            Pic1.Line(Water(5, 1), Water(5, 2), RGB(49, 106, 197))
                        End If
                        Pic1.Line(Water(6, 1), Water(6, 2), RGB(49, 106, 197))
                        Pic1.Line(Water(7, 1), Water(7, 2), RGB(49, 106, 197))
                        Pic1.Line(Water(8, 1), Water(8, 2), RGB(49, 106, 197))
                        Pic1.Line(Water(1, 1), Water(1, 2), RGB(49, 106, 197))
                        ' The surface is filled from row 9 bounded by WaterColor. A thin dashed
                        ' line from 2 to 7 is then redrawn across the inlet start.
                        Pic1.FillColor = WaterFill
                        Pic1.DrawMode = 10
                        H = Water(9, 1)
                        K = Water(9, 2)
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, WaterColor)
                        Pic1.FillColor = QBColor(15)
                        Pic1.DrawMode = 13
                        Pic1.DrawWidth = 1
                        Pic1.DrawStyle = 1
                        Pic1.Line(Water(2, 1), Water(2, 2), Water(7, 1), Water(7, 2), RGB(49, 106, 197), , 0)
                        Pic1.DrawStyle = 0

                    Else
                        Pic1.DrawStyle = 0
                        Pic1.DrawWidth = 2
                        Pic1.Line(Water(2, 1), Water(2, 2), Water(7, 1), Water(7, 2), RGB(49, 106, 197), , 0)
                    End If
                End If
                ' Jags holds four outline rows plus two rows per half SIFeet of GTL. With GTL = 2
                ' SIFeet this gives 4 + 2*4 = 12, and bars land 0.5, 1.0, 1.5 and 2.0 before
                ' HtDepr. With GTL 2.3 Int still gives 4, so the last bar stops 0.3 short of the
                ' outline edge.
                If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Combination Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
                    Jags = 4 + 2 * Int(GTL(Sc).EngValue / (0.5 * SIFeet))
                    ReDim SideGrate(Jags, 3)
                    ' The grate outline ends at HtDepr and extends GTL back toward the start, with
                    ' its width GTW measured from the curb face along the INSW slope.
                    SideGrate(1, 1) = Width
                    SideGrate(1, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb)
                    SideGrate(1, 3) = HtDepr
                    SideGrate(2, 1) = Width
                    SideGrate(2, 2) = SideGrate(1, 2)
                    SideGrate(2, 3) = HtDepr - GTL(Sc).EngValue
                    SideGrate(3, 1) = Width + GTW(Sc).EngValue
                    SideGrate(3, 2) = Bh + GTW(Sc).EngValue * INSW(Sc)
                    SideGrate(3, 3) = SideGrate(2, 3)
                    SideGrate(4, 1) = Width + GTW(Sc).EngValue
                    SideGrate(4, 2) = SideGrate(3, 2)
                    SideGrate(4, 3) = HtDepr
                    Jag = 0
                    For XJag = 5 To Jags - 1 Step 2
                        Jag = Jag + 1
                        SideGrate(XJag, 1) = Width
                        SideGrate(XJag, 2) = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb)
                        SideGrate(XJag, 3) = HtDepr - 0.5 * SIFeet * Jag
                        SideGrate(XJag + 1, 1) = Width + GTW(Sc).EngValue
                        SideGrate(XJag + 1, 2) = Bh + GTW(Sc).EngValue * INSW(Sc)
                        SideGrate(XJag + 1, 3) = SideGrate(XJag, 3)
                    Next XJag

                    ' XJag is reused as the row count for the projection and bar loops.
                    XJag = Jags
                    If ThreeDBut.Checked = False Then
                        For x = 1 To XJag
                            Xt = SideGrate(x, 1)
                            Yt = SideGrate(x, 2)
                            Zt = SideGrate(x, 3)

                            SideGrate(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                            SideGrate(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                        Next
                    End If

                    Pic1.DrawWidth = 2
                    Pic1.Line(SideGrate(1, 1), SideGrate(1, 2), SideGrate(2, 1), SideGrate(2, 2), QBColor(0), , 0)
                    Pic1.Line(SideGrate(3, 1), SideGrate(3, 2), QBColor(0))
                    Pic1.Line(SideGrate(4, 1), SideGrate(4, 2), QBColor(0))
                    Pic1.Line(SideGrate(1, 1), SideGrate(1, 2), QBColor(0))

                    ' Each bar joins a row pair (5 and 6, 7 and 8, and so on) across the grate
                    ' width.
                    For x = 5 To XJag - 1 Step 2
                        Pic1.Line(SideGrate(x, 1), SideGrate(x, 2), SideGrate(x + 1, 1), SideGrate(x + 1, 2), QBColor(0), , 0)
                    Next x
                End If

            ' Drop_Curb is drawn symmetrically about x = 0.5 * ScaleXX. IGutterWidth is a quarter
            ' of INL, and ISpreadWidth is twice the spread plus that width. With spread 3 and INL
            ' 8 these are 2 and 8.
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                IGutterWidth = INL(Sc).EngValue * 0.25
                ISpreadWidth = 2 * InlISpread(0) + IGutterWidth
                HtDepr = INL(Sc).EngValue * 0.25
                ScaleAjf = 0

                ' H is how far the side slopes reach, capped at the magnitude of ZMin so clamped
                ' depths stay consistent.
                H = 1.25 * InlISpread(InlNPoints)
                If H > Math.Abs(ZMin) Then H = Math.Abs(ZMin)
                ' Rows 1 to 8 form two sloping sides rising INSX over H outward from the opening
                ' edges, spanning -H to HtDepr + H in depth. With ScaleXX 8, IGutterWidth 2 and H
                ' 3.75, the outer x values are -0.75 and 8.75.
                Gut(1, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth - H
                Gut(1, 2) = Bh + H * INSX(Sc)
                Gut(1, 3) = -H
                Gut(2, 1) = Gut(1, 1)
                Gut(2, 2) = Gut(1, 2)
                Gut(2, 3) = HtDepr + H
                Gut(3, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                Gut(3, 2) = Bh
                Gut(3, 3) = 0
                Gut(4, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                Gut(4, 2) = Bh
                Gut(4, 3) = HtDepr
                Gut(5, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth + H
                Gut(5, 2) = Gut(1, 2)
                Gut(5, 3) = Gut(1, 3)
                Gut(6, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                Gut(6, 2) = Bh
                Gut(6, 3) = 0
                Gut(7, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                Gut(7, 2) = Bh
                Gut(7, 3) = HtDepr
                Gut(8, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth + H
                Gut(8, 2) = Gut(5, 2)
                Gut(8, 3) = Gut(2, 3)
                For x = 9 To 17
                    Gut(x, 1) = 0
                    Gut(x, 2) = 0
                    Gut(x, 3) = 0
                Next x
                ' Rows 9 to 12 are fill seeds placed between outline corners for the two slopes,
                ' the far band and the near band.
                Gut(9, 1) = Gut(1, 1) + (Gut(3, 1) - Gut(1, 1)) * 0.5
                Gut(9, 2) = Gut(3, 2) + (Gut(1, 2) - Gut(3, 2)) * 0.5
                Gut(9, 3) = Gut(1, 2) + (Gut(2, 2) - Gut(1, 2)) * 0.5
                Gut(10, 1) = Gut(4, 1) + (Gut(7, 1) - Gut(4, 1)) * 0.5
                Gut(10, 2) = Gut(4, 2) + (Gut(2, 2) - Gut(4, 2)) * 0.5
                Gut(10, 3) = HtDepr + H * 0.5
                Gut(11, 1) = Gut(6, 1) + (Gut(5, 1) - Gut(6, 1)) * 0.5
                Gut(11, 2) = Gut(9, 2)
                Gut(11, 3) = Gut(9, 3)
                Gut(12, 1) = Gut(10, 1)
                Gut(12, 2) = Gut(10, 2)
                Gut(12, 3) = -H * 0.5
                If ThreeDBut.Checked = False Then
                    For x = 1 To 12
                        Xt = Gut(x, 1)
                        Yt = Gut(x, 2)
                        Zt = Gut(x, 3)
                        If Zt < ZMin Then Zt = ZMin
                        Gut(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                        Gut(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                    Next x
                End If
                ' Both slopes and the opening edges are outlined in GutterColor before any fill.
                Pic1.DrawWidth = 2
                Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(2, 1), Gut(2, 2), GutterColor, , 0)
                Pic1.Line(Gut(4, 1), Gut(4, 2), GutterColor)
                Pic1.Line(Gut(3, 1), Gut(3, 2), GutterColor)
                Pic1.Line(Gut(1, 1), Gut(1, 2), GutterColor)
                Pic1.Line(Gut(5, 1), Gut(5, 2), Gut(8, 1), Gut(8, 2), GutterColor, , 0)
                Pic1.Line(Gut(7, 1), Gut(7, 2), GutterColor)
                Pic1.Line(Gut(6, 1), Gut(6, 2), GutterColor)
                Pic1.Line(Gut(5, 1), Gut(5, 2), GutterColor)
                Pic1.Line(Gut(3, 1), Gut(3, 2), Gut(6, 1), Gut(6, 2), GutterColor, , 0)
                Pic1.Line(Gut(4, 1), Gut(4, 2), Gut(7, 1), Gut(7, 2), GutterColor, , 0)
                ' The far edge is added, then the slopes are filled with Concrete from seeds 9 to
                ' 11.
                If ThreeDBut.Checked = False Then
                    Pic1.Line(Gut(2, 1), Gut(2, 2), Gut(8, 1), Gut(8, 2), GutterColor, , 0)
                    Pic1.FillColor = Concrete
                    Pic1.FillStyle = 0
                    For x = 9 To 11
                        H = Gut(x, 1)
                        K = Gut(x, 2)
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                    Next x
                    ' If, after projection, the opening edge stands above the outer corner, the
                    ' near band is closed with an extra line and filled from seed 12.
                    If Gut(3, 2) > Gut(1, 2) Then
                        Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(5, 1), Gut(5, 2), GutterColor, , 0)
                        H = Gut(12, 1)
                        K = Gut(12, 2)
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                    End If
                    ' The opening itself is filled with the same RGB value as WaterColor, seeded
                    ' midway between its corners.
                    Pic1.FillColor = RGB(49, 106, 197)
                    H = Gut(3, 1) + (Gut(6, 1) - Gut(3, 1)) * 0.5
                    K = Gut(6, 2) + (Gut(4, 2) - Gut(6, 2)) * 0.5
                    ConvertToPixels()
                    FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                    Pic1.FillColor = QBColor(15)

                End If
                ' The water for Drop_Curb is a flat rectangle at Bh + InlIDepth(0), spanning
                ' ISpreadWidth about the centre and from -H to HtDepr + H in depth. Here H is
                ' depth over INSX, capped at |ZMin|; for depth 0.5 and INSX 0.02 that is 25, cut
                ' to 22.5 when ZMin is -22.5.
                If InCurrentCalc(Sc) Then
                    ' WedgeX becomes the spread start plus 60 percent of the spread. With ScaleXX
                    ' 8, IGutterWidth 2 and spread 3 this is 1.8, where the flow marker is drawn
                    ' later.
                    WedgeX = 0.5 * ScaleXX - 0.5 * IGutterWidth - InlISpread(0)
                    WedgeX = WedgeX + 0.6 * InlISpread(0)
                    H = InlIDepth(0).EngValue / INSX(Sc)
                    If H > Math.Abs(ZMin) Then H = Math.Abs(ZMin)
                    Water(1, 1) = 0.5 * ScaleXX - 0.5 * ISpreadWidth
                    Water(1, 2) = Bh + InlIDepth(0).EngValue
                    Water(1, 3) = -H
                    Water(2, 1) = Water(1, 1)
                    Water(2, 2) = Water(1, 2)
                    Water(2, 3) = 0
                    Water(3, 1) = Water(1, 1)
                    Water(3, 2) = Water(1, 2)
                    Water(3, 3) = HtDepr
                    Water(4, 1) = Water(1, 1)
                    Water(4, 2) = Water(1, 2)
                    Water(4, 3) = HtDepr + H
                    Water(5, 1) = 0.5 * ScaleXX + 0.5 * ISpreadWidth
                    Water(5, 2) = Water(1, 2)
                    Water(5, 3) = Water(4, 3)
                    Water(6, 1) = Water(5, 1)
                    Water(6, 2) = Water(1, 2)
                    Water(6, 3) = HtDepr
                    Water(7, 1) = Water(5, 1)
                    Water(7, 2) = Water(1, 2)
                    Water(7, 3) = 0
                    Water(8, 1) = Water(5, 1)
                    Water(8, 2) = Water(1, 2)
                    Water(8, 3) = Water(1, 3)
                    Water(9, 1) = Water(1, 1) + (Water(8, 1) - Water(1, 1)) * 0.5
                    Water(9, 2) = Water(1, 2)
                    Water(9, 3) = 0
                    Pic1.DrawWidth = 2
                    If ThreeDBut.Checked = False Then
                        For x = 1 To 9
                            Xt = Water(x, 1)
                            Yt = Water(x, 2)
                            Zt = Water(x, 3)
                            Water(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                            Water(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                        Next

                        Pic1.Line(Water(1, 1), Water(1, 2), Water(2, 1), Water(2, 2), WaterColor, , 0)
                        Pic1.Line(Water(3, 1), Water(3, 2), WaterColor)

                        If InlQBY(0).EngValue > 0 Or INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                            Pic1.Line(Water(4, 1), Water(4, 2), WaterColor)
                            Pic1.Line(Water(5, 1), Water(5, 2), WaterColor)
                        End If
                        Pic1.Line(Water(6, 1), Water(6, 2), WaterColor)
                        Pic1.Line(Water(7, 1), Water(7, 2), WaterColor)
                        Pic1.Line(Water(8, 1), Water(8, 2), WaterColor)
                        Pic1.Line(Water(1, 1), Water(1, 2), WaterColor)
                        Pic1.FillColor = WaterFill
                        Pic1.DrawMode = 10
                        H = Water(9, 1)
                        K = Water(9, 2)
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, WaterColor)
                        Pic1.FillColor = QBColor(15)
                        Pic1.DrawMode = 13
                    Else
                        Pic1.DrawStyle = 0
                        Pic1.DrawWidth = 2
                        Pic1.Line(Water(2, 1), Water(2, 2), Water(7, 1), Water(7, 2), RGB(49, 106, 197), , 0)
                    End If
                End If
                ' The Drop_Curb box rows are 1 to 4 for the top rim at throat height plus HtCurb,
                ' 5 to 8 at throat height, and 9 to 12 at Bh. The width is IGutterWidth and the
                ' depth runs from 0 to HtDepr.
                Inlet(1, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                Inlet(1, 2) = Bh + INTH(Sc).EngValue / InchPerFt + HtCurb
                Inlet(1, 3) = 0
                Inlet(2, 1) = Inlet(1, 1)
                Inlet(2, 2) = Inlet(1, 2)
                Inlet(2, 3) = HtDepr
                Inlet(3, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                Inlet(3, 2) = Inlet(1, 2)
                Inlet(3, 3) = HtDepr
                Inlet(4, 1) = Inlet(3, 1)
                Inlet(4, 2) = Inlet(1, 2)
                Inlet(4, 3) = 0
                Inlet(5, 1) = Inlet(1, 1)
                Inlet(5, 2) = Bh + INTH(Sc).EngValue / InchPerFt
                Inlet(5, 3) = 0
                Inlet(6, 1) = Inlet(4, 1)
                Inlet(6, 2) = Inlet(5, 2)
                Inlet(6, 3) = 0
                Inlet(7, 1) = Inlet(6, 1)
                Inlet(7, 2) = Inlet(6, 2)
                Inlet(7, 3) = HtDepr
                Inlet(8, 1) = Inlet(5, 1)
                Inlet(8, 2) = Inlet(5, 2)
                Inlet(8, 3) = Inlet(2, 3)
                Inlet(9, 1) = Inlet(1, 1)
                Inlet(9, 2) = Bh
                Inlet(9, 3) = 0
                Inlet(10, 1) = Inlet(4, 1)
                Inlet(10, 2) = Bh
                Inlet(10, 3) = 0
                Inlet(11, 1) = Inlet(7, 1)
                Inlet(11, 2) = Bh
                Inlet(11, 3) = HtDepr
                Inlet(12, 1) = Inlet(1, 1)
                Inlet(12, 2) = Bh
                Inlet(12, 3) = HtDepr
                For x = 13 To 22
                    Inlet(x, 1) = 0
                    Inlet(x, 2) = 0
                    Inlet(x, 3) = 0
                Next x
                ' Rows 13 to 16 mark water inside the box only when InlIDepth(0) reaches the
                ' throat height. The level is Bh + depth, capped at the rim. With a throat of 0.5
                ' and HtCurb 0.333, depth 0.6 stays inside and depth 0.9 is capped.
                If InlIDepth(0).EngValue >= INTH(Sc).EngValue / InchPerFt Then

                    Inlet(13, 1) = Inlet(1, 1)
                    If InlIDepth(0).EngValue > INTH(Sc).EngValue / InchPerFt + HtCurb Then
                        Inlet(13, 2) = Inlet(1, 2)
                    Else
                        Inlet(13, 2) = Bh + InlIDepth(0).EngValue
                    End If
                    Inlet(13, 3) = Inlet(1, 3)
                    Inlet(14, 1) = Inlet(1, 1)
                    Inlet(14, 2) = Inlet(13, 2)
                    Inlet(14, 3) = Inlet(2, 3)
                    Inlet(15, 1) = Inlet(3, 1)
                    Inlet(15, 2) = Inlet(13, 2)
                    Inlet(15, 3) = Inlet(3, 3)
                    Inlet(16, 1) = Inlet(4, 1)
                    Inlet(16, 2) = Inlet(13, 2)
                    Inlet(16, 3) = Inlet(4, 3)
                End If
                ' All 22 rows are projected. Zeroed rows stay at the origin because z = 0 leaves a
                ' point unchanged.
                If ThreeDBut.Checked = False Then
                    For x = 1 To 22
                        Xt = Inlet(x, 1)
                        Yt = Inlet(x, 2)
                        Zt = Inlet(x, 3)
                        Inlet(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                        Inlet(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                    Next x
                End If

                Pic1.FillStyle = 0
                Pic1.FillColor = Concrete

                Pic1.DrawWidth = 3
                ' Thick vertical edges join the throat-height corners to their base corners.
                Pic1.Line(Inlet(5, 1), Inlet(5, 2), Inlet(9, 1), Inlet(9, 2), InletColor, , 0)
                Pic1.Line(Inlet(6, 1), Inlet(6, 2), Inlet(10, 1), Inlet(10, 2), InletColor, , 0)
                Pic1.Line(Inlet(7, 1), Inlet(7, 2), Inlet(11, 1), Inlet(11, 2), InletColor, , 0)
                Pic1.Line(Inlet(8, 1), Inlet(8, 2), Inlet(12, 1), Inlet(12, 2), InletColor, , 0)

                ' Each box face is outlined in RGB(20, 20, 20) and filled bounded by that colour,
                ' then the outline is redrawn in InletColor. The unique border colour confines
                ' each fill to its own face.
                Pic1.Line(Inlet(2, 1), Inlet(2, 2), Inlet(3, 1), Inlet(3, 2), RGB(20, 20, 20), , 0)
                Pic1.Line(Inlet(7, 1), Inlet(7, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(8, 1), Inlet(8, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(2, 1), Inlet(2, 2), RGB(20, 20, 20))
                H = Inlet(2, 1) + (Inlet(3, 1) - Inlet(2, 1)) * 0.5
                K = Inlet(8, 2) + (Inlet(2, 2) - Inlet(8, 2)) * 0.5
                ConvertToPixels()
                FillResult = FloodFill(Pic1.hdc, H, K, RGB(20, 20, 20))
                Pic1.Line(Inlet(2, 1), Inlet(2, 2), Inlet(3, 1), Inlet(3, 2), InletColor, , 0)
                Pic1.Line(Inlet(7, 1), Inlet(7, 2), InletColor)
                Pic1.Line(Inlet(8, 1), Inlet(8, 2), InletColor)
                Pic1.Line(Inlet(2, 1), Inlet(2, 2), InletColor)

                Pic1.Line(Inlet(1, 1), Inlet(1, 2), Inlet(2, 1), Inlet(2, 2), RGB(20, 20, 20), , 0)
                Pic1.Line(Inlet(8, 1), Inlet(8, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(5, 1), Inlet(5, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), RGB(20, 20, 20))
                H = Inlet(1, 1) + (Inlet(8, 1) - Inlet(1, 1)) * 0.5
                K = Inlet(5, 2) + (Inlet(2, 2) - Inlet(5, 2)) * 0.5
                ConvertToPixels()
                FillResult = FloodFill(Pic1.hdc, H, K, RGB(20, 20, 20))
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), Inlet(2, 1), Inlet(2, 2), InletColor, , 0)
                Pic1.Line(Inlet(8, 1), Inlet(8, 2), InletColor)
                Pic1.Line(Inlet(5, 1), Inlet(5, 2), InletColor)
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), InletColor)
                ' In the perspective view, with water above the throat, the left inner face also
                ' gets a water band between the throat line and the water line.
                If ThreeDBut.Checked = False And InCurrentCalc(Sc) Then
                    If InlIDepth(0).EngValue >= INTH(Sc).EngValue / InchPerFt Then
                        Pic1.DrawWidth = 1
                        Pic1.Line(Inlet(13, 1), Inlet(13, 2), Inlet(14, 1), Inlet(14, 2), InletColor, , 0)
                        Pic1.FillColor = WaterFill
                        Pic1.DrawMode = 10
                        H = Inlet(13, 1) + (Inlet(14, 1) - Inlet(13, 1)) * 0.5
                        K = Inlet(5, 2) + (Inlet(14, 2) - Inlet(5, 2)) * 0.5
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, InletColor)
                        Pic1.DrawMode = 13
                        Pic1.Line(Inlet(13, 1), Inlet(13, 2), Inlet(14, 1), Inlet(14, 2), WaterColor, , 0)
                        Pic1.FillColor = QBColor(15)
                        Pic1.DrawMode = 13
                        Pic1.DrawWidth = 2
                    End If
                    Pic1.FillColor = Concrete
                End If
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), Inlet(3, 1), Inlet(3, 2), RGB(20, 20, 20), , 0)
                Pic1.Line(Inlet(7, 1), Inlet(7, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(6, 1), Inlet(6, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), RGB(20, 20, 20))
                H = Inlet(4, 1) + (Inlet(7, 1) - Inlet(4, 1)) * 0.5
                K = Inlet(6, 2) + (Inlet(3, 2) - Inlet(6, 2)) * 0.5
                ConvertToPixels()
                FillResult = FloodFill(Pic1.hdc, H, K, RGB(20, 20, 20))
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), Inlet(3, 1), Inlet(3, 2), InletColor, , 0)
                Pic1.Line(Inlet(7, 1), Inlet(7, 2), InletColor)
                Pic1.Line(Inlet(6, 1), Inlet(6, 2), InletColor)
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), InletColor)
                If ThreeDBut.Checked = False And InCurrentCalc(Sc) Then
                    If InlIDepth(0).EngValue >= INTH(Sc).EngValue / InchPerFt Then
                        Pic1.DrawWidth = 1
                        Pic1.Line(Inlet(16, 1), Inlet(16, 2), Inlet(15, 1), Inlet(15, 2), InletColor, , 0)
                        Pic1.FillColor = WaterFill
                        Pic1.DrawMode = 10
                        H = Inlet(16, 1) + (Inlet(15, 1) - Inlet(16, 1)) * 0.5
                        K = Inlet(6, 2) + (Inlet(15, 2) - Inlet(6, 2)) * 0.5
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, InletColor)
                        Pic1.DrawMode = 13
                        Pic1.Line(Inlet(16, 1), Inlet(16, 2), Inlet(15, 1), Inlet(15, 2), WaterColor, , 0)
                        Pic1.FillColor = QBColor(15)
                        Pic1.DrawMode = 13
                        Pic1.DrawWidth = 2
                    End If
                    Pic1.FillColor = Concrete
                End If
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), Inlet(2, 1), Inlet(2, 2), RGB(20, 20, 20), , 0)
                Pic1.Line(Inlet(3, 1), Inlet(3, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), RGB(20, 20, 20))

                ' The top face is filled with WaterFill when the depth exceeds the rim height in
                ' the perspective view; otherwise it is Concrete.
                If InCurrentCalc(Sc) And ThreeDBut.Checked = False And InlIDepth(0).EngValue > INTH(Sc).EngValue / InchPerFt + HtCurb Then
                    Pic1.FillColor = WaterFill
                Else
                    Pic1.FillColor = Concrete
                End If
                H = Inlet(1, 1) + (Inlet(3, 1) - Inlet(1, 1)) * 0.5
                K = Inlet(1, 2) + (Inlet(2, 2) - Inlet(1, 2)) * 0.5
                ConvertToPixels()
                FillResult = FloodFill(Pic1.hdc, H, K, RGB(20, 20, 20))
                Pic1.FillColor = Concrete
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), Inlet(2, 1), Inlet(2, 2), InletColor, , 0)
                Pic1.Line(Inlet(3, 1), Inlet(3, 2), InletColor)
                Pic1.Line(Inlet(4, 1), Inlet(4, 2), InletColor)
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), InletColor)
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), Inlet(4, 1), Inlet(4, 2), RGB(20, 20, 20), , 0)
                Pic1.Line(Inlet(6, 1), Inlet(6, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(5, 1), Inlet(5, 2), RGB(20, 20, 20))
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), RGB(20, 20, 20))
                H = Inlet(1, 1) + (Inlet(4, 1) - Inlet(1, 1)) * 0.5
                K = Inlet(5, 2) + (Inlet(4, 2) - Inlet(5, 2)) * 0.5
                ConvertToPixels()
                FillResult = FloodFill(Pic1.hdc, H, K, RGB(20, 20, 20))
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), Inlet(4, 1), Inlet(4, 2), InletColor, , 0)
                Pic1.Line(Inlet(6, 1), Inlet(6, 2), InletColor)
                Pic1.Line(Inlet(5, 1), Inlet(5, 2), InletColor)
                Pic1.Line(Inlet(1, 1), Inlet(1, 2), InletColor)
                If ThreeDBut.Checked = False And InCurrentCalc(Sc) Then
                    If InlIDepth(0).EngValue >= INTH(Sc).EngValue / InchPerFt Then
                        Pic1.DrawWidth = 1
                        Pic1.Line(Inlet(13, 1), Inlet(13, 2), Inlet(16, 1), Inlet(16, 2), InletColor, , 0)
                        Pic1.FillColor = WaterFill
                        Pic1.DrawMode = 10
                        H = Inlet(13, 1) + (Inlet(16, 1) - Inlet(13, 1)) * 0.5
                        K = Inlet(5, 2) + (Inlet(13, 2) - Inlet(5, 2)) * 0.5
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, InletColor)
                        Pic1.DrawMode = 13
                        Pic1.Line(Inlet(13, 1), Inlet(13, 2), Inlet(16, 1), Inlet(16, 2), WaterColor, , 0)
                        Pic1.FillColor = QBColor(15)
                        Pic1.DrawMode = 13
                    End If
                    Pic1.FillColor = QBColor(15)
                End If

                ' The surface line across the opening is dashed and thin, and the outer surface
                ' edge from 1 to 8 is solid.
                If ThreeDBut.Checked = False And InCurrentCalc(Sc) Then
                    Pic1.DrawWidth = 1
                    Pic1.DrawStyle = 1
                    Pic1.Line(Water(2, 1), Water(2, 2), Water(7, 1), Water(7, 2), RGB(49, 106, 197), , 0)
                    Pic1.DrawStyle = 0
                    Pic1.DrawWidth = 2
                    Pic1.Line(Water(1, 1), Water(1, 2), Water(8, 1), Water(8, 2), RGB(49, 106, 197), , 0)
                End If

            ' Drop_Grate uses INGW as the opening width, the spread as ISpreadWidth, and GTL as
            ' the depth extent.
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate

                IGutterWidth = INGW(Sc).EngValue
                ISpreadWidth = InlISpread(0)
                HtDepr = GTL(Sc).EngValue
                ScaleAjf = 0
                ' For On_grade the road runs the full depth from ZMin to ZMax, with half the
                ' spread on each side of the opening rising by INSX. Seeds 9 to 11 sit in the left
                ' slope, opening and right slope.
                If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                    Gut(1, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth - 0.5 * InlISpread(InlNPoints)
                    Gut(1, 2) = Bh + 0.5 * InlISpread(InlNPoints) * INSX(Sc)
                    Gut(1, 3) = ZMin
                    Gut(2, 1) = Gut(1, 1)
                    Gut(2, 2) = Gut(1, 2)
                    Gut(2, 3) = ZMax
                    Gut(3, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                    Gut(3, 2) = Bh
                    Gut(3, 3) = ZMin
                    Gut(4, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                    Gut(4, 2) = Bh
                    Gut(4, 3) = ZMax
                    Gut(6, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                    Gut(6, 2) = Bh
                    Gut(6, 3) = ZMax
                    Gut(5, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                    Gut(5, 2) = Bh
                    Gut(5, 3) = ZMin
                    Gut(7, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth + 0.5 * InlISpread(InlNPoints)
                    Gut(7, 2) = Bh + 0.5 * InlISpread(InlNPoints) * INSX(Sc)
                    Gut(7, 3) = ZMin
                    Gut(8, 1) = Gut(7, 1)
                    Gut(8, 2) = Gut(7, 2)
                    Gut(8, 3) = ZMax

                    For x = 9 To 17
                        Gut(x, 1) = 0
                        Gut(x, 2) = 0
                        Gut(x, 3) = 0
                    Next x
                    Gut(9, 1) = Gut(1, 1) + (Gut(3, 1) - Gut(1, 1)) * 0.5
                    Gut(9, 2) = Gut(3, 2) + (Gut(1, 2) - Gut(3, 2)) * 0.5
                    Gut(9, 3) = Gut(1, 2) + (Gut(2, 2) - Gut(1, 2)) * 0.5
                    Gut(10, 1) = Gut(3, 1) + (Gut(5, 1) - Gut(3, 1)) * 0.5
                    Gut(10, 2) = Gut(3, 2) + (Gut(4, 2) - Gut(3, 2)) * 0.5
                    Gut(10, 3) = 0
                    Gut(11, 1) = Gut(5, 1) + (Gut(7, 1) - Gut(5, 1)) * 0.5
                    Gut(11, 2) = Gut(9, 2)
                    Gut(11, 3) = Gut(9, 3)
                Else
                    ' For Sag the layout matches Drop_Curb, with H half the spread capped at
                    ' |ZMin|.
                    H = 0.5 * InlISpread(InlNPoints)
                    If H > Math.Abs(ZMin) Then H = Math.Abs(ZMin)
                    Gut(1, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth - H
                    Gut(1, 2) = Bh + H * INSX(Sc)
                    Gut(1, 3) = -H
                    Gut(2, 1) = Gut(1, 1)
                    Gut(2, 2) = Gut(1, 2)
                    Gut(2, 3) = HtDepr + H
                    Gut(3, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                    Gut(3, 2) = Bh
                    Gut(3, 3) = 0
                    Gut(4, 1) = 0.5 * ScaleXX - 0.5 * IGutterWidth
                    Gut(4, 2) = Bh
                    Gut(4, 3) = HtDepr
                    Gut(5, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth + H
                    Gut(5, 2) = Gut(1, 2)
                    Gut(5, 3) = Gut(1, 3)
                    Gut(6, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                    Gut(6, 2) = Bh
                    Gut(6, 3) = 0
                    Gut(7, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth
                    Gut(7, 2) = Bh
                    Gut(7, 3) = HtDepr
                    Gut(8, 1) = 0.5 * ScaleXX + 0.5 * IGutterWidth + H
                    Gut(8, 2) = Gut(5, 2)
                    Gut(8, 3) = Gut(2, 3)
                    For x = 9 To 17
                        Gut(x, 1) = 0
                        Gut(x, 2) = 0
                        Gut(x, 3) = 0
                    Next x
                    Gut(9, 1) = Gut(1, 1) + (Gut(3, 1) - Gut(1, 1)) * 0.5
                    Gut(9, 2) = Gut(3, 2) + (Gut(1, 2) - Gut(3, 2)) * 0.5
                    Gut(9, 3) = Gut(1, 2) + (Gut(2, 2) - Gut(1, 2)) * 0.5
                    Gut(10, 1) = Gut(4, 1) + (Gut(7, 1) - Gut(4, 1)) * 0.5
                    Gut(10, 2) = Gut(4, 2) + (Gut(2, 2) - Gut(4, 2)) * 0.5
                    Gut(10, 3) = HtDepr + H * 0.5
                    Gut(11, 1) = Gut(6, 1) + (Gut(5, 1) - Gut(6, 1)) * 0.5
                    Gut(11, 2) = Gut(9, 2)
                    Gut(11, 3) = Gut(9, 3)
                    Gut(12, 1) = Gut(10, 1)
                    Gut(12, 2) = Gut(10, 2)
                    Gut(12, 3) = -H * 0.5
                End If

                If ThreeDBut.Checked = False Then
                    For x = 1 To 12
                        Xt = Gut(x, 1)
                        Yt = Gut(x, 2)
                        Zt = Gut(x, 3)
                        If Zt < ZMin Then Zt = ZMin
                        Gut(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                        Gut(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                    Next x
                End If

                Pic1.DrawWidth = 2
                Pic1.DrawMode = 13
                ' The On_grade outline is drawn as four long edges joined at both ends, then the
                ' three bands are filled with Concrete.
                If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                    Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(2, 1), Gut(2, 2), GutterColor, , 0)
                    Pic1.Line(Gut(3, 1), Gut(3, 2), Gut(4, 1), Gut(4, 2), GutterColor, , 0)
                    Pic1.Line(Gut(5, 1), Gut(5, 2), Gut(6, 1), Gut(6, 2), GutterColor, , 0)
                    Pic1.Line(Gut(7, 1), Gut(7, 2), Gut(8, 1), Gut(8, 2), GutterColor, , 0)
                    Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(3, 1), Gut(3, 2), GutterColor, , 0)
                    Pic1.Line(Gut(5, 1), Gut(5, 2), GutterColor)
                    Pic1.Line(Gut(7, 1), Gut(7, 2), GutterColor)
                    Pic1.Line(Gut(2, 1), Gut(2, 2), Gut(4, 1), Gut(4, 2), GutterColor, , 0)
                    Pic1.Line(Gut(6, 1), Gut(6, 2), GutterColor)
                    Pic1.Line(Gut(8, 1), Gut(8, 2), GutterColor)
                    If ThreeDBut.Checked = False Then
                        Pic1.FillColor = Concrete
                        Pic1.FillStyle = 0
                        For x = 9 To 11
                            H = Gut(x, 1)
                            K = Gut(x, 2)
                            ConvertToPixels()
                            FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                        Next x
                    End If
                Else
                    Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(2, 1), Gut(2, 2), GutterColor, , 0)
                    Pic1.Line(Gut(4, 1), Gut(4, 2), GutterColor)
                    Pic1.Line(Gut(3, 1), Gut(3, 2), GutterColor)
                    Pic1.Line(Gut(1, 1), Gut(1, 2), GutterColor)
                    Pic1.Line(Gut(5, 1), Gut(5, 2), Gut(8, 1), Gut(8, 2), GutterColor, , 0)
                    Pic1.Line(Gut(7, 1), Gut(7, 2), GutterColor)
                    Pic1.Line(Gut(6, 1), Gut(6, 2), GutterColor)
                    Pic1.Line(Gut(5, 1), Gut(5, 2), GutterColor)
                    Pic1.Line(Gut(3, 1), Gut(3, 2), Gut(6, 1), Gut(6, 2), GutterColor, , 0)
                    Pic1.Line(Gut(4, 1), Gut(4, 2), Gut(7, 1), Gut(7, 2), GutterColor, , 0)
                    If ThreeDBut.Checked = False Then
                        Pic1.Line(Gut(2, 1), Gut(2, 2), Gut(8, 1), Gut(8, 2), GutterColor, , 0)
                        Pic1.FillColor = Concrete
                        Pic1.FillStyle = 0
                        For x = 9 To 11
                            H = Gut(x, 1)
                            K = Gut(x, 2)
                            ConvertToPixels()
                            FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                        Next x
                        If Gut(3, 2) > Gut(1, 2) Then
                            Pic1.Line(Gut(1, 1), Gut(1, 2), Gut(5, 1), Gut(5, 2), GutterColor, , 0)
                            H = Gut(12, 1)
                            K = Gut(12, 2)
                            ConvertToPixels()
                            FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                        End If
                        Pic1.FillColor = Concrete
                        H = Gut(3, 1) + (Gut(6, 1) - Gut(3, 1)) * 0.5
                        K = Gut(6, 2) + (Gut(4, 2) - Gut(6, 2)) * 0.5
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, GutterColor)
                        Pic1.FillColor = QBColor(15)

                    End If
                End If

                ' For Drop_Grate, WedgeX works out to 0.5 * ScaleXX because ISpreadWidth equals
                ' InlISpread(0), so the marker is centred.
                If InCurrentCalc(Sc) Then
                    WedgeX = 0.5 * ScaleXX - 0.5 * InlISpread(0)
                    WedgeX = WedgeX + 0.5 * ISpreadWidth

                    ' For On_grade the surface narrows from InlGSpread(0) upstream to
                    ' InlISpread(0) at the grate start, and to the InlBypSpread width from HtDepr
                    ' to ZMax, all centred.
                    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.MainMenu_On_grade Then
                        Water(1, 1) = 0.5 * ScaleXX - 0.5 * InlGSpread(0).EngValue
                        Water(1, 2) = Bh + InlGDepth(0)
                        Water(1, 3) = ZMin
                        Water(2, 1) = 0.5 * ScaleXX - 0.5 * InlISpread(0)
                        Water(2, 2) = Bh + InlIDepth(0).EngValue
                        Water(2, 3) = 0

                        ' BypSpreadDrop is called only when InlQBY(0).EngValue is positive, and
                        ' before the InlBypSpread and InlBypDepth entries are read below.
                        If InlQBY(0).EngValue > 0 Then
                            BypSpreadDrop()
                        End If
                        Water(3, 1) = 0.5 * ScaleXX - 0.5 * InlBypSpread(0).EngValue
                        Water(3, 2) = Bh + InlBypDepth(0).EngValue
                        Water(3, 3) = HtDepr
                        Water(4, 1) = Water(3, 1)
                        Water(4, 2) = Bh + InlBypDepth(0).EngValue
                        Water(4, 3) = ZMax
                        Water(5, 1) = 0.5 * ScaleXX + 0.5 * InlBypSpread(0).EngValue
                        Water(5, 2) = Bh + InlBypDepth(0).EngValue
                        Water(5, 3) = ZMax
                        Water(6, 1) = 0.5 * ScaleXX + 0.5 * InlBypSpread(0).EngValue
                        Water(6, 2) = Bh + InlBypDepth(0).EngValue
                        Water(6, 3) = HtDepr
                        Water(7, 1) = 0.5 * ScaleXX + 0.5 * InlISpread(0)
                        Water(7, 2) = Bh + InlIDepth(0).EngValue
                        Water(7, 3) = 0
                        Water(8, 1) = 0.5 * ScaleXX + 0.5 * InlGSpread(0).EngValue
                        Water(8, 2) = Bh + InlGDepth(0)
                        Water(8, 3) = Water(1, 3)
                        If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                            Water(3, 2) = Water(2, 2)
                            Water(6, 1) = Water(7, 1)
                            Water(6, 2) = Water(7, 2)
                        End If
                    Else
                        ' The Sag surface is the same flat rectangle as Drop_Curb, spanning the
                        ' spread about the centre.
                        H = InlIDepth(0).EngValue / INSX(Sc)
                        If H > Math.Abs(ZMin) Then H = Math.Abs(ZMin)
                        Water(1, 1) = 0.5 * ScaleXX - 0.5 * ISpreadWidth
                        Water(1, 2) = Bh + InlIDepth(0).EngValue
                        Water(1, 3) = -H
                        Water(2, 1) = Water(1, 1)
                        Water(2, 2) = Water(1, 2)
                        Water(2, 3) = 0
                        Water(3, 1) = Water(1, 1)
                        Water(3, 2) = Water(1, 2)
                        Water(3, 3) = HtDepr
                        Water(4, 1) = Water(1, 1)
                        Water(4, 2) = Water(1, 2)
                        Water(4, 3) = HtDepr + H
                        Water(5, 1) = 0.5 * ScaleXX + 0.5 * ISpreadWidth
                        Water(5, 2) = Water(1, 2)
                        Water(5, 3) = Water(4, 3)
                        Water(6, 1) = Water(5, 1)
                        Water(6, 2) = Water(1, 2)
                        Water(6, 3) = HtDepr
                        Water(7, 1) = Water(5, 1)
                        Water(7, 2) = Water(1, 2)
                        Water(7, 3) = 0
                        Water(8, 1) = Water(5, 1)
                        Water(8, 2) = Water(1, 2)
                        Water(8, 3) = Water(1, 3)
                    End If
                    Water(9, 1) = Water(1, 1) + (Water(8, 1) - Water(1, 1)) * 0.5
                    Water(9, 2) = Water(1, 2)
                    Water(9, 3) = 0
                    Pic1.DrawWidth = 2
                    If ThreeDBut.Checked = False Then
                        For x = 1 To 9
                            Xt = Water(x, 1)
                            Yt = Water(x, 2)
                            Zt = Water(x, 3)
                            Water(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                            Water(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                        Next

                        Pic1.Line(Water(1, 1), Water(1, 2), Water(2, 1), Water(2, 2), WaterColor, , 0)
                        Pic1.Line(Water(3, 1), Water(3, 2), WaterColor)

                        If InlQBY(0).EngValue > 0 Or INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                            Pic1.Line(Water(4, 1), Water(4, 2), WaterColor)
                            Pic1.Line(Water(5, 1), Water(5, 2), WaterColor)
                        End If
                        Pic1.Line(Water(6, 1), Water(6, 2), WaterColor)
                        Pic1.Line(Water(7, 1), Water(7, 2), WaterColor)
                        Pic1.Line(Water(8, 1), Water(8, 2), WaterColor)
                        Pic1.Line(Water(1, 1), Water(1, 2), WaterColor)
                        Pic1.FillColor = WaterFill
                        Pic1.DrawMode = 10
                        H = Water(9, 1)
                        K = Water(9, 2)
                        ConvertToPixels()
                        FillResult = FloodFill(Pic1.hdc, H, K, WaterColor)
                        Pic1.FillColor = QBColor(15)
                        Pic1.DrawMode = 13
                    Else
                        Pic1.DrawStyle = 0
                        Pic1.DrawWidth = 2
                        Pic1.Line(Water(2, 1), Water(2, 2), Water(7, 1), Water(7, 2), RGB(49, 106, 197), , 0)
                    End If
                End If
                ' Grate bars are counted as for the curb-side grates but start at z = 0 and step
                ' forward. With GTL = 2 SIFeet, bars sit at 0.5, 1.0, 1.5 and 2.0.
                Jags = 4 + 2 * Int(GTL(Sc).EngValue / (0.5 * SIFeet))
                ReDim Grate(Jags, 3)

                Grate(1, 1) = 0.5 * ScaleXX - 0.5 * GTW(Sc).EngValue
                Grate(1, 2) = Bh
                Grate(1, 3) = 0
                Grate(2, 1) = Grate(1, 1)
                Grate(2, 2) = Bh
                Grate(2, 3) = GTL(Sc).EngValue
                Grate(3, 1) = Grate(1, 1) + GTW(Sc).EngValue
                Grate(3, 2) = Bh
                Grate(3, 3) = Grate(2, 3)
                Grate(4, 1) = Grate(3, 1)
                Grate(4, 2) = Bh
                Grate(4, 3) = 0
                Jag = 0

                For XJag = 5 To Jags - 1 Step 2
                    Jag = Jag + 1

                    Grate(XJag, 1) = Grate(1, 1)
                    Grate(XJag, 2) = Bh
                    Grate(XJag, 3) = 0 + 0.5 * SIFeet * Jag
                    Grate(XJag + 1, 1) = Grate(1, 1) + GTW(Sc).EngValue
                    Grate(XJag + 1, 2) = Bh
                    Grate(XJag + 1, 3) = Grate(XJag, 3)
                Next XJag
                XJag = Jags

                If ThreeDBut.Checked = False Then
                    For x = 1 To XJag
                        Xt = Grate(x, 1)
                        Yt = Grate(x, 2)
                        Zt = Grate(x, 3)
                        Grate(x, 1) = (Xu * Zt - Xt * Zu) / (Zt - Zu)
                        Grate(x, 2) = (Yu * Zt - Yt * Zu) / (Zt - Zu)
                    Next x
                End If
                ' In the flat section the grate appears as a single thick line across GTW at Bh.
                ' The perspective view draws its outline and bars.
                If ThreeDBut.Checked = True Then
                    Pic1.DrawWidth = 5
                    Pic1.Line(Grate(1, 1), Grate(1, 2), Grate(4, 1), Grate(4, 2), QBColor(0), , 0)
                    Pic1.DrawWidth = 2
                Else
                    Pic1.Line(Grate(1, 1), Grate(1, 2), Grate(2, 1), Grate(2, 2), QBColor(0), , 0)
                    Pic1.Line(Grate(3, 1), Grate(3, 2), QBColor(0))
                    Pic1.Line(Grate(4, 1), Grate(4, 2), QBColor(0))
                    Pic1.Line(Grate(1, 1), Grate(1, 2), QBColor(0))

                    For x = 5 To XJag - 1 Step 2
                        Pic1.Line(Grate(x, 1), Grate(x, 2), Grate(x + 1, 1), Grate(x + 1, 2), QBColor(0), , 0)
                    Next x
                End If


                ' A thin dashed surface line is drawn over the grate after the bars, so it stays
                ' visible.
                If ThreeDBut.Checked = False And InCurrentCalc(Sc) Then
                    Pic1.DrawWidth = 1
                    Pic1.DrawStyle = 1
                    Pic1.Line(Water(2, 1), Water(2, 2), Water(7, 1), Water(7, 2), RGB(49, 106, 197), , 0)
                    Pic1.DrawStyle = 0
                End If
        End Select
        ' A flow marker is drawn in the flat section only when the spread is at least a tenth of
        ' ScaleXX. Drop types place it at WedgeX; others place it 35 percent of the spread beyond
        ' the curb face, slightly above the surface.
        If InCurrentCalc(Sc) And ThreeDBut.Checked = True And InlISpread(0) >= 0.1 * ScaleXX Then
            Pic1.DrawWidth = 1
            Pic1.FillStyle = 0
            Pic1.FillColor = RGB(0, 0, 255)
            If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Then
                Pic1.CurrentX = WedgeX
                Pic1.CurrentY = Bh + InlIDepth(0).EngValue + 0.015 * ScaleYY
            Else
                Pic1.CurrentX = Width + InlISpread(0) * 0.35
                Pic1.CurrentY = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue + 0.015 * ScaleYY
            End If
            ' Three strokes follow on from the current point by the given offsets. The first drops
            ' by WMDFfactor * ScaleYY, the second runs 0.04 * ScaleXX across, and the third
            ' returns by -0.02 and -0.06 * ScaleYY.
            Pic1.Line(True, 0, 0, True, -0.02 * ScaleXX, WMDFfactor * ScaleYY, RGB(49, 106, 197), False, False)
            Pic1.Line(True, 0, 0, True, 0.04 * ScaleXX, 0, RGB(49, 106, 197), False, False)
            Pic1.Line(True, 0, 0, True, -0.02 * ScaleXX, -0.06 * ScaleYY, RGB(49, 106, 197), False, False)
            If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Then
                Pic1.CurrentX = WedgeX - 0.05 * InlISpread(0)
                Pic1.CurrentY = Bh + InlIDepth(0).EngValue - 0.02 * ScaleYY
            Else
                Pic1.CurrentX = Width + InlISpread(0) * 0.35 - 0.05 * InlISpread(0)
                Pic1.CurrentY = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue - 0.02 * ScaleYY
            End If
            ' The horizontal stroke starts 5 percent of the spread left of the marker and is 10
            ' percent of the spread long, so it is centred under the marker, just below the
            ' surface.
            Pic1.Line(True, 0, 0, True, 0.1 * InlISpread(0), 0, RGB(49, 106, 197), False, False)
        End If

        ' The units note is chosen by UnitConvertersManager.IsSI and printed at the window's top
        ' left, inset by half a letter width.
        Message = IIf(UnitConvertersManager.IsSI, My.Resources.MainMenu_All_dimensions_in_meters, My.Resources.MainMenu_All_dimensions_in_feet)
        Pic1.DrawWidth = 1
        Pic1.ForeColor = QBColor(0)
        Pic1.CurrentX = Pic1.ScaleLeft + 0.5 * Pic1.TextWidth("A")
        Pic1.CurrentY = Pic1.ScaleTop
        Pic1.Print(Message)
        Pic1.FillColor = RGB(255, 0, 0)
        Pic1.FillStyle = 0
        ' SR sets the radius of every red dimension dot to 0.8 percent of ScaleXX.
        SR = 0.008 * ScaleXX
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted, ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Grate, ExpressEnums.EnumInlType.ExpressApp_Combination
                ' Curb-side dimensions sit 0.5 * Bh below the gutter line, with extension lines
                ' from 0.1 to 0.75 * Bh below it. With Width 2.5 the dimension line overhangs each
                ' end by 0.5.
                If INGW(Sc).EngValue >= 0 Then
                    Pic1.Line(Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.1 * Bh, Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.75 * Bh, RGB(255, 0, 0), , 0)
                    Pic1.Line(Width + INGW(Sc).EngValue, Bh + INGW(Sc).EngValue * Xb + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.1 * Bh, Width + INGW(Sc).EngValue, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.75 * Bh, RGB(255, 0, 0), , 0)
                    ' The spread extension and a longer dimension line appear only when a result
                    ' exists and the spread is at least the gutter width. Otherwise the line spans
                    ' the gutter alone.
                    If InCurrentCalc(Sc) And InlISpread(0) >= INGW(Sc).EngValue Then
                        Pic1.Line(Width + InlISpread(0), Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue - 0.1 * Bh, Width + InlISpread(0), Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.75 * Bh, RGB(255, 0, 0), , 0)
                        Pic1.Line(Width - 0.2 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, Width + InlISpread(0) + 0.2 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, RGB(255, 0, 0), , 0)

                    Else
                        Pic1.Line(Width - 0.2 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, Width + INGW(Sc).EngValue + 0.2 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, RGB(255, 0, 0), , 0)
                    End If

                    Pic1.FillColor = RGB(255, 0, 0)
                    Pic1.FillStyle = 0

                    Pic1.Circle(Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, SR, RGB(255, 0, 0))
                    Pic1.Circle(Width + INGW(Sc).EngValue, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, SR, RGB(255, 0, 0))
                    If InCurrentCalc(Sc) And InlISpread(0) >= INGW(Sc).EngValue Then
                        Pic1.Circle(Width + InlISpread(0), Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh, SR, RGB(255, 0, 0))
                    End If

                    ' The gutter width label prints INGW(Sc).Value with one or two decimals, for
                    ' example 1.5 or 1.25, centred over the gutter.
                    If INGW(Sc).EngValue > 0 Then
                        LabelX = Width + 0.5 * INGW(Sc).EngValue
                        TextW = VB6.Format(INGW(Sc).Value, "0.0#")
                        Pic1.CurrentX = LabelX - Pic1.TextWidth(TextW) * 0.5
                        Pic1.CurrentY = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh - 1.1 * Pic1.TextHeight(TextW)
                        Pic1.Print(TextW)
                    End If
                End If
                ' The second label is centred between the gutter edge and the spread edge. It
                ' shows their difference multiplied by LengthFt2M.Factor, for example 6 times the
                ' factor for a spread of 8 with INGW 2.
                If InCurrentCalc(Sc) And InlISpread(0) >= INGW(Sc).EngValue Then
                    LabelX = Width + InlISpread(0) - 0.5 * (InlISpread(0) - INGW(Sc).EngValue)
                    TextW = VB6.Format((InlISpread(0) - INGW(Sc).EngValue) * LengthFt2M.Factor, "0.0#")
                    Pic1.CurrentX = LabelX - Pic1.TextWidth(TextW) * 0.5
                    Pic1.CurrentY = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.5 * Bh - 1.1 * Pic1.TextHeight(TextW)
                    Pic1.Print(TextW)
                End If


                ' With a result, a depth dimension stands left of the curb at 0.7 * Width. It has
                ' ticks from 0.9 to 0.6 * Width at the gutter line and the surface, and a label
                ' right-aligned at 0.6 * Width halfway up.
                If InCurrentCalc(Sc) Then
                    Pic1.Line(Width - 0.1 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb), Width - 0.4 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb), RGB(255, 0, 0), , 0)
                    Pic1.Line(Width - 0.1 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue, Width - 0.4 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue, RGB(255, 0, 0), , 0)
                    Pic1.Line(Width - 0.3 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.2 * Bh, Width - 0.3 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + 0.2 * Bh + InlIDepth(0).EngValue, RGB(255, 0, 0), , 0)
                    Pic1.Circle(Width - 0.3 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + InlIDepth(0).EngValue, SR, RGB(255, 0, 0))
                    Pic1.Circle(Width - 0.3 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb), SR, RGB(255, 0, 0))

                    Pic1.FillColor = RGB(0, 0, 0)
                    LabelX = Width - 0.4 * Width
                    TextW = VB6.Format(InlIDepth(0).Value, "0.0#")
                    Pic1.CurrentX = LabelX - Pic1.TextWidth(TextW)
                    Pic1.CurrentY = Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) + 0.5 * InlIDepth(0).EngValue - 0.5 * Pic1.TextHeight(TextW)
                    Pic1.Print(TextW)
                ElseIf InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Grate And InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Slotted Then
                    Pic1.Line(Width - 0.1 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb), Width - 0.4 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb), RGB(255, 0, 0), , 0)
                    Pic1.Line(Width - 0.1 * Width, Bh + Ht - HtCurb, Width - 0.4 * Width, Bh + Ht - HtCurb, RGB(255, 0, 0), , 0)
                    Pic1.Line(Width - 0.3 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb) - 0.2 * Bh, Width - 0.3 * Width, Bh + Ht - HtCurb + 0.2 * Bh, RGB(255, 0, 0), , 0)
                    Pic1.Circle(Width - 0.3 * Width, Bh + Ht - HtCurb, SR, RGB(255, 0, 0))
                    Pic1.Circle(Width - 0.3 * Width, Bh + INGW(Sc).EngValue * (INSW(Sc) - Xb), SR, RGB(255, 0, 0))

                    Pic1.FillColor = RGB(0, 0, 0)
                    LabelX = Width - 0.4 * Width
                    TextW = VB6.Format((AbsGutter + INTH(Sc).EngValue / InchPerFt) * LengthFt2M.Factor, "0.0#")
                    Pic1.CurrentX = LabelX - Pic1.TextWidth(TextW)
                    Pic1.CurrentY = Bh + 0.5 * (Ht - HtCurb)
                    Pic1.Print(TextW)

                End If
                ' In the flat section the slope label sits at the midpoint of the pavement run,
                ' just above its sloped line.
                If ThreeDBut.Checked Then
                    TextW = My.Resources.MainMenu_Sx
                    Pic1.CurrentX = Width + INGW(Sc).EngValue + ScaleXX * XRed * 0.5
                    Pic1.CurrentY = Bh + INGW(Sc).EngValue * INSW(Sc) + ScaleXX * XRed * INSX(Sc) * 0.5 + 0.25 * Pic1.TextHeight(TextW)
                    Pic1.Print(TextW)
                End If

            ' Drop-type dimensions lie along y = 0.04 * ScaleYY. With a result, a line spanning
            ' 1.1 times ISpreadWidth is centred on the inlet, with 5 percent overhang on each
            ' side.
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                Pic1.FillColor = RGB(255, 0, 0)
                Pic1.FillStyle = 0
                If InCurrentCalc(Sc) Then
                    Pic1.PSet(0.5 * ScaleXX - 0.55 * ISpreadWidth, 0.04 * ScaleYY)
                    Pic1.Line(True, 0, 0, True, ISpreadWidth * 1.1, 0, RGB(255, 0, 0), False, False)
                    Pic1.Line(0.5 * ScaleXX - 0.5 * ISpreadWidth, 0, 0.5 * ScaleXX - 0.5 * ISpreadWidth, (Bh + 0.8 * InlIDepth(0).EngValue), RGB(255, 0, 0), , 0)

                    Pic1.Circle(0.5 * ScaleXX - 0.5 * ISpreadWidth, 0.04 * ScaleYY, SR, RGB(255, 0, 0))
                    ' Each side label is placed halfway across the width depth / INSX beside the
                    ' opening and shows half of ISpreadWidth minus half the opening. For Drop_Curb
                    ' that equals the spread, for example 3 times LengthFt2M.Factor.
                    LabelX = 0.5 * ScaleXX - 0.5 * IGutterWidth - 0.5 * InlIDepth(0).EngValue / INSX(Sc)
                    TextW = VB6.Format((ISpreadWidth * 0.5 - 0.5 * IGutterWidth) * LengthFt2M.Factor, "0.00")

                    Pic1.CurrentX = LabelX - 0.5 * Pic1.TextWidth(TextW)
                    Pic1.CurrentY = -0.5 * Pic1.TextHeight(TextW)
                    Pic1.Print(TextW)
                End If

                ' Opening edges always get extension lines up to 0.9 * Bh and dots. The opening
                ' width is printed with exactly two decimals at the centre.
                Pic1.Line(0.5 * ScaleXX - 0.5 * IGutterWidth, 0, 0.5 * ScaleXX - 0.5 * IGutterWidth, (0.9 * Bh), RGB(255, 0, 0), , 0)
                Pic1.Circle(0.5 * ScaleXX - 0.5 * IGutterWidth, 0.04 * ScaleYY, SR, RGB(255, 0, 0))

                LabelX = 0.5 * ScaleXX
                TextW = VB6.Format(IGutterWidth * LengthFt2M.Factor, "0.00")
                Pic1.CurrentX = LabelX - 0.5 * Pic1.TextWidth(TextW)
                Pic1.CurrentY = -0.5 * Pic1.TextHeight(TextW)
                Pic1.Print(TextW)

                Pic1.Line(0.5 * ScaleXX + 0.5 * IGutterWidth, 0, 0.5 * ScaleXX + 0.5 * IGutterWidth, (0.9 * Bh), RGB(255, 0, 0), , 0)
                Pic1.Circle(0.5 * ScaleXX + 0.5 * IGutterWidth, 0.04 * ScaleYY, SR, RGB(255, 0, 0))
                If InCurrentCalc(Sc) Then
                    Pic1.Line(0.5 * ScaleXX + 0.5 * ISpreadWidth, 0, 0.5 * ScaleXX + 0.5 * ISpreadWidth, (Bh + 0.8 * InlIDepth(0).EngValue), RGB(255, 0, 0), , 0)
                    Pic1.Circle(0.5 * ScaleXX + 0.5 * ISpreadWidth, 0.04 * ScaleYY, SR, RGB(255, 0, 0))

                    LabelX = 0.5 * ScaleXX + 0.5 * IGutterWidth + 0.5 * InlIDepth(0).EngValue / INSX(Sc)
                    TextW = VB6.Format((ISpreadWidth * 0.5 - 0.5 * IGutterWidth) * LengthFt2M.Factor, "0.00")
                    Pic1.CurrentX = LabelX - 0.5 * Pic1.TextWidth(TextW)
                    Pic1.CurrentY = -0.5 * Pic1.TextHeight(TextW)
                    Pic1.Print(TextW)
                End If
                ' The drop depth dimension stands left of the spread at 0.6 * ISpreadWidth beyond
                ' the opening edge, with its label right-aligned slightly further out at mid
                ' depth.
                If InCurrentCalc(Sc) Then

                    Pic1.FillColor = RGB(255, 0, 0)
                    Pic1.FillStyle = 0

                    Pic1.Line(Width + Width - 0.75 * IGutterWidth, Bh, 0.5 * ScaleXX - 0.5 * IGutterWidth - 0.6 * ISpreadWidth - 0.025 * ScaleXX, Bh, RGB(255, 0, 0), , 0)
                    Pic1.Line(0.5 * ScaleXX - 0.6 * ISpreadWidth, Bh + InlIDepth(0).EngValue, 0.5 * ScaleXX - 0.5 * IGutterWidth - 0.6 * ISpreadWidth - 0.025 * ScaleXX, Bh + InlIDepth(0).EngValue, RGB(255, 0, 0), , 0)
                    Pic1.Line(0.5 * ScaleXX - 0.5 * IGutterWidth - 0.6 * ISpreadWidth, Bh - 0.2 * Bh, 0.5 * ScaleXX - 0.5 * IGutterWidth - 0.6 * ISpreadWidth, Bh + 0.2 * Bh + InlIDepth(0).EngValue, RGB(255, 0, 0), , 0)
                    Pic1.Circle(0.5 * ScaleXX - 0.5 * IGutterWidth - 0.6 * ISpreadWidth, Bh + InlIDepth(0).EngValue, SR, RGB(255, 0, 0))
                    Pic1.Circle(0.5 * ScaleXX - 0.5 * IGutterWidth - 0.6 * ISpreadWidth, Bh, SR, RGB(255, 0, 0))

                    Pic1.FillColor = RGB(0, 0, 0)
                    LabelX = 0.5 * ScaleXX - 0.5 * IGutterWidth - 0.64 * ISpreadWidth
                    TextW = VB6.Format(InlIDepth(0).Value, "0.0#")
                    Pic1.CurrentX = LabelX - Pic1.TextWidth(TextW)
                    Pic1.CurrentY = (Bh + 0.5 * InlIDepth(0).EngValue) - 0.5 * Pic1.TextHeight(TextW)
                    Pic1.Print(TextW)

                End If


        End Select

        ' This closes the drawing session opened by CreateHydroScreenGraphics; only the full
        ' drawing path reaches it.
        Pic1.EndDraw()
        On Error GoTo 0
        Exit Sub
' L1 is entered only from an error in InPCurvePlot. It shows a critical message, restores the
' default cursor and clears the handler before the method ends.
L1:
        Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_plot__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Plotting_Error)
        Cursor = Cursors.Default
        On Error GoTo 0
    End Sub
End Class
