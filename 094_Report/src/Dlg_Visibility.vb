' Runs a sight-distance check along one corridor baseline of the active drawing and turns the
' results into a report file. Before the dialog is shown, it collects the corridors, their
' baselines keyed by alignment name, each baseline's sample lines keyed by station, and the
' drawing's surfaces, and it shows the dialog only when some sample line exists. When the report
' is requested, the inputs are validated. For each sample line, Calcul_Visibility then derives an
' operating speed and a required distance, and tests sight rays against the chosen surface in both
' directions, storing everything in m_oReport. Write_Report renders that data as an HTML table,
' which is converted to the chosen file type; the parameters can also be saved to and reloaded
' from an INI-style file.
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.Civil.DatabaseServices

Public Class Dlg_Visibility
	Const EXTRACT_STEPS = 30

	''' <summary>
	''' Corridor name to its collected baselines and sample lines, filled by CanOpen and read by
	''' every combo box handler and by the calculation.
	''' </summary>
	Dim m_Corridors As New SortedDictionary(Of String, CProjet3D)
	''' <summary>
	''' Surface name to surface object; a surface's presence here is how Valide_Input decides
	''' whether a valid surface is selected.
	''' </summary>
	Dim m_Surfaces As New SortedDictionary(Of String, AeccSurface)
	Dim m_oQuadatorApp As Autodesk.AutoCAD.Interop.IQuadatorApplication
	Dim m_oQuadatorDoc As Autodesk.AutoCAD.Interop.IQuadatorDocument
    Dim m_oAeccDb As Autodesk.AECC.Interop.Land.IAeccDatabase
	''' <summary>
	''' Road-edge feature lines picked by the user; they are used only when chkBordSel is checked,
	''' and both must be set before validation passes.
	''' </summary>
	Dim m_oBordChaussG As Autodesk.AECC.Interop.Land.AeccLandFeatureLine
	Dim m_oBordChaussD As Autodesk.AECC.Interop.Land.AeccLandFeatureLine

	''' <summary>
	''' Per-station results shared between Calcul_Visibility, which fills it, and Write_Report,
	''' which reads it; it is created in InitReportSettings during Load.
	''' </summary>
	Dim m_oReport As CReportVisibility

	'the helper classes
	Dim ctlProgressBar As CtrlProgressBar
	Dim ctlSaveReport As CtrlSaveReportFile

	Public Shared Sub Visibility_RunReport()
		' With On Error Resume Next, a failure while constructing the dialog leaves Err.Number
		' non-zero, and nothing is shown.
		On Error Resume Next

		Dim dlg = New Dlg_Visibility
		If Err.Number = 0 Then
			If dlg.CanOpen() Then
				dlg.ShowDialog()
			Else
				dlg.Close()
			End If
			dlg.Dispose()
			dlg = Nothing
		End If
	End Sub

	''' <summary>
	''' Returns True only when at least one corridor was collected and it has at least one baseline
	''' and at least one sample line; every other outcome shows a message and returns False. Inside,
	''' bCanOpen holds True for the "no corridors" case, including when any exception is thrown
	''' during collection.
	''' </summary>
	Private Function CanOpen() As Boolean
		Dim bCanOpen As Boolean = False
		Dim nSampleLineNumbers As Integer = 0
		Dim nBaselineNumbers As Integer = 0

		Try
			Dim CorridorsCollection As AeccCorridors

			' Attaches to the already running application instance through COM, using this ProgID;
			' the application and document are kept for drawing entities and creating colour
			' objects later.
			m_oQuadatorApp = GetObject(, "Autocad.Application.24.3")

			m_oQuadatorDoc = m_oQuadatorApp.ActiveDocument
			m_oAeccDb = ReportApplication.AeccXDatabase

			If ReportApplication.AeccXRoadwayDocument.Corridors.Count < 1 Then
				bCanOpen = True
			Else
				m_Corridors.Clear()
				CorridorsCollection = ReportApplication.AeccXRoadwayDocument.Corridors
				For Each oCorridor As AeccCorridor In CorridorsCollection
					' Corridors with a name already collected are skipped, so the first corridor
					' with a given name wins.
					If Not m_Corridors.ContainsKey(oCorridor.Name) Then
						Dim oCorridorInfo As CProjet3D = New CProjet3D
						BuildCorridorInfo(oCorridor, oCorridorInfo)
						' Counts are accumulated across all corridors, so the baseline and
						' sample-line checks below pass if any corridor has some, not necessarily
						' the first one shown.
						nBaselineNumbers += oCorridorInfo.mBaselines.Values.Count
						For Each oBaselineInfo As CAlignment In oCorridorInfo.mBaselines.Values
							nSampleLineNumbers += oBaselineInfo.mSampleLine.Values.Count
						Next

						m_Corridors.Add(oCorridor.Name, oCorridorInfo)
					End If
				Next
				If m_Corridors.Count > 0 Then
					bCanOpen = False
				Else
					bCanOpen = True
				End If

				' Surfaces are gathered only when corridors exist; with a duplicate name, only the
				' first surface is kept.
				For Each oSurface As AeccSurface In m_oAeccDb.Surfaces
					If Not m_Surfaces.ContainsKey(oSurface.Name) Then
						m_Surfaces.Add(oSurface.Name, oSurface)
					End If
				Next
			End If
		Catch ex As System.Exception
			bCanOpen = True
		End Try

		Dim bHasErrors = False
		If bCanOpen Then
			Dim strErrorTitle = String.Format(My.Resources.LocalizedStrings.Msg_No_Corridors_In_Drawing, ReportApplication.AeccXDocument.Name)
			ReportUtilities.QUADATORMsgBox(strErrorTitle, , vbOKOnly)
		Else
			' Checked in order: with no baselines at all, the alignment message is shown even if
			' sample lines could not exist anyway.
			If nBaselineNumbers < 1 Then
				ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.CorridorSlopeStake_Msg_NoAlignment, , vbOKOnly)
			ElseIf nSampleLineNumbers < 1 Then
				ReportUtilities.QUADATORMsgBox(My.Resources.LocalizedStrings.CorridorSlopeStake_Msg_NoSampleLine, , vbOKOnly)
			Else
				bHasErrors = True
			End If
		End If
		Return bHasErrors
	End Function

	''' <summary>
	''' Fills oCorridorInfo with one CAlignment per baseline, keyed by alignment name; a second
	''' baseline on an alignment with the same name is ignored.
	''' </summary>
	Private Sub BuildCorridorInfo(ByRef oCorridor As IAeccCorridor, ByRef oCorridorInfo As CProjet3D)
		oCorridorInfo.mObject = oCorridor
		oCorridorInfo.mBaselines.Clear()

		For Each oBaseline As AeccBaseline In oCorridor.Baselines
			If Not oCorridorInfo.mBaselines.ContainsKey(oBaseline.Alignment.Name) Then
				Dim oBaselineInfo As New CAlignment
				BuildBaselineInfo(oBaseline, oBaselineInfo)
				oCorridorInfo.mBaselines.Add(oBaseline.Alignment.Name, oBaselineInfo)
			End If
		Next
	End Sub

	Private Sub BuildBaselineInfo(ByRef oBaseline As IAeccBaseline, ByRef oBaselineInfo As CAlignment)
		oBaselineInfo.mObject = oBaseline
		oBaselineInfo.mSampleLine.Clear()

		' Sample lines are collected only when the alignment has sample line groups and the
		' baseline has at least one region; otherwise the dictionary stays empty, which later
		' triggers the "no sample line" messages.
		If (oBaseline.Alignment.SampleLineGroups.Count > 0 And oBaseline.BaselineRegions.Count > 0) Then
			For Each oGroup As AeccSampleLineGroup In oBaseline.Alignment.SampleLineGroups
				For Each oSampleLine As AeccSampleLine In oGroup.SampleLines
					' Keyed by station, so when two groups have a sample line at the same station,
					' only the first one encountered is kept.
					If oBaselineInfo.mSampleLine.ContainsKey(oSampleLine.Station) Then
						Continue For
					Else
						oBaselineInfo.mSampleLine.Add(oSampleLine.Station, oSampleLine)
					End If
				Next
			Next
		End If
	End Sub

	Private Sub Dlg_Visibility_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		Dim corridorName As String
		For Each corridorName In m_Corridors.Keys
			cbxCorridor.Items.Add(corridorName)
		Next

		If m_Corridors.Count > 0 Then
            ' Setting SelectedIndex raises cbxCorridor_SelectedIndexChanged, which fills the
            ' alignment list and selects its first entry, which in turn runs the sample-line check
            ' in cbxAlignment_SelectedIndexChanged.
            cbxCorridor.SelectedIndex = 0
        End If

		Dim SurfaceName As String
		For Each SurfaceName In m_Surfaces.Keys
			cbxSurface.Items.Add(SurfaceName)
        Next

        If m_Surfaces.Count > 0 Then
            cbxSurface.SelectedIndex = 0
        End If

		'Set the default value of parameter
		chkBiDir.Checked = True
		chkAutres.Checked = False
		chkPtCode.Checked = True
		chkBordSel.Checked = False
		' Checking this radio button runs radRouteIsolee_CheckedChanged, which sets the target
		' height and makes its box read-only.
		radRouteIsolee.Checked = True
		tbxBordD.Text = "Non sélectionné"
        tbxBordG.Text = "Non sélectionné"

        butSelBordD.Enabled = False
        butSelBordG.Enabled = False

        tbxDecalObs.Text = "2.0"
        tbxHautObs.Text = "1.10"
        tbxDecalVise.Text = "0.75"
        tbxHautVise.Text = "0.70"
        tbxPasCalcul.Text = "5.0"


		cbxTypeRoute.Items.Add("2 voies < 6m")
		cbxTypeRoute.Items.Add("2 voies (6m-7m) / 3 voies")
		cbxTypeRoute.Items.Add("2x2 voies")
		' Selecting index 0 raises cbxTypeRoute_SelectedIndexChanged, which puts 92 into tbxV85E.
		cbxTypeRoute.SelectedIndex = 0

		chkDrawMini.Checked = False
		chkDrawReal.Checked = False

		'Init the report settings
		InitReportSettings()
	End Sub

	''' <summary>
	''' Must run before a report is made: butRapport_Click uses the progress bar, and
	''' Calcul_Visibility writes into m_oReport, both created here.
	''' </summary>
	Private Sub InitReportSettings()
		ctlProgressBar = New CtrlProgressBar
		ctlProgressBar.Initialize(pbrRapport, GroupBox_Create)
		ctlSaveReport = New CtrlSaveReportFile(Me.tbxReportName, Me.butReportName)

		m_oReport = New CReportVisibility
	End Sub

	Private Sub cbxCorridor_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxCorridor.SelectedIndexChanged
		' Looks up by the displayed text, which is always a key because the list was filled from
		' m_Corridors.Keys.
		Dim oCorridorInfo As CProjet3D = m_Corridors(cbxCorridor.Text)
		cbxAlignment.Items.Clear()

		For Each strAlignment As String In oCorridorInfo.mBaselines.Keys
			cbxAlignment.Items.Add(strAlignment)
		Next
		If oCorridorInfo.mBaselines.Count > 0 Then
			cbxAlignment.SelectedIndex = 0
        End If
	End Sub

	Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Returns False after showing a message when no known surface is selected, when manual edge
	''' selection is on but either edge line is missing, or when the selected alignment has no
	''' sample lines.
	''' </summary>
	Private Function Valide_Input() As Boolean
		Dim bResult As Boolean = True

		If Not m_Surfaces.ContainsKey(cbxSurface.Text) Then
			MsgBox("Aucune surface n'a été sélectionnée, traitement abandonné", vbOKOnly, "Erreur")
			bResult = False
			Return bResult
		End If

		If chkBordSel.Checked Then
			' Or evaluates both sides; a single missing edge line is enough to stop.
			If IsNothing(m_oBordChaussD) Or IsNothing(m_oBordChaussG) Then
				MsgBox("Les lignes caractéristiques bord de chaussée n'ont pas été sélectionnées, traitement abandonné", vbOKOnly, "Erreur")
				bResult = False
				Return bResult
			End If
		End If

        If m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text).mSampleLine.Count = 0 Then
            MsgBox("L'axe en plan : " & cbxAlignment.Text & " ne possède pas de tabulation => calcul de visibilité impossible", vbOKOnly, "ERREUR")
            bResult = False
		Else

		End If
		Return bResult
	End Function

    ''' <summary>
    ''' For each sample line, this computes the operating speed and the minimum visibility distance,
    ''' then walks target points along the alignment in each direction until the sight ray is
    ''' blocked and the minimum distance is passed. It records the real visibility, the station
    ''' where sight is lost, how long it stays lost, and whether the alignment end was reached. It
    ''' advances the progress bar once per sample line.
    ''' </summary>
    Private Function Calcul_Visibility() As Boolean
		Dim bResult As Boolean = True

        Dim oQuadatorColor As Autodesk.AutoCAD.Interop.Common.QuadatorAcCmColor
        Dim oLine As Autodesk.AutoCAD.Interop.Common.QuadatorLine
        Dim oCircle As Autodesk.AutoCAD.Interop.Common.QuadatorCircle
        Dim ObsCoordPoint(2) As Double
        Dim ActPoint(2) As Double
        Dim LastPoint(2) As Double
        Dim lastx As Double
        Dim lasty As Double
        Dim lastz As Double
        Dim obsstation As Double

		oQuadatorColor = m_oQuadatorApp.GetInterfaceObject("AutoCAD.AcCmColor.24")

		Dim surface As AeccSurface = m_Surfaces.Item(cbxSurface.Text)
		Dim Baseline As CAlignment = m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text)
        Dim Alignment As AeccAlignment = Baseline.mObject.Alignment

        ' Sample lines are visited in the order of the baseline's dictionary; results are stored
        ' in m_oReport under the same station key, so rerunning overwrites earlier entries.
        For Each SampleLine As KeyValuePair(Of Double, AeccSampleLine) In Baseline.mSampleLine
			Me.ctlProgressBar.PerformStep()

            Dim nSampleLine As AeccSampleLine = SampleLine.Value
			Dim ReportTabulation As CReportTabulation
			If m_oReport.mTabulation.ContainsKey(SampleLine.Key) Then
				ReportTabulation = m_oReport.mTabulation(SampleLine.Key)
			Else
				ReportTabulation = New CReportTabulation
			End If
            ReportTabulation.m_sName = nSampleLine.Name
            ReportTabulation.m_dStation = nSampleLine.Station

            Dim DeltaR As Double

            DeltaR = 0.0
            Dim OffsetObs(1) As Double
            ' A value of -100000 marks "road edge not found"; index 0 holds the observer offset on
            ' the negative-offset side, and index 1 the positive side.
            OffsetObs(0) = -100000
            OffsetObs(1) = -100000
            Dim ObsPoint(2) As Double
            ObsPoint(0) = 0.0
            ObsPoint(1) = 0.0
            ObsPoint(2) = 0.0
            Alignment.PointLocation(nSampleLine.Station, 0.0, ObsPoint(0), ObsPoint(1))

            Dim V85 As Double
            Dim V85Station As Double
            Dim V85E As Double = 1000.0

            ' A user speed below 20 is replaced by 1000, which removes it from the Math.Min at the
            ' speed step.
            If IsNumeric(tbxV85E.Text) Then
                V85E = tbxV85E.Text
                If V85E < 20 Then V85E = 1000.0
            End If

            ' For the bidirectional road type, the base speed comes from the lane table (92, 102
            ' or 120), matching the values cbxTypeRoute_SelectedIndexChanged puts in tbxV85E;
            ' otherwise the typed speed is the base.
            If chkBiDir.Checked Then
                If (cbxTypeRoute.SelectedIndex = 0) Then
                    V85Station = 92.0
                ElseIf (cbxTypeRoute.SelectedIndex = 1) Then
                    V85Station = 102.0
                Else
                    V85Station = 120.0
                End If
            Else
                V85Station = V85E
            End If

            Dim Rmin As Double
            Dim Vmin As Double
            Try
                ' The value obtained from the alignment at this station is used as the radius; if
                ' the call throws, both the radius and the curve speed fall back to 1000.
                Rmin = Alignment(nSampleLine.Station)
                If Rmin < 100000.0 Then
                    ' Curve speed limit: with a base speed of 92 and R = 200, 200^1.5 ≈ 2828.4,
                    ' and 346/2828.4 ≈ 0.122, giving about 92/1.122 ≈ 82.0. Radii of 100000 or
                    ' more give 1000, meaning no limit.
                    Vmin = V85Station / (1.0 + 346.0 / System.Math.Pow(Rmin, 1.5))
                Else
                    Vmin = 1000.0
                End If
            Catch ex As Exception
                Vmin = 1000.0
                Rmin = 1000.0
            End Try

            Dim Grade As Double
            Dim V85Profile As Double
            Try
                ' The station is clamped to the profile end so that a sample line past the profile
                ' still gets a grade. On a 4% grade with a base speed of 92, the speed is 92 −
                ' 0.31·16 ≈ 87.0.
                Baseline.mObject.Profile.InstantGrade(Math.Min(Baseline.mObject.Profile.EndingStation, nSampleLine.Station), Grade)
                V85Profile = V85Station - 0.31 * (Grade * 100.0) ^ 2
            Catch ex As Exception
                V85Profile = 1000.0
            End Try

            ' The operating speed is the lowest of the grade, curve and user speeds. A result of
            ' 1000 or more means none of them applied, so -1 is stored and a message is shown.
            V85 = Math.Min(V85Profile, Math.Min(Vmin, V85E))
            If V85 >= 1000.0 Then
                MsgBox("La vitesse n'est pas calculable pour la tabulation : " & nSampleLine.Name, MsgBoxStyle.OkOnly, "ERREUR")
                V85 = -1
            End If

            ReportTabulation.m_dSpeed1 = V85
            ReportTabulation.m_dSpeed2 = V85


            Dim Distance As Double
            Dim DeltaRPoint As Double
            Dim Coeff As Double

            ' The radius adjustment is 0.2 up to R = 400, 0 from R = 600, and linear in between;
            ' for example, R = 500 gives 0.6 − 0.4·1.25 = 0.1.
            If Rmin <= 400.0 Then
                DeltaRPoint = 0.2
            ElseIf Rmin >= 600.0 Then
                DeltaRPoint = 0.0
            Else
                DeltaRPoint = 0.6 - 0.4 * (Rmin / 400.0)
            End If

            If V85 <= 50.0 Then
                Coeff = 0.46
            ElseIf V85 <= 70.0 Then
                Coeff = 0.44
            Else
                Coeff = 0.41
            End If

            ' Required distance: with V85 = 80, an adjustment of 0.1, a coefficient of 0.41 and a
            ' grade of 0.04, this gives 40 + 1.1·0.394·6400/45 ≈ 40 + 61.6 = 101.6. The radio
            ' buttons then scale it by 1.1 or 0.9.
            Distance = V85 * 0.5 + (1 + DeltaRPoint) * 0.394 * V85 ^ 2 / ((Coeff + Grade) * 100.0)
            If radNpvA.Checked Then
                Distance = Distance * 1.1
            ElseIf radNpvC.Checked Then
                Distance = Distance * 0.9
            End If

            ReportTabulation.m_dMinVis1 = Distance
            ReportTabulation.m_dMinVis2 = Distance

            If chkBordSel.Checked = True Then 'we use the feature line bord de chaussé
                Dim FeatureLineCoord As Object
                ' GetPoints returns a flat x,y,z list; only x and y are copied into a 2D array for
                ' a lightweight polyline. For 3 points, UBound is 8, 8/3·2 ≈ 5.33 rounds to 5, and
                ' the 6-element array holds the three x,y pairs.
                FeatureLineCoord = CType(m_oBordChaussG, IAeccLandFeatureLine).GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
                Dim Points As Double()
                ReDim Points(CInt((UBound(FeatureLineCoord) / 3) * 2))
                Dim I As Integer = 0

                For N As Integer = 0 To UBound(FeatureLineCoord) Step 3
                    Points(I) = FeatureLineCoord(N)
                    I = I + 1
                    Points(I) = FeatureLineCoord(N + 1)
                    I = I + 1
                Next N
                FeatureLineCoord = Points

                Dim oPolyline As Autodesk.AutoCAD.Interop.Common.QuadatorLWPolyline
                ' The temporary polyline exists only to intersect with the sample line and is
                ' deleted right after, so it does not stay in the drawing.
                oPolyline = m_oQuadatorDoc.ModelSpace.AddLightWeightPolyline(FeatureLineCoord)

                Dim oIntersectPoints As Object
                oIntersectPoints = nSampleLine.IntersectWith(oPolyline, Autodesk.AutoCAD.Interop.Common.AcExtendOption.acExtendNone)
                oPolyline.Delete()
                If Not IsNothing(oIntersectPoints) Then
                    ' The intersection is converted to an offset from the alignment. A negative
                    ' offset is moved inward by the driver offset (for example, −3.5 + 2.0 = −1.5)
                    ' and goes to slot 0; a positive offset is moved inward and goes to slot 1.
                    Alignment.StationOffset(oIntersectPoints(0), oIntersectPoints(1), obsstation, DeltaR)
                    If DeltaR < 0.0 Then
                        OffsetObs(0) = DeltaR + tbxDecalObs.Text
                    Else
                        OffsetObs(1) = DeltaR - tbxDecalObs.Text
                    End If
                End If


                FeatureLineCoord = CType(m_oBordChaussD, IAeccLandFeatureLine).GetPoints(AeccLandFeatureLinePointType.aeccLandFeatureLinePointPI)
                ReDim Points(CInt((UBound(FeatureLineCoord) / 3) * 2))
                I = 0

                For N As Integer = 0 To UBound(FeatureLineCoord) Step 3
                    Points(I) = FeatureLineCoord(N)
                    I = I + 1
                    Points(I) = FeatureLineCoord(N + 1)
                    I = I + 1
                Next N
                FeatureLineCoord = Points

                oPolyline = m_oQuadatorDoc.ModelSpace.AddLightWeightPolyline(FeatureLineCoord)


                oIntersectPoints = nSampleLine.IntersectWith(oPolyline, Autodesk.AutoCAD.Interop.Common.AcExtendOption.acExtendNone)
                oPolyline.Delete()
                If Not IsNothing(oIntersectPoints) Then
                    Alignment.StationOffset(oIntersectPoints(0), oIntersectPoints(1), obsstation, DeltaR)
                    If DeltaR < 0.0 Then
                        OffsetObs(0) = DeltaR + tbxDecalObs.Text
                    Else
                        OffsetObs(1) = DeltaR - tbxDecalObs.Text
                    End If
                End If
            End If


            ' Point-code detection runs after manual selection, so when both are enabled, offsets
            ' found here overwrite those found from the picked lines. Any exception is ignored and
            ' leaves the offsets as they were.
            If chkPtCode.Checked Then
                Try
                    Dim ptCodes As AeccCalculatedPoints = Baseline.mObject(nSampleLine.Station).GetPointsByCode("Bord de chaussée")
                    For Each ptCode As AeccCalculatedPoint In ptCodes
                        Dim stationOffsetElevation As Object = ptCode.GetStationOffsetElevationToBaseline
                        If Not IsNothing(stationOffsetElevation) Then
                            DeltaR = stationOffsetElevation(1)
                            If DeltaR < 0.0 Then
                                OffsetObs(0) = DeltaR + tbxDecalObs.Text
                            Else
                                OffsetObs(1) = DeltaR - tbxDecalObs.Text
                            End If
                        End If
                    Next
                Catch ex As System.Exception

                End Try
            End If

            ' Direction 0 uses the slot-0 observer and steps forward in station; direction 1 uses
            ' the slot-1 observer and steps backward. V85 is reused here to hold that direction's
            ' minimum visibility distance.
            For Direction = 0 To 1
                DeltaR = 0
                If Direction = 0 Then
                    V85 = ReportTabulation.m_dMinVis1
                Else
                    V85 = ReportTabulation.m_dMinVis2
                End If
                ' When no edge was found, the observer is placed on the axis, and DeltaR = −1
                ' marks the real visibility as not computable, which the report shows as N/A.
                If OffsetObs(Direction) <= -100000 Then
                    MsgBox("Tabulation : " & nSampleLine.Name & ", le bord de la chaussée n'a pas été trouvé => le point d'observation n'est pas calculable", MsgBoxStyle.OkOnly, "ERREUR")
                    OffsetObs(Direction) = 0.0
                    DeltaR = -1.0
                End If

                Dim corx As Double 'coordonnées x,y,z du point d'observation
                Dim cory As Double
                Dim corz As Double

                Alignment.PointLocation(nSampleLine.Station, OffsetObs(Direction), corx, cory)
                corz = surface.FindElevationAtXY(corx, cory) + tbxHautObs.Text

                ' A very low elevation is treated as "no surface here" under the observer, which
                ' also marks this direction as not computable.
                If corz <= -1000.0 Then
                    MsgBox("Tabulation : " & nSampleLine.Name & ", pas de surface au-dessus du point d'observation => la visibilité n'est pas calculable", MsgBoxStyle.OkOnly, "ERREUR")
                    DeltaR = -1.0
                End If

                ObsCoordPoint(0) = corx
                ObsCoordPoint(1) = cory
                ObsCoordPoint(2) = corz
                Dim ObsCoord As Object = ObsCoordPoint
                Dim Imprim1 As Boolean = True
                Dim Imprim2 As Boolean = True
                Dim Imprim As Boolean = True

                If Direction = 0 Then
                    obsstation = nSampleLine.Station + tbxPasCalcul.Text
                Else
                    obsstation = nSampleLine.Station - tbxPasCalcul.Text
                End If
                ' When the first target station is already off the alignment, the loop is skipped
                ' and the direction is flagged as reaching the project end.
                If obsstation < Alignment.StartingStation Or obsstation > Alignment.EndingStation Then
                    Imprim1 = False
                    Imprim2 = False
                    Imprim = True
                    If Direction = 0 Then ReportTabulation.m_bEndProject1 = True Else ReportTabulation.m_bEndProject2 = True
                End If
                Dim actx As Double
                Dim acty As Double
                Dim actz As Double

                ' Imprim1 stays True until the ray is first blocked, and Imprim2 stays True until
                ' the target is farther than the minimum distance. Imprim is False while sight is
                ' currently lost, so the loop also continues until visibility returns or the
                ' alignment ends.
                While Imprim1 Or Imprim2 Or Imprim = False
                    Alignment.PointLocation(obsstation, 0.0, actx, acty)
                    actz = surface.FindElevationAtXY(actx, acty) + tbxHautVise.Text

                    LastPoint(0) = lastx
                    LastPoint(1) = lasty
                    LastPoint(2) = lastz
                    Dim ActCoord As Object = LastPoint

                    Dim DistanceObs As Double = (((corx - actx) ^ 2 + (cory - acty) ^ 2 + (corz - actz) ^ 2) ^ 0.5)

                    ActPoint(0) = actx - corx
                    ActPoint(1) = acty - cory
                    ActPoint(2) = actz - corz

                    Dim ObsVector As Object = ActPoint

                    Dim newobspoint As Object = Nothing
                    Try
                        ' Casts a ray from the observer toward the target; if the surface hit is
                        ' closer than the target, the sight line is cut. With no hit, or on an
                        ' exception, the distance is set very large, which counts as clear.
                        newobspoint = surface.IntersectPointWithSurface(ObsCoord, ObsVector)
                    Catch ex As Exception
                        newobspoint = Nothing
                    End Try


                    Dim distances1 As Double
                    If IsNothing(newobspoint) Then
                        distances1 = 10000000.0
                    Else
                        distances1 = (((corx - newobspoint(0)) ^ 2 + (cory - newobspoint(1)) ^ 2 + (corz - newobspoint(2)) ^ 2) ^ 0.5)
                    End If

                    If distances1 < DistanceObs Then 'si le rayon obs-act est coupé
                        Imprim1 = False
                        ' The first blockage after a clear stretch records the station where sight
                        ' is lost. When drawing is on, a red circle marks the observer if the real
                        ' distance is below the minimum, and a line is drawn to the previous, last
                        ' visible target.
                        If Imprim Then
                            If chkDrawReal.Checked = True Then
                                If DeltaR < V85 Then
                                    oQuadatorColor.SetRGB(255, 0, 0) 'Color red
                                    oCircle = m_oQuadatorDoc.ModelSpace.AddCircle(ObsCoord, 1.0)
                                    oCircle.TrueColor = oQuadatorColor
                                Else
                                    oQuadatorColor.SetRGB(0, 255, 0) 'Color green
                                End If
                                oLine = m_oQuadatorDoc.ModelSpace.AddLine(ObsCoord, ActCoord)
                                oLine.TrueColor = oQuadatorColor
                            End If
                            Imprim = False
                            If Direction = 0 Then ReportTabulation.m_dLoseVis1 = obsstation Else ReportTabulation.m_dLoseVis2 = obsstation
                        End If
                    Else 'si le rayon obs-act n'est pas coupé
                        If Imprim Then
                            lastx = actx
                            lasty = acty
                            lastz = actz
                            ' While sight is clear, the real visibility grows to the current
                            ' observer-target distance, unless DeltaR was set to −1 to mark an
                            ' unusable observer.
                            If DeltaR >= 0 Then
                                DeltaR = DistanceObs
                            End If
                        Else
                            If obsstation <= Alignment.EndingStation Then
                                ' When sight returns, the lost station is replaced by the length
                                ' of the hidden stretch, measured in the direction of travel.
                                If Direction = 0 Then ReportTabulation.m_dLoseVis1 = (obsstation - ReportTabulation.m_dLoseVis1) Else ReportTabulation.m_dLoseVis2 = (ReportTabulation.m_dLoseVis2 - obsstation)
                                Imprim = True
                            End If
                        End If
                    End If

                    lastx = actx
                    lasty = acty
                    lastz = actz

                    LastPoint(0) = lastx
                    LastPoint(1) = lasty
                    LastPoint(2) = lastz

                    'incrémentation de la station active
                    If Direction = 0 Then
                        ' The step text is converted to a number implicitly; stepping is additive
                        ' in direction 0 and subtractive in direction 1.
                        obsstation += tbxPasCalcul.Text
                    Else
                        obsstation -= tbxPasCalcul.Text
                    End If

                    If obsstation < Alignment.StartingStation Or obsstation > Alignment.EndingStation Then
                        Imprim1 = False
                        Imprim2 = False

                        ' Reaching the alignment end while sight is lost stores −1 (shown as "-"
                        ' in the report). Reaching it while sight is clear flags the project end
                        ' instead.
                        If Not Imprim Then
                            If Direction = 0 Then ReportTabulation.m_dLoseVis1 = -1.0 Else ReportTabulation.m_dLoseVis2 = -1.0
                            Imprim = True
                        Else
                            If Direction = 0 Then ReportTabulation.m_bEndProject1 = True Else ReportTabulation.m_bEndProject2 = True
                        End If
                    End If

                    If Imprim2 Then
                        ' The first target beyond the minimum distance optionally draws the mini
                        ' envelope line; here ActCoord already shares the refreshed LastPoint
                        ' array, so it points at the current target.
                        If DistanceObs > V85 Then
                            Imprim2 = False
                            If chkDrawMini.Checked Then
                                If Direction = 0 Then
                                    oQuadatorColor.SetRGB(0, 0, 255) 'Color blue
                                Else
                                    oQuadatorColor.SetRGB(0, 255, 255) 'Color cyan
                                End If

                                oLine = m_oQuadatorDoc.ModelSpace.AddLine(ObsCoord, ActCoord)
                                oLine.TrueColor = oQuadatorColor
                            End If
                        End If
                    End If

                End While
                ' Real visibility is the last clear observer-target distance, or −1 when the
                ' observer could not be placed.
                If Direction = 0 Then ReportTabulation.m_dRealVis1 = DeltaR Else ReportTabulation.m_dRealVis2 = DeltaR
            Next

            m_oReport.mTabulation(SampleLine.Key) = ReportTabulation
        Next
		Return bResult
	End Function

    Private Sub butRapport_Click(sender As System.Object, e As System.EventArgs) Handles butRapport.Click
		If Not Valide_Input() Then
			Exit Sub
		End If

		' The step count equals the sample lines of the selected alignment, matching the one
		' PerformStep per sample line in Calcul_Visibility.
		Me.ctlProgressBar.ProgressBegin(m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text).mSampleLine.Count)

		Calcul_Visibility()

		'Output the report
		Try
			' The report is first written as HTML to a temporary path, then converted to the type
			' and path chosen in the save control; on success, the result is opened and the dialog
			' closes.
			Dim tempFilePath = ReportConverter.GetRandomTempHtmlPath
			Write_Report(tempFilePath)
			ReportConverter.GenerateReportFileFromHTML(tempFilePath, Me.ctlSaveReport.SavePath, Me.ctlSaveReport.ReportFileType)
		Catch ex As Exception
			' On failure the dialog stays open, the error is shown and the progress bar is ended.
			' Debug.Assert has no effect in release builds.
			Debug.Assert(False, ex.Message)
			Me.ctlProgressBar.ProgressEnd()
			ReportUtilities.QUADATORMsgBox(ex.Message, , vbOKOnly)
			Exit Sub
		End Try

		Me.ctlProgressBar.ProgressEnd()
		ReportUtilities.OpenFileByDefaultBrowser(Me.ctlSaveReport.SavePath)

		Me.Close()
    End Sub

    ''' <summary>
    ''' Point-code mode needs no picked lines, so the pick buttons are disabled; manual mode below
    ''' enables them.
    ''' </summary>
    Private Sub chkPtCode_Click(sender As System.Object, e As System.EventArgs) Handles chkPtCode.Click
        butSelBordD.Enabled = False
        butSelBordG.Enabled = False
    End Sub

    Private Sub chkBordSel_Click(sender As System.Object, e As System.EventArgs) Handles chkBordSel.Click
        butSelBordD.Enabled = True
        butSelBordG.Enabled = True
    End Sub

    Private Sub butSelBordG_Click(sender As System.Object, e As System.EventArgs) Handles butSelBordG.Click
        m_oBordChaussG = PickFeatureLine()
		If Not m_oBordChaussG Is Nothing Then
            tbxBordG.Text = m_oBordChaussG.Name
        End If
    End Sub

    Private Sub butSelBordD_Click(sender As System.Object, e As System.EventArgs) Handles butSelBordD.Click
        m_oBordChaussD = PickFeatureLine()
		If Not m_oBordChaussD Is Nothing Then
            tbxBordD.Text = m_oBordChaussD.Name
        End If
    End Sub

    ''' <summary>
    ''' Prompts for one feature line, then finds the matching COM object by comparing each site
    ''' feature line's ObjectID with the picked entity's old ID pointer. It returns Nothing when the
    ''' prompt is cancelled, nothing matches, or an error is skipped by On Error Resume Next.
    ''' </summary>
    Private Function PickFeatureLine() As AeccLandFeatureLine
        PickFeatureLine = Nothing

        On Error Resume Next

        Dim ops As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("Selectionner une ligne caractéristique :")
        ops.SetRejectMessage(vbCrLf & "Vous devez sélectionner une ligne caractéristique")
        ops.AddAllowedClass(GetType(FeatureLine), False)

        Dim res As Autodesk.AutoCAD.EditorInput.PromptEntityResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(ops)
        If (res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            For Each site As AeccSite In ReportApplication.AeccXRoadwayDatabase.Sites
                For Each featureLine As AeccLandFeatureLine In site.FeatureLines
                    If (featureLine.ObjectID = res.ObjectId.OldIdPtr.ToInt32()) Then
                        PickFeatureLine = featureLine
                        ' Exit For leaves only the inner loop over feature lines; the outer loop
                        ' goes on to the remaining sites.
                        Exit For
                    End If
                Next
            Next
        End If
    End Function

    ''' <summary>
    ''' Writes the header block (corridor, alignment, surface, road type and offsets), then a
    ''' 14-column table with one row per stored station. Station values use the drawing's alignment
    ''' station precision and rounding, and every other number is rounded to 0 decimals.
    ''' </summary>
    Private Sub Write_Report(ByVal tempFile As String)

        Dim stationSetting = ReportApplication.AeccXDatabase.Settings.AlignmentSettings.AmbientSettings.StationSettings
		Dim nPrecision = stationSetting.Precision.Value
		Dim rndType = stationSetting.Rounding.Value

        Dim oReportWrite = New ReportWriter(tempFile)
		oReportWrite.HtmlBegin()
		oReportWrite.RenderHeader(My.Resources.LocalizedStrings.Visibility_Html_Title)
		oReportWrite.BodyBegin()
		oReportWrite.RenderH(My.Resources.LocalizedStrings.Visibility_Html_Title, 1, "center")
		'The User setting
		oReportWrite.RenderUserSetting()
		oReportWrite.RenderDateInfo()
		oReportWrite.RenderHr()

		Dim strLine As String = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Corridor_Name, cbxCorridor.Text)
		oReportWrite.RenderLine(strLine)
		strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Alignment_Name, cbxAlignment.Text)
		oReportWrite.RenderLine(strLine)
		strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Surface_Name, cbxSurface.Text)
        oReportWrite.RenderLine(strLine)
        oReportWrite.RenderLine("")
        If chkBiDir.Checked Then
			strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_RoadType, "Route bidirectionnelle ou artère interurbaine")
            oReportWrite.RenderLine(strLine)
            strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_RoadLaneType, cbxTypeRoute.Text)
            oReportWrite.RenderLine(strLine)
        Else
            strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_RoadType, "Route autre que bidirectionnelle ou artère interurbaine")
            oReportWrite.RenderLine(strLine)
        End If
        oReportWrite.RenderLine("")
        strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_DriverOffset, tbxDecalObs.Text)
        oReportWrite.RenderLine(strLine)
        strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_DriverElevationOffset, tbxHautObs.Text)
        oReportWrite.RenderLine(strLine)
        strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_CarOffsetFromAxis, tbxDecalVise.Text)
        oReportWrite.RenderLine(strLine)
        strLine = String.Format(My.Resources.LocalizedStrings.Visibility_Html_CarElevationOffset, tbxHautVise.Text)
        oReportWrite.RenderLine(strLine)
		oReportWrite.RenderLine("")
		oReportWrite.TableBegin("1", "100%")

		' Columns 0–1 hold the name and station, column 2 is a spacer, columns 3–7 hold direction
		' 1, column 8 is a spacer, and columns 9–13 hold direction 2.
		Dim arrDatas(13) As String
		arrDatas(0) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_SampleLine_Name)
		arrDatas(1) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_SampleLine_Station)
		arrDatas(2) = ""
        arrDatas(3) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Speed)
        arrDatas(4) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_TheoriticalVisibility)
        arrDatas(5) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_RealVisibility)
        arrDatas(6) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_TestVisibility)
        arrDatas(7) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_DistanceLostVisibility)
        arrDatas(8) = ""
        arrDatas(9) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_Speed)
        arrDatas(10) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_TheoriticalVisibility)
        arrDatas(11) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_RealVisibility)
        arrDatas(12) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_TestVisibility)
        arrDatas(13) = String.Format(My.Resources.LocalizedStrings.Visibility_Html_DistanceLostVisibility)

        WriteOneTableRow(arrDatas, oReportWrite, True)

        For Each sample As CReportTabulation In m_oReport.mTabulation.Values
			arrDatas(0) = sample.m_sName
			arrDatas(1) = ReportFormat.RoundVal(sample.m_dStation, nPrecision, rndType)
			arrDatas(2) = ""
			' Speeds of 500 or more are shown as N/A.
			If sample.m_dSpeed1 < 500 Then
				arrDatas(3) = ReportFormat.RoundVal(sample.m_dSpeed1, 0, rndType)
			Else
                arrDatas(3) = "N/A"
            End If
            arrDatas(4) = ReportFormat.RoundVal(sample.m_dMinVis1, 0, rndType)
            If sample.m_dRealVis1 < 0 Then
				arrDatas(5) = "N/A"
			Else
				arrDatas(5) = ReportFormat.RoundVal(sample.m_dRealVis1, 0, rndType)
			End If
            ' A direction that reached the alignment end is marked as an extremity; otherwise, it
            ' is OK only when the real visibility is strictly greater than the required one.
            If sample.m_bEndProject1 Then
                arrDatas(6) = "Extrémité"
            Else
                If sample.m_dRealVis1 > sample.m_dMinVis1 Then
                    arrDatas(6) = "OK"
                Else
                    arrDatas(6) = "ERREUR"
                End If
            End If

            If sample.m_dLoseVis1 < 0 Then
                arrDatas(7) = "-"
            Else
                arrDatas(7) = ReportFormat.RoundVal(sample.m_dLoseVis1, 0, rndType)
            End If

            arrDatas(8) = ""
            If sample.m_dSpeed2 < 500 Then
                arrDatas(9) = ReportFormat.RoundVal(sample.m_dSpeed2, 0, rndType)
            Else
                arrDatas(9) = "N/A"
            End If
            arrDatas(10) = ReportFormat.RoundVal(sample.m_dMinVis2, 0, rndType)
            If sample.m_dRealVis2 < 0 Then
                arrDatas(11) = "N/A"
            Else
                arrDatas(11) = ReportFormat.RoundVal(sample.m_dRealVis2, 0, rndType)
            End If
            If sample.m_bEndProject2 Then
                arrDatas(12) = "Extrémité"
            Else
                If sample.m_dRealVis2 > sample.m_dMinVis2 Then
                    arrDatas(12) = "OK"
                Else
                    arrDatas(12) = "ERREUR"
                End If
            End If

            If sample.m_dLoseVis2 < 0 Then
                arrDatas(13) = "-"
            Else
                arrDatas(13) = ReportFormat.RoundVal(sample.m_dLoseVis2, 0, rndType)
            End If

			WriteOneTableRow(arrDatas, oReportWrite, False)
		Next

		oReportWrite.TableEnd()
		oReportWrite.RenderBr()
		oReportWrite.BodyEnd()
		oReportWrite.HtmlEnd()

    End Sub


    ''' <summary>
    ''' Empty cells become a non-breaking space so the table keeps its borders; the first column and
    ''' all heading cells are centered, and the rest are right-aligned.
    ''' </summary>
    Private Sub WriteOneTableRow(ByVal arrData() As String,
								 ByVal oHtmlWriter As ReportWriter,
								 Optional ByVal bTitle As Boolean = False)
		oHtmlWriter.TrBegin()

		Dim i As Long
		Dim strAlign As String
		Dim nLBound As Long
		Dim nUBound As Long

		nLBound = LBound(arrData)
		nUBound = UBound(arrData)

		For i = nLBound To nUBound
			If arrData(i) = "" Then
				oHtmlWriter.RenderTd("&nbsp;", False, "left")
			Else
				If i = 0 Or bTitle Then
					strAlign = "center"
				Else
					strAlign = "right"
				End If
				oHtmlWriter.RenderTd(arrData(i), bTitle, strAlign)
			End If
		Next

		oHtmlWriter.TrEnd()
	End Sub

    Private Sub chkAutres_Click(sender As System.Object, e As System.EventArgs) Handles chkAutres.Click
        cbxTypeRoute.Enabled = False
        ' Switching to "other road" disables the lane table and proposes 90 as the speed limit.
        lblV85.Text = "V85 = Vitesse limite (km/h) :"
        tbxV85E.Text = "90"
    End Sub

    Private Sub chkBidir_Click(sender As System.Object, e As System.EventArgs) Handles chkBiDir.Click
        cbxTypeRoute.Enabled = True
        lblV85.Text = "V85 (km/h) :"
    End Sub

    ''' <summary>
    ''' Mirrors the lane table used in Calcul_Visibility, so the speed box shows the base speed for
    ''' the chosen lane type.
    ''' </summary>
    Private Sub cbxTypeRoute_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxTypeRoute.SelectedIndexChanged
		If (cbxTypeRoute.SelectedIndex = 0) Then
			tbxV85E.Text = 92
		ElseIf (cbxTypeRoute.SelectedIndex = 1) Then
			tbxV85E.Text = 102
		Else
			tbxV85E.Text = 120
		End If
	End Sub

	Private Sub cbxAlignment_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbxAlignment.SelectedIndexChanged
		Dim Baseline As CAlignment = m_Corridors(cbxCorridor.Text).mBaselines(cbxAlignment.Text)
        If Baseline.mSampleLine.Count = 0 Then
            MsgBox("L'axe en plan : " & cbxAlignment.Text & " ne possède pas de tabulation => calcul de visibilité impossible", MsgBoxStyle.OkOnly, "ERREUR")
        End If
    End Sub

    Private Sub butEnregParam_Click(sender As System.Object, e As System.EventArgs) Handles butEnregParam.Click
		'Ouverture du fichier de paramètres
		Dim dlg = New SaveFileDialog
		Dim defFile As String = "Civil3D-Visibilite-V85.pcv"

		With dlg
			.DefaultExt = "pcv"
            .Title = My.Resources.LocalizedStrings.FileDialog_Title_Pcv
            .Filter = My.Resources.LocalizedStrings.FileDialog_Filter_Pcv
			.FilterIndex = 1
			.ValidateNames = True
			.FileName = defFile

			If .ShowDialog() = Windows.Forms.DialogResult.OK Then
				defFile = dlg.FileName
				Me.WriteIniFile(defFile)
			Else
				Exit Sub
			End If
		End With
	End Sub

	''' <summary>
	''' The INI keys written here match those read by ReadIniFile; the target-height type is stored
	''' as 1–5 following the radio button order, with 5 for any other choice.
	''' </summary>
	Private Sub WriteIniFile(ByVal sFileName As String)
		Dim oIni As Org.Mentalis.Files.IniReader
		oIni = New Org.Mentalis.Files.IniReader(sFileName)

        oIni.Write("Visibility", "RouteARP", chkBiDir.Checked)
        oIni.Write("Visibility", "TypeChaussee", cbxTypeRoute.SelectedIndex)
        oIni.Write("Visibility", "BordChausseeParPointCode", chkPtCode.Checked)
        oIni.Write("Visibility", "PasDuCalcul", tbxPasCalcul.Text)
        oIni.Write("Visibility", "DecalageObservateur", tbxDecalObs.Text)
        oIni.Write("Visibility", "HauteurObservateur", tbxHautObs.Text)
        oIni.Write("Visibility", "DecalageCible", tbxDecalVise.Text)
        oIni.Write("Visibility", "HauteurCible", tbxHautVise.Text)
        oIni.Write("Visibility", "V85e", tbxV85E.Text)

		oIni.Write("Visibility", "DessinEnveloppeMini", chkDrawMini.Checked)
		oIni.Write("Visibility", "DessinEnveloppeReelle", chkDrawReal.Checked)

		If radRouteIsolee.Checked Then
			oIni.Write("Visibility", "TypeRouteHauteurCible", 1)
		ElseIf radAU70.Checked Then
			oIni.Write("Visibility", "TypeRouteHauteurCible", 2)
		ElseIf radSeparee.Checked Then
			oIni.Write("Visibility", "TypeRouteHauteurCible", 3)
		ElseIf radPierre.Checked Then
			oIni.Write("Visibility", "TypeRouteHauteurCible", 4)
		Else
			oIni.Write("Visibility", "TypeRouteHauteurCible", 5)
		End If
	End Sub

    Private Sub butLoadParam_Click(sender As System.Object, e As System.EventArgs) Handles butLoadParam.Click
		'Ouverture du fichier de paramètres
		Dim dlg = New OpenFileDialog
		Dim defFile As String = "Civil3D-Visibilite-V85.pcv"

        With dlg
            .DefaultExt = "pcv"
            .Title = My.Resources.LocalizedStrings.FileDialog_Title_Pcv
            .Filter = My.Resources.LocalizedStrings.FileDialog_Filter_Pcv
            .FilterIndex = 1
			.ValidateNames = True
			.FileName = defFile

			If .ShowDialog() = Windows.Forms.DialogResult.OK Then
				defFile = dlg.FileName
				Me.ReadIniFile(defFile)
			Else
				Exit Sub
			End If
		End With
	End Sub

	Private Sub ReadIniFile(ByVal sFileName As String)
		Dim oIni As Org.Mentalis.Files.IniReader
		oIni = New Org.Mentalis.Files.IniReader(sFileName)

        ' Only the True side of each check box pair is set; the other check box is not unchecked
        ' here.
        If oIni.ReadBoolean("Visibility", "RouteARP", True) Then
            chkBiDir.Checked = True
        Else
            chkAutres.Checked = True
        End If
        cbxTypeRoute.SelectedIndex = oIni.ReadInteger("Visibility", "TypeChaussee", 0)
        If oIni.ReadBoolean("Visibility", "BordChausseeParPointCode", True) Then
            chkPtCode.Checked = True
        Else
            chkBordSel.Checked = True
        End If

        tbxPasCalcul.Text = oIni.ReadString("Visibility", "PasDuCalcul", "1.0")
        tbxDecalObs.Text = oIni.ReadString("Visibility", "DecalageObservateur", "2.0")
        ' Values read from the file can be overridden below, because checking a preset radio
        ' button rewrites tbxHautVise through its CheckedChanged handler.
        tbxHautObs.Text = oIni.ReadString("Visibility", "HauteurObservateur", "1.3")
        tbxDecalVise.Text = oIni.ReadString("Visibility", "DecalageCible", "0.0")
        tbxHautVise.Text = oIni.ReadString("Visibility", "HauteurCible", "0.35")
        tbxV85E.Text = oIni.ReadString("Visibility", "V85e", "")

		chkDrawMini.Checked = oIni.ReadBoolean("Visibility", "DessinEnveloppeMini", False)
		chkDrawReal.Checked = oIni.ReadBoolean("Visibility", "DessinEnveloppeReelle", False)

		Dim nID = oIni.ReadInteger("Visibility", "TypeRouteHauteurCible", 1)
		tbxHautVise.ReadOnly = True
		If nID = 1 Then
			radRouteIsolee.Checked = True
		ElseIf nID = 2 Then
			radAU70.Checked = True
		ElseIf nID = 3 Then
			radSeparee.Checked = True
		ElseIf nID = 4 Then
			radPierre.Checked = True
		Else
			radParticulier.Checked = True
			' The height is read again after radParticulier is checked, because its handler resets
			' the box to 0.70; this keeps the custom value from the file.
			tbxHautVise.Text = oIni.ReadString("Visibility", "HauteurCible", "0.35")
			tbxHautVise.ReadOnly = False
		End If
	End Sub

	Private Sub radRouteIsolee_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radRouteIsolee.CheckedChanged
		' Each preset road type fixes the target height and locks the box; only radParticulier
		' leaves it editable.
		tbxHautVise.Text = "0.70"
		tbxHautVise.ReadOnly = True
	End Sub

	Private Sub radAU70_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radAU70.CheckedChanged
		tbxHautVise.Text = "0.50"
		tbxHautVise.ReadOnly = True
	End Sub

	Private Sub radSeparee_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radSeparee.CheckedChanged
		tbxHautVise.Text = "0.85"
		tbxHautVise.ReadOnly = True
	End Sub

	Private Sub radPierre_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radPierre.CheckedChanged
		tbxHautVise.Text = "0.15"
		tbxHautVise.ReadOnly = True
	End Sub

	Private Sub radParticulier_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radParticulier.CheckedChanged
		tbxHautVise.Text = "0.70"
		tbxHautVise.ReadOnly = False
    End Sub

    Private Sub chkAutres_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAutres.CheckedChanged

    End Sub

    Private Sub chkBiDir_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBiDir.CheckedChanged

    End Sub
End Class
