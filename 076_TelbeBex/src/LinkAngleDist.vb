' Builds one corridor link from a fixed length and a direction taken either from a slope or from a
' marked point. Input parameters are registered with the defaults below, and four output
' parameters are registered with zero values. DrawImplement reads the inputs, falling back to
' those defaults, works out a base angle and turns it by AngleFromSeg. It then places the end
' point with PolarPoint, adds the link and its codes unless OmitLink is set, and writes the start
' and end coordinates back to the output parameters.
Imports Autodesk.Civil.Roadway.DatabaseServices
Imports Autodesk.Civil.Runtime
Imports Autodesk.AutoCAD.DatabaseServices

Imports SubD = Autodesk.Civil.Land.DatabaseServices

Public Class LinkAngleDist : Inherits SATemplate

  Const MarkedPointNameDefault As String = ""
  Const CodePointDefault As String = ""
  Const SurfaceCodesDefault As String = "Top,Datum"
  Const OmitLinkDefault As Integer = 0
  ''' <summary>
  ''' Angles are in radians, and SlopeRef is a rise-over-run ratio that is passed through Math.Atan.
  ''' </summary>
  Const AngleDefault As Double = Math.PI / 2
  Const LengthLinkDefault As Double = 1.0
  Const SlopeRefDefault As Double = -1.0


  Protected Overrides Sub GetInputParametersImplement(corridorState As CorridorState)
    MyBase.GetInputParametersImplement(corridorState)

    corridorState.ParamsString.Add("MarkedPointName", MarkedPointNameDefault)
    corridorState.ParamsString.Add("CodePoint", CodePointDefault)
    corridorState.ParamsString.Add("SurfaceCodes", SurfaceCodesDefault)
    corridorState.ParamsLong.Add("OmitLink", OmitLinkDefault)
    corridorState.ParamsDouble.Add("AngleFromSeg", AngleDefault)
    corridorState.ParamsDouble.Add("LengthLink", LengthLinkDefault)
    corridorState.ParamsDouble.Add("SlopeRef", SlopeRefDefault)
  End Sub

  ''' <summary>
  ''' Registers the four outputs with zero values so they exist before DrawImplement writes them
  ''' again with the computed coordinates.
  ''' </summary>
  Protected Overrides Sub GetOutputParametersImplement(corridorState As CorridorState)
    MyBase.GetOutputParametersImplement(corridorState)

    Dim param As IParam
    With corridorState.ParamsDouble
      param = .Add("Begin Offset", 0.0)
      param.DisplayName = "3980"
      If Not param Is Nothing Then
        param.Access = ParamAccessType.Output
      End If

      param = .Add("Begin Elevation", 0.0)
      param.DisplayName = "3981"
      If Not param Is Nothing Then
        param.Access = ParamAccessType.Output
      End If

      param = .Add("End Offset", 0.0)
      param.DisplayName = "3982"
      If Not param Is Nothing Then
        param.Access = ParamAccessType.Output
      End If

      param = .Add("End Elevation", 0.0)
      param.DisplayName = "3983"
      If Not param Is Nothing Then
        param.Access = ParamAccessType.Output
      End If

    End With
  End Sub

  Protected Overrides Sub DrawImplement(corridorState As CorridorState)
    Dim markedPointName As String
    Dim angle As Double
    Dim codePoint As String
    Dim slopeRef As Double
    Dim lengthLink As Double
    Dim linkAngle As Double
    Dim omitLink As Long
    Dim pntPathEnd() As Double
    Dim pntAng() As Double
    Dim sname As String
    Dim alignment As SubD.Alignment
    Dim a As Double
    Dim b As Double
    Dim pntMarked As ParamPoint
    Dim k As Integer
    Dim points As Point()
    Dim link As Link
    Dim param As IParam
    Dim centerPointMem As PointInMem
    Dim pointsCSS As PointCollection

    ' Each lookup is wrapped on its own, so a missing or unreadable parameter falls back to its
    ' constant default and does not stop the others from being read.
    With corridorState.ParamsString
      Try
        markedPointName = .Value("MarkedPointName")
      Catch
        markedPointName = MarkedPointNameDefault
      End Try
      Try
        codePoint = .Value("CodePoint")
      Catch
        codePoint = CodePointDefault
      End Try
      Try
        sname = .Value("SurfaceCodes")
      Catch
        sname = SurfaceCodesDefault
      End Try
    End With

    With corridorState.ParamsLong
      Try
        omitLink = .Value("OmitLink")
      Catch
        omitLink = OmitLinkDefault
      End Try
    End With

    With corridorState.ParamsDouble
      Try
        angle = .Value("AngleFromSeg")
      Catch
        angle = AngleDefault
      End Try
      Try
        lengthLink = .Value("LengthLink")
      Catch
        lengthLink = LengthLinkDefault
      End Try

      Try
        slopeRef = .Value("SlopeRef")
      Catch
        slopeRef = SlopeRefDefault
      End Try
    End With


    ' This is the base angle when no marked point can be used. For example, SlopeRef -0.5 gives
    ' atan(-0.5) ≈ -0.464 rad.
    linkAngle = Math.Atan(slopeRef)


    ReDim pntPathEnd(2)
    ReDim points(1)
    link = Nothing
    pointsCSS = corridorState.Points 'CorridorState points
    Dim linksCrr As LinkCollection = corridorState.Links
    ' Each comma-separated entry becomes one code on the link, so the default yields two codes.
    Dim ps As String() = Split(sname, ",")
    ' The origin starts at zero, so in Initialization mode the Begin outputs stay 0.0.
    centerPointMem = New PointInMem()
    centerPointMem.Offset = 0.0
    centerPointMem.Elevation = 0.0

    ' The alignment and marked point are looked up only outside Initialization mode. A successful
    ' lookup replaces the slope-based angle.
    If (corridorState.Mode <> CorridorMode.Initialization) Then
      Dim alid As ObjectId
      Utilities.GetAlignmentAndOrigin(corridorState, alid, centerPointMem)

      ' Any failure here leaves the SlopeRef direction without warning. That covers an empty or
      ' unknown marked point name and a failed alignment lookup.
      Try
        pntMarked = Utilities.GetMarkedPoint(markedPointName, corridorState)
        Dim tran As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
        alignment = CType(tran.GetObject(alid, OpenMode.ForRead), SubD.Alignment)
        ' The marked point's station and offset are passed to StationOffset, and the last output,
        ' a, is used as the horizontal offset.
        alignment.StationOffset(pntMarked.Station, pntMarked.Offset, b, a)
        ' The direction runs from the origin toward the marked point. For example, a point 4
        ' across and 2 above gives atan2(2, 4) ≈ 0.464 rad.
        linkAngle = Math.Atan2(pntMarked.Elevation - centerPointMem.Elevation, a - centerPointMem.Offset)
      Catch
      End Try
    End If

    pntPathEnd(0) = 0.0
    pntPathEnd(1) = 0.0
    pntPathEnd(2) = 0.0

    ' The direction is linkAngle plus AngleFromSeg, in radians. With the defaults, atan(-1)
    ' + π/2 = π/4, so the 1.0-long link runs at 45 degrees from the origin.
    pntAng = Autodesk.Civil.Utility.PolarPoint(pntPathEnd, linkAngle + angle, lengthLink)
    ' Both points are placed relative to the origin at (0, 0). Only the end point gets the
    ' CodePoint code.
    points(0) = pointsCSS.Add(0.0, 0.0, "")
    points(1) = pointsCSS.Add(pntAng(0), pntAng(1), codePoint)

    ' Any nonzero OmitLink still adds both points and the outputs, but no link is added.
    If (omitLink = 0) Then
      link = linksCrr.Add(points, "")

      ' A code that fails to add is skipped, so the remaining codes are still applied.
      For k = 0 To UBound(ps)
        Try
          link.Codes.Add(ps(k))
        Catch
        End Try
      Next k

    End If
    ' Adding these again overwrites the zeros registered earlier with the computed coordinates.
    param = corridorState.ParamsDouble.Add("Begin Offset", centerPointMem.Offset)
    If Not param Is Nothing Then
      param.DisplayName = "3980"
      param.Access = ParamAccessType.Output
    End If

    param = corridorState.ParamsDouble.Add("Begin Elevation", centerPointMem.Elevation)
    If Not param Is Nothing Then
      param.DisplayName = "3981"
      param.Access = ParamAccessType.Output
    End If

    ' The end outputs come from the added point, not from pntAng.
    param = corridorState.ParamsDouble.Add("End Offset", points(1).Offset)
    If Not param Is Nothing Then
      param.DisplayName = "3982"
      param.Access = ParamAccessType.Output
    End If

    param = corridorState.ParamsDouble.Add("End Elevation", points(1).Elevation)
    If Not param Is Nothing Then
      param.DisplayName = "3983"
      param.Access = ParamAccessType.Output
    End If

  End Sub


End Class
