''' <summary>
''' Loads and saves the whole working document of every tab as a sequential text file on VB file
''' number 1. OpenFile and SaveFile mirror each other and must read and write the same fields in the
''' same order. SaveFile writes a marker line, a units flag and then, per tab, a header line, a name
''' line and label/value lines; OpenFile reads each label into a scratch string and keeps the value.
''' Tabs with several alternative sets are saved from per-set arrays and loaded one set at a time
''' through the Sc working fields, with SaveVariables and RecoverVariables passing data between
''' them. Both routines switch off the MainMenu file watcher and its timer while they run, point it
''' at FILN again when they succeed, and send runtime errors to label 4.
''' </summary>
Module FileModule

''' <summary>
''' Reads the file named by FILN, which must be set before the call, into the global working
''' variables. It ends in one of two ways: the document is loaded with FILN and Title kept, or a
''' message is shown and FILN is cleared and Title reset. The second happens on a unit mismatch or
''' on any runtime error.
''' </summary>
Public Sub OpenFile()
    ' Units flag stored in the file, compared below with the current system units.
    Dim Metric As Boolean
    ' Scratch target for the marker, header and label fields, which are read and thrown away; only
    ' its first read is examined.
    Dim FileType As String
    Dim tmpStr As String
    ' kk only receives section numbers from the file so that they are skipped; the loop counter
    ' alone decides the slot.
    Dim i As Short, j As Short, k As Short, kk As Short
    ' n walks the three hydrology sets; m walks the sub-rows and the weir sets.
    Dim n As Short, m As Short

    tmpStr = String.Empty
    FileType = String.Empty

    ' With raising turned off, no change event for the previous file runs during the load.
    ' Removing the handler here keeps it attached exactly once after the AddHandler at the end of
    ' a successful load.
    If (MainMenu.GetCurrentInstance.FileSystemWatcher1.EnableRaisingEvents = True) Then
        MainMenu.GetCurrentInstance().FileSystemWatcher1.EnableRaisingEvents = False
        RemoveHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        ' Timer1 is stopped with the watcher and restarted with it at the end.
        MainMenu.GetCurrentInstance.Timer1.Enabled = False
        MainMenu.EXPFileChanged = False
    End If

    ' The progress bar runs from 0 to 100 and is stepped at tab boundaries: 20, then 20 to 40
    ' through the station rows, then 60, 80, 90 and 100.
    MainMenu.GetCurrentInstance.Cursor = Cursors.WaitCursor
    MainMenu.GetCurrentInstance().ProgressBar.Minimum = 0
    MainMenu.GetCurrentInstance().ProgressBar.Maximum = 100
    MainMenu.GetCurrentInstance().ProgressBar.Value = 0

    ' From here any runtime error jumps to label 4, including a read past the end of a short or
    ' foreign file, or a value that will not convert to its variable's type.
    On Error GoTo 4

    ' File number 1 is fixed, and every exit path closes it with FileClose(). With no arguments,
    ' FileClose closes all files opened through FileOpen.
    FileOpen(1, FILN, OpenMode.Input)
    ' The first field tells the two layouts apart. Either it is the marker SaveFile writes first,
    ' or it is anything else, which is handled as the HEW layout.
    Input(1, FileType)

    ' The marker must match SaveFile's first line character for character. Otherwise a file
    ' written by SaveFile would be read with the single-set HEW layout, and every later field
    ' would land in the wrong place.
    If (FileType = "Hydraflow Express for AutoCAD Civil 3D 2010") Then
        ' Consumes the label of the units line; the flag itself follows.
        Input(1, FileType)
        Input(1, Metric)

        '
        'Culvert tab
        '
        If (Metric <> UnitConvertersManager.IsSI) Then
            ' Example: with SI selected (IsSI True) and a file flagged False, the first message is
            ' chosen and tells the user to switch to US Customary. No value is converted in either
            ' case.
            If (UnitConvertersManager.IsSI = True) Then
                '
                'File is not in SI. We want SI.
                '
                Msg = String.Format(My.Resources.FileModule__0__is_in_US_Customary_units__You_must_first_change_the_system_units_to_US_Customary_from_the_Options_menu_, FILN)
            Else
                '
                'File is not in US Customary. We want US Customary.
                '
                Msg = String.Format(My.Resources.FileModule__0__is_in_SI_units__You_must_first_change_the_system_units_to_SI_from_the_Options_menu_, FILN)
            End If

            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.FileModule_Incompatible_unit_title)
            ' The rejected file is dropped and the title goes back to the new-document name.
            FILN = String.Empty
            Title = My.Resources.ExpressApp_New_hxp

            FileClose()

            MainMenu.GetCurrentInstance.Cursor = Cursors.Default
            MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum

            ' Returns without re-arming the watcher; it stays off until the next successful open
            ' or save.
            Exit Sub
        End If

        ' Clearing comes after the units check, so a rejected file returns before this and leaves
        ' the data already in memory as it was.
        ClearAllVariables()

        ' Each value line is read as two fields: the label goes into FileType and is ignored, and
        ' the value goes into the variable. A file with one field fewer therefore shifts every
        ' later read.
        Input(1, FileType)
        Input(1, CulvName)

        Input(1, FileType)
        ' Every field this routine reads lands in index Sc, the same slot SaveFile writes the
        ' culvert values and station rows from.
        Input(1, INVD(Sc).Value)
        Input(1, FileType)
        Input(1, INVU(Sc).Value)

        Input(1, FileType)
        Input(1, RLC(Sc).Value)
        Input(1, FileType)
        Input(1, SLINV(Sc))

        Input(1, FileType)
        Input(1, PRISE(Sc).Value)
        Input(1, FileType)
        Input(1, PSPAN(Sc).Value)
        Input(1, FileType)
        Input(1, tmpStr)
        ' Enum fields are saved as names by EnumToString and turned back here by StringToEnum,
        ' using the same enum type and the same False flag as the save.
        LType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumLType), tmpStr, False)
        Input(1, FileType)
        Input(1, NB(Sc))
        Input(1, FileType)
        Input(1, NVC(Sc))

        Input(1, FileType)
        Input(1, tmpStr)
        INLEDGE(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumINLEDGE), tmpStr, False)

        Input(1, FileType)
        Input(1, TOPELEV(Sc).Value)
        Input(1, FileType)
        Input(1, TOPWIDTH(Sc).Value)
        Input(1, FileType)
        Input(1, CRESTWIDTH(Sc).Value)
        Input(1, FileType)
        Input(1, QMIN(Sc).Value)
        Input(1, FileType)
        Input(1, QMax(Sc).Value)
        Input(1, FileType)
        Input(1, QINCR(Sc).Value)
        Input(1, FileType)
        Input(1, tmpStr)
        ' The tailwater start is saved as invariant-culture text. Text matching one of the four
        ' resource keys is replaced with that key's string for the current UI culture; any other
        ' text is kept exactly as read.
        Select Case tmpStr
            Case My.Resources.ResourceManager.GetString("ExpressApp_Crown", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp_Crown
            Case My.Resources.ResourceManager.GetString("ExpressApp_Normal", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp_Normal
            Case My.Resources.ResourceManager.GetString("ExpressApp__dc_D__2", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp__dc_D__2
            Case My.Resources.ResourceManager.GetString("ExpressApp_Critical", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp_Critical
            Case Else
                StartHG(Sc) = tmpStr
        End Select

        MainMenu.GetCurrentInstance().ProgressBar.Value = 20

        '
        'Channel tab
        '
        Input(1, FileType)
        Input(1, ChannelName)
        Input(1, FileType)
        Input(1, tmpStr)
        ' Channel type is read once, before the six sets. Its radio index is used afterwards to
        ' choose which set RecoverVariables is called with.
        ChType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumChType), tmpStr, False)

        ' Six channel sets, 0 to 5, each read into the same Sc fields. They come in the order
        ' SaveFile writes its CHANNEL_ arrays for k from 0 to 5.
        For i = 0 To 5
            Input(1, FileType)
            Input(1, ChInvEl(Sc).Value)
            Input(1, FileType)
            Input(1, BWidth(Sc).Value)
            Input(1, FileType)
            Input(1, SideSlopeL(Sc))
            Input(1, FileType)
            Input(1, SideSlopeR(Sc))
            Input(1, FileType)
            Input(1, DepthDia(Sc).Value)
            Input(1, FileType)
            Input(1, Sx(Sc))
            Input(1, FileType)
            Input(1, Sw(Sc))
            Input(1, FileType)
            Input(1, GutterWidth(Sc).Value)
            Input(1, FileType)
            Input(1, ChSLINV(Sc))
            Input(1, FileType)
            Input(1, ChNVC(Sc))
            Input(1, FileType)
            Input(1, tmpStr)
            ChMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumChMethod), tmpStr, False)
            Input(1, FileType)
            Input(1, ChQMIN(Sc).Value)
            Input(1, FileType)
            Input(1, ChQMax(Sc).Value)
            Input(1, FileType)
            Input(1, ChQINCR(Sc))
            Input(1, FileType)
            Input(1, ChKnownD(Sc).Value)

            ' Each set goes to SaveVariables with its index before the next pass overwrites the Sc
            ' fields.
            SaveVariables(2, i)
        Next i

        ' Fifty-one station rows, j from 0 to 50, each a label and three values. Progress goes
        ' from 20 + CInt(0) = 20 to 20 + CInt(50 * 0.4) = 40; at j = 25 it is 30.
        For j = 0 To 50
            MainMenu.GetCurrentInstance().ProgressBar.Value = 20 + CInt(j * 0.4)
            Input(1, FileType)
            Input(1, StaEl(j, 0, Sc).Value)
            Input(1, StaEl(j, 1, Sc).Value)
            Input(1, ChUNVC(j, Sc))
        Next j

        ' After the loop the Sc fields hold set 5. RecoverVariables is then called for tab 2 with
        ' the index GetRadioIndex returns for the loaded channel type.
        RecoverVariables(2, MainMenu.GetCurrentInstance.GetRadioIndex(2, ChType(Sc)))

        '
        'Inlets tab
        '
        Input(1, FileType)
        Input(1, InletName)
        Input(1, FileType)
        Input(1, tmpStr)
        InlType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumInlType), tmpStr, False)
        ' Six inlet sets follow the channel pattern of read, SaveVariables per index, then
        ' RecoverVariables for the loaded inlet type, using tab number 3.
        For k = 0 To 5
            Input(1, FileType)
            Input(1, INL(Sc).Value)
            Input(1, FileType)
            Input(1, INGS(Sc))
            Input(1, FileType)
            Input(1, INSW(Sc))
            Input(1, FileType)
            Input(1, INSX(Sc))
            Input(1, FileType)
            Input(1, INTH(Sc).Value)
            Input(1, FileType)
            Input(1, INGW(Sc).Value)
            Input(1, FileType)
            Input(1, GAREA(Sc).Value)
            Input(1, FileType)
            Input(1, GTL(Sc).Value)
            Input(1, FileType)
            Input(1, GTW(Sc).Value)
            Input(1, FileType)
            Input(1, tmpStr)
            INLSAG(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumINLSAG), tmpStr, False)
            Input(1, FileType)
            Input(1, DEPINL(Sc).Value)
            Input(1, FileType)
            Input(1, GUTTERNV(Sc))
            Input(1, FileType)
            Input(1, tmpStr)
            InlMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumInlMethod), tmpStr, False)
            Input(1, FileType)
            Input(1, InlQMIN(Sc).Value)
            Input(1, FileType)
            Input(1, InlQMax(Sc).Value)
            Input(1, FileType)
            Input(1, InlMaxD(Sc).Value)

            SaveVariables(3, k)
        Next k

        RecoverVariables(3, MainMenu.GetCurrentInstance().GetRadioIndex(3, InlType(Sc)))

        MainMenu.GetCurrentInstance().ProgressBar.Value = 60

        '
        'Hydrology tab
        '
        Input(1, FileType)
        Input(1, HydName)
        Input(1, FileType)
        Input(1, tmpStr)
        HydType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumHydType), tmpStr, False)

        ' Three hydrology sets, n from 0 to 2, in the order SaveFile writes its HYD_ arrays for i
        ' from 0 to 2.
        For n = 0 To 2

            Input(1, FileType)
            Input(1, AR(Sc).Value)
            Input(1, FileType)
            Input(1, CN(Sc))
            Input(1, FileType)

            Input(1, tmpStr)
            TcMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumTcMethod), tmpStr, False)

            Input(1, FileType)
            Input(1, TC(Sc))
            Input(1, FileType)

            Input(1, tmpStr)
            DIST(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumDIST), tmpStr, False)

            Input(1, FileType)
            Input(1, STDUR(Sc))
            Input(1, FileType)
            Input(1, SHF(Sc))
            Input(1, FileType)
            Input(1, FI(Sc))
            Input(1, FileType)
            Input(1, QTarget(Sc).Value)
            Input(1, FileType)
            Input(1, BS(Sc))
            Input(1, FileType)
            Input(1, HYL(Sc).Value)
            ' Consumes the composite header line. The six composite rows after it have no label
            ' field, only an area and a CN or C value each.
            Input(1, FileType)
            For m = 1 To 6
                Input(1, CompA(Sc, m).Value)
                Input(1, CompCN(Sc, m))
            Next m
            ' Two header lines follow each other in the file, the TR55 Tc data line and the Sheet
            ' flow line; these two reads consume them.
            Input(1, FileType)
            Input(1, FileType)
            For m = 1 To 3
                Input(1, FileType)
                ' This is the section number SaveFile writes. It is read into kk and not used, so
                ' sections are taken strictly in file order as slots 1 to 3.
                Input(1, kk)
                Input(1, FileType)
                Input(1, SHEETNV(Sc, m))
                Input(1, FileType)
                Input(1, SHEETFL(Sc, m).Value)
                Input(1, FileType)
                Input(1, SHEETPRECIP(Sc, m).Value)
                Input(1, FileType)
                Input(1, SHEETSLOPE(Sc, m))
            Next m
            ' Consumes the Shallow concentrated header.
            Input(1, FileType)
            For m = 1 To 3
                Input(1, FileType)
                Input(1, kk)
                Input(1, FileType)
                Input(1, SHALLOWFL(Sc, m).Value)
                Input(1, FileType)
                Input(1, SHALLOWSLOPE(Sc, m))
                Input(1, FileType)

                Input(1, tmpStr)
                SHALLOWVEL(Sc, m) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumSHALLOWVEL), tmpStr, False)

            Next m
            ' Consumes the Channel header of the TR55 block.
            Input(1, FileType)
            For m = 1 To 3
                Input(1, FileType)
                Input(1, kk)
                Input(1, FileType)
                Input(1, CHANNELAREA(Sc, m).Value)
                Input(1, FileType)
                Input(1, CHANNELWP(Sc, m).Value)
                Input(1, FileType)
                Input(1, CHANNELSLOPE(Sc, m))
                Input(1, FileType)
                Input(1, CHANNELNV(Sc, m))
                Input(1, FileType)
                Input(1, CHANNELFL(Sc, m).Value)
            Next m

            ' Stores this hydrology set under index n before the next pass reads over the Sc
            ' fields.
            SaveVariables(4, n)

        Next n

        ' RecoverVariables for tab 4 with the radio index of the loaded hydrograph type; the
        ' SaveVariables call below uses that same index.
        RecoverVariables(4, MainMenu.GetCurrentInstance().GetRadioIndex(4, HydType(Sc)))

        MainMenu.GetCurrentInstance().ProgressBar.Value = 80

        'The next line resets the settings from [my tab] that were not read in from the file
        SaveVariables(4, MainMenu.GetCurrentInstance().GetRadioIndex(4, HydType(Sc)))


        '
        'Weir tab
        '
        Input(1, FileType)
        Input(1, WeirName)
        Input(1, FileType)
        Input(1, tmpStr)
        WeirType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirType), tmpStr, False)
        ' Weir type is read once; the crest type is read inside the loop, once for each of the six
        ' sets.
        For m = 0 To 5
            Input(1, FileType)
            Input(1, tmpStr)
            WeirCrest(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirCrest), tmpStr, False)
            Input(1, FileType)
            Input(1, WeirL(Sc).Value)
            Input(1, FileType)
            Input(1, WeirD(Sc).Value)
            Input(1, FileType)
            Input(1, Weira(Sc).Value)
            Input(1, FileType)
            Input(1, Weirz(Sc))
            Input(1, FileType)
            Input(1, Weirx(Sc).Value)
            Input(1, FileType)
            Input(1, WeirCoeff(Sc))
            Input(1, FileType)
            Input(1, tmpStr)
            WeirMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirMethod), tmpStr, False)
            Input(1, FileType)
            Input(1, WeirQMax(Sc).Value)
            Input(1, FileType)
            Input(1, WeirQINCR(Sc))
            Input(1, FileType)
            Input(1, WeirKnownD(Sc).Value)

            SaveVariables(5, m)

        Next m

        MainMenu.GetCurrentInstance().ProgressBar.Value = 90

        ' As with the other tabs, the weir set for the loaded weir type's radio index is recovered
        ' after all six are stored.
        RecoverVariables(5, MainMenu.GetCurrentInstance().GetRadioIndex(5, WeirType(Sc)))

        '
        'Rainfall tab
        '
        Input(1, FileType)
        ' Rainfall block: title, a units flag, the IDF type name, then 32 values. They come in
        ' four groups of eight, B, D, E and F, each in suffix order 1, 2, 3, 5, 10, 25, 50, 100.
        Input(1, IDFTITLE)
        ' GoMetric takes the flag SaveFile writes from IsSI; unlike the header flag, it is not
        ' compared with the current units.
        Input(1, GoMetric)
        Input(1, tmpStr)
        IDFType = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumIDFType), tmpStr, False)
        Input(1, B1.Value)
        Input(1, B2.Value)
        Input(1, B3.Value)
        Input(1, B5.Value)
        Input(1, B10.Value)
        Input(1, B25.Value)
        Input(1, B50.Value)
        Input(1, B100.Value)
        Input(1, D1.Value)
        Input(1, D2.Value)
        Input(1, D3.Value)
        Input(1, D5.Value)
        Input(1, D10.Value)
        Input(1, D25.Value)
        Input(1, D50.Value)
        Input(1, D100.Value)
        Input(1, E1.Value)
        Input(1, E2.Value)
        Input(1, E3.Value)
        Input(1, E5.Value)
        Input(1, E10.Value)
        Input(1, E25.Value)
        Input(1, E50.Value)
        Input(1, E100.Value)
        Input(1, F1.Value)
        Input(1, F2.Value)
        Input(1, F3.Value)
        Input(1, F5.Value)
        Input(1, F10.Value)
        Input(1, F25.Value)
        Input(1, F50.Value)
        Input(1, F100.Value)

        'The next lines are for WinHEC databases 5 to 60 minutes.
        For i = 1 To IDF
            ' Each of the IDF rows holds four values with no label. The file stores no row count,
            ' so load and save must run with the same IDF; an IDF below 1 skips these rows
            ' altogether.
            Input(1, MIN5(i).Value)
            Input(1, MIN15(i).Value)
            Input(1, MIN30(i).Value)
            Input(1, MIN60(i).Value)
        Next i

        ' Consumes the precipitation header line that SaveFile writes between the two blocks of
        ' IDF rows.
        Input(1, FileType)
        For i = 1 To IDF
            ' Two values per row, again for IDF rows.
            Input(1, SCSP(i).Value)
            Input(1, SCS6(i).Value)
        Next i

        MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Maximum

        ' File 1 is closed before the watcher is pointed at it again.
        FileClose()

        MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum
        MainMenu.GetCurrentInstance.Cursor = Cursors.Default

        ' The caption uses Title, which the success path leaves as the caller set it.
        CType(MainMenu.GetCurrentInstance, UserControl).Text = String.Format(My.Resources.FileModule_Hydraflow_Express____0_, Title)
        INeedSaved = False

        ' FileInfo splits FILN into directory and file name, so the watcher covers only this one
        ' file. A path the watcher rejects raises here and jumps to label 4.
        Dim ExpressFileInfo As New System.IO.FileInfo(FILN)
        MainMenu.GetCurrentInstance().FileSystemWatcher1.Path = ExpressFileInfo.DirectoryName
        MainMenu.GetCurrentInstance().FileSystemWatcher1.Filter = ExpressFileInfo.Name

        ' The handler is attached before raising is enabled and the timer started, restoring what
        ' was removed at the top.
        AddHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        MainMenu.GetCurrentInstance.FileSystemWatcher1.EnableRaisingEvents = True
        MainMenu.GetCurrentInstance.Timer1.Enabled = True
        ' Exit Sub keeps the success path from falling into the handler at label 4.
        Exit Sub

    Else
        'HEW file

        If (UnitConvertersManager.IsSI = True) Then
            'File is not in US Customary.  We want US Customary
            Msg = String.Format(My.Resources.FileModule__0__is_in_US_Customary_units__You_must_first_change_the_system_units_to_US_Customary_from_the_Options_menu_, FILN)
            ' A file without the marker carries no units flag and is taken as US Customary, so it
            ' is refused whenever SI is selected.
            MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.FileModule_Incompatible_unit_title)
            Title = My.Resources.ExpressApp_New_hxp
            FILN = String.Empty

            FileClose()

            MainMenu.GetCurrentInstance.Cursor = Cursors.Default
            MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum
            Exit Sub
        End If

        ClearAllVariables()

        ' Reading continues from the second field of the file, because the marker check consumed
        ' the first. The culvert part has the same layout as in the marker branch.
        Input(1, FileType)
        Input(1, CulvName)

        Input(1, FileType)
        Input(1, INVD(Sc).Value)
        Input(1, FileType)
        Input(1, INVU(Sc).Value)

        Input(1, FileType)
        Input(1, RLC(Sc).Value)
        Input(1, FileType)
        Input(1, SLINV(Sc))

        Input(1, FileType)
        Input(1, PRISE(Sc).Value)
        Input(1, FileType)
        Input(1, PSPAN(Sc).Value)
        Input(1, FileType)
        Input(1, tmpStr)
        LType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumLType), tmpStr, False)
        Input(1, FileType)
        Input(1, NB(Sc))
        Input(1, FileType)
        Input(1, NVC(Sc))

        Input(1, FileType)
        Input(1, tmpStr)
        INLEDGE(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumINLEDGE), tmpStr, False)

        Input(1, FileType)
        Input(1, TOPELEV(Sc).Value)
        Input(1, FileType)
        Input(1, TOPWIDTH(Sc).Value)
        Input(1, FileType)
        Input(1, CRESTWIDTH(Sc).Value)
        Input(1, FileType)
        Input(1, QMIN(Sc).Value)
        Input(1, FileType)
        Input(1, QMax(Sc).Value)
        Input(1, FileType)
        Input(1, QINCR(Sc).Value)
        Input(1, FileType)
        Input(1, tmpStr)

        ' Same culture mapping of the tailwater text as in the marker branch.
        Select Case tmpStr
            Case My.Resources.ResourceManager.GetString("ExpressApp_Crown", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp_Crown
            Case My.Resources.ResourceManager.GetString("ExpressApp_Normal", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp_Normal
            Case My.Resources.ResourceManager.GetString("ExpressApp__dc_D__2", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp__dc_D__2
            Case My.Resources.ResourceManager.GetString("ExpressApp_Critical", System.Globalization.CultureInfo.InvariantCulture)
                StartHG(Sc) = My.Resources.ExpressApp_Critical
            Case Else
                StartHG(Sc) = tmpStr
        End Select

        MainMenu.GetCurrentInstance().ProgressBar.Value = 20

        '
        'Channel tab
        '
        Input(1, FileType)
        Input(1, ChannelName)
        Input(1, FileType)
        Input(1, tmpStr)
        ChType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumChType), tmpStr, False)
        ' The HEW layout has a single channel set, read straight into the Sc fields with no loop.
        Input(1, FileType)
        Input(1, ChInvEl(Sc).Value)
        Input(1, FileType)
        Input(1, BWidth(Sc).Value)
        Input(1, FileType)
        Input(1, SideSlopeL(Sc))
        Input(1, FileType)
        Input(1, SideSlopeR(Sc))
        Input(1, FileType)
        Input(1, DepthDia(Sc).Value)
        Input(1, FileType)
        Input(1, Sx(Sc))
        Input(1, FileType)
        Input(1, Sw(Sc))
        Input(1, FileType)
        Input(1, GutterWidth(Sc).Value)
        Input(1, FileType)
        Input(1, ChSLINV(Sc))
        Input(1, FileType)
        Input(1, ChNVC(Sc))
        Input(1, FileType)
        Input(1, tmpStr)
        ChMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumChMethod), tmpStr, False)
        Input(1, FileType)
        Input(1, ChQMIN(Sc).Value)
        Input(1, FileType)
        Input(1, ChQMax(Sc).Value)
        Input(1, FileType)
        Input(1, ChQINCR(Sc))
        Input(1, FileType)
        Input(1, ChKnownD(Sc).Value)

        ' Same 51 station rows and progress steps as in the marker branch.
        For j = 0 To 50
            MainMenu.GetCurrentInstance().ProgressBar.Value = 20 + CInt(j * 0.4)
            Input(1, FileType)
            Input(1, StaEl(j, 0, Sc).Value)
            Input(1, StaEl(j, 1, Sc).Value)
            Input(1, ChUNVC(j, Sc))
        Next j

        ' The one channel set goes to SaveVariables with the radio index of the loaded channel
        ' type rather than a loop index. The Sc fields already hold this set, so no
        ' RecoverVariables call follows.
        SaveVariables(2, MainMenu.GetCurrentInstance().GetRadioIndex(2, ChType(Sc)))

        '
        'Inlets tab
        '
        Input(1, FileType)
        Input(1, InletName)
        Input(1, FileType)
        Input(1, tmpStr)
        InlType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumInlType), tmpStr, False)
        Input(1, FileType)
        Input(1, INL(Sc).Value)
        Input(1, FileType)
        Input(1, INGS(Sc))
        Input(1, FileType)
        Input(1, INSW(Sc))
        Input(1, FileType)
        Input(1, INSX(Sc))
        Input(1, FileType)
        Input(1, INTH(Sc).Value)
        Input(1, FileType)
        Input(1, INGW(Sc).Value)
        Input(1, FileType)
        Input(1, GAREA(Sc).Value)
        Input(1, FileType)
        Input(1, GTL(Sc).Value)
        Input(1, FileType)
        Input(1, GTW(Sc).Value)
        Input(1, FileType)
        Input(1, tmpStr)
        INLSAG(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumINLSAG), tmpStr, False)
        Input(1, FileType)
        Input(1, DEPINL(Sc).Value)
        Input(1, FileType)
        Input(1, GUTTERNV(Sc))
        Input(1, FileType)
        Input(1, tmpStr)
        InlMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumInlMethod), tmpStr, False)
        Input(1, FileType)
        Input(1, InlQMIN(Sc).Value)
        Input(1, FileType)
        Input(1, InlQMax(Sc).Value)
        Input(1, FileType)
        Input(1, InlMaxD(Sc).Value)

        MainMenu.GetCurrentInstance().ProgressBar.Value = 60

        ' The single inlet set is handled the same way with tab number 3.
        SaveVariables(3, MainMenu.GetCurrentInstance().GetRadioIndex(3, InlType(Sc)))

        '
        'Hydrology tab
        '
        Input(1, FileType)
        Input(1, HydName)
        Input(1, FileType)
        Input(1, tmpStr)
        ' One hydrology set, followed by the same composite and TR55 sub-blocks that each set has
        ' in the marker branch.
        HydType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumHydType), tmpStr, False)
        Input(1, FileType)
        Input(1, AR(Sc).Value)
        Input(1, FileType)
        Input(1, CN(Sc))
        Input(1, FileType)

        Input(1, tmpStr)
        TcMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumTcMethod), tmpStr, False)

        Input(1, FileType)
        Input(1, TC(Sc))
        Input(1, FileType)

        Input(1, tmpStr)
        DIST(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumDIST), tmpStr, False)

        Input(1, FileType)
        Input(1, STDUR(Sc))
        Input(1, FileType)
        Input(1, SHF(Sc))
        Input(1, FileType)
        Input(1, FI(Sc))
        Input(1, FileType)
        Input(1, QTarget(Sc).Value)
        Input(1, FileType)
        Input(1, BS(Sc))
        Input(1, FileType)
        Input(1, HYL(Sc).Value)
        Input(1, FileType)
        For m = 1 To 6
            Input(1, CompA(Sc, m).Value)
            Input(1, CompCN(Sc, m))
        Next m
        Input(1, FileType)
        Input(1, FileType)
        For m = 1 To 3
            Input(1, FileType)
            Input(1, kk)
            Input(1, FileType)
            Input(1, SHEETNV(Sc, m))
            Input(1, FileType)
            Input(1, SHEETFL(Sc, m).Value)
            Input(1, FileType)
            Input(1, SHEETPRECIP(Sc, m).Value)
            Input(1, FileType)
            Input(1, SHEETSLOPE(Sc, m))
        Next m
        Input(1, FileType)
        For m = 1 To 3
            Input(1, FileType)
            Input(1, kk)
            Input(1, FileType)
            Input(1, SHALLOWFL(Sc, m).Value)
            Input(1, FileType)
            Input(1, SHALLOWSLOPE(Sc, m))
            Input(1, FileType)

            Input(1, tmpStr)
            SHALLOWVEL(Sc, m) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumSHALLOWVEL), tmpStr, False)

        Next m
        Input(1, FileType)
        For m = 1 To 3
            Input(1, FileType)
            Input(1, kk)
            Input(1, FileType)
            Input(1, CHANNELAREA(Sc, m).Value)
            Input(1, FileType)
            Input(1, CHANNELWP(Sc, m).Value)
            Input(1, FileType)
            Input(1, CHANNELSLOPE(Sc, m))
            Input(1, FileType)
            Input(1, CHANNELNV(Sc, m))
            Input(1, FileType)
            Input(1, CHANNELFL(Sc, m).Value)
        Next m

        MainMenu.GetCurrentInstance().ProgressBar.Value = 80

        ' The single hydrology set is stored under the loaded hydrograph type's index, tab 4.
        SaveVariables(4, MainMenu.GetCurrentInstance().GetRadioIndex(4, HydType(Sc)))

        '
        'Weir tab
        '
        Input(1, FileType)
        Input(1, WeirName)
        Input(1, FileType)
        Input(1, tmpStr)
        WeirType(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirType), tmpStr, False)
        Input(1, FileType)
        Input(1, tmpStr)
        ' Crest type is read once here because there is only one weir set.
        WeirCrest(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirCrest), tmpStr, False)
        Input(1, FileType)
        Input(1, WeirL(Sc).Value)
        Input(1, FileType)
        Input(1, WeirD(Sc).Value)
        Input(1, FileType)
        Input(1, Weira(Sc).Value)
        Input(1, FileType)
        Input(1, Weirz(Sc))
        Input(1, FileType)
        Input(1, Weirx(Sc).Value)
        Input(1, FileType)
        Input(1, WeirCoeff(Sc))
        Input(1, FileType)
        Input(1, tmpStr)
        WeirMethod(Sc) = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumWeirMethod), tmpStr, False)
        Input(1, FileType)
        Input(1, WeirQMax(Sc).Value)
        Input(1, FileType)
        Input(1, WeirQINCR(Sc))
        Input(1, FileType)
        Input(1, WeirKnownD(Sc).Value)

        MainMenu.GetCurrentInstance().ProgressBar.Value = 90

        ' The single weir set is stored under the loaded weir type's index, tab 5.
        SaveVariables(5, MainMenu.GetCurrentInstance().GetRadioIndex(5, WeirType(Sc)))

        '
        'Rainfall tab
        '
        Input(1, FileType)
        ' The rainfall block has the same layout as in the marker branch, including the IDF-row
        ' counts.
        Input(1, IDFTITLE)
        Input(1, GoMetric)
        Input(1, tmpStr)
        IDFType = EnumFuncs.StringToEnum(GetType(ExpressEnums.EnumIDFType), tmpStr, False)
        Input(1, B1.Value)
        Input(1, B2.Value)
        Input(1, B3.Value)
        Input(1, B5.Value)
        Input(1, B10.Value)
        Input(1, B25.Value)
        Input(1, B50.Value)
        Input(1, B100.Value)
        Input(1, D1.Value)
        Input(1, D2.Value)
        Input(1, D3.Value)
        Input(1, D5.Value)
        Input(1, D10.Value)
        Input(1, D25.Value)
        Input(1, D50.Value)
        Input(1, D100.Value)
        Input(1, E1.Value)
        Input(1, E2.Value)
        Input(1, E3.Value)
        Input(1, E5.Value)
        Input(1, E10.Value)
        Input(1, E25.Value)
        Input(1, E50.Value)
        Input(1, E100.Value)
        Input(1, F1.Value)
        Input(1, F2.Value)
        Input(1, F3.Value)
        Input(1, F5.Value)
        Input(1, F10.Value)
        Input(1, F25.Value)
        Input(1, F50.Value)
        Input(1, F100.Value)

        'The next lines are for WinHEC databases 5 to 60 minutes.
        For i = 1 To IDF
            Input(1, MIN5(i).Value)
            Input(1, MIN15(i).Value)
            Input(1, MIN30(i).Value)
            Input(1, MIN60(i).Value)
        Next i

        Input(1, FileType)
        For i = 1 To IDF
            Input(1, SCSP(i).Value)
            Input(1, SCS6(i).Value)
        Next i

        MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Maximum
        FileClose()

        MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum
        MainMenu.GetCurrentInstance.Cursor = Cursors.Default

        CType(MainMenu.GetCurrentInstance, UserControl).Text = String.Format(My.Resources.FileModule_Hydraflow_Express____0_, Title)
        INeedSaved = False
        Dim ExpressFileInfo As New System.IO.FileInfo(FILN)
        MainMenu.GetCurrentInstance().FileSystemWatcher1.Path = ExpressFileInfo.DirectoryName
        MainMenu.GetCurrentInstance().FileSystemWatcher1.Filter = ExpressFileInfo.Name

        AddHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        MainMenu.GetCurrentInstance.FileSystemWatcher1.EnableRaisingEvents = True
        MainMenu.GetCurrentInstance.Timer1.Enabled = True
        Exit Sub

    End If

4:
    ' An error raised after a branch has re-armed the watcher, for example while setting its Path
    ' or enabling it, would leave it running. This turns it off again, since FILN is cleared
    ' below.
    If (MainMenu.GetCurrentInstance().FileSystemWatcher1.EnableRaisingEvents = True) Then
        MainMenu.GetCurrentInstance().FileSystemWatcher1.EnableRaisingEvents = False
        RemoveHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        MainMenu.GetCurrentInstance.Timer1.Enabled = False
        MainMenu.EXPFileChanged = False
    End If
    ' Runs whether or not FileOpen had succeeded before the error.
    FileClose()

    ' The message is built before FILN is cleared so that it names the file that failed.
    Msg = String.Format(My.Resources.FileModule_Error_loading__0_, FILN)
    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.FileModule_Open_File_Error)

    Title = My.Resources.ExpressApp_New_hxp
    ' Fields read before the error keep their values, and ClearAllVariables may already have run;
    ' only the file name and title are reset here.
    FILN = String.Empty

    MainMenu.GetCurrentInstance.Cursor = Cursors.Default
    MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum
    On Error GoTo 0
End Sub
''' <summary>
''' Writes every tab to FILN in the layout that OpenFile's marker branch reads. Any change to the
''' order or number of fields here needs the same change there.
''' </summary>
Public Sub SaveFile()
    Dim FILN1 As String
    Dim i As Short, j As Short, k As Short, m As Short
    ' Records whether the watcher was active, so the error path re-arms it only in that case; the
    ' success path re-arms it regardless.
    Dim WasWatching As Boolean

    If (MainMenu.GetCurrentInstance().FileSystemWatcher1.EnableRaisingEvents = True) Then
        WasWatching = True
        ' With raising disabled, the program's own write to FILN produces no change event for
        ' OnEXPFileChanged.
        MainMenu.GetCurrentInstance().FileSystemWatcher1.EnableRaisingEvents = False
        RemoveHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        MainMenu.GetCurrentInstance.Timer1.Enabled = False
        MainMenu.EXPFileChanged = False
    End If

    MainMenu.GetCurrentInstance.Cursor = Cursors.WaitCursor
    MainMenu.GetCurrentInstance().ProgressBar.Minimum = 0
    MainMenu.GetCurrentInstance().ProgressBar.Maximum = 100

    '
    'Write the data to the file
    '   I want to keep this format as simple as possible so the data does not become
    '   meaningless after too many updates in the long run.  In other words, I want
    '   to make sure the user can figure it out even if I am not.
    '
    On Error GoTo 4
    ' Output mode creates the file or discards its previous contents before the first line is
    ' written.
    FileOpen(1, FILN, OpenMode.Output)

    'The first line is a quasi-Unique identifier for the hydraflow xml express file.  This line should always change after a major change in data.
    'In other words, after a release
    HHWriteLine(1, "Hydraflow Express for AutoCAD Civil 3D 2010")
    ' The flag is written from IsSI, and OpenFile refuses the file whenever the system units at
    ' load time differ from it.
    HHWriteLine(1, "SI Units? ", UnitConvertersManager.IsSI)   '  Metric

    '
    ' Culvert Tab
    '

    HHWriteLine(1, "Culvert Data -------------------------------")

    ' Name lines are written without a label, which is why OpenFile reads each one straight after
    ' a single header read.
    HHWriteLine(1, CulvName)

    ' Culvert values come directly from the Sc working slot; there is only one culvert set.
    HHWriteLine(1, "Invert elev dn = ", INVD(Sc).Value)
    HHWriteLine(1, "Invert elev up = ", INVU(Sc).Value)
    HHWriteLine(1, "Culvert length = ", RLC(Sc).Value)
    HHWriteLine(1, "Culvert slope (ft/ft) = ", SLINV(Sc))
    HHWriteLine(1, "Culvert rise (ft) = ", PRISE(Sc).Value)
    HHWriteLine(1, "Culvert span (ft) = ", PSPAN(Sc).Value)
    HHWriteLine(1, "Barrel shape = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumLType), LType(Sc), False))
    HHWriteLine(1, "No. barrels = ", NB(Sc))
    HHWriteLine(1, "Manning n = ", NVC(Sc))

    HHWriteLine(1, "Upstream edge type = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumINLEDGE), INLEDGE(Sc), False))

    HHWriteLine(1, "Top elevation = ", TOPELEV(Sc).Value)
    HHWriteLine(1, "Top width = ", TOPWIDTH(Sc).Value)
    HHWriteLine(1, "Width of crest = ", CRESTWIDTH(Sc).Value)
    HHWriteLine(1, "Qmin = ", QMIN(Sc).Value)
    HHWriteLine(1, "Qmax = ", QMax(Sc).Value)
    HHWriteLine(1, "Qincr = ", QINCR(Sc).Value)

    ' FILN1 serves only as a scratch string for the tailwater text.
    FILN1 = String.Empty

    'I want to save in English, not the local language, due to backward compatibility.
    Select Case StartHG(Sc)
        ' Localized tailwater choices are turned into their invariant-culture text, the reverse of
        ' OpenFile's mapping; any other value is written unchanged.
        Case My.Resources.ExpressApp_Crown
            FILN1 = My.Resources.ResourceManager.GetString("ExpressApp_Crown", System.Globalization.CultureInfo.InvariantCulture)
        Case My.Resources.ExpressApp_Normal
            FILN1 = My.Resources.ResourceManager.GetString("ExpressApp_Normal", System.Globalization.CultureInfo.InvariantCulture)
        Case My.Resources.ExpressApp__dc_D__2
            FILN1 = My.Resources.ResourceManager.GetString("ExpressApp__dc_D__2", System.Globalization.CultureInfo.InvariantCulture)
        Case My.Resources.ExpressApp_Critical
            FILN1 = My.Resources.ResourceManager.GetString("ExpressApp_Critical", System.Globalization.CultureInfo.InvariantCulture)
        Case Else
            FILN1 = StartHG(Sc)
    End Select

    HHWriteLine(1, "Starting tailwater elev = ", FILN1)

    MainMenu.GetCurrentInstance().ProgressBar.Value = 20

    '
    ' Channel Tab
    '
    HHWriteLine(1, "Channel Data -------------------------------")

    HHWriteLine(1, ChannelName)
    HHWriteLine(1, "Channel type = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumChType), ChType(Sc), False))

    ' The six channel sets are written from the CHANNEL_ arrays, not from the Sc fields, so only
    ' values already in those arrays reach the file.
    For k = 0 To 5
        HHWriteLine(1, "Invert elevation = ", CHANNEL_ChInvEl(k).Value)
        HHWriteLine(1, "Bottom width = ", CHANNEL_BWidth(k).Value)
        HHWriteLine(1, "Side slope left z:1 = ", CHANNEL_SideSlopeL(k))
        HHWriteLine(1, "Side slope right z:1 = ", CHANNEL_SideSlopeR(k))
        HHWriteLine(1, "Total depth = ", CHANNEL_DepthDia(k).Value)
        HHWriteLine(1, "Cross slope Sx (ft/ft) = ", CHANNEL_Sx(k))
        HHWriteLine(1, "Cross slope Sw (ft/ft) = ", CHANNEL_Sw(k))
        HHWriteLine(1, "Gutter width = ", CHANNEL_GutterWidth(k).Value)
        HHWriteLine(1, "Channel slope (%) = ", CHANNEL_ChSLINV(k))
        HHWriteLine(1, "Manning's n = ", CHANNEL_ChNVC(k))
        HHWriteLine(1, "Calc method = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumChMethod), CHANNEL_ChMethod(k), False))
        HHWriteLine(1, "Min Q = ", CHANNEL_ChQMIN(k).Value)
        HHWriteLine(1, "Max Q = ", CHANNEL_ChQMax(k).Value)
        HHWriteLine(1, "Q Incr ", CHANNEL_ChQINCR(k))
        HHWriteLine(1, "Known Q = ", CHANNEL_ChKnownD(k).Value)
    Next k

    ' Station rows come from the Sc slot of StaEl and ChUNVC: three values on one labelled line
    ' per row, 51 rows.
    For j = 0 To 50
        MainMenu.GetCurrentInstance().ProgressBar.Value = 20 + CInt(j * 0.4)
        HHWriteLine(1, "User Sta/Elev/n = ", StaEl(j, 0, Sc).Value, StaEl(j, 1, Sc).Value, ChUNVC(j, Sc))
    Next j
        '
        ' Inlet Tab
        '
        HHWriteLine(1, "Inlet Data -------------------------------")
        HHWriteLine(1, InletName)
        HHWriteLine(1, "Inlet type = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumInlType), InlType(Sc), False))

        ' Six inlet sets from the INLET_ arrays, in the field order of OpenFile's inlet loop.
        For m = 0 To 5
            HHWriteLine(1, "Inlet opening length = ", INLET_INL(m).Value)
            HHWriteLine(1, "Gutter slope (ft/ft) = ", INLET_INGS(m))
            HHWriteLine(1, "Gutter cross slope (ft/ft) = ", INLET_INSW(m))
            HHWriteLine(1, "Pvmnt cross slope (ft/ft) = ", INLET_INSX(m))
            HHWriteLine(1, "Throat height (in) = ", INLET_INTH(m).Value)
            HHWriteLine(1, "Gutter width = ", INLET_INGW(m).Value)
            HHWriteLine(1, "Clear open grate area = ", INLET_GAREA(m).Value)
            HHWriteLine(1, "Grate length = ", INLET_GTL(m).Value)
            HHWriteLine(1, "Grate width = ", INLET_GTW(m).Value)
            HHWriteLine(1, "Sag or On grade = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumINLSAG), INLET_INLSAG(m), False))
            HHWriteLine(1, "Local depression (in) = ", INLET_DEPINL(m).Value)
            HHWriteLine(1, "Gutter n-value = ", INLET_GUTTERNV(m))
            HHWriteLine(1, "Calc method = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumInlMethod), INLET_InlMethod(m), False))
            HHWriteLine(1, "Qmin = ", INLET_InlQMIN(m).Value)
            HHWriteLine(1, "Qmax = ", INLET_InlQMax(m).Value)
            HHWriteLine(1, "Max depth = ", INLET_InlMaxD(m).Value)
        Next m

        MainMenu.GetCurrentInstance().ProgressBar.Value = 60

        '
        ' Hydrology Tab
        '
        HHWriteLine(1, "Hydrology Data -------------------------------")
        HHWriteLine(1, HydName)
        HHWriteLine(1, "Hydrograph type = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumHydType), HydType(Sc), False))

        ' Three hydrology sets from the HYD_ arrays, each followed by its composite and TR55
        ' sub-blocks.
        For i = 0 To 2
            HHWriteLine(1, "Drainage area (ac) = ", HYD_AR(i).Value)
            HHWriteLine(1, "CN or C = ", HYD_CN(i))

            HHWriteLine(1, "Tc method = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumTcMethod), HYD_TcMethod(i), False))

            HHWriteLine(1, "Tc = ", HYD_TC(i))

            HHWriteLine(1, "Storm distribution = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumDIST), HYD_DIST(i), False))

            HHWriteLine(1, "Storm duration = ", HYD_STDUR(i))
            HHWriteLine(1, "Receding Limb/Storm Duration/Shape factor = ", HYD_SHF(i))

            HHWriteLine(1, "Return period = ", HYD_FI(i))
            HHWriteLine(1, "Target Q = ", HYD_QTarget(i).Value)
            HHWriteLine(1, "Basin slope (%) = ", HYD_BS(i))
            HHWriteLine(1, "Hydraulic length = ", HYD_HYL(i).Value)

            ' Header line that OpenFile reads back as one skipped field.
            HHWriteLine(1, "Composite CN/C data")

            For k = 1 To 6
                HHWriteLine(1, CompA(Sc, k).Value, HYD_CompCN(i, k))
            Next k

            HHWriteLine(1, "TR55 Tc data")
            HHWriteLine(1, "Sheet flow")
            For k = 1 To 3
                HHWriteLine(1, "Section = ", k)
                HHWriteLine(1, "N-value = ", HYD_SHEETNV(i, k))
                HHWriteLine(1, "Length = ", HYD_SHEETFL(i, k).Value)
                HHWriteLine(1, "Precip = ", HYD_SHEETPRECIP(i, k).Value)
                HHWriteLine(1, "Slope (%) = ", HYD_SHEETSLOPE(i, k))
            Next k
            HHWriteLine(1, "Shallow concentrated")
            For k = 1 To 3
                HHWriteLine(1, "Section = ", k)
                HHWriteLine(1, "Flow length = ", HYD_SHALLOWFL(i, k).Value)
                HHWriteLine(1, "Slope (%) = ", HYD_SHALLOWSLOPE(i, k))
                HHWriteLine(1, "Velocity = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumSHALLOWVEL), HYD_SHALLOWVEL(i, k), False))
            Next k
            HHWriteLine(1, "Channel")
            For k = 1 To 3
                HHWriteLine(1, "Section = ", k)
                HHWriteLine(1, "X-sectional area = ", HYD_CHANNELAREA(i, k).Value)
                HHWriteLine(1, "Wetted perimeter = ", HYD_CHANNELWP(i, k).Value)
                HHWriteLine(1, "Slope (%) = ", HYD_CHANNELSLOPE(i, k))
                HHWriteLine(1, "N-value = ", HYD_CHANNELNV(i, k))
                HHWriteLine(1, "Length = ", HYD_CHANNELFL(i, k).Value)
            Next k
        Next i

        '
        ' Weir Tab
        '
        MainMenu.GetCurrentInstance().ProgressBar.Value = 80
        HHWriteLine(1, "Weir Data -------------------------------")
        HHWriteLine(1, WeirName)
        HHWriteLine(1, "Type of weir = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirType), WeirType(Sc), False))

        For m = 0 To 5
            ' Crest type is written for each set, matching OpenFile reading it inside its weir
            ' loop.
            HHWriteLine(1, "Crest = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirCrest), WEIR_WeirCrest(m), False))
            HHWriteLine(1, "Length = ", WEIR_WeirL(m).Value)
            HHWriteLine(1, "Total depth = ", WEIR_WeirD(m).Value)
            HHWriteLine(1, "Depth a = ", WEIR_Weira(m).Value)
            HHWriteLine(1, "Side slope (z:1) = ", WEIR_Weirz(m))
            HHWriteLine(1, "Compound length x = ", WEIR_Weirx(m).Value)
            HHWriteLine(1, "Coefficient = ", WEIR_WeirCoeff(m))
            HHWriteLine(1, "Calc method = ", EnumFuncs.EnumToString(GetType(ExpressEnums.EnumWeirMethod), WEIR_WeirMethod(m), False))
            HHWriteLine(1, "Qmax = ", WEIR_WeirQMax(m).Value)
            HHWriteLine(1, "Qincr = ", WEIR_WeirQINCR(m))
            HHWriteLine(1, "Known Q = ", WEIR_WeirKnownD(m).Value)
        Next m

        '
        ' Rainfall Tab
        '
        MainMenu.GetCurrentInstance().ProgressBar.Value = 90
        HHWriteLine(1, "Rainfall Data -------------------------------")
        HHWriteLine(1, IDFTITLE)
        ' Second units flag, read back into GoMetric.
        HHWriteLine(1, UnitConvertersManager.IsSI)       '  Systems unit
        '
        ' the user interface for "intensity unit" has now been switched
        ' to the systems units.
        '
        HHWriteLine(1, EnumFuncs.EnumToString(GetType(ExpressEnums.EnumIDFType), IDFType, False))
        ' The B group is written as stored. The D, E and F groups pass through
        ' SpecificSubsForPoly.GetIntensityValueByPoly, while OpenFile reads all four groups
        ' straight into .Value.
        HHWriteLine(1, B1.Value, B2.Value, B3.Value, B5.Value, B10.Value, B25.Value, B50.Value, B100.Value)
        HHWriteLine(1, SpecificSubsForPoly.GetIntensityValueByPoly(D1), SpecificSubsForPoly.GetIntensityValueByPoly(D2), SpecificSubsForPoly.GetIntensityValueByPoly(D3), SpecificSubsForPoly.GetIntensityValueByPoly(D5), SpecificSubsForPoly.GetIntensityValueByPoly(D10), SpecificSubsForPoly.GetIntensityValueByPoly(D25), SpecificSubsForPoly.GetIntensityValueByPoly(D50), SpecificSubsForPoly.GetIntensityValueByPoly(D100))
        HHWriteLine(1, SpecificSubsForPoly.GetIntensityValueByPoly(E1), SpecificSubsForPoly.GetIntensityValueByPoly(E2), SpecificSubsForPoly.GetIntensityValueByPoly(E3), SpecificSubsForPoly.GetIntensityValueByPoly(E5), SpecificSubsForPoly.GetIntensityValueByPoly(E10), SpecificSubsForPoly.GetIntensityValueByPoly(E25), SpecificSubsForPoly.GetIntensityValueByPoly(E50), SpecificSubsForPoly.GetIntensityValueByPoly(E100))
        HHWriteLine(1, SpecificSubsForPoly.GetIntensityValueByPoly(F1), SpecificSubsForPoly.GetIntensityValueByPoly(F2), SpecificSubsForPoly.GetIntensityValueByPoly(F3), SpecificSubsForPoly.GetIntensityValueByPoly(F5), SpecificSubsForPoly.GetIntensityValueByPoly(F10), SpecificSubsForPoly.GetIntensityValueByPoly(F25), SpecificSubsForPoly.GetIntensityValueByPoly(F50), SpecificSubsForPoly.GetIntensityValueByPoly(F100))

        ' IDF rows are written with no row count; OpenFile reads them back using the same IDF.
        For i = 1 To IDF
            HHWriteLine(1, MIN5(i).Value, MIN15(i).Value, MIN30(i).Value, MIN60(i).Value)
        Next i

        ' Header between the two blocks of IDF rows; OpenFile consumes it with one label read.
        HHWriteLine(1, "Hydraflow Express Precipitation Data")

        For j = 1 To IDF
            HHWriteLine(1, SCSP(j).Value, SCS6(j).Value)
        Next j

        MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Maximum

        ' Trailing line that OpenFile does not read.
        HHWriteLine(1, "End of file")
        FileClose()
        ' Error trapping ends once the file is closed, so failures in the watcher setup below are
        ' not caught by label 4 and go to the caller.
        On Error GoTo 0

        MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum

        MainMenu.GetCurrentInstance().Cursor = Cursors.Default
        MainMenu.GetCurrentInstance().Text = String.Format(My.Resources.FileModule_Hydraflow_Express____0_, Title)

        INeedSaved = False

        ' Re-arms the watcher on FILN even if it was off before the save.
        Dim ExpressFileInfo As New System.IO.FileInfo(FILN)
        MainMenu.GetCurrentInstance().FileSystemWatcher1.Path = ExpressFileInfo.DirectoryName
        MainMenu.GetCurrentInstance().FileSystemWatcher1.Filter = ExpressFileInfo.Name
        AddHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        MainMenu.GetCurrentInstance.FileSystemWatcher1.EnableRaisingEvents = True
        MainMenu.GetCurrentInstance.Timer1.Enabled = True

        ' The confirmation names Title, not FILN.
        Msg = String.Format(My.Resources.FileModule__0__saved, Title)
        MsgBox(Msg, MsgBoxStyle.Information, My.Resources.ExpressApp_Hydraflow_Express)
        Exit Sub

4:
    ' A failed write closes file 1, restores the cursor and watches the previous file again.
    Msg = Err.Description
    ' If FileOpen had succeeded, Output mode has already discarded the earlier contents. After
    ' this close, the file holds only what was written before the error.
    FileClose()
    MainMenu.GetCurrentInstance().ProgressBar.Value = MainMenu.GetCurrentInstance().ProgressBar.Minimum
    MainMenu.GetCurrentInstance().Cursor = Cursors.Default
    ' Only a watcher that was active on entry is re-armed. It keeps its old Path and Filter,
    ' because the success path that sets them never ran.
    If (WasWatching) Then
        AddHandler MainMenu.GetCurrentInstance.FileSystemWatcher1.Changed, AddressOf MainMenu.OnEXPFileChanged
        MainMenu.GetCurrentInstance.FileSystemWatcher1.EnableRaisingEvents = True
        MainMenu.GetCurrentInstance.Timer1.Enabled = True
    End If
    MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Hydraflow_Express)
    On Error GoTo 0

End Sub

End Module
