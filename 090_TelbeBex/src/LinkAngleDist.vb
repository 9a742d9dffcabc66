' Builds a corridor subassembly that places one point a set distance from the origin, turned by a
' set angle from a reference direction, and can join the origin and that point with a coded link.
' GetInputParametersImplement registers the input parameters and their defaults, and DrawImplement
' reads them back, falling back to the same constants for any value it cannot read. The reference
' direction comes from the SlopeRef slope. Outside layout mode it is replaced by the direction
' toward a marked point when that lookup succeeds. DrawImplement then writes the begin and end
' positions into the four outputs that GetOutputParametersImplement declares.
Option Explicit On

Imports System.Math
Imports Autodesk.Civil
Imports Autodesk.Civil.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class LinkAngleDist
  Inherits SATemplate

  ''' <summary>
  ''' These defaults serve both parameter registration and the fallbacks in DrawImplement, so a
  ''' change here affects both. AngleDefault is a right angle in radians, and SlopeRefDefault of -1
  ''' gives a reference direction of -45 degrees.
  ''' </summary>
  Const MarkedPointNameDefault As String = ""
  Const CodePointDefault As String = ""
  Const SurfaceCodesDefault As String = "Top,Datum"
  Const OmitLinkDefault As Integer = 0
  Const AngleDefault As Double = PI / 2
  Const LengthLinkDefault As Double = 1.0
  Const SlopeRefDefault As Double = -1.0

  ''' <summary>
  ''' The keys registered here must match the keys read in DrawImplement exactly, because a key that
  ''' cannot be read there quietly falls back to its default.
  ''' </summary>
  Protected Overrides Sub GetInputParametersImplement(corridorState As CorridorState)
    MyBase.GetInputParametersImplement(corridorState)

    Dim corridorStateParamsString As ParamStringCollection = CType(corridorState.ParamsString, ParamStringCollection)
    Dim corridorStateParamsLong As ParamLongCollection = CType(corridorState.ParamsLong, ParamLongCollection)
    Dim corridorStateParamsDouble As ParamDoubleCollection = CType(corridorState.ParamsDouble, ParamDoubleCollection)

    corridorStateParamsString.Add("MarkedPointName", MarkedPointNameDefault)
    corridorStateParamsString.Add("CodePoint", CodePointDefault)
    corridorStateParamsString.Add("SurfaceCodes", SurfaceCodesDefault)
    corridorStateParamsLong.Add("OmitLink", OmitLinkDefault)
    corridorStateParamsDouble.Add("AngleFromSeg", AngleDefault)
    corridorStateParamsDouble.Add("LengthLink", LengthLinkDefault)
    corridorStateParamsDouble.Add("SlopeRef", SlopeRefDefault)
  End Sub

  ''' <summary>
  ''' Declares the four outputs with zero values. DrawImplement adds them again under the same names
  ''' and display names, this time with computed values.
  ''' </summary>
  Protected Overrides Sub GetOutputParametersImplement(corridorState As CorridorState)
    MyBase.GetOutputParametersImplement(corridorState)

    Dim corridorStateParamsDouble As ParamDoubleCollection = CType(corridorState.ParamsDouble, ParamDoubleCollection)
    Dim corridorStateParam As IParam

    corridorStateParam = corridorStateParamsDouble.Add("Begin Offset", 0.0)
    corridorStateParam.DisplayName = "3980"
    If corridorStateParam IsNot Nothing Then corridorStateParam.Access = ParamAccessType.Output
    corridorStateParam = corridorStateParamsDouble.Add("Begin Elevation", 0.0)
    corridorStateParam.DisplayName = "3981"
    If corridorStateParam IsNot Nothing Then corridorStateParam.Access = ParamAccessType.Output
    corridorStateParam = corridorStateParamsDouble.Add("End Offset", 0.0)
    corridorStateParam.DisplayName = "3982"
    If corridorStateParam IsNot Nothing Then corridorStateParam.Access = ParamAccessType.Output
    corridorStateParam = corridorStateParamsDouble.Add("End Elevation", 0.0)
    corridorStateParam.DisplayName = "3983"
    If corridorStateParam IsNot Nothing Then corridorStateParam.Access = ParamAccessType.Output
  End Sub

  Protected Overrides Sub DrawImplement(corridorState As CorridorState)
    Dim corridorStateParamsString As ParamStringCollection = CType(corridorState.ParamsString, ParamStringCollection)
    Dim corridorStateParamsDouble As ParamDoubleCollection = CType(corridorState.ParamsDouble, ParamDoubleCollection)
    Dim corridorStateParamsLong As ParamLongCollection = CType(corridorState.ParamsLong, ParamLongCollection)

    Dim markedPointName As String = Nothing
    Dim codePoint As String = Nothing
    Dim surfaceCodes As String = Nothing
    Dim omitLink As Long = Nothing
    Dim angleFromSeg As Double = Nothing
    Dim lengthLink As Double = Nothing
    Dim slopeRef As Double = Nothing

    ' Each read has its own Try, so a missing or unreadable parameter resets only that one value
    ' to its default.
    Try
      markedPointName = corridorStateParamsString.Value("MarkedPointName")
    Catch
      markedPointName = MarkedPointNameDefault
    End Try
    Try
      codePoint = corridorStateParamsString.Value("CodePoint")
    Catch
      codePoint = CodePointDefault
    End Try
    Try
      surfaceCodes = corridorStateParamsString.Value("SurfaceCodes")
    Catch
      surfaceCodes = SurfaceCodesDefault
    End Try
    Try
      omitLink = corridorStateParamsLong.Value("OmitLink")
    Catch
      omitLink = OmitLinkDefault
    End Try
    Try
      angleFromSeg = corridorStateParamsDouble.Value("AngleFromSeg")
    Catch
      angleFromSeg = AngleDefault
    End Try
    Try
      lengthLink = corridorStateParamsDouble.Value("LengthLink")
    Catch
      lengthLink = LengthLinkDefault
    End Try
    Try
      slopeRef = corridorStateParamsDouble.Value("SlopeRef")
    Catch
      slopeRef = SlopeRefDefault
    End Try

    Dim pt(2) As Double
    Dim newPoint() As Double
    Dim newPoints(1) As Point
    Dim newLink As Link = Nothing
    Dim points As PointCollection = corridorState.Points
    Dim links As LinkCollection = corridorState.Links
    ' Codes are split on commas without trimming, so a space after a comma stays in the code name.
    ' The default yields two codes, "Top" and "Datum".
    Dim codes() As String = Split(surfaceCodes, ",")
    Dim paramPoint As ParamPoint
    Dim i As Integer
    Dim alignmentId As ObjectId
    ' oriPoint starts at (0, 0) and is only replaced outside layout mode, so in layout the Begin
    ' outputs report zero.
    Dim oriPoint As New PointInMem With {.Offset = 0.0, .Elevation = 0.0}
    Dim cseOffset As Double, cseElevation As Double
    ' SlopeRef is rise over run, and Atan turns it into radians. For example, -1 gives -PI/4.
    Dim linkAngle As Double = Atan(slopeRef)
    Dim corridorStateParam As IParam

    If corridorState.Mode <> CorridorMode.Layout Then
      Utilities.GetAlignmentAndOrigin(corridorState, alignmentId, oriPoint)

      ' Any failure in this block is swallowed, and linkAngle keeps the SlopeRef direction.
      Try
        paramPoint = Utilities.GetMarkedPoint(markedPointName, corridorState)
        Dim alignment As Alignment = HostApplicationServices.WorkingDatabase.TransactionManager() _
          .GetObject(alignmentId, OpenMode.ForRead)
        alignment.StationOffset(paramPoint.Station, paramPoint.Offset, cseOffset, cseElevation)
        Dim elev As Double = paramPoint.Elevation
        ' Atan2 takes the rise first and the run second, so the angle keeps its quadrant. The rise
        ' is the marked point's elevation minus the origin elevation. The run is the second value
        ' returned by StationOffset minus the origin offset.
        linkAngle = System.Math.Atan2(elev - oriPoint.Elevation, cseElevation - oriPoint.Offset)
      Catch
      End Try
    End If

    pt(0) = 0.0
    pt(1) = 0.0
    pt(2) = 0.0
    ' The end point lies lengthLink from the origin at linkAngle plus angleFromSeg. With the
    ' defaults that is -PI/4 + PI/2 = PI/4, which is 45 degrees at 1 unit.
    newPoint = Utility.PolarPoint(pt, linkAngle + angleFromSeg, lengthLink)
    ' The start point sits at the origin with no code. newPoints keeps both points in order, so
    ' the link runs from the start point to the end point.
    newPoints(0) = points.Add(0.0, 0.0, "")
    newPoints(1) = points.Add(newPoint(0), newPoint(1), codePoint)

    ' Any nonzero OmitLink suppresses only the link; both points are still added.
    If omitLink = 0 Then
      newLink = links.Add(newPoints, "")
      ' Codes are added one at a time, so one code that fails to add is skipped and the rest are
      ' still applied.
      For i = 0 To UBound(codes)
        Try
          newLink.Codes.Add(codes(i))
        Catch
        End Try
      Next i
    End If

    ' The outputs are filled from oriPoint for Begin and from the added end point for End. Each
    ' property is set only when Add returns a parameter.
    corridorStateParam = corridorStateParamsDouble.Add("Begin Offset", oriPoint.Offset)
    If corridorStateParam IsNot Nothing Then
      corridorStateParam.DisplayName = "3980"
      corridorStateParam.Access = ParamAccessType.Output
    End If
    corridorStateParam = corridorStateParamsDouble.Add("Begin Elevation", oriPoint.Elevation)
    If corridorStateParam IsNot Nothing Then
      corridorStateParam.DisplayName = "3981"
      corridorStateParam.Access = ParamAccessType.Output
    End If
    corridorStateParam = corridorStateParamsDouble.Add("End Offset", newPoints(1).Offset)
    If corridorStateParam IsNot Nothing Then
      corridorStateParam.DisplayName = "3982"
      corridorStateParam.Access = ParamAccessType.Output
    End If
    corridorStateParam = corridorStateParamsDouble.Add("End Elevation", newPoints(1).Elevation)
    If corridorStateParam IsNot Nothing Then
      corridorStateParam.DisplayName = "3983"
      corridorStateParam.Access = ParamAccessType.Output
    End If
  End Sub
End Class
