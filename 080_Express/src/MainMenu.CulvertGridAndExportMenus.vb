' Builds the three-column input grid for the current entry and handles the export, help and IDF
' menu commands of the main control. CulvGridSet clamps Sc, lays out an 18-row grid of section
' labels, item names with unit labels and values read from arrays indexed by Sc, and writes
' defaults back into those arrays when they are unset. The two text exports first check, per Task,
' that results exist for the same Sc entry, then share CMDialog1Save with the bitmap export. Each
' export runs under On Error Resume Next and reports a failed save in a message box. The remaining
' handlers open modal dialogs or launch external programs.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Clamps Sc into 1..Max before any array is indexed, so 0 becomes 1 and Max+1 becomes Max.
    ''' Then it rebuilds the whole grid from the stored values.
    ''' </summary>
    Sub CulvGridSet()
        If Sc = 0 Then
            Sc = 1
        End If

        If Sc > Max Then
            Sc = Max
        End If

        ' Drawing stays off until the last line turns it back on, so all the cell writes below
        ' show up in a single repaint.
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDNone 'Turn off redraw for speed
        Grid.Clear()

        Grid.FixedRows = 1
        Grid.FixedCols = 2
        Grid.Clear()
        Grid.Cols = 3 'set no of columns
        ' Rows 1–10, 11–13 and 14–17 repeat the same label in column 0. When merging is enabled,
        ' each group can then appear as one cell.
        Grid.set_MergeCol(0, True)

        'Set number of rows
        Grid.Rows = 18
        ' At 96 DPI, 15 twips make one pixel. A 600-pixel-high control is 9000 twips, so the
        ' header height is 0.044 × 9000 = 396 × HMDFfactor.
        Grid.set_RowHeight(0, CInt(0.044 * VB6.PixelsToTwipsY(Me.Height) * HMDFfactor)) 'Set first row to 3/4 of the otheres
        For i As Short = 1 To Grid.Rows - 1
            Grid.set_RowHeight(i, GridRowHt * HMDFfactor)
        Next
        ' The grid is sized to fit its rows exactly, plus 4 for the border. For example, 396 + 17
        ' × 300 + 4 = 5500.
        Grid.Height = Grid.get_RowHeight(0) + (Grid.Rows - 1) * Grid.get_RowHeight(1) + 4
        Grid.Row = 0
        Grid.Col = 0
        Grid.set_ColAlignment(0, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
        Grid.set_FixedAlignment(0, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
        Grid.Text = My.Resources.MainMenu_Section
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = System.Drawing.Color.White
        ' The width scales with the primary screen, not the form. A 1920-pixel screen is 28800
        ' twips, and 0.066 × 28800 × 0.06 gives 114. The same formula gives 190 for column 1,
        ' while column 2 keeps its default width.
        Grid.set_ColWidth(0, CInt(0.066 * VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) * 0.06!)) 'Section
        Grid.CellFontBold = True
        Grid.Col = 1
        Grid.set_ColAlignment(1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter)
        Grid.set_FixedAlignment(1, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
        Grid.set_ColWidth(1, CInt(0.11 * VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) * 0.06!)) 'item
        Grid.Text = My.Resources.MainMenu_Item
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = System.Drawing.Color.White
        Grid.CellFontBold = True

        Grid.Col = 2
        Grid.set_ColAlignment(2, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
        Grid.set_FixedAlignment(2, C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignCenterCenter)
        Grid.Text = My.Resources.MainMenu_Input
        Grid.CellBackColor = System.Drawing.ColorTranslator.FromOle(RGB(134, 142, 180))
        Grid.CellForeColor = System.Drawing.Color.White
        Grid.CellFontBold = True

        Grid.Col = 0
        Grid.Row = 1
        Grid.Text = My.Resources.MainMenu_Pipe
        For q As Short = 2 To 10
            Grid.Row = q
            Grid.Text = My.Resources.MainMenu_Pipe
        Next
        For q As Short = 11 To 13
            Grid.Row = q
            Grid.Text = My.Resources.MainMenu_Embank
        Next

        For q As Short = 14 To Grid.Rows - 1
            Grid.Row = q
            Grid.Text = My.Resources.MainMenu_Calcs
        Next

        Grid.Col = 1
        Grid.Row = 1
        Grid.Text = My.Resources.MainMenu_Inv_Elev_Dn___
        Grid.Row = 2
        ' The unit text comes from the conversion object, so the labels follow whichever unit set
        ' is active.
        Grid.Text = String.Format(My.Resources.MainMenu_Length, LengthFt2M.Unit)
        Grid.Row = 3
        Grid.Text = My.Resources.MainMenu_Slope_______
        Grid.Row = 4
        Grid.Text = My.Resources.MainMenu_Inv_Elev_Up___
        Grid.Row = 5
        Grid.Text = String.Format(My.Resources.MainMenu_Rise, LengthIn2MM.Unit)
        Grid.Row = 6
        Grid.Text = My.Resources.MainMenu_Shape___
        Grid.Row = 7
        Grid.Text = String.Format(My.Resources.MainMenu_Span, LengthIn2MM.Unit)
        Grid.Row = 8
        Grid.Text = My.Resources.MainMenu_No__Barrels___
        Grid.Row = 9
        Grid.Text = My.Resources.MainMenu_n_value___
        Grid.Row = 10
        Grid.Text = My.Resources.MainMenu_Inlet_Edge___
        Grid.Row = 11
        Grid.Text = My.Resources.MainMenu_Top_Elev___
        Grid.Row = 12
        Grid.Text = String.Format(My.Resources.MainMenu_Top_Width, LengthFt2M.Unit)
        Grid.Row = 13
        Grid.Text = String.Format(My.Resources.MainMenu_Crest_Len, LengthFt2M.Unit)
        Grid.Row = 14
        Grid.Text = String.Format(My.Resources.MainMenu_Q_Min, FlowCfs2Cms.Unit)
        Grid.Row = 15
        Grid.Text = String.Format(My.Resources.MainMenu_Q_Max, FlowCfs2Cms.Unit)
        Grid.Row = 16
        Grid.Text = String.Format(My.Resources.MainMenu_Q_Incr, FlowCfs2Cms.Unit)
        Grid.Row = 17
        Grid.Text = String.Format(My.Resources.MainMenu_Tailwater, LengthFt2M.Unit)

        Grid.Col = 2
        Grid.Row = 1
        Grid.Text = VB6.Format(INVD(Sc).Value, UnitFormat)
        Grid.Row = 2
        Grid.Text = VB6.Format(RLC(Sc).Value, UnitFormat)
        Grid.Row = 3
        ' Shown as a percentage: a stored 0.015 displays as 1.5 with UnitFormat.
        Grid.Text = VB6.Format(SLINV(Sc) * 100, UnitFormat)
        Grid.Row = 4
        Grid.Text = VB6.Format(INVU(Sc).Value, UnitFormat)
        Grid.Row = 5
        ' EngValue is scaled by InchPerFt and then the display factor. An EngValue of 2 with
        ' InchPerFt 12 and a factor of 1 shows "24.0".
        Grid.Text = VB6.Format(PRISE(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0.0")
        Grid.Row = 6
        ' This default and the ones below are written back into the arrays, not just displayed.
        ' Opening the grid therefore changes the stored data for this entry.
        If LType(Sc) = ExpressEnums.EnumLType.NONE Then
            LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Cir
        End If
        Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumLType), LType(Sc), True)

        Grid.Row = 7
        Grid.Text = VB6.Format(PSPAN(Sc).EngValue * InchPerFt * LengthIn2MM.Factor, "0.0")
        Grid.Row = 8
        ' A zero or negative count becomes 1 before it is shown with no decimals.
        If NB(Sc) <= 0 Then
            NB(Sc) = 1
        End If
        Grid.Text = VB6.Format(NB(Sc), "0")
        Grid.Row = 9
        ' A missing or non-positive value is replaced by 0.012 and shown to three decimals.
        If NVC(Sc) <= 0.0# Then
            NVC(Sc) = 0.012
        End If
        Grid.Text = VB6.Format(NVC(Sc), "0.000")

        Grid.Row = 10
        If INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.NONE Then
            INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.ExpressApp_Projecting
        End If
        Grid.Text = EnumFuncs.EnumToString(GetType(ExpressEnums.EnumINLEDGE), INLEDGE(Sc), True)

        Grid.Row = 11
        Grid.Text = VB6.Format(TOPELEV(Sc).Value, UnitFormat)
        Grid.Row = 12
        Grid.Text = VB6.Format(TOPWIDTH(Sc).Value, UnitFormat)
        Grid.Row = 13
        Grid.Text = VB6.Format(CRESTWIDTH(Sc).Value, UnitFormat)
        Grid.Row = 14
        Grid.Text = VB6.Format(QMIN(Sc).Value, UnitFormat)
        Grid.Row = 15
        Grid.Text = VB6.Format(QMax(Sc).Value, UnitFormat)
        Grid.Row = 16
        Grid.Text = VB6.Format(QINCR(Sc).Value, UnitFormat)
        Grid.Row = 17
        ' An empty string is treated as unset and replaced by the resource text.
        If StartHG(Sc) = "" Then
            StartHG(Sc) = My.Resources.ExpressApp__dc_D__2
        End If
        Grid.Text = StartHG(Sc)

        Grid.Focus()
        ' Row 1 is selected so the tip shown matches the first editable row.
        Grid.Row = 1
        If Activating Then
            Tips.Text = GetTips(CShort(Grid.Row))
            ' Places Tips just above ProgressBar, leaving a gap of a quarter of the bar's height.
            ' With the bar at top 400 and height 20, and Tips 40 high, Tips moves to 400 − 5 − 40
            ' = 355.
            Tips.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(ProgressBar.Top) - VB6.PixelsToTwipsY(ProgressBar.Height) * 0.25 - VB6.PixelsToTwipsY(Tips.Height))
        End If
        Grid.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.flexRDDirect
    End Sub

    Public Sub MNUExportBMP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUExportBMP.Click
        Dim ExportName As String

        ' Clearing FileName keeps the dialog from offering the previous export's name.
        CMDialog1Save.FileName = ""
        ' Resume Next stays active through the save. A missing plot image or an unwritable
        ' path is reported in a message after the save attempt.
        On Error Resume Next
        CMDialog1Save.Title = My.Resources.MainMenu_Export_Plot
        CMDialog1Save.Filter = My.Resources.MainMenu_Bitmap____bmp____bmp
        CMDialog1Save.FilterIndex = 1
        CMDialog1Save.ShowDialog()
        ' A dialog error with this number jumps to the label and skips the export entirely.
        If Err.Number = 32755 Then GoTo 100
        ExportName = CMDialog1Save.FileName
        If ExportName = "" Then Exit Sub
        ' Lets pending window messages run, so the closed dialog is repainted away before the save
        ' starts.
        System.Windows.Forms.Application.DoEvents()
        ' Clears any earlier error so the check below reports only a failure from Save.
        Err.Clear()
        Pic1.Image.Save(ExportName, System.Drawing.Imaging.ImageFormat.Bmp)
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, My.Resources.MainMenu_Cannot_export)

100:        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Exports GridCR as comma-separated text, including its fixed header cells.
    ''' </summary>
    Public Sub MNUExportCom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUExportCom.Click
        Dim ExportName As String

        ' Task is compared with the strings "1" to "4". Any other value, and Case 4, goes straight
        ' to the dialog with no results check.
        Select Case Task
            Case CStr(1) 'Pipe Culvert
                ' And binds tighter than Or, so the export is blocked when there is no
                ' calculation, or when PCBut is checked and fewer than 2 points exist. With
                ' CurrentCalc 3, PCBut checked and NPoints 1, it is blocked. With PCBut unchecked,
                ' any point count passes.
                If CurrentCalc(Sc) = 0 Or PCBut.Checked And NPoints < 2 Then
                    Msg = My.Resources.MainMenu_Nothing_to_export_
                    MsgBox(Msg, MsgBoxStyle.Information, My.Resources.MainMenu_Cannot_export)
                    Exit Sub
                End If
            Case CStr(2) 'Channel Capacity
                If ChCurrentCalc(Sc) = 0 Or PCBut.Checked And ChNPoints < 2 Then
                    Msg = My.Resources.MainMenu_Nothing_to_export_
                    MsgBox(Msg, MsgBoxStyle.Information, My.Resources.MainMenu_Cannot_export)
                    Exit Sub
                End If
            Case CStr(3) 'Inlet Control Rating
                If InCurrentCalc(Sc) = 0 Or PCBut.Checked And InlNPoints < 2 Then
                    Msg = My.Resources.MainMenu_Nothing_to_export_
                    MsgBox(Msg, MsgBoxStyle.Information, My.Resources.MainMenu_Cannot_export)
                    Exit Sub
                End If
            Case CStr(4) 'PVC LINING
        End Select
        CMDialog1Save.FileName = ""
        On Error Resume Next
        CMDialog1Save.Title = My.Resources.MainMenu_Export_results_as_comma_delimited_file
        CMDialog1Save.Filter = My.Resources.MainMenu__txt_Files____txt
        CMDialog1Save.FilterIndex = 1
        CMDialog1Save.DefaultExt = "txt"
        CMDialog1Save.ShowDialog()
        If Err.Number = 32755 Then GoTo 105
        ExportName = CMDialog1Save.FileName
        ' An empty name exits before the wait cursor is set, so no cursor needs restoring on this
        ' path.
        If ExportName = "" Then
            On Error GoTo 0
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Err.Clear()
        ' Any save error is caught by Resume Next and reported on the next line instead of
        ' stopping the handler.
        GridCR.SaveGrid(ExportName, C1.Win.C1FlexGrid.FileFormatEnum.TextComma, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, My.Resources.MainMenu_Cannot_export)

105:        On Error GoTo 0

        ' Placed after the label so both the cancelled-dialog path and the save path restore the
        ' default cursor.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Identical to the comma export apart from the dialog title and the tab-delimited format.
    ''' </summary>
    Public Sub MNUExportTab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUExportTab.Click
        Dim ExportName As String

        Select Case Task
            Case CStr(1) 'Pipe Culvert
                If CurrentCalc(Sc) = 0 Or PCBut.Checked And NPoints < 2 Then
                    Msg = My.Resources.MainMenu_Nothing_to_export_
                    MsgBox(Msg, MsgBoxStyle.Information, My.Resources.MainMenu_Cannot_export)
                    Exit Sub
                End If
            Case CStr(2) 'Channel Capacity
                If ChCurrentCalc(Sc) = 0 Or PCBut.Checked And ChNPoints < 2 Then
                    Msg = My.Resources.MainMenu_Nothing_to_export_
                    MsgBox(Msg, MsgBoxStyle.Information, My.Resources.MainMenu_Cannot_export)
                    Exit Sub
                End If
            Case CStr(3) 'Inlet Control Rating
                If InCurrentCalc(Sc) = 0 Or PCBut.Checked And InlNPoints < 2 Then
                    Msg = My.Resources.MainMenu_Nothing_to_export_
                    MsgBox(Msg, MsgBoxStyle.Information, My.Resources.MainMenu_Cannot_export)
                    Exit Sub
                End If
            Case CStr(4) 'PVC LINING

        End Select
        CMDialog1Save.FileName = ""
        On Error Resume Next
        CMDialog1Save.Title = My.Resources.MainMenu_Export_grid_as_tab_delimited_file
        CMDialog1Save.Filter = My.Resources.MainMenu__txt_Files____txt
        CMDialog1Save.FilterIndex = 1
        CMDialog1Save.DefaultExt = "txt"
        CMDialog1Save.ShowDialog()
        If Err.Number = 32755 Then GoTo 105
        ExportName = CMDialog1Save.FileName
        If ExportName = "" Then
            On Error GoTo 0
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Err.Clear()
        GridCR.SaveGrid(ExportName, C1.Win.C1FlexGrid.FileFormatEnum.TextTab, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells)
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation, My.Resources.MainMenu_Cannot_export)

105:        On Error GoTo 0

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Public Sub MNUHELPAB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUHELPAB.Click
        HelpAbout.ShowDialog()
    End Sub

    Public Sub MNUhydroWEB_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUhydroWEB.Click
        ' Shell starts Explorer with the address and returns without waiting for the page to open.
        Shell("Explorer.exe http://www.vendor.example/stormwater", AppWinStyle.NormalFocus)
    End Sub

    Public Sub MNUIDFEastern_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUIDFEastern.Click
        ' The flag is set before the modal dialog opens, so the dialog sees it while it loads.
        ' Nothing here resets it when the dialog closes, and the view-only handler does not set
        ' it.
        ImPrinting = True
        IDFH35.ShowDialog()
    End Sub

    Public Sub MNUIDFView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUIDFView.Click

        IDFCOEFF.ShowDialog()
    End Sub

    Public Sub MNUIDFWestern_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUIDFWestern.Click
        ImPrinting = True
        IDFWEST.ShowDialog()
    End Sub

    Public Sub MNUMANUAL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim IExplore As String
        Dim IEPath As String

        ' The guide is looked for only beside the executable.
        IExplore = My.Application.Info.DirectoryPath & "\Civil_Express.pdf"

        If Not File.Exists(IExplore) Then
            MessageBox.Show(My.Resources.ExpressApp_Users_Guide_dosent_exist, My.Resources.ExpressApp_Warning, MessageBoxButtons.OK)
        Else
            Try
                ' Reads the default value of the App Paths key. If the key is absent, GetValue
                ' returns Nothing, and that value is assigned to the string.
                IEPath = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\IEXPLORE.EXE", "", Nothing)
                ' In Visual Basic, Nothing compares equal to an empty string, so both tests reject
                ' the same values. When no path is registered, nothing opens and no message is
                ' shown.
                If Not (Nothing = IEPath) And Not (String.Empty = IEPath) Then
                    ' Quotes already present in the registry value are trimmed and then
                    ' re-added around both paths, so spaces in either survive. Any launch
                    ' error is shown by the Catch.
                    Shell("""" & IEPath.Trim(""""c) & """ """ & IExplore & """", AppWinStyle.NormalFocus)
                End If

            Catch ex As Exception
                ' Catches errors from the registry read as well as from the launch.
                MessageBox.Show(ex.Message, My.Resources.ExpressApp_Warning, MessageBoxButtons.OK)
            End Try
        End If ' to check if pdf exists
    End Sub
End Class
