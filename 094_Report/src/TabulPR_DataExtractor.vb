Option Strict Off
Option Explicit On

Imports System.Collections
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.Roadway
Imports Report.ReportFormat

Friend Class TabulPR_DataExtractor

    Public Shared g_oSampleLineDataArr As New SortedList 'Variable globale pour stocker les donnees des Points Remarquables
    Public Const nNameIndex As Integer = 0 'Position du Nom
    Public Const nStationIndex As Integer = 1
    Public Const nElevationEGIndex As Integer = 2
    Public Const nElevationFGIndex As Integer = 3
    Public Const nEastIndex As Integer = 4
    Public Const nNorthIndex As Integer = 5
    Public Const nCrossCrownLeftIndex As Integer = 6
    Public Const nCrossCrownRightIndex As Integer = 7

    ''' <summary>
    ''' Highest column index, so a row holds 8 cells (0 to 7).
    ''' </summary>
    Public Const nLastIndex As Integer = 7 'Represente le nombre de colonne.

    ''' <summary>
    ''' Returns True if any baseline's alignment has the same name. The last match sets the corridor
    ''' and design profile. oProfileTN gets the last existing-ground profile and stays unchanged if
    ''' there is none.
    ''' </summary>
    Private Shared Function FindCorridor(ByVal oAlignment As AeccAlignment, _
                                         ByRef oCorridor As AeccCorridor, _
                                         ByRef oProfilePR As AeccProfile, _
                                         ByRef oProfileTN As AeccProfile) As Boolean

        'Cette fonction bouclera sur tous les baselines de tous les corridors du dessin pour
        'trouver celui (Baseline - Corridor) lié à l'alignement passé en paramètre.

        Dim bRet As Boolean = False
        Dim oTmpCorridor As AeccCorridor
        Dim oTmpBaseLine As AeccBaseline

        'Boucle sur tous les corridors du dessin. Pour chaque corridor, boucle sur tous les baselines.
        For Each oTmpCorridor In ReportApplication.AeccXRoadwayDocument.Corridors
            For Each oTmpBaseLine In oTmpCorridor.Baselines
                'Si le nom de l'alignment du baseline est le même que l'alignment de l'échantillon:
                If oTmpBaseLine.Alignment.Name = oAlignment.Name Then
                    'Placer la ligne de grade PR
                    oProfilePR = oTmpBaseLine.Profile
                    'Set what I want to return
                    oCorridor = oTmpCorridor
                    bRet = True
                End If
            Next
        Next

        'Boucle sur tous les profils de l'alignement pour trouver la ligne de grade TN du même alignement
        Dim oProfile As AeccProfile
        For Each oProfile In oAlignment.Profiles
            '404428 Validation du type de profil avant de completer la variable
            If oProfile.Type = AeccProfileType.aeccExistingGround Then
                oProfileTN = oProfile
            End If
        Next

        'Return
        FindCorridor = bRet
    End Function

    Private Shared Function FormatElevSettings(ByVal dDis As Double, Optional ByVal unitIndicator As Boolean = False) As String

        'Cette fonction retourne la valeur passé en paramètre formattée selon
        'les paramètres de la classe

        Dim oSettings As AeccSettingsElevation
        oSettings = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.ElevationSettings

        Return FormatDistance(dDis, oSettings.Unit.Value, oSettings.Precision.Value, oSettings.Rounding.Value, oSettings.Sign.Value, unitIndicator)

    End Function

    Public Shared Function FormatDistSettings(ByVal dDis As Double, Optional ByVal unitIndicator As Boolean = False) As String

        'Cette fonction retourne la valeur passé en paramètre formattée selon
        'les paramètres de la classe

        Dim sdSettings As AeccSettingsDistance
        sdSettings = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.DistanceSettings

        Return FormatDistance(dDis, sdSettings.Unit.Value, sdSettings.Precision.Value, sdSettings.Rounding.Value, sdSettings.Sign.Value, unitIndicator)

    End Function

    Public Shared Function FormatCoordSettings(ByVal dCoord As Double, Optional ByVal unitIndicator As Boolean = False) As String

        'Cette fonction retourne la valeur passé en paramètre formattée selon
        'les paramètres de la classe

        Dim sdSettings As AeccSettingsCoordinate
        sdSettings = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.CoordinateSettings

        Return FormatDistance(dCoord, sdSettings.Unit.Value, sdSettings.Precision.Value, sdSettings.Rounding.Value, sdSettings.Sign.Value, unitIndicator)

    End Function

    Private Shared Function FormatGradSettings(ByVal dGrad As Double) As String
        'Cette fonction retourne la valeur passé en paramètre formattée selon
        'les paramètres de la classe

        Dim oSettings As AeccSettingsGradeSlope
        oSettings = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.GradeSlopeSettings

        FormatGradSettings = ReportFormat.FormatGrade(dGrad, oSettings.Format.Value, oSettings.Precision.Value, oSettings.Rounding.Value, oSettings.Sign.Value)

    End Function

    Public Shared Function ExtractData(ByVal oSampleLineGroup As AeccSampleLineGroup, _
                                       ByVal stationStart As Double, ByVal stationEnd As Double) As Boolean

        Dim oSampleLine As AeccSampleLine
        Dim oSTN As AeccTinSurface = Nothing
        Dim oCorridor As AeccCorridor = Nothing
        Dim oProfilePR As AeccProfile = Nothing
        Dim oProfileTN As AeccProfile = Nothing
        Dim hasCorridor As Boolean

        hasCorridor = FindCorridor(oSampleLineGroup.Parent, oCorridor, oProfilePR, oProfileTN)

        Dim rowDataArray(7) As Object 'Variable locale pour stocker les donnees du Sample Line Courant
        Dim oBaseLine As AeccBaseline

        Dim dCrossCrownLeft As Double
        Dim dCrossCrownRight As Double
        Dim vOffLeftTmp As Double
        Dim vOffRightTmp As Double

        Dim oStnOrg As Double, oEasternOrg As Double, oNorthernOrg As Double

        'Validation du CASE SupressZeros.
        Dim StationPrecision As Integer = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.StationSettings.Precision.Value

        g_oSampleLineDataArr.Clear()
        'Boucle sur tous les sample line du groupe en cours
        For Each oSampleLine In oSampleLineGroup.SampleLines
            Dim oTmpObj As Object
            Dim nOff As Double

            ' From here on, a failing call skips only that statement, leaving its cell Nothing or
            ' a stale value. For example, with no existing-ground profile the EG cell stays empty
            ' and the row is still stored.
            On Error Resume Next
            ' A new array is needed for each sample line because the list stores a reference to
            ' it. Reusing one array would make every stored row show the last line's values.
            rowDataArray = Nothing
            ReDim rowDataArray(7)

            'Validation du CASE 266689 - Remove Sample Lines With Zero Length Station Range 

            If oSampleLine.Station >= stationStart And Math.Round(oSampleLine.Station, StationPrecision) <= stationEnd Then
                ' Reached only when the station is at least stationStart unrounded and at most
                ' stationEnd after rounding to the station precision. With precision 2 and end
                ' 100.00, a line at 100.004 is kept.
                rowDataArray(nNameIndex) = oSampleLine.Name

                ' The station text accounts for station equations.
                rowDataArray(nStationIndex) = oSampleLineGroup.Parent.GetStationStringWithEquations(oSampleLine.Station)
                ' Offset 0 gives the point on the alignment itself.
                oSampleLineGroup.Parent.PointLocation(oSampleLine.Station, 0.0, oEasternOrg, oNorthernOrg)
                rowDataArray(nEastIndex) = FormatCoordSettings(oEasternOrg)
                rowDataArray(nNorthIndex) = FormatCoordSettings(oNorthernOrg)

                rowDataArray(nElevationEGIndex) = FormatElevSettings(oProfileTN.ElevationAt(oSampleLine.Station))
                oStnOrg = oSampleLine.Station

                If hasCorridor Then

                    rowDataArray(nElevationFGIndex) = FormatElevSettings(oProfilePR.ElevationAt(oSampleLine.Station))
                    dCrossCrownLeft = 0.0 : dCrossCrownRight = 0.0
                    vOffLeftTmp = 0.0 : vOffRightTmp = 0.0

                    For Each oBaseLine In oCorridor.Baselines

                        If oBaseLine.Alignment.Name = oSampleLineGroup.Parent.Name And oSampleLine.Station >= oBaseLine.StartStation And oSampleLine.Station <= oBaseLine.EndStation Then

                            Dim oroadwayPoints3_ As AeccCalculatedPoints

                            oroadwayPoints3_ = oBaseLine.Item(oSampleLine.Station).GetPointsByCode("Bord de chaussée")

                            For Each row As AeccCalculatedPoint In oroadwayPoints3_

                                oTmpObj = row.GetStationOffsetElevationToBaseline

                                ' Index 1 is the offset and index 2 the elevation in the
                                ' station-offset-elevation result.
                                nOff = oTmpObj(1)

                                ' A point at offset exactly 0 sets neither side. When several
                                ' points match, the last one found on each side wins, across all
                                ' baselines of the sample line's alignment.
                                If nOff < 0 Then
                                    dCrossCrownLeft = oTmpObj(2)
                                    vOffLeftTmp = nOff
                                End If
                                If nOff > 0 Then
                                    dCrossCrownRight = oTmpObj(2)
                                    vOffRightTmp = nOff
                                End If
                            Next
                        End If

                    Next

                    ' The slope runs from offset 0, elevation 0 to the edge point. These offset
                    ' and elevation variables are reset per sample line. If no edge point is
                    ' found on a side, the offset stays 0 and the result is "vertical".
                    rowDataArray(nCrossCrownLeftIndex) = GetSlopeData(0, vOffLeftTmp, 0, dCrossCrownLeft)
                    rowDataArray(nCrossCrownRightIndex) = GetSlopeData(0, vOffRightTmp, 0, dCrossCrownRight)
                Else
                    ' Without a corridor, the design elevation shows as a formatted zero.
                    rowDataArray(nElevationFGIndex) = FormatElevSettings(0.0)
                    rowDataArray(nCrossCrownLeftIndex) = "---"
                    rowDataArray(nCrossCrownRightIndex) = "---"
                End If

                ' The key is the raw station, so rows come out sorted by station. A second sample
                ' line at the same station replaces the first.
                g_oSampleLineDataArr.Item(oSampleLine.Station) = rowDataArray

            End If
        Next

        ' The result is always True, even when no row was stored.
        Return True

    End Function

    ''' <summary>
    ''' Returns (curElev - lastElev) / |curOff - lastOff|. Offsets 0 and -3.5 with elevations 0 and
    ''' 0.07 give -0.02, shown as "-2.0%". A magnitude above 0.1 is shown as "1:" plus the ratio,
    ''' and an equal offset gives "vertical".
    ''' </summary>
    Private Shared Function GetSlopeData(ByVal curOff As Double, ByVal lastOff As Double, _
                                         ByVal curElev As Double, ByVal lastElev As Double) As String
        'Cette fonction calcule le slope entre deux point et str l'information
        'dans le sloppage Rightou Left
        Dim dYDif, dSlope, dXDif As Double

        dXDif = Math.Abs(curOff - lastOff)

        dYDif = curElev - lastElev

        If dXDif <> 0.0# Then
            dSlope = dYDif / dXDif
            If Math.Abs(dSlope) <= 0.1 Then
                Return dSlope.ToString("0.0%")
            Else
                Return "1:" & (1.0 / dSlope).ToString("0.00")
            End If
        Else
            Return "vertical"
        End If

    End Function

End Class
