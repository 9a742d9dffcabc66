' Builds a quantity take-off report for one corridor baseline. It first checks that the drawing
' holds corridors, baselines and sample lines. The user then picks a corridor, an alignment and a
' surface and edits a grid of materials; each material is measured at every sample line and the
' result is written as an HTML-based report file. Quantity_RunReport creates the dialog, CanOpen
' fills the corridor and surface tables, and Load fills the combos and the grid from the default
' parameter file. butCreate_Click saves the grid and validates it into m_oTabMaterial;
' Calcul_Quantity then fills m_oReport and Write_Report renders it. Load sets the code prefixes,
' type names and units that the grid, the parameter files and the calculation all share, so it
' must run before any of them.
Imports System.Windows.Forms
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.LandXRef
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UIBase
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

''' <summary>
''' Each grid row is a material. It pairs a corridor code with a quantity type, and the code's
''' prefix tells whether it is a point, link or shape code. The type decides how Calcul_Quantity
''' measures the material.
''' </summary>
Public Class Dlg_Quantity
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keyed by corridor name, and sorted, so the corridor combo lists names in key order. CanOpen
    ''' fills it once, and every handler reads it through the combo texts.
    ''' </summary>
    Private m_Corridors As New SortedDictionary(Of String, CProjet3D)
    ''' <summary>
    ''' Keyed by surface name. Valide_Input accepts a surface combo text only if it is found here,
    ''' and Calcul_Quantity looks the surface up by that text.
    ''' </summary>
    Private m_Surfaces As New Dictionary(Of String, AeccSurface)

    'Report object
    Private m_oReport As CReportQuantity

    'Screen control
    Private ctlProgressBar As CtrlProgressBar
    ''' <summary>
    ''' Supplies the save path and report file type that butCreate_Click uses after the calculation.
    ''' </summary>
    Private ctlSaveReport As CtrlSaveReportFile

    ''' <summary>
    ''' Grid column indexes. FillGrid, FillCodeColumn, Valide_Input and WriteIniFile all reach cells
    ''' through these, so they must match the column order: material 0, code 1, type 2, unit 3,
    ''' price 4.
    ''' </summary>
    Private m_iDgvColumnMaterial As Integer = 0
    Private m_iDgvColumnTypeQty As Integer = 2
    Private m_iDgvColumnCode As Integer = 1
    Private m_iDgvColumnUnit As Integer = 3
    Private m_iDgvColumnPrice As Integer = 4

    ''' <summary>
    ''' Material list. ReadIniFile fills it to show in the grid, then Valide_Input rebuilds it from
    ''' the grid for the calculation.
    ''' </summary>
    Private m_oTabMaterial() As CQtyMaterial
    ''' <summary>
    ''' The type, unit and prefix arrays each have three entries indexed 0 to 2. For types: 0 is
    ''' linear (point count, ml), 1 is surface (link length, m2), 2 is volume (shape or cut/fill
    ''' area, m3).
    ''' </summary>
    Private m_sArrTypeQty(2) As String
    Private m_sArrUnitQty(2) As String
    ''' <summary>
    ''' Index 0 is the point prefix, 1 the link prefix, 2 the shape prefix. A code in the grid or in
    ''' a parameter file is the prefix followed by the raw corridor code.
    ''' </summary>
    Private m_sArrCodePrefix(2) As String
    ''' <summary>
    ''' Every prefix set in Load is eight characters long. The first eight characters of a stored
    ''' code pick its table, and the rest is the raw corridor code; changing a prefix's length means
    ''' changing this value too.
    ''' </summary>
    Private m_iPrefixLength = 8
    ''' <summary>
    ''' Path of the default parameter file, set in New. Load reads it, and butCreate_Click
    ''' overwrites it with the current grid.
    ''' </summary>
    Private m_sIniFile As String

    'Public method launch report
    Overloads Shared Sub Quantity_RunReport()
        ' Any error, including one raised while constructing the form, is swallowed here. If the
        ' form cannot be created, Err.Number is set and nothing is shown.
        On Error Resume Next

        Dim l_dlg_quantity As Dlg_Quantity

        l_dlg_quantity = New Dlg_Quantity

        If (Err.Number <> 0) Then
        Else
            ' CanOpen fills the corridor and surface tables that Load relies on, and tells the
            ' user why the dialog cannot open.
            If l_dlg_quantity.CanOpen Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(l_dlg_quantity)
            Else
                l_dlg_quantity.Close()
            End If

            ' The form is disposed whether it was shown or only closed.
            l_dlg_quantity.Dispose()
            l_dlg_quantity = Nothing
        End If

    End Sub

    'Can open dialog checking
    Private Function CanOpen() As Boolean
        ' CanOpen returns True only when at least one corridor was read, some corridor has a
        ' baseline and some baseline has a sample line. The counters total over all corridors, so
        ' a single usable baseline anywhere is enough.
        Dim bError As Boolean = False
        Dim oRoadwayConfiguration As AeccCorridors
        Dim iCount As Integer = 0
        Dim iCountBaseline As Integer = 0

        Try
            ' An empty corridor collection leads straight to the no-corridor message below.
            If ReportApplication.AeccXRoadwayDocument.Corridors.Count < 1 Then
                bError = True
            Else
                m_Corridors.Clear()
                oRoadwayConfiguration = ReportApplication. _
                                            AeccXRoadwayDocument.Corridors

                For Each l_Corridors As AeccCorridor In oRoadwayConfiguration
                    ' Corridors with a repeated name are read once, and the first one is kept.
                    If Not m_Corridors.ContainsKey(l_Corridors.Name) Then
                        Dim oCorridor As New CProjet3D
                        Dim oAeccCorridor As IAeccCorridor = l_Corridors

                        ' Fill corridor object with info
                        BuildCorridorInfo(oAeccCorridor, oCorridor)

                        l_Corridors = oAeccCorridor

                        ' Update total counters
                        iCountBaseline += oCorridor.mBaselines.Values.Count

                        ' Counts the sample lines of every baseline. BuildBaselineInfo stores
                        ' sample lines only for baselines that have regions, so other baselines
                        ' add nothing here.
                        For Each oBaseline As CAlignment In oCorridor.mBaselines.Values
                            iCount += oBaseline.mSampleLine.Values.Count
                        Next

                        ' Let's add a new corridor in the list
                        m_Corridors.Add(l_Corridors.Name, oCorridor)
                    End If
                Next

                If m_Corridors.Count > 0 Then
                    bError = False
                Else
                    bError = True
                End If

                ' Surfaces are collected only when the corridors could be read. With repeated
                ' names, the first surface is kept.
                For Each oSurface As Autodesk.AECC.Interop.Land.AeccSurface In _
                             ReportApplication.AeccXDocument.Surfaces
                    If Not m_Surfaces.ContainsKey(oSurface.Name) Then
                        m_Surfaces.Add(oSurface.Name, oSurface)
                    End If
                Next

            End If
        Catch err As Exception
            ' Any failure while reading corridors or surfaces is reported below with the same
            ' no-corridor message.
            bError = True
        End Try

        CanOpen = False

        ' The checks run in order: no corridor, then no baseline, then no sample line. Only the
        ' first failing check is shown.
        If bError Then
            Dim sMsg As String

            sMsg = String.Format(My.Resources.LocalizedStrings.Msg_No_Corridors_In_Drawing, _
                                 ReportApplication.AeccXDocument.Name)

            ReportUtilities.QUADATORMsgBox(sMsg, Nothing, MsgBoxStyle.OkOnly)
        ElseIf iCountBaseline < 1 Then
            ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.CorridorSlopeStake_Msg_NoAlignment, Nothing, MsgBoxStyle.OkOnly)
        ElseIf iCount < 1 Then
            ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.CorridorSlopeStake_Msg_NoSampleLine, Nothing, MsgBoxStyle.OkOnly)
        Else
            CanOpen = True
        End If
    End Function

    'Fill corridor information object
    Private Sub BuildCorridorInfo(ByRef oCorridor As IAeccCorridor, ByRef oCorridorInfo As CProjet3D)
        ' Stores the corridor object for later lookups and rebuilds its baseline table. Baselines
        ' are keyed by alignment name, so a second baseline on the same alignment is skipped.
        oCorridorInfo.mObject = oCorridor
        oCorridorInfo.mBaselines.Clear()

        ' Each baseline is filled through BuildBaselineInfo before it is added, so the stored
        ' entry already holds its codes and sample lines.
        For Each oAeccBaseline As AeccBaseline In oCorridor.Baselines
            If Not oCorridorInfo.mBaselines.ContainsKey(oAeccBaseline.Alignment.Name) Then
                Dim oBaseline As New CAlignment

                ' Fill baseline object with info
                BuildBaselineInfo(oAeccBaseline, oBaseline)

                ' Add a baseline
                oCorridorInfo.mBaselines.Add(oAeccBaseline.Alignment.Name, oBaseline)
            End If
        Next
    End Sub

    'Fill baseline information object
    Private Sub BuildBaselineInfo(ByRef oBaseline As IAeccBaseline, ByRef oBaselineInfo As CAlignment)

        ' Calcul_Quantity later uses this object for its profile, its alignment and the applied
        ' assembly at a given station.
        oBaselineInfo.mObject = oBaseline

        oBaselineInfo.mSampleLine.Clear()

        oBaselineInfo.mCodePointAssembly.Clear()
        oBaselineInfo.mCodeLinkAssembly.Clear()
        oBaselineInfo.mCodeShapeAssembly.Clear()

        ' One counter is shared by the point, link and shape tables, so every stored code gets a
        ' distinct number from 1 upward in the order first met. FillGrid treats 0 as not found.
        ' Example with one assembly: point codes A and B, link code C, then shape code A give A=1
        ' and B=2 for points, C=3 for links and A=4 for shapes.
        Dim iRef As Integer = 1

        'Codes distincts des assemblages 
        If oBaseline.BaselineRegions.Count > 0 Then
            ' Codes are gathered from every applied assembly of every region, so the lists cover
            ' all assemblies used along the baseline.
            For Each oBaselineRegion As AeccBaselineRegion In oBaseline.BaselineRegions
                ' Collect the codes of each applied assembly
                For Each oAppliedAssembly As AeccAppliedAssembly In oBaselineRegion.AppliedAssemblies
                    ' A calculated point can carry several codes, and each distinct code is stored
                    ' once.
                    For Each oCodePt As AeccCalculatedPoint In oAppliedAssembly.GetPoints
                        For Each sCode As String In oCodePt.CorridorCodes
                            If Not oBaselineInfo.mCodePointAssembly.ContainsKey(sCode) Then
                                oBaselineInfo.mCodePointAssembly.Add(sCode, iRef)
                                iRef = iRef + 1
                            End If
                        Next
                    Next

                    For Each oCodeLnk As AeccCalculatedLink In oAppliedAssembly.GetLinks
                        For Each sCode As String In oCodeLnk.CorridorCodes
                            If Not oBaselineInfo.mCodeLinkAssembly.ContainsKey(sCode) Then
                                oBaselineInfo.mCodeLinkAssembly.Add(sCode, iRef)
                                iRef = iRef + 1
                            End If
                        Next
                    Next

                    For Each oCodeShp As AeccCalculatedShape In oAppliedAssembly.GetShapes
                        For Each sCode As String In oCodeShp.CorridorCodes
                            If Not oBaselineInfo.mCodeShapeAssembly.ContainsKey(sCode) Then
                                oBaselineInfo.mCodeShapeAssembly.Add(sCode, iRef)
                                iRef = iRef + 1
                            End If
                        Next
                    Next
                Next
            Next
        End If

        ' Sample lines are read only when the baseline has regions as well as sample line groups.
        ' Without them the baseline keeps no sample lines, and CanOpen and Valide_Input treat it
        ' as unusable.
        If oBaseline.Alignment.SampleLineGroups.Count > 0 And oBaseline.BaselineRegions.Count > 0 Then
            ' Retrieve the sample lines of all groups
            For Each oAeccSampleLineGroup As AeccSampleLineGroup In oBaseline.Alignment.SampleLineGroups
                For Each sl As AeccSampleLine In oAeccSampleLineGroup.SampleLines
                    ' Keyed by station, so two sample lines at the same station keep only the
                    ' first, even when they are in different groups. Calcul_Quantity walks the
                    ' sample lines through this table.
                    If Not oBaselineInfo.mSampleLine.ContainsKey(sl.Station) Then
                        oBaselineInfo.mSampleLine.Add(sl.Station, sl)
                    End If
                Next
            Next
        End If
    End Sub


    ''' <summary>
    ''' The combo text is always a key of m_Corridors, since the items come from those keys.
    ''' Selecting index 0 in the refilled alignment list raises cbxAlignment_SelectedIndexChanged.
    ''' </summary>
    Private Sub cbxCorridor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxCorridor.SelectedIndexChanged
        Dim oCorridor As CProjet3D
        Dim sCorridor As String

        sCorridor = cbxCorridor.Text

        oCorridor = m_Corridors(sCorridor)

        cbxAlignment.Items.Clear()
        For Each sAlignment As String In oCorridor.mBaselines.Keys
            cbxAlignment.Items.Add(sAlignment)
        Next
        ' A corridor without baselines leaves the alignment list empty and unselected, and
        ' Valide_Input then refuses to run.
        If oCorridor.mBaselines.Count > 0 Then
            cbxAlignment.SelectedIndex = 0
        End If

    End Sub

    Private Sub cbxAlignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxAlignment.SelectedIndexChanged
        ' During Load the prefixes are not set yet; Load fills the code column itself.
        If m_sArrCodePrefix(0) Is Nothing OrElse cbxAlignment.SelectedIndex < 0 Then Exit Sub

        ' Refilling the code column for the new baseline also clears any grid code that this
        ' baseline does not have.
        FillCodeColumn(m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text))
    End Sub

    ''' <summary>
    ''' Offers the shape codes first, then the link codes, then the point codes, each with its
    ''' prefix, as the choices of the code column.
    ''' </summary>
    Private Sub FillCodeColumn(ByVal oBaseline As CAlignment)
        Dim oCodeColumn As DataGridViewComboBoxColumn = DataGridView.Columns(m_iDgvColumnCode)

        oCodeColumn.Items.Clear()
        For Each sCode As KeyValuePair(Of String, Integer) In oBaseline.mCodeShapeAssembly
            oCodeColumn.Items.Add(m_sArrCodePrefix(2) & sCode.Key)
        Next
        For Each sCode As KeyValuePair(Of String, Integer) In oBaseline.mCodeLinkAssembly
            oCodeColumn.Items.Add(m_sArrCodePrefix(1) & sCode.Key)
        Next
        For Each sCode As KeyValuePair(Of String, Integer) In oBaseline.mCodePointAssembly
            oCodeColumn.Items.Add(m_sArrCodePrefix(0) & sCode.Key)
        Next

        ' Codes that are not in the selected alignment are left out of the code cell.
        For Each l_Row As System.Windows.Forms.DataGridViewRow In DataGridView.Rows
            ' A combo box cell whose value is not among its column's items makes the grid raise a
            ' data error when it shows the cell. Such values are cleared here.
            If l_Row.Cells(m_iDgvColumnCode).Value IsNot Nothing AndAlso _
               Not oCodeColumn.Items.Contains(l_Row.Cells(m_iDgvColumnCode).Value) Then
                l_Row.Cells(m_iDgvColumnCode).Value = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs after CanOpen, so both tables are filled. The order matters here. The corridor
    ''' selection fills the alignment list. The arrays must be set before FillCodeColumn and
    ''' FillGrid, and the code column must hold its items before FillGrid puts codes into cells.
    ''' </summary>
    Private Sub Dlg_Quantity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oAlignmentInfo As CAlignment
        Dim oAeccAlignment As AeccAlignment
        Dim oTypeColumn As DataGridViewComboBoxColumn

        For Each sCorridor As String In m_Corridors.Keys
            cbxCorridor.Items.Add(sCorridor)
        Next
        If m_Corridors.Count > 0 Then
            ' Setting index 0 raises cbxCorridor_SelectedIndexChanged, which fills the alignment
            ' list; the loop below may then move to another corridor.
            cbxCorridor.SelectedIndex = 0
            ' The first corridor that has a baseline is selected.
            For Each sCorridor As String In m_Corridors.Keys
                ' CanOpen guarantees that some corridor has a baseline, so the selection ends on
                ' one and the lookup below finds a selected alignment.
                If m_Corridors(sCorridor).mBaselines.Count > 0 Then
                    cbxCorridor.SelectedItem = sCorridor
                    Exit For
                End If
            Next
        End If

        For Each sSurface As String In m_Surfaces.Keys
            cbxSurface.Items.Add(sSurface)
        Next
        If m_Surfaces.Count > 0 Then
            ' The last surface in the dictionary's enumeration is selected by default.
            cbxSurface.SelectedIndex = cbxSurface.Items.Count - 1
        End If


        ' initialiser les types de quantitatif
        m_sArrTypeQty(0) = "Linéaire"
        m_sArrTypeQty(1) = "Surface"
        m_sArrTypeQty(2) = "Volume"

        ' initialiser les unités des quantitatifs
        m_sArrUnitQty(0) = "ml"
        m_sArrUnitQty(1) = "m2"
        m_sArrUnitQty(2) = "m3"

        ' initialiser les préfixes des codes
        m_sArrCodePrefix(0) = "Point : "
        m_sArrCodePrefix(1) = "Lien  : "
        m_sArrCodePrefix(2) = "Forme : "

        ' Ajouter les types de quantitatif dans la colonne
        oTypeColumn = DataGridView.Columns(m_iDgvColumnTypeQty)
        oTypeColumn.Items.Add(m_sArrTypeQty(2))
        oTypeColumn.Items.Add(m_sArrTypeQty(1))
        oTypeColumn.Items.Add(m_sArrTypeQty(0))

        'Init Combo box Corridor / Code
        oAlignmentInfo = m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text)
        oAeccAlignment = oAlignmentInfo.mObject.Alignment

        FillCodeColumn(oAlignmentInfo)

        ' Loads m_oTabMaterial from the default parameter file; FillGrid then shows it against the
        ' selected baseline.
        ReadIniFile(m_sIniFile)

        FillGrid(oAlignmentInfo)

        InitReportSettings()

    End Sub

    ''' <summary>
    ''' Replaces the grid rows with one row per entry of m_oTabMaterial. A stored code is put back
    ''' only if its prefix names one of this baseline's tables and that table holds the raw code.
    ''' Otherwise the code cell stays empty, matching what the code column offers.
    ''' </summary>
    Private Sub FillGrid(ByRef oBaseline As CAlignment)
        Dim iRow As Integer = 0
        Dim sCode As String
        Dim sPrefix As String
        Dim iRefCode As Integer = 0

        DataGridView.Rows.Clear()

        For Each oQtyMat As CQtyMaterial In m_oTabMaterial
            iRow = DataGridView.Rows.Add()

            DataGridView.Rows(iRow).Cells(m_iDgvColumnMaterial).Value = oQtyMat.m_sName

            sCode = oQtyMat.m_sCode
            ' Example: "Forme : C1" splits into the prefix "Forme : " and the raw code "C1", which
            ' is looked up in the shape table. A code shorter than eight characters gets no prefix
            ' and so no match.
            If sCode.Length >= m_iPrefixLength Then
                sPrefix = sCode.Substring(0, m_iPrefixLength)
            Else
                sPrefix = ""
            End If

            iRefCode = 0

            If sPrefix = m_sArrCodePrefix(0) Then
                If oBaseline.mCodePointAssembly.ContainsKey(sCode.Substring(m_iPrefixLength)) Then
                    iRefCode = oBaseline.mCodePointAssembly(sCode.Substring(m_iPrefixLength))
                End If
            End If
            If sPrefix = m_sArrCodePrefix(1) Then
                If oBaseline.mCodeLinkAssembly.ContainsKey(sCode.Substring(m_iPrefixLength)) Then
                    iRefCode = oBaseline.mCodeLinkAssembly(sCode.Substring(m_iPrefixLength))
                End If
            End If
            If sPrefix = m_sArrCodePrefix(2) Then
                If oBaseline.mCodeShapeAssembly.ContainsKey(sCode.Substring(m_iPrefixLength)) Then
                    iRefCode = oBaseline.mCodeShapeAssembly(sCode.Substring(m_iPrefixLength))
                End If
            End If

            ' Code numbers start at 1, so 0 means the code was not found.
            If iRefCode > 0 Then
                DataGridView.Rows(iRow).Cells(m_iDgvColumnCode).Value = oQtyMat.m_sCode
            End If

            ' m_iType indexes the three-entry arrays, so it must be 0, 1 or 2. The unit cell
            ' always follows the type.
            DataGridView.Rows(iRow).Cells(m_iDgvColumnTypeQty).Value = m_sArrTypeQty(oQtyMat.m_iType)
            DataGridView.Rows(iRow).Cells(m_iDgvColumnUnit).Value = m_sArrUnitQty(oQtyMat.m_iType)
            ' The price goes into the cell as text, formatted with "{0}".
            DataGridView.Rows(iRow).Cells(m_iDgvColumnPrice).Value = String.Format("{0}", oQtyMat.m_dPriceU)
        Next
    End Sub

    ''' <summary>
    ''' Called last in Load. butCreate_Click drives both controls and replaces m_oReport with a
    ''' fresh object before each calculation.
    ''' </summary>
    Private Sub InitReportSettings()
        'Initialise progress bar
        ctlProgressBar = New CtrlProgressBar
        ctlProgressBar.Initialize(pbrRapport, GroupBox_Create)

        'Initialise save file
        ctlSaveReport = New CtrlSaveReportFile(tbxReportName, butReportName)

        m_oReport = New CReportQuantity
    End Sub

    Private Sub butQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butQuit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the selections and turns the grid into m_oTabMaterial. It returns False after showing
    ''' a message for the first problem found. On success, m_oTabMaterial holds only the rows with
    ''' both a name and a code, in grid order.
    ''' </summary>
    Private Function Valide_Input() As Boolean

        Valide_Input = True

        ' A corridor without baselines leaves the alignment list empty.
        If cbxAlignment.SelectedIndex < 0 Then Return False

        ' The alignment must have sample lines, because quantities are measured only at them.
        If m_Corridors.Item(cbxCorridor.Text).mBaselines.Item(cbxAlignment.Text).mSampleLine.Count = 0 Then
            MsgBox("L'axe en plan : " & cbxAlignment.Text & " ne possède pas de tabulation" & _
                   " => quantitatif impossible", MsgBoxStyle.OkOnly, "ERREUR")
            Return False
        End If

        If Not m_Surfaces.ContainsKey(cbxSurface.Text) Then
            MsgBox("Aucune surface n'a été sélectionnée, traitement abandonné", MsgBoxStyle.OkOnly, "ERREUR")
            Return False
        End If

        ' A row count of one or less is refused.
        If DataGridView.Rows.Count <= 1 Then
            MsgBox("Aucun matériau défini", MsgBoxStyle.OkOnly, "ERREUR")
            Return False
        End If


        ' Sized to Rows.Count - 1 slots. Rows dropped by the blank test below take no slot, and
        ' the final ReDim Preserve trims the array to the rows kept.
        ReDim m_oTabMaterial(DataGridView.Rows.Count - 2)
        Dim iMatCount As Integer = 0
        Dim oMat As CQtyMaterial
        Dim sTypeQty As String

        For Each l_Row As System.Windows.Forms.DataGridViewRow In DataGridView.Rows
            oMat = New CQtyMaterial

            oMat.m_sName = Convert.ToString(l_Row.Cells(m_iDgvColumnMaterial).Value)
            ' CStr of an empty cell gives Nothing, which equals "" in the test below, so a row
            ' without a code is dropped.
            oMat.m_sCode = CStr(l_Row.Cells(m_iDgvColumnCode).Value)
            sTypeQty = CStr(l_Row.Cells(m_iDgvColumnTypeQty).Value)

            ' Any type text other than the first two names, including an empty cell, becomes 2
            ' (volume).
            If sTypeQty = m_sArrTypeQty(0) Then
                oMat.m_iType = 0
            ElseIf sTypeQty = m_sArrTypeQty(1) Then
                oMat.m_iType = 1
            Else
                oMat.m_iType = 2
            End If

            Try
                ' An empty price cell converts to 0. Text that is not a number raises
                ' InvalidCastException and stops validation.
                oMat.m_dPriceU = CDbl(l_Row.Cells(m_iDgvColumnPrice).Value)
            Catch err As InvalidCastException
                MsgBox("Prix unitaire invalide : " & CStr(l_Row.Cells(m_iDgvColumnPrice).Value), _
                       MsgBoxStyle.OkOnly, "ERREUR")
                Return False
            End Try

            If oMat.m_sName.Trim = "" Or oMat.m_sCode = "" Then
                oMat = Nothing
            ElseIf Array.FindIndex(m_oTabMaterial, 0, iMatCount, Function(m) m.m_sName = oMat.m_sName) >= 0 Then
                MsgBox("Matériau en double : " & oMat.m_sName, MsgBoxStyle.OkOnly, "ERREUR")
                Return False
            Else
                m_oTabMaterial(iMatCount) = oMat
                iMatCount = iMatCount + 1
            End If
        Next
        ' When no row is kept the bound is -1, which gives an empty array; the calculation then
        ' measures nothing.
        ReDim Preserve m_oTabMaterial(iMatCount - 1)

    End Function

    ''' <summary>
    ''' The grid is saved to the default parameter file before validation, so it is kept even if
    ''' validation fails.
    ''' </summary>
    Private Sub butCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCreate.Click

        WriteIniFile(m_sIniFile)

        ' Verification entree
        If Not Valide_Input() Then Exit Sub

        ' One progress step per sample line of the chosen baseline, since Calcul_Quantity calls
        ' PerformStep once for each.
        ctlProgressBar.ProgressBegin(m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text).mSampleLine.Count)

        'Calcul du Report
        m_oReport = New CReportQuantity
        ' The result is not checked. Problems during the calculation are written to the command
        ' line and summed up in a single message.
        Calcul_Quantity()

        'write quantity report
        Try
            ' The report is first written as HTML to a temporary file, then converted to the path
            ' and file type chosen in the save control.
            Dim sTempHtmlFile As String = ReportConverter.GetRandomTempHtmlPath()

            Write_Report(sTempHtmlFile)

            ReportConverter.GenerateReportFileFromHTML(sTempHtmlFile, _
                                                        ctlSaveReport.SavePath, _
                                                        ctlSaveReport.ReportFileType)

        Catch err As Exception
            ' Debug.Assert shows nothing in a release build. The error is shown to the user and
            ' the progress bar is ended.
            System.Diagnostics.Debug.Assert(False, err.Message)
            ReportUtilities.QUADATORMsgBox(err.Message, "ERREUR", MsgBoxStyle.Critical)
            ctlProgressBar.ProgressEnd()
            Exit Sub
        End Try

        ' The progress bar is ended on both the success path and the error path.
        ctlProgressBar.ProgressEnd()

        'Open window to choose Listing
        ReportUtilities.OpenFileByDefaultBrowser(ctlSaveReport.SavePath)

        Me.Close()
    End Sub

    ''' <summary>
    ''' For each sample line of the chosen baseline, computes one quantity per material into a
    ''' section entry of m_oReport.mTabQuantity. It then gives each entry its following length and
    ''' adds section quantity times applied length into m_oReport.mTotQtyMat. The applied length is
    ''' half the distance to the previous computed sample line plus half the distance to the next
    ''' one. A problem at one station is logged, and the calculation goes on.
    ''' </summary>
    Private Function Calcul_Quantity() As Boolean

        Calcul_Quantity = True

        'divers
        Dim oBaselineInfo As CAlignment
        Dim oSurfaceInfo As AeccSurface

        'Project 3D
        Dim oBaseline As AeccAlignment

        'tabulation
        Dim oSampleLine As AeccSampleLine
        Dim dLengthPrev As Double = 0

        'Tabulation report
        Dim oReportLine As CReportTabQuantity
        Dim dAppLength As Double

        Dim oReportMat As CQtyMaterial

        Dim oAeccCalculatedPoint As AeccCalculatedPoints
        Dim oAeccCalculatedLinks As AeccCalculatedLinks
        Dim oAeccCalculatedShapes As AeccCalculatedShapes
        Dim dLengthLink As Double
        Dim varStaOffsetElev
        Dim dXCurr As Double, dYCurr As Double
        Dim dYPrev As Double, dZPrev As Double
        Dim sCode As String

        Dim arrPtsSection As Autodesk.AutoCAD.Geometry.Point2dCollection = _
                                                            New Autodesk.AutoCAD.Geometry.Point2dCollection
        Dim ptShape As Autodesk.AutoCAD.Geometry.Point2d
        Dim arrPtsShape As Autodesk.AutoCAD.Geometry.Point2dCollection = _
                                                            New Autodesk.AutoCAD.Geometry.Point2dCollection
        Dim ptLastCalculated As Autodesk.AutoCAD.Geometry.Point2d, ptCurCalculated As Autodesk.AutoCAD.Geometry.Point2d
        Dim dAreaCut As Double, dAreaFill As Double
        Dim dElevGrading As Double

        Dim sMessage As String
        Dim bIsMessage As Boolean = False

        ' Messages about stations or codes that could not be measured go to this editor's command
        ' line.
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        oSurfaceInfo = m_Surfaces.Item(cbxSurface.Text)

        oBaselineInfo = m_Corridors.Item(cbxCorridor.Text).mBaselines.Item(cbxAlignment.Text)
        oBaseline = oBaselineInfo.mObject.Alignment

        ' Totals are keyed by material name, so Valide_Input refuses two grid rows with one name.
        ' The same applies to each per-section table below.
        For i As Integer = 0 To m_oTabMaterial.Length - 1
            ' Each total starts as a copy of the validated material, so its quantity and m_dPriceT
            ' start from that material's values.
            oReportMat = New CQtyMaterial
            oReportMat.m_sName = m_oTabMaterial(i).m_sName
            oReportMat.m_sCode = m_oTabMaterial(i).m_sCode
            oReportMat.m_iType = m_oTabMaterial(i).m_iType
            oReportMat.m_dQty = m_oTabMaterial(i).m_dQty
            oReportMat.m_dPriceU = m_oTabMaterial(i).m_dPriceU
            oReportMat.m_dPriceT = m_oTabMaterial(i).m_dPriceT
            m_oReport.mTotQtyMat.Add(m_oTabMaterial(i).m_sName, oReportMat)
        Next

        'Tabulation Enum
        For Each oKeyValueObjectID As KeyValuePair(Of Double, AeccSampleLine) In oBaselineInfo.mSampleLine

            ctlProgressBar.PerformStep()

            oSampleLine = oKeyValueObjectID.Value

            ' Each section gets its own copies of the materials, so its quantities stay separate
            ' from the totals and from other sections.
            If Not m_oReport.mTabQuantity.ContainsKey(oKeyValueObjectID.Key) Then
                'Initialise la Tab pour report
                oReportLine = New CReportTabQuantity

                For i As Integer = 0 To m_oTabMaterial.Length - 1
                    oReportMat = New CQtyMaterial
                    oReportMat.m_sName = m_oTabMaterial(i).m_sName
                    oReportMat.m_sCode = m_oTabMaterial(i).m_sCode
                    oReportMat.m_iType = m_oTabMaterial(i).m_iType
                    oReportMat.m_dQty = m_oTabMaterial(i).m_dQty
                    oReportMat.m_dPriceU = m_oTabMaterial(i).m_dPriceU
                    oReportMat.m_dPriceT = m_oTabMaterial(i).m_dPriceT
                    oReportLine.m_TabMaterial.Add(m_oTabMaterial(i).m_sName, oReportMat)
                Next
            Else
                oReportLine = m_oReport.mTabQuantity(oKeyValueObjectID.Key)
            End If

            'Calcul du Z
            Try
                dAppLength = oSampleLine.Station
                ' A station within 0.001 of the profile's start or end is moved onto it, so a
                ' rounding difference does not place it just outside the profile. Example: station
                ' 0.0004 on a profile starting at 0 is read at 0.
                If Math.Abs(dAppLength - oBaselineInfo.mObject.Profile.StartingStation) < 0.001 Then
                    dAppLength = oBaselineInfo.mObject.Profile.StartingStation
                End If
                If Math.Abs(dAppLength - oBaselineInfo.mObject.Profile.EndingStation) < 0.001 Then
                    dAppLength = oBaselineInfo.mObject.Profile.EndingStation
                End If
                ' dElevGrading is the profile elevation at this station and is used only in the
                ' link-based cut/fill case. dAppLength is the station used for every assembly
                ' lookup below.
                dElevGrading = oBaselineInfo.mObject.Profile.ElevationAt(dAppLength)
            Catch
                sMessage = String.Format(My.Resources.LocalizedStrings.Quantity_Msg_NoZ_Project, _
                                         oSampleLine.Station)

                ed.WriteMessage(vbCrLf & sMessage)
                bIsMessage = True
                Continue For
            End Try

            'Init des points de la section du terrain
            arrPtsSection.Clear()
            ' Gathers the selected surface's section as points from its links. A point already
            ' present, such as the shared end of two links, is not added again, so the collection
            ' reads as one line for the cut/fill ComputeArea.
            For Each oAeccSection As AeccSection In oSampleLine.Sections
                ' Only TIN and corridor surface sections are read, and only the one whose surface
                ' name matches the selected surface.
                If (oAeccSection.DataType = AeccSectionDataType.aeccSectionDataTIN) Or (oAeccSection.DataType = AeccSectionDataType.aeccSectionDataCorridorSurface) Then
                    If oAeccSection.Surface.Name = cbxSurface.Text Then
                        For nIndLnk As Integer = 0 To oAeccSection.Links.Count - 1
                            Dim oLnk As AeccSectionLink = oAeccSection.Links.Item(nIndLnk)
                            'Point de debut
                            ptShape = New Autodesk.AutoCAD.Geometry.Point2d(oLnk.StartPointX, oLnk.StartPointY)
                            If arrPtsSection.Contains(ptShape) Then
                                ptShape = Nothing
                            Else
                                arrPtsSection.Add(ptShape)
                            End If
                            'Point de Fin
                            ptShape = New Autodesk.AutoCAD.Geometry.Point2d(oLnk.EndPointX, oLnk.EndPointY)
                            If arrPtsSection.Contains(ptShape) Then
                                ptShape = Nothing
                            Else
                                arrPtsSection.Add(ptShape)
                            End If
                        Next
                    End If
                End If
            Next
            oReportLine.m_sName = oSampleLine.Name
            oReportLine.m_dStation = oSampleLine.Station
            ' The first computed sample line has no previous length. A sample line skipped above
            ' for lack of Z is never recorded.
            ' The next one then measures from the last station that was computed.
            If m_oReport.mTabQuantity.Count = 0 Then
                oReportLine.m_dLengthPrev = 0
            Else
                ' Example: computed sample lines at stations 0, 20 and 50, met in that order, get
                ' previous lengths 0, 20 and 30.
                oReportLine.m_dLengthPrev = oSampleLine.Station - dLengthPrev
            End If
            dLengthPrev = oSampleLine.Station

            ' Measures each material by its type. Type 0 counts points with the code, and type 1
            ' sums link lengths. Type 2 takes shape areas, or, for a link code, the cut and fill
            ' between the links and the surface section. Multiplied later by the applied length,
            ' these give ml, m2 and m3.
            For Each oKeyValueReportInfo As KeyValuePair(Of String, CQtyMaterial) In oReportLine.m_TabMaterial

                oReportMat = oKeyValueReportInfo.Value
                'Isole le code
                sCode = oReportMat.m_sCode.Substring(m_iPrefixLength)

                If oReportMat.m_iType = 0 Then
                    Try
                        ' The applied assembly at this station comes from the baseline. If it or
                        ' the code lookup fails, this material is skipped at this station and its
                        ' quantity stays unchanged.
                        oAeccCalculatedPoint = oBaselineInfo.mObject(dAppLength).GetPointsByCode(sCode)

                    Catch
                        sMessage = String.Format(My.Resources.LocalizedStrings.Quantity_Msg_NoPoint, _
                                                 sCode, dAppLength)

                        ed.WriteMessage(vbCrLf & sMessage)
                        bIsMessage = True
                        Continue For
                    End Try

                    ' The section quantity is the number of points carrying this code.
                    For Each oPt As AeccCalculatedPoint In oAeccCalculatedPoint
                        oReportMat.m_dQty = oReportMat.m_dQty + 1
                    Next

                ElseIf oReportMat.m_iType = 1 Then
                    Try
                        oAeccCalculatedLinks = oBaselineInfo.mObject(dAppLength).GetLinksByCode(sCode)

                    Catch
                        sMessage = String.Format(My.Resources.LocalizedStrings.Quantity_Msg_NoLink, _
                                                 sCode, dAppLength)

                        ed.WriteMessage(vbCrLf & sMessage)
                        bIsMessage = True
                        Continue For
                    End Try

                    For Each oAeccCalculatedLink As AeccCalculatedLink In oAeccCalculatedLinks
                        ' -1001 marks that there is no previous point. The first point of each
                        ' link only seeds dYPrev and dZPrev, and each later point adds its
                        ' distance from the one before. Despite their names, dYPrev and dZPrev
                        ' hold the previous offset and elevation.
                        dYPrev = -1001.0#
                        dLengthLink = 0
                        For Each oCalcPoint As AeccCalculatedPoint In oAeccCalculatedLink.CalculatedPoints
                            varStaOffsetElev = oCalcPoint.GetStationOffsetElevationToBaseline
                            ' X is the offset and Y the elevation, taken from indices 1 and 2 of
                            ' the array returned by GetStationOffsetElevationToBaseline.
                            dXCurr = varStaOffsetElev(1)
                            dYCurr = varStaOffsetElev(2)
                            If dYPrev > -1000 Then
                                ' Example: points at offset/elevation (0, 0) and then (3, 4) add a
                                ' length of 5.
                                dLengthLink = dLengthLink + Math.Sqrt((dXCurr - dYPrev) ^ 2 + (dYCurr - dZPrev) ^ 2)
                            End If
                            dYPrev = dXCurr
                            dZPrev = dYCurr
                        Next
                        oReportMat.m_dQty = oReportMat.m_dQty + dLengthLink
                    Next

                ElseIf oReportMat.m_iType = 2 Then

                    'Afin de calculer la surface la zone doit avoir un code de forme
                    If oReportMat.m_sCode.Substring(0, m_iPrefixLength) = m_sArrCodePrefix(2) Then

                        ' Only a shape-prefixed code reaches this block. Its volume measure is the
                        ' sum of the areas of that code's shapes in the section. A link code is
                        ' handled in the next branch, and a point code with the volume type gets
                        ' nothing added.
                        Try
                            oAeccCalculatedShapes = oBaselineInfo.mObject(dAppLength).GetShapesByCode(sCode)

                            'Itere sur les zones
                            For Each oAeccCalculatedShape As AeccCalculatedShape In oAeccCalculatedShapes

                                'Clear & Init du la table des points de la zone
                                arrPtsShape.Clear()

                                'Itere sur les liens calculés de la zone
                                For Each oAeccCalculatedLink As AeccCalculatedLink In oAeccCalculatedShape.CalculatedLinks

                                    dYPrev = -1001.0#
                                    dLengthLink = 0

                                    'Itere sur les points calculés du lien
                                    For Each oCalcPoint As AeccCalculatedPoint In oAeccCalculatedLink.CalculatedPoints
                                        'recupère les coordonnées principales
                                        varStaOffsetElev = oCalcPoint.GetStationOffsetElevationToBaseline
                                        'Ajouter les points de la zone
                                        ptShape = New Autodesk.AutoCAD.Geometry.Point2d(varStaOffsetElev(1), varStaOffsetElev(2))
                                        ' Points shared by consecutive links are added once, so
                                        ' the collection is the shape's outline in link order. The
                                        ' outline is then closed by repeating its first point
                                        ' before the shoelace area.
                                        If arrPtsShape.Contains(ptShape) Then
                                            ptShape = Nothing
                                        Else
                                            arrPtsShape.Add(ptShape)
                                        End If
                                    Next

                                Next

                                ' Fermeture du contour de la zone
                                arrPtsShape.Add(arrPtsShape(0))

                                'Ajout de la surface de la zone
                                oReportMat.m_dQty = oReportMat.m_dQty + ComputeArea(arrPtsShape)

                            Next

                        Catch
                            ' A failure anywhere among the shapes keeps the area already added at
                            ' this station and logs the code and station.
                            sMessage = String.Format(My.Resources.LocalizedStrings.Quantity_Msg_ShapeCompute, _
                                                    sCode, dAppLength)

                            ed.WriteMessage(vbCrLf & sMessage)
                            bIsMessage = True
                        End Try


                    ElseIf oReportMat.m_sCode.Substring(0, m_iPrefixLength) = m_sArrCodePrefix(1) Then

                        ' A value above zero marks this material as split into cut (m_dQty) and
                        ' fill (m_dPriceT). The report prints Déblai and Remblai rows when
                        ' m_dPriceT is not 0, and the totals add fill only when it is above 0. The
                        ' small starting value keeps both true even when no fill is found.
                        oReportMat.m_dPriceT = 0.000001

                        Try
                            oAeccCalculatedLinks = oBaselineInfo.mObject(dAppLength).GetLinksByCode(sCode)

                            ' Each pair of consecutive link points forms a segment. The segment is
                            ' raised by the profile elevation and compared with the surface
                            ' section; cut is added to m_dQty and fill to m_dPriceT.
                            For Each oAeccCalculatedLink As AeccCalculatedLink In oAeccCalculatedLinks
                                dYPrev = -1001.0#
                                For Each oCalcPoint As AeccCalculatedPoint In oAeccCalculatedLink.CalculatedPoints
                                    varStaOffsetElev = oCalcPoint.GetStationOffsetElevationToBaseline
                                    dXCurr = varStaOffsetElev(1)
                                    dYCurr = varStaOffsetElev(2)
                                    If dYPrev > -1000 Then
                                        ptCurCalculated = New Autodesk.AutoCAD.Geometry.Point2d(varStaOffsetElev(1), varStaOffsetElev(2) + dElevGrading)
                                        ' The cut/fill ComputeArea expects its first point to have
                                        ' the smaller X, so the pair is ordered here.
                                        If ptLastCalculated.X < ptCurCalculated.X Then
                                            ComputeArea(ptLastCalculated, ptCurCalculated, arrPtsSection, dAreaCut, dAreaFill)
                                        Else
                                            ComputeArea(ptCurCalculated, ptLastCalculated, arrPtsSection, dAreaCut, dAreaFill)
                                        End If
                                        ' ComputeArea resets dAreaCut and dAreaFill, so each
                                        ' segment adds only its own areas.
                                        oReportMat.m_dQty = oReportMat.m_dQty + dAreaCut
                                        oReportMat.m_dPriceT = oReportMat.m_dPriceT + dAreaFill
                                        ptLastCalculated = ptCurCalculated
                                    Else
                                        ptLastCalculated = New Autodesk.AutoCAD.Geometry.Point2d(varStaOffsetElev(1), varStaOffsetElev(2) + dElevGrading)
                                    End If

                                    dYPrev = dXCurr
                                    dZPrev = dYCurr

                                Next
                            Next


                        Catch
                            sMessage = String.Format(My.Resources.LocalizedStrings.Quantity_Msg_ShapeCompute, _
                                                    sCode, dAppLength)

                            ed.WriteMessage(vbCrLf & sMessage)
                            bIsMessage = True

                        End Try

                    End If

                End If

            Next

            ' Only sample lines that got a profile elevation reach this point and are recorded.
            m_oReport.mTabQuantity.Add(oSampleLine.Station, oReportLine)

        Next

        ' Second pass: each entry's following length is taken from the next entry met, so this
        ' loop never sets it for the last entry. Example: stations 0, 20 and 50 get following
        ' lengths 20 and 30 for the first two.
        dLengthPrev = 0
        For Each oKeyValue As KeyValuePair(Of Double, CReportTabQuantity) In m_oReport.mTabQuantity
            If m_oReport.mTabQuantity.ContainsKey(dLengthPrev) Then
                m_oReport.mTabQuantity(dLengthPrev).m_dLengthAfter = oKeyValue.Value.m_dStation - dLengthPrev
            End If
            dLengthPrev = oKeyValue.Value.m_dStation
        Next

        'Total
        For Each oKeyValue As KeyValuePair(Of Double, CReportTabQuantity) In m_oReport.mTabQuantity
            For Each oKeyReportInfo As KeyValuePair(Of String, CQtyMaterial) In oKeyValue.Value.m_TabMaterial
                ' The applied length is the average of the previous and following lengths.
                ' Example: with stations 0, 20 and 50, station 20 gets (20 + 30) / 2 = 25, so a
                ' section area of 12 adds 300 to the total.
                dLengthLink = (oKeyValue.Value.m_dLengthAfter + oKeyValue.Value.m_dLengthPrev) / 2
                m_oReport.mTotQtyMat(oKeyReportInfo.Key).m_dQty = m_oReport.mTotQtyMat(oKeyReportInfo.Key).m_dQty + _
                                                oKeyReportInfo.Value.m_dQty * dLengthLink
                ' Fill is added only for materials marked above zero, which here are the
                ' link-based volume ones.
                If oKeyReportInfo.Value.m_dPriceT > 0 Then
                    m_oReport.mTotQtyMat(oKeyReportInfo.Key).m_dPriceT = m_oReport.mTotQtyMat(oKeyReportInfo.Key).m_dPriceT + _
                                            oKeyReportInfo.Value.m_dPriceT * dLengthLink
                End If
            Next
        Next

        ' Shows one summary message if any station or code failed.
        If bIsMessage Then
            ReportUtilities.QUADATORMsgBox("Des erreurs se sont produites durant le calcul," & _
                                       " consultez la ligne de commande", "ATTENTION", _
                                       MsgBoxStyle.Critical)
        End If

        ptShape = Nothing
        arrPtsSection.Clear()
        arrPtsSection = Nothing
        arrPtsShape.Clear()
        arrPtsShape = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Polygon area by the shoelace formula over consecutive point pairs. The caller must close the
    ''' polygon by repeating its first point, and the absolute value makes the result independent of
    ''' direction. Example: (0,0), (1,0), (1,1), (0,1), (0,0) give terms 0, 1, 1, 0, so the area is
    ''' 2 × 0.5 = 1.
    ''' </summary>
    Private Function ComputeArea(ByRef cShapePts As Autodesk.AutoCAD.Geometry.Point2dCollection) As Double

        Dim ptTemp As Autodesk.AutoCAD.Geometry.Point2d
        Dim dArea As Double = 0

        For i As Integer = 0 To cShapePts.Count - 2
            ptTemp = cShapePts(i)
            dArea = dArea + cShapePts(i).X * cShapePts(i + 1).Y - cShapePts(i + 1).X * cShapePts(i).Y
        Next

        dArea = Math.Abs(dArea * 0.5)

        Return dArea

    End Function

    ''' <summary>
    ''' Splits the area between the segment PtLink1 to PtLink2 and the section polyline into cut and
    ''' fill; PtLink1.X must be below PtLink2.X. Cut is where the section lies above the segment,
    ''' and fill is where it lies below. Only X ranges where both overlap count, and each overlap is
    ''' a trapezoid built on the vertical gaps at its two ends. The function always returns True;
    ''' the areas come back through the ByRef arguments.
    ''' </summary>
    Private Function ComputeArea(ByVal PtLink1 As Autodesk.AutoCAD.Geometry.Point2d, _
                                 ByVal PtLink2 As Autodesk.AutoCAD.Geometry.Point2d, _
                                 ByRef cSectionPts As Autodesk.AutoCAD.Geometry.Point2dCollection, _
                                 ByRef dAreaCut As Double, _
                                 ByRef dAreaFill As Double) As Boolean

        Dim dArea As Double = 0
        Dim ptStart As Autodesk.AutoCAD.Geometry.Point2d, ptEnd As Autodesk.AutoCAD.Geometry.Point2d
        Dim dStartX As Double, dEndX As Double
        Dim dL1StartY As Double, dSStartY As Double
        Dim dDelatY1 As Double
        Dim dL1EndY As Double, dSEndY As Double
        Dim dDelatY2 As Double

        dAreaCut = 0
        dAreaFill = 0

        ' Compute, for each link of the section, the part that lies under the link of the 3D project
        For i As Integer = 0 To cSectionPts.Count - 2
            ptStart = cSectionPts(i)
            ptEnd = cSectionPts(i + 1)

            ' Overlap of the two X ranges. A section piece that runs toward smaller X, or that
            ' does not overlap, gives dStartX >= dEndX and is skipped.
            dStartX = Math.Max(PtLink1.X, ptStart.X)
            dEndX = Math.Min(PtLink2.X, ptEnd.X)

            ' Each end of the overlap lies on an end of one of the two lines. That line gives its
            ' own height there, and the other line's height is linearly interpolated.
            If dStartX < dEndX Then

                'Compute the height of the link at the start X
                If dStartX = PtLink1.X Then
                    dL1StartY = PtLink1.Y
                    dSStartY = ptStart.Y + (ptEnd.Y - ptStart.Y) * (dStartX - ptStart.X) / (ptEnd.X - ptStart.X)
                ElseIf dStartX = ptStart.X Then
                    dSStartY = ptStart.Y
                    dL1StartY = PtLink1.Y + (PtLink2.Y - PtLink1.Y) * (dStartX - PtLink1.X) / (PtLink2.X - PtLink1.X)
                End If

                ' A positive gap means the section lies above the link at that end.
                dDelatY1 = dSStartY - dL1StartY

                'Compute the height of the link at the End X
                If dEndX = PtLink2.X Then
                    dL1EndY = PtLink2.Y
                    dSEndY = ptEnd.Y - (ptEnd.Y - ptStart.Y) * (ptEnd.X - dEndX) / (ptEnd.X - ptStart.X)
                ElseIf dEndX = ptEnd.X Then
                    dSEndY = ptEnd.Y
                    dL1EndY = PtLink2.Y - (PtLink2.Y - PtLink1.Y) * (PtLink2.X - dEndX) / (PtLink2.X - PtLink1.X)
                End If

                dDelatY2 = dSEndY - dL1EndY

                ' Trapezoid area: the mean gap times the width. It is used as is when both gaps
                ' have the same sign.
                dArea = (dDelatY2 + dDelatY1) / 2 * (dEndX - dStartX)

                If dDelatY1 >= 0 And dDelatY2 >= 0 Then
                    dAreaCut = dAreaCut + Math.Abs(dArea)
                ElseIf dDelatY1 <= 0 And dDelatY2 <= 0 Then
                    dAreaFill = dAreaFill + Math.Abs(dArea)
                Else
                    ' With gaps of opposite sign, neither gap is 0, and the gap line crosses zero
                    ' at width / (1 + |gap2 / gap1|) from the start. This splits the overlap into
                    ' two triangles, the first with the sign of dDelatY1. Example: link
                    ' (0,0)–(2,0) and section (0,1)–(2,-1) give gaps 1 and -1, a crossing at 1,
                    ' cut 0.5 and fill 0.5.
                    Dim dCutLength As Double = (dEndX - dStartX) / (1 + Math.Abs(dDelatY2 / dDelatY1))
                    Dim dFillLength As Double = dEndX - dStartX - dCutLength
                    If dDelatY1 > 0 Then
                        dAreaCut = dAreaCut + Math.Abs(dDelatY1 * dCutLength / 2)
                        dAreaFill = dAreaFill + Math.Abs(dDelatY2 * dFillLength / 2)
                    Else
                        dAreaFill = dAreaFill + Math.Abs(dDelatY1 * dCutLength / 2)
                        dAreaCut = dAreaCut + Math.Abs(dDelatY2 * dFillLength / 2)
                    End If
                End If

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Writes the report as HTML to tempFile. It holds a header naming the corridor, alignment and
    ''' surface, a totals table, then one table per computed sample line. Quantities and lengths use
    ''' the drawing's station precision and rounding, while prices are rounded to 2 decimals.
    ''' </summary>
    Private Sub Write_Report(ByVal tempFile As String)
        Dim iStaPrec As Integer
        Dim iStaRounding As AeccRoundingType
        Dim oSetStation As IAeccSettingsStation

        'Report
        Dim oReportLine As CReportTabQuantity
        Dim oReportMaterial As CQtyMaterial
        Dim dAppLength As Double

        ' The station precision and rounding of the alignment ambient settings are reused for
        ' every quantity and length in the report.
        oSetStation = ReportApplication.AeccXDatabase.Settings.AlignmentSettings.AmbientSettings.StationSettings
        iStaPrec = oSetStation.Precision.Value
        iStaRounding = oSetStation.Rounding.Value

        Dim oHtmlWriter As New ReportWriter(tempFile)

        oHtmlWriter.HtmlBegin()
        oHtmlWriter.RenderHeader(My.Resources.LocalizedStrings.Quantity_Html_Title)
        oHtmlWriter.BodyBegin()
        oHtmlWriter.RenderH(My.Resources.LocalizedStrings.Quantity_Html_Title, 1, "center")
        oHtmlWriter.RenderUserSetting()
        oHtmlWriter.RenderDateInfo()
        oHtmlWriter.RenderHr()

        Dim sCorridorName As String = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Corridor_Name, cbxCorridor.Text)
        oHtmlWriter.RenderLine(sCorridorName, False)

        Dim sBaselineName As String = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Alignment_Name, cbxAlignment.Text)
        oHtmlWriter.RenderLine(sBaselineName, False)

        Dim sSurfaceName As String = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Surface_Name, cbxSurface.Text)
        oHtmlWriter.RenderLine(sSurfaceName, False)

        oHtmlWriter.RenderLine("", False)

        'Total borrow
        Dim sText As String = String.Format("QUANTITATIF TOTAL", _
                                            New Object() {})
        oHtmlWriter.RenderLine(sText, True)
        oHtmlWriter.RenderLine("", False)

        'resume
        oHtmlWriter.RenderLine("", False)
        oHtmlWriter.TableBegin("1", "100%") 'add table for tabulation.        
        ' Six columns: name, unit, measured quantity, quantity, unit price and total price. The
        ' header and every row reuse this array.
        Dim arrData(5) As String
        arrData(0) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_Name, _
                                            New Object() {})
        arrData(1) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_Unit, _
                                            New Object() {})
        arrData(2) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_QtyMeasured, _
                                            New Object() {})
        arrData(3) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_Qty, _
                                            New Object() {})
        arrData(4) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_PriceUnit, _
                                            New Object() {})
        arrData(5) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_PriceTot, _
                                            New Object() {})
        WriteOneTableRow(arrData, oHtmlWriter, True)

        For Each oKeyValueReportInfo As KeyValuePair(Of String, CQtyMaterial) In m_oReport.mTotQtyMat

            oReportMaterial = oKeyValueReportInfo.Value

            ' A non-zero m_dPriceT means the material was split into cut and fill. Its quantity is
            ' printed as the Déblai row, and m_dPriceT as the Remblai row below.
            If oReportMaterial.m_dPriceT <> 0 Then
                arrData(0) = oReportMaterial.m_sName & " : Déblai"
            Else
                arrData(0) = oReportMaterial.m_sName
            End If
            arrData(1) = m_sArrUnitQty(oReportMaterial.m_iType)
            ' Totals have no per-section measured value.
            arrData(2) = "---"
            arrData(3) = ReportFormat.RoundVal(oReportMaterial.m_dQty, iStaPrec, iStaRounding)
            arrData(4) = ReportFormat.RoundVal(oReportMaterial.m_dPriceU, 2, iStaRounding)
            ' Total price is quantity times unit price. Example: 300 at 8 gives 2400.00.
            arrData(5) = ReportFormat.RoundVal(oReportMaterial.m_dQty * oReportMaterial.m_dPriceU, 2, iStaRounding)
            WriteOneTableRow(arrData, oHtmlWriter, False)

            If oReportMaterial.m_dPriceT <> 0 Then
                arrData(0) = oReportMaterial.m_sName & " : Remblai"
                arrData(1) = m_sArrUnitQty(oReportMaterial.m_iType)
                arrData(2) = "---"
                arrData(3) = ReportFormat.RoundVal(oReportMaterial.m_dPriceT, iStaPrec, iStaRounding)
                arrData(4) = ReportFormat.RoundVal(oReportMaterial.m_dPriceU, 2, iStaRounding)
                arrData(5) = ReportFormat.RoundVal(oReportMaterial.m_dPriceT * oReportMaterial.m_dPriceU, 2, iStaRounding)
                WriteOneTableRow(arrData, oHtmlWriter, False)
            End If
        Next
        oHtmlWriter.TableEnd()
        oHtmlWriter.RenderLine("", False)

        'Per Sample Line

        oHtmlWriter.RenderLine("", False)
        oHtmlWriter.RenderLine("", False)

        sText = String.Format("QUANTITATIF PAR TABULATION", _
                                            New Object() {})
        oHtmlWriter.RenderLine(sText, True)

        oHtmlWriter.RenderLine("", False)

        For Each oKeyValue As KeyValuePair(Of Double, CReportTabQuantity) In m_oReport.mTabQuantity

            oHtmlWriter.RenderLine("", False)
            oReportLine = oKeyValue.Value
            ' Applied length of this section, computed the same way as in the totals of
            ' Calcul_Quantity.
            dAppLength = (oReportLine.m_dLengthPrev + oReportLine.m_dLengthAfter) / 2
            oHtmlWriter.RenderLine(My.Resources.LocalizedStrings.Quantity_Html_SampleLine_Name & oReportLine.m_sName & " " & _
                                    My.Resources.LocalizedStrings.Quantity_Html_SampleLine_Station & ReportFormat.RoundVal(oReportLine.m_dStation, iStaPrec, iStaRounding) & " " & _
                                    My.Resources.LocalizedStrings.Quantity_Html_SampleLine_AppLength & ReportFormat.RoundVal(dAppLength, iStaPrec, iStaRounding), _
                                    False)

            oHtmlWriter.TableBegin("1", "100%") 'add table for tabulation.

            arrData(0) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_Name, _
                                                    New Object() {})
            arrData(1) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_Unit, _
                                                    New Object() {})
            arrData(2) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_QtyMeasured, _
                                                    New Object() {})
            arrData(3) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_Qty, _
                                                    New Object() {})
            arrData(4) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_PriceUnit, _
                                                    New Object() {})
            arrData(5) = String.Format(My.Resources.LocalizedStrings.Quantity_Html_Material_PriceTot, _
                                                    New Object() {})
            WriteOneTableRow(arrData, oHtmlWriter, True)

            For Each oKeyValue1 As KeyValuePair(Of String, CQtyMaterial) In oReportLine.m_TabMaterial

                oReportMaterial = oKeyValue1.Value

                If oReportMaterial.m_dPriceT <> 0 Then
                    arrData(0) = oReportMaterial.m_sName & " : Déblai"
                Else
                    arrData(0) = oReportMaterial.m_sName
                End If
                arrData(1) = m_sArrUnitQty(oReportMaterial.m_iType)
                arrData(2) = ReportFormat.RoundVal(oReportMaterial.m_dQty, iStaPrec, iStaRounding)
                ' Quantity is the section measure times the applied length. Example: an area of 12
                ' with an applied length of 25 gives 300.
                arrData(3) = ReportFormat.RoundVal(oReportMaterial.m_dQty * dAppLength, iStaPrec, iStaRounding)
                arrData(4) = ReportFormat.RoundVal(oReportMaterial.m_dPriceU, 2, iStaRounding)
                arrData(5) = ReportFormat.RoundVal(oReportMaterial.m_dQty * dAppLength * oReportMaterial.m_dPriceU, 2, iStaRounding)
                WriteOneTableRow(arrData, oHtmlWriter, False)
                If oReportMaterial.m_dPriceT <> 0 Then
                    arrData(0) = oReportMaterial.m_sName & " : Remblai"
                    arrData(1) = m_sArrUnitQty(oReportMaterial.m_iType)
                    arrData(2) = ReportFormat.RoundVal(oReportMaterial.m_dPriceT, iStaPrec, iStaRounding)
                    arrData(3) = ReportFormat.RoundVal(oReportMaterial.m_dPriceT * dAppLength, iStaPrec, iStaRounding)
                    arrData(4) = ReportFormat.RoundVal(oReportMaterial.m_dPriceU, 2, iStaRounding)
                    arrData(5) = ReportFormat.RoundVal(oReportMaterial.m_dPriceT * dAppLength * oReportMaterial.m_dPriceU, 2, iStaRounding)
                    WriteOneTableRow(arrData, oHtmlWriter, False)
                End If
            Next
            oHtmlWriter.TableEnd()

        Next

        oHtmlWriter.RenderBr()
        oHtmlWriter.BodyEnd()
        oHtmlWriter.HtmlEnd()

    End Sub

    ''' <summary>
    ''' Writes one table row from arrData. Title rows are rendered as titles and left-aligned; in
    ''' other rows the first column is left-aligned and the rest right-aligned.
    ''' </summary>
    Private Sub WriteOneTableRow(ByVal arrData() As String, _
                                 ByVal oHtmlWriter As ReportWriter, _
                                 Optional ByVal bTitle As Boolean = False)
        Dim iInd As Long
        Dim sAlign As String

        oHtmlWriter.TrBegin()
        For iInd = LBound(arrData) To UBound(arrData)
            ' An empty cell is written as &nbsp; so that the table cell is not empty.
            If arrData(iInd) = "" Then
                oHtmlWriter.RenderTd("&nbsp;", False, "left", Nothing, Nothing, Nothing, Nothing, Nothing)
            Else
                If iInd = 0 Or bTitle Then
                    sAlign = "left"
                Else
                    sAlign = "right"
                End If
                oHtmlWriter.RenderTd(arrData(iInd), bTitle, sAlign, Nothing, Nothing, Nothing, Nothing, Nothing)
            End If
        Next
        oHtmlWriter.TrEnd()
    End Sub

    ''' <summary>
    ''' Loads a chosen parameter file into m_oTabMaterial and shows it in the grid against the
    ''' current baseline. Cancelling changes nothing.
    ''' </summary>
    Private Sub butLoadParam_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butLoadParam.Click
        'create a new instance of open file dialog
        Dim oFileDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()

        Dim sFilePath As String = My.Resources.LocalizedStrings.Quantity_File_Cqm_Default_Name

        With oFileDialog
            'set the default file extension
            .DefaultExt = My.Resources.LocalizedStrings.Quantity_File_Ext_Cqm
            'set the title of the dialog
            .Title = My.Resources.LocalizedStrings.FileDialog_Title_Cqm
            'set the file type filter
            .Filter = My.Resources.LocalizedStrings.FileDialog_Filter_Cqm
            'set the filter index to the first filter
            .FilterIndex = 1
            'make sure the user enter a valid file name
            .ValidateNames = True
            'set the full path of the file
            .FileName = sFilePath

            If .ShowDialog() = DialogResult.OK Then
                sFilePath = oFileDialog.FileName

                ' Replaces m_oTabMaterial, and the grid is then rebuilt from it.
                ReadIniFile(sFilePath)

                FillGrid(m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text))

            Else
                'Cancel selecting of mapping file
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads the material count from the main section, then one numbered section per material
    ''' starting at 1, in the layout WriteIniFile writes. A missing key gives a default: the section
    ''' name as the material name, an empty code, type 2 (volume) and a unit price of 0.
    ''' </summary>
    Private Sub ReadIniFile(ByVal sFileName As String)
        Dim oIni As New Org.Mentalis.Files.IniReader(sFileName)
        Dim iNbMaterial As Integer
        Dim sGroup As String
        Dim oQtyMat As CQtyMaterial

        iNbMaterial = oIni.ReadInteger(My.Resources.LocalizedStrings.Quantity_File_Ini_Section, _
                                         "NbMateriau", 0)

        ' Without a count in the file, the bound is -1 and the list is empty.
        ReDim m_oTabMaterial(iNbMaterial - 1)

        For i As Integer = 0 To iNbMaterial - 1

            sGroup = String.Format(My.Resources.LocalizedStrings.Quantity_File_Ini_Section_Material, _
                                         i + 1)
            oQtyMat = New CQtyMaterial

            oQtyMat.m_sName = oIni.ReadString(sGroup, "Nom", sGroup)
            oQtyMat.m_sCode = oIni.ReadString(sGroup, "Code", "")
            ' The type must be 0, 1 or 2, because FillGrid uses it as an index into the type and
            ' unit arrays.
            oQtyMat.m_iType = oIni.ReadInteger(sGroup, "Type", 2)
            ' The price is read as text and converted with CDbl, so it follows the current
            ' culture's number format.
            oQtyMat.m_dPriceU = CDbl(oIni.ReadString(sGroup, "PrixU", CStr(0)))

            m_oTabMaterial(i) = oQtyMat
        Next
    End Sub

    ''' <summary>
    ''' Saves the current grid to a chosen parameter file; cancelling writes nothing.
    ''' </summary>
    Private Sub butEnregParam_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butEnregParam.Click
        'create a new instance of save file dialog
        Dim oFileDialog As SaveFileDialog = New SaveFileDialog

        Dim sFilePath As String = My.Resources.LocalizedStrings.Quantity_File_Cqm_Default_Name

        With oFileDialog
            'set the default file extension
            .DefaultExt = My.Resources.LocalizedStrings.Quantity_File_Ext_Cqm
            'set the title of the dialog
            .Title = My.Resources.LocalizedStrings.FileDialog_Title_Cqm
            'set the file type filter
            .Filter = My.Resources.LocalizedStrings.FileDialog_Filter_Cqm
            'set the filter index to the first filter
            .FilterIndex = 1
            'make sure the user enter a valid file name
            .ValidateNames = True
            'set the full path of the file
            .FileName = sFilePath

            If .ShowDialog() = DialogResult.OK Then
                sFilePath = oFileDialog.FileName

                WriteIniFile(sFilePath)

            Else
                'Cancel selecting of mapping file
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the grid in the layout ReadIniFile reads. A first pass counts the rows with a
    ''' non-blank name and writes that count. A second pass writes those rows into sections numbered
    ''' from 1, so the numbering has no gaps.
    ''' </summary>
    Private Sub WriteIniFile(ByVal sFileName As String)
        Dim oIni As New Org.Mentalis.Files.IniReader(sFileName)
        Dim sGroup As String
        Dim iNbMaterial As Integer
        Dim sTypeQty As String

        iNbMaterial = 0
        For Each l_Row As System.Windows.Forms.DataGridViewRow In DataGridView.Rows

            If Not l_Row.Cells(m_iDgvColumnMaterial).Value Is Nothing Then
                ' A row whose name cell is blank is not counted.
                If l_Row.Cells(m_iDgvColumnMaterial).Value.ToString.Trim <> "" Then
                    iNbMaterial = iNbMaterial + 1
                End If
            End If
        Next

        oIni.Write(My.Resources.LocalizedStrings.Quantity_File_Ini_Section, _
                    "NbMateriau", iNbMaterial)

        iNbMaterial = 0

        For Each l_Row As System.Windows.Forms.DataGridViewRow In DataGridView.Rows

            If Not l_Row.Cells(m_iDgvColumnMaterial).Value Is Nothing Then
                If l_Row.Cells(m_iDgvColumnMaterial).Value.ToString.Trim <> "" Then
                    iNbMaterial = iNbMaterial + 1
                    sGroup = String.Format(My.Resources.LocalizedStrings.Quantity_File_Ini_Section_Material, _
                                            iNbMaterial)
                    ' A row without a code is still saved, with an empty code. FillGrid and
                    ' Valide_Input later leave such a row without a code.
                    oIni.Write(sGroup, "Nom", l_Row.Cells(m_iDgvColumnMaterial).Value)

                    If Not l_Row.Cells(m_iDgvColumnCode).Value Is Nothing Then
                        ' The code is stored with its prefix, exactly as shown in the grid, so
                        ' FillGrid can split it again.
                        oIni.Write(sGroup, "Code", l_Row.Cells(m_iDgvColumnCode).Value)
                    Else
                        oIni.Write(sGroup, "Code", "")
                    End If

                    sTypeQty = CStr(l_Row.Cells(m_iDgvColumnTypeQty).Value)

                    If sTypeQty = m_sArrTypeQty(0) Then
                        oIni.Write(sGroup, "Type", 0)
                    ElseIf sTypeQty = m_sArrTypeQty(1) Then
                        oIni.Write(sGroup, "Type", 1)
                    Else
                        ' Any other type text, including an empty cell, is stored as 2, the same
                        ' mapping Valide_Input uses.
                        oIni.Write(sGroup, "Type", 2)
                    End If

                    If Not l_Row.Cells(m_iDgvColumnPrice).Value Is Nothing Then
                        oIni.Write(sGroup, "PrixU", l_Row.Cells(m_iDgvColumnPrice).Value)
                    Else
                        ' An empty price is stored as "0", which ReadIniFile reads back as 0.
                        oIni.Write(sGroup, "PrixU", "0")
                    End If

                End If
            End If
        Next
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The default parameter file sits under the folder given by the ROAMABLEROOTPREFIX system
        ' variable.
        m_sIniFile = System.IO.Path.GetFullPath(CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ROAMABLEROOTPREFIX") _
                                                + "C3D_Fra.cqm"))

    End Sub
End Class
