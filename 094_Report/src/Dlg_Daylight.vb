' Builds a modal dialog that writes a daylight report for the sample line groups of alignments.
' The shared entry point opens the dialog only when some alignment in the drawing has a sample
' line group. The Load handler wires helper controls onto the form's list view, station boxes,
' progress bar and save-path box. On Create, the report is first written as HTML to a temporary
' file, with one section for each checked row whose group is found, through AppendReport. That
' file is then converted to the chosen path and format and opened in the default browser. Each
' section's rows come from Daylignt_DataExtractor's shared array, which is filled just before it
' is read.
Imports System.Math
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Roadway

Public Class Dlg_Daylight
    Private ctlProgressBar As CtrlProgressBar
    Private ctlSaveReport As CtrlSaveReportFile
    Private ctlStartStation As CtrlStationTextBox
    Private ctlEndStation As CtrlStationTextBox
    Private ctlSLGroupListView As CtrlSLGroupListView

    Private g_oProfile As AeccProfile
    Private g_oSampleLineGroupe As AeccSampleLineGroup
    Private g_StartStation As Double
    Private g_EndStation As Double
    Private g_sFileName As String
    Private g_reportFileName As String

    Private g_oCorridor As AeccCorridor

    ''' <summary>
    ''' Column positions shared by the caption array in GetCaptions and the sub-item lookups in
    ''' WriteHtmlReport; nLastIndex is the highest position, so the caption array holds 8 entries (0
    ''' to 7).
    ''' </summary>
    Private Const nIncludeIndex As Integer = 0
    Private Const nNameIndex As Integer = 1
    Private Const nDescriptionIndex As Integer = 2
    Private Const nStationStartIndex As Integer = 3
    Private Const nStationEndIndex As Integer = 4
    Private Const nAlignNameIndex As Integer = 5
    Private Const nProfileNameIndex As Integer = 6
    Private Const nCorridorNameIndex As Integer = 7
    Private Const nLastIndex As Integer = 7

    Private sCaptionArr() As String
    ''' <summary>
    ''' Grows by one entry for each row FillGrid adds, so its index i matches the i-th row that
    ''' FillGrid puts in the list.
    ''' </summary>
    Private g_oSampleLineGroupeArr() As Object

    ''' <summary>
    ''' Entry point: the dialog is shown modally only if CanOpen finds at least one sample line
    ''' group; either way it is disposed afterwards.
    ''' </summary>
    Public Shared Sub Daylight_RunReport()
        Dim oDialog As New Dlg_Daylight()
        If oDialog.CanOpen() Then
            oDialog.ShowDialog()
        Else
            oDialog.Close()
        End If
        oDialog.Dispose()
        oDialog = Nothing 'should release this object
    End Sub

    ''' <summary>
    ''' Returns True when any alignment, siteless or inside a site, has one or more sample line
    ''' groups; the loops do not stop early, so every alignment is visited.
    ''' </summary>
    Private Function CanOpen() As Boolean
        Dim bCan As Boolean = False

        For Each oAlign As AeccAlignment In ReportApplication.AeccXDocument.AlignmentsSiteless
            If oAlign.SampleLineGroups.Count > 0 Then
                bCan = True
            End If
        Next

        For Each oSite As AeccSite In ReportApplication.AeccXDatabase.Sites
            For Each oAlign As AeccAlignment In oSite.Alignments
                If oAlign.SampleLineGroups.Count > 0 Then
                    bCan = True
                End If
            Next
        Next

        Return bCan
    End Function

    ''' <summary>
    ''' Reports whether any corridor baseline uses an alignment with the same name. The last
    ''' matching baseline wins and supplies both the corridor and its profile. oProfileTN receives
    ''' the last existing-ground profile of the alignment and is left untouched if there is none.
    ''' </summary>
    Private Function FindCorridor(ByVal oAlignment As AeccAlignment, ByRef oCorridor As AeccCorridor, ByRef oProfilePR As AeccProfile, ByRef oProfileTN As AeccProfile) As Boolean
        Dim bRetValue As Boolean = False
        For Each oCorri As AeccCorridor In ReportApplication.AeccXRoadwayDocument.Corridors
            For Each oBase As AeccBaseline In oCorri.Baselines
                If oBase.Alignment.Name = oAlignment.Name Then
                    oProfilePR = oBase.Profile
                    oCorridor = oCorri
                    bRetValue = True
                End If
            Next
        Next

        For Each oProfile As AeccProfile In oAlignment.Profiles
            If oProfile.Type = AeccProfileType.aeccExistingGround Then
                oProfileTN = oProfile
            End If
        Next
        Return bRetValue
    End Function

    ''' <summary>
    ''' The station boxes are created before the list view helper because its Initialize takes them.
    ''' bHaveCorridor is set before Initialize so that the setting is in place when the helper
    ''' starts.
    ''' </summary>
    Private Sub Dlg_Daylight_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'initialize the save report control
        ctlSaveReport = New CtrlSaveReportFile(tbxReportName, butReportName)

        'initialize the progress bar control
        ctlProgressBar = New CtrlProgressBar
        ctlProgressBar.Initialize(Me.pbrRapport, Me.GroupBox_Create)

        'initialize the station text box
        ctlStartStation = New CtrlStationTextBox()
        ctlStartStation.Initialize(Me.StartStaEdit)

        ctlEndStation = New CtrlStationTextBox()
        ctlEndStation.Initialize(Me.EndStaEdit)

        ctlSLGroupListView = New CtrlSLGroupListView
        ctlSLGroupListView.bHaveCorridor = True
        ctlSLGroupListView.Initialize(Me.ListView, ctlStartStation, ctlEndStation)

    End Sub 'Dlg_Daylight_Load


    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCreate.Click
        ' With no rows there is nothing to report, so the user is told to select one and no
        ' progress or file work starts.
        If Me.ListView.Items.Count = 0 Then
            ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.Alignment_Msg_SelectOneFirst, Nothing, MsgBoxStyle.OkOnly)
            Return
        End If

        ' Progress starts with 1 step; WriteHtmlReport calls PerformStep once for each group
        ' section it appends.
        ctlProgressBar.ProgressBegin(1)

        Try
            ' The report is always produced as HTML in a temporary file first, and the converter
            ' writes the final file at SavePath in the chosen type.
            Dim sTempFileName As String = ReportConverter.GetRandomTempHtmlPath()
            'first generate report in html format
            WriteHtmlReport(sTempFileName)
            'then convert it to other formats if necessary
            ReportConverter.GenerateReportFileFromHTML(sTempFileName, ctlSaveReport.SavePath, ctlSaveReport.ReportFileType)
        Catch ex As Exception
            ' On failure the progress bar is ended, the error is shown and no file is opened. Debug.Assert reports
            ' only in debug builds.
            Debug.Assert(False, ex.Message)
            ctlProgressBar.ProgressEnd()
            ReportUtilities.QUADATORMsgBox(ex.Message, Nothing, MsgBoxStyle.OkOnly)
            Return
        End Try
        ' The saved report is opened only on the success path, because the Catch block returns
        ' before this point.
        ctlProgressBar.ProgressEnd()

        'open the saved report through default browser
        ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butQuit.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the whole document in a fixed order: the HTML and body open first, then the title and
    ''' user and date info, then the group sections, and finally the body and HTML close. A missing
    ''' end call would leave the file unclosed before conversion.
    ''' </summary>
    Private Sub WriteHtmlReport(ByVal fileName As String)
        Dim oHtmlWriter As ReportWriter = New ReportWriter(fileName)

        oHtmlWriter.HtmlBegin()
        oHtmlWriter.RenderHeader(My.Resources.LocalizedStrings.Daylight_Fra_Html_Title)
        oHtmlWriter.BodyBegin()

        oHtmlWriter.RenderH(My.Resources.LocalizedStrings.Daylight_Fra_Html_Title, 1, "center")

        oHtmlWriter.RenderUserSetting()
        oHtmlWriter.RenderDateInfo()

        Dim oSampleLineGroup As AeccSampleLineGroup
        Dim stationStart As Double
        Dim stationEnd As Double

        ' Only checked rows are reported. The row's Tag holds its alignment, and that alignment's
        ' groups are scanned for the one whose name equals the row's text. For example, with
        ' groups A and B and a row naming B, i = 0 is skipped and i = 1 is appended.
        For Each oLi As ListViewItem In Me.ListView.Items
            If oLi.Checked = True Then
                Dim oAlign As AeccAlignment = oLi.Tag
                For i As Integer = 0 To oAlign.SampleLineGroups.Count - 1
                    oSampleLineGroup = oAlign.SampleLineGroups.Item(i)

                    ' The rows come from CtrlSLGroupListView, which puts the group's name in column 5.
                    Dim strSLGName As String = oLi.SubItems(nAlignNameIndex).Text
                    If Not (oSampleLineGroup Is Nothing) And strSLGName = oSampleLineGroup.Name Then
                        ' Station texts from the row are turned back into raw stations with the
                        ' parent alignment's StationIndexIncrement, so edited station ranges limit
                        ' the extracted data.
                        stationStart = ReportUtilities.GetRawStation(oLi.SubItems(nStationStartIndex).Text, oSampleLineGroup.Parent.StationIndexIncrement, Nothing)
                        stationEnd = ReportUtilities.GetRawStation(oLi.SubItems(nStationEndIndex).Text, oSampleLineGroup.Parent.StationIndexIncrement, Nothing)
                        Try
                            AppendReport(oSampleLineGroup, stationStart, stationEnd, oHtmlWriter)

                            ctlProgressBar.PerformStep()

                        Catch ex As Exception
                            Debug.Assert(False, ex.Message)
                            ' The exception is rethrown so that OK_Button_Click's handler ends the
                            ' progress bar and shows the message.
                            Throw
                        End Try
                    End If
                Next
            End If
        Next

        oHtmlWriter.BodyEnd()
        oHtmlWriter.HtmlEnd()

    End Sub


    ''' <summary>
    ''' Appends one section: a rule, the alignment name and description, and the station range shown
    ''' with station equations. A nine-column table follows, with a header row and then one row per
    ''' extracted entry. If either argument is Nothing, nothing is written.
    ''' </summary>
    Private Sub AppendReport(ByVal oSLG As AeccSampleLineGroup, ByVal stationStart As Double, ByVal stationEnd As Double, ByVal oHtmlWriter As ReportWriter)
        If oSLG Is Nothing Or oHtmlWriter Is Nothing Then Exit Sub

        oHtmlWriter.RenderHr()
        Dim strTmp As String
        strTmp = My.Resources.LocalizedStrings.AxePlan_Html_Align_Name
        strTmp = strTmp + " " + oSLG.Parent.Name

        oHtmlWriter.RenderLine(strTmp, False)

        strTmp = String.Format(My.Resources.LocalizedStrings.Common_Html_Description_One_Param, oSLG.Parent.Description)
        oHtmlWriter.RenderLine(strTmp, False)

        strTmp = My.Resources.LocalizedStrings.TabulTN_Html_Plage_Abscisse
        strTmp = String.Format(strTmp, oSLG.Parent.GetStationStringWithEquations(stationStart), oSLG.Parent.GetStationStringWithEquations(stationEnd))
        oHtmlWriter.RenderLine(strTmp, False)

        oHtmlWriter.RenderBr()
        oHtmlWriter.TableBegin("1", "100%")

        oHtmlWriter.TrBegin()
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_Numero, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_EmpG, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_XG, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_YG, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_ZG, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_EmpD, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_XD, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_YD, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Daylight_Fra_Html_TblTitle_ZD, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.TrEnd()

        ' ExtractData must run before the loop below, because the rows are read from the
        ' extractor's shared g_oSampleLineDataArr rather than returned.
        Daylignt_DataExtractor.ExtractData(oSLG, stationStart, stationEnd)

        For Each oRowData As Object() In Daylignt_DataExtractor.g_oSampleLineDataArr.Values()
            ' Reading stops at the first Nothing entry, so any entries after it are not written.
            If oRowData Is Nothing Then
                Exit For
            Else
                oHtmlWriter.TrBegin()

                ' Cells 0 to 8 map one-to-one, in order, to the nine header cells above and are
                ' right-aligned; each value goes through CStr.
                oHtmlWriter.RenderTd(CStr(oRowData(0)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)

                oHtmlWriter.RenderTd(CStr(oRowData(1)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(CStr(oRowData(2)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(CStr(oRowData(3)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(CStr(oRowData(4)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)

                oHtmlWriter.RenderTd(CStr(oRowData(5)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(CStr(oRowData(6)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(CStr(oRowData(7)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(CStr(oRowData(8)), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)

                oHtmlWriter.TrEnd()
            End If


        Next
        oHtmlWriter.TableEnd()
        oHtmlWriter.RenderBr()

    End Sub

    ''' <summary>
    ''' Adds one checked row per sample line group, for alignments that FindCorridor ties to a
    ''' corridor baseline: siteless alignments first, then those in each site. Each row shows the
    ''' group's name and description, the alignment's station range, and the alignment, profile and
    ''' corridor names.
    ''' </summary>
    Private Sub FillGrid()


        Dim oAlignment As AeccAlignment
        Dim o_LGrp As AeccSampleLineGroup
        Dim oCorridor As AeccCorridor = Nothing
        Dim oProfilePR As AeccProfile = Nothing
        Dim oProfileTN As AeccProfile = Nothing
        ' Starts at -1 so the first group lands at index 0; after three groups it is 2 and the
        ' array holds 3 entries.
        Dim iSLGCount As Long = -1

        ' Any failing COM call skips only that statement and execution continues, so a row can be
        ' added with missing sub-items.
        On Error Resume Next

        Dim oSite As AeccSite

        'For site less
        If ReportApplication.AeccXDocument.AlignmentsSiteless.Count > 0 Then
            For Each oAlignment In ReportApplication.AeccXDocument.AlignmentsSiteless

                If FindCorridor(oAlignment, oCorridor, oProfilePR, oProfileTN) Then
                    For Each o_LGrp In oAlignment.SampleLineGroups


                        ' The new item's own text is empty and serves as the checkbox column; the
                        ' added sub-items take positions 1 to 7 in caption order.
                        Dim oLi As Windows.Forms.ListViewItem = New ListViewItem
                        oLi.SubItems.Add(o_LGrp.Name)
                        oLi.SubItems.Add(o_LGrp.Description)
                        oLi.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.StartingStation))
                        oLi.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.EndingStation))
                        oLi.SubItems.Add(oAlignment.Name)
                        oLi.SubItems.Add(oProfilePR.Name)
                        oLi.SubItems.Add(oCorridor.Name)
                        oLi.Checked = True
                        Me.ListView.Items.Add(oLi)


                        iSLGCount = iSLGCount + 1
                        ' ReDim Preserve grows the array by one entry while keeping the earlier
                        ' ones.
                        ReDim Preserve g_oSampleLineGroupeArr(iSLGCount)
                        g_oSampleLineGroupeArr(iSLGCount) = o_LGrp
                        Me.ListView.Refresh()

                    Next
                End If
            Next
        End If

        'For sites
        For Each oSite In ReportApplication.AeccXDatabase.Sites
            For Each oAlignment In oSite.Alignments
                ' The oCorridor, oProfilePR and oProfileTN variables are reused across alignments.
                ' A True result guarantees that the corridor and profile were set for this
                ' alignment.
                If FindCorridor(oAlignment, oCorridor, oProfilePR, oProfileTN) Then
                    For Each o_LGrp In oAlignment.SampleLineGroups


                        Dim oLi As Windows.Forms.ListViewItem = New ListViewItem
                        oLi.SubItems.Add(o_LGrp.Name)
                        oLi.SubItems.Add(o_LGrp.Description)
                        oLi.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.StartingStation))
                        oLi.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.EndingStation))
                        oLi.SubItems.Add(oAlignment.Name)
                        oLi.SubItems.Add(oProfilePR.Name)
                        oLi.SubItems.Add(oCorridor.Name)
                        oLi.Checked = True
                        Me.ListView.Items.Add(oLi)


                        iSLGCount = iSLGCount + 1
                        ReDim Preserve g_oSampleLineGroupeArr(iSLGCount)
                        g_oSampleLineGroupeArr(iSLGCount) = o_LGrp
                        Me.ListView.Refresh()

                    Next
                End If
            Next
        Next


        ' On success the error state left by Resume Next is cleared; with no groups the user is
        ' told and Err.Number is set to 1.
        If iSLGCount >= 0 Then
            Err.Clear()
        Else
            MsgBox("Pas de groupe de tabulations présent dans ce dessin")
            Err.Number = 1
        End If

    End Sub

    ''' <summary>
    ''' Fills the column captions, indexed by the column constants so that each caption stays in
    ''' line with its position.
    ''' </summary>
    Private Sub GetCaptions()
        ReDim sCaptionArr(nLastIndex)
        sCaptionArr(nIncludeIndex) = "Inclure"
        sCaptionArr(nNameIndex) = "Groupe Tabulation"
        sCaptionArr(nDescriptionIndex) = "Description"
        sCaptionArr(nStationStartIndex) = "PK Début"
        sCaptionArr(nStationEndIndex) = "PK Fin"
        sCaptionArr(nAlignNameIndex) = "Axe"
        sCaptionArr(nProfileNameIndex) = "Profil"
        sCaptionArr(nCorridorNameIndex) = "Profilé"
    End Sub

End Class
