' Prepares column 2 of the grid just before one of its cells enters edit mode. It picks the
' drop-down list, and sometimes a default cell text, from the current Task and the edited row.
' Each Task value from 1 to 5 has its own Select on the row. Most rows clear ComboList so the cell
' is edited as free text. Other rows get a pipe-separated list of resource strings or fixed
' numbers, or "...", which makes C1FlexGrid show an ellipsis button. Several rows seed defaults
' from values such as QPK(SC) and then call SaveVariables with a section number and the index from
' GetRadioIndex.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Public Class MainMenu
	Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs for every column but acts only when the edited cell is in column 2. Nothing here
    ''' cancels the edit; it only shapes the editor and the text it opens with.
    ''' </summary>
    Private Sub Grid_BeforeEdit(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.BeforeEdit

        If eventArgs.Col = 2 Then
            ' The current cell is moved to the edited one because Grid.Text below reads and writes
            ' the current Row and Col, not the event's coordinates.
            Grid.Row = eventArgs.Row
            Grid.Col = eventArgs.Col
            ' Task picks which set of row rules applies. Within each Case, eventArgs.Row picks the
            ' row; a row with no Case leaves ComboList unchanged.
            Select Case Task
                Case 1

                    Select Case eventArgs.Row
                        Case 1
                            ' An empty ComboList turns the drop-down off so the cell is typed into
                            ' directly; the same holds wherever this assignment appears.
                            Grid.ComboList = String.Empty
                        Case 2
                            Grid.ComboList = String.Empty
                        Case 3
                            Grid.ComboList = String.Empty
                        Case 4
                            Grid.ComboList = String.Empty
                        Case 5
                            Grid.ComboList = String.Empty
                        Case 6
                            ' Each item between '|' becomes one drop-down choice, in the order
                            ' written.
                            Grid.ComboList = My.Resources.ExpressApp_Arch + "|" + My.Resources.ExpressApp_Box + "|" + My.Resources.ExpressApp_Cir + "|" + My.Resources.ExpressApp_Ell
                        Case 7
                            Grid.ComboList = String.Empty
                            ' For Cir, PSPAN is derived as equal to PRISE; for Arch, it is twice
                            ' PRISE. For example, a PRISE of 3 gives an Arch PSPAN of 6.
                            If LType(SC) = ExpressEnums.EnumLType.ExpressApp_Cir Then PSPAN(SC).EngValue = PRISE(SC).EngValue
                            If LType(SC) = ExpressEnums.EnumLType.ExpressApp_Arch Then PSPAN(SC).EngValue = 2 * PRISE(SC).EngValue
                            ' A zero PSPAN in the Cir case shows the MainMenu_Design text instead
                            ' of a number, both in this cell and in row 5 of column 2.
                            If PSPAN(SC).EngValue = 0 And LType(SC) = ExpressEnums.EnumLType.ExpressApp_Cir Then
                                Grid.Text = My.Resources.MainMenu_Design
                                Grid.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpText, 5, 2) = My.Resources.MainMenu_Design
                            Else
                                ' The shown text is PSPAN.EngValue times InchPerFt times
                                ' LengthIn2MM.Factor, formatted with UnitFormat. The stored
                                ' EngValue is not changed by this scaling.
                                Grid.Text = VB6.Format(PSPAN(SC).EngValue * InchPerFt * LengthIn2MM.Factor, UnitFormat)
                            End If
                        Case 8
                            Grid.ComboList = "1|2|3|4"
                        Case 9
                            ' Sixteen choices run from 0.009 to 0.024 in steps of 0.001, each with
                            ' three decimals in the current culture, so 0.01 appears as 0.010.
                            Grid.ComboList = String.Format("{0:F3}|{1:F3}|{2:F3}|{3:F3}|{4:F3}|{5:F3}|{6:F3}|{7:F3}|{8:F3}|{9:F3}|{10:F3}|{11:F3}|{12:F3}|{13:F3}|{14:F3}|{15:F3}", 0.009, 0.01, 0.011, 0.012, 0.013, 0.014, 0.015, 0.016, 0.017, 0.018, 0.019, 0.02, 0.021, 0.022, 0.023, 0.024)
                        Case 10
                            Grid.ComboList = My.Resources.MainMenu_Projecting + "|" + My.Resources.ExpressApp_Mitered + "|" + My.Resources.MainMenu_Sq_Edge + "|" + My.Resources.MainMenu_Beveled
                        Case 11
                            Grid.ComboList = String.Empty
                        Case 12
                            Grid.ComboList = String.Empty
                        Case 13
                            Grid.ComboList = String.Empty
                        Case 14
                            Grid.ComboList = String.Empty
                            ' A nonzero entry is kept by leaving the handler. Only when HHVal of
                            ' the text is 0 is QPK offered as the default.
                            If HHVal(Grid.Text) <> 0 Then Exit Sub
                            Grid.Text = VB6.Format(QPK(SC).Value, UnitFormat)
                        Case 15
                            Grid.ComboList = String.Empty
                            ' There are two fallbacks. A zero entry first takes QMIN, and QPK
                            ' replaces it only if that still reads as 0, so a nonzero QMIN wins.
                            If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(QMIN(SC).Value, UnitFormat)
                            If HHVal(Grid.Text) <> 0 Then Exit Sub
                            Grid.Text = VB6.Format(QPK(SC).Value, UnitFormat)
                        Case 16
                            Grid.ComboList = String.Empty
                            If HHVal(Grid.Text) <> 0 Then Exit Sub
                            ' A zero entry defaults to 1.0, shown with one decimal.
                            Grid.Text = VB6.Format(1.0, "0.0")
                        Case 17
                            ' The list starts with an empty item and then a 0.00 item, formatted
                            ' with two decimals, before the named choices.
                            Grid.ComboList = "|" + String.Format("{0:F2}|", 0.0) + My.Resources.ExpressApp_Crown + "|" + My.Resources.MainMenu_Normal + "|" + My.Resources.MainMenu__dc_D__2 + "|" + My.Resources.ExpressApp_Critical
                    End Select
                Case 2


                    Select Case eventArgs.Row
                        Case 1
                            Grid.ComboList = String.Empty
                        Case 2
                            Grid.ComboList = String.Empty
                        Case 3
                            Grid.ComboList = String.Empty
                        Case 4
                            ' For a user-defined ChType, the cell gets the ellipsis button and the
                            ' MainMenu_Data text. Any other type is plain text entry; row 7
                            ' follows the same rule.
                            If ChType(SC) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                                Grid.ComboList = "..." 'see C1.GridCancelEventsArgs.AutoComplete
                                Grid.Text = My.Resources.MainMenu_Data
                            Else
                                Grid.ComboList = String.Empty
                            End If
                        Case 5
                            Grid.ComboList = String.Empty
                        Case 6
                            Grid.ComboList = String.Empty
                        Case 7
                            If ChType(SC) = ExpressEnums.EnumChType.ExpressApp_User_defined Then
                                Grid.ComboList = "..." 'see C1.GridCancelEventsArgs.AutoComplete
                                Grid.Text = My.Resources.MainMenu_Data
                            Else
                                Grid.ComboList = String.Empty
                            End If
                        Case 8
                            ' Three choices are offered here. Row 9 below branches on ChMethod to
                            ' choose its default.
                            Grid.ComboList = My.Resources.MainMenu_Q_vs_Depth + "|" + My.Resources.ExpressApp_Known_Q + "|" + My.Resources.ExpressApp_Known_Depth
                        Case 9
                            Grid.ComboList = String.Empty

                            ' Row 9's default depends on ChMethod. The Q_vs_Depth branch is the
                            ' only one that also writes ChQINCR.
                            Select Case ChMethod(SC)

                                Case ExpressEnums.EnumChMethod.ExpressApp_Q_vs_Depth
                                    ' A zero or negative entry becomes 10, and ChQINCR takes its
                                    ' integer part, 10. A positive entry is left as it is, and
                                    ' ChQINCR is not touched.
                                    If HHVal(Grid.Text) <= 0 Then
                                        Grid.Text = 10
                                        ChQINCR(SC) = Int(HHVal(Grid.Text))
                                    End If


                                Case ExpressEnums.EnumChMethod.ExpressApp_Known_Q
                                    ' QPK is tried first, and ChQMIN only if the cell still reads
                                    ' 0. That is the reverse of the priority used for Task 1, row
                                    ' 15.
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(QPK(SC).Value, UnitFormat)
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(ChQMIN(SC).Value, UnitFormat)


                                Case Else

                                    ' Any other ChMethod falls back to ChQMIN alone, and only for
                                    ' a zero entry.
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(ChQMIN(SC).Value, UnitFormat)

                            End Select

                            ' Runs for row 9 whichever branch was taken, even when the entry was
                            ' kept. It passes section 2 and the index GetRadioIndex gives for the
                            ' current ChType.
                            SaveVariables(2, GetRadioIndex(2, ChType(SC)))

                    End Select

                Case 3

                    Select Case eventArgs.Row
                        Case 1
                            Grid.ComboList = String.Empty
                        Case 2
                            ' Two choices, in this order: MainMenu_Sag, then MainMenu_On_grade.
                            Grid.ComboList = My.Resources.MainMenu_Sag + "|" + My.Resources.MainMenu_On_grade
                        Case 3
                            Grid.ComboList = String.Empty
                        Case 4
                            Grid.ComboList = String.Empty
                        Case 5
                            Grid.ComboList = String.Empty
                        Case 6
                            Grid.ComboList = String.Empty
                        Case 7
                            Grid.ComboList = String.Empty
                        Case 8
                            Grid.ComboList = String.Empty
                        Case 9
                            Grid.ComboList = String.Empty
                        Case 10
                            Grid.ComboList = String.Empty
                        Case 11
                            Grid.ComboList = String.Empty
                        Case 12
                            Grid.ComboList = String.Empty
                        Case 13
                            Grid.ComboList = String.Empty
                        Case 14
                            Grid.ComboList = My.Resources.MainMenu_Q_vs_Depth + "|" + My.Resources.ExpressApp_Known_Q
                        Case 15
                            Grid.ComboList = String.Empty

                            Select Case InlMethod(SC)

                                Case ExpressEnums.EnumInlMethod.ExpressApp_Q_vs_Depth
                                    ' For Q_vs_Depth, a zero or negative entry becomes 6. InlMaxD
                                    ' is then set from the cell in every case, so an existing 4.5
                                    ' makes InlMaxD.Value 4.5.
                                    If HHVal(Grid.Text) <= 0 Then Grid.Text = 6
                                    InlMaxD(SC).Value = HHVal(Grid.Text)


                                Case Else
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(QPK(SC).Value, UnitFormat)
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(InlQMIN(SC).Value, UnitFormat)
                                    ' Whatever the cell holds, InlQMax is set to InlQMIN, so both
                                    ' hold the same value once this edit starts.
                                    InlQMax(SC).Value = InlQMIN(SC).Value

                            End Select
                            ' Saves with section 3 and the index for InlType, after the values
                            ' above are written.
                            SaveVariables(3, GetRadioIndex(3, InlType(SC)))

                    End Select
                Case 4

                    Select Case eventArgs.Row
                        Case 1
                            Grid.ComboList = String.Empty
                        Case 2
                            Grid.ComboList = String.Empty
                        Case 3
                            ' The ellipsis opens when AR.EngValue is 0, or when CompCN(SC, 1) and
                            ' CompA(SC, 1).EngValue are both positive. Otherwise the cell is typed
                            ' directly.
                            If AR(SC).EngValue = 0 Or (CompCN(SC, 1) > 0 And CompA(SC, 1).EngValue > 0) Then
                                Grid.ComboList = "..."
                                ' SCS shows CN with no decimals, and other HydType values show
                                ' two, so 72.456 becomes 72 or 72.46.
                                If HydType(SC) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                                    Grid.Text = VB6.Format(CN(SC), "0")
                                Else
                                    Grid.Text = VB6.Format(CN(SC), "0.00")
                                End If
                            Else
                                Grid.ComboList = String.Empty
                            End If
                        Case 4
                            ' Only SCS, Rational and Mod_Rational assign a list here; they differ
                            ' only in the second item, Lag versus FAA. Any other HydType assigns
                            ' no ComboList on this row.
                            Select Case HydType(SC)

                                Case ExpressEnums.EnumHydType.ExpressApp_SCS
                                    Grid.ComboList = My.Resources.MainMenu_User + "|" + My.Resources.ExpressApp_Lag + "|" + My.Resources.ExpressApp_TR55 + "|" + My.Resources.MainMenu_Kirpich

                                Case ExpressEnums.EnumHydType.ExpressApp_Rational, ExpressEnums.EnumHydType.ExpressApp_Mod_Rational
                                    Grid.ComboList = My.Resources.MainMenu_User + "|" + My.Resources.MainMenu_FAA + "|" + My.Resources.ExpressApp_TR55 + "|" + My.Resources.MainMenu_Kirpich

                            End Select

                        Case 5

                            ' Both branches put TC in the cell with no decimals. Only the User
                            ' method allows typing; every other method gets the ellipsis button.
                            If TcMethod(SC) = ExpressEnums.EnumTcMethod.MainMenu_User Then
                                Grid.ComboList = String.Empty
                                Grid.Text = VB6.Format(TC(SC), "0")
                            Else
                                Grid.ComboList = "..." 'see C1.GridCancelEventsArgs.AutoComplete
                                Grid.Text = VB6.Format(TC(SC), "0")
                            End If
                        Case 6
                            ' Rows 6 and 7 apply only to SCS. For any other HydType they show the
                            ' ExpressApp_Unnecessay_Input text with no drop-down.
                            If HydType(SC) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                                Grid.ComboList = My.Resources.MainMenu_Synthetic + "|" + My.Resources.ExpressApp_SCS_6_Hr + "|" + My.Resources.ExpressApp_Type_I + "|" + My.Resources.ExpressApp_Type_IA + "|" + My.Resources.ExpressApp_Type_II + "|" + My.Resources.ExpressApp_Type_III
                            Else
                                Grid.ComboList = String.Empty
                                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            End If
                        Case 7
                            Grid.ComboList = String.Empty
                            If HydType(SC) = ExpressEnums.EnumHydType.ExpressApp_SCS Then
                                ' SCS shows STDUR with two decimals.
                                Grid.Text = VB6.Format(STDUR(SC), "0.00")
                            Else
                                Grid.Text = My.Resources.ExpressApp_Unnecessay_Input
                            End If
                        Case 8
                            Grid.ComboList = String.Empty
                        Case 9
                            ' A fixed list of eight whole-number choices, from 1 to 100.
                            Grid.ComboList = "1|2|3|5|10|25|50|100"
                        Case 10
                            Grid.ComboList = String.Empty
                    End Select

                Case 5

                    Select Case eventArgs.Row

                        Case 1
                            Grid.ComboList = String.Empty
                        Case 2
                            ' Rectangular, Compound and V_Notch offer the Sharp and Broad choices.
                            ' Any other weir type gets the Sharp text with no drop-down.
                            Select Case WeirType(SC)
                                Case ExpressEnums.EnumWeirType.ExpressApp_Rectangular, ExpressEnums.EnumWeirType.ExpressApp_Compound, ExpressEnums.EnumWeirType.ExpressApp_V_Notch
                                    Grid.ComboList = My.Resources.ExpressApp_Sharp + "|" + My.Resources.MainMenu_Broad
                                Case Else
                                    Grid.ComboList = String.Empty
                                    Grid.Text = My.Resources.ExpressApp_Sharp
                            End Select
                        Case 3
                            Grid.ComboList = String.Empty
                        Case 4
                            Grid.ComboList = String.Empty
                        Case 5
                            Grid.ComboList = String.Empty
                        Case 6
                            Grid.ComboList = String.Empty
                        Case 7
                            Grid.ComboList = String.Empty
                            ' Only a zero or negative entry is replaced. GetWeirCoeff supplies the
                            ' value, which is stored in WeirCoeff, shown with UnitFormat and
                            ' saved. A positive entry leaves the handler without saving.
                            If Not (HHVal(Grid.Text) <= 0) Then Exit Sub
                            WeirCoeff(SC) = GetWeirCoeff()
                            Grid.Text = VB6.Format(WeirCoeff(SC), UnitFormat)
                            SaveVariables(5, GetRadioIndex(5, WeirType(SC)))
                            Exit Sub
                        Case 8
                            ' The same three choices as Task 2, row 8; row 9 below branches on
                            ' WeirMethod.
                            Grid.ComboList = My.Resources.MainMenu_Q_vs_Depth + "|" + My.Resources.ExpressApp_Known_Q + "|" + My.Resources.ExpressApp_Known_Depth

                        Case 9
                            Grid.ComboList = String.Empty
                            Grid.Col = 2

                            Select Case WeirMethod(SC)

                                Case ExpressEnums.EnumWeirMethod.ExpressApp_Q_vs_Depth
                                    ' Same default of 10 as Task 2, but WeirQINCR is set to 10
                                    ' directly instead of being read back from the cell.
                                    If HHVal(Grid.Text) <= 0 Then
                                        WeirQINCR(SC) = 10
                                        Grid.Text = 10
                                    End If

                                Case ExpressEnums.EnumWeirMethod.ExpressApp_Known_Q
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(QPK(SC).Value, UnitFormat) 'set default based on what has been entered else where
                                    ' If QPK also reads as 0, WeirQMax is the second fallback.
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(WeirQMax(SC).Value, UnitFormat)


                                Case Else

                                    ' Any other WeirMethod uses WeirQMax alone, and only for a
                                    ' zero entry.
                                    If HHVal(Grid.Text) = 0 Then Grid.Text = VB6.Format(WeirQMax(SC).Value, UnitFormat)
                            End Select
                            ' Saves with section 5 and the index for WeirType, whichever branch
                            ' ran and whether or not the entry changed.
                            SaveVariables(5, GetRadioIndex(5, WeirType(SC)))
                    End Select
            End Select
        End If
    End Sub
End Class
