' Draws a channel cross-section in Pic1. PlotChannel first hides every Pic2 picture, then takes
' one of three paths. When results are not current or DiagBut is checked, it centres a single
' stock picture and stops. When PCBut is checked, it hands off to ChPCurvePlot. Otherwise it sets
' the plot extents from the channel type and lets SetScreen set the scale, which must happen
' before any drawing. It then scans the station/elevation pairs in StaEl to find where the water
' surface meets the section, fills and marks the wetted area, and traces the section outline on
' top.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Rebuilds the whole picture on every call, so it can be called again after any input or
    ''' option change.
    ''' </summary>
    Public Sub PlotChannel()

        Dim I As Short
        Dim I2 As Short
        Dim SXa, DIA, SXAproj, Arr, SDEN As Single
        Dim BegDist, EndDist, FUDGE, SideSlopeI As Single
        Dim Flow, Y2 As Single
        Dim RP, BegElev, EndElev, NewDepth, ADJMustUseLastPts, EleDiff As Single
        Dim F2, F1 As Boolean
        Dim TANi, COS1, COS2, EndArea, T As Single
        ' DrawInds receives the result of FloodFill and is tested through HHVal after the water
        ' loop; it keeps its initial value when no fill ran.
        Dim DrawInds As Object
        Dim ChSign As Single
        Dim DrawVeryLast, DrawVeryLast2, ConnChan2 As Boolean
        Dim Xa, SideSlope As Single
        Dim Pd As Single
        Dim Ang As Single
        Dim ANGLE1, ANGLE2, Zt, RANGE, Radius, Yt, zz, zzz As Single
        Dim TMP2(60) As String
        Dim TMP As Single
        Dim TMP3 As String = ""

        Dim XP, YP, XTmp, YTmp, ChL As Single
        Dim SideDeepest As Single

        ' Hiding every stock picture first means at most one of them is visible when the method
        ' returns.
        For I = 0 To PicIndex
            Pic2(I).Visible = False
        Next

        ' Placeholder path: the buttons that act on a real plot are disabled, and the section-type
        ' picture is shown instead.
        If ChCurrentCalc(Sc) = False Or DiagBut.Checked = True Then
            SCROLLX.Visible = ImZoomed
            SCROLLY.Visible = ImZoomed
            ScrollPanel.Visible = ImZoomed
            ZOOMOUTBUT.Enabled = False
            ZOOMBUT.Enabled = False
            REDRAW.Enabled = False
            EGLBUT.Enabled = False
            OutlineBut.Enabled = False
            Pic1.Width = Panel.Width
            Pic1.Height = VB6.TwipsToPixelsY(Pic1Ht)
            Pic1.Cls()
            ' Scale with no arguments puts Pic1 back on its default coordinate system, so the
            ' centring below works in plain sizes, not user units.
            Pic1.Scale()
            If PCBut.Checked Then
                PictureIndex = 8
            Else
                Select Case ChType(Sc)
                    Case ExpressEnums.EnumChType.ExpressApp_Rectangular
                        PictureIndex = 2
                    Case ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                        PictureIndex = 3
                    Case ExpressEnums.EnumChType.ExpressApp_Triangular
                        PictureIndex = 4
                    Case ExpressEnums.EnumChType.ExpressApp_Circular
                        PictureIndex = 6
                    Case ExpressEnums.EnumChType.ExpressApp_Gutter
                        PictureIndex = 5
                    Case ExpressEnums.EnumChType.ExpressApp_User_defined
                        PictureIndex = 7
                End Select
            End If

            ' Centres the picture in twips using half the size difference; for example, 6000 twips
            ' of panel and a 2000-twip picture give a left edge of 2000 twips.
            Pic2(PictureIndex).Left = VB6.TwipsToPixelsX((VB6.PixelsToTwipsX(Pic1.Width) - VB6.PixelsToTwipsX(Pic2(PictureIndex).Width)) * 0.5)
            Pic2(PictureIndex).Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Pic1.Height) - VB6.PixelsToTwipsY(Pic2(PictureIndex).Height)) * 0.5)

            Pic2(PictureIndex).Visible = True
            Exit Sub
        End If

        Pic1.Cls()
        REDRAW.Enabled = True
        ZOOMOUTBUT.Enabled = True
        ZOOMBUT.Enabled = True
        EGLBUT.Enabled = True
        OutlineBut.Enabled = True
        ' The handler covers the curve plot and the section plot alike.
        On Error GoTo ErrHandler
        If PCBut.Checked Then
            Call ChPCurvePlot()
            ' The energy-line and fill options do not apply to the curve plot, so their buttons
            ' stay off.
            EGLBUT.Enabled = False
            OutlineBut.Enabled = False
        Else
            ' These form-level plot values are zeroed so nothing from the previous plot carries
            ' into this one.
            InterYScale = 0 : PADX = 0 : YScaleTicks = 0
            PlotBottom = 0 : DATUM = 0 : HT = 0 : IncV = 0 : SideSlopeD = 0 : SideSlopeU = 0 : LIMIT = 0
            XMINV = 0
            Pic1.CreateHydroScreenGraphics()

            Pic1.Cls()


            ' The max and min start inverted, so any real value replaces them.
            YMAXV = -10000
            YMINV = 10000

            Select Case ChType(Sc)

                ' A circular section gets a box one diameter wide and one diameter high above the
                ' invert.
                Case ExpressEnums.EnumChType.ExpressApp_Circular
                    YMINV = ChInvEl(Sc).EngValue
                    YMAXV = YMINV + DepthDia(Sc).EngValue
                    XMINV = 0
                    XMAXV = DepthDia(Sc).EngValue
                ' EndDist is Sw times the gutter width, and FUDGE is what remains of CurbHeight
                ' above it. If anything remains, the width grows by FUDGE / Sx. Example: width 2,
                ' Sw 0.08, curb 0.5 gives EndDist 0.16 and FUDGE 0.34; with Sx 0.02 that adds 17,
                ' so XMAXV is 19.
                Case ExpressEnums.EnumChType.ExpressApp_Gutter
                    YMINV = ChInvEl(Sc).EngValue
                    YMAXV = YMINV + 0.5
                    XMINV = 0
                    DIA = GutterWidth(Sc).EngValue
                    EndDist = Sw(Sc) * DIA
                    FUDGE = CurbHeight - EndDist
                    If FUDGE < 0 Then
                        FUDGE = 0
                        XMAXV = DIA
                    Else
                        DIA = FUDGE / Sx(Sc)
                        XMAXV = GutterWidth(Sc).EngValue + DIA
                    End If
                ' Only slots with a positive elevation widen the horizontal range. If no slot
                ' qualifies, XMINV stays 10000000 and XMAXV stays 0.
                Case Else
                    YMINV = ChInvEl(Sc).EngValue
                    YMAXV = YMINV + DepthDia(Sc).EngValue

                    XMAXV = 0
                    XMINV = 10000000


                    For I2 = 1 To 50
                        '19404 Check to see if we have at least one side 
                        '(the center one) for a culvert / pipe with an invert elev.
                        If StaEl(I2, 1, Sc).EngValue > 0 Then
                            If StaEl(I2, 0, Sc).EngValue > XMAXV Then XMAXV = StaEl(I2, 0, Sc).EngValue
                            If StaEl(I2, 0, Sc).EngValue < XMINV Then XMINV = StaEl(I2, 0, Sc).EngValue
                        End If
                    Next I2
            End Select

            ' Rounds the top up to a whole number. For positive values this is always the next
            ' integer, e.g. 12.3 and 12.0 both become 13. For a negative value such as -2.3, the
            ' test is true and Fix gives -2.
            If Fix(YMAXV + 1) - YMAXV > 1 Then
                YMAXV = Fix(YMAXV)
            Else
                YMAXV = Fix(YMAXV + 1)
            End If
            ' DATUM keeps the exact invert before YMINV is truncated for the axis.
            DATUM = YMINV
            YMINV = Fix(YMINV)
            HT = YMAXV

            ' SetScreen has to run after the extents and HT are set, because every drawing call
            ' below uses the user scale it leaves.
            SetScreen()

            H = 0 : K = 0
            ' Y2 is the water-surface elevation: the flow depth added to the invert.
            Y2 = ChDepth(0).EngValue + ChInvEl(Sc).EngValue
            ' Walks the slots in order. F1 marks where the surface enters the section on the left,
            ' and F2 marks where it leaves on the right; everything between them is drawn as the
            ' wetted outline.
            For I = 1 To 50
                Pic1.ForeColor = WaterFill

                ' A slot with both coordinates zero counts as empty and is skipped.
                If StaEl(I, 0, Sc).EngValue > 0 Or StaEl(I, 1, Sc).EngValue > 0 Then

                    If Y2 > StaEl(I, 1, Sc).EngValue And I > 1 Then

                        ' The section drops below the surface between the previous point and this
                        ' one. The entry is interpolated back from this point: with previous (10,
                        ' 105), current (12, 101) and Y2 103, zz = 2*2/4 = 1, so H = 11.
                        If Y2 <= StaEl(I - 1, 1, Sc).EngValue Then

                            zz = StaEl(I, 0, Sc).EngValue - StaEl(I - 1, 0, Sc).EngValue
                            zz = zz * (Y2 - StaEl(I, 1, Sc).EngValue)
                            zz = zz / Math.Abs(StaEl(I, 1, Sc).EngValue - StaEl(I - 1, 1, Sc).EngValue)


                            K = Y2
                            H = StaEl(I, 0, Sc).EngValue - zz


                            F1 = True
                        Else
                            ' Both points are under water, so the point itself continues the
                            ' outline.
                            K = StaEl(I, 1, Sc).EngValue
                            H = StaEl(I, 0, Sc).EngValue
                            If K = Y2 Then F1 = True
                        End If
                    ElseIf Y2 <= StaEl(I, 1, Sc).EngValue And I > 1 And Y2 > StaEl(I - 1, 1, Sc).EngValue Then
                        ' The section rises out of the water between the previous point and this
                        ' one. With previous (20, 101), current (22, 105) and Y2 103, zz = 2*2/4 =
                        ' 1, so H = 21.
                        If Y2 < StaEl(I, 1, Sc).EngValue Then

                            zz = StaEl(I, 0, Sc).EngValue - StaEl(I - 1, 0, Sc).EngValue
                            zz = zz * (Y2 - StaEl(I - 1, 1, Sc).EngValue)
                            zz = zz / (StaEl(I, 1, Sc).EngValue - StaEl(I - 1, 1, Sc).EngValue)
                            K = Y2
                            H = StaEl(I - 1, 0, Sc).EngValue + zz
                            F2 = True
                        Else
                            K = StaEl(I, 1, Sc).EngValue
                            H = StaEl(I, 0, Sc).EngValue
                            F2 = True
                        End If
                    ElseIf Y2 = StaEl(I, 1, Sc).EngValue Then
                        K = StaEl(I, 1, Sc).EngValue
                        H = StaEl(I, 0, Sc).EngValue
                        F1 = True
                    End If

                    Pic1.DrawWidth = 1

                    ' Nothing is drawn while H and K are both zero, which holds before the first
                    ' wet point and right after a region has been closed.
                    If H > 0 Or K > 0 Then

                        ' The pen is placed at the left crossing, RP keeps its x, and H and K are
                        ' moved to the station point itself so the next line reaches it.
                        If F1 = True Then

                            Pic1.PSet(H + SCX, K)
                            RP = H
                            K = StaEl(I, 1, Sc).EngValue
                            H = StaEl(I, 0, Sc).EngValue
                            F1 = False
                        End If

                        Pic1.Line(H + SCX, K, -1)

                        ' zzz keeps the right edge. A line back to RP along K (now Y2) closes the
                        ' polygon, which the flood fill needs.
                        If F2 = True Then
                            zzz = H
                            Pic1.DrawWidth = 1
                            Pic1.Line(RP + SCX, K, -1)

                            F2 = False
                            Pic1.FillColor = WaterFill
                            Pic1.FillStyle = 0
                            Pic1.DrawMode = 13
                            ' The seed point must fall inside the closed region. Gutter and
                            ' user-defined shapes seed a quarter of the way across at 90% depth;
                            ' the others seed at the midpoint at half depth.
                            Select Case ChType(Sc)
                                Case ExpressEnums.EnumChType.ExpressApp_Gutter, ExpressEnums.EnumChType.ExpressApp_User_defined
                                    H = CSng(SCX + RP + (H - RP) * 0.25)
                                    K = CSng((ChDepth(0).EngValue * 0.9) + ChInvEl(Sc).EngValue)
                                Case Else
                                    H = CSng(SCX + RP + (H - RP) * 0.5)
                                    K = CSng((ChDepth(0).EngValue * 0.5) + ChInvEl(Sc).EngValue)
                            End Select
                            If OutlineBut.Checked = True Then
                                ' ConvertToPixels is called right before FloodFill, which works on
                                ' the device context Pic1.hdc.
                                ConvertToPixels()
                                DrawInds = FloodFill(Pic1.hdc, H, K, WaterFill)
                            End If


                            Pic1.ForeColor = WaterColor
                            Pic1.DrawWidth = 2
                            ' The wider surface line is drawn after the fill so the fill does not
                            ' cover it.
                            Pic1.Line(RP + SCX, Y2, zzz + SCX, Y2, -1, False, False)

                            If EGLBUT.Checked = True Then
                                Pic1.ForeColor = QBColor(0)
                                Pic1.DrawWidth = 1
                                Pic1.DrawStyle = 1
                                ' The dashed line sits at the invert plus ChEGL(0). DrawStyle is
                                ' set back to solid afterwards so later lines are not dashed.
                                Pic1.Line(RP + SCX, ChInvEl(Sc).EngValue + ChEGL(0).EngValue, zzz + SCX, _
                                 ChInvEl(Sc).EngValue + ChEGL(0).EngValue, -1, False, False)
                                Pic1.DrawStyle = 0
                                Pic1.ForeColor = WaterColor
                            End If
                            ' TMP is the surface width in inches; the surface symbol is drawn only
                            ' when this exceeds 0.2 inch.
                            TMP = Pic1.ScaleX(zzz - RP, VB6Constants.vbUser, VB6Constants.vbInches)

                            If TMP > 0.2 Then

                                ' Either GoTo leaves the loop, so any slots after this one are not
                                ' scanned.
                                If (Y2 = DepthDia(Sc).EngValue + ChInvEl(Sc).EngValue) And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Then GoTo SKIPLETTER
                                If (DepthDia(Sc).EngValue < 1) And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Then GoTo SKIPLETTER

                                ' TMP is reused here as the fraction of the surface width where
                                ' the symbol is centred.
                                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    TMP = 0.4
                                Else : TMP = 0.5
                                End If
                                H = RP + SCX + (zzz - RP) * TMP '<-- .4 for gutters

                                ' The symbol tip sits 0.05 inch off the surface. From there a line
                                ' goes 0.1 inch diagonally, across 0.2 inch, and back to the tip,
                                ' forming a triangle.
                                K = Y2 - Pic1.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)


                                Pic1.DrawWidth = 1

                                Pic1.PSet(H, K)

                                Pic1.DrawWidth = 1
                                H = H - (Pic1.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser))
                                K = K - (Pic1.ScaleY(0.1, VB6Constants.vbInches, VB6Constants.vbUser))
                                Pic1.Line(H, K, -1)

                                H = H + 2 * (Pic1.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser))
                                Pic1.Line(H, K, -1)

                                H = RP + SCX + (zzz - RP) * TMP '<-- .4 for gutters
                                K = Y2 - Pic1.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
                                'draw pcr
                                Pic1.Line(H, K, -1)

                                'Letter EGL

                                If Math.Abs(Pic1.ScaleY(0.12, VB6Constants.vbInches, VB6Constants.vbUser)) < ChDepth(0).EngValue And ChType(Sc) <> ExpressEnums.EnumChType.ExpressApp_Gutter Then
                                    ' Runs only when 0.12 inch fits inside the flow depth and the
                                    ' section is not a gutter. A 0.3-inch tick is centred on the
                                    ' symbol, then a 0.2-inch tick.
                                    K = Y2 + Pic1.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
                                    H = H - (Pic1.ScaleX(0.15, VB6Constants.vbInches, VB6Constants.vbUser))
                                    Pic1.PSet(H, K)

                                    H = H + Pic1.ScaleX(0.3, VB6Constants.vbInches, VB6Constants.vbUser)
                                    Pic1.Line(H, K, -1)


                                    '**********************
                                    'Letter HGL
                                    K = Y2 + Pic1.ScaleY(0.1, VB6Constants.vbInches, VB6Constants.vbUser)

                                    ' Uses 0.5 directly; gutters never reach this line, so this
                                    ' matches TMP.
                                    H = RP + SCX + (zzz - RP) * 0.5
                                    H = H - (Pic1.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser))
                                    Pic1.PSet(H, K)
                                    H = H + Pic1.ScaleX(0.2, VB6Constants.vbInches, VB6Constants.vbUser)
                                    Pic1.Line(H, K, -1)
                                End If
                                H = 0 : K = 0
                            End If


                            ' Clearing H and K keeps the next slot from drawing until a new point
                            ' is found.
                            H = 0 : K = 0
                        End If
                    End If
                End If

            Next I
SKIPLETTER:

            ' For a circular pipe flowing exactly full with a zero HHVal result, the whole pipe is
            ' traced in WaterFill from the crown centre, through every slot, and back to the crown
            ' centre, then filled.
            If Y2 = DepthDia(Sc).EngValue + ChInvEl(Sc).EngValue And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular And HHVal(DrawInds) = 0 Then

                Pic1.ForeColor = WaterFill
                Pic1.PSet((SCX + (0.5 * DepthDia(Sc).EngValue)), DepthDia(Sc).EngValue + ChInvEl(Sc).EngValue)
                For I = 1 To 50
                    If StaEl(I, 0, Sc).EngValue > 0 Or StaEl(I, 1, Sc).EngValue > 0 Then
                        K = StaEl(I, 1, Sc).EngValue
                        H = StaEl(I, 0, Sc).EngValue + SCX
                        Pic1.Line(H, K, -1)

                    End If
                Next
                Pic1.Line((SCX + (0.5 * DepthDia(Sc).EngValue)), DepthDia(Sc).EngValue + ChInvEl(Sc).EngValue, -1)
                Pic1.FillColor = WaterFill
                Pic1.FillStyle = 0
                Pic1.DrawMode = 13
                H = CSng(SCX + RP + (H - RP) * 0.5)
                K = CSng((ChDepth(0).EngValue * 0.5) + ChInvEl(Sc).EngValue)

                If OutlineBut.Checked = True Then
                    ConvertToPixels()
                    DrawInds = FloodFill(Pic1.hdc, H, K, WaterFill)
                End If
            End If

            ' These are cleared before the outline pass, which draws over the water.
            RP = 0 : zzz = 0 : H = 0 : K = 0


            Select Case ChType(Sc)

                ' The pipe outline is closed by returning to the first slot.
                Case ExpressEnums.EnumChType.ExpressApp_Circular
                    Pic1.ForeColor = PipeOutline
                    Pic1.DrawWidth = 1
                    H = StaEl(1, 0, Sc).EngValue + SCX
                    K = StaEl(1, 1, Sc).EngValue

                    Pic1.PSet(H, K)
                    Pic1.DrawWidth = 2

                    For I = 1 To 50
                        H = StaEl(I, 0, Sc).EngValue
                        K = StaEl(I, 1, Sc).EngValue

                        If H > 0 Or K > 0 Then Pic1.Line(H + SCX, K, -1)

                    Next
                    H = StaEl(1, 0, Sc).EngValue + SCX
                    K = StaEl(1, 1, Sc).EngValue
                    Pic1.Line(H, K, -1)

                ' Other sections are drawn as an open profile with a thicker pen, in the gutter
                ' colour or the embankment colour.
                Case Else

                    If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                        Pic1.ForeColor = GutterColor
                    Else : Pic1.ForeColor = EmbankColor
                    End If
                    Pic1.DrawWidth = 1
                    H = StaEl(1, 0, Sc).EngValue
                    K = StaEl(1, 1, Sc).EngValue
                    Pic1.PSet(H, K)

                    Pic1.DrawWidth = 3

                    For I = 1 To 50
                        H = StaEl(I, 0, Sc).EngValue
                        K = StaEl(I, 1, Sc).EngValue

                        If H > 0 Or K > 0 Then Pic1.Line(H + SCX, K, -1)

                    Next
                    ' The last segment is horizontal, running from the pen's current position to
                    ' CurrentX plus SCX.
                    Pic1.Line((Pic1.CurrentX + (SCX)), Pic1.CurrentY, -1)

            End Select

            ' EndDraw finishes the drawing begun by CreateHydroScreenGraphics.
            Pic1.EndDraw()

        End If
        On Error GoTo 0
        Exit Sub

' Any runtime error while plotting shows one message, resets the cursor, and returns with the
' picture as far as it got.
ErrHandler:
        Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_plot__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Plotting_Error)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error GoTo 0
        Exit Sub
    End Sub

End Class
