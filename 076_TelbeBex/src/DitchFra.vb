' Builds a ditch cross-section for a corridor subassembly. Two hook overrides register a target
' surface, a target profile and the numeric, integer and string inputs, and DrawImplement reads
' them back by the same keys, using the constant defaults when a read fails. Drawing adds five
' points: the origin, the ditch inlet, the inner trench corner, the outer bottom point and the
' point where the outer wall meets the surface. It joins them with four links, each coded Datum,
' Top and Ditch. In layout mode the shape has a fixed depth; otherwise the bottom lies either
' MinHeight below the inlet or at the target profile's elevation, and the outer wall is found by
' intersecting the surface.
Imports Autodesk.Civil.Runtime
Imports acRoadway = Autodesk.Civil.Roadway.DatabaseServices
Imports acDatabase = Autodesk.AutoCAD.DatabaseServices
Imports acGeometry = Autodesk.AutoCAD.Geometry

Public Class DitchFra
  Inherits SATemplate

  'Default values
  Const defWidth As Double = 0.5
  ''' <summary>
  ''' SideSlope is used as rise over run, so a drop of MinHeight spans MinHeight / sideSlope
  ''' horizontally. Except under R2005 it is inverted first: 0.6667 becomes 1.5, and a 0.5 drop
  ''' spans about 0.333, while under R2005 the same drop spans 0.75.
  ''' </summary>
  Const defSideSlope As Double = 0.6666666666666 'Ditch als Fruehjahrs Version
  Const defExtraCutWidth As Double = 0.0
  ''' <summary>
  ''' The extra slopes are applied as |width| * slope to get the inlet height. A cut width of 0
  ''' therefore keeps the inlet at the origin's height, and a fill width of 1.0 lowers it by 0.04.
  ''' </summary>
  Const defExtraCutSlope As Double = -0.04
  Const defExtraFillWidth As Double = 1.0
  Const defExtraFillSlope As Double = -0.04
  ''' <summary>
  ''' DrawImplement raises any MinHeight below 0.5 to 0.5, so this default is also the smallest
  ''' depth it uses.
  ''' </summary>
  Const defMinHeight As Double = 0.5

  ''' <summary>
  ''' Side 1 mirrors the offsets through offsetSign = -1.
  ''' </summary>
  Const SideDefault As Integer = 0
  ''' <summary>
  ''' Name of the marked point that DrawImplement looks up after upper-casing it. When that lookup
  ''' throws, the origin is tested against the surface instead.
  ''' </summary>
  Const defMarkName As String = "NONE"
  Const defWhatToDraw As Integer = 0


#Region "Logical Names"
  ''' <summary>
  ''' Registers the two targets this subassembly needs: the surface the outer wall meets and the
  ''' profile that sets the ditch bottom. DrawImplement reads them by these same keys from
  ''' ParamsSurface and ParamsElevationTarget.
  ''' </summary>
  Protected Overrides Sub GetLogicalNamesImplement(ByVal corridorState As CorridorState)
    'always call base class function
    MyBase.GetLogicalNamesImplement(corridorState)

    Dim param As ParamLong
    Dim paramsLong As ParamLongCollection
    paramsLong = corridorState.ParamsLong

    param = paramsLong.Add("TargetSurface", 1)
    param.DisplayName = "Surface"

    param = paramsLong.Add("TargetVA", 5)
    param.DisplayName = "Profil Fond Fosse"
  End Sub
#End Region

#Region "Input Parameters"
  ''' <summary>
  ''' Registers every input with its default. The keys here must match the Value lookups in
  ''' DrawImplement, whose Catch blocks substitute the defaults when a read fails.
  ''' </summary>
  Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)
    'always call base class function
    MyBase.GetInputParametersImplement(corridorState)

    Dim paramsLong As ParamLongCollection
    Dim paramsDouble As ParamDoubleCollection
    Dim paramsString As ParamStringCollection

    paramsLong = corridorState.ParamsLong
    paramsDouble = corridorState.ParamsDouble
    paramsString = corridorState.ParamsString

    paramsLong.Add("Side", SideDefault)
    paramsLong.Add("WhatToDraw", defWhatToDraw)

    paramsDouble.Add("Width", defWidth)
    paramsDouble.Add("MinHeight", defMinHeight)
    paramsDouble.Add("SideSlope", defSideSlope)
    paramsDouble.Add("ExtraCutSlope", defExtraCutSlope)
    paramsDouble.Add("ExtraCutWidth", defExtraCutWidth)
    paramsDouble.Add("ExtraFillSlope", defExtraFillSlope)
    paramsDouble.Add("ExtraFillWidth", defExtraFillWidth)

    paramsString.Add("MarkedPointName", defMarkName)
  End Sub
#End Region

#Region "Draw"
  ''' <summary>
  ''' Builds the section for corridorState.CurrentStation. It reads and clamps the inputs, decides
  ''' between cut and fill, adds five points relative to the origin and links them.
  ''' </summary>
  Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)

    Dim ReuseDitch As Boolean = True
    Dim DitchIsAboveSurface As Boolean

    Dim dElev As Double

    Dim paramsDouble As ParamDoubleCollection
    Dim paramsLong As ParamLongCollection
    Dim paramsString As ParamStringCollection
    Dim paramsElevationTarget As ParamElevationTargetCollection
    Dim pSurface As ParamSurfaceCollection
    paramsDouble = corridorState.ParamsDouble
    paramsLong = corridorState.ParamsLong
    paramsString = corridorState.ParamsString
    paramsElevationTarget = corridorState.ParamsElevationTarget
    pSurface = corridorState.ParamsSurface

    Dim points As acRoadway.IPoint()
    Dim iPointBottom As acRoadway.Point
    Dim iPointDitchIn As acRoadway.Point
    Dim iPointDitchTrenchCornerIn As acRoadway.Point
    Dim iPointDitchTrenchCornerOut As acRoadway.Point
    Dim iPointDitchOut As acRoadway.Point

    Dim iPointIntersect As acRoadway.PointInMem
    Dim linkDatum As acRoadway.Link
    Dim linkTop As acRoadway.Link
    Dim linkDitch1 As acRoadway.Link
    Dim linkTrench As acRoadway.Link

    Dim ditchHeight As Double
    Dim offsetDelta As Double
    Dim IsExtraCutActive As Boolean
    Dim elevCorr As Double

    Dim align As acDatabase.ObjectId  'Need for SlopeElevationTarget
    Dim surface As acDatabase.ObjectId
    Dim slopeElevationTarget As acRoadway.SlopeElevationTarget = Nothing
    Dim widthOffsetTarget As acRoadway.WidthOffsetTarget = Nothing
    Dim pointCollection As acRoadway.PointCollection
    Dim linkCollection As acRoadway.LinkCollection

#Region "Get Parameters and check them"
    '************************
    '* Get input parameters *
    '************************
    Dim side As Long
    ' Each read is wrapped so that a parameter that cannot be read leaves the matching default in
    ' place instead of stopping the draw.
    Try
      side = paramsLong.Value("Side")
    Catch
      side = SideDefault
    End Try
    ' Multiplying the widths and runs by offsetSign draws the same shape mirrored for Side 1.
    Dim offsetSign As Double = 1.0
    If side = 1 Then
      offsetSign = -1.0
    End If

    Dim MarkedPointName As String
    Try
      MarkedPointName = paramsString.Value("MarkedPointName")
    Catch
      MarkedPointName = defMarkName
    End Try
    MarkedPointName = UCase(MarkedPointName)

    Dim Width As Double
    Dim sideSlope As Double
    Dim ExtraCutWidth As Double
    Dim ExtraCutSlope As Double
    Dim ExtraFillWidth As Double
    Dim ExtraFillSlope As Double
    Dim MinHeight As Double
    Dim WhatToDraw As Long
    Try
      Width = paramsDouble.Value("Width")
    Catch
      Width = defWidth
    End Try
    Try
      sideSlope = paramsDouble.Value("SideSlope")
    Catch
      sideSlope = defSideSlope
    End Try
    Try
      ExtraCutWidth = paramsDouble.Value("ExtraCutWidth")
    Catch
      ExtraCutWidth = defExtraCutWidth
    End Try
    Try
      ExtraCutSlope = paramsDouble.Value("ExtraCutSlope")
    Catch
      ExtraCutSlope = defExtraCutSlope
    End Try
    Try
      ExtraFillWidth = paramsDouble.Value("ExtraFillWidth")
    Catch
      ExtraFillWidth = defExtraFillWidth
    End Try
    Try
      ExtraFillSlope = paramsDouble.Value("ExtraFillSlope")
    Catch
      ExtraFillSlope = defExtraFillSlope
    End Try
    Try
      MinHeight = paramsDouble.Value("MinHeight")
    Catch
      MinHeight = defMinHeight
    End Try
    Try
      WhatToDraw = paramsLong.Value("WhatToDraw")
    Catch
      WhatToDraw = defWhatToDraw
    End Try

    ' dElev is used only in layout mode, as the run from the origin to the inlet. It is taken from
    ' the raw inputs, before the checks and the sign. With defaults it is the fill width 1.0; with
    ' both extra widths at 0 it falls back to MinHeight 0.5.
    If (ExtraFillWidth > 0) Then
      dElev = ExtraFillWidth
    ElseIf ExtraCutWidth > 0 Then
      dElev = ExtraCutWidth
    Else
      dElev = MinHeight
    End If

#Region "1.0 Berg - Workaround Geometric Slope vs CAD Slope"
    'Versionsabhaengig!!
    Dim sVersion As String = Utilities.GetVersion(corridorState)
    ' Every version string other than R2005 inverts the entered slope, which the runs below then
    ' divide into MinHeight.
    If sVersion <> "R2005" Then
      sideSlope = 1 / sideSlope
    End If
#End Region

    '***********************************************
    '* Check parameters and ensure limiting values *
    '***********************************************
    If Width <= 0 Then
      ' Invalid values are reported and replaced so that drawing continues. The checks test
      ' magnitudes because the side sign is applied only afterwards.
      Utilities.RecordError(corridorState, CType(-2147221485, CorridorError), "Width", "DitchFRA")
      Width = defWidth
    End If

    If ExtraCutWidth < 0.0 Then
      Utilities.RecordError(corridorState, CType(-2147221484, CorridorError), "ExtraCutWidth", "DitchFRA")
      ExtraCutWidth = 0.0
    End If

    If ExtraFillWidth < 0.0 Then
      Utilities.RecordWarning(corridorState, CType(-2147221484, CorridorError), "ExtraFillWidth", "DitchFRA")
      ' A negative fill width raises only a warning and becomes 1.0, while a negative cut width
      ' raises an error and becomes 0.
      ExtraFillWidth = 1.0
    End If

    If MinHeight < 0.5 Then
      MinHeight = 0.5
      Utilities.RecordWarning(corridorState, CType(-2147221481, CorridorError), "MinHeight", "DitchFRA")
    End If

    ' From here on the three widths carry the side sign, so adding them always moves outward. For
    ' example, Width 0.5 on Side 1 becomes -0.5.
    Width = offsetSign * Width
    ExtraCutWidth = offsetSign * ExtraCutWidth
    ExtraFillWidth = offsetSign * ExtraFillWidth
#End Region

#Region "Check Reuse"
    '**********************
    '* Check reuse Graben *
    '**********************
    Dim origin As acRoadway.PointInMem = New acRoadway.PointInMem()
    IsExtraCutActive = False

    ' Fills align and origin. Every point added below is relative to origin, and the absolute
    ' probe points add origin.Offset and origin.Elevation back.
    Utilities.GetAlignmentAndOrigin(corridorState, align, origin)
    surface = Nothing
    widthOffsetTarget = Nothing
    slopeElevationTarget = Nothing

    ' Targets are read only outside layout mode. Without a surface an error is recorded and
    ' nothing is drawn; a missing profile only turns off profile reuse.
    If corridorState.Mode <> CorridorMode.Layout Then           '**** Layout-Mode
      '**** TargetSurface
      Try
        surface = pSurface.Value("TargetSurface")
      Catch
        Utilities.RecordError(corridorState, CType(-2147221499, CorridorError), "TargetSurface", "DitchFRA")
        Exit Sub
      End Try

      '**** ZielH&H
      Try
        slopeElevationTarget = paramsElevationTarget.Value("TargetVA")
      Catch
        ReuseDitch = False
      End Try
    End If


    ' First cut-or-fill guess: cut when the marked point lies below the current elevation, or, if
    ' the marked point cannot be found, when the origin is not above the surface. The flag is set
    ' again from the probe further down before it is first read.
    If corridorState.Mode <> CorridorMode.Layout Then               '**** Layout-Mode
      Dim paramPoint As ParamPoint = Nothing
      Try

        '* Versuche mit MittelspurversatzPunkt = Ableitungspunkt ...
        paramPoint = Utilities.GetMarkedPoint(MarkedPointName, corridorState)
        If paramPoint.Elevation < corridorState.CurrentElevation Then
          IsExtraCutActive = True
        End If
      Catch
        DitchIsAboveSurface = corridorState.IsAboveSurface(surface, align, origin)
        If (DitchIsAboveSurface = False) Then
          IsExtraCutActive = True
        End If

      End Try
    End If

#End Region

    '*****************************
    '* get lists for all objects *
    '*****************************
    pointCollection = corridorState.Points
    linkCollection = corridorState.Links
    iPointBottom = Nothing
    iPointDitchIn = Nothing
    iPointDitchTrenchCornerIn = Nothing
    iPointDitchTrenchCornerOut = Nothing
    iPointDitchOut = Nothing


#Region " 4.2 Start Ditch & CL Ditch"
    ' Two-element array holding the start and end point of each link.
    ReDim points(1)

    iPointIntersect = New acRoadway.PointInMem()

    '*********************
    '* generate ditch    *
    '*********************
    Dim HTrench As Double
    Dim DitchCornerOut As acRoadway.IPoint
    ditchHeight = MinHeight             '*** 03.09.06
    offsetDelta = 0.0

#Region " 4.3 CL/Oberkante Bankett / Grabenboden"

#Region "Layout Mode"
    '************************
    '* LayoutModus          '
    '************************
    If (corridorState.Mode = CorridorMode.Layout) Then
      offsetDelta = 0.0
      elevCorr = 0.0
      ' Only the magnitude of ConstSlope is used, so both walls run MinHeight / |sideSlope| for a
      ' drop of MinHeight.
      Dim ConstSlope As Double = -sideSlope
      iPointBottom = pointCollection.Add(offsetDelta, elevCorr, "")

      ' The inlet offset is chosen by Side directly rather than by offsetSign: Side 0 adds dElev,
      ' and any other value subtracts it.
      If side = 0 Then
        offsetDelta = offsetDelta + dElev
      Else
        offsetDelta = offsetDelta - dElev
      End If

      iPointDitchIn = pointCollection.Add(offsetDelta, elevCorr, CodesSpecific.Codes.DitchIn.Code)
      offsetDelta = offsetDelta + offsetSign * MinHeight / Math.Abs(ConstSlope)
      elevCorr = elevCorr - MinHeight
      iPointDitchTrenchCornerIn = pointCollection.Add(offsetDelta, elevCorr, _
         CodesSpecific.Codes.TrenchBottom.Code)
      ' Width already carries the side sign, so no offsetSign is applied here.
      offsetDelta = offsetDelta + Width
      iPointDitchOut = pointCollection.Add(offsetDelta, elevCorr, CodesSpecific.Codes.TrenchBottom.Code)
      offsetDelta = offsetDelta + offsetSign * MinHeight / Math.Abs(ConstSlope)
      elevCorr = elevCorr + MinHeight
      iPointDitchTrenchCornerOut = pointCollection.Add(offsetDelta, elevCorr, _
         CodesSpecific.Codes.TrenchBottom.Code)

      ' Links
      points(0) = iPointBottom
      points(1) = iPointDitchIn
      linkDatum = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
      linkDatum.Codes.Add(CodesSpecific.Codes.Top.Code)
      linkDatum.Codes.Add(CodesSpecific.Codes.Ditch.Code)

      ' Links/Oben
      points(0) = iPointDitchIn
      points(1) = iPointDitchTrenchCornerIn
      linkTop = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
      linkTop.Codes.Add(CodesSpecific.Codes.Top.Code)
      linkTop.Codes.Add(CodesSpecific.Codes.Ditch.Code)

      ' Rechts/Unten
      points(0) = iPointDitchTrenchCornerIn
      points(1) = iPointDitchOut
      linkDitch1 = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
      linkDitch1.Codes.Add(CodesSpecific.Codes.Top.Code)
      linkDitch1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

      ' Rechts/Oben
      points(0) = iPointDitchOut
      points(1) = iPointDitchTrenchCornerOut
      linkTrench = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
      linkTrench.Codes.Add(CodesSpecific.Codes.Top.Code)
      linkTrench.Codes.Add(CodesSpecific.Codes.Ditch.Code)
      Exit Sub
    End If
#End Region

    '******************************** 
    '* corridor mode != layout mode *
    '********************************
    offsetDelta = 0.0
    elevCorr = 0.0

    '* Fosse Punkte
    Dim HGraben As Double
    Dim hVAAlign As Double              '* Vorgabe H&H (CivilView)
    Dim hVASub As Double                '* Darstellung (Subassembly)

    '***********
    '* Startlage VA H+H          :R01-
    '***********
    iPointBottom = pointCollection.Add(offsetDelta, elevCorr, "")
    iPointIntersect.Station = origin.Station
    ' Probe point for cut or fill. It lies past the fill shoulder, the bottom width and two wall
    ' runs, at the shoulder's height. With defaults on Side 0 it sits 1.0 + 0.5 + 2 * 0.5 / 1.5 =
    ' 2.167 out and 0.04 below the origin.
    offsetDelta = ExtraFillWidth + Width + offsetSign * (2 * MinHeight / sideSlope)
    iPointIntersect.Offset = origin.Offset + offsetDelta
    iPointIntersect.Elevation = origin.Elevation + System.Math.Abs(ExtraFillWidth) * ExtraFillSlope

    '* ermittle Lage Versatz-Punkt zu 'R01'
    IsExtraCutActive = Not corridorState.IsAboveSurface(surface, align, iPointIntersect)


    'Start links - Graben
    ' A profile that yields no elevation at this station switches off reuse, like a missing one.
    If ReuseDitch Then
      ' Whether the profile yields an elevation at this station on this side decides which of the
      ' two constructions below is used.
      Try
        hVAAlign = slopeElevationTarget.GetElevation(align, corridorState.CurrentStation, Utilities.GetSide(CInt(side)))
      Catch
        ReuseDitch = False
      End Try
    End If

    'Test H&H
    If (ReuseDitch <> True) Then        '*** "R01-"
      ' Cut: the inlet sits at the cut shoulder, the inner wall drops MinHeight over MinHeight /
      ' sideSlope, the bottom runs Width, and the outer wall climbs to the ground.
      If IsExtraCutActive Then
        offsetDelta = ExtraCutWidth
        HTrench = Math.Abs(ExtraCutWidth) * ExtraCutSlope
        iPointDitchIn = pointCollection.Add(offsetDelta, HTrench, CodesSpecific.Codes.DitchIn.Code)

        offsetDelta = offsetDelta + offsetSign * (MinHeight / sideSlope)
        HTrench = HTrench - MinHeight
        iPointDitchTrenchCornerIn = pointCollection.Add(offsetDelta, _
              HTrench, CodesSpecific.Codes.TrenchBottom.Code)

        offsetDelta = offsetDelta + Width
        HTrench = HTrench + 0.0
        iPointDitchOut = pointCollection.Add(offsetDelta, _
            HTrench, CodesSpecific.Codes.TrenchBottom.Code)

        iPointIntersect.Offset = origin.Offset + offsetDelta
        iPointIntersect.Elevation = origin.Elevation + HTrench
        DitchCornerOut = Nothing
        ' IntersectSurface starts at the outer bottom corner with a rising slope of |sideSlope|
        ' and is passed Side <> 1 as its side flag. Its result is absolute and is made relative to
        ' the origin next.
        DitchCornerOut = corridorState.IntersectSurface(surface, align, _
            iPointIntersect, (side <> 1), Math.Abs(sideSlope))

        offsetDelta = DitchCornerOut.Offset - origin.Offset
        HTrench = DitchCornerOut.Elevation - origin.Elevation
        iPointDitchTrenchCornerOut = pointCollection.Add(offsetDelta, _
            HTrench, CodesSpecific.Codes.TrenchBottom.Code)

      Else                              '**** Opposite side
        ' Fill: here the probe lies above the ground, so the surface point is found first by
        ' searching with a falling slope, and the trench is then placed back from it.
        offsetDelta = ExtraFillWidth
        HTrench = Math.Abs(ExtraFillWidth) * ExtraFillSlope
        iPointDitchIn = pointCollection.Add(offsetDelta, HTrench, CodesSpecific.Codes.DitchIn.Code)

        offsetDelta = offsetDelta + Width + offsetSign * (2 * MinHeight / sideSlope)
        iPointIntersect.Offset = origin.Offset + offsetDelta
        iPointIntersect.Elevation = origin.Elevation + HTrench

        DitchCornerOut = Nothing
        DitchCornerOut = corridorState.IntersectSurface(surface, align, _
            iPointIntersect, (side <> 1), -Math.Abs(sideSlope))

        offsetDelta = DitchCornerOut.Offset - origin.Offset
        HTrench = DitchCornerOut.Elevation - origin.Elevation

        ' Stepping back Width plus two runs and forward one run puts the inner corner Width plus
        ' one run inside the surface point and MinHeight below it. Example: a surface point at
        ' (3.0, -0.6) with defaults gives an inner corner at (2.167, -1.1), an outer bottom point
        ' at (2.667, -1.1), and a climb back to (3.0, -0.6).
        offsetDelta = offsetDelta - Width - offsetSign * (2 * MinHeight / sideSlope)
        offsetDelta = offsetDelta + offsetSign * ((MinHeight) / sideSlope)
        HTrench = HTrench - MinHeight
        iPointDitchTrenchCornerIn = pointCollection.Add(offsetDelta, _
                  HTrench, CodesSpecific.Codes.TrenchBottom.Code)

        offsetDelta = offsetDelta + Width
        HTrench = HTrench + 0.0
        iPointDitchOut = pointCollection.Add(offsetDelta, _
            HTrench, CodesSpecific.Codes.TrenchBottom.Code)

        'Ableitungspunkt
        HTrench = DitchCornerOut.Elevation - origin.Elevation
        offsetDelta = DitchCornerOut.Offset - origin.Offset
        iPointDitchTrenchCornerOut = pointCollection.Add(offsetDelta, _
            HTrench, CodesSpecific.Codes.TrenchBottom.Code)
      End If

    Else                                                '**** Reuse = local
      '* "R02+, R03+, R04+ / R05+: R01-"
      '* 3. Berechne aus Ist-Lage und H&H-Ableitungspunkt-3D-Vorgabe SollAbleitungspunkt

      'Entnehme Hoehe H&H-Spec
      Try
        ' The profile was already found to yield an elevation at this station above.
        hVAAlign = slopeElevationTarget.GetElevation(align, corridorState.CurrentStation, Utilities.GetSide(CInt(side)))
      Catch

      End Try

      'Ermittle aktuelle Lage
      If corridorState.IsAboveSurface(surface, align, origin) = True Then  '*** 'RO1-' oder 'R02-'
        ' With a profile, cut or fill is decided again from the origin alone. elevCorr then holds
        ' the shoulder width and hVASub its slope, both taken from the fill or cut inputs.
        IsExtraCutActive = False                                             '*** 'R01-', 'R02-'
        elevCorr = ExtraFillWidth
        hVASub = ExtraFillSlope

      Else
        IsExtraCutActive = True                                            '*** 'R02+, R03+, R04+ / R05+'
        elevCorr = ExtraCutWidth
        hVASub = ExtraCutSlope
      End If

      '********
      '* LINK *
      '********
      offsetDelta = elevCorr                                            '*** elevCorr: aktuelle_Lage, Slopecorr
      ' The inlet sits at the shoulder: offset elevCorr, with height |elevCorr| * hVASub relative
      ' to the origin.
      HGraben = Math.Abs(elevCorr) * hVASub
      iPointDitchIn = pointCollection.Add(offsetDelta, HGraben, CodesSpecific.Codes.DitchIn.Code)

      ' The inner corner's absolute elevation is set to the profile elevation hVAAlign, with a run
      ' equal to the absolute height difference over sideSlope. Example: with the origin at 100.0
      ' and a 1.0 fill shoulder at -0.04, the inlet is at 99.96. A profile at 99.2 gives a drop of
      ' 0.76, a run of 0.76 / 1.5 = 0.507 and a corner at (1.507, -0.8). A profile above the inlet
      ' still moves the corner outward while raising it.
      offsetDelta = offsetDelta + offsetSign * Math.Abs(hVAAlign - (origin.Elevation + _
                    Math.Abs(elevCorr) * hVASub)) / sideSlope       '*** Div/Sub

      HGraben = HGraben + (hVAAlign - origin.Elevation - Math.Abs(elevCorr) * hVASub) '*** AddSub

      'second point
      iPointDitchTrenchCornerIn = pointCollection.Add(offsetDelta, _
                  HGraben, CodesSpecific.Codes.TrenchBottom.Code)

      ' The bottom stays flat for Width, so its outer end also lies at the profile elevation.
      offsetDelta = offsetDelta + Width
      HGraben = HGraben + 0.0
      iPointDitchOut = pointCollection.Add(offsetDelta, HGraben, CodesSpecific.Codes.TrenchBottom.Code)

      iPointIntersect.Offset = origin.Offset + offsetDelta
      iPointIntersect.Elevation = origin.Elevation + HGraben

      DitchCornerOut = Nothing
      ' The search first rises from the outer bottom corner. If that call throws, it is repeated
      ' with a falling slope of the same size.
      Try
        DitchCornerOut = corridorState.IntersectSurface(surface, align, _
            iPointIntersect, (side <> 1), Math.Abs(sideSlope))
      Catch
        DitchCornerOut = corridorState.IntersectSurface(surface, align, _
            iPointIntersect, (side <> 1), -Math.Abs(sideSlope))
      End Try

      ' The surface point becomes the outer corner, made relative to the origin like the other
      ' points.
      offsetDelta = DitchCornerOut.Offset - origin.Offset
      HGraben = DitchCornerOut.Elevation - origin.Elevation
      iPointDitchTrenchCornerOut = pointCollection.Add(offsetDelta, _
                        HGraben, CodesSpecific.Codes.TrenchBottom.Code)
    End If

#End Region
#End Region

#Region "Links definieren"
    ' Every non-layout mode ends here with four links, in order: bottom to inlet, inlet to inner
    ' corner, inner corner to outer bottom, and outer bottom to surface point. Each is coded
    ' Datum, Top and Ditch, and points is refilled just before every Add.
    points(0) = iPointBottom
    points(1) = iPointDitchIn
    linkDatum = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
    linkDatum.Codes.Add(CodesSpecific.Codes.Top.Code)
    linkDatum.Codes.Add(CodesSpecific.Codes.Ditch.Code)

    points(0) = iPointDitchIn
    points(1) = iPointDitchTrenchCornerIn
    linkTop = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
    linkTop.Codes.Add(CodesSpecific.Codes.Top.Code)
    linkTop.Codes.Add(CodesSpecific.Codes.Ditch.Code)

    points(0) = iPointDitchTrenchCornerIn
    points(1) = iPointDitchOut
    linkDitch1 = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
    linkDitch1.Codes.Add(CodesSpecific.Codes.Top.Code)
    linkDitch1.Codes.Add(CodesSpecific.Codes.Ditch.Code)

    ' The last link is the outer wall, from the outer bottom point to the point on the surface.
    points(0) = iPointDitchOut
    points(1) = iPointDitchTrenchCornerOut
    linkTrench = linkCollection.Add(points, CodesSpecific.Codes.Datum.Code)
    linkTrench.Codes.Add(CodesSpecific.Codes.Top.Code)
    linkTrench.Codes.Add(CodesSpecific.Codes.Ditch.Code)

#End Region

  End Sub
#End Region

End Class
