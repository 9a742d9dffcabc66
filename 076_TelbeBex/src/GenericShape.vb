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


''' <summary>
''' Draws one point for each marked point named in MarkedPointNames, links each point to the one
''' before it, and groups those links into one shape carrying ShapeCodes. No link joins the last
''' point back to the first.
''' </summary>
Public Class GenericShape
  Inherits SATemplate

  '*********************************************************
  'Created by Extensions wizard
  '   Subassembly GenericShape
  '   Project Name C3DStockSubassembliesFra
  'Creation Date 08/12/2008
  '*********************************************************

  '********************************************************************************************
  'DEFAULT VALUES
  '*** Strings
  Private Const MarkedPointNamesDefault As String = ""
  Private Const ShapeCodesDefault As String = ""

#Region "GetInputParameters"
  '********************************************************************************************
  'This function defines the input parameters with their default values.
  '********************************************************************************************
  Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    MyBase.GetInputParametersImplement(corridorState)

    Dim ParamsString As ParamStringCollection = corridorState.ParamsString

    ParamsString.Add("MarkedPointNames", MarkedPointNamesDefault)
    ParamsString.Add("ShapeCodes", ShapeCodesDefault)
  End Sub
#End Region

#Region "Draw"
  '********************************************************************************************
  'This function builds the model.
  'To accomplish this, various methods and properties of the following objects may be used:
  'CorridorState, Point, PointCollection, Link, LinkCollection, Shape, ShapeCollection
  '********************************************************************************************
  Protected Overrides Sub DrawImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    Dim AlignID As ObjectId
    'Input & output parameters
    Dim ParamsString As ParamStringCollection = corridorState.ParamsString

    '*** Input parameters
    Dim MarkedPointNames As String
    Try
      MarkedPointNames = ParamsString.Value("MarkedPointNames")
    Catch
      MarkedPointNames = MarkedPointNamesDefault
    End Try
    Dim ShapeCodes As String
    Try
      ShapeCodes = ParamsString.Value("ShapeCodes")
    Catch
      ShapeCodes = ShapeCodesDefault
    End Try

    '*** Others variables
    'To store the marked point names
    Dim Seg() As String
    Dim Vertices_Number As Integer
    'To retrieve the points selected
    Dim MarkedPoint As ParamPoint
    'To store the points, links and shapes collection
    Dim ptColl As PointCollection
    Dim linkColl As LinkCollection
    Dim shapeColl As ShapeCollection

    Dim Index As Integer

    'Array of points and links created
    Dim PointsList() As Point
    Dim SegmentPointsList() As Point
    Dim CreatedLinks() As Link
    Dim CreatedShape As Shape

    Dim OriginPoint As PointInMem

    Dim Elevation As Double

    Dim StationAlignment As Double
    Dim OffsetAlignment As Double

    ' Names are split on commas and used as written, so a space after a comma stays part of the
    ' name. "A,B,C" gives three points and two links.
    Seg = Split(MarkedPointNames, ",")

    '*** Verify the number of nodes
    Vertices_Number = Seg.GetLength(0)
    ' A single name gives no link, so nothing is drawn. An empty string splits into one empty name
    ' and also stops here.
    If Vertices_Number < 2 Then Exit Sub

    'Initialized the array of links = (Vertices_Number - 1) 
    ReDim PointsList(Vertices_Number - 1)
    ' Two-slot buffer, refilled before each link is added.
    ReDim SegmentPointsList(1)
    ReDim CreatedLinks(Vertices_Number - 2)
    CreatedShape = Nothing

    ptColl = corridorState.Points
    linkColl = corridorState.Links
    shapeColl = corridorState.Shapes

    OriginPoint = New PointInMem()
    OriginPoint.Offset = 0.0#
    OriginPoint.Elevation = 0.0#

    ' In layout mode no points, links or shape are added.
    If corridorState.Mode <> CorridorMode.Layout Then
      Utilities.GetAlignmentAndOrigin(corridorState, AlignID, OriginPoint)
      ' Any exception in this block ends the loop. Points and links already added stay, and the
      ' shape is not made.
      Try
        Dim Align As Alignment

        Dim transMan As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
        Align = Nothing

        For Index = 0 To Vertices_Number - 1
          'Get the marked points
          MarkedPoint = Utilities.GetMarkedPoint(Seg(Index), corridorState)

          Align = DirectCast(transMan.GetObject(AlignID, OpenMode.ForRead), Alignment)
          Align.StationOffset(MarkedPoint.Station, MarkedPoint.Offset, StationAlignment, OffsetAlignment)

          Elevation = MarkedPoint.Elevation

          ' Positions are relative to the origin from GetAlignmentAndOrigin. A marked point at
          ' alignment offset 5.0 and elevation 10.3, with the origin at 2.0, 10.0, is drawn at
          ' 3.0, 0.3.
          PointsList(Index) = ptColl.Add(OffsetAlignment - OriginPoint.Offset,
          Elevation - OriginPoint.Elevation, "")

          ' Link Index-1 joins point Index-1 to point Index, so the links follow the name order.
          If Index > 0 Then
            SegmentPointsList(0) = PointsList(Index - 1)
            SegmentPointsList(1) = PointsList(Index)
            CreatedLinks(Index - 1) = linkColl.Add(SegmentPointsList, "")
          End If
        Next Index

        CreatedShape = shapeColl.Add(CreatedLinks, ShapeCodes)

      Catch
      End Try
    End If

  End Sub
#End Region

End Class
