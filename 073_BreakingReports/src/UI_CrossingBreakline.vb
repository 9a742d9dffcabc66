' Builds an HTML report of crossing breaklines, converts it to the chosen output file and opens
' it. The create-report click checks the check-list group, sizes the progress bar and writes a
' temporary HTML file. It then converts that file to the save path and type taken from the
' save-report control. WriteHtmlReport gets one result per source from createCrossingReport, which
' picks checked survey databases, checked surfaces or the drawing's survey figures by radio
' button. Each result's crossing list is filled by BreakingTools with the user's
' elevation-difference threshold, then rendered as a table by AppendReport.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.Survey
Imports Autodesk.AECC.Interop.UiSurvey
Imports Autodesk.AECC.Interop.Land
Imports BreakingToolsWrap

Public Class UI_CrossingBreakline

    ''' <summary>
    ''' Entry point that hands a new instance of this form to ReportUtilities.RunReport.
    ''' </summary>
    Public Shared Sub CrossingBreakline_RunReport()
        ReportUtilities.RunReport(New UI_CrossingBreakline)
    End Sub

#Region "Private variables"
    ''' <summary>
    ''' Both controls are created in Load, and report creation relies on them, so they exist before
    ''' any button can be used.
    ''' </summary>
    Private ctlProgressBar As Report.CtrlProgressBar
    Private ctlSaveReport As Report.CtrlSaveReportFile
#End Region

    Private Sub UI_CrossingBreakline_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The threshold allows 0 to Integer.MaxValue with three decimals. The spin arrows move by
        ' 100, while typed values keep their three decimal places.
        numericElevationDifferenceThreshold.Minimum = New Decimal(0.0)
        numericElevationDifferenceThreshold.Maximum = New Decimal(Integer.MaxValue)
        numericElevationDifferenceThreshold.Value = New Decimal(0.0)
        numericElevationDifferenceThreshold.DecimalPlaces = 3
        numericElevationDifferenceThreshold.Increment = New Decimal(100)
        ctlProgressBar = New Report.CtrlProgressBar()
        ctlProgressBar.Initialize(ProgressBar_Creating, GroupBox_Progress)
        ctlSaveReport = New Report.CtrlSaveReportFile(TextBox_SaveReport, Button_Save)

        setToolTips()
    End Sub

#Region "GUI related, event handlers, etc"
    ''' <summary>
    ''' Every window message goes to LocalizationUtilities.UpdateCachedCultureInfo before default
    ''' processing, so the cached culture data can be refreshed from any message.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        LocalizationUtilities.UpdateCachedCultureInfo(m)
        MyBase.WndProc(m)
    End Sub

    Private Sub setToolTips()
        ReportToolTip.SetToolTip(numericElevationDifferenceThreshold, My.Resources.LocalizedStrings.BreakingCheck_ToolTip_ElevationDifferenceThreshold)
    End Sub

    Private Sub Button_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Help.Click
        ReportUtilities.OpenHelp("IDH_AECC_SURFACE_CROSSING_BREAKLINE_REPORT_DLG")
    End Sub

    ''' <summary>
    ''' F1 help reuses the Help button handler, so both open the same help topic.
    ''' </summary>
    Private Sub UI_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Button_Help_Click(sender, hlpevent)
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Me.Close()
    End Sub
#End Region

#Region "Html report generating"
    Private Sub Button_CreateReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_CreateReport.Click
        If Not Group_CheckList.readyToCreate() Then
            Exit Sub
        End If

        ' The extra step is for the PerformStep call made after the header is written. With two
        ' checked surfaces, PerformStep runs 1 + 2 + 2 = 5 times: once for the header, once per
        ' surface while building results, and once per surface while rendering.
        ctlProgressBar.ProgressBegin(Group_CheckList.progressSteps() + 1)
        Try
            ' Any exception ends the progress bar, shows the error and returns without opening
            ' anything, so a failed run shows no report.
            Dim sTempHtmlFile As String = Report.ReportConverter.GetRandomTempHtmlPath()
            WriteHtmlReport(sTempHtmlFile)
            Report.ReportConverter.GenerateReportFileFromHTML(sTempHtmlFile, ctlSaveReport.SavePath, ctlSaveReport.ReportFileType)
        Catch ex As Exception
            ctlProgressBar.ProgressEnd()
            ReportUtilities.QUADATORMsgBox(ex.Message)
            Exit Sub
        End Try
        ' The progress bar is ended only on success here, because the Catch block ends it itself
        ' before returning.
        ctlProgressBar.ProgressEnd()
        ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)
    End Sub

    Private Sub WriteHtmlReport(ByVal fileName As String)
        Dim oHtmlWriter As New Report.ReportWriter(fileName)
        oHtmlWriter.HtmlBegin()
        oHtmlWriter.RenderHeader(My.Resources.LocalizedStrings.CrossingBreakline_Html_Title)
        oHtmlWriter.BodyBegin()

        oHtmlWriter.RenderH(My.Resources.LocalizedStrings.CrossingBreakline_Html_Title, 1, "center")

        oHtmlWriter.RenderUserSetting()
        oHtmlWriter.RenderDateInfo()

        ctlProgressBar.PerformStep()

        ' Results are built after the header is written, so the first progress step shows before
        ' the crossing checks run.
        Dim reportResults As List(Of CrossingCheckResult) = createCrossingReport()
        For Each result As CrossingCheckResult In reportResults
            AppendReport(oHtmlWriter, result)
            ctlProgressBar.PerformStep()
        Next

        oHtmlWriter.BodyEnd()
        oHtmlWriter.HtmlEnd()
    End Sub

    ''' <summary>
    ''' Renders one source as a rule, its description lines, then a bordered full-width table with a
    ''' header row and one row per crossing. Northing, easting and elevation difference are
    ''' formatted through ConsiderLocalSettings.
    ''' </summary>
    Private Sub AppendReport(ByVal oHtmlWriter As Report.ReportWriter, ByVal resTable As CrossingCheckResult)
        oHtmlWriter.RenderHr()
        For Each str As String In resTable.mDescriptions
            oHtmlWriter.RenderLine(str, False)
        Next
        oHtmlWriter.RenderBr()
        oHtmlWriter.TableBegin("1", "100%")
        oHtmlWriter.TrBegin()
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.CrossingBreakline_Html_Breakline1, True, "left")
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.CrossingBreakline_Html_Breakline2, True, "left")
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.CrossingBreakline_Html_Northing, True, "left")
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.CrossingBreakline_Html_Easting, True, "left")
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.CrossingBreakline_Html_ElevDiff, True, "left")
        oHtmlWriter.TrEnd()
        For Each crossingData As CrossingData In resTable.mCrossingDatas
            oHtmlWriter.TrBegin()
            oHtmlWriter.RenderTd(crossingData.breakline1Name, False, "left")
            oHtmlWriter.RenderTd(crossingData.breakline2Name, False, "left")
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(crossingData.northing), False, "left")
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(crossingData.easting), False, "left")
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(crossingData.elevationDifference), False, "left")
            oHtmlWriter.TrEnd()
        Next
        oHtmlWriter.TableEnd()
        oHtmlWriter.RenderBr()
    End Sub

    ''' <summary>
    ''' Holds the output for one source. Both lists are created with the object, so BreakingTools
    ''' can fill mCrossingDatas in place.
    ''' </summary>
    Friend Class CrossingCheckResult
        Public mDescriptions As New List(Of String)
        Public mCrossingDatas As New List(Of BreakingToolsWrap.CrossingData)
    End Class

    ''' <summary>
    ''' Exactly one branch runs, chosen by the checked radio button. If none is checked, the list is
    ''' empty and the report has only its header, settings and date.
    ''' </summary>
    Private Function createCrossingReport() As List(Of CrossingCheckResult)
        Dim reportResults As New List(Of CrossingCheckResult)
        If (Group_CheckList.Radio_SurveyDB.Checked) Then
            createSurveyDBCrossingReport(reportResults)
        ElseIf (Group_CheckList.Radio_SurveyFig.Checked) Then
            createSurveyFigCrossingReport(reportResults)
        ElseIf (Group_CheckList.Radio_Surface.Checked) Then
            createSurfacesCrossingReport(reportResults)
        End If
        Return reportResults
    End Function

    ''' <summary>
    ''' Each checked item's Tag is cast to IAeccSurface. A surface yields one result holding its
    ''' name and description, and its crossings are found by ObjectID.
    ''' </summary>
    Private Sub createSurfacesCrossingReport(ByRef reportResults As List(Of CrossingCheckResult))
        Dim result As CrossingCheckResult
        For Each lvi As ListViewItem In Group_CheckList.ListView_CheckSource.CheckedItems
            Dim surface As IAeccSurface = lvi.Tag
            result = New CrossingCheckResult()
            result.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurfaceName + " " + surface.Name)
            result.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurfaceDesc + " " + surface.Description)

            ' The threshold is read from the control on each pass, so every surface is checked
            ' with the same value.
            BreakingTools.getSurfacesCrossingReport( _
                surface.ObjectID, _
                Convert.ToDouble(numericElevationDifferenceThreshold.Value), _
                result.mCrossingDatas)

            reportResults.Add(result)
            ctlProgressBar.PerformStep()
        Next
    End Sub
    ''' <summary>
    ''' Produces a single result for the drawing, named after ReportUtilities.AeccDoc, no matter
    ''' which list items are checked.
    ''' </summary>
    Private Sub createSurveyFigCrossingReport(ByRef reportResults As List(Of CrossingCheckResult))
        Dim result As CrossingCheckResult
        result = New CrossingCheckResult()
        result.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_DrawingName + " " + ReportUtilities.AeccDoc.Name)

        BreakingTools.getSurveyFigCrossingReport( _
            Convert.ToDouble(numericElevationDifferenceThreshold.Value), _
            result.mCrossingDatas)

        reportResults.Add(result)
        ctlProgressBar.PerformStep()
    End Sub

    ''' <summary>
    ''' Each checked item's Tag is cast to IAeccSurveyProject. Crossings are looked up by the
    ''' project's ProjectGUID.
    ''' </summary>
    Private Sub createSurveyDBCrossingReport(ByRef reportResults As List(Of CrossingCheckResult))
        Dim result As CrossingCheckResult
        For Each lvi As ListViewItem In Group_CheckList.ListView_CheckSource.CheckedItems
            Dim CmnDB As IAeccSurveyProject = lvi.Tag
            ' The project is opened before its name, path and crossings are read. The Finally
            ' block closes it even if one of those steps throws. If OpenEx itself throws, the Try
            ' is never entered and Close is not called.
            CmnDB.OpenEx(True)
            Try

            result = New CrossingCheckResult()
            result.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurveyDBName + " " + CmnDB.Name)
            result.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurveyDBPath + " " + CmnDB.Path)

            BreakingTools.getSurveyDBCrossingReport( _
                CmnDB.ProjectGUID, _
                Convert.ToDouble(numericElevationDifferenceThreshold.Value), _
                result.mCrossingDatas)

            reportResults.Add(result)
            ctlProgressBar.PerformStep()

            Finally
                ' An exception here still leaves the loop and reaches the Catch in the
                ' create-report handler, so no report is opened.
                CmnDB.Close()
            End Try
        Next
    End Sub
#End Region
End Class
