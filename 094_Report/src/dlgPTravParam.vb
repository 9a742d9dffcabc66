' Lets the user view, load and save a set of page layouts, each made of a name, height, width,
' scale and four margins, stored as numbered sections of an INI file. The constructor builds the
' default file path from the AutoCAD ROAMABLEROOTPREFIX system variable. The Load handler reads
' that file into _lsLayout and then copies the list into the grid. Loading another file follows
' the same read-then-fill path, but saving reads straight from the grid rows rather than from
' _lsLayout. A missing file or a count of zero falls back to eight built-in A4 and A3 layouts.
Imports Report.Org.Mentalis.Files

Public Class dlgPTravParam
    ''' <summary>
    ''' Filled only by ReadIniFile and read only by FillGrid; edits made in the grid are not copied
    ''' back into it, so it can differ from what the grid shows.
    ''' </summary>
    Dim _lsLayout As New List(Of cLayout)
    ''' <summary>
    ''' Default INI path, set in the constructor so it is ready before the Load event reads it.
    ''' </summary>
    Dim _sIniFile As String

    Private Sub dlgPTravParam_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ReadIniFile(_sIniFile)
        FillGrid()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from _lsLayout, one row per layout in list order. Column positions 0 to 7
    ''' must match the ones WriteIniFile reads, or saved values land under the wrong keys.
    ''' </summary>
    Private Sub FillGrid()
        dgvParam.Rows.Clear()
        For Each Layout As cLayout In _lsLayout
            Dim rowIndex As Integer = dgvParam.Rows.Add()
            dgvParam.Rows(rowIndex).Cells(0).Value = Layout._sName
            dgvParam.Rows(rowIndex).Cells(1).Value = Layout._iHeight
            dgvParam.Rows(rowIndex).Cells(2).Value = Layout._iWidth
            dgvParam.Rows(rowIndex).Cells(3).Value = Layout._iScale
            dgvParam.Rows(rowIndex).Cells(4).Value = Layout._iLM
            dgvParam.Rows(rowIndex).Cells(5).Value = Layout._iRM
            dgvParam.Rows(rowIndex).Cells(6).Value = Layout._iTM
            dgvParam.Rows(rowIndex).Cells(7).Value = Layout._iBM
        Next
    End Sub
    ''' <summary>
    ''' OK and Cancel both only close the form; nothing is written here, since the grid reaches a
    ''' file only through the save button.
    ''' </summary>
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, the grid and _lsLayout stay as they were. A chosen file replaces
    ''' the current layouts, and a path that does not exist yields the built-in set.
    ''' </summary>
    Private Sub butLoadParam_Click(sender As Object, e As EventArgs) Handles butLoadTemplate.Click

        Dim fd As OpenFileDialog = New OpenFileDialog()

        Dim strFileName As String = My.Resources.LocalizedStrings.PTrav_File_DefaultName

        With fd
            .DefaultExt = My.Resources.LocalizedStrings.PTrav_File_Ext
            .Title = My.Resources.LocalizedStrings.FileDialog_PTrav
            .Filter = My.Resources.LocalizedStrings.FileDialog_Filter_Gim
            .FilterIndex = 1
            .ValidateNames = True
            .FileName = strFileName
        End With

        If fd.ShowDialog() = DialogResult.OK Then
            strFileName = fd.FileName
            ReadIniFile(strFileName)
            FillGrid()
        End If

    End Sub

    ''' <summary>
    ''' The layouts read replace those already in _lsLayout, so a second load shows only its own.
    ''' </summary>
    Private Sub ReadIniFile(sFileName As String)

        _lsLayout.Clear()
        Dim ini As IniReader = New IniReader(sFileName)

        ' A missing file gives eight built-in layouts: A4 at height 178 and width 268, and A3 at
        ' 256 and 388, each at scales 100, 200, 250 and 500, all with margins 87, 15, 20 and 65.
        If System.IO.File.Exists(sFileName) = False Then 'Lecture du fichier Ini
            _lsLayout.Add(New cLayout With {._sName = "A4 100e", ._iHeight = 178, ._iWidth = 268, ._iScale = 100, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A4 200e", ._iHeight = 178, ._iWidth = 268, ._iScale = 200, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A4 250e", ._iHeight = 178, ._iWidth = 268, ._iScale = 250, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A4 500e", ._iHeight = 178, ._iWidth = 268, ._iScale = 500, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A3 100e", ._iHeight = 256, ._iWidth = 388, ._iScale = 100, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A3 200e", ._iHeight = 256, ._iWidth = 388, ._iScale = 200, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A3 250e", ._iHeight = 256, ._iWidth = 388, ._iScale = 250, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            _lsLayout.Add(New cLayout With {._sName = "A3 500e", ._iHeight = 256, ._iWidth = 388, ._iScale = 500, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
        Else
            ' The count defaults to 0 when its key is absent. Sections are read from 1 through
            ' this count, so a count of 2 reads only the sections formatted with 1 and 2. A
            ' negative count reads none and, not being 0, also skips the built-in fallback, which
            ' leaves the list empty.
            Dim nbLayout As Integer = ini.ReadInteger(My.Resources.LocalizedStrings.PTrav_Ini_Section, My.Resources.LocalizedStrings.PTrav_Ini_NbLayout, 0)
            Dim Layout As String
            For i As Integer = 1 To nbLayout
                Layout = String.Format(My.Resources.LocalizedStrings.PTrav_Ini_Layout, i)
                ' Each key missing from a section takes its own default, the same values as the A3
                ' 100 built-in layout. A missing name becomes "Mep - " plus the index, e.g. "Mep -
                ' 3" for the third section.
                _lsLayout.Add(New cLayout With {._sName = ini.ReadString(Layout, My.Resources.LocalizedStrings.PTrav_Ini_Name, "Mep - " + i.ToString),
                                                ._iHeight = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_Height, 256),
                                                ._iWidth = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_Width, 388),
                                                ._iScale = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_Scale, 100),
                                                ._iLM = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_LeftMargin, 87),
                                                ._iRM = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_RightMargin, 15),
                                                ._iTM = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_TopMargin, 20),
                                                ._iBM = ini.ReadInteger(Layout, My.Resources.LocalizedStrings.PTrav_Ini_BottomMargin, 65)})

            Next
            ' A file that exists but has no count, or a count of 0, gets the same built-in set as
            ' a missing file.
            If nbLayout = 0 Then
                _lsLayout.Add(New cLayout With {._sName = "A4 100e", ._iHeight = 178, ._iWidth = 268, ._iScale = 100, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A4 200e", ._iHeight = 178, ._iWidth = 268, ._iScale = 200, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A4 250e", ._iHeight = 178, ._iWidth = 268, ._iScale = 250, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A4 500e", ._iHeight = 178, ._iWidth = 268, ._iScale = 500, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A3 100e", ._iHeight = 256, ._iWidth = 388, ._iScale = 100, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A3 200e", ._iHeight = 256, ._iWidth = 388, ._iScale = 200, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A3 250e", ._iHeight = 256, ._iWidth = 388, ._iScale = 250, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
                _lsLayout.Add(New cLayout With {._sName = "A3 500e", ._iHeight = 256, ._iWidth = 388, ._iScale = 500, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65})
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancelling the dialog writes nothing.
    ''' </summary>
    Private Sub butSaveParam_Click(sender As Object, e As EventArgs) Handles butSaveParam.Click
        Dim fd As SaveFileDialog = New SaveFileDialog()

        Dim strFileName As String = My.Resources.LocalizedStrings.PTrav_File_DefaultName

        With fd
            .DefaultExt = My.Resources.LocalizedStrings.PTrav_File_Ext
            .Title = My.Resources.LocalizedStrings.FileDialog_PTrav
            .Filter = My.Resources.LocalizedStrings.FileDialog_Filter_Gim
            .FilterIndex = 1
            .ValidateNames = True
            .FileName = strFileName
        End With

        If fd.ShowDialog() = DialogResult.OK Then
            strFileName = fd.FileName
            WriteIniFile(strFileName)
        End If

    End Sub

    ''' <summary>
    ''' Writes from the grid, not from _lsLayout, so edits not yet saved are included. A row counts
    ''' only if its name cell is non-null and not blank after trimming, which also skips the grid's
    ''' empty new-row line.
    ''' </summary>
    Private Sub WriteIniFile(sFileName As String)
        Dim ini As IniReader = New IniReader(sFileName)
        Dim sLayout As String
        Dim nbLayout As Integer = 0

        ' The first pass only counts named rows, so the count key can be written before the
        ' sections.
        For Each dgLayout As DataGridViewRow In Me.dgvParam.Rows
            If dgLayout.Cells(0).Value IsNot Nothing Then
                If dgLayout.Cells(0).Value.ToString.Trim <> "" Then nbLayout = nbLayout + 1
            End If
        Next

        ini.Write(My.Resources.LocalizedStrings.PTrav_Ini_Section, My.Resources.LocalizedStrings.PTrav_Ini_NbLayout, nbLayout)

        ' The second pass numbers sections from 1 over named rows only, so gaps close up. For
        ' example, rows named "A4", blank and "A3" are written as sections 1 and 2 under a count
        ' of 2, which matches how ReadIniFile reads them back. Any section numbered above the
        ' count is ignored by ReadIniFile.
        nbLayout = 0
        For Each dgLayout As DataGridViewRow In Me.dgvParam.Rows
            If dgLayout.Cells(0).Value IsNot Nothing Then
                If dgLayout.Cells(0).Value.ToString.Trim <> "" Then
                    nbLayout = nbLayout + 1
                    sLayout = String.Format(My.Resources.LocalizedStrings.PTrav_Ini_Layout, nbLayout)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_Name, dgLayout.Cells(0).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_Height, dgLayout.Cells(1).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_Width, dgLayout.Cells(2).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_Scale, dgLayout.Cells(3).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_LeftMargin, dgLayout.Cells(4).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_RightMargin, dgLayout.Cells(5).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_TopMargin, dgLayout.Cells(6).Value)
                    ini.Write(sLayout, My.Resources.LocalizedStrings.PTrav_Ini_BottomMargin, dgLayout.Cells(7).Value)

                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Resolves the default file path once, using GetFullPath to turn the prefix plus the file name
    ''' into an absolute path. This runs before Load, which depends on _sIniFile already being set.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _sIniFile = System.IO.Path.GetFullPath(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ROAMABLEROOTPREFIX") + My.Resources.LocalizedStrings.PTrav_File_DefaultName)

    End Sub

End Class
