' Builds an HTML report of finished-ground profiles that the user picks in a dialog, then converts
' it to the chosen report file and opens it. The shared InfoProfil_RunReport opens the dialog, and
' Load wires the helper controls. The create button sizes the progress bar and writes the HTML to
' a temporary path through WriteHtmlReport, which calls AppendReport once per checked profile.
' AppendReport lists PVIs and points from InfoProfil_DataExtractor, whose extracted data it reads
' right after ExtractData fills it. Any failure ends the progress bar, shows a message and leaves
' the output file unopened.
Option Explicit

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Land

Public Class Dlg_InfoProfil

    ''' <summary>
    ''' Built in Load; OK_Button_Click and WriteHtmlReport use these controls, so they need Load to
    ''' have run first.
    ''' </summary>
    Private ctlProgressBar As CtrlProgressBar
    Private ctlSaveReport As CtrlSaveReportFile
    Private ctlStartStation As CtrlStationTextBox
    Private ctlEndStation As CtrlStationTextBox
    Private ctlProfileListView As CtrlProfileListView

    Public Shared Sub InfoProfil_RunReport()
        Dim dlg As New Dlg_InfoProfil
        ' The dialog is shown modally only when CanOpen finds a profile to list; otherwise the
        ' form is closed without ever being shown.
        If dlg.CanOpen = True Then
            dlg.ShowDialog()
        Else
            dlg.Close()
        End If
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here on both paths.
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Function CanOpen() As Boolean

        CanOpen = True
        ' Open is refused when fewer than one finished-ground profile is counted.
        If CtrlProfileListView.GetProfileCount(AeccProfileType.aeccFinishedGround, True) < 1 Then CanOpen = False

    End Function

    Private Sub Dlg_InfoProfil_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialise le contrôle permettant de sélectionner le fichier du rapport, qui est assigné à la textBox, le bouton de sélection et le bouton du dialogue pour sauvegarde
        ctlSaveReport = New CtrlSaveReportFile(tbxReportName, butReportName)

        'Initilise le contrôle de la progress bar
        ctlProgressBar = New CtrlProgressBar
        ctlProgressBar.Initialize(pbrRapport, GroupBox_Create)

        ' Start and end station boxes are separate instances, one for each edit field.
        ctlStartStation = New CtrlStationTextBox
        ctlStartStation.Initialize(StartStaEdit)
        ctlEndStation = New CtrlStationTextBox
        ctlEndStation.Initialize(EndStaEdit)

        ctlProfileListView = New CtrlProfileListView
        ' The list view control gets both station controls; its StartRawStation and EndRawStation
        ' later give each checked item's station range to WriteHtmlReport.
        ctlProfileListView.Initialize(ListView, ctlStartStation, ctlEndStation)

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCreate.Click
        Dim lContainer As String

        ' With nothing checked there is nothing to report, so the method warns and stops before
        ' touching the progress bar.
        If ctlProfileListView.WinListView.CheckedItems.Count = 0 Then
            ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.Alignment_Msg_SelectOneFirst, Nothing, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' The progress bar gets one step per checked profile, matching the single PerformStep per
        ' profile in WriteHtmlReport.
        ctlProgressBar.ProgressBegin(ctlProfileListView.WinListView.CheckedItems.Count)

        'Sauvegarde du rapport
        Try
            ' HTML goes to a random temporary file first, and GenerateReportFileFromHTML then
            ' turns it into the file at SavePath in the chosen ReportFileType.
            lContainer = ReportConverter.GetRandomTempHtmlPath
            WriteHtmlReport(lContainer)

            ReportConverter.GenerateReportFileFromHTML(lContainer, ctlSaveReport.SavePath, ctlSaveReport.ReportFileType)
        Catch ex As Exception
            ' On failure the method ends the progress bar, shows the error and never opens the output file.
            Debug.Assert(False, ex.Message)
            ctlProgressBar.ProgressEnd()
            ReportUtilities.QUADATORMsgBox(ex.Message, Nothing, MsgBoxStyle.OkOnly)
            Exit Sub
        End Try

        ' The progress bar is ended before the finished file is opened in the default browser.
        ctlProgressBar.ProgressEnd()

        ' Ouverture du fichier html
        ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butQuit.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub WriteHtmlReport(fileName As String)
        Dim oHtmlWriter As ReportWriter
        Dim oItem As ListViewItem

        ' The writer's calls are paired in order: HtmlBegin/HtmlEnd, BodyBegin/BodyEnd, around one
        ' block per checked profile.
        oHtmlWriter = New ReportWriter(fileName)

        oHtmlWriter.HtmlBegin()
        oHtmlWriter.RenderHeader(My.Resources.LocalizedStrings.Profil_Fra_Html_Title)

        oHtmlWriter.BodyBegin()
        oHtmlWriter.RenderH(My.Resources.LocalizedStrings.Profil_Fra_Html_Title, 1, "center")

        oHtmlWriter.RenderUserSetting()
        oHtmlWriter.RenderDateInfo()


        ' Profiles come out in the list view's checked order, each with its own start and end
        ' station.
        For Each oItem In ctlProfileListView.WinListView.CheckedItems


            'récupère la station du listview item 
            Dim StartStation As Double = ctlProfileListView.StartRawStation(oItem)
            Dim EndStation As Double = ctlProfileListView.EndRawStation(oItem)

            ' A failure on one profile is passed on to the caller, so an incomplete report is
            ' never presented.
            Try
                ' The item's Tag holds the profile object that AppendReport reads.
                AppendReport(oItem.Tag, StartStation, EndStation, oHtmlWriter)
                ctlProgressBar.PerformStep()
            Catch ex As Exception
                Debug.Assert(False, ex.Message)
                Throw
            End Try
        Next

        oHtmlWriter.BodyEnd()
        oHtmlWriter.HtmlEnd()

    End Sub

    ''' <summary>
    ''' Renders one profile: a separator, name, description, station range and length, then a
    ''' five-column table of segments, curves and points between stationStart and stationEnd.
    ''' </summary>
    Private Sub AppendReport(ByVal oProfile As AeccProfile, ByVal stationStart As Double, ByVal stationEnd As Double, ByVal oHtmlWriter As ReportWriter)

        Dim lName As String
        Dim lPVIData() As Object
        Dim lSubData() As Object
        Dim lDataArr() As Object
        Dim lprecStation As Double
        Dim lPrecGrade As String
        Dim lPVI As String
        Dim lIsPVI As Boolean
        Dim lPVICurveLenght As Object
        Dim lPviStart As Double
        Dim lPviEnd As Double

        ' A missing profile or writer adds nothing to the report, and no error is raised.
        If oProfile Is Nothing Or oHtmlWriter Is Nothing Then Exit Sub

        oHtmlWriter.RenderHr()

        'nom du profil
        lName = My.Resources.LocalizedStrings.Profil_Fra_Html_Profil_Name
        lName = lName & " " & oProfile.Name
        oHtmlWriter.RenderLine(lName, False)

        'description
        lName = String.Format(My.Resources.LocalizedStrings.Common_Html_Description_One_Param, oProfile.Description)
        oHtmlWriter.RenderLine(lName, False)

        'station start station End
        lName = String.Format(My.Resources.LocalizedStrings.Alignment_Html_Station_Range, oProfile.Alignment.GetStationStringWithEquations(stationStart), oProfile.Alignment.GetStationStringWithEquations(stationEnd))
        oHtmlWriter.RenderLine(lName, False)

        'longeur du profil
        lName = String.Format(My.Resources.LocalizedStrings.Profil_Fra_Html_Axe_Longueur, InfoProfil_DataExtractor.FormatDistSettings(stationEnd - stationStart, True))
        oHtmlWriter.RenderLine(lName, False)
        oHtmlWriter.RenderBr()

        'tableau
        oHtmlWriter.TableBegin("1", "100%")

        'Setting table column Headers
        oHtmlWriter.TrBegin()
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Profil_Fra_Html_TblTitle_Element, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Profil_Fra_Html_TblTitle_Caract, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Profil_Fra_Html_TblTitle_Longueur, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Profil_Fra_Html_TblTitle_Abscisse, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.RenderTd(My.Resources.LocalizedStrings.Profil_Fra_Html_TblTitle_Z, True, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
        oHtmlWriter.TrEnd()

        'retourne les données depuis stationStart vers stationEnd
        InfoProfil_DataExtractor.ExtractData(oProfile, stationStart, stationEnd)

        ' Starting at -1 makes the first entry row 0, which has no preceding segment row; the
        ' second entry becomes row 1, labelled D1.
        Dim lRowCount As Integer = -1

        ' The entry at the start station seeds the previous station (index 1) and the grade (index
        ' 4) for the first segment; without one both start at zero.
        lDataArr = InfoProfil_DataExtractor.ProfilDataArr(stationStart)
        If lDataArr IsNot Nothing Then
            lprecStation = lDataArr(1)
            lPrecGrade = lDataArr(4)
        Else
            lprecStation = 0.0
            lPrecGrade = CStr(0)
        End If

        For Each lPVIData In InfoProfil_DataExtractor.ProfilDataArr.Values

            ' An empty entry ends the table at that point, and later entries are skipped.
            If lPVIData Is Nothing Then
                Exit For
            End If

            'increment row count
            lRowCount = lRowCount + 1

            ' An entry whose index 5 holds an Object() array is a PVI with a curve, and that array
            ' supplies its curve details; any other entry is rendered as a plain point.
            If TypeName(lPVIData(5)) = "Object()" Then
                lIsPVI = True
            Else
                lIsPVI = False
            End If

            lPviStart = 0.0
            lPviEnd = 0.0

            lSubData = lPVIData(5)

            Dim vPviType As Object = "PAR"
            Dim vPviRadius As Object = "R= "
            If lIsPVI Then
                ' Index 13 of the curve array is shown in the length column of the radius row, and
                ' indexes 2 and 5 give the raw curve start and end stations.
                lPVI = lSubData(13)
                lPviStart = lSubData(2)
                lPviEnd = lSubData(5)

                ' The segment row gives the grade carried from the previous entry and the distance
                ' from where it ended to this curve's start; a previous curve ending at 150 and
                ' this one starting at 230 gives 80.
                If lRowCount <> 0 Then
                    'DL entre le premier et le deuxième PVI
                    'Setting Start entry Row 1
                    oHtmlWriter.TrBegin()
                    oHtmlWriter.RenderTd("D" & CStr(lRowCount), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd("PENTE= " & lPrecGrade, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd(InfoProfil_DataExtractor.FormatDistSettings(lPviStart - lprecStation, False), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.TrEnd()
                End If

                'Setting Start entry Row 2
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Curve start row: index 1 in the station column and index 3 in the Z column.
                oHtmlWriter.RenderTd(lSubData(1), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(lSubData(3), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()

                'Setting PVI Start
                oHtmlWriter.TrBegin()

                ' Index 17 chooses the label: parabola and any type other than asymmetric print R
                ' as index 14 times 100, so 0.5 gives 50.
                If lSubData(17) = AeccProfilePVICurveType.aeccParabola Then
                    vPviType = "PAR"
                    vPviRadius = "R= " & InfoProfil_DataExtractor.FormatDistSettings(CDbl(lSubData(14)) * 100, False)
                ElseIf lSubData(17) = AeccProfilePVICurveType.aeccAsymmetric Then
                    vPviType = "ASYM"
                    lPVICurveLenght = lSubData(13)
                    ' Asymmetric curves split the total at index 13 into L1 from index 14 and L2
                    ' as the rest; a total of 120 with index 14 at 50 gives L1 50 and L2 70.
                    vPviRadius = "L1= " & InfoProfil_DataExtractor.FormatDistSettings(lSubData(14), False) & " L2= " & InfoProfil_DataExtractor.FormatDistSettings(lPVICurveLenght - CDbl(lSubData(14)), False)
                Else
                    vPviType = "ARC"
                    vPviRadius = "R= " & InfoProfil_DataExtractor.FormatDistSettings(CDbl(lSubData(14)) * 100, False)
                End If

                oHtmlWriter.RenderTd(vPviType & CStr(lRowCount), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The PVI row labels the curve type with the row number and shows the entry's
                ' station (index 0) and Z (index 2).
                oHtmlWriter.RenderTd("S= " & CStr(lPVIData(0)) & " Z=" & CStr(lPVIData(2)), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()

                'Setting the radius
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(vPviRadius, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(lPVI, False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()

                'Setting PVI End
                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                ' Curve end row: index 4 in the station column and index 6 in the Z column.
                oHtmlWriter.RenderTd(lSubData(4), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(lSubData(6), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()
            Else
                'Setting Pt entry
                lPVI = "&nbsp;"

                ' A plain point has no length, so its start and end are both its own raw station,
                ' and the next segment is measured from it.
                lPviStart = lPVIData(1)
                lPviEnd = lPVIData(1)

                If lRowCount <> 0 Then
                    'DL entre le premier et le deuxième PVI
                    'Setting Start entry Row 1
                    oHtmlWriter.TrBegin()
                    oHtmlWriter.RenderTd("D" & CStr(lRowCount), False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd("PENTE= " & lPrecGrade, False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd(InfoProfil_DataExtractor.FormatDistSettings(lPviStart - lprecStation, False), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                    oHtmlWriter.TrEnd()
                End If

                oHtmlWriter.TrBegin()
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd("&nbsp", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
                ' The point row shows its station (index 0) and Z (index 2) in the last two
                ' columns.
                oHtmlWriter.RenderTd(lPVIData(0), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.RenderTd(lPVIData(2), False, "right", Nothing, Nothing, Nothing, Nothing, Nothing)
                oHtmlWriter.TrEnd()
            End If

            'next values
            lprecStation = lPviEnd
            ' Index 4 of the current entry is the grade printed on the next segment row.
            lPrecGrade = lPVIData(4)

        Next

        'end table
        oHtmlWriter.TableEnd()

        'paragraph close
        oHtmlWriter.RenderBr()

    End Sub

End Class
