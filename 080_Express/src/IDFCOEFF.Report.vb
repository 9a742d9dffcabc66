' Prints a one-page report to MainMenu.Printer showing the form's IDF coefficients and the
' rainfall intensities they produce. IDFReport draws two ruled tables on a user scale of 80 by 105
' units. The first table lists four coefficients for each of eight return periods. The second
' evaluates the selected equation at 5 to 60 minutes for the same periods. IDFType picks the
' header labels, the formula and the footer in every section, so the FHA and polynomial branches
' must be changed together.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Class IDFCOEFF
  Inherits System.Windows.Forms.Form

#Region "IDF Coefficients Report"

  ''' <summary>
  ''' Lays the report out by setting CurrentX and CurrentY before each Write or Print, and draws the
  ''' ruled lines in the same user units. Nothing here calls NewPage or EndDoc, so the caller
  ''' decides when the page goes to the printer.
  ''' </summary>
  Public Sub IDFReport()

    'Specifies variable types.
    Dim C, Z As Single

    Dim I As Short

    'Specifies variable types.
    Dim Row As Short

    ' Lower bound on duration: any column time below Tc is evaluated at Tc instead, and the footer
    ' prints it.
    Dim Tc As Single

    ' miT is the duration actually fed to the equation; miLnI is its natural log, used only in
    ' polynomial mode.
    Dim miT, miLnI As Single

    With MainMenu.Printer

      Row = 0

      .Orientation = Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.PrinterObjectConstants.prPRORPortrait


      'Sets the width and height(SCALE) of the printer
      'in user units, with the upper left corner of the page being coordinate (0,0).
      .ScaleMode = Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.ScaleModeConstants.vbUser

      ' After this call, x runs 0 to 80 across the page and y runs 0 to 105 down it, so every
      ' coordinate below is in these units. Changing the scale moves every line and label.
      .Scale(0, 0, 80, 105)


      .DrawWidth = 1
      .Print("")
      'Assigns a font which is capable of underlining.
      .Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeName(.Font, "")
      .FontName = "Arial"
      .FontSize = 8
      .DrawWidth = 3


      ' The True box flag draws the outer rectangle from (5,5.5) to (50,32). The line at y 8
      ' starts at x 10.5 and the one at y 11 spans the full width, and together they split off a
      ' two-row header. The dividers at 20, 30 and 40 start at y 8, so the equation title on the
      ' top row spans all four coefficient columns.
      .Line(5, 5.5, 50, 32, , True)

      .Line(10.5, 8, 50, 8)

      .Line(5, 11, 50, 11)

      .Line(10.5, 5.5, 10.5, 32)

      .Line(20, 8, 20, 32)

      .Line(30, 8, 30, 32)

      .Line(40, 8, 40, 32)


      .CurrentX = 5
      .CurrentY = 2
      .FontBold = True
      .FontSize = 18
      ' Write leaves the print position on the same line, so the page label below can be placed on
      ' that line by resetting CurrentX and CurrentY.
      .Write(My.Resources.idfcoeff_Hydraflow_IDF_Report)

      .FontSize = 8
      .CurrentY = 3
      .CurrentX = 69
      .Write(My.Resources.idfcoeff_Page_1_of_1)

      .CurrentY = 6
      .CurrentX = 6
      .Write(My.Resources.idfcoeff_Return)

      If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
        .CurrentX = 23
        ' Print ends the line, unlike Write, so the next label lands on the following text line.
        ' The two titles start at different x values.
        .Print(My.Resources.idfcoeff_Equation_Coefficients__FHA_)
      Else
        .CurrentX = 20
        .Print(My.Resources.idfcoeff_Equation_Coefficients__Polynomial_)
      End If

      .CurrentX = 6
      .Write(My.Resources.idfcoeff_Period)

      .CurrentX = 6.5
      .CurrentY = 9
      .Write(My.Resources.idfcoeff__Yrs_)

      ' Column headings are B, D, E and N/A in FHA mode and A, B, C, D in polynomial mode,
      ' matching the coefficient order the formulas use further down.
      .CurrentX = 14.5
      If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
        .Write(My.Resources.ExpressApp_B)
      Else
        .Write(My.Resources.ExpressApp_A)
      End If

      .CurrentX = 24
      If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
        .Write(My.Resources.idfcoeff_D)
      Else
        .Write(My.Resources.ExpressApp_B)
      End If

      .CurrentX = 34
      If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
        .Write(My.Resources.idfcoeff_E)
      Else
        .Write(My.Resources.ExpressApp_C)
      End If

      .CurrentX = 44
      If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
        .Print(My.Resources.idfcoeff__N_A_)
      Else
        .Print(My.Resources.idfcoeff_D)
      End If

      ' Blank line separating the header from the first data row.
      .Print()

      .FontBold = False

      .CurrentX = 7
      .Write("1")
      .CurrentX = 13
      ' The first coefficient prints straight from its Value. The other three first pass through
      ' SpecificSubsForPoly.GetIntensityValueByPoly. All four are formatted to four decimals.
      .Write(VB6.Format(B1.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D1), "0.0000"))
      .CurrentX = 33
      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E1), "0.0000"))
      .CurrentX = 43
      ' FHA uses only three coefficients, so its fourth column shows dashes instead of F1.
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")
        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F1), "0.0000"))
      End Select

      ' This extra Print leaves an empty line after each row, double-spacing the rows to fill the
      ' ruled box down to y 32.
      .Print()

      .CurrentX = 7
      .Write("2")
      .CurrentX = 13

      .Write(VB6.Format(B2.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D2), "0.0000"))
      .CurrentX = 33
      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E2), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F2), "0.0000"))
      End Select

      .Print()

      .CurrentX = 7
      .Write("3")
      .CurrentX = 13
      .Write(VB6.Format(B3.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D3), "0.0000"))
      .CurrentX = 33
      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E3), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F3), "0.0000"))
      End Select

      .Print()

      ' No row exists for a 4-year period. Each labelled row reads the B, D, E and F set whose
      ' suffix matches its label.
      .CurrentX = 7
      .Write("5")
      .CurrentX = 13
      .Write(VB6.Format(B5.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D5), "0.0000"))
      .CurrentX = 33

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E5), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F5), "0.0000"))
      End Select

      .Print()

      .CurrentX = 7
      .Write("10")
      .CurrentX = 13
      .Write(VB6.Format(B10.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D10), "0.0000"))
      .CurrentX = 33

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E10), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F10), "0.0000"))
      End Select

      .Print()

      .CurrentX = 7
      .Write("25")
      .CurrentX = 13
      .Write(VB6.Format(B25.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D25), "0.0000"))
      .CurrentX = 33

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E25), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F25), "0.0000"))
      End Select

      .Print()

      .CurrentX = 7
      .Write("50")
      .CurrentX = 13
      .Write(VB6.Format(B50.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D50), "0.0000"))
      .CurrentX = 33

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E50), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F50), "0.0000"))
      End Select

      .Print()

      .CurrentX = 7
      .Write("100")
      .CurrentX = 13

      .Write(VB6.Format(B100.Value, "0.0000"))
      .CurrentX = 23

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D100), "0.0000"))
      .CurrentX = 33

      .Write(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E100), "0.0000"))
      .CurrentX = 43
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          .Print("--------")

        Case Else
          .Print(VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F100), "0.0000"))
      End Select

      ' Smaller type for the IDFFILN note two lines under the first table.
      .FontSize = 6
      .Print()
      .Print()
      .CurrentX = 5
      .Write(IDFFILN)

      .CurrentX = 5
      ' Absolute y 37 starts the second section at a fixed spot, however far the first table's
      ' text ran.
      .CurrentY = 37
      .FontBold = True
      .FontSize = 10

      If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
        .Write(My.Resources.idfcoeff_Intensity___B____Tc___D__E)
      Else
        .Write(My.Resources.idfcoeff_Intensity___A___BX___CX_2___DX_3)
      End If

      ' Z lengthens the bottom edge and every vertical divider by half a unit, so the box and the
      ' dividers end at 66.5.
      Z = 0.5
      .Line(5, 39.5, 70, 66 + Z, , True)

      .Line(10.5, 42, 70, 42)

      .Line(5, 45, 70, 45)

      ' The period column runs from 5 to 10.5. The remaining dividers sit every 5 units from 15 to
      ' 65, giving twelve duration columns.
      .Line(10.5, 39.5, 10.5, 66 + Z)

      .Line(15, 42, 15, 66 + Z)

      .Line(20, 42, 20, 66 + Z)

      .Line(25, 42, 25, 66 + Z)

      .Line(30, 42, 30, 66 + Z)

      .Line(35, 42, 35, 66 + Z)

      .Line(40, 42, 40, 66 + Z)

      .Line(45, 42, 45, 66 + Z)

      .Line(50, 42, 50, 66 + Z)

      .Line(55, 42, 55, 66 + Z)

      .Line(60, 42, 60, 66 + Z)

      .Line(65, 42, 65, 66 + Z)


      .FontSize = 8
      .FontBold = True
      .CurrentY = 40
      .CurrentX = 6
      .Write(My.Resources.idfcoeff_Return)
      .CurrentX = 32
      ' Only the unit label changes. The values below are computed from EngValue either way.
      If UnitConvertersManager.IsSI Then
        .Print(My.Resources.idfcoeff_Intensity_Values__cm_hr_)
      Else
        .Print(My.Resources.idfcoeff_Intensity_Values__in_hr_)
      End If

      .CurrentX = 6
      .Write(My.Resources.idfcoeff_Period)

      .CurrentX = 6.5
      .CurrentY = 43
      .Write(My.Resources.idfcoeff__Yrs_)
      ' Each heading sits at its minute value plus 6.5 (5 at 11.5, 60 at 66.5), the same rule the
      ' data cells use, so values line up under their headings.
      .CurrentX = 11.5
      .Write(My.Resources.idfcoeff_5_min)
      .CurrentX = 16.5
      .Write("10")
      .CurrentX = 21.5
      .Write("15")
      .CurrentX = 26.5
      .Write("20")
      .CurrentX = 31.5
      .Write("25")
      .CurrentX = 36.5
      .Write("30")
      .CurrentX = 41.5
      .Write("35")
      .CurrentX = 46.5
      .Write("40")
      .CurrentX = 51.5
      .Write("45")
      .CurrentX = 56.5
      .Write("50")
      .CurrentX = 61.5
      .Write("55")
      .CurrentX = 66.5
      .Print("60")
      .Print()
      .FontBold = False
      .CurrentX = 7
      .Write("1")
      For I = 5 To 60 Step 5
        ' Durations shorter than Tc are raised to Tc. For example, with Tc 12, the 5 and 10 minute
        ' columns both show the value at 12 minutes.
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            ' FHA form: intensity = B / (t + D) ^ E. With B 100, D 10, E 0.8 and t 15, (25)^0.8 ≈
            ' 13.13, so the value is about 7.61.
            C = B1.EngValue / (miT + D1.EngValue) ^ E1.EngValue
          Case Else
            ' Divides by the log of a rounded e, which leaves the natural log of t to within
            ' rounding. For t 20, x ≈ 2.996.
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            ' Polynomial form in x = ln t: A + B·x + C·x² + D·x³, with B1, D1, E1 and F1 holding
            ' A, B, C and D.
            C = B1.EngValue + D1.EngValue * miLnI _
            + E1.EngValue * miLnI ^ 2 + F1.EngValue * miLnI ^ 3
        End Select
        ' Puts the value at the minute plus 6.5, for example 21.5 for 15 minutes, matching the
        ' heading above it.
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      ' The first Print ends the row and the second leaves the blank spacer line, as in the first
      ' table.
      .Print()
      .Print()
      .CurrentX = 7
      .Write("2")
      ' Each later row repeats the loop with its own coefficient set, so a change to the formula
      ' or the clamp must be made in all eight loops.
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B2.EngValue / (miT + D2.EngValue) ^ E2.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B2.EngValue + D2.EngValue * miLnI _
            + E2.EngValue * miLnI ^ 2 + F2.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      .Print()
      .Print()
      .CurrentX = 7
      .Write("3")
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B3.EngValue / (miT + D3.EngValue) ^ E3.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B3.EngValue + D3.EngValue * miLnI _
            + E3.EngValue * miLnI ^ 2 + F3.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      .Print()
      .Print()
      .CurrentX = 7
      .Write("5")
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B5.EngValue / (miT + D5.EngValue) ^ E5.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B5.EngValue + D5.EngValue * miLnI _
            + E5.EngValue * miLnI ^ 2 + F5.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      .Print()
      .Print()
      .CurrentX = 7
      .Write("10")
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B10.EngValue / (miT + D10.EngValue) ^ E10.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B10.EngValue + D10.EngValue * miLnI _
            + E10.EngValue * miLnI ^ 2 + F10.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      .Print()
      .Print()
      .CurrentX = 7
      .Write("25")
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B25.EngValue / (miT + D25.EngValue) ^ E25.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B25.EngValue + D25.EngValue * miLnI _
            + E25.EngValue * miLnI ^ 2 + F25.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      .Print()
      .Print()
      .CurrentX = 7
      .Write("50")
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B50.EngValue / (miT + D50.EngValue) ^ E50.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B50.EngValue + D50.EngValue * miLnI _
            + E50.EngValue * miLnI ^ 2 + F50.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next

      .Print()
      .Print()
      .CurrentX = 7
      .Write("100")
      For I = 5 To 60 Step 5
        If I < Tc Then
          miT = Tc
        Else
          miT = I
        End If
        Select Case IDFType
          Case ExpressEnums.EnumIDFType.ExpressApp_FHA
            C = B100.EngValue / (miT + D100.EngValue) ^ E100.EngValue
          Case Else
            miLnI = Math.Log(miT) / Math.Log(2.718282)
            C = B100.EngValue + D100.EngValue * miLnI _
            + E100.EngValue * miLnI ^ 2 + F100.EngValue * miLnI ^ 3
        End Select
        .CurrentX = I + 6.5
        .Write(VB6.Format(C, "0.00"))
      Next


      .Print()

      ' Small-type footnote two lines under the intensity table.
      .FontSize = 6
      .Print()
      .Print()
      .CurrentX = 5
      Select Case IDFType
        Case ExpressEnums.EnumIDFType.ExpressApp_FHA
          ' Format "0" rounds Tc to whole minutes in the footnote, although the clamp uses its
          ' full value. The polynomial footnote also states that X is ln Tc.
          .Write(My.Resources.idfcoeff_Tc___time_in_minutes__Min_Tc___ & VB6.Format(Tc, "0"))
        Case Else
          .Write(My.Resources.idfcoeff_X___Ln_Tc___Tc___time_in_minutes__Min_Tc___ & VB6.Format(Tc, "0"))
      End Select

    End With 'Main Printer

  End Sub
#End Region


End Class
