' Writes a plain-text stream geometry export to a file number the caller has already opened: a
' header with counts and units, a stream network of endpoints and a centerline, and one
' cross-section block per sample line. Every writer only appends lines with PrintLine, so the
' caller controls opening and closing the file and the order of the blocks.
' ExportHECRASSampleLines calls ExportHECRASSampleLine once per sample line in array order and
' passes the array index as the section index. Reach lengths between sections come from the
' previous section's stations, which are kept in the module's public fields, so sections must be
' written in sequence starting at index 0.
Option Strict Off
Option Explicit On

Imports System.IO

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Land.DatabaseServices

Public Module ExportFuncs
    ''' <summary>
    ''' Station of the last section written, rounded to two decimals, which the next section reads
    ''' to get its channel reach length; it needs no reset at index 0 because each call sets it
    ''' before any later call reads it.
    ''' </summary>
    Public PrevStation As Double
    ''' <summary>
    ''' Left and right bank stations of the last section written; they are reset to 0 at section
    ''' index 0, and they stay 0 when banks are off because the locals they copy from start at 0.
    ''' </summary>
    Public PrevLStation As Double
    Public PrevRStation As Double

    ''' <summary>
    ''' Wraps all sample lines in one CROSS-SECTIONS block, writing the alignment name as each
    ''' section's stream ID and the site name as its reach ID; always returns True.
    ''' </summary>
    Function ExportHECRASSampleLines( _
  ByVal FileNumber As Integer, _
  ByVal SampleLineDatasObj() As C3DFuncs.SampleLineData, _
  ByVal ReachAlign As Alignment, _
  ByVal AlignName As String, _
  ByVal SiteName As String, _
  ByVal CurTransaction As OpenCloseTransaction _
) As Boolean

        Dim SampleLineIdx As Integer

        PrintLine(FileNumber, "BEGIN CROSS-SECTIONS:")
        PrintLine(FileNumber)

        ' The loop index becomes the section index, so the first element resets the bank-station
        ' state and gets no reach-length line.
        For SampleLineIdx = 0 To SampleLineDatasObj.Length - 1
            ExportHECRASSampleLine( _
              FileNumber, _
              SampleLineDatasObj(SampleLineIdx), _
              ReachAlign, _
              AlignName, _
              SiteName, _
              SampleLineIdx, _
              CurTransaction _
            )
        Next

        PrintLine(FileNumber, "END CROSS-SECTIONS:")
        PrintLine(FileNumber)

        Return True

    End Function

    Function ExportHECRASSampleLine( _
  ByVal FileNumber As Integer, _
  ByVal SampleLineDataObj As C3DFuncs.SampleLineData, _
  ByVal ReachAlign As Alignment, _
  ByVal StreamId As String, _
  ByVal ReachId As String, _
  ByVal SectionIdx As Integer, _
  ByVal CurTransaction As OpenCloseTransaction _
) As Boolean

        Dim LBP As Double
        Dim RBP As Double

        Dim LStation As Double
        Dim RStation As Double

        Dim VertexIdx As Integer

        Dim SectionPointLoc As C3DFuncs.SectionPointLocation

        Dim RSta As Double

        Dim RLS As String

        Dim Northing As Double
        Dim Easting As Double

        Dim PointCount As Integer

        PrintLine(FileNumber)
        PrintLine(FileNumber, "CROSS-SECTION:")
        PrintLine(FileNumber)

        PrintLine(FileNumber, "STREAM ID: " + StreamId)
        PrintLine(FileNumber, "REACH ID: " + ReachId)

        ' The station is rounded to two decimals, e.g. 1234.5678 becomes 1234.57, and this rounded
        ' value is also what the next section's reach length is measured from.
        RSta = Math.Round(SampleLineDataObj.m_Station, 2)
        PrintLine(FileNumber, "STATION: " + RSta.ToString)

        ' Clears bank stations left over from any earlier call, so a new sequence of sections
        ' starts from zero.
        If SectionIdx = 0 Then
            PrevLStation = 0.0
            PrevRStation = 0.0
        End If

        If C3DFuncs.IsUsingBanks Then
            ' CreateBanks fills the bank positions and bank stations through its ByRef arguments;
            ' the positions are printed to three decimals.
            C3DFuncs.CreateBanks(ReachAlign, SampleLineDataObj, LBP, RBP, LStation, RStation)

            PrintLine(FileNumber, "BANK POSITIONS: " & System.Math.Round(LBP, 3) & ", " & System.Math.Round(RBP, 3))
        End If

        ' Reach lengths are distances from the previous section, so the first section has none;
        ' e.g. a previous station of 100 and this one at 150.25 give a channel length of 50.25,
        ' and without banks that same value is repeated for the left and right lengths.
        If SectionIdx > 0 Then
            RLS = System.Math.Abs((RSta - PrevStation)).ToString
            If C3DFuncs.IsUsingBanks Then
                PrintLine(FileNumber, "REACH LENGTHS: " & System.Math.Abs((LStation - PrevLStation)) & ", " & RLS & ", " & System.Math.Abs((RStation - PrevRStation)))
            Else
                PrintLine(FileNumber, "REACH LENGTHS: " & RLS & ", " & RLS & ", " & RLS)
            End If
        End If

        ' Saved only after the lengths are printed, so the next call compares against this
        ' section.
        PrevStation = RSta
        PrevLStation = LStation
        PrevRStation = RStation

        PrintLine(FileNumber)
        PrintLine(FileNumber, "CUT LINE:")

        ' The cut line lists the sample line's own vertices, X then Y.
        For VertexIdx = 0 To SampleLineDataObj.m_Vertices.Count - 1
            PrintLine(FileNumber, CStr(SampleLineDataObj.m_Vertices(VertexIdx).m_X) + ", " + CStr(SampleLineDataObj.m_Vertices(VertexIdx).m_Y))
        Next

        PrintLine(FileNumber)
        PrintLine(FileNumber, "SURFACE LINE:")

        Northing = -1.0
        Easting = -1.0

        PointCount = SampleLineDataObj.m_Section.m_Points.Count
        ' Each section point's offset is turned into map coordinates by the alignment at this
        ' sample line's unrounded station, then written with the point's elevation; the two
        ' coordinates are written in the order PointLocation fills them.
        For Each SectionPointLoc In SampleLineDataObj.m_Section.m_Points
            ReachAlign.PointLocation(SampleLineDataObj.m_Station, SectionPointLoc.m_Offset, Northing, Easting)
            PrintLine(FileNumber, CStr(Northing) + ", " + CStr(Easting) + ", " + CStr(SectionPointLoc.m_Elevation))
        Next

        PrintLine(FileNumber)
        PrintLine(FileNumber, "END:")

        PrintLine(FileNumber)

        Return True

    End Function

    ''' <summary>
    ''' The header always names one reach plus the given cross-section count, and takes its units
    ''' text from C3DFuncs.GetUnitsString.
    ''' </summary>
    Function ExportHECRASHeader(ByVal FileNumber As Integer, ByVal StreamId As String, ByVal SampleLineCount As Integer) As Boolean

        PrintLine(FileNumber, StreamId)

        PrintLine(FileNumber)

        PrintLine(FileNumber, "BEGIN HEADER:")

        PrintLine(FileNumber)
        PrintLine(FileNumber, "NUMBER OF REACHES: 1")
        PrintLine(FileNumber, "NUMBER OF CROSS-SECTIONS: " + CStr(SampleLineCount))
        PrintLine(FileNumber, "UNITS: " + C3DFuncs.GetUnitsString())
        PrintLine(FileNumber)

        PrintLine(FileNumber, "END HEADER:")
        PrintLine(FileNumber)

        Return True

    End Function

    ''' <summary>
    ''' ReachCoords is read as consecutive groups of four values: the first three of each group go
    ''' out as an endpoint and all four as a centerline row. For a reversed alignment the groups are
    ''' walked from last to first, while the values inside each group keep their order.
    ''' </summary>
    Function ExportHECRASStreamNetwork(ByVal FileNumber As Integer, ByVal StreamId As String, ByVal isAlignReversed As Boolean, ByVal ReachId As String, ByRef ReachCoords As Double(), ByVal StartSta As Double) As Boolean
        Dim maxReachSta As Double = ReachCoords(UBound(ReachCoords) - 1)

        Dim nodeIdx As Integer
        Dim reachIdx As Integer

        PrintLine(FileNumber, "BEGIN STREAM NETWORK:")

        Dim NodeId As Integer
        NodeId = 1
        If Not isAlignReversed Then
            ' Node IDs run 1 to n in output order, e.g. eight values give endpoints 1 and 2.
            For nodeIdx = 0 To UBound(ReachCoords) Step 4
                PrintLine(FileNumber, "Endpoint: " & ReachCoords(nodeIdx) & ", " _
                          & ReachCoords(nodeIdx + 1) & ", " & ReachCoords(nodeIdx + 2) & ", " & NodeId)
                NodeId += 1
            Next
        Else
            ' Starting at the last index and stepping back by four, nodeIdx sits on a group's
            ' fourth value, so the group spans nodeIdx-3 to nodeIdx; this needs the array length
            ' to be a multiple of four.
            For nodeIdx = UBound(ReachCoords) To 0 Step -4
                PrintLine(FileNumber, "Endpoint: " & ReachCoords(nodeIdx - 3) & ", " _
                          & ReachCoords(nodeIdx - 2) & ", " & ReachCoords(nodeIdx - 1) & ", " & NodeId)
                NodeId += 1
            Next
        End If
        PrintLine(FileNumber)

        PrintLine(FileNumber, "REACH:")
        PrintLine(FileNumber)

        PrintLine(FileNumber, "STREAM ID: " + StreamId)
        PrintLine(FileNumber, "REACH ID: " + ReachId)

        PrintLine(FileNumber, "FROM POINT: 1")
        ' NodeId has ended one past the last endpoint, so this names the last endpoint, which
        ' equals the number of groups.
        PrintLine(FileNumber, "TO POINT: " & NodeId - 1)
        PrintLine(FileNumber)

        PrintLine(FileNumber, "CENTERLINE:")
        If Not isAlignReversed Then
            For reachIdx = 0 To UBound(ReachCoords) Step 4
                PrintLine(FileNumber, ReachCoords(reachIdx) & ", " _
                    & ReachCoords(reachIdx + 1) & ", " & ReachCoords(reachIdx + 2) & ", " & ReachCoords(reachIdx + 3))
                NodeId += 1
            Next
        Else
            For reachIdx = UBound(ReachCoords) To 0 Step -4
                PrintLine(FileNumber, ReachCoords(reachIdx - 3) & ", " _
                    & ReachCoords(reachIdx - 2) & ", " & ReachCoords(reachIdx - 1) & ", " & ReachCoords(reachIdx))
            Next
        End If

        PrintLine(FileNumber, "END:")
        PrintLine(FileNumber)

        PrintLine(FileNumber, "END STREAM NETWORK:")
        PrintLine(FileNumber)

        Return True

    End Function
End Module
