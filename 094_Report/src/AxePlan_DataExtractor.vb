Option Strict Off
Option Explicit On

Imports Autodesk.AECC.Interop.Land
Imports Report.ReportFormat

''' <summary>
''' Collects the plan geometry of an alignment for the plan report: one row per tangent, arc or
''' spiral that reaches into the station range, keyed from 1 in station order. A row holds the
''' start and end stations, the start Y and X, the end Y and X, the length, and the element's data:
''' its type, then for a tangent its direction (degrees), for an arc its centre X, centre Y and
''' radius, for a spiral its A and end radius.
''' </summary>
Friend Class AxePlan_DataExtractor

    Public Shared AlignDataArr As New SortedList

    Public Const nStartStationIndex As Integer = 0
    Public Const nEndStationIndex As Integer = 1
    Public Const nStartNorthIndex As Integer = 2
    Public Const nStartEastIndex As Integer = 3
    Public Const nEndNorthIndex As Integer = 4
    Public Const nEndEastIndex As Integer = 5
    Public Const nLengthIndex As Integer = 6
    Public Const nElementIndex As Integer = 7

    Public Shared Function ExtractData(ByVal oAlignment As AeccAlignment, ByVal stationStart As Double, ByVal stationEnd As Double) As Boolean
        AlignDataArr.Clear()
        Dim nRow As Integer = 0
        For Each oEntity As AeccAlignmentEntity In oAlignment.Entities
            If oEntity.EndingStation < stationStart Or oEntity.StartingStation > stationEnd Then Continue For

            Dim oElement() As Object
            Select Case oEntity.Type
                Case AeccAlignmentEntityType.aeccTangent
                    oElement = New Object() {oEntity.Type, RoundVal(CType(oEntity, AeccAlignmentTangent).Direction * 180 / Math.PI, 4, AeccRoundingType.aeccRoundingNormal)}
                Case AeccAlignmentEntityType.aeccArc
                    Dim oArc As AeccAlignmentArc = oEntity
                    oElement = New Object() {oEntity.Type, TabulPR_DataExtractor.FormatCoordSettings(oArc.CenterEasting), TabulPR_DataExtractor.FormatCoordSettings(oArc.CenterNorthing), TabulPR_DataExtractor.FormatDistSettings(oArc.Radius)}
                Case AeccAlignmentEntityType.aeccSpiral
                    Dim oSpiral As AeccAlignmentSpiral = oEntity
                    oElement = New Object() {oEntity.Type, TabulPR_DataExtractor.FormatDistSettings(oSpiral.A), TabulPR_DataExtractor.FormatDistSettings(If(oSpiral.Curvature = AeccAlignmentSpiralCurvatureType.aeccAlignmentSpiralCurvatureIn, oSpiral.RadiusOut, oSpiral.RadiusIn))}
                Case Else
                    Continue For
            End Select

            Dim oRow(nElementIndex) As Object
            oRow(nStartStationIndex) = oAlignment.GetStationStringWithEquations(oEntity.StartingStation)
            oRow(nEndStationIndex) = oAlignment.GetStationStringWithEquations(oEntity.EndingStation)
            oRow(nStartNorthIndex) = TabulPR_DataExtractor.FormatCoordSettings(oEntity.StartNorthing)
            oRow(nStartEastIndex) = TabulPR_DataExtractor.FormatCoordSettings(oEntity.StartEasting)
            oRow(nEndNorthIndex) = TabulPR_DataExtractor.FormatCoordSettings(oEntity.EndNorthing)
            oRow(nEndEastIndex) = TabulPR_DataExtractor.FormatCoordSettings(oEntity.EndEasting)
            oRow(nLengthIndex) = TabulPR_DataExtractor.FormatDistSettings(oEntity.Length)
            oRow(nElementIndex) = oElement
            nRow += 1
            AlignDataArr.Add(nRow, oRow)
        Next
        Return True
    End Function

End Class
