' Builds the weir input grid for the current section, reading that section's settings from arrays
' indexed by Sc. WeirGridSet first clamps Sc and gives unset weir type, method and crest a
' default, writing the default back into the arrays. It then lays out a ten-row, three-column
' grid. Column 0 holds the group labels, column 1 the item labels chosen by weir type and
' computation method, and column 2 the stored values. Redraw is turned off for the whole rebuild
' and restored at the end, so the grid paints once. Before that, the optional tips text is
' refreshed for the selected row.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


#Region "WEIR CALCULATIONS"

    Public Sub WeirGridSet()
        ' An Sc of 0 becomes 1 and anything above Max becomes Max, so every array read below uses
        ' an index within 1..Max.
        If Sc = 0 Then Sc = 1
        If Sc > Max Then Sc = Max
        ' A section whose type, method or crest is still NONE gets Rectangular, Q vs Depth and
        ' Sharp stored back into its arrays, so these defaults persist after the grid is drawn.
        If WeirType(Sc) = ExpressEnums.EnumWeirType.NONE Then WeirType(Sc) = ExpressEnums.EnumWeirType.ExpressApp_Rectangular
        If WeirMethod(Sc) = ExpressEnums.EnumWeirMethod.NONE Then WeirMethod(Sc) = ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth
        If WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.NONE Then WeirCrest(Sc) = ExpressEnums.EnumWeirCrest.ExpressApp_Sharp
        ' Turning redraw off before Clear and the many cell writes avoids repainting after each
        ' change; flexRDDirect at the end turns it back on.
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
        Grid.Clear()
        Grid.FixedRows = 1
        ' One fixed header row and two fixed label columns leave column 2 as the only non-fixed
        ' column, the one holding the values.
        Grid.FixedCols = 2
        Grid.Clear()
        Grid.Cols = 3
        ' Ten rows are the header, six weir-geometry rows (1-6) and three calculation rows (7-9);
        ' the label loops below depend on this split.
        Grid.Rows = 10
        ' Only column 0 may merge, so the repeated group label written into adjacent rows can show
        ' as one block instead of six and three copies.
        Grid.MergeCol(0) = True
        Grid.MergeCol(1) = False
        Grid.MergeCol(2) = False

        'Set the row heights
        Grid.RowHeight(0) = 0.044 * VB6.PixelsToTwipsY(Me.Height) * HMDFfactor
        For i As Short = 1 To Grid.Rows - 1
            Grid.RowHeight(i) = GridRowHt * HMDFfactor
        Next
        ' The body rows all share one height, so the grid height is the header plus nine times row
        ' 1's height plus 4.
        Grid.Height = Grid.RowHeight(0) + ((Grid.Rows - 1) * Grid.RowHeight(1)) + 4
        ' The grid is placed directly under WeirPanelGrid, its top being the panel's top plus its
        ' height; the sum is done in twips and converted back to pixels.
        Grid.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(WeirPanelGrid.Top) + VB6.PixelsToTwipsY(WeirPanelGrid.Height))
        ' Text and the Cell* style properties act on the current cell, so Row and Col are set
        ' before each write throughout this method.
        Grid.Row = 0
        Grid.Col = 0
        Grid.ColAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
        Grid.FixedAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
        Grid.Text = My.Resources.MainMenu_Section
        'Change cell dimensions
        Grid.ColWidth(0) = 0.066 * VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) * 0.06F
        Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = Color.White
        Grid.col = 1
        Grid.ColAlignment(1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter
        Grid.FixedAlignment(1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
        Grid.ColWidth(1) = 0.11 * VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) * 0.06F
        Grid.Text = My.Resources.MainMenu_Item
        Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = Color.White
        Grid.col = 2
        Grid.ColAlignment(2) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
        Grid.FixedAlignment(2) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
        Grid.Text = My.Resources.MainMenu_Input
        Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = Color.White


        ' Rows 1-6 get the weir group label and rows 7-9 the calculation label.
        Grid.col = 0
        For i As Short = 1 To 6
            Grid.Row = i
            Grid.Text = My.Resources.MainMenu_Weir
        Next
        For i As Short = 7 To Grid.Rows - 1
            Grid.Row = i
            Grid.Text = My.Resources.MainMenu_Calcs
        Next
        Grid.col = 1
        Grid.Row = 1
        Grid.Text = My.Resources.MainMenu_Weir_Type___
        ' Rows 2-6 are labelled per weir type; types with fewer parameters set their unused rows
        ' to empty. For a type outside these six cases, the rows keep whatever Clear left.
        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                Grid.Row = 2
                Grid.Text = My.Resources.MainMenu_Crest___
                Grid.Row = 3
                Grid.Text = String.Format(My.Resources.MainMenu_Bottom_Len__0____, UnitFeet)
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Total_Depth__0____, UnitFeet)
                For i As Short = 5 To 6
                    Grid.Row = i
                    Grid.Text = String.Empty
                Next i
            Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                Grid.Row = 2
                Grid.Text = My.Resources.MainMenu_Crest___
                Grid.Row = 3
                Grid.Text = String.Format(My.Resources.MainMenu_Bottom_Len__0____, UnitFeet)
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Total_Depth__0____, UnitFeet)
                Grid.Row = 5
                Grid.Text = String.Format(My.Resources.MainMenu_Length__x__0____, UnitFeet)
                Grid.Row = 6
                Grid.Text = String.Format(My.Resources.MainMenu_Depth__a__0____, UnitFeet)
            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                Grid.Row = 2
                Grid.Text = My.Resources.MainMenu_Crest___
                Grid.Row = 3
                Grid.Text = String.Format(My.Resources.MainMenu_Diameter__0____, UnitFeet)
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Total_Depth__0____, UnitFeet)
                For i As Short = 5 To 6
                    Grid.Row = i
                    Grid.Text = String.Empty
                Next i
            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                Grid.Row = 2
                Grid.Text = My.Resources.MainMenu_Crest___
                Grid.Row = 3
                ' For V-notch, row 3 is an angle in degrees, so its label takes no length unit.
                Grid.Text = My.Resources.MainMenu_Angle__deg____
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Total_Depth__0____, UnitFeet)
                For i As Short = 5 To 6
                    Grid.Row = i
                    Grid.Text = String.Empty
                Next i
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                Grid.Row = 2
                Grid.Text = My.Resources.MainMenu_Crest___
                Grid.Row = 3
                Grid.Text = String.Format(My.Resources.MainMenu_Bottom_Len__0____, UnitFeet)
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Total_Depth__0____, UnitFeet)
                Grid.Row = 5
                Grid.Text = My.Resources.MainMenu_Side_Slope__z_1___
                Grid.Row = 6
                Grid.Text = String.Empty
            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                Grid.Row = 2
                Grid.Text = My.Resources.MainMenu_Crest___
                Grid.Row = 3
                Grid.Text = String.Format(My.Resources.MainMenu_Bottom_Len__0____, UnitFeet)
                Grid.Row = 4
                Grid.Text = String.Format(My.Resources.MainMenu_Total_Depth__0____, UnitFeet)
                Grid.Row = 5
                Grid.Text = String.Format(My.Resources.MainMenu_Depth__a__0____, UnitFeet)
                Grid.Row = 6
                Grid.Text = String.Empty
        End Select
        Grid.Row = 7
        Grid.Text = My.Resources.MainMenu_Weir_Coeff___
        Grid.Row = 8
        Grid.Text = My.Resources.MainMenu_Compute_by___
        Grid.Row = 9
        ' Row 9's meaning depends on the method: an increment count for Q vs Depth, a flow for
        ' Known Q, and a depth for Known Depth.
        Select Case WeirMethod(Sc)
            Case ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth
                Grid.Text = My.Resources.MainMenu_Increments___
            Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Q
                Grid.Text = String.Format(My.Resources.MainMenu_Q__0____, UnitQ)
            Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Depth
                Grid.Text = String.Format(My.Resources.MainMenu_Depth__0____, UnitFeet)
        End Select
        Grid.col = 2
        Grid.Row = 1
        Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirType), WeirType(Sc), True)
        Grid.Row = 2 : Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirCrest), WeirCrest(Sc), True)
        ' Column 2 follows the same row layout as the labels above, so a new type needs matching
        ' cases in both Select blocks.
        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                Grid.Row = 3
                Grid.Text = VB6.Format(WeirL(Sc).Value, UnitFormat)
                Grid.Row = 4
                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                For i As Short = 5 To 6
                    Grid.Row = i
                    Grid.Text = String.Empty
                Next i
            Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                Grid.Row = 3
                Grid.Text = VB6.Format(WeirL(Sc).Value, UnitFormat)
                Grid.Row = 4
                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                Grid.Row = 5
                Grid.Text = VB6.Format(Weirx(Sc).Value, UnitFormat)
                Grid.Row = 6
                Grid.Text = VB6.Format(Weira(Sc).Value, UnitFormat)
            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                Grid.Row = 3
                Grid.Text = VB6.Format(WeirL(Sc).Value, UnitFormat)
                Grid.Row = 4
                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                For i As Short = 5 To 6
                    Grid.Row = i
                    Grid.Text = String.Empty
                Next i
            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                Grid.Row = 3
                ' The V-notch angle is shown from EngValue as a whole number, while the other
                ' geometry rows show Value with UnitFormat.
                Grid.Text = VB6.Format(WeirL(Sc).EngValue, "0")
                Grid.Row = 4
                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                For i As Short = 5 To 6
                    Grid.Row = i
                    Grid.Text = String.Empty
                Next i
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                Grid.Row = 3
                Grid.Text = VB6.Format(WeirL(Sc).Value, UnitFormat)
                Grid.Row = 4
                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                Grid.Row = 5
                ' Weirz is formatted directly rather than through .Value, so it is read as a plain
                ' number here.
                Grid.Text = VB6.Format(Weirz(Sc), UnitFormat)
                Grid.Row = 6
                Grid.Text = String.Empty
            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                Grid.Row = 3
                Grid.Text = VB6.Format(WeirL(Sc).Value, UnitFormat)
                Grid.Row = 4
                Grid.Text = VB6.Format(WeirD(Sc).Value, UnitFormat)
                Grid.Row = 5
                Grid.Text = VB6.Format(Weira(Sc).Value, UnitFormat)
                Grid.Row = 6
                Grid.Text = String.Empty
        End Select
        Grid.Row = 7
        Grid.Text = VB6.Format(WeirCoeff(Sc), UnitFormat)
        Grid.Row = 8
        Grid.Text = VB6.Format(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirMethod), WeirMethod(Sc), True), UnitFormat)
        Grid.Row = 9
        ' The Else branch covers Known Depth and any other method value, so row 9 then shows
        ' WeirKnownD.
        If WeirMethod(Sc) = ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth Then
            Grid.Text = VB6.Format(WeirQINCR(Sc), "0")
        ElseIf WeirMethod(Sc) = ExpressEnums.EnumWeirMethod.ExpressApp_Known_Q Then
            Grid.Text = VB6.Format(WeirQMax(Sc).Value, UnitFormat)
        Else
            Grid.Text = VB6.Format(WeirKnownD(Sc).Value, UnitFormat)
        End If
        Grid.col = 2
        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Compound, ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                Grid.Row = 2
            Case ExpressEnums.EnumWeirType.ExpressApp_Circular, ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal, ExpressEnums.EnumWeirType.ExpressApp_Proportional
                Grid.Row = 3
            Case Else
                Grid.Row = 2
        End Select

        ' Selection ends on row 1 of column 2, so the tip looked up below is always the one for
        ' row 1.
        Grid.Row = 1 : Grid.Focus()
        ' The tips are filled only while Activating is True. Their box is placed so its bottom
        ' sits a quarter of the progress bar's height above the bar's top.
        If Activating = True Then
            Tips.Text = GetTips(CShort(Grid.Row))
            Tips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar.Top) - VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25 - VB6.PixelsToTwipsY(Tips.Height))
        End If
        ' Redraw is restored only after every cell and the selection are set, so the grid paints
        ' its final state in one pass.
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
    End Sub

#End Region

End Class
