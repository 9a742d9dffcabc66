' Shows a traverse report in a web browser control and saves its plain-text form to a file. The
' report is rebuilt when the report settings dialog is accepted. Each section listed in
' ReportSections is then requested from gTraverse as an HTML part and a text part, and both parts
' are appended in list order. gTraverse must therefore be set before that button is used. The text
' copy in gText, which SetTxtOutput can also set, is what Save writes, while printing uses the
' browser's HTML.
Imports System.Drawing.Printing
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Partial Public Class TraverseReports


    Private printFont As Font
    Private streamToPrint As StreamReader
    Private strReportFileName As String
    Private g_xline() As String
    Private g_currentLine As Integer = 0
    ''' <summary>
    ''' Plain-text report written by Save; SetTxtOutput or a rebuild from the settings dialog
    ''' replaces it.
    ''' </summary>
    Private gText As String = ""
    Public gTraverse As Traverse

    Public Sub New()
        InitializeComponent()

    End Sub

    Public Function SetTxtOutput(ByVal sText As String) As Boolean
        gText = sText

    End Function

    Private Sub PrintButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintButton.Click
        WebBrowser1.Print()

    End Sub

    ''' <summary>
    ''' Saves to the last chosen file, or asks for a file name first when none has been chosen yet.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        If strReportFileName <> "" Then
            Save()
        Else
            SaveAs()
        End If

    End Sub

    Private Sub SaveAsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveAsButton.Click
        SaveAs()
    End Sub

    Private Sub SaveAs()
        ' The dialog opens in the folder of the active drawing.
        Dim info As FileInfo = New FileInfo(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name)
        SaveFileDialog1.InitialDirectory = info.DirectoryName
        SaveFileDialog1.DefaultExt = "txt"

        SaveFileDialog1.Filter = My.Resources.AECCTRT_STR_REPORT_FILES & " (*.TXT)|*.txt"
        SaveFileDialog1.Title = My.Resources.AECCTRT_STR_TRAVERSE_REPORT
        SaveFileDialog1.AddExtension = True
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            strReportFileName = SaveFileDialog1.FileName.ToString()
            Dim selectedFileInfo As FileInfo = New FileInfo(strReportFileName)
            ' The window title shows the chosen file's name without its folder.
            Me.Text = My.Resources.AECCTRT_STR_TRAVERSE_REPORT & " - " & selectedFileInfo.Name

            Save()
        End If

    End Sub


    Private Sub Save()

        Dim sw As StreamWriter = Nothing
        ' CreateText replaces any existing file, and writing each CRLF-separated piece with
        ' WriteLine ends the file with a line break.
        sw = File.CreateText(strReportFileName)
        Dim xline() As String
        xline = Split(gText, vbCrLf)
        Dim n As Integer = 0
        For n = 0 To UBound(xline)
            sw.WriteLine(xline(n))
        Next
        sw.Close()

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage


    End Sub

    Private Sub ReportSettingsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportSettingsButton.Click
        Dim dlg As ReportLayoutForm = New ReportLayoutForm()

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim strsplit() As String
            Dim i As String
            Dim sText As String
            Dim sHTML As String = ""

            sHTML = sHTML + "<html><head><title>" + My.Settings.ReportTitle + "</title></head><body>"
            sHTML = sHTML + "<h1>" + My.Settings.ReportTitle + "</h1>"
            sText = ""
            sText = sText + My.Settings.ReportTitle + vbCrLf

            strsplit = Split(My.Settings.ReportSections, ",")
            Dim sTextOut As String
            sTextOut = ""
            ' Codes 1 to 5 select the closure, point information, raw values, record data and
            ' adjustment sections; unknown codes are skipped, and a code listed twice adds its
            ' section twice.
            For Each i In strsplit
                Select Case i
                    Case "1"
                        sHTML = sHTML + gTraverse.PrintClosureReport(sTextOut)
                        sText = sText + sTextOut
                    Case "2"
                        sHTML = sHTML + gTraverse.PrintPointInformation(sTextOut)
                        sText = sText + sTextOut
                    Case "3"
                        sHTML = sHTML + gTraverse.PrintRawValues(sTextOut)
                        sText = sText + sTextOut
                    Case "4"
                        sHTML = sHTML + gTraverse.PrintRecordData(sTextOut, False)
                        sText = sText + sTextOut
                    Case "5"
                        sHTML = sHTML + gTraverse.PrintAdjustmentReport(sTextOut)
                        sText = sText + sTextOut

                End Select

            Next

            sHTML = sHTML + "</body></html>"
            ' The shown HTML and the saved text are replaced only when the dialog returns OK.
            WebBrowser1.DocumentText = sHTML
            gText = sText
        End If

    End Sub
 End Class
