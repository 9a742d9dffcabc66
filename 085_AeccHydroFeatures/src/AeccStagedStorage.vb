' Builds a stage-storage table for a basin: each list row holds a contour elevation and the area
' it encloses, and the form derives depth, average-end-area volume and conic volume from them.
' Rows come from the basin-definition dialogs or from a saved table file. CalcSST sorts the rows
' by elevation and fills the derived columns. The save, report, drawing-table and clipboard
' routines then read those seven columns by index. m_CurrentDir is shared by every file dialog and
' by the folder browser, and sOption, kept in step with the three method option buttons, decides
' which volume columns a saved table keeps.
Imports System.IO
Imports AeccHydroFeaturesLib

Partial Public Class AeccStagedStorage

#Region "Private Methods"

    Private Const WM_SETICON = 128
    Private Const ICON_SMALL = 0
    Private Const ICON_BIG = 1
    Private strDrive() As String
    Private m_intCfgCurrent As Integer = 0

    ' The browse flags.
    Private Const BIF_RETURNONLYFSDIRS = &H1
    Private Const BIF_DONTGOBELOWDOMAIN = &H2
    Private Const MAX_PATH = 260
    Private strListArray() As String
    Private IsManualDef As Boolean = False
    ''' <summary>
    ''' Marker written in place of the two volume columns of a method that is not selected when a
    ''' table is saved, so each saved row still spans exactly seven lines.
    ''' </summary>
    Private Const sDummy As String = "########"

    ''' <summary>
    ''' Starting folder for the open, save and report dialogs; each of them replaces it with the
    ''' folder of the file the user picks, so the next dialog opens where the last one left off.
    ''' </summary>
    Private m_CurrentDir As String = CoreStuff.GetDwgPath()

#End Region

#Region "Public Variables"

    ''' <summary>
    ''' Name of the selected volume method; it holds ksBoth, ksAvgArea or ksConicVol as set by the
    ''' option button handlers, and the save routine compares against these strings.
    ''' </summary>
    Public sOption As String = ""
    Public ksBoth As String = My.Resources.AeccHF_Both
    Public ksAvgArea As String = My.Resources.AeccHF_AveArea
    Public ksConicVol As String = My.Resources.AeccHF_ConicVol

#End Region 'Public Variables

#Region "Public Functions"

    ''' <summary>
    ''' Ensures a trailing backslash so a file name can be appended directly, e.g. "dir" becomes
    ''' "dir\" while "dir\" is returned unchanged.
    ''' </summary>
    Private Function FixPath(ByVal StrPath As String) As String

        If Not StrPath.EndsWith("\") Then FixPath = StrPath + "\" Else FixPath = StrPath

    End Function


#End Region 'Public Functions

#Region "Draw Functions"

    Private Sub BNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BNCancel.Click

        Me.Close()

    End Sub

    Private Sub BNHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BNHelp.Click
        AeccC3DCOM.OpenHelp("IDH_AECC_EXTENSION_SST_BASIN_VOLUME")
    End Sub

    ''' <summary>
    ''' Not connected to any event by a Handles clause. It builds a compiled-help topic address of
    ''' the form file::/topic.HTM from the help file name given by the resources, and passes it with
    ''' a zero window handle.
    ''' </summary>
    Private Sub UserForm_QueryClose(ByVal Cancel As Integer, ByVal CloseMode As Integer)

        Dim sHelpFile As String
        Dim sReportHelpFile As String
        Dim hwnd As Long
        Dim szFile As String

        sHelpFile = My.Resources.AeccHF_SS_HelpFilename
        sReportHelpFile = C3DFuncs.getReportsHelpFile(sHelpFile)
        hwnd = 0
        szFile = sReportHelpFile & "::/IDH_AECC_EXTENSION_SST_BASIN_VOLUME.HTM"

        C3DFuncs.ReportsHtmlHelp(hwnd, szFile, 18, 0)

    End Sub

    Private Sub BNReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BNReport.Click

        Dim i As Integer
        Dim NewOut As StreamWriter
        Dim sLine As String
        Dim sFilename As String
        Dim reportTitle, sFileFilter As String
        Dim ContourElevation As String
        Dim ContourArea As String
        Dim IncrDepth As String
        Dim eUnits As C3DFuncs.eC3DUnitsType
        Dim IncrVolume As String
        Dim CumVolume As String
        Dim IncrVolumeCon As String
        Dim CumVolumeCon As String
        Dim index As Integer
        Dim dirToSave As String

        ' A report needs at least one row; otherwise the user gets a message and no file dialog
        ' appears.
        If LVSSTable.Items.Count < 1 Then
            sFilename = My.Resources.AeccHF_NoVolumeData
            MsgBox(sFilename, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName)
            Exit Sub
        End If

        Try
            dirToSave = m_CurrentDir
            sFileFilter = My.Resources.AeccHF_SSTFileFilters
            reportTitle = My.Resources.AeccHF_SaveSSReport
            sFilename = AeccShowCommonDialogs.ShowFileDlg(Me, False, sFileFilter, dirToSave, reportTitle)
            ' A returned name of three characters or fewer is treated as no file chosen, and
            ' nothing is written.
            If sFilename.Length > 3 Then
                m_CurrentDir = System.IO.Path.GetDirectoryName(sFilename)
                sFilename = Utility.FRS(sFilename, ".txt", "")
                ' The extension is added after the call to Utility.FRS, so the created report file
                ' always ends in .txt.
                NewOut = System.IO.File.CreateText(sFilename & ".txt")

                NewOut.WriteLine(TextBoxTitle.Text)
                NewOut.WriteLine("Project: " & vbTab & vbTab & TextBoxProj.Text)
                NewOut.WriteLine("Basin Description: " & vbTab & TextBoxDesc.Text)
                NewOut.WriteLine(" ")
                eUnits = C3DFuncs.GetUnits()

                ' Unit labels for the header: elevation and depth in feet or metres, area in
                ' square units, volume in cubic units. The same three variables are reused for row
                ' values below.
                If eUnits = C3DFuncs.eC3DUnitsType.kFeet Then
                    ContourElevation = "ft" : ContourArea = "sq. ft" : IncrDepth = "cu. ft"
                Else
                    ContourElevation = "m" : ContourArea = "sq. m" : IncrDepth = "cu. m"
                End If

                ' Only one option button is checked at a time because each option handler clears
                ' the other two, so exactly one header block of four lines is written.
                If OptionButtonBoth.Checked = True Then
                    NewOut.WriteLine("Contour" & vbTab & vbTab & "Contour" & vbTab & vbTab & "Depth" & vbTab & vbTab & "Incremental" & vbTab & "Cumulative" & vbTab & "Incremental" & vbTab & "Cumulative")
                    NewOut.WriteLine("Elevation" & vbTab & "Area" & vbTab & vbTab & "(" & ContourElevation & ")" & vbTab & vbTab & "Volume" & vbTab & vbTab & "Volume" & vbTab & vbTab & "Volume" & vbTab & vbTab & "Volume")
                    NewOut.WriteLine("             " & vbTab & "(" & ContourArea & ")" & vbTab & vbTab & "        " & "Avg. End" & vbTab & "Avg. End" & vbTab & "Conic" & vbTab & vbTab & "Conic")
                    NewOut.WriteLine("             " & vbTab & "               " & vbTab & vbTab & vbTab & "(" & IncrDepth & ")" & vbTab & "(" & IncrDepth & ")" & vbTab & "(" & IncrDepth & ")" & vbTab & "(" & IncrDepth & ")")
                End If

                If OptionButtonConic.Checked = True Then
                    NewOut.WriteLine("Contour" & vbTab & vbTab & "Contour" & vbTab & vbTab & "Depth" & vbTab & vbTab & "Incremental" & vbTab & "Cumulative")
                    NewOut.WriteLine("Elevation" & vbTab & "Area" & vbTab & vbTab & "(" & ContourElevation & ")" & vbTab & vbTab & "Volume" & vbTab & vbTab & "Volume")
                    NewOut.WriteLine("             " & vbTab & "(" & ContourArea & ")" & vbTab & vbTab & "      " & vbTab & "Conic" & vbTab & vbTab & "Conic")
                    NewOut.WriteLine("             " & vbTab & "               " & vbTab & vbTab & vbTab & "(" & IncrDepth & ")" & vbTab & "(" & IncrDepth & ")")
                End If

                If OptionButtonAvg.Checked = True Then
                    NewOut.WriteLine("Contour" & vbTab & vbTab & "Contour" & vbTab & vbTab & "Depth" & vbTab & vbTab & "Incremental" & vbTab & "Cumulative")
                    NewOut.WriteLine("Elevation" & vbTab & "Area" & vbTab & vbTab & "(" & ContourElevation & ")" & vbTab & vbTab & "Volume" & vbTab & vbTab & "Volume")
                    NewOut.WriteLine("             " & vbTab & "(" & ContourArea & ")" & vbTab & vbTab & "        " & "Avg. End" & vbTab & "Avg. End")
                    NewOut.WriteLine("             " & vbTab & "               " & vbTab & vbTab & vbTab & "(" & IncrDepth & ")" & vbTab & "(" & IncrDepth & ")")
                End If

                NewOut.WriteLine(" ")
                index = LVSSTable.Items.Count

                ' Every row always supplies all seven columns; the selected option only decides
                ' which of them go into the line. Columns 3 and 4 hold average-end-area volumes, 5
                ' and 6 hold conic volumes.
                For i = 0 To index - 1
                    ContourElevation = LVSSTable.Items(i).Text
                    ContourArea = LVSSTable.Items(i).SubItems(1).Text
                    IncrDepth = LVSSTable.Items(i).SubItems(2).Text
                    IncrVolume = LVSSTable.Items(i).SubItems(3).Text
                    CumVolume = LVSSTable.Items(i).SubItems(4).Text
                    IncrVolumeCon = LVSSTable.Items(i).SubItems(5).Text
                    CumVolumeCon = LVSSTable.Items(i).SubItems(6).Text

                    If OptionButtonBoth.Checked = True Then sLine = ContourElevation & vbTab & vbTab & ContourArea & vbTab & vbTab & IncrDepth & vbTab & vbTab & IncrVolume & vbTab & vbTab & CumVolume & vbTab & vbTab & IncrVolumeCon & vbTab & vbTab & CumVolumeCon : NewOut.WriteLine(sLine)
                    If OptionButtonAvg.Checked = True Then sLine = ContourElevation & vbTab & vbTab & ContourArea & vbTab & vbTab & IncrDepth & vbTab & vbTab & IncrVolume & vbTab & vbTab & CumVolume : NewOut.WriteLine(sLine)
                    If OptionButtonConic.Checked = True Then sLine = ContourElevation & vbTab & vbTab & ContourArea & vbTab & vbTab & IncrDepth & vbTab & vbTab & IncrVolumeCon & vbTab & vbTab & CumVolumeCon : NewOut.WriteLine(sLine)

                Next

                NewOut.Close()
                Shell("notepad.exe " + sFilename, AppWinStyle.NormalFocus, False, -1)
            End If
        Catch ex As Exception
            ' Any failure while choosing, creating or writing the file is shown to the user rather
            ' than passed on.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName)
        End Try


    End Sub

    Private Sub BNDefineBasin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BNDefineBasin.Click

        Me.Hide()
        ' IsManualDef follows the two source radio buttons: picking entities in the drawing opens
        ' AeccVbFormDefineBasins, while manual entry opens the data-entry form with its nine area
        ' and nine elevation boxes cleared.
        If Not IsManualDef Then
            Dim BasinPoints As New AeccVbFormDefineBasins
            BasinPoints.ShowDialog(Me)
        Else

            Dim BasinPoints As New AeccVbFormEnterBasinData

            BasinPoints.TextBoxA1.Text = ""
            BasinPoints.TextBoxA2.Text = ""
            BasinPoints.TextBoxA3.Text = ""
            BasinPoints.TextBoxA4.Text = ""
            BasinPoints.TextBoxA5.Text = ""
            BasinPoints.TextBoxA6.Text = ""
            BasinPoints.TextBoxA7.Text = ""
            BasinPoints.TextBoxA8.Text = ""
            BasinPoints.TextBoxA9.Text = ""

            BasinPoints.TextBoxE1.Text = ""
            BasinPoints.TextBoxE2.Text = ""
            BasinPoints.TextBoxE3.Text = ""
            BasinPoints.TextBoxE4.Text = ""
            BasinPoints.TextBoxE5.Text = ""
            BasinPoints.TextBoxE6.Text = ""
            BasinPoints.TextBoxE7.Text = ""
            BasinPoints.TextBoxE8.Text = ""
            BasinPoints.TextBoxE9.Text = ""
            BasinPoints.TextBoxE1.Focus()

            BasinPoints.ShowDialog(Me)

        End If

    End Sub

    ''' <summary>
    ''' Opens a file explorer window on the folder last used by a file dialog; the path is wrapped
    ''' in quotes so folders with spaces stay one argument.
    ''' </summary>
    Private Sub BNOpenExpFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BNOpenExpFile.Click
        Dim FolderPath As String
        FolderPath = m_CurrentDir
        Shell("Explorer """ & FolderPath & """", AppWinStyle.NormalFocus, False, -1)
    End Sub

    Public Sub ShowExplorer()
        Dim FolderPath As String
        FolderPath = "C:\Program Files\Autodesk"
        Shell("Explorer """ & FolderPath & """", AppWinStyle.NormalFocus, False, -1)
    End Sub


    Private Sub CommandButtonOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandButtonOpen.Click
        Try
            Dim InputFile As StreamReader
            Dim sLine As String
            Dim lvl As ListViewItem
            Dim reportTitle, sFileFilter As String
            Dim dirToOpen As String
            dirToOpen = m_CurrentDir
            reportTitle = My.Resources.AeccHF_LoadStageStorageTable
            sFileFilter = My.Resources.AeccHF_StageStorageTableFileFilters

            ' Load format mirrors CommandButtonSave_Click: three header lines (title, project,
            ' description) and then seven lines per row in column order.
            Dim sFilename As String = AeccShowCommonDialogs.ShowFileDlg(Me, True, sFileFilter, dirToOpen, reportTitle)
            If sFilename.Length > 3 Then
                m_CurrentDir = System.IO.Path.GetDirectoryName(sFilename)
                InputFile = System.IO.File.OpenText(sFilename)
                ' Existing rows are removed before reading, so a load replaces the table rather
                ' than appending to it.
                LVSSTable.Items.Clear()

                'report title
                sLine = InputFile.ReadLine()
                TextBoxTitle.Text = sLine

                'project info
                sLine = InputFile.ReadLine()
                TextBoxProj.Text = sLine

                'basin desc
                sLine = InputFile.ReadLine()
                TextBoxDesc.Text = sLine

                lvl = Nothing
                ' Each pass reads one full row of seven lines. The file is expected to hold a
                ' multiple of seven lines after the header.
                While InputFile.EndOfStream = False
                    'elev
                    sLine = InputFile.ReadLine()
                    lvl = LVSSTable.Items.Add(sLine)

                    'area
                    sLine = InputFile.ReadLine()
                    lvl.SubItems.Add(sLine)

                    'inc depth
                    sLine = InputFile.ReadLine()
                    lvl.SubItems.Add(sLine)

                    'inc vol - avg end 
                    sLine = InputFile.ReadLine()
                    If sLine <> sDummy Then sLine = ""
                    lvl.SubItems.Add(sLine)

                    'cum vol - avg end 
                    sLine = InputFile.ReadLine()
                    If sLine <> sDummy Then sLine = ""
                    lvl.SubItems.Add(sLine)

                    'inc vol - conic 
                    sLine = InputFile.ReadLine()
                    If sLine <> sDummy Then sLine = ""
                    lvl.SubItems.Add(sLine)

                    'cum vol - conic 
                    sLine = InputFile.ReadLine()
                    If sLine <> sDummy Then sLine = ""
                    lvl.SubItems.Add(sLine)
                End While

                'close the file
                InputFile.Close()
                ' Recomputes depth and both volume columns from the loaded elevations and areas,
                ' and sorts the rows by elevation, so the derived values shown never depend on
                ' those stored in the file.
                CalcSST()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName)
        End Try

    End Sub

    Private Sub CommandButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandButtonSave.Click


        Dim NewOut As StreamWriter
        Dim sFilename As String
        Dim reportTitle As String
        Dim sFileFilter As String
        Dim dirToSave As String

        If LVSSTable.Items.Count < 1 Then
            sFilename = My.Resources.AeccHF_NoVolumeData
            MsgBox(sFilename, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName)
            Exit Sub
        End If

        Try
            dirToSave = m_CurrentDir
            sFileFilter = My.Resources.AeccHF_StageStorageTableFileFilters
            reportTitle = My.Resources.AeccHF_SaveStageStorageTable
            sFilename = AeccShowCommonDialogs.ShowFileDlg(Me, False, sFileFilter, dirToSave, reportTitle)
            ' Same rule as the report: a name of three characters or fewer means no file was
            ' chosen.
            If sFilename.Length > 3 Then
                m_CurrentDir = System.IO.Path.GetDirectoryName(sFilename)
                sFilename = Utility.FRS(sFilename, ".AeccSST", "")
                ' The extension is added after the call to Utility.FRS, so the table file always
                ' ends in .AeccSST.
                NewOut = System.IO.File.CreateText(sFilename & ".AeccSST")
                NewOut.WriteLine(TextBoxTitle.Text)
                NewOut.WriteLine(TextBoxProj.Text)
                NewOut.WriteLine(TextBoxDesc.Text)
                Dim index As Integer
                index = LVSSTable.Items.Count
                For i As Integer = 0 To index - 1
                    NewOut.WriteLine(LVSSTable.Items(i).Text)
                    NewOut.WriteLine(LVSSTable.Items(i).SubItems(1).Text)
                    NewOut.WriteLine(LVSSTable.Items(i).SubItems(2).Text)

                    ' Columns of a method that is not selected are replaced by the sDummy marker.
                    ' For example, with the conic method, each row writes elevation, area, depth,
                    ' two markers, then the two conic volumes.
                    If sOption = ksBoth Or sOption = ksAvgArea Then
                        NewOut.WriteLine(LVSSTable.Items(i).SubItems(3).Text)
                        NewOut.WriteLine(LVSSTable.Items(i).SubItems(4).Text)
                    Else
                        NewOut.WriteLine(sDummy)
                        NewOut.WriteLine(sDummy)
                    End If

                    If sOption = ksBoth Or sOption = ksConicVol Then
                        NewOut.WriteLine(LVSSTable.Items(i).SubItems(5).Text)
                        NewOut.WriteLine(LVSSTable.Items(i).SubItems(6).Text)
                    Else
                        NewOut.WriteLine(sDummy)
                        NewOut.WriteLine(sDummy)
                    End If
                Next

                NewOut.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName)
        End Try


    End Sub

    Private Sub CommandButtonTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandButtonTable.Click

        If LVSSTable.Items.Count = 0 Then
            Dim sMess As String
            sMess = My.Resources.AeccHF_NoVolumeData
            MsgBox(sMess, MsgBoxStyle.Exclamation, C3DFuncs.GetCivilAppName)
            Exit Sub
        End If

        ' The form is hidden while C3DFuncs.AddStageStorageTables runs and shown again afterwards.
        Me.Hide()
        ' Starts at kStorageTableNone and becomes Both, Average or Conic according to whichever
        ' option button is checked.
        Dim dataType As C3DFuncs.eC3DStorageTableType = C3DFuncs.eC3DStorageTableType.kStorageTableNone
        If OptionButtonBoth.Checked Then
            dataType = C3DFuncs.eC3DStorageTableType.kStorageTableBoth
        Else
            If OptionButtonAvg.Checked Then
                dataType = C3DFuncs.eC3DStorageTableType.kStorageTableAverage
            Else
                If OptionButtonConic.Checked Then
                    dataType = C3DFuncs.eC3DStorageTableType.kStorageTableConic
                End If
            End If
        End If

        Dim strTheData As New List(Of CoreStuff.RowData)
        Dim lvl As ListViewItem = Nothing

        For i As Integer = 0 To LVSSTable.Items.Count - 1
            lvl = LVSSTable.Items(i)

            ' Every row and every cell use a height of 4.0 and centred text. One cell is created
            ' per list subitem, so each row carries all seven columns whatever method is selected.
            Dim strLineCopy As New CoreStuff.RowData
            strLineCopy.m_RowHeight = 4.0
            strLineCopy.m_Cells = New List(Of CoreStuff.CellData)

            For k As Integer = 0 To lvl.SubItems.Count - 1

                Dim newCell As New CoreStuff.CellData
                newCell.m_kAlignment = CoreStuff.eCellAlignment.kMiddleCenter
                newCell.m_TextHeight = 4.0

                Select Case (k)
                    Case 0
                        ' Subitem 0 is the item's own text, so the first cell takes the elevation
                        ' from lvl.Text.
                        newCell.m_Value = lvl.Text
                    Case Else
                        newCell.m_Value = lvl.SubItems(k).Text
                End Select
                strLineCopy.m_Cells.Add(newCell)
            Next
            strTheData.Add(strLineCopy)
        Next

        C3DFuncs.AddStageStorageTables(dataType, strTheData)
        Me.Show()

    End Sub

    ''' <summary>
    ''' Each of the three option handlers acts only when its own button becomes checked. It clears
    ''' the other two and records the method in sOption, which the save routine reads.
    ''' </summary>
    Private Sub OptionButtonAvg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionButtonAvg.CheckedChanged

        If OptionButtonAvg.Checked = True Then
            OptionButtonConic.Checked = False
            OptionButtonBoth.Checked = False
            sOption = ksAvgArea
        End If

    End Sub

    Private Sub OptionButtonConic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionButtonConic.CheckedChanged

        If OptionButtonConic.Checked = True Then
            OptionButtonAvg.Checked = False
            OptionButtonBoth.Checked = False
            sOption = ksConicVol
        End If

    End Sub

    Private Sub OptionButtonBoth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionButtonBoth.CheckedChanged

        If OptionButtonBoth.Checked = True Then
            OptionButtonConic.Checked = False
            OptionButtonAvg.Checked = False
            sOption = ksBoth
        End If

    End Sub
    ''' <summary>
    ''' Elevations and areas are converted from the list text to Double as they are copied, so
    ''' non-numeric text in columns 0 or 1 raises an exception to the caller. Volumes are built from
    ''' consecutive sorted rows. For example, elevations 100 and 102 with areas 400 and 900 give a
    ''' depth of 2; average-end-area volume is (400 + 900) / 2 * 2 = 1300; conic volume is (400 +
    ''' 900 + sqrt(400 * 900)) * 2 / 3 = (1300 + 600) * 2 / 3 = about 1266.67.
    ''' </summary>
    Public Sub CalcSST()

        Dim FieldPrec As String
        Dim VolumePrec As String
        Dim SortedSSTable(,) As Double
        Dim SortedItems() As ListViewItem
        Dim TempItem As ListViewItem
        Dim DiffElev As Double
        Dim lvl As ListViewItem
        Dim i As Integer
        Dim NotDone As Boolean
        Dim ListCount As Integer
        Dim IncrVolume As Double
        Dim IncrVolumeCon As Double
        Dim CumVolume As Double
        Dim CumVolumeCon As Double
        Dim VolumeStr As String
        Dim VolumeStrCon As String
        Dim CumVolumeStr As String
        Dim CumVolumeStrCon As String
        Dim Temp As Double
        Dim Temp2 As Double
        Dim J As Integer
        Dim NotNuisanceVar As String

        VolumePrec = VolPrecStr()
        ' False selects the vertical decimal places, since this pattern formats the depth column.
        FieldPrec = FieldPrecStr(False)
        ListCount = LVSSTable.Items.Count
        ' Row 0 holds elevations and row 1 holds areas. The ListViewItem references are copied
        ' into a parallel array so that rows and numbers are swapped together during the sort.
        ReDim SortedSSTable(1, ListCount - 1)
        ReDim SortedItems(ListCount - 1)
        For i = 0 To ListCount - 1
            SortedItems(i) = LVSSTable.Items(i)
            SortedSSTable(0, i) = LVSSTable.Items(i).Text
            SortedSSTable(1, i) = LVSSTable.Items(i).SubItems(1).Text
        Next
        NotDone = False
        ' Bubble sort by elevation on the copy and its rows. Passes repeat until one makes no swap. Equal
        ' elevations stay in place and later give a zero depth and a zero incremental volume.
        Do Until NotDone
            NotDone = True
            For i = 0 To ListCount - 2
                If SortedSSTable(0, i) > SortedSSTable(0, i + 1) Then
                    Temp = SortedSSTable(0, i)
                    Temp2 = SortedSSTable(1, i)
                    SortedSSTable(0, i) = SortedSSTable(0, i + 1)
                    SortedSSTable(1, i) = SortedSSTable(1, i + 1)
                    SortedSSTable(0, i + 1) = Temp
                    SortedSSTable(1, i + 1) = Temp2
                    TempItem = SortedItems(i)
                    SortedItems(i) = SortedItems(i + 1)
                    SortedItems(i + 1) = TempItem
                    NotDone = False
                End If
            Next
        Loop

        ' The list is rebuilt from the sorted item references, which keeps each row's subitems
        ' attached to its elevation.
        LVSSTable.Items.Clear()
        LVSSTable.Items.AddRange(SortedItems)

        IncrVolume = 0.0
        CumVolume = 0.0
        IncrVolumeCon = 0.0
        CumVolumeCon = 0.0
        Temp = 0.0
        Temp2 = 0.0
        ' Sorted values are written back to list rows by the same index. The list rows themselves
        ' have been put in the same sorted order.
        For J = 0 To ListCount - 1
            lvl = LVSSTable.Items(J)
            ' The lowest elevation has no row below it. Its depth, incremental volumes and conic
            ' cumulative are shown as not applicable, and only the average-end-area cumulative
            ' starts at "0".
            If J = 0 Then
                NotNuisanceVar = My.Resources.AeccHF_NotApplicable
                lvl.SubItems(2).Text = NotNuisanceVar
                lvl.SubItems(3).Text = NotNuisanceVar
                lvl.SubItems(4).Text = "0"
                lvl.SubItems(5).Text = NotNuisanceVar
                lvl.SubItems(6).Text = NotNuisanceVar
            Else

                DiffElev = SortedSSTable(0, J) - SortedSSTable(0, (J - 1))
                lvl.SubItems(2).Text = Format(DiffElev, FieldPrec)
                Temp = SortedSSTable(1, J - 1)
                Temp2 = SortedSSTable(1, J)
                IncrVolume = ((Temp + Temp2) / 2) * DiffElev
                IncrVolumeCon = (Temp + Temp2 + Math.Sqrt(Temp * Temp2)) * (DiffElev / 3)
                ' The cumulative totals carry across loop passes, so every row's cumulative value
                ' is the sum of the incremental volumes of all rows from the second up to that
                ' one.
                CumVolume = CumVolume + IncrVolume
                CumVolumeCon = CumVolumeCon + IncrVolumeCon
                VolumeStr = Format$(IncrVolume, VolumePrec)
                VolumeStrCon = Format$(IncrVolumeCon, VolumePrec)
                CumVolumeStr = Format$(CumVolume, VolumePrec)
                CumVolumeStrCon = Format$(CumVolumeCon, VolumePrec)
                lvl.SubItems(3).Text = VolumeStr
                lvl.SubItems(4).Text = CumVolumeStr
                lvl.SubItems(5).Text = VolumeStrCon
                lvl.SubItems(6).Text = CumVolumeStrCon

            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds a number format for volumes: "########0" with no decimals, or with a point and one
    ''' zero per decimal place. For example, 2 places give "########0.00" and 1234.5 formats as
    ''' "1234.50". The starting value of 2 applies when GetSurfacePrecisions leaves the volume
    ''' places unchanged.
    ''' </summary>
    Private Function VolPrecStr() As String
        Dim iPrecSetting As Integer
        Dim iHorizUnits As Integer
        Dim iVertUnits As Integer
        Dim sTemp As String
        Dim volumeDecPlaces As Integer
        sTemp = "########0"
        iPrecSetting = 0
        volumeDecPlaces = 2
        iHorizUnits = 2 : iVertUnits = 2
        Dim civilDoc As New AeccC3DCOM
        If Not civilDoc Is Nothing Then
            Dim status As Boolean = civilDoc.GetSurfacePrecisions(iHorizUnits, iVertUnits, volumeDecPlaces)
        End If
        ' A zero or negative number of places leaves the pattern without a decimal point.
        If volumeDecPlaces > 0 Then
            sTemp = sTemp & "."
            For iPrecSetting = 1 To volumeDecPlaces
                sTemp = sTemp & "0"
            Next
        End If
        VolPrecStr = sTemp
    End Function

    ''' <summary>
    ''' Same construction as VolPrecStr, but with a grouped integer part. isArea picks the
    ''' horizontal precision and otherwise the vertical one. For example, 2 places give
    ''' "###,###,##0.00", so 1234.5 formats as "1,234.50".
    ''' </summary>
    Private Function FieldPrecStr(ByVal isArea As Boolean) As String
        Dim iPrecSetting As Integer
        Dim iHorizUnits As Integer
        Dim iVertUnits As Integer
        Dim sTemp As String
        Dim iDecPull As Integer
        Dim decPlaces As Integer
        sTemp = "###,###,##0"
        iPrecSetting = 0
        decPlaces = 2
        iHorizUnits = 2 : iVertUnits = 2
        Dim civilDoc As New AeccC3DCOM
        If Not civilDoc Is Nothing Then
            Dim status As Boolean = civilDoc.GetSurfacePrecisions(iHorizUnits, iVertUnits, decPlaces)
        End If
        If isArea Then iDecPull = iHorizUnits Else iDecPull = iVertUnits
        If iDecPull > 0 Then
            sTemp = sTemp & "."
            For iPrecSetting = 1 To iDecPull
                sTemp = sTemp & "0"
            Next
        End If
        FieldPrecStr = sTemp
    End Function

    ''' <summary>
    ''' The two source radio buttons only record which basin dialog BNDefineBasin_Click opens.
    ''' </summary>
    Private Sub RBEntities_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBEntities.CheckedChanged
        IsManualDef = False
    End Sub

    Private Sub RBManual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBManual.CheckedChanged
        IsManualDef = True
    End Sub

    ''' <summary>
    ''' Adds the seven columns in the fixed order the rest of the form indexes: 0 elevation, 1 area,
    ''' 2 depth, 3 and 4 average-end-area incremental and cumulative, 5 and 6 conic incremental and
    ''' cumulative. Column labels follow the drawing units.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sElevation As String
        Dim sCtArea As String
        Dim IncDepth As String
        Dim iPixFactor As Integer
        Dim eUnits As C3DFuncs.eC3DUnitsType
        eUnits = C3DFuncs.GetUnits
        If eUnits = C3DFuncs.eC3DUnitsType.kFeet Then
            sElevation = My.Resources.AeccHF_ft
            sCtArea = My.Resources.AeccHF_sq_ft
            IncDepth = My.Resources.AeccHF_cu_ft
        Else
            sElevation = My.Resources.AeccHF_m
            sCtArea = My.Resources.AeccHF_sq_m
            IncDepth = My.Resources.AeccHF_cu_m
        End If
        iPixFactor = 7
        For i As Integer = 0 To 6
            Dim sMain As String = ""
            Dim sMinor As String = ""
            Dim sUnits As String = ""
            Dim sFullStr As String = ""
            Select Case i
                Case 0
                    sMain = My.Resources.AeccHF_ContourElev
                    sUnits = " (" & sElevation & ")"
                    sFullStr = sMain & sUnits
                Case 1
                    sMain = My.Resources.AeccHF_ContourArea
                    sUnits = " (" & sCtArea & ")"
                    sFullStr = sMain & sUnits
                Case 2
                    sMain = My.Resources.AeccHF_IncrementalDepth
                    sUnits = " (" & sElevation & ")"
                    sFullStr = sMain & sUnits
                Case 3
                    sMain = My.Resources.AeccHF_AvgEndArea
                    sMinor = " " & My.Resources.AeccHF_IncrementalVol
                    sUnits = " (" & IncDepth & ")"
                    sFullStr = sMain & sMinor & sUnits
                Case 4
                    sMain = My.Resources.AeccHF_AvgEndArea
                    sMinor = " " & My.Resources.AeccHF_CumulativeVol
                    sUnits = " (" & IncDepth & ")"
                    sFullStr = sMain & sMinor & sUnits
                Case 5
                    sMain = My.Resources.AeccHF_Conic
                    sMinor = " " & My.Resources.AeccHF_IncrementalVol
                    sUnits = " (" & IncDepth & ")"
                    sFullStr = sMain & sMinor & sUnits
                Case 6
                    sMain = My.Resources.AeccHF_Conic
                    sMinor = " " & My.Resources.AeccHF_CumulativeVol
                    sUnits = " (" & IncDepth & ")"
                    sFullStr = sMain & sMinor & sUnits
            End Select
            ' Width is the longest of the main, minor and units label parts times 7 pixels. For
            ' example, a 17-character main label that is longer than the other parts gives a
            ' 119-pixel column.
            If sMain.Length > 0 Then
                Dim lPix As Integer = sMain.Length
                If sMinor.Length > lPix Then lPix = sMinor.Length
                If sUnits.Length > lPix Then lPix = sUnits.Length
                LVSSTable.Columns.Add(sFullStr, (lPix * iPixFactor), HorizontalAlignment.Left)
            End If
        Next
        LVSSTable.View = System.Windows.Forms.View.Details
        LVSSTable.FullRowSelect = True
        LVSSTable.MultiSelect = True

        ' Checking this button runs its handler, which clears the other two buttons and also sets
        ' sOption. The next line sets sOption again so it holds ksBoth.
        OptionButtonBoth.Checked = True
        sOption = ksBoth
        RBEntities.Checked = True
        BNDefineBasin.Focus()

    End Sub
#End Region 'Draw Functions

    'COPIES ROW(S) IN A LISTVIEW CONTROL TO THE CLIPBOARD
    'bIncludeHeaders = True Copies Column Headings for each row selected
    'lFirstCol = First column in the listview to copy
    'lLastCol = Last column in the listview to copy (-1 = Last Column)
    'bCopyAll = True Copies All Rows, False Copies Selected Rows Only
    Public Function LvCopyToClipboard(ByVal lvCopy As ListView, _
                                      Optional ByVal bIncludeHeaders As Boolean = False, _
                                      Optional ByVal lFirstCol As Int32 = 1, _
                                      Optional ByVal lLastCol As Int32 = -1, _
                                      Optional ByVal bCopyAll As Boolean = False) As Int64
        'RETURNS NUMBER OF ROWS COPIED
        Dim lCol As Int32, lRow As Int32, lTmpVar As Int64, i As Int32
        Dim sTmpStr As String, sClipBoardString As String

        Dim lvliCollection As ListView.ListViewItemCollection

        ' With lLastCol at -1 it becomes the column count. For the seven-column table, the headers
        ' cover columns 0 to 6, and each row copies its item text followed by subitems 1 to 6,
        ' joined by tabs.
        lvliCollection = lvCopy.Items
        lCol = lvCopy.Columns.Count
        If lLastCol = -1 Then lLastCol = lCol

        'ADD THE COLUMN HEADERS
        If bIncludeHeaders Then
            sTmpStr = ""
            For i = lFirstCol - 1 To lLastCol - 1
                sTmpStr = sTmpStr & lvCopy.Columns(CInt(i)).Text & vbTab
            Next
            sClipBoardString = sClipBoardString & sTmpStr & vbCrLf
        End If

        'LOOP THROUGH ALL ROWS - ONLY COPY THE SELECTED ROWS UNLESS BCOPYALL IS TRUE...
        For lRow = 0 To lvliCollection.Count - 1
            ' Rows are included when selected, or all rows when bCopyAll is set; the counter
            ' returned counts only the rows included.
            If lvliCollection(lRow).Selected Or bCopyAll Then
                sTmpStr = ""
                sTmpStr = lvliCollection(lRow).Text
                'LOOP THROUGH ALL COLUMNS
                For i = lFirstCol To lLastCol - 1
                    sTmpStr = sTmpStr & vbTab & lvliCollection(lRow).SubItems(i).Text
                Next
                sClipBoardString = sClipBoardString & sTmpStr & vbCrLf
                lTmpVar = lTmpVar + 1
            End If
        Next
        lvliCollection = Nothing
        'COPY TO CLIPBOARD
        Clipboard.Clear()
        Clipboard.SetText(sClipBoardString, TextDataFormat.Text)
        Return lTmpVar
    End Function

End Class
