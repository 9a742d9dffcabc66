' Collects breakline check limits (maximum segment length, maximum elevation change, and an
' elevation range) and writes an HTML report, converted to the user's chosen file type, of the
' segments that BreakingTools returns. The sources are the checked surfaces, the checked survey
' databases, or the drawing's survey figures. A Create report click runs WriteHTMLReport, which
' calls createCheckReport to pick the source builder from the selected radio button. Each builder
' fills SegmentCheckResult objects whose descriptions and rows AppendReport renders as tables. All
' of these methods advance one shared progress bar.
#Region "Matches '13_5_Report_Limitations_BreaklineCheck_LookAndFunctionality.doc' 20100805"

#Region "Imports"
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Imports BreakingToolsWrap
#End Region

Public Class UI_BreakingCheck


#Region "Public methods"
    ''' <summary>
    ''' Passes a fresh instance of this form to ReportUtilities.RunReport; nothing else on the class
    ''' is public.
    ''' </summary>
    Public Shared Sub BreaklineCheck_RunReport()
        ReportUtilities.RunReport(New UI_BreakingCheck)
    End Sub

#End Region

#Region "UI operations"

    ''' <summary>
    ''' Both helpers are created in the Load handler, so every create-report method depends on Load
    ''' having run first.
    ''' </summary>
    Private ctlProgressBar As Report.CtrlProgressBar
    Private ctlSaveReport As Report.CtrlSaveReportFile


#Region "Init"
    ''' <summary>
    ''' Sets the ranges and defaults for the four numeric inputs, then wires up the progress bar,
    ''' the save controls and the tooltips.
    ''' </summary>
    Private Sub UI_BreakingCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' Numeric Text Box
        numericMaxLength.Minimum = 0
        ' Lengths and the elevation change cannot go below zero; the upper bound is Int32.MaxValue
        ' widened to Decimal.
        numericMaxLength.Maximum = Int32.MaxValue
        ' Defaults are 100 for length and 1000 for elevation change, each shown with three
        ' decimals and stepping by 100.
        numericMaxLength.Value = 100
        numericMaxLength.DecimalPlaces = 3
        numericMaxLength.Increment = 100

        numericDeltaZ.Minimum = 0
        numericDeltaZ.Maximum = Int32.MaxValue
        numericDeltaZ.Value = 1000
        numericDeltaZ.DecimalPlaces = 3
        numericDeltaZ.Increment = 100

        ' Elevations may be negative. The defaults of 0 and 100 satisfy the min-not-above-max rule
        ' the Validating handlers enforce.
        numericMinElev.Minimum = Int32.MinValue
        numericMinElev.Maximum = Int32.MaxValue
        numericMinElev.Value = 0
        numericMinElev.DecimalPlaces = 3
        numericMinElev.Increment = 100

        numericMaxElev.Minimum = Int32.MinValue
        numericMaxElev.Maximum = Int32.MaxValue
        numericMaxElev.Value = 100
        numericMaxElev.DecimalPlaces = 3
        numericMaxElev.Increment = 100

        '' progress bar
        ctlProgressBar = New Report.CtrlProgressBar
        ' The wrapper drives the designer's progress bar and group box; ProgressBegin, PerformStep
        ' and ProgressEnd are all called through it.
        ctlProgressBar.Initialize(Me.ProgressBar_Creating, Me.GroupBox_Progress)
        '' Save button
        ctlSaveReport = New Report.CtrlSaveReportFile(Me.TextBox_SaveReport, Me.Button_Save)

        '' Set tool tips
        setToolTips()

    End Sub

    '' UptDate Current UI Culture, and set Thread Current thread ui culture
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Each window message goes to LocalizationUtilities before the base form handles it, so
        ' the cached culture stays current for later formatting.
        LocalizationUtilities.UpdateCachedCultureInfo(m)
        MyBase.WndProc(m)
    End Sub
#End Region

    ''' <summary>
    ''' Builds a new CheckParameter from the current Decimal values of the four inputs. It is called
    ''' once per checked source, so each native check gets its own parameter object.
    ''' </summary>
    Private Function getCheckParameter() As CheckParameter
        Dim checkParam As New CheckParameter
        checkParam.maxLength = Me.numericMaxLength.Value
        checkParam.maxDeltaZ = Me.numericDeltaZ.Value
        checkParam.maxElev = Me.numericMaxElev.Value
        checkParam.minElev = Me.numericMinElev.Value
        Return checkParam
    End Function

    ''' <summary>
    ''' Attaches a localized tooltip to each of the four threshold inputs.
    ''' </summary>
    Private Sub setToolTips()
        ReportToolTip.SetToolTip(Me.numericMaxLength, My.Resources.LocalizedStrings.BreakingCheck_ToolTip_MaxLen)

        ReportToolTip.SetToolTip(Me.numericDeltaZ, My.Resources.LocalizedStrings.BreakingCheck_ToolTip_MaxDeltaZ)

        ReportToolTip.SetToolTip(Me.numericMaxElev, My.Resources.LocalizedStrings.BreakingCheck_ToolTip_MaxElev)

        ReportToolTip.SetToolTip(Me.numericMinElev, My.Resources.LocalizedStrings.BreakingCheck_ToolTip_MinElev)

    End Sub

#Region "Buttons operations"

#Region "Help and done buttons"
    Private Sub Button_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Help.Click
        ' Opens the help topic with this fixed identifier.
        ReportUtilities.OpenHelp("IDH_AECC_SURFACE_BREAKLINE_CHECK_REPORT_DLG")
    End Sub

    ''' <summary>
    ''' Routes F1 help requests to the Help button handler; the HelpEventArgs is passed on as plain
    ''' EventArgs.
    ''' </summary>
    Private Sub UI_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Me.Button_Help_Click(sender, hlpevent)
    End Sub

    Private Sub Button_Done_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Done.Click
        Me.Close()
    End Sub
#End Region


#Region "Create report button."
    ''' <summary>
    ''' Does nothing unless the check-list group reports it is ready, so no progress bar or file is
    ''' started for an incomplete selection.
    ''' </summary>
    Private Sub Button_CreateReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_CreateReport.Click
        If Not Me.Group_CheckList.readyToCreate Then Exit Sub

        ' The total step count is the group's progressSteps plus one, the extra step being the
        ' header step in WriteHTMLReport.
        ctlProgressBar.ProgressBegin(Me.Group_CheckList.progressSteps + 1)

        Try
            '' Get temp file name
            Dim tempHtmlFile As String
            ' The report is first written to a random temporary HTML file and only then converted
            ' to the user's path and file type.
            tempHtmlFile = Report.ReportConverter.GetRandomTempHtmlPath()

            '' firstly generate temp html rep.
            WriteHTMLReport(tempHtmlFile)
            '' then convert temp html to user defined file type.
            Report.ReportConverter.GenerateReportFileFromHTML(tempHtmlFile, Me.ctlSaveReport.SavePath, Me.ctlSaveReport.ReportFileType)

        Catch ex As Exception
            ' Any failure while writing or converting ends the progress and returns, so the report
            ' is never opened. The error message is shown to the user.
            ctlProgressBar.ProgressEnd()
            ReportUtilities.QUADATORMsgBox(ex.Message)
            Exit Sub
        End Try

        ' The progress bar ends before the saved file is opened. This line runs only when both
        ' writing and conversion succeeded.
        ctlProgressBar.ProgressEnd()

        '' Open final report using default browser for HTML files
        ReportUtilities.OpenFileByDefaultBrowser(Me.ctlSaveReport.SavePath)
    End Sub

    ''' <summary>
    ''' Writes the report in a fixed order: html, header, body, title, user settings and date, then
    ''' one block per result, then closing body and html tags.
    ''' </summary>
    Private Sub WriteHTMLReport(ByVal fileName As String)
        Dim oWriter As New Report.ReportWriter(fileName)

        '' Html begin
        oWriter.HtmlBegin()
        '' Header begin
        oWriter.RenderHeader(My.Resources.LocalizedStrings.BreakingCheck_Html_Title)
        '' Body begin
        oWriter.BodyBegin()
        '' Write title.
        oWriter.RenderH(My.Resources.LocalizedStrings.BreakingCheck_Html_Title, 1, "center")
        '' Write user setting.
        oWriter.RenderUserSetting()
        '' Write date and time.
        oWriter.RenderDateInfo()

        ' One step marks the finished header.
        ctlProgressBar.PerformStep()

        '' Create check report
        Dim checkReportList As List(Of SegmentCheckResult)
        ' createCheckReport also performs steps, one per checked source or a single step for
        ' survey figures. For three checked surfaces the total is therefore 1 + 3 + 3 = 7 steps.
        checkReportList = createCheckReport()
        '' Append check report.
        Dim segCheckResult As SegmentCheckResult
        ' Results are appended in the order the builders added them, which is the order of the
        ' checked list items.
        For Each segCheckResult In checkReportList
            AppendReport(oWriter, segCheckResult)
            ctlProgressBar.PerformStep()
        Next

        '' Write body end and html end.
        oWriter.BodyEnd()
        oWriter.HtmlEnd()
    End Sub

    ''' <summary>
    ''' Renders one result: a horizontal rule, one line per description, then a bordered full-width
    ''' table. The table has an eight-column header row and one row per SegmentCheckData. When there
    ''' is no check data, only the header row appears.
    ''' </summary>
    Private Sub AppendReport(ByVal oHtmlWriter As Report.ReportWriter, ByVal resTable As SegmentCheckResult)
        oHtmlWriter.RenderHr()

        Dim cDesc As String
        For Each cDesc In resTable.mDescriptions
            oHtmlWriter.RenderLine(cDesc, False)
        Next
        oHtmlWriter.RenderBr()

        oHtmlWriter.TableBegin("1", "100%")
        oHtmlWriter.TrBegin()

        ' The second argument is True for the header cells and False for the data cells below.
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_BreaklineName, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_StartNorthing, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_StartEasting, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_StartElev, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_EndNorthing, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_EndEasting, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_EndElevation, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.BreakingCheck_Html_Column_Problem, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)

        oHtmlWriter.TrEnd()

        Dim cData As SegmentCheckData
        For Each cData In resTable.mCheckDatas
            oHtmlWriter.TrBegin()
            oHtmlWriter.RenderTd(cData.breaklineName, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Coordinates and elevations go through ConsiderLocalSettings for local number
            ' formatting. The breakline name and the problem text are written unchanged.
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(cData.startNorthing), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(cData.startEasting), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(cData.startElevation), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(cData.endNorthing), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(cData.endEasting), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(LocalizationUtilities.ConsiderLocalSettings(cData.endElevation), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(cData.problem, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.TrEnd()

        Next
        oHtmlWriter.TableEnd()

        oHtmlWriter.RenderBr()
    End Sub

    ''' <summary>
    ''' Tests the radio buttons in order: survey database, then survey figures, then surfaces. If
    ''' none is checked, the list comes back empty and the report holds only its header.
    ''' </summary>
    Private Function createCheckReport() As List(Of SegmentCheckResult)
        Dim checkList As New List(Of SegmentCheckResult)

        If Me.Group_CheckList.Radio_SurveyDB.Checked Then
            createSurveyDBCheckReport(checkList)
        ElseIf Me.Group_CheckList.Radio_SurveyFig.Checked Then
            createSurveyFigCheckReport(checkList)
        ElseIf Me.Group_CheckList.Radio_Surface.Checked Then
            createSurfacesCheckReport(checkList)
        End If

        Return checkList
    End Function

    '' check attention.
    Private Sub createSurfacesCheckReport(ByRef reportResults As List(Of SegmentCheckResult))
        Dim checkRes As SegmentCheckResult
        ' Builds one result per checked item, whose Tag must hold a surface. A wrong Tag makes
        ' DirectCast throw, which the Create report handler catches and shows.
        For Each item As ListViewItem In Me.Group_CheckList.ListView_CheckSource.CheckedItems
            Dim surface As Autodesk.AECC.Interop.Land.IAeccSurface = DirectCast(item.Tag, Autodesk.AECC.Interop.Land.IAeccSurface)

            checkRes = New SegmentCheckResult

            checkRes.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurfaceName + " " + surface.Name)
            checkRes.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurfaceDesc + " " + surface.Description)
            addCheckRulesDescription(checkRes.mDescriptions)

            ' Converts the surface's ObjectID to an IntPtr. The native call appends its findings
            ' to this result's own mCheckDatas list.
            BreakingToolsWrap.BreakingTools.getSurfacesCheckReport(CType(surface.ObjectID, System.IntPtr), getCheckParameter(), checkRes.mCheckDatas)

            reportResults.Add(checkRes)

            ctlProgressBar.PerformStep()
        Next

    End Sub

    ''' <summary>
    ''' Adds one line per threshold, joining the label and the control's Text without a space. Text
    ''' shows the displayed form, for example "100.000" with three decimals, rather than the raw
    ''' Decimal.
    ''' </summary>
    Private Sub addCheckRulesDescription(ByVal desc As List(Of String))

        desc.Add(My.Resources.LocalizedStrings.BreakingCheck_UI_Label_MaxLen + LocalizationUtilities.ConsiderLocalSettings(Me.numericMaxLength.Text))

        desc.Add(My.Resources.LocalizedStrings.BreakingCheck_UI_Label_MaxDeltaZ + LocalizationUtilities.ConsiderLocalSettings(Me.numericDeltaZ.Text))

        desc.Add(My.Resources.LocalizedStrings.BreakingCheck_UI_Label_MinElev + LocalizationUtilities.ConsiderLocalSettings(Me.numericMinElev.Text))

        desc.Add(My.Resources.LocalizedStrings.BreakingCheck_UI_Label_MaxElev + LocalizationUtilities.ConsiderLocalSettings(Me.numericMaxElev.Text))

    End Sub

    '' check attention.
    Private Sub createSurveyFigCheckReport(ByRef reportResults As List(Of SegmentCheckResult))
        ' Produces a single result for the whole drawing, whatever list items are checked, and so
        ' performs only one progress step.
        Dim checkRes As New SegmentCheckResult

        checkRes.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_DrawingName + " " + ReportUtilities.AeccDoc.Name)
        addCheckRulesDescription(checkRes.mDescriptions)

        BreakingToolsWrap.BreakingTools.getSurveyFigCheckReport(getCheckParameter(), checkRes.mCheckDatas)

        reportResults.Add(checkRes)

        ctlProgressBar.PerformStep()
    End Sub

    '' check attention.
    Private Sub createSurveyDBCheckReport(ByRef reportResults As List(Of SegmentCheckResult))
        Dim checkRes As SegmentCheckResult
        ' Opens each checked survey database before the check and closes it in Finally. An
        ' exception from the check still reaches the Create report handler, but the database is
        ' closed first.
        For Each item As ListViewItem In Me.Group_CheckList.ListView_CheckSource.CheckedItems
            Dim database As Autodesk.AECC.Interop.Survey.IAeccSurveyProject = DirectCast(item.Tag, Autodesk.AECC.Interop.Survey.IAeccSurveyProject)

            database.OpenEx(True)
            Try

            checkRes = New SegmentCheckResult

            checkRes.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurveyDBName + " " + database.Name)

            checkRes.mDescriptions.Add(My.Resources.LocalizedStrings.BreakingCheck_Html_SurveyDBPath + " " + database.Path)
            addCheckRulesDescription(checkRes.mDescriptions)

            ' getCheckParameter is called here without parentheses, which VB treats as the same
            ' call.
            BreakingToolsWrap.BreakingTools.getSurveyDBCheckReport(database.ProjectGUID, getCheckParameter, checkRes.mCheckDatas)

            reportResults.Add(checkRes)

            Finally
                database.Close()
            End Try

            ' The step runs only after the database has been closed successfully.
            ctlProgressBar.PerformStep()
        Next
    End Sub
#End Region

#Region "Custom data check."
    ''' <summary>
    ''' Keeps focus on the minimum while it exceeds the maximum. Equal values pass, since only a
    ''' positive Compare result cancels. For example, a minimum of 150 against a maximum of 100
    ''' cancels, selects the text and shows the error.
    ''' </summary>
    Private Sub numericMinElev_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles numericMinElev.Validating
        If Decimal.Compare(Me.numericMinElev.Value, Me.numericMaxElev.Value) > 0 Then
            e.Cancel = True
            Me.numericMinElev.Select(0, Me.numericMinElev.Text.Length)
            Me.ErrorProvider_Settings.SetError(Me.numericMinElev, My.Resources.LocalizedStrings.Breakingcheck_UI_MinLessMax)
        End If
    End Sub
    ''' <summary>
    ''' Validated fires only after Validating passes, so the error icon is cleared only once the
    ''' values are valid.
    ''' </summary>
    Private Sub numericMinElev_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles numericMinElev.Validated
        Me.ErrorProvider_Settings.SetError(Me.numericMinElev, "")
    End Sub

    ''' <summary>
    ''' Applies the same rule from the maximum's side, so lowering the maximum below the minimum is
    ''' blocked here.
    ''' </summary>
    Private Sub numericMaxElev_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles numericMaxElev.Validating
        If Decimal.Compare(Me.numericMinElev.Value, Me.numericMaxElev.Value) > 0 Then
            e.Cancel = True
            Me.numericMaxElev.Select(0, Me.numericMaxElev.Text.Length)
            Me.ErrorProvider_Settings.SetError(Me.numericMaxElev, My.Resources.LocalizedStrings.BreakingCheck_UI_MaxGreaterMin)
        End If
    End Sub
    Private Sub numericMaxElev_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles numericMaxElev.Validated
        Me.ErrorProvider_Settings.SetError(Me.numericMaxElev, "")
    End Sub
#End Region

#Region "wrapper classes"
    ''' <summary>
    ''' Holds one source's report block: the description lines and the rows from the native check.
    ''' Both lists are created with the object, so neither is ever Nothing when the builders and
    ''' AppendReport use them.
    ''' </summary>
    Friend Class SegmentCheckResult
        Public mDescriptions As New List(Of String)
        Public mCheckDatas As New List(Of SegmentCheckData)
    End Class
#End Region


#End Region

#End Region

End Class
#End Region
