' Builds one report row per sample line of a group that lies in a station range. Each row holds
' the left and right offsets of the "Entrée en terre" corridor points, their plan coordinates and
' the existing-ground elevation at those coordinates, all formatted with the drawing's ambient
' profile settings. ExtractData drives the work: FindCorridor supplies the corridor and the
' existing-ground profile, and the Format helpers turn numbers into text. Rows go into the shared
' sorted list, which each ExtractData call clears first, so it holds only the latest extraction.
Imports AECCLandLib = Autodesk.AECC.Interop.Land
Imports AECCRoadLib = Autodesk.AECC.Interop.Roadway

Friend Class Daylignt_DataExtractor
    ''' <summary>
    ''' Keys are sample line stations as Double and values are nine-slot Object arrays addressed by
    ''' the index constants below. The list stays sorted by station, and a repeated station replaces
    ''' the earlier row.
    ''' </summary>
    Public Shared g_oSampleLineDataArr As New SortedList          'liste de liste, Nom, gauche, GX,GY, GE, droite, DX, DY, DE
    Public Const nNameIndex = 0
    Public Const nLengthLeftIndex = 1
    Public Const nEastLeftIndex = 2
    Public Const nNorthLeftIndex = 3
    Public Const nElevLeftIndex = 4
    Public Const nLengthRightIndex = 5
    Public Const nEastRightIndex = 6
    Public Const nNorthRightIndex = 7
    Public Const nElevRightIndex = 8
    ''' <summary>
    ''' This is the highest slot index, so a row has nLastIndex + 1 = 9 elements.
    ''' </summary>
    Public Const nLastIndex = 8

    ''' <summary>
    ''' Matches baselines to the alignment by name, not by object identity, across every corridor.
    ''' When several baselines match, the last one found sets oCorridor and oProfilePR. The result
    ''' is True only if at least one matched. oProfileTN is searched on its own and stays as passed
    ''' in when the alignment has no existing-ground profile.
    ''' </summary>
    Private Shared Function FindCorridor(ByVal oAlignment As AECCLandLib.AeccAlignment, ByRef oCorridor As AECCRoadLib.AeccCorridor, ByRef oProfilePR As AECCLandLib.AeccProfile, ByRef oProfileTN As AECCLandLib.AeccProfile) As Boolean
        Dim bRet As Boolean = False

        'Boucle sur chaque corridor
        For Each oCorr As AECCRoadLib.AeccCorridor In ReportApplication.AeccXRoadwayDocument.Corridors
            'Boucle sur chaque Baseline
            For Each obaseline As AECCRoadLib.AeccBaseline In oCorr.Baselines
                If obaseline.Alignment.Name = oAlignment.Name Then
                    oProfilePR = obaseline.Profile          'Dernier profil trouvé avec cet alignement
                    oCorridor = oCorr                       'Dernier corridor trouvé avec cet alignement
                    bRet = True
                End If
            Next
        Next

        For Each oProfile As AECCLandLib.AeccProfile In oAlignment.Profiles
            ' With several existing-ground profiles, the last one in the collection is kept.
            If oProfile.Type = AECCLandLib.AeccProfileType.aeccExistingGround Then oProfileTN = oProfile
        Next

        Return bRet
    End Function

    ''' <summary>
    ''' Settings are re-read from the database on every call, so a change to the ambient elevation
    ''' settings shows on the next row.
    ''' </summary>
    Private Shared Function FormatElevSettings(ByVal dDis As Double, Optional ByVal unitIndicator As Boolean = False) As String
        Dim elevationSettings As AECCLandLib.AeccSettingsElevation = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.ElevationSettings

        Return ReportFormat.FormatDistance(dDis, elevationSettings.Unit.Value, elevationSettings.Precision.Value,
                                     elevationSettings.Rounding.Value, elevationSettings.Sign.Value, unitIndicator)
    End Function

    Public Shared Function FormatDistSettings(ByVal dDis As Double, Optional ByVal unitIndicator As Boolean = False) As String
        Dim distSettings As AECCLandLib.AeccSettingsDistance = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.DistanceSettings

        Return ReportFormat.FormatDistance(dDis, distSettings.Unit.Value, distSettings.Precision.Value,
                                     distSettings.Rounding.Value, distSettings.Sign.Value, unitIndicator)
    End Function

    Public Shared Function FormatCoordSettings(ByVal dCoord As Double, Optional ByVal unitIndicator As Boolean = False) As String
        Dim coordSettings As AECCLandLib.AeccSettingsCoordinate = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.CoordinateSettings

        Return ReportFormat.FormatDistance(dCoord, coordSettings.Unit.Value, coordSettings.Precision.Value,
                                     coordSettings.Rounding.Value, coordSettings.Sign.Value, unitIndicator)
    End Function

    ''' <summary>
    ''' Grades are formatted with the Format setting rather than a length unit.
    ''' </summary>
    Private Shared Function FormatGradSettings(ByVal dGrad As Double) As String
        Dim gradSettings As AECCLandLib.AeccSettingsGradeSlope = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.GradeSlopeSettings

        Return ReportFormat.FormatGrade(dGrad, gradSettings.Format.Value, gradSettings.Precision.Value, gradSettings.Rounding.Value, gradSettings.Sign.Value)
    End Function

    Public Shared Function ExtractData(ByVal oSampleLineGroup As AECCLandLib.AeccSampleLineGroup, ByVal stationStart As Double, ByVal stationEnd As Double) As Boolean
        Dim oSampleLine As AECCLandLib.AeccSampleLine
        Dim oTin As AECCLandLib.AeccTinSurface = Nothing
        Dim oCorridor As AECCRoadLib.AeccCorridor = Nothing
        Dim oProfilePR As AECCLandLib.AeccProfile = Nothing
        Dim oProfileTN As AECCLandLib.AeccProfile = Nothing
        Dim oBaseline As AECCRoadLib.AeccBaseline
        Dim bRes As Boolean
        Dim oPointEnEnTerre As AECCRoadLib.AeccCalculatedPoint
        Dim oStaOffset As Object
        Dim oStaEmpriseD As Double
        Dim oStaEmpriseG As Double
        Dim dStationG As Double
        Dim dStationD As Double
        Dim dOffset As Double
        Dim dStation As Double
        Dim dPointX As Double
        Dim dPointY As Double
        Dim oDataRow(8) As Object
        Dim nPrecision As Integer

        bRes = FindCorridor(oSampleLineGroup.Parent, oCorridor, oProfilePR, oProfileTN)
        ' Station precision is applied only to the upper bound. With precision 2 and stationEnd
        ' 100, a station of 100.004 rounds to 100.00 and is kept, while the lower bound is
        ' compared unrounded.
        nPrecision = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.StationSettings.Precision.Value

        g_oSampleLineDataArr.Clear()

        ' This runs before the error handler, so the surface is read only when the alignment has
        ' an existing-ground profile.
        If oProfileTN IsNot Nothing Then oTin = CType(oProfileTN.Surface, AECCLandLib.AeccTinSurface)


        For Each oSampleLine In oSampleLineGroup.SampleLines          'boucle sur les sections comprises entre stationStart et stationEnd

            ' Any error in the rest of the loop body moves on to the next statement. For example,
            ' if oTin is Nothing, the elevation call fails and that slot stays Nothing while the
            ' row is still stored.
            On Error Resume Next
            oDataRow = Nothing
            ' A new array is needed on each pass because the list stores the array reference.
            ' Reusing one array would make every entry show the last row.
            oDataRow = New Object(8) {}
            If oSampleLine.Station >= stationStart And Math.Round(oSampleLine.Station, nPrecision) <= stationEnd Then
                oDataRow(nNameIndex) = oSampleLine.Name          'Nom
                dStation = oSampleLine.Station
                If bRes Then
                    ' Resetting to 0 means a side with no matching point gives the alignment point
                    ' itself and a length of 0.
                    oStaEmpriseG = 0
                    oStaEmpriseD = 0
                    For Each oBaseline In oCorridor.Baselines
                        ' Only baselines on the same alignment whose station range contains the
                        ' sample line are used.
                        If oBaseline.Alignment.Name = oSampleLineGroup.Parent.Name And oSampleLine.Station >= oBaseline.StartStation And oSampleLine.Station <= oBaseline.EndStation Then
                            ' Points come from the assembly applied at this exact station. If a
                            ' side has several coded points, the last one returned wins.
                            For Each oPointEnEnTerre In oBaseline.Item(oSampleLine.Station).GetPointsByCode("Entrée en terre")
                                oStaOffset = oPointEnEnTerre.GetStationOffsetElevationToBaseline()

                                ' Element 1 is the offset from the baseline. Its sign picks the
                                ' side: negative is left and positive is right. A point exactly on
                                ' the baseline (0) is ignored.
                                dOffset = oStaOffset(1)
                                If dOffset < 0 Then
                                    dStationG = oStaOffset(2)
                                    oStaEmpriseG = dOffset
                                End If
                                If dOffset > 0 Then
                                    dStationD = oStaOffset(2)
                                    oStaEmpriseD = dOffset
                                End If
                            Next
                        End If
                    Next

                    ' Converts station and signed offset to easting and northing on the group's
                    ' alignment. For example, station 120 with offset -7.5 gives the point 7.5
                    ' units to the left at station 120.
                    oSampleLineGroup.Parent.PointLocation(oSampleLine.Station, oStaEmpriseG, dPointX, dPointY)

                    oDataRow(nEastLeftIndex) = FormatCoordSettings(dPointX)
                    oDataRow(nNorthLeftIndex) = FormatCoordSettings(dPointY)
                    oDataRow(nElevLeftIndex) = FormatElevSettings(oTin.FindElevationAtXY(dPointX, dPointY))       'altitude et non pas cote de projet

                    ' The left length keeps its negative sign, so -7.5 is formatted with the
                    ' distance settings as a negative value.
                    oDataRow(nLengthLeftIndex) = FormatDistSettings(oStaEmpriseG)


                    oSampleLineGroup.Parent.PointLocation(oSampleLine.Station, oStaEmpriseD, dPointX, dPointY)

                    oDataRow(nEastRightIndex) = FormatCoordSettings(dPointX)
                    oDataRow(nNorthRightIndex) = FormatCoordSettings(dPointY)
                    oDataRow(nElevRightIndex) = FormatElevSettings(oTin.FindElevationAtXY(dPointX, dPointY))

                    oDataRow(nLengthRightIndex) = FormatDistSettings(oStaEmpriseD)

                Else        'Pas de baseline trouvé : création du fichier sans les X, Y, Z, longueur gauche et droite ouverture emprise 
                    ' Without a matching corridor, placeholder text fills every numeric column so
                    ' each row keeps all nine slots.
                    oDataRow(nEastLeftIndex) = "---"
                    oDataRow(nNorthLeftIndex) = "---"
                    oDataRow(nElevLeftIndex) = "---"

                    oDataRow(nLengthLeftIndex) = "---"

                    oDataRow(nEastRightIndex) = "---"
                    oDataRow(nNorthRightIndex) = "---"
                    oDataRow(nElevRightIndex) = "---"

                    oDataRow(nLengthRightIndex) = "---"
                End If
                ' The key is the unrounded station, so two sample lines at the same station leave
                ' only the later row.
                g_oSampleLineDataArr(oSampleLine.Station) = oDataRow
            End If
        Next


        ' The result is True whether or not a corridor was found. Callers can tell that case only
        ' from the "---" placeholders.
        Return True
    End Function
End Class
