' Fills a three-column grid with the inlet, gutter and calculation inputs for the scenario at
' index Sc. It first clamps Sc and fills in any unset inlet type, method and location. It then
' lays out the rows, writes labels with the current unit strings, and writes each value from the
' per-scenario arrays. Rows that do not apply to the chosen inlet type or location show the
' unnecessary-input resource text instead of a value. Most values that parse to zero or less fall
' back to a default constant, scaled by a unit factor. Redraw stays off until the end, so the grid
' paints once.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math
Imports Express.clsUnitConv
Partial Public Class MainMenu
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Rebuilds the whole grid each call, so it can be rerun after the scenario, inlet type or units
  ''' change.
  ''' </summary>
  Sub InletGridSet()
    ' An Sc of 0 becomes 1 and one above Max becomes Max, so every array read below uses an
    ' existing slot.
    If Sc = 0 Then Sc = 1
    If Sc > Max Then Sc = Max
    ' The defaults are written back into the arrays, not only displayed, so later code sees Curb,
    ' Q vs Depth and Sag as the chosen values.
    If InlType(Sc) = ExpressEnums.EnumInlType.NONE Then InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb
    If InlMethod(Sc) = ExpressEnums.EnumInlMethod.NONE Then InlMethod(Sc) = ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth
    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.NONE Then INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag
    'Inlet Calcs
    Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone
    Grid.Clear()
    Grid.FixedRows = 1
    Grid.FixedCols = 2
    Grid.Clear()
    Grid.Cols = 3
    ' Allows equal adjacent cells in column 0 to merge, so the repeated section title below can
    ' show as one block per section.
    Grid.MergeCol(0) = True
    ' One header row plus fifteen input rows: seven inlet, six gutter and two calculation rows.
    Grid.Rows = 16
    'Set RowHeight
    Grid.RowHeight(0) = 0.044 * VB6.PixelsToTwipsY(Me.Height) * HMDFfactor
    For r As Short = 1 To Grid.Rows - 1
      Grid.RowHeight(r) = GridRowHt * HMDFfactor
    Next
    ' Uses row 1's height for every data row, which holds because the loop above gave them all the
    ' same height; the extra 4 leaves room past the last row.
    Grid.Height = Grid.RowHeight(0) + (Grid.Rows - 1) * Grid.RowHeight(1) + 4
    ' First Column i.e. section titles
    Grid.Row = 0 : Grid.Col = 0
    Grid.ColAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
    Grid.FixedAlignment(0) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
    Grid.Text = My.Resources.MainMenu_Section
    ' Width is a fraction of screen width in twips. For example, a 1920-pixel screen at 15 twips
    ' per pixel gives 28800 × 0.063 × 0.06 ≈ 109.
    Grid.ColWidth(0) = 0.063 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) * 0.06F
    Grid.CellFontBold = True
    Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
    Grid.CellForeColor = System.Drawing.Color.White
    Grid.Col = 1 'Second column ie variables
    Grid.ColAlignment(1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter
    Grid.FixedAlignment(1) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
    Grid.ColWidth(1) = 0.12 * VB6.PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) * 0.06F
    Grid.Text = My.Resources.MainMenu_Item
    Grid.CellFontBold = True
    Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
    Grid.CellForeColor = System.Drawing.Color.White
    Grid.Col = 2 'Third column, input unit
    Grid.ColAlignment(2) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
    Grid.FixedAlignment(2) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
    Grid.Text = My.Resources.MainMenu_Input
    Grid.CellFontBold = True
    Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
    Grid.CellForeColor = System.Drawing.Color.White

    ' The same title is written into every row of a section: rows 1–7, 8–13 and 14–15, so the
    ' column-0 merge can join them.
    Grid.Col = 0 'Section titles in column 0
    For r As Short = 1 To 7
      Grid.Row = r : Grid.Text = My.Resources.MainMenu_Inlet
    Next
    For r As Short = 8 To 13
      Grid.Row = r : Grid.Text = My.Resources.ExpressApp_Gutter
    Next
    For r As Short = 14 To Grid.Rows - 1
      Grid.Row = r : Grid.Text = My.Resources.MainMenu_Calcs
    Next

    Grid.Col = 1 'Variable title in column 1

    Grid.Row = 1 : Grid.Text = My.Resources.MainMenu_Inlet_Type___
    Grid.Row = 2 : Grid.Text = My.Resources.MainMenu_Location___
    ' Unit labels are inserted into the resource patterns, so labels follow the current unit
    ' system.
    Grid.Row = 3 : Grid.Text = String.Format(My.Resources.MainMenu_Length__L__0____, UnitFeet)
    Grid.Row = 4 : Grid.Text = String.Format(My.Resources.MainMenu_Throat_Ht__0____, UnitIn)
    Grid.Row = 5 : Grid.Text = String.Format(My.Resources.MainMenu_Open_Area__0____, UnitArea)
    Grid.Row = 6 : Grid.Text = String.Format(My.Resources.MainMenu_Grate_Width__0____, UnitFeet)
    Grid.Row = 7 : Grid.Text = String.Format(My.Resources.MainMenu_Grate_Length__0____, UnitFeet)

    Grid.Row = 8 : Grid.Text = String.Format(My.Resources.MainMenu_Slope__Sw__0____, UnitSlope)
    Grid.Row = 9 : Grid.Text = String.Format(My.Resources.MainMenu_Slope__Sx__0____, UnitSlope)
    Grid.Row = 10 : Grid.Text = String.Format(My.Resources.MainMenu_Depression__0____, UnitIn)
    Grid.Row = 11 : Grid.Text = String.Format(My.Resources.MainMenu_Width__0____, UnitFeet)
    Grid.Row = 12 : Grid.Text = My.Resources.MainMenu_Slope_______
    Grid.Row = 13 : Grid.Text = My.Resources.MainMenu_n_value___

    Grid.Row = 14 : Grid.Text = My.Resources.MainMenu_Compute_by___
    Grid.Row = 15
    ' Row 15's label depends on the method: a maximum depth for Q vs Depth, otherwise a flow.
    Select Case InlMethod(Sc)
      Case ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth : Grid.Text = String.Format(My.Resources.MainMenu_Max_Depth__0____, UnitIn)
      Case Else : Grid.Text = String.Format(My.Resources.MainMenu_Q__0____, UnitQ)
    End Select

    'Inlet
    Grid.Col = 2
    Grid.Row = 1 : Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumInlType), InlType(Sc), True)
    ' A drop curb is forced to sag before row 2 is shown. Row 2 and the later sag checks therefore
    ' see the forced value, and it stays in the array.
    If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Then INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag

    Grid.Row = 2 : Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumINLSAG), INLSAG(Sc), True)

    Grid.Row = 3
    ' Curb length and throat height do not apply to grate, drop grate or slotted inlets.
    If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(INL(Sc).Value, UnitFormat)
      ' Checks the formatted text, not the raw value, so a value that rounds to zero also falls
      ' back to the default length scaled by LengthFt2M.Factor.
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DInletLength * LengthFt2M.Factor, UnitFormat)
    End If

    Grid.Row = 4
    If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(INTH(Sc).Value, UnitFormat)
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DThroatHt * LengthIn2MM.Factor, UnitFormat)
    End If

    Grid.Row = 5
    ' Open area is shown only in sag, and only for grate, drop grate or combination inlets.
    If INLSAG(Sc) <> ExpressEnums.EnumINLSAG.ExpressApp_Sag Or _
    InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Curb Or _
    InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or _
    InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(GAREA(Sc).Value, UnitFormat)
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DGrateArea * AreaSqft2Sqm.Factor, UnitFormat)
    End If

    Grid.Row = 6
    ' Grate width and length are shown only for grate, drop grate, slotted and combination inlets.
    If _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Grate And _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Drop_Grate And _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Slotted And _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Combination Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(GTW(Sc).Value, UnitFormat)
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DGrateWidth * LengthFt2M.Factor, UnitFormat)
    End If

    Grid.Row = 7
    If _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Grate And _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Drop_Grate And _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Slotted And _
    InlType(Sc) <> ExpressEnums.EnumInlType.ExpressApp_Combination Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(GTL(Sc).Value, UnitFormat)
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DGrateLength * LengthFt2M.Factor, UnitFormat)
    End If

    ' Slopes use a fixed three-decimal format and an unscaled default, since they carry no length
    ' unit.
    Grid.Row = 8 : Grid.Text = VB6.Format(INSW(Sc), "0.000")
    If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DSw, "0.000")

    ' Runs after the default fallback, so for drop and slotted inlets the value is replaced by the
    ' unnecessary-input text.
    If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then Grid.Text = My.Resources.ExpressApp_Unnecessay_Input

    Grid.Row = 9 : Grid.Text = VB6.Format(INSX(Sc), "0.000")
    If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DSx, "0.000")

    Grid.Row = 10
    If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Grate Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(DEPINL(Sc).Value, UnitFormat)
      ' Uses < 0 rather than <= 0, so a depression of zero is kept rather than replaced by the
      ' default.
      If HHVal(Grid.Text) < 0 Then Grid.Text = VB6.Format(DDepression * LengthIn2MM.Factor, UnitFormat)
    End If

    Grid.Row = 11
    If InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Drop_Curb Or InlType(Sc) = ExpressEnums.EnumInlType.ExpressApp_Slotted Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(INGW(Sc).Value, UnitFormat)
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DGutterWidth * LengthFt2M.Factor, UnitFormat)
    End If

    Grid.Row = 12
    ' Longitudinal slope and n value apply only on grade; a sag location hides both.
    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      ' Stored as a fraction and shown as a percent, e.g. 0.02 shows as 2, with no default
      ' fallback.
      Grid.Text = VB6.Format(INGS(Sc) * 100, UnitFormat)
    End If

    Grid.Row = 13
    If INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag Then
      Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
    Else
      Grid.Text = VB6.Format(GUTTERNV(Sc), "0.000")
      If HHVal(Grid.Text) <= 0 Then Grid.Text = VB6.Format(DGutterNv, "0.000")
    End If

    ' Shows the method name from the enum.
    Grid.Row = 14 : Grid.Text = VB6.Format(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumInlMethod), InlMethod(Sc), True), UnitFormat)

    Grid.Row = 15
    If InlMethod(Sc) = ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth Then
      ' Maximum depth is shown as a whole number, and neither row-15 value gets a default.
      Grid.Text = VB6.Format(InlMaxD(Sc).Value, "0")
    Else
      Grid.Text = VB6.Format(InlQMIN(Sc).Value, UnitFormat)
    End If

    Grid.Col = 2
    Grid.Row = 1
    ' Editing is off here; the selection starts at the inlet-type cell and the grid takes focus.
    Grid.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone
    Grid.Focus()
    ' Only while Activating is set, the tip for the selected row is shown. It is placed above the
    ' progress bar by a quarter of the bar's height plus its own height, worked in twips and
    ' converted back to pixels.
    If Activating Then Me.Tips.Text = GetTips(CShort(Grid.Row)) : Me.Tips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar.Top) - VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25 - VB6.PixelsToTwipsY(Tips.Height))
    Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
  End Sub

End Class
