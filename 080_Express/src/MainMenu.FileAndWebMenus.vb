' Handles the main control's File, print and web menu commands, all working on the shared
' per-scenario arrays indexed by Sc and on the active Task (1 to 5). New and Open both ask first
' whether to save when INeedSaved is set, then reset or reload state and call MainMenu_Activated
' to redraw. The report print draws through the Printer object. The table print sends GridCR to a
' printer chosen by the user, switching the system default printer through SetSystemDefaultPrinter
' and switching it back afterward. Save and Save As pass the chosen path in FILN to SaveFile.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Security

Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid

Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl



    ''' <summary>
    ''' Resets the project to an empty state after two prompts: an optional save of pending changes,
    ''' then a confirmation that all data should be cleared.
    ''' </summary>
    Public Sub MNUNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUNew.Click
        If INeedSaved = True Then
            Msg = String.Format(My.Resources.MainMenu_Save_changes_to__0___, Title)
            ' Yes saves and then goes on to the clear-data prompt, No goes on without saving, and
            ' Cancel returns with nothing changed.
            Select Case MsgBox(Msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, My.Resources.MainMenu_Save_changes)
                Case MsgBoxResult.Yes
                    SaveFile()
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        Msg = My.Resources.ExpressApp_Clear_all_data_
        Beep()
        ' Declining here returns with no data cleared, but a save chosen in the first prompt has
        ' already been written.
        If MsgBox(Msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Resources.ExpressApp_Clear_Data) <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        INeedSaved = False
        Title = My.Resources.ExpressApp_New_hxp
        FILN = String.Empty
        CulvName = String.Empty
        ChannelName = String.Empty
        InletName = String.Empty
        HydName = String.Empty
        WeirName = String.Empty


        ' The arrays below are reset only at index Sc, so other scenarios keep their inputs. The
        ' point counts such as NPoints and ChNPoints are single values and are zeroed outright.
        INVD(Sc).EngValue = 0
        RLC(Sc).EngValue = 0
        SLINV(Sc) = 0
        INVU(Sc).EngValue = 0
        PRISE(Sc).EngValue = 0
        LType(Sc) = ExpressEnums.EnumLType.NONE
        PSPAN(Sc).EngValue = 0
        ' NB is the only count in this block reset to 1 instead of 0.
        NB(Sc) = 1
        NVC(Sc) = 0
        INLEDGE(Sc) = ExpressEnums.EnumINLEDGE.NONE
        TOPELEV(Sc).EngValue = 0
        TOPWIDTH(Sc).EngValue = 0
        CRESTWIDTH(Sc).EngValue = 0
        QMIN(Sc).EngValue = 0
        QMax(Sc).EngValue = 0
        QINCR(Sc).EngValue = 0
        StartHG(Sc) = ""
        NPoints = 0
        CurrentCalc(Sc) = False
        BWidth(Sc).Value = 0
        SideSlopeL(Sc) = 0
        SideSlopeR(Sc) = 0
        DepthDia(Sc).Value = 0
        ChSLINV(Sc) = 0
        ChNVC(Sc) = 0
        ChQMIN(Sc).EngValue = 0
        ChQMax(Sc).EngValue = 0
        ChQINCR(Sc) = 0
        ChNPoints = 0
        ChCurrentCalc(Sc) = False
        InlNPoints = 0
        InCurrentCalc(Sc) = False

        ' The inlet type goes back to the Sag member instead of NONE, unlike LType and INLEDGE
        ' above.
        INLSAG(Sc) = ExpressEnums.EnumINLSAG.ExpressApp_Sag
        INL(Sc).EngValue = 0
        INTH(Sc).EngValue = 0
        GAREA(Sc).EngValue = 0
        GTW(Sc).EngValue = 0
        GTL(Sc).EngValue = 0
        INSW(Sc) = 0
        INSX(Sc) = 0
        DEPINL(Sc).EngValue = 0
        INGW(Sc).EngValue = 0
        INGS(Sc) = 0
        GUTTERNV(Sc) = 0
        InlQMIN(Sc).EngValue = 0
        InlQMax(Sc).EngValue = 0

        ' ReDim without Preserve throws away the old results, and an upper bound of 0 leaves each
        ' inlet array with one zeroed element.
        ReDim InlQ(0), InlQC(0), InlQBY(0), InlISpread(0), InlIDepth(0), InlGSpread(0), InlGDepth(0)

        HydNPoints = 0
        HydCurrentCalc(Sc) = False
        AR(Sc).EngValue = 0
        CN(Sc) = 0
        ' Only row Sc of these arrays is zeroed, so other scenarios keep their values.
        For i As Integer = 0 To UBound(CompCN, 2)
            CompCN(Sc, i) = 0
            CompA(Sc, i).EngValue = 0
        Next
        TC(Sc) = 0
        STDUR(Sc) = 0
        QTarget(Sc).EngValue = 0
        ' HydNPoints was just set to 0, so each hydrograph array is rebuilt with a single element.
        ReDim Hyd(HydNPoints), VOLIn(HydNPoints), HOut(HydNPoints), VOLOut(HydNPoints), ReqStor(HydNPoints)

        WeirL(Sc).EngValue = 0
        WeirD(Sc).EngValue = 0
        Weira(Sc).EngValue = 0
        Weirz(Sc) = 0
        Weirx(Sc).EngValue = 0
        WeirCoeff(Sc) = 0
        WeirQMax(Sc).EngValue = 0
        WeirQINCR(Sc) = 0

        WeirNPoints = 0

        ' As with the hydrograph arrays, WeirNPoints of 0 leaves each weir result array with one
        ' element.
        ReDim WeirQ(WeirNPoints), WeirDepth(WeirNPoints), WeirTopWid(WeirNPoints), WeirArea(WeirNPoints), WeirVel(WeirNPoints), WeirEGL(WeirNPoints)

        ' ClearAllVariables runs after the field resets, and WeirCurrentCalc is cleared after it
        ' returns.
        ClearAllVariables()
        WeirCurrentCalc(Sc) = False
        ' The Activated handler is called directly so the control redraws from the cleared state.
        MainMenu_Activated(Me, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Asks to save pending changes, lets the user pick a project file, and loads it through
    ''' OpenFile. It then updates the section buttons and redraws.
    ''' </summary>
    Public Sub MNUOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUOpen.Click
        If INeedSaved = True Then
            Msg = String.Format(My.Resources.MainMenu_Save_changes_to__0___, Title)
            Select Case MsgBox(Msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, My.Resources.MainMenu_Save_changes)
                Case MsgBoxResult.Yes
                    SaveFile()
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        ' Both flags are reset before the file dialog appears, so they stay reset even if the
        ' dialog is then cancelled.
        INeedSaved = False
        RunButClicked = False

        ' Clearing the name first means an empty name after the dialog closes means nothing was
        ' chosen.
        CMDialog1Open.FileName = String.Empty
        ' Any exception inside this block, including one from OpenFile, ends the command with a
        ' message.
        Try
            CMDialog1Open.Title = My.Resources.MainMenu_Open_Project
            CMDialog1Open.Filter = My.Resources.MainMenu__hxp_Files____hxp
            CMDialog1Open.FilterIndex = 1
            CMDialog1Open.DefaultExt = "hxp"
            If CMDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            If CMDialog1Open.FileName = String.Empty Then Exit Sub
            ' FILN keeps the full path and Title only the name part; for example, C:\data\site.hxp
            ' gives the Title site.hxp.
            FILN = CMDialog1Open.FileName
            Title = Path.GetFileName(CMDialog1Open.FileName)
            OpenFile()

            SetSectionBut()

            MainMenu_Activated(Me, New System.EventArgs())

            ' The success path and the Catch both put the cursor and progress bar back to their
            ' idle state.
            Cursor = System.Windows.Forms.Cursors.Default

            ProgressBar.Value = ProgressBar.Minimum

        Catch ex As Exception
            Cursor = System.Windows.Forms.Cursors.Default
            ProgressBar.Value = ProgressBar.Minimum
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.MainMenu_Open_Project)
        End Try


    End Sub
    ''' <summary>
    ''' Prints a report for the active Task after checking that it has results, and lets the user
    ''' pick the printer first.
    ''' </summary>
    Public Sub MNUPrintReport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUPrintReport.Click, ReportToolStripMenuItem.Click
        ' A zoomed graph blocks printing, except for Task 3.
        If ImZoomed = True And Task <> 3 Then
            Msg = My.Resources.MainMenu_Cannot_print_while_zoomed__Reset_graph_and_try_again_
            MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
            Exit Sub
        End If
        ' Each task needs its own current-calculation flag for Sc. When PCBut is checked, it also
        ' needs at least two result points; Task 4 instead needs a QTarget above zero.
        Select Case Task
            Case 1
                If Not CurrentCalc(Sc) = True Or (PCBut.Checked = True And NPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
            Case 2
                If Not ChCurrentCalc(Sc) = True Or (PCBut.Checked = True And ChNPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
            Case 3
                If Not InCurrentCalc(Sc) = True Or (PCBut.Checked = True And InlNPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
            Case 4
                If Not HydCurrentCalc(Sc) = True Or (PCBut.Checked = True And QTarget(Sc).EngValue <= 0) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
            Case 5
                If Not WeirCurrentCalc(Sc) = True Or (PCBut.Checked = True And WeirNPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If

        End Select

        ImPrinting = True

        ' Until the error trap is switched off below, an error while the printer is being chosen
        ' jumps to errhandler, which only redraws the control.
        On Error GoTo errhandler

        ' ShowPrinter returns the chosen device, which SetDefaultPrinter applies, and PrintCancel
        ' reports whether the user cancelled.
        PrinterSelect.SetDefaultPrinter(PrinterSelect.ShowPrinter(Me.ParentForm, 0))

        ' On cancel, the flag is cleared and execution falls past End If into the errhandler
        ' block, which redraws the control.
        If PrinterSelect.PrintCancel = True Then
            PrinterSelect.PrintCancel = False
        Else
            Me.Refresh()
            ' Error trapping is turned off here, so a failure during printing raises normally
            ' instead of going to the cancel path.
            On Error GoTo 0
            Cursor = System.Windows.Forms.Cursors.WaitCursor


            ' Pen widths are chosen from printer resolution. At 1.0 twips per pixel,
            ' GridLineWidth, LineWidth and IntGridLineWidth are 8, 30 and 16. At 2.0 they are 4,
            ' 18 and 8, and at 5.0 they are 1, 9 and 1. Values such as 3.0, or those just above
            ' 1.2 and below 1.25, fall to Case Else and get 2, 12 and 1.
            Select Case Printer.TwipsPerPixelX
                Case Is <= 1.2
                    GridLineWidth = 8
                    LineWidth = 30
                    IntGridLineWidth = 16
                Case 1.25 To 2.5
                    GridLineWidth = 4
                    IntGridLineWidth = 8
                    LineWidth = 18
                Case Is >= 4.5

                    GridLineWidth = 1
                    IntGridLineWidth = 1
                    LineWidth = 9
                Case Else
                    GridLineWidth = 2
                    IntGridLineWidth = 1
                    LineWidth = 12
            End Select

            Select Case Task
                Case 1
                    PrintCulv()
                    Printer.EndDoc()
                Case 2
                    PrintChannel()
                    Printer.EndDoc()
                Case 3
                    PrintInlet()
                    Printer.EndDoc()
                Case 4
                    PrintHyd()
                    ' The hydrology report can gain one extra worksheet page, chosen by the
                    ' scenario's TcMethod. The page is added before EndDoc, so it belongs to the
                    ' same print job.
                    Select Case TcMethod(Sc)
                        Case ExpressEnums.EnumTcMethod.MainMenu_FAA
                            Msg = My.Resources.MainMenu_Include_FAA_Tc_Worksheet_
                            If MsgBox(Msg, vbYesNo, My.Resources.MainMenu_Hydraflow_Express_Extension) = vbYes Then
                                Printer.NewPage()
                                PRINTTR55.FAAPrint()
                            End If
                        Case ExpressEnums.EnumTcMethod.ExpressApp_TR55
                            Msg = My.Resources.MainMenu_Include_TR55_Tc_Worksheet_
                            If MsgBox(Msg, vbYesNo, My.Resources.MainMenu_Hydraflow_Express_Extension) = vbYes Then
                                Printer.NewPage()
                                PRINTTR55.TR55PRINT()
                            End If
                    End Select

                    Printer.EndDoc()
                Case 5
                    PrintWeir()
                    Printer.EndDoc()
            End Select


            Me.Refresh()
            Cursor = System.Windows.Forms.Cursors.Default
            ImPrinting = False
            Msg = My.Resources.ExpressApp_Printing_complete_
            MsgBox(Msg, vbInformation, My.Resources.MainMenu_Hydraflow_Express_Extension)
            ' Leaving here keeps a completed print from running the errhandler block.
            Exit Sub

        End If

errhandler:
        On Error GoTo 0
        'User pressed the Cancel button
        MainMenu_Activated(Me, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Prints the results grid GridCR under a title made from the task name and the date. The
    ''' system default printer is switched for the job and restored afterward.
    ''' </summary>
    Public Sub MNUPrintTable_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUPrintTable.Click, ResultsGridToolStripMenuItem.Click
        Dim ReportTitle As String
        Dim INTDEF As String

        ReportTitle = My.Resources.ExpressApp_Hydraflow_Express

        Select Case Task
            Case 1
                If Not CurrentCalc(Sc) = True Or (PCBut.Checked = True And NPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
                ' A name equal to the placeholder resource counts as unnamed, and a generic report
                ' suffix is used instead. Otherwise a name such as East gives the title "base -
                ' East".
                If CulvName <> My.Resources.MainMenu__Name_ Then
                    ReportTitle = String.Format("{0} - {1}", ReportTitle, CulvName)
                Else
                    ReportTitle = String.Format(My.Resources.MainMenu__0____Culvert_Report, ReportTitle)
                End If
            Case 2
                If Not ChCurrentCalc(Sc) = True Or (PCBut.Checked = True And ChNPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
                If ChannelName <> My.Resources.MainMenu__Name_ Then
                    ReportTitle = String.Format("{0} - {1}", ReportTitle, ChannelName)
                Else
                    ReportTitle = String.Format(My.Resources.MainMenu__0____Channel_Report, ReportTitle)
                End If
            Case 3
                If Not InCurrentCalc(Sc) = True Or (PCBut.Checked = True And InlNPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
                If InletName <> My.Resources.MainMenu__Name_ Then
                    ReportTitle += String.Format(" - {0}", InletName)
                Else
                    ReportTitle += My.Resources.MainMenu____Inlet_Report
                End If
            Case 4
                If Not HydCurrentCalc(Sc) = True Or (PCBut.Checked = True And QTarget(Sc).EngValue <= 0) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If
                If HydName <> My.Resources.MainMenu__Name_ Then
                    ReportTitle += String.Format(" - {0}", HydName)
                Else
                    ReportTitle += My.Resources.MainMenu____Hydrology_Report
                End If
            Case 5
                If Not WeirCurrentCalc(Sc) = True Or (PCBut.Checked = True And WeirNPoints < 2) Then
                    Msg = My.Resources.MainMenu_Nothing_to_print_
                    MsgBox(Msg, vbInformation, My.Resources.MainMenu_Cannot_Print)
                    Exit Sub
                End If

                If WeirName <> My.Resources.MainMenu__Name_ Then
                    ReportTitle += String.Format(" - {0}", WeirName)
                Else
                    ReportTitle += My.Resources.MainMenu____Weir_Report
                End If
        End Select

        ' Today's date is appended last, formatted with a pattern taken from the resources.
        ReportTitle += " - " & VB6.Format(Today, My.Resources.MainMenu_mm_d_yy)
        GridCR.PrintParameters.FooterFont = New Font(GridCR.PrintParameters.Footer.ToString(), 11)

        INTDEF = String.Empty

        ' SetSystemDefaultPrinter returns the previous default printer name, kept in INTDEF so it
        ' can be restored after the grid prints.
        INTDEF = SetSystemDefaultPrinter(PrinterSelect.ShowPrinter(Me.ParentForm, 0))

        ' PrintCancel is set inside SetSystemDefaultPrinter when the chosen device name is empty.
        If PrinterSelect.PrintCancel <> True Then

            GridCR.PrintGrid(ReportTitle, False, 0, 110, 200)
            SetSystemDefaultPrinter(INTDEF)

        End If
        ' The flag is cleared on both paths so the next print command starts with it false.
        PrinterSelect.PrintCancel = False
    End Sub
    ''' <summary>
    ''' Makes DeviceName the system default printer through the WMI Win32_Printer class and returns
    ''' the name of the printer that was default before the call. It returns an empty string when
    ''' DeviceName is empty or no printer reports itself as default.
    ''' </summary>
    Public Function SetSystemDefaultPrinter(ByVal DeviceName As String) As String
        Dim objPrinter As System.Management.ManagementObject
        Dim objListPrinter As System.Management.ManagementObjectSearcher
        Dim objCol As System.Management.ManagementObjectCollection

        Dim strDefaultPrinter As String = String.Empty

        PrinterSelect.PrintCancel = False

        ' An empty device name is treated as a cancelled printer dialog, and WMI is not queried.
        If DeviceName = String.Empty Then
            PrinterSelect.PrintCancel = True
            Return String.Empty
        End If
        ' A ManagementObjectSearcher object is used to find the
        ' current default printer.
        objListPrinter = New ManagementObjectSearcher("SELECT * FROM Win32_Printer")
        objCol = objListPrinter.Get()
        ' If more than one printer reported Default, the last one seen would win.
        For Each objPrinter In objCol
            If CBool(objPrinter("Default")) Then
                strDefaultPrinter = objPrinter("Name").ToString()
            End If
        Next

        ' The same collection is searched for the
        ' specified printer.
        For Each objPrinter In objCol
            ' The name comparison ignores case. If no printer matches, the default stays as it
            ' was, but the old default name is still returned.
            If String.Compare(objPrinter("Name").ToString(), DeviceName, True) = 0 Then
                ' Set the specified printer as the default.
                objPrinter.InvokeMethod("SetDefaultPrinter", Nothing)
                Exit For
            End If
        Next
        ' The collection and searcher are released before returning, and only on the normal path.
        objCol.Dispose()
        objListPrinter.Dispose()
        Return strDefaultPrinter
    End Function

    ''' <summary>
    ''' Saves to the current file and then redraws the control.
    ''' </summary>
    Public Sub MNUSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUSave.Click
        SaveFile()
        MainMenu_Activated(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Lets the user choose a save path, then saves under it. Title keeps the full path here, where
    ''' Open keeps only the file name.
    ''' </summary>
    Public Sub MNUSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUSaveAs.Click
        CMDialog1Save.FileName = String.Empty
        ' Errors from the dialog are ignored here and tested through Err.Number just below.
        On Error Resume Next
        CMDialog1Save.Title = My.Resources.MainMenu_Save_Project_As___
        CMDialog1Save.Filter = My.Resources.MainMenu__hxp_Files____hxp
        CMDialog1Save.FilterIndex = 1

        CMDialog1Save.DefaultExt = "hxp"
        CMDialog1Save.ShowDialog()
        ' An Err.Number of 32755 after the dialog jumps to label 100, which exits without saving.
        If Err.Number = 32755 Then GoTo 100
        ' An empty name means no file was chosen, so nothing is saved.
        If CMDialog1Save.FileName = String.Empty Then Exit Sub
        ' Normal error handling is restored before the save, so a failure in SaveFile is raised.
        On Error GoTo 0
        FILN = CMDialog1Save.FileName
        Title = CMDialog1Save.FileName
        SaveFile()
        Exit Sub
100:
        On Error GoTo 0

    End Sub

    Public Sub MNUSCSPrecip_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUSCSPrecip.Click
        SCSPrecip.ShowDialog()
    End Sub

    Public Sub MNUWebHomePage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUWebHomePage.Click
        Dim Success As Integer
        ' InternetAutodial is called before the browser starts, and the result it stores in
        ' Success is not checked.
        Success = InternetAutodial(1, 0)

        ' The address goes to Explorer.exe as a command-line argument, and the new window gets
        ' focus.
        Shell("Explorer.exe http://www.vendor.example", AppWinStyle.NormalFocus)
    End Sub

    Public Sub MNUWebTechSupport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUWebTechSupport.Click
        Dim Success As Integer
        Success = InternetAutodial(1, 0)

        Shell("Explorer.exe http://www.vendor.example/technicalsupport.html", AppWinStyle.NormalFocus)
    End Sub

    Public Sub MNUWebUpdateCheck_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MNUWebUpdateCheck.Click
        DownloadForm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Redraws the graph for Tasks 1, 2 and 5 when the scenario has current results. Tasks 3 and 4
    ''' have no case, so the button does nothing for them.
    ''' </summary>
    Private Sub OutlineBut_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OutlineBut.Click
        Select Case Task
            Case 1
                If CurrentCalc(Sc) = True Then PlotCulv()
            Case 2
                If ChCurrentCalc(Sc) = True Then PlotChannel()

            Case 5
                If WeirCurrentCalc(Sc) = True Then PlotWeir()
        End Select
    End Sub

End Class
