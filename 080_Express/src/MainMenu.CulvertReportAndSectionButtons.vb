' Builds the culvert report grid GridCR and sets the section option buttons for the current
' section Sc. CulvReport lays out three fixed header rows: quantity groups, Dn/Up sub-labels and
' units. It then writes one data row for each point whose flow is positive, reading the per-point
' arrays such as Q, QT, VelD and HGE, and the section values INVU and PRISE at index Sc. Last, it
' selects the first data cell and calls GridCR_ClickEvent directly. SetSectionBut reads ChType,
' InlType, HydType and WeirType at the same index Sc, so Sc must be set before either routine
' runs.
Option Strict Off
Option Explicit On
Imports System.Math
Imports C1.Win.C1FlexGrid.Classic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class MainMenu
	Inherits System.Windows.Forms.UserControl
	

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Purpose: define and build CR grid                               ''
    ''                                                                  ''
    '' Outputs:                                                         ''
    ''   None                                                           ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Sub CulvReport()

        'Build grid
        With GridCR
            ' Drawing stays off while cells are filled and is turned back on at the end of the
            ' routine.
            .Redraw = RedrawSettings.flexRDNone
            .Clear()
            .Cols = 11
            .FixedCols = 0
            ' There are never fewer than 10 rows: 3 header rows plus 7 data rows. For example,
            ' NPoints = 4 gives 10 rows and NPoints = 12 gives 15.
            If NPoints < 5 Then
                .Rows = 10
            Else
                .Rows = NPoints + 3
            End If
            .FixedRows = 3
            ' The grid takes 80% of the height between this control's bottom edge and Pic1's
            ' bottom edge.
            .Height = (Bottom - Pic1.Bottom) * 0.8
            .Row = 0
            Dim i As Short
            ' Each column width is Pic1's width in twips divided by 11.5 (Cols + 0.5), then scaled
            ' by 0.06.
            For i = 0 To .Cols - 1
                .set_ColAlignment(i, AlignmentSettings.flexAlignCenterCenter)
                .set_FixedAlignment(i, AlignmentSettings.flexAlignCenterCenter)
                'Width
                .set_ColWidth(i, VB6.PixelsToTwipsX(Pic1.Width) / (.Cols + 0.5) * 0.06F)
            Next i

            ' Free merging on row 0 and column 0 lets adjacent equal header texts, such as the
            ' three flow labels, join into one cell.
            .MergeCells = MergeSettings.flexMergeFree
            .set_MergeRow(0, True)
            .set_MergeCol(0, True)
            .set_RowHeight(0, GridRowHt * HMDFfactor)
            ' Column groups are 0 to 2 for flow, 3 to 4 for velocity, 5 to 6 for depth and 7 to 10
            ' for HGL.
            .Col = 0 : .Text = My.Resources.Resources.MainMenu_Q
            .Col = 1 : .Text = My.Resources.Resources.MainMenu_Q
            .Col = 2 : .Text = My.Resources.Resources.MainMenu_Q
            .Col = 3 : .Text = My.Resources.Resources.MainMenu_Veloc
            .Col = 4 : .Text = My.Resources.Resources.MainMenu_Veloc
            .Col = 5 : .Text = My.Resources.Resources.MainMenu_Depth
            .Col = 6 : .Text = My.Resources.Resources.MainMenu_Depth
            .Col = 7 : .Text = My.Resources.Resources.MainMenu_HGL
            .Col = 8 : .Text = My.Resources.Resources.MainMenu_HGL
            .Col = 9 : .Text = My.Resources.Resources.MainMenu_HGL
            .Col = 10 : .Text = My.Resources.Resources.MainMenu_HGL

            .Row = 1
            .set_RowHeight(1, GridRowHt * HMDFfactor)
            .Col = 0 : .Text = My.Resources.Resources.MainMenu_Total
            .Col = 1 : .Text = My.Resources.Resources.MainMenu_Pipe
            .Col = 2 : .Text = My.Resources.Resources.MainMenu_Over
            .Col = 3 : .Text = My.Resources.Resources.MainMenu_Dn
            .Col = 4 : .Text = My.Resources.Resources.MainMenu_Up
            .Col = 5 : .Text = My.Resources.Resources.MainMenu_Dn
            .Col = 6 : .Text = My.Resources.Resources.MainMenu_Up
            .Col = 7 : .Text = My.Resources.Resources.MainMenu_Dn
            .Col = 8 : .Text = My.Resources.Resources.MainMenu_Up
            .Col = 9 : .Text = My.Resources.Resources.MainMenu_Hw
            .Col = 10 : .Text = My.Resources.Resources.MainMenu_Hw_D

            .Row = 2
            .set_RowHeight(2, GridRowHt * HMDFfactor)
            ' Column 10 gets no unit because it holds a ratio of two lengths.
            .Col = 0 : .Text = UnitQ
            .Col = 1 : .Text = UnitQ
            .Col = 2 : .Text = UnitQ
            .Col = 3 : .Text = UnitVel
            .Col = 4 : .Text = UnitVel
            .Col = 5 : .Text = UnitIn
            .Col = 6 : .Text = UnitIn
            .Col = 7 : .Text = UnitFeet
            .Col = 8 : .Text = UnitFeet
            .Col = 9 : .Text = UnitFeet

            ' Row is reset to 2 so the first increment below writes to row 3.
            .Row = 2

            Dim R As Short
            If NPoints <> 0 Then
                For R = 1 To NPoints
                    ' Heights are set by point index, but text is written only for qualifying
                    ' points. If a point is skipped, later rows shift up and the unused rows at
                    ' the bottom stay blank.
                    .set_RowHeight(R + 2, GridRowHt * HMDFfactor)
                    'Flow
                    If Q(R).EngValue > 0 Then
                        .Row = .Row + 1
                        .Col = 0 : .Text = VB6.Format(Q(R).Value, UnitFormat)
                        ' Pipe flow is derived as total flow minus the QT flow. For example, Q =
                        ' 50 and QT = 8 gives 42 in the pipe column and 8 in the over column.
                        .Col = 1 : .Text = VB6.Format(Q(R).Value - QT(R).Value, UnitFormat)
                        .Col = 2 : .Text = VB6.Format(QT(R).Value, UnitFormat)
                        .Col = 3 : .Text = VB6.Format(VelD(R).Value, UnitFormat)
                        .Col = 4 : .Text = VB6.Format(VelU(R).Value, UnitFormat)
                        ' The depth engineering value is multiplied by InchPerFt and then by
                        ' LengthIn2MM.Factor to match UnitIn.
                        .Col = 5 : .Text = VB6.Format(DD(R).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
                        .Col = 6 : .Text = VB6.Format(DU(R).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
                        .Col = 7 : .Text = VB6.Format(HGD(R).Value, UnitFormat)
                        .Col = 8 : .Text = VB6.Format(HGU(R).Value, UnitFormat)
                        .Col = 9 : .Text = VB6.Format(HGE(R).Value, UnitFormat)
                        ' The headwater ratio uses the section's INVU and PRISE, so only HGE
                        ' changes from row to row. For example, HGE 105, INVU 100 and PRISE 4 give
                        ' 1.25.
                        .Col = 10 : .Text = VB6.Format((HGE(R).Value - INVU(Sc).Value) / PRISE(Sc).Value, UnitFormat)
                    End If
                Next R
            End If

            ' The handler is invoked with empty EventArgs so that its work for cell (3, 1) runs as
            ' if that cell had been clicked.
            .Col = 1 : .Row = 3%
            GridCR_ClickEvent(GridCR, New EventArgs())
            .Redraw = RedrawSettings.flexRDDirect
        End With
    End Sub
	
    ''' <summary>
    ''' Four independent Select blocks each check one SectionBut. A type value matching no case
    ''' leaves that group's buttons unchanged.
    ''' </summary>
    Sub SetSectionBut()

        ' Buttons 0 to 5 are channel shapes.
        Select Case ChType(Sc)
            Case ExpressEnums.EnumChType.ExpressApp_Rectangular
                SectionBut(0).Checked = True
            Case ExpressEnums.EnumChType.ExpressApp_Triangular
                SectionBut(1).Checked = True
            Case ExpressEnums.EnumChType.ExpressApp_Trapezoidal
                SectionBut(2).Checked = True
            Case ExpressEnums.EnumChType.ExpressApp_Gutter
                SectionBut(3).Checked = True
            Case ExpressEnums.EnumChType.ExpressApp_Circular
                SectionBut(4).Checked = True
            Case ExpressEnums.EnumChType.ExpressApp_User_defined
                SectionBut(5).Checked = True
        End Select

        ' Buttons 6 to 11 are inlet types.
        Select Case InlType(Sc)
            Case ExpressEnums.EnumInlType.ExpressApp_Curb
                SectionBut(6).Checked = True
            Case ExpressEnums.EnumInlType.ExpressApp_Grate
                SectionBut(7).Checked = True
            Case ExpressEnums.EnumInlType.ExpressApp_Combination
                SectionBut(8).Checked = True
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Curb
                SectionBut(9).Checked = True
            Case ExpressEnums.EnumInlType.ExpressApp_Drop_Grate
                SectionBut(10).Checked = True
            Case ExpressEnums.EnumInlType.ExpressApp_Slotted
                SectionBut(11).Checked = True
        End Select


        ' The hydrograph buttons are 12, 20 and 13, not a contiguous range, because 14 to 19 are
        ' taken by the weir types.
        Select Case HydType(Sc)
            Case ExpressEnums.EnumHydType.ExpressApp_Rational
                SectionBut(12).Checked = True
            Case ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                SectionBut(20).Checked = True
            Case ExpressEnums.EnumHydType.ExpressApp_SCS
                SectionBut(13).Checked = True
        End Select

        Select Case WeirType(Sc)
            Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular
                SectionBut(14).Checked = True
            Case ExpressEnums.EnumWeirType.ExpressApp_Compound
                SectionBut(15).Checked = True
            Case ExpressEnums.EnumWeirType.ExpressApp_Circular
                SectionBut(16).Checked = True
            Case ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                SectionBut(17).Checked = True
            Case ExpressEnums.EnumWeirType.ExpressApp_Trapezoidal
                SectionBut(18).Checked = True
            Case ExpressEnums.EnumWeirType.ExpressApp_Proportional
                SectionBut(19).Checked = True
        End Select
    End Sub
End Class
