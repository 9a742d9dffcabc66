' Collects the vertices of a profile lying between two stations into the shared sorted list
' ProfilDataArr, keyed by station, for a report to read. ExtractData clears the list and walks the
' profile's PVIs. For each PVI in range it stores a six-slot row laid out by the first constant
' group, and finished-ground rows add an eighteen-slot curve array in slot 5, laid out by the
' second group. Numbers become text through the format helpers, which read the drawing's ambient
' profile settings and pass them to ReportFormat. ExtractData must run before ProfilDataArr is
' read, and each call discards the previous result.
Imports Autodesk.AutoCAD.Geometry
Friend Class InfoProfil_DataExtractor

  ''    0 = Station 
  ''    1 = lStationNodouble
  ''    2 = Elevation_String
  ''    3 = Elevation
  ''    4 = Grade
  ''    5 = Type de courbe entre deux stations 
  '' Pour chaque station.

  Public Const nStationIndex = 0
  Public Const nStationDblIndex = 1
  Public Const nElevationIndex = 2
  Public Const nElevationDblIndex = 3
  Public Const nGradeOutIndex = 4
  Public Const nCurveInfo = 5
  ''' <summary>
  ''' Highest row index, so a row array sized with it has six slots, 0 to 5.
  ''' </summary>
  Public Const nLastIndex = 5


  ''' <summary>
  ''' Shared by all callers and kept between calls; keys are stations as Double and values are row
  ''' arrays, so rows come out in station order.
  ''' </summary>
  Public Shared ProfilDataArr As SortedList = New SortedList
  ''' <summary>
  ''' Slot layout of the curve array stored in a row's nCurveInfo slot.
  ''' </summary>
  Public Const nCurvTypeIndex = 0
  Public Const nPVCStationIndex = 1
  Public Const nPVCStationDblIndex = 2
  Public Const nPVCElevationIndex = 3
  Public Const nPVTStationIndex = 4
  Public Const nPVTStationDblIndex = 5
  Public Const nPVTElevationIndex = 6
  Public Const nHighStationIndex = 7
  Public Const nHightElevation = 8
  Public Const nLowStationIndex = 9
  Public Const nLowElevation = 10
  Public Const nGradeInIndex = 11
  Public Const nGradeChange = 12
  Public Const nCurveLenIndex = 13
  Public Const nKIndex = 14
  Public Const nHeadlightDisIndex = 15
  ''' <summary>
  ''' Shares slot 15 with headlight distance: sag curves write headlight there and other curves
  ''' write passing, so each curve fills only one of the two.
  ''' </summary>
  Public Const nPassingDisIndex = 15
  Public Const nStoppingDisIndex = 16
  Public Const nEntityType = 17

  ''' <summary>
  ''' Sizes the curve array to eighteen slots, 0 to 17.
  ''' </summary>
  Public Const nLastCurInfoIndex = 17

  ''' <summary>
  ''' Reads the ambient profile elevation unit, precision, rounding and sign at each call and passes
  ''' them, with unitIndicator, to ReportFormat.FormatDistance.
  ''' </summary>
  Private Shared Function FormatElevSettings(ByVal dDis As Double, Optional ByVal unitIndicator As Boolean = False) As String
    Dim myElevSettings As Autodesk.AECC.Interop.Land.AeccSettingsElevation
    Dim strDis As String
    With ReportApplication.AeccXDatabase.Settings
      myElevSettings = .ProfileSettings.AmbientSettings.ElevationSettings
      strDis = ReportFormat.FormatDistance(dDis, myElevSettings.Unit.Value, myElevSettings.Precision.Value, myElevSettings.Rounding.Value, myElevSettings.Sign.Value, unitIndicator)
    End With
    Return strDis
  End Function

  ''' <summary>
  ''' Same pattern with the distance settings; ExtractData uses it for curve length and sight
  ''' distances.
  ''' </summary>
  Public Shared Function FormatDistSettings(ByVal dDis As Double, Optional ByVal unitIndicator As Boolean = False) As String
    Dim myDistSettings As Autodesk.AECC.Interop.Land.AeccSettingsDistance
    Dim strDis As String
    With ReportApplication.AeccXDatabase.Settings
      myDistSettings = .ProfileSettings.AmbientSettings.DistanceSettings
      strDis = ReportFormat.FormatDistance(dDis, myDistSettings.Unit.Value, myDistSettings.Precision.Value, myDistSettings.Rounding.Value, myDistSettings.Sign.Value, unitIndicator)
    End With
    Return strDis
  End Function

  ''' <summary>
  ''' Coordinates use their own settings but are still formatted by ReportFormat.FormatDistance.
  ''' </summary>
  Public Shared Function FormatCoordSettings(ByVal dCoord As Double, Optional ByVal unitIndicator As Boolean = False) As String
    Dim myCoordSettings As Autodesk.AECC.Interop.Land.AeccSettingsCoordinate
    Dim strCoordinate As String
    With ReportApplication.AeccXDatabase.Settings
      myCoordSettings = .ProfileSettings.AmbientSettings.CoordinateSettings
      strCoordinate = ReportFormat.FormatDistance(dCoord, myCoordSettings.Unit.Value, myCoordSettings.Precision.Value, myCoordSettings.Rounding.Value, myCoordSettings.Sign.Value, unitIndicator)
    End With
    Return strCoordinate
  End Function

  ''' <summary>
  ''' Grades pass the grade format setting, rather than a unit, to ReportFormat.FormatGrade.
  ''' </summary>
  Private Shared Function FormatGradSettings(ByVal dGrad As Double) As String
    Dim myGradeSlopSettings As Autodesk.AECC.Interop.Land.AeccSettingsGradeSlope
    Dim strGrad As String
    With ReportApplication.AeccXDatabase.Settings
      myGradeSlopSettings = .ProfileSettings.AmbientSettings.GradeSlopeSettings
      strGrad = ReportFormat.FormatGrade(dGrad, myGradeSlopSettings.Format.Value, myGradeSlopSettings.Precision.Value, myGradeSlopSettings.Rounding.Value, myGradeSlopSettings.Sign.Value)
    End With
    Return strGrad
  End Function

  ''' <summary>
  ''' Reads only existing-ground and finished-ground profiles; any other type leaves ProfilDataArr
  ''' empty.
  ''' </summary>
  Public Shared Function ExtractData(ByVal oProfile As Autodesk.AECC.Interop.Land.AeccProfile, _
                           ByVal stationStart As Double, ByVal stationEnd As Double) As Boolean

    Dim vArray(nLastIndex) As Object
    Dim vCurvArray() As Object
    Dim oProfilePVI As Autodesk.AECC.Interop.Land.AeccProfilePVI
    Dim oProfilePVICurve As Autodesk.AECC.Interop.Land.AeccProfilePVICurve

    Dim nCount As Integer = 0

    ' Used only to round stations for the upper-bound test below.
    Dim StationPrecision As Integer = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.StationSettings.Precision.Value

    ' Clearing first keeps rows from an earlier call or another profile out of this result.
    ProfilDataArr.Clear()

    If oProfile.Type = Autodesk.AECC.Interop.Land.AeccProfileType.aeccExistingGround Then
      For Each oProfilePVI In oProfile.PVIs
        ' The lower bound tests the raw station, the upper bound the station rounded to station
        ' precision: with precision 2 and stationEnd 100, a PVI at 100.004 rounds to 100 and is
        ' kept, while one at 99.996 is dropped when stationStart is 100.
        If oProfilePVI.Station >= stationStart And _
           Math.Round(oProfilePVI.Station, StationPrecision) <= stationEnd Then
          vArray = Nothing
          ' A new array per PVI is needed because the list stores the reference; reusing one array
          ' would make every row show the last PVI.
          vArray = New Object(5) {}

          vArray(nStationIndex) = oProfile.Alignment.GetStationStringWithEquations(oProfilePVI.Station)
          vArray(nStationDblIndex) = oProfilePVI.Station
          vArray(nElevationIndex) = FormatElevSettings(oProfilePVI.Elevation)
          vArray(nElevationDblIndex) = oProfilePVI.Elevation
          ' The last PVI has no outgoing grade, so its cell gets an HTML non-breaking space.
          ' Existing-ground rows leave slot 5 Nothing.
          If oProfilePVI.Station = oProfile.EndingStation Then
            vArray(nGradeOutIndex) = "&nbsp;"
          Else
            vArray(nGradeOutIndex) = FormatGradSettings(oProfilePVI.GradeOut)
          End If

          ' Item assignment adds the row or, for a repeated station, replaces the earlier one.
          ProfilDataArr.Item(oProfilePVI.Station) = vArray

          nCount += 1
        End If
      Next
    ElseIf oProfile.Type = Autodesk.AECC.Interop.Land.AeccProfileType.aeccFinishedGround Then
      For Each oProfilePVI In oProfile.PVIs
        ' From here on, an error in this procedure moves on to the next statement instead of
        ' stopping, so a PVI that fails partway still gets a partly filled row.
        On Error Resume Next
        vArray = Nothing
        vArray = New Object(5) {}
        If oProfilePVI.Station >= stationStart And _
          Math.Round(oProfilePVI.Station, StationPrecision) <= stationEnd Then
          With oProfilePVI
            vArray(nStationIndex) = oProfile.Alignment.GetStationStringWithEquations(.Station)
            vArray(nStationDblIndex) = .Station
            vArray(nElevationIndex) = FormatElevSettings(.Elevation)
            vArray(nElevationDblIndex) = .Elevation
            vArray(nGradeOutIndex) = FormatGradSettings(.GradeOut)
            ' A grade that formats to empty text is shown as a non-breaking space.
            If vArray(nGradeOutIndex) = "" Then vArray(nGradeOutIndex) = "&nbsp;"
          End With
          ' If the PVI is not a curve, the conversion below raises an error and the assignment is
          ' skipped. The reset then keeps the variable Nothing, so no curve info is written and no
          ' curve from the previous PVI carries over.
          oProfilePVICurve = Nothing

          oProfilePVICurve = oProfilePVI

          If oProfilePVICurve IsNot Nothing Then

            ' Each curve gets its own eighteen-slot array, which row slot 5 holds by reference.
            vCurvArray = New Object(nLastCurInfoIndex) {}
            vCurvArray = Nothing
            vCurvArray = New Object(nLastCurInfoIndex) {}

            With oProfilePVICurve
              vCurvArray(nCurvTypeIndex) = .VerticalCurveType
              vCurvArray(nEntityType) = .EntityType
              vCurvArray(nPVCStationIndex) = oProfile.Alignment.GetStationStringWithEquations(.BeginStation)
              vCurvArray(nPVCStationDblIndex) = .BeginStation
              vCurvArray(nPVCElevationIndex) = FormatElevSettings(.BeginElevation)
              vCurvArray(nPVTStationIndex) = oProfile.Alignment.GetStationStringWithEquations(.EndStation)
              vCurvArray(nPVTStationDblIndex) = .EndStation
              vCurvArray(nPVTElevationIndex) = FormatElevSettings(.EndElevation)
              vCurvArray(nHighStationIndex) = oProfile.Alignment.GetStationStringWithEquations(.HighPointStation)

              vCurvArray(nHightElevation) = FormatElevSettings(.HighPointElevation)
              vCurvArray(nLowStationIndex) = oProfile.Alignment.GetStationStringWithEquations(.LowPointStation)
              vCurvArray(nLowElevation) = FormatElevSettings(.LowPointElevation)

              ' At the profile's starting station there is no incoming grade, so the cell is
              ' blanked.
              If oProfilePVI.Station = oProfile.StartingStation Then
                vCurvArray(nGradeInIndex) = "&nbsp;"

              Else
                vCurvArray(nGradeInIndex) = FormatGradSettings(.GradeIn)

              End If

              vCurvArray(nGradeChange) = FormatGradSettings(.GradeChange)

              vCurvArray(nCurveLenIndex) = FormatDistSettings(.CurveLength)

              ' The K slot and sight-distance slots depend on the curve entity type; any other
              ' type leaves them Nothing.
              If .EntityType = Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccParabola Then
                Dim oProfilePVICurveParabolic As Autodesk.AECC.Interop.Land.AeccProfilePVICurveParabolic
                oProfilePVICurveParabolic = oProfilePVICurve

                ' Unlike the other slots, K is stored as a raw number, not formatted text.
                vCurvArray(nKIndex) = oProfilePVICurveParabolic.K

                If .VerticalCurveType = Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccSag Then
                  vCurvArray(nHeadlightDisIndex) = _
                    FormatDistSettings(oProfilePVICurveParabolic.HeadlightSightDistance)
                Else
                  vCurvArray(nPassingDisIndex) = _
                    FormatDistSettings(oProfilePVICurveParabolic.PassingSightDistance)
                  vCurvArray(nStoppingDisIndex) = _
                    FormatDistSettings(oProfilePVICurveParabolic.StoppingSightDistance)
                End If
              ElseIf .EntityType = Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileArc Then
                Dim oProfilePVICurveCircular As Autodesk.AECC.Interop.Land.AeccProfilePVICurveCircular
                oProfilePVICurveCircular = oProfilePVICurve
                ' Circular curves store radius divided by 100, forced negative and unformatted: a
                ' radius of 5000 or -5000 gives -50.
                vCurvArray(nKIndex) = -Math.Abs(oProfilePVICurveCircular.Radius / 100)

                If .VerticalCurveType = Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccSag Then
                  vCurvArray(nHeadlightDisIndex) = _
                    FormatDistSettings(oProfilePVICurveCircular.MinimumKValueHSD)
                Else
                  vCurvArray(nPassingDisIndex) = _
                   FormatDistSettings(oProfilePVICurveCircular.MinimumKValuePSD)
                  vCurvArray(nStoppingDisIndex) = _
                   FormatDistSettings(oProfilePVICurveCircular.MinimumKValueSSD)
                End If
              ElseIf .EntityType = Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccAsymmetric Then
                Dim oProfilePVICurveAsymmetric As Autodesk.AECC.Interop.Land.AeccProfilePVICurveAsymmetric
                oProfilePVICurveAsymmetric = oProfilePVICurve
                ' For asymmetric curves the K slot holds VerticalLength1, unformatted.
                vCurvArray(nKIndex) = oProfilePVICurveAsymmetric.VerticalLength1
                If .VerticalCurveType = Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccSag Then
                  vCurvArray(nHeadlightDisIndex) = _
                    FormatDistSettings(oProfilePVICurveAsymmetric.MinimumKValueHSD)
                Else
                  vCurvArray(nPassingDisIndex) = _
                   FormatDistSettings(oProfilePVICurveAsymmetric.MinimumKValuePSD)
                  vCurvArray(nStoppingDisIndex) = _
                   FormatDistSettings(oProfilePVICurveAsymmetric.MinimumKValueSSD)
                End If
              End If
            End With
            vArray(nCurveInfo) = vCurvArray
          End If

          ' Replaces any earlier row at the same station, as in the existing-ground branch.
          ProfilDataArr.Item(oProfilePVI.Station) = vArray

          nCount += 1
        End If
      Next

    End If

    ' Returns True however many rows were stored, including none.
    Return True

  End Function
End Class
