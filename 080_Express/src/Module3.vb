' Sizes storm-drain inlets and works out how much of an approaching flow each one captures (QC),
' how much bypasses (QBY), and how deep and wide the water stands at the inlet and in the gutter.
' INLETCALC is the entry point. It copies the inlet index and total flow into the module fields J
' and TOTQ, sets DepSlope, and then branches on inlet type and on sag versus on-grade placement.
' The depth searches SPREADCALC, GutterCalc, SpreadDrop, BypSpread and BypSpreadDrop read those
' fields and write their results back into shared arrays and values, so they only give consistent
' answers after INLETCALC has set them. GutterCalc and SpreadDrop also leave a frontal flow share
' in Eo, which the interception formulas read right after they run.
Option Strict Off
Option Explicit On
Module Module3
    ''' <summary>
    ''' Frontal share of the approach flow. GutterCalc sets it to the gutter section's flow over
    ''' TOTQ, and SpreadDrop sets it to the grate width over the gutter width plus I*G. INLETCALC
    ''' reads it immediately after one of them runs.
    ''' </summary>
    Dim Eo As Single
    ''' <summary>
    ''' Flow that the depth searches must reach. INLETCALC sets it from its argument. The
    ''' combination on-grade branch lowers it for a while to the flow left for the grate, then
    ''' restores it.
    ''' </summary>
    Dim TOTQ As Single
    ''' <summary>
    ''' Slope across the gutter section used by SPREADCALC and by the sag spread formulas. INLETCALC
    ''' derives it from the depression, from INSW, or from INSX for drop and slotted inlets.
    ''' </summary>
    Dim DepSlope As Single

    ''' <summary>
    ''' Index of the inlet being calculated, copied from SC at the start of INLETCALC. BypSpread and
    ''' BypSpreadDrop take their geometry from SC but their target flow from QBY(J), so SC and J
    ''' must name the same inlet.
    ''' </summary>
    Dim J As Short

    ''' <summary>
    ''' Finds the depth and spread of the bypass flow QBY(J) by raising a trial depth until the
    ''' gutter formula carries it, then writes GDepth and GSpread.
    ''' </summary>
    Public Sub BypSpread()
        'ASSUMES THAT FLOW IS DIVIDED NOT KNOWN IF NOT
        Dim I As Single, Q As Single, QP As Single
        Dim DEP As Single, DEPE As Single 'DEPE IS EFF DEPTH

        Dim SP, SINC As Single

        ' *********** THIS LOOP SEARCHES FOR MAXIMUM DEPTH *********
        If GoMetric Then
            ' The step sets the resolution. The first depth whose capacity reaches the bypass flow
            ' is kept, so the result can overshoot by up to one step.
            SP = 0.001 ' check size of loop step
        Else
            SP = 0.01
        End If

        ' SINC is the depth gained across the gutter width at slope INSW. For INSW 0.08 and a
        ' width of 2 it is 0.16, and any trial depth below that keeps the water inside the gutter.
        SINC = INSW(SC) * INGW(SC).EngValue
        For I = SP To 5 Step SP
            DEP = I
            DEPE = I - SINC 'DEPE = Depth EFFECTIVE
            ' Below SINC only the gutter carries flow. Above it, the excess depth DEPE carries the
            ' roadway part QP at slope INSX, and the gutter carries the difference between the
            ' full-depth and excess-depth terms.
            If DEPE < 0 Then
                DEPE = 0
                QP = 0
                Q = GutterKc * (DEP ^ 2.67) * (INGS(SC) ^ 0.5)
                Q = Q / (GUTTERNV(SC) * INSW(SC))
            Else
                QP = GutterKc * (DEPE ^ 2.67) * (INGS(SC) ^ 0.5)
                QP = QP / (GUTTERNV(SC) * INSX(SC))
                Q = GutterKc * ((DEP ^ 2.67) - (DEPE ^ 2.67)) * (INGS(SC) ^ 0.5)
                Q = Q / (GUTTERNV(SC) * INSW(SC))
            End If

            ' Stops at the first depth that carries the bypass flow. If no depth up to 5 does, the
            ' last trial depth stands.
            If Q + QP >= QBY(J) Then Exit For
        Next I

        ' *******************************************************
        If DEPE > 0 Then
            'depression exists
            GSpread = (DEPE / INSX(SC)) + INGW(SC).EngValue
        Else
            ' When water stays in the gutter, spread is depth over INSW. Otherwise it is DEPE/INSX
            ' plus the gutter width; for example, DEPE 0.09 at INSX 0.02 with a width of 2 gives
            ' 6.5.
            GSpread = DEP / INSW(SC)
        End If
        GDepth = DEP
    End Sub

    ''' <summary>
    ''' Finds the bypass depth for a drop inlet by treating the approach as a trapezoidal channel.
    ''' Its bottom is the gutter width and both sides rise at 1/INSW horizontal per vertical.
    ''' Manning's equation is stepped in depth until it carries QBY(J), and the result goes to
    ''' GDepth and GSpread.
    ''' </summary>
    Public Sub BypSpreadDrop()
        Dim I As Single, Q As Single, DC As Single
        Dim Dep As Single, De As Single
        Dim SP As Single, X As Single, G As Single

        ' *********** THIS LOOP SEARCHES FOR MAXIMUM DEPTH *********
        If GoMetric Then
            SP = 0.001 ' check size of loop step
        Else
            SP = 0.01
        End If

        For I = SP To 10 * SIFeet Step SP
            G = 1 / INSW(SC)
            DC = INGW(SC).EngValue
            ' Wetted perimeter is the bottom plus two sloping sides of length I*sqrt(1+G^2), and
            ' Dep is the flow area. For a width of 2, INSW 0.5 (G 2) and I 0.5, the area is 1.5
            ' and the perimeter about 4.24, giving a hydraulic radius of about 0.35.
            X = DC + 2 * I * (1 + G ^ 2) ^ 0.5
            Dep = DC * I + G * I ^ 2
            ' X becomes the hydraulic radius, then is raised to 0.67 and multiplied by the root of
            ' the slope, the area and ManEq over roughness to give the discharge.
            X = Dep / X
            X = X ^ 0.67
            X = X * INGS(SC) ^ 0.5
            X = X * Dep
            X = X * ManEq / GUTTERNV(SC)
            If X >= QBY(J) Then Exit For

        Next I
        ' *******************************************************
        GSpread = (2 * I / INSX(SC)) + INGW(SC).EngValue
        GDepth = I
    End Sub

    ''' <summary>
    ''' Copies each positive geometry value of inlet SC into the matching D default. Zero or
    ''' negative entries leave the earlier default in place, so repeated calls carry the last known
    ''' dimensions forward.
    ''' </summary>
    Public Sub SetInletDefaults()
        If INL(SC).EngValue > 0 Then
            DInletLength = INL(SC).EngValue
        End If
        If INTH(SC).EngValue > 0 Then
            DThroatHt = INTH(SC).EngValue
        End If
        If GAREA(SC).EngValue > 0 Then
            DGrateArea = GAREA(SC).EngValue
        End If
        If GTW(SC).EngValue > 0 Then
            DGrateWidth = GTW(SC).EngValue
        End If
        If GTL(SC).EngValue > 0 Then
            DGrateLength = GTL(SC).EngValue
        End If
        If INSW(SC) > 0 Then
            DSw = INSW(SC)
        End If
        If INSX(SC) > 0 Then
            DSx = INSX(SC)
        End If
        If DEPINL(SC).EngValue > 0 Then
            DDepression = DEPINL(SC).EngValue
        End If
        If INGW(SC).EngValue > 0 Then
            DGutterWidth = INGW(SC).EngValue
        End If
        If GUTTERNV(SC) > 0 Then
            DGutterNv = GUTTERNV(SC)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same trapezoid Manning search as BypSpreadDrop, but on the full flow TOTQ for inlet
    ''' J. It writes InletSpread and InletDepth, then sets the gutter velocity and the Eo used by
    ''' the drop grate on-grade branch.
    ''' </summary>
    Public Sub SpreadDrop()
        'used to bypypass spread on grade for drop inlest
        Dim I As Single, Q As Single, DC As Single
        Dim Dep As Single, De As Single
        Dim SP As Single, X As Single, G As Single

        ' *********** THIS LOOP SEARCHES FOR MAXIMUM DEPTH *********
        If GoMetric Then
            SP = 0.001 ' check size of loop step
        Else
            SP = 0.01
        End If

        For I = SP To 10 * SIFeet Step SP
            G = 1 / INSW(J)
            DC = INGW(J).EngValue
            X = DC + 2 * I * (1 + G ^ 2) ^ 0.5
            Dep = DC * I + G * I ^ 2
            X = Dep / X
            X = X ^ 0.67
            X = X * INGS(J) ^ 0.5
            X = X * Dep
            X = X * ManEq / GUTTERNV(J)
            If X >= TOTQ Then Exit For

        Next I
        ' *******************************************************
        InletSpread(J) = (2 * I / INSX(J)) + INGW(J).EngValue
        InletDepth(J) = I
        ' Dep still holds the flow area from the last loop pass, so this is flow over area.
        GutterVel = TOTQ / Dep
        ' Eo is the grate width divided by the gutter width plus I*G at the found depth. INLETCALC
        ' treats this as the share of flow captured frontally.
        Eo = GTW(J).EngValue / (INGW(J).EngValue + (I * G))

    End Sub

    ''' <summary>
    ''' Computes QC, QBY, inlet and gutter depth and spread for inlet SC carrying total flow Q,
    ''' dispatching on InlType and INLSAG. Q is only read. A runtime error jumps to the handler,
    ''' which shows a message and sets ErrorCalcStop True; a normal finish sets it False.
    ''' </summary>
    Public Sub INLETCALC(ByRef Q As Single)
        'Q is the total flow

        Dim I, u As Single

        Dim DC, DE, DeV, DL, DS, GL, SF, WD, EG As Single
        Dim Dep, SFC, Y, DG, DW, A, PW, P, QG As Single
        Dim DeG, WG, DS2, QK, GZ, GC, HT, GA, GF, DGN As Single
        Dim EQO, DG2, A2, WP, E2, QG2, DS4 As Single

        Dim DW2, DN, DW3, DEP3, DEP4 As Single

        Dim BINC As Single

        Dim DGE, QB, DS3 As Single
        Dim Incress As Single

        Dim K, E, W, SP As Single

        ' Depth step for the combination sag search.
        BINC = 0.01

        ' J and TOTQ must be set before any helper runs, because every helper reads them.
        J = SC
        TOTQ = Q
        On Error GoTo InletCalcErr
        ' With a depression, DepSlope is INSX plus the depression (divided by InchPerFt) spread
        ' over the gutter width. With INSX 0.02, a depression of 2, InchPerFt of 12 and a width of
        ' 2, DepSlope is about 0.103 and DeV about 0.167. Without one, DeV is the extra depth
        ' (INSW - INSX)*width from the steeper gutter.
        If DEPINL(J).EngValue <> 0 Then
            DepSlope = INSX(J) + (DEPINL(J).EngValue / InchPerFt / INGW(J).EngValue)
            DeV = DEPINL(J).EngValue / InchPerFt
        Else
            DepSlope = INSW(J)
            DeV = INSW(J) * INGW(J).EngValue
            DeV = DeV - (INSX(J) * INGW(J).EngValue)
        End If
        ' Drop curb, drop grate and slotted inlets ignore any depression: their spread uses INSX
        ' and DeV is zero.
        If InlType(J) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(J) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Or InlType(J) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
            DepSlope = INSX(J)
            DeV = 0
        End If

        Select Case (InlType(J))
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted
                Select Case (INLSAG(J))
                    Case ExpressEnums.EnumINLSAG.ExpressApp_Sag
                        'Utilizes depth instead of Spread method
                        QC(J) = TOTQ
                        QBY(J) = 0
                        INGS(J) = 0
                        If GTL(J).EngValue > 0 Then
                            ' With a known length, the depth is the larger of a weir depth
                            ' (Q/(2.48 L))^0.67 and an orifice head through an area of
                            ' 0.8*L*width.
                            DN = (TOTQ / (2.48 * GTL(J).EngValue)) ^ 0.67
                            DC = (TOTQ / (0.8 * GTL(J).EngValue * GTW(J).EngValue)) ^ 2
                            DC = DC / (2 * g)
                            If DN > DC Then
                                InletDepth(J) = DN
                                GutterDepth(J) = DN
                            Else
                                InletDepth(J) = DC
                                GutterDepth(J) = DC
                            End If
                        Else
                            ' With no length, the length is solved from DesignD: the weir form up
                            ' to a design depth of 0.4, the orifice form above it.
                            If DesignD <= 0.4 Then
                                GTL(J).EngValue = TOTQ / (2.48 * DesignD ^ 1.5)
                            Else
                                GTL(J).EngValue = TOTQ / (0.8 * GTW(J).EngValue * ((2 * g * DesignD) ^ 0.5))
                            End If
                            DN = DesignD
                            InletDepth(J) = DN
                            GutterDepth(J) = DN
                        End If
                        'used to create valid Inle Depth error message
                        InletSpread(J) = DN / DepSlope
                        GutterSpread(J) = InletSpread(J)
                        GutterVel = 0
                        ' Unlike the other sag branches, the bypass depth and spread take the
                        ' inlet's own values rather than zero.
                        GDepth = InletDepth(J)
                        GSpread = GutterSpread(J)

                    Case Else
                        'normal
                        ' solve for DI the depth that will carry to grade flow QBY
                        ' the greatest unit discharge while maintaining at grade flow above the 2f/s limit

                        ' solve for QBY with orifice equation
                        K = 1 / INSX(J)
                        ' E is an exponent fitted in the grade INGS and K, the reciprocal of INSX.
                        ' DL is the length that would capture the whole flow.
                        E = 0.207 - (19.084 * INGS(J) ^ 2)
                        E = E + (2.613 * INGS(J)) - (0.0001 * K ^ 2)
                        E = E + (0.007 * K) - (0.049 * INGS(J) * K)
                        DL = 0.706 * (TOTQ ^ 0.442) * (INGS(J) ^ E) * (K ^ 0.849)
                        DL = DL / (GUTTERNV(J) ^ 0.384)
                        ' An unknown length takes DL, and a length at or above DL drives the
                        ' bypass term to zero. So QBY only appears when the slot is shorter than
                        ' DL.
                        If GTL(J).EngValue <= 0 Then
                            GTL(J).EngValue = DL
                        End If
                        If GTL(J).EngValue > DL Then DL = GTL(J).EngValue
                        ' For a length of half DL, 0.5^1.769 is about 0.293, so QBY is about 0.27
                        ' of TOTQ.
                        QBY(J) = 0.918 * TOTQ * (1 - (GTL(J).EngValue / DL)) ^ 1.769 'Changed 1.584 to 1.769 per release: Express_9.15.01
                        QC(J) = TOTQ - QBY(J)

                        ' GutterCalc runs on the full approach flow, so the inlet spread and depth
                        ' are those of the approach gutter.
                        GutterCalc()
                        InletSpread(J) = GutterSpread(J)
                        InletDepth(J) = GutterDepth(J)

                        ' The downstream spread is only searched when something bypasses;
                        ' otherwise it is reported as zero.
                        If QBY(J) > 0 Then
                            BypSpread()

                            'summary sheet information
                        Else
                            GDepth = 0
                            GSpread = 0
                        End If
                End Select

            Case ExpressEnums.EnumInlType.ExpressApp_Curb, ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                Select Case (INLSAG(J))
                    Case ExpressEnums.EnumINLSAG.ExpressApp_Sag

                        'SAG INLET
                        Do
' Any length below one SIFeet, given or computed, is raised to one SIFeet and the pass repeats, so
' the depth matches that length.
LS1:
                            QC(J) = TOTQ
                            QBY(J) = 0
                            GDepth = 0
                            GSpread = 0
                            INGS(J) = 0
                            If INL(J).EngValue > 0 Then
                                ' A depressed or steeper gutter uses Cw with an effective length
                                ' of L + 1.8*width. If that depth exceeds the throat height plus
                                ' twice DeV, or the opening is longer than 12 SIFeet, the plain
                                ' weir with CWw and L alone is used.
                                If DEPINL(J).EngValue <> 0 Or INSW(J) > INSX(J) Then
                                    DN = (TOTQ / (Cw * (INL(J).EngValue + 1.8 * INGW(J).EngValue))) ^ 0.67
                                    If DN > ((INTH(J).EngValue / InchPerFt) + DeV + DeV) Or INL(J).EngValue > 12 * SIFeet Then
                                        DN = (TOTQ / (CWw * INL(J).EngValue)) ^ 0.67
                                    End If
                                Else
                                    DN = (TOTQ / (CWw * (INL(J).EngValue))) ^ 0.67
                                End If
                                ' DC is measured from the depressed flow line, hence the added
                                ' DeV.
                                DC = DN + DeV
                                'END ACOUSTIC BARRIER MANNING EQ

                                'CHECK AGAINST TAKEOUT VELOCITY WEIR EQUATION IN APPENDIX A
                                If (DC * InchPerFt) > INTH(J).EngValue Then
                                    DE = ((TOTQ / (0.67 * INL(J).EngValue * ((INTH(J).EngValue / InchPerFt) + DeV))) ^ 2)
                                    DE = DE / (2 * g)
                                    DE = DE + (((INTH(J).EngValue / InchPerFt) + DeV) * 0.5)

                                    If DE > (1.4 * INTH(J).EngValue / InchPerFt + DeV) Then
                                        DC = DE
                                    ElseIf DE > DC Then
                                        DC = DE
                                    End If
                                End If


                            Else    '********  WHEN INLET OPENING NOT KNOWN

                                'ACOUSTIC BARRIER MANNING EQ
                                If DEPINL(J).EngValue <> 0 Or INSW(J) > INSX(J) Then
                                    ' With an unknown length, solve for the length that passes
                                    ' TOTQ at a depth equal to the throat height (less DeV in the
                                    ' depressed form), and take that height as the depth.
                                    INL(J).EngValue = (TOTQ / (Cw * ((INTH(J).EngValue / InchPerFt) - DeV) ^ 1.5)) - _
                                                      (1.8 * INGW(J).EngValue)
                                    DC = INTH(J).EngValue / InchPerFt
                                Else
                                    INL(J).EngValue = TOTQ / (CWw * (INTH(J).EngValue / InchPerFt) ^ 1.5)
                                    DC = INTH(J).EngValue / InchPerFt
                                End If
                                'END ACOUSTIC BARRIER MANNING EQ

                            End If

                            If INL(J).EngValue >= (1 * SIFeet) Then Exit Do

                            INL(J).EngValue = 1 * SIFeet

                        Loop
                        'CHECK AGAINST TAKEOUT VELOCITY WEIR EQUATION IN APPENDIX A
                        ' Takeout  velocity < 5.0 FPS
                        DE = DepSlope * INGW(J).EngValue

                        ' DE is the depth at the outer gutter edge at DepSlope. Deeper water
                        ' spreads onto the roadway at INSX beyond the gutter width.
                        Select Case (DC)
                            Case Is <= DE
                                InletSpread(J) = DC / DepSlope
                            Case Else
                                DG = DC - DE
                                InletSpread(J) = INGW(J).EngValue + (DG / INSX(J))
                        End Select

                        InletDepth(J) = DC

                        ' Removes the depression and restores the normal gutter drop (INSW -
                        ' INSX)*width. Without a depression DeV equals that drop, so gutter depth
                        ' equals DC. Negative results become zero.
                        GutterDepth(J) = (DC - DeV + ((INSW(J) - INSX(J)) * INGW(J).EngValue))
                        If GutterDepth(J) < 0 Then GutterDepth(J) = 0
                        W = INSW(J) * INGW(J).EngValue
                        Select Case (GutterDepth(J))
                            Case Is <= W
                                GutterSpread(J) = GutterDepth(J) / INSW(J)
                            Case Else
                                DG = GutterDepth(J) - W
                                GutterSpread(J) = INGW(J).EngValue + (DG / INSX(J))
                        End Select
                    Case Else    'ON GRADE CURB INLET SPREAD CALCULATION


                        ' SPREADCALC sets the inlet spread and depth, and through GutterCalc also
                        ' Eo and GutterVel, for the curb formulas.
                        SPREADCALC()

                        'CURB CAP METHOD FOR ESTIMATING FLOW OVER INLET
                        SF = INSX(J) + (Eo * (DepSlope - INSX(J)))
                        DN = CurbK * (TOTQ ^ 0.42) * (INGS(J) ^ 0.3)
                        DN = DN * ((1 / (NVI * SF)) ^ 0.6)
                        ' An unknown length takes the full-capture length; a given length below
                        ' one SIFeet is raised to one SIFeet.
                        If INL(J).EngValue = 0 Then
                            INL(J).EngValue = DN
                        ElseIf INL(J).EngValue < 1 * SIFeet Then
                            INL(J).EngValue = 1 * SIFeet
                        End If

                        If INL(J).EngValue > DN Then DN = INL(J).EngValue
                        ' Efficiency is 1 - (1 - L/LT)^1.8, with LT at least L. For L/LT of 0.5 it
                        ' is about 0.71, and a length of LT gives 1.
                        DC = 1 - ((1 - (INL(J).EngValue / DN)) ^ 1.8)
                        ' With neither a throat height nor a depression, the curb captures
                        ' nothing.
                        If INTH(J).EngValue = 0 And DEPINL(J).EngValue = 0 Then
                            QC(J) = 0
                        Else
                            QC(J) = TOTQ * DC
                        End If

                        QBY(J) = TOTQ - QC(J)
                        If QBY(J) < 0 Then QBY(J) = 0
                        ' Recomputes gutter depth, spread and velocity on the full approach flow
                        ' before the bypass search.
                        GutterCalc()

                        If QBY(J) > 0 Then
                            BypSpread()
                        Else
                            GDepth = 0
                            GSpread = 0
                        End If
                End Select

            Case ExpressEnums.EnumInlType.ExpressApp_Grate

                Select Case (INLSAG(J))
                    Case ExpressEnums.EnumINLSAG.ExpressApp_Sag
                        'MANNING EQUATION SAG USING DEPTH

                        'This method assumes gutter flow doe not effect efficiency of grate

                        INGS(J) = 0
                        ' An unknown grate area is sized so that an orifice with coefficient 0.67
                        ' passes TOTQ at DesignD.
                        If GAREA(J).EngValue = 0 Then
                            GAREA(J).EngValue = TOTQ / (0.67 * ((2 * g * DesignD) ^ 0.5))
                        End If

                        ' DN is the orifice head. SP is the weir perimeter that would pass the
                        ' orifice's flow at a depth of one SIFeet.
                        DN = (TOTQ / (0.67 * GAREA(J).EngValue)) ^ 2
                        DN = DN / (2 * g)
                        DL = 0.67 * GAREA(J).EngValue * ((2 * g * (1 * SIFeet)) ^ 0.5)
                        SP = DL / (CWw * ((1 * SIFeet) ^ 1.5)) 'GRATE PERIMETER

                        'ASSUME GRATE LENGTH IS ADEQUTE TO ENSUER AREA IS MET
                        If GTL(J).EngValue = 0 Then
                            GTL(J).EngValue = (SP - (2 * GTW(J).EngValue))
                            If GTL(J).EngValue <= 0 Then
                                GTL(J).EngValue = (1 * SIFeet)
                            End If
                        End If

                        'WEIR EQ
                        DC = (TOTQ / (CWw * ((2 * GTW(J).EngValue) + _
                                        GTL(J).EngValue))) ^ 0.667
                        ' The weir perimeter counts two widths and one length, and the larger of
                        ' the weir and orifice depths governs.
                        If DC > DN Then DN = DC

                        DE = DepSlope * INGW(J).EngValue
                        Select Case (DN)
                            Case Is <= DE
                                InletSpread(J) = DN / DepSlope
                            Case Else
                                DG = DN - DE
                                InletSpread(J) = INGW(J).EngValue + (DG / INSX(J))
                        End Select

                        InletDepth(J) = DN
                        GutterDepth(J) = DN - DeV + ((INSW(J) - INSX(J)) * INGW(J).EngValue)
                        W = INSW(J) * INGW(J).EngValue
                        Select Case (GutterDepth(J))
                            Case Is <= W
                                GutterSpread(J) = GutterDepth(J) / INSW(J)
                            Case Else
                                DG = GutterDepth(J) - W
                                GutterSpread(J) = INGW(J).EngValue + (DG / INSX(J))
                        End Select

                        QC(J) = TOTQ
                        QBY(J) = 0

                        GDepth = 0
                        GSpread = 0
                    Case Else     'ON GRADE

                        'Check to assume gutter depth in 'appendix C spreadsheets
                        SPREADCALC()

                        'INPUT GRATE LENGTH IF NOT SPECIFIED
                        'First element sets need grate length method
                        'Second element checks to set Grate length equal to ratio of grate width for single condition inlet
                        If GTL(J).EngValue = 0 Then
                            ' An unknown grate length is the weir perimeter needed at the inlet
                            ' depth less two widths, floored at one SIFeet.
                            DE = TOTQ / (CWw * (InletDepth(J) ^ 1.5)) '  length of 100 perimeter grate with gutter (in FT)
                            DC = DE - (2 * GTW(J).EngValue) ' length of 100 perimeter grate with out gutter (in FT)
                            If DC <= 0 Then
                                DC = (1 * SIFeet)
                            End If
                            GTL(J).EngValue = DC
                        End If

                        ' Side-flow coefficient, with a separate value for metric units.
                        If GoMetric Then
                            Incress = 0.0828
                        Else
                            Incress = 0.15
                        End If

                        ' The side-flow ratio is Rs = 1/(1 + Incress*V^1.8/(INSX*L^2.3)), and QC =
                        ' TOTQ*(Eo + Rs*(1-Eo)), counting all frontal flow as captured. For V 3, L
                        ' 2, INSX 0.02 and Incress 0.15, Rs is about 0.08, so with Eo 0.6 about
                        ' 0.63 of TOTQ is captured.
                        A = INSX(J)
                        A2 = A * (GTL(J).EngValue ^ 2.3)
                        A2 = 1 + (Incress * (GutterVel ^ 1.8) / A2)
                        A2 = 1 / A2
                        QC(J) = TOTQ * ((Eo * 1) + (A2 * (1 - Eo)))

                        ' Eo can exceed 1 when the gutter search stops inside the gutter, which
                        ' would push QC above TOTQ, so it is capped.
                        If QC(J) > TOTQ Then QC(J) = TOTQ
                        QBY(J) = TOTQ - QC(J)

                        GutterCalc()

                        If QBY(J) > 0 Then
                            BypSpread()
                        Else
                            GDepth = 0
                            GSpread = 0
                        End If
                End Select


            Case ExpressEnums.EnumInlType.ExpressApp_Combination


                Select Case (INLSAG(J))
                    Case ExpressEnums.EnumINLSAG.ExpressApp_Sag
                        'MANNING EQUATION SAG USING DEPTH
                        '  maximize manning or grate in terms of add nothing to meet one
                        '  of the conditions minimum

                        INGS(J) = 0
                        ' Grate geometry is set up as in the sag grate case, and an unknown curb
                        ' length takes the grate length.
                        If GAREA(J).EngValue = 0 Then
                            GAREA(J).EngValue = TOTQ / (0.67 * ((2 * g * DesignD) ^ 0.5))
                        End If
                        DL = 0.67 * GAREA(J).EngValue * ((2 * g * (1 * SIFeet)) ^ 0.5)
                        SP = DL / (CWw * ((1 * SIFeet) ^ 1.5)) 'GRATE PERIMETER

                        If GTL(J).EngValue = 0 Then
                            GTL(J).EngValue = (SP - (2 * GTW(J).EngValue))
                        End If

                        If GTL(J).EngValue <= 0 Then
                            GTL(J).EngValue = (1 * SIFeet)
                        End If

                        'ASSUMES CAPACITY OF CURB WHEN NOT KNOWN
                        If INL(J).EngValue = 0 Then
                            INL(J).EngValue = GTL(J).EngValue
                        End If

                        ' Steps depth by BINC up to 5. Grate capacity is the smaller of the weir
                        ' and orifice flows, and DC is zeroed as a flag when the orifice controls.
                        For I = BINC To 5 Step BINC
                            DC = CWw * ((2 * GTW(J).EngValue) + _
                                        GTL(J).EngValue) * (I ^ 1.5)

                            DG = 0.67 * GAREA(J).EngValue * ((2 * g * I) ^ 0.5)

                            If DC < DG Then
                                SP = DC
                            Else
                                SP = DG
                                DC = 0
                            End If

                            ' The curb adds flow only under grate orifice control with depth above
                            ' DeV. It uses weir flow on the depth above DeV up to 1.4 throat
                            ' heights, and orifice flow on the head to mid-opening beyond that.
                            If (I > DeV And DC = 0) Then
                                DS = I - DeV
                                If (I <= (INTH(J).EngValue * 1.4 / InchPerFt)) Then
                                    If DEPINL(J).EngValue <> 0 Or INSW(J) > INSX(J) Then
                                        If INL(J).EngValue <= 12 * SIFeet Then
                                            SP = SP + (Cw * (INL(J).EngValue + 1.8 * INGW(J).EngValue) * (DS ^ 1.5))
                                        Else
                                            SP = SP + (CWw * INL(J).EngValue * (DS ^ 1.5))
                                        End If
                                    Else
                                        SP = SP + (CWw * INL(J).EngValue * (DS ^ 1.5))
                                    End If
                                Else
                                    SP = SP + (0.67 * (INTH(J).EngValue / InchPerFt) * INL(J).EngValue * ((2 * g * (I - (0.5 * INTH(J).EngValue / InchPerFt))) ^ 0.5))
                                End If
                            End If

                            ' The first depth whose combined capacity reaches TOTQ becomes the
                            ' inlet depth.
                            If SP >= TOTQ Then Exit For
                        Next I
                        InletDepth(J) = I
                        GutterDepth(J) = I - DeV + ((INSW(J) - INSX(J)) * INGW(J).EngValue)

                        DE = DepSlope * INGW(J).EngValue
                        Select Case (I)
                            Case Is <= DE
                                InletSpread(J) = I / DepSlope
                            Case Else
                                DG = I - DE
                                InletSpread(J) = INGW(J).EngValue + (DG / INSX(J))
                        End Select

                        W = INSW(J) * INGW(J).EngValue
                        Select Case (GutterDepth(J))
                            Case Is <= W
                                GutterSpread(J) = GutterDepth(J) / INSW(J)
                            Case Else
                                DG = GutterDepth(J) - W
                                GutterSpread(J) = INGW(J).EngValue + (DG / INSX(J))
                        End Select
                        QC(J) = TOTQ
                        QBY(J) = 0

                        GDepth = 0
                        GSpread = 0
                    Case Else
                        'ON GRADE
                        'First If statement is used to maximize bankrun capacity do to grate capacity in respect to the design depth if 'unknown
                        If INL(J).EngValue > GTL(J).EngValue And GTL(J).EngValue > 0 Then
                            SPREADCALC()
                            SF = INSX(J) + (Eo * (DepSlope - INSX(J)))
                            DC = INL(J).EngValue - GTL(J).EngValue
                            QG2 = TOTQ
                            DL = CurbK * (QG2 ^ 0.42) * (INGS(J) ^ 0.3)
                            DL = DL * ((1 / (NVI * SF)) ^ 0.6)

                            If DC > DL Then DL = DC
                            E = 1 - ((1 - (DC / DL)) ^ 1.8)
                            QB = QG2 * E
                            QG = QG2 - QB
                            If QG < 0 Then QG = 0

                            ' TOTQ is lowered to QG for the grate, and the full-flow spread and
                            ' depth are kept in DE and DG2. Both, and TOTQ, are restored at the
                            ' end.
                            TOTQ = QG
                            DE = InletSpread(J)
                            DG2 = InletDepth(J)

                            ' With nothing left for the grate, the second spread is skipped and Eo
                            ' and GutterVel stay from the full flow. QC then comes from QB alone.
                            If TOTQ > 0 Then SPREADCALC()

                            'SINCE GRATE LENGTH NOT SPECIFIED EQUATE GRATE LENGTH EQUAL TO ONE HALF PORTION OF DESIGN DEPTH COVERED WITH WATER LENGTH
                            If GTL(J).EngValue = 0 Then
                                DN = TOTQ / (CWw * (InletDepth(J) ^ 1.5)) '  length of 100 perimeter grate with gutter (in FT)
                                DC = DN - (2 * GTW(J).EngValue) ' length of 100 perimeter grate with out gutter (in FT)
                                If DC <= 0 Then
                                    DC = (1 * SIFeet)
                                End If
                                GTL(J).EngValue = DC
                            End If

                            If INL(J).EngValue = 0 Then
                                INL(J).EngValue = GTL(J).EngValue
                            End If

                            If GoMetric Then
                                Incress = 0.0828
                            Else
                                Incress = 0.15
                            End If

                            A = INSX(J)
                            A2 = A * (GTL(J).EngValue ^ 2.3)
                            A2 = 1 + (Incress * (GutterVel ^ 1.8) / A2)
                            A2 = 1 / A2
                            QC(J) = TOTQ * ((Eo * 1) + (A2 * (1 - Eo)))

                            ' Grate capture is capped at QG, QB is added, and the total is capped
                            ' at the original flow QG2.
                            If QC(J) > TOTQ Then QC(J) = TOTQ
                            QC(J) = QC(J) + QB

                            If QC(J) > QG2 Then QC(J) = QG2

                            QBY(J) = QG2 - QC(J)

                            InletSpread(J) = DE
                            InletDepth(J) = DG2

                            TOTQ = QG2
                        Else
                            'First else statement used to create displayed a zero condition depth if the grate is not adequate length
                            SPREADCALC()

                            'SINCE GRATE LENGTH NOT SPECIFIED EQUATE GRATE LENGTH EQUAL TO ONE half PORTION OF DESIGN DEPTH COVERED WITH WATER LENGTH
                            If GTL(J).EngValue = 0 Then
                                ' Without a longer curb the inlet is handled as an on-grade grate.
                                ' An unknown curb length then takes the grate length.
                                DN = TOTQ / (CWw * (InletDepth(J) ^ 1.5)) '  length of 100 perimeter grate with gutter (in FT)
                                DC = DN - (2 * GTW(J).EngValue) ' length of 100 perimeter grate with out gutter (in FT)
                                If DC <= 0 Then
                                    DC = (1 * SIFeet)
                                End If
                                GTL(J).EngValue = DC
                            End If

                            If INL(J).EngValue = 0 Then
                                INL(J).EngValue = GTL(J).EngValue
                            End If

                            If GoMetric Then
                                Incress = 0.0828
                            Else
                                Incress = 0.15
                            End If

                            A = INSX(J)
                            A2 = A * (GTL(J).EngValue ^ 2.3)
                            A2 = 1 + (Incress * (GutterVel ^ 1.8) / A2)
                            A2 = 1 / A2
                            QC(J) = TOTQ * ((Eo * 1) + (A2 * (1 - Eo)))

                            If QC(J) > TOTQ Then QC(J) = TOTQ
                            QBY(J) = TOTQ - QC(J)

                        End If

                        ' TOTQ is back to the full flow here, so the gutter values describe the
                        ' approach.
                        GutterCalc()

                        If QBY(J) > 0 Then
                            BypSpread()
                        Else
                            GDepth = 0
                            GSpread = 0
                        End If
                End Select

            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                Select Case (INLSAG(J))
                    Case ExpressEnums.EnumINLSAG.ExpressApp_Sag
                        INGS(J) = 0
                        If GAREA(J).EngValue = 0 Then
                            GAREA(J).EngValue = TOTQ / (0.67 * ((2 * g * DesignD) ^ 0.5))
                        End If

                        'USES WIER EQUATION AT THE MAXIMUM DEPTH OF THE DOWNSTREAM GUTTER SAG EQ ADD LATER
                        DN = (TOTQ / (0.67 * GAREA(J).EngValue)) ^ 2
                        DN = DN / (2 * g)
                        DL = 0.67 * GAREA(J).EngValue * ((2 * g * (1 * SIFeet)) ^ 0.5)
                        SP = DL / (CWw * ((1 * SIFeet) ^ 1.5)) 'GRATE PERIMETER
                        'ASSUME GRATE LENGTH IS ADEQUTE TO ENSUER AREA IS MET
                        If GTL(J).EngValue = 0 And INLSAG(J) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
                            ' Uses half of the perimeter less two widths, and the weir perimeter
                            ' below counts both lengths and both widths.
                            GTL(J).EngValue = (SP - (2 * GTW(J).EngValue)) * 0.5 'taken from 18 ft drop grate case 1 spreadsheet
                            If GTL(J).EngValue <= 0 Then
                                GTL(J).EngValue = (1 * SIFeet)
                            End If
                        End If

                        'WEIR EQ
                        DC = (TOTQ / (CWw * ((2 * GTW(J).EngValue) + _
                                        (2 * GTL(J).EngValue)))) ^ 0.667
                        If DC > DN Then DN = DC

                        ' Spread extends on both sides: twice DN/DepSlope plus the wider of the
                        ' gutter and the grate.
                        InletSpread(J) = DN / DepSlope
                        If INGW(J).EngValue > GTW(J).EngValue Then
                            InletSpread(J) = (InletSpread(J) * 2) + INGW(J).EngValue
                        Else
                            InletSpread(J) = (InletSpread(J) * 2) + GTW(J).EngValue
                        End If
                        InletDepth(J) = DN

                        ' next lines correct DST file to complain valid depth was exceeded when ever possible
                        GutterDepth(J) = DN
                        GutterSpread(J) = InletSpread(J)

                        QC(J) = TOTQ
                        QBY(J) = 0

                        GDepth = 0
                        GSpread = 0
                    Case Else
                        'on grade
                        'CALCULATE SPREAD OF FLOW OVER NON SINK INLET
                        SpreadDrop()


                        'INPUT GRATE LENGTH IF NOT SPECIFIED
                        If GTL(J).EngValue = 0 Then
                            ' An unknown length takes half of the weir perimeter less two widths,
                            ' as in the sag case.
                            DE = TOTQ / (CWw * (InletDepth(J) ^ 1.5)) '  length of 100 perimeter grate with gutter (in FT)
                            DC = (DE - (2 * GTW(J).EngValue)) * 0.5 ' length of 100 perimeter grate with out gutter and one direction (in FT)
                            If DC <= 0 Then
                                DC = (1 * SIFeet)
                            End If
                            GTL(J).EngValue = DC
                        End If

                        If GoMetric Then
                            Incress = 0.0828
                        Else
                            Incress = 0.15
                        End If
                        ' The side-flow slope is 0.01 when the gutter is wider than the grate;
                        ' otherwise it is INSW.
                        If INGW(J).EngValue > GTW(J).EngValue Then
                            A = 0.01
                        Else
                            A = INSW(J)
                        End If

                        A2 = A * (GTL(J).EngValue ^ 2.3)
                        A2 = 1 + (Incress * (GutterVel ^ 1.8) / A2)
                        A2 = 1 / A2
                        QC(J) = TOTQ * ((Eo * 1) + (A2 * (1 - Eo)))

                        'if grate area = zero then all flow bypasses inlet.
                        If GTW(J).EngValue = 0 Then QC(J) = 0

                        If QC(J) > TOTQ Then QC(J) = TOTQ
                        QBY(J) = TOTQ - QC(J)

                        ' Gutter values mirror the inlet values from SpreadDrop, and the bypass
                        ' spread uses the trapezoid search.
                        GutterSpread(J) = InletSpread(J)
                        GutterDepth(J) = InletDepth(J)

                        If QBY(J) > 0 Then
                            BypSpreadDrop()
                        Else
                            GDepth = 0
                            GSpread = 0
                        End If
                End Select
        End Select

        On Error GoTo 0
' A normal exit clears ErrorCalcStop for callers to check.
Setcontrols:
        ErrorCalcStop = False
        Exit Sub
' Results already written to the shared arrays before an error stay as they were.
InletCalcErr:
        Msg = My.Resources.Module3_An_error_occurred_during_inlet_calculations__Please_check_inlet_data_for_integrity_
        MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.Module3_Inlet_Calculation_Error)
        ErrorCalcStop = True
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Finds inlet depth and spread for TOTQ on inlet J by stepping depth by 0.001 up to 5. It uses
    ''' DepSlope across the gutter width and INSX beyond it. It writes InletSpread and InletDepth,
    ''' then calls GutterCalc, which sets Eo, GutterVel and the gutter values.
    ''' </summary>
    Public Sub SPREADCALC()
        ' GUTTER CALCULATION ASSUMING Sm = SX

        Dim WD, DG, W, Q, QP As Single
        Dim GR, C, WP, DGT, A As Single

        Dim I, Y, DEP, DEPE As Single
        Dim WI As Single

        ' *********** THIS LOOP SEARCHES FOR MAXIMUM DEPTH *********

        WI = 0.001
        ' W is the depth at the outer gutter edge, and DEPE is the excess depth carried by the
        ' roadway.
        W = DepSlope * INGW(J).EngValue

        For I = WI To 5 Step WI
            DEP = I
            DEPE = I - W 'DEPE = Depth EFFECTIVE
            If DEPE < 0 Then
                DEPE = 0
                QP = 0
                Q = GutterKc * (DEP ^ 2.67) * (INGS(J) ^ 0.5)
                Q = Q / (GUTTERNV(J) * DepSlope)
            Else
                QP = GutterKc * (DEPE ^ 2.67) * (INGS(J) ^ 0.5)
                QP = QP / (GUTTERNV(J) * INSX(J))
                Q = GutterKc * ((DEP ^ 2.67) - (DEPE ^ 2.67)) * (INGS(J) ^ 0.5)
                Q = Q / (GUTTERNV(J) * DepSlope)
            End If

            If Q + QP >= TOTQ Then Exit For
        Next I
        ' *******************************************************

        If DEPE > 0 Then
            'gutter flows over roadway
            InletSpread(J) = DEPE / INSX(J) + INGW(J).EngValue
            ' The area sums the roadway triangle, a DEPE-deep rectangle over the gutter, and the
            ' gutter's own triangle. For DEP 0.3, DEPE 0.1, a width of 2 and INSX 0.02, the spread
            ' is 7 and the area 0.65.
            A = DEPE * (InletSpread(J) - INGW(J).EngValue) * 0.5
            A = A + (DEPE * INGW(J).EngValue)
            A = A + ((DEP - DEPE) * INGW(J).EngValue) * 0.5
        Else
            InletSpread(J) = DEP / DepSlope
            A = DEP * InletSpread(J) * 0.5
        End If


        InletDepth(J) = DEP

        ' GutterCalc overwrites this velocity at once, so callers see GutterCalc's value.
        GutterVel = TOTQ / A
        GutterCalc()

    End Sub

    ''' <summary>
    ''' Runs the same depth search as SPREADCALC but with INSW for the gutter section. It writes
    ''' GutterSpread, GutterDepth, GutterVel and Eo for inlet J and flow TOTQ.
    ''' </summary>
    Public Sub GutterCalc()
        ' **************** SUBROUTINE DETERMINES PARAMETERS WHEN GUTTERFLOWS *****
        ' **************** ASSUMES THAT FLOW IS DIVIDED NOT KNOWN IF NOT
        Dim I, Y, Q, QP As Single
        Dim DEP, DEPE As Single
        Dim WD, A, DG, W, SP, QT, X As Single
        Dim WI, WP As Single

        ' *********** THIS LOOP SEARCHES FOR MAXIMUM DEPTH *********

        WI = 0.001
        W = INSW(J) * INGW(J).EngValue
        For I = WI To 5 Step WI
            DEP = I
            DEPE = I - W 'DEPE = Depth EFFECTIVE
            If DEPE < 0 Then
                DEPE = 0
                QP = 0
                Q = GutterKc * (DEP ^ 2.67) * (INGS(J) ^ 0.5)
                Q = Q / (GUTTERNV(J) * INSW(J))
            Else
                QP = GutterKc * (DEPE ^ 2.67) * (INGS(J) ^ 0.5)
                QP = QP / (GUTTERNV(J) * INSX(J))
                Q = GutterKc * ((DEP ^ 2.67) - (DEPE ^ 2.67)) * (INGS(J) ^ 0.5)
                Q = Q / (GUTTERNV(J) * INSW(J))
            End If

            If Q + QP >= TOTQ Then Exit For
        Next I
        ' *******************************************************
        Eo = Q / TOTQ
        ' Eo is the gutter section's share of the flow at the stopping depth. When the loop stops
        ' with the water inside the gutter, Q alone reaches TOTQ, so Eo is 1 or slightly more.
        If DEPE > 0 Then
            'gutter flows over roadway
            GutterSpread(J) = DEPE / INSX(J) + INGW(J).EngValue
            A = DEPE * (GutterSpread(J) - INGW(J).EngValue) * 0.5
            A = A + (DEPE * INGW(J).EngValue)
            A = A + ((DEP - DEPE) * INGW(J).EngValue) * 0.5
        Else
            'gutter flows only
            GutterSpread(J) = DEP / INSW(J)
            ' A triangle of depth DEP and width equal to the spread.
            A = DEP * GutterSpread(J) * 0.5
        End If

        GutterDepth(J) = DEP
        GutterVel = TOTQ / A

    End Sub
End Module
