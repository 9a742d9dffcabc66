Option Strict Off
Option Explicit On

Imports Autodesk.AECC.Interop.Land
Imports Report.ReportFormat

''' <summary>
''' Collects the natural-ground cross sections of a sample line group for the TN table: one row per
''' sample line in the station range, keyed by station, holding the name, the station, the ground
''' level on the axis, the axis X and Y, the number of section points, then each point's offset and
''' level in pairs. The ground is the sample line's first surface section.
''' </summary>
Friend Class TabulTN_DataExtractor

    Public Shared g_oSampleLineDataArr As New SortedList

    Public Const nNameIndex As Integer = 0
    Public Const nStationIndex As Integer = 1
    Public Const nElevationIndex As Integer = 2
    Public Const nEastIndex As Integer = 3
    Public Const nNorthIndex As Integer = 4
    Public Const nPointCountIndex As Integer = 5

    Private Shared Function FormatElevSettings(ByVal dElev As Double) As String
        Dim oSettings As AeccSettingsElevation = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.ElevationSettings
        Return FormatDistance(dElev, oSettings.Unit.Value, oSettings.Precision.Value, oSettings.Rounding.Value, oSettings.Sign.Value, False)
    End Function

    Public Shared Function ExtractData(ByVal oSampleLineGroup As AeccSampleLineGroup, ByVal stationStart As Double, ByVal stationEnd As Double) As Boolean
        g_oSampleLineDataArr.Clear()
        For Each oSampleLine As AeccSampleLine In oSampleLineGroup.SampleLines
            If oSampleLine.Station < stationStart Or oSampleLine.Station > stationEnd Then Continue For
            If oSampleLine.Sections.Count = 0 Then Continue For

            Dim oSection As AeccSection = oSampleLine.Sections.Item(0)
            Dim nPoints As Integer = oSection.Links.Count + 1
            Dim rowData(nPointCountIndex + 2 * nPoints) As Object
            Dim dEast As Double, dNorth As Double

            oSampleLineGroup.Parent.PointLocation(oSampleLine.Station, 0.0, dEast, dNorth)
            rowData(nNameIndex) = oSampleLine.Name
            rowData(nStationIndex) = oSampleLineGroup.Parent.GetStationStringWithEquations(oSampleLine.Station)
            rowData(nElevationIndex) = FormatElevSettings(oSection.ElevationAt(0.0))
            rowData(nEastIndex) = TabulPR_DataExtractor.FormatCoordSettings(dEast)
            rowData(nNorthIndex) = TabulPR_DataExtractor.FormatCoordSettings(dNorth)
            rowData(nPointCountIndex) = nPoints

            ' Point i is the start of link i; the last point is the end of the last link.
            For i As Integer = 0 To nPoints - 1
                Dim oLink As AeccSectionLink = oSection.Links.Item(Math.Min(i, nPoints - 2))
                rowData(nPointCountIndex + 2 * i + 1) = TabulPR_DataExtractor.FormatDistSettings(If(i < nPoints - 1, oLink.StartPointX, oLink.EndPointX))
                rowData(nPointCountIndex + 2 * i + 2) = FormatElevSettings(If(i < nPoints - 1, oLink.StartPointY, oLink.EndPointY))
            Next

            g_oSampleLineDataArr.Item(oSampleLine.Station) = rowData
        Next
        Return True
    End Function

End Class
