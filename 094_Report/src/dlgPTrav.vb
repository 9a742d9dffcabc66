' Drives a modal dialog that checks whether the sample lines of a chosen corridor fit on a fixed
' set of printed cross-section sheet layouts. The shared entry point builds the dialog and first
' calls CanOpen, which walks the drawing's corridors into m_Corridors: a tree of corridor, then
' baselines keyed by alignment name, then sample line groups keyed by name, then sample lines
' keyed by station. If that tree holds no corridor, baseline or sample line group, a message is
' shown and the dialog is closed instead of shown. Once open, the three combo boxes cascade from
' one level of the tree to the next. The analyse button then measures each sample line of the
' chosen group against every layout and marks each grid cell OK or NON.
#If nCivil = 2020 Then
Imports Autodesk.AutoCAD.ApplicationServices
#Else
Imports Autodesk.AutoCAD.ApplicationServices.Core
#End If
Public Class dlgPTrav
    ''' <summary>
    ''' Filled only by CanOpen and read by the combo handlers and the analysis; keys are corridor
    ''' names, so a later corridor with a name already present is skipped.
    ''' </summary>
    Private m_Corridors As New SortedDictionary(Of String, CCorridor)
    Private ctlProgressBar As CtrlProgressBar
    ''' <summary>
    ''' Indices of the three fixed grid columns (name, station, width); butAnalyse_Click keeps
    ''' exactly these first three columns and writes to them through these indices.
    ''' </summary>
    Private m_iDgvColTabulName As Integer = 0
    Private m_iDgvColTabulPK As Integer = 1
    Private m_iDgvColTabulWidth As Integer = 2
    Private m_sIniFile As String

    Public Shared Sub CahierPTrav_RunReport()

        ' Any failure while constructing the dialog ends the command silently, without showing
        ' anything.
        On Error Resume Next
        Dim dialog As New dlgPTrav

        If Err.Number <> 0 Then
            Exit Sub
        End If

        ' The dialog is shown only when CanOpen found usable data; in both branches it is disposed
        ' afterwards.
        If dialog.CanOpen() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dialog)
        Else
            dialog.Close()
        End If

        dialog.Dispose()
        dialog = Nothing

    End Sub

    Private Function CanOpen() As Boolean

        'Cette fonction doit rechercher si il existe dans le plan des éléments
        'de type groupe de tabulation permettant de créer le rapport.
        '
        'Si oui:
        '   Renvoyer True
        'Autrement:
        '   Afficher une boite de dialogue indiquant à l'utilisateur
        '   qu'il n'y a pas de profil en travers dans le plan
        '
        'Renvoyer False


        Dim bStatus As Boolean = False
        ' i counts sample line groups and j counts baselines over all kept corridors; together
        ' with bStatus they decide which message, if any, is shown below.
        Dim i As Integer = 0
        Dim j As Integer = 0


        Try
            ' bStatus True stands for no usable corridor: none in the drawing, none kept, or an
            ' exception while reading them.
            If ReportApplication.AeccXRoadwayDocument.Corridors.Count < 1 Then
                bStatus = True
            Else
                m_Corridors.Clear()
                Dim oCorridors As Autodesk.AECC.Interop.Roadway.AeccCorridors = _
                    ReportApplication.AeccXRoadwayDocument.Corridors
                For Each oCorridor As Autodesk.AECC.Interop.Roadway.AeccCorridor In oCorridors
                    If Not m_Corridors.ContainsKey(oCorridor.Name) Then

                        Dim oCorridorInfo As New CCorridor
                        BuildCorridorInfo(oCorridor, oCorridorInfo)
                        j += oCorridorInfo.mBaselines.Values.Count

                        For Each oBaseline As CBaseLine In oCorridorInfo.mBaselines.Values
                            i += oBaseline.mSampleLineGroup.Values.Count
                        Next

                        m_Corridors.Add(oCorridor.Name, oCorridorInfo)

                    End If
                Next

                If m_Corridors.Count > 0 Then
                    bStatus = False
                Else
                    bStatus = True
                End If

            End If

        Catch ex As Exception
            bStatus = True
        End Try

        ' The tests run in order: no corridor, then no baseline, then no sample line group. The
        ' dialog may open only when all three pass.
        CanOpen = False
        If bStatus Then
            Dim sMsg As String = String.Format(My.Resources.LocalizedStrings.Msg_No_Corridors_In_Drawing, ReportApplication.AeccXDocument.Name)
            Call ReportUtilities.QUADATORMsgBox(sMsg, Nothing, MsgBoxStyle.OkOnly)
        ElseIf j < 1 Then
            Call ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.CorridorSlopeStake_Msg_NoAlignment, Nothing, MsgBoxStyle.OkOnly)

        ElseIf i < 1 Then
            Call ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.CorridorSlopeStake_Msg_NoSampleLine, Nothing, MsgBoxStyle.OkOnly)
        Else
            CanOpen = True
        End If

    End Function

    ''' <summary>
    ''' Baselines are keyed by their alignment name, so when two baselines of a corridor share an
    ''' alignment only the first one is recorded.
    ''' </summary>
    Private Sub BuildCorridorInfo(ByRef oCorridor As Autodesk.AECC.Interop.Roadway.IAeccCorridor, _
                                    ByRef oCorridorInfo As CCorridor)
        oCorridorInfo.mObject = oCorridor
        oCorridorInfo.mBaselines.Clear()

        For Each oBaseline As Autodesk.AECC.Interop.Roadway.AeccBaseline In oCorridor.Baselines
            If Not oCorridorInfo.mBaselines.ContainsKey(oBaseline.Alignment.Name) Then
                Dim oBaselineInfo As New CBaseLine()
                BuildBaselineInfo(oBaseline, oBaselineInfo)
                oCorridorInfo.mBaselines.Add(oBaseline.Alignment.Name, oBaselineInfo)
            End If
        Next oBaseline

    End Sub
    Private Sub BuildBaselineInfo(ByRef oBaseline As Autodesk.AECC.Interop.Roadway.IAeccBaseline, ByRef oBaselineInfo As CBaseLine)
        oBaselineInfo.mObject = oBaseline
        oBaselineInfo.mSampleLineGroup.Clear()

        ' Groups are collected only when the alignment has at least one sample line group and the
        ' baseline has at least one region; otherwise the baseline keeps an empty group map, which
        ' adds zero to the group count in CanOpen.
        If oBaseline.Alignment.SampleLineGroups.Count > 0 And _
            oBaseline.BaselineRegions.Count > 0 Then
            For Each oSlg As Autodesk.AECC.Interop.Land.AeccSampleLineGroup In oBaseline.Alignment.SampleLineGroups
                Dim oSlgInfo As New CSampleLineGroup()
                BuildSlgInfo(oSlg, oSlgInfo)
                oBaselineInfo.mSampleLineGroup.Add(oSlg.Name, oSlgInfo)
            Next
        End If
    End Sub

    Private Sub BuildSlgInfo(ByRef oSlg As Autodesk.AECC.Interop.Land.AeccSampleLineGroup, _
                                ByRef oSlgInfo As CSampleLineGroup)
        oSlgInfo.mObject = oSlg
        oSlgInfo.mSampleLine.Clear()

        If oSlg.SampleLines.Count > 0 Then
            For Each oSl As Autodesk.AECC.Interop.Land.AeccSampleLine In oSlg.SampleLines
                ' Sample lines are keyed by station, so a later line at a station already present
                ' is dropped.
                If Not oSlgInfo.mSampleLine.ContainsKey(oSl.Station) Then
                    oSlgInfo.mSampleLine.Add(oSl.Station, oSl)
                End If
            Next
        End If
    End Sub


    Private Sub dlgPTrav_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        For Each sCorridorName As String In m_Corridors.Keys
            cbxCorridor.Items.Add(sCorridorName)
        Next
        ' Setting the index raises cbxCorridor_SelectedIndexChanged, which fills the alignment
        ' list and selects its first item; that in turn fills and selects the sample line groups.
        If m_Corridors.Count > 0 Then
            cbxCorridor.SelectedIndex = 0
        End If

    End Sub

    Private Sub cbxCorridor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCorridor.SelectedIndexChanged

        ' Lookup is by the displayed text, which is a key of m_Corridors because the list was
        ' filled from those keys.
        Dim oCI As CCorridor = m_Corridors.Item(cbxCorridor.Text)

        cbxAlignment.Items.Clear()
        For Each sBAname As String In oCI.mBaselines.Keys
            cbxAlignment.Items.Add(sBAname)
        Next
        If oCI.mBaselines.Count > 0 Then
            cbxAlignment.SelectedIndex = 0
        End If

    End Sub

    Private Sub butParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butParam.Click
        Dim oDlg As New Report.dlgPTravParam
        If oDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        Else

        End If
    End Sub

    Private Sub cbxAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxAlignment.SelectedIndexChanged
        ' Both upper selections are resolved by their text; selecting index 0 below raises the
        ' sample group change event.
        Dim oBId As CBaseLine = m_Corridors.Item(cbxCorridor.Text).mBaselines.Item(cbxAlignment.Text)

        cbxSampleGroup.Items.Clear()
        For Each sSLGName As String In oBId.mSampleLineGroup.Keys
            cbxSampleGroup.Items.Add(sSLGName)
        Next
        If oBId.mSampleLineGroup.Count > 0 Then
            cbxSampleGroup.SelectedIndex = 0
        End If
    End Sub


    Private Sub cbxSampleGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSampleGroup.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Sums the straight distances between consecutive vertices, which gives the polyline length of
    ''' the sample line; with zero or one vertex it returns 0. Example: vertices (0,0,0), (3,4,0)
    ''' and (3,4,12) give 5 + 12 = 17.
    ''' </summary>
    Private Function getLength(ByVal oSl As Autodesk.AECC.Interop.Land.AeccSampleLine) As Double
        getLength = 0.0
        Dim oPt0 As Autodesk.AutoCAD.Geometry.Point3d = Autodesk.AutoCAD.Geometry.Point3d.Origin
        Dim bFirst As Boolean = True
        For Each slv As Autodesk.AECC.Interop.Land.AeccSampleLineVertex In oSl.Vertices
            If bFirst Then
                bFirst = False
                oPt0 = New Autodesk.AutoCAD.Geometry.Point3d(CType(slv.Location, Double()))
            Else
                Dim oPt1 As New Autodesk.AutoCAD.Geometry.Point3d(CType(slv.Location, Double()))
                getLength += oPt0.DistanceTo(oPt1)
                oPt0 = oPt1
            End If
        Next
    End Function

    Private Sub butAnalyse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAnalyse.Click
        ' Sheet layouts tested against each sample line; each _sName becomes both the header text
        ' and the lookup name of that layout's grid column.
        Dim oLayouts As New List(Of cLayout) From {
            New cLayout With {._sName = "A4 100e", ._iHeight = 178, ._iWidth = 268, ._iScale = 100, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A4 200e", ._iHeight = 178, ._iWidth = 268, ._iScale = 200, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A4 250e", ._iHeight = 178, ._iWidth = 268, ._iScale = 250, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A4 500e", ._iHeight = 178, ._iWidth = 268, ._iScale = 500, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A3 100e", ._iHeight = 256, ._iWidth = 388, ._iScale = 100, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A3 200e", ._iHeight = 256, ._iWidth = 388, ._iScale = 200, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A3 250e", ._iHeight = 256, ._iWidth = 388, ._iScale = 250, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65},
            New cLayout With {._sName = "A3 500e", ._iHeight = 256, ._iWidth = 388, ._iScale = 500, ._iLM = 87, ._iRM = 15, ._iTM = 20, ._iBM = 65}
        }

        'keeping only the first three fixed columns
        While dgvSampleLine.Columns.GetColumnCount(DataGridViewElementStates.None) > 3
            ' Removing from the end drops the layout columns of a previous analysis, so they are
            ' recreated below with fresh header colours.
            dgvSampleLine.Columns.RemoveAt(dgvSampleLine.Columns.GetColumnCount(DataGridViewElementStates.None) - 1)
        End While

        Dim iCol As Integer
        Dim i As Integer = dgvSampleLine.Columns.GetColumnCount(DataGridViewElementStates.None)
        For Each oLayout As cLayout In oLayouts
            iCol = dgvSampleLine.Columns.Add(oLayout._sName, oLayout._sName)
            dgvSampleLine.Columns(iCol).Width = 60
        Next

        dgvSampleLine.Rows.Clear()

        ' All three lists must have a selection. Otherwise the grid is left empty.
        If cbxCorridor.SelectedIndex < 0 OrElse cbxAlignment.SelectedIndex < 0 OrElse cbxSampleGroup.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim oSG As CSampleLineGroup = m_Corridors.Item(cbxCorridor.Text).mBaselines.Item(cbxAlignment.Text).mSampleLineGroup(cbxSampleGroup.Text)
        Dim iRow As Integer
        ' Rows follow the iteration order of the group's station-keyed map, one row per sample
        ' line.
        For Each oSL As Autodesk.AECC.Interop.Land.AeccSampleLine In oSG.mSampleLine.Values
            iRow = dgvSampleLine.Rows.Add()
            dgvSampleLine.Rows(iRow).Cells(m_iDgvColTabulName).Value = oSL.Name
            dgvSampleLine.Rows(iRow).Cells(m_iDgvColTabulPK).Value = String.Format("{0:0.00}", oSL.Station)

            Dim dCurrentWidth As Double = getLength(oSL)
            dgvSampleLine.Rows(iRow).Cells(m_iDgvColTabulWidth).Value = String.Format("{0:0.00}", dCurrentWidth)

            Dim iMaxiWidth As Integer
            For Each oLayout As cLayout In oLayouts
                ' The column is found by the layout name, which is the column name given when it
                ' was added above.
                iCol = dgvSampleLine.Columns.IndexOf(dgvSampleLine.Columns(oLayout._sName))
                ' Maximum width = (width - LM - RM) * scale / 1000, rounded by CInt. For A4 100e,
                ' (268 - 87 - 15) * 100 / 1000 = 16.6 gives 17. For A3 500e, 286 * 500 / 1000 =
                ' 143. CInt rounds halves to even, so A4 250e's 41.5 gives 42.
                iMaxiWidth = CInt((oLayout._iWidth - oLayout._iLM - oLayout._iRM) * oLayout._iScale / 1000)
                ' The test is strict, so a sample line exactly at the limit is marked OK.
                If dCurrentWidth > iMaxiWidth Then
                    dgvSampleLine.Rows(iRow).Cells(iCol).Value = "NON"
                    dgvSampleLine.Rows(iRow).Cells(iCol).Style.BackColor = Color.Red
                    dgvSampleLine.Rows(iRow).Cells(iCol).ToolTipText = String.Format("Largeur Maxi = {0:0.00}, largeur courante = {1:0.00}, trop large de : {2:0.00}", iMaxiWidth, dCurrentWidth, dCurrentWidth - iMaxiWidth)
                    ' Once any row fails a layout, its header stays red for the rest of this
                    ' analysis; later OK cells do not reset it.
                    dgvSampleLine.Columns(iCol).HeaderCell.Style.BackColor = Color.Red

                Else
                    dgvSampleLine.Rows(iRow).Cells(iCol).Value = "OK"
                    dgvSampleLine.Rows(iRow).Cells(iCol).Style.BackColor = Color.Green
                End If

            Next
        Next

    End Sub
End Class
