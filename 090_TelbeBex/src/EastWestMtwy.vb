Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Runtime

''' <summary>
''' Corridor subassembly for a dual-carriageway section. It registers its targets and parameters,
''' then draws every layer relative to the attachment point at each station.
''' </summary>
Public Class EastWestMtwy
  Inherits Autodesk.Civil.Runtime.SATemplate
  ''' <summary>
  ''' Widths and depths are in drawing units; slopes are rise over run, so -2.5 / 100 is -2.5 %.
  ''' Integer constants select options that DrawImplement reads.
  ''' </summary>
  Private Const defMedianWidthLeft As Double = 1.8
  ''' <summary>
  ''' Each median width is the offset from the attachment point to the first pair of points on that
  ''' side. Added to the lane width, it gives the half width drawn when no width target applies: 1.8
  ''' + 10.5 = 12.3 on each side with these defaults.
  ''' </summary>
  Private Const defMedianWidthRight As Double = 1.8
  ''' <summary>
  ''' Lane widths enter the section only through that sum. When a width target resolves, the whole
  ''' half width is replaced, and this value no longer affects the drawing at that station.
  ''' </summary>
  Private Const defLaneWidthLeft As Double = 10.5
  Private Const defLaneWidthRight As Double = 10.5
  ''' <summary>
  ''' Lane slope source read in DrawImplement. 1 takes the alignment's outside-lane cross slope and
  ''' 2 derives the slope from the elevation target. Any other value, including this 0, keeps
  ''' LaneSuperelevDefault. The lookups run only outside layout mode, so in layout the default slope
  ''' applies whatever the type.
  ''' </summary>
  Private Const defLaneSuperelevTypeLeft As Integer = 0
  ''' <summary>
  ''' A negative value makes the lane fall away from the axis. At -2.5 % the left lane edge, 12.3
  ''' out, sits 0.3075 below the attachment point.
  ''' </summary>
  Private Const defLaneSuperelevDefaultLeft As Double = -2.5 / 100.0
  Private Const defLaneSuperelevTypeRight As Integer = 0
  Private Const defLaneSuperelevDefaultRight As Double = -2.5 / 100.0
  Private Const defPave1Depth As Double = 0.06
  ''' <summary>
  ''' Pave1Slope appears only in the divisor of the outward step of the pave1 bottom edge,
  ''' pave1Depth / (Pave1Slope + lane slope). With this default the step is about 6e-11, so the
  ''' pave1 outer face runs in effect straight down from the lane edge.
  ''' </summary>
  Private Const defPave1Slope As Double = 999999999.9
  Private Const defPave2Depth As Double = 0.09
  ''' <summary>
  ''' With slope 1.0 and a -2.5 % lane, the pave2 bottom edge steps out 0.09 / 0.975 ≈ 0.0923 beyond
  ''' the pave1 edge. That step also fixes the offset of the base and subbase edges.
  ''' </summary>
  Private Const defPave2Slope As Double = 1.0
  ''' <summary>
  ''' Base and subbase depths are measured straight down. They stay constant across the width unless
  ''' the subbase crossfall rule changes the subbase depth.
  ''' </summary>
  Private Const defBaseDepth As Double = 0.3
  Private Const defSubbaseDepth As Double = 0.95
  ''' <summary>
  ''' 1 enables the separate subbase crossfall rules in DrawImplement. 0, and any other value, keep
  ''' the subbase bottom parallel to the lane at SubbaseDepth.
  ''' </summary>
  Private Const defSubbaseCrossfallType As Integer = 0
  Private Const defSubbaseCrossfall As Double = 4.0 / 100.0
  ''' <summary>
  ''' This is read only when the crossfall type is 1 and a lane slope is exactly zero. A nonzero
  ''' value then puts the high point of the subbase bottom at the ridge distance instead of at the
  ''' axis.
  ''' </summary>
  Private Const defSubbaseRidge As Integer = 1
  ''' <summary>
  ''' The ridge points are placed at this distance from the axis on both sides at every station,
  ''' whatever the crossfall type.
  ''' </summary>
  Private Const defSubbaseRidgeDistance As Double = 3.5
  ''' <summary>
  ''' 0 omits that shoulder and adds padding points in its place; any other value draws the
  ''' shoulder.
  ''' </summary>
  Private Const defShoulderLeft As Integer = 1
  Private Const defShoulderWidthLeft As Double = 3.1
  Private Const defShoulderRight As Integer = 1
  Private Const defShoulderWidthRight As Double = 3.1
  ''' <summary>
  ''' Shoulder slope rule shared by both sides. 0 follows the lane, 1 uses ShoulderSuperelevDefault,
  ''' 2 picks between the default, lane and reverse slopes, and 3 reads the alignment shoulder cross
  ''' slope. Only types 1 and 3 are then limited by the breakover value.
  ''' </summary>
  Private Const defShoulderSuperelevType As Integer = 1
  Private Const defShoulderSuperelevDefault As Double = -4.0 / 100.0
  Private Const defShoulderBreakoverLimit As Double = 8.0 / 100.0
  ''' <summary>
  ''' Used only by rule 2, when a lane rises outward more steeply than the magnitude of the default
  ''' shoulder slope.
  ''' </summary>
  Private Const defShoulderDesignReverseSlope As Double = -1.5 / 100.0
  ''' <summary>
  ''' Width by which each pavement layer is carried onto the shoulder. Zero or less draws no
  ''' extension shapes, and the shoulder body then starts at the lane edge.
  ''' </summary>
  Private Const defShoulderPaveExtension As Double = 0.3
  ''' <summary>
  ''' 1 draws cut or fill on that side and 0 adds twenty placeholder points; any other value adds
  ''' nothing for that side.
  ''' </summary>
  Private Const defCutFillLeft As Integer = 1
  ''' <summary>
  ''' In layout mode this flag alone chooses the side treatment: 0 draws cut and nonzero draws fill.
  ''' With the defaults, layout therefore shows cut on the left and fill on the right.
  ''' </summary>
  Private Const defCutOrFillLeftLayout As Integer = 0
  Private Const defCutFillRight As Integer = 1
  Private Const defCutOrFillRightLayout As Integer = 1
  ''' <summary>
  ''' Passed as the threshold to the surface test that decides between fill and cut at the outermost
  ''' top edge.
  ''' </summary>
  Private Const defFillMinHeight As Double = 0.2
  ''' <summary>
  ''' Total horizontal width of the fill earth top, measured from the shoulder or lane edge, with
  ''' the base extension included.
  ''' </summary>
  Private Const defFillEarthWidth As Double = 1.5
  Private Const defFillEarthSlope As Double = -8.0 / 100.0
  Private Const defFillEarthDaylightSlope As Double = 1.0
  ''' <summary>
  ''' A zero extension does not suppress the fill base block. The block test also adds a term from
  ''' FillBaseSlope, and that term is nonzero with the default slope.
  ''' </summary>
  Private Const defFillBaseExtension As Double = 0.0
  Private Const defFillBaseSlope As Double = 1.0
  ''' <summary>
  ''' Width by which the fill subbase top steps out beyond the bottom of the fill base face before
  ''' its own finish slope drops to the subbase bottom line.
  ''' </summary>
  Private Const defFillSubbaseExtension As Double = 0.2
  Private Const defFillSubbaseSlope As Double = 1.0
  ''' <summary>
  ''' Horizontal distance from the shoulder edge, or from the lane edge when there is no shoulder,
  ''' to the inner top of the ditch.
  ''' </summary>
  Private Const defCutWidthToDitch As Double = 1.0
  ''' <summary>
  ''' Zero gives a V-shaped ditch, with both bottom points at one offset and no flowline link.
  ''' </summary>
  Private Const defCutDitchBaseWidth As Double = 0.0
  Private Const defCutDitchInnerSlope As Double = 1.0
  Private Const defCutDitchOuterSlope As Double = 1.0
  Private Const defCutWidthFromDitch As Double = 0.5
  ''' <summary>
  ''' Each ditch side spans this depth divided by its own slope, measured horizontally. With 1.0
  ''' slopes the ditch is 0.6 wide at the top.
  ''' </summary>
  Private Const defCutDitchDepth As Double = 0.3
  Private Const defCutSlopeToDitch As Double = -8.0 / 100.0
  Private Const defCutSlopeFromDitch As Double = 5.0 / 100.0
  ''' <summary>
  ''' 0 makes the cut base and subbase faces follow the inner ditch wall. Other values use
  ''' CutBaseExtension, CutBaseSlope, CutSubbaseExtension and CutSubbaseSlope instead.
  ''' </summary>
  Private Const defCutExtensionType As Integer = 0
  Private Const defCutEarthDaylightSlope As Double = 1.0
  Private Const defCutBaseExtension As Double = 0.0
  Private Const defCutBaseSlope As Double = 1.0
  ''' <summary>
  ''' Read only when the cut extension type is not 0, both in the block test and in the subbase
  ''' step.
  ''' </summary>
  Private Const defCutSubbaseExtension As Double = 0.5
  Private Const defCutSubbaseSlope As Double = 1.0

  ''' <summary>
  ''' Shape code given to the earth blocks beside the road, in both cut and fill.
  ''' </summary>
  Private Const sCodeSousAccotement As String = "SousAccotement"

  ''' <summary>
  ''' Target names the user maps in the corridor: left and right width offsets, left and right
  ''' superelevation profiles, and the target surface. These keys must match the strings
  ''' DrawImplement reads.
  ''' </summary>
  Protected Overrides Sub GetLogicalNamesImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    ' The base registration runs first, and the five names below are added to the same collection
    ' after it.
    MyBase.GetLogicalNamesImplement(corridorState)

    ' Every target is registered in ParamsLong with a logical-name type. DrawImplement later reads
    ' each one by the same key from the typed collections for offset targets, elevation targets
    ' and surfaces.
    Dim paramsLong As ParamLongCollection = corridorState.ParamsLong

    ' DrawImplement requires this target to lie left of the left median edge, and WidthRightAlign
    ' to lie right of the right one. A target on the wrong side records an error, and the
    ' parameter width is drawn instead.
    Dim param As ParamLong = paramsLong.Add("WidthLeftAlign", ParamLogicalNameType.OffsetTarget)
    param.DisplayName = "Bord gauche Chaussée"

    param = paramsLong.Add("WidthRightAlign", ParamLogicalNameType.OffsetTarget)
    param.DisplayName = "Bord droit Chaussée"

    ' The elevation targets are read only when the matching lane slope type is 2 and that side's
    ' half width came from its width target.
    param = paramsLong.Add("SuperelevLeftProf", ParamLogicalNameType.ElevationTarget)
    param.DisplayName = "Profil pour dévers gauche"

    param = paramsLong.Add("SuperelevRightProf", ParamLogicalNameType.ElevationTarget)
    param.DisplayName = "Profil pour dévers droit"

    ' The surface is read only when a side has cut or fill enabled and the corridor is not in
    ' layout mode.
    param = paramsLong.Add("TargetSurface", ParamLogicalNameType.Surface)
    param.DisplayName = "Surface"

  End Sub

  ''' <summary>
  ''' Declares each input with its default. The names must match the reads in DrawImplement, which
  ''' fall back to the same constants.
  ''' </summary>
  Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    ' Base parameters are declared before this class's own inputs.
    MyBase.GetInputParametersImplement(corridorState)

    ' Integer options go into ParamsLong and measures into ParamsDouble. DrawImplement must read
    ' each name from the collection it is added to here; any read that throws there falls back to
    ' the constant.
    Dim paramsLong As ParamLongCollection = corridorState.ParamsLong
    Dim paramsDouble As ParamDoubleCollection = corridorState.ParamsDouble

    ' Each default here is the same constant DrawImplement falls back on. A value that cannot be
    ' read and a value left untouched therefore draw the same section.
    paramsDouble.Add("MedianWidthLeft", defMedianWidthLeft)
    paramsDouble.Add("MedianWidthRight", defMedianWidthRight)
    paramsDouble.Add("LaneWidthLeft", defLaneWidthLeft)
    paramsDouble.Add("LaneWidthRight", defLaneWidthRight)
    ' The slope type is declared as Long, next to the default slope it can replace.
    paramsLong.Add("LaneSuperelevTypeLeft", defLaneSuperelevTypeLeft)
    paramsDouble.Add("LaneSuperelevDefaultLeft", defLaneSuperelevDefaultLeft)
    paramsLong.Add("LaneSuperelevTypeRight", defLaneSuperelevTypeRight)
    paramsDouble.Add("LaneSuperelevDefaultRight", defLaneSuperelevDefaultRight)
    ' Pavement layers are declared from the top down: pave1, pave2, base, then subbase.
    paramsDouble.Add("Pave1Depth", defPave1Depth)
    paramsDouble.Add("Pave1Slope", defPave1Slope)
    paramsDouble.Add("Pave2Depth", defPave2Depth)
    paramsDouble.Add("Pave2Slope", defPave2Slope)
    paramsDouble.Add("BaseDepth", defBaseDepth)
    paramsDouble.Add("SubbaseDepth", defSubbaseDepth)
    ' The crossfall options follow the subbase depth they act on. The ridge distance is used even
    ' when the crossfall type is 0, because the ridge points are always placed.
    paramsLong.Add("SubbaseCrossfallType", defSubbaseCrossfallType)
    paramsDouble.Add("SubbaseCrossfall", defSubbaseCrossfall)
    paramsLong.Add("SubbaseRidge", defSubbaseRidge)
    paramsDouble.Add("SubbaseRidgeDistance", defSubbaseRidgeDistance)
    ' Shoulder switches and widths are declared per side. The slope rule, default slope, breakover
    ' limit, reverse slope and pavement extension are shared by both shoulders.
    paramsLong.Add("ShoulderLeft", defShoulderLeft)
    paramsDouble.Add("ShoulderWidthLeft", defShoulderWidthLeft)
    paramsLong.Add("ShoulderRight", defShoulderRight)
    paramsDouble.Add("ShoulderWidthRight", defShoulderWidthRight)
    paramsLong.Add("ShoulderSuperelevType", defShoulderSuperelevType)
    paramsDouble.Add("ShoulderSuperelevDefault", defShoulderSuperelevDefault)
    paramsDouble.Add("ShoulderBreakoverLimit", defShoulderBreakoverLimit)
    paramsDouble.Add("ShoulderDesignReverseSlope", defShoulderDesignReverseSlope)
    paramsDouble.Add("ShoulderPaveExtension", defShoulderPaveExtension)
    ' The cut/fill switch and the layout flag are per side. All the fill and cut measures after
    ' them apply to both sides.
    paramsLong.Add("CutFillLeft", defCutFillLeft)
    paramsLong.Add("CutOrFillLeftLayout", defCutOrFillLeftLayout)
    paramsLong.Add("CutFillRight", defCutFillRight)
    paramsLong.Add("CutOrFillRightLayout", defCutOrFillRightLayout)
    ' Fill measures: threshold height, earth top width and slope, earth face slope, then the base
    ' and subbase extensions with their finish slopes.
    paramsDouble.Add("FillMinHeight", defFillMinHeight)
    paramsDouble.Add("FillEarthWidth", defFillEarthWidth)
    paramsDouble.Add("FillEarthSlope", defFillEarthSlope)
    paramsDouble.Add("FillEarthDaylightSlope", defFillEarthDaylightSlope)
    paramsDouble.Add("FillBaseExtension", defFillBaseExtension)
    paramsDouble.Add("FillBaseSlope", defFillBaseSlope)
    paramsDouble.Add("FillSubbaseExtension", defFillSubbaseExtension)
    paramsDouble.Add("FillSubbaseSlope", defFillSubbaseSlope)
    ' Cut measures: ditch geometry first, then the extension type, which decides whether the base
    ' and subbase faces follow the ditch or use their own widths and slopes.
    paramsDouble.Add("CutWidthToDitch", defCutWidthToDitch)
    paramsDouble.Add("CutDitchBaseWidth", defCutDitchBaseWidth)
    paramsDouble.Add("CutDitchInnerSlope", defCutDitchInnerSlope)
    paramsDouble.Add("CutDitchOuterSlope", defCutDitchOuterSlope)
    paramsDouble.Add("CutWidthFromDitch", defCutWidthFromDitch)
    paramsDouble.Add("CutDitchDepth", defCutDitchDepth)
    paramsDouble.Add("CutSlopeToDitch", defCutSlopeToDitch)
    paramsDouble.Add("CutSlopeFromDitch", defCutSlopeFromDitch)
    paramsLong.Add("CutExtensionType", defCutExtensionType)
    paramsDouble.Add("CutEarthDaylightSlope", defCutEarthDaylightSlope)
    paramsDouble.Add("CutBaseExtension", defCutBaseExtension)
    paramsDouble.Add("CutBaseSlope", defCutBaseSlope)
    paramsDouble.Add("CutSubbaseExtension", defCutSubbaseExtension)
    paramsDouble.Add("CutSubbaseSlope", defCutSubbaseSlope)
  End Sub

  ''' <summary>
  ''' Draws the pave1, pave2, base and subbase layers across both carriageways, then the optional
  ''' shoulders, then cut or fill on each side. For the shoulder and side options, padding points
  ''' keep the point sequence the same length.
  ''' </summary>
  Protected Overrides Sub DrawImplement(ByVal corridorState As Autodesk.Civil.Runtime.CorridorState)
    ' alignId is filled by the origin lookup below and passed to every target, profile, alignment
    ' and surface lookup in this method.
    Dim alignId As ObjectId
    Dim widWithAlignStation As Double
    ' These are the outputs of the width-target lookup. Only widWithAlign is read afterwards; the
    ' station and tangent outputs are scratch space.
    Dim widWithAlignTan As Double
    Dim widWithAlign As Double
    ' The shoulder slope locals are set only inside the shoulder branches. shoulderExtLeft and
    ' shoulderExtRight stay zero unless a pavement extension is drawn on that side.
    Dim shoulderSlopeLeft As Double
    Dim shoulderSubSlopeLeft As Double
    Dim shoulderExtLeft As Double
    Dim shoulderSlopeRight As Double
    Dim shoulderSubSlopeRight As Double
    Dim shoulderExtRight As Double

    ' Used only to open the alignment read-only for cross-slope lookups.
    Dim trans As TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
    ' Every open of the alignment below sits inside a Try with an empty Catch. A failed open or
    ' read leaves the slope that was already chosen.
    Dim oAlignment As Alignment = Nothing

    ' Everything drawn for the station is appended to these three collections. The padding
    ' branches below keep the number and order of points the same across options.
    Dim points As PointCollection = corridorState.Points
    Dim links As LinkCollection = corridorState.Links
    Dim shapes As ShapeCollection = corridorState.Shapes

    ' These track the outermost top point on each side. The cut/fill surface test reads them.
    Dim edgePointLeft As Point
    Dim edgePointRight As Point

    Dim paramsDouble As ParamDoubleCollection = corridorState.ParamsDouble
    Dim paramsLong As ParamLongCollection = corridorState.ParamsLong
    ' These typed views hold the targets registered in GetLogicalNamesImplement. The Try blocks
    ' around each Value call turn a failed read into a default or a skipped step.
    Dim paramsElevationTarget As ParamElevationTargetCollection = corridorState.ParamsElevationTarget
    Dim paramsSurface As ParamSurfaceCollection = corridorState.ParamsSurface
    Dim paramsOffsetTarget As ParamOffsetTargetCollection = corridorState.ParamsOffsetTarget
    Dim paramsAlignment As ParamAlignmentCollection = corridorState.ParamsAlignment

    ' Every parameter below is read with a fallback to its default constant whenever the read
    ' throws. Only the median and lane widths are checked for negatives; all other values are
    ' used as read.
    Dim medianWidthLeft As Double
    Try
      medianWidthLeft = paramsDouble.Value("MedianWidthLeft")
    Catch
      medianWidthLeft = defMedianWidthLeft
    End Try

    ' A negative width records an error and reverts to the default instead of stopping the draw.
    If medianWidthLeft < 0 Then
      ' RecordError lets the station keep drawing. The default replaces the bad value for this
      ' draw only, and the parameter itself is not written.
      Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanZero, "MedianWidthLeft", "EastWestMtwy")
      medianWidthLeft = defMedianWidthLeft
    End If

    Dim medianWidthRight As Double
    Try
      medianWidthRight = paramsDouble.Value("MedianWidthRight")
    Catch
      medianWidthRight = defMedianWidthRight
    End Try

    If medianWidthRight < 0 Then
      Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanZero, "MedianWidthRight", "EastWestMtwy")
      medianWidthRight = defMedianWidthRight
    End If

    Dim laneWidthLeft As Double
    Try
      laneWidthLeft = paramsDouble.Value("LaneWidthLeft")
    Catch
      laneWidthLeft = defLaneWidthLeft
    End Try

    If laneWidthLeft < 0 Then
      ' A zero lane width passes this test; only negative values are replaced by the default.
      Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanOrEqualToZero, "LaneWidthLeft", "EastWestMtwy")
      laneWidthLeft = defLaneWidthLeft
    End If

    Dim laneWidthRight As Double
    Try
      laneWidthRight = paramsDouble.Value("LaneWidthRight")
    Catch
      laneWidthRight = defLaneWidthRight
    End Try

    If laneWidthRight < 0 Then
      Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanOrEqualToZero, "LaneWidthRight", "EastWestMtwy")
      laneWidthRight = defLaneWidthRight
    End If

    Dim laneSuperelevTypeLeft As Integer
    Try
      ' The option is read from ParamsLong into an Integer local; only the values 1 and 2 change
      ' behaviour below.
      laneSuperelevTypeLeft = paramsLong.Value("LaneSuperelevTypeLeft")
    Catch
      laneSuperelevTypeLeft = defLaneSuperelevTypeLeft
    End Try

    Dim laneSuperelevTypeRight As Integer
    Try
      laneSuperelevTypeRight = paramsLong.Value("LaneSuperelevTypeRight")
    Catch
      laneSuperelevTypeRight = defLaneSuperelevTypeRight
    End Try

    Dim laneSuperelevDefaultLeft As Double
    Try
      laneSuperelevDefaultLeft = paramsDouble.Value("LaneSuperelevDefaultLeft")
    Catch
      laneSuperelevDefaultLeft = defLaneSuperelevDefaultLeft
    End Try

    Dim laneSuperelevDefaultRight As Double
    Try
      laneSuperelevDefaultRight = paramsDouble.Value("LaneSuperelevDefaultRight")
    Catch
      laneSuperelevDefaultRight = defLaneSuperelevDefaultRight
    End Try

    Dim pave1Depth As Double
    Try
      pave1Depth = paramsDouble.Value("Pave1Depth")
    Catch
      pave1Depth = defPave1Depth
    End Try

    Dim pave1Slope As Double
    ' This value is added to the lane slope and used as a divisor; see ps1LeftOff below.
    Try
      pave1Slope = paramsDouble.Value("Pave1Slope")
    Catch
      pave1Slope = defPave1Slope
    End Try

    Dim pave2Depth As Double
    Try
      pave2Depth = paramsDouble.Value("Pave2Depth")
    Catch
      pave2Depth = defPave2Depth
    End Try

    Dim pave2Slope As Double
    Try
      pave2Slope = paramsDouble.Value("Pave2Slope")
    Catch
      pave2Slope = defPave2Slope
    End Try

    Dim baseDepth As Double
    Try
      baseDepth = paramsDouble.Value("BaseDepth")
    Catch
      baseDepth = defBaseDepth
    End Try

    Dim subbaseDepth As Double
    Try
      subbaseDepth = paramsDouble.Value("SubbaseDepth")
    Catch
      subbaseDepth = defSubbaseDepth
    End Try

    Dim subbaseCrossfallType As Integer
    Try
      subbaseCrossfallType = paramsLong.Value("SubbaseCrossfallType")
    Catch
      subbaseCrossfallType = defSubbaseCrossfallType
    End Try

    Dim subbaseCrossfall As Double
    Try
      subbaseCrossfall = paramsDouble.Value("SubbaseCrossfall")
    Catch
      subbaseCrossfall = defSubbaseCrossfall
    End Try

    Dim subbaseRidge As Integer
    Try
      subbaseRidge = paramsLong.Value("SubbaseRidge")
    Catch
      subbaseRidge = defSubbaseRidge
    End Try

    Dim subbaseRidgeDistance As Double
    Try
      ' The ridge distance enters both the crossfall depths and the horizontal position of the two
      ' ridge points.
      subbaseRidgeDistance = paramsDouble.Value("SubbaseRidgeDistance")
    Catch
      subbaseRidgeDistance = defSubbaseRidgeDistance
    End Try

    Dim shoulderLeft As Integer
    Try
      shoulderLeft = paramsLong.Value("ShoulderLeft")
    Catch
      shoulderLeft = defShoulderLeft
    End Try

    Dim shoulderWidthLeft As Double
    Try
      shoulderWidthLeft = paramsDouble.Value("ShoulderWidthLeft")
    Catch
      shoulderWidthLeft = defShoulderWidthLeft
    End Try

    Dim shoulderRight As Integer
    Try
      shoulderRight = paramsLong.Value("ShoulderRight")
    Catch
      shoulderRight = defShoulderRight
    End Try

    Dim shoulderWidthRight As Double
    Try
      shoulderWidthRight = paramsDouble.Value("ShoulderWidthRight")
    Catch
      shoulderWidthRight = defShoulderWidthRight
    End Try

    Dim shoulderSuperelevType As Integer
    Try
      shoulderSuperelevType = paramsLong.Value("ShoulderSuperelevType")
    Catch
      shoulderSuperelevType = defShoulderSuperelevType
    End Try
    Dim shoulderSuperelevDefault As Double
    Try
      shoulderSuperelevDefault = paramsDouble.Value("ShoulderSuperelevDefault")
    Catch
      shoulderSuperelevDefault = defShoulderSuperelevDefault
    End Try

    Dim shoulderBreakoverLimit As Double
    Try
      shoulderBreakoverLimit = paramsDouble.Value("ShoulderBreakoverLimit")
    Catch
      shoulderBreakoverLimit = defShoulderBreakoverLimit
    End Try

    Dim shoulderDesignReverseSlope As Double
    Try
      shoulderDesignReverseSlope = paramsDouble.Value("ShoulderDesignReverseSlope")
    Catch
      shoulderDesignReverseSlope = defShoulderDesignReverseSlope
    End Try

    Dim shoulderPaveExtension As Double
    Try
      shoulderPaveExtension = paramsDouble.Value("ShoulderPaveExtension")
    Catch
      shoulderPaveExtension = defShoulderPaveExtension
    End Try

    Dim cutFillLeft As Integer
    Try
      cutFillLeft = paramsLong.Value("CutFillLeft")
    Catch
      cutFillLeft = defCutFillLeft
    End Try

    Dim cutOrFillLeftLayout As Integer
    Try
      cutOrFillLeftLayout = paramsLong.Value("CutOrFillLeftLayout")
    Catch
      cutOrFillLeftLayout = defCutOrFillLeftLayout
    End Try

    Dim cutFillRight As Integer
    Try
      cutFillRight = paramsLong.Value("CutFillRight")
    Catch
      cutFillRight = defCutFillRight
    End Try

    Dim cutOrFillRightLayout As Integer
    Try
      cutOrFillRightLayout = paramsLong.Value("CutOrFillRightLayout")
    Catch
      cutOrFillRightLayout = defCutOrFillRightLayout
    End Try

    Dim fillMinHeight As Double
    Try
      fillMinHeight = paramsDouble.Value("FillMinHeight")
    Catch
      fillMinHeight = defFillMinHeight
    End Try

    Dim fillEarthWidth As Double
    Try
      fillEarthWidth = paramsDouble.Value("FillEarthWidth")
    Catch
      fillEarthWidth = defFillEarthWidth
    End Try

    Dim fillEarthSlope As Double
    Try
      fillEarthSlope = paramsDouble.Value("FillEarthSlope")
    Catch
      fillEarthSlope = defFillEarthSlope
    End Try

    Dim fillEarthDaylightSlope As Double
    Try
      fillEarthDaylightSlope = paramsDouble.Value("FillEarthDaylightSlope")
    Catch
      fillEarthDaylightSlope = defFillEarthDaylightSlope
    End Try

    Dim fillBaseExtension As Double
    Try
      fillBaseExtension = paramsDouble.Value("FillBaseExtension")
    Catch
      fillBaseExtension = defFillBaseExtension
    End Try

    Dim fillBaseSlope As Double
    Try
      fillBaseSlope = paramsDouble.Value("FillBaseSlope")
    Catch
      fillBaseSlope = defFillBaseSlope
    End Try

    Dim fillSubbaseExtension As Double
    Try
      fillSubbaseExtension = paramsDouble.Value("FillSubbaseExtension")
    Catch
      fillSubbaseExtension = defFillSubbaseExtension
    End Try

    Dim fillSubbaseSlope As Double
    Try
      fillSubbaseSlope = paramsDouble.Value("FillSubbaseSlope")
    Catch
      fillSubbaseSlope = defFillSubbaseSlope
    End Try

    Dim cutWidthToDitch As Double
    Try
      cutWidthToDitch = paramsDouble.Value("CutWidthToDitch")
    Catch
      cutWidthToDitch = defCutWidthToDitch
    End Try

    Dim cutDitchBaseWidth As Double
    Try
      cutDitchBaseWidth = paramsDouble.Value("CutDitchBaseWidth")
    Catch
      cutDitchBaseWidth = defCutDitchBaseWidth
    End Try

    Dim cutDitchInnerSlope As Double
    Try
      cutDitchInnerSlope = paramsDouble.Value("CutDitchInnerSlope")
    Catch
      cutDitchInnerSlope = defCutDitchInnerSlope
    End Try

    Dim cutDitchOuterSlope As Double
    Try
      cutDitchOuterSlope = paramsDouble.Value("CutDitchOuterSlope")
    Catch
      cutDitchOuterSlope = defCutDitchOuterSlope
    End Try

    Dim cutWidthFromDitch As Double
    Try
      cutWidthFromDitch = paramsDouble.Value("CutWidthFromDitch")
    Catch
      cutWidthFromDitch = defCutWidthFromDitch
    End Try

    Dim cutDitchDepth As Double
    Try
      cutDitchDepth = paramsDouble.Value("CutDitchDepth")
    Catch
      cutDitchDepth = defCutDitchDepth
    End Try

    Dim cutSlopeToDitch As Double
    Try
      cutSlopeToDitch = paramsDouble.Value("CutSlopeToDitch")
    Catch
      cutSlopeToDitch = defCutSlopeToDitch
    End Try

    Dim cutSlopeFromDitch As Double
    Try
      cutSlopeFromDitch = paramsDouble.Value("CutSlopeFromDitch")
    Catch
      cutSlopeFromDitch = defCutSlopeFromDitch
    End Try

    Dim cutExtensionType As Integer
    Try
      cutExtensionType = paramsLong.Value("CutExtensionType")
    Catch
      cutExtensionType = defCutExtensionType
    End Try

    Dim cutEarthDaylightSlope As Double
    Try
      cutEarthDaylightSlope = paramsDouble.Value("CutEarthDaylightSlope")
    Catch
      cutEarthDaylightSlope = defCutEarthDaylightSlope
    End Try

    Dim cutBaseExtension As Double
    Try
      cutBaseExtension = paramsDouble.Value("CutBaseExtension")
    Catch
      cutBaseExtension = defCutBaseExtension
    End Try

    Dim cutBaseSlope As Double
    Try
      cutBaseSlope = paramsDouble.Value("CutBaseSlope")
    Catch
      cutBaseSlope = defCutBaseSlope
    End Try

    Dim cutSubbaseExtension As Double
    Try
      cutSubbaseExtension = paramsDouble.Value("CutSubbaseExtension")
    Catch
      cutSubbaseExtension = defCutSubbaseExtension
    End Try

    Dim cutSubbaseSlope As Double
    Try
      cutSubbaseSlope = paramsDouble.Value("CutSubbaseSlope")
    Catch
      cutSubbaseSlope = defCutSubbaseSlope
    End Try

    ' alignId and baseline feed every target lookup below. baseline's Offset and Elevation are
    ' the reference for the width and slope targets.
    Dim baseline As PointInMem = New PointInMem
    Utilities.GetAlignmentAndOrigin(corridorState, alignId, baseline)

    'Calculate half widths including offsets
    Dim halfroadwidthleft As Double = medianWidthLeft + laneWidthLeft
    ' With defaults both half widths are 12.3, a 1.8 median plus a 10.5 lane.
    Dim halfroadwidthRight As Double = medianWidthRight + laneWidthRight

    'If widths are ctrl'd by alignment then set those widths
    Dim lWidthWidget As WidthOffsetTarget = Nothing
    ' These record whether each half width came from its target. The type 2 lane slope is computed
    ' only when the matching flag is True.
    Dim widthLeftByAlign As Boolean = False
    Dim widthRightByAlign As Boolean = False

    ' Width targets are resolved only outside layout mode. In layout the parameter widths are
    ' drawn.
    If corridorState.Mode <> CorridorMode.Layout Then
      Try
        ' Value throws when no target is mapped. The jump goes straight to the right side, so an
        ' unmapped left target does not stop the right one being read.
        lWidthWidget = paramsOffsetTarget.Value("WidthLeftAlign")
      Catch
        GoTo jClosed
      End Try

      ' The left width target must lie left of the median edge, below baseline.Offset -
      ' medianWidthLeft. Otherwise an error is recorded and the parameter width stays in force
      ' for this station.
      If Not Utilities.CalcAlignmentOffsetToThisAlignment(alignId, baseline.Station, lWidthWidget, widWithAlign, widWithAlignStation, widWithAlignTan) Then
        Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Width Left Alignment", "EastWestMtwy")
      ElseIf widWithAlign > baseline.Offset - medianWidthLeft Then
        Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Width Left Alignment wrt MedianWidthLeft", "EastWestMtwy")
      Else
        ' The half width becomes the full distance from the attachment point to the target,
        ' median included. The lane width is then whatever remains beyond the median.
        halfroadwidthleft = Abs(widWithAlign - baseline.Offset)
        widthLeftByAlign = True
      End If

' The right-side read runs whether the left target resolved, failed or was missing.
jClosed:
      Try
        lWidthWidget = paramsOffsetTarget.Value("WidthRightAlign")
      Catch
        GoTo jEnd
      End Try
      ' Same lookup for the right target. widWithAlign and the scratch outputs are overwritten
      ' with the right-side values.
      If Not Utilities.CalcAlignmentOffsetToThisAlignment(alignId, baseline.Station, lWidthWidget, widWithAlign, widWithAlignStation, widWithAlignTan) Then
        Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Width Right Alignment", "EastWestMtwy")
      ElseIf widWithAlign <= baseline.Offset + medianWidthRight Then
        Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Width Right Alignment wrt MedianWidthRight", "EastWestMtwy")
      Else
        ' Example: baseline.Offset 0 and a target at 12.0 give a right half width of 12.0, median
        ' included.
        halfroadwidthRight = Abs(baseline.Offset - widWithAlign)
        widthRightByAlign = True
      End If

' Reaching jEnd from the failed right read leaves the right half width at the parameter sum.
jEnd:
    End If

    'Superelevation logic
    Dim superElevLeft As Double = laneSuperelevDefaultLeft
    ' These defaults remain in layout mode and whenever every lookup below fails.
    Dim superElevRight As Double = laneSuperelevDefaultRight

    ' Alignment and profile lookups run only outside layout mode. In layout the default slopes
    ' apply.
    If corridorState.Mode <> CorridorMode.Layout Then
      '----Lane Left ----------------------------------
      If laneSuperelevTypeLeft = 1 Then
        Try
          ' Any failure while opening the alignment or reading the cross slope is swallowed, and
          ' superElevLeft keeps the default.
          oAlignment = trans.GetObject(alignId, OpenMode.ForRead, False)
          superElevLeft = oAlignment.GetCrossSlopeAtStation(baseline.Station, SuperelevationCrossSegmentType.LeftOutLaneCrossSlope, True)
        Catch
        End Try
      ElseIf laneSuperelevTypeLeft = 2 Then
        ' ok records whether the profile path produced a slope. When it stays False, the code
        ' falls through to the alignment lookup, so type 2 drops to type 1 and then to the
        ' default.
        Dim ok As Boolean = False
        ' The profile slope is taken over the half width, so it is computed only when that width
        ' came from the target.
        If widthLeftByAlign = False Then GoTo jEndProfLeft
        Dim targetprofile As SlopeElevationTarget
        Dim targetElev As Double
        Try
          targetprofile = paramsElevationTarget.Value("SuperelevLeftProf")
          ' The profile elevation is read at corridorState.CurrentStation, while the alignment
          ' lookups use baseline.Station.
          targetElev = targetprofile.GetElevation(alignId, corridorState.CurrentStation)
        Catch
          GoTo jEndProfLeft
        End Try
        ' Slope is the elevation difference over the half width. Example: a profile 0.3 below
        ' the attachment point with a 12.0 half width gives -0.025.
        superElevLeft = (targetElev - baseline.Elevation) / halfroadwidthleft
        ok = True
jEndProfLeft:
        If ok = False Then
          Try
            oAlignment = trans.GetObject(alignId, OpenMode.ForRead, False)
            superElevLeft = oAlignment.GetCrossSlopeAtStation(baseline.Station, SuperelevationCrossSegmentType.LeftOutLaneCrossSlope, True)
          Catch
          End Try
        End If
      End If

      '---Lane right----------------------------------------------
      If laneSuperelevTypeRight = 1 Then
        Try
          oAlignment = trans.GetObject(alignId, OpenMode.ForRead, False)
          superElevRight = oAlignment.GetCrossSlopeAtStation(baseline.Station, SuperelevationCrossSegmentType.RightOutLaneCrossSlope, True)
        Catch
        End Try
      ElseIf laneSuperelevTypeRight = 2 Then
        Dim ok As Boolean = False
        If widthRightByAlign = False Then GoTo jEndProfRight
        Dim targetprofile As SlopeElevationTarget
        Dim targetElev As Double
        Try
          targetprofile = paramsElevationTarget.Value("SuperelevRightProf")
          targetElev = targetprofile.GetElevation(alignId, corridorState.CurrentStation)
        Catch
          GoTo jEndProfRight
        End Try
        ' Example: a right profile 0.24 above the attachment point, with a 12.0 half width, gives
        ' +0.02, a lane rising outward.
        superElevRight = (targetElev - baseline.Elevation) / halfroadwidthRight
        ok = True
jEndProfRight:
        If ok = False Then
          Try
            oAlignment = trans.GetObject(alignId, OpenMode.ForRead, False)
            superElevRight = oAlignment.GetCrossSlopeAtStation(baseline.Station, SuperelevationCrossSegmentType.RightOutLaneCrossSlope, True)
          Catch
          End Try
        End If
      End If

    End If

    'Compute some Ancillary Parameters
    Dim ps1LeftOff As Double = pave1Depth / (pave1Slope + superElevLeft)
    Dim ps1RightOff As Double = pave1Depth / (pave1Slope + superElevRight)

    '------Lanes and Pave1 -----------------
    Dim w1() As Double = {0, 0}
    Dim w2() As Double = {-medianWidthLeft, superElevLeft * medianWidthLeft}
    ' With defaults, ecl is (-12.3, -0.3075) and el lies pave1Depth (0.06) lower at almost the
    ' same offset.
    Dim ecl() As Double = {-halfroadwidthleft, superElevLeft * halfroadwidthleft}
    ' The pave1 lower edge is pushed out by ps1LeftOff and dropped by pave1Depth, staying
    ' parallel to the lane slope.
    Dim el() As Double = {-(halfroadwidthleft + ps1LeftOff), superElevLeft * (halfroadwidthleft + ps1LeftOff) - pave1Depth}
    ' ep1 is the pave1 bottom at the axis, pave1Depth straight down.
    Dim ep1() As Double = {0, -pave1Depth}
    Dim ep2() As Double = {halfroadwidthRight + ps1RightOff, superElevRight * (halfroadwidthRight + ps1RightOff) - pave1Depth}
    Dim es() As Double = {halfroadwidthRight, superElevRight * halfroadwidthRight}
    Dim em1() As Double = {medianWidthRight, superElevRight * medianWidthRight}

    Dim pAxe, pMedL, pEtwL, pPave1L, pPave1Axe, pPave1R, pEtwR, pMedR As Point

    ' These eight are the first points this method adds at every station, before any optional
    ' part.
    pAxe = points.Add(w1(0), w1(1), "Axe")
    pMedL = points.Add(w2(0), w2(1), "EInShL")
    pEtwL = points.Add(ecl(0), ecl(1), CodesSpecific.Codes.ETW.Code)
    ' edgePointLeft starts at the left ETW and is replaced by the shoulder edge when a shoulder
    ' is drawn. The cut/fill test below reads it.
    edgePointLeft = pEtwL
    pPave1L = points.Add(el(0), el(1), CodesSpecific.Codes.ETWPave1.Code)
    pPave1Axe = points.Add(ep1(0), ep1(1), "")
    pPave1R = points.Add(ep2(0), ep2(1), CodesSpecific.Codes.ETWPave1.Code)
    pEtwR = points.Add(es(0), es(1), CodesSpecific.Codes.ETW.Code)
    edgePointRight = pEtwR
    pMedR = points.Add(em1(0), em1(1), "EInShR")

    ' pts is reused for every link, and each Add call is given the pair set just before it.
    Dim pts(1) As Point, lnk6(7) As Link
    ' The eight links form one closed ring for the pave1 shape: axis, left median, left ETW,
    ' pave1 bottom left, bottom axis, bottom right, right ETW, right median, and back to the
    ' axis.
    pts(0) = pAxe : pts(1) = pMedL : lnk6(0) = links.Add(pts, CodesSpecific.Codes.Median.Code)
    pts(0) = pMedL : pts(1) = pEtwL : lnk6(1) = links.Add(pts, "")
    pts(0) = pEtwL : pts(1) = pPave1L : lnk6(2) = links.Add(pts, "")
    pts(0) = pPave1L : pts(1) = pPave1Axe : lnk6(3) = links.Add(pts, CodesSpecific.Codes.Pave1.Code)
    pts(0) = pPave1Axe : pts(1) = pPave1R : lnk6(4) = links.Add(pts, CodesSpecific.Codes.Pave1.Code)
    pts(0) = pPave1R : pts(1) = pEtwR : lnk6(5) = links.Add(pts, "")
    pts(0) = pEtwR : pts(1) = pMedR : lnk6(6) = links.Add(pts, "")
    pts(0) = pMedR : pts(1) = pAxe : lnk6(7) = links.Add(pts, CodesSpecific.Codes.Median.Code)
    shapes.Add(lnk6, CodesSpecific.Codes.Pave1.Code)

    Dim topLnk(1) As Link
    ' Two coincident links are added on the same two points, one coded Top and one Pave, so that
    ' edge carries both codes. topLnk keeps only the second.
    pts(0) = pAxe : pts(1) = pEtwL
    topLnk(0) = links.Add(pts, CodesSpecific.Codes.Top.Code)
    topLnk(0) = links.Add(pts, CodesSpecific.Codes.Pave.Code)
    pts(0) = pEtwR : pts(1) = pAxe
    topLnk(1) = links.Add(pts, CodesSpecific.Codes.Top.Code)
    topLnk(1) = links.Add(pts, CodesSpecific.Codes.Pave.Code)

    '-Pave2
    Dim ps2LeftOff As Double = pave2Depth / (pave2Slope + superElevLeft)
    ' With defaults ps2LeftOff is about 0.0923, so the outer pave2 face drops 1.0 per unit
    ' outward, as shown for ps1LeftOff.
    Dim ps2RightOff As Double = pave2Depth / (pave2Slope + superElevRight)
    ' y2 and y3 are the outward offsets of the pave1 bottom edges. Pave2 starts there and steps
    ' out again by ps2LeftOff / ps2RightOff.
    Dim y2 As Double = halfroadwidthleft + ps1LeftOff
    Dim y3 As Double = halfroadwidthRight + ps1RightOff
    Dim y4 As Double = -pave1Depth
    Dim w3() As Double = {0, y4}
    ' p21 lands exactly on el and w3 on ep1, so pave2's top is pave1's bottom, drawn with separate
    ' points at the same positions. On the right, es3 likewise matches ep2.
    Dim p21() As Double = {-y2, y4 + superElevLeft * y2}
    ' With defaults, entss is about (-12.392, -0.460).
    Dim entss() As Double = {-(y2 + ps2LeftOff), y4 - pave2Depth + superElevLeft * (y2 + ps2LeftOff)}
    Dim entse() As Double = {0, y4 - pave2Depth}
    Dim es2() As Double = {y3 + ps2RightOff, y4 - pave2Depth + superElevRight * (y3 + ps2RightOff)}
    Dim es3() As Double = {y3, y4 + superElevRight * y3}

    Dim ep2efl, ep2elc, ep2Lft, ep2Dec, ep2Rgt, ep2Rgf As Point

    ep2efl = points.Add(w3(0), w3(1), "")
    ep2elc = points.Add(p21(0), p21(1), "")
    ep2Lft = points.Add(entss(0), entss(1), CodesSpecific.Codes.ETWPave2.Code)
    ep2Dec = points.Add(entse(0), entse(1), "")
    ep2Rgt = points.Add(es2(0), es2(1), CodesSpecific.Codes.ETWPave2.Code)
    ep2Rgf = points.Add(es3(0), es3(1), "")

    Dim lnk7(5) As Link
    pts(0) = ep2efl : pts(1) = ep2elc : lnk7(0) = links.Add(pts, "")
    pts(0) = ep2elc : pts(1) = ep2Lft : lnk7(1) = links.Add(pts, "")
    pts(0) = ep2Lft : pts(1) = ep2Dec : lnk7(2) = links.Add(pts, CodesSpecific.Codes.Pave2.Code)
    pts(0) = ep2Dec : pts(1) = ep2Rgt : lnk7(3) = links.Add(pts, CodesSpecific.Codes.Pave2.Code)
    pts(0) = ep2Rgt : pts(1) = ep2Rgf : lnk7(4) = links.Add(pts, "")
    pts(0) = ep2Rgf : pts(1) = ep2efl : lnk7(5) = links.Add(pts, "")
    shapes.Add(lnk7, CodesSpecific.Codes.Pave2.Code)

    '-Base
    Dim y5 As Double = y2 + ps2LeftOff
    Dim y6 As Double = y3 + ps2RightOff
    ' With defaults y4 is -0.06 and y7 is -0.15, the depths of the pave1 and pave2 bottoms at the
    ' axis.
    Dim y7 As Double = y4 - pave2Depth
    Dim w4() As Double = {0, y7}
    ' bdyc falls on entss, the pave2 bottom corner; on the right, es1 falls on es2.
    Dim bdyc() As Double = {-y5, y7 + superElevLeft * y5}
    Dim ebase() As Double = {-y5, y7 - baseDepth + superElevLeft * y5}
    Dim bdye() As Double = {0, y7 - baseDepth}
    Dim ebase1() As Double = {y6, y7 - baseDepth + superElevRight * y6}
    Dim es1() As Double = {y6, y7 + superElevRight * y6}

    Dim ebs1, ebs2, ebs3, ebs4, ebs5, ebs6 As Point

    ebs1 = points.Add(w4(0), w4(1), "")
    ebs2 = points.Add(bdyc(0), bdyc(1), "")
    ebs3 = points.Add(ebase(0), ebase(1), CodesSpecific.Codes.ETWBase.Code)
    ebs4 = points.Add(bdye(0), bdye(1), "")
    ebs5 = points.Add(ebase1(0), ebase1(1), CodesSpecific.Codes.ETWBase.Code)
    ebs6 = points.Add(es1(0), es1(1), "")

    Dim lnk8(5) As Link
    pts(0) = ebs1 : pts(1) = ebs2 : lnk8(0) = links.Add(pts, "")
    pts(0) = ebs2 : pts(1) = ebs3 : lnk8(1) = links.Add(pts, "")
    pts(0) = ebs3 : pts(1) = ebs4 : lnk8(2) = links.Add(pts, CodesSpecific.Codes.Base.Code)
    pts(0) = ebs4 : pts(1) = ebs5 : lnk8(3) = links.Add(pts, CodesSpecific.Codes.Base.Code)
    pts(0) = ebs5 : pts(1) = ebs6 : lnk8(4) = links.Add(pts, "")
    pts(0) = ebs6 : pts(1) = ebs1 : lnk8(5) = links.Add(pts, "")
    shapes.Add(lnk8, CodesSpecific.Codes.Base.Code)

    '-----------Subbase
    Dim y8 As Double = y7 - baseDepth
    Dim subSlopeLeft, subDepthAxeLeft, subDepthRidgeLeft, subDepthEdgeLeft As Double
    Dim subSlopeRight, subDepthAxeRight, subDepthRidgeRight, subDepthEdgeRight As Double
    Dim depthAdd As Double

    ' Crossfall type 1 lets the subbase bottom run at its own crossfall wherever the lane is
    ' flatter than that crossfall. The depth then grows or shrinks linearly across the width, so
    ' the bottom slope becomes subSlope while the top keeps the lane slope. Any other type keeps
    ' the bottom parallel to the lane at a constant subbaseDepth.
    If subbaseCrossfallType = 1 Then
      ' A lane already falling more steeply than the crossfall keeps a constant depth; the
      ' bottom simply follows the lane.
      If superElevLeft < -subbaseCrossfall Then
        subSlopeLeft = superElevLeft
        subDepthAxeLeft = subbaseDepth
        subDepthRidgeLeft = subbaseDepth
        subDepthEdgeLeft = subbaseDepth
      ElseIf superElevLeft < 0 Then
        ' Example with defaults and type 1: a -2.5 % lane against a 4 % crossfall adds 0.015 of
        ' depth per unit outward. That gives 1.0025 at the ridge and about 1.136 at the edge (y5 ≈
        ' 12.39), while the axis keeps 0.95.
        subSlopeLeft = -subbaseCrossfall
        subDepthAxeLeft = subbaseDepth
        subDepthRidgeLeft = subbaseDepth + Abs(superElevLeft - subSlopeLeft) * subbaseRidgeDistance
        subDepthEdgeLeft = subbaseDepth + Abs(superElevLeft - subSlopeLeft) * y5
      ElseIf superElevLeft = 0 Then
        ' This branch takes an exactly zero slope only. With SubbaseRidge 0, a flat lane gets a
        ' bottom falling at the crossfall straight from the axis, as in the negative case.
        If subbaseRidge = 0 Then
          subSlopeLeft = -subbaseCrossfall
          subDepthAxeLeft = subbaseDepth
          subDepthRidgeLeft = subbaseDepth + Abs(superElevLeft - subSlopeLeft) * subbaseRidgeDistance
          subDepthEdgeLeft = subbaseDepth + Abs(superElevLeft - subSlopeLeft) * y5
        Else
          ' With a ridge, the axis is 0.14 deeper than standard (4 % × 3.5) and the ridge point
          ' keeps the plain depth. The bottom therefore climbs from the axis to the ridge and
          ' falls outward beyond it.
          subSlopeLeft = -subbaseCrossfall
          subDepthAxeLeft = subbaseDepth + Abs(subSlopeLeft) * subbaseRidgeDistance
          subDepthRidgeLeft = subbaseDepth
          subDepthEdgeLeft = subbaseDepth + Abs(subSlopeLeft) * (y5 - subbaseRidgeDistance)
        End If
      ElseIf superElevLeft < subbaseCrossfall Then
        ' For a lane rising outward but less steeply than the crossfall, the edge keeps the
        ' standard depth and the axis deepens instead. Example: a +2 % lane gives an axis depth of
        ' about 0.95 + 0.02 × 12.39 ≈ 1.198.
        subSlopeLeft = subbaseCrossfall
        subDepthAxeLeft = subbaseDepth + Abs(superElevLeft - subSlopeLeft) * y5
        subDepthRidgeLeft = subbaseDepth + Abs(superElevLeft - subSlopeLeft) * (y5 - subbaseRidgeDistance)
        subDepthEdgeLeft = subbaseDepth
      Else
        ' A lane rising at or beyond the crossfall keeps a constant depth, and its bottom runs
        ' parallel to the lane.
        subSlopeLeft = superElevLeft
        subDepthAxeLeft = subbaseDepth
        subDepthRidgeLeft = subbaseDepth
        subDepthEdgeLeft = subbaseDepth
      End If
    Else
      ' Crossfall types other than 1 make no depth adjustment on this side.
      subSlopeLeft = superElevLeft
      subDepthAxeLeft = subbaseDepth
      subDepthRidgeLeft = subbaseDepth
      subDepthEdgeLeft = subbaseDepth
    End If

    ' Mirror of the left-side rules. The "<= 0" branch can only be reached by a zero slope,
    ' because negative slopes are caught above.
    If subbaseCrossfallType = 1 Then
      If superElevRight < -subbaseCrossfall Then
        subSlopeRight = superElevRight
        subDepthAxeRight = subbaseDepth
        subDepthRidgeRight = subbaseDepth
        subDepthEdgeRight = subbaseDepth
      ElseIf superElevRight < 0 Then
        subSlopeRight = -subbaseCrossfall
        subDepthAxeRight = subbaseDepth
        subDepthRidgeRight = subbaseDepth + Abs(superElevRight - subSlopeRight) * subbaseRidgeDistance
        subDepthEdgeRight = subbaseDepth + Abs(superElevRight - subSlopeRight) * y6
      ElseIf superElevRight <= 0 Then
        If subbaseRidge = 0 Then
          subSlopeRight = -subbaseCrossfall
          subDepthAxeRight = subbaseDepth
          subDepthRidgeRight = subbaseDepth + Abs(superElevRight - subSlopeRight) * subbaseRidgeDistance
          subDepthEdgeRight = subbaseDepth + Abs(superElevRight - subSlopeRight) * y6
        Else
          subSlopeRight = -subbaseCrossfall
          subDepthAxeRight = subbaseDepth + Abs(subSlopeRight) * subbaseRidgeDistance
          subDepthRidgeRight = subbaseDepth
          subDepthEdgeRight = subbaseDepth + Abs(subSlopeRight) * (y6 - subbaseRidgeDistance)
        End If
      ElseIf superElevRight < subbaseCrossfall Then
        subSlopeRight = subbaseCrossfall
        subDepthAxeRight = subbaseDepth + Abs(superElevRight - subSlopeRight) * y6
        subDepthRidgeRight = subbaseDepth + Abs(superElevRight - subSlopeRight) * (y6 - subbaseRidgeDistance)
        subDepthEdgeRight = subbaseDepth
      Else
        subSlopeRight = superElevRight
        subDepthAxeRight = subbaseDepth
        subDepthRidgeRight = subbaseDepth
        subDepthEdgeRight = subbaseDepth
      End If
    Else
      subSlopeRight = superElevRight
      subDepthAxeRight = subbaseDepth
      subDepthRidgeRight = subbaseDepth
      subDepthEdgeRight = subbaseDepth
    End If

    ' The subbase bottom at the axis is one shared point, sbAxeBot, built from the left axis
    ' depth only. So both sides must end with the same axis depth. The shallower side is
    ' deepened by the difference at its axis, ridge and edge alike, which keeps its bottom slope
    ' unchanged. Example: left axis 0.95 and right 1.09 give depthAdd 0.14, added to all three
    ' left depths.
    If subDepthAxeLeft < subDepthAxeRight Then
      depthAdd = subDepthAxeRight - subDepthAxeLeft
      subDepthAxeLeft = subDepthAxeLeft + depthAdd
      subDepthRidgeLeft = subDepthRidgeLeft + depthAdd
      subDepthEdgeLeft = subDepthEdgeLeft + depthAdd
    ElseIf subDepthAxeRight < subDepthAxeLeft Then
      depthAdd = subDepthAxeLeft - subDepthAxeRight
      subDepthAxeRight = subDepthAxeRight + depthAdd
      subDepthRidgeRight = subDepthRidgeRight + depthAdd
      subDepthEdgeRight = subDepthEdgeRight + depthAdd
    End If

    Dim sbAxeTop() As Double = {0, y8}
    ' The subbase top edge shares offset y5 / y6 with the base. The ridge points sit at
    ' ±subbaseRidgeDistance from the axis whatever the lane width, so a ridge distance beyond y5
    ' puts them outside the edge points.
    Dim sbTopL() As Double = {-y5, y8 + superElevLeft * y5}
    Dim sbBotL() As Double = {-y5, y8 + superElevLeft * y5 - subDepthEdgeLeft}
    Dim sbRidgeL() As Double = {-subbaseRidgeDistance, y8 + superElevLeft * subbaseRidgeDistance - subDepthRidgeLeft}
    Dim sbAxeBot() As Double = {0, y8 - subDepthAxeLeft}
    Dim sbRidgeR() As Double = {subbaseRidgeDistance, y8 + superElevRight * subbaseRidgeDistance - subDepthRidgeRight}
    Dim sbBotR() As Double = {y6, y8 + superElevRight * y6 - subDepthEdgeRight}
    Dim sbTopR() As Double = {y6, y8 + superElevRight * y6}

    ' The Datum chain runs edge, left ridge, axis bottom, right ridge, edge. When all depths are
    ' equal, the ridge points lie on the straight bottom line.
    Dim pSb1, pSb2, pSb3, pSb4, pSb5, pSb6, pSb7, pSb8 As Point
    pSb1 = points.Add(sbAxeTop(0), sbAxeTop(1), "")
    pSb2 = points.Add(sbTopL(0), sbTopL(1), "")
    pSb3 = points.Add(sbBotL(0), sbBotL(1), CodesSpecific.Codes.ETWSubBase.Code)
    pSb4 = points.Add(sbRidgeL(0), sbRidgeL(1), "SubCrL")
    pSb5 = points.Add(sbAxeBot(0), sbAxeBot(1), "")
    pSb6 = points.Add(sbRidgeR(0), sbRidgeR(1), "SubCrR")
    pSb7 = points.Add(sbBotR(0), sbBotR(1), CodesSpecific.Codes.ETWSubBase.Code)
    pSb8 = points.Add(sbTopR(0), sbTopR(1), "")

    Dim lnk9(7) As Link
    pts(0) = pSb1 : pts(1) = pSb2 : lnk9(0) = links.Add(pts, "")
    pts(0) = pSb2 : pts(1) = pSb3 : lnk9(1) = links.Add(pts, "")
    ' The four bottom links carry the Datum code; the top and the vertical edges carry none.
    pts(0) = pSb3 : pts(1) = pSb4 : lnk9(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
    pts(0) = pSb4 : pts(1) = pSb5 : lnk9(3) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
    pts(0) = pSb5 : pts(1) = pSb6 : lnk9(4) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
    pts(0) = pSb6 : pts(1) = pSb7 : lnk9(5) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
    pts(0) = pSb7 : pts(1) = pSb8 : lnk9(6) = links.Add(pts, "")
    pts(0) = pSb8 : pts(1) = pSb1 : lnk9(7) = links.Add(pts, "")
    shapes.Add(lnk9, CodesSpecific.Codes.SubBase.Code)

    '-----------Left shoulder
    Dim shEdgeL(1), shBaseL(1), shSubL(1), shPaveTopL(1), shPave1BotL(1), shPaveTopExtL(1), shPave1BotExtL(1), _
        shPave2TopL(1), shPave2BotL(1), shPave2TopExtL(1), shPave2BotExtL(1), _
        shBaseTopL(1), shBaseBotL(1), shBaseTopExtL(1), shBaseBotExtL(1) As Double

    ' With no shoulder, 22 points are still added at the lane-edge, pave2, base and subbase
    ' positions, with the same codes. This matches the 22 points of the shoulder branch, so the
    ' point list keeps its length and order whichever option is set. shEdgeL and shSubL are
    ' filled here for the cut/fill code below.
    If shoulderLeft = 0 Then
      ' The first padding block sits at the lane edge, at the positions of the four pave1
      ' extension points of the shoulder branch.
      shPaveTopL(0) = ecl(0) : shPaveTopL(1) = ecl(1)
      points.Add(shPaveTopL(0), shPaveTopL(1), "")
      points.Add(shPaveTopL(0), shPaveTopL(1), "")
      points.Add(shPaveTopL(0), shPaveTopL(1), "EShL_Pave")
      points.Add(shPaveTopL(0), shPaveTopL(1), "EShL_Pave1")
      shPave2TopL(0) = p21(0) : shPave2TopL(1) = p21(1)
      points.Add(shPave2TopL(0), shPave2TopL(1), "")
      points.Add(shPave2TopL(0), shPave2TopL(1), "")
      points.Add(shPave2TopL(0), shPave2TopL(1), "")
      points.Add(shPave2TopL(0), shPave2TopL(1), "EShL_Pave2")
      shBaseTopL(0) = bdyc(0) : shBaseTopL(1) = bdyc(1)
      points.Add(shBaseTopL(0), shBaseTopL(1), "")
      points.Add(shBaseTopL(0), shBaseTopL(1), "")
      points.Add(shBaseTopL(0), shBaseTopL(1), "")
      points.Add(shBaseTopL(0), shBaseTopL(1), "")
      ' shEdgeL falls back to the lane edge here, so the cut/fill code measures from ETW on a side
      ' without a shoulder.
      shEdgeL(0) = shPaveTopL(0) : shEdgeL(1) = shPaveTopL(1)
      points.Add(shEdgeL(0), shEdgeL(1), "EShL")
      points.Add(shEdgeL(0), shEdgeL(1), "EShL_Base")
      points.Add(shEdgeL(0), shEdgeL(1), "")
      points.Add(shEdgeL(0), shEdgeL(1), "")
      points.Add(shEdgeL(0), shEdgeL(1), "")
      points.Add(shEdgeL(0), shEdgeL(1), "")
      shSubL(0) = sbBotL(0) : shSubL(1) = sbBotL(1)
      points.Add(shSubL(0), shSubL(1), "")
      points.Add(shSubL(0), shSubL(1), "EShL_Sub")
      points.Add(shSubL(0), shSubL(1), "")
      points.Add(shSubL(0), shSubL(1), "")
    Else
      ' Shoulder slope types: 0 follows the lane, 1 uses the fixed default, 2 applies the rules
      ' below, 3 reads the alignment shoulder cross slope. shoulderSubSlopeLeft is the slope
      ' used for the subbase bottom under the shoulder, and it can differ from the surface
      ' slope.
      If shoulderSuperelevType = 0 Then
        ' Type 0 example: with the default -2.5 % lane, the shoulder also falls at -2.5 %, and the
        ' subbase under it continues the lane subbase slope.
        shoulderSlopeLeft = superElevLeft
        shoulderSubSlopeLeft = subSlopeLeft
      ElseIf shoulderSuperelevType = 1 Then
        shoulderSlopeLeft = shoulderSuperelevDefault
        shoulderSubSlopeLeft = shoulderSuperelevDefault
      ElseIf shoulderSuperelevType = 2 Then
        ' Rule 2 with the default -4 %: a +5 % lane gives a -1.5 % shoulder over a -4 % subbase,
        ' and a +2 % or flat lane gives -4 %. A -6 % lane keeps -6 %, and a -3 % lane gives -4 %
        ' over the lane's subbase slope.
        If superElevLeft > Abs(shoulderSuperelevDefault) Then
          shoulderSlopeLeft = shoulderDesignReverseSlope
          shoulderSubSlopeLeft = shoulderSuperelevDefault
        ElseIf superElevLeft >= 0 Then
          shoulderSlopeLeft = shoulderSuperelevDefault
          shoulderSubSlopeLeft = shoulderSuperelevDefault
        ElseIf superElevLeft < shoulderSuperelevDefault Then
          shoulderSlopeLeft = superElevLeft
          shoulderSubSlopeLeft = subSlopeLeft
        Else
          shoulderSlopeLeft = shoulderSuperelevDefault
          shoulderSubSlopeLeft = subSlopeLeft
        End If
      ElseIf shoulderSuperelevType = 3 Then
        ' Type 3 starts from the default. That is what layout mode draws, and what a failed
        ' alignment read leaves.
        shoulderSlopeLeft = shoulderSuperelevDefault
        shoulderSubSlopeLeft = shoulderSuperelevDefault
        ' In layout mode, rule 3 keeps the default for both slopes and opens no alignment.
        If corridorState.Mode <> CorridorMode.Layout Then
          Try
            oAlignment = trans.GetObject(alignId, OpenMode.ForRead, False)
            shoulderSlopeLeft = oAlignment.GetCrossSlopeAtStation(baseline.Station, SuperelevationCrossSegmentType.LeftOutShoulderCrossSlope, True)
          Catch
          End Try
          ' The subbase follows the value just read; the breakover clamp below changes only the
          ' surface slope.
          shoulderSubSlopeLeft = shoulderSlopeLeft
        End If
      End If
      ' Types other than 0 to 3 set nothing above and leave both slopes at zero, their initial
      ' value. Those types, like types 0 and 2, are not clamped.
      If shoulderSuperelevType = 1 Or shoulderSuperelevType = 3 Then
        ' Breakover clamp for types 1 and 3. If the shoulder departs from the lane by more than
        ' shoulderBreakoverLimit, it is set to the lane slope minus the limit. Example: lane +6
        ' % and shoulder -4 % differ by 10 %, which is over 8 %, so the shoulder becomes -2 %.
        ' Type 2 uses its own rules and is not clamped.
        If Abs(shoulderSlopeLeft - superElevLeft) > shoulderBreakoverLimit Then shoulderSlopeLeft = superElevLeft - shoulderBreakoverLimit
      End If

      'Pave1 on shoulder
      shPaveTopL(0) = ecl(0) : shPaveTopL(1) = ecl(1)
      ' Pave1 on the shoulder spans from the lane edge ecl down to the pave1 bottom corner el.
      shPave1BotL(0) = el(0) : shPave1BotL(1) = el(1)
      ' The extension points start equal to the inner ones and are moved out only when an
      ' extension is drawn.
      shPaveTopExtL(0) = shPaveTopL(0) : shPaveTopExtL(1) = shPaveTopL(1)
      shPave1BotExtL(0) = shPave1BotL(0) : shPave1BotExtL(1) = shPave1BotL(1)
      ' A positive extension prolongs each pavement layer onto the shoulder by that width, at
      ' the shoulder slope, as its own closed shape. Otherwise the same four points are added
      ' without links, keeping the count.
      If shoulderPaveExtension > 0 Then
        ' Defaults: 0.3 out at -4 % puts the extension top at about (-12.6, -0.320).
        shPaveTopExtL(0) = shPaveTopExtL(0) - shoulderPaveExtension
        shPaveTopExtL(1) = shPaveTopExtL(1) + shoulderSlopeLeft * shoulderPaveExtension
        ' shoulderExtLeft stays 0 when there is no extension. The body and subbase offsets below
        ' rely on that.
        shoulderExtLeft = shoulderPaveExtension
        shPave1BotExtL(0) = shPave1BotExtL(0) - shoulderExtLeft
        shPave1BotExtL(1) = shPave1BotExtL(1) + shoulderSlopeLeft * shoulderExtLeft
        ' These points take the same codes as in the no-extension branch, so coded points exist
        ' either way.
        Dim pTop As Point = points.Add(shPaveTopL(0), shPaveTopL(1), "")
        Dim pBot As Point = points.Add(shPave1BotL(0), shPave1BotL(1), "")
        Dim pTopExt As Point = points.Add(shPaveTopExtL(0), shPaveTopExtL(1), "EShL_Pave")
        Dim pBotExt As Point = points.Add(shPave1BotExtL(0), shPave1BotExtL(1), "EShL_Pave1")
        Dim extLinks(3) As Link
        ' The ring runs down the outer face, in along the bottom, up the inner face and out along
        ' the top, closing at pTopExt.
        pts(0) = pTopExt : pts(1) = pBotExt : extLinks(0) = links.Add(pts, "")
        pts(0) = pBotExt : pts(1) = pBot : extLinks(1) = links.Add(pts, CodesSpecific.Codes.Pave1.Code)
        pts(0) = pBot : pts(1) = pTop : extLinks(2) = links.Add(pts, "")
        pts(0) = pTop : pts(1) = pTopExt
        extLinks(3) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        extLinks(3) = links.Add(pts, CodesSpecific.Codes.Pave.Code)
        shapes.Add(extLinks, CodesSpecific.Codes.Pave1.Code)
      Else
        ' Without an extension the Ext arrays equal the inner ones, so these four points sit at
        ' only two positions.
        points.Add(shPaveTopL(0), shPaveTopL(1), "")
        points.Add(shPave1BotL(0), shPave1BotL(1), "")
        points.Add(shPaveTopExtL(0), shPaveTopExtL(1), "EShL_Pave")
        points.Add(shPave1BotExtL(0), shPave1BotExtL(1), "EShL_Pave1")
      End If

      'Pave2 on shoulder
      shPave2TopL(0) = p21(0) : shPave2TopL(1) = p21(1)
      shPave2BotL(0) = entss(0) : shPave2BotL(1) = entss(1)
      shPave2TopExtL(0) = shPave2TopL(0) : shPave2TopExtL(1) = shPave2TopL(1)
      shPave2BotExtL(0) = shPave2BotL(0) : shPave2BotExtL(1) = shPave2BotL(1)
      If shoulderPaveExtension > 0 Then
        ' The pave2 extension's top reuses the pave1 extension's bottom point, so the two layers
        ' share one boundary on the shoulder.
        shPave2TopExtL(0) = shPave1BotExtL(0) : shPave2TopExtL(1) = shPave1BotExtL(1)
        ' The pave2 bottom moves out from entss by the same width along the shoulder slope.
        shPave2BotExtL(0) = shPave2BotExtL(0) - shoulderExtLeft
        shPave2BotExtL(1) = shPave2BotExtL(1) + shoulderSlopeLeft * shoulderExtLeft
        Dim pTop As Point = points.Add(shPave2TopL(0), shPave2TopL(1), "")
        Dim pBot As Point = points.Add(shPave2BotL(0), shPave2BotL(1), "")
        Dim pTopExt As Point = points.Add(shPave2TopExtL(0), shPave2TopExtL(1), "")
        Dim pBotExt As Point = points.Add(shPave2BotExtL(0), shPave2BotExtL(1), "EShL_Pave2")
        Dim extLinks(3) As Link
        pts(0) = pTopExt : pts(1) = pBotExt : extLinks(0) = links.Add(pts, "")
        pts(0) = pBotExt : pts(1) = pBot : extLinks(1) = links.Add(pts, CodesSpecific.Codes.Pave2.Code)
        pts(0) = pBot : pts(1) = pTop : extLinks(2) = links.Add(pts, "")
        pts(0) = pTop : pts(1) = pTopExt : extLinks(3) = links.Add(pts, "")
        shapes.Add(extLinks, CodesSpecific.Codes.Pave2.Code)
      Else
        points.Add(shPave2TopL(0), shPave2TopL(1), "")
        points.Add(shPave2BotL(0), shPave2BotL(1), "")
        points.Add(shPave2TopExtL(0), shPave2TopExtL(1), "")
        points.Add(shPave2BotExtL(0), shPave2BotExtL(1), "EShL_Pave2")
      End If

      'Base on shoulder
      shBaseTopL(0) = bdyc(0) : shBaseTopL(1) = bdyc(1)
      shBaseBotL(0) = ebase(0) : shBaseBotL(1) = ebase(1)
      shBaseTopExtL(0) = shBaseTopL(0) : shBaseTopExtL(1) = shBaseTopL(1)
      shBaseBotExtL(0) = shBaseBotL(0) : shBaseBotExtL(1) = shBaseBotL(1)
      If shoulderPaveExtension > 0 Then
        ' The base extension's top likewise reuses the pave2 extension's bottom.
        shBaseTopExtL(0) = shPave2BotExtL(0) : shBaseTopExtL(1) = shPave2BotExtL(1)
        shBaseBotExtL(0) = shBaseBotExtL(0) - shoulderExtLeft
        shBaseBotExtL(1) = shBaseBotExtL(1) + shoulderSlopeLeft * shoulderExtLeft
        Dim pTop As Point = points.Add(shBaseTopL(0), shBaseTopL(1), "")
        Dim pBot As Point = points.Add(shBaseBotL(0), shBaseBotL(1), "")
        Dim pTopExt As Point = points.Add(shBaseTopExtL(0), shBaseTopExtL(1), "")
        Dim pBotExt As Point = points.Add(shBaseBotExtL(0), shBaseBotExtL(1), "")
        Dim extLinks(3) As Link
        pts(0) = pTopExt : pts(1) = pBotExt : extLinks(0) = links.Add(pts, "")
        pts(0) = pBotExt : pts(1) = pBot : extLinks(1) = links.Add(pts, CodesSpecific.Codes.Base.Code)
        pts(0) = pBot : pts(1) = pTop : extLinks(2) = links.Add(pts, "")
        pts(0) = pTop : pts(1) = pTopExt : extLinks(3) = links.Add(pts, "")
        shapes.Add(extLinks, CodesSpecific.Codes.Base.Code)
      Else
        points.Add(shBaseTopL(0), shBaseTopL(1), "")
        points.Add(shBaseBotL(0), shBaseBotL(1), "")
        points.Add(shBaseTopExtL(0), shBaseTopExtL(1), "")
        points.Add(shBaseBotExtL(0), shBaseBotExtL(1), "")
      End If

      'Shoulder body
      shEdgeL(0) = shPaveTopExtL(0) - (shoulderWidthLeft - shoulderPaveExtension)
      ' The shoulder edge is reached by running the remaining width, shoulder width minus
      ' extension, from the extension top at the shoulder slope. Defaults: 3.1 - 0.3 = 2.8 from
      ' -12.6 gives -15.4, about 0.431 below the attachment point.
      shEdgeL(1) = shPaveTopExtL(1) + shoulderSlopeLeft * (shoulderWidthLeft - shoulderPaveExtension)
      ' Base-bottom points already sit ps1 + ps2 further out than ETW. Subtracting those and the
      ' extension puts shBaseL at offset -(halfroadwidthleft + shoulderWidthLeft), directly
      ' below shEdgeL. Defaults: both end at -(12.3 + 3.1) = -15.4.
      shBaseL(0) = shBaseBotExtL(0) - (shoulderWidthLeft - ps1LeftOff - ps2LeftOff - shoulderExtLeft)
      shBaseL(1) = shBaseBotExtL(1) + shoulderSlopeLeft * (shoulderWidthLeft - ps1LeftOff - ps2LeftOff - shoulderExtLeft)
      Dim pShEdge As Point = points.Add(shEdgeL(0), shEdgeL(1), "EShL")
      ' From here on, the cut/fill test measures at the shoulder edge instead of ETW.
      edgePointLeft = pShEdge
      Dim pShBase As Point = points.Add(shBaseL(0), shBaseL(1), "EShL_Base")
      Dim pShBaseBotExt As Point = points.Add(shBaseBotExtL(0), shBaseBotExtL(1), "")
      Dim pShPave2BotExt As Point = points.Add(shPave2BotExtL(0), shPave2BotExtL(1), "")
      Dim pShPave1BotExt As Point = points.Add(shPave1BotExtL(0), shPave1BotExtL(1), "")
      Dim pShPaveTopExt As Point = points.Add(shPaveTopExtL(0), shPaveTopExtL(1), "")
      Dim shLinks(5) As Link
      ' The inner side of the body shape is the stack of extension points; its outer side is the
      ' vertical edge shEdgeL–shBaseL.
      pts(0) = pShEdge : pts(1) = pShBase : shLinks(0) = links.Add(pts, "")
      ' Only the body's bottom link carries the Base code.
      pts(0) = pShBase : pts(1) = pShBaseBotExt : shLinks(1) = links.Add(pts, CodesSpecific.Codes.Base.Code)
      pts(0) = pShBaseBotExt : pts(1) = pShPave2BotExt : shLinks(2) = links.Add(pts, "")
      pts(0) = pShPave2BotExt : pts(1) = pShPave1BotExt : shLinks(3) = links.Add(pts, "")
      pts(0) = pShPave1BotExt : pts(1) = pShPaveTopExt : shLinks(4) = links.Add(pts, "")
      pts(0) = pShPaveTopExt : pts(1) = pShEdge : shLinks(5) = links.Add(pts, "")
      shapes.Add(shLinks, CodesSpecific.Codes.Base.Code)

      'Subbase under shoulder
      shSubL(0) = sbBotL(0) - (shoulderWidthLeft - ps1LeftOff - ps2LeftOff)
      ' The subbase edge has no extension term because sbBotL was never extended. With defaults it
      ' also reaches -15.4, about 1.83 below the attachment point at -4 %.
      shSubL(1) = sbBotL(1) + shoulderSubSlopeLeft * (shoulderWidthLeft - ps1LeftOff - ps2LeftOff)
      ' This shape starts at shBaseL, drops to shSubL, then runs back along the subbase bottom
      ' to the carriageway subbase edge.
      Dim pSubStart As Point = points.Add(shBaseL(0), shBaseL(1), "")
      Dim pSubEdge As Point = points.Add(shSubL(0), shSubL(1), "EShL_Sub")
      Dim pSubBot As Point = points.Add(sbBotL(0), sbBotL(1), "")
      Dim pSubTop As Point = points.Add(sbTopL(0), sbTopL(1), "")
      Dim subLinks(3) As Link
      ' The ring runs down the outer face, back along the Datum bottom, up the carriageway subbase
      ' edge, then back along the top to shBaseL.
      pts(0) = pSubStart : pts(1) = pSubEdge : subLinks(0) = links.Add(pts, "")
      pts(0) = pSubEdge : pts(1) = pSubBot : subLinks(1) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
      pts(0) = pSubBot : pts(1) = pSubTop : subLinks(2) = links.Add(pts, "")
      pts(0) = pSubTop : pts(1) = pSubStart : subLinks(3) = links.Add(pts, "")
      shapes.Add(subLinks, CodesSpecific.Codes.SubBase.Code)
    End If

    '-----------Right shoulder
    Dim shEdgeR(1), shBaseR(1), shSubR(1), shPaveTopR(1), shPave1BotR(1), shPaveTopExtR(1), shPave1BotExtR(1), _
        shPave2TopR(1), shPave2BotR(1), shPave2TopExtR(1), shPave2BotExtR(1), _
        shBaseTopR(1), shBaseBotR(1), shBaseTopExtR(1), shBaseBotExtR(1) As Double

    ' Same padding as the left side: 22 points whether or not the right shoulder is drawn.
    If shoulderRight = 0 Then
      ' The right padding positions are the lane edge, the pave2 top corner, the base top corner,
      ' the lane edge again and the subbase bottom corner.
      shPaveTopR(0) = es(0) : shPaveTopR(1) = es(1)
      points.Add(shPaveTopR(0), shPaveTopR(1), "")
      points.Add(shPaveTopR(0), shPaveTopR(1), "")
      points.Add(shPaveTopR(0), shPaveTopR(1), "EShR_Pave")
      points.Add(shPaveTopR(0), shPaveTopR(1), "EShR_Pave1")
      shPave2TopR(0) = es3(0) : shPave2TopR(1) = es3(1)
      points.Add(shPave2TopR(0), shPave2TopR(1), "")
      points.Add(shPave2TopR(0), shPave2TopR(1), "")
      points.Add(shPave2TopR(0), shPave2TopR(1), "")
      points.Add(shPave2TopR(0), shPave2TopR(1), "EShR_Pave2")
      shBaseTopR(0) = es1(0) : shBaseTopR(1) = es1(1)
      points.Add(shBaseTopR(0), shBaseTopR(1), "")
      points.Add(shBaseTopR(0), shBaseTopR(1), "")
      points.Add(shBaseTopR(0), shBaseTopR(1), "")
      points.Add(shBaseTopR(0), shBaseTopR(1), "")
      shEdgeR(0) = shPaveTopR(0) : shEdgeR(1) = shPaveTopR(1)
      points.Add(shEdgeR(0), shEdgeR(1), "EShR")
      points.Add(shEdgeR(0), shEdgeR(1), "EShR_Base")
      points.Add(shEdgeR(0), shEdgeR(1), "")
      points.Add(shEdgeR(0), shEdgeR(1), "")
      points.Add(shEdgeR(0), shEdgeR(1), "")
      points.Add(shEdgeR(0), shEdgeR(1), "")
      shBaseR(0) = sbBotR(0) : shBaseR(1) = sbBotR(1)
      points.Add(shBaseR(0), shBaseR(1), "")
      points.Add(shBaseR(0), shBaseR(1), "EShR_Sub")
      points.Add(shBaseR(0), shBaseR(1), "")
      points.Add(shBaseR(0), shBaseR(1), "")
    Else
      ' The right side applies the same shared type, default and reverse slope, but against the
      ' right lane and subbase slopes.
      If shoulderSuperelevType = 0 Then
        shoulderSlopeRight = superElevRight
        shoulderSubSlopeRight = subSlopeRight
      ElseIf shoulderSuperelevType = 1 Then
        shoulderSlopeRight = shoulderSuperelevDefault
        shoulderSubSlopeRight = shoulderSuperelevDefault
      ElseIf shoulderSuperelevType = 2 Then
        If superElevRight > Abs(shoulderSuperelevDefault) Then
          shoulderSlopeRight = shoulderDesignReverseSlope
          shoulderSubSlopeRight = shoulderSuperelevDefault
        ElseIf superElevRight >= 0 Then
          shoulderSlopeRight = shoulderSuperelevDefault
          shoulderSubSlopeRight = shoulderSuperelevDefault
        ElseIf superElevRight < shoulderSuperelevDefault Then
          shoulderSlopeRight = superElevRight
          shoulderSubSlopeRight = subSlopeRight
        Else
          shoulderSlopeRight = shoulderSuperelevDefault
          shoulderSubSlopeRight = subSlopeRight
        End If
      ElseIf shoulderSuperelevType = 3 Then
        shoulderSlopeRight = shoulderSuperelevDefault
        shoulderSubSlopeRight = shoulderSuperelevDefault
        If corridorState.Mode <> CorridorMode.Layout Then
          Try
            oAlignment = trans.GetObject(alignId, OpenMode.ForRead, False)
            shoulderSlopeRight = oAlignment.GetCrossSlopeAtStation(baseline.Station, SuperelevationCrossSegmentType.RightOutShoulderCrossSlope, True)
          Catch
          End Try
          shoulderSubSlopeRight = shoulderSlopeRight
        End If
      End If
      ' Same breakover clamp as on the left, measured against the right lane slope.
      If shoulderSuperelevType = 1 Or shoulderSuperelevType = 3 Then
        If Abs(shoulderSlopeRight - superElevRight) > shoulderBreakoverLimit Then shoulderSlopeRight = superElevRight - shoulderBreakoverLimit
      End If

      'Pave1 on shoulder
      shPaveTopR(0) = es(0) : shPaveTopR(1) = es(1)
      shPave1BotR(0) = ep2(0) : shPave1BotR(1) = ep2(1)
      shPaveTopExtR(0) = shPaveTopR(0) : shPaveTopExtR(1) = shPaveTopR(1)
      shPave1BotExtR(0) = shPave1BotR(0) : shPave1BotExtR(1) = shPave1BotR(1)
      If shoulderPaveExtension > 0 Then
        ' Offsets grow outward on the right, so extensions and widths are added instead of
        ' subtracted.
        shPaveTopExtR(0) = shPaveTopExtR(0) + shoulderPaveExtension
        shPaveTopExtR(1) = shPaveTopExtR(1) + shoulderSlopeRight * shoulderPaveExtension
        shoulderExtRight = shoulderPaveExtension
        shPave1BotExtR(0) = shPave1BotExtR(0) + shoulderExtRight
        shPave1BotExtR(1) = shPave1BotExtR(1) + shoulderSlopeRight * shoulderExtRight
        Dim pTop As Point = points.Add(shPaveTopR(0), shPaveTopR(1), "")
        Dim pBot As Point = points.Add(shPave1BotR(0), shPave1BotR(1), "")
        Dim pTopExt As Point = points.Add(shPaveTopExtR(0), shPaveTopExtR(1), "EShR_Pave")
        Dim pBotExt As Point = points.Add(shPave1BotExtR(0), shPave1BotExtR(1), "EShR_Pave1")
        Dim extLinks(3) As Link
        ' The right rings are wound the other way from the left ones, starting at the inner top.
        pts(0) = pTop : pts(1) = pBot : extLinks(0) = links.Add(pts, "")
        pts(0) = pBot : pts(1) = pBotExt : extLinks(1) = links.Add(pts, CodesSpecific.Codes.Pave1.Code)
        pts(0) = pBotExt : pts(1) = pTopExt : extLinks(2) = links.Add(pts, "")
        pts(0) = pTopExt : pts(1) = pTop
        extLinks(3) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        extLinks(3) = links.Add(pts, CodesSpecific.Codes.Pave.Code)
        shapes.Add(extLinks, CodesSpecific.Codes.Pave1.Code)
      Else
        points.Add(shPaveTopR(0), shPaveTopR(1), "")
        points.Add(shPave1BotR(0), shPave1BotR(1), "")
        points.Add(shPaveTopR(0), shPaveTopR(1), "EShR_Pave")
        points.Add(shPave1BotExtR(0), shPave1BotExtR(1), "EShR_Pave1")
      End If

      'Pave2 on shoulder
      shPave2TopR(0) = es3(0) : shPave2TopR(1) = es3(1)
      shPave2BotR(0) = es2(0) : shPave2BotR(1) = es2(1)
      shPave2TopExtR(0) = shPave2TopR(0) : shPave2TopExtR(1) = shPave2TopR(1)
      shPave2BotExtR(0) = shPave2BotR(0) : shPave2BotExtR(1) = shPave2BotR(1)
      If shoulderPaveExtension > 0 Then
        shPave2TopExtR(0) = shPave1BotExtR(0) : shPave2TopExtR(1) = shPave1BotExtR(1)
        shPave2BotExtR(0) = shPave2BotExtR(0) + shoulderExtRight
        shPave2BotExtR(1) = shPave2BotExtR(1) + shoulderSlopeRight * shoulderExtRight
        Dim pTop As Point = points.Add(shPave2TopR(0), shPave2TopR(1), "")
        Dim pBot As Point = points.Add(shPave2BotR(0), shPave2BotR(1), "")
        Dim pTopExt As Point = points.Add(shPave2TopExtR(0), shPave2TopExtR(1), "")
        Dim pBotExt As Point = points.Add(shPave2BotExtR(0), shPave2BotExtR(1), "EShR_Pave2")
        Dim extLinks(3) As Link
        pts(0) = pTop : pts(1) = pBot : extLinks(0) = links.Add(pts, "")
        pts(0) = pBot : pts(1) = pBotExt : extLinks(1) = links.Add(pts, CodesSpecific.Codes.Pave2.Code)
        pts(0) = pBotExt : pts(1) = pTopExt : extLinks(2) = links.Add(pts, "")
        pts(0) = pTopExt : pts(1) = pTop : extLinks(3) = links.Add(pts, "")
        shapes.Add(extLinks, CodesSpecific.Codes.Pave2.Code)
      Else
        points.Add(shPave2TopR(0), shPave2TopR(1), "")
        points.Add(shPave2BotR(0), shPave2BotR(1), "")
        points.Add(shPave2TopExtR(0), shPave2TopExtR(1), "")
        points.Add(shPave2BotExtR(0), shPave2BotExtR(1), "EShR_Pave2")
      End If

      'Base on shoulder
      shBaseTopR(0) = es1(0) : shBaseTopR(1) = es1(1)
      shBaseBotR(0) = ebase1(0) : shBaseBotR(1) = ebase1(1)
      shBaseTopExtR(0) = shBaseTopR(0) : shBaseTopExtR(1) = shBaseTopR(1)
      shBaseBotExtR(0) = shBaseBotR(0) : shBaseBotExtR(1) = shBaseBotR(1)
      If shoulderPaveExtension > 0 Then
        shBaseTopExtR(0) = shPave2BotExtR(0) : shBaseTopExtR(1) = shPave2BotExtR(1)
        shBaseBotExtR(0) = shBaseBotExtR(0) + shoulderExtRight
        shBaseBotExtR(1) = shBaseBotExtR(1) + shoulderSlopeRight * shoulderExtRight
        Dim pTop As Point = points.Add(shBaseTopR(0), shBaseTopR(1), "")
        Dim pBot As Point = points.Add(shBaseBotR(0), shBaseBotR(1), "")
        Dim pTopExt As Point = points.Add(shBaseTopExtR(0), shBaseTopExtR(1), "")
        Dim pBotExt As Point = points.Add(shBaseBotExtR(0), shBaseBotExtR(1), "")
        Dim extLinks(3) As Link
        pts(0) = pTop : pts(1) = pBot : extLinks(0) = links.Add(pts, "")
        pts(0) = pBot : pts(1) = pBotExt : extLinks(1) = links.Add(pts, CodesSpecific.Codes.Base.Code)
        pts(0) = pBotExt : pts(1) = pTopExt : extLinks(2) = links.Add(pts, "")
        pts(0) = pTopExt : pts(1) = pTop : extLinks(3) = links.Add(pts, "")
        shapes.Add(extLinks, CodesSpecific.Codes.Base.Code)
      Else
        points.Add(shBaseTopR(0), shBaseTopR(1), "")
        points.Add(shBaseBotR(0), shBaseBotR(1), "")
        points.Add(shBaseTopExtR(0), shBaseTopExtR(1), "")
        points.Add(shBaseBotExtR(0), shBaseBotExtR(1), "")
      End If

      'Shoulder body
      shEdgeR(0) = shPaveTopExtR(0) + (shoulderWidthRight - shoulderPaveExtension)
      shEdgeR(1) = shPaveTopExtR(1) + shoulderSlopeRight * (shoulderWidthRight - shoulderPaveExtension)
      ' Mirror of the left side: shBaseR and shSubR land at +(halfroadwidthRight +
      ' shoulderWidthRight), under shEdgeR.
      shBaseR(0) = shBaseBotExtR(0) + (shoulderWidthRight - ps1RightOff - ps2RightOff - shoulderExtRight)
      shBaseR(1) = shBaseBotExtR(1) + shoulderSlopeRight * (shoulderWidthRight - ps1RightOff - ps2RightOff - shoulderExtRight)
      Dim pShEdge As Point = points.Add(shEdgeR(0), shEdgeR(1), "EShR")
      edgePointRight = pShEdge
      Dim pShBase As Point = points.Add(shBaseR(0), shBaseR(1), "EShR_Base")
      Dim pShBaseBotExt As Point = points.Add(shBaseBotExtR(0), shBaseBotExtR(1), "")
      Dim pShPave2BotExt As Point = points.Add(shPave2BotExtR(0), shPave2BotExtR(1), "")
      Dim pShPave1BotExt As Point = points.Add(shPave1BotExtR(0), shPave1BotExtR(1), "")
      Dim pShPaveTopExt As Point = points.Add(shPaveTopExtR(0), shPaveTopExtR(1), "")
      Dim shLinks(5) As Link
      ' The body ring runs from the edge inward along the extension stack and back out along the
      ' Base-coded bottom.
      pts(0) = pShEdge : pts(1) = pShPaveTopExt : shLinks(0) = links.Add(pts, "")
      pts(0) = pShPaveTopExt : pts(1) = pShPave1BotExt : shLinks(1) = links.Add(pts, "")
      pts(0) = pShPave1BotExt : pts(1) = pShPave2BotExt : shLinks(2) = links.Add(pts, "")
      pts(0) = pShPave2BotExt : pts(1) = pShBaseBotExt : shLinks(3) = links.Add(pts, "")
      pts(0) = pShBaseBotExt : pts(1) = pShBase : shLinks(4) = links.Add(pts, CodesSpecific.Codes.Base.Code)
      pts(0) = pShBase : pts(1) = pShEdge : shLinks(5) = links.Add(pts, "")
      shapes.Add(shLinks, CodesSpecific.Codes.Base.Code)

      'Subbase under shoulder
      shSubR(0) = sbBotR(0) + (shoulderWidthRight - ps1RightOff - ps2RightOff)
      ' With defaults, shSubR sits at +15.4, under shEdgeR, about 1.83 below the attachment point.
      shSubR(1) = sbBotR(1) + shoulderSubSlopeRight * (shoulderWidthRight - ps1RightOff - ps2RightOff)
      Dim pSubStart As Point = points.Add(shBaseR(0), shBaseR(1), "")
      Dim pSubEdge As Point = points.Add(shSubR(0), shSubR(1), "EShR_Sub")
      Dim pSubBot As Point = points.Add(sbBotR(0), sbBotR(1), "")
      Dim pSubTop As Point = points.Add(sbTopR(0), sbTopR(1), "")
      Dim subLinks(3) As Link
      ' The ring runs up the carriageway subbase edge, along its bottom, out along the Datum link
      ' to the edge, and back to shBaseR.
      pts(0) = pSubStart : pts(1) = pSubTop : subLinks(0) = links.Add(pts, "")
      pts(0) = pSubTop : pts(1) = pSubBot : subLinks(1) = links.Add(pts, "")
      pts(0) = pSubBot : pts(1) = pSubEdge : subLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
      pts(0) = pSubEdge : pts(1) = pSubStart : subLinks(3) = links.Add(pts, "")
      shapes.Add(subLinks, CodesSpecific.Codes.SubBase.Code)
    End If

    'If a side is cut or fill then establish the target surface
    Dim hasTargetSurface As Boolean = False
    ' surfaceId stays Nothing unless the lookup succeeds, and it is read only when
    ' hasTargetSurface is True.
    Dim surfaceId As ObjectId = Nothing
    ' A target surface is needed only when a side has cut or fill, and only outside layout mode.
    ' If the target is missing, an error is recorded and hasTargetSurface stays False, so both
    ' sides are drawn as fill.
    If cutFillLeft > 0 Or cutFillRight > 0 Then
      If corridorState.Mode <> CorridorMode.Layout Then
        Try
          ' The surface target is read once and shared by both sides' tests.
          surfaceId = paramsSurface.Value("TargetSurface")
          hasTargetSurface = True
        Catch
          Utilities.RecordError(corridorState, CorridorError.LogicalNameNotFound, "TargetSurface", "EastWestMtwy")
        End Try
      End If
    End If

    'Left side without cut or fill: placeholder points
    If cutFillLeft = 0 Then
      ' Twenty points, the count a cut or fill side adds when both its base and subbase blocks are
      ' drawn: six for the base block, four for the subbase and ten for the earth or ditch block.
      Dim bpt1(1), bpt3(1), bpt5(1) As Double

      ' Six points sit at the outermost top edge, matching the base block's six.
      bpt1(0) = shEdgeL(0) : bpt1(1) = shEdgeL(1)
      points.Add(bpt1(0), bpt1(1), "")
      points.Add(bpt1(0), bpt1(1), "")
      points.Add(bpt1(0), bpt1(1), "")
      points.Add(bpt1(0), bpt1(1), "")
      points.Add(bpt1(0), bpt1(1), "")
      points.Add(bpt1(0), bpt1(1), "")

      ' Four points sit at shBaseL, matching the subbase block's four.
      bpt3(0) = shBaseL(0) : bpt3(1) = shBaseL(1)
      points.Add(bpt3(0), bpt3(1), "")
      points.Add(bpt3(0), bpt3(1), "")
      points.Add(bpt3(0), bpt3(1), "")
      points.Add(bpt3(0), bpt3(1), "")

      ' Ten more points sit at the same position, matching the earth or ditch block.
      bpt5(0) = bpt3(0) : bpt5(1) = bpt3(1)
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
      points.Add(bpt5(0), bpt5(1), "")
    End If

    'Left side cut or fill
    If cutFillLeft = 1 Then
      Dim isFill As Boolean
      ' In layout mode the layout flag decides: nonzero draws fill, zero draws cut.
      If corridorState.Mode = CorridorMode.Layout Then
        isFill = cutOrFillLeftLayout <> 0
      Else
        If hasTargetSurface = False Then
          isFill = True
        Else
          ' The test point must be absolute: baseline elevation plus the edge's relative
          ' elevation, at the shoulder edge if there is one, else at ETW. fillMinHeight is
          ' passed to the surface test as its threshold.
          Dim pyPt As PointInMem = New PointInMem
          pyPt.Station = baseline.Station
          pyPt.Offset = edgePointLeft.Offset
          pyPt.Elevation = baseline.Elevation + edgePointLeft.Elevation
          ' Example: a shoulder edge 0.4315 below the attachment point on a baseline at elevation
          ' 100 is tested at 99.5685.
          isFill = corridorState.IsAboveSurface(surfaceId, alignId, pyPt, fillMinHeight)
        End If
      End If

      If isFill Then
        ' Points and links for the three fill blocks: base, subbase, then earth. The earth block
        ' reuses the base and subbase finish points.
        Dim fbStart, fbTop, fbBot, fbEnd, fbPave2, fbPave1 As Point
        Dim fillBaseTop(1) As Double
        Dim fillBaseBot(1) As Double
        Dim fbLinks() As Link
        Dim fillSubTop(1) As Double
        Dim fillSubBot(1) As Double
        Dim fsStart, fsTop, fsBot, fsEnd As Point
        Dim fsLinks(3) As Link
        Dim fillBaseRef(1) As Double
        ' fillBaseRef starts at the base bottom edge. It moves to the base finish intersection
        ' when a fill base block is drawn, and the fill subbase starts from it.
        If shoulderLeft > 0 Then
          fillBaseRef(0) = shBaseL(0) : fillBaseRef(1) = shBaseL(1)
        Else
          fillBaseRef(0) = ebase(0) : fillBaseRef(1) = ebase(1)
        End If

        'Fill base
        Dim hasFillBase As Boolean = False
        ' The fill base block is drawn only when this sum exceeds 0.0001. If it is skipped, the
        ' earth fill starts at the shoulder or lane edge instead.
        If fillBaseExtension + Abs(Tan(1 / fillBaseSlope)) > 0.0001 Then
          hasFillBase = True
          If shoulderLeft > 0 Then
            ' With the default zero extension, the fill base top coincides with the shoulder edge.
            fillBaseTop(0) = shEdgeL(0) - fillBaseExtension
            fillBaseTop(1) = shEdgeL(1) + fillEarthSlope * fillBaseExtension
            ' Slopes are passed in offset terms. On the left, going outward means decreasing
            ' offset, so a cross slope s is passed as -s, and a finish slope falling outward is
            ' positive. The right side passes the opposite signs.
            If Not CalculateIntersection(fillBaseTop(0), fillBaseTop(1), fillBaseSlope, shBaseL(0), shBaseL(1), -shoulderSlopeLeft, fillBaseBot(0), fillBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              ' After a parallel-slope error, Exit Sub ends the draw for this station; nothing
              ' below is added.
              Exit Sub
            End If
            ' Defaults: the 1:1 finish face from the shoulder edge meets the base bottom line
            ' extended at -4 % at about (-15.87, -0.90). That point becomes the reference for the
            ' fill subbase.
            fillBaseRef(0) = fillBaseBot(0) : fillBaseRef(1) = fillBaseBot(1)
            ' Six points: shoulder edge, finish top, finish bottom, the base point and two copies
            ' of it.
            fbStart = points.Add(shEdgeL(0), shEdgeL(1), "")
            fbTop = points.Add(fillBaseTop(0), fillBaseTop(1), "EFL_BaseTop")
            fbBot = points.Add(fillBaseBot(0), fillBaseBot(1), "EFL_BaseBot")
            fbEnd = points.Add(shBaseL(0), shBaseL(1), "")
            ' Two extra copies of the base point bring this branch to six points, the same as
            ' the no-shoulder branch, which also adds the pavement edges.
            points.Add(shBaseL(0), shBaseL(1), "")
            points.Add(shBaseL(0), shBaseL(1), "")
            fbLinks = New Link(3) {}
            pts(0) = fbStart : pts(1) = fbTop : fbLinks(0) = links.Add(pts, "")
            pts(0) = fbTop : pts(1) = fbBot : fbLinks(1) = links.Add(pts, "")
            ' Only the bottom link of the block carries the Base code.
            pts(0) = fbBot : pts(1) = fbEnd : fbLinks(2) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = fbEnd : pts(1) = fbStart : fbLinks(3) = links.Add(pts, "")
            shapes.Add(fbLinks, CodesSpecific.Codes.Base.Code)
          Else
            ' Without a shoulder the block starts at the lane edge, and the finish line meets the
            ' base bottom extended at the lane slope.
            fillBaseTop(0) = ecl(0) - fillBaseExtension
            fillBaseTop(1) = ecl(1) + fillEarthSlope * fillBaseExtension
            If Not CalculateIntersection(fillBaseTop(0), fillBaseTop(1), fillBaseSlope, ebase(0), ebase(1), -superElevLeft, fillBaseBot(0), fillBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            fillBaseRef(0) = fillBaseBot(0) : fillBaseRef(1) = fillBaseBot(1)
            ' The block's inner side follows the pavement and base edges, so the pave2 and pave1
            ' bottom corners are part of its ring.
            fbStart = points.Add(ecl(0), ecl(1), "")
            fbTop = points.Add(fillBaseTop(0), fillBaseTop(1), "EFL_BaseTop")
            fbBot = points.Add(fillBaseBot(0), fillBaseBot(1), "EFL_BaseBot")
            fbEnd = points.Add(ebase(0), ebase(1), "")
            fbPave2 = points.Add(entss(0), entss(1), "")
            fbPave1 = points.Add(el(0), el(1), "")
            fbLinks = New Link(5) {}
            pts(0) = fbStart : pts(1) = fbTop : fbLinks(0) = links.Add(pts, "")
            pts(0) = fbTop : pts(1) = fbBot : fbLinks(1) = links.Add(pts, "")
            pts(0) = fbBot : pts(1) = fbEnd : fbLinks(2) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = fbEnd : pts(1) = fbPave2 : fbLinks(3) = links.Add(pts, "")
            pts(0) = fbPave2 : pts(1) = fbPave1 : fbLinks(4) = links.Add(pts, "")
            pts(0) = fbPave1 : pts(1) = fbStart : fbLinks(5) = links.Add(pts, "")
            shapes.Add(fbLinks, CodesSpecific.Codes.Base.Code)
          End If
        End If

        Dim fillSubSlope As Double
        ' The fill subbase and the earth bottom follow the subbase slope of the shoulder when
        ' there is one, else that of the lane.
        If shoulderLeft <> 0 Then
          ' The shoulder's subbase slope can differ from its surface slope, for example under rule
          ' 2 with a steep rising lane.
          fillSubSlope = shoulderSubSlopeLeft
        Else
          fillSubSlope = subSlopeLeft
        End If

        'Fill subbase
        Dim hasFillSub As Boolean = False
        ' The subbase block needs the base terms plus its own terms to exceed 0.0001. With a
        ' base block present it is therefore always drawn.
        If fillBaseExtension + Abs(Tan(1 / fillBaseSlope)) + fillSubbaseExtension + Abs(Tan(1 / fillSubbaseSlope)) > 0.0001 Then
          hasFillSub = True
          If shoulderLeft > 0 Then
            ' fillSubTop steps out from fillBaseRef by fillSubbaseExtension along the shoulder
            ' slope (lane slope below). The subbase finish slope then drops from it to the
            ' subbase bottom line.
            fillSubTop(0) = fillBaseRef(0) - fillSubbaseExtension
            fillSubTop(1) = fillBaseRef(1) + shoulderSlopeLeft * fillSubbaseExtension
            ' Defaults: the top steps 0.2 out from about -15.87 to -16.07. The 1:1 face meets the
            ' subbase line from shSubL at about (-17.06, -1.90).
            If Not CalculateIntersection(fillSubTop(0), fillSubTop(1), fillSubbaseSlope, shSubL(0), shSubL(1), -fillSubSlope, fillSubBot(0), fillSubBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
              Exit Sub
            End If
            ' The ring runs from the base point along the outer top, down the finish face, in
            ' along the Datum bottom and up the shoulder subbase edge.
            fsStart = points.Add(shBaseL(0), shBaseL(1), "")
            fsTop = points.Add(fillSubTop(0), fillSubTop(1), "EFL_SubTop")
            fsBot = points.Add(fillSubBot(0), fillSubBot(1), "EFL_SubBot")
            fsEnd = points.Add(shSubL(0), shSubL(1), "")
            pts(0) = fsStart : pts(1) = fsTop : fsLinks(0) = links.Add(pts, "")
            pts(0) = fsTop : pts(1) = fsBot : fsLinks(1) = links.Add(pts, "")
            pts(0) = fsBot : pts(1) = fsEnd : fsLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = fsEnd : pts(1) = fsStart : fsLinks(3) = links.Add(pts, "")
            shapes.Add(fsLinks, CodesSpecific.Codes.SubBase.Code)
          Else
            ' Without a shoulder, the step from fillBaseRef uses the lane slope, and the bottom
            ' line starts at the carriageway subbase corner sbBotL.
            fillSubTop(0) = fillBaseRef(0) - fillSubbaseExtension
            fillSubTop(1) = fillBaseRef(1) + superElevLeft * fillSubbaseExtension
            If Not CalculateIntersection(fillSubTop(0), fillSubTop(1), fillSubbaseSlope, sbBotL(0), sbBotL(1), -fillSubSlope, fillSubBot(0), fillSubBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
              Exit Sub
            End If
            fsStart = points.Add(sbTopL(0), sbTopL(1), "")
            fsTop = points.Add(fillSubTop(0), fillSubTop(1), "EFL_SubTop")
            fsBot = points.Add(fillSubBot(0), fillSubBot(1), "EFL_SubBot")
            fsEnd = points.Add(sbBotL(0), sbBotL(1), "")
            pts(0) = fsStart : pts(1) = fsTop : fsLinks(0) = links.Add(pts, "")
            pts(0) = fsTop : pts(1) = fsBot : fsLinks(1) = links.Add(pts, "")
            pts(0) = fsBot : pts(1) = fsEnd : fsLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = fsEnd : pts(1) = fsStart : fsLinks(3) = links.Add(pts, "")
            shapes.Add(fsLinks, CodesSpecific.Codes.SubBase.Code)
          End If
        End If

        'Earth fill
        Dim earthStart(1), earthTop(1), earthSub(1), earthBot(1) As Double
        ' The earth top starts at the fill base top when that block exists, otherwise at the
        ' outermost top edge.
        If hasFillBase Then
          earthStart(0) = fillBaseTop(0) : earthStart(1) = fillBaseTop(1)
        Else
          If shoulderLeft <> 0 Then
            earthStart(0) = shEdgeL(0) : earthStart(1) = shEdgeL(1)
          Else
            earthStart(0) = ecl(0) : earthStart(1) = ecl(1)
          End If
        End If
        ' The earth top runs from its start at fillEarthSlope for fillEarthWidth minus the base
        ' extension. The total width from the edge is therefore fillEarthWidth: 1.5 with
        ' defaults, dropping 0.12 at -8 %.
        earthTop(0) = earthStart(0) - (fillEarthWidth - fillBaseExtension)
        earthTop(1) = earthStart(1) + fillEarthSlope * (fillEarthWidth - fillBaseExtension)
        ' The earth bottom line starts at the fill subbase bottom when that block exists,
        ' otherwise at the shoulder or carriageway subbase corner.
        If hasFillSub Then
          earthSub(0) = fillSubBot(0) : earthSub(1) = fillSubBot(1)
        Else
          If shoulderLeft <> 0 Then
            earthSub(0) = shSubL(0) : earthSub(1) = shSubL(1)
          Else
            earthSub(0) = sbBotL(0) : earthSub(1) = sbBotL(1)
          End If
        End If
        ' The earth bottom is where the fill face, falling outward at fillEarthDaylightSlope,
        ' meets the subbase bottom line extended outward.
        If Not CalculateIntersection(earthTop(0), earthTop(1), fillEarthDaylightSlope, earthSub(0), earthSub(1), -fillSubSlope, earthBot(0), earthBot(1)) Then
          Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
          Exit Sub
        End If
        ' Defaults: from about (-16.9, -0.552), falling 1:1 outward, the earth face meets the
        ' subbase line at about (-18.29, -1.95).
        Dim pEarthStart As Point = points.Add(earthStart(0), earthStart(1), "")
        Dim pDaylight As Point = points.Add(earthTop(0), earthTop(1), "DaylightLink")
        Dim pEarthSub As Point = points.Add(earthSub(0), earthSub(1), "")
        Dim pEarthBot As Point
        ' pSubTop and pBaseBot close the earth shape along the outer faces of the fill subbase
        ' and base blocks.
        Dim pSubTop As Point = points.Add(fillSubTop(0), fillSubTop(1), "")
        Dim pBaseBot As Point = points.Add(fillBaseBot(0), fillBaseBot(1), "")
        pEarthBot = points.Add(earthBot(0), earthBot(1), "EFL_EarthBot")
        ' Four extra copies pad the earth block to ten points, the same number the ditch block
        ' adds in the cut branch.
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        Dim earthLinks(5) As Link
        ' The ring runs along the Top-coded earth top and fill face, back along the Datum bottom,
        ' then up the subbase and base finish faces to the start.
        pts(0) = pEarthStart : pts(1) = pDaylight : earthLinks(0) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        pts(0) = pDaylight : pts(1) = pEarthBot : earthLinks(1) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        pts(0) = pEarthSub : pts(1) = pEarthBot : earthLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
        pts(0) = pEarthSub : pts(1) = pSubTop : earthLinks(3) = links.Add(pts, "")
        pts(0) = pSubTop : pts(1) = pBaseBot : earthLinks(4) = links.Add(pts, "")
        pts(0) = pBaseBot : pts(1) = pEarthStart : earthLinks(5) = links.Add(pts, "")
        shapes.Add(earthLinks, sCodeSousAccotement)
      Else
        Dim cutBaseTop(1) As Double
        Dim cutBaseBot(1) As Double
        Dim cbStart, cbTop, cbBot, cbEnd, cbPave2, cbPave1 As Point
        Dim cbLinks() As Link
        Dim cutSubTop(1) As Double
        Dim cutSubBot(1) As Double
        Dim csStart, csTop, csBot, csEnd As Point
        Dim csLinks(3) As Link
        Dim cutBaseRef(1) As Double
        ' cutBaseRef moves to the cut base bottom once that block is computed, and the cut subbase
        ' starts from it.
        If shoulderLeft > 0 Then
          cutBaseRef(0) = shBaseL(0) : cutBaseRef(1) = shBaseL(1)
        Else
          cutBaseRef(0) = ebase(0) : cutBaseRef(1) = ebase(1)
        End If
        Dim ditchInnerSlope As Double = cutDitchInnerSlope
        ' Each ditch side's width is the ditch depth over that side's slope: 0.3 / 1.0 = 0.3
        ' with defaults.
        Dim ditchInnerWidth As Double = cutDitchDepth / cutDitchInnerSlope
        Dim ditchOuterWidth As Double = cutDitchDepth / cutDitchOuterSlope
        Dim baseExtension, baseSlope As Double
        ' Extension type 0 ties the base to the ditch: the base reaches the inner ditch top and
        ' its finish follows the inner ditch slope. Any other type uses the separate cut base
        ' width and slope.
        If cutExtensionType = 0 Then
          baseExtension = cutWidthToDitch
          baseSlope = ditchInnerSlope
        Else
          baseExtension = cutBaseExtension
          baseSlope = cutBaseSlope
        End If

        'Cut base
        Dim hasCutBase As Boolean = False
        ' With type 0 and defaults the test sums 1.0 and Tan(1), so the block is drawn.
        If baseExtension + Abs(Tan(1 / baseSlope)) > 0.0001 Then
          hasCutBase = True
          If shoulderLeft > 0 Then
            ' With type 0, cutBaseTop is computed exactly like ditchInTop below. The base face
            ' then starts at the inner ditch top and runs down the inner ditch wall at
            ' ditchInnerSlope.
            cutBaseTop(0) = shEdgeL(0) - baseExtension
            cutBaseTop(1) = shEdgeL(1) + cutSlopeToDitch * baseExtension
            If Not CalculateIntersection(cutBaseTop(0), cutBaseTop(1), baseSlope, shBaseL(0), shBaseL(1), -shoulderSlopeLeft, cutBaseBot(0), cutBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            ' The cut base bottom becomes the subbase reference, as in the fill branch.
            cutBaseRef(0) = cutBaseBot(0) : cutBaseRef(1) = cutBaseBot(1)
            cbStart = points.Add(shEdgeL(0), shEdgeL(1), "")
            cbTop = points.Add(cutBaseTop(0), cutBaseTop(1), "ECL_BaseTop")
            cbBot = points.Add(cutBaseBot(0), cutBaseBot(1), "ECL_BaseBot")
            cbEnd = points.Add(shBaseL(0), shBaseL(1), "")
            ' Two extra copies keep the shoulder branch at six points, as in the no-shoulder
            ' branch.
            points.Add(shBaseL(0), shBaseL(1), "")
            points.Add(shBaseL(0), shBaseL(1), "")
            cbLinks = New Link(3) {}
            pts(0) = cbStart : pts(1) = cbTop : cbLinks(0) = links.Add(pts, "")
            pts(0) = cbTop : pts(1) = cbBot : cbLinks(1) = links.Add(pts, "")
            pts(0) = cbBot : pts(1) = cbEnd : cbLinks(2) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = cbEnd : pts(1) = cbStart : cbLinks(3) = links.Add(pts, "")
            shapes.Add(cbLinks, CodesSpecific.Codes.Base.Code)
          Else
            ' Without a shoulder, the base face meets the carriageway base bottom extended at the
            ' lane slope.
            cutBaseTop(0) = ecl(0) - baseExtension
            cutBaseTop(1) = ecl(1) + cutSlopeToDitch * baseExtension
            If Not CalculateIntersection(cutBaseTop(0), cutBaseTop(1), baseSlope, ebase(0), ebase(1), -superElevLeft, cutBaseBot(0), cutBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            cutBaseRef(0) = cutBaseBot(0) : cutBaseRef(1) = cutBaseBot(1)
            cbStart = points.Add(ecl(0), ecl(1), "")
            cbTop = points.Add(cutBaseTop(0), cutBaseTop(1), "ECL_BaseTop")
            cbBot = points.Add(cutBaseBot(0), cutBaseBot(1), "ECL_BaseBot")
            cbEnd = points.Add(ebase(0), ebase(1), "")
            cbPave2 = points.Add(entss(0), entss(1), "")
            cbPave1 = points.Add(el(0), el(1), "")
            cbLinks = New Link(5) {}
            pts(0) = cbStart : pts(1) = cbTop : cbLinks(0) = links.Add(pts, "")
            pts(0) = cbTop : pts(1) = cbBot : cbLinks(1) = links.Add(pts, "")
            pts(0) = cbBot : pts(1) = cbEnd : cbLinks(2) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = cbEnd : pts(1) = cbPave2 : cbLinks(3) = links.Add(pts, "")
            pts(0) = cbPave2 : pts(1) = cbPave1 : cbLinks(4) = links.Add(pts, "")
            pts(0) = cbPave1 : pts(1) = cbStart : cbLinks(5) = links.Add(pts, "")
            shapes.Add(cbLinks, CodesSpecific.Codes.Base.Code)
          End If
        End If

        Dim cutBaseSlopeSh, cutSubSlope As Double
        ' A shoulder's slopes govern the cut base and subbase offsets; without a shoulder, the
        ' lane slopes do.
        If shoulderLeft <> 0 Then
          ' The surface slope steps the subbase top out, and the subbase slope extends the bottom
          ' line.
          cutBaseSlopeSh = shoulderSlopeLeft
          cutSubSlope = shoulderSubSlopeLeft
        Else
          cutBaseSlopeSh = superElevLeft
          cutSubSlope = subSlopeLeft
        End If

        'Cut subbase
        Dim hasCutSub As Boolean = False
        ' With type 0 the subbase block is always drawn. It starts at the base bottom point and
        ' continues along the inner ditch slope.
        If cutExtensionType = 0 Or cutBaseExtension + Abs(Tan(1 / cutBaseSlope)) + cutSubbaseExtension + Abs(Tan(1 / cutSubbaseSlope)) > 0.0001 Then
          hasCutSub = True
          If shoulderLeft > 0 Then
            ' Type 0 starts the subbase face at the base bottom with no step. Base and subbase
            ' faces then lie on one line, continuing the inner ditch wall down to the subbase
            ' bottom.
            If cutExtensionType = 0 Then
              cutSubTop(0) = cutBaseRef(0) : cutSubTop(1) = cutBaseRef(1)
            Else
              cutSubTop(0) = cutBaseRef(0) - cutSubbaseExtension
              cutSubTop(1) = cutBaseRef(1) + cutBaseSlopeSh * cutSubbaseExtension
            End If
            If cutExtensionType = 0 Then
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), ditchInnerSlope, shSubL(0), shSubL(1), -cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            Else
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), cutSubbaseSlope, shSubL(0), shSubL(1), -cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            End If
            csStart = points.Add(shBaseL(0), shBaseL(1), "")
            csTop = points.Add(cutSubTop(0), cutSubTop(1), "ECL_SubTop")
            csBot = points.Add(cutSubBot(0), cutSubBot(1), "ECL_SubBot")
            csEnd = points.Add(shSubL(0), shSubL(1), "")
            pts(0) = csStart : pts(1) = csTop : csLinks(0) = links.Add(pts, "")
            pts(0) = csTop : pts(1) = csBot : csLinks(1) = links.Add(pts, "")
            pts(0) = csBot : pts(1) = csEnd : csLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = csEnd : pts(1) = csStart : csLinks(3) = links.Add(pts, "")
            shapes.Add(csLinks, CodesSpecific.Codes.SubBase.Code)
          Else
            If cutExtensionType = 0 Then
              cutSubTop(0) = cutBaseRef(0) : cutSubTop(1) = cutBaseRef(1)
            Else
              cutSubTop(0) = cutBaseRef(0) - cutSubbaseExtension
              cutSubTop(1) = cutBaseRef(1) + cutBaseSlopeSh * cutSubbaseExtension
            End If
            If cutExtensionType = 0 Then
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), ditchInnerSlope, sbBotL(0), sbBotL(1), -cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            Else
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), cutSubbaseSlope, sbBotL(0), sbBotL(1), -cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            End If
            csStart = points.Add(sbTopL(0), sbTopL(1), "")
            csTop = points.Add(cutSubTop(0), cutSubTop(1), "ECL_SubTop")
            csBot = points.Add(cutSubBot(0), cutSubBot(1), "ECL_SubBot")
            csEnd = points.Add(sbBotL(0), sbBotL(1), "")
            pts(0) = csStart : pts(1) = csTop : csLinks(0) = links.Add(pts, "")
            pts(0) = csTop : pts(1) = csBot : csLinks(1) = links.Add(pts, "")
            pts(0) = csBot : pts(1) = csEnd : csLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = csEnd : pts(1) = csStart : csLinks(3) = links.Add(pts, "")
            shapes.Add(csLinks, CodesSpecific.Codes.SubBase.Code)
          End If
        End If

        'Ditch and daylight
        Dim ditchStart(1), ditchInTop(1), ditchInBot(1), ditchOutBot(1), ditchOutTop(1), daylightTop(1), earthSub(1), earthBot(1) As Double
        ' The ditch shape starts at the base block's top when there is one, so its boundary closes
        ' against that block.
        If hasCutBase Then
          ditchStart(0) = cutBaseTop(0) : ditchStart(1) = cutBaseTop(1)
        Else
          If shoulderLeft <> 0 Then
            ditchStart(0) = shEdgeL(0) : ditchStart(1) = shEdgeL(1)
          Else
            ditchStart(0) = ecl(0) : ditchStart(1) = ecl(1)
          End If
        End If
        ' The ditch is always placed from the shoulder edge, or from ETW without a shoulder,
        ' whether or not a base block exists. Defaults: inner top 1.0 out and 0.08 lower; bottom
        ' 0.3 further out and 0.3 down; outer top 0.3 beyond that; daylight top 0.5 further out
        ' and 0.025 higher.
        If shoulderLeft <> 0 Then
          ditchInTop(0) = shEdgeL(0) - cutWidthToDitch
          ditchInTop(1) = shEdgeL(1) + cutSlopeToDitch * cutWidthToDitch
        Else
          ditchInTop(0) = ecl(0) - cutWidthToDitch
          ditchInTop(1) = ecl(1) + cutSlopeToDitch * cutWidthToDitch
        End If
        ' The inner bottom lies the inner width further out and the full depth down from the inner
        ' top.
        ditchInBot(0) = ditchInTop(0) - ditchInnerWidth
        ditchInBot(1) = ditchInTop(1) - cutDitchDepth
        ditchOutBot(0) = ditchInBot(0) - cutDitchBaseWidth
        ditchOutBot(1) = ditchInBot(1)
        ditchOutTop(0) = ditchOutBot(0) - ditchOuterWidth
        ' The outer top is at the inner top's elevation, so the ditch sides have equal height.
        ditchOutTop(1) = ditchInTop(1)
        daylightTop(0) = ditchOutTop(0) - cutWidthFromDitch
        daylightTop(1) = ditchOutTop(1) + cutSlopeFromDitch * cutWidthFromDitch
        If hasCutSub Then
          earthSub(0) = cutSubBot(0) : earthSub(1) = cutSubBot(1)
        Else
          If shoulderLeft <> 0 Then
            earthSub(0) = shSubL(0) : earthSub(1) = shSubL(1)
          Else
            earthSub(0) = sbBotL(0) : earthSub(1) = sbBotL(1)
          End If
        End If
        ' The left side passes -cutEarthDaylightSlope, and the right side passes
        ' +cutEarthDaylightSlope. Either way the cut face rises outward from the subbase bottom
        ' line to the daylight top.
        If Not CalculateIntersection(daylightTop(0), daylightTop(1), -cutEarthDaylightSlope, earthSub(0), earthSub(1), -cutSubSlope, earthBot(0), earthBot(1)) Then
          Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
          Exit Sub
        End If
        Dim hasDitch As Boolean
        ' A ditch is drawn only when the inner and outer tops are more than 0.0001 apart. With
        ' zero depth and zero base width they coincide.
        If Abs(ditchInTop(0) - ditchOutTop(0)) > 0.0001 Then
          hasDitch = True
        Else
          hasDitch = False
        End If
        Dim pDitchStart, pInTop As Point
        Dim pInBot As Point = Nothing
        Dim pOutBot As Point = Nothing
        ' Ten points are added whether or not a ditch is drawn.
        pDitchStart = points.Add(ditchStart(0), ditchStart(1), "")
        pInTop = points.Add(ditchInTop(0), ditchInTop(1), "D_InTop")
        If hasDitch Then
          pInBot = points.Add(ditchInBot(0), ditchInBot(1), "D_InBot")
          pOutBot = points.Add(ditchOutBot(0), ditchOutBot(1), "D_OutBot")
        Else
          ' Without a ditch, both bottom points collapse onto the inner top. The block still
          ' adds ten points.
          pInBot = points.Add(ditchInTop(0), ditchInTop(1), "")
          pOutBot = points.Add(ditchInTop(0), ditchInTop(1), "")
        End If
        Dim pOutTop As Point = points.Add(ditchOutTop(0), ditchOutTop(1), "D_OutTop")
        Dim pDaylight As Point = points.Add(daylightTop(0), daylightTop(1), "DaylightLink")
        Dim pEarthSub As Point = points.Add(earthSub(0), earthSub(1), "")
        Dim pEarthBot As Point = points.Add(earthBot(0), earthBot(1), "ECL_EarthBot")
        Dim pSubTop As Point = points.Add(cutSubTop(0), cutSubTop(1), "")
        Dim pBaseBot As Point = points.Add(cutBaseBot(0), cutBaseBot(1), "")
        Dim ditchLinks(11) As Link
        ' The top chain runs from the start to the inner top, through the ditch and out to the
        ' daylight point, coded Top except the flowline.
        pts(0) = pDitchStart : pts(1) = pInTop : ditchLinks(0) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        If hasDitch Then
          pts(0) = pInTop : pts(1) = pInBot : ditchLinks(1) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        End If
        ' The flowline link exists only when the ditch has a flat base width.
        If cutDitchBaseWidth > 0 Then
          pts(0) = pInBot : pts(1) = pOutBot : ditchLinks(2) = links.Add(pts, CodesSpecific.Codes.FlowlineDitch.Code)
        End If
        If hasDitch Then
          pts(0) = pOutBot : pts(1) = pOutTop : ditchLinks(3) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        End If
        pts(0) = pOutTop : pts(1) = pDaylight : ditchLinks(4) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        ' The cut face down to the earth bottom and the bottom line back to the subbase corner are
        ' both coded Datum.
        pts(0) = pDaylight : pts(1) = pEarthBot : ditchLinks(5) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
        pts(0) = pEarthBot : pts(1) = pEarthSub : ditchLinks(6) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
        ' The shape closes back up the subbase and base finish faces to the ditch start.
        pts(0) = pEarthSub : pts(1) = pSubTop : ditchLinks(7) = links.Add(pts, "")
        pts(0) = pSubTop : pts(1) = pBaseBot : ditchLinks(8) = links.Add(pts, "")
        pts(0) = pBaseBot : pts(1) = pDitchStart : ditchLinks(9) = links.Add(pts, "")
        shapes.Add(ditchLinks, sCodeSousAccotement)
        If hasDitch Then
          ' These two links are added after the shape, so they stay outside its boundary. The
          ' Ditch code spans the top of the ditch opening.
          pts(0) = pDitchStart : pts(1) = pInTop : ditchLinks(10) = links.Add(pts, "")
          pts(0) = pInTop : pts(1) = pOutTop : ditchLinks(11) = links.Add(pts, CodesSpecific.Codes.Ditch.Code)
        End If
      End If
    End If

    'Right side without cut or fill: placeholder points
    If cutFillRight = 0 Then
      ' The same twenty-point padding as the left side, at the right shoulder edge and shBaseR.
      Dim bp1(1), bp3(1), bp4(1) As Double

      bp1(0) = shEdgeR(0) : bp1(1) = shEdgeR(1)
      points.Add(bp1(0), bp1(1), "")
      points.Add(bp1(0), bp1(1), "")
      points.Add(bp1(0), bp1(1), "")
      points.Add(bp1(0), bp1(1), "")
      points.Add(bp1(0), bp1(1), "")
      points.Add(bp1(0), bp1(1), "")

      bp3(0) = shBaseR(0) : bp3(1) = shBaseR(1)
      points.Add(bp3(0), bp3(1), "")
      points.Add(bp3(0), bp3(1), "")
      points.Add(bp3(0), bp3(1), "")
      points.Add(bp3(0), bp3(1), "")

      bp4(0) = bp3(0) : bp4(1) = bp3(1)
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
      points.Add(bp4(0), bp4(1), "")
    End If

    'Right side cut or fill
    If cutFillRight = 1 Then
      Dim isFill As Boolean
      ' Same layout flag rule as on the left, using the right-side flag.
      If corridorState.Mode = CorridorMode.Layout Then
        isFill = cutOrFillRightLayout <> 0
      Else
        If hasTargetSurface = False Then
          isFill = True
        Else
          Dim pyPt As PointInMem = New PointInMem
          pyPt.Station = baseline.Station
          pyPt.Offset = edgePointRight.Offset
          pyPt.Elevation = baseline.Elevation + edgePointRight.Elevation
          isFill = corridorState.IsAboveSurface(surfaceId, alignId, pyPt, fillMinHeight)
        End If
      End If

      If isFill Then
        Dim fillBaseTop(1) As Double
        Dim fillBaseBot(1) As Double
        Dim fbStart, fbBot, fbTop, fbEnd, fbPave1, fbPave2 As Point
        Dim fbLinks() As Link
        Dim fillSubTop(1) As Double
        Dim fillSubBot(1) As Double
        Dim fsStart, fsBot, fsTop, fsEnd As Point
        Dim fsLinks(3) As Link
        Dim fillBaseRef(1) As Double
        ' fillBaseRef starts at the right base bottom edge and moves to the base finish
        ' intersection once that block is computed.
        If shoulderRight > 0 Then
          fillBaseRef(0) = shBaseR(0) : fillBaseRef(1) = shBaseR(1)
        Else
          fillBaseRef(0) = ebase1(0) : fillBaseRef(1) = ebase1(1)
        End If

        'Fill base
        Dim hasFillBase As Boolean = False
        If fillBaseExtension + Abs(Tan(1 / fillBaseSlope)) > 0.0001 Then
          hasFillBase = True
          If shoulderRight > 0 Then
            ' Offsets grow outward on the right, so the extension is added, and the earth slope
            ' still lowers the point.
            fillBaseTop(0) = shEdgeR(0) + fillBaseExtension
            fillBaseTop(1) = shEdgeR(1) + fillEarthSlope * fillBaseExtension
            ' On the right, the finish slope is passed as negative and the cross slope as is,
            ' because the offset increases outward.
            If Not CalculateIntersection(fillBaseTop(0), fillBaseTop(1), -fillBaseSlope, shBaseR(0), shBaseR(1), shoulderSlopeRight, fillBaseBot(0), fillBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            fillBaseRef(0) = fillBaseBot(0) : fillBaseRef(1) = fillBaseBot(1)
            ' This branch adds the base point, the finish bottom and top, then the shoulder edge
            ' and two copies of it: six points, as on the left.
            fbStart = points.Add(shBaseR(0), shBaseR(1), "")
            fbBot = points.Add(fillBaseBot(0), fillBaseBot(1), "EFR_BaseBot")
            fbTop = points.Add(fillBaseTop(0), fillBaseTop(1), "EFR_BaseTop")
            fbEnd = points.Add(shEdgeR(0), shEdgeR(1), "")
            points.Add(shEdgeR(0), shEdgeR(1), "")
            points.Add(shEdgeR(0), shEdgeR(1), "")
            fbLinks = New Link(3) {}
            pts(0) = fbStart : pts(1) = fbBot : fbLinks(0) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = fbBot : pts(1) = fbTop : fbLinks(1) = links.Add(pts, "")
            pts(0) = fbTop : pts(1) = fbEnd : fbLinks(2) = links.Add(pts, "")
            pts(0) = fbEnd : pts(1) = fbStart : fbLinks(3) = links.Add(pts, "")
            shapes.Add(fbLinks, CodesSpecific.Codes.Base.Code)
          Else
            fillBaseTop(0) = es(0) + fillBaseExtension
            fillBaseTop(1) = es(1) + fillEarthSlope * fillBaseExtension
            ' Without a shoulder the right finish line meets the base bottom extended at the right
            ' lane slope.
            If Not CalculateIntersection(fillBaseTop(0), fillBaseTop(1), -fillBaseSlope, ebase1(0), ebase1(1), superElevRight, fillBaseBot(0), fillBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            fillBaseRef(0) = fillBaseBot(0) : fillBaseRef(1) = fillBaseBot(1)
            fbStart = points.Add(ebase1(0), ebase1(1), "")
            fbBot = points.Add(fillBaseBot(0), fillBaseBot(1), "EFR_BaseBot")
            fbTop = points.Add(fillBaseTop(0), fillBaseTop(1), "EFR_BaseTop")
            fbEnd = points.Add(es(0), es(1), "")
            fbPave1 = points.Add(ep2(0), ep2(1), "")
            fbPave2 = points.Add(es2(0), es2(1), "")
            fbLinks = New Link(5) {}
            pts(0) = fbStart : pts(1) = fbBot : fbLinks(0) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = fbBot : pts(1) = fbTop : fbLinks(1) = links.Add(pts, "")
            pts(0) = fbTop : pts(1) = fbEnd : fbLinks(2) = links.Add(pts, "")
            pts(0) = fbEnd : pts(1) = fbPave1 : fbLinks(3) = links.Add(pts, "")
            pts(0) = fbPave1 : pts(1) = fbPave2 : fbLinks(4) = links.Add(pts, "")
            pts(0) = fbPave2 : pts(1) = fbStart : fbLinks(5) = links.Add(pts, "")
            shapes.Add(fbLinks, CodesSpecific.Codes.Base.Code)
          End If
        End If

        Dim fillSubSlope As Double
        ' The fill subbase and earth bottom on the right follow the shoulder's subbase slope when
        ' there is a shoulder, else the lane's.
        If shoulderRight <> 0 Then
          fillSubSlope = shoulderSubSlopeRight
        Else
          fillSubSlope = subSlopeRight
        End If

        'Fill subbase
        Dim hasFillSub As Boolean = False
        If fillBaseExtension + Abs(Tan(1 / fillBaseSlope)) + fillSubbaseExtension + Abs(Tan(1 / fillSubbaseSlope)) > 0.0001 Then
          hasFillSub = True
          If shoulderRight > 0 Then
            ' The subbase top steps out by fillSubbaseExtension from the base finish bottom, along
            ' the shoulder surface slope.
            fillSubTop(0) = fillBaseRef(0) + fillSubbaseExtension
            fillSubTop(1) = fillBaseRef(1) + shoulderSlopeRight * fillSubbaseExtension
            If Not CalculateIntersection(fillSubTop(0), fillSubTop(1), -fillSubbaseSlope, shSubR(0), shSubR(1), fillSubSlope, fillSubBot(0), fillSubBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
              Exit Sub
            End If
            ' The right ring starts at the shoulder subbase edge and runs out along the Datum
            ' bottom, up the face and back.
            fsStart = points.Add(shSubR(0), shSubR(1), "")
            fsBot = points.Add(fillSubBot(0), fillSubBot(1), "EFR_SubBot")
            fsTop = points.Add(fillSubTop(0), fillSubTop(1), "EFR_SubTop")
            fsEnd = points.Add(shBaseR(0), shBaseR(1), "")
            pts(0) = fsStart : pts(1) = fsBot : fsLinks(0) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = fsBot : pts(1) = fsTop : fsLinks(1) = links.Add(pts, "")
            pts(0) = fsTop : pts(1) = fsEnd : fsLinks(2) = links.Add(pts, "")
            pts(0) = fsEnd : pts(1) = fsStart : fsLinks(3) = links.Add(pts, "")
            shapes.Add(fsLinks, CodesSpecific.Codes.SubBase.Code)
          Else
            fillSubTop(0) = fillBaseRef(0) + fillSubbaseExtension
            fillSubTop(1) = fillBaseRef(1) + superElevRight * fillSubbaseExtension
            If Not CalculateIntersection(fillSubTop(0), fillSubTop(1), -fillSubbaseSlope, sbBotR(0), sbBotR(1), fillSubSlope, fillSubBot(0), fillSubBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
              Exit Sub
            End If
            ' Without a shoulder the ring starts at the carriageway subbase corner.
            fsStart = points.Add(sbBotR(0), sbBotR(1), "")
            fsBot = points.Add(fillSubBot(0), fillSubBot(1), "EFR_SubBot")
            fsTop = points.Add(fillSubTop(0), fillSubTop(1), "EFR_SubTop")
            fsEnd = points.Add(sbTopR(0), sbTopR(1), "")
            pts(0) = fsStart : pts(1) = fsBot : fsLinks(0) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = fsBot : pts(1) = fsTop : fsLinks(1) = links.Add(pts, "")
            pts(0) = fsTop : pts(1) = fsEnd : fsLinks(2) = links.Add(pts, "")
            pts(0) = fsEnd : pts(1) = fsStart : fsLinks(3) = links.Add(pts, "")
            shapes.Add(fsLinks, CodesSpecific.Codes.SubBase.Code)
          End If
        End If

        'Earth fill
        Dim earthStart(1), earthTop(1), earthSub(1), earthBot(1) As Double
        If hasFillBase Then
          earthStart(0) = fillBaseTop(0) : earthStart(1) = fillBaseTop(1)
        Else
          If shoulderRight <> 0 Then
            earthStart(0) = shEdgeR(0) : earthStart(1) = shEdgeR(1)
          Else
            earthStart(0) = es(0) : earthStart(1) = es(1)
          End If
        End If
        ' Defaults mirror the left side: the earth top ends at +16.9, about 0.552 below the
        ' attachment point.
        earthTop(0) = earthStart(0) + (fillEarthWidth - fillBaseExtension)
        earthTop(1) = earthStart(1) + fillEarthSlope * (fillEarthWidth - fillBaseExtension)
        If hasFillSub Then
          earthSub(0) = fillSubBot(0) : earthSub(1) = fillSubBot(1)
        Else
          If shoulderRight <> 0 Then
            earthSub(0) = shSubR(0) : earthSub(1) = shSubR(1)
          Else
            earthSub(0) = sbBotR(0) : earthSub(1) = sbBotR(1)
          End If
        End If
        ' The right earth face passes -fillEarthDaylightSlope so that it still falls outward as
        ' offsets grow.
        If Not CalculateIntersection(earthTop(0), earthTop(1), -fillEarthDaylightSlope, earthSub(0), earthSub(1), fillSubSlope, earthBot(0), earthBot(1)) Then
          Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
          Exit Sub
        End If
        Dim pEarthStart As Point = points.Add(earthStart(0), earthStart(1), "")
        Dim pDaylight As Point = points.Add(earthTop(0), earthTop(1), "DaylightLink")
        Dim pEarthSub As Point = points.Add(earthSub(0), earthSub(1), "")
        Dim pEarthBot As Point
        Dim pSubTop As Point = points.Add(fillSubTop(0), fillSubTop(1), "")
        Dim pBaseBot As Point = points.Add(fillBaseBot(0), fillBaseBot(1), "")
        pEarthBot = points.Add(earthBot(0), earthBot(1), "EFR_EarthBot")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        points.Add(fillBaseBot(0), fillBaseBot(1), "")
        Dim earthLinks(5) As Link
        pts(0) = pEarthStart : pts(1) = pDaylight : earthLinks(0) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        pts(0) = pDaylight : pts(1) = pEarthBot : earthLinks(1) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        pts(0) = pEarthBot : pts(1) = pEarthSub : earthLinks(2) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
        pts(0) = pEarthSub : pts(1) = pSubTop : earthLinks(3) = links.Add(pts, "")
        pts(0) = pSubTop : pts(1) = pBaseBot : earthLinks(4) = links.Add(pts, "")
        pts(0) = pBaseBot : pts(1) = pEarthStart : earthLinks(5) = links.Add(pts, "")
        shapes.Add(earthLinks, sCodeSousAccotement)
      Else
        Dim cutBaseTop(1) As Double
        Dim cutBaseBot(1) As Double
        Dim cbStart, cbBot, cbTop, cbEnd, cbPave1, cbPave2 As Point
        Dim cbLinks() As Link
        Dim cutSubTop(1) As Double
        Dim cutSubBot(1) As Double
        Dim csStart, csBot, csTop, csEnd As Point
        Dim csLinks(3) As Link
        Dim cutBaseRef(1) As Double
        If shoulderRight > 0 Then
          cutBaseRef(0) = shBaseR(0) : cutBaseRef(1) = shBaseR(1)
        Else
          cutBaseRef(0) = ebase1(0) : cutBaseRef(1) = ebase1(1)
        End If
        ' The ditch widths and the type 0 tie to the inner ditch slope are computed as on the
        ' left.
        Dim ditchInnerSlope As Double = cutDitchInnerSlope
        Dim ditchInnerWidth As Double = cutDitchDepth / cutDitchInnerSlope
        Dim ditchOuterWidth As Double = cutDitchDepth / cutDitchOuterSlope
        Dim baseExtension, baseSlope As Double
        If cutExtensionType = 0 Then
          baseExtension = cutWidthToDitch
          baseSlope = ditchInnerSlope
        Else
          baseExtension = cutBaseExtension
          baseSlope = cutBaseSlope
        End If

        'Cut base
        Dim hasCutBase As Boolean = False
        If baseExtension + Abs(Tan(1 / baseSlope)) > 0.0001 Then
          hasCutBase = True
          If shoulderRight > 0 Then
            ' With type 0 and a shoulder, this point equals ditchInTop below, as on the left.
            cutBaseTop(0) = shEdgeR(0) + baseExtension
            cutBaseTop(1) = shEdgeR(1) + cutSlopeToDitch * baseExtension
            If Not CalculateIntersection(cutBaseTop(0), cutBaseTop(1), -baseSlope, shBaseR(0), shBaseR(1), shoulderSlopeRight, cutBaseBot(0), cutBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            cutBaseRef(0) = cutBaseBot(0) : cutBaseRef(1) = cutBaseBot(1)
            cbStart = points.Add(shBaseR(0), shBaseR(1), "")
            cbBot = points.Add(cutBaseBot(0), cutBaseBot(1), "ECR_BaseBot")
            cbTop = points.Add(cutBaseTop(0), cutBaseTop(1), "ECR_BaseTop")
            cbEnd = points.Add(shEdgeR(0), shEdgeR(1), "")
            points.Add(shEdgeR(0), shEdgeR(1), "")
            points.Add(shEdgeR(0), shEdgeR(1), "")
            cbLinks = New Link(3) {}
            pts(0) = cbStart : pts(1) = cbBot : cbLinks(0) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = cbBot : pts(1) = cbTop : cbLinks(1) = links.Add(pts, "")
            pts(0) = cbTop : pts(1) = cbEnd : cbLinks(2) = links.Add(pts, "")
            pts(0) = cbEnd : pts(1) = cbStart : cbLinks(3) = links.Add(pts, "")
            shapes.Add(cbLinks, CodesSpecific.Codes.Base.Code)
          Else
            cutBaseTop(0) = es(0) + baseExtension
            cutBaseTop(1) = es(1) + cutSlopeToDitch * baseExtension
            ' Without a shoulder the face meets the carriageway base bottom extended at the right
            ' lane slope.
            If Not CalculateIntersection(cutBaseTop(0), cutBaseTop(1), -baseSlope, ebase1(0), ebase1(1), superElevRight, cutBaseBot(0), cutBaseBot(1)) Then
              Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
              Exit Sub
            End If
            cutBaseRef(0) = cutBaseBot(0) : cutBaseRef(1) = cutBaseBot(1)
            cbStart = points.Add(ebase1(0), ebase1(1), "")
            cbBot = points.Add(cutBaseBot(0), cutBaseBot(1), "ECR_BaseBot")
            cbTop = points.Add(cutBaseTop(0), cutBaseTop(1), "ECR_BaseTop")
            cbEnd = points.Add(es(0), es(1), "")
            cbPave1 = points.Add(ep2(0), ep2(1), "")
            cbPave2 = points.Add(es2(0), es2(1), "")
            cbLinks = New Link(5) {}
            pts(0) = cbStart : pts(1) = cbBot : cbLinks(0) = links.Add(pts, CodesSpecific.Codes.Base.Code)
            pts(0) = cbBot : pts(1) = cbTop : cbLinks(1) = links.Add(pts, "")
            pts(0) = cbTop : pts(1) = cbEnd : cbLinks(2) = links.Add(pts, "")
            pts(0) = cbEnd : pts(1) = cbPave1 : cbLinks(3) = links.Add(pts, "")
            pts(0) = cbPave1 : pts(1) = cbPave2 : cbLinks(4) = links.Add(pts, "")
            pts(0) = cbPave2 : pts(1) = cbStart : cbLinks(5) = links.Add(pts, "")
            shapes.Add(cbLinks, CodesSpecific.Codes.Base.Code)
          End If
        End If

        Dim cutBaseSlopeSh, cutSubSlope As Double
        If shoulderRight <> 0 Then
          cutBaseSlopeSh = shoulderSlopeRight
          cutSubSlope = shoulderSubSlopeRight
        Else
          cutBaseSlopeSh = superElevRight
          cutSubSlope = subSlopeRight
        End If

        'Cut subbase
        Dim hasCutSub As Boolean = False
        ' As on the left, type 0 always draws the subbase block.
        If cutExtensionType = 0 Or cutBaseExtension + Abs(Tan(1 / cutBaseSlope)) + cutSubbaseExtension + Abs(Tan(1 / cutSubbaseSlope)) > 0.0001 Then
          hasCutSub = True
          If shoulderRight > 0 Then
            If cutExtensionType = 0 Then
              cutSubTop(0) = cutBaseRef(0) : cutSubTop(1) = cutBaseRef(1)
            Else
              cutSubTop(0) = cutBaseRef(0) + cutSubbaseExtension
              cutSubTop(1) = cutBaseRef(1) + cutBaseSlopeSh * cutSubbaseExtension
            End If
            If cutExtensionType = 0 Then
              ' Type 0 continues the inner ditch wall, passed as -ditchInnerSlope on the right.
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), -ditchInnerSlope, shSubR(0), shSubR(1), cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            Else
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), -cutSubbaseSlope, shSubR(0), shSubR(1), cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            End If
            csStart = points.Add(shSubR(0), shSubR(1), "")
            csBot = points.Add(cutSubBot(0), cutSubBot(1), "ECR_SubBot")
            csTop = points.Add(cutSubTop(0), cutSubTop(1), "ECR_SubTop")
            csEnd = points.Add(shBaseR(0), shBaseR(1), "")
            pts(0) = csStart : pts(1) = csBot : csLinks(0) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = csBot : pts(1) = csTop : csLinks(1) = links.Add(pts, "")
            pts(0) = csTop : pts(1) = csEnd : csLinks(2) = links.Add(pts, "")
            pts(0) = csEnd : pts(1) = csStart : csLinks(3) = links.Add(pts, "")
            shapes.Add(csLinks, CodesSpecific.Codes.SubBase.Code)
          Else
            If cutExtensionType = 0 Then
              cutSubTop(0) = cutBaseRef(0) : cutSubTop(1) = cutBaseRef(1)
            Else
              cutSubTop(0) = cutBaseRef(0) + cutSubbaseExtension
              cutSubTop(1) = cutBaseRef(1) + cutBaseSlopeSh * cutSubbaseExtension
            End If
            If cutExtensionType = 0 Then
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), -ditchInnerSlope, sbBotR(0), sbBotR(1), cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            Else
              If Not CalculateIntersection(cutSubTop(0), cutSubTop(1), -cutSubbaseSlope, sbBotR(0), sbBotR(1), cutSubSlope, cutSubBot(0), cutSubBot(1)) Then
                Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                Exit Sub
              End If
            End If
            csStart = points.Add(sbBotR(0), sbBotR(1), "")
            csBot = points.Add(cutSubBot(0), cutSubBot(1), "ECR_SubBot")
            csTop = points.Add(cutSubTop(0), cutSubTop(1), "ECR_SubTop")
            csEnd = points.Add(sbTopR(0), sbTopR(1), "")
            pts(0) = csStart : pts(1) = csBot : csLinks(0) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
            pts(0) = csBot : pts(1) = csTop : csLinks(1) = links.Add(pts, "")
            pts(0) = csTop : pts(1) = csEnd : csLinks(2) = links.Add(pts, "")
            pts(0) = csEnd : pts(1) = csStart : csLinks(3) = links.Add(pts, "")
            shapes.Add(csLinks, CodesSpecific.Codes.SubBase.Code)
          End If
        End If

        'Ditch and daylight
        Dim ditchStart(1), ditchInTop(1), ditchInBot(1), ditchOutBot(1), ditchOutTop(1), daylightTop(1), earthSub(1), earthBot(1) As Double
        ' The ditch shape starts at the cut base top when there is one, otherwise at the outermost
        ' top edge.
        If hasCutBase Then
          ditchStart(0) = cutBaseTop(0) : ditchStart(1) = cutBaseTop(1)
        Else
          If shoulderRight <> 0 Then
            ditchStart(0) = shEdgeR(0) : ditchStart(1) = shEdgeR(1)
          Else
            ditchStart(0) = es(0) : ditchStart(1) = es(1)
          End If
        End If
        If shoulderRight <> 0 Then
          ditchInTop(0) = shEdgeR(0) + cutWidthToDitch
          ditchInTop(1) = shEdgeR(1) + cutSlopeToDitch * cutWidthToDitch
        Else
          ditchInTop(0) = es(0) + cutWidthToDitch
          ditchInTop(1) = es(1) + cutSlopeToDitch * cutWidthToDitch
        End If
        ' Each ditch point steps outward by adding widths on the right; elevations are the same as
        ' on the left.
        ditchInBot(0) = ditchInTop(0) + ditchInnerWidth
        ditchInBot(1) = ditchInTop(1) - cutDitchDepth
        ditchOutBot(0) = ditchInBot(0) + cutDitchBaseWidth
        ditchOutBot(1) = ditchInBot(1)
        ditchOutTop(0) = ditchOutBot(0) + ditchOuterWidth
        ditchOutTop(1) = ditchInTop(1)
        daylightTop(0) = ditchOutTop(0) + cutWidthFromDitch
        daylightTop(1) = ditchOutTop(1) + cutSlopeFromDitch * cutWidthFromDitch
        If hasCutSub Then
          earthSub(0) = cutSubBot(0) : earthSub(1) = cutSubBot(1)
        Else
          If shoulderRight <> 0 Then
            earthSub(0) = shSubR(0) : earthSub(1) = shSubR(1)
          Else
            earthSub(0) = sbBotR(0) : earthSub(1) = sbBotR(1)
          End If
        End If
        ' The cut face on the right rises outward with +cutEarthDaylightSlope, matching the left
        ' side's -cutEarthDaylightSlope.
        If Not CalculateIntersection(daylightTop(0), daylightTop(1), cutEarthDaylightSlope, earthSub(0), earthSub(1), cutSubSlope, earthBot(0), earthBot(1)) Then
          Utilities.RecordError(corridorState, CorridorError.ValueInvalid, "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
          Exit Sub
        End If
        Dim hasDitch As Boolean
        ' With defaults the inner and outer tops are 0.6 apart, so the ditch is drawn.
        If Abs(ditchInTop(0) - ditchOutTop(0)) > 0.0001 Then
          hasDitch = True
        Else
          hasDitch = False
        End If
        Dim pDitchStart, pInTop As Point
        Dim pInBot As Point = Nothing
        Dim pOutBot As Point = Nothing
        ' As on the left, ten points are added whatever the ditch state.
        pDitchStart = points.Add(ditchStart(0), ditchStart(1), "")
        pInTop = points.Add(ditchInTop(0), ditchInTop(1), "D_InTop")
        If hasDitch Then
          pInBot = points.Add(ditchInBot(0), ditchInBot(1), "D_InBot")
          pOutBot = points.Add(ditchOutBot(0), ditchOutBot(1), "D_OutBot")
        Else
          ' No-ditch padding on the right: two points at the inner top, so the count stays at
          ' ten.
          points.Add(ditchInTop(0), ditchInTop(1), "")
          points.Add(ditchInTop(0), ditchInTop(1), "")
        End If
        Dim pOutTop As Point = points.Add(ditchOutTop(0), ditchOutTop(1), "D_OutTop")
        Dim pDaylight As Point = points.Add(daylightTop(0), daylightTop(1), "DaylightLink")
        Dim pEarthSub As Point = points.Add(earthSub(0), earthSub(1), "")
        Dim pEarthBot As Point = points.Add(earthBot(0), earthBot(1), "ECR_EarthBot")
        Dim pSubTop As Point = points.Add(cutSubTop(0), cutSubTop(1), "")
        Dim pBaseBot As Point = points.Add(cutBaseBot(0), cutBaseBot(1), "")
        ' The right ditch links follow the left order: top chain, Datum face and bottom, then back
        ' up the finish faces.
        Dim ditchLinks(11) As Link
        pts(0) = pDitchStart : pts(1) = pInTop : ditchLinks(0) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        If hasDitch Then
          pts(0) = pInTop : pts(1) = pInBot : ditchLinks(1) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        End If
        If cutDitchBaseWidth > 0 Then
          pts(0) = pInBot : pts(1) = pOutBot : ditchLinks(2) = links.Add(pts, CodesSpecific.Codes.FlowlineDitch.Code)
        End If
        If hasDitch Then
          pts(0) = pOutBot : pts(1) = pOutTop : ditchLinks(3) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        End If
        pts(0) = pOutTop : pts(1) = pDaylight : ditchLinks(4) = links.Add(pts, CodesSpecific.Codes.Top.Code)
        pts(0) = pDaylight : pts(1) = pEarthBot : ditchLinks(5) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
        pts(0) = pEarthBot : pts(1) = pEarthSub : ditchLinks(6) = links.Add(pts, CodesSpecific.Codes.Datum.Code)
        pts(0) = pEarthSub : pts(1) = pSubTop : ditchLinks(7) = links.Add(pts, "")
        pts(0) = pSubTop : pts(1) = pBaseBot : ditchLinks(8) = links.Add(pts, "")
        pts(0) = pBaseBot : pts(1) = pDitchStart : ditchLinks(9) = links.Add(pts, "")
        shapes.Add(ditchLinks, sCodeSousAccotement)
        ' As on the left, these links are added after the shape.
        If hasDitch Then
          pts(0) = pDitchStart : pts(1) = pInTop : ditchLinks(10) = links.Add(pts, "")
          pts(0) = pInTop : pts(1) = pOutTop : ditchLinks(11) = links.Add(pts, CodesSpecific.Codes.Ditch.Code)
        End If
      End If
    End If

  End Sub

  ''' <summary>
  ''' Intersects two lines, each given by a point and a slope in offset/elevation terms (y = s·x +
  ''' b). Slopes closer than 0.00001 count as parallel. In that case it returns False and never
  ''' assigns xRes or yRes, so callers must not read them. Example: point (0, 0) with slope 1 and
  ''' point (0, -1) with slope 0 meet at (-1, -1).
  ''' </summary>
  Function CalculateIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal s1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal s2 As Double, _
    ByRef xRes As Double, ByRef yRes As Double) As Boolean

    ' The result starts as True, and only the parallel test below changes it.
    CalculateIntersection = True
    ' The tolerance compares slopes only; it does not look at how far apart the lines are.
    If Abs(s1 - s2) < 0.00001 Then
      CalculateIntersection = False
      Exit Function
    End If
    ' Each line is written as y = s·x + b, with b solved from its given point.
    Dim b1 As Double = y1 - s1 * x1
    Dim b2 As Double = y2 - s2 * x2
    ' Example from the default fill base: s1 = 1, s2 = 0.04, b1 ≈ 14.97 and b2 ≈ -0.264 give x ≈
    ' -15.87.
    xRes = (b2 - b1) / (s1 - s2)
    ' The elevation is taken from the first line; the second would give the same value up to
    ' rounding.
    yRes = s1 * xRes + b1
  End Function

End Class
