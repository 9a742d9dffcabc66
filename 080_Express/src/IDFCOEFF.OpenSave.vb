' Loads and saves the form's I-D-F data as text files, reading and writing fixed-order field lists
' on file number 1. On opening, the first field is checked against a header string. Files without
' it are read as an older layout of 24 values, and the 5, 15, 30 and 60 minute rows are computed
' from those values. Files with the header carry a units flag, a type name, the B, D, E and F
' values and the minute rows as stored. Saving writes the header layout, so SAVEIDF must keep the
' same field order that the newer branch of OPENIDF reads. After a load, the selected tab decides
' which grid or plot is refreshed.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class IDFCOEFF
	Inherits System.Windows.Forms.Form
	
    Private Sub OPENIDF_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OPENIDF.Click

        Dim MinCol As String = String.Empty
        Dim Inten As Single
        Dim ICUnits As Boolean
        Dim D As Single
        Dim E As Single
        Dim MinNum As String = String.Empty
        Dim I As Short
        ' On Error Resume Next stays in force through the dialog and every read, so a failed Input
        ' leaves its target unchanged and the routine carries on.
        On Error Resume Next

        CMDialog1Open.InitialDirectory = LocalRootFolderIDF
        CMDialog1Open.Filter = My.Resources.idfcoeff__IDF_Files____IDF
        CMDialog1Open.FilterIndex = 1
        CMDialog1Open.DefaultExt = "IDF"
        Dim res As DialogResult = CMDialog1Open.ShowDialog
        If res <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' Err.Number is checked after the dialog, and any value other than 32755, including zero,
        ' lets the load go ahead.
        If Err.Number <> 32755 Then
            If CMDialog1Open.FileName = String.Empty Then Exit Sub
            FileOpen(1, CMDialog1Open.FileName, OpenMode.Input)
            ' The first field decides the layout, and only an exact match with the header string
            ' selects the newer branch below.
            Input(1, MinNum)
            If MinNum <> "Hydraflow Storm Sewers 2000 IDF Curves" Then
                Beep()
                Msg = My.Resources.ExpressApp_Hydraflow_has_detected_an_older_version_IDF_file_whether_Continue
                If MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.idfcoeff_Open_IDF_File) <> MsgBoxResult.Yes Then
                    ' Declining closes the file and jumps to ENDLIN, which still refreshes the
                    ' title and the current tab, using the data and title that were already
                    ' loaded.
                    FileClose()
                    GoTo ENDLIN
                End If
                ' IDFFILN and IDFTITLE change only once the older-version prompt has been
                ' accepted.
                IDFFILN = CMDialog1Open.FileName
                IDFTITLE = Path.GetFileName(CMDialog1Open.FileName)
                MinCol = IDFTITLE
                ' In the older layout, 24 values follow the first field: the B values, then D,
                ' then E, each group in suffix order 1, 2, 3, 5, 10, 25, 50, 100, all stored
                ' through EngValue.
                Input(1, B1.EngValue)
                Input(1, B2.EngValue)
                Input(1, B3.EngValue)
                Input(1, B5.EngValue)
                Input(1, B10.EngValue)
                Input(1, B25.EngValue)
                Input(1, B50.EngValue)
                Input(1, B100.EngValue)
                Input(1, D1.EngValue)
                Input(1, D2.EngValue)
                Input(1, D3.EngValue)
                Input(1, D5.EngValue)
                Input(1, D10.EngValue)
                Input(1, D25.EngValue)
                Input(1, D50.EngValue)
                Input(1, D100.EngValue)
                Input(1, E1.EngValue)
                Input(1, E2.EngValue)
                Input(1, E3.EngValue)
                Input(1, E5.EngValue)
                Input(1, E10.EngValue)
                Input(1, E25.EngValue)
                Input(1, E50.EngValue)
                Input(1, E100.EngValue)
                ' IDFTITLE, set to the file name just above, is overwritten by the title field
                ' stored in the file, and MinCol takes the field after it.
                Input(1, IDFTITLE)
                Input(1, MinCol)
                ' The older layout has no type field, so it is always treated as ExpressApp_FHA,
                ' which later selects TABLEGRID on the first tab.
                IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA

                FileClose()
                For I = 1 To 8
                    Select Case I

                        Case 1
                            Inten = B1.EngValue
                            E = E1.EngValue
                            D = D1.EngValue
                        Case 2
                            Inten = B2.EngValue
                            E = E2.EngValue
                            D = D2.EngValue
                        Case 3
                            Inten = B3.EngValue
                            E = E3.EngValue
                            D = D3.EngValue
                        Case 4
                            Inten = B5.EngValue
                            E = E5.EngValue
                            D = D5.EngValue
                        Case 5
                            Inten = B10.EngValue
                            E = E10.EngValue
                            D = D10.EngValue
                        Case 6
                            Inten = B25.EngValue
                            E = E25.EngValue
                            D = D25.EngValue
                        Case 7
                            Inten = B50.EngValue
                            E = E50.EngValue
                            D = D50.EngValue
                        Case 8
                            Inten = B100.EngValue
                            E = E100.EngValue
                            D = D100.EngValue
                    End Select

                    ' Each minute value is Inten / (t + D) ^ E, with t = 5, 15, 30 or 60, computed
                    ' in Single. For example, Inten = 100, D = 10 and E = 1 give MIN5 = 100 / 15 ≈
                    ' 6.67 and MIN60 = 100 / 70 ≈ 1.43.
                    MIN5(I).EngValue = (Inten / (5.0! + D) ^ E)
                    MIN15(I).EngValue = (Inten / (15.0! + D) ^ E)
                    MIN30(I).EngValue = (Inten / (30.0! + D) ^ E)
                    MIN60(I).EngValue = (Inten / (60.0! + D) ^ E)
                Next I
            Else
                ' In the newer layout, the second field is the IsSI flag recorded when the file
                ' was saved. If it differs from the current setting, the user is asked to convert,
                ' and declining abandons the load as in the older branch.
                Input(1, ICUnits)
                If ICUnits <> UnitConvertersManager.IsSI Then
                    ' The prompt names the session's units as the target, so a True flag (file in
                    ' SI, session not) asks about converting to US Customary.
                    Select Case ICUnits
                        Case True
                            Msg = My.Resources.idfcoeff_Convert_I_D_F_data_to_US_Customary_units__This_will_not_affect_the_saved_file_
                        Case Else
                            Msg = My.Resources.idfcoeff_Convert_I_D_F_data_to_SI_units__This_will_not_affect_the_saved_file_
                    End Select
                    Beep()
                    If MsgBox(Msg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.idfcoeff_Change_I_D_F_Units) <> MsgBoxResult.Yes Then
                        FileClose()
                        GoTo ENDLIN
                    End If
                End If
                IDFFILN = CMDialog1Open.FileName
                IDFTITLE = Path.GetFileName(CMDialog1Open.FileName)
                Dim IDFTypeStr As String = String.Empty
                ' The type is read before the D, E and F fields because SetIntensityValueByPoly
                ' chooses Value or EngValue according to IDFType.
                Input(1, IDFTypeStr)
                IDFType = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumIDFType), IDFTypeStr, False)
                Dim SaveIC As Boolean = UnitConvertersManager.IsSI
                ' IsSI is set to the file's flag while the Value properties are filled, so each
                ' read takes place under the units the file was written in. It is restored before
                ' the file is closed.
                UnitConvertersManager.IsSI = ICUnits
                Input(1, B1.Value)
                Input(1, B2.Value)
                Input(1, B3.Value)
                Input(1, B5.Value)
                Input(1, B10.Value)
                Input(1, B25.Value)
                Input(1, B50.Value)
                Input(1, B100.Value)
                Dim tmpSingle As Single
                ' tmpSingle is reused for all 24 D, E and F fields, which are read in the same
                ' group and suffix order that SAVEIDF writes them.
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D1, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D2, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D3, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D5, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D10, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D25, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D50, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(D100, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E1, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E2, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E3, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E5, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E10, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E25, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E50, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(E100, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F1, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F2, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F3, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F5, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F10, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F25, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F50, tmpSingle)
                Input(1, tmpSingle)
                SetIntensityValueByPoly(F100, tmpSingle)
                ' Each row's four values are read in MIN5, MIN15, MIN30, MIN60 order, matching the
                ' per-row lines SAVEIDF writes.
                For I = 1 To IDF
                    Input(1, MIN5(I).Value)
                    Input(1, MIN15(I).Value)
                    Input(1, MIN30(I).Value)
                    Input(1, MIN60(I).Value)
                Next I
                UnitConvertersManager.IsSI = SaveIC
                FileClose()
            End If
        End If
201:
        On Error GoTo 0
        ' Only a completed load reaches these resets of H35 and NOAA, because the decline paths
        ' jump past them.
        H35 = 0
        NOAA = 0
ENDLIN:
        FILNAM.Text = IDFTITLE  '***4.06
        JustStarting = False
        ' The refresh depends on the outer tab. Tab 0 shows the coefficient entry buttons and
        ' picks the sub-tab and grid by IDFType. Tab 1 shows the existing-data grid, editable
        ' unless the type is idfcoeff_Poly. Any other index hides the grids and redraws the plot.
        Select Case SSTab1.SelectedIndex
            Case 0
                GraphOn = False
                CANCELTABLE.Visible = False
                UPDATETABLE.Visible = False
                CLEARTABLE.Visible = False
                TDBGrid3.Visible = False
                UPDATEBUT.Visible = True
                CLEARBUT.Visible = True
                CANCEL.Visible = True

                ' Any type other than ExpressApp_FHA, including a type read from a newer file,
                ' goes to the second sub-tab and PolyGrid.
                If IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA Then
                    TabCoeff.SelectedIndex = 0
                    TABLEGRID()
                Else
                    TabCoeff.SelectedIndex = 1
                    PolyGrid()
                End If
            Case 1
                GraphOn = False
                TDBGrid2.Visible = False
                UPDATEBUT.Visible = True
                CLEARBUT.Visible = False
                CANCEL.Visible = False
                If IDFType = ExpressEnums.EnumIDFType.idfcoeff_Poly Then
                    CANCELTABLE.Visible = False
                    UPDATETABLE.Visible = False
                    CLEARTABLE.Visible = False
                    TDBGrid3.AllowUpdate = False
                Else
                    CANCELTABLE.Visible = True
                    UPDATETABLE.Visible = True
                    CLEARTABLE.Visible = True
                    TDBGrid3.AllowUpdate = True
                End If
                EXISTGRID()
            Case Else
                TDBGrid1.Visible = False
                TDBGrid2.Visible = False
                TDBGrid3.Visible = False
                Pic.Visible = True
                GraphOn = True
                PlotIDF()
        End Select

    End Sub

    Private Sub SAVEIDF_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAVEIDF.Click

        ' The dialog starts at the last opened or saved file, and the name chosen becomes the new
        ' IDFFILN and title before anything is written.
        CMDialog1Save.FileName = IDFFILN
        On Error Resume Next
        CMDialog1Save.Filter = My.Resources.idfcoeff__IDF_Files____IDF
        CMDialog1Save.FilterIndex = 1
        CMDialog1Save.DefaultExt = "IDF"
        Dim res As DialogResult = CMDialog1Save.ShowDialog
        If res <> Windows.Forms.DialogResult.OK Then Exit Sub
        If Err.Number <> 32755 Then
            If CMDialog1Save.FileName = String.Empty Then Exit Sub
            IDFFILN = CMDialog1Save.FileName
            IDFTITLE = Path.GetFileName(CMDialog1Save.FileName)
            Dim MinCol As String = IDFTITLE
            FileOpen(1, IDFFILN, OpenMode.Output)
            Dim I As Short
            ' The order of the written fields is: header, units flag, type name, eight B values,
            ' the D, E and F values through GetIntensityValueByPoly, then eight lines of MIN5,
            ' MIN15, MIN30, MIN60.
            HHWriteLine(1, "Hydraflow Storm Sewers 2000 IDF Curves")
            ' The current IsSI is recorded so that a later open can detect a unit mismatch. The
            ' Value properties are written as they stand, without switching units.
            HHWriteLine(1, UnitConvertersManager.IsSI)
            HHWriteLine(1, EnumFuncs.EnumToString(GetType(ExpressEnums.EnumIDFType), IDFType, False))
            HHWriteLine(1, B1.Value, B2.Value, B3.Value, B5.Value, B10.Value, B25.Value, B50.Value, B100.Value)
            HHWriteLine(1, GetIntensityValueByPoly(D1), GetIntensityValueByPoly(D2), GetIntensityValueByPoly(D3), GetIntensityValueByPoly(D5), GetIntensityValueByPoly(D10), GetIntensityValueByPoly(D25), GetIntensityValueByPoly(D50), GetIntensityValueByPoly(D100))
            HHWriteLine(1, GetIntensityValueByPoly(E1), GetIntensityValueByPoly(E2), GetIntensityValueByPoly(E3), GetIntensityValueByPoly(E5), GetIntensityValueByPoly(E10), GetIntensityValueByPoly(E25), GetIntensityValueByPoly(E50), GetIntensityValueByPoly(E100))
            HHWriteLine(1, GetIntensityValueByPoly(F1), GetIntensityValueByPoly(F2), GetIntensityValueByPoly(F3), GetIntensityValueByPoly(F5), GetIntensityValueByPoly(F10), GetIntensityValueByPoly(F25), GetIntensityValueByPoly(F50), GetIntensityValueByPoly(F100))
            For I = 1 To 8
                HHWriteLine(1, MIN5(I).Value, MIN15(I).Value, MIN30(I).Value, MIN60(I).Value)
            Next I
            FileClose()
        End If
100:
        On Error GoTo 0
        FILNAM.Text = IDFTITLE
    End Sub


End Class
