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
''' Draws one link of length LengthLink from the origin (0, 0). It runs along the line toward
''' a marked point, or at SlopeRef in layout mode. The end point carries CodePoint and the link
''' carries each of SurfaceCodes.
''' </summary>
Public Class Link2PtsDist
  Inherits SATemplate

  '*********************************************************
  'Created by Extensions wizard
  '  Subassembly Link2PtsDist
  '  Project Name C3DStockSubassembliesFra
  'Creation Date 07/29/2008
  '*********************************************************
  'Description
  ' constructs a link in the segment orientate of
  '  a reference with a length defined
  '*********************************************************

  '********************************************************************************************
  'DEFAULT VALUES
  '*** Strings
  Private Const MarkedPointNameDefault As String = ""
  Private Const CodePointDefault As String = ""
  '*** Strings
  Private Const SurfaceCodesDefault As String = "Top,Datum"
  '*** Long integers
  Private Const OmitLinkDefault As Integer = 0
  '*** Doubles
  Private Const LengthLinkDefault As Double = 1.0#
  '*** Doubles
  Private Const SlopeRefDefault As Double = 1.0#


  '********************************************************************************************
  'This function defines the input parameters with their default values.
  '********************************************************************************************
#Region "GetInputParameters"
  Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    MyBase.GetInputParametersImplement(corridorState)

    Dim ParamsString As ParamStringCollection = corridorState.ParamsString
    Dim ParamsLong As ParamLongCollection = corridorState.ParamsLong
    Dim ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble

    ParamsString.Add("MarkedPointName", MarkedPointNameDefault)
    ParamsString.Add("CodePoint", CodePointDefault)
    ParamsString.Add("SurfaceCodes", SurfaceCodesDefault)
    ParamsLong.Add("OmitLink", OmitLinkDefault)
    ParamsDouble.Add("LengthLink", LengthLinkDefault)
    ParamsDouble.Add("SlopeRef", SlopeRefDefault)

  End Sub
#End Region

  '********************************************************************************************
  'This function defines the output parameters.
  '********************************************************************************************
#Region "GetOutputParameters"
  Protected Overrides Sub GetOutputParametersImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    MyBase.GetOutputParametersImplement(corridorState)

    Dim ParamDouble As IParam
    Dim ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble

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
    'input & output parameters
    Dim ParamsString As ParamStringCollection = corridorState.ParamsString
    Dim ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble
    Dim ParamsLong As ParamLongCollection = corridorState.ParamsLong
    Dim CodePoint As String
    'input parameters
    Dim MarkedPointName As String
    Try
      ' Unlike Inters4Pts, the name and CodePoint are used as entered, with no upper-casing.
      MarkedPointName = ParamsString.Value("MarkedPointName")
    Catch
      MarkedPointName = MarkedPointNameDefault
    End Try

    Try
      CodePoint = ParamsString.Value("CodePoint")
    Catch
      CodePoint = CodePointDefault
    End Try

    Dim SurfaceCodes As String
    Try
      SurfaceCodes = ParamsString.Value("SurfaceCodes")
    Catch
      SurfaceCodes = SurfaceCodesDefault
    End Try
    Dim OmitLink As Long
    Try
      OmitLink = ParamsLong.Value("OmitLink")
    Catch
      OmitLink = OmitLinkDefault
    End Try
    Dim LengthLink As Double
    Try
      LengthLink = ParamsDouble.Value("LengthLink")
    Catch
      LengthLink = LengthLinkDefault
    End Try
    Dim SlopeRef As Double
    Try
      SlopeRef = ParamsDouble.Value("SlopeRef")
    Catch
      SlopeRef = SlopeRefDefault
    End Try

    'others variable
    Dim LinkAngle As Double
    Dim PointCoord0() As Double
    Dim PointCoord1() As Double
    'array of points and links created
    Dim PointsList(1) As Point
    Dim CreatedLink As Link
    Dim ptColl As PointCollection
    Dim linkColl As LinkCollection
    'to retrieve the points selected
    Dim MarkedPoint As ParamPoint
    Dim AxisPoints() As String
    Dim i As Integer


    Dim PointOrigin As PointInMem
    'for IP3.0
    Dim ValueParam As IParam

    ' The direction of SlopeRef stays in use in layout mode, and also when the marked point lookup
    ' or the alignment read throws; it points right.
    LinkAngle = Math.Atan(SlopeRef)
    '*** Memory allocation
    ReDim PointCoord0(2)
    CreatedLink = Nothing

    ptColl = corridorState.Points
    linkColl = corridorState.Links
    ' The default "Top,Datum" gives two link codes. An empty string gives one empty code.
    AxisPoints = Split(SurfaceCodes, ",")

    PointOrigin = New PointInMem()
    PointOrigin.Offset = 0.0#
    PointOrigin.Elevation = 0.0#

    Dim StationAlignment As Double
    Dim OffsetAlignment As Double
    Dim Elevation As Double

    If corridorState.Mode <> CorridorMode.Layout Then
      Utilities.GetAlignmentAndOrigin(corridorState, AlignID, PointOrigin)
      Try
        'Get the marked point
        MarkedPoint = Utilities.GetMarkedPoint(MarkedPointName, corridorState)

        Dim Align As Alignment

        Dim transMan As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager

        Align = Nothing
        Align = DirectCast(transMan.GetObject(AlignID, OpenMode.ForRead), Alignment)
        Align.StationOffset(MarkedPoint.Station, MarkedPoint.Offset, StationAlignment, OffsetAlignment)
        Elevation = MarkedPoint.Elevation
        ' The direction toward the marked point, on either side.
        LinkAngle = Math.Atan2(Elevation - PointOrigin.Elevation, OffsetAlignment - PointOrigin.Offset)
      Catch
      End Try
    End If
    PointCoord0(0) = 0.0#
    PointCoord0(1) = 0.0#
    PointCoord0(2) = 0.0#

    'Use Link Maths.
    PointCoord1 = Autodesk.Civil.Utility.PolarPoint(PointCoord0, LinkAngle, LengthLink)

    'Creation of points
    PointsList(0) = ptColl.Add(0.0#, 0.0#, "")
    PointsList(1) = ptColl.Add(PointCoord1(0), PointCoord1(1), CodePoint)

    ' A nonzero OmitLink skips only the link. Both points are still added.
    If OmitLink = 0 Then
      CreatedLink = linkColl.Add(PointsList, "")
      ' Each code is tried on its own, so one failing code does not stop the rest.
      For i = 0 To UBound(AxisPoints, 1)
        Try
          CreatedLink.Codes.Add(AxisPoints(i))
        Catch
        End Try
      Next i
    End If

    'Value for IP3.0
    ValueParam = ParamsDouble.Add("Begin Offset", PointOrigin.Offset)
    If ValueParam IsNot Nothing Then
      ValueParam.DisplayName = "3980"
      ValueParam.Access = ParamAccessType.Output
    End If
    ValueParam = ParamsDouble.Add("Begin Elevation", PointOrigin.Elevation)
    If ValueParam IsNot Nothing Then
      ValueParam.DisplayName = "3981"
      ValueParam.Access = ParamAccessType.Output
    End If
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

End Class
