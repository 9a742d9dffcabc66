' Prints a one-page inlet report through the compatibility Printer object, using one coordinate
' scale for the whole page. The header comes first, then a left column of inlet and gutter inputs
' read at index Sc, then a right column with the compute method and results read at index 0. After
' that the lower half of the page gets either the P-curve plot or the Pic1 image, which
' PrintPictureToFitPage scales to fit while keeping its proportions. PrintPictureToFitPage reads
' Printer.ScaleMode, so it depends on the scale that PrintInlet sets first.
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl

    Private GraphPen As System.Drawing.Pen

#Region " Printing Module "

    ''' <summary>
    ''' Print out current inlet
    ''' </summary>
    Sub PrintInlet()
        ' Any runtime error in the report jumps to L0. Lines already sent to the Printer are not
        ' undone there.
        On Error GoTo L0
        Dim Text As String = String.Empty
        ' 1 selects portrait, which matches the 80 by 105 scale set below, where the page is
        ' taller than it is wide.
        Printer.Orientation = 1
        Printer.FontName = "Arial" : Printer.FontSize = 8
        ' From here on, every CurrentX, CurrentY and Line coordinate is in these user units. So X
        ' = 4 is the left margin and X = 75 is the right edge used for the rule and the date.
        Printer.Scale(0, 0, 80, 105) '30*35mm=80*105 12*14 in (Scale in mm)
        Printer.DrawStyle = 0
        Printer.DrawWidth = 6 : Printer.FillStyle = 1
        Printer.FontBold = True : Printer.FontSize = 18
        ' Draws the rule under the title at Y = 7, spanning the printable width from 4 to 75.
        Printer.Line(4, 7, 75, 7, -1, False, False)
        Printer.DrawWidth = 6
        Printer.CurrentX = 4
        Printer.CurrentY = 3
        Printer.Print(My.Resources.MainMenu_Inlet_Report) ' "Inlet Report")
        '-Program title line
        Printer.FontSize = 8
        Printer.FontBold = False

        Text = My.Resources.MainMenu_Hydraflow_Express_Extension_for_AutoCAD__Civil_3D___by_Autodesk__Inc_
        Printer.CurrentX = 4
        Printer.CurrentY = 7.5
        Printer.Print(Text)
        '-dddd mmm d, yyyy
        Text = VB6.Format(Today, My.Resources.MainMenu_dddd__mmm_d_yyyy) ' "dddd mmm d, yyyy")
        ' Right-aligns the date so it ends at X = 75. TextWidth is measured in the current scale
        ' with the current 8-point regular font, so the font must be set before this line.
        Printer.CurrentX = 75 - Printer.TextWidth(Text)
        Printer.CurrentY = 7.5
        Printer.Print(Text)
        '-Structure Number (ID)
        Printer.FontBold = True
        Printer.FontSize = 14
        Printer.CurrentY = 11
        Printer.CurrentX = 4
        Printer.Print(InletName)

        Printer.FontSize = 12
        Printer.CurrentY = 15
        Printer.CurrentX = 4
        ' Prints the inlet type name followed by the inlet suffix text. The inputs are taken from
        ' the Sc entry of each array.
        Printer.Print(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumInlType), InlType(Sc), True) & My.Resources.MainMenu__Inlet) ' & " Inlet")
        Printer.FontBold = False
        Printer.CurrentX = 4
        ' Write keeps the print position on the same row, so the value placed at XLeftValue lines
        ' up beside the label. The following Print then ends the row. Every label/value pair below
        ' uses the same pattern.
        Printer.Write(My.Resources.MainMenu_Location)
        Printer.CurrentX = XLeftValue
        Printer.Print(String.Format("=  {0}", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumINLSAG), INLSAG(Sc), True)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Curb_Length__0_, UnitFeet))
        Printer.CurrentX = XLeftValue
        ' Each value is formatted with UnitFormat and then passed through GetPrintText before
        ' printing.
        Printer.Print("=  " & GetPrintText(VB6.Format(INL(Sc).Value, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Throat_Height__0_, UnitIn))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(INTH(Sc).Value, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Grate_Area__0_, UnitArea))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(GAREA(Sc).Value, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Grate_Width__0_, UnitFeet))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(GTW(Sc).Value, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Grate_Length__0_, UnitFeet))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(GTL(Sc).Value, UnitFormat)))

        '------------------------------------------------------------------
        Printer.Print()
        Printer.CurrentX = 4
        Printer.FontBold = True
        Printer.Print(My.Resources.ExpressApp_Gutter)
        Printer.FontBold = False
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Slope__Sw__0_, UnitSlope))
        Printer.CurrentX = XLeftValue
        ' Cross slopes use a fixed three-decimal format rather than UnitFormat.
        Printer.Print("=  " & GetPrintText(VB6.Format(INSW(Sc), "0.000")))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Slope__Sx__0_, UnitSlope))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(INSX(Sc), "0.000")))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Local_Depr__0_, UnitIn))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(DEPINL(Sc).Value, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(String.Format(My.Resources.MainMenu_Gutter_Width__0_, UnitFeet))
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(INGW(Sc).Value, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(My.Resources.MainMenu_Gutter_Slope____)
        Printer.CurrentX = XLeftValue
        ' The stored slope is multiplied by 100 before formatting, so 0.025 prints as 2.5.
        Printer.Print("=  " & GetPrintText(VB6.Format(INGS(Sc) * 100, UnitFormat)))
        '----------
        Printer.CurrentX = 4
        Printer.Write(My.Resources.MainMenu_Gutter_n_value)
        Printer.CurrentX = XLeftValue
        Printer.Print("=  " & GetPrintText(VB6.Format(GUTTERNV(Sc), "0.000")))
        '------------------------------------------------------------------
        '------------------------------------------------------------------
        Printer.CurrentY = 15
        ' The right column restarts at Y = 15, the same row as the inlet type line, so the
        ' calculation block sits beside the input block rather than below it.
        Printer.CurrentX = XRightLabel
        Printer.FontBold = True
        Printer.Print(My.Resources.MainMenu_Calculations) 'Calculations")
        'Compute by:  U/S E.G.
        Printer.FontBold = False
        Printer.CurrentX = XRightLabel
        Printer.Write(My.Resources.MainMenu_Compute_by_colon) ' Compute by: ")
        Printer.CurrentX = XRightValue
        Printer.Print(EnumFuncs.EnumToString(GetType(ExpressEnums.EnumInlMethod), InlMethod(Sc), True))
        ' The Q vs Depth method prints the maximum depth rounded to whole units. Every other
        ' method prints the InlQMIN flow with UnitFormat.
        Select Case InlMethod(Sc)
            Case ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth
                Printer.CurrentX = XRightLabel
                Printer.Write(String.Format(My.Resources.MainMenu_Max_Depth__0_, UnitIn))
                Printer.CurrentX = XRightValue
                Printer.Print(String.Format("= {0}", VB6.Format(InlMaxD(Sc).Value, "0")))
            Case Else
                Printer.CurrentX = XRightLabel
                Printer.Write(String.Format(My.Resources.ExpressApp_Q_format_0, UnitQ))
                Printer.CurrentX = XRightValue
                Printer.Print(String.Format("= {0}", VB6.Format(InlQMIN(Sc).Value, UnitFormat)))
        End Select

        Printer.Print()

        Printer.CurrentX = XRightLabel
        Printer.FontBold = True
        Printer.Print(My.Resources.MainMenu_Highlighted)
        Printer.FontBold = False
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Q_Total__0_, UnitQ))
        Printer.CurrentX = XRightValue
        ' Results come from element 0 of the result arrays, not from Sc like the inputs.
        Printer.Print(String.Format("= {0}", VB6.Format(InlQ(0).Value, UnitFormat)))

        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Q_Capt__0_, UnitQ))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(InlQC(0).Value, UnitFormat)))

        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Q_Bypass__0_, UnitQ))
        Printer.CurrentX = XRightValue
        Printer.Print("=  " & GetPrintText(VB6.Format(InlQBY(0).Value, UnitFormat)))
        '----------
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Depth_at_Inlet__0_, UnitIn))
        Printer.CurrentX = XRightValue
        ' EngValue is in feet. InchPerFt turns it into inches, and LengthIn2MM.Factor then
        ' converts to the display unit. For example, 0.5 ft times 12 gives 6 in before the factor
        ' is applied.
        Printer.Print("=  " & VB6.Format((InlIDepth(0).EngValue * InchPerFt) * LengthIn2MM.Factor, UnitFormat))
        '----------
        Printer.CurrentX = XRightLabel
        Printer.Write(My.Resources.MainMenu_Efficiency____)
        Printer.CurrentX = XRightValue
        ' The "0" format rounds the efficiency to a whole number.
        Printer.Print(String.Format("= {0}", VB6.Format(InlEff(0), "0")))
        '----------
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Gutter_Spread__0_, UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print(String.Format("= {0}", VB6.Format(InlGSpread(0).Value, UnitFormat)))
        '----------
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Gutter_Vel__0_, UnitVel))
        Printer.CurrentX = XRightValue
        Printer.Print("=  " & GetPrintText(VB6.Format(InlGVel(0).Value, UnitFormat)))
        '----------
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Bypass_Spread__0_, UnitFeet))
        Printer.CurrentX = XRightValue
        Printer.Print("=  " & GetPrintText(VB6.Format(InlBypSpread(0).Value, UnitFormat)))
        '----------
        Printer.CurrentX = XRightLabel
        Printer.Write(String.Format(My.Resources.MainMenu_Bypass_Depth__0_, UnitIn))
        Printer.CurrentX = XRightValue
        ' Uses the same feet-to-inches-to-display-unit conversion as the depth at inlet.
        Printer.Print("=  " & GetPrintText(VB6.Format(((InlBypDepth(0).EngValue * InchPerFt) * LengthIn2MM.Factor), UnitFormat)))
        '=====================
        '-<Inlet P-Curve Graph> if any?
        If PCBut.Checked Then
            ' When the P-curve option is checked, the plot is drawn in place of the captured graph
            ' image.
            PrintInlPCurve()
        Else
            ' Otherwise the Pic1 image is scaled into the lower half of the page.
            Call PrintPictureToFitPage()
        End If

        '^-End of Inlet Report Printing module

        On Error GoTo 0 : Exit Sub
' Error handler: reports a generic print error and returns the cursor to default, since the caller
' may have changed it.
L0:
        Msg = My.Resources.MainMenu_An_error_occurred_while_trying_to_print__Please_check_data_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.MainMenu_Printing_Error)
        Cursor = System.Windows.Forms.Cursors.Default
        On Error GoTo 0
    End Sub


    ''' <summary>
    ''' This procedure prints the current graph
    ''' </summary>
    Sub PrintPictureToFitPage()
        My.Computer.Clipboard.Clear()

        Dim SW, SH, AspectRatio, OutRatio, PX, PY As Double
        ' Width-to-height ratio of the on-screen graph. For example, a 600 by 400 pixel box gives
        ' 1.5, provided the twips-per-pixel factor is equal on both axes.
        AspectRatio = VB6.PixelsToTwipsX(Pic1.Width) / VB6.PixelsToTwipsY(Pic1.Height)

        'calculate the dimensions of the image
        'that are printed on the page.
        PX = Printer.ScaleX(Printer.ScaleWidth, Printer.ScaleMode, 8)

        'take into account the margins used by the printer.
        PX = PX * 0.94
        ' The available area is 94 percent of the page width by half the page height. Both are
        ' converted into ScaleMode 8 so the two ratios can be compared in the same unit.
        PY = Printer.ScaleY(Printer.ScaleHeight, Printer.ScaleMode, 8) * 0.5
        ' Ratio of the target area. Comparing it with AspectRatio decides which dimension limits
        ' the image.
        OutRatio = PX / PY

        'calculate SW and SH, the width and height (in twips)
        'of the image as constrained by the printer region.
        If AspectRatio >= OutRatio Then
            'the image is wider than the selected printer region
            SW = Printer.ScaleX(PX, 8, Printer.ScaleMode)
            ' Width-limited case: SW takes the full width and the height is derived from it. With
            ' AspectRatio 2 and OutRatio 1.4, SH = PX / 2, so the image is shorter than the area.
            SH = Printer.ScaleY(PX / AspectRatio, 8, Printer.ScaleMode)
        Else
            'the image is taller than the selected printer region
            SH = Printer.ScaleY(PY, 8, Printer.ScaleMode)
            ' Height-limited case: SH takes the full half-page height and the width is PY times
            ' AspectRatio, so proportions are preserved.
            SW = Printer.ScaleX(PY * AspectRatio, 8, Printer.ScaleMode)
        End If

        ' Paints the whole source image at X = 2 and starting halfway down the page, which is Y =
        ' 52.5 under the 80 by 105 scale. This places it below the text columns. SW and SH were
        ' converted back into the current scale mode so they match these coordinates.
        Printer.PaintPicture(Pic1.Image, 2, 0 + 0.5 * Printer.ScaleHeight, SW, SH, 0, 0)
    End Sub

#End Region
End Class
