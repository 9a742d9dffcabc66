' Defines three corridor subassemblies on SATemplate, each declaring its parameters in
' GetInputParametersImplement and building geometry in DrawImplement. Inters4Pts and Link2PtsDist
' also declare four output values in GetOutputParametersImplement. GenericShape chains a list of
' marked points into links and one shape; Inters4Pts intersects two sloped segments and links each
' segment's start to the intersection; Link2PtsDist draws one link of given length along a slope
' or toward a marked point. Marked points are resolved only outside layout mode, through
' Utilities.GetAlignmentAndOrigin and Utilities.GetMarkedPoint, and positions are stored relative
' to the origin those calls return. A parameter read that throws falls back to a default, and a
' failure while resolving marked points is swallowed, keeping whatever was computed before it.
Option Explicit Off

Imports Autodesk.AutoCAD.EditorInput
Imports System
Imports System.Math
Imports Autodesk.Civil.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Turns an ordered, comma-separated list of marked point names into consecutive points, links
''' between neighbours and one shape over those links; in layout mode it adds nothing.
''' </summary>
Public Class GenericShape
    Inherits SATemplate

    ''' <summary>
    ''' With these empty defaults, Split returns one empty entry, so pointCount is 1 and
    ''' DrawImplement exits before adding anything.
    ''' </summary>
    Private Const MarkedPointNamesDefault As String = ""
    Private Const ShapeCodesDefault As String = ""

    ''' <summary>
    ''' The two names registered here must match the names DrawImplement reads back, or the reads
    ''' throw and fall back to empty strings.
    ''' </summary>
    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)

        MyBase.GetInputParametersImplement(corridorState)
        With corridorState.ParamsString
            .Add("MarkedPointNames", MarkedPointNamesDefault)
            .Add("ShapeCodes", ShapeCodesDefault)
        End With

    End Sub
    ' subassembly definition:
    'Marked point name	MarkedPointNames	String	List	npt1,npt2,npt3,...
    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)

        Dim params As ParamStringCollection = corridorState.ParamsString
        Dim l_MarkedPointNamesString As String
        Dim l_ShapeCode As String

        ' A failed lookup gives an empty list, which ends the draw at the two-point check below.
        Try
            l_MarkedPointNamesString = params.Value("MarkedPointNames")

        Catch
            l_MarkedPointNamesString = ""

        End Try
        Try
            l_ShapeCode = params.Value("ShapeCodes")

        Catch
            l_ShapeCode = ""

        End Try

        ' Split neither trims nor drops entries: "P1,P2,P3" gives three names, "P1, P2" passes "
        ' P2" with its leading space, and "P1,,P2" gives an empty middle name.
        Dim l_MarkedPointNamesSplit() As String = Split(l_MarkedPointNamesString, ",")
        Dim i As Integer
        Dim upperBound As Integer = l_MarkedPointNamesSplit.GetLength(0)
        Dim pointCount As Integer = upperBound


        ' At least two names are needed to make one link; a single name or an empty list draws
        ' nothing.
        If Not (pointCount >= 2) Then
            Exit Sub
        End If

        ' Arrays are sized from the name count: three names give Point(0..2) and Link(0..1), one
        ' link between each pair of neighbours.
        Dim Point(pointCount - 1) As Autodesk.Civil.DatabaseServices.Point
        Dim Link(pointCount - 2) As Link
        Dim Shape As Autodesk.Civil.DatabaseServices.Shape = Nothing
        Dim Points As PointCollection = corridorState.Points
        Dim Links As LinkCollection = corridorState.Links
        Dim Shapes As ShapeCollection = corridorState.Shapes
        Dim tempPoint As ParamPoint
        Dim offset As Double
        Dim elevation As Double
        Dim CorridorAlign As ObjectId
        Dim PointRef As New Autodesk.Civil.DatabaseServices.PointInMem
        ' The origin starts at zero and is replaced by GetAlignmentAndOrigin outside layout mode.
        PointRef.Offset = 0.0#
        PointRef.Elevation = 0.0#
        If corridorState.Mode <> CorridorMode.Layout Then
            Call Utilities.GetAlignmentAndOrigin(corridorState, CorridorAlign, PointRef)
            Try
                Dim Station As Double = 0.0#
                Dim l_Transaction As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager

                Dim CorridorAlignment As Autodesk.Civil.DatabaseServices.Alignment = Nothing
                Dim Elev As Double
                For i = 0 To upperBound - 1

                    tempPoint = Utilities.GetMarkedPoint(l_MarkedPointNamesSplit(i), corridorState)
                    ' The alignment is opened read-only through the working database's transaction
                    ' manager on every pass of the loop.
                    CorridorAlignment = l_Transaction.GetObject(CorridorAlign, OpenMode.ForRead)

                    ' The marked point's Station and Offset are handed to the alignment's
                    ' StationOffset; only the offset it returns is kept, the station output is
                    ' discarded and the elevation comes straight from the marked point.
                    CorridorAlignment.StationOffset(tempPoint.Station, tempPoint.Offset, Station, offset)
                    Elev = tempPoint.Elevation
                    ' Coordinates are stored relative to the origin: with origin offset 3 and
                    ' elevation 10, a marked point at offset 5 and elevation 9.5 becomes (2,
                    ' -0.5).
                    Point(i) = Points.Add(offset - PointRef.Offset, Elev - PointRef.Elevation, "")
                    ' Each point after the first is linked back to its predecessor, so links
                    ' follow the order of the names in the list.
                    If i > 0 Then
                        Dim tempPoint1(1) As Autodesk.Civil.DatabaseServices.Point
                        tempPoint1(0) = Point(i - 1)
                        tempPoint1(1) = Point(i)
                        Link(i - 1) = Links.Add(tempPoint1, "")
                    End If
                Next
                ' The shape is added only after every name resolved; if any step throws mid-loop,
                ' the Catch keeps the points and links already added but no shape is made.
                Shape = Shapes.Add((Link), l_ShapeCode)

            Catch
            End Try
        End If
    End Sub


End Class

''' <summary>
''' Draws two segments: one from the origin and one from a second start point, each with its own
''' slope, and links both starts to their intersection. It also reports the origin and the
''' intersection as outputs.
''' </summary>
Public Class Inters4Pts
    Inherits SATemplate

    Private Const Seg1PtExtremCodeDefault As String = ""
    ''' <summary>
    ''' With these default slopes of -1 and 1 and the second start at (0, -0.4), layout mode gives
    ''' intersection b1 = 0, b2 = -0.4, x = (-0.4 - 0) / (-1 - 1) = 0.2, y = -0.2.
    ''' </summary>
    Private Const Seg1SlopeDefault As Double = -1.0#
    Private Const Seg1OmitLinkDefault As Integer = 0
    Private Const Seg1LinkCodeDefault As String = ""
    Private Const Seg2PtOriginCodeDefault As String = ""
    Private Const Seg2PtOriginDxDefault As Double = 0.0#
    Private Const Seg2PtOriginDzDefault As Double = -0.4
    Private Const Seg2PtExtremCodeDefault As String = ""
    Private Const Seg2SlopeDefault As Double = 1.0#
    Private Const Seg2OmitLinkDefault As Integer = 0
    Private Const Seg2LinkCodeDefault As String = ""
    Private Const CodePointDefault As String = ""
    ''' <summary>
    ''' The OmitLink values are Long flags: 0 draws the segment's link, any other value leaves it
    ''' out while its points are still added.
    ''' </summary>
    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)
        MyBase.GetInputParametersImplement(corridorState)

        Dim l_ParamsString As ParamStringCollection = corridorState.ParamsString
        Dim l_ParamsLong As ParamLongCollection = corridorState.ParamsLong
        Dim l_ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble

        l_ParamsString.Add("Seg1PtExtremCode", Seg1PtExtremCodeDefault)
        l_ParamsDouble.Add("Seg1SlopeRef", Seg1SlopeDefault)
        l_ParamsLong.Add("Seg1OmitLink", Seg1OmitLinkDefault)
        l_ParamsString.Add("Seg1LinkCode", Seg1LinkCodeDefault)
        l_ParamsString.Add("Seg2PtOriginCode", Seg2PtOriginCodeDefault)
        l_ParamsDouble.Add("Seg2PtOriginDx", Seg2PtOriginDxDefault)
        l_ParamsDouble.Add("Seg2PtOriginDz", Seg2PtOriginDzDefault)
        l_ParamsString.Add("Seg2PtExtremCode", Seg2PtExtremCodeDefault)
        l_ParamsDouble.Add("Seg2SlopeRef", Seg2SlopeDefault)
        l_ParamsLong.Add("Seg2OmitLink", Seg2OmitLinkDefault)
        l_ParamsString.Add("Seg2LinkCode", Seg2LinkCodeDefault)
        l_ParamsString.Add("CodePoint", CodePointDefault)
    End Sub
    ''' <summary>
    ''' Declares the four output doubles that DrawImplement fills with the origin and the
    ''' intersection point.
    ''' </summary>
    Protected Overrides Sub GetOutputParametersImplement(ByVal corridorState As CorridorState)
        MyBase.GetOutputParametersImplement(corridorState)

        With corridorState.ParamsDouble
            Dim iParam As IParam
            iParam = .Add("Begin Offset", 0.0)
            iParam.DisplayName = "3980"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If

            iParam = .Add("Begin Elevation", 0.0)
            iParam.DisplayName = "3981"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If

            iParam = .Add("End Offset", 0.0)
            iParam.DisplayName = "3982"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If

            iParam = .Add("End Elevation", 0.0)
            iParam.DisplayName = "3983"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If
        End With
    End Sub
    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)
        Dim l_ParamsString As ParamStringCollection = corridorState.ParamsString
        Dim l_ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble
        Dim l_ParamsLong As ParamLongCollection = corridorState.ParamsLong


        Dim l_Seg1PtExtremCode As String
        Dim l_Seg1SlopeRef As Double
        Dim l_Seg1OmitLink As Long
        Dim l_Seg1LinkCode As String

        Dim l_Seg2PtOriginCode As String
        Dim l_Seg2PtOriginDx As Double
        Dim l_Seg2PtOriginDz As Double
        Dim l_Seg2PtExtremCode As String
        Dim l_Seg2SlopeRef As Double
        Dim l_Seg2OmitLink As Long
        Dim l_Seg2LinkCode As String

        Dim l_CodePoint As String

        Try
            l_Seg1PtExtremCode = l_ParamsString.Value("Seg1PtExtremCode")
        Catch
            l_Seg1PtExtremCode = ""
        End Try
        ' The three marked point codes and the point code are upper-cased before use.
        l_Seg1PtExtremCode = UCase(l_Seg1PtExtremCode)
        Try
            l_Seg1SlopeRef = l_ParamsDouble.Value("Seg1SlopeRef")
        Catch
            l_Seg1SlopeRef = Seg1SlopeDefault
        End Try
        Try
            l_Seg1OmitLink = l_ParamsLong.Value("Seg1OmitLink")
        Catch
            l_Seg1OmitLink = Seg1OmitLinkDefault
        End Try
        Try
            l_Seg1LinkCode = l_ParamsString.Value("Seg1LinkCode")
        Catch
            l_Seg1LinkCode = ""
        End Try

        Try
            l_Seg2PtOriginCode = l_ParamsString.Value("Seg2PtOriginCode")
        Catch
            l_Seg2PtOriginCode = ""
        End Try
        l_Seg2PtOriginCode = UCase(l_Seg2PtOriginCode)
        Try
            l_Seg2PtOriginDx = l_ParamsDouble.Value("Seg2PtOriginDx")
        Catch
            l_Seg2PtOriginDx = 0.0#
        End Try
        Try
            l_Seg2PtOriginDz = l_ParamsDouble.Value("Seg2PtOriginDz")
        Catch
            l_Seg2PtOriginDz = 0.0#
        End Try

        Try
            l_Seg2PtExtremCode = l_ParamsString.Value("Seg2PtExtremCode")
        Catch
            l_Seg2PtExtremCode = ""
        End Try
        l_Seg2PtExtremCode = UCase(l_Seg2PtExtremCode)
        Try
            l_Seg2SlopeRef = l_ParamsDouble.Value("Seg2SlopeRef")
        Catch
            l_Seg2SlopeRef = Seg2SlopeDefault
        End Try
        Try
            l_Seg2OmitLink = l_ParamsLong.Value("Seg2OmitLink")
        Catch
            l_Seg2OmitLink = Seg2OmitLinkDefault
        End Try
        Try
            l_Seg2LinkCode = l_ParamsString.Value("Seg2LinkCode")
        Catch
            l_Seg2LinkCode = ""
        End Try

        Try
            l_CodePoint = l_ParamsString.Value("CodePoint")
        Catch
            l_CodePoint = ""
        End Try
        l_CodePoint = UCase(l_CodePoint)

        'User variables
        Const PI As Double = Math.PI
        ' Despite their names these hold slopes (rise over run), not angles; they start from the
        ' SlopeRef parameters and are replaced by measured slopes outside layout mode.
        Dim Seg1SlopeAngle As Double = l_Seg1SlopeRef
        Dim Seg2SlopeAngle As Double = l_Seg2SlopeRef
        ' Dx is the start of segment 1 (the origin) and Dz the start of segment 2; only the first
        ' two entries of each, offset then elevation, are read.
        Dim Dx(2) As Double
        Dim Dz(2) As Double
        Dim NewPt(2) As Double

        Dim l_pt(1) As Autodesk.Civil.DatabaseServices.Point
        Dim Link1 As Link = Nothing
        Dim Link2 As Link = Nothing
        Dim Points As PointCollection = corridorState.Points
        Dim Links As LinkCollection = corridorState.Links
        Dim Seg1PtExtrem As ParamPoint
        Dim Seg2PtOrigin As ParamPoint
        Dim Seg2PtExtrem As ParamPoint
        Dim i As Integer
        Dim stringCodeSeg1LinkCode() As String = Split(l_Seg1LinkCode, ",")
        Dim stringCodeSeg2LinkCode() As String = Split(l_Seg2LinkCode, ",")

        Dim CorridorAlign As ObjectId
        Dim PointRef As New Autodesk.Civil.DatabaseServices.PointInMem
        PointRef.Offset = 0.0#
        PointRef.Elevation = 0.0#
        ' In layout mode segment 2 starts at (Seg2PtOriginDx, Seg2PtOriginDz); outside layout mode
        ' this is overwritten by the measured marked point.
        Dz(0) = l_Seg2PtOriginDx
        Dz(1) = l_Seg2PtOriginDz
        Dz(2) = 0.0#


        Dim l_ParamBegin As IParam
        Dim l_ParamBeginOffset As IParam
        Dim l_ParamEndOffset As IParam
        Dim l_ParamEndElevation As IParam

        If corridorState.Mode <> CorridorMode.Layout Then
            Call Utilities.GetAlignmentAndOrigin(corridorState, CorridorAlign, PointRef)
            Dim l_Transaction As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager

            Dim CorridorAlignment As Autodesk.Civil.DatabaseServices.Alignment = Nothing
            ' The three lookups run in order and one Catch covers them all, so a failure keeps
            ' earlier results: if Seg2PtExtremCode is not found, segment 1's slope and segment 2's
            ' start are measured but segment 2's slope stays Seg2SlopeRef.
            Try

                Dim Station As Double = 0.0#
                Dim offset As Double = 0.0#
                Dim Elev As Double

                Seg1PtExtrem = Utilities.GetMarkedPoint(l_Seg1PtExtremCode, corridorState)
                CorridorAlignment = l_Transaction.GetObject(CorridorAlign, OpenMode.ForRead)
                CorridorAlignment.StationOffset(Seg1PtExtrem.Station, Seg1PtExtrem.Offset, Station, offset)
                Elev = Seg1PtExtrem.Elevation
                ' Tan(Atan2(dy, dx)) equals dy / dx: a marked point 4 to the right of and 2 below
                ' the origin gives -0.5. A point straight above or below gives a very large slope
                ' instead of a division error.
                Seg1SlopeAngle = Math.Tan(Math.Atan2(Elev - PointRef.Elevation, offset - PointRef.Offset))

                Seg2PtOrigin = Utilities.GetMarkedPoint(l_Seg2PtOriginCode, corridorState)
                CorridorAlignment = l_Transaction.GetObject(CorridorAlign, OpenMode.ForRead)
                CorridorAlignment.StationOffset(Seg2PtOrigin.Station, Seg2PtOrigin.Offset, Station, offset)
                Elev = Seg2PtOrigin.Elevation
                ' Segment 2's start is stored relative to the origin, as every added point is.
                Dz(0) = offset - PointRef.Offset
                Dz(1) = Elev - PointRef.Elevation
                Dz(2) = 0.0#

                Seg2PtExtrem = Utilities.GetMarkedPoint(l_Seg2PtExtremCode, corridorState)
                CorridorAlignment = l_Transaction.GetObject(CorridorAlign, OpenMode.ForRead)
                CorridorAlignment.StationOffset(Seg2PtExtrem.Station, Seg2PtExtrem.Offset, Station, offset)
                Elev = Seg2PtExtrem.Elevation
                ' Segment 2's slope is measured from segment 2's own start, not from the origin:
                ' start (2, -1) and end (4, 0) give 1 / 2 = 0.5.
                Seg2SlopeAngle = Math.Tan(Math.Atan2(Elev - PointRef.Elevation - Dz(1), offset - PointRef.Offset - Dz(0)))

            Catch
            End Try
        End If

        Dx(0) = 0.0#
        Dx(1) = 0.0#
        Dx(2) = 0.0#


        ' Segment 1 passes through (0, 0) and segment 2 through Dz; the intersection goes into
        ' NewPt.
        Dim OK As Boolean = CalculateIntersection(Dx(0), Dx(1), Seg1SlopeAngle, Dz(0), Dz(1), Seg2SlopeAngle, NewPt(0), NewPt(1))

        ' Slopes closer than 0.00001 count as parallel: an error is recorded and no points or
        ' links are added.
        If OK = False Then
            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Les 2 segments ne s'intersectent pas", "Inters4Pts")
            Exit Sub
        End If


        ' The origin point is added unconditionally; only the intersection point carries
        ' CodePoint.
        l_pt(0) = Points.Add(Dx(0), Dx(1), "")
        l_pt(1) = Points.Add(NewPt(0), NewPt(1), l_CodePoint)

        ' Link 1 runs from the origin to the intersection. Its codes come from the comma list;
        ' each Add is guarded, so a code the collection rejects, such as the empty entry from an
        ' empty list, is skipped.
        If l_Seg1OmitLink = 0 Then
            Link1 = Links.Add(l_pt, "")

            For i = 0 To UBound(stringCodeSeg1LinkCode)
                Try
                    Link1.Codes.Add(stringCodeSeg1LinkCode(i))
                Catch
                End Try

            Next
        End If

        ' l_pt(0) is reused for segment 2's start while l_pt(1) still holds the intersection, so
        ' Link 2 runs from that start to the intersection. This must follow Link 1's creation,
        ' which uses the array's earlier contents.
        l_pt(0) = Points.Add(Dz(0), Dz(1), "")

        If l_Seg2OmitLink = 0 Then
            Link2 = Links.Add(l_pt, "")
            For i = 0 To UBound(stringCodeSeg2LinkCode)
                Try
                    Link2.Codes.Add(stringCodeSeg2LinkCode(i))
                Catch
                End Try

            Next
        End If


        ' Begin values are the origin, zero in layout mode, and End values are the intersection
        ' point; they are published under the same four names GetOutputParametersImplement
        ' declares.
        l_ParamBegin = l_ParamsDouble.Add("Begin Offset", PointRef.Offset)
        If l_ParamBegin IsNot Nothing Then
            l_ParamBegin.DisplayName = 3980
            l_ParamBegin.Access = ParamAccessType.Output
        End If
        l_ParamBegin = l_ParamsDouble.Add("Begin Elevation", PointRef.Elevation)
        If l_ParamBegin IsNot Nothing Then
            l_ParamBegin.DisplayName = 3981
            l_ParamBegin.Access = ParamAccessType.Output
        End If

        l_ParamEndOffset = l_ParamsDouble.Add("End Offset", l_pt(1).Offset)
        If l_ParamEndOffset IsNot Nothing Then
            l_ParamEndOffset.DisplayName = 3982
            l_ParamEndOffset.Access = ParamAccessType.Output
        End If
        l_ParamEndElevation = l_ParamsDouble.Add("End Elevation", l_pt(1).Elevation)
        If l_ParamEndElevation IsNot Nothing Then
            l_ParamEndElevation.DisplayName = 3983
            l_ParamEndElevation.Access = ParamAccessType.Output
        End If

    End Sub

    ''' <summary>
    ''' Intersects the line through (x1, y1) with slope s1 and the line through (x2, y2) with slope
    ''' s2. For near-equal slopes Exit Function leaves the function's default False as the result
    ''' and xRes and yRes untouched.
    ''' </summary>
    Function CalculateIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal s1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal s2 As Double, ByRef xRes As Double, ByRef yRes As Double) As Boolean

        ' Determine the intercepts.
        Dim ret As Boolean = True
        If (Math.Abs(s1 - s2) < 0.00001) Then
            ret = False
            Exit Function
        End If

        ' Each intercept is where the line crosses x = 0: (0, -0.4) with slope 1 gives b2 = -0.4 -
        ' 1 × 0 = -0.4.
        Dim b1 As Double = y1 - s1 * x1
        Dim b2 As Double = y2 - s2 * x2

        ' Compute the intersection coordinates.
        xRes = (b2 - b1) / (s1 - s2)
        yRes = s1 * xRes + b1
        Return ret
    End Function


End Class

''' <summary>
''' Draws one link of set length from the origin, in a direction set by a slope or, outside layout
''' mode, by a marked point. It reports its start and end as outputs.
''' </summary>
Public Class Link2PtsDist
    Inherits SATemplate

    Private Const MarkedPointNameDefault As String = ""
    Private Const CodePointDefault As String = ""
    ''' <summary>
    ''' Both default codes are attached to the drawn link.
    ''' </summary>
    Private Const SurfaceCodesDefault As String = "Top,Datum"
    Private Const OmitLinkDefault As Integer = 0
    Private Const LengthLinkDefault As Double = 1.0#
    ''' <summary>
    ''' With the default slope 1 and length 1, the link leaves the origin at Atan(1) = π/4.
    ''' </summary>
    Private Const SlopeRefDefault As Double = 1.0#

    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)

        MyBase.GetInputParametersImplement(corridorState)

        Dim l_ParamsString As ParamStringCollection = corridorState.ParamsString
        Dim l_ParamsLong As ParamLongCollection = corridorState.ParamsLong
        Dim l_ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble

        l_ParamsString.Add("MarkedPointName", MarkedPointNameDefault)
        l_ParamsString.Add("CodePoint", CodePointDefault)
        l_ParamsString.Add("SurfaceCodes", SurfaceCodesDefault)
        l_ParamsLong.Add("OmitLink", OmitLinkDefault)
        l_ParamsDouble.Add("LengthLink", LengthLinkDefault)
        l_ParamsDouble.Add("SlopeRef", SlopeRefDefault)
    End Sub
    Protected Overrides Sub GetOutputParametersImplement(ByVal corridorState As CorridorState)
        MyBase.GetOutputParametersImplement(corridorState)

        With corridorState.ParamsDouble
            Dim iParam As IParam
            iParam = .Add("Begin Offset", 0.0)
            iParam.DisplayName = "3980"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If

            iParam = .Add("Begin Elevation", 0.0)
            iParam.DisplayName = "3981"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If

            iParam = .Add("End Offset", 0.0)
            iParam.DisplayName = "3982"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If

            iParam = .Add("End Elevation", 0.0)
            iParam.DisplayName = "3983"
            If iParam IsNot Nothing Then
                iParam.Access = ParamAccessType.Output
            End If
        End With
    End Sub
    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)
        Dim l_ParamsString As ParamStringCollection = corridorState.ParamsString
        Dim l_ParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble
        Dim l_ParamsLong As ParamLongCollection = corridorState.ParamsLong


        Dim l_MarkedPointName As String
        Dim l_CodePoint As String
        Dim l_SurfaceCodes As String
        Dim l_OmitLink As Long
        Dim l_LengthLink As Double
        Dim l_SlopeRef As Double

        Try
            l_MarkedPointName = l_ParamsString.Value("MarkedPointName")
        Catch
            l_MarkedPointName = ""
        End Try
        Try
            l_CodePoint = l_ParamsString.Value("CodePoint")
        Catch
            l_CodePoint = ""
        End Try
        Try
            l_SurfaceCodes = l_ParamsString.Value("SurfaceCodes")
        Catch
            l_SurfaceCodes = SurfaceCodesDefault
        End Try
        Try
            l_OmitLink = l_ParamsLong.Value("OmitLink")
        Catch
            l_OmitLink = OmitLinkDefault
        End Try
        Try
            l_LengthLink = l_ParamsDouble.Value("LengthLink")
        Catch
            l_LengthLink = LengthLinkDefault
        End Try
        Try
            l_SlopeRef = l_ParamsDouble.Value("SlopeRef")
        Catch
            l_SlopeRef = SlopeRefDefault
        End Try

        'User variables
        Const PI As Double = Math.PI
        Dim SlopeAngle As Double
        Dim Dx(2) As Double
        Dim NewPt() As Double

        Dim l_pt(1) As Autodesk.Civil.DatabaseServices.Point
        Dim Link As Link = Nothing
        Dim Points As PointCollection = corridorState.Points
        Dim Links As LinkCollection = corridorState.Links
        SlopeAngle = l_SlopeRef
        ' Atan returns an angle strictly between -π/2 and π/2: slope 1 gives about 0.785 rad and
        ' slope -0.5 about -0.464 rad.
        Dim LinkAngle As Double = Math.Atan(l_SlopeRef)
        Dim PointRef As ParamPoint


        Dim stringCodeSurfaceCodes() As String = Split(l_SurfaceCodes, ",")
        Dim i As Integer

        Dim CorridorAlign As ObjectId
        Dim PointInit As New Autodesk.Civil.DatabaseServices.PointInMem
        PointInit.Offset = 0.0#
        PointInit.Elevation = 0.0#

        Dim l_ParamBegin As IParam
        Dim l_ParamBeginOffset As IParam
        Dim l_ParamEndOffset As IParam
        Dim l_ParamEndElevation As IParam

        ' Outside layout mode the marked point sets only the direction: one 3 to the right of and
        ' 4 above the origin gives Atan2(4, 3), about 0.927 rad, while LengthLink still sets the
        ' distance.
        If corridorState.Mode <> CorridorMode.Layout Then
            Call Utilities.GetAlignmentAndOrigin(corridorState, CorridorAlign, PointInit)
            Try
                ' If this lookup or the steps after it throw, LinkAngle keeps the angle computed
                ' from SlopeRef.
                PointRef = Utilities.GetMarkedPoint(l_MarkedPointName, corridorState)
                Dim l_Transaction As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager

                Dim CorridorAlignment As Autodesk.Civil.DatabaseServices.Alignment = Nothing
                CorridorAlignment = l_Transaction.GetObject(CorridorAlign, OpenMode.ForRead)
                Dim Station As Double = 0.0#
                Dim offset As Double = 0.0#

                Dim Elev As Double
                CorridorAlignment.StationOffset(PointRef.Station, PointRef.Offset, Station, offset)
                Elev = PointRef.Elevation
                ' This is the direction from the origin to the marked point; the slope is rise over run.
                LinkAngle = Math.Atan2(Elev - PointInit.Elevation, offset - PointInit.Offset)
                SlopeAngle = Math.Tan(LinkAngle)

            Catch
            End Try
        End If
        Dx(0) = 0.0#
        Dx(1) = 0.0#
        Dx(2) = 0.0#


        ' When SlopeRef is used, Atan returns an angle between -90 and 90 degrees, so the link
        ' points right. When the marked point is read, the angle points toward it, on either side.
        NewPt = Utility.PolarPoint(Dx, LinkAngle, l_LengthLink)
        ' The start point sits at the origin, (0, 0) in relative terms; only the end point carries
        ' CodePoint.
        l_pt(0) = Points.Add(0.0#, 0.0#, "")
        l_pt(1) = Points.Add(NewPt(0), NewPt(1), l_CodePoint)

        ' The link is added only when OmitLink is 0, with each surface code added under its own
        ' guard; both points are added either way.
        If l_OmitLink = 0 Then
            Link = Links.Add(l_pt, "")

            For i = 0 To UBound(stringCodeSurfaceCodes)
                Try
                    Link.Codes.Add(stringCodeSurfaceCodes(i))
                Catch
                End Try

            Next
        End If


        ' Begin values are the origin, zero in layout mode, and End values are the link's far
        ' point, published under the names declared in GetOutputParametersImplement.
        l_ParamBegin = l_ParamsDouble.Add("Begin Offset", PointInit.Offset)
        If l_ParamBegin IsNot Nothing Then
            l_ParamBegin.DisplayName = 3980
            l_ParamBegin.Access = ParamAccessType.Output
        End If
        l_ParamBegin = l_ParamsDouble.Add("Begin Elevation", PointInit.Elevation)
        If l_ParamBegin IsNot Nothing Then
            l_ParamBegin.DisplayName = 3981
            l_ParamBegin.Access = ParamAccessType.Output
        End If

        l_ParamEndOffset = l_ParamsDouble.Add("End Offset", l_pt(1).Offset)
        If l_ParamEndOffset IsNot Nothing Then
            l_ParamEndOffset.DisplayName = 3982
            l_ParamEndOffset.Access = ParamAccessType.Output
        End If
        l_ParamEndElevation = l_ParamsDouble.Add("End Elevation", l_pt(1).Elevation)
        If l_ParamEndElevation IsNot Nothing Then
            l_ParamEndElevation.DisplayName = 3983
            l_ParamEndElevation.Access = ParamAccessType.Output
        End If

    End Sub

End Class
