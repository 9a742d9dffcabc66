' Draws the background of a profile plot in Pic1 for the current Task (1, 2 or 5): minor and major
' grid lines, axis numbers, axis titles, the item name and a colour legend. SetScreen first
' derives the X tick spacing from the X range, extends XMAXV, and fits a Y start, step and tick
' count between YMINV and HT. It then passes both axes through CoordinateConverter and sets the
' user-coordinate window SX1–SY2 before drawing. Its results (SCX, LIMIT, StartY, YSCALE,
' YScaleTicks, XMAXV, PlotBottom, SX1–SY2) are stored in shared fields rather than returned.
' SetScroll is called only when neither zoom flag is set, and centres both scrollbars for that
' window.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Sub SetScreen()

        Pic1.Font = FontChangeSize(Pic1.Font, 8)
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        Pic1.FillStyle = 0
        Pic1.FillColor = RGB(0, 0, 255)
        PADX = XMAXV - XMINV


        Pic1.DrawStyle = 0
        Pic1.DrawWidth = 1

        Dim c, c1 As CoordinateConverter
        Dim V As Single
        Dim NewIncrement As Single

        ''''STEP 1: Calculate grid spacings in XAXIS

        Select Case (XMAXV - XMINV)
            ' Select Case takes the first matching case, so a shared bound goes to the earlier
            ' range. A range of exactly 10 gives SCX = 1, and a range of 12 gives SCX = 2.
            Case Is <= 0.5
                SCX = 0.1
            Case 0.5 To 1.0
                SCX = 0.25
            Case 1.0 To 4.5
                SCX = 0.5
            Case 4.5 To 10
                SCX = 1.0
            Case 10 To 20
                SCX = 2.0
            Case 20 To 75
                SCX = 5.0
            Case 75 To 150
                SCX = 10
            Case 150 To 200
                SCX = 20.0
            Case 200 To 500
                SCX = 50
            Case Is > 500
                SCX = 100
            Case Else
                SCX = 0.5
        End Select

        ''''STEP 2: Calculate grid spacings in YAXIS

        YScaleTicks = 5

        Select Case Task
            Case 1
                ' Extends the X axis past the data so the plot has room on the right. For example,
                ' with SCX = 2 a culvert plot gains 8 units and a channel or weir plot gains 4.
                XMAXV = XMAXV + 4 * SCX
            Case 2
                '2/8/06 change from 2*SCX
                If ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular And SCX < 1 Then SCX = 1 ' 2/1/06 - minimum SCX of 1 for circular
                XMAXV = XMAXV + 2 * SCX
            Case 5
                XMAXV = XMAXV + 2 * SCX
        End Select

        ' #475 : 09/24/2016 - Remove the fixed shift of -1, so that INVERT can start from it's actual value.

        Select Case Task
            Case 1
                StartY = YMINV
            Case 2, 5
                StartY = YMINV
        End Select

        ' Lowers the start by one unit when it lies above DATUM.
        If StartY > DATUM Then StartY = StartY - 1
        ' The first step size is the Y span split into five ticks. For example, HT = 12.3 and
        ' StartY = 2 give 10.3 / 5 = 2.06.
        YSCALE = (HT - StartY) / YScaleTicks

        ' Steps of 1 or more are truncated to whole units, so 2.06 becomes 2. Smaller steps snap
        ' to 1, 0.5, 0.25 or 0.1, and a zero or negative span falls to 0.1.
        Select Case YSCALE
            Case Is >= 1
                YSCALE = Fix((HT - StartY) / YScaleTicks)
            Case 0.75 To 1
                YSCALE = 1
            Case 0.35 To 0.75
                YSCALE = 0.5
            Case 0.2 To 0.35
                YSCALE = 0.25
            Case Is < 0.2
                YSCALE = 0.1
        End Select

        ' If the first grid line would land above DATUM, the start is dropped by one step so that
        ' DATUM stays within the first step.
        If StartY + YSCALE > DATUM Then StartY = StartY - YSCALE

        ' CShort rounds to the nearest whole number, so the tick count can fall short of the span.
        ' For example, 10.3 / 2 = 5.15 gives 5 ticks, which reach only 10.
        YScaleTicks = CShort((HT - StartY) / YSCALE)

        ' Grows the axis until it covers HT. In the example, 2 × 5 = 10 < 10.3, and 2 × 6 = 12
        ' covers it, so the count becomes 6. Otherwise the step itself grows by 1.
        If (YSCALE * YScaleTicks) < (HT - StartY) Then
            If YSCALE * (YScaleTicks + 1) >= (HT - StartY) Then
                YScaleTicks = YScaleTicks + 1
            Else
                YSCALE = YSCALE + 1
            End If
        End If

        If Task = 5 Then
            ' Weir plots always start one step below zero, and the tick count is recomputed from
            ' that start.
            StartY = YSCALE * -1
            YScaleTicks = CShort((HT - StartY) / YSCALE)
        End If

        ' LIMIT is the last X tick index, rounded up so that LIMIT × SCX reaches XMAXV. For
        ' example, XMAXV = 21 with SCX = 2 gives Int(10.5) = 10, and since 20 < 21 LIMIT becomes
        ' 11.
        LIMIT = CShort(Int(XMAXV / SCX))
        If LIMIT * SCX < XMAXV Then LIMIT = LIMIT + 1

        InterYScale = YSCALE * 10

        ' The converter's increment, tick count and start value replace the X-axis values. The
        ' tick count is passed as CUShort, so LIMIT must not be negative here.
        c = New CoordinateConverter(LengthFt2M.Factor, XMINV, SCX, CUShort(LIMIT))
        SCX = c.NewIncrement
        LIMIT = c.NewNumOfTicks
        XMINV = c.NewStartValue

        c1 = New CoordinateConverter(LengthFt2M.Factor, StartY, YSCALE, CUShort(YScaleTicks))
        YSCALE = c1.NewIncrement
        YScaleTicks = c1.NewNumOfTicks
        StartY = c1.NewStartValue

        ' XMAXV is pushed out to the last tick when the ticks reach or pass it, so the axis ends
        ' on a grid line.
        If LIMIT * SCX >= XMAXV Then XMAXV = LIMIT * SCX

        PADX = XMAXV - XMINV
        ' The two StartY terms inside the brackets cancel, leaving StartY − 0.2 × the Y span. For
        ' example, YSCALE 2 × 6 ticks gives StartY − 2.4.
        PlotBottom = CSng(StartY - 0.1 * ((StartY) + 2 * (YSCALE * YScaleTicks) - StartY))

        '#102 : 6/25/2013 - Do not reset the scrollbars and picture area when Panelmoves are toggled.
        If Not ZoomOn And Not ImZoomed Then
            ' The window is padded by 16% of the X extent on each side. The top sits one fifth of
            ' the Y span above the top grid line, and the bottom is PlotBottom.
            SX1 = XMINV - 0.16 * PADX
            SY1 = StartY + 1.2 * (YSCALE * YScaleTicks)
            SX2 = XMAXV + 0.16 * PADX
            SY2 = Me.PlotBottom
            If Task = 2 And (ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular) Then
                SX1 = XMINV - (2 * SCX)
                ' The X extent is made proportional to the Y extent times the control's
                ' width-to-height ratio, giving equal units on both axes so circular shapes keep
                ' their proportions.
                SX2 = SX1 + ((SY1 - SY2) * (PixelsToTwipsX(Pic1.Width) / PixelsToTwipsY(Pic1.Height)))
                ' The scale is applied early only so that ScaleX can turn 12% of the control
                ' width, measured in twips, into user units. The left edge then sits that far left
                ' of zero.
                Pic1.Scale(SX1, SY1, SX2, SY2)
                SX1 = -Pic1.ScaleX(0.12 * PixelsToTwipsX(Pic1.Width), 1, 0)
                SX2 = SX1 + ((SY1 - SY2) * (PixelsToTwipsX(Pic1.Width) / PixelsToTwipsY(Pic1.Height)))

            End If

            SetScroll()
        End If

        Pic1.Scale()

        Select Case ImZoomed
            Case False
                Pic1.Width = Panel.Width
                Pic1.Height = CInt(TwipsToPixelsY(Pic1Ht))
            Case True
                ' When zoomed, the picture is narrowed to leave room for Grid and the vertical
                ' scrollbar, and both scrollbars are placed along its right and bottom edges.
                Pic1.Width = CInt(TwipsToPixelsX(PixelsToTwipsX(Me.Width) - PixelsToTwipsX(Grid.Left) - PixelsToTwipsX(Grid.Width) * 1.05 - 1.5 * PixelsToTwipsX(SCROLLY.Width)))
                Pic1.Height = CInt(TwipsToPixelsY(Pic1Ht - PixelsToTwipsY(SCROLLX.Height)))
                SCROLLY.Left = CInt(TwipsToPixelsX(PixelsToTwipsX(Pic1.Left) + PixelsToTwipsX(Pic1.Width)))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height
                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = CInt(TwipsToPixelsY(PixelsToTwipsY(Pic1.Top) + PixelsToTwipsY(Pic1.Height)))
                SCROLLX.Width = Pic1.Width
        End Select

        SCROLLX.Visible = ImZoomed
        SCROLLY.Visible = ImZoomed

        ' ScrollPanel fills the corner where the two scrollbars meet, and is shown only when
        ' zoomed.
        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height

        ScrollPanel.Visible = ImZoomed

        Pic1.Scale(SX1, SY1, SX2, SY2)

        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        Pic1.FillStyle = 1

        ' Caps the minor lines per step. YSCALE 2 gives 20, halved to 10, then set to 5. YSCALE
        ' 0.5 gives 5, which is kept, and YSCALE 0.1 gives 1.
        If InterYScale > 10 Then InterYScale = InterYScale / 2

        If InterYScale >= 10 Then InterYScale = 5
        ''' X-GRID
        Dim X1, Y1 As Short

        For Y1 = CShort(0) To (YScaleTicks - 1)
            ' IncV runs from the tick index up to the next index in steps of 1/InterYScale. With 5
            ' minor lines, the light grey lines fall at 0.2, 0.4 … 1.0 of each step above it.
            IncV = Y1
            '8/4/05 change loop upper bound 'InterYScale' to Int(InterYScale)
            For X1 = 1 To CShort(InterYScale)
                IncV = IncV + 1 / InterYScale
                'Fixed #269 Minor grid lines not shown for very small vertical scales
                Pic1.Line(XMINV, StartY + IncV * YSCALE, LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next X1
        Next Y1

        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1

        ' One vertical line per X tick, starting at the tick index of XMINV. Each label is the
        ' station times LengthFt2M.Factor, centred under its line and placed just below StartY.
        For X1 = CShort(XMINV / SCX) To LIMIT
            Pic1.Line(X1 * SCX, StartY + 0.01 * Pic1.ScaleHeight, X1 * SCX, StartY + (YSCALE * YScaleTicks), RGB(0, 0, 0), False, False)
            Pic1.CurrentX = X1 * SCX
            If Task = 2 And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                ' User-defined channel labels are shifted back by one SCX.
                GridText = Str((X1 * SCX - SCX) * LengthFt2M.Factor)
            Else
                GridText = Str((X1 * SCX) * LengthFt2M.Factor)
            End If
            Pic1.CurrentY = StartY - 0.55 * Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = Pic1.CurrentX - 0.5 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)
        Next X1

        Select Case Task

            Case 1
                '#165: Use formatted string
                GridText = String.Format(My.Resources.ExpressApp_Elev_format_0, UnitFeet)
                ' The left and right axis titles are printed 2.5 text heights above the top grid
                ' line. Math.Abs keeps the offset in the same direction whatever the sign
                ' TextHeight returns in this scale.
                Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2.5 * Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = XMINV - 1.5 * Math.Abs(Pic1.TextWidth(GridText))
                Pic1.Print(GridText)


                '#165: Use formatted string
                GridText = String.Format(My.Resources.ExpressApp_Hw_Depth_format_0, UnitFeet)
                Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2.5 * Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = XMINV + (LIMIT * SCX) - 0.2 * Math.Abs(Pic1.TextWidth(GridText))
                Pic1.Print(GridText)

                GridText = CulvName

            Case 2

                '#165: Use formatted string
                GridText = String.Format(My.Resources.ExpressApp_Elev_format_0, UnitFeet)
                Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2.5 * Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = XMINV - 1.5 * Math.Abs(Pic1.TextWidth(GridText))
                Pic1.Print(GridText)

                '#165: Use formatted string
                GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
                Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2.5 * Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = (LIMIT * SCX) + (0.02 * Pic1.ScaleWidth)
                Pic1.Print(GridText)

                GridText = ChannelName

            Case 5

                '#165: Use formatted string
                GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
                Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2.5 * Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = XMINV - 1.25 * Math.Abs(Pic1.TextWidth(GridText))
                Pic1.Print(GridText)

                '#165: Use formatted string
                GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
                Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2.5 * Math.Abs(Pic1.TextHeight(GridText))
                Pic1.CurrentX = (LIMIT * SCX) + (0.02 * Pic1.ScaleWidth)
                Pic1.Print(GridText)
                GridText = WeirName

        End Select

        Pic1.Font = FontChangeBold(Pic1.Font, True)
        Pic1.Font = FontChangeSize(Pic1.Font, 10)

        Pic1.CurrentY = StartY + YSCALE * YScaleTicks + 2 * Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)

        Pic1.Font = FontChangeSize(Pic1.Font, 8)
        Pic1.Font = FontChangeBold(Pic1.Font, False)
        ''' Y-GRID

        For X1 = 0 To YScaleTicks

            ' Each major Y line extends 2% of the scale width beyond both ends of the grid. The
            ' left label is the elevation times LengthFt2M.Factor, formatted with UnitFormat.
            Pic1.Line(XMINV - 0.02 * Pic1.ScaleWidth, StartY + X1 * YSCALE, LIMIT * SCX + (0.02 * Pic1.ScaleWidth), StartY + X1 * YSCALE, RGB(0, 0, 0), False, False)
            NewIncrement = StartY + (X1 * YSCALE)
            NewIncrement = NewIncrement * LengthFt2M.Factor
            GridText = Support.Format(NewIncrement, UnitFormat)

            Pic1.CurrentY = StartY + X1 * YSCALE + 0.5 * Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = XMINV - 0.02 * Pic1.ScaleWidth - (1.25 * Pic1.TextWidth(GridText))
            Pic1.Print(GridText)
            Pic1.CurrentY = StartY + X1 * YSCALE + 0.5 * Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = (LIMIT * SCX + (0.02 * Pic1.ScaleWidth)) + Pic1.TextWidth("A")
            ' The right-hand label is the converted elevation minus INVU(Sc).Value for Task 1, or
            ' minus ChInvEl(Sc).Value for Task 2. For Task 5, GridText is not changed, so the left
            ' label is repeated.
            Select Case Task
                Case 1
                    GridText = Support.Format(((NewIncrement - INVU(Sc).Value)), UnitFormat)
                Case 2
                    GridText = Support.Format(((NewIncrement - ChInvEl(Sc).Value)), UnitFormat)

            End Select
            Pic1.Print(GridText)

        Next X1


        If Task = 2 And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
            '#303: Use formatted string
            GridText = String.Format(My.Resources.MainMenu_Sta__0_, UnitFeet)
        Else
            '#303: Use formatted string
            GridText = String.Format(My.Resources.MainMenu_Reach__0_, UnitFeet)
        End If
        '#619 - Weir length unit is FEET
        If (Task = My.Resources.MainMenu_Weirs) Then
            '#303: Use formatted string
            GridText = String.Format(My.Resources.MainMenu_Length__0_, UnitFeet)
        End If

        '02/11/2016 #428 #236 - Add EGL text for the non-circular channels and for reports also.
        If EGLBUT.Checked And Task = My.Resources.MainMenu_Channels And ChType(Sc) = ExpressEnums.EnumChType.ExpressApp_Circular Then GridText = String.Empty


        ' The X-axis title is centred on XMAXV and offset from StartY by 7.5% of the scale height.
        ' It is printed empty for circular channels when EGL is checked.
        Pic1.CurrentY = StartY + 0.075 * Pic1.ScaleHeight
        Pic1.CurrentX = XMINV + (XMAXV - XMINV) * 1 - 0.5 * Math.Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)


        ' V is both the length of each legend swatch and the gap after each label.
        V = 0.05 * Pic1.ScaleWidth
        Select Case Task

            Case 1

                '#681: Use formatted string
                GridText = String.Format(My.Resources.MainMenu____0__Culvert, EnumFuncs.EnumToString(GetType(ExpressEnums.EnumLType), LType(Sc), True))
                Pic1.ForeColor = PipeOutline
                Pic1.DrawWidth = 2
                Pic1.DrawStyle = 0
                ' Each legend entry draws a swatch at H on the row K, then prints its label in
                ' black after the swatch. The next H is the previous H plus V, plus the label
                ' width, plus V.
                H = XMINV
                K = StartY + 2.5 * Pic1.TextHeight(GridText)
                Pic1.Line(H, K, H + V, K, -1, False, False)
                Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                Pic1.ForeColor = QBColor(0)
                Pic1.Print(GridText)

                '> ’    Now WATER
                '!!!!><<<<!!!!TEXT

                Pic1.ForeColor = WaterColor
                Pic1.DrawWidth = 2
                Pic1.DrawStyle = 0
                ' This first H is measured from XMINV using the width of the culvert label.
                H = XMINV + V + Pic1.TextWidth(GridText) + 1 * V
                K = StartY + 2.5 * Pic1.TextHeight(GridText)
                Pic1.Line(H, K, H + V, K, -1, False, False)
                Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                Pic1.ForeColor = QBColor(0)
                GridText = My.Resources.MainMenu___HGL
                Pic1.Print(GridText)
                '> ’    Now Embankment
                '!!!!><<<<!!!!TEXT

                Pic1.ForeColor = EmbankColor
                Pic1.DrawWidth = 2
                Pic1.DrawStyle = 0
                H = H + V + Pic1.TextWidth(GridText) + 1 * V
                K = StartY + 2.5 * Pic1.TextHeight(GridText)
                Pic1.Line(H, K, H + V, K, -1, False, False)
                Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                Pic1.ForeColor = QBColor(0)
                GridText = My.Resources.MainMenu___Embank
                Pic1.Print(GridText)

                ' The EGL entry is drawn dashed (DrawStyle 1), and DrawStyle is set back to solid
                ' afterwards.
                If EGLBUT.Checked Then
                    Pic1.ForeColor = QBColor(0)
                    Pic1.DrawWidth = 1
                    Pic1.DrawStyle = 1
                    H = H + V + Pic1.TextWidth(GridText) + 1 * V
                    K = StartY + 2.5 * Pic1.TextHeight(GridText)
                    Pic1.Line(H, K, H + V, K, -1, False, False)
                    Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                    Pic1.ForeColor = QBColor(0)
                    GridText = My.Resources.MainMenu___EGL
                    Pic1.Print(GridText)
                    Pic1.DrawStyle = 0
                End If

            Case 2, 5
                V = 0.05 * Pic1.ScaleWidth

                Select Case Task
                    ' Task is compared with the MainMenu_Weirs resource value to pick the weir
                    ' colour. Otherwise the channel colour and width depend on ChType(Sc).
                    Case My.Resources.MainMenu_Weirs
                        GridText = My.Resources.MainMenu___Weir
                        Pic1.ForeColor = WeirColor
                        Pic1.DrawWidth = 2
                    Case Else
                        GridText = My.Resources.MainMenu___Channel
                        Select Case ChType(Sc)
                            Case ExpressEnums.EnumChType.ExpressApp_Circular
                                Pic1.ForeColor = PipeOutline
                                Pic1.DrawWidth = 2
                            Case ExpressEnums.EnumChType.ExpressApp_Gutter
                                Pic1.ForeColor = GutterColor
                                Pic1.DrawWidth = 3
                            Case Else
                                Pic1.ForeColor = EmbankColor ' for user defined channels
                                Pic1.DrawWidth = 3
                        End Select
                End Select

                Pic1.DrawStyle = 0
                H = XMINV
                K = StartY + 2.5 * Pic1.TextHeight(GridText)
                Pic1.Line(H, K, H + V, K, -1, False, False)
                Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                Pic1.ForeColor = QBColor(0)
                Pic1.Print(GridText)
                '> ’    Now WATER
                '!!!!><<<<!!!!TEXT

                Pic1.ForeColor = WaterColor
                Pic1.DrawWidth = 2
                Pic1.DrawStyle = 0
                H = XMINV + V + Pic1.TextWidth(GridText) + 1 * V
                K = StartY + 2.5 * Pic1.TextHeight(GridText)
                Pic1.Line(H, K, H + V, K, -1, False, False)
                Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                Pic1.ForeColor = QBColor(0)
                GridText = My.Resources.MainMenu___W_S_
                Pic1.Print(GridText)

                If EGLBUT.Checked Then
                    Pic1.ForeColor = QBColor(0)
                    Pic1.DrawWidth = 1
                    Pic1.DrawStyle = 1
                    H = H + V + Pic1.TextWidth(GridText) + 1 * V
                    K = StartY + 2.5 * Pic1.TextHeight(GridText)
                    Pic1.Line(H, K, H + V, K, -1, False, False)
                    Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
                    Pic1.ForeColor = QBColor(0)
                    GridText = My.Resources.MainMenu___EGL
                    Pic1.Print(GridText)
                    Pic1.DrawStyle = 0
                End If


        End Select

    End Sub

    Private Sub SetScroll()

        ' Change is held at 1 while the bars are repositioned and set back to 0 at the end.
        ' InitialScrollSX2 and InitialScrollSY1 keep the window edges that belong to the centred
        ' position.
        Change = 1
        InitialScrollSX2 = SX2
        InitialScrollSY1 = SY1

        SCROLLX.Minimum = -50
        ' The WinForms ScrollBar can only reach Maximum − LargeChange + 1, so this Maximum makes
        ' the usable range −50 to 50.
        SCROLLX.Maximum = 50 + SCROLLX.LargeChange - 1
        ' The value works out to −50 + 100 × 0.5 = 0, the centre of the range. The same
        ' calculation is applied to SCROLLY.
        SCROLLX.Value = SCROLLX.Minimum + CDbl(SCROLLX.Maximum - SCROLLX.LargeChange + 1 - SCROLLX.Minimum) * 0.5
        SCROLLY.Minimum = -50
        SCROLLY.Maximum = 50 + SCROLLY.LargeChange - 1
        SCROLLY.Value = SCROLLY.Minimum + CDbl(SCROLLY.Maximum - SCROLLY.LargeChange + 1 - SCROLLY.Minimum) * 0.5
        Change = 0

    End Sub

End Class
