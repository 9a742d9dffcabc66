' Builds an HTML report of horizontal alignment geometry for the alignments checked in a list
' view, then turns it into the report file chosen by the user and opens it. Dlg_InfoAxe_Load wires
' helper controls around the designer widgets. The Create button then writes a temporary HTML file
' through WriteHtmlReport, which calls AppendReport once per checked alignment. AppendReport
' renders rows from data that AxePlan_DataExtractor produces for that alignment's station range.
' An exception from any alignment travels back to the click handler, which ends the progress
' display, shows the message and skips both conversion and opening.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports System.Windows.Forms

Imports acAp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class Dlg_InfoAxe

    Dim m_oQuadatorApp As Autodesk.AutoCAD.Interop.IQuadatorApplication
    Dim m_oQuadatorDoc As Autodesk.AutoCAD.Interop.IQuadatorDocument

    Dim m_oAeccApp As Autodesk.AECC.Interop.UiLand.IAeccApplication
    Dim m_oAeccDb As Autodesk.AECC.Interop.Land.IAeccDatabase
    Dim m_oAeccDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument

    ''' <summary>
    ''' These helper wrappers are created only in Dlg_InfoAxe_Load, so they stay Nothing until the
    ''' form has loaded, and both button handlers rely on that.
    ''' </summary>
    Dim ctlProgressBar As CtrlProgressBar
    Dim ctlSaveReport As CtrlSaveReportFile

    Dim ctlStartStation As CtrlStationTextBox
    Dim ctlEndStation As CtrlStationTextBox

    Dim ctlAlignmentListView As CtrlAlignmentListView

    Private g_oAlignment As AeccAlignment
    Private g_sFileName As String

    Private g_reportFileName As String

    Private g_StartStation As Double
    Private g_EndStation As Double

    ''' <summary>
    ''' Shows the dialog modally, which blocks until it closes, then disposes it so the form's
    ''' resources are released right after use.
    ''' </summary>
    Public Shared Sub AxePlan_RunReport()

        Dim dlg As New Dlg_InfoAxe

        dlg.ShowDialog()

        dlg.Dispose()
        dlg = Nothing

    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCreate.Click

        ' The rest of the handler assumes at least one checked alignment, because the progress
        ' range and the report loop are both driven by the checked items.
        If ctlAlignmentListView.WinListView.CheckedItems.Count = 0 Then
            ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.Alignment_Msg_SelectOneFirst, Nothing, MsgBoxStyle.OkOnly)
            Return
        End If

        ' The range equals the number of checked alignments, matching the single PerformStep that
        ' WriteHtmlReport makes per alignment, so three checked alignments give three steps.
        ctlProgressBar.ProgressBegin(ctlAlignmentListView.WinListView.CheckedItems.Count)

        Try
            ' The HTML goes to a temporary path first and is then converted into the save path and
            ' file type picked in the save-report control.
            Dim sTempHtmlFilePath As String = ReportConverter.GetRandomTempHtmlPath()
            WriteHtmlReport(sTempHtmlFilePath)
            ReportConverter.GenerateReportFileFromHTML(sTempHtmlFilePath, ctlSaveReport.SavePath, ctlSaveReport.ReportFileType)
        Catch ex As System.Exception
            ' The assert only fires in debug builds, while the progress reset and message box
            ' below run in every build.
            Debug.Assert(False, ex.Message)
            ctlProgressBar.ProgressEnd()
            ReportUtilities.QUADATORMsgBox(ex.Message, Nothing, MsgBoxStyle.OkOnly)
            ' Returning here means a failed report is never converted or opened.
            Return
        End Try

        ctlProgressBar.ProgressEnd()

        ' This is reached only after the HTML was written and converted without an exception.
        ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butQuit.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dlg_InfoAxe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ctlStartStation = New CtrlStationTextBox
        ' The station boxes are created before the list view helper because its Initialize call
        ' receives them.
        ctlStartStation.Initialize(StartStaEdit)

        ctlEndStation = New CtrlStationTextBox
        ctlEndStation.Initialize(EndStaEdit)

        ctlAlignmentListView = New CtrlAlignmentListView
        ctlAlignmentListView.Initialize(ListView, ctlStartStation, ctlEndStation)

        ctlProgressBar = New CtrlProgressBar
        ctlProgressBar.Initialize(pbrRapport, GroupBox_Create)

        ctlSaveReport = New CtrlSaveReportFile(tbxReportName, butReportName)
    End Sub

    ''' <summary>
    ''' Writes a complete HTML document: the header and title, the user settings and date, then one
    ''' section per checked alignment. The Begin and End calls are paired so the document stays well
    ''' formed.
    ''' </summary>
    Private Sub WriteHtmlReport(ByVal fileName As String)
        ' Create a ReportWriter to write HTML
        Dim oHtmlWriter As ReportWriter = New ReportWriter(fileName)

        oHtmlWriter.HtmlBegin()
        oHtmlWriter.RenderHeader(My.Resources.LocalizedStrings.AxePlan_Html_Title)
        oHtmlWriter.BodyBegin() ' <body>

        oHtmlWriter.RenderH(My.Resources.LocalizedStrings.AxePlan_Html_Title, 1, "center")

        ' Write user settings and date info
        oHtmlWriter.RenderUserSetting()
        oHtmlWriter.RenderDateInfo()

        ' Write each alignment report
        Dim oChkItem As System.Windows.Forms.ListViewItem
        ' Items are handled in the order of the CheckedItems collection, which sets the order of
        ' the sections in the report.
        For Each oChkItem In Me.ctlAlignmentListView.WinListView.CheckedItems
            Dim oAlignment As AeccAlignment

            Dim dRawStationStart As Double, dRawStationEnd As Double
            ' The station range comes from the list view helper for each item, so every alignment
            ' can cover a different range.
            dRawStationStart = ctlAlignmentListView.StartRawStation(oChkItem)
            dRawStationEnd = ctlAlignmentListView.EndRawStation(oChkItem)

            ' A failure on one alignment is passed on to the caller, so an incomplete report is
            ' never presented.
            Try
                ' The list item's Tag is expected to hold the alignment. If it holds another type,
                ' CType throws, and that exception is rethrown like any other failure.
                oAlignment = CType(oChkItem.Tag, AeccAlignment)
                Me.AppendReport(oAlignment, dRawStationStart, dRawStationEnd, oHtmlWriter)
                ctlProgressBar.PerformStep()

            Catch ex As System.Exception
                Debug.Assert(False, ex.Message)
                Throw
            End Try
        Next

        oHtmlWriter.BodyEnd() ' </body>
        oHtmlWriter.HtmlEnd()

    End Sub

    Private Sub AppendReport(ByVal oAlignment As AeccAlignment, ByVal stationStart As Double, ByVal stationEnd As Double, ByVal oHtmlWriter As ReportWriter)

        ' A missing alignment or writer makes this return without writing anything, not even the
        ' separator line. Or evaluates both tests, which costs nothing here.
        If (oAlignment Is Nothing) = True Or (oHtmlWriter Is Nothing) = True Then Return

        oHtmlWriter.RenderHr()

        Dim content As String

        content = My.Resources.LocalizedStrings.AxePlan_Html_Align_Name
        content = content & " " & oAlignment.Name
        oHtmlWriter.RenderLine(content, False)

        content = String.Format(My.Resources.LocalizedStrings.Common_Html_Description_One_Param, oAlignment.Description)
        oHtmlWriter.RenderLine(content, False)

        ' output start & end sta 
        content = String.Format(My.Resources.LocalizedStrings.Alignment_Html_Station_Range, oAlignment.GetStationStringWithEquations(stationStart), oAlignment.GetStationStringWithEquations(stationEnd))
        oHtmlWriter.RenderLine(content, False)

        oHtmlWriter.RenderBr()
        ' Opens a six-column table with border 1 and full width, headed by Element,
        ' Characteristics, Length, Station, X and Y.
        oHtmlWriter.TableBegin("1", "100%")

        oHtmlWriter.TrBegin()
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.AxePlan_Html_TblTitle_Element, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.AxePlan_Html_TblTitle_Caract, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.AxePlan_Html_TblTitle_Longueur, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.AxePlan_Html_TblTitle_Abscisse, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.AxePlan_Html_TblTitle_X, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.AxePlan_Html_TblTitle_Y, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.TrEnd()

        ' This fills AxePlan_DataExtractor.AlignDataArr for this alignment and range, and the loop
        ' below reads it, so it must run first.
        AxePlan_DataExtractor.ExtractData(oAlignment, stationStart, stationEnd)

        Dim index As Integer = 0
        Dim oAlignData() As Object
        ' In each entry, index 0 and 1 hold the start and end station, 2 and 3 the start Y and X,
        ' 4 and 5 the end Y and X, 6 the length, and 7 a sub-array that starts with the entity
        ' type.
        For Each oAlignData In AxePlan_DataExtractor.AlignDataArr.Values

            ' The first empty entry ends the table body, so no entries after it are shown.
            If oAlignData Is Nothing = True Then
                Exit For
            End If

            ' The start point is written once, before the first entity. After that, each entity
            ' writes only its end point, which serves as the start of the next one.
            If index = 0 Then
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(oAlignData(0), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(oAlignData(3), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(oAlignData(2), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()
            End If

            ' The counter goes up before the labels use it, so numbering starts at 1 and runs
            ' across all types. A tangent, then an arc, then a spiral are labelled DR1, ARC2 and
            ' CLO3.
            index = index + 1
            ' When the type sub-array is missing, the loop stops. If this happens on the first
            ' entry, the table still has its start-point row.
            If TypeName(oAlignData(7)) <> "Object()" Then Exit For

            ' A tangent takes one row with its angle and its length.
            If oAlignData(7)(0) = AeccAlignmentEntityType.aeccTangent Then
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("DR" & index, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("ANG=" & oAlignData(7)(1), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(oAlignData(6), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()
            End If

            ' An arc takes three rows for the centre X, the centre Y and the radius, with the
            ' length on the radius row.
            If oAlignData(7)(0) = AeccAlignmentEntityType.aeccArc Then
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("ARC" & index, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("XC=" & oAlignData(7)(1), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()

                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("YC=" & oAlignData(7)(2), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()

                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("R=" & oAlignData(7)(3), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(oAlignData(6), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()
            End If

            ' A spiral takes two rows with its parameter A and its radius, with the length on the
            ' second row.
            If oAlignData(7)(0) = AeccAlignmentEntityType.aeccSpiral Then
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("CLO" & index, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("A=" & oAlignData(7)(1), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()

                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("R=" & oAlignData(7)(2), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(oAlignData(6), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()
            End If

            ' The end-point row is written for every entity that gets this far, including a type
            ' that none of the three branches above matches.
            oHtmlWriter.TrBegin()
            oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(oAlignData(1), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(oAlignData(5), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.RenderTd(oAlignData(4), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            oHtmlWriter.TrEnd()
        Next

        ' The trailing break separates this table from the horizontal rule that begins the next
        ' alignment's section.
        oHtmlWriter.TableEnd()

        oHtmlWriter.RenderBr()

    End Sub

End Class
