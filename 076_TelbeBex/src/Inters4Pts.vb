Option Explicit On
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Runtime
Imports Autodesk.Civil.Roadway
Imports Autodesk.Civil.Roadway.DatabaseServices
Imports Autodesk.Civil.Land
Imports Autodesk.Civil.Land.DatabaseServices


Public Class Inters4Pts
  Inherits SATemplate

  '*********************************************************
  'Created by Extensions wizard
  '   Subassembly Inters4Pts
  '   Project Name C3DStockSubassembliesFra
  'Creation Date 08/22/2008
  '*********************************************************
  'Description
  ' determines the position of an intersection point between
  ' two segments.
  ' Each segment AB or CD is passing in one or both of the
  ' two benchmarks.
  '*********************************************************

  '********************************************************************************************
  'DEFAULT VALUES
  '*** Strings
  Private Const Seg1PtExtremCodeDefault As String = ""
  '*** Doubles
  Private Const Seg1SlopeDefault As Double = -1.0#
  '*** Long integers
  Private Const Seg1OmitLinkDefault As Integer = 0
  '*** Strings
  Private Const Seg1LinkCodeDefault As String = ""
  '*** Strings
  Private Const Seg2PtOriginCodeDefault As String = ""
  '*** Doubles
  Private Const Seg2PtOriginDxDefault As Double = 0.0#
  Private Const Seg2PtOriginDzDefault As Double = -0.4
  '*** Strings
  Private Const Seg2PtExtremCodeDefault As String = ""
  '*** Doubles
  Private Const Seg2SlopeDefault As Double = 1.0#
  '*** Long integers
  Private Const Seg2OmitLinkDefault As Integer = 0
  '*** Strings
  Private Const Seg2LinkCodeDefault As String = ""
  '*** Strings
  Private Const CodePointDefault As String = ""

  '********************************************************************************************
  'This function defines the input parameters with their default values.
  '********************************************************************************************
#Region "GetInputParameters"
  ''' <summary>
  ''' Every name registered here must match the name that DrawImplement reads back, because a failed
  ''' read there quietly uses the constant instead. Slopes are ratios of rise over run, not angles.
  ''' An OmitLink value of 0 draws that link, and any other value skips it.
  ''' </summary>
  Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    MyBase.GetInputParametersImplement(corridorState)

    Dim ParamsString As ParamStringCollection = corridorState.ParamsString
    Dim ParamsLong As ParamLongCollection = corridorState.ParamsLong
    Dim ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble

    ParamsString.Add("Seg1PtExtremCode", Seg1PtExtremCodeDefault)
    ParamsDouble.Add("Seg1SlopeRef", Seg1SlopeDefault)
    ParamsLong.Add("Seg1OmitLink", Seg1OmitLinkDefault)
    ParamsString.Add("Seg1LinkCode", Seg1LinkCodeDefault)
    ParamsString.Add("Seg2PtOriginCode", Seg2PtOriginCodeDefault)
    ParamsDouble.Add("Seg2PtOriginDx", Seg2PtOriginDxDefault)
    ParamsDouble.Add("Seg2PtOriginDz", Seg2PtOriginDzDefault)
    ParamsString.Add("Seg2PtExtremCode", Seg2PtExtremCodeDefault)
    ParamsDouble.Add("Seg2SlopeRef", Seg2SlopeDefault)
    ParamsLong.Add("Seg2OmitLink", Seg2OmitLinkDefault)
    ParamsString.Add("Seg2LinkCode", Seg2LinkCodeDefault)
    ParamsString.Add("CodePoint", CodePointDefault)
  End Sub
#End Region

  '********************************************************************************************
  'This function defines the output parameters.
  '********************************************************************************************
#Region "GetOutputParameters"
  ''' <summary>
  ''' Declares the four outputs with zero placeholders; DrawImplement adds them again with the
  ''' computed origin and crossing values.
  ''' </summary>
  Protected Overrides Sub GetOutputParametersImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    MyBase.GetOutputParametersImplement(corridorState)

    Dim ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble
    Dim ParamDouble As IParam

    ParamDouble = ParamsDouble.Add("Begin Offset", 0.0#)
    ParamDouble.DisplayName = "3980"
    If ParamDouble IsNot Nothing Then ParamDouble.Access = ParamAccessType.Output
    ParamDouble = ParamsDouble.Add("Begin Elevation", 0.0#)
    ParamDouble.DisplayName = "3981"
    If ParamDouble IsNot Nothing Then ParamDouble.Access = ParamAccessType.Output
    ParamDouble = ParamsDouble.Add("End Offset", 0.0#)
    ParamDouble.DisplayName = "3982"
    If ParamDouble IsNot Nothing Then ParamDouble.Access = ParamAccessType.Output
    ParamDouble = ParamsDouble.Add("End Elevation", 0.0#)
    ParamDouble.DisplayName = "3983"
    If ParamDouble IsNot Nothing Then ParamDouble.Access = ParamAccessType.Output

  End Sub
#End Region

  '********************************************************************************************
  'This function builds the model.
  'To accomplish this, various methods and properties of the following objects may be used:
  'CorridorState, Point, PointCollection, Link, LinkCollection, Shape, ShapeCollection
  '********************************************************************************************
#Region "Draw"
  Protected Overrides Sub DrawImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    Dim AlignID As ObjectId
    Dim ParamsString As ParamStringCollection = corridorState.ParamsString
    Dim ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble
    Dim ParamsLong As ParamLongCollection = corridorState.ParamsLong

    '*** Input parameters
    'Points extremum of segment 1
    Dim Seg1PtExtremCode As String
    ' Each read is wrapped so that any exception falls back to the matching default constant.
    Try
      Seg1PtExtremCode = ParamsString.Value("Seg1PtExtremCode")
    Catch
      Seg1PtExtremCode = Seg1PtExtremCodeDefault
    End Try
    ' Marked point names are upper-cased before they are used in lookups.
    Seg1PtExtremCode = UCase(Seg1PtExtremCode)
    'Link slope of segment 1
    Dim Seg1SlopeRef As Double
    Try
      Seg1SlopeRef = ParamsDouble.Value("Seg1SlopeRef")
    Catch
      Seg1SlopeRef = Seg1SlopeDefault
    End Try
    Dim Seg1OmitLink As Long
    Try
      Seg1OmitLink = ParamsLong.Value("Seg1OmitLink")
    Catch
      Seg1OmitLink = Seg1OmitLinkDefault
    End Try
    Dim Seg1LinkCode As String
    Try
      Seg1LinkCode = ParamsString.Value("Seg1LinkCode")
    Catch
      Seg1LinkCode = Seg1LinkCodeDefault
    End Try
    Dim Seg2PtOriginCode As String
    Try
      Seg2PtOriginCode = ParamsString.Value("Seg2PtOriginCode")
    Catch
      Seg2PtOriginCode = Seg2PtOriginCodeDefault
    End Try
    Seg2PtOriginCode = UCase(Seg2PtOriginCode)

    Dim Seg2PtOriginDx As Double
    Try
      Seg2PtOriginDx = ParamsDouble.Value("Seg2PtOriginDx")
    Catch
      Seg2PtOriginDx = Seg2PtOriginDxDefault
    End Try

    Dim Seg2PtOriginDz As Double
    Try
      Seg2PtOriginDz = ParamsDouble.Value("Seg2PtOriginDz")
    Catch
      Seg2PtOriginDz = 0.0#
    End Try

    Dim Seg2PtExtremCode As String
    Try
      Seg2PtExtremCode = ParamsString.Value("Seg2PtExtremCode")
    Catch
      Seg2PtExtremCode = Seg2PtExtremCodeDefault
    End Try
    Seg2PtExtremCode = UCase(Seg2PtExtremCode)
    Dim Seg2SlopeRef As Double
    Try
      Seg2SlopeRef = ParamsDouble.Value("Seg2SlopeRef")
    Catch
      Seg2SlopeRef = Seg2SlopeDefault
    End Try
    Dim Seg2OmitLink As Long
    Try
      Seg2OmitLink = ParamsLong.Value("Seg2OmitLink")
    Catch
      Seg2OmitLink = Seg2OmitLinkDefault
    End Try
    Dim Seg2LinkCode As String
    Try
      Seg2LinkCode = ParamsString.Value("Seg2LinkCode")
    Catch
      Seg2LinkCode = Seg2LinkCodeDefault
    End Try
    Dim CodePoint As String
    Try
      CodePoint = ParamsString.Value("CodePoint")
    Catch
      CodePoint = CodePointDefault
    End Try
    ' Upper-cased so that the crossing point's code is stored in upper case; the link codes are
    ' not changed.
    CodePoint = UCase(CodePoint)

    '*** Others variables
    Dim Seg1Slope As Double
    Dim Seg2Slope As Double
    ' Index 0 holds the offset and index 1 the elevation; index 2 stays zero and the intersection
    ' never reads it.
    Dim Vertex0() As Double
    Dim Vertex1() As Double
    Dim VertexRes() As Double
    Dim Verif As Boolean

    'initialized
    Seg1Slope = Seg1SlopeRef
    Seg2Slope = Seg2SlopeRef

    'Memory allocation for PointsTable
    ReDim Vertex0(2)
    ReDim Vertex1(2)
    ReDim VertexRes(2)

    'Array of points and links created
    Dim PointsList(1) As Point
    Dim CreatedLink1 As Link
    Dim CreatedLink2 As Link

    Dim CodeList1 As String()
    Dim CodeList2 As String()

    Dim ptColl As PointCollection
    Dim linkColl As LinkCollection

    'To retrieve the points selected
    Dim Point1Ref As ParamPoint
    Dim Point2Ref As ParamPoint

    Dim PointOrigin As PointInMem

    Dim ValueParam As IParam

    CreatedLink1 = Nothing
    CreatedLink2 = Nothing
    ptColl = corridorState.Points
    linkColl = corridorState.Links
    Dim index1 As Integer
    ' Splitting an empty string gives one empty element, so each code loop below still runs once.
    CodeList1 = Split(Seg1LinkCode, ",")
    CodeList2 = Split(Seg2LinkCode, ",")
    PointOrigin = New PointInMem()
    PointOrigin.Offset = 0.0#
    PointOrigin.Elevation = 0.0#
    Vertex1(0) = Seg2PtOriginDx
    Vertex1(1) = Seg2PtOriginDz
    Vertex1(2) = 0.0#

    Dim StationAlignment As Double
    Dim OffsetAlignment As Double
    Dim Elevation As Double

    If corridorState.Mode <> CorridorMode.Layout Then
      ' This call sits outside the Try below. It fills AlignID and PointOrigin, which every later
      ' conversion uses.
      Utilities.GetAlignmentAndOrigin(corridorState, AlignID, PointOrigin)

      Dim Align As Alignment

      Dim transMan As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
      Align = Nothing
      Try
        'Segment 1
        'Get the marked point
        Point1Ref = Utilities.GetMarkedPoint(Seg1PtExtremCode, corridorState)

        Align = DirectCast(transMan.GetObject(AlignID, OpenMode.ForRead), Alignment)
        ' StationOffset turns the marked point's location into an offset from this alignment.
        ' Subtracting PointOrigin below makes that offset relative to the subassembly origin.
        Align.StationOffset(Point1Ref.Station, Point1Ref.Offset, StationAlignment, OffsetAlignment)
        ' Tan of Atan2(dy, dx) equals dy/dx. For example, a point 4 to the right and 2 below the
        ' origin gives a slope of -0.5. When dx is 0, the result is a very large slope instead of
        ' a division by zero.
        Elevation = Point1Ref.Elevation
        'Calculation of segment slope
        Seg1Slope = Math.Tan(Math.Atan2(Elevation - PointOrigin.Elevation, OffsetAlignment - PointOrigin.Offset))

        'Segment 2
        'Get the marked points
        Point2Ref = Utilities.GetMarkedPoint(Seg2PtOriginCode, corridorState)

        Align = DirectCast(transMan.GetObject(AlignID, OpenMode.ForRead), Alignment)
        Align.StationOffset(Point2Ref.Station, Point2Ref.Offset, StationAlignment, OffsetAlignment)
        Elevation = Point2Ref.Elevation
        Vertex1(0) = OffsetAlignment - PointOrigin.Offset
        Vertex1(1) = Elevation - PointOrigin.Elevation
        Vertex1(2) = 0.0#
        'Get the marked points
        Point2Ref = Utilities.GetMarkedPoint(Seg2PtExtremCode, corridorState)

        Align = DirectCast(transMan.GetObject(AlignID, OpenMode.ForRead), Alignment)
        Align.StationOffset(Point2Ref.Station, Point2Ref.Offset, StationAlignment, OffsetAlignment)
        Elevation = Point2Ref.Elevation
        'Calculation of segment slope
        Seg2Slope = Math.Tan(Math.Atan2(Elevation - PointOrigin.Elevation - Vertex1(1),
        OffsetAlignment - PointOrigin.Offset - Vertex1(0)))
      Catch
      End Try
    End If

    'Calculation of segment 1 extremum, intermediate computed
    Vertex0(0) = 0.0#
    Vertex0(1) = 0.0#
    Vertex0(2) = 0.0#
    Verif = CalculateIntersection(Vertex0(0), Vertex0(1), Seg1Slope,
    Vertex1(0), Vertex1(1), Seg2Slope,
    VertexRes(0), VertexRes(1))

    ' When the slopes are nearly parallel, the error is recorded and the routine exits before
    ' adding any point, link or output value.
    If Verif = False Then
      Utilities.RecordError(corridorState, CorridorError.GeometryTooComplicated,
      "Les 2 segments ne s'intersectent pas", "Inters4Pts")
      Exit Sub
    Else
      'Creation of points
      PointsList(0) = ptColl.Add(Vertex0(0), Vertex0(1), "")
      ' Only the crossing point carries CodePoint; the two start points have no code.
      PointsList(1) = ptColl.Add(VertexRes(0), VertexRes(1), CodePoint)

      'Segment 1
      If Seg1OmitLink = 0 Then
        ' Link 1 runs from the origin to the crossing point. Codes are added one at a time, and a
        ' code that throws is skipped while the rest are still added.
        CreatedLink1 =
        linkColl.Add(PointsList, "")
        For index1 = 0 To UBound(CodeList1, 1)
          Try
            CreatedLink1.Codes.Add(CodeList1(index1))
          Catch
          End Try
        Next index1
      End If
      'Segment 2
      PointsList(0) = ptColl.Add(Vertex1(0), Vertex1(1), "")

      If Seg2OmitLink = 0 Then
        CreatedLink2 =
        linkColl.Add(PointsList, "")
        For index1 = 0 To UBound(CodeList2, 1)
          Try
            CreatedLink2.Codes.Add(CodeList2(index1))
          Catch
          End Try
        Next index1
      End If
    End If

    'Value for IP3.0
    ValueParam = ParamsDouble.Add("Begin Offset", PointOrigin.Offset)
    If ValueParam IsNot Nothing Then
      ValueParam.DisplayName = "3980"
      ValueParam.Access = ParamAccessType.Output
    End If

    ' The Begin values are the subassembly origin's offset and elevation relative to the
    ' alignment, and both are zero in layout mode.
    ValueParam = ParamsDouble.Add("Begin Elevation", PointOrigin.Elevation)
    If ValueParam IsNot Nothing Then
      ValueParam.DisplayName = "3981"
      ValueParam.Access = ParamAccessType.Output
    End If

    ' The End values come from the crossing point that was added to the collection.
    ValueParam = ParamsDouble.Add("End Offset", PointsList(1).Offset)
    If ValueParam IsNot Nothing Then
      ValueParam.DisplayName = "3982"
      ValueParam.Access = ParamAccessType.Output
    End If
    ValueParam = ParamsDouble.Add("End Elevation", PointsList(1).Elevation)
    If ValueParam IsNot Nothing Then
      ValueParam.DisplayName = "3983"
      ValueParam.Access = ParamAccessType.Output
    End If
  End Sub
#End Region

  '********************************************************************************************
  'This function realized the intersection between 2 segment defined by their slope and their
  'origin points:
  ' Segment 1 (x1, y1, slope1), Segment 2 (x2, y2, slope2)
  ' x1 = y1 = 0 with slope1
  ' x2 = Seg2PtOriginDx, y2 = Seg2PtOriginDz with slope2
  'return value: Result of the intersection point
  '********************************************************************************************
  Public Function CalculateIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal s1 As Double,
  ByVal x2 As Double, ByVal y2 As Double, ByVal s2 As Double,
  ByRef xRes As Double, ByRef yRes As Double) As Boolean
    Dim b1 As Double
    Dim b2 As Double

    ' Returns True unless the two slopes differ by less than 0.00001. On False, xRes and yRes are
    ' left as the caller passed them.
    CalculateIntersection = True

    'Verification that the 2 segments are not parallel
    If Math.Abs(s1 - s2) < (0.00001) Then
      CalculateIntersection = False
      Exit Function
    End If

    ' Each line is written as y = s*x + b through its start point, and setting s1*x + b1 equal to
    ' s2*x + b2 gives x. With the defaults, b1 = 0 and b2 = -0.4, so x = -0.4 / (-1 - 1) = 0.2 and
    ' y = -0.2.
    b1 = y1 - s1 * x1
    b2 = y2 - s2 * x2

    xRes = (b2 - b1) / (s1 - s2)
    yRes = s1 * xRes + b1

  End Function

End Class
