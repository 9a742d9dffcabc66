''' <summary>
''' Works out the hydraulics of one cross-section: area, wetted perimeter and top width at a depth,
''' discharge from a Manning-type formula, critical depth, and the depth that carries a given
''' discharge. ComputeArea reads the shape inputs indexed by Sc and writes ChArea(0), ChWp(0),
''' ChTopWid(0) and, for user-defined sections, CompNV. ChCritical and ComputeChannel call it at
''' trial depths in 0.01 steps, so each call overwrites those shared values. ComputeChannel orders
''' its calls so that ChQ(0) is set before ChCritical reads it and the wanted depth's section values
''' are in place afterwards.
''' </summary>
Module Module2

    ''' <summary>
    ''' Finds critical depth by trial as the first 0.01 step where A³/T reaches Q²/g, leaving the
    ''' section values of its last trial depth. Example: with a rectangle 2 wide, Q = 4 and g =
    ''' 32.2, Q²/g = 0.497; A³/T is 0.471 at 0.49 and 0.500 at 0.50, so Yc = 0.50.
    ''' </summary>
    Sub ChCritical()

        Dim x As Single
        Dim y As Single
        Dim dD As Single
        Dim D As Single
        Const dR As Single = 0.01

        dD = dR

        For D = dD To DepthDia(Sc).EngValue + 0.001 Step dR

            Call ComputeArea(D)

            x = ChArea(0).EngValue ^ 3 / ChTopWid(0).EngValue
            y = ChQ(0).EngValue ^ 2 / g

            If x >= y Then
                ChYc(0).EngValue = D
                Exit Sub
            End If

        Next D

        ' No depth up to DepthDia met the condition, so the result is capped there.
        ChYc(0).EngValue = DepthDia(Sc).EngValue

    End Sub

    ''' <summary>
    ''' y is the area, Sidey the wetted perimeter and ChL the top width for depth D; dHe is computed
    ''' for the regular shapes but never stored.
    ''' </summary>
    Sub ComputeArea(ByRef D As Single)

        Dim y As Single
        Dim dTheta As Single
        Dim Sidex As Single
        Dim Sidey As Single
        Dim dHe As Single
        Dim Gutx As Single
        Dim Guty As Single
        Dim Dx As Single
        Dim Dy As Single
        Dim dD As Single
        Dim dR As Single
        Dim ChM As Short
        Dim z As Single
        Dim LSS As Single
        Dim RSS As Single
        Dim dHL As Single
        Dim Dn As Single
        Dim b As Single
        Dim ChL As Single

        Select Case ChType(Sc)


            Case ExpressEnums.EnumChType.ExpressApp_Rectangular
                b = BWidth(Sc).EngValue
                y = b * D
                dHe = b * D / (b + 2 * D)
                Sidey = 2 * D + b
                ChL = b

            Case ExpressEnums.EnumChType.ExpressApp_Triangular
                LSS = SideSlopeL(Sc)
                RSS = SideSlopeR(Sc)
                y = D ^ 2 * LSS * 0.5 + D ^ 2 * RSS * 0.5
                Sidey = ((LSS * D) ^ 2 + D ^ 2) ^ 0.5 + ((RSS * D) ^ 2 + D ^ 2) ^ 0.5
                dHe = y / Sidey
                ChL = D * (LSS + RSS)
            Case ExpressEnums.EnumChType.ExpressApp_Trapezoidal

                ' Side slopes are run per unit depth. Example: b = 2, both slopes 2, D = 1 gives
                ' area 4, perimeter 2√5 + 2 ≈ 6.47 and top width 6.
                b = BWidth(Sc).EngValue
                LSS = SideSlopeL(Sc)
                RSS = SideSlopeR(Sc)
                y = D ^ 2 * LSS * 0.5 + D * b + D ^ 2 * RSS * 0.5
                Sidey = ((LSS * D) ^ 2 + D ^ 2) ^ 0.5 + b + ((RSS * D) ^ 2 + D ^ 2) ^ 0.5
                dHe = y / Sidey
                ChL = LSS * D + b + RSS * D

            Case ExpressEnums.EnumChType.ExpressApp_Circular
                ' Steps the wetted central angle by 0.01 rad until the segment height Dia/2·(1 −
                ' cos(θ/2)) reaches D, then applies the segment formulas. Example: Dia = 2 and D =
                ' 1 stop near θ = π, so the area is about 1.57.
                dTheta = 0.01

                Do
                    dHL = DepthDia(Sc).EngValue * 0.5 * (1 - Math.Cos(dTheta * 0.5))
                    ' Within 0.01 of the diameter the pipe is taken as full, θ = 2π.
                    If Math.Abs(D - DepthDia(Sc).EngValue) < 0.01 Then
                        dHL = D
                        dTheta = 2 * PI
                    End If
                    If dHL >= D Then
                        y = DepthDia(Sc).EngValue * DepthDia(Sc).EngValue * 0.125 * (dTheta - Math.Sin(dTheta))
                        dHe = DepthDia(Sc).EngValue * 0.25 * (1 - Math.Sin(dTheta) / dTheta)
                        Sidey = dTheta * 0.5 * DepthDia(Sc).EngValue
                        ChL = DepthDia(Sc).EngValue * Math.Sin(dTheta * 0.5)
                        Exit Do
                    End If

                    ' If no angle up to 6.28 reaches D, the loop ends with the section values
                    ' still zero.
                    dTheta = dTheta + 0.01

                Loop Until dTheta > 6.28F

            Case ExpressEnums.EnumChType.ExpressApp_Gutter

                dR = 0.01
                ' Guty is the depth above the level Dx; it stays zero while water remains inside
                ' the gutter width.
                Dx = Sw(Sc) * GutterWidth(Sc).EngValue
                Gutx = D
                Guty = D - Dx
                If Guty < 0 Then Guty = 0

                ' Water spreads beyond the gutter: the area is the outer triangle, plus the
                ' rectangle of depth Guty over the gutter, plus the gutter triangle of height Dx.
                ' The perimeter adds the gutter line, the outer sloped line and a vertical face of
                ' height D.
                If Guty > 0 Then
                    ChL = Guty / Sx(Sc) + GutterWidth(Sc).EngValue
                    y = Guty * (ChL - GutterWidth(Sc).EngValue) * 0.5
                    y = y + Guty * GutterWidth(Sc).EngValue
                    y = y + (Gutx - Guty) * GutterWidth(Sc).EngValue * 0.5

                    Sidey = Dx ^ 2 + GutterWidth(Sc).EngValue ^ 2
                    Sidey = Sidey ^ 0.5
                    Sidey = Sidey + (Guty ^ 2 + (ChL - GutterWidth(Sc).EngValue) ^ 2) ^ 0.5
                    Sidey = Sidey + D
                Else
                    ' Water stays within the gutter as a triangle whose width D/Sw is capped at
                    ' the gutter width.
                    ChL = Gutx / Sw(Sc)
                    If ChL > GutterWidth(Sc).EngValue Then ChL = GutterWidth(Sc).EngValue

                    y = Gutx * ChL * 0.5
                    Sidey = D ^ 2 + ChL ^ 2
                    Sidey = Sidey ^ 0.5
                    Sidey = Sidey + D
                End If

            Case ExpressEnums.EnumChType.ExpressApp_User_defined

                ' Walks consecutive station points below the water-surface elevation Dn. Each
                ' wetted part adds width times mean depth to the area, its width to the top width
                ' and its length to the perimeter. CompNV accumulates each wetted length times
                ' ChUNVC^1.5.
                y = 0
                ChL = 0
                Sidey = 0
                CompNV = 0

                Dn = D + ChInvEl(Sc).EngValue

                For ChM = 1 To 50

                    If StaEl(ChM, 0, Sc).EngValue > 0 Or StaEl(ChM, 1, Sc).EngValue > 0 Then
                        If Dn > StaEl(ChM, 1, Sc).EngValue And ChM > 1 Then

                            Guty = Dn - StaEl(ChM, 1, Sc).EngValue

                            ' The previous point is above water, so only the part from where the
                            ' surface meets the segment to point ChM is wetted.
                            If Dn <= StaEl(ChM - 1, 1, Sc).EngValue Then
                                Sidex = StaEl(ChM, 0, Sc).EngValue - StaEl(ChM - 1, 0, Sc).EngValue
                                Sidex = Sidex * (StaEl(ChM - 1, 1, Sc).EngValue - Dn)
                                Sidex = Sidex / Math.Abs(StaEl(ChM, 1, Sc).EngValue - StaEl(ChM - 1, 1, Sc).EngValue)
                                Gutx = 0
                                Dx = StaEl(ChM, 0, Sc).EngValue - (StaEl(ChM - 1, 0, Sc).EngValue + Sidex)
                                Dy = (Dx ^ 2 + Guty ^ 2) ^ 0.5
                                Sidey = Sidey + Dy
                            Else
                                Gutx = Dn - StaEl(ChM - 1, 1, Sc).EngValue
                                Dx = StaEl(ChM, 0, Sc).EngValue - StaEl(ChM - 1, 0, Sc).EngValue
                                Dy = (Dx ^ 2 + (Guty - Gutx) ^ 2) ^ 0.5
                                Sidey = Sidey + Dy
                            End If

                            dD = (Guty + Gutx) * 0.5
                            z = Dx * dD
                            y = y + z
                            ChL = ChL + Dx
                            CompNV = CompNV + Dy * (ChUNVC(ChM, Sc) ^ 1.5)
                        Else
                            ' Point ChM is above water and the previous one below it. Example:
                            ' points (0,10), (2,8), (4,10), invert 8, D = 1 give Dn = 9; each side
                            ' yields Dx = 1 and Dy = √2, so the area is 1, the top width 2 and the
                            ' perimeter 2.83.
                            If Dn <= StaEl(ChM, 1, Sc).EngValue And ChM > 1 And Dn > StaEl(ChM - 1, 1, Sc).EngValue Then
                                Gutx = Dn - StaEl(ChM - 1, 1, Sc).EngValue
                                If Dn <= StaEl(ChM, 1, Sc).EngValue Then
                                    Sidex = StaEl(ChM, 0, Sc).EngValue - StaEl(ChM - 1, 0, Sc).EngValue
                                    Sidex = Sidex * (StaEl(ChM, 1, Sc).EngValue - Dn)
                                    Sidex = Sidex / (StaEl(ChM, 1, Sc).EngValue - StaEl(ChM - 1, 1, Sc).EngValue)
                                    Guty = 0
                                    Dx = StaEl(ChM, 0, Sc).EngValue - Sidex - StaEl(ChM - 1, 0, Sc).EngValue
                                    Dy = (Dx ^ 2 + Gutx ^ 2) ^ 0.5
                                    Sidey = Sidey + Dy
                                Else
                                    Guty = Dn - StaEl(ChM, 1, Sc).EngValue
                                    Dx = StaEl(ChM, 0, Sc).EngValue - StaEl(ChM - 1, 0, Sc).EngValue
                                    Dy = (Dx ^ 2 + (Guty - Gutx) ^ 2) ^ 0.5
                                    Sidey = Sidey + Dy
                                End If
                                dD = (Guty + Gutx) * 0.5
                                z = Dx * dD
                                y = y + z
                                ChL = ChL + Dx
                                CompNV = CompNV + Dy * (ChUNVC(ChM, Sc) ^ 1.5)
                            End If
                        End If
                    End If

                Next ChM

        End Select

        ChArea(0).EngValue = y
        ChWp(0).EngValue = Sidey
        ChTopWid(0).EngValue = ChL

    End Sub

    ''' <summary>
    ''' D is ByRef, so the Known_Q search leaves the caller's variable at its last trial depth and
    ''' Known_Depth sets it to ChKnownD.
    ''' </summary>
    Public Sub ComputeChannel(ByRef D As Single)
        Dim x As Single
        Dim dA As Single
        Dim dWP As Single
        Dim dWTop As Single
        Dim dD As Single
        Dim Curbht As Single


        ' The cleared ChDepth lets the Known_Q checks read 0 as "no depth found".
        ChDepth(0).EngValue = 0
        ChArea(0).EngValue = 0
        ChVel(0).EngValue = 0
        ChWp(0).EngValue = 0
        ChYc(0).EngValue = 0
        ChTopWid(0).EngValue = 0
        ChEGL(0).EngValue = 0

        Select Case ChMethod(Sc)

            Case ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth
                Call ComputeArea(D)

                ' For user-defined sections ChNVC(Sc) is overwritten with (CompNV / P)^0.667, a
                ' perimeter-weighted combination of the segment coefficients.
                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                    ChNVC(Sc) = (CompNV / ChWp(0).EngValue) ^ 0.667
                End If
                ' Discharge is ManEq·A·R^0.667·√S / n with R = A/P; the slope ChSLINV is first
                ' scaled by 0.01.
                x = ManEq * ChArea(0).EngValue * (ChArea(0).EngValue / ChWp(0).EngValue) ^ 0.667
                x = x * (ChSLINV(Sc) * 0.01) ^ 0.5
                x = x / ChNVC(Sc)
                ChQ(0).EngValue = x
                ' The critical depth of this depth's flow; the section is recomputed after ChCritical,
                ' which leaves the section values of its last trial depth.
                Call ChCritical()
                Call ComputeArea(D)
                ChDepth(0).EngValue = D
                ChVel(0).EngValue = ChQ(0).EngValue / ChArea(0).EngValue
                ChEGL(0).EngValue = ChDepth(0).EngValue + (ChVel(0).EngValue ^ 2) / (2 * g)

            Case ExpressEnums.EnumChMethod.ExpressApp_Known_Q
                ' Critical depth runs first, on the given ChQ, so the search below overwrites its
                ' trial section values.
                Call ChCritical()
                dD = 0.01

                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                    Curbht = CurbHeight
                Else
                    Curbht = DepthDia(Sc).EngValue
                End If

                For D = dD To Curbht + 0.001 Step dD

                    Call ComputeArea(D)

                    If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                        ChNVC(Sc) = (CompNV / ChWp(0).EngValue) ^ 0.667
                    End If

                    x = ManEq * ChArea(0).EngValue * (ChArea(0).EngValue / ChWp(0).EngValue) ^ 0.667
                    x = x * (ChSLINV(Sc) * 0.01) ^ 0.5
                    x = x / ChNVC(Sc)

                    ' The first depth whose capacity reaches the given discharge becomes the flow
                    ' depth.
                    If x >= ChQ(0).EngValue Then
                        ChDepth(0).EngValue = D
                        ChVel(0).EngValue = ChQ(0).EngValue / ChArea(0).EngValue
                        ChEGL(0).EngValue = ChDepth(0).EngValue + (ChVel(0).EngValue ^ 2) / (2 * g)
                        Exit For
                    End If

                Next D

                ' The loop runs to Curbht + 0.001, so a depth it finds can still exceed Curbht;
                ' that is reported as an error and ErrorCalcStop is set.
                If ChDepth(0).EngValue > Curbht Then
                    Msg = My.Resources.Module2_Q_exceeds_specified_depth__Try_smaller_Q_or_larger_depth_
                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Calculation_Error)
                    ErrorCalcStop = True
                    Exit Sub
                End If

                ' ChDepth is still the cleared 0, and the finished loop has left D past Curbht.
                If ChDepth(0).EngValue = 0 And D > Curbht Then
                    Msg = My.Resources.Module2_Q_exceeds_specified_depth__Try_smaller_Q_or_larger_depth_
                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Calculation_Error)
                    ErrorCalcStop = True
                    Exit Sub
                End If

            Case ExpressEnums.EnumChMethod.ExpressApp_Known_Depth
                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Gutter Then
                    Curbht = CurbHeight
                Else
                    Curbht = DepthDia(Sc).EngValue
                End If
                D = ChKnownD(Sc).EngValue
                Call ComputeArea(D)

                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                    ChNVC(Sc) = (CompNV / ChWp(0).EngValue) ^ 0.667
                End If

                x = ManEq * ChArea(0).EngValue * (ChArea(0).EngValue / ChWp(0).EngValue) ^ 0.667
                x = x * (ChSLINV(Sc) * 0.01) ^ 0.5
                x = x / ChNVC(Sc)
                ChQ(0).EngValue = x
                ChDepth(0).EngValue = D
                ChVel(0).EngValue = ChQ(0).EngValue / ChArea(0).EngValue
                ChEGL(0).EngValue = ChDepth(0).EngValue + (ChVel(0).EngValue ^ 2) / (2 * g)

                ' ChCritical overwrites the shared section values, so those of the known depth are
                ' saved before it and restored after it.
                dA = ChArea(0).EngValue
                dWP = ChWp(0).EngValue
                dWTop = ChTopWid(0).EngValue
                Call ChCritical()
                ChArea(0).EngValue = dA
                ChWp(0).EngValue = dWP
                ChTopWid(0).EngValue = dWTop
        End Select

    End Sub

End Module
