' Normalizes the current section's hydrograph inputs, then rebuilds a three-column, eleven-row
' input grid showing a group label, a caption and a formatted value for each field. The section
' index Sc is first clamped, and missing or incompatible settings are replaced with defaults, so
' the grid never shows an invalid combination. The grid is then cleared, sized, and filled with
' headers, group labels, captions and values. The captions and values in rows 3, 6, 7 and 8 depend
' on the hydrograph type. Redraw is suspended for the whole rebuild, and the focused row depends
' on the GetChannelData flag and SaveRow.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid.Classic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Public Class MainMenu
	Inherits System.Windows.Forms.UserControl
	
	Public Sub HydGridSet()
		' Sc is clamped into 1..Max before any array is indexed with it; for example, Sc = 0
		' becomes 1.
		If Sc = 0 Then Sc = 1
		If Sc > Max Then Sc = Max
		If HydType(Sc) = ExpressEnums.EnumHydType.NONE Then HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Rational
		If TcMethod(Sc) = ExpressEnums.EnumTcMethod.NONE Then TcMethod(Sc) = ExpressEnums.EnumTcMethod.MainMenu_User
		' Each hydrograph type allows only some Tc methods, and a disallowed one falls back to the
		' user method: SCS cannot keep FAA, and Rational cannot keep Lag.
		If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS And TcMethod(Sc) = ExpressEnums.EnumTcMethod.MainMenu_FAA Then TcMethod(Sc) = ExpressEnums.EnumTcMethod.MainMenu_User
		If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Rational And TcMethod(Sc) = ExpressEnums.EnumTcMethod.ExpressApp_Lag Then TcMethod(Sc) = ExpressEnums.EnumTcMethod.MainMenu_User
		If DIST(Sc) = ExpressEnums.EnumDIST.NONE Or DIST(Sc) = ExpressEnums.EnumDIST.ExpressApp_Unnecessay_Input Then DIST(Sc) = ExpressEnums.EnumDIST.ExpressApp_Synthetic
		' The valid shape factor range depends on the type. For the rational types, a value
		' outside the open range 0 to 10 resets to 1; for other types, a value outside 0 to 1000
		' resets to 484. For example, an SHF of 0 under SCS becomes 484.
		Select Case HydType(Sc)
			Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational, ExpressEnums.EnumHydType.ExpressApp_Rational
				If SHF(Sc) <= 0 Or SHF(Sc) >= 10 Then SHF(Sc) = 1
			Case Else
				If SHF(Sc) <= 0 Or SHF(Sc) >= 1000 Then SHF(Sc) = 484
		End Select
		If FI(Sc) = 0 Then FI(Sc) = 2
		' Redraw stays off until the last line so each cell change does not repaint the grid; it
		' is restored with flexRDDirect.
		Grid.Redraw = RedrawSettings.flexRDNone
		Grid.Clear()
		Grid.FixedRows = 1
		Grid.FixedCols = 2
		Grid.Clear()
		Grid.Cols = 3
		Grid.MergeCol(0) = True
		Grid.Rows = 11
		' The header row height scales with the control's height, and data rows use GridRowHt;
		' both are multiplied by HMDFfactor.
		Grid.RowHeight(0) = CInt(0.044 * VB6.PixelsToTwipsY(Me.Height) * HMDFfactor)
        For i As Short = 1 To CShort(Grid.Rows - 1)
            Grid.RowHeight(i) = CInt((GridRowHt * HMDFfactor))
        Next i
		' The grid height is the header row plus ten equal data rows, plus 4 for the border.
		Grid.Height = Grid.RowHeight(0) + (Grid.Rows - 1) * Grid.RowHeight(1) + 4
		' Text, font and color properties act on the cell at the current Row and Col, so each
		' write is preceded by positioning.
		Grid.Row = 0
		Grid.Col = 0
		Grid.ColAlignment(0) = AlignmentSettings.flexAlignCenterCenter
		Grid.FixedAlignment(0) = AlignmentSettings.flexAlignCenterCenter
		Grid.Text = My.Resources.Resources.MainMenu_Section
		Grid.ColWidth(0) = CInt(0.063 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) * 0.06!)

		Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = Color.White
		Grid.Col = 1
		Grid.ColAlignment(1) = AlignmentSettings.flexAlignRightCenter
		Grid.FixedAlignment(1) = AlignmentSettings.flexAlignCenterCenter
		Grid.ColWidth(1) = CInt(0.12 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) * 0.06!)

		Grid.Text = My.Resources.Resources.MainMenu_Item
		Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = Color.White
		Grid.Col = 2
		Grid.ColAlignment(2) = AlignmentSettings.flexAlignCenterCenter
		Grid.FixedAlignment(2) = AlignmentSettings.flexAlignCenterCenter
		Grid.Text = My.Resources.Resources.MainMenu_Input
		Grid.CellFontBold = True
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = Color.White
		Grid.Col = 0
		' Column 0 is merged, so identical adjacent labels show as one group cell: rows 1–5 are
		' basin, 6–8 are storm, and 9 onward are calcs.
		For i As Short = 1 To 5
			Grid.Row = i
			Grid.Text = My.Resources.Resources.MainMenu_Basin
		Next i
		For i As Short = 6 To 8
			Grid.Row = i
			Grid.Text = My.Resources.Resources.MainMenu_Storm
        Next i
        For i As Short = 9 To CShort(Grid.Rows - 1)
            Grid.Row = i
            Grid.Text = My.Resources.Resources.MainMenu_Calcs
        Next i

        'Text
        Grid.Col = 1
        Grid.Row = 1
        Grid.Text = My.Resources.Resources.MainMenu_Hyd_Type___
        Grid.Row = 2
        Grid.Text = String.Format(My.Resources.Resources.MainMenu_Area__0____, UnitAcre)
        Grid.Row = 3
        ' For the rational types the row 3 caption is the runoff coefficient; for other types it
        ' is the curve number. The value below follows the same split and shows CN as a whole
        ' number for non-rational types.
        If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Rational Or HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Mod_Rational Then
            Grid.Text = My.Resources.Resources.MainMenu_Runoff_Coeff__C____
        Else
            Grid.Text = My.Resources.Resources.MainMenu_Curve_No___CN____
        End If
        Grid.Row = 4
        Grid.Text = My.Resources.Resources.MainMenu_Tc_Method___
        Grid.Row = 5
        Grid.Text = My.Resources.Resources.MainMenu_Tc__min____
        Grid.Row = 6
        Grid.Text = My.Resources.Resources.MainMenu_Distribution___
        Grid.Row = 7
        Grid.Text = My.Resources.Resources.MainMenu_Duration__hrs____
        Grid.Row = 8
        Select Case HydType(Sc)
            Case ExpressEnums.EnumHydType.ExpressApp_Rational
                Grid.Text = My.Resources.Resources.MainMenu_Rec_Limb_Factor___
            Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                Grid.Text = My.Resources.Resources.MainMenu_Storm_Dur_Fact___
            Case Else
                Grid.Text = My.Resources.Resources.MainMenu_Shape_Factor___
        End Select
        Grid.Row = 9
        Grid.Text = My.Resources.Resources.MainMenu_Frequency__yrs____
        Grid.Row = 10
        Grid.Text = String.Format(My.Resources.Resources.MainMenu_Target_Q__0____, UnitQ)

		' Data
		Grid.Col = 2
		Grid.Row = 1
		Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumHydType), HydType(Sc), True)
		Grid.Row = 2
		Grid.Text = VB6.Format(AR(Sc).Value, UnitFormat)
		Grid.Row = 3
		If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Rational Or HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_Mod_Rational Then
            Grid.Text = VB6.Format(CN(Sc), UnitFormat)
		Else
            Grid.Text = VB6.Format(CN(Sc), "0")
		End If
		Grid.Row = 4
		Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumTcMethod), TcMethod(Sc), True)
		Grid.Row = 5
        Grid.Text = VB6.Format(TC(Sc), "0")
		Grid.Row = 6
        ' Distribution and duration apply only to SCS; the other types show the unnecessary-input
        ' text instead.
        If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
            Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumDIST), DIST(Sc), True)
        Else
            Grid.Text = My.Resources.Resources.ExpressApp_Unnecessay_Input
        End If
        Grid.Row = 7
        If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
            Grid.Text = VB6.Format(STDUR(Sc), "0.00")
        Else
            Grid.Text = My.Resources.Resources.ExpressApp_Unnecessay_Input
        End If
        Grid.Row = 8
        ' SHF is shown as a whole number for SCS (for example, 484) and with two decimals
        ' otherwise (for example, 1.00).
        If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
            Grid.Text = VB6.Format(SHF(Sc), "0")
		Else
            Grid.Text = VB6.Format(SHF(Sc), "0.00")
		End If
        Grid.Row = 9
        Grid.Text = VB6.Format(FI(Sc), "0")
        Grid.Row = 10
        Grid.Text = VB6.Format(QTarget(Sc).Value, UnitFormat)

		' After channel data is entered, the flag is consumed and the row after SaveRow gets
		' focus. For row 5 on a non-SCS type, focus skips to row 8 because rows 6 and 7 are
		' unneeded. Any other SaveRow leaves the focus on row 10, the last row written.
		If GetChannelData Then
			GetChannelData = False
			Activating = False
			Select Case SaveRow
				Case 3
					Grid.Row = SaveRow + 1
				Case 5
					If HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
						Grid.Row = SaveRow + 1
					Else
						Grid.Row = SaveRow + 3
					End If
				Case 4
					Grid.Row = SaveRow + 1
			End Select
		Else
			Grid.Row = 1
        End If
        Grid.Focus()
		' On activation, row 1 is selected and its tip is shown. The tip box is placed above the
		' progress bar with a gap of a quarter of the bar's height, computed in twips and
		' converted back to pixels.
		If Activating Then
			Grid.Row = 1
            Tips.Text = GetTips(CShort(Grid.Row))
            Tips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar.Top) - VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25 - VB6.PixelsToTwipsY(Tips.Height))
		End If
		Grid.Redraw = RedrawSettings.flexRDDirect
	End Sub
End Class
