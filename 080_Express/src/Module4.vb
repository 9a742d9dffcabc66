Option Strict Off
Option Explicit On
Imports Express.ExpressEnums
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support

Module Module4

    'This module contains the calculation routines for generating hydrographs and
    'estimating storage.
    Dim UE(3) As Single
    ''' <summary>
    ''' Module-level state shared by RAT and StorEstimate. Both overwrite C and DFAC, and Intensity
    ''' and TcMod keep the last RAT result.
    ''' </summary>
    Dim Intensity, C, DFAC, TcMod, LnInt As Single

    ''' <summary>
    ''' Builds the design hydrograph for scenario Sc in stages. PTI gets the triangular unit
    ''' hydrograph and PT the cumulative rainfall for the chosen distribution. PT is then turned
    ''' into runoff increments and convolved into Hydro, from which VOL, QPK and TPK are taken.
    ''' </summary>
    Sub SCSCALC()

        'This subroutine generates SCS unit and design hydrographs.

        Dim I, J, K, L, N, NN, M As Short
        Dim Aintens, a1ln, b1ln, c1ln, d1ln, AQ1, BQ1, CQ1, DQ1 As Single
        ReDim PT(PN)
        Dim Hydro1(PN) As Single
        Dim MX, DL As Single
        Dim M1, M2 As Short
        Dim MM, MM1, KK As Short
        Dim TT, TT1 As Single
        Dim MSIG(PN) As Single
        Dim DUMR As Single
        Dim PTI(PN) As Single
        ReDim Hydro(PN)
        Dim TDUR As Double
        Dim A, AA, BB As Single
        Dim S As Object

        ' Only the Synthetic branch sets TOTP(Sc); other distributions leave it at 0.
        TOTP(Sc) = 0.0#
        ' Errors are not trapped here; they reach the caller.
        On Error GoTo 0
        ' TPU and TBU arrive from UnitHyd as whole multiples of DUR(Sc), so these step counts are
        ' exact. UnitHyd must have run for the same DUR(Sc).
        M = TPU / DUR(Sc)
        MM = -1
        'Initialize array that contains original rainfall distribution
        If M > PN - 1 Then
            M = PN - 1
        End If
        Do
            MM = MM + 1
            ' Rising limb of the triangular unit hydrograph, linear from 0 at step 0 to QPU at
            ' step M. With QPU = 100, TPU = 30 and DUR = 10, M = 3 and PTI(0..3) = 0, 33.3, 66.7,
            ' 100.
            PTI(MM) = QPU / TPU * MM * DUR(Sc)
        Loop While MM < M
        L = M + 1
        M1 = (TBU - TPU) / DUR(Sc)
        'Spread precipitation over 1/2 of TB
        If M > PN - 2 Then GoTo 5
        ' A recession that would pass index PN - 2 is cut so its last entry lands on PN - 1.
        If M1 + M > PN - 2 Then

            'Chop off some of the data
            M = PN - 1 - M

        Else

            'Compute the remainder of the distribution
            M = M1

        End If
        For MM = L To M + L - 1
            ' The recession falls by a constant QPU / (TBU - TPU) per step and reaches 0 at TBU,
            ' and the clamp stops rounding from leaving negatives. Continuing the example with TBU
            ' = 80, the drop is 20 per step: 80, 60, 40, 20, then 0 at step 8.
            PTI(MM) = PTI(MM - 1) - QPU / (TBU - TPU) * DUR(Sc)
            If PTI(MM) < 0.0# Then
                PTI(MM) = 0.0#
            End If
        Next MM

5:      MM = 0

        ' Each branch leaves PT as cumulative depth at the end of each step, with PT(0) = 0.
        Select Case DIST(Sc)

            Case EnumDIST.ExpressApp_Type_I

                'This is the point where the rainfall distribution is
                'computed for the synthetic storm pattern.
                Do
                    MM = MM + 1
                    MX = MM * DUR(Sc)
                    ' Piecewise polynomial in hours (MX / 60) scaled by the SCSP depth for the
                    ' return period. The loop stops after 1440 minutes or at PN - 1, and later PT
                    ' entries stay 0 from the ReDim.
                    Select Case MX
                        Case Is <= 120
                            AQ1 = 0.0#
                            BQ1 = 0.0174
                            CQ1 = 0.00005
                            DQ1 = 0.0
                        Case 121 To 240
                            AQ1 = 0.0056
                            BQ1 = 0.0118
                            CQ1 = 0.00145
                        Case 241 To 360
                            AQ1 = -0.0088
                            BQ1 = 0.019
                            CQ1 = 0.00055
                            DQ1 = 0.0
                        Case 361 To 420
                            AQ1 = 0.1658
                            BQ1 = -0.0392
                            CQ1 = 0.0054
                        Case 421 To 480
                            AQ1 = -0.0204
                            BQ1 = 0.014
                            CQ1 = 0.0016
                        Case 481 To 510
                            AQ1 = 1.2084
                            BQ1 = -0.2932
                            CQ1 = 0.0208
                        Case 511 To 540
                            AQ1 = 1.0928
                            BQ1 = -0.266
                            CQ1 = 0.0192
                        Case 541 To 570
                            AQ1 = 2.5184
                            BQ1 = -0.5828
                            CQ1 = 0.0368
                        Case 571 To 585
                            AQ1 = 42.3728
                            BQ1 = -8.9732
                            CQ1 = 0.4784
                        Case 586 To 600
                            AQ1 = 10549.745
                            BQ1 = -3209.867
                            CQ1 = 325.4784
                            DQ1 = -10.9984
                        Case 601 To 630
                            AQ1 = -10.295
                            BQ1 = 1.981
                            CQ1 = -0.09
                            DQ1 = 0.0
                        Case 631 To 660
                            AQ1 = -2.798
                            BQ1 = 0.553
                            CQ1 = -0.022
                            DQ1 = 0.0
                        Case 661 To 720
                            AQ1 = -1.104
                            BQ1 = 0.245
                            CQ1 = -0.008
                            DQ1 = 0.0
                        Case 721 To 840
                            AQ1 = -0.672
                            BQ1 = 0.173
                            CQ1 = -0.005
                            DQ1 = 0.0
                        Case 841 To 1440
                            AQ1 = 0.112
                            BQ1 = 0.061
                            CQ1 = -0.001
                            DQ1 = 0.0
                        Case Is > 1440
                            Exit Do
                    End Select
                    PT(MM) = (AQ1 + BQ1 * (MX / 60) + CQ1 * (MX / 60) ^ 2 + DQ1 * (MX / 60) ^ 3) * SCSP(ReturnPeriodIndex(FI(Sc))).EngValue
                Loop Until MM = PN - 1

            Case EnumDIST.ExpressApp_Type_IA

                Do
                    MM = MM + 1
                    MX = MM * DUR(Sc)
                    Select Case MX
                        Case Is <= 60
                            AQ1 = 0.0#
                            BQ1 = 0.02333
                            CQ1 = -0.01
                            DQ1 = 0.006667
                        Case 61 To 90
                            AQ1 = 0.00999
                            BQ1 = -0.013333
                            CQ1 = 0.03
                            DQ1 = -0.006665
                        Case 91 To 120
                            AQ1 = -0.014
                            BQ1 = 0.03866
                            CQ1 = -0.005999
                            DQ1 = 0.00133331
                        Case 121 To 150
                            AQ1 = 0.005996
                            BQ1 = 0.007334
                            CQ1 = 0.009998999
                            DQ1 = -0.001333
                        Case 151 To 180
                            AQ1 = -0.014
                            BQ1 = 0.032
                            CQ1 = 0.0
                            DQ1 = 0.0
                        Case 181 To 210
                            AQ1 = -0.084015
                            BQ1 = 0.103337
                            CQ1 = -0.024
                            DQ1 = 0.002667
                        Case 211 To 240
                            AQ1 = 0.084
                            BQ1 = -0.04267
                            CQ1 = 0.018
                            DQ1 = -0.0013333
                        Case 241 To 300
                            AQ1 = -0.08401
                            BQ1 = 0.084669
                            CQ1 = -0.014
                            DQ1 = 0.0013333
                        Case 301 To 330
                            AQ1 = 0.24599
                            BQ1 = -0.11466
                            CQ1 = 0.025999
                            DQ1 = -0.0013333
                        Case 331 To 360
                            AQ1 = -0.63404
                            BQ1 = 0.36801
                            CQ1 = -0.062
                            DQ1 = 0.0039999
                        Case 361 To 390
                            AQ1 = 1.65401
                            BQ1 = -0.78134
                            CQ1 = 0.13
                            DQ1 = -0.00666671
                        Case 391 To 450
                            AQ1 = -4.16998
                            BQ1 = 1.917329
                            CQ1 = -0.286
                            DQ1 = 0.0146667
                        Case 451 To 480
                            AQ1 = 81.825
                            BQ1 = -31.91367
                            CQ1 = 4.136
                            DQ1 = -0.1773334
                        Case 481 To 510
                            AQ1 = -39.21493
                            BQ1 = 13.594989
                            CQ1 = -1.56
                            DQ1 = 0.06
                        Case 511 To 540
                            AQ1 = -6.575
                            BQ1 = 2.048368
                            CQ1 = -0.2
                            DQ1 = 0.00666651
                        Case 541 To 570
                            AQ1 = -8.51281
                            BQ1 = 2.695635
                            CQ1 = -0.272
                            DQ1 = 0.009333459
                        Case 571 To 600
                            AQ1 = -0.533301
                            BQ1 = 0.171
                            CQ1 = -0.006
                            DQ1 = 0.0
                        Case 601 To 630
                            AQ1 = -3.19311
                            BQ1 = 0.970348
                            CQ1 = -0.086
                            DQ1 = 0.00266663
                        Case 631 To 690
                            AQ1 = -0.344
                            BQ1 = 0.132
                            CQ1 = -0.004
                            DQ1 = 0.0
                        Case 691 To 750
                            AQ1 = -4.39214
                            BQ1 = 1.18935
                            CQ1 = -0.096
                            DQ1 = 0.00266663
                        Case 751 To 780
                            AQ1 = -2.69238
                            BQ1 = 0.711776
                            CQ1 = -0.05201
                            DQ1 = 0.00133363
                        Case 781 To 840
                            AQ1 = -3.39397
                            BQ1 = 0.817657
                            CQ1 = -0.055999
                            DQ1 = 0.0013333
                        Case 841 To 1440
                            AQ1 = 0.11104
                            BQ1 = 0.05528
                            CQ1 = -0.00076
                            DQ1 = 0.0
                        Case Is > 1440
                            Exit Do
                    End Select

                    PT(MM) = (AQ1 + BQ1 * (MX / 60) + CQ1 * (MX / 60) ^ 2 + DQ1 * (MX / 60) ^ 3) * SCSP(ReturnPeriodIndex(FI(Sc))).EngValue

                Loop Until MM = PN - 1

            Case EnumDIST.ExpressApp_Type_II

                Do
                    MM = MM + 1
                    MX = MM * DUR(Sc)
                    Select Case MX
                        Case Is <= 240
                            AQ1 = 0.0#
                            BQ1 = 0.01
                            CQ1 = 0.0005
                            DQ1 = 0.0
                        Case 241 To 480
                            AQ1 = 0.008
                            BQ1 = 0.006
                            CQ1 = 0.001
                        Case 481 To 540
                            AQ1 = 0.264
                            BQ1 = -0.058
                            CQ1 = 0.005
                        Case 541 To 570
                            AQ1 = -0.141
                            BQ1 = 0.032
                            CQ1 = 0.0
                        Case 571 To 600
                            AQ1 = 0.581
                            BQ1 = -0.12
                            CQ1 = 0.008
                        Case 601 To 630
                            AQ1 = 0.981
                            BQ1 = -0.2
                            CQ1 = 0.012
                        Case 631 To 660
                            AQ1 = 1.863
                            BQ1 = -0.368
                            CQ1 = 0.02
                        Case 661 To 690
                            AQ1 = 5.251
                            BQ1 = -0.984
                            CQ1 = 0.048
                        Case 691 To 705
                            AQ1 = 155.487
                            BQ1 = -27.112
                            CQ1 = 1.184
                        Case 706 To 715
                            AQ1 = 446.7068
                            BQ1 = -76.6813
                            CQ1 = 3.29333
                        Case 716 To 720
                            AQ1 = -1081.029
                            BQ1 = 180.081
                            CQ1 = -7.495
                        Case 721 To 750
                            AQ1 = -18.165
                            BQ1 = 2.937
                            CQ1 = -0.114
                        Case 751 To 780
                            AQ1 = -4.415
                            BQ1 = 0.737
                            CQ1 = -0.026
                        Case 781 To 810
                            AQ1 = -2.387
                            BQ1 = 0.425
                            CQ1 = -0.014
                        Case 811 To 840
                            AQ1 = -1.658
                            BQ1 = 0.317
                            CQ1 = -0.01
                        Case 841 To 960
                            AQ1 = -0.384
                            BQ1 = 0.135
                            CQ1 = -0.0035
                        Case 961 To 1200
                            AQ1 = 0.192
                            BQ1 = 0.063
                            CQ1 = -0.00125
                        Case 1201 To 1440
                            AQ1 = 0.592
                            BQ1 = 0.023
                            CQ1 = -0.00025
                        Case Is > 1440
                            Exit Do
                    End Select
                    ' No cubic term here, so DQ1 has no effect for Type II or Type III.
                    PT(MM) = (AQ1 + BQ1 * (MX / 60) + CQ1 * (MX / 60) ^ 2) * SCSP(ReturnPeriodIndex(FI(Sc))).EngValue
                Loop Until MM = PN - 1

            Case EnumDIST.ExpressApp_Type_III

                Do
                    MM = MM + 1
                    MX = MM * DUR(Sc)
                    Select Case MX
                        Case Is <= 120
                            AQ1 = 0.0#
                            BQ1 = 0.01
                            CQ1 = 0.0
                            DQ1 = 0.0
                        Case 121 To 360
                            AQ1 = 0.003
                            BQ1 = 0.007
                            CQ1 = 0.00075
                        Case 361 To 480
                            AQ1 = 0.066
                            BQ1 = -0.014
                            CQ1 = 0.0025
                        Case 481 To 600
                            AQ1 = 0.274
                            BQ1 = -0.066
                            CQ1 = 0.00575
                        Case 601 To 660
                            AQ1 = 0.899
                            BQ1 = -0.191
                            CQ1 = 0.012
                        Case 661 To 690
                            AQ1 = 5.013
                            BQ1 = -0.939
                            CQ1 = 0.046
                        Case 691 To 714
                            AQ1 = 57.1195
                            BQ1 = -10.001
                            CQ1 = 0.44
                        Case 715 To 720
                            AQ1 = 517.352
                            BQ1 = -87.351
                            CQ1 = 3.69
                        Case 721 To 726
                            AQ1 = -545.368
                            BQ1 = 89.769
                            CQ1 = -3.69
                        Case 727 To 750
                            AQ1 = -69.5355
                            BQ1 = 11.119
                            CQ1 = -0.44
                        Case 751 To 780
                            AQ1 = -7.973
                            BQ1 = 1.269
                            CQ1 = -0.046
                        Case 781 To 840
                            AQ1 = -2.227
                            BQ1 = 0.385
                            CQ1 = -0.012
                        Case 841 To 960
                            AQ1 = -1.002
                            BQ1 = 0.21
                            CQ1 = -0.00575
                        Case 961 To 1080
                            AQ1 = -0.17
                            BQ1 = 0.106
                            CQ1 = -0.0025
                        Case 1081 To 1320
                            AQ1 = 0.397
                            BQ1 = 0.043
                            CQ1 = -0.00075
                        Case 1321 To 1440
                            AQ1 = 0.472
                            BQ1 = 0.0355
                            CQ1 = -0.0005625
                            DQ1 = 0.0
                        Case Is > 1440
                            Exit Do
                    End Select
                    PT(MM) = (AQ1 + BQ1 * (MX / 60) + CQ1 * (MX / 60) ^ 2) * SCSP(ReturnPeriodIndex(FI(Sc))).EngValue
                Loop Until MM = PN - 1

            Case EnumDIST.ExpressApp_SCS_6_Hr

                'Compute the 6-hr distribution
                Call SCS6Hr()

            Case EnumDIST.ExpressApp_Synthetic

                Select Case ReturnPeriodIndex(FI(Sc))

                    Case 1

                        a1ln = B1.EngValue
                        b1ln = D1.EngValue
                        c1ln = E1.EngValue
                        d1ln = F1.EngValue

                    Case 2

                        a1ln = B2.EngValue
                        b1ln = D2.EngValue
                        c1ln = E2.EngValue
                        d1ln = F2.EngValue

                    Case 3

                        a1ln = B3.EngValue
                        b1ln = D3.EngValue
                        c1ln = E3.EngValue
                        d1ln = F3.EngValue

                    Case 4

                        a1ln = B5.EngValue
                        b1ln = D5.EngValue
                        c1ln = E5.EngValue
                        d1ln = F5.EngValue

                    Case 5

                        a1ln = B10.EngValue
                        b1ln = D10.EngValue
                        c1ln = E10.EngValue
                        d1ln = F10.EngValue

                    Case 6

                        a1ln = B25.EngValue
                        b1ln = D25.EngValue
                        c1ln = E25.EngValue
                        d1ln = F25.EngValue

                    Case 7

                        a1ln = B50.EngValue
                        b1ln = D50.EngValue
                        c1ln = E50.EngValue
                        d1ln = F50.EngValue

                    Case 8

                        a1ln = B100.EngValue
                        b1ln = D100.EngValue
                        c1ln = E100.EngValue
                        d1ln = F100.EngValue

                End Select

                ' Step count over the storm: STDUR(Sc) hours of DUR(Sc)-minute steps, so 6 h at 5
                ' min gives 72. Capped at PN - 1.
                K = STDUR(Sc) * 60 / DUR(Sc)
                K = K
                TT = 0.0#
                If K > PN - 2 Then
                    K = PN - 1
                End If
                'Start Intensity Update Code
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    For MM = 1 To K
                        ' Intensity a / (t + b)^c at t minutes, times t / 60, is cumulative depth;
                        ' its difference from the last step is this step's depth. With a = 120, b
                        ' = 10, c = 1 and DUR = 10, step 1 gives 1.0. Step 2 is cumulative 1.33,
                        ' so PT(2) = 0.33.
                        Aintens = a1ln / (MM * DUR(Sc) + b1ln) ^ c1ln * MM * DUR(Sc) / 60.0#
                        PT(MM) = ((Aintens - TT))
                        TT = Aintens
                    Next MM
                Else
                    For MM = 1 To K
                        ' Dividing by Math.Log(2.718282) gives very nearly the natural log, so
                        ' intensity here is a cubic in ln t.
                        A = Math.Log(MM * DUR(Sc)) / Math.Log(2.718282)
                        'TO CALCULATE EACH INCREMENT
                        Aintens = a1ln + b1ln * A + c1ln * A ^ 2 + d1ln * A ^ 3
                        Aintens = Aintens * MM * DUR(Sc) / 60
                        PT(MM) = ((Aintens - TT))
                        TT = Aintens
                    Next MM
                End If
                'End Intensity Update Code

                MSIG(0) = 10000.0#

                'SORT ARRAYS IN DECENDING ORDER
                'FIND MAX
                For NN = 1 To K
                    DUMR = 0.0#
                    For MM = 1 To K

                        ' Each pass takes the largest increment strictly below the previous pick,
                        ' so MSIG(1..K) comes out descending. Equal increments are taken only once
                        ' and nonpositive ones never, so those slots stay 0. MSIG(0) starts at
                        ' 10000 so the first pass accepts any increment below it.
                        If PT(MM) > DUMR And PT(MM) < MSIG(NN - 1) Then

                            DUMR = PT(MM)

                        End If

                    Next MM
                    MSIG(NN) = DUMR
                    MSIG(0) = 0.0#

                Next NN
                For MM = 1 To K

                    ' Ranked increments are laid out with the largest in the middle, alternating
                    ' sides. For K = 5 this first pass writes ranks 4 and 2 into steps 1 and 2 and
                    ' jumps to label 12 with N = 0. The second pass then writes ranks 1, 3 and 5,
                    ' giving 4, 2, 1, 3, 5. For K = 4 it jumps with N = -1 and the order is 3, 1,
                    ' 2, 4.
                    N = K + 1 - 2 * MM

                    'Exit from the first loop
                    If N < 1 Then GoTo 12
                    PT(MM) = MSIG(N)
                    J = MM

                Next MM
12:             If N = -1 Then
                    N = 0
                Else
                    N = -1
                End If
                For MM = J + 1 To K

                    N = N + 2
                    PT(MM) = MSIG(N)

                Next MM
                For MM = 1 To PN - 1

                    MSIG(MM) = PT(MM)

                Next MM
                For MM = 1 To PN - 1

                    If PT(MM) = 0.0# Then GoTo 19
                    ' Turns the arranged increments back into cumulative depth, skipping zero
                    ' increments. TOTP(Sc) ends as the cumulative total at the last nonzero step.
                    PT(MM) = PT(MM - 1) + PT(MM)
                    TOTP(Sc) = PT(MM)
19:             Next MM
        End Select

        ' CN(Sc) must be nonzero; CN = 80 gives S = 2.5.
        S = 1000 / CN(Sc) - 10

        'Keep it for the case that flow constantly grow (no peak and recession)
        'due to small frequency and small time interval
        PT(0) = 0.0#

        MM = 0

        Do
            MM = MM + 1
            ' Up to step 1440 every entry is converted. Past that, conversion stops at the first
            ' nonpositive entry.
            If MM > 1440 And PT(MM) <= 0.0# Then Exit Do
            ' Runoff Q = (P - 0.2 S)^2 / (P + 0.8 S) on each cumulative PT. With P = 3 and S =
            ' 2.5, Q = 6.25 / 5 = 1.25.
            AA = (PT(MM) - (0.2 * S)) ^ 2
            If PT(MM) < 0.2 * S Then AA = 0.0#
            BB = PT(MM) + 0.8 * S

            PT(MM) = AA / BB
        Loop Until MM = PN - 1

        If PT(2) = 0.0# And DIST(Sc) <> EnumDIST.ExpressApp_Synthetic Then PT(1) = 0.0#

        'This loop subtracts a given distribution increment from
        'anywhere in the distribution to obtain the mass excess
        'precipitation.
        For MM = PN - 1 To 1 Step -1
            ' Walking backward keeps PT(MM - 1) still cumulative when it is subtracted; a forward
            ' walk would subtract values already turned into increments. Only positive entries are
            ' differenced.
            If PT(MM) > 0.0# Then PT(MM) = PT(MM) - PT(MM - 1)
        Next MM
        If PT(2) = 0.0# Then PT(1) = 0.0#

        '(Sept 2016) Swapping is necessary for the case SCS Type 2 (small cum prcp with large dt)
        If PT(2) < PT(1) Then
            PT(1) = PT(2)
        End If

        'This loop computes the hydrograph for each simple tr55
        For MM = 1 To PN - 1
            J = 0
            ' On MM = PN - 1 the jump to 13 leaves the outer loop, so that step is never routed.
            If MM > PN - 2 Then GoTo 13
            Do
                J = J + 1
                ' The excess of step MM scales the unit hydrograph and is added from step MM on,
                ' so unit ordinate J lands at KK = J + MM - 1. The inner loop ends at the first
                ' zero unit ordinate after J = 1 or at slot PN - 1, which is never written.
                KK = J + MM - 1
                If KK = PN - 1 Or PTI(J) = 0.0# Then GoTo 14
                Hydro1(KK) = PTI(J) * PT(MM) + Hydro1(KK)
                If Hydro1(KK) < 0.0# Then Hydro1(KK) = 0.0#
            Loop Until J >= PN - 1
14:     Next MM
13:     MM = -1
        Do
            MM = MM + 1
            Hydro(MM) = Hydro1(MM)
            Hydro1(MM) = 0.0#
            PTI(MM) = 0.0#
        Loop Until MM >= PN - 1

        'This loop computes volume and time to peak
16:     VOL(Sc).EngValue = 0.0#
        QPK(Sc).EngValue = 0.0#
        TPK(Sc) = 0
        'This loop determines the volume
        For MM = 0 To PN - 1
            ' Step volume is flow times DUR(Sc) minutes times 60 s, so Q = 10 over a 5 min step
            ' adds 3000.
            VOL(Sc).EngValue = VOL(Sc).EngValue + Hydro(MM) * DUR(Sc) * 60
            ' Strict > keeps the earliest step of a tied peak for TPK.
            If Hydro(MM) > QPK(Sc).EngValue Then
                QPK(Sc).EngValue = Hydro(MM)
                TPK(Sc) = MM * DUR(Sc)
            End If
17:     Next MM

    End Sub

    ''' <summary>
    ''' Builds a triangular (Rational) or flat-topped (Modified Rational) hydrograph at 1-minute
    ''' steps, peaking at QPK at TC(Sc). It sets DUR(Sc) to 1, which StorEstimate then uses for step
    ''' times and volumes.
    ''' </summary>
    Public Sub RAT()

        Dim MM, J As Short
        Dim L As Object

        ' UE holds the unit ordinate at each corner: index 1 is the peak and index 2 the end of
        ' the fall. Only RAT fills UE, and the Rational branch of StorEstimate reads it.
        UE(0) = 0.0#
        UE(1) = 1.0#
        UE(2) = 0.0#

        If HydType(Sc) = EnumHydType.ExpressApp_Mod_Rational Then
            ' For Modified Rational, intensity is taken at TC × SHF, which also sets where the
            ' flat top ends.
            TcMod = (TC(Sc) * SHF(Sc))
        Else
            TcMod = TC(Sc)
        End If

        Select Case ReturnPeriodIndex(FI(Sc))

            Case 1

                'Get data for the 1-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    ' Form B / (t + D)^E; B = 120, D = 10, E = 1 at 20 min gives 4. The other form
                    ' is a cubic in ln t.
                    Intensity = B1.EngValue / (TcMod + D1.EngValue) ^ E1.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B1.EngValue + D1.EngValue * LnInt + E1.EngValue * LnInt ^ 2 + F1.EngValue * LnInt ^ 3
                End If

            Case 2

                'Get data for the 2-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B2.EngValue / (TcMod + D2.EngValue) ^ E2.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B2.EngValue + D2.EngValue * LnInt + E2.EngValue * LnInt ^ 2 + F2.EngValue * LnInt ^ 3
                End If

            Case 3

                'Get data for the 3-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B3.EngValue / (TcMod + D3.EngValue) ^ E3.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B3.EngValue + D3.EngValue * LnInt + E3.EngValue * LnInt ^ 2 + F3.EngValue * LnInt ^ 3
                End If

            Case 4

                'Get data for the 5-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B5.EngValue / (TcMod + D5.EngValue) ^ E5.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B5.EngValue + D5.EngValue * LnInt + E5.EngValue * LnInt ^ 2 + F5.EngValue * LnInt ^ 3
                End If

            Case 5

                'Get data for the 10-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B10.EngValue / (TcMod + D10.EngValue) ^ E10.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B10.EngValue + D10.EngValue * LnInt + E10.EngValue * LnInt ^ 2 + F10.EngValue * LnInt ^ 3
                End If

            Case 6

                'Get data for the 25-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B25.EngValue / (TcMod + D25.EngValue) ^ E25.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B25.EngValue + D25.EngValue * LnInt + E25.EngValue * LnInt ^ 2 + F25.EngValue * LnInt ^ 3
                End If

            Case 7

                'Get data for the 50-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B50.EngValue / (TcMod + D50.EngValue) ^ E50.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B50.EngValue + D50.EngValue * LnInt + E50.EngValue * LnInt ^ 2 + F50.EngValue * LnInt ^ 3
                End If

            Case 8

                'Get data for the 100-yr intensity
                If IDFType = EnumIDFType.ExpressApp_FHA Then
                    Intensity = B100.EngValue / (TcMod + D100.EngValue) ^ E100.EngValue
                Else
                    LnInt = Math.Log(TcMod) / Math.Log(2.718282)
                    Intensity = B100.EngValue + D100.EngValue * LnInt + E100.EngValue * LnInt ^ 2 + F100.EngValue * LnInt ^ 3
                End If

            Case Else

                ' An unlisted index gives zero intensity, so QPK is 0 and StorEstimate stops with
                ' its zero-peak message.
                Intensity = 0.0#

        End Select

        INTENS(Sc) = Intensity
        ' Q = C i A form with CN(Sc) in the C position; negative results are clamped to 0.
        QPK(Sc).EngValue = CN(Sc) * INTENS(Sc) * AR(Sc).EngValue
        If QPK(Sc).EngValue < 0.0# Then QPK(Sc).EngValue = 0.0#

        'Initiate routing coeffs
        ReDim Hydro(PN)
        TPK(Sc) = TC(Sc)
        J = 0
        DUR(Sc) = 1

        ' Two passes: MM = TC (peak corner) and MM = TC + Fix(SHF × TC) (end corner). Each sets
        ' its corner from UE and fills the limb behind it with a straight line. With TC = 20 and
        ' SHF = 1.5 the rise covers steps 1 to 19 up to QPK at 20, and the fall covers 21 to 49
        ' down to 0 at 50. Fix(SHF × TC) must be at least 1, and (1 + SHF) × TC must fit within
        ' PN.
        For MM = TC(Sc) To Fix((1 + SHF(Sc)) * TC(Sc)) Step Fix(SHF(Sc) * TC(Sc))
            J = J + 1
            If J = 1 Then DFAC = 1.0# Else DFAC = SHF(Sc)
            ' For the Modified Rational method the fall always spans TC steps and starts at TcMod,
            ' after the flat top.
            If HydType(Sc) = EnumHydType.ExpressApp_Mod_Rational Then DFAC = 1.0#
            Hydro(MM) = UE(J) * QPK(Sc).EngValue
            C = (Hydro(MM) - Hydro(MM - Fix(DFAC * TC(Sc)))) / Fix(TC(Sc) * DFAC)
            For L = MM - Fix(TC(Sc) * DFAC) + 1 To MM - 1
                Hydro(L) = Hydro(L - 1) + C
            Next
            If J = 1 And HydType(Sc) = EnumHydType.ExpressApp_Mod_Rational Then
                ' Flat top held at QPK from TC through TcMod.
                For L = TC(Sc) To TcMod
                    Hydro(L) = QPK(Sc).EngValue
                Next
            End If
        Next MM

        If HydType(Sc) = EnumHydType.ExpressApp_Rational Then
            ' Rational volume is half the peak over the rise TC plus half over the fall SHF × TC.
            ' Modified Rational is a rise and a fall of TC each (together TC × QPK) plus the flat
            ' top. The × 60 turns flow-minutes into flow-seconds.
            VOL(Sc).EngValue = (TC(Sc) * QPK(Sc).EngValue * 0.5) + (TC(Sc) * SHF(Sc) * QPK(Sc).EngValue * 0.5)
        Else
            VOL(Sc).EngValue = (TC(Sc) * QPK(Sc).EngValue)
            VOL(Sc).EngValue = VOL(Sc).EngValue + (QPK(Sc).EngValue * (TcMod - TC(Sc)))
        End If

        VOL(Sc).EngValue = VOL(Sc).EngValue * 60

    End Sub

    ''' <summary>
    ''' Fills PT(1..PNTMax) with cumulative depth by interpolating cumulative percent against
    ''' percent of storm time in 2 % bands. PT must hold PNTMax = STDUR × 60 / DUR(Sc) entries.
    ''' </summary>
    Public Sub SCS6Hr()

        'Old 6-hr storm subroutine.  Modified here to produce hyetograph based on a 6-hr
        'duration specified in the Scenario Manager. Output is in inches (NOT English units)

        Dim YBEG, YEND, YINC, XMin As Single
        Dim PNTMax As Short
        Dim MM As Short
        Dim S1, S2 As Single

        PNTMax = STDUR(Sc) * 60 / DUR(Sc)
        YINC = 2.0#

        For MM = 1 To PNTMax
            ' Step 36 of 72 gives 50 %.
            XMin = MM / PNTMax * 100.0#
            ' Select Case takes the first matching range, so a boundary value uses the lower band;
            ' both bands agree there. XMin = 5 falls in band 4–6: 1.62 + 0.84 / 2 × 1 = 2.04 %.
            Select Case XMin
                Case 0 To 2
                    YBEG = 0.0
                    YEND = 0.8
                    'Red Book page 129
                    S1 = 0.0#
                Case 2 To 4
                    YBEG = 0.8
                    YEND = 1.62
                    S1 = 2.0
                Case 4 To 6
                    YBEG = 1.62
                    YEND = 2.46
                    S1 = 4.0
                Case 6 To 8
                    YBEG = 2.46
                    YEND = 3.33
                    S1 = 6.0
                Case 8 To 10
                    YBEG = 3.33
                    YEND = 4.25
                    S1 = 8.0
                Case 10 To 12
                    YBEG = 4.25
                    YEND = 5.24
                    S1 = 10.0
                Case 12 To 14
                    YBEG = 5.24
                    YEND = 6.3
                    S1 = 12.0
                Case 14 To 16
                    YBEG = 6.3
                    YEND = 7.43
                    S1 = 14.0
                Case 16 To 18
                    YBEG = 7.43
                    YEND = 8.63
                    S1 = 16.0
                Case 18 To 20
                    YBEG = 8.63
                    YEND = 9.9
                    S1 = 18.0
                Case 20 To 22
                    YBEG = 9.9
                    YEND = 11.24
                    S1 = 20.0
                Case 22 To 24
                    YBEG = 11.24
                    YEND = 12.65
                    S1 = 22.0
                Case 24 To 26
                    YBEG = 12.65
                    YEND = 14.2
                    S1 = 24.0
                Case 26 To 28
                    YBEG = 14.2
                    YEND = 15.95
                    S1 = 26.0
                Case 28 To 30
                    YBEG = 15.95
                    YEND = 18.0
                    S1 = 28.0
                Case 30 To 32
                    YBEG = 18.0
                    YEND = 20.5
                    S1 = 30.0
                Case 32 To 34
                    YBEG = 20.5
                    YEND = 25.5
                    S1 = 32.0
                Case 34 To 36
                    YBEG = 25.5
                    YEND = 34.5
                    S1 = 34.0
                Case 36 To 38
                    YBEG = 34.5
                    YEND = 43.7
                    S1 = 36.0
                Case 38 To 40
                    YBEG = 43.7
                    YEND = 53.0
                    S1 = 38.0
                Case 40 To 42
                    YBEG = 53.0
                    YEND = 60.3
                    S1 = 40.0
                Case 42 To 44
                    YBEG = 60.3
                    YEND = 63.3
                    S1 = 42.0
                Case 44 To 46
                    YBEG = 63.3
                    YEND = 66.0
                    S1 = 44.0
                Case 46 To 48
                    YBEG = 66.0
                    YEND = 68.4
                    S1 = 46.0
                Case 48 To 50
                    YBEG = 68.4
                    YEND = 70.5
                    S1 = 48.0
                Case 50 To 52
                    YBEG = 70.5
                    YEND = 72.4
                    S1 = 50.0
                Case 52 To 54
                    YBEG = 72.4
                    YEND = 74.2
                    S1 = 52.0
                Case 54 To 56
                    YBEG = 74.2
                    YEND = 75.9
                    S1 = 54.0
                Case 56 To 58
                    YBEG = 75.9
                    YEND = 77.5
                    S1 = 56.0
                Case 58 To 60
                    YBEG = 77.5
                    YEND = 79.0
                    S1 = 58.0
                Case 60 To 62
                    YBEG = 79.0
                    YEND = 80.43
                    S1 = 60.0
                Case 62 To 64
                    YBEG = 80.43
                    YEND = 81.8
                    S1 = 62.0
                Case 64 To 66
                    YBEG = 81.8
                    YEND = 83.12
                    S1 = 64.0
                Case 66 To 68
                    YBEG = 83.12
                    YEND = 84.39
                    S1 = 66.0
                Case 68 To 70
                    YBEG = 84.39
                    YEND = 85.61
                    S1 = 68.0
                Case 70 To 72
                    YBEG = 85.61
                    YEND = 86.78
                    S1 = 70.0
                Case 72 To 74
                    YBEG = 86.78
                    YEND = 87.9
                    S1 = 72.0
                Case 74 To 76
                    YBEG = 87.9
                    YEND = 88.98
                    S1 = 74.0
                Case 76 To 78
                    YBEG = 88.98
                    YEND = 90.02
                    S1 = 76.0
                Case 78 To 80
                    YBEG = 90.02
                    YEND = 91.03
                    S1 = 78.0
                Case 80 To 82
                    YBEG = 91.03
                    YEND = 92.01
                    S1 = 80.0
                Case 82 To 84
                    YBEG = 92.01
                    YEND = 92.97
                    S1 = 82.0
                Case 84 To 86
                    YBEG = 92.97
                    YEND = 93.91
                    S1 = 84.0
                Case 86 To 88
                    YBEG = 93.91
                    YEND = 94.83
                    S1 = 86.0
                Case 88 To 90
                    YBEG = 94.83
                    YEND = 95.73
                    S1 = 88.0
                Case 90 To 92
                    YBEG = 95.73
                    YEND = 96.61
                    S1 = 90.0
                Case 92 To 94
                    YBEG = 96.61
                    YEND = 97.47
                    S1 = 92.0
                Case 94 To 96
                    YBEG = 97.47
                    YEND = 98.32
                    S1 = 94.0
                Case 96 To 98
                    YBEG = 98.32
                    YEND = 99.16
                    S1 = 96.0
                Case Is > 98
                    YBEG = 99.16
                    YEND = 100.0
                    S1 = 98.0
            End Select

            'Straight line interpolation to get cumulative value at an increment
            S2 = YBEG + (YEND - YBEG) / YINC * (XMin - S1)
            'Hydrograph increment = cumulative at the time increment
            PT(MM) = S2 * SCS6(ReturnPeriodIndex(FI(Sc))).EngValue * 0.01

        Next MM

    End Sub

    ''' <summary>
    ''' Index 1–8 to the return period in years; any other index gives an empty string.
    ''' </summary>
    Public Function GetReturnPeriod(ByRef FIndex As Short) As String
        Select Case FIndex
            Case 1
                GetReturnPeriod = "1"
            Case 2
                GetReturnPeriod = "2"
            Case 3
                GetReturnPeriod = "3"
            Case 4
                GetReturnPeriod = "5"
            Case 5
                GetReturnPeriod = "10"
            Case 6
                GetReturnPeriod = "25"
            Case 7
                GetReturnPeriod = "50"
            Case 8
                GetReturnPeriod = "100"
            Case Else
                GetReturnPeriod = String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Years 1, 2, 3, 5, 10, 25, 50, 100 map to indexes 1–8. Any other value returns 0, the
    ''' function default.
    ''' </summary>
    Public Function ReturnPeriodIndex(ByRef FIndex As Short) As Short

        Select Case FIndex

            Case 1

                'This is the 1-yr intensity
                ReturnPeriodIndex = 1

            Case 2

                'This is the 2-yr intensity
                ReturnPeriodIndex = 2

            Case 3

                'This is the 3-yr intensity
                ReturnPeriodIndex = 3

            Case 5

                'This is the 5-yr intensity
                ReturnPeriodIndex = 4

            Case 10

                'This is the 10-yr intensity
                ReturnPeriodIndex = 5

            Case 25

                'This is the 25-yr intensity
                ReturnPeriodIndex = 6

            Case 50

                'This is the 50-yr intensity
                ReturnPeriodIndex = 7

            Case 100

                'This is the 100-yr intensity
                ReturnPeriodIndex = 8

        End Select

    End Function

    ''' <summary>
    ''' Needs Hydro, QPK, TPK, DUR and HydNPoints from SCSCALC or RAT for the same scenario. Builds
    ''' an outflow hydrograph HOut capped at QTarget, then accumulates storage between inflow and
    ''' outflow into ReqStor and MSTOR. Finally it sizes an orifice for each stage. Any run-time
    ''' error goes to StorErr, which sets ErrorCalcStop.
    ''' </summary>
    Public Sub StorEstimate()

        'This subroutine estimates required detention storage
        'and outlet control based on the "Modified Puls Method"

        Dim Altot, Dmn, Dmx, VL, T1, ArcT, Qin, Qout, H, T3 As Single
        Dim A1, A2 As Single
        Dim M, A As Object
        Dim ST, OutflowV, Aa, F, FF, MinSEC As Single
        Dim Tpkout, UB, LB, MinD As Single
        Dim DMML, S, DD, SS, DX, COF As Single
        Dim K, N, M1, M2, M3, KI, MS, MM, MN, mticl, KJ, PSEC, DSeg, ConDer As Short
        Dim H1, H2, VNTU, VOLPK, TPKI As Single
        Dim WS As Double
        Dim TempCount As Short
        Dim TDUR As Single
        Dim JDUR As Short
        Dim SDNMCUR As Single

        'Write a generic message whenever flow is truly zero.  If flow is zero over a period,
        'the peak will certainly fall outside that period.  The effect of this is that 1) the storage
        'is computed as zero, and 2) the resulting hydrograph will show up as just a steady but
        'very small value equal to nint * r2.  The trouble is that these flows are not really occurring.
        'They show up in the hydrograph simply as an artifact of the criteria we use (or fail to use) in
        'computing a ST or interpolating the hydrograph.
        'Write a message and bail if peak is zero, or outflow <= 0, or if outflow exceeds computed peak inflow.
        On Error GoTo StorErr
        If QPK(Sc).EngValue <= 0.0# Then
            Msg = My.Resources.Module4_Inflow_hydrograph_contains_zero_peak_flow__Cannot_compute_
            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
            ErrorCalcStop = True
            Exit Sub
        End If
        ' The target must lie in (0, QPK]; otherwise the run stops before any array is touched.
        If QTarget(Sc).EngValue <= 0.0# Or QTarget(Sc).EngValue > QPK(Sc).EngValue Then
            Msg = String.Format(My.Resources.Module4_Target_outflow_exceeds_Qpeak_inflow_of__0___1_, VB6.Format(QPK(Sc).Value, UnitFormat), UnitQ)
            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
            ErrorCalcStop = True
            Exit Sub
        End If


        'First, locate the time of the required peak outflow
        For N = 0 To HydNPoints
            ' TDUR is in minutes; the SCS loops below index steps by TDUR / DUR(Sc), the others use
            ' it directly as an index, which matches only when DUR(Sc) is 1, as RAT sets.
            TDUR = N * DUR(Sc)
            ' Finds the first step at or after the inflow peak where inflow has dropped to the
            ' target. If no step qualifies, N leaves the loop as HydNPoints + 1.
            If Hydro(N) <= QTarget(Sc).EngValue And TDUR >= TPK(Sc) Then
                Exit For
            End If
            'End of loop, locate the time of the required peak outflow
        Next N

        LB = System.Math.Abs(QTarget(Sc).EngValue - Hydro(N))
        UB = System.Math.Abs(QTarget(Sc).EngValue - Hydro(N - 1))
        ' Takes whichever neighbour is closer to the target. With target 10, Hydro(N) = 8 and
        ' Hydro(N - 1) = 11, step N - 1 is used.
        If LB > UB Then

            'May need to subtract 1? 
            N = N - 1
            TDUR = N * DUR(Sc)

        End If

        Select Case HydType(Sc)

            Case EnumHydType.Module4_Keep_this_code_for_now__It_uses_a_straight_line_approach_

                'Shift the starting point to right before Qout > 0. This modification
                'is to avoid the problem of getting no ST when the shift is too small.
                For N = 0 To HydNPoints
                    'It makes no sense to compare flow to count of points.
                    'Compare the flow to a fraction of the peak flow.  Can go back to original loop
                    If Hydro(N) >= (0.025) * QPK(Sc).EngValue Then Exit For
                Next N
                'End of Loop 2.5% of peak flow

                'This is an error condition. This loop checks to make sure that the inflow
                'has a continuous relationship with the outflow. Ground control checks for inflow/outflow
                'that are equal throughout, no continuous relationship. When the loop finally exits, the point in the
                'inflow must be larger than the count of points.  So if N is greater, tell them and bail
                If N > HydNPoints Or N = TDUR Then GoTo StorErr

                'This is the equation for the initial estimate of required storage,
                'assuming the peak of the outflow hydro is in the center of the inflow
                '  hydro, to make the calculations as simple as possible.

                'Estimate the STorage to be increased, assuming a triangular
                'inflow hydro with the outflow hydro peak in the middle.
                'Vol_out = Peak * TB / 2, TB / 2 = (ta - tb) / 2.
                'Take a linear approximation on the inflow hydro.
                '  x corr. to VOLIn(ta); y to VOLIn(tb); z (outflow) to STorage (increment).
                '  (x - y) / (ta - tb) = (z - y) / (t - tb).

ITRVCL: 'Compute the new hydro intervals along the modified vertical line
                ST = (QTarget(Sc).EngValue * (TDUR - N) * 0.5 * 60.0#)

                'Correct the current available STorage for STorage attenuation
                ST = VOL(Sc).EngValue - ST
                'Estimate the peak time for the outflow hydro
                Tpkout = Int(ST / (QTarget(Sc).EngValue * 0.5 * 60.0#) + TDUR)
                If Tpkout < HydNPoints Then

                    ReDim HOut(HydNPoints)

                Else

                    ReDim HOut(Tpkout)

                End If
                MinSEC = N
                'Compute and update the outflow hydro ordinates
                For N = 0 To MinSEC - 1
                    HOut(N) = 0.0#
                Next N
                For N = MinSEC To TDUR
                    'Must use interpolation here, because QTarget(Sc) may not be
                    'fully connected to Hydro(N)
                    HOut(N) = (QTarget(Sc).EngValue - HOut(MinSEC)) * (N - MinSEC)
                    HOut(N) = HOut(N) / (TDUR - MinSEC)
                    HOut(N) = HOut(N) + HOut(MinSEC)
                Next N

                'Define 2 new points connecting hydrograph from n to qd(Sc), QTarget(Sc) to m.
                For N = TDUR + 1 To Tpkout - 1
                    HOut(N) = (QTarget(Sc).EngValue - HOut(Tpkout)) * (Tpkout - N)
                    HOut(N) = HOut(N) / (Tpkout - TDUR)
                Next N

                'Correct any cases where out > in, (like where qd = qe
                For N = 0 To TDUR - 1
                    If HOut(N) > Hydro(N) Then HOut(N) = Hydro(N)
                Next N

                For N = TDUR + 1 To HydNPoints
                    If HOut(N) < Hydro(N) Then HOut(N) = Hydro(N)
                Next N

            Case EnumHydType.ExpressApp_SCS

                ' Outflow is the inflow scaled by QTarget / QPK and shifted PSEC steps later, so
                ' its peak equals the target and falls at TDUR. A target of 20 on a peak of 50
                ' gives COF = 0.4.
                COF = QTarget(Sc).EngValue / QPK(Sc).EngValue

                'Determine where to start subtracting inflow to the left
                'of cumulative outflow, must do in proportion to duration
                PSEC = (TDUR - TPK(Sc)) / DUR(Sc)

                'Copy the inflow hydrograph, scaled and shifted, to the
                'outflow hydrograph
                ReDim HOut(HydNPoints)
                ' The upper limit keeps N + PSEC within HydNPoints.
                For N = 0 To HydNPoints - PSEC
                    HOut(N + PSEC) = Hydro(N) * COF
                Next N

                'Modify out<=in from n to the left of qd until out=o
                For N = TDUR / DUR(Sc) To 0 Step -1
                    DSeg = PSEC / (TDUR / DUR(Sc)) * N
                    MS = TDUR / DUR(Sc) - N
                    HOut(MS) = HOut(MS + DSeg)
                Next N

                'Correct any cases where outflow has flat tops
                For N = 1 To TDUR / DUR(Sc) - 1
                    If HOut(N) = HOut(N - 1) Then HOut(N) = (HOut(N + 1) + HOut(N)) * 0.5
                Next N

                'Correct for cases where inflow < out also where out phi to the right of
                'point qd
                For N = 0 To HydNPoints
                    If HOut(N) < Hydro(N) And N * DUR(Sc) > TDUR Then HOut(N) = Hydro(N)
                Next N

                MinD = 0.0#
                ' Repeats until outflow volume reaches 80 % of inflow volume. It also stops when a
                ' pass leaves the outflow volume unchanged. VOLIn is read but not filled here, and
                ' VOLOut(0) is used as it stands.
                Do Until VOLOut(HydNPoints) >= (0.8 * VOLIn(HydNPoints))


                    For N = 1 To HydNPoints
                        VOLOut(N) = VOLOut(N - 1) + HOut(N) * DUR(Sc) * 60
                    Next N

                    'Same as MinD, to avoid entering an infinite loop
                    If MinD = VOLOut(HydNPoints) Then Exit Do
                    MinD = VOLOut(HydNPoints)

                    'Determine the vertical segment at point m to the right
                    'of qc in this case of an SCS curv N
                    DX = VOLIn(HydNPoints) - VOLOut(HydNPoints)
                    ' The missing volume (80 % of the gap) divided by the headroom between target
                    ' and last outflow gives seconds; / (60 DUR) gives the extra stretch in steps. A
                    ' gap of 30000 with target 20, last outflow 4 and DUR 1 gives 24000 / 16 = 1500
                    ' s, so PSEC = 25.
                    DX = DX * 0.8
                    DX = DX / (QTarget(Sc).EngValue - HOut(HydNPoints))
                    PSEC = DX / (60 * DUR(Sc))

                    For N = TDUR / DUR(Sc) To HydNPoints

                        'DSeg is the segment N from Qd to m (HydNPoints)
                        DSeg = PSEC / (HydNPoints - TDUR / DUR(Sc)) * (HydNPoints - N)

                        'MS is the point on M shaft to the right from QTarget(Sc).EngValue
                        MS = (HydNPoints - N) + TDUR / DUR(Sc)
                        ' The guard keeps shifted ordinates inside HOut.
                        If MS + DSeg <= HydNPoints Then HOut(MS + DSeg) = HOut(MS)

                    Next N

                    'Define 2 new points connecting hydrograph from n to q(Sc),
                    'query to m

                    For N = HydNPoints To TDUR / DUR(Sc) + 2 Step -1
                        ' Where the recession rises again, the point before N is set halfway
                        ' between HOut(N) and the first earlier point above it; ConDer is always 2
                        ' when used.
                        If HOut(N) >= HOut(N - 1) Then
                            'Correct any cases there hout > hout(n) and
                            'some points to the right of n are << hout(n)
                            ConDer = 1.0#
                            For MS = N - 2 To TDUR / DUR(Sc) + 2 Step -1
                                If HOut(MS) > HOut(N) Then
                                    ConDer = ConDer + 1
                                    HOut(N - 1) = HOut(N) + (HOut(MS) - HOut(N)) / ConDer
                                    Exit For
                                End If
                            Next MS
                        End If
                    Next N

                Loop

            Case EnumHydType.ExpressApp_Rational, EnumHydType.ExpressApp_Mod_Rational

                'Now compute and update the outflow hydro by translating the
                ' inflow hydro
                ReDim HOut(Fix((1 + SHF(Sc)) * TDUR))
                MS = 0
                ' Same two-corner construction as RAT, with the target as peak at TDUR, and the
                ' loop ends early once N reaches HydNPoints. UE must already have been filled by
                ' RAT.
                For N = TDUR To Fix((1 + SHF(Sc)) * TDUR) Step Fix(SHF(Sc) * TDUR)

                    MS = MS + 1
                    If MS = 1 Then DFAC = 1.0# Else DFAC = SHF(Sc)

                    'First, Compute the vertical portion of the discharge hydrograph
                    '       for a RT or modRT method
                    'To the left of m(t)
                    HOut(N) = UE(MS) * QTarget(Sc).EngValue

                    'Equation for C to compute the rising limb
                    'This routine computes the rising limb of the outflow hydro
                    C = (HOut(N) - HOut(N - Fix(DFAC * TDUR))) / Fix(TDUR * DFAC)

                    For M = N - Fix(TDUR * DFAC) + 1 To N - 1

                        HOut(M) = HOut(M - 1) + C

                    Next M

                    If N >= HydNPoints Then Exit For

                Next N

        End Select

        'This computes the required storage between the inflow and
        '   the original full outflow hydro
        For N = 1 To HydNPoints
            ' Storage grows only where inflow exceeds outflow, and MSTOR(Sc) ends as the running
            ' total at the last such step. Inflow 30 against outflow 20 over a 1 min step adds
            ' 600.
            If Hydro(N) > HOut(N) Then
                ReqStor(N) = ReqStor(N - 1) + (Hydro(N) - HOut(N)) * DUR(Sc) * 60
                MSTOR(Sc).EngValue = ReqStor(N)
            End If

        Next N

        'This corrects mine to the shaft qa
        For N = 1 To HydNPoints
            ' Steps where outflow equals the target but no storage was recorded take the maximum
            ' storage.
            If HOut(N) = QTarget(Sc).EngValue And ReqStor(N) = 0.0# Then ReqStor(N) = MSTOR(Sc).EngValue
        Next N

        'Stage dimension and Necessary Outlet Size
STAGEDEPTH:

        'The ST for the last time interval of a duration tr48
        'does not need to be given for r2 to reflect it with a flat
        ' maximum value

        ReDim PStage(StageMax)
        ReDim ReqDia(StageMax)
        ReDim ReqVel(StageMax)
        ReDim ReqTime(StageMax)
        ReDim OrifArea(StageMax)

        ' Stage steps are 0.3 in SI and 1.0 otherwise, then divided by LengthFt2M.Factor.
        If UnitConvertersManager.IsSI = True Then

            increm = 0.3

        Else

            increm = 1.0#

        End If

        For N = 1 To StageMax

            PStage(N) = N * increm / LengthFt2M.Factor

            ReqDia(N) = 1 / 100.0#

            ' Diameter grows by 0.01 from 0.01 until Q = 0.6 A sqrt(2 g (stage - D / 2)) reaches
            ' the target, or until it exceeds N. Head is measured to the orifice centre.
            Do While ReqDia(N) <= N
                A1 = PI * (ReqDia(N) ^ 2) * 0.25
                A2 = 0.6 * A1 * (2 * g * (PStage(N) - ReqDia(N) * 0.5)) ^ 0.5
                If A2 >= QTarget(Sc).EngValue Then Exit Do

                ReqDia(N) = ReqDia(N) + 0.01!
            Loop

            ' A diameter larger than the stage leaves no fitting orifice. It is set to 0, and
            ' time, velocity and area stay 0 for that stage.
            If PStage(N) < ReqDia(N) Then ReqDia(N) = 0.0#

30:         If ReqDia(N) > 0.0# Then

                ' Storage over stage gives a constant plan area H. The drain time 2 H sqrt(stage)
                ' / (0.6 a sqrt(2 g)) comes out in seconds, and /60 gives minutes.
                H = MSTOR(Sc).EngValue / PStage(N)
                OrifArea(N) = PI * ReqDia(N) ^ 2 * 0.25
                ReqTime(N) = 2 * H / (0.6 * OrifArea(N) * (2 * g) ^ 0.5)
                ReqTime(N) = ReqTime(N) * (PStage(N)) ^ 0.5 / 60.0#
                ReqVel(N) = QTarget(Sc).EngValue / OrifArea(N)

            End If

            ' Diameter times 12 for reporting, so 0.84 becomes 10.08. OrifArea and ReqVel already
            ' used the unscaled value.
            ReqDia(N) = ReqDia(N) * 12

        Next N

        ' Only the unit label depends on the last stage; ReqTime values stay in minutes here.
        If ReqTime(StageMax) > 60.0# Then
            UnitTime = My.Resources.ExpressApp__hrs_
        Else
            UnitTime = My.Resources.ExpressApp__min_
        End If

        ' Keeps the normal path from falling into StorErr.
        Exit Sub

StorErr:
        'Write an error message if a calculation error occurs
        Msg = My.Resources.Module4_An_error_occurred_while_trying_to_estimate_storage__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Calculation_Error)
        A = 0
        ErrorCalcStop = True
        ' Clears the handler so later errors are not routed back here.
        On Error GoTo 0

    End Sub

    Public Sub UnitHyd()

        'This subroutine computes peak time (Tpu), peak discharge (Qpu),
        'and total time TB for a single rectangular increment of rainfall excess.

        Dim M As Short
        Dim ShfIn, BB As Single

        ' Assigning to Short rounds to nearest with ties to even, so TPU and TBU become whole
        ' multiples of DUR(Sc). TC = 30 and DUR = 5 give 35 / 1.7 = 20.6, M = 4, TPU = 20.
        TPU = (TC(Sc) + DUR(Sc)) / 1.7
        M = TPU / DUR(Sc)
        TPU = M * DUR(Sc)

        'Compute ShfIn = ratio of the shape factor to the standard factor
        ShfIn = SHF(Sc) / 645.33
        BB = (2 - ShfIn) / ShfIn
        TBU = (1 + BB) * TPU
        ' SHF = 484 gives ShfIn = 0.75, BB = 1.667 and TBU = 53.3, rounded to 55 (M = 11). With AR
        ' = 640, QPU = 484 / (20 / 60) = 1452.
        M = TBU / DUR(Sc)
        TBU = M * DUR(Sc)

        'Compute QPU = peak discharge of a single ET of excess rainfall
        QPU = (SHF(Sc) * (AR(Sc).EngValue / 640)) / (TPU / 60)

        'Modified warning error message 11/25/99
        'This error message stops the procedure for computing SCS
        ' hydrographs
        If DUR(Sc) <= 0.5 * TPU Then Exit Sub

        ' Reached only when DUR(Sc) exceeds half of TPU. TPU, TBU and QPU are still set, so
        ' callers must check ErrorCalcStop.
        Msg = My.Resources.Module4_Cannot_compute_Unit_Hydrograph__Please_enter_higher_Tc_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
        ErrorCalcStop = True

    End Sub

End Module
