' Draws the culvert picture for the current section Sc on Pic1. When there is no current
' calculation, or the diagram button is checked, it only centres one of the prepared Pic2
' pictures. Otherwise it draws a profile or hands off to PCurvePlot. The profile is drawn in
' engineering units: SetScreen is called after the bounds are worked out, then outlines are drawn.
' FloodFill seeds are placed inside those closed outlines, and ConvertToPixels runs before each
' seed so H and K become the integer point FloodFill takes on Pic1.hDC. The H and K fields carry
' each point from one drawing call to the next, and the final outlines are drawn last, over the
' fills.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Private Sub PlotCulv()
        Dim i As Short
        Dim DummyGauge As Object
        Dim ZZ As Single
        Dim SSS As Single
        Dim VVH As Single
        ' Holds the x position of the start and end of a hydraulic jump along the barrel.
        Dim LocStrip As Object
        Dim X1 As Single
        ZOOMOUTBUT.Enabled = ZoomOn
        ' All Pic2 pictures from 0 to PicIndex are hidden, so at most the one chosen below is
        ' shown.
        For i = 0 To PicIndex
            Pic2(i).Visible = False
        Next i

        ' The diagram view is used when the section has no current result or the user asked for
        ' it. The profile path after this block is never reached in that case.
        If CurrentCalc(Sc) = False Or DiagBut.Checked = True Then

            ' DIAGRAM VIEW
            SCROLLX.Visible = ImZoomed
            SCROLLY.Visible = ImZoomed
            ScrollPanel.Visible = ImZoomed

            ' The zoom, redraw, energy-line and outline controls only affect the profile, so they
            ' are disabled here.
            ZOOMOUTBUT.Enabled = False
            ZOOMBUT.Enabled = False
            REDRAW.Enabled = False
            EGLBUT.Enabled = False
            OutlineBut.Enabled = False

            Pic1.Width = Panel.Width
            ' Pic1Ht is in twips and is converted to pixels for the control height.
            Pic1.Height = VB6.Support.TwipsToPixelsY(Pic1Ht)
            Pic1.Cls()
            Pic1.Scale()

            ' Index 1 is the picture used with PCBut and index 0 the other one.
            If PCBut.Checked Then
                PictureIndex = 1
            Else
                PictureIndex = 0
            End If
            ' The picture is centred as (container − picture) / 2, worked in twips. Example: Pic1
            ' is 600 px wide and Pic2 is 400 px wide, so the picture sits 100 px from the left.
            Pic2(PictureIndex).Left = VB6.Support.TwipsToPixelsX((VB6.Support.PixelsToTwipsX(Pic1.Width) - VB6.Support.PixelsToTwipsX(Pic2(PictureIndex).Width)) * 0.5)
            Pic2(PictureIndex).Top = VB6.Support.TwipsToPixelsY((VB6.Support.PixelsToTwipsY(Pic1.Height) - VB6.Support.PixelsToTwipsY(Pic2(PictureIndex).Height)) * 0.5)
            Pic2(PictureIndex).Visible = True
            Exit Sub
        End If
        'PROFILE VIEW

        Pic1.Cls()
        REDRAW.Enabled = True 'enable items
        ZOOMOUTBUT.Enabled = True
        ZOOMBUT.Enabled = True
        EGLBUT.Enabled = True
        OutlineBut.Enabled = True

        ' From here on, any runtime error jumps to DrwErr, which shows a message and leaves the
        ' routine.
        On Error GoTo DrwErr
        ' The PCBut view delegates to PCurvePlot. The energy line and outline buttons are then
        ' disabled again because they have no effect there.
        If PCBut.Checked Then
            PCurvePlot()
            EGLBUT.Enabled = False
            OutlineBut.Enabled = False
            Exit Sub
        End If
        ' These shared scaling fields are zeroed before the new bounds for this section are
        ' computed.
        InterYScale = 0 'distance between labeled Y Scale values. Multiple of 10.
        PADX = 0
        YScaleTicks = 0
        PlotBottom = 0
        DATUM = 0
        HT = 0
        IncV = 0
        SideSlopeD = 0 'embankment
        SideSlopeU = 0 'embankment
        LIMIT = 0
        XMINV = 0
        Pic1.CreateHydroScreenGraphics()
        Pic1.Cls()
        If Sc = 0 Then Sc = 1
        ' Side slopes exist only when RLC is positive and wider than the top width. Each slope is
        ' the rise from the crown to TOPELEV divided by half the difference. Example: TOPELEV 110,
        ' INVD 100 and PRISE 4 give a rise of 6. RLC 40 and TOPWIDTH 28 give a run of 6, so
        ' SideSlopeD is 1.0.
        If (RLC(Sc).EngValue > 0 And RLC(Sc).EngValue > TOPWIDTH(Sc).EngValue) Then
            'TRAPEZOIDAL CHANNEL OR CULVERT
            SideSlopeD = TOPELEV(Sc).EngValue - INVD(Sc).EngValue - PRISE(Sc).EngValue
            SideSlopeD = SideSlopeD / ((RLC(Sc).EngValue - TOPWIDTH(Sc).EngValue) * 0.5)
            SideSlopeU = TOPELEV(Sc).EngValue - INVU(Sc).EngValue - PRISE(Sc).EngValue
            SideSlopeU = SideSlopeU / ((RLC(Sc).EngValue - TOPWIDTH(Sc).EngValue) * 0.5)
        Else
            ' PIPE OR BOX
            SideSlopeD = 0
            SideSlopeU = 0
        End If

        ' The extreme starting values make the first comparison take the real elevation.
        YMAXV = -10000.0#
        YMINV = 10000.0#
        If TOPELEV(Sc).EngValue > YMAXV Then YMAXV = TOPELEV(Sc).EngValue

        If INVD(Sc).EngValue + PRISE(Sc).EngValue > YMAXV Then YMAXV = INVD(Sc).EngValue + PRISE(Sc).EngValue

        If INVU(Sc).EngValue + PRISE(Sc).EngValue > YMAXV Then YMAXV = INVU(Sc).EngValue + PRISE(Sc).EngValue

        If HGDN(Sc).EngValue > YMAXV Then YMAXV = HGDN(Sc).EngValue

        If HGJ(Sc).EngValue > YMAXV Then YMAXV = HGJ(Sc).EngValue

        ' Fix truncates, so adding 1 first leaves headroom above the highest value. Example: 112.3
        ' becomes 113.
        YMAXV = Fix(YMAXV + 1.0!)
        If INVD(Sc).EngValue < YMINV Then YMINV = INVD(Sc).EngValue

        If INVU(Sc).EngValue < YMINV Then YMINV = INVU(Sc).EngValue

        ' DATUM keeps the exact lowest invert, while YMINV is truncated for the axis. Example:
        ' 98.6 gives DATUM 98.6 and YMINV 98.
        DATUM = YMINV
        YMINV = Fix(YMINV)
        HT = YMAXV
        ' The horizontal extent is the larger of RLC and TOPWIDTH, with a floor of 10 units.
        XMAXV = RLC(Sc).EngValue
        If TOPWIDTH(Sc).EngValue > RLC(Sc).EngValue Then XMAXV = TOPWIDTH(Sc).EngValue
        If XMAXV < 10.0# Then XMAXV = 10.0#
        SetScreen()
        PipeLen = RLC(Sc).EngValue
        ' With no barrel length there is nothing to draw, so the drawing is closed and the surface
        ' stays cleared.
        If PipeLen <= 0.0# Then
            Pic1.EndDraw()
            Exit Sub
        End If
        ' The INVD end of the barrel sits at MHCenter, two SCX units in from the left. The INVU
        ' end sits at MHCenter + PipeLen.
        MHCenter = 2.0# * SCX
        ' With outlines off, all the concrete, water and embankment fills are skipped, and only
        ' the final outlines and lines after label 500 are drawn.
        If OutlineBut.Checked = False Then GoTo 500

        Pic1.ForeColor = Concrete
        ' A mitered end is drawn as a sloped face: from the crown out one SCX along the invert
        ' slope and back to the invert. Any other end is a vertical wall PRISE high.
        If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then
            H = MHCenter
            K = INVD(Sc).EngValue + PRISE(Sc).EngValue
            Pic1.DrawWidth = 1
            ' PSet at width 1 only places the current point. Each single-point Line call then
            ' draws from the last point reached.
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            H = MHCenter - SCX
            K = INVD(Sc).EngValue - SLINV(Sc) * SCX
            Pic1.Line(H, K)
            H = MHCenter
            K = INVD(Sc).EngValue
            Pic1.Line(H, K)
        Else
            H = MHCenter
            K = INVD(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            Pic1.Line(H, K + PRISE(Sc).EngValue)
        End If


        '***create area filled with concrete ***
        Pic1.DrawWidth = 2
        Pic1.FillStyle = 0
        ' These are the barrel bottom and top, from the INVD end to the INVU end, with the top
        ' offset by PRISE.
        Pic1.Line(MHCenter, INVD(Sc).EngValue, MHCenter + PipeLen, INVU(Sc).EngValue, , False)
        Pic1.Line(MHCenter, INVD(Sc).EngValue + PRISE(Sc).EngValue, MHCenter + PipeLen, INVU(Sc).EngValue + PRISE(Sc).EngValue, , False)
        If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then
            H = MHCenter + PipeLen
            K = INVU(Sc).EngValue + PRISE(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            H = H + SCX
            K = INVU(Sc).EngValue + SLINV(Sc) * SCX
            Pic1.Line(H, K)
            H = H - SCX
            K = INVU(Sc).EngValue
            Pic1.Line(H, K)
        Else
            H = MHCenter + PipeLen
            K = INVU(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            Pic1.Line(H, K + PRISE(Sc).EngValue)
        End If
        ' Three seeds fill the barrel: half an SCX inside each end, and at mid length. The mid
        ' seed is half the rise up from the sloped invert. Example: INVD 100, SLINV 0.01, PipeLen
        ' 40 and PRISE 4 give K = 100 + 0.2 + 2 = 102.2.
        Pic1.FillColor = Concrete
        Pic1.FillStyle = 0
        Pic1.DrawMode = VB6.RasterOpConstants.vbCopyPen
        H = MHCenter + SCX * 0.5
        K = INVD(Sc).EngValue + 0.5 * PRISE(Sc).EngValue
        ConvertToPixels()
        DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), Concrete)

        H = MHCenter + PipeLen * 0.5
        K = INVD(Sc).EngValue + PipeLen * SLINV(Sc) * 0.5 + 0.5 * PRISE(Sc).EngValue
        ConvertToPixels()
        DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), Concrete)

        H = MHCenter + PipeLen - SCX * 0.5
        ' The seed is stepped back half an SCX along the slope so it stays inside the barrel near
        ' the INVU end.
        K = INVU(Sc).EngValue + 0.5 * PRISE(Sc).EngValue - SCX * 0.5 * SLINV(Sc)
        ConvertToPixels()
        DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), Concrete)

        ' Water fills are drawn only when there is no HGL error.
        If ErrorHGL = False Then
            '***create area filled with water***
            Pic1.ForeColor = WaterFill
            ' This outlines the pool outside the INVD end, starting one SCX left of MHCenter at
            ' the HGDN level.
            H = MHCenter - SCX
            K = HGDN(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            ' Above the crown, the water line meets the embankment slope at MHCenter + (HGDN −
            ' crown) / SideSlopeD. With no slope it ends at MHCenter. Example: HGDN 106, crown 104
            ' and slope 1 give MHCenter + 2.
            If (HGDN(Sc).EngValue > INVD(Sc).EngValue + PRISE(Sc).EngValue) Then

                If SideSlopeD <> 0 Then
                    H = MHCenter + (HGDN(Sc).EngValue - (INVD(Sc).EngValue + PRISE(Sc).EngValue)) / SideSlopeD
                Else
                    H = MHCenter
                End If

                Pic1.Line(H, K)
                K = INVD(Sc).EngValue + PRISE(Sc).EngValue
                H = MHCenter
                Pic1.Line(H, K)
            Else
                H = MHCenter
                Pic1.Line(H, K)
            End If
            ' The outline is closed down the end face to the invert, out one SCX along the invert
            ' slope, and back up to HGDN.
            K = INVD(Sc).EngValue
            Pic1.Line(H, K)
            H = MHCenter - SCX
            K = K - SLINV(Sc) * SCX
            Pic1.Line(H, K)
            K = HGDN(Sc).EngValue
            Pic1.Line(H, K)
            Pic1.FillColor = WaterFill
            Pic1.FillStyle = 0
            Pic1.DrawMode = VB6.RasterOpConstants.vbCopyPen
            ' The seed sits halfway between HGDN and INVD. Example: HGDN 103 and INVD 100 give K =
            ' 101.5.
            H = MHCenter - SCX * 0.5
            K = K - (HGDN(Sc).EngValue - INVD(Sc).EngValue) * 0.5
            ConvertToPixels()
            DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), WaterFill)
            H = MHCenter
            'MHCenter is the center of the culvert/storm sewer/mh
            ' the above line starts at that point and works its way down,
            ' so the waterline has to be below the invert, because if the waterline isn't
            ' the line will be drawn down from the waterline. AND because the waterline
            ' may be as close as a few hundredths of a foot to the drop manhole wall,
            ' the waterline that is drawn is obscured by the manhole wall. so the waterline is obscured by the wall drawn after it.
            If HGDN(Sc).EngValue > INVD(Sc).EngValue + PRISE(Sc).EngValue Then
                K = INVD(Sc).EngValue + PRISE(Sc).EngValue
            Else
                K = HGDN(Sc).EngValue
            End If
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            ' H now marks the INVU end. The water surface inside the barrel is traced toward it
            ' from MHCenter.
            H = H + PipeLen

            'Trace the centerline of the culvert (or within the culvert if Rectangular, 
            'trapezoidal, arch, or round) (upstream to downstream)

            'check for jump

            If Jump(Sc) = True Then
                ' SPECIAL JUMP ORIFICE AND EXIT PIPE
                LocStrip = H - PipeLen + JmpLoc(Sc)
                ' For a jump, the line goes to HGJ2 at JmpLoc, then to HGJ1 at JmpLoc + JmpLen,
                ' both measured from MHCenter.
                K = HGJ2(Sc)
                Pic1.DrawWidth = 2
                Pic1.Line(LocStrip, K)
                K = HGJ1(Sc)
                LocStrip = LocStrip + JmpLen(Sc)
                Pic1.Line(LocStrip, K)
                ' After the jump, the water surface is clipped at the crown when HGUP is above it.
                ' Under inlet control it steps one SCX back along the post-jump slope and ends at
                ' the lower of HGJ and the crown. Otherwise it runs straight to HGUP.
                If HGUP(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                    Pic1.Line(H, K)
                ElseIf InlControl(Sc) Then
                    ' The slope covers the barrel left after the jump. Example: HGUP 103, HGJ1
                    ' 101, PipeLen 40, JmpLoc 10 and JmpLen 5 give 2/25 = 0.08. With SCX 5, K =
                    ' 102.6.
                    SSS = (HGUP(Sc).EngValue - HGJ1(Sc)) / (PipeLen - JmpLoc(Sc) - JmpLen(Sc))
                    K = HGUP(Sc).EngValue - SCX * SSS
                    H = H - SCX
                    Pic1.Line(H, K)
                    H = H + SCX
                    If HGJ(Sc).EngValue < INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                        K = HGJ(Sc).EngValue
                    Else
                        K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                    End If
                    Pic1.Line(H, K)
                Else 'Barrel flow not controlled by inlet
                    K = HGUP(Sc).EngValue
                    Pic1.Line(H, K)
                End If
            Else 'no jump
                ' Without a jump the same three cases apply, but the middle case is also taken
                ' when HGJ is above the INVU crown.
                If HGUP(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    K = HGUP(Sc).EngValue
                    Pic1.Line(H, K)
                ElseIf InlControl(Sc) Or _
                       HGJ(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    ' SSS is the mean slope of the hydraulic grade line over the whole barrel.
                    SSS = (HGUP(Sc).EngValue - HGDN(Sc).EngValue) / (PipeLen)
                    K = HGUP(Sc).EngValue - SCX * SSS
                    H = H - SCX
                    Pic1.Line(H, K)
                    H = H + SCX
                    If HGJ(Sc).EngValue < INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                        K = HGJ(Sc).EngValue
                    Else
                        K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                    End If
                    Pic1.Line(H, K)
                Else 'Barrel flow not controlled by inlet
                    K = HGUP(Sc).EngValue
                    Pic1.Line(H, K)
                End If
                Pic1.DrawWidth = 2
            End If 'end no jump
            ' The water polygon is closed down to INVU, back along the invert to MHCenter, and up
            ' to the lower of HGDN and the crown.
            K = INVU(Sc).EngValue
            Pic1.Line(H, K)
            H = MHCenter
            K = INVD(Sc).EngValue
            Pic1.Line(H, K)
            If HGDN(Sc).EngValue > INVD(Sc).EngValue + PRISE(Sc).EngValue Then
                K = INVD(Sc).EngValue + PRISE(Sc).EngValue
            Else
                K = HGDN(Sc).EngValue
            End If
            Pic1.Line(H, K)
            Pic1.FillColor = WaterFill
            Pic1.FillStyle = 0
            Pic1.DrawMode = VB6.RasterOpConstants.vbCopyPen
            H = MHCenter + SCX * 0.5
            ' The INVD-end seed sits three quarters of DEPD above the invert. The mid seed uses a
            ' quarter of DEPD + DEPU. Example: DEPD 2 and DEPU 3 give 1.25 above the mid-length
            ' invert.
            K = INVD(Sc).EngValue + 0.75 * DEPD(Sc)
            ConvertToPixels()
            DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), WaterFill)
            H = MHCenter + PipeLen * 0.5
            K = INVD(Sc).EngValue + PipeLen * SLINV(Sc) * 0.5 + 0.5 * (DEPD(Sc) + DEPU(Sc)) * 0.5
            ConvertToPixels()
            DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), WaterFill)
            H = MHCenter + PipeLen - SCX * 0.5
            K = INVU(Sc).EngValue + 0.5 * DEPU(Sc) - SCX * 0.5 * SLINV(Sc)
            ConvertToPixels()
            DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), WaterFill)
            ' This starts the outline of the pool beyond the INVU end, at the HGJ level one SCX
            ' past the barrel.
            H = MHCenter + PipeLen + SCX
            K = HGJ(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2

            ' CULVERT OPERATING AT OUT LET CONTROL
            If HGJ(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Or InlControl(Sc) = True Then

                'Waterfill OUT letwell

                If SideSlopeU <> 0 Then
                    ' H is where an HGJ above the crown meets the INVU-side embankment slope,
                    ' measured back from the barrel end.
                    H = MHCenter + PipeLen - _
                    (HGJ(Sc).EngValue - (INVU(Sc).EngValue + PRISE(Sc).EngValue)) / SideSlopeU
                    ' When HGJ overtops TOPELEV, a water triangle over the roadway is drawn. ZZ is
                    ' one third of the overtopping depth. Example: HGJ 112 and TOPELEV 110 give ZZ
                    ' 0.66.
                    If HGJ(Sc).EngValue > TOPELEV(Sc).EngValue Then

                        ' FLOODED ROADWAY
                        ' Draw above triangle

                        If TOPWIDTH(Sc).EngValue < SCX Then
                            X1 = TOPWIDTH(Sc).EngValue
                        Else
                            X1 = SCX
                        End If
                        H = MHCenter + PipeLen - (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
                        Pic1.Line(H, K)
                        H = H - X1
                        ZZ = (HGJ(Sc).EngValue - TOPELEV(Sc).EngValue) * 0.33
                        K = K - ZZ
                        Pic1.Line(H, K)
                        H = H + X1 - TOPWIDTH(Sc).EngValue
                        Pic1.Line(H, K)
                        ' This offset is the length of the vector (ZZ, ZZ / SideSlopeD) on the
                        ' INVD-side slope. It depends on SideSlopeD being non-zero.
                        H = MHCenter - (ZZ ^ 2 + (ZZ / SideSlopeD) ^ 2) ^ 0.5
                        K = INVD(Sc).EngValue + PRISE(Sc).EngValue
                        Pic1.Line(H, K)
                        K = HGDN(Sc).EngValue
                        Pic1.Line(H, K)
                        H = MHCenter
                        Pic1.Line(H, K)
                        K = INVD(Sc).EngValue + PRISE(Sc).EngValue
                        Pic1.Line(H, K)

                        H = MHCenter + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
                        K = TOPELEV(Sc).EngValue
                        Pic1.Line(H, K)
                        H = H + TOPWIDTH(Sc).EngValue
                    End If
                    Pic1.Line(H, K)

                Else ' NO SIDE SLOPES

                    H = MHCenter + PipeLen
                    Pic1.Line(H, K)
                End If

                ' The pool outline returns to the barrel end at the lower of HGJ and the crown.
                If HGJ(Sc).EngValue < INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    K = HGJ(Sc).EngValue
                Else
                    K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                End If
                H = MHCenter + PipeLen
                Pic1.Line(H, K)
            Else 'OUTLET NOT CONTROLLING
                If InlControl(Sc) = False Then
                    H = MHCenter + PipeLen + SCX * 0.5
                    K = HGJ(Sc).EngValue
                    Pic1.Line(H, K)
                End If
                ' When the outlet pool does not reach the crown and there is no inlet control, the
                ' outline turns down at HGUP on the barrel end.
                H = MHCenter + PipeLen
                K = HGUP(Sc).EngValue
                Pic1.Line(H, K)
            End If
            ' The outlet pool is closed down to INVU, out one SCX along the invert slope, and up
            ' to HGJ.
            K = INVU(Sc).EngValue
            Pic1.Line(H, K)
            H = H + SCX
            K = K + SLINV(Sc) * SCX
            Pic1.Line(H, K)
            K = HGJ(Sc).EngValue
            Pic1.Line(H, K)
            Pic1.FillColor = WaterFill
            Pic1.FillStyle = 0
            Pic1.DrawMode = VB6.RasterOpConstants.vbCopyPen
            H = MHCenter + PipeLen + SCX * 0.5
            ' The seed lies a quarter of the pool depth below HGJ. Example: HGJ 104 and INVU 100.4
            ' give K = 103.1.
            K = K - (HGJ(Sc).EngValue - INVU(Sc).EngValue) * 0.25
            ConvertToPixels()
            DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), WaterFill)
            ' ZZ is still 0 when the triangle branch was not taken, and the seed then lies on
            ' TOPELEV.
            If HGJ(Sc).EngValue > TOPELEV(Sc).EngValue Then ' fill flooded roadway
                H = MHCenter + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
                K = TOPELEV(Sc).EngValue + ZZ * 0.5
                ConvertToPixels()
                DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), WaterFill)
            End If
        End If 'no water level

        Pic1.DrawStyle = 0
        Pic1.ForeColor = EmbankFill
        Pic1.DrawWidth = 2
        ' The embankment polygon runs from the INVD crown up to TOPELEV, offset (PipeLen −
        ' TOPWIDTH) / 2, across the top, and down to the INVU crown. Example: PipeLen 40 and
        ' TOPWIDTH 28 give an offset of 6.
        H = MHCenter
        K = INVD(Sc).EngValue + PRISE(Sc).EngValue
        Pic1.DrawWidth = 1
        Pic1.PSet(H, K)
        Pic1.DrawWidth = 2
        H = H + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
        K = TOPELEV(Sc).EngValue
        Pic1.Line(H, K)
        H = H + TOPWIDTH(Sc).EngValue
        Pic1.Line(H, K)
        H = H + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
        K = INVU(Sc).EngValue + PRISE(Sc).EngValue
        Pic1.Line(H, K)
        H = MHCenter
        K = INVD(Sc).EngValue + PRISE(Sc).EngValue
        Pic1.Line(H, K)
        '**create area filled with Embank color**
        ' Fill inside embankment with embankFill color
        Pic1.FillColor = EmbankFill
        Pic1.FillStyle = 0
        Pic1.DrawMode = VB6.RasterOpConstants.vbCopyPen
        H = MHCenter + 0.5 * SCX
        ' This seed goes just inside the INVD side slope, a quarter SCX of slope rise above the
        ' crown.
        K = INVD(Sc).EngValue + PRISE(Sc).EngValue + SideSlopeD * 0.25 * SCX
        ConvertToPixels()
        DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), EmbankFill)
        ' H is measured from SCX rather than MHCenter, so this seed lies one SCX left of the
        ' barrel midpoint. K is three quarters of the way from the mid crown to TOPELEV.
        H = SCX + PipeLen * 0.5
        K = INVD(Sc).EngValue + PRISE(Sc).EngValue + (INVU(Sc).EngValue - INVD(Sc).EngValue) * 0.5
        K = K + 0.75 * (TOPELEV(Sc).EngValue - K)
        ConvertToPixels()
        DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), EmbankFill)
        H = SCX + PipeLen - SCX * 0.5
        K = INVU(Sc).EngValue + PRISE(Sc).EngValue
        K = K + SideSlopeU * SCX * 0.2
        ConvertToPixels()
        DummyGauge = FloodFill(Pic1.hDC, CInt(H), CInt(K), EmbankFill)
        Pic1.DrawMode = VB6.RasterOpConstants.vbCopyPen
        ' The fill colour is set back to white once the fills are done.
        Pic1.FillColor = QBColor(15)
500:

        ' FINAL EMBANKMENHT OUTLINE
        Pic1.DrawStyle = 0
        ' Both paths reach this point, so the embankment outline is drawn at width 3 over any fill
        ' whether or not outlines were on.
        Pic1.ForeColor = EmbankColor
        H = MHCenter
        K = INVD(Sc).EngValue + PRISE(Sc).EngValue
        Pic1.DrawWidth = 1
        Pic1.PSet(H, K)
        Pic1.DrawWidth = 3
        H = H + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
        K = TOPELEV(Sc).EngValue
        Pic1.Line(H, K)
        H = H + TOPWIDTH(Sc).EngValue
        Pic1.Line(H, K)
        H = H + (PipeLen - TOPWIDTH(Sc).EngValue) * 0.5
        K = INVU(Sc).EngValue + PRISE(Sc).EngValue
        Pic1.Line(H, K)
        Pic1.DrawWidth = 1
        H = MHCenter
        K = INVD(Sc).EngValue + PRISE(Sc).EngValue
        Pic1.Line(H, K)
        ' The barrel is redrawn with the same geometry as the fill pass, so its edges lie on top
        ' of the fills.
        Pic1.ForeColor = PipeOutline
        'DRAW CULVERT
        If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then
            H = MHCenter
            K = INVD(Sc).EngValue + PRISE(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            H = MHCenter - SCX
            K = INVD(Sc).EngValue - SCX * SLINV(Sc)
            Pic1.Line(H, K)
            H = MHCenter
            K = INVD(Sc).EngValue
            Pic1.Line(H, K)
        Else
            H = MHCenter
            K = INVD(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            Pic1.Line(H, K + PRISE(Sc).EngValue)
        End If


        Pic1.DrawWidth = 2
        Pic1.FillStyle = 0

        Pic1.Line(MHCenter, INVD(Sc).EngValue, MHCenter + PipeLen, INVU(Sc).EngValue, , False)
        Pic1.Line(MHCenter, INVD(Sc).EngValue + PRISE(Sc).EngValue, MHCenter + PipeLen, INVU(Sc).EngValue + PRISE(Sc).EngValue, , False)


        If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then
            H = MHCenter + PipeLen
            K = INVU(Sc).EngValue + PRISE(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            H = H + SCX
            K = INVU(Sc).EngValue + SLINV(Sc) * SCX
            Pic1.Line(H, K)
            H = H - SCX
            K = INVU(Sc).EngValue
            Pic1.Line(H, K)
        Else
            H = MHCenter + PipeLen
            K = INVU(Sc).EngValue
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)
            Pic1.DrawWidth = 2
            Pic1.Line(H, K + PRISE(Sc).EngValue)
        End If

        ' The invert line is extended past both ends along the slope: 1.5 SCX for mitered ends and
        ' 1 SCX otherwise.
        If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Mitered Then
            VVH = 1.5
        Else
            VVH = 1.0#
        End If
        H = MHCenter - VVH * SCX
        K = INVD(Sc).EngValue - SLINV(Sc) * VVH * SCX
        Pic1.DrawWidth = 1
        Pic1.PSet(H, K)
        Pic1.DrawWidth = 2
        H = MHCenter + PipeLen + VVH * SCX
        K = INVU(Sc).EngValue + SLINV(Sc) * VVH * SCX
        Pic1.Line(H, K)
        Pic1.DrawStyle = 0
        Pic1.ForeColor = PipeOutline
        Pic1.DrawWidth = 2
        ' An HGL error skips the water surface, the energy line and the control label, going
        ' straight to EndDraw.
        If ErrorHGL = True Then GoTo 1000

        'draw water surface 
        Pic1.ForeColor = WaterColor
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        ' The water surface line follows the same path as the fill outline: HGDN outside the INVD
        ' end, the jump or no-jump cases in the barrel, then HGJ.
        H = MHCenter - SCX
        K = HGDN(Sc).EngValue
        Pic1.DrawWidth = 1
        Pic1.PSet(H, K)
        H = MHCenter
        Pic1.DrawWidth = 2
        Pic1.Line(H, K)
        'LATER CHECK FOR JUMP
        H = MHCenter + PipeLen
        If Jump(Sc) = True Then
            ' SPECIAL JUMP ORIFICE AND EXIT PIPE
            LocStrip = H - PipeLen + JmpLoc(Sc)
            K = HGJ2(Sc)
            Pic1.DrawWidth = 2
            Pic1.Line(LocStrip, K)
            K = HGJ1(Sc)
            LocStrip = LocStrip + JmpLen(Sc)
            Pic1.Line(LocStrip, K)
            If HGUP(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                Pic1.Line(H, K)
            ElseIf InlControl(Sc) = True Then
                SSS = (HGUP(Sc).EngValue - HGJ1(Sc)) / (PipeLen - JmpLoc(Sc) - JmpLen(Sc))
                K = HGUP(Sc).EngValue - SCX * SSS
                H = H - SCX
                Pic1.Line(H, K)
                H = H + SCX
                If HGJ(Sc).EngValue < INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    K = HGJ(Sc).EngValue
                Else
                    K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                End If
                Pic1.Line(H, K)
            Else
                K = HGUP(Sc).EngValue
                Pic1.Line(H, K)
            End If

        Else 'no jump
            If HGUP(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                K = HGUP(Sc).EngValue
                Pic1.Line(H, K)
            ElseIf InlControl(Sc) Or HGJ(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                SSS = (HGUP(Sc).EngValue - HGDN(Sc).EngValue) / (PipeLen)
                K = HGUP(Sc).EngValue - SCX * SSS
                H = H - SCX
                Pic1.Line(H, K)
                H = H + SCX
                If HGJ(Sc).EngValue < INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    K = HGJ(Sc).EngValue
                Else
                    K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                End If
                Pic1.Line(H, K)
            Else
                K = HGUP(Sc).EngValue
                Pic1.Line(H, K)
            End If
            Pic1.DrawWidth = 2
        End If

        ' Past the barrel end, the surface is carried at HGJ for two half-SCX steps.
        H = H + SCX * 0.5
        K = HGJ(Sc).EngValue
        Pic1.Line(H, K)
        H = H + SCX * 0.5
        Pic1.Line(H, K)

        If ErrorHGL = False And EGLBUT.Checked Then

            'DRAW ENERGY GRADE LINE
            Pic1.ForeColor = QBColor(0)
            Pic1.DrawWidth = 1
            ' The energy grade line is dashed (DrawStyle 1), in black, and follows the water
            ' surface path with EG values.
            Pic1.DrawStyle = 1
            H = MHCenter - SCX
            K = EGD(Sc)
            Pic1.DrawWidth = 1
            Pic1.PSet(H, K)

            H = MHCenter
            Pic1.Line(H, K)
            H = MHCenter + PipeLen
            If Jump(Sc) = True Then 'Draw Energy Grade Line with Jump
                LocStrip = H - PipeLen + JmpLoc(Sc)
                ' At the jump, each energy point is the hydraulic grade plus its velocity head.
                K = HGJ2(Sc) + HVJ2(Sc)
                Pic1.Line(LocStrip, K)

                K = HGJ1(Sc) + HVJ1(Sc)
                LocStrip = LocStrip + JmpLen(Sc)
                Pic1.Line(LocStrip, K)
                If HGUP(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then
                    K = INVU(Sc).EngValue + PRISE(Sc).EngValue
                    Pic1.Line(H, K)

                ElseIf InlControl(Sc) Then
                    SSS = (EGU(Sc) - (HGJ1(Sc) + HVJ1(Sc))) / (PipeLen - JmpLoc(Sc) - JmpLen(Sc))
                    K = EGU(Sc) - SCX * SSS
                    H = H - SCX
                    Pic1.Line(H, K)
                    H = H + SCX
                    K = EGJ(Sc)
                    Pic1.Line(H, K)
                Else
                    K = EGU(Sc)
                    Pic1.Line(H, K)
                End If


            ElseIf HGU(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then 'jumping in line, Outlet Control
                K = EGU(Sc)
                Pic1.Line(H, K)
            ElseIf InlControl(Sc) Or HGJ(Sc).EngValue > INVU(Sc).EngValue + PRISE(Sc).EngValue Then 'jumping in line, Outlet Control


                ' SSS is the mean energy-line slope over the barrel, used to place a point one SCX
                ' before the INVU end.
                SSS = (EGU(Sc) - EGD(Sc)) / PipeLen

                K = EGU(Sc) - SCX * SSS

                H = H - SCX
                Pic1.Line(H, K)
                H = H + SCX
                K = EGJ(Sc)
                Pic1.Line(H, K)
            Else
                K = EGU(Sc)
                Pic1.Line(H, K)
            End If
            H = H + SCX * 0.5
            K = EGJ(Sc)
            Pic1.Line(H, K)
            H = H + SCX * 0.5
            Pic1.Line(H, K)
        End If
        '	PRINT INLET OR OUTLET CONTROL
        Pic1.ForeColor = QBColor(4)
        ' The label is printed at the pen position left by the last drawing, moved down by half
        ' the text height.
        If InlControl(Sc) Then
            GridText = My.Resources.MainMenu__Inlet_control
        Else
            GridText = My.Resources.MainMenu__Outlet_control
        End If
        Pic1.CurrentY = Pic1.CurrentY + 0.5 * Math.Abs(Pic1.TextHeight(GridText))
        Pic1.Print(GridText)
1000:
        ' Both the normal path and the ErrorHGL path close the drawing here.
        Pic1.EndDraw()

        On Error GoTo 0
        Exit Sub
DrwErr:
        ' On any error after the handler was set, the user sees a critical message and the cursor
        ' is set back to the default. On Error GoTo 0 then clears the handler.
        Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_plot__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.MainMenu_Plotting_Error)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error GoTo 0
        Exit Sub
    End Sub
End Class
