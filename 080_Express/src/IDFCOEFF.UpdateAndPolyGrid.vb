' Edits the coefficient tables of an intensity-duration-frequency form, either as a polynomial
' table or as a per-return-period coefficient table, using one shared DataTable, TableArray, as
' the grid source. PolyGrid clears TableArray, refills it from the form's B/D/E/F controls and
' binds it to TDBGrid1. UPDATEBUT_Click reads edited values back into those controls for whichever
' tab is selected. On tab 0 it also recomputes the MIN5/MIN15/MIN30/MIN60 intensities for all
' eight rows and then redraws through TABLEGRID. Both paths rely on row i of TableArray lining up
' with the controls suffixed 1, 2, 3, 5, 10, 25, 50 and 100.
#Region "Imports"
Option Strict Off
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math

#End Region

Partial Friend Class IDFCOEFF
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits the active tab's grid and pushes its values into the form's coefficient controls;
    ''' which path runs depends only on TabCoeff.SelectedIndex, and any other index does nothing.
    ''' </summary>
    Private Sub UPDATEBUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UPDATEBUT.Click

        ' Per-row working copies for the tab 0 formula; going by how they are used below, Coeff is
        ' the numerator, Expon is added to the duration and TimeC is the power, whatever the names
        ' suggest.
        Dim TimeC, Coeff, Expon As Single 'idf circle formula
        Dim i, j As Short


      ' Also sets IDFType, so the chosen tab decides the curve type recorded for the form.
      Select Case TabCoeff.SelectedIndex
            Case 1
                IDFType = ExpressEnums.EnumIDFType.idfcoeff_Poly
              
                ' Update commits the cell being edited into the bound data before UpdatePoly reads
                ' it; without it the last typed value would be lost.
                TDBGrid1.Update()
                Call UpdatePoly()
            Case 0

                ' Tab 0 records the FHA curve type and then rebuilds everything from TableArray
                ' rows 0 to 7.
                IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA

                ' Flushes TDBGrid2's pending edit first so the loop below sees the last typed
                ' cell.
                TDBGrid2.Update()
                ' Outer index i is the row (1 to 8, read from TableArray row i - 1) and j is the
                ' column (1 to 3); column 0 holds the row label and is never read back.
                For i = 1 To 8
                    For j = 1 To 3
                        Select Case i
                            Case 1
                                Select Case j
                                    Case 1
                                        ' Column 1 goes straight into the B control's Value, while
                                        ' columns 2 and 3 go through SpecificSubsForPoly into the
                                        ' D and E controls. For example, i = 4 writes into B5, D5
                                        ' and E5, because the fourth row belongs to the 5 suffix.
                                        B1.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        ' D and E are written via SetIntensityValueByPoly rather
                                        ' than assigned directly, so any handling it applies is
                                        ' the same as in PolyGrid's reads through
                                        ' GetIntensityValueByPoly.
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D1, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E1, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 2
                                Select Case j
                                    Case 1
                                        B2.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D2, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E2, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 3
                                Select Case j
                                    Case 1
                                        B3.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D3, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E3, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 4
                                Select Case j
                                    Case 1
                                        B5.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D5, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E5, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 5
                                Select Case j
                                    Case 1
                                        B10.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D10, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E10, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 6
                                Select Case j
                                    Case 1
                                        B25.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D25, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E25, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 7
                                Select Case j
                                    Case 1
                                        B50.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D50, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E50, HHVal(TableArray.Rows(i - 1).Item(j)))
                                End Select
                            Case 8
                                Select Case j
                                    Case 1
                                        B100.Value = HHVal(TableArray.Rows(i - 1).Item(j))
                                    Case 2
                                        SpecificSubsForPoly.SetIntensityValueByPoly(D100, HHVal(TableArray.Rows(i - 1).Item(j)))
                                    Case 3
                                        SpecificSubsForPoly.SetIntensityValueByPoly(E100, HHVal(TableArray.Rows(i - 1).Item(j)))

                                End Select
                        End Select
                    Next

                    ' After the row's three cells are stored, they are read back from the same
                    ' controls through EngValue rather than from the grid cells, so the formula
                    ' uses whatever EngValue yields for the values just set.
                    Select Case i
                        Case 1
                            Coeff = B1.EngValue
                            Expon = D1.EngValue
                            TimeC = E1.EngValue
                        Case 2
                            Coeff = B2.EngValue
                            Expon = D2.EngValue
                            TimeC = E2.EngValue
                        Case 3
                            Coeff = B3.EngValue
                            Expon = D3.EngValue
                            TimeC = E3.EngValue
                        Case 4
                            Coeff = B5.EngValue
                            Expon = D5.EngValue
                            TimeC = E5.EngValue
                        Case 5
                            Coeff = B10.EngValue
                            Expon = D10.EngValue
                            TimeC = E10.EngValue
                        Case 6
                            Coeff = B25.EngValue
                            Expon = D25.EngValue
                            TimeC = E25.EngValue
                        Case 7
                            Coeff = B50.EngValue
                            Expon = D50.EngValue
                            TimeC = E50.EngValue
                        Case 8
                            Coeff = B100.EngValue
                            Expon = D100.EngValue
                            TimeC = E100.EngValue
                    End Select

                ' Intensity for duration t is Coeff / (t + Expon) ^ TimeC, evaluated for t = 5,
                ' 15, 30 and 60 into slot i of each MIN array. For example, Coeff 100, Expon 10
                ' and TimeC 0.8 give 100 / 15^0.8, about 100 / 8.73, or 11.46. The ^ works in
                ' Double and the result is narrowed back under Option Strict Off. A zero base
                ' gives infinity rather than an exception, and a negative base with a fractional
                ' power gives NaN. The MIN arrays must allow index 8, and slot 0 is not touched
                ' here.
                MIN5(i).EngValue = Coeff / ((5 + Expon) ^ TimeC)
                MIN15(i).EngValue = Coeff / ((15 + Expon) ^ TimeC)
                        MIN30(i).EngValue = Coeff / ((30 + Expon) ^ TimeC)
                        MIN60(i).EngValue = Coeff / ((60 + Expon) ^ TimeC)

                Next
                ' Runs once, after all eight rows are recomputed, so the redisplay sees a complete
                ' set of MIN values.
                Call TABLEGRID()
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds TableArray as the polynomial table, with five columns and eight rows, and shows it
    ''' in TDBGrid1 in place of TDBGrid2. Because the same DataTable backs the other tab's reads,
    ''' calling this discards whatever rows and columns TableArray held before.
    ''' </summary>
    Sub PolyGrid()

        Dim dr As DataRow
        Dim i, j As Short
        Dim mystyle As Style

        ' Rows are cleared before columns, and both are cleared because the column set differs
        ' from the other layout.
        TableArray.Clear()
        TableArray.Columns.Clear()
        ' The caption, like every header and row label here, comes from resources, so changing
        ' text means editing resources rather than this code.
        TDBGrid1.Caption = My.Resources.idfcoeff_Intensity___A___BX___CX_2___DX_3

        ' The first header is split over two lines with vbCrLf, which is why ColumnCaptionHeight
        ' is raised below. Columns added by name only default to string type, so every cell holds
        ' text.
        TableArray.Columns.Add(My.Resources.idfcoeff_Return & vbCrLf & My.Resources.idfcoeff_Period)
        TableArray.Columns.Add(My.Resources.ExpressApp_A)
        TableArray.Columns.Add(My.Resources.ExpressApp_B)
        TableArray.Columns.Add(My.Resources.ExpressApp_C)
        TableArray.Columns.Add(My.Resources.idfcoeff_D)
        '-----------------------------------------------------------

        For i = 1 To 8
            ' Each row's cells 0 to 4 are a resource label, then the B control and the D, E and F
            ' controls, each formatted to five decimals. This ties grid column 1 to B, 2 to D, 3
            ' to E and 4 to F, matching the columns UPDATEBUT_Click reads back.
            dr = TableArray.NewRow
            For j = 0 To 4
                Select Case i
                    Case 1
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_1_Yr
                            Case 1
                                ' B is read through Value, while the others go through
                                ' GetIntensityValueByPoly, matching how UPDATEBUT_Click writes
                                ' them.
                                dr.Item(j) = VB6.Format(B1.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D1), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E1), "0.00000")
                            Case 4
                                ' The F controls feed only this fifth column; the tab 0 update
                                ' path reads no more than three data columns and never writes F.
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F1), "0.00000")
                        End Select
                    Case 2
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_2_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B2.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D2), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E2), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F2), "0.00000")
                        End Select
                    Case 3
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_3_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B3.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D3), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E3), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F3), "0.00000")
                        End Select
                    Case 4
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_5_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B5.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D5), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E5), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F5), "0.00000")
                        End Select
                    Case 5
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_10_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B10.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D10), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E10), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F10), "0.00000")
                        End Select
                    Case 6
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_25_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B25.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D25), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E25), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F25), "0.00000")
                        End Select
                    Case 7
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_50_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B50.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D50), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E50), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F50), "0.00000")
                        End Select
                    Case 8
                        Select Case j
                            Case 0
                                dr.Item(j) = My.Resources.idfcoeff_100_Yr
                            Case 1
                                dr.Item(j) = VB6.Format(B100.Value, "0.00000")
                            Case 2
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(D100), "0.00000")
                            Case 3
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(E100), "0.00000")
                            Case 4
                                dr.Item(j) = VB6.Format(SpecificSubsForPoly.GetIntensityValueByPoly(F100), "0.00000")
                        End Select
                End Select
            Next
            ' Rows are added in the fixed order 1, 2, 3, 5, 10, 25, 50, 100, and both methods
            ' count on this row order.
            TableArray.Rows.Add(dr)
        Next
        TDBGrid1.RowDivider.Color = Color.DarkGray

        ' Binding with an empty data member binds to the table itself. Rebind(True) below then
        ' refreshes the display from the rebuilt table.
        TDBGrid1.SetDataBinding(TableArray, "")

        ' Only one grid is visible at a time, so the polynomial layout replaces the other grid on
        ' screen.
        TDBGrid1.Visible = True
        TDBGrid2.Visible = False

        TDBGrid1.Rebind(True)

        ' Header height of 30 leaves room for the two-line first caption.
        TDBGrid1.Splits(0).ColumnCaptionHeight = 30
        ' Locks the label column so row names can't be edited; its content is never read back
        ' anyway.
        TDBGrid1.Splits(0).DisplayColumns(0).Locked = True

        For j = 0 To 4
            TDBGrid1.Splits(0).DisplayColumns(j).HeadingStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            TDBGrid1.Splits(0).DisplayColumns(j).HeadingStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            TDBGrid1.Splits(0).DisplayColumns(j).HeadingStyle.BackColor = Color.DodgerBlue
        Next

        mystyle = New Style
        mystyle.HorizontalAlignment = AlignHorzEnum.Center
        mystyle.VerticalAlignment = AlignVertEnum.Center
        ' Applies centred alignment to every cell through a single style, after the per-column
        ' heading styles above.
        TDBGrid1.AddCellStyle(CellStyleFlag.AllCells, mystyle)

        ' Sets the current row by bookmark 1 rather than leaving it on the first row.
        TDBGrid1.Bookmark = 1

        ' Update and Cancel start disabled after a fresh build, while Clear stays usable; this
        ' method never re-enables them.
        UPDATEBUT.Visible = True
        UPDATEBUT.Enabled = False

        CANCEL.Visible = True
        CANCEL.Enabled = False

        CLEARBUT.Visible = True

    End Sub


End Class
