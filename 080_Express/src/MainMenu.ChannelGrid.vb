' Rebuilds a ten-row, three-column grid that shows the current channel section: a header row, row
' labels in columns 0 and 1, and the stored values in column 2. Which section is shown depends on
' the index Sc, and the arrays it indexes supply each value. The channel type decides which labels
' appear and which inputs are marked unnecessary, and the geometry values the type does not use
' are reset to zero in those arrays. The compute method sets the label and value of the last row.
' The flags GetChannelData and Activating choose where the cursor ends up. Repainting is suspended
' while the grid is built and is turned back on at the end.
Imports C1.Win.C1FlexGrid
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Private DrawPen As System.Drawing.Pen


    ''' <summary>
    ''' Rebuilds the whole grid from stored data, so it can be called again after any edit to
    ''' refresh the display.
    ''' </summary>
    Public Sub ChannelGridSet()

        ' Keeps Sc within 1..Max before it is used as an array index. For example, 0 becomes 1 and
        ' Max+3 becomes Max.
        If Sc = 0 Then Sc = 1
        If Sc > Max Then Sc = Max

        ' Unset type and method get defaults so that one of the labelled cases below always
        ' matches. The method Select has no Case Else, so a NONE method would leave row 9 without
        ' a label.
        If ChType(Sc) = EnumChType.NONE Then ChType(Sc) = EnumChType.ExpressApp_Rectangular
        If ChMethod(Sc) = EnumChMethod.NONE Then ChMethod(Sc) = EnumChMethod.ExpressApp_Q_vs_Depth

        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone

        Grid.Clear()

        ' One header row and two fixed label columns leave column 2 as the only editable column.
        Grid.FixedRows = 1
        Grid.FixedCols = 2

        Grid.Clear()
        Grid.Cols = 3
        ' Lets equal adjacent cells in column 0 merge, so the seven "Channel" rows and the two
        ' "Calcs" rows can show as two blocks.
        Grid.MergeCol(0) = True

        Grid.Rows = 10 'set number of rows
        ' The header height is 4.4% of the control height in twips, scaled by HMDFfactor. The body
        ' rows use the fixed GridRowHt.
        Grid.RowHeight(0) = 0.044 * VB6.PixelsToTwipsY(Me.Height) * HMDFfactor

        For r As Int16 = 1 To Grid.Rows - 1
            Grid.RowHeight(r) = GridRowHt * HMDFfactor
        Next r

        ' Sizes the grid to its rows plus 4 of padding. For example, a header of 300 and rows of
        ' 250 give 300 + 9*250 + 4 = 2554.
        Grid.Height = Grid.RowHeight(0) + ((Grid.Rows - 1) * Grid.RowHeight(1)) + 4

        ' Places the grid at the bottom edge of ChPanelGrid.
        Grid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ChPanelGrid.Top) + VB6.PixelsToTwipsY(Me.ChPanelGrid.Height)) 'goint to set this lower on the screen

        ' Text, CellFontBold and the cell colours act on the current Row/Col cell, so every write
        ' below first moves Row and Col.
        Grid.Row = 0
        Grid.Col = 0

        Grid.ColAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter 'Align all user entries to the center
        Grid.FixedAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter 'Align to the center for a fixed cell
        Grid.Text = My.Resources.MainMenu_Section

        ' At 15 twips per pixel, a 1920-pixel screen gives 0.066 * 28800 * 0.06 ≈ 114 for this
        ' width.
        Grid.ColWidth(0) = 0.066 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) * 0.06F 'make it a little narrower than the user tooltip      

        Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = System.Drawing.Color.White


        Grid.Col = 1
        Grid.ColAlignment(1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter 'Align all user entries to the right
        Grid.FixedAlignment(1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter 'Align to the center for a fixed cell
        ' On the same 1920-pixel screen this width is 0.11 * 28800 * 0.06 ≈ 190.
        Grid.ColWidth(1) = 0.11 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) * 0.06F 'make it a little narrower than the user tooltip      
        Grid.Text = My.Resources.MainMenu_Item
        Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = System.Drawing.Color.White

        Grid.Col = 2
        Grid.ColAlignment(2) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter 'Align all user entries to the center
        Grid.FixedAlignment(2) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter 'Align to the center for a fixed cell
        Grid.Text = My.Resources.MainMenu_Input
        Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = System.Drawing.Color.White

        Grid.Col = 0
        'Do row fixed columns
        For r As Short = 1 To 7 Step 1
            Grid.Row = r

            Grid.Text = My.Resources.MainMenu_Channel

        Next r


        For r As Short = 8 To Grid.Rows - 1 Step 1
            Grid.Row = r
            Grid.Text = My.Resources.MainMenu_Calcs
        Next r

        Grid.Col = 1
        Grid.Row = 1
        Grid.Text = My.Resources.MainMenu_Section_Type___
        Grid.Row = 2
        Grid.Text = String.Format(My.Resources.MainMenu_Btm_Width__0____, UnitFeet)
        Grid.Row = 3
        Grid.Text = My.Resources.MainMenu_Side_Slope__z_1___

        Grid.Row = 4


        'Choose the appropriate depth designator
        Select Case ChType(Sc)

            Case EnumChType.ExpressApp_Circular

                Grid.Text = String.Format(My.Resources.MainMenu_Diameter__0____, UnitFeet)

            Case EnumChType.ExpressApp_User_defined

                Grid.Text = My.Resources.MainMenu_Sta_Elev___
            Case EnumChType.ExpressApp_Gutter
                Grid.Text = String.Format(My.Resources.MainMenu_Gutter_Wid__0____, UnitFeet)

            Case Else

                Grid.Text = String.Format(My.Resources.MainMenu_Tot_Depth__0____, UnitFeet)

        End Select

        Grid.Row = 5
        Grid.Text = String.Format(My.Resources.MainMenu_Inv_Elev__0____, UnitFeet)
        Grid.Row = 6
        Grid.Text = My.Resources.MainMenu_Slope_______


        Grid.Row = 7
        Grid.Text = My.Resources.MainMenu_n_value___

        Grid.Row = 8
        Grid.Text = My.Resources.MainMenu_Compute_by___

        Grid.Row = 9


        'Now we need to select the text based on the choice
        Select Case ChMethod(Sc)

            Case EnumChMethod.ExpressApp_Q_vs_Depth

                Grid.Text = My.Resources.MainMenu_Increments___

            Case EnumChMethod.ExpressApp_Known_Q

                Grid.Text = String.Format(My.Resources.MainMenu_Q__0____, UnitQ)

            Case EnumChMethod.ExpressApp_Known_Depth

                Grid.Text = String.Format(My.Resources.MainMenu_Depth__0____, UnitFeet)

        End Select

        'Now fill in the resultes of the calculations. Start with the fixed columns
        Grid.Col = 2
        Grid.Row = 1
        Grid.Text = EnumFuncs.EnumToString(GetType(EnumChType), ChType(Sc), True)
        Grid.Row = 2

        ' For gutters, rows 2 and 3 hold Sx and Sw instead of bottom width and side slope. The
        ' matching labels are written in the gutter case below.
        If ChType(Sc) = EnumChType.ExpressApp_Gutter Then
            Grid.Text = VB6.Format(Sx(Sc), UnitFormat)
        Else
            Grid.Text = VB6.Format(BWidth(Sc).Value, UnitFormat)
        End If

        Grid.Row = 3

        ' Triangular and trapezoidal sections show the left and right slopes together. With a
        ' format of "0.00", slopes 2 and 3 show as "2.00; 3.00".
        If (ChType(Sc) = EnumChType.ExpressApp_Triangular Or ChType(Sc) = EnumChType.ExpressApp_Trapezoidal) Then
            Grid.Text = VB6.Format(SideSlopeL(Sc), UnitFormat) & "; " & VB6.Format(SideSlopeR(Sc), UnitFormat)
        ElseIf ChType(Sc) = EnumChType.ExpressApp_Gutter Then
            Grid.Text = VB6.Format(Sw(Sc), UnitFormat)
        Else
            Grid.Text = VB6.Format(SideSlopeL(Sc), UnitFormat)
        End If


        Grid.Row = 4

        ' User-defined sections show a data marker here instead of a number.
        If ChType(Sc) = EnumChType.ExpressApp_User_defined Then

            Grid.Text = My.Resources.MainMenu_Data
        Else
            If ChType(Sc) = EnumChType.ExpressApp_Gutter Then
                Grid.Text = VB6.Format(GutterWidth(Sc).Value, UnitFormat)
            Else
                Grid.Text = VB6.Format(DepthDia(Sc).Value, UnitFormat)
            End If
        End If


        Grid.Row = 5

        ' A stored value of exactly 100000 is replaced by 0 before display. The change is kept in
        ' ChInvEl, not only in the cell.
        If ChInvEl(Sc).EngValue = 100000 Then
            ChInvEl(Sc).EngValue = 0
        End If

        Grid.Text = VB6.Format(ChInvEl(Sc).Value, UnitFormat)
        Grid.Row = 6
        Grid.Text = VB6.Format(ChSLINV(Sc), UnitFormat)

        Grid.Row = 7
        ' The n value always shows three decimals, so 0.013 shows as "0.013".
        Grid.Text = VB6.Format(ChNVC(Sc), "0.000")
        Grid.Row = 8
        Grid.Text = VB6.Format(EnumFuncs.EnumToString(GetType(EnumChMethod), ChMethod(Sc), True), UnitFormat)

        Grid.Row = 9
        ' Increments show as a whole number, so 10.6 shows as "11".
        If ChMethod(Sc) = EnumChMethod.ExpressApp_Q_vs_Depth Then
            Grid.Text = VB6.Format(ChQINCR(Sc), "0")
        ElseIf ChMethod(Sc) = EnumChMethod.ExpressApp_Known_Q Then
            Grid.Text = VB6.Format(ChQMax(Sc).Value, UnitFormat)
        Else
            Grid.Text = VB6.Format(ChKnownD(Sc).Value, UnitFormat)
        End If

        'Now blanket out and/or disallow selected columns of the grid
        Grid.Col = 2

        ' Each case writes the unnecessary-input marker into cells its type does not use and
        ' zeroes the matching stored values, so the data agrees with what the grid shows. Each
        ' case also leaves the cursor on a chosen row of column 2. That row stays current unless
        ' the flags below move it.
        Select Case ChType(Sc)

            Case EnumChType.ExpressApp_Triangular
                Grid.Row = 2
                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                BWidth(Sc).Value = 0
                Grid.Col = 1
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Tot_Depth__0____, UnitFeet)
                Grid.Col = 2
                Grid.Row = 4
                If Grid.Text = My.Resources.MainMenu_Data Then Grid.Text = String.Empty

                Grid.Row = 3

            ' A rectangular section has no side slopes, so row 3 is blanked and the cursor is left
            ' on the bottom width.
            Case EnumChType.ExpressApp_Rectangular
                Grid.Row = 3
                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                SideSlopeL(Sc) = 0
                SideSlopeR(Sc) = 0
                Grid.Col = 1
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Tot_Depth__0____, UnitFeet)
                Grid.Col = 2
                Grid.Row = 4
                If Grid.Text = My.Resources.MainMenu_Data Then Grid.Text = String.Empty
                Grid.Row = 2

            ' A circular section needs only the diameter, so rows 2 and 3 are blanked and the
            ' cursor is left on row 4.
            Case EnumChType.ExpressApp_Circular
                Grid.Row = 2
                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                BWidth(Sc).Value = 0
                Grid.Row = 3
                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                SideSlopeL(Sc) = 0
                SideSlopeR(Sc) = 0
                Grid.Col = 1
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Diameter__0____, UnitFeet)
                Grid.Col = 2
                Grid.Row = 4
                If Grid.Text = My.Resources.MainMenu_Data Then Grid.Text = String.Empty
                Grid.Row = 4

            Case EnumChType.ExpressApp_Trapezoidal
                Grid.Col = 1
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Tot_Depth__0____, UnitFeet)
                Grid.Col = 2
                Grid.Row = 4
                If Grid.Text = My.Resources.MainMenu_Data Then Grid.Text = String.Empty
                Grid.Col = 2
                Grid.Row = 2

            ' Gutters blank nothing; the three labels are rewritten in their slope and width
            ' units.
            Case EnumChType.ExpressApp_Gutter
                Grid.Col = 1
                Grid.Row = 2
                Grid.Text = String.Format(My.Resources.MainMenu_Sx__0____, UnitSlope)
                Grid.Row = 3
                Grid.Text = String.Format(My.Resources.MainMenu_Sw__0____, UnitSlope)
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Gutter_Wid__0____, UnitFeet)
                Grid.Col = 2
                Grid.Row = 4
                If Grid.Text = My.Resources.MainMenu_Data Then Grid.Text = String.Empty
                Grid.Col = 2
                Grid.Row = 2
            ' A user-defined section takes its shape from station/elevation data, so width and
            ' slopes are blanked and zeroed.
            Case EnumChType.ExpressApp_User_defined
                Grid.Row = 2
                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                BWidth(Sc).Value = 0
                Grid.Row = 3
                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                SideSlopeL(Sc) = 0
                SideSlopeR(Sc) = 0
                Grid.Col = 1
                Grid.Row = 4
                Grid.Text = My.Resources.MainMenu_Sta_Elev___
                Grid.Col = 2
                Grid.Row = 4

        End Select

        'Go here if gridrowrecalc(sc) is called
        If GetChannelData = True Then
            ' When GetChannelData is set, the cursor goes to the row after SaveRow. Clearing
            ' Activating then skips the jump to row 1 below.
            Grid.Row = SaveRow + 1
            ' Both flags are one-shot: clearing them means the next call does not repeat the
            ' cursor move.
            GetChannelData = False
            Activating = False
        End If
        ' Column 2 is set again because some type cases above leave the cursor in column 1.
        Grid.Col = 2

        Grid.Focus()

        ' On activation the cursor starts at row 1, and the tip text follows that row.
        If Activating = True Then
            Grid.Row = 1
            Tips.Text = GetTips(CShort(Grid.Row))
            ' Places the tips label above the progress bar with a gap of a quarter of the bar's
            ' height. For example, a bar top of 6000 and height of 400 put the label's bottom at
            ' 5900.
            Tips.Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(ProgressBar.Top) - (VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25)) - VB6.PixelsToTwipsY(Tips.Height))
        End If

        ' Direct redraw is restored, so the grid now repaints with all of the changes at once.
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect

    End Sub

End Class
