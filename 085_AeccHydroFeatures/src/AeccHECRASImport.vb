' Imports a HEC-RAS text export into the drawing as one stream's alignment, water surface extent
' lines and water surface profiles. Browse makes a first pass over the file. It checks the "# RAS"
' header, collects the profile names, and counts the cross-sections for each stream, which fills
' the stream list and the section count. The import button then re-reads the same file. It builds
' the alignment from the chosen stream's centerline and fills a table of station and elevation for
' each section. It draws the extents on layers named for each stream and profile, then replaces
' that stream's profiles. m_FName, m_Profnames and the count dictionary link the two passes, so a
' file must be browsed before it is imported.
Imports AeccHydroFeaturesLib.C3DFuncs
Imports AeccHydroFeaturesLib.CoreStuff

Public Class AeccHECRASImport
    ''' <summary>
    ''' Profile names in file order. Index i names profile i, whose elevations sit in column i+1 of
    ''' the import table, and it is also used for the layer name "stream-profile".
    ''' </summary>
    Private m_Profnames As New Generic.List(Of String)
    Private m_FName As String = ""
    Private m_DefaultSiteName As String = My.Resources.AeccHF_RASimport
    ''' <summary>
    ''' Trimmed stream id mapped to the number of cross-sections in the file that belong to it.
    ''' Browse fills it in two stages: network streams start at 0, then each cross-section adds 1.
    ''' </summary>
    Private m_dictStreamToCrossSections As New Generic.Dictionary(Of String, Integer)

    Private Sub AeccHECRASImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        Try
            AddSite(m_DefaultSiteName)
            Dim LoadedList As String()
            Dim lalignstyles As String()
            Dim lalignlabs As String()
            Dim lprofstyles As String()
            Dim lproflabs As String()
            'Preload the site control
            LoadedList = LoadC3DObjectList(eC3DObjectType.kSites, Nothing, Nothing)
            FSiteList.Items.AddRange(LoadedList)
            ' The none entry goes after the loaded sites, so index 0 picks the first site, or the
            ' none entry when no sites exist.
            FSiteList.Items.Add(GetNoneName)
            FSiteList.SelectedIndex = 0
            lalignstyles = LoadC3DObjectList(eC3DObjectType.kAlignmentStyles, Nothing, Nothing)
            FAlignStyleList.Items.AddRange(lalignstyles)
            ' Setting SelectedIndex to 0 on an empty list throws. The Catch then shows the message
            ' and leaves the remaining lists unfilled.
            FAlignStyleList.SelectedIndex = 0

            lalignlabs = LoadC3DObjectList(eC3DObjectType.kAlignmentLabelSet, Nothing, Nothing)
            FAlignLabelSetList.Items.AddRange(lalignlabs)
            FAlignLabelSetList.SelectedIndex = 0

            lprofstyles = LoadC3DObjectList(eC3DObjectType.kProfileStyles, Nothing, Nothing)
            ProfileStyle.Items.AddRange(lprofstyles)
            ProfileStyle.SelectedIndex = 0

            lproflabs = LoadC3DObjectList(eC3DObjectType.kProfileLabelSet, Nothing, Nothing)
            FProfileLabelSetList.Items.AddRange(lproflabs)
            FProfileLabelSetList.SelectedIndex = 0

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetCivilAppName)
        End Try
    End Sub
    Private Sub Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Browse.Click
        Dim FName As String = ""
        Dim txtln As String = ""
        ' FreeFile returns an unused file number for the legacy FileOpen and LineInput calls used
        ' below.
        Dim fn As Integer = FreeFile()
        Dim coninc As Integer
        Dim cstyp2 As Integer
        Dim ctest7 As String

        Dim AlreadyUsed As Boolean

        Dim stname As String
        Dim nmloc As Integer


        Try
            ' Clearing both collections stops a second browse from merging counts and profile
            ' names from the previous file.
            m_dictStreamToCrossSections.Clear()
            m_Profnames.Clear()
            Dim DwgDir As String = GetDwgPath()
            m_FName = OpenSDFFile(DwgDir)
            ' An empty name means no file was chosen, so nothing changes.
            If m_FName <> "" Then
                FName = m_FName
                FileName.Text = FName
                FileOpen(fn, m_FName, OpenMode.Input)
                txtln = LineInput(fn)
                Dim RASMarker As String = "# RAS"
                ' The first line must start with "# RAS". Otherwise the file name box turns red
                ' with a message, the file is closed, and the import button is left as it was.
                If txtln.Length < RASMarker.Length OrElse _
                        txtln.Substring(0, RASMarker.Length) <> RASMarker Then
                    FileName.ForeColor = Drawing.Color.Red
                    FileName.Text = My.Resources.AeccHF_NotAHECRASExport
                    FileClose(fn)
                    Exit Sub
                End If
                coninc = 2
                ctest7 = "NUMBER OF PROFILES:"
                AlreadyUsed = False
                ' Reads lines until "NUMBER OF PROFILES:" appears after two leading characters.
                ' Reading past the end of the file throws, which the Catch reports.
                Do
                    If txtln.Length >= (coninc + ctest7.Length) Then
                        AlreadyUsed = (txtln.Substring(coninc, ctest7.Length) = ctest7)
                    End If
                    If AlreadyUsed = False Then txtln = LineInput(fn)
                Loop Until AlreadyUsed = True
                If txtln.Length >= 2 Then
                    ' The count is the text after the marker. For "  NUMBER OF PROFILES: 3",
                    ' Substring(21) gives " 3", and Integer.Parse accepts the surrounding spaces.
                    ProfCount.Text = txtln.Substring(coninc + ctest7.Length)
                Else
                    ProfCount.Text = ""
                End If
                If ProfCount.Text.Length <> 0 Then
                    cstyp2 = 0
                    Dim numprofs As Integer = Integer.Parse(ProfCount.Text)
                    ' One line after the count is skipped. Each of the next numprofs lines gives a
                    ' name from its fourth character on, so "   PF 1" becomes "PF 1".
                    txtln = LineInput(fn)
                    For cstyp2 = 0 To numprofs - 1
                        txtln = LineInput(fn)
                        m_Profnames.Add(txtln.Substring(3))
                    Next
                End If


                ctest7 = "STREAM ID:"
                coninc = 1
                Dim stopcheck As String = ("ENDSTREAMNETWORK:")
                ' Scans the stream network until a line is exactly "ENDSTREAMNETWORK:". Each
                ' "STREAM ID:" found after one leading character is added once to the list and the
                ' dictionary, and a new name resets the selection to the first stream.
                Do Until txtln = stopcheck
                    If txtln.Length >= coninc + ctest7.Length Then
                        AlreadyUsed = (txtln.Substring(coninc, ctest7.Length) = ctest7)
                        If AlreadyUsed = True Then
                            stname = txtln.Substring(coninc + ctest7.Length)
                            stname = stname.Trim()
                            nmloc = Streamnames.FindStringExact(stname)
                            If nmloc = -1 Then
                                Streamnames.Items.Add(stname)
                                Streamnames.SelectedIndex = 0
                            End If
                            If Not m_dictStreamToCrossSections.ContainsKey(stname) Then
                                m_dictStreamToCrossSections.Add(stname, 0)
                            End If
                        End If
                    End If
                    txtln = LineInput(fn)
                Loop
                Dim xSectMarker As String = "CROSS-SECTION:"
                Dim EndXSectMarker As String = "END CROSS-SECTIONS:"

                ' Each "CROSS-SECTION:" line, with two leading characters, must be followed by a
                ' "STREAM ID:" line indented four characters. That stream's count then goes up by
                ' one. A stream that was missing from the network section makes the dictionary
                ' lookup throw.
                Do Until txtln = EndXSectMarker
                    coninc = 2
                    If txtln.Length >= coninc + xSectMarker.Length Then
                        AlreadyUsed = (txtln.Substring(coninc, xSectMarker.Length) = xSectMarker)
                        If AlreadyUsed = True Then
                            txtln = LineInput(fn)
                            coninc = 4
                            If txtln.Length >= coninc + ctest7.Length Then
                                AlreadyUsed = (txtln.Substring(coninc, ctest7.Length) = ctest7)
                                If AlreadyUsed = True Then
                                    stname = txtln.Substring(coninc + ctest7.Length)
                                    stname = stname.Trim()
                                    m_dictStreamToCrossSections(stname) = m_dictStreamToCrossSections(stname) + 1
                                End If
                            End If
                        End If
                    End If
                    txtln = LineInput(fn)
                Loop
                ' Shows the count for the selected stream. With no stream found, SelectedItem is
                ' Nothing and the call throws into the Catch.
                UpdateSectionCount()
                FileClose(fn)
                ImportButton.Enabled = True
            End If
        Catch ex As Exception
            ' The file is closed on any failure in the scan before the message is shown.
            FileClose(fn)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetCivilAppName)
        End Try

    End Sub
    Private Sub BtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHelp.Click
        AeccC3DCOM.OpenHelp("IDH_AECC_EXTENSION_HEC_RAS_IMPORT_ALIGNMENT")
    End Sub
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Err.Clear()
        Me.Close()

    End Sub
    Private Sub ImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click
        Dim finalcheck As Boolean
        ' The form stays hidden while drawing objects are created and is shown again after the
        ' file is closed, whatever the outcome.
        Me.Hide()
        finalcheck = False
        Dim fn As Integer = FreeFile()
        Dim maxcs As Integer
        Dim maxprofs As Integer
        Dim sitename As String
        Dim stname As String
        Dim salab As String
        Dim sstyl As String
        Dim pstyl As String
        Dim plabs As String
        Dim haltoken As Boolean
        Dim endmarker As String
        Dim ctest8 As String
        Dim ctest7 As String
        Dim centerMarker As String
        Dim txtln As String
        Dim coninc As Integer
        Dim testnum As Double
        Dim tpos As Integer
        Dim csnum As Integer
        Dim tmpname1 As String
        Dim tmpname2 As String
        Dim stopmarker As String
        Dim searchline As String
        Dim pcount As Integer
        Dim SubLine As String
        Dim skipnum As Integer
        Dim lrnum As Integer
        Dim lorp As Integer
        Dim intern As Double
        Dim tpntx As Integer
        Dim curval As String
        Dim lol(2) As Double
        Dim HIGH(2) As Double
        Dim calplace As Integer
        Dim tlogname1 As String
        Dim nam As Integer
        Try
            ' Both counts come from the text boxes that Browse filled. They fix the table size and
            ' the number of profiles read for each section.
            maxcs = Integer.Parse(SectCount.Text)
            maxprofs = Integer.Parse(ProfCount.Text)
            sitename = FSiteList.SelectedItem.ToString
            stname = Streamnames.SelectedItem.ToString
            stname = stname.Trim()
            sstyl = FAlignStyleList.SelectedItem.ToString
            salab = FAlignLabelSetList.SelectedItem.ToString
            pstyl = ProfileStyle.SelectedItem.ToString
            plabs = FProfileLabelSetList.SelectedItem.ToString

            FileOpen(fn, m_FName, OpenMode.Input)

            endmarker = "END:"
            ' " END:" (one space) ends a centerline block, and "  END:" (two spaces) ends a
            ' cross-section block. Both are compared as whole lines.
            ctest8 = " " + endmarker
            ctest7 = "  " + endmarker
            Dim centerLine() As Double = {}
            txtln = LineInput(fn)
            Dim StreamMarker As String = "STREAM ID:"
            Dim stopmrk As String = ("ENDSTREAMNETWORK:")
            coninc = 1
            Dim haltegor As Boolean = False
            ' First pass over the stream network. When the trimmed id equals the selected stream,
            ' it finds the "CENTERLINE:" line, skips it, and reads coordinate lines until " END:".
            Do Until txtln = stopmrk
                If txtln.Length >= (coninc + StreamMarker.Length) Then
                    haltegor = (txtln.Substring(coninc, StreamMarker.Length) = StreamMarker)
                    If haltegor = True Then
                        SubLine = txtln.Substring(coninc + StreamMarker.Length)
                        SubLine = SubLine.Trim()
                        If SubLine = stname Then
                            coninc = 1
                            centerMarker = "CENTERLINE:"
                            Do
                                If txtln.Length >= (coninc + centerMarker.Length) Then
                                    haltegor = (txtln.Substring(coninc, centerMarker.Length) = centerMarker)
                                End If
                                If haltegor = False Then txtln = LineInput(fn)
                            Loop Until haltegor = True
                            txtln = LineInput(fn)
                            tmpname1 = ""
                            tmpname2 = ""

                            skipnum = centerLine.Length
                            lorp = 0
                            Do Until txtln = ctest8
                                ' centerLine grows by two for each line and holds x and y pairs
                                ' flat. For "1000.5,2000.25,", the first comma gives x "1000.5"
                                ' and the rest "2000.25," gives y. A line with fewer than two
                                ' commas makes Substring throw and ends the import.
                                ReDim Preserve centerLine(skipnum + 1)
                                If centerLine.Length = skipnum + 2 Then


                                    lorp = InStr(1, txtln, ",")
                                    tmpname1 = txtln.Substring(0, lorp - 1)
                                    txtln = txtln.Substring(lorp)
                                    lorp = InStr(1, txtln, ",")
                                    tmpname2 = txtln.Substring(0, lorp - 1)
                                    ' CleanString keeps only digits, '-' and '.'. The result is
                                    ' converted to Double on assignment, so a field with no digits
                                    ' fails conversion.
                                    centerLine(skipnum) = CleanString(tmpname1)
                                    centerLine(skipnum + 1) = CleanString(tmpname2)
                                    skipnum = skipnum + 2
                                End If

                                txtln = LineInput(fn)

                            Loop
                        End If

                    End If

                End If

                txtln = LineInput(fn)
            Loop


            ' Everything after this runs only when the alignment from the flat coordinate array
            ' was added.
            finalcheck = AddAlignment(sitename, centerLine, stname, sstyl, salab)
            If finalcheck = True Then

                ' One row for each matching cross-section. Column 0 holds the station, and columns
                ' 1 to maxprofs hold each profile's water elevation.
                Dim rslt(maxcs - 1, maxprofs) As Double
                coninc = 4
                haltegor = False
                ' Moves from "ENDSTREAMNETWORK:" to the first "STREAM ID:" line indented four
                ' characters, which is the stream line of the first cross-section.
                Do
                    If txtln.Length >= (coninc + StreamMarker.Length) Then
                        haltegor = (txtln.Substring(coninc, StreamMarker.Length) = StreamMarker)
                    End If
                    If haltegor = False Then txtln = LineInput(fn)
                Loop Until haltegor = True

                csnum = 0
                endmarker = ("END CROSS-SECTIONS:")

                ' At the top of each pass, txtln is a cross-section's stream line. Sections of
                ' other streams go straight to the skip below.
                Do Until txtln = endmarker
                    searchline = txtln.Substring(coninc + StreamMarker.Length)
                    searchline = searchline.Trim()

                    If searchline = stname Then
                        txtln = LineInput(fn)
                        txtln = LineInput(fn)
                        testnum = 0
                        ' Takes the last tpos characters of the second line down and strips them.
                        ' For "    STATION: 1234.5" the colon is at 12, so Substring(7) gives
                        ' "TION: 1234.5", which cleans to "1234.5".
                        tpos = InStr(1, txtln, ":")
                        If txtln.Length >= tpos Then
                            testnum = CleanString(txtln.Substring(txtln.Length - tpos))
                        End If
                        Dim startmarker As String = "WATER ELEVATION:"
                        coninc = 4
                        stopmarker = startmarker
                        haltoken = False
                        ' Finds "WATER ELEVATION:" indented four characters. The text after it is
                        ' the list of elevations for this section, separated by commas.
                        Do
                            If txtln.Length >= coninc + stopmarker.Length Then
                                haltoken = (txtln.Substring(coninc, stopmarker.Length) = stopmarker)
                            End If
                            If haltoken = False Then txtln = LineInput(fn)

                        Loop Until haltoken = True
                        pcount = startmarker.Length + coninc
                        If txtln.Length >= pcount Then
                            txtln = txtln.Substring(pcount)
                        End If
                        rslt(csnum, 0) = testnum
                        curval = ""

                        ' Takes one value for each profile. For " 101.2, 102.5, 103.0" this gives
                        ' 101.2 and 102.5, then the last has no comma and the whole rest is used,
                        ' giving 103.0. Val ignores leading spaces and gives 0 for text that is
                        ' not a number.
                        For lrnum = 1 To maxprofs
                            tpos = InStr(1, txtln, ",")
                            If tpos > 1 Then
                                curval = txtln.Substring(0, tpos - 1)
                            Else
                                curval = txtln
                            End If
                            intern = Val(curval)
                            rslt(csnum, lrnum) = intern

                            If txtln.Length >= tpos Then
                                txtln = txtln.Substring(tpos)
                            End If

                        Next lrnum


                        ' Only a "WATER SURFACE EXTENTS:" line right after the elevations starts
                        ' the extents. Without it no lines are drawn for this section, though it
                        ' still gets its row.
                        txtln = LineInput(fn)
                        haltoken = False
                        startmarker = ("WATER SURFACE EXTENTS:")
                        If txtln.Length >= coninc + startmarker.Length Then
                            haltoken = (txtln.Substring(coninc, startmarker.Length) = startmarker)
                        End If
                        If haltoken = True Then
                            'get rid of title line
                            txtln = LineInput(fn)

                            ' ReDim resets both points to zeros for each section.
                            ReDim lol(2)
                            ReDim HIGH(2)
                            ' Each of maxprofs lines holds four values split by commas.
                            ' "500,200,560,205" gives the points (500,200) and (560,205), both
                            ' raised to that profile's elevation, drawn on the "stream-profile"
                            ' layer. A line with fewer than three commas draws nothing but is
                            ' still used up.
                            For tpntx = 0 To maxprofs - 1
                                calplace = tpntx + 1
                                tpos = InStr(1, txtln, ",")

                                If tpos > 1 Then
                                    lol(0) = CleanString(txtln.Substring(0, tpos - 1))
                                    If txtln.Length >= tpos Then

                                        txtln = txtln.Substring(tpos)
                                        tpos = InStr(1, txtln, ",")

                                        If tpos > 1 Then
                                            lol(1) = Val(txtln.Substring(0, tpos - 1))

                                            If txtln.Length >= tpos Then
                                                txtln = txtln.Substring(tpos)
                                                tpos = InStr(1, txtln, ",")
                                                If tpos > 1 Then

                                                    HIGH(0) = Val(txtln.Substring(0, tpos - 1))
                                                    If txtln.Length >= tpos Then
                                                        txtln = txtln.Substring(tpos)
                                                        HIGH(1) = Val(txtln)
                                                        lol(2) = rslt(csnum, calplace)
                                                        HIGH(2) = rslt(csnum, calplace)
                                                        tlogname1 = stname + "-" + m_Profnames(tpntx)
                                                        SetCurrentLayer(tlogname1)
                                                        AddLine(lol, HIGH)
                                                    End If

                                                End If


                                            End If

                                        End If

                                    End If

                                End If

                                txtln = LineInput(fn)
                            Next

                        End If
                        ' Rows fill in file order, counting only sections of the chosen stream.
                        ' This matches SectCount because Browse counted the same sections.
                        csnum += 1
                    End If

                    ' Skips the rest of the section up to its "  END:" line, then looks for the
                    ' next stream line or the end of all cross-sections.
                    Do Until txtln = ctest7
                        txtln = LineInput(fn)
                    Loop


                    If txtln <> endmarker Then
                        haltoken = False
                        coninc = 4
                        Do
                            If txtln.Length >= (coninc + StreamMarker.Length) Then
                                haltoken = (txtln.Substring(coninc, StreamMarker.Length) = StreamMarker)
                            End If
                            If haltoken = False Then txtln = LineInput(fn)
                        Loop Until haltoken = True Or txtln = endmarker
                    End If

                Loop

                ' All existing profiles with these names are deleted before any is added. Each
                ' AddProfile then reads column nam+1 of the first maxcs rows.
                For nam = 0 To maxprofs - 1
                    DelProf(sitename, stname, m_Profnames(nam))
                Next
                For nam = 0 To maxprofs - 1
                    tlogname1 = stname + "-" + m_Profnames(nam)
                    SetCurrentLayer(tlogname1)
                    AddProfile(sitename, stname, m_Profnames(nam), pstyl, plabs, rslt, nam + 1, maxcs)
                Next

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetCivilAppName)
            finalcheck = False
        End Try
        ' The file is closed whether or not the import failed. The completion message appears only
        ' when the alignment was added and no exception occurred.
        FileClose(fn)
        Me.Show()
        If finalcheck = True Then
            Dim completionMessage As String = My.Resources.AeccHF_SDFImportCompleted
            MessageBox.Show(Me, completionMessage, GetCivilAppName, MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Opens the HEC-RAS import help topic through ReportsHtmlHelp. The path is built from the
    ''' resource help file name and the topic page, and Cancel and CloseMode are not read.
    ''' </summary>
    Private Sub UserForm_QueryClose(ByVal Cancel As Integer, ByVal CloseMode As Integer)
        Dim helpfile As String
        Dim strcontext As Long
        helpfile = My.Resources.AeccHF_HECRAS_HelpFilename
        strcontext = 0
        ReportsHtmlHelp(strcontext, getReportsHelpFile(helpfile) & "::/IDH_AECC_EXTENSION_HEC_RAS_IMPORT_ALIGNMENT.HTM", &H12, 0)
    End Sub


    ''' <summary>
    ''' Keeps only digits, '-' and '.', in their original order, so "X= -12.5ft" gives "-12.5" and
    ''' "1,234" gives "1234". Input with none of these gives an empty string.
    ''' </summary>
    Private Function CleanString(ByRef ToClean As String) As String
        Dim StoreString As String = ""
        Dim nLen As Integer
        Dim nIndex As Integer
        Dim tempStore As String
        Try
            tempStore = ""
            nLen = Len(ToClean)
            For nIndex = 1 To nLen
                tempStore = Mid$(ToClean, nIndex, 1)
                Select Case tempStore
                    Case "0" To "9"
                        StoreString = StoreString & tempStore
                    Case "-"
                        StoreString = StoreString & tempStore
                    Case "."
                        StoreString = StoreString & tempStore
                End Select
            Next nIndex
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, GetCivilAppName)
        End Try
        CleanString = StoreString
    End Function


    Private Sub HECRASButtonCheck()
        ' Browse is enabled only while both a site and an alignment style are selected. Both tests
        ' are null checks, so the non-short-circuit And is harmless.
        If (FAlignStyleList.SelectedItem IsNot Nothing) And (FSiteList.SelectedItem IsNot Nothing) Then
            Browse.Enabled = True
        Else
            Browse.Enabled = False
        End If
    End Sub

    Private Sub FSiteList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FSiteList.SelectedIndexChanged
        HECRASButtonCheck()
    End Sub

    Private Sub FAlignStyleList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FAlignStyleList.SelectedIndexChanged
        HECRASButtonCheck()
    End Sub
    ''' <summary>
    ''' A Nothing directory becomes an empty string before the dialog opens. Browse treats an empty
    ''' returned name as no selection.
    ''' </summary>
    Public Function OpenSDFFile(Optional ByVal varDirectory As String = "") As String
        Dim varFilter As String
        Dim varTitle As String

        Dim FName As String = ""
        If (varDirectory Is Nothing) Then varDirectory = ""
        varFilter = My.Resources.AeccHF_SDFFileFilters
        varTitle = My.Resources.AeccHF_SelectSDFToImport
        FName = AeccShowCommonDialogs.ShowFileDlg(Me, True, varFilter, varDirectory, varTitle)
        Return FName
    End Function

    Private Sub Streamnames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Streamnames.SelectedIndexChanged
        UpdateSectionCount()
    End Sub

    ''' <summary>
    ''' Streams missing from the dictionary show "0". The selected item must not be Nothing, or
    ''' ToString throws.
    ''' </summary>
    Private Sub UpdateSectionCount()
        Dim selectedStream As String = Streamnames.SelectedItem.ToString
        If (m_dictStreamToCrossSections.ContainsKey(selectedStream)) Then
            SectCount.Text = m_dictStreamToCrossSections(selectedStream).ToString
        Else
            SectCount.Text = "0"
        End If
    End Sub

End Class
