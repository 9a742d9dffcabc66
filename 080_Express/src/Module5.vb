' Computes the hydraulic state of one weir, the one selected by Sc, and stores the results in
' element 0 of shared arrays: depth, top width, flow area, velocity, discharge and energy grade
' line. ComputeWeir either takes the depth D and derives the discharge, or takes the discharge
' already held in WeirQ(0) and solves for depth. The depth is solved in closed form where the
' formula inverts, and otherwise by stepping depth in 0.01 increments. GetWeirCoeff returns a
' discharge coefficient by weir type and crest, but ComputeWeir reads WeirCoeff(Sc), so that value
' must be stored there before the call. A solved depth outside the total depth sets ErrorCalcStop
' and returns early.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Module Module5
    ''' <summary>
    ''' D is ByRef because known-Q mode writes the solved depth back into it, including through the
    ''' For loops that use D as their control variable. The depth-driven modes only read it.
    ''' </summary>
    Sub ComputeWeir(ByRef D As Single)
        '  **********************************************
        '  *  Compute Weir Properties and Flows
        '  **********************************************

        Dim Por As Single
        ' Por is a trial central angle in radians for the circular weir, and Lo is the height of
        ' the circular segment cut off by that angle.
        Dim Lo, Ps As Single
        ' Ob is the running depth when the proportional weir's area above Weira is summed in
        ' 0.01-high slices.
        Dim Ob As Single

        ' Initial values
        WeirDepth(0).EngValue = 0
        ' Outputs are zeroed first so that a weir type matched by no Case leaves zeros rather than
        ' values from a previous call. WeirQ is not zeroed here because known-Q mode reads it as
        ' input.
        WeirTopWid(0).EngValue = 0
        WeirArea(0).EngValue = 0
        WeirVel(0).EngValue = 0
        WeirEGL(0).EngValue = 0

        Select Case WeirMethod(Sc)
            Case ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth, ExpressEnums.EnumWeirMethod.ExpressApp_Known_Depth
                WeirQ(0).EngValue = 0

                Select Case WeirType(Sc)
                    '    Rectangular
                    Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                        ' Q = C·L·D^1.5. For example, C = 3.33, L = 10 and D = 1 give Q = 33.3. In
                        ' SI the depth is scaled by LengthFt2M.Factor and the result is written
                        ' through Value rather than EngValue. The lines below then read
                        ' WeirQ(0).EngValue back.
                        If UnitConvertersManager.IsSI = False Then
                            WeirQ(0).EngValue = WeirCoeff(Sc) * WeirL(Sc).EngValue * D ^ 1.5
                        Else
                            WeirQ(0).Value = WeirCoeff(Sc) * WeirL(Sc).Value * (D * LengthFt2M.Factor) ^ 1.5
                        End If
                        WeirArea(0).EngValue = D * WeirL(Sc).EngValue
                        ' With D = 0 the area is zero, and Single division yields NaN rather than
                        ' raising an exception.
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirTopWid(0).EngValue = WeirL(Sc).EngValue
                        WeirDepth(0).EngValue = D

                        '     COMPOUND
                    Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                        ' Flow first passes through the inner notch of width Weirx. Once D rises
                        ' above Weira, the remaining width L − x adds its own term on the head
                        ' above Weira. For C = 3.33, x = 2, a = 0.5, L = 10 and D = 1: 6.66 +
                        ' 3.33·8·0.354 ≈ 16.08.
                        WeirQ(0).EngValue = WeirCoeff(Sc) * Weirx(Sc).EngValue * D ^ 1.5
                        WeirTopWid(0).EngValue = Weirx(Sc).EngValue
                        WeirArea(0).EngValue = D * Weirx(Sc).EngValue

                        If D > Weira(Sc).EngValue Then
                            WeirQ(0).EngValue = WeirQ(0).EngValue + WeirCoeff(Sc) * (WeirL(Sc).EngValue - Weirx(Sc).EngValue) * (D - Weira(Sc).EngValue) ^ 1.5
                            WeirTopWid(0).EngValue = WeirL(Sc).EngValue
                            WeirArea(0).EngValue = WeirArea(0).EngValue + (D - Weira(Sc).EngValue) * (WeirL(Sc).EngValue - Weirx(Sc).EngValue)
                        End If

                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirDepth(0).EngValue = D

                        '     Circular
                    Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                        ' Por is stepped by 0.01 until the segment height L/2·(1 − cos(Por/2))
                        ' reaches D. The segment area L²/8·(Por − sin Por) and the chord 2√(Lo(L −
                        ' Lo)) are then taken at that angle. If D exceeds the diameter L, the loop
                        ' ends past 6.28 and the area stays at zero.
                        Por = 0.01
                        Do
                            Lo = WeirL(Sc).EngValue * 0.5 * (1 - Cos(Por * 0.5))
                            If Lo >= D Then
                                WeirArea(0).EngValue = WeirL(Sc).EngValue * WeirL(Sc).EngValue * 0.125 * (Por - Sin(Por))
                                WeirTopWid(0).EngValue = 2 * (Lo * (WeirL(Sc).EngValue - Lo)) ^ 0.5
                                Exit Do
                            End If
                            Por = Por + 0.01
                        Loop Until Por > 6.28F
                        ' The circular weir uses Q = C·A·√D with the segment area found above, not
                        ' a power of width.
                        WeirQ(0).EngValue = WeirCoeff(Sc) * WeirArea(0).EngValue * D ^ 0.5
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirDepth(0).EngValue = D

                        '      V-Notch
                    Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                        ' WeirL holds the notch angle in degrees here. The angle enters Q only
                        ' through the coefficient, which GetWeirCoeff scales by tan(θ/2). At θ =
                        ' 90°, tan 45° = 1, so D = 1 gives an area of 1 and a top width of 2.
                        WeirQ(0).EngValue = WeirCoeff(Sc) * D ^ 2.5
                        WeirArea(0).EngValue = D ^ 2 * Tan(WeirL(Sc).EngValue * 0.5 * Pi / 180)
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirTopWid(0).EngValue = 2 * D * Tan(WeirL(Sc).EngValue * 0.5 * Pi / 180)
                        WeirDepth(0).EngValue = D
                        '
                        '      Trapezoidal
                    Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                        ' Weirz is the side slope. Discharge uses the crest length plus 0.8·z·D as
                        ' its effective width, while area and top width use the full trapezoid.
                        WeirQ(0).EngValue = WeirCoeff(Sc) * (WeirL(Sc).EngValue + 0.8 * D * Weirz(Sc)) * D ^ 1.5
                        WeirArea(0).EngValue = WeirL(Sc).EngValue * D + Weirz(Sc) * D ^ 2
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirTopWid(0).EngValue = WeirL(Sc).EngValue + 2 * Weirz(Sc) * D
                        WeirDepth(0).EngValue = D
                        '
                        '     Proportional
                    Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                        ' Q = C·√a·L·(D − 0.333a), which is linear in depth. Below D = 0.333a the
                        ' result is negative and is clamped to zero. For example, a = 0.3 and D =
                        ' 0.05 give D − 0.1 < 0, so Q = 0.
                        WeirQ(0).EngValue = WeirCoeff(Sc) * Weira(Sc).EngValue ^ 0.5 * WeirL(Sc).EngValue * (D - Weira(Sc).EngValue * 0.333)
                        If WeirQ(0).EngValue < 0 Then WeirQ(0).EngValue = 0
                        WeirDepth(0).EngValue = D
                        If D <= Weira(Sc).EngValue Then
                            WeirArea(0).EngValue = WeirL(Sc).EngValue * D
                            WeirTopWid(0).EngValue = WeirL(Sc).EngValue
                        Else
                            WeirArea(0).EngValue = WeirL(Sc).EngValue * Weira(Sc).EngValue
                        End If
                        If D > Weira(Sc).EngValue Then
                            ' Ob starts at Weira, so the first slice has the full width L. Each
                            ' later slice narrows by L·0.315·atan√((Ob − a)/a) and adds width ×
                            ' 0.01 to the area below Weira.
                            For Ob = Weira(Sc).EngValue To D Step 0.01 'Modify - step size to .01
                                WeirArea(0).EngValue = WeirArea(0).EngValue + WeirL(Sc).EngValue * (1 - 0.315 * Atan(((Ob - Weira(Sc).EngValue) / Weira(Sc).EngValue) ^ 0.5)) * 0.01
                            Next Ob
                            WeirTopWid(0).EngValue = WeirL(Sc).EngValue * (1 - 0.315 * Atan(((D - Weira(Sc).EngValue) / Weira(Sc).EngValue) ^ 0.5))
                        End If
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                End Select
                '  Compute D
            Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Q
                ' Qa holds the trial discharge compared against the target WeirQ(0) in the search
                ' loops.
                Dim Qa As Single
                Select Case WeirType(Sc)
                    '       Rectangular
                    Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                        ' The exponent 0.667 approximates 2/3 to invert Q = C·L·D^1.5. For
                        ' example, Q = 33.3, C = 3.33 and L = 10 give D = 1. Unlike the
                        ' depth-driven branch, this branch makes no SI conversion.
                        D = (WeirQ(0).EngValue / (WeirCoeff(Sc) * WeirL(Sc).EngValue)) ^ 0.667
                        WeirArea(0).EngValue = D * WeirL(Sc).EngValue
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirTopWid(0).EngValue = WeirL(Sc).EngValue
                        WeirDepth(0).EngValue = D

                        '       Compound
                    Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                        ' Flow is first assumed to pass only through the notch. If that depth
                        ' exceeds Weira, the wider section also carries flow and the closed form
                        ' no longer holds, so depth is searched instead.
                        D = (WeirQ(0).EngValue / (WeirCoeff(Sc) * Weirx(Sc).EngValue)) ^ 0.667 'Q = 3.33(x)H^1.5
                        WeirTopWid(0).EngValue = Weirx(Sc).EngValue
                        WeirArea(0).EngValue = D * Weirx(Sc).EngValue
                        'Modify - increment to .01
                        If D > Weira(Sc).EngValue Then
                            ' The search stops at the first depth whose discharge is within 0.01
                            ' of the target or above it. If none is found, the For loop leaves D
                            ' one step past WeirD, and the range check below reports it.
                            For D = Weira(Sc).EngValue + 0.01 To WeirD(Sc).EngValue Step 0.01
                                Qa = WeirCoeff(Sc) * Weirx(Sc).EngValue * D ^ 1.5
                                Qa = Qa + WeirCoeff(Sc) * (WeirL(Sc).EngValue - Weirx(Sc).EngValue) * (D - Weira(Sc).EngValue) ^ 1.5
                                ' Modify- change criteria from 0.05 to 0.01
                                If Abs(Qa - WeirQ(0).EngValue) <= 0.01 Or Qa >= WeirQ(0).EngValue Then Exit For
                            Next D
                            WeirTopWid(0).EngValue = WeirL(Sc).EngValue
                            ' The area is the full notch rectangle x·a plus the whole width L
                            ' above Weira.
                            WeirArea(0).EngValue = Weirx(Sc).EngValue * Weira(Sc).EngValue + (D - Weira(Sc).EngValue) * WeirL(Sc).EngValue
                        End If
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirDepth(0).EngValue = D
                        '        Circular
                    Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                        ' Each trial depth reruns the angle search of up to 628 steps. The result
                        ' is therefore the first 0.01 depth whose discharge meets or nearly meets
                        ' the target.
                        For D = 0.01 To WeirD(Sc).EngValue Step 0.01
                            Por = 0.01
                            Do
                                Lo = WeirL(Sc).EngValue * 0.5 * (1 - Cos(Por * 0.5))
                                If Lo >= D Then
                                    WeirArea(0).EngValue = WeirL(Sc).EngValue * WeirL(Sc).EngValue * 0.125 * (Por - Sin(Por))
                                    WeirTopWid(0).EngValue = 2 * (Lo * (WeirL(Sc).EngValue - Lo)) ^ 0.5
                                    Exit Do
                                End If
                                Por = Por + 0.01
                            Loop Until Por > 6.28F
                            Qa = WeirCoeff(Sc) * WeirArea(0).EngValue * D ^ 0.5
                            ' Modify- change criteria from 0.05 to 0.01
                            If Abs(Qa - WeirQ(0).EngValue) <= 0.01 Or Qa >= WeirQ(0).EngValue Then Exit For
                        Next D
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirDepth(0).EngValue = D
                        '        V-Notch
                    Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                        ' The exponent 0.4 inverts D^2.5. For example, C = 2.54 (sharp 90° notch)
                        ' and Q = 2.54 give D = 1.
                        D = (WeirQ(0).EngValue / WeirCoeff(Sc)) ^ 0.4
                        WeirArea(0).EngValue = D ^ 2 * Tan(WeirL(Sc).EngValue * 0.5 * Pi / 180)
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirTopWid(0).EngValue = 2 * D * Tan(WeirL(Sc).EngValue * 0.5 * Pi / 180)
                        WeirDepth(0).EngValue = D
                        '
                        '        Trapezoidal
                    Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                        ' Only overshoot ends this search, so D is rounded up to the first 0.01
                        ' step whose discharge reaches the target.
                        For D = 0.01 To WeirD(Sc).EngValue Step 0.01
                            Qa = WeirCoeff(Sc) * (WeirL(Sc).EngValue + 0.8 * D * Weirz(Sc)) * D ^ 1.5
                            If Qa >= WeirQ(0).EngValue Then Exit For
                        Next D
                        WeirArea(0).EngValue = WeirL(Sc).EngValue * D + Weirz(Sc) * D ^ 2
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                        WeirTopWid(0).EngValue = WeirL(Sc).EngValue + 2 * Weirz(Sc) * D
                        WeirDepth(0).EngValue = D
                        '
                        '     Proportional
                    Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                        ' This inverts the linear proportional law: D = Q/(C·√a·L) + 0.333a. For C
                        ' = 4.96, a = 0.25, L = 1 and Q = 0.62: 0.62/2.48 = 0.25, plus 0.083,
                        ' gives D ≈ 0.333, which is above a.
                        D = WeirQ(0).EngValue / (WeirCoeff(Sc) * Weira(Sc).EngValue ^ 0.5 * WeirL(Sc).EngValue)
                        D = D + Weira(Sc).EngValue * 0.333
                        WeirDepth(0).EngValue = D
                        If D <= Weira(Sc).EngValue Then
                            WeirArea(0).EngValue = WeirL(Sc).EngValue * D
                            WeirTopWid(0).EngValue = WeirL(Sc).EngValue
                        Else
                            WeirArea(0).EngValue = WeirL(Sc).EngValue * Weira(Sc).EngValue
                        End If
                        If D > Weira(Sc).EngValue Then
                            For Ob = Weira(Sc).EngValue To D Step 0.01 'Modify - step size to 0.01
                                WeirArea(0).EngValue = WeirArea(0).EngValue + WeirL(Sc).EngValue * (1 - 0.315 * Atan(((Ob - Weira(Sc).EngValue) / Weira(Sc).EngValue) ^ 0.5)) * 0.01
                            Next Ob
                            WeirTopWid(0).EngValue = WeirL(Sc).EngValue * (1 - 0.315 * Atan(((D - Weira(Sc).EngValue) / Weira(Sc).EngValue) ^ 0.5))
                        End If
                        WeirVel(0).EngValue = WeirQ(0).EngValue / WeirArea(0).EngValue
                End Select
                ' The check runs only in known-Q mode. On failure it exits before the energy line
                ' is computed, so WeirEGL(0) keeps the zero set at the start.
                If WeirDepth(0).EngValue > WeirD(Sc).EngValue Or WeirDepth(0).EngValue < 0 Then
                    Msg = My.Resources.Module5_Computed_depth_exceeds_Total_Depth__Try_smaller_Q_or_larger_Total_Depth_
                    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Calculation_Error)
                    ErrorCalcStop = True
                    Exit Sub
                End If
        End Select
        ' The energy grade line is the depth plus the velocity head V²/(2g), using the shared
        ' constant g.
        WeirEGL(0).EngValue = WeirDepth(0).EngValue + WeirVel(0).EngValue ^ 2 / (2 * g)
    End Sub

    ''' <summary>
    ''' Returns the coefficient by weir type. Rectangular, compound and V-notch weirs also depend on
    ''' whether the crest is sharp. A type matched by no Case returns the Function's default of
    ''' zero.
    ''' </summary>
    Function GetWeirCoeff() As Single

        Select Case WeirType(Sc)
            ' Coefficient for Rectangular or Compound Weir
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_Compound
                If WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.ExpressApp_Sharp Then
                    GetWeirCoeff = 3.33
                Else
                    GetWeirCoeff = 2.6
                End If

                ' Coefficient for Circular Weir
            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                GetWeirCoeff = 3.33

                ' Coefficient for V-Notch
            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                If WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.ExpressApp_Sharp Then
                    ' The half-angle tangent is built into the V-notch coefficient. A sharp 90°
                    ' notch therefore gets 2.54, and a 60° notch gets 2.54·tan 30° ≈ 1.47.
                    GetWeirCoeff = 2.54 * Tan(WeirL(Sc).EngValue * 0.5 * pi / 180)
                Else
                    GetWeirCoeff = 2.3 * Tan(WeirL(Sc).EngValue * 0.5 * pi / 180)
                End If

                ' Coefficient for Trapezoidal Weir
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                GetWeirCoeff = 3.1

                ' Coefficient for Proportional Weir
            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                GetWeirCoeff = 4.96
        End Select
    End Function
End Module
