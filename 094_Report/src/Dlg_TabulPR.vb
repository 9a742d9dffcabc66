' Shows a modal report dialog that lists sample line groups and writes a tabulated HTML report for
' the checked ones, then converts it to the file path and type chosen in the dialog.
' TabulPR_RunReport creates the dialog and shows it only when CanOpen finds an alignment with at
' least one sample line group. The Load handler builds the helper controls, and the Create handler
' later reads them. The Create handler calls WriteHtmlReport, which calls AppendReport once per
' matching group, and AppendReport reads the rows that TabulPR_DataExtractor stores in
' g_oSampleLineDataArr just before. FindCorridor, FillGrid and GetCaptions fill the fields in the
' obsolete region at the end of the class.
Option Explicit On

Public Class Dlg_TabulPR

#Region "-- Utility functions --"
    ''' <summary>
    ''' Open dialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub TabulPR_RunReport()
        ' Create instance for Current Doc
        Dim dlg As New Dlg_TabulPR

        ' If open succeeds, show dialog
        ' Else close it
        If (dlg.CanOpen) Then
            ' ShowDialog blocks until the form closes, so the Dispose below runs only after the
            ' user has finished with it.
            dlg.ShowDialog()
        Else
            ' With no sample line group in the drawing the form is never shown. It is closed here
            ' and then disposed, as in the shown case.
            dlg.Close()
        End If
        dlg.Dispose()
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' Check if there is at least one SLG in this drawing
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanOpen() As Boolean
        ' Local flag that is only ever set to True, so one alignment with a group anywhere in the
        ' drawing makes the result True.
        Dim g_blnAlignFound As Boolean = False

        ' Siteless alignments come from the document. Neither loop exits early, so every alignment
        ' is still visited after a match.
        For Each oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment In ReportApplication.AeccXDocument.AlignmentsSiteless
            If oAlignment.SampleLineGroups.Count > 0 Then g_blnAlignFound = True
        Next

        ' Site alignments are reached through each site in the database. These are the same two
        ' sources that FillGrid walks.
        For Each oSite As Autodesk.AECC.Interop.Land.AeccSite In ReportApplication.AeccXDatabase.Sites
            For Each oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment In oSite.Alignments
                If oAlignment.SampleLineGroups.Count > 0 Then g_blnAlignFound = True
            Next
        Next

        Return g_blnAlignFound
    End Function

    ''' <summary>
    ''' find the corridor with the selected alignment
    ''' </summary>
    ''' <param name="oAlignment"></param>
    ''' <param name="oCorridor"></param>
    ''' <param name="oProfilePR"></param>
    ''' <param name="oProfileTN"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FindCorridor(ByVal oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment, ByRef oCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor, ByRef oProfilePR As Autodesk.AECC.Interop.Land.AeccProfile, ByRef oProfileTN As Autodesk.AECC.Interop.Land.AeccProfile) As Boolean
        ' Returns True when any corridor baseline uses an alignment with the same name. Only names
        ' are compared, not object identity.
        Dim bReturn As Boolean = False
        ' No loop exits early, so when several baselines match, the last one visited supplies
        ' oCorridor and oProfilePR.
        For Each oCorridorEnum As Autodesk.AECC.Interop.Roadway.AeccCorridor In ReportApplication.AeccXRoadwayDocument.Corridors
            For Each oBaselineEnum As Autodesk.AECC.Interop.Roadway.AeccBaseline In oCorridorEnum.Baselines
                If oBaselineEnum.Alignment.Name = oAlignment.Name Then
                    oProfilePR = oBaselineEnum.Profile
                    oCorridor = oCorridorEnum
                    bReturn = True
                End If
            Next oBaselineEnum
        Next oCorridorEnum

        ' The existing ground profile is looked up whatever the corridor result was. If there are
        ' several, the last one wins. If there are none, oProfileTN keeps the value the caller
        ' passed in.
        For Each oProfileEnum As Autodesk.AECC.Interop.Land.AeccProfile In oAlignment.Profiles
            If oProfileEnum.Type = Autodesk.AECC.Interop.Land.AeccProfileType.aeccExistingGround Then oProfileTN = oProfileEnum
        Next oProfileEnum

        Return bReturn
    End Function
#End Region

#Region "-- Form Event --"
    Private Sub Dlg_TabulPR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The station boxes are built first because the list view control takes both of them in
        ' its Initialize call.
        ctlStartStation = New CtrlStationTextBox() : ctlStartStation.Initialize(StartStaEdit)
        ctlEndStation = New CtrlStationTextBox() : ctlEndStation.Initialize(EndStaEdit)
        ' bHaveCorridor is set before Initialize is called, so it is already in place while the
        ' list view initializes.
        ctlSLGroupListView = New CtrlSLGroupListView() : ctlSLGroupListView.bHaveCorridor = True : ctlSLGroupListView.Initialize(ListView, ctlStartStation, ctlEndStation)
        ctlSaveReport = New CtrlSaveReportFile(tbxReportName, butReportName)
        ctlProgressBar = New CtrlProgressBar() : ctlProgressBar.Initialize(pbrRapport, GroupBox_Create)
    End Sub

    ''' <summary>
    ''' Runs on butCreate. Only the item count is tested, so a list with every item unchecked goes
    ''' on and produces a report with no group sections.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCreate.Click
        ' Verify selection is not empty
        If ListView.Items.Count = 0 Then Call ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.Alignment_Msg_SelectOneFirst, Nothing, MsgBoxStyle.OkOnly) : Exit Sub

        ' ProgressEnd has to follow ProgressBegin on every path; the Catch branch and the normal
        ' path each call it.
        ctlProgressBar.ProgressBegin(1)
        ' The HTML is written to a temporary file first, then converted into the chosen path and
        ' file type. If any step throws, the progress bar is ended, the error is shown and the
        ' handler returns before the file is opened.
        Try
            Dim outputFileName As String = ReportConverter.GetRandomTempHtmlPath
            WriteHtmlReport(outputFileName)
            ReportConverter.GenerateReportFileFromHTML(outputFileName, ctlSaveReport.SavePath, ctlSaveReport.ReportFileType)
        Catch ex As Exception : Debug.Assert(False, ex.Message) : ctlProgressBar.ProgressEnd() : Call ReportUtilities.QUADATORMsgBox(ex.Message, Nothing, MsgBoxStyle.OkOnly) : Exit Sub
        End Try

        ctlProgressBar.ProgressEnd()

        ' Opens the converted file at SavePath, not the temporary HTML file.
        ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butQuit.Click
        ' The Cancel result is set before Close, so ShowDialog in TabulPR_RunReport returns
        ' Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "-- Generate Report --"
    ''' <summary>
    ''' Write Report information into .html file
    ''' </summary>
    ''' <param name="fileName">Output .html path</param>
    ''' <remarks></remarks>
    Private Sub WriteHtmlReport(ByVal fileName As String)
        ' Output is built in a fixed order: HtmlBegin, header, BodyBegin, content, then BodyEnd
        ' and HtmlEnd. An exception from a group skips the closing calls, and OK_Button_Click then
        ' skips the conversion.
        Dim writer As New ReportWriter(fileName)
        writer.HtmlBegin() : writer.RenderHeader(My.Resources.LocalizedStrings.TabulPR_Fra_Html_Title) : writer.BodyBegin()

        writer.RenderH(My.Resources.LocalizedStrings.TabulPR_Fra_Html_Title, 1, "center")
        writer.RenderUserSetting() : writer.RenderDateInfo()

        ' Only checked rows are reported. Each row's Tag holds its alignment, and SubItems 3, 4
        ' and 5 hold the start station text, the end station text and the group name read below.
        For Each item As ListViewItem In ListView.Items
            If item.Checked = True Then
                Dim oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
                Dim stationStart As Double, stationEnd As Double
                oAlignment = item.Tag
                ' Every group of the alignment is compared with the row's group name, so a row
                ' normally yields one section. If two groups share that name, both are appended
                ' with the same station range.
                For jCount As Integer = 0 To (oAlignment.SampleLineGroups.Count - 1)
                    Dim oSLG As Autodesk.AECC.Interop.Land.AeccSampleLineGroup = oAlignment.SampleLineGroups.Item(jCount)
                    If (oSLG IsNot Nothing) And (item.SubItems.Item(5).Text = oSLG.Name) Then
                        ' The station text is turned back into a raw station using the alignment's
                        ' StationIndexIncrement. The result is used both for the range line and as
                        ' the extraction range.
                        stationStart = ReportUtilities.GetRawStation(item.SubItems.Item(3).Text, oSLG.Parent.StationIndexIncrement, Nothing)
                        stationEnd = ReportUtilities.GetRawStation(item.SubItems.Item(4).Text, oSLG.Parent.StationIndexIncrement, Nothing)
                        Try
                            ' A failure in one group is passed on to the caller, so an incomplete
                            ' report is never presented.
                            AppendReport(oSLG, stationStart, stationEnd, writer) : ctlProgressBar.PerformStep()
                        Catch ex As Exception : Debug.Assert(False, ex.Message) : Throw
                        End Try
                    End If
                Next
            End If
        Next

        writer.BodyEnd() : writer.HtmlEnd()
    End Sub

    ''' <summary>
    ''' Append SLG information to the Html report
    ''' </summary>
    ''' <param name="oSLG">AECC SLG</param>
    ''' <param name="stationStart">Start station</param>
    ''' <param name="stationEnd">End station</param>
    ''' <param name="oHtmlWriter">ReportWriter</param>
    ''' <remarks></remarks>
    Private Sub AppendReport(ByVal oSLG As Autodesk.AECC.Interop.Land.AeccSampleLineGroup, ByVal stationStart As Double, ByVal stationEnd As Double, ByVal oHtmlWriter As ReportWriter)
        ' Returns without writing anything if either the group or the writer is Nothing.
        If oSLG Is Nothing Or oHtmlWriter Is Nothing Then Exit Sub

        ' Each group section opens with a rule, then three lines about the parent alignment, then
        ' an eight-column table.
        oHtmlWriter.RenderHr()

        Dim sTemp As String

        sTemp = My.Resources.LocalizedStrings.AxePlan_Html_Align_Name
        sTemp += " " + oSLG.Parent.Name
        oHtmlWriter.RenderLine(sTemp, False)

        sTemp = String.Format(My.Resources.LocalizedStrings.Common_Html_Description_One_Param, oSLG.Parent.Description)
        oHtmlWriter.RenderLine(sTemp, False)

        ' The range line shows the requested start and end stations, formatted with station
        ' equations, not the alignment's full range.
        sTemp = String.Format(My.Resources.LocalizedStrings.TabulTN_Html_Plage_Abscisse, oSLG.Parent.GetStationStringWithEquations(stationStart), oSLG.Parent.GetStationStringWithEquations(stationEnd))
        oHtmlWriter.RenderLine(sTemp, False)

        oHtmlWriter.RenderBr()
        ' The header cell order must match Value(0) to Value(7) in the rows below. Moving a column
        ' means moving both.
        oHtmlWriter.TableBegin("1", "100%")
        oHtmlWriter.TrBegin()
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_Numero, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_PK, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_ZTN, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_ZPR, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_X, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_Y, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_DevG, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.TabulPR_Html_TblTitle_DevD, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.TrEnd()

        '	call function for data extraction
        TabulPR_DataExtractor.ExtractData(oSLG, stationStart, stationEnd)
        '	loop trough all sample lines
        For Each Value As Object() In TabulPR_DataExtractor.g_oSampleLineDataArr.Values()
            ' g_oSampleLineDataArr is read right after ExtractData fills it. Exit For stops at the
            ' first empty entry, so later entries are not rendered. For example, with three
            ' entries where the second is Nothing, only one row is written.
            If Value Is Nothing Then Exit For
            oHtmlWriter.TrBegin()
            ' N°
            oHtmlWriter.RenderTd(Value(0), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Cells are rendered exactly as ExtractData stored them; no formatting or rounding
            ' happens here.
            oHtmlWriter.RenderTd(Value(1), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Zh ----
            oHtmlWriter.RenderTd(Value(2), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Zh ----
            oHtmlWriter.RenderTd(Value(3), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' X ----
            oHtmlWriter.RenderTd(Value(4), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Y ----
            oHtmlWriter.RenderTd(Value(5), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Dev_G ----
            oHtmlWriter.RenderTd(Value(6), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Dev_D ----
            oHtmlWriter.RenderTd(Value(7), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
            '-----------
            oHtmlWriter.TrEnd()
        Next

        ' The table and a trailing break close the section, so the next group starts after a break
        ' and its own rule.
        oHtmlWriter.TableEnd()
        oHtmlWriter.RenderBr()
    End Sub
#End Region

#Region "-- Obsolete --"
    ''' <summary>
    ''' Fills ListView with one checked row per sample line group whose alignment is a corridor
    ''' baseline. Each group is also recorded in g_oSampleLineGroupeArr, in the same order as the
    ''' rows.
    ''' </summary>
    Private Sub FillGrid()
        ''Remplissage de la Listview contenant les groupes de tabulations
        Dim oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment
        Dim oSLGroupe As Autodesk.AECC.Interop.Land.AeccSampleLineGroup
        Dim oCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor = Nothing
        Dim oProfilePR As Autodesk.AECC.Interop.Land.AeccProfile = Nothing
        Dim oProfileTN As Autodesk.AECC.Interop.Land.AeccProfile = Nothing
        Dim i As Integer
        Dim nSampleLineGroupIndex As Long = -1

        ' On Error Resume Next skips any failing statement instead of stopping, so a row can be
        ' added with missing subitems. Err is set at the end to report the outcome.
        On Error Resume Next

        ' ------ Begin Siteless Alignment ------
        If ReportApplication.AeccXDocument.AlignmentsSiteless.Count > 0 Then
            For Each oAlignment In ReportApplication.AeccXDocument.AlignmentsSiteless
                If FindCorridor(oAlignment, oCorridor, oProfilePR, oProfileTN) Then
                    For i = 0 To oAlignment.SampleLineGroups.Count - 1
                        oSLGroupe = oAlignment.SampleLineGroups.Item(i)
                        ' The row's own text stays empty, so the group name is SubItems(1).
                        ' Description, start and end station strings, alignment, corridor and
                        ' profile names follow at 2 to 7.
                        Dim lvItem As ListViewItem = New ListViewItem()
                        lvItem.SubItems.Add(oSLGroupe.Name)
                        lvItem.SubItems.Add(oSLGroupe.Description)
                        lvItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.StartingStation))
                        lvItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.EndingStation))
                        lvItem.SubItems.Add(oAlignment.Name)
                        lvItem.SubItems.Add(oCorridor.Name)
                        lvItem.SubItems.Add(oProfilePR.Name)
                        lvItem.Checked = True
                        ListView.Items.Add(lvItem)
                        ' The index starts at -1, so the first group lands at 0. ReDim Preserve
                        ' then grows the array by one slot per row and keeps earlier entries.
                        nSampleLineGroupIndex += 1
                        ReDim Preserve g_oSampleLineGroupeArr(nSampleLineGroupIndex)
                        g_oSampleLineGroupeArr(nSampleLineGroupIndex) = oSLGroupe
                    Next i
                End If
            Next oAlignment
        End If
        ' ------ End Siteless Alignment --------

        ' ------ Begin Site Alignment ----------
        For Each oSite As Autodesk.AECC.Interop.Land.AeccSite In ReportApplication.AeccXDatabase.Sites
            For Each oAlignment In oSite.Alignments
                If FindCorridor(oAlignment, oCorridor, oProfilePR, oProfileTN) Then
                    For i = 0 To oAlignment.SampleLineGroups.Count - 1
                        oSLGroupe = oAlignment.SampleLineGroups.Item(i)
                        Dim lvItem As ListViewItem = New ListViewItem()
                        lvItem.SubItems.Add(oSLGroupe.Name)
                        lvItem.SubItems.Add(oSLGroupe.Description)
                        lvItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.StartingStation))
                        lvItem.SubItems.Add(oAlignment.GetStationStringWithEquations(oAlignment.EndingStation))
                        lvItem.SubItems.Add(oAlignment.Name)
                        lvItem.SubItems.Add(oCorridor.Name)
                        lvItem.SubItems.Add(oProfilePR.Name)
                        lvItem.Checked = True
                        ListView.Items.Add(lvItem)
                        nSampleLineGroupIndex += 1
                        ReDim Preserve g_oSampleLineGroupeArr(nSampleLineGroupIndex)
                        g_oSampleLineGroupeArr(nSampleLineGroupIndex) = oSLGroupe
                    Next i
                End If
            Next oAlignment
        Next oSite
        ' ------ End Site Alignment ------------

        'Vérification nb elts < 0
        If Not (nSampleLineGroupIndex < 0) Then  'Il y a au moins un groupe de tabulation présent dans le dessin proposé
            ' An index of 0 or above means at least one row was added. Err is cleared so that
            ' errors skipped earlier are not seen by the caller.
            Err.Clear()
        Else
            MsgBox("Pas de groupe de tabulations présent dans ce dessin")
            ' Err.Number 1 marks the no-group case for any caller that checks Err after this call.
            Err.Number = 1
        End If
    End Sub

    Private Sub GetCaptions()
        ' ReDim with an upper bound of 7 gives eight slots, indexed by nIncludeIndex through
        ' nCorridorNameIndex.
        ReDim sCaptionArr(7)
        sCaptionArr(nIncludeIndex) = "Inclure"
        sCaptionArr(nNameIndex) = "Groupe Tabulation"
        sCaptionArr(nDescriptionIndex) = "Description"
        sCaptionArr(nStationStartIndex) = "PK Début"
        sCaptionArr(nStationEndIndex) = "PK Fin"
        sCaptionArr(nAlignNameIndex) = "Axe"
        sCaptionArr(nProfileNameIndex) = "Profil"
        sCaptionArr(nCorridorNameIndex) = "Profilé"
    End Sub
#End Region

#Region "-- Ctls --"
    ''' <summary>
    ''' These helpers are created in Dlg_TabulPR_Load and are Nothing until the form has loaded.
    ''' </summary>
    Private ctlProgressBar As CtrlProgressBar
    Private ctlSaveReport As CtrlSaveReportFile
    Private ctlStartStation As CtrlStationTextBox
    Private ctlEndStation As CtrlStationTextBox
    Private ctlSLGroupListView As CtrlSLGroupListView
#End Region

#Region "-- Variables Obsolete --"
    'Primary Variables
    Private g_oProfile As Autodesk.AECC.Interop.Land.AeccProfile
    Private g_oSampleLineGroupe As Autodesk.AECC.Interop.Land.AeccSampleLineGroup
    Private g_StartStation As Double
    Private g_EndStation As Double
    Private g_sFileName As String
    Private g_reportFileName As String
    Private g_oCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor

    ''' <summary>
    ''' Column indices into sCaptionArr, from 0 to 7; nLastIndex equals the highest one.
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

    Private sCaptionArr() As String  'We need 8 entries
    ''' <summary>
    ''' FillGrid grows this array one element at a time, in the same order as the rows it adds.
    ''' </summary>
    Private g_oSampleLineGroupeArr() As Object
#End Region

End Class
