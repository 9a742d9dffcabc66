' Fills the GridCR grid with a report for the current scenario Sc, in one of two layouts chosen by
' PCBut. When PCBut is checked, the grid gets one row per stage with the required orifice
' diameter, area, velocity and drawdown time. Otherwise it gets one row per time step with the
' runoff hydrograph, the outflow hydrograph and the required storage. Values come from
' module-level arrays and are multiplied by unit-converter factors before formatting. Every path
' ends at Exit_Print, which selects cell (1,1), runs the grid's click handler, resets the progress
' bar and cursor, and turns redraw back on.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports C1.Win.C1FlexGrid

Imports SharedCode

#Region "Hydrograph Report"
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Redraw is switched off before the many single-cell writes, and Exit_Print switches it back
    ''' on, so each early GoTo still restores painting.
    ''' </summary>
    Public Sub HydReport()
        Dim i As Short
        Cursor = Cursors.WaitCursor
        GridCR.Redraw = 0
        GridCR.Clear()

        'Set column widths
        For i = 0 To GridCR.Cols - 1
            GridCR.ColAlignment(i) = 4
            GridCR.FixedAlignment(i) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter
            ' Width is Pic1's width in twips divided by Cols + 0.5, then scaled by 0.06; if
            ' PixelsToTwipsX returns 11000 and Cols is 5, that gives 11000 / 5.5 = 2000, times
            ' 0.06 = 120.
            GridCR.ColWidth(i) = ((VB6.PixelsToTwipsX(Pic1.Width) / (GridCR.Cols + 0.5)) * 0.06F)
        Next
        ' The grid takes 80% of the vertical space between the bottom of Pic1 and the bottom of
        ' this control.
        GridCR.Height = ((Me.Bottom - Pic1.Bottom) * 0.8)


        If PCBut.Checked = True Then
            'Set Grid dimensions for detention pond
            GridCR.Cols = 5
            ' Widths are set again because Cols has just changed to 5, and the loop above used the
            ' old column count.
            For i = 0 To GridCR.Cols - 1
                GridCR.ColWidth(i) = ((VB6.PixelsToTwipsX(Pic1.Width) / (GridCR.Cols + 0.5)) * 0.06F)
            Next
            GridCR.FixedCols = 0
            GridCR.Rows = 12
            ' The two fixed rows hold the captions and the unit labels, so stage data starts at
            ' row 2 and 12 rows leave room for ten stages.
            GridCR.FixedRows = 2

            GridCR.Row = 0
            GridCR.MergeCells = 1
            GridCR.MergeRow(0) = True
            GridCR.MergeCol(0) = False
            GridCR.RowHeight(0) = (GridRowHt * HMDFfactor)
            'Row 0
            GridCR.Row = 0
            GridCR.Col = 0
            GridCR.Text = My.Resources.MainMenu_Pond_Depth
            GridCR.Col = 1
            GridCR.Text = My.Resources.MainMenu_Orifice_Diameter
            GridCR.Col = 2
            GridCR.Text = My.Resources.MainMenu_Orifice_Area
            GridCR.Col = 3
            GridCR.Text = My.Resources.MainMenu_Orifice_Velocity
            GridCR.Col = 4
            GridCR.Text = My.Resources.MainMenu_Drawdown_Time

            GridCR.Row = 1
            GridCR.RowHeight(1) = (GridRowHt * HMDFfactor)
            GridCR.Col = 0
            GridCR.Text = UnitFeet
            GridCR.Col = 1
            GridCR.Text = UnitIn
            GridCR.Col = 2
            GridCR.Text = UnitArea
            GridCR.Col = 3
            GridCR.Text = UnitVel
            GridCR.Col = 4
            GridCR.Text = UnitTime

            ' With no current calculation or a non-positive target discharge, only the two header
            ' rows are shown.
            If HydCurrentCalc(Sc) = False Or QTarget(Sc).EngValue <= 0 Then
                GoTo Exit_Print
            End If

            ' increm is the depth step between stages, so stage 4 is listed as 1.20 in SI units
            ' and 4.00 otherwise.
            If UnitConvertersManager.IsSI Then
                increm = 0.3
            Else
                increm = 1
            End If

            For i = 1 To StageMax
                ' The stage index is offset by one so that stage 1 lands on row 2, just below the
                ' headers.
                GridCR.Row = i + 1
                GridCR.RowHeight(i + 1) = (GridRowHt * HMDFfactor)
                GridCR.Col = 0
                GridCR.Text = VB6.Format(i * increm, "0.00")
                GridCR.Col = 1
                ' Columns 1 to 3 all test ReqDia, so a stage without a required diameter shows n/a
                ' for its area and velocity as well.
                If ReqDia(i) > 0 Then
                    GridCR.Text = VB6.Format((ReqDia(i) * LengthIn2MM.Factor), "0.0")
                Else
                    GridCR.Text = My.Resources.MainMenu_n_a
                End If
                GridCR.Col = 2
                If ReqDia(i) > 0 Then
                    GridCR.Text = VB6.Format((OrifArea(i) * AreaSqft2Sqm.Factor), "0.00")
                Else
                    GridCR.Text = My.Resources.MainMenu_n_a
                End If
                GridCR.Col = 3
                If ReqDia(i) > 0 Then
                    GridCR.Text = VB6.Format((ReqVel(i) * VelFts2Ms.Factor), UnitFormat)
                Else
                    GridCR.Text = My.Resources.MainMenu_n_a
                End If
                GridCR.Col = 4
                If ReqTime(i) > 0 Then
                    ' When the time unit label is hours, the stored value is divided by 60; for
                    ' example, 150 shows as 2.50.
                    If UnitTime = My.Resources.ExpressApp__hrs_ Then
                        GridCR.Text = VB6.Format(ReqTime(i) / 60, "0.00")
                    Else
                        GridCR.Text = VB6.Format(ReqTime(i), "0.0")
                    End If
                Else
                    GridCR.Text = My.Resources.MainMenu_n_a
                End If
            Next 
        Else 'Setup grid for runoff hydrograph and detention pond
            GridCR.Cols = 6
            GridCR.FixedCols = 0
            ' The layout needs three header rows plus points 0 to HydNPoints, hence HydNPoints + 4
            ' rows; for example, 48 points give 52 rows, with data in rows 3 to 51. Below 5
            ' points, a minimum of 10 rows is kept.
            If HydNPoints < 5 Then
                GridCR.Rows = 10
            Else
                GridCR.Rows = HydNPoints + 4
            End If
            GridCR.FixedRows = 3

            'Set GridCR values
            GridCR.Row = 0
            ' Widths are recomputed for six columns, using the same formula as above.
            For i = 0 To GridCR.Cols - 1
                GridCR.ColAlignment(i) = 4
                GridCR.ColWidth(i) = ((VB6.PixelsToTwipsX(Pic1.Width) / (GridCR.Cols + 0.5)) * 0.06F)
            Next 

            ' With row 0 merging, the repeated captions below join into a single Runoff Hydrograph
            ' span over columns 0 to 2 and an Outflow Hydrograph span over columns 3 and 4.
            GridCR.MergeCells = 1
            GridCR.MergeRow(0) = True
            GridCR.MergeCol(0) = False
            GridCR.RowHeight(0) = (GridRowHt * HMDFfactor)
            'Row 0
            GridCR.Row = 0
            GridCR.Col = 0
            GridCR.Text = My.Resources.MainMenu_Runoff_Hydrograph
            GridCR.Col = 1
            GridCR.Text = My.Resources.MainMenu_Runoff_Hydrograph
            GridCR.Col = 2
            GridCR.Text = My.Resources.MainMenu_Runoff_Hydrograph
            GridCR.Col = 3
            GridCR.Text = My.Resources.MainMenu_Outflow_Hydrograph
            GridCR.Col = 4
            GridCR.Text = My.Resources.MainMenu_Outflow_Hydrograph
            GridCR.Col = 5
            GridCR.Text = My.Resources.MainMenu_Detention

            'Row 1
            GridCR.Row = 1
            GridCR.RowHeight(1) = (GridRowHt * HMDFfactor)
            GridCR.Col = 0
            GridCR.Text = My.Resources.MainMenu_Time
            GridCR.Col = 1
            GridCR.Text = My.Resources.MainMenu_Q
            GridCR.Col = 2
            GridCR.Text = My.Resources.MainMenu_Volume
            GridCR.Col = 3
            GridCR.Text = My.Resources.MainMenu_Q
            GridCR.Col = 4
            GridCR.Text = My.Resources.MainMenu_Volume
            GridCR.Col = 5
            GridCR.Text = My.Resources.MainMenu_Required_Storage

            'Row 2
            GridCR.Row = 2
            GridCR.RowHeight(2) = (GridRowHt * HMDFfactor)
            GridCR.Col = 0
            ' This is the same test as the time values below, so the unit label matches the
            ' numbers: hours only for SCS hydrographs with STDUR of at least 6.
            If STDUR(Sc) >= 6 And HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                GridCR.Text = My.Resources.ExpressApp__hrs_
            Else
                GridCR.Text = My.Resources.ExpressApp__min_
            End If
            GridCR.Col = 1
            GridCR.Text = UnitQ
            GridCR.Col = 2
            GridCR.Text = UnitVol
            GridCR.Col = 3
            GridCR.Text = UnitQ
            GridCR.Col = 4
            GridCR.Text = UnitVol
            GridCR.Col = 5
            GridCR.Text = UnitVol

            'Fill Grid
            GridCR.Row = 2
            ' With no points or no current calculation, the three header rows are left without
            ' data.
            If HydNPoints = 0 Or HydCurrentCalc(Sc) = False Then
                GoTo Exit_Print
            End If

            For i = 0 To HydNPoints
                ProgressBar.Value = i
                ' Point i goes to row i + 3, below the three header rows.
                GridCR.Row = i + 3
                GridCR.RowHeight(i + 3) = (GridRowHt * HMDFfactor)
                'Col 0 - Time
                GridCR.Col = 0
                ' Columns 0 to 2 are bolded on the step whose inflow exactly equals the peak QPK,
                ' which marks the peak row.
                If Hyd(i) = QPK(Sc).EngValue Then
                    GridCR.CellFontBold = True
                Else
                    GridCR.CellFontBold = False
                End If
                If STDUR(Sc) >= 6 And HydType(Sc) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                    ' The time is i * DUR rounded to a Short, then shown in hours; for example, i
                    ' = 7 and DUR = 15 give 105, shown as 1.75.
                    GridCR.Text = VB6.Format((CShort(i * DUR(Sc)) / 60.0), "0.00")
                Else
                    GridCR.Text = VB6.Format(CShort(i * DUR(Sc)), "0")
                End If
                'Col 1 - Unit Discharge
                GridCR.Col = 1
                If Hyd(i) = QPK(Sc).EngValue Then
                    GridCR.CellFontBold = True
                Else
                    GridCR.CellFontBold = False
                End If
                ' The threshold is tested on the unconverted value: flows under 10 get three
                ' decimals, and larger ones use UnitFormat.
                If Hyd(i) < 10 Then
                    GridCR.Text = VB6.Format((Hyd(i) * FlowCfs2Cms.Factor), "0.000")
                Else
                    GridCR.Text = VB6.Format((Hyd(i) * FlowCfs2Cms.Factor), UnitFormat)
                End If

                'Col 2 - Unit Volume
                GridCR.Col = 2
                If Hyd(i) = QPK(Sc).EngValue Then
                    GridCR.CellFontBold = True
                Else
                    GridCR.CellFontBold = False
                End If
                ' Volumes under 1000, before conversion, show two decimals; larger ones drop the
                ' decimals and gain thousands separators.
                If VOLIn(i) < 1000 Then
                    GridCR.Text = VB6.Format((VOLIn(i) * VolCuft2Cum.Factor), "0.00")
                Else
                    GridCR.Text = VB6.Format((VOLIn(i) * VolCuft2Cum.Factor), "#,###")
                End If

                'Col 3 - Detained Discharge
                GridCR.Col = 3
                ' Column 3 bolds any outflow within 0.001 of a positive QTarget, while columns 4
                ' and 5 below require exact equality, so those two cells can stay plain on a step
                ' where column 3 is bold.
                If Math.Abs(HOut(i) - QTarget(Sc).EngValue) <= 0.001 And QTarget(Sc).EngValue > 0 Then
                    GridCR.CellFontBold = True
                Else
                    GridCR.CellFontBold = False
                End If
                If HOut(i) < 10 Then
                    GridCR.Text = VB6.Format((HOut(i) * FlowCfs2Cms.Factor), "0.000")
                Else
                    GridCR.Text = VB6.Format((HOut(i) * FlowCfs2Cms.Factor), UnitFormat)
                End If

                'Col 4 - Detained Volume
                GridCR.Col = 4
                If HOut(i) = QTarget(Sc).EngValue And QTarget(Sc).EngValue > 0 Then
                    GridCR.CellFontBold = True
                Else
                    GridCR.CellFontBold = False
                End If

                If VOLOut(i) < 1000 Then
                    GridCR.Text = VB6.Format((VOLOut(i) * VolCuft2Cum.Factor), "0.00")
                Else
                    GridCR.Text = VB6.Format((VOLOut(i) * VolCuft2Cum.Factor), "#,###")
                End If

                'Col 5 - Detained Storage
                GridCR.Col = 5
                If HOut(i) = QTarget(Sc).EngValue And QTarget(Sc).EngValue > 0 Then
                    GridCR.CellFontBold = True
                Else
                    GridCR.CellFontBold = False
                End If
                ' Required storage uses the same below-1000 formatting split as the inflow and
                ' outflow volumes.
                If ReqStor(i) < 1000 Then
                    GridCR.Text = VB6.Format((ReqStor(i) * VolCuft2Cum.Factor), "0.00")
                Else
                    GridCR.Text = VB6.Format((ReqStor(i) * VolCuft2Cum.Factor), "#,###")
                End If

            Next 
        End If 'Draw for depth or discharge option
' Shared cleanup for both layouts and for the early exits.
Exit_Print:
        GridCR.Col = 1
        GridCR.Row = 1
        ' Cell (1,1) is selected and the grid's click handler is run directly, as though that cell
        ' had been clicked.
        GridCR_ClickEvent(GridCR, New EventArgs())
        ' The progress bar is returned to its minimum, since the hydrograph loop leaves it at the
        ' last point index.
        ProgressBar.Value = ProgressBar.Minimum
        Cursor = Cursors.Default
        ' Redraw is turned back on last, so the finished grid paints once.
        GridCR.Redraw = 1
    End Sub
End Class
#End Region
