' Handles three buttons on the main menu whose behavior depends on the shared Task value (1 to 5),
' with per-scenario arrays indexed by Sc. ClearBut resets the current scenario's inputs for the
' active task and marks its results as not current. It then refreshes the display through
' ProfBut_ClickEvent and the task's report and grid routines. DiagBut redraws the task's plot from
' an unzoomed state. EGLBUT redraws only while the scenario's current-calculation flag is set, so
' it does nothing after a clear.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class MainMenu
	Inherits System.Windows.Forms.UserControl
#Region "Member variables"
#End Region
    ''' <summary>
    ''' Nothing changes unless the user answers Yes. Only entries at index Sc are reset, so other
    ''' scenarios keep their data. A Task outside 1 to 5 matches no case, but RunButClicked and
    ''' INeedSaved are still set.
    ''' </summary>
    Private Sub ClearBut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClearBut.Click
        Msg = My.Resources.Resources.ExpressApp_whether_Clear_data
        Beep()
        If MsgBox(Msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, (My.Resources.Resources.ExpressApp_Clear_Data)) = MsgBoxResult.Yes Then
            Select Case Task
                Case 1
                    INVD(Sc).EngValue = 0
                    RLC(Sc).EngValue = 0
                    SLINV(Sc) = 0
                    INVU(Sc).EngValue = 0
                    PRISE(Sc).EngValue = 0
                    LType(Sc) = ExpressEnums.EnumLType.NONE
                    PSPAN(Sc).EngValue = 0
                    ' NB is reset to 1, unlike the neighboring counts, which go to 0.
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
                    ' With this flag False, EGLBUT no longer plots for task 1 until a new
                    ' calculation sets it again.
                    CurrentCalc(Sc) = False
                    ' The ProfBut handler is called directly, after the values are reset, so its
                    ' display logic runs on the cleared inputs.
                    Call ProfBut_ClickEvent(ProfBut, New System.EventArgs())
                    ' The grid is cut to 3 rows and emptied before the report and grid-setup calls
                    ' rebuild its contents.
                    GridCR.Rows = 3
                    GridCR.Clear()
                    CulvReport()
                    CulvGridSet()
                    ZOOMOUTBUT.Enabled = False
                    ZOOMBUT.Enabled = False
                    REDRAW.Enabled = False
                    EGLBUT.Enabled = False
                    OutlineBut.Enabled = False
                Case 2
                    BWidth(Sc).Value = 0
                    SideSlopeL(Sc) = 0
                    SideSlopeR(Sc) = 0
                    DepthDia(Sc).Value = 0
                    ChInvEl(Sc).Value = 0
                    ChSLINV(Sc) = 0
                    ChNVC(Sc) = 0
                    ChQMIN(Sc).EngValue = 0
                    ChQMax(Sc).EngValue = 0
                    ChQINCR(Sc) = 0
                    ChNPoints = 0
                    ChCurrentCalc(Sc) = False
                    ' Task 1 has no SaveVariables call, but tasks 2 to 5 call it with Task and
                    ' their matching radio constant right after the reset.
                    SaveVariables(Task, CHANNEL_RADIO)
                    Call ProfBut_ClickEvent(ProfBut, New System.EventArgs())
                    GridCR.Rows = 3
                    GridCR.Clear()
                    ChannelReport()
                    ChannelGridSet()
                    ZOOMOUTBUT.Enabled = False
                    ZOOMBUT.Enabled = False
                    REDRAW.Enabled = False
                    EGLBUT.Enabled = False
                    OutlineBut.Enabled = False
                Case 3
                    InlNPoints = 0
                    InCurrentCalc(Sc) = False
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
                    SaveVariables(Task, INLET_RADIO)
                    ' ReDim without Preserve discards the previous inlet results and leaves each
                    ' array with one element, at index 0.
                    ReDim InlQ(0), InlQC(0), InlQBY(0), InlISpread(0), InlIDepth(0), InlGSpread(0), InlGDepth(0)
                    Call ProfBut_ClickEvent(ProfBut, New System.EventArgs())
                    GridCR.Rows = 3
                    GridCR.Clear()
                    InletReport()
                    InletGridSet()
                    ' Task 3 leaves EGLBUT and OutlineBut in their current state, unlike tasks 1,
                    ' 2 and 5.
                    ZOOMOUTBUT.Enabled = False
                    ZOOMBUT.Enabled = False
                    REDRAW.Enabled = False
                Case 4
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
                    SaveVariables(Task, HYD_RADIO)
                    ' HydNPoints was set to 0 above, so each array is recreated with the single
                    ' element 0. Moving this before that assignment would size the arrays from the
                    ' old count.
                    ReDim Hyd(HydNPoints), VOLIn(HydNPoints), HOut(HydNPoints), VolOut(HydNPoints), ReqStor(HydNPoints)
                    Call ProfBut_ClickEvent(ProfBut, New System.EventArgs())
                    ' Task 4 skips resizing GridCR and calls its grid setup before its report, the
                    ' reverse of the other cases.
                    HydGridSet()
                    HydReport()
                    ZOOMOUTBUT.Enabled = False
                    ZOOMBUT.Enabled = False
                    REDRAW.Enabled = False
                Case 5
                    WeirL(Sc).EngValue = 0
                    WeirD(Sc).EngValue = 0
                    Weira(Sc).EngValue = 0
                    WEIRZ(Sc) = 0
                    Weirx(Sc).EngValue = 0
                    WeirCoeff(Sc) = 0
                    WeirQMax(Sc).EngValue = 0
                    WeirQINCR(Sc) = 0
                    WeirNPoints = 0
                    SaveVariables(Task, WEIR_RADIO)
                    ' WeirNPoints is already 0, so every weir result array is recreated with one
                    ' element. Here, unlike tasks 2 to 4, the current-calculation flag is cleared
                    ' after SaveVariables runs.
                    ReDim WeirQ(WeirNPoints), WeirDepth(WeirNPoints), WeirTopWid(WeirNPoints), WeirArea(WeirNPoints), WeirVel(WeirNPoints), WeirEGL(WeirNPoints)
                    WeirCurrentCalc(Sc) = False
                    Call ProfBut_ClickEvent(ProfBut, New System.EventArgs())
                    GridCR.Rows = 3
                    GridCR.Clear()
                    WeirReport()
                    WeirGridSet()
                    ZOOMOUTBUT.Enabled = False
                    ZOOMBUT.Enabled = False
                    REDRAW.Enabled = False
                    EGLBUT.Enabled = False
                    OutlineBut.Enabled = False
            End Select
            ' Both flags are set after any confirmed clear, whatever the task.
            RunButClicked = False
            INeedSaved = True
        End If
    End Sub

    Private Sub DiagBut_ClickEvent(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles DiagBut.Click
        ' While Activating is set, the click is ignored and the zoom state is left unchanged.
        If Activating Then Exit Sub
        ' The zoom flags are cleared and the default cursor is restored before the task's plot
        ' routine runs.
        ZoomOn = False
        ImZoomed = False
        Me.Cursor = Cursors.Default

        Select Case Task
            Case 1
                Call PlotCulv()

            Case 2
                Call PlotChannel()

            Case 3
                Call PlotInlet()

            Case 4
                Call PlotHyd()

            Case 5
                Call PlotWeir()
        End Select

    End Sub

    ''' <summary>
    ''' Only tasks 1, 2 and 5 respond, and each plots only if its current-calculation flag for Sc is
    ''' True. Unlike DiagBut, it neither checks Activating nor resets the zoom flags or cursor.
    ''' </summary>
    Private Sub EGLBUT_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EGLBUT.Click
        Select Case Task
            Case 1
                If CurrentCalc(Sc) Then Call PlotCulv()

            Case 2
                If ChCurrentCalc(Sc) Then Call PlotChannel()

            Case 5
                If WeirCurrentCalc(Sc) Then Call PlotWeir()
        End Select
    End Sub

End Class
