' Prints a one-page weir report on the Printer object: a header, the inputs of the weir selected
' by Module1.Sc, the computed results, and then either a performance curve from PrintWeirPCurve or
' a scaled cross-section of the weir with its water surface and an optional energy grade line. The
' page is laid out in two coordinate systems. Text uses fixed page units. The drawing uses a scale
' built from chart values not declared in this method (SX1, SX2, SY1, SY2, SCX, LIMIT, StartY,
' YSCALE, YScaleTicks, InterYScale, XMINV, XMAXV), which must hold values for the current weir
' before the call. Inputs are indexed by Sc, while results are read from element 0 of the result
' arrays. The method never ends the print document, so the caller has to finish it.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Math
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports ExpressEnums

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    ' QBColor index of black.
    Private Const BLACK As Integer = 0

#Region " Weir Printing "

    ''' <summary>
    ''' Each label and value pair is printed as Write, then Print. Write leaves the pen on the same
    ''' line, so CurrentX can jump to the value column (XLeftValue or XRightValue) before Print ends
    ''' the line and advances CurrentY.
    ''' </summary>
    Sub PrintWeir()

        Dim I As Short
        Dim N As Short
        Dim YLab As Single
        Dim XWidth As Single
        Dim XC As Single
        Dim TH As Single

        ' Any runtime error from here on, including one in the drawing math, jumps to ErrHandler,
        ' which reports it and returns without rethrowing.
        On Error GoTo ErrHandler

        ' The page scale set below maps the sheet to 80 by 105 user units with the origin at the
        ' top left. That makes x 4 and x 75 the left and right text margins and puts the title
        ' rule at y 7.
        Printer.Orientation = PrinterObjectConstants.vbPRORPortrait

        Printer.FontName = "Arial" 'English text must be Arial (in MainMenu_Print_Weir.frm as well)
        Printer.FontSize = 8

        'Print Sheet header ------------------------------------------------
        'Scale in user units  
        Printer.Scale(0, 0, 80, 105)

        Printer.DrawStyle = 0
        Printer.DrawWidth = 6
        Printer.FillStyle = 1
        Printer.FontBold = True

        Printer.FontSize = 18
        Printer.Line(4, 7, 75, 7)

        Printer.DrawWidth = 6
        Printer.CurrentX = 4
        Printer.CurrentY = 3
        Printer.Print(My.Resources.MainMenu_Weir_Report)

        Printer.FontSize = 8
        Printer.FontBold = False

        ' Me.Text serves as a scratch string here: it is printed as the second header line, then
        ' replaced by today's date formatted from a resource pattern.
        Me.Text = My.Resources.MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_
        Printer.CurrentX = 4
        Printer.CurrentY = 7.5
        Printer.Print(Me.Text)
        ' The date is right aligned by starting it at 75 minus its width, so a date 20 units wide
        ' starts at x 55 and ends on the right margin.
        Me.Text = VB6.Format(Today, My.Resources.MainMenu_dddd__mmm_d_yyyy)

        'SET THE CURRENT X POSITION TO PRINT RIGHT MARGIN  
        Printer.CurrentX = 75 - Printer.TextWidth(Me.Text)
        Printer.CurrentY = 7.5
        Printer.Print(Me.Text)

        Printer.FontBold = True
        Printer.FontSize = 14

        Printer.CurrentY = 11
        Printer.CurrentX = 4
        Printer.Print(Module1.WeirName)
        Printer.FontSize = 12

        ' CurrentY 15 is the top of the input column on the left and of the results column, which
        ' is started later at the same height.
        Printer.CurrentY = 15
        'SET THE CURRENT X POSITION TO PRINT LEFT LABEL  
        Printer.CurrentX = 4
        Printer.Print(EnumToString(GetType(EnumWeirType), Module1.WeirType(Module1.Sc), True) & My.Resources.MainMenu__Weir)
        Printer.FontBold = False

        Printer.CurrentX = 4
        Printer.Write(My.Resources.MainMenu_Crest)

        Printer.CurrentX = XLeftValue
        Printer.Print(String.Format("=  {0}", EnumToString(GetType(EnumWeirCrest), Module1.WeirCrest(Module1.Sc), True)))

        Printer.CurrentX = 4
        ' The second input row depends on the weir type: a V-notch stores its notch angle in
        ' WeirL, a circular weir its diameter, and the other types a bottom length. The value line
        ' below reads WeirL in all three cases.
        If Module1.WeirType(Module1.Sc) = EnumWeirType.ExpressApp_V_Notch Then
            Printer.Write(My.Resources.MainMenu_Angle__Deg_)
        ElseIf Module1.WeirType(Module1.Sc) = EnumWeirType.ExpressApp_Circular Then
            Printer.Write(String.Format(My.Resources.ExpressApp_Diameter_format_0, Module1.UnitFeet))
        Else
            Printer.Write(String.Format(My.Resources.MainMenu_Bottom_Length__0_, Module1.UnitFeet))
        End If

        Printer.CurrentX = XLeftValue
        ' The angle is printed from EngValue with no decimals, while lengths use Value with the
        ' unit format.
        If Module1.WeirType(Module1.Sc) = EnumWeirType.ExpressApp_V_Notch Then
            Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirL(Module1.Sc).EngValue, "0")))
        Else
            Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirL(Module1.Sc).Value, Module1.UnitFormat)))
        End If

        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Total_Depth_format_0, Module1.UnitFeet))
        Printer.CurrentX = XLeftValue
        Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirD(Module1.Sc).Value, Module1.UnitFormat)))

        Printer.CurrentX = 4
        ' Extra geometry rows appear only for compound (x and a), trapezoidal (side slope z) and
        ' proportional (a) weirs. Other types print nothing here.
        Select Case Module1.WeirType(Module1.Sc)
            Case EnumWeirType.ExpressApp_Compound
                Printer.Write(String.Format(My.Resources.MainMenu_Length__x__0_, Module1.UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.Weirx(Module1.Sc).Value, Module1.UnitFormat)))
                Printer.CurrentX = 4
                Printer.Write(String.Format(My.Resources.MainMenu_Depth__a__0_, Module1.UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.Weira(Module1.Sc).Value, Module1.UnitFormat)))

            Case EnumWeirType.ExpressApp_Trapezoidal
                Printer.Write(My.Resources.MainMenu_Side_Slope__z_1_)
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.Weirz(Module1.Sc), Module1.UnitFormat)))

            Case EnumWeirType.ExpressApp_Proportional
                Printer.Write(String.Format(My.Resources.MainMenu_Depth__a__0_, Module1.UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.Weira(Module1.Sc).Value, Module1.UnitFormat)))
        End Select

        ' The empty Print leaves a blank line before the Calculations block.
        Printer.Print()
        Printer.CurrentX = 4
        Printer.FontBold = True
        Printer.Print(My.Resources.MainMenu_Calculations)
        Printer.FontBold = False

        Printer.CurrentX = 4
        Printer.Write(My.Resources.MainMenu_Weir_Coeff__Cw_)
        Printer.CurrentX = XLeftValue
        Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirCoeff(Module1.Sc), Module1.UnitFormat)))

        Printer.CurrentX = 4
        Printer.Write(My.Resources.MainMenu_Compute_by_colon)
        Printer.CurrentX = XLeftValue
        Printer.Print(EnumToString(GetType(EnumWeirMethod), Module1.WeirMethod(Module1.Sc), True))


        ' Only the input that drives the chosen compute method is printed: the increment count,
        ' the known flow (read from WeirQ(0), not indexed by Sc) or the known depth.
        Select Case Module1.WeirMethod(Module1.Sc)

            Case EnumWeirMethod.ExpressApp_Q_vs_Depth
                Printer.CurrentX = 4
                Printer.Write(My.Resources.MainMenu_No__Increments_)
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirQINCR(Module1.Sc), "0")))

            Case EnumWeirMethod.ExpressApp_Known_Q
                Printer.CurrentX = 4
                Printer.Write(String.Format(My.Resources.MainMenu_Known_Q__0_, Module1.UnitQ))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirQ(0).Value, Module1.UnitFormat)))

            Case EnumWeirMethod.ExpressApp_Known_Depth
                Printer.CurrentX = 4
                Printer.Write(String.Format(My.Resources.MainMenu_Known_Depth__0_, Module1.UnitFeet))
                Printer.CurrentX = XLeftValue
                Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirKnownD(Module1.Sc).Value, Module1.UnitFormat)))

        End Select

        ' Resetting CurrentY to 15 starts the results column at the same height as the inputs,
        ' beside them at XRightLabel.
        Printer.CurrentY = 15
        Printer.CurrentX = XRightLabel
        Printer.FontBold = True
        Printer.Print(My.Resources.MainMenu_Highlighted)

        Printer.FontBold = False
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.ExpressApp_Depth_format_0, Module1.UnitFeet))
        Printer.CurrentX = XRightValue
        ' Every result value in this column comes from element 0 of its array.
        Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirDepth(0).Value, Module1.UnitFormat)))


        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.ExpressApp_Q_format_0, Module1.UnitQ))
        Printer.CurrentX = XRightValue
        ' The test uses the printed, displayed flow.
        ' Flows under 10 get three decimals so small values don't round away.
        If Module1.WeirQ(0).Value < 10 Then
            ' A flow of 4.2 prints as 4.200, while 12.5 uses the unit format.
            Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirQ(0).Value, "0.000")))
        Else
            Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirQ(0).Value, Module1.UnitFormat)))
        End If

        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Area__0_, Module1.UnitArea))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirArea(0).Value, Module1.UnitFormat)))

        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.ExpressApp_Velocity__0_, Module1.UnitVel))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirVel(0).Value, Module1.UnitFormat)))

        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Top_Width__0_, Module1.UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(Module1.WeirTopWid(0).Value, Module1.UnitFormat)))

        'If user chooses to print P-Curve then print  P-Curve instead of the drawing
        If PCBut.Checked = True Then
            ' When PCBut is checked, the page keeps the header and values but gets the curve
            ' instead of the cross-section. The method returns right after, so nothing below runs
            ' and the drawing scale is never set.
            PrintWeirPCurve()
            On Error GoTo 0
            Exit Sub
        End If

        'SET THE SCALE FOR DRAWING 
        Printer.Scale(SX1, SY1 + (SY1 - SY2) * 0.7, SX2, SY2)
        ' The drawing scale set just above puts its top edge at SY1 + 0.7 × (SY1 − SY2). With SY1
        ' = 5 and SY2 = 0 that is 8.5, so the span from SY2 to SY1 fills the lower 1/1.7 (about 59
        ' %) of the page and leaves the band above for the text.
        Printer.ForeColor = QBColor(BLACK)
        Printer.DrawWidth = IntGridLineWidth
        Printer.FillStyle = 1
        Printer.FontSize = 10
        ' Minor grid: for each major interval I, IncV steps through I + N/InterYScale. With
        ' InterYScale 4 and I = 0, the light grey lines fall at StartY plus 0.25, 0.5, 0.75 and 1
        ' times YSCALE.
        For I = 0 To YScaleTicks - 1
            IncV = I
            For N = 1 To InterYScale 'DRAW INTERGRID LINES
                IncV = IncV + 1 / InterYScale
                Printer.Line(XMINV, StartY + IncV * YSCALE, LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200))
            Next N

        Next I


        Printer.ForeColor = QBColor(BLACK)
        Printer.DrawWidth = GridLineWidth
        ' Draws a vertical line at every multiple of SCX from 0 to LIMIT, LIMIT + 1 lines in all.
        ' Each is labelled with its x value converted by LengthFt2M.Factor and centred on the line
        ' by moving CurrentX back half the text width.
        For I = 0 To LIMIT

            Printer.Line(I * SCX, StartY + 0.01 * Printer.ScaleHeight, I * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0))

            Printer.CurrentX = I * SCX

            ' For a user-defined channel under the Channels task, the labels are shifted down by
            ' one SCX, so the line at I = 1 reads 0. Str puts a leading space before non-negative
            ' numbers.
            If Task = My.Resources.MainMenu_Channels And Module1.ChType(Module1.Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                GridText = Str((I * SCX - SCX) * LengthFt2M.Factor)
            Else
                GridText = Str(I * SCX * LengthFt2M.Factor)
            End If

            ' Abs keeps the text offsets pointing the same way even when the user scale makes
            ' TextHeight come back negative.
            Printer.CurrentY = StartY - 0.75 * Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = Printer.CurrentX - 0.5 * Printer.TextWidth(GridText)
            Printer.Print(GridText)
        Next I

        Printer.FontSize = 12

        'Print the depth unit on the left hand side of the chart
        GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, Module1.UnitFeet)

        ' Both depth captions sit 2.5 text heights beyond the top major tick: one to the left of
        ' XMINV, the other just right of the grid.
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.5 * Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = XMINV - 1.25 * Abs(Printer.TextWidth(GridText))

        Printer.Print(GridText)

        GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, Module1.UnitFeet)

        'Print depth unit on the right hand side of the chart
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.5 * Abs(Printer.TextHeight(GridText))
        Printer.CurrentX = LIMIT * SCX + 0.02 * Printer.ScaleWidth
        Printer.Print(GridText)

        'Objects title 
        GridText = Module1.WeirName
        Printer.FontBold = True
        Printer.FontSize = 12
        Printer.CurrentY = StartY + YSCALE * YScaleTicks + 2.5 * Abs(Printer.TextHeight(GridText))
        ' The weir name is centred on the midpoint of XMINV and XMAXV by subtracting half its
        ' width.
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Abs(Printer.TextWidth(GridText))
        Printer.Print(GridText)

        Printer.FontSize = 10
        Printer.FontBold = False


        ' Major depth ticks run from 0 to YScaleTicks inclusive, one more line than the minor loop
        ' draws. Each tick extends 2 % of the scale width past the grid on both sides, and its
        ' label is printed at both ends.
        For I = 0 To YScaleTicks 'ADD DEPTH SCALE
            Printer.Line(XMINV - 0.02 * Printer.ScaleWidth, StartY + (I) * YSCALE, LIMIT * SCX + 0.02 * Printer.ScaleWidth, StartY + (I) * YSCALE, RGB(0, 0, 0))
            YLab = StartY + (I) * YSCALE
            ' Fix truncates toward zero to two decimals after unit conversion: 1.2345 becomes
            ' 123.45, then 123, then 1.23.
            YLab = Fix(YLab * LengthFt2M.Factor * 100) / 100
            GridText = VB6.Format(YLab, Module1.UnitFormat)
            Printer.CurrentY = StartY + (I) * YSCALE + 0.5 * Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = XMINV - 0.02 * Printer.ScaleWidth - 1.25 * Printer.TextWidth(GridText)
            Printer.Print(GridText)

            Printer.CurrentY = StartY + (I) * YSCALE + 0.5 * Abs(Printer.TextHeight(GridText))
            Printer.CurrentX = LIMIT * SCX + 0.02 * Printer.ScaleWidth + Printer.TextWidth("A")
            Printer.Print(GridText)
        Next I


        'ADD LABLEL FOR WIDTH  
        Printer.FontSize = 12
        GridText = String.Format(My.Resources.MainMenu_Length__0_, Module1.UnitFeet)
        Printer.CurrentY = StartY + (2) * Printer.TextHeight(GridText)
        ' The factor of 1 centres the length caption on XMAXV, not on the midpoint.
        Printer.CurrentX = XMINV + (XMAXV - XMINV) * 1 - 0.5 * Abs(Printer.TextWidth(GridText))
        Printer.Print(GridText)

        Printer.FontSize = 10


        ' Legend entries run in a row near StartY. Each is a sample stroke 5 % of the scale width
        ' long followed by its label, and the next entry starts one stroke width after the end of
        ' that label, measured with the previous entry's text.
        XWidth = 0.05 * Printer.ScaleWidth
        GridText = My.Resources.MainMenu___Weir  'ADD ANNOTATION PRINT
        Printer.ForeColor = WeirColor
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0

        H = XMINV
        K = StartY + 2.5 * Printer.TextHeight(GridText)
        Printer.Line(H, K, H + XWidth, K, WeirColor)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(BLACK)
        Printer.Print(GridText)

        Printer.ForeColor = WaterColor
        Printer.DrawWidth = LineWidth
        Printer.DrawStyle = 0
        H = XMINV + XWidth + 1 * Printer.TextWidth(GridText) + 1 * XWidth
        K = StartY + 2.5 * Printer.TextHeight(GridText)
        Printer.Line(H, K, H + XWidth, K, WaterColor)
        Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
        Printer.ForeColor = QBColor(BLACK)
        GridText = My.Resources.MainMenu___W_S_
        Printer.Print(GridText)

        ' The EGL legend entry is drawn dashed (DrawStyle 1) and appears only when EGLBUT is
        ' checked. DrawStyle goes back to solid afterwards.
        If EGLBUT.Checked = True Then
            Printer.ForeColor = QBColor(BLACK)
            Printer.DrawWidth = 1
            Printer.DrawStyle = 1
            H = H + XWidth + 1 * Printer.TextWidth(GridText) + 1 * XWidth
            K = StartY + 2.5 * Printer.TextHeight(GridText)
            Printer.Line(H, K, H + XWidth, K)
            Printer.CurrentY = K - 0.5 * Printer.TextHeight(GridText)
            Printer.ForeColor = QBColor(BLACK)
            GridText = My.Resources.MainMenu___EGL
            Printer.Print(GridText)
            Printer.DrawStyle = 0
        End If

        ' TH is the opening width at the crest height WeirD, and XC is the horizontal centre used
        ' for the water surface and the outline. Rectangular and compound weirs start at x = SCX,
        ' so their XC is SCX + L/2; the other types centre on LIMIT × SCX / 2.
        Select Case Module1.WeirType(Module1.Sc)

            Case EnumWeirType.ExpressApp_Rectangular
                TH = Module1.WeirL(Module1.Sc).EngValue
                XC = SCX + Module1.WeirL(Module1.Sc).EngValue * 0.5

            Case EnumWeirType.ExpressApp_Compound
                TH = Module1.WeirL(Module1.Sc).EngValue
                XC = SCX + Module1.WeirL(Module1.Sc).EngValue * 0.5

            Case EnumWeirType.ExpressApp_Circular
                TH = Module1.WeirL(Module1.Sc).EngValue
                XC = LIMIT * SCX * 0.5

            Case EnumWeirType.ExpressApp_V_Notch
                ' V-notch: TH = 2 × D × tan(angle/2). A 90 degree notch 1 deep gives 2 × 1 × tan
                ' 45° = 2.
                TH = Module1.WeirD(Module1.Sc).EngValue * Tan(Module1.WeirL(Module1.Sc).EngValue * (Module1.PI / 180) * 0.5) * 2
                XC = LIMIT * SCX * 0.5

            Case EnumWeirType.ExpressApp_Trapezoidal
                ' Trapezoid: the bottom length plus z × D on each side. With L 3, D 1 and z 2,
                ' that gives 3 + 1 × 2 × 2 = 7.
                TH = Module1.WeirL(Module1.Sc).EngValue + Module1.WeirD(Module1.Sc).EngValue * Module1.Weirz(Module1.Sc) * 2
                XC = LIMIT * SCX * 0.5

            Case EnumWeirType.ExpressApp_Proportional
                ' Proportional: TH = L × (1 − 0.315 × atan(√((D − a)/a))). With L 2, D 2 and a 1,
                ' atan 1 ≈ 0.785, so TH ≈ 2 × (1 − 0.247) ≈ 1.51. The same formula traces the
                ' curved sides below.
                TH = Module1.WeirL(Module1.Sc).EngValue * (1 - 0.315 * Atan(((Module1.WeirD(Module1.Sc).EngValue - Module1.Weira(Module1.Sc).EngValue) / Module1.Weira(Module1.Sc).EngValue) ^ 0.5))
                XC = LIMIT * SCX * 0.5
        End Select


        'Print water surface
        Printer.DrawWidth = LineWidth
        ' The water surface is a line WeirTopWid wide, centred on XC at height WeirDepth, both
        ' read from element 0.
        Printer.Line(XC - Module1.WeirTopWid(0).EngValue * 0.5, Module1.WeirDepth(0).EngValue, XC + Module1.WeirTopWid(0).EngValue * 0.5, Module1.WeirDepth(0).EngValue, WaterColor)

        ' ScaleX converts the top width from user units to inches; the surface marker below is
        ' drawn only when that width exceeds 0.2 inch on paper.
        XWidth = Printer.ScaleX(Module1.WeirTopWid(0).EngValue, VB6Constants.vbUser, VB6Constants.vbInches)

        'Add Water Surface Arrows  
        If XWidth > 0.2 Then
            XWidth = 0.5
            H = XC
            ' The marker is a small triangle built with PSet, then Line(True, 0, 0, False, H, K),
            ' which draws from the current pen position to (H, K) and moves the pen there. Offsets
            ' are fixed inch distances converted with ScaleX and ScaleY, so the marker keeps its
            ' size on paper whatever the drawing scale.
            K = Module1.WeirDepth(0).EngValue - Printer.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
            Printer.DrawWidth = 1
            Printer.PSet(H, K, WaterColor)
            Printer.DrawWidth = LineWidth

            H = H - Printer.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
            K = K - Printer.ScaleY(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
            Printer.Line(True, 0, 0, False, H, K, WaterColor)
            H = H + 2 * Printer.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
            Printer.Line(True, 0, 0, False, H, K, WaterColor)

            H = XC
            K = Module1.WeirDepth(0).EngValue - Printer.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
            Printer.Line(True, 0, 0, False, H, K, WaterColor)

            ' The two short lines on the opposite side of the surface are added only when 0.12
            ' inch in user units is less than the water depth, so they fit between the surface and
            ' the weir floor at 0.
            If Abs(Printer.ScaleY(0.12, VB6Constants.vbInches, VB6Constants.vbUser)) < Module1.WeirDepth(0).EngValue Then

                K = Module1.WeirDepth(0).EngValue + Printer.ScaleY(0.05, VB6Constants.vbInches, VB6Constants.vbUser)
                H = H - Printer.ScaleX(0.15, VB6Constants.vbInches, VB6Constants.vbUser)
                Printer.PSet(H, K, WaterColor)
                H = H + Printer.ScaleX(0.3, VB6Constants.vbInches, VB6Constants.vbUser)
                Printer.Line(True, 0, 0, False, H, K, WaterColor)

                K = Module1.WeirDepth(0).EngValue + Printer.ScaleY(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
                H = XC

                H = H - Printer.ScaleX(0.1, VB6Constants.vbInches, VB6Constants.vbUser)
                Printer.PSet(H, K, WaterColor)
                H = H + Printer.ScaleX(0.2, VB6Constants.vbInches, VB6Constants.vbUser)

                Printer.Line(True, 0, 0, False, H, K, WaterColor)
            End If


        End If

        'DRAW THE WEIRS
        H = 0
        ' Each outline starts with PSet at its first corner, then continues as one pen path
        ' through Line(True, 0, 0, False, ...).
        K = 0
        Printer.DrawWidth = 1

        Select Case Module1.WeirType(Module1.Sc)

            ' Rectangular: from (SCX, D) down to 0, across L, and back up to D.
            Case EnumWeirType.ExpressApp_Rectangular
                H = SCX
                K = Module1.WeirD(Module1.Sc).EngValue

                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                K = 0
                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                H = H + Module1.WeirL(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

            ' Compound: a wide step of height a with a central slot x wide that goes down to 0.
            ' With L 6, x 2 and a 1, each shoulder is (6 − 2)/2 = 2 wide.
            Case EnumWeirType.ExpressApp_Compound
                H = SCX
                K = Module1.WeirD(Module1.Sc).EngValue

                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                K = Module1.Weira(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                H = H + (Module1.WeirL(Module1.Sc).EngValue - Module1.Weirx(Module1.Sc).EngValue) * 0.5
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                K = 0
                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                H = H + Module1.Weirx(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                K = Module1.Weira(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                H = H + (Module1.WeirL(Module1.Sc).EngValue - Module1.Weirx(Module1.Sc).EngValue) * 0.5
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

            ' Circular: the centre sits at (XC, L/2). Each loop walks K from 0 to the radius r in
            ' 0.01 steps, plotting x = XC ∓ √(r² − K²) at height r − K, which traces a lower
            ' quarter circle from the side point down to the bottom at (XC, 0).
            Case EnumWeirType.ExpressApp_Circular
                XC = LIMIT * SCX * 0.5
                H = XC - Module1.WeirL(Module1.Sc).EngValue * 0.5
                K = Module1.WeirL(Module1.Sc).EngValue * 0.5

                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                For K = 0 To Module1.WeirL(Module1.Sc).EngValue * 0.5 Step 0.01
                    H = XC - ((Module1.WeirL(Module1.Sc).EngValue * 0.5) ^ 2 - K ^ 2) ^ 0.5
                    Printer.Line(True, 0, 0, False, H, Module1.WeirL(Module1.Sc).EngValue * 0.5 - K, WeirColor)
                Next K

                H = XC
                K = 0
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                ' The right quarter starts with its own PSet at the right side point, so its arc
                ' does not join onto the end of the left one.
                H = XC + Module1.WeirL(Module1.Sc).EngValue * 0.5
                K = Module1.WeirL(Module1.Sc).EngValue * 0.5
                Printer.DrawWidth = 1
                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                For K = 0 To Module1.WeirL(Module1.Sc).EngValue * 0.5 Step 0.01
                    H = XC + ((Module1.WeirL(Module1.Sc).EngValue * 0.5) ^ 2 - K ^ 2) ^ 0.5
                    Printer.Line(True, 0, 0, False, H, Module1.WeirL(Module1.Sc).EngValue * 0.5 - K, WeirColor)
                Next K

                H = XC
                K = 0
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

            Case EnumWeirType.ExpressApp_V_Notch
                H = 0
                K = 0

                ' V-notch sides run from the crest corners at XC ± D × tan(angle/2) down to the
                ' vertex at (XC, 0).
                H = XC - Module1.WeirD(Module1.Sc).EngValue * Tan(Module1.WeirL(Module1.Sc).EngValue * (Module1.PI / 180) * 0.5)
                K = Module1.WeirD(Module1.Sc).EngValue

                Printer.DrawWidth = 1
                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                K = 0
                H = XC
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                H = XC + Module1.WeirD(Module1.Sc).EngValue * Tan(Module1.WeirL(Module1.Sc).EngValue * (Module1.PI / 180) * 0.5)
                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

            ' Trapezoid: from the crest corner at XC − TH/2 down to the bottom corner at XC − L/2,
            ' across to XC + L/2, then up to XC + TH/2.
            Case EnumWeirType.ExpressApp_Trapezoidal

                H = XC - TH * 0.5
                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.DrawWidth = 1
                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                K = 0
                H = XC - Module1.WeirL(Module1.Sc).EngValue * 0.5
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                H = XC + Module1.WeirL(Module1.Sc).EngValue * 0.5
                Printer.Line(True, 0, 0, False, H, K, WeirColor)


                H = XC + TH * 0.5
                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

            Case EnumWeirType.ExpressApp_Proportional

                H = 0
                K = 0
                XC = LIMIT * SCX * 0.5
                Printer.DrawWidth = 1
                H = XC - TH * 0.5

                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                ' Proportional: K is the height above a. Each side walks from K = D − a down to 0
                ' in 0.01 steps, plotting the half width from the TH formula at height K + a, so
                ' at K = 0 the width is the full L at height a. The loop stops once K drops below
                ' 0, so it is skipped when D < a.
                K = Module1.WeirD(Module1.Sc).EngValue - Module1.Weira(Module1.Sc).EngValue

                Do While K >= 0

                    H = Module1.WeirL(Module1.Sc).EngValue * (1 - 0.315 * Atan((K / Module1.Weira(Module1.Sc).EngValue) ^ 0.5))
                    H = XC - H * 0.5
                    Printer.Line(True, 0, 0, False, H, K + Module1.Weira(Module1.Sc).EngValue, WeirColor)

                    K = K - 0.01
                Loop

                ' From the end of the left curve the pen goes to (XC − L/2, a). The right curve
                ' then starts fresh with a PSet at its crest corner.
                H = XC - Module1.WeirL(Module1.Sc).EngValue * 0.5
                K = Module1.Weira(Module1.Sc).EngValue

                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                H = XC + TH * 0.5

                K = Module1.WeirD(Module1.Sc).EngValue
                Printer.DrawWidth = 1
                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                K = Module1.WeirD(Module1.Sc).EngValue - Module1.Weira(Module1.Sc).EngValue

                Do While K >= 0

                    H = Module1.WeirL(Module1.Sc).EngValue * (1 - 0.315 * Atan((K / Module1.Weira(Module1.Sc).EngValue) ^ 0.5))
                    H = XC + H * 0.5
                    Printer.Line(True, 0, 0, False, H, K + Module1.Weira(Module1.Sc).EngValue, WeirColor)

                    K = K - 0.01
                Loop

                H = XC + Module1.WeirL(Module1.Sc).EngValue * 0.5
                K = Module1.Weira(Module1.Sc).EngValue

                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                ' The base rectangle below a is drawn last: from (XC + L/2, a) down to 0, across L
                ' to the left, and back up to a.
                H = XC + Module1.WeirL(Module1.Sc).EngValue * 0.5
                K = Module1.Weira(Module1.Sc).EngValue
                Printer.DrawWidth = 1
                Printer.PSet(H, K, WeirColor)
                Printer.DrawWidth = LineWidth

                K = 0
                Printer.Line(True, 0, 0, False, H, K, WeirColor)
                H = H - Module1.WeirL(Module1.Sc).EngValue

                Printer.Line(True, 0, 0, False, H, K, WeirColor)

                K = Module1.Weira(Module1.Sc).EngValue
                Printer.Line(True, 0, 0, False, H, K, WeirColor)

        End Select

        ' Every type gets the same plate frame: from the left crest corner (XC − TH/2, D) out to
        ' XMINV, to StartY, across to LIMIT × SCX, up to D and back to the right crest corner.
        ' This leaves the opening between XC ± TH/2 unframed.
        H = XC - TH * 0.5
        K = Module1.WeirD(Module1.Sc).EngValue
        Printer.DrawWidth = 1
        Printer.PSet(H, K, WeirColor)
        Printer.DrawWidth = LineWidth


        H = XMINV
        Printer.Line(True, 0, 0, False, H, K, WeirColor)


        K = StartY
        Printer.Line(True, 0, 0, False, H, K, WeirColor)


        H = LIMIT * SCX
        Printer.Line(True, 0, 0, False, H, K, WeirColor)


        K = Module1.WeirD(Module1.Sc).EngValue

        Printer.Line(True, 0, 0, False, H, K, WeirColor)


        H = XC + TH * 0.5
        Printer.Line(True, 0, 0, False, H, K, WeirColor)
        ' The EGL is drawn dashed at WeirEGL(0) over the same width as the water surface, and
        ' DrawStyle then returns to solid.
        If EGLBUT.Checked = True Then
            Printer.ForeColor = QBColor(BLACK)
            Printer.DrawWidth = 1
            Printer.DrawStyle = 1
            Printer.Line(XC - Module1.WeirTopWid(0).EngValue * 0.5, Module1.WeirEGL(0).EngValue, XC + Module1.WeirTopWid(0).EngValue * 0.5, Module1.WeirEGL(0).EngValue, QBColor(BLACK))
            Printer.DrawStyle = 0
        End If

        On Error GoTo 0
        Exit Sub

' Any error in the method lands here: the user sees the message, the cursor is reset to the
' default, and the method ends without throwing back to the caller. Output already sent to the
' Printer is not discarded here.
ErrHandler:
        Module1.Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_
        MsgBox(Module1.Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Printing_Error)
        Me.Cursor = Cursors.Default

        On Error GoTo 0

    End Sub

#End Region

End Class
