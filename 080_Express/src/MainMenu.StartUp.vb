' Sets up the shared state for a new session and handles several main-menu events.
' InitializeAtStartUp assigns default design values and sizes the per-section arrays from Max, so
' it has to run before code indexes those arrays. IsEXPFilenameValid and IsCodeValid are
' standalone checks that return a Boolean without touching shared state. A file-system callback
' and a timer work together through the shared EXPFileChanged flag: the callback only raises the
' flag, and the timer tick asks the user whether to reload. The units menu switches
' UnitConvertersManager.IsSI and then refreshes the menu.
Imports System.IO
Imports ExpressEnums
Partial Public Class MainMenu
    Inherits System.Windows.Forms.UserControl


    Public Shared Sub InitializeAtStartUp()
        
        ' Max is the upper bound for the ReDims below, so each per-section array gets indices 0 to
        ' Max, which is two slots when Max is 1.
        Max = 1 'assume 1 cross section (multiple stations
        Call UpdateUnit()

        'mainmenu initialization
        SIFeet = 1
        GoMetric = False
        VD = 3
        MNPS = 12
        MXPS = 120
        OMIT21 = True
        OMIT27 = True
        OMIT33 = True

        MinSlope = 0.2
        CurbHeight = 0.5
        NVI = 0.016
        DesignD = 0.3

        Title = My.Resources.ExpressApp_New_hxp
        idftitle = My.Resources.ExpressApp_New_idf

        ' These arrays are sized by idf, not Max, so their upper bound follows whatever idf holds
        ' at this point.
        ReDim MIN5(idf)
        ReDim MIN15(idf)
        ReDim MIN30(idf)
        ReDim MIN60(idf)
        H35 = 0
        NOAA = 0 '//for the intensity of IDF after processing prjectdata
        idftype = EnumIDFType.ExpressApp_FHA

        ReDim CurrentCalc(Max)
        ReDim INVD(Max)
        ReDim INVU(Max)
        ReDim RLC(Max)
        ReDim SLINV(Max)
        ReDim PRISE(Max)
        ReDim PSPAN(Max)
        ReDim LType(Max)
        ReDim NB(Max)
        ReDim NVC(Max)
        ReDim INLEDGE(Max)
        ReDim TOPELEV(Max)
        ReDim TOPWIDTH(Max)
        ReDim CRESTWIDTH(Max)
        ReDim QMIN(Max)
        ReDim QMax(Max)
        ReDim QINCR(Max)
        ReDim QCH(Max)
        ReDim QTop(Max)
        ReDim QTotal(Max)
        ReDim StartHG(Max)
        ReDim InletControl(Max)
        ReDim InlControl(Max)
        ReDim JL(Max)
        ReDim HGDN(Max)
        ReDim HGUP(Max)
        ReDim HGJ(Max)
        ReDim EGD(Max)
        ReDim EGU(Max)
        ReDim EGJ(Max)
        ReDim HVDN(Max)
        ReDim HVUP(Max)
        ReDim SEUP(Max)
        ReDim SEDN(Max)
        ReDim ARDN(Max)
        ReDim ARUP(Max)
        ReDim VDN(Max)
        ReDim VUP(Max)
        ReDim NDepth(Max)
        ReDim DEPD(Max)
        ReDim DEPU(Max)
        ReDim CD(Max)
        ReDim HGJ2(Max)
        ReDim HGJ1(Max)
        ReDim HVJ2(Max)
        ReDim HVJ1(Max)

        '      This part is for STUDY INLET and Assume JMPLOC and JMPLEN
        ReDim JmpLoc(Max)
        ReDim JmpLen(Max)
        ReDim Jump(Max)

        'This part initializes the Centroid() array.
        ReDim Centroid(100)
        ' LoadCentroid must run after this ReDim, because a ReDim without Preserve clears the
        ' array and would wipe any values loaded earlier.
        Call LoadCentroid()
        'Calculate Circular Channel as Main Pipe
        ReDim ChCurrentCalc(Max)
        ReDim ChType(Max)
        ReDim BWidth(Max)
        ReDim SideSlopeL(Max)
        ReDim SideSlopeR(Max)
        ReDim DepthDia(Max)
        ReDim Sx(Max)
        ReDim Sw(Max)
        ReDim GutterWidth(Max)
        ReDim ChSLINV(Max)
        ReDim ChNVC(Max)
        ReDim ChMethod(Max)
        ReDim ChQMIN(Max)
        ReDim ChQMax(Max)
        ReDim ChQINCR(Max)
        ReDim ChKnownD(Max)
        ReDim ChInvEl(Max)
        ' This creates a three-dimensional array of 51 by 2 by (Max + 1) elements, because each
        ' bound is inclusive.
        ReDim StaEl(50, 1, Max)
        ReDim ChUNVC(50, Max)

        ' This part is for INLET DIAGRAM
        ReDim InCurrentCalc(Max)
        ReDim InlType(Max)
        ReDim INL(Max)
        ReDim INGS(Max)
        ReDim INSW(Max)
        ReDim INSX(Max)
        ReDim INTH(Max)
        ReDim INGW(Max)
        ReDim GAREA(Max)
        ReDim GTL(Max)
        ReDim GTW(Max)
        ReDim INLSAG(Max)
        ReDim DEPINL(Max)
        ReDim GUTTERNV(Max)
        ReDim InlMethod(Max)
        ReDim InlQMIN(Max)
        ReDim InlQMax(Max)
        ReDim InlMaxD(Max)
        ReDim QC(Max)
        ReDim QBY(Max)
        ReDim InletSpread(Max)
        ReDim InletDepth(Max)
        ReDim GutterSpread(Max)
        ReDim GutterDepth(Max)


        'HYDROLOGY INPUT
        ReDim HydCurrentCalc(Max)
        ReDim HydType(Max)
        ReDim AR(Max)
        ReDim CN(Max)
        ReDim CompCN(Max, 6)
        ReDim CompA(Max, 6)

        ReDim TcMethod(Max)
        ReDim TC(Max)
        ReDim DIST(Max)
        ReDim STDUR(Max)
        ReDim SHF(Max)
        ReDim FI(Max)
        ReDim QTarget(Max)
        ReDim DUR(Max)
        ReDim Hydro(Max)
        ReDim QPK(Max)
        ReDim TPK(Max)
        ReDim VOL(Max)
        'add support for Hyd 7 - Q peak: SCS - delaware method
        'DETENTION INPUT
        ReDim TOTP(Max)
        ReDim MSTOR(Max)
        ReDim Hyd(Max)
        ReDim VOLIn(Max)
        ReDim HOut(Max)
        ReDim VOLOut(Max)
        ReDim INTENS(Max)
        ReDim ReqStor(Max)
        ReDim SCSP(idf)
        ReDim SCS6(idf)
        ReDim PT(Max)
        PN = 2880 'PN increased from 1440 to 2880. Only changed in initial allocation. 
        StageMax = 10 'residential, mod and intense
        ' With StageMax at 10, the stage arrays have 11 elements, indexed 0 to 10.
        ReDim PStage(StageMax) '       PStage(i) percent of storage
        ReDim ReqDia(StageMax)
        ReDim ReqVel(StageMax)
        ReDim ReqTime(StageMax)
        ReDim OrifArea(StageMax)

        'This add for Delaware Dsign Tool DSU
        'This part is for SHEET FLOW
        ReDim SHEETNV(Max, 3)
        ReDim SHEETFL(Max, 3)
        ReDim SHEETPRECIP(Max, 3)
        ReDim SHEETSLOPE(Max, 3)

        'This part is for SHALLOW FLOW
        ReDim SHALLOWFL(Max, 3)
        ReDim SHALLOWSLOPE(Max, 3)
        ReDim SHALLOWVEL(Max, 3)

        'This part is for CHANNEL FLOW
        ReDim CHANNELAREA(Max, 3)
        ReDim CHANNELWP(Max, 3)
        ReDim CHANNELSLOPE(Max, 3)
        ReDim CHANNELNV(Max, 3)
        ReDim CHANNELFL(Max, 3)

        'This add weir flow
        ReDim BS(Max)
        ReDim HYL(Max)
        ReDim WeirType(Max)
        ReDim WeirMethod(Max)
        ReDim WeirL(Max)
        ReDim WeirD(Max)
        ReDim Weira(Max)
        ReDim Weirz(Max)
        ReDim Weirx(Max)
        ReDim WeirCoeff(Max)
        ReDim WeirCrest(Max)
        ReDim WeirCurrentCalc(Max)
        ReDim WeirQINCR(Max)
        ReDim WeirQMax(Max)
        ReDim WeirKnownD(Max)
    End Sub

    ''' <summary>
    ''' Returns True only for a non-empty name that ends in ".exp" and names an existing file. The
    ''' suffix test is case-sensitive, so "A.EXP" fails.
    ''' </summary>
    Public Shared Function IsEXPFilenameValid(ByVal EXPFullFilename As String) As Boolean
        Dim valid As Boolean = False

        If EXPFullFilename <> String.Empty Then
            If EXPFullFilename.EndsWith(".exp") Then
                valid = File.Exists(EXPFullFilename)
            End If
        End If

        Return valid
    End Function

    Public Shared Function IsCodeValid(ByVal nCode As ULong) As Boolean
        Dim bRtn As Boolean = False

        Dim sec As Long
        ' The reference instant is the standard epoch, so sec below counts whole seconds elapsed
        ' since that epoch in UTC.
        Dim reference As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0)
        Dim DTutc As DateTime = DateTime.UtcNow

        ' Ticks are 100-nanosecond units, so multiplying by 0.0000001 converts them to seconds.
        ' CLng then rounds to the nearest whole number, with halves going to the even value, so
        ' 25,000,000 ticks give 2.5 and then 2.
        sec = CLng((DTutc.Ticks - reference.Ticks) * 0.0000001)
        ' The "X" format gives uppercase hexadecimal without leading zeros.
        Dim sS As String = String.Format("{0:X}", sec)

        Dim cs As Char()
        cs = sS.ToCharArray()

        Dim cMap As Char() = {"9"c, "3"c, "8"c, "D"c, "2"c, "0"c, "F"c, "6"c, "A"c, "1"c, "C"c, "E"c, "4"c, "7"c, "B"c, "5"c}
        Dim nIDIdx As Integer() = {1, 5, 3, 7, 6, 4, 2, 0}
        Dim cDst As Char() = {"0"c, "0"c, "0"c, "0"c, "0"c, "0"c, "0"c, "0"c}

        Dim i As Integer
        For i = 0 To 7

            ' Each hex character is turned into a value from 0 to 15 that indexes cMap. Any other
            ' character falls back to index 0.
            Dim nCode1 As Integer = Asc(cs(i))
            Dim nIdx As Integer = 0
            If (nCode1 >= Asc("0") And nCode1 <= Asc("9")) Then
                nIdx = nCode1 - Asc("0")
            ElseIf (nCode1 >= Asc("A") And nCode1 <= Asc("F")) Then
                nIdx = nCode1 - Asc("A") + 10
            ElseIf (nCode1 >= Asc("a") And nCode1 <= Asc("f")) Then
                nIdx = nCode1 - Asc("a") + 10
            Else
                nIdx = 0
            End If
            ' The mapped character for source digit i goes to position nIDIdx(i) in cDst, which
            ' scrambles the digit order. For example, digit 0 lands in slot 1 and digit 7 lands in
            ' slot 0.
            cDst.SetValue(cMap(nIdx), nIDIdx(i))
        Next

        Dim cRtn As String = String.Format("{0:X}", nCode)
        Dim ds As Char() = cRtn.ToCharArray()

        ' The code needs more than six hex digits. Only three characters are compared, counted
        ' from the right: the fourth-last, second-last and last characters of each string. The
        ' other characters are not checked.
        If (ds.Length > 6) Then
            bRtn = (ds(ds.Length - 4) = cDst(cDst.Length - 4)) And (ds(ds.Length - 2) = cDst(cDst.Length - 2)) And (ds(ds.Length - 1) = cDst(cDst.Length - 1))
        End If

        Return bRtn
    End Function

    Private Sub ContextMenuUnitsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USCustomaryToolStripMenuItem.Click, SIToolStripMenuItem.Click
        ' Clicking the unit system that is already checked does nothing.
        If (sender.checked) Then Return
        If sender Is USCustomaryToolStripMenuItem Then
            Msg = My.Resources.mainmenu_Convert_data_
            Beep()
            ' If the user answers No, the handler returns before changing IsSI, so the unit system
            ' stays as it was.
            If MsgBox(Msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.mainmenu_Switch_to_US_Customary) <> MsgBoxResult.Yes Then Return
            UnitConvertersManager.IsSI = False
            Msg = My.Resources.mainmenu_System_units_conversion_successful__
            MsgBox(Msg, MsgBoxStyle.Information, My.Resources.mainmenu_Conversion_Complete)
        Else
            Msg = My.Resources.mainmenu_Convert_data_
            Beep()
            If MsgBox(Msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.mainmenu_Switch_to_SI_unit) <> MsgBoxResult.Yes Then Return
            UnitConvertersManager.IsSI = True
            Msg = My.Resources.mainmenu_System_units_conversion_successful__
            MsgBox(Msg, MsgBoxStyle.Information, My.Resources.mainmenu_Conversion_Complete)
        End If
        ' After IsSI changes, UpdateUnit and the Activated handler refresh the unit-dependent
        ' display.
        UpdateUnit()
        Call MainMenu_Activated(Me, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' This handler only sets the shared flag. Timer1_Tick does the prompting, so no dialog is
    ''' raised from inside the file-watcher event.
    ''' </summary>
    Public Shared Sub OnEXPFileChanged(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)
        EXPFileChanged = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' The prompt is shown only while the application's main form is the active form, so a
        ' change that happens while another window has focus waits until the user comes back.
        If (EXPFileChanged And (My.Application.ApplicationContext.MainForm Is Form.ActiveForm)) Then
            ' The timer is switched off while the dialog is open, so later ticks cannot stack up
            ' further prompts.
            Timer1.Enabled = False
            If MsgBox(My.Resources.The_project_you_are_editing_has_been_changed_on_disk__Would_you_like_to_reload_this_project_, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.File_Changed) = MsgBoxResult.Yes Then
                OpenFile()
                SetSectionBut()
                MainMenu_Activated(Me, New System.EventArgs)
                Me.Cursor = Cursors.Default
                ProgressBar.Value = ProgressBar.Minimum
            End If

            ' The flag is cleared whatever the user answers, so a declined reload is not asked
            ' again until the file changes once more.
            EXPFileChanged = False
            Timer1.Enabled = True
        End If

    End Sub

    Private Sub MNUHELPContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNUHELPContents.Click
        ' The help file is looked for in the application's install directory. If it is missing,
        ' the user sees a message and no viewer is opened.
        Dim pHelp As String = My.Application.Info.DirectoryPath + "\Civil_Express.chm"
        If Not File.Exists(pHelp) Then
            MsgBox(My.Resources.ExpressApp_Help_File_Not_Exist, MsgBoxStyle.Information, My.Resources.ExpressApp_Warning)
            Return
        End If
        Dim hwnd As Integer
        hwnd = Handle.ToInt32
        ' The window handle is passed as an Integer so the help viewer is tied to this control's
        ' window.
        HH_DISPLAY_Click(hwnd, pHelp)
    End Sub

End Class
