' Builds the cross-section of a trapezoidal ditch as a Civil 3D subassembly: five points joined by
' four coded links. The links run from the attachment origin out to an inner top point, down to a
' flat bottom, across it, and up a back slope to the ground. GetLogicalNamesImplement and
' GetInputParametersImplement register targets and parameters under string keys, and DrawImplement
' reads them back with the same keys, falling back to the constants when a read throws. In layout
' mode the shape is fixed; otherwise the target surface is required, and the optional bottom
' profile chooses between a profile-driven depth and a MinHeight-deep ditch in cut or fill.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports System
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Runtime

Public Class DitchFra
    Inherits SATemplate

    ' default values
    Const defWidth As Double = 0.5
    ''' <summary>
    ''' Read as a ratio that is inverted on every version but R2005, so 0.6667 becomes 1.5. The
    ''' result divides a vertical drop to give the horizontal run of each side slope.
    ''' </summary>
    Const defSideSlope As Double = 0.6666666666666
    Const defExtraCutWidth As Double = 0
    Const defExtraCutSlope As Double = -0.04
    Const defExtraFillWidth As Double = 1
    Const defExtraFillSlope As Double = -0.04
    ''' <summary>
    ''' Also the floor for MinHeight: DrawImplement raises any smaller input to this value with a
    ''' warning.
    ''' </summary>
    Const defMinHeight As Double = 0.5 '#171
    Const SideDefault As Integer = Side.Left
    Const defMarkName As String = "NONE"
    Const defWhatToDraw As Integer = WhatToDraw.Both '#99

    Protected Overrides Sub GetLogicalNamesImplement(ByVal corridorState As CorridorState)
        MyBase.GetLogicalNamesImplement(corridorState)
        ' DrawImplement reads these keys. TargetSurface is required outside layout mode, while a
        ' missing TargetVA only switches the ditch to its MinHeight-deep layout.
        Dim logicalNamesLong As ParamLongCollection = corridorState.ParamsLong
        'add all links params
        Dim paramAdd As ParamLong
        paramAdd = logicalNamesLong.Add("TargetSurface", ParamLogicalNameType.Surface)
        paramAdd.DisplayName = "Surface"
        paramAdd = logicalNamesLong.Add("TargetVA", ParamLogicalNameType.ElevationTarget)
        paramAdd.DisplayName = "Profil Fond Fosse"

    End Sub

    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)
        MyBase.GetInputParametersImplement(corridorState)
        ' Each key must match the string DrawImplement passes to Value; the defaults are the class
        ' constants, which DrawImplement also uses when a read throws.
        Dim inputParamsLong As ParamLongCollection = corridorState.ParamsLong
        Dim inputParamsDouble As ParamDoubleCollection = corridorState.ParamsDouble
        Dim inputParamsString As ParamStringCollection = corridorState.ParamsString

        inputParamsLong.Add("Side", SideDefault)
        inputParamsLong.Add("WhatToDraw", defWhatToDraw) '#6
        inputParamsDouble.Add("Width", defWidth)
        inputParamsDouble.Add("MinHeight", defMinHeight) '#171

        inputParamsDouble.Add("SideSlope", defSideSlope)
        inputParamsDouble.Add("ExtraCutSlope", defExtraCutSlope)
        inputParamsDouble.Add("ExtraCutWidth", defExtraCutWidth)
        inputParamsDouble.Add("ExtraFillSlope", defExtraFillSlope)
        inputParamsDouble.Add("ExtraFillWidth", defExtraFillWidth)
        inputParamsString.Add("MarkedPointName", defMarkName)

    End Sub

    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)
        Dim dParams As ParamDoubleCollection = corridorState.ParamsDouble
        Dim lParams As ParamLongCollection = corridorState.ParamsLong
        Dim sParams As ParamStringCollection = corridorState.ParamsString
        Dim vaparam As ParamElevationTargetCollection = corridorState.ParamsElevationTarget
        Dim surfaceParams As ParamSurfaceCollection = corridorState.ParamsSurface
        Dim bInterceptWithSurface As Boolean = True '#146
        Dim lSide As Long
        ' Each input is read in its own Try, so a missing or unreadable parameter falls back to
        ' its constant without stopping the other reads.
        Try
            lSide = lParams.Value("Side") '#158
        Catch
            lSide = Side.Left
        End Try
        ' Any value other than Side.Right leaves dSideCorr at 1, so offsets grow positive; Right
        ' makes every width negative.
        Dim dSideCorr As Double = 1.0
        If lSide = Side.Right Then dSideCorr = -1.0

        Dim sMarkedPointName As String
        Try
            sMarkedPointName = sParams.Value("MarkedPointName") '#85
        Catch
            sMarkedPointName = defMarkName '#85
        End Try
        ' Upper-cased before the lookup in GetMarkedPoint.
        sMarkedPointName = UCase(sMarkedPointName)

        Dim dWidth As Double, dSideSlope As Double 'inputs
        Dim dExtraCutWidth As Double, dExtraCutSlope As Double
        Dim dExtraFillWidth As Double, dExtraFillSlope As Double, dMinHeight As Double
        Dim dStartWidth As Double, dStartSlope As Double
        Dim lWhatToDraw As Long
        Try
            dWidth = dParams.Value("Width")
        Catch
            dWidth = defWidth
        End Try
        Try
            dSideSlope = dParams.Value("SideSlope")
        Catch
            dSideSlope = defSideSlope
        End Try
        Try
            dExtraCutWidth = dParams.Value("ExtraCutWidth")
        Catch
            dExtraCutWidth = defExtraCutWidth
        End Try
        Try
            dExtraCutSlope = dParams.Value("ExtraCutSlope")
        Catch
            dExtraCutSlope = defExtraCutSlope
        End Try
        Try
            dExtraFillWidth = dParams.Value("ExtraFillWidth") '#25
        Catch
            dExtraFillWidth = defExtraFillWidth
        End Try
        Try
            dExtraFillSlope = dParams.Value("ExtraFillSlope") '#25
        Catch
            dExtraFillSlope = defExtraFillSlope
        End Try
        Try
            dMinHeight = dParams.Value("MinHeight") '#171
        Catch
            dMinHeight = defMinHeight
        End Try
        Try
            lWhatToDraw = lParams.Value("WhatToDraw") '#99
        Catch
            lWhatToDraw = defWhatToDraw
        End Try

        ' Outward distance to the inner top point, used only in layout mode: ExtraFillWidth if
        ' positive, else ExtraCutWidth if positive, else MinHeight; with the defaults it is 1. It
        ' is taken from the raw inputs, before validation and before the side sign is applied.
        Dim dMFW As Double 'MaxFillWidth
        If dExtraFillWidth > 0 Then dMFW = dExtraFillWidth _
            Else If dExtraCutWidth > 0 Then dMFW = dExtraCutWidth _
                Else dMFW = dMinHeight

        Dim verStr As String = Utilities.GetVersion(corridorState)
        ' After this line dSideSlope is the divisor that turns a drop into a run: with the default
        ' ratio and MinHeight 0.5, the run is 0.5 / 1.5 = 0.333.
        If verStr <> "R2005" Then dSideSlope = 1.0 / dSideSlope

        'check some input vars
        If dWidth <= 0.0 Then
            ' Invalid values are replaced by their defaults. Width and cut width are logged as
            ' errors, fill width and MinHeight only as warnings, and drawing carries on in all
            ' four cases.
            Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanOrEqualToZero, "Width", "DitchFRA")
            dWidth = defWidth
        End If
        If dExtraCutWidth < 0.0 Then
            Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanZero, "ExtraCutWidth", "DitchFRA") '#171
            dExtraCutWidth = defExtraCutWidth
        End If
        If dExtraFillWidth < 0.0 Then
            Utilities.RecordWarning(corridorState, CorridorError.ValueShouldNotBeLessThanZero, "ExtraFillWidth", "DitchFRA") '#171
            dExtraFillWidth = defExtraFillWidth
        End If
        If dMinHeight < defMinHeight Then
            dMinHeight = defMinHeight
            Utilities.RecordWarning(corridorState, CorridorError.ValueTooSmall, "MinHeight", "DitchFRA") '#171
        End If

        ' The side sign is applied after validation so the checks above see unsigned values;
        ' dSideSlope stays unsigned, so later slope runs multiply by dSideCorr explicitly.
        dWidth = dSideCorr * dWidth
        dExtraCutWidth = dSideCorr * dExtraCutWidth
        dExtraFillWidth = dSideCorr * dExtraFillWidth

        Dim alignmentID As ObjectId
        Dim originMip As New PointInMem
        Dim originAbove As Boolean = False '#146
        Dim targetSurfaceId As ObjectId
        Dim belowSurface As Boolean
        Dim targetSurfaceWidthVar As WidthOffsetTarget = Nothing
        Dim targetSurfaceVaTarget As SlopeElevationTarget = Nothing
        ' Fills alignmentID and originMip, the absolute station, offset and elevation of the
        ' attachment point; surface probes below are built from originMip and their results
        ' converted back to offsets relative to it.
        Utilities.GetAlignmentAndOrigin(corridorState, alignmentID, originMip)
        If corridorState.Mode <> CorridorMode.Layout Then
            Try
                targetSurfaceId = surfaceParams.Value("TargetSurface")
            Catch
                ' Without a surface DrawImplement returns before adding any point.
                Utilities.RecordError(corridorState, CorridorError.LogicalNameNotFound, "TargetSurface", "DitchFRA")
                Exit Sub
            End Try
            Try
                targetSurfaceVaTarget = vaparam.Value("TargetVA")
            Catch
                ' A missing bottom profile sends DrawImplement to the MinHeight-deep branch.
                bInterceptWithSurface = False
            End Try
        End If

        If corridorState.Mode <> CorridorMode.Layout Then
            Dim markedPoint As ParamPoint = Nothing
            Try
                markedPoint = Utilities.GetMarkedPoint(sMarkedPointName, corridorState)
                If markedPoint.Elevation < corridorState.CurrentElevation Then originAbove = True
            Catch
                belowSurface = corridorState.IsAboveSurface(targetSurfaceId, alignmentID, originMip)
                If Not belowSurface Then originAbove = True
            End Try
        End If

        Dim points As PointCollection = corridorState.Points
        Dim links As LinkCollection = corridorState.Links
        Dim pointPlan As Point = Nothing
        Dim pFDext As Point = Nothing
        Dim pFCext As Point = Nothing
        Dim pFCext1 As Point = Nothing

        ' Two-element buffer reused for every link, holding its start and end point.
        Dim pointIds(1) As IPoint
        Dim pointMip As New PointInMem 'MakeSstarted
        Dim pointMip1 As New PointInMem
        Dim ptFC1 As IPoint = Nothing

        Dim offset As Double
        Dim elevation As Double
        Dim width As Double
        Dim height As Double = dMinHeight

        Dim zbp As Double
        Dim dist As Double
        Dim link1 As Link

        ' Layout mode has no targets, so the ditch is drawn to a fixed shape with MinHeight as
        ' depth. Left side with defaults gives (0,0), (1,0), (1.333,-0.5), (1.833,-0.5),
        ' (2.167,0); the right side mirrors the offsets.
        If corridorState.Mode = CorridorMode.Layout Then
            width = 0.0
            height = 0.0
            Dim slope As Double = -dSideSlope

            pointPlan = points.Add(width, height, "")
            If lSide = Side.Left Then
                width += dMFW
            Else
                width -= dMFW
            End If
            pFDext = points.Add(width, height, CodesSpecific.Codes.DitchIn.Code)

            ' Dividing by Math.Abs(slope) makes the sign of slope irrelevant; dSideCorr alone sets
            ' the direction.
            width += dSideCorr * dMinHeight / Math.Abs(slope)
            height -= dMinHeight
            pFCext = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

            width += dWidth
            pFCext1 = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

            width += dSideCorr * dMinHeight / Math.Abs(slope)
            height += dMinHeight
            ptFC1 = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

            ' The links chain the five points in order, each carrying the Datum, Top and Ditch
            ' codes; the target branch below builds the same chain.
            pointIds(0) = pointPlan
            pointIds(1) = pFDext
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

            pointIds(0) = pFDext
            pointIds(1) = pFCext
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

            pointIds(0) = pFCext
            pointIds(1) = pFCext1
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

            pointIds(0) = pFCext1
            pointIds(1) = ptFC1
            Dim link2 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link2.Codes.Add(CodesSpecific.Codes.Top.Code)
            link2.Codes.Add(CodesSpecific.Codes.Ditch.Code)
        Else
            width = 0.0
            height = 0.0
            pointPlan = points.Add(width, height, "")

            pointMip1.Station = originMip.Station

            ' Probe at the outer edge of a MinHeight-deep ditch placed after the fill bench. On
            ' the left with defaults it lies 1 + 0.5 + 2 × 0.5 / 1.5 = 2.167 out and 0.04 below
            ' the origin. A probe that is not above the surface sets originAbove, which selects
            ' the cut layout.
            width = dExtraFillWidth + dWidth + dSideCorr * (2 * dMinHeight / dSideSlope)
            pointMip1.Offset = originMip.Offset + width
            pointMip1.Elevation = originMip.Elevation + Math.Abs(dExtraFillWidth) * dExtraFillSlope
            originAbove = Not corridorState.IsAboveSurface(targetSurfaceId, alignmentID, pointMip1) '#146
            ' A profile that yields no elevation at this station counts as no profile.
            If bInterceptWithSurface Then
                Try
                    zbp = targetSurfaceVaTarget.GetElevation(alignmentID, corridorState.CurrentStation, Utilities.GetSide(CInt(lSide)))
                Catch
                    bInterceptWithSurface = False
                End Try
            End If
            If bInterceptWithSurface = False Then
                If originAbove Then '#146
                    ' Cut layout: the inner top point is at the end of the cut bench, which is the
                    ' origin with the default width 0. The bottom is MinHeight below it, and the
                    ' back slope rises outward at |dSideSlope| from the outer bottom corner until
                    ' it meets the surface. Left with defaults: (0,0), (0.333,-0.5), (0.833,-0.5).
                    width = dExtraCutWidth
                    height = Math.Abs(dExtraCutWidth) * dExtraCutSlope
                    pFDext = points.Add(width, height, CodesSpecific.Codes.DitchIn.Code)
                    width += dSideCorr * (dMinHeight / dSideSlope)
                    height -= dMinHeight
                    pFCext = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

                    width += dWidth
                    height += 0.0
                    pFCext1 = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

                    ' pointMip1 is rebuilt in absolute terms (origin plus relative offset) for
                    ' IntersectSurface; the result is made relative again below.
                    pointMip1.Offset = originMip.Offset + width
                    pointMip1.Elevation = originMip.Elevation + height

                    Dim projectionLine2 As IPoint = Nothing
                    ' dSideCorr = 1 is passed as a Boolean that is True only on the left side.
                    projectionLine2 = corridorState.IntersectSurface(targetSurfaceId, _
                                                  alignmentID, pointMip1, dSideCorr = 1, _
                                                  Math.Abs(dSideSlope))
                    offset = projectionLine2.Offset - originMip.Offset
                    elevation = projectionLine2.Elevation - originMip.Elevation

                    ptFC1 = points.Add(offset, elevation, CodesSpecific.Codes.TrenchBottom.Code)
                Else
                    ' Fill layout: the inner top point sits at the end of the fill bench, 1 out
                    ' and 0.04 down with the defaults.
                    width = dExtraFillWidth
                    height = Math.Abs(dExtraFillWidth) * dExtraFillSlope

                    pFDext = points.Add(width, height, CodesSpecific.Codes.DitchIn.Code)

                    ' The surface is searched downward from a probe at the full ditch footprint;
                    ' the hit becomes the outer top rim and the ditch is placed back from it.
                    width += dWidth + dSideCorr * (2 * dMinHeight / dSideSlope)
                    pointMip1.Offset = originMip.Offset + width
                    pointMip1.Elevation = originMip.Elevation + height
                    Dim projectionLine2 As IPoint = Nothing
                    projectionLine2 = corridorState.IntersectSurface(targetSurfaceId,
                                                  alignmentID, pointMip1, dSideCorr = 1,
                                                  -Math.Abs(dSideSlope))

                    width = projectionLine2.Offset - originMip.Offset
                    height = projectionLine2.Elevation - originMip.Elevation
                    ' Removing the footprint and adding one side run puts the inner bottom corner
                    ' at the hit offset minus the bottom width and one run, MinHeight below the
                    ' hit. On the left with defaults that is hit offset − 0.833 and hit elevation
                    ' − 0.5, so the back slope up to the hit keeps the 0.5 : 0.333 ratio.
                    width -= (dWidth + dSideCorr * (2 * dMinHeight / dSideSlope))
                    width += dSideCorr * (dMinHeight / dSideSlope)
                    height -= dMinHeight
                    pFCext = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

                    width += dWidth
                    height += 0.0
                    pFCext1 = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)
                    ' height was lowered by MinHeight, so the hit elevation is read again for the
                    ' last point.
                    height = projectionLine2.Elevation - originMip.Elevation
                    width = projectionLine2.Offset - originMip.Offset
                    ptFC1 = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)
                End If
            Else 'with the target surface 
                'Here we let Civil3d to create the section and finds the point to work with. But to do this, 
                'we would like to know certain things such as height, slopes etc...
                'We will get the Elevation depending on SIDE calling GetElevation function from VA.

                Try
                    ' Bottom elevation comes from the target profile on the ditch side; it was already
                    ' found to yield one at this station above.
                    zbp = targetSurfaceVaTarget.GetElevation(alignmentID, corridorState.CurrentStation, Utilities.GetSide(CInt(lSide)))
                Catch
                End Try

                'find if we are below or over the surface to set the ditch likewise
                If corridorState.IsAboveSurface(targetSurfaceId, alignmentID, originMip) Then
                    ' With a bottom profile the origin alone decides: if it is above the surface
                    ' the ditch starts from the fill bench, otherwise from the cut bench.
                    originAbove = False
                    dStartWidth = dExtraFillWidth
                    dStartSlope = dExtraFillSlope
                Else
                    originAbove = True
                    dStartWidth = dExtraCutWidth
                    dStartSlope = dExtraCutSlope
                End If
                width = dStartWidth
                height = Math.Abs(dStartWidth) * dStartSlope
                pFDext = points.Add(width, height, CodesSpecific.Codes.DitchIn.Code)

                ' The inner slope drops from the bench to the profile elevation zbp. The run is
                ' the absolute drop divided by dSideSlope, and the height reduces to zbp minus the
                ' origin elevation. Example, left side, fill defaults, origin 100, zbp 98.96: the
                ' bench is at 99.96, the drop is 1.0 and the run 0.667, so the bottom corner is
                ' (1.667, -1.04).
                width = width + dSideCorr * (Math.Abs(zbp - (originMip.Elevation + (Math.Abs(dStartWidth) * dStartSlope)))) / dSideSlope
                height = height + zbp - originMip.Elevation - (Math.Abs(dStartWidth) * dStartSlope)

                pFCext = points.Add(width, height, CodesSpecific.Codes.TrenchBottom.Code)

                width += dWidth
                height += 0.0
                pointMip1.Offset = originMip.Offset + width
                pointMip1.Elevation = originMip.Elevation + height

                Dim projectionLine2 As IPoint = Nothing
                ' The back slope is tried upward first; if IntersectSurface throws, it is retried
                ' downward.
                Try
                    projectionLine2 = corridorState.IntersectSurface(targetSurfaceId, _
                                                  alignmentID, pointMip1, dSideCorr = 1, _
                                                  Math.Abs(dSideSlope))
                Catch
                    projectionLine2 = corridorState.IntersectSurface(targetSurfaceId, _
                                                  alignmentID, pointMip1, dSideCorr = 1, _
                                                  -Math.Abs(dSideSlope))
                End Try

                ' Converted back to offsets relative to the origin, like the other points.
                offset = projectionLine2.Offset - originMip.Offset
                elevation = projectionLine2.Elevation - originMip.Elevation


                ptFC1 = points.Add(offset, elevation, CodesSpecific.Codes.TrenchBottom.Code)
            End If
            pointIds(0) = pointPlan
            pointIds(1) = pFDext
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

            pointIds(0) = pFDext
            pointIds(1) = pFCext
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

            pointIds(0) = pFCext
            pointIds(1) = pFCext1
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

            pointIds(0) = pFCext1
            pointIds(1) = ptFC1
            link1 = links.Add(pointIds, CodesSpecific.Codes.Datum.Code)
            link1.Codes.Add(CodesSpecific.Codes.Top.Code)
            link1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

        End If
    End Sub

End Class
