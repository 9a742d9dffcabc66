' Draws a weir's depth-versus-flow curve on Pic1, fills GridCR with one row of hydraulic values
' per weir point, and routes toolbar button clicks to menu actions and dialogs. WeirPCurvePlot
' works in stages: it finds the data limits, picks tick steps, passes them through
' CoordinateConverter, sets the world scale, then draws the grid, labels, curve, the optional
' point from entry 0 and the legend. Both the plot and the report read the shared WeirDepth and
' WeirQ arrays from index 1 to WeirNPoints. Entry 0 is used only for the separate marker. Option
' Strict Off permits the implicit numeric conversions, such as Short loop bounds taken from Single
' fields.
Option Strict Off
#Region "Imports"
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports SharedClasses
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
#End Region

Partial Class MainMenu
    Inherits System.Windows.Forms.UserControl


    Sub WeirPCurvePlot()

        ' Reset layout fields left over from an earlier plot, so no stale value can leak into this
        ' one.
        InterYScale = 0
        PADX = 0
        YScaleTicks = 0
        PlotBottom = 0
        DATUM = 0
        HT = 0
        IncV = 0
        LIMIT = 0

        Pic1.CreateHydroGraphics()
        ' A curve needs at least two points; otherwise the message is centred on a temporary 0–100
        ' scale and nothing else is drawn.
        If WeirNPoints < 2 Then
            Pic1.Scale(0, 0, 100, 100)
            Pic1.ForeColor = QBColor(0)
            GridText = My.Resources.MainMenu_Plot_not_available
            Pic1.CurrentX = 50 - Pic1.TextWidth(GridText) * 0.5
            Pic1.CurrentY = 50
            Pic1.Print(GridText)
            Exit Sub
        End If
        ' A zero here would be used as the WeirType index in the legend at the end, so it is
        ' forced to 1.
        If Sc = 0 Then
            Sc = 1
        End If
        ' scale
        'FIND MIN AND MAX LIMITS.
        YMAXV = WeirDepth(WeirNPoints).EngValue
        ' The code takes the first and last depths as the minimum and maximum, so it relies on
        ' WeirDepth being in ascending order. For example, depths 2.3 to 7.8 give YMINV 2 and
        ' YMAXV Fix(8.8) = 8.
        YMINV = WeirDepth(1).EngValue
        YMAXV = Fix(YMAXV + 1)
        Dim CoordinateConverter As CoordinateConverter
        Dim MIN_Y As String = My.Resources.MainMenu_Lf
        YMINV = Fix(YMINV)
        DATUM = YMINV
        HT = YMAXV

        XMAXV = 0.0
        'find max and min Q values, create proper increments
        For I As Short = 1 To WeirNPoints
            If WeirQ(I).EngValue > XMAXV Then
                XMAXV = WeirQ(I).EngValue
            End If
        Next
        XMINV = 0
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        Pic1.FillStyle = 0
        Pic1.FillColor = RGB(0, 0, 255)

        PADX = XMAXV - XMINV
        Pic1.DrawStyle = 0
        Pic1.DrawWidth = 1

        ' Select Case takes the first matching range, so a shared boundary such as 20 goes to the
        ' earlier case (SCX = 1). For example, a peak flow of 37.4 gives SCX = 2.
        Select Case (XMAXV - XMINV)
            Case Is <= 1
                SCX = 0.5
            Case 1 To 20
                SCX = 1
            Case 20 To 50
                SCX = 2
            Case 50 To 100
                SCX = 5
            Case 100 To 200
                SCX = 10
            Case 200 To 500
                SCX = 25
            Case 500 To 1000
                SCX = 50
            Case 1000 To 1500
                SCX = 100
            Case 1500 To 4000
                SCX = 250
            Case Is > 4000
                SCX = 500
            Case Else
                SCX = 10
        End Select

        ' The span in whole units is halved at most twice to keep about ten or fewer major
        ' divisions. For a span of 24: 24 becomes 12, then 6, so YSCALE = 24/6 = 4 with no
        ' round-up.
        YScaleTicks = (YMAXV - YMINV)
        If YScaleTicks > 10 Then
            YScaleTicks = YScaleTicks / 2
        End If
        If YScaleTicks > 10 Then
            YScaleTicks = YScaleTicks / 2
        End If
        StartY = DATUM
        YSCALE = Fix((HT - StartY) / YScaleTicks)
        If YSCALE * YScaleTicks < (HT - StartY) Then
            YSCALE = YSCALE + 1
        End If

        ' Rounds the tick count up so the last tick reaches the peak flow. With 37.4 and a step of
        ' 2: Int(18.7) = 18, and 36 < 37.4, so the count becomes 19.
        LIMIT = Int((XMAXV - XMINV) / SCX)
        If (XMINV + (LIMIT * SCX)) < XMAXV Then LIMIT = LIMIT + 1

        InterYScale = (YSCALE * 5)


        ' Each converter receives a unit factor and the current start, step and count. Its
        ' returned values replace all three, so every later drawing step uses the converted
        ' layout.
        CoordinateConverter = New CoordinateConverter(FlowCfs2Cms.Factor, XMINV, SCX, LIMIT)
        SCX = CoordinateConverter.NewIncrement
        LIMIT = CoordinateConverter.NewNumOfTicks
        XMINV = CoordinateConverter.NewStartValue

        CoordinateConverter = New CoordinateConverter(LengthFt2M.Factor, StartY, YSCALE, YScaleTicks)
        YSCALE = CoordinateConverter.NewIncrement
        YScaleTicks = CoordinateConverter.NewNumOfTicks
        StartY = CoordinateConverter.NewStartValue


        XMAXV = XMINV + (LIMIT * SCX)
        PADX = XMAXV - XMINV
        ' StartY cancels out inside the brackets, leaving StartY − 0.22 × axis height. For an axis
        ' height of 6, the bottom is 1.32 below StartY.
        PlotBottom = StartY - 0.11 * (StartY + 2 * (YSCALE * YScaleTicks) - StartY)
        'bottom of pic1.height
        If Not ZoomOn And Not ImZoomed Then
            SX1 = XMINV - 0.16 * PADX
            SY1 = StartY + 1.2 * (YSCALE * YScaleTicks)
            SX2 = XMAXV + 0.18 * PADX
            SY2 = PlotBottom
            SetScroll()
        End If

        Pic1.Scale()

        ' When zoomed, the picture narrows to leave room for the grid and the vertical scrollbar.
        ' The scrollbars are then placed along its right and bottom edges, and ScrollPanel fills
        ' the corner where they meet.
        Select Case ImZoomed
            Case False
                Pic1.Width = Panel.Width
                Pic1.Height = CInt(VB6.TwipsToPixelsY(CDbl(Pic1Ht)))
            Case Else
                Pic1.Width = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CDbl(Me.Width)) - VB6.PixelsToTwipsX(CDbl(Me.Grid.Left)) - VB6.PixelsToTwipsX(CDbl(Me.Grid.Width)) * 1.05 - 1.5 * VB6.PixelsToTwipsX(CDbl(SCROLLY.Width))))
                Pic1.Height = CInt(VB6.TwipsToPixelsY(CDbl(Pic1Ht - VB6.PixelsToTwipsY(CDbl(SCROLLX.Height)))))
                SCROLLY.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(CDbl(Pic1.Left)) + VB6.PixelsToTwipsX(CDbl(Pic1.Width))))
                SCROLLY.Top = Pic1.Top
                SCROLLY.Height = Pic1.Height
                SCROLLX.Left = Pic1.Left
                SCROLLX.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(CDbl(Pic1.Top)) + VB6.PixelsToTwipsY(CDbl(Pic1.Height))))
                SCROLLX.Width = Pic1.Width
        End Select
        SCROLLX.Visible = ImZoomed
        SCROLLY.Visible = ImZoomed
        ScrollPanel.Top = SCROLLX.Top
        ScrollPanel.Left = SCROLLY.Left
        ScrollPanel.Width = SCROLLY.Width
        ScrollPanel.Height = SCROLLX.Height
        ScrollPanel.Visible = ImZoomed

        ' SY1 is above SY2, so y grows upward. That is why labels placed at StartY plus the axis
        ' height appear above the plot.
        Pic1.Scale((SX1), (SY1), (SX2), (SY2))
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        Pic1.FillStyle = 1

        ' Picks the number of minor lines per major division. For YSCALE 4: 20 is halved to 10,
        ' then capped to 5, giving lines every 0.8.
        If YSCALE = 3 Then
            InterYScale = YSCALE * 2
        End If
        If InterYScale > 10 Then
            InterYScale = InterYScale / 2
        End If
        If (InterYScale >= 10) Then
            InterYScale = 5
        End If
        For J As Short = 0 To YScaleTicks - 1
            IncV = J
            For K As Short = 1 To CShort(InterYScale)
                ' IncV runs from J plus 1/InterYScale up to J + 1, so the last minor line of each
                ' division falls on the next major line.
                IncV = IncV + 1 / InterYScale
                Pic1.Line(XMINV, StartY + IncV * YSCALE, XMINV + LIMIT * SCX, StartY + IncV * YSCALE, RGB(200, 200, 200), False, False)
            Next K
        Next J

        ' draw grid lines
        Pic1.ForeColor = QBColor(0)
        Pic1.DrawWidth = 1
        For J As Short = 0 To LIMIT
            Pic1.Line(XMINV + J * SCX, StartY, XMINV + J * SCX, StartY + YSCALE * YScaleTicks, RGB(0, 0, 0), False, False)
            Pic1.CurrentX = XMINV + J * SCX
            ' SI labels show the converted flow to two decimals; otherwise whole numbers are
            ' shown. Each label is centred under its vertical line, just below StartY.
            If UnitConvertersManager.IsSI Then
                GridText = VB6.Format((XMINV + J * SCX) * FlowCfs2Cms.Factor, "0.00")
            Else
                GridText = VB6.Format((XMINV + J * SCX), "0")
            End If
            Pic1.CurrentY = StartY - 0.5 * Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = Pic1.CurrentX - 0.5 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)
        Next J
        'print units labels
        GridText = String.Format(My.Resources.ExpressApp_Depth_format_0, UnitFeet)
        ' The depth caption is printed twice, above the left and the right axis labels, because
        ' depth values are printed on both sides.
        Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2 * Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV - 1.25 * Math.Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)
        Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2 * Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV + LIMIT * SCX + 0.02 * Pic1.ScaleWidth + 0.15 * Math.Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)
        GridText = WeirName
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, True)
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 10)
        Pic1.CurrentY = StartY + (YSCALE * YScaleTicks) + 2 * Math.Abs(Pic1.TextHeight(GridText))
        Pic1.CurrentX = XMINV + (XMAXV - XMINV) * 0.5 - 0.5 * Math.Abs(Pic1.TextWidth(GridText))
        Pic1.Print(GridText)
        Pic1.Font = VB6.FontChangeSize(Pic1.Font, 8)
        Pic1.Font = VB6.FontChangeBold(Pic1.Font, False)
        Dim TempY As Single
        For J As Short = 0 To YScaleTicks
            Pic1.Line(XMINV - 0.02 * Pic1.ScaleWidth, StartY + J * YSCALE, XMINV + LIMIT * SCX + 0.02 * Pic1.ScaleWidth, StartY + J * YSCALE, RGB(0, 0, 0), False, False)
            TempY = StartY + J * YSCALE
            ' Truncates rather than rounds to two decimals after conversion, so a converted 0.9144
            ' prints as 0.91.
            TempY = Fix(TempY * LengthFt2M.Factor * 100) / 100
            GridText = VB6.Format(TempY, UnitFormat)
            Pic1.CurrentY = StartY + J * YSCALE + 0.5 * Math.Abs(Pic1.TextHeight(GridText))
            Pic1.CurrentX = XMINV - 0.02 * Pic1.ScaleWidth - 1.25 * Pic1.TextWidth(GridText)
            Pic1.Print(GridText)
            Pic1.CurrentY = StartY + J * YSCALE + 0.5 * Math.Abs(Pic1.TextHeight(GridText))
            ' The width of "A" serves as a small gap between the right-hand border and its labels.
            Pic1.CurrentX = XMINV + LIMIT * SCX + 0.02 * Pic1.ScaleWidth + Pic1.TextWidth("A")
            GridText = VB6.Format(TempY, UnitFormat)
            Pic1.Print(GridText)
        Next J

        GridText = String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ)
        Pic1.CurrentX = XMINV + (XMAXV - XMINV)
        Pic1.CurrentY = YMINV + 1.5 * Pic1.TextHeight(GridText)
        Pic1.Print(GridText)

        ' draw the plot
        Pic1.ForeColor = PCurveOcColor
        Pic1.DrawWidth = 1
        Pic1.DrawStyle = 0
        H = XMINV
        K = YMINV

        ' The curve starts at the plot origin. When the first depth is already a whole number
        ' equal to YMINV, the start moves to that point's own flow, so no flat lead-in is drawn.
        If K = WeirDepth(1).EngValue Then
            H = WeirQ(1).EngValue
        End If
        Pic1.PSet((H), (K))
        Pic1.DrawWidth = 2
        For I As Short = 1 To WeirNPoints
            H = WeirQ(I).EngValue
            K = WeirDepth(I).EngValue
            ' Each Line call starts from the last drawn point, so the segments join into one
            ' polyline through every point in order.
            Pic1.Line((H), (K), -1)
        Next I

        ' Dotted guide lines run across the plot at entry 0's depth and down to the bottom at its
        ' flow, and a filled red circle marks the point itself.
        If Not ErrorHGL Then
            Pic1.ForeColor = QBColor(0)
            Pic1.DrawWidth = 1
            Pic1.DrawStyle = 2
            H = (XMINV) - (0.01 * Pic1.ScaleWidth)
            K = CSng(WeirDepth(0).EngValue)
            Pic1.PSet((H), (K))
            H = XMINV + LIMIT * SCX + 0.01 * Pic1.ScaleWidth
            Pic1.Line((H), (K), -1)
            H = WeirQ(0).EngValue
            Pic1.PSet((H), (K))
            K = YMINV + 0.02 * Pic1.ScaleHeight
            Pic1.Line((H), (K), -1)
            H = WeirQ(0).EngValue
            K = WeirDepth(0).EngValue
            Pic1.DrawWidth = 3
            Pic1.FillColor = ColorTranslator.ToOle(Color.Red)
            Pic1.FillStyle = 0
            Pic1.Circle((H), (K), 0.004F * Pic1.ScaleWidth, RGB(255, 0, 0), Single.NaN,
                        Single.NaN, 1)
            Pic1.DrawStyle = 0
        End If
        ' PRINT NAME OF LEGEND IN BOTTOM LEFT CORNER
        Dim LEN2 As Single = 0.05 * Pic1.ScaleWidth
        ' The legend text names the weir type chosen by the index forced to at least 1 above.
        GridText = String.Format(My.Resources.MainMenu____0__Weir, EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirType), WeirType(Sc), True))
        Pic1.ForeColor = PCurveOcColor
        Pic1.DrawWidth = 2
        Pic1.DrawStyle = 0
        H = XMINV
        K = StartY + (2.5 * Pic1.TextHeight(GridText))
        ' The sample line leaves the current position at its right end, so the Print below starts
        ' right after it, raised by half a text height to centre it.
        Pic1.Line((H), (K), H + LEN2, (K), -1, False, False)
        Pic1.CurrentY = K - 0.5 * Pic1.TextHeight(GridText)
        Pic1.ForeColor = QBColor(0)
        Pic1.Print(GridText)

    End Sub

    Sub WeirReport()
        GridCR.Redraw = RedrawSettings.flexRDNone
        GridCR.Clear()
        GridCR.Cols = 6
        GridCR.FixedCols = 0
        ' At least ten rows are kept so the grid has a fixed minimum height. Two fixed rows hold
        ' the headers and units.
        If WeirNPoints < 8 Then
            GridCR.Rows = 10
        Else
            GridCR.Rows = WeirNPoints + 2
        End If
        GridCR.FixedRows = 2
        GridCR.Height = (Me.Bottom - Pic1.Bottom) * 0.8
        GridCR.Row = 0
        For I As Short = 0 To GridCR.Cols - 1
            GridCR.ColAlignment(I) = AlignmentSettings.flexAlignCenterCenter
            GridCR.FixedAlignment(I) = AlignmentSettings.flexAlignCenterCenter
            ' Splits the plot's width in twips evenly across the six columns, scaled by 0.06.
            GridCR.ColWidth(I) = VB6.PixelsToTwipsX(Pic1.Width) / GridCR.Cols * 0.06  'round smaller for ENV
        Next I

        ' Free merging is on, but the header row and the depth column are kept unmerged.
        GridCR.MergeCells = MergeSettings.flexMergeFree
        GridCR.MergeRow(0) = False
        GridCR.MergeCol(0) = False


        GridCR.RowHeight(0) = GridRowHt * HMDFfactor
        GridCR.Col = 0
        GridCR.Text = My.Resources.MainMenu_Depth
        GridCR.Col = 1
        GridCR.Text = My.Resources.MainMenu_Q
        GridCR.Col = 2
        GridCR.Text = My.Resources.MainMenu_Area
        GridCR.Col = 3
        GridCR.Text = My.Resources.MainMenu_Veloc
        GridCR.Col = 4
        GridCR.Text = My.Resources.MainMenu_TopWidth
        GridCR.Col = 5
        GridCR.Text = My.Resources.MainMenu_Energy
        GridCR.Row = 1
        GridCR.RowHeight(1) = GridRowHt * HMDFfactor
        GridCR.Col = 0
        ' Depth, top width and energy all share the length unit.
        GridCR.Text = UnitFeet
        GridCR.Col = 1
        GridCR.Text = UnitQ
        GridCR.Col = 2
        GridCR.Text = UnitArea
        GridCR.Col = 3
        GridCR.Text = UnitVel
        GridCR.Col = 4
        GridCR.Text = UnitFeet
        GridCR.Col = 5
        GridCR.Text = UnitFeet
        GridCR.Row = 1
        If WeirNPoints <> 0 Then
            For I As Short = 1 To WeirNPoints
                ' Points with zero or negative flow get no row, so later points move up. Row
                ' heights are still set by point index, and the grid's current row only advances
                ' for written points.
                If WeirQ(I).EngValue > 0 Then
                    GridCR.Row = GridCR.Row + 1

                    GridCR.RowHeight(I + 1) = GridRowHt * HMDFfactor
                    GridCR.Col = 0
                    GridCR.Text = VB6.Format(WeirDepth(I).Value, UnitFormat)
                    GridCR.Col = 1
                    ' The test uses the displayed flow, so a small flow gets three decimals.
                    If WeirQ(I).Value < 10 Then
                        GridCR.Text = VB6.Format(WeirQ(I).Value, "0.000")
                    Else
                        GridCR.Text = VB6.Format(WeirQ(I).Value, UnitFormat)
                    End If
                    GridCR.Col = 2
                    GridCR.Text = VB6.Format(WeirArea(I).Value, UnitFormat)
                    GridCR.Col = 3
                    GridCR.Text = VB6.Format(WeirVel(I).Value, UnitFormat)
                    GridCR.Col = 4
                    GridCR.Text = VB6.Format(WeirTopWid(I).Value, UnitFormat)
                    GridCR.Col = 5
                    GridCR.Text = VB6.Format(WeirEGL(I).Value, UnitFormat)
                Else
                    GridCR.RowHeight(I + 1) = GridRowHt * HMDFfactor
                End If
            Next I
            ' Gives the spare rows below the last point the standard height too.
            For I As Short = WeirNPoints + 2 To GridCR.Rows - 1
                GridCR.RowHeight(I) = GridRowHt * HMDFfactor
            Next
        End If
        ' Selects the first data cell and runs the grid's click handler directly, as though the
        ' user had clicked it.
        GridCR.Col = 1
        GridCR.Row = 2
        GridCR_ClickEvent(GridCR, New System.EventArgs())
        GridCR.Redraw = RedrawSettings.flexRDDirect
    End Sub

    Private Sub BUTTON_ClickEvent(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Button1.Click, Button3.Click, Button2.Click, Button5.Click, Button4.Click, ButtonUnits.Click
        ' The index is the sender's position in the BUTTON array. An unknown sender gives −1 and
        ' matches no case.
        Dim Index As Short = Array.IndexOf(Me.BUTTON, eventSender)
        Select Case Index
            Case 0
                MNUOpen_Click(MNUOpen, New System.EventArgs())
            Case 1
                ' With no file name yet, saving goes through Save As; otherwise the current file
                ' is written.
                If FILN = String.Empty Then
                    MNUSaveAs_Click(MNUSaveAs, New System.EventArgs())
                Else
                    FileModule.SaveFile()
                End If
            Case 2
                ' Context menus pop up at the centre of their button.
                ContextMenuPrint.Show(Button3, Button3.Size.Width / 2, Button3.Size.Height / 2)
            Case 3
                IDFCOEFF.ShowDialog()
            Case 4
                SCSPrecip.ShowDialog()
            Case 5
                ContextMenuUnits.Show(ButtonUnits, ButtonUnits.Size.Width / 2, ButtonUnits.Size.Height / 2)
        End Select
    End Sub


End Class
