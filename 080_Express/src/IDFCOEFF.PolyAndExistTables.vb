' Moves intensity–duration data for eight return periods between a grid table and the form's
' coefficient controls, in both directions. UpdatePoly reads polynomial coefficients from the
' shared TableArray into the B, D, E and F controls. It then evaluates a cubic in the natural log
' of duration to fill the 5, 15, 30 and 60 minute intensity arrays before calling PolyGrid.
' EXISTGRID rebuilds TableArray from those intensity arrays and binds it to TDBGrid3, and
' UpdateExist reads edited cells back into them. The UPDATETABLE click handler fits a shift,
' exponent and coefficient to each row's intensities, stores them in the controls and redisplays
' the grid.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
#End Region

Partial Friend Class IDFCOEFF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects TableArray to hold at least 8 rows with numeric text in columns 1 to 4; column 0 is
    ''' never read. Rows 1 to 8 map to the control suffixes 1, 2, 3, 5, 10, 25, 50 and 100.
    ''' </summary>
    Public Sub UpdatePoly()
        Dim idx As Short
        Dim idx2 As Short
        For idx = 1 To 8
            For idx2 = 1 To 4
                Select Case idx
                    Case 1
                        Select Case idx2
                            ' Column 1 is written straight to the B control's Value, while columns
                            ' 2 to 4 go through SetIntensityValueByPoly for the D, E and F
                            ' controls.
                            Case 1 : B1.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D1, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E1, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F1, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 2
                        Select Case idx2
                            Case 1 : B2.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D2, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E2, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F2, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 3
                        Select Case idx2
                            Case 1 : B3.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D3, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E3, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F3, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 4
                        Select Case idx2
                            Case 1 : B5.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D5, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E5, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F5, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 5
                        Select Case idx2
                            Case 1 : B10.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D10, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E10, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F10, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 6
                        Select Case idx2
                            Case 1 : B25.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D25, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E25, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F25, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 7
                        Select Case idx2
                            Case 1 : B50.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D50, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E50, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F50, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                    Case 8
                        Select Case idx2
                            Case 1 : B100.Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                            Case 2 : Call SetIntensityValueByPoly(D100, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 3 : Call SetIntensityValueByPoly(E100, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                            Case 4 : Call SetIntensityValueByPoly(F100, HHVal(TableArray.Rows(idx - 1).Item(idx2)))
                        End Select
                End Select
            Next
        Next idx

        ' The second pass reads EngValue back from the controls just set, so the cubic uses
        ' whatever those setters stored rather than the raw cell text.
        Dim yr, IntA, IntB, IntC, IntD, x As Single
        For idx = 1 To 8
            Select Case idx
                Case 1 : yr = B1.EngValue : IntA = D1.EngValue : IntB = E1.EngValue : IntC = F1.EngValue
                Case 2 : yr = B2.EngValue : IntA = D2.EngValue : IntB = E2.EngValue : IntC = F2.EngValue
                Case 3 : yr = B3.EngValue : IntA = D3.EngValue : IntB = E3.EngValue : IntC = F3.EngValue
                Case 4 : yr = B5.EngValue : IntA = D5.EngValue : IntB = E5.EngValue : IntC = F5.EngValue
                Case 5 : yr = B10.EngValue : IntA = D10.EngValue : IntB = E10.EngValue : IntC = F10.EngValue
                Case 6 : yr = B25.EngValue : IntA = D25.EngValue : IntB = E25.EngValue : IntC = F25.EngValue
                Case 7 : yr = B50.EngValue : IntA = D50.EngValue : IntB = E50.EngValue : IntC = F50.EngValue
                Case 8 : yr = B100.EngValue : IntA = D100.EngValue : IntB = E100.EngValue : IntC = F100.EngValue
            End Select
            ' Log is the natural logarithm, and Log(2.718282) is within rounding of 1, so x is
            ' about ln 5 = 1.609, with x^2 = 2.590 and x^3 = 4.168. For example, yr = 2 and IntA =
            ' -0.3 with the other terms zero gives a 5 minute value of 2 - 0.483 = 1.517.
            x = Log(5) / Log(2.718282)
            ' MIN5, MIN15, MIN30 and MIN60 are indexed 1 to 8, in the same order as the table
            ' rows.
            MIN5(idx).EngValue = yr + (IntA * x) + (IntB * x ^ 2&) + (IntC * x ^ 3&)
            x = Log(15) / Log(2.718282)
            MIN15(idx).EngValue = yr + (IntA * x) + (IntB * x ^ 2&) + (IntC * x ^ 3&)
            x = Log(30) / Log(2.718282)
            MIN30(idx).EngValue = yr + (IntA * x) + (IntB * x ^ 2&) + (IntC * x ^ 3&)
            ' For 60 minutes x is about 4.094, so the cubic term weighs about 68.6 times IntC.
            x = Log(60) / Log(2.718282)
            MIN60(idx).EngValue = yr + (IntA * x) + (IntB * x ^ 2&) + (IntC * x ^ 3&)
        Next idx
        ' PolyGrid runs only after all four arrays are filled for every row.
        Call PolyGrid()
    End Sub

    Public Sub EXISTGRID()
        ''Create a new datarow
        TableArray.Clear()
        ' Clearing the columns as well as the rows lets this run repeatedly, because
        ' DataColumnCollection.Add rejects a second column with the same name.
        TableArray.Columns.Clear()

        Dim DataRow As DataRow
        Dim idx As Short, j As Short

        ' Only the grid caption changes with the unit system; the column set and row layout are
        ' the same either way.
        If UnitConvertersManager.IsSI = True Then
            TDBGrid3.Caption = My.Resources.idfcoeff_Intermediate_Intensity_Values__Cm_hr_
        Else
            TDBGrid3.Caption = My.Resources.idfcoeff_Intermediate_Intensity_Values__In_hr_
        End If

        TableArray.Columns.Add(My.Resources.idfcoeff_Return + ControlChars.NewLine + My.Resources.idfcoeff_Period)
        TableArray.Columns.Add(My.Resources.idfcoeff_5_Minute)
        TableArray.Columns.Add(My.Resources.idfcoeff_15_Minute)
        TableArray.Columns.Add(My.Resources.idfcoeff_30_Minute)
        TableArray.Columns.Add(My.Resources.idfcoeff_60_Minute)
        For idx = 1 To 8
            DataRow = TableArray.NewRow
            For j = 0 To 4
                Select Case j
                    Case 0
                        Select Case idx
                            Case 1 : DataRow.Item(j) = My.Resources.idfcoeff_1_Yr
                            Case 2 : DataRow.Item(j) = My.Resources.idfcoeff_2_Yr
                            Case 3 : DataRow.Item(j) = My.Resources.idfcoeff_3_Yr
                            Case 4 : DataRow.Item(j) = My.Resources.idfcoeff_5_Yr
                            Case 5 : DataRow.Item(j) = My.Resources.idfcoeff_10_Yr
                            Case 6 : DataRow.Item(j) = My.Resources.idfcoeff_25_Yr
                            Case 7 : DataRow.Item(j) = My.Resources.idfcoeff_50_Yr
                            Case 8 : DataRow.Item(j) = My.Resources.idfcoeff_100_Yr
                        End Select
                    Case 1
                        ' Cells hold the text of Value rounded to two decimals, not EngValue, and
                        ' UpdateExist later parses that text back with HHVal.
                        DataRow.Item(j) = VB6.Format(MIN5(idx).Value, "0.00")
                    Case 2
                        DataRow.Item(j) = VB6.Format(MIN15(idx).Value, "0.00")
                    Case 3
                        DataRow.Item(j) = VB6.Format(MIN30(idx).Value, "0.00")
                    Case 4
                        DataRow.Item(j) = VB6.Format(MIN60(idx).Value, "0.00")
                End Select
            Next j
            TableArray.Rows.Add(DataRow)
        Next idx

        ''Set it as the data source for grid
        TDBGrid3.RowDivider.Color = Color.DarkGray
        TDBGrid3.SetDataBinding(TableArray, "")
        TDBGrid3.Visible = True
        TDBGrid3.Rebind(True)
        TDBGrid3.Splits(0).ColumnCaptionHeight = 30
        ' Locking column 0 keeps the return period labels fixed, so only the four intensity
        ' columns can be edited.
        TDBGrid3.Splits(0).DisplayColumns(0).Locked = True
        For j = 0 To 4
            TDBGrid3.Splits(0).DisplayColumns(j).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            TDBGrid3.Splits(0).DisplayColumns(j).HeadingStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            TDBGrid3.Splits(0).DisplayColumns(j).HeadingStyle.BackColor = Color.DodgerBlue
        Next j

        Dim TH As c1.Win.C1TrueDBGrid.Style
        TH = New c1.Win.C1TrueDBGrid.Style
        TH.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center

        TH.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
        TDBGrid3.AddCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.AllCells, TH)
        TDBGrid3.Bookmark = 1
        ' Both buttons are left disabled each time the grid is rebuilt from the stored values.
        UPDATETABLE.Enabled = False
        CANCELTABLE.Enabled = False
    End Sub

    ''' <summary>
    ''' Reads the grid's four intensity columns back into the duration arrays.
    ''' </summary>
    Public Sub UpdateExist()
        Dim idx As Short
        Dim idx2 As Short
        ' Committing the grid first makes the cell still being edited reach TableArray before it
        ' is read.
        TDBGrid3.Update()
        For idx = 1 To 8
            For idx2 = 1 To 4
                Select Case idx2
                    ' Columns 1 to 4 map to 5, 15, 30 and 60 minutes, and Value is written,
                    ' matching what EXISTGRID displays.
                    Case 1 : MIN5(idx).Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                    Case 2 : MIN15(idx).Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                    Case 3 : MIN30(idx).Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                    Case 4 : MIN60(idx).Value = HHVal(TableArray.Rows(idx - 1).Item(idx2))
                End Select
            Next
        Next idx
    End Sub

    Private Sub UPDATETABLE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UPDATETABLE.Click
        ' In polynomial mode the button does nothing, and Edited is left as it was.
        If IDFType = ExpressEnums.EnumIDFType.idfcoeff_Poly Then Exit Sub
        ' Edited is cleared whether or not the table was read back.
        If Edited Then Call UpdateExist()

        Edited = False
        Dim OK As Boolean
        Dim idx As Short
        Dim yr5, yr15, yr30, yr60, A, xers, y, C, D, Y1, Y2, B As Single
        Dim M As Object
        For idx = 1 To 8
            ' Every intensity of every row must lie in 0 to 60 inclusive; a single value such as
            ' 61 or -0.1 stops the whole fit before any control changes.
            If MIN5(idx).EngValue < 0! Or MIN5(idx).EngValue > 60! Or _
                    MIN15(idx).EngValue < 0! Or MIN15(idx).EngValue > 60! Or _
                    MIN30(idx).EngValue < 0! Or MIN30(idx).EngValue > 60! Or _
                    MIN60(idx).EngValue < 0! Or MIN60(idx).EngValue > 60! Then
                Msg = My.Resources.idfcoeff_Intensity_value_s__are_out_of_realistic_range_
                MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                TDBGrid3.EditActive = True : TDBGrid3.EditActive = False
                Exit Sub
            End If
        Next
        Cursor = Cursors.WaitCursor
        For idx = 1 To 8
            ' The 5, 30 and 60 minute values must be positive here, since the fit takes their logs.
            If MIN5(idx).EngValue > 0 And MIN30(idx).EngValue > 0 And MIN60(idx).EngValue > 0 Then
                ' Searches for the smallest shift, in steps of 0.1, at which log intensity falls
                ' no less steeply from 5 to 30 minutes than from 30 to 60 minutes.
                xers = 0.1
                Do
                    ' About ten thousand steps reach this bound. Rows already processed keep their
                    ' new coefficients, but the grid is not rebuilt.
                    If xers > 1000 Then
                        Msg = My.Resources.ExpressApp_No_Solution__Values_may_be_non_uniform_or_unrealistic__Values_should_increase_with_return_period_
                        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Data_Error)
                        Cursor = Cursors.Default
                        TDBGrid3.EditActive = True : TDBGrid3.EditActive = False
                        Exit Sub
                    End If
                    Y1 = Log(5 + xers)
                    M = Log(MIN5(idx).EngValue)
                    Y2 = Log(30 + xers)
                    C = Log(MIN30(idx).EngValue)
                    B = Log(60 + xers)
                    D = Log(MIN60(idx).EngValue)
                    ' A is the slope of ln intensity against ln(duration + shift) between 5 and 30
                    ' minutes, and yr60 and yr30 are the same slope between 30 and 60. With 6, 3
                    ' and 2 at a shift of 0.1, A is 0.693 / 1.776 = 0.390 and yr60 is 0.406 /
                    ' 0.691 = 0.587, so the shift grows to 0.2.
                    A = (M - C) / (Y2 - Y1)
                    yr60 = (C - D) / (B - Y2)
                    yr30 = (C - D) / (B - Y2)
                    If A >= yr60 Then Exit Do
                    xers += 0.1!
                Loop While xers <= 1001
                ' Since D is ln of the 60 minute intensity, exp(y) divided by (60 + shift) raised
                ' to yr30 gives that intensity back, so yr15 is the coefficient of the fitted
                ' curve.
                y = yr30 * B + D
                yr15 = Exp(y)
            Else
                ' Rows lacking a positive 5, 30 or 60 minute value get zero for shift, exponent
                ' and coefficient.
                xers = 0
                yr30 = 0
                y = 0
                yr15 = 0
            End If
            ' The D control takes the shift, E the exponent and B the coefficient, using the same
            ' row-to-suffix mapping as UpdatePoly.
            Select Case idx
                Case 1 : D1.EngValue = xers : E1.EngValue = yr30 : B1.EngValue = yr15
                Case 2 : D2.EngValue = xers : E2.EngValue = yr30 : B2.EngValue = yr15
                Case 3 : D3.EngValue = xers : E3.EngValue = yr30 : B3.EngValue = yr15
                Case 4 : D5.EngValue = xers : E5.EngValue = yr30 : B5.EngValue = yr15
                Case 5 : D10.EngValue = xers : E10.EngValue = yr30 : B10.EngValue = yr15
                Case 6 : D25.EngValue = xers : E25.EngValue = yr30 : B25.EngValue = yr15
                Case 7 : D50.EngValue = xers : E50.EngValue = yr30 : B50.EngValue = yr15
                Case 8 : D100.EngValue = xers : E100.EngValue = yr30 : B100.EngValue = yr15
            End Select
        Next idx
        Cursor = Cursors.Default
        ' The intensity arrays are not changed here, so the rebuilt grid shows the values that
        ' were fitted, and both buttons end up disabled again.
        Call EXISTGRID()
    End Sub

End Class
