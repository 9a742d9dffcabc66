Imports Autodesk.Civil.Land
Imports Autodesk.Civil.Land.DatabaseServices
Imports Autodesk.Civil.Roadway.DatabaseServices
Imports Autodesk.Civil.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Point = Autodesk.Civil.Roadway.DatabaseServices.Point
Imports Shape = Autodesk.Civil.Roadway.DatabaseServices.Shape

''' <summary>
''' Subassembly that draws both halves of a divided-highway section about one origin point. Layer
''' codes come from CodesSpecific, and point codes are plain strings.
''' </summary>
Public Class EastWestMtwy
    Inherits SATemplate

    '' defaults
    Const defMedianWidthLeft As Double = 1.8
    ''' <summary>
    ''' Each median width is the distance from the origin point out to the inner edge of the lane on
    ''' its side. DrawImplement uses it three ways: to place the median edge point, to build the
    ''' default half-width, and to reject width targets that fall inside the median.
    ''' </summary>
    Const defMedianWidthRight As Double = 1.8
    ''' <summary>
    ''' With the median default, a lane width of 10.5 gives the half-width of 1.8 + 10.5 = 12.3 that
    ''' the worked examples in DrawImplement start from. A width offset target, when it resolves,
    ''' replaces that sum, so the lane width then has no effect.
    ''' </summary>
    Const defLaneWidthLeft As Double = 10.5
    ''' <summary>
    ''' The right lane keeps its own default and parameter, so the two carriageways can be drawn
    ''' with different widths. Nothing in the drawing code ties the right value to the left one.
    ''' </summary>
    Const defLaneWidthRight As Double = 10.5
    ''' <summary>
    ''' 0 leaves the lane on the fixed slope below. DrawImplement only reacts to the values 1 and 2,
    ''' so any other integer also keeps the fixed slope, exactly as 0 does.
    ''' </summary>
    Const defLaneSuperelevTypeLeft As Integer = 0
    ''' <summary>
    ''' The lane slope is rise per unit of outward run on each side. DrawImplement multiplies it by
    ''' a positive distance from the axis on both sides, so a negative value lowers both lane edges
    ''' and a positive value raises them.
    ''' </summary>
    Const defLaneSuperelevDefaultLeft As Double = -0.025
    Const defLaneSuperelevTypeRight As Integer = 0
    Const defLaneSuperelevDefaultRight As Double = -0.025
    ''' <summary>
    ''' Vertical thickness of the top pavement layer. The bottom of the layer lies this far below
    ''' the lane top at every point across the lanes, because each bottom point is its top point
    ''' moved down by this depth.
    ''' </summary>
    Const defPave1Depth As Double = 0.06
    ''' <summary>
    ''' This value makes the pavement-1 edge vertical in effect: 0.06 / (999999999 - 0.025) is about
    ''' 6e-11.
    ''' </summary>
    Const defPave1Slope As Double = 999999999.0
    ''' <summary>
    ''' Vertical thickness of the second pavement layer. It sits directly beneath pavement 1, so its
    ''' top at the axis is -0.06 with the defaults.
    ''' </summary>
    Const defPave2Depth As Double = 0.09
    ''' <summary>
    ''' Outer-face slope of pavement 2, as drop per unit outward run. With the lane at -0.025 the
    ''' face has a horizontal run of 0.09 / (1.0 - 0.025) ≈ 0.0923 and drops 0.0923 over it, a 1:1
    ''' face.
    ''' </summary>
    Const defPave2Slope As Double = 1.0
    ''' <summary>
    ''' Base thickness below pavement 2. The base has vertical outer faces in the lane part, which
    ''' is why no base slope exists among these lane defaults.
    ''' </summary>
    Const defBaseDepth As Double = 0.3

    ''' <summary>
    ''' Subbase thickness that the crossfall rules start from. Every depth those rules produce is
    ''' this value plus a crossfall term, and the two halves may then be lowered further to meet at
    ''' the axis.
    ''' </summary>
    Const defSubbaseDepth As Double = 0.95
    ''' <summary>
    ''' 0 keeps the subbase bottom parallel to the lane. Only the value 1 switches on the crossfall
    ''' branches in DrawImplement.
    ''' </summary>
    Const defSubbaseCrossfallType As Integer = 0
    ''' <summary>
    ''' Crossfall magnitude used by type 1. The code applies it as -0.04 or +0.04, depending on
    ''' whether the lane falls or rises outward.
    ''' </summary>
    Const defSubbaseCrossfall As Double = 0.04
    ''' <summary>
    ''' Matters only for type 1 with a lane slope of exactly 0.0. A nonzero value puts the high
    ''' point of the subbase bottom at the ridge distance; 0 lets the bottom fall straight from the
    ''' axis.
    ''' </summary>
    Const defSubbaseRidge As Integer = 1
    ''' <summary>
    ''' Distance from the axis to the ridge point on each side. The ridge points SubCrL and SubCrR
    ''' are added at this offset in every case, including those where they only sit on a straight
    ''' bottom.
    ''' </summary>
    Const defSubbaseRidgeDistance As Double = 3.5

    ''' <summary>
    ''' Any value other than 0 draws a left shoulder. The shoulder branch in DrawImplement tests
    ''' only for 0, and the cut and fill code checks the same variable when it decides where its
    ''' extensions start.
    ''' </summary>
    Const defShoulderLeft As Integer = 1
    ''' <summary>
    ''' Total shoulder width beyond the lane edge, including the pavement extension. The default
    ''' puts the left shoulder edge at offset -(12.3 + 3.1) = -15.4.
    ''' </summary>
    Const defShoulderWidthLeft As Double = 3.1
    Const defShoulderRight As Integer = 1
    Const defShoulderWidthRight As Double = 3.1
    ''' <summary>
    ''' 1 selects the fixed shoulder slope below. That slope is then still subject to the breakover
    ''' limit against the lane.
    ''' </summary>
    Const defShoulderSuperelevType As Integer = 1
    ''' <summary>
    ''' Fixed shoulder slope as rise per outward run. -0.04 falls 4% away from the lanes on both
    ''' sides and is used for both the shoulder top and its subbase bottom.
    ''' </summary>
    Const defShoulderSuperelevDefault As Double = -0.04
    ''' <summary>
    ''' Largest allowed difference between lane and shoulder slopes, and it applies only to shoulder
    ''' sources 1 and 3. With the default lane -0.025 and shoulder -0.04 the difference of 0.015
    ''' stays well under it.
    ''' </summary>
    Const defShoulderBreakoverLimit As Double = 0.08
    ''' <summary>
    ''' Shoulder top slope used by source 2 when the lane rises outward more steeply than the
    ''' magnitude of the fixed shoulder slope.
    ''' </summary>
    Const defShoulderDesignReverseSlope As Double = -0.015
    ''' <summary>
    ''' Distance by which pavement 1, pavement 2 and the base continue past the lane edge into the
    ''' shoulder. The extension shapes are drawn only when this is above 0.
    ''' </summary>
    Const defShoulderPaveExtension As Double = 0.3

    ''' <summary>
    ''' 1 draws cut or fill on the left and 0 adds placeholder points only. DrawImplement handles
    ''' just these two values for the side.
    ''' </summary>
    Const defCutFillLeft As Integer = 1
    ''' <summary>
    ''' Read only in Layout mode, where no surface is consulted. 0 draws the left side as cut.
    ''' </summary>
    Const defCutOrFillLeftLayout As Integer = 0
    Const defCutFillRight As Integer = 1
    ''' <summary>
    ''' With 1, the right side previews as fill in Layout mode while the left previews as cut, so
    ''' both forms appear in a layout view.
    ''' </summary>
    Const defCutOrFillRightLayout As Integer = 1
    ''' <summary>
    ''' Passed as the threshold to the surface test at the edge point. The result of that test
    ''' decides fill or cut outside Layout mode.
    ''' </summary>
    Const defFillMinHeight As Double = 0.2
    ''' <summary>
    ''' Horizontal distance from the shoulder edge, or the lane edge without a shoulder, to the fill
    ''' daylight point. It is measured from that edge even when a base extension is drawn.
    ''' </summary>
    Const defFillEarthWidth As Double = 1.5
    ''' <summary>
    ''' Slope of the fill earth top per outward run. The top of the fill base extension also runs
    ''' along this slope.
    ''' </summary>
    Const defFillEarthSlope As Double = -0.08
    ''' <summary>
    ''' Slope of the fill face below the daylight point. 1.0 is a 1:1 face that falls going outward
    ''' on either side.
    ''' </summary>
    Const defFillEarthDaylightSlope As Double = 1.0
    ''' <summary>
    ''' Zero extension width. The fill base is still extended, because the test in DrawImplement
    ''' adds a tangent term derived from the slope.
    ''' </summary>
    Const defFillBaseExtension As Double = 0.0
    ''' <summary>
    ''' Finish slope of the fill base extension face, as drop per outward run. It is passed with
    ''' opposite signs on the two sides so that it falls outward on both.
    ''' </summary>
    Const defFillBaseSlope As Double = 1.0
    ''' <summary>
    ''' Run of the subbase extension beyond the bottom of the base extension, measured along the
    ''' shoulder or lane slope.
    ''' </summary>
    Const defFillSubbaseExtension As Double = 0.2
    ''' <summary>
    ''' Finish slope of the fill subbase extension face. Like the base slope, it falls outward on
    ''' both sides.
    ''' </summary>
    Const defFillSubbaseSlope As Double = 1.0

    ''' <summary>
    ''' Distance from the shoulder or lane edge to the inner top of the ditch. With CutExtensionType
    ''' 0 it is also the width of the cut base extension, so the base top ends at the ditch.
    ''' </summary>
    Const defCutWidthToDitch As Double = 1.0
    ''' <summary>
    ''' 0 gives a V-shaped ditch whose two bottom points coincide. No FlowlineDitch link is drawn in
    ''' that case.
    ''' </summary>
    Const defCutDitchBaseWidth As Double = 0.0
    ''' <summary>
    ''' Inner side slope of the ditch, as depth per run. The run is the ditch depth divided by this
    ''' value, so the value must be nonzero. With type 0 the base and subbase faces use it as well.
    ''' </summary>
    Const defCutDitchInnerSlope As Double = 1.0
    ''' <summary>
    ''' Outer side slope of the ditch. Its run is the depth over this value, 0.3 / 1.0 = 0.3 with
    ''' the defaults.
    ''' </summary>
    Const defCutDitchOuterSlope As Double = 1.0
    ''' <summary>
    ''' Distance from the outer top of the ditch to the cut daylight point.
    ''' </summary>
    Const defCutWidthFromDitch As Double = 0.5
    ''' <summary>
    ''' Ditch depth below its inner top. Both bottom points sit this far down, and the outer top is
    ''' level with the inner top.
    ''' </summary>
    Const defCutDitchDepth As Double = 0.3
    ''' <summary>
    ''' Slope from the edge to the ditch per outward run. With type 0 it is also the slope of the
    ''' base extension top; -0.08 drops 0.08 over the default width of 1.0.
    ''' </summary>
    Const defCutSlopeToDitch As Double = -0.08
    ''' <summary>
    ''' Slope from the outer ditch top to daylight. A positive value rises going outward, 0.025 over
    ''' the default 0.5.
    ''' </summary>
    Const defCutSlopeFromDitch As Double = 0.05
    ''' <summary>
    ''' 0 ties the cut extensions to the ditch. The cut base and subbase extension values below are
    ''' read only for other types.
    ''' </summary>
    Const defCutExtensionType As Integer = 0
    ''' <summary>
    ''' Slope of the cut face above the earth foot. It rises going outward on both sides, because
    ''' each side passes it with the sign that makes it do so.
    ''' </summary>
    Const defCutEarthDaylightSlope As Double = 1.0
    ''' <summary>
    ''' Used only when CutExtensionType is not 0: the width of the cut base extension.
    ''' </summary>
    Const defCutBaseExtension As Double = 0.0
    ''' <summary>
    ''' Used only when CutExtensionType is not 0: the finish slope of the cut base extension face.
    ''' </summary>
    Const defCutBaseSlope As Double = 1.0
    ''' <summary>
    ''' Used only when CutExtensionType is not 0: the extra run of the subbase extension beyond the
    ''' bottom of the base extension.
    ''' </summary>
    Const defCutSubbaseExtension As Double = 0.5
    ''' <summary>
    ''' Used only when CutExtensionType is not 0: the finish slope of the cut subbase face. Type 0
    ''' uses the inner ditch slope instead.
    ''' </summary>
    Const defCutSubbaseSlope As Double = 1.0

    '------------- code strings not general across Civil 3D
    Const sCodeSousAccotement As String = "SousAccotement"

    ''' <summary>
    ''' The class declares constants only and no fields, so nothing is carried between calls. Every
    ''' value the overrides need comes from the corridorState they receive.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Declares the targets. The names must match the lookups in DrawImplement; otherwise each
    ''' lookup fails and the drawing falls back to its default widths, slopes or fill.
    ''' </summary>
    Protected Overrides Sub GetLogicalNamesImplement(ByVal corridorState As CorridorState)
        '---------Parameters
        MyBase.GetLogicalNamesImplement(corridorState)

        '------------------- Add Travel Lane / Shoulder parameters
        Dim paramL As ParamLong
        ' The targets are added to ParamsLong with a logical-name type. DrawImplement reads them
        ' back by the same names from the typed collections ParamsOffsetTarget,
        ' ParamsElevationTarget and ParamsSurface.
        Dim paramsLong As ParamLongCollection = corridorState.ParamsLong
        ' Offset target for the outer edge of the left lane. DrawImplement accepts it only when it
        ' lies at or beyond the left median edge.
        paramL = paramsLong.Add("WidthLeftAlign", ParamLogicalNameType.OffsetTarget)
        paramL.DisplayName = "Bord gauche Chaussée"

        ' Offset target for the outer edge of the right lane. DrawImplement accepts it only when
        ' it lies strictly beyond the right median edge.
        paramL = paramsLong.Add("WidthRightAlign", ParamLogicalNameType.OffsetTarget)
        paramL.DisplayName = "Bord droit Chaussée"

        ' Elevation target read only when LaneSuperelevTypeLeft is 2 and the left width target was
        ' applied. Its elevation at the lane edge sets the left lane slope.
        paramL = paramsLong.Add("SuperelevLeftProf", ParamLogicalNameType.ElevationTarget)
        paramL.DisplayName = "Profil pour dévers gauche"

        ' Right counterpart of the profile target. It has the same preconditions, using the right
        ' source switch and the right width target.
        paramL = paramsLong.Add("SuperelevRightProf", ParamLogicalNameType.ElevationTarget)
        paramL.DisplayName = "Profil pour dévers droit"

        ' Surface used to choose between cut and fill. It is read only outside Layout mode and
        ' only when at least one side has a cut/fill switch above 0.
        paramL = paramsLong.Add("TargetSurface", ParamLogicalNameType.Surface)
        paramL.DisplayName = "Surface"

    End Sub

    ''' <summary>
    ''' Registers the input parameters with their defaults, and the names must match the lookups in
    ''' DrawImplement. The drawing code reads the integer switches this way: lane superelevation
    ''' types 0 fixed, 1 alignment and 2 profile; shoulder superelevation type 0 to 3; ShoulderLeft
    ''' and ShoulderRight 0 for no shoulder; CutFillLeft and CutFillRight 0 for none and 1 for cut
    ''' or fill; SubbaseCrossfallType 1 for crossfall; CutExtensionType 0 to tie the extensions to
    ''' the ditch.
    ''' </summary>
    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)
        '---------Parameters
        MyBase.GetInputParametersImplement(corridorState)

        '------------------- Add Travel Lane / Shoulder parameters
        Dim paramsLong As ParamLongCollection = corridorState.ParamsLong
        ' Each name must match the Value lookup in DrawImplement exactly. A mismatch is not
        ' reported; the Catch there silently substitutes the class constant.
        Dim paramsDouble As ParamDoubleCollection = corridorState.ParamsDouble
        ' Doubles carry widths, depths and slopes. Integer switches go into ParamsLong, and
        ' DrawImplement reads them from paramsL.
        paramsDouble.Add("MedianWidthLeft", defMedianWidthLeft)
        paramsDouble.Add("MedianWidthRight", defMedianWidthRight)
        paramsDouble.Add("LaneWidthLeft", defLaneWidthLeft)
        paramsDouble.Add("LaneWidthRight", defLaneWidthRight)
        ' Source switch for the left lane slope. Its default 0 means the double registered two
        ' lines below is used as it stands.
        paramsLong.Add("LaneSuperelevTypeLeft", defLaneSuperelevTypeLeft)
        paramsDouble.Add("LaneSuperelevDefaultLeft", defLaneSuperelevDefaultLeft)
        paramsLong.Add("LaneSuperelevTypeRight", defLaneSuperelevTypeRight)
        paramsDouble.Add("LaneSuperelevDefaultRight", defLaneSuperelevDefaultRight)
        paramsDouble.Add("Pave1Depth", defPave1Depth)
        ' Registered with the very large default, so the face of pavement 1 is effectively
        ' vertical unless the user lowers it.
        paramsDouble.Add("Pave1Slope", defPave1Slope)
        paramsDouble.Add("Pave2Depth", defPave2Depth)
        paramsDouble.Add("Pave2Slope", defPave2Slope)
        paramsDouble.Add("BaseDepth", defBaseDepth)

        ' Subbase group: depth, crossfall switch and magnitude, ridge switch and ridge distance.
        ' Only crossfall type 1 uses the last four.
        paramsDouble.Add("SubbaseDepth", defSubbaseDepth)
        paramsLong.Add("SubbaseCrossfallType", defSubbaseCrossfallType)
        paramsDouble.Add("SubbaseCrossfall", defSubbaseCrossfall)
        paramsLong.Add("SubbaseRidge", defSubbaseRidge)
        paramsDouble.Add("SubbaseRidgeDistance", defSubbaseRidgeDistance)

        ' Shoulder switch per side (0 for none), each followed by its width. The slope settings
        ' after them are shared by both shoulders.
        paramsLong.Add("ShoulderLeft", defShoulderLeft)
        paramsDouble.Add("ShoulderWidthLeft", defShoulderWidthLeft)
        paramsLong.Add("ShoulderRight", defShoulderRight)
        paramsDouble.Add("ShoulderWidthRight", defShoulderWidthRight)
        ' A single superelevation source and a single fixed slope serve both shoulders.
        ' DrawImplement only picks different lane and alignment values per side.
        paramsLong.Add("ShoulderSuperelevType", defShoulderSuperelevType)
        paramsDouble.Add("ShoulderSuperelevDefault", defShoulderSuperelevDefault)
        paramsDouble.Add("ShoulderBreakoverLimit", defShoulderBreakoverLimit)
        paramsDouble.Add("ShoulderDesignReverseSlope", defShoulderDesignReverseSlope)
        paramsDouble.Add("ShoulderPaveExtension", defShoulderPaveExtension)

        ' Both the fill values and the cut values are registered whatever a side ends up drawing.
        ' DrawImplement reads all of them every time.
        paramsLong.Add("CutFillLeft", defCutFillLeft)
        paramsLong.Add("CutOrFillLeftLayout", defCutOrFillLeftLayout)
        paramsLong.Add("CutFillRight", defCutFillRight)
        paramsLong.Add("CutOrFillRightLayout", defCutOrFillRightLayout)
        paramsDouble.Add("FillMinHeight", defFillMinHeight)
        paramsDouble.Add("FillEarthWidth", defFillEarthWidth)
        paramsDouble.Add("FillEarthSlope", defFillEarthSlope)
        paramsDouble.Add("FillEarthDaylightSlope", defFillEarthDaylightSlope)
        paramsDouble.Add("FillBaseExtension", defFillBaseExtension)
        paramsDouble.Add("FillBaseSlope", defFillBaseSlope)
        paramsDouble.Add("FillSubbaseExtension", defFillSubbaseExtension)
        paramsDouble.Add("FillSubbaseSlope", defFillSubbaseSlope)

        paramsDouble.Add("CutWidthToDitch", defCutWidthToDitch)
        paramsDouble.Add("CutDitchBaseWidth", defCutDitchBaseWidth)
        paramsDouble.Add("CutDitchInnerSlope", defCutDitchInnerSlope)
        paramsDouble.Add("CutDitchOuterSlope", defCutDitchOuterSlope)
        paramsDouble.Add("CutWidthFromDitch", defCutWidthFromDitch)
        paramsDouble.Add("CutDitchDepth", defCutDitchDepth)
        paramsDouble.Add("CutSlopeToDitch", defCutSlopeToDitch)
        paramsDouble.Add("CutSlopeFromDitch", defCutSlopeFromDitch)
        ' The one Long in the cut group. It selects whether the base and subbase extensions follow
        ' the ditch or their own width and slope values.
        paramsLong.Add("CutExtensionType", defCutExtensionType)
        paramsDouble.Add("CutEarthDaylightSlope", defCutEarthDaylightSlope)
        paramsDouble.Add("CutBaseExtension", defCutBaseExtension)
        paramsDouble.Add("CutBaseSlope", defCutBaseSlope)
        paramsDouble.Add("CutSubbaseExtension", defCutSubbaseExtension)
        paramsDouble.Add("CutSubbaseSlope", defCutSubbaseSlope)
    End Sub

    ''' <summary>
    ''' Draws the whole section in one pass: median and lanes with two pavement layers, base and
    ''' subbase, then each shoulder, then the cut or fill on each side. An intersection failure in
    ''' the cut/fill part returns early.
    ''' </summary>
    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)
        ' Locals for every input parameter. Each is filled by the Try/Catch read further down,
        ' where a missing or unreadable value falls back to its class constant without any error.
        Dim medianWidthLeft As Double, medianWidthRight As Double
        Dim laneWidthLeft As Double, laneWidthRight As Double
        Dim laneSuperelevSourceLeft As Integer, laneSuperelevSlopeLeft As Double, laneSuperelevSourceRight As Integer, laneSuperelevSlopeRight As Double
        Dim pave1Depth As Double, pave1Slope As Double, pave2Depth As Double, pave2Slope As Double, baseDepth As Double
        Dim subbaseDepth As Double, subbaseCF As Double, subbaseCFType As Integer, subbaseRidgeLocation As Integer, subbaseRidgeDistance As Double
        Dim widthToShoulderLeft As Integer, shoulderWidthLeft As Double, widthToShoulderRight As Integer, shoulderWidthRight As Double
        Dim shoulderSuperelevSource As Integer, shoulderSuperelevSlope As Double
        Dim shoulderBreakoverLimit As Double, shoulderDesignReverseSlope As Double, shoulderPaveExtension As Double
        Dim cutOrFillLeft As Integer, cutOrFillLeftLayout As Integer, cutOrFillRight As Integer, cutOrFillRightLayout As Integer
        Dim fillMinHeight As Double, fillEarthWidth As Double, fillEarthSlope As Double, fillEarthDaylightSlope As Double, fillBaseMaxExt As Double, fillBaseSlope As Double
        Dim fillSubbaseMaxExt As Double, fillSubbaseSlope As Double
        Dim cutDitchBaseWidth As Double, cutDitchInnerSlope As Double, cutDitchOuterSlope As Double, cutWidthFromDitch As Double
        Dim tcutDitchDepth As Double, cutSlopeToDitch As Double, cutSlopeFromDitch As Double
        Dim cutExtensionType As Integer, cutEarthDaylightSlope As Double, cutBaseMaxExt As Double, cutBaseSlope As Double
        Dim cutSubbaseMaxExt As Double, cutSubbaseSlope As Double
        Dim cutWidthToDitch As Double
        ' Shoulder top and shoulder subbase-bottom slopes per side. They are set only in the
        ' shoulder branches, so they stay 0 on a side without a shoulder.
        Dim shoulderSlopeLeft As Double, shoulderSubSlopeLeft As Double, shoulderSlopeRight As Double, shoulderSubSlopeRight As Double
        ' Extension width per side. It stays 0 unless shoulderPaveExtension is above 0, and the
        ' shoulder-edge formulas subtract it so that the total shoulder width stays shoulderWidth.
        Dim paveExtLeft As Double, paveExtRight As Double
        ' isFillLeft is set in the left cut/fill block. surfaceOK becomes True only when the
        ' TargetSurface lookup succeeds.
        Dim isFillLeft As Boolean, surfaceOK As Boolean
        Dim surfaceId As ObjectId
        Dim TargetAlignment As Alignment
        ' Opens the baseline alignment read-only for the superelevation lookups.
        Dim oTrans As Autodesk.AutoCAD.DatabaseServices.TransactionManager = HostApplicationServices.WorkingDatabase.TransactionManager
        ' Assigned only when a superelevation lookup opens the baseline alignment.
        TargetAlignment = Nothing
        ' Each Add call appends to these collections. The point order therefore depends on which
        ' branches run, and the placeholder points added later keep the counts equal across
        ' branches.
        Dim points As PointCollection = corridorState.Points
        Dim links As LinkCollection = corridorState.Links
        Dim shapes As ShapeCollection = corridorState.Shapes
        Dim paramsD As ParamDoubleCollection = corridorState.ParamsDouble
        Dim paramsL As ParamLongCollection = corridorState.ParamsLong
        ' The names passed to Value on these typed collections must match
        ' GetLogicalNamesImplement.
        Dim paramsTarget As ParamElevationTargetCollection = corridorState.ParamsElevationTarget
        Dim paramsSurface As ParamSurfaceCollection = corridorState.ParamsSurface
        Dim paramOffsetTarget As ParamOffsetTargetCollection = corridorState.ParamsOffsetTarget
        Dim paramsAlign As ParamAlignmentCollection = corridorState.ParamsAlignment

        '------------- GET PARAMETER VALUES
        ' STORED VALUES

        '------------- Median and Travel Lane Parameters
        ' MedianWidthLeft                 Double
        Try : medianWidthLeft = paramsD.Value("MedianWidthLeft") : Catch : medianWidthLeft = defMedianWidthLeft : End Try
        ' A negative width records an error and is replaced by the constant, so drawing continues
        ' with 1.8. Zero is accepted and gives a median of no width.
        If medianWidthLeft < 0.0 Then
            Utilities.RecordError(corridorState, CType(&H80040014, CorridorError), "MedianWidthLeft", "EastWestMtwy")
            medianWidthLeft = defMedianWidthLeft
        End If
        ' MedianWidthRight                Double
        Try : medianWidthRight = paramsD.Value("MedianWidthRight") : Catch : medianWidthRight = defMedianWidthRight : End Try
        ' Same rule for the right median.
        If medianWidthRight < 0.0 Then
            Utilities.RecordError(corridorState, CType(&H80040014, CorridorError), "MedianWidthRight", "EastWestMtwy")
            medianWidthRight = defMedianWidthRight
        End If
        ' LaneWidthLeft                 Double
        Try : laneWidthLeft = paramsD.Value("LaneWidthLeft") : Catch : laneWidthLeft = defLaneWidthLeft : End Try
        ' Lane widths get the same negative check, under a different error code from the medians.
        ' When a width target is applied later, widthLeft no longer uses this value.
        If laneWidthLeft < 0.0 Then
            Utilities.RecordError(corridorState, CType(&H80040013, CorridorError), "LaneWidthLeft", "EastWestMtwy")
            laneWidthLeft = defLaneWidthLeft
        End If
        ' LaneWidthRight                Double
        Try : laneWidthRight = paramsD.Value("LaneWidthRight") : Catch : laneWidthRight = defLaneWidthRight : End Try
        ' Same rule for the right lane.
        If laneWidthRight < 0.0 Then
            Utilities.RecordError(corridorState, CType(&H80040013, CorridorError), "LaneWidthRight", "EastWestMtwy")
            laneWidthRight = defLaneWidthRight
        End If

        ' TravelLaneSuperelevType         Long
        Try : laneSuperelevSourceLeft = paramsL.Value("LaneSuperelevTypeLeft") : Catch : laneSuperelevSourceLeft = defLaneSuperelevTypeLeft : End Try
        ' The source switches are not range-checked. Only the values 1 and 2 change a lane slope;
        ' anything else keeps the default slope.
        Try : laneSuperelevSourceRight = paramsL.Value("LaneSuperelevTypeRight") : Catch : laneSuperelevSourceRight = defLaneSuperelevTypeRight : End Try

        ' LaneSuperelevSlopeLeft                Double
        Try : laneSuperelevSlopeLeft = paramsD.Value("LaneSuperelevDefaultLeft") : Catch : laneSuperelevSlopeLeft = defLaneSuperelevDefaultLeft : End Try
        ' LaneSuperelevSlopeRight                Double
        Try : laneSuperelevSlopeRight = paramsD.Value("LaneSuperelevDefaultRight") : Catch : laneSuperelevSlopeRight = defLaneSuperelevDefaultRight : End Try

        '------------- Pavement Thicknesses
        ' Pave1Depth            Double
        Try : pave1Depth = paramsD.Value("Pave1Depth") : Catch : pave1Depth = defPave1Depth : End Try
        ' Pave1Slope            Double
        Try : pave1Slope = paramsD.Value("Pave1Slope") : Catch : pave1Slope = defPave1Slope : End Try

        '------------- Pavement2 Thickness
        ' Pave2Depth            Double
        Try : pave2Depth = paramsD.Value("Pave2Depth") : Catch : pave2Depth = defPave2Depth : End Try
        ' Pave2Slope            Double
        Try : pave2Slope = paramsD.Value("Pave2Slope") : Catch : pave2Slope = defPave2Slope : End Try

        ' BaseDepth             Double
        Try : baseDepth = paramsD.Value("BaseDepth") : Catch : baseDepth = defBaseDepth : End Try

        ' SubBaseDepth          Double
        Try : subbaseDepth = paramsD.Value("SubbaseDepth") : Catch : subbaseDepth = defSubbaseDepth : End Try
        ' SubBaseCrossfallType  Long
        Try : subbaseCFType = paramsL.Value("SubbaseCrossfallType") : Catch : subbaseCFType = defSubbaseCrossfallType : End Try
        ' SubBaseCrossfall      Double
        Try : subbaseCF = paramsD.Value("SubbaseCrossfall") : Catch : subbaseCF = defSubbaseCrossfall : End Try
        ' SubBaseRidge          Long
        Try : subbaseRidgeLocation = paramsL.Value("SubbaseRidge") : Catch : subbaseRidgeLocation = defSubbaseRidge : End Try
        ' SubBaseRidgeDistance  Double
        Try : subbaseRidgeDistance = paramsD.Value("SubbaseRidgeDistance") : Catch : subbaseRidgeDistance = defSubbaseRidgeDistance : End Try


        '------------- Shoulder Parameters
        ' ShoulderLeft          Long
        Try : widthToShoulderLeft = paramsL.Value("ShoulderLeft") : Catch : widthToShoulderLeft = defShoulderLeft : End Try
        ' ShoulderWidthLeft     Double
        Try : shoulderWidthLeft = paramsD.Value("ShoulderWidthLeft") : Catch : shoulderWidthLeft = defShoulderWidthLeft : End Try
        ' ShoulderRight         Long
        Try : widthToShoulderRight = paramsL.Value("ShoulderRight") : Catch : widthToShoulderRight = defShoulderRight : End Try
        ' ShoulderWidthRight    Double
        Try : shoulderWidthRight = paramsD.Value("ShoulderWidthRight") : Catch : shoulderWidthRight = defShoulderWidthRight : End Try
        ' ShoulderSuperelevSource Long
        Try : shoulderSuperelevSource = paramsL.Value("ShoulderSuperelevType") : Catch : shoulderSuperelevSource = defShoulderSuperelevType : End Try
        ' ShoulderSuperelevSlope Double
        Try : shoulderSuperelevSlope = paramsD.Value("ShoulderSuperelevDefault") : Catch : shoulderSuperelevSlope = defShoulderSuperelevDefault : End Try
        ' ShoulderBreakoverLimit Double
        Try : shoulderBreakoverLimit = paramsD.Value("ShoulderBreakoverLimit") : Catch : shoulderBreakoverLimit = defShoulderBreakoverLimit : End Try
        ' ShoulderDesignReverseSlope Double
        Try : shoulderDesignReverseSlope = paramsD.Value("ShoulderDesignReverseSlope") : Catch : shoulderDesignReverseSlope = defShoulderDesignReverseSlope : End Try
        ' ShoulderPaveExtension Double
        Try : shoulderPaveExtension = paramsD.Value("ShoulderPaveExtension") : Catch : shoulderPaveExtension = defShoulderPaveExtension : End Try


        '------------- Cut and Fill Parameters
        ' CutFillLeft           Long
        Try : cutOrFillLeft = paramsL.Value("CutFillLeft") : Catch : cutOrFillLeft = defCutFillLeft : End Try
        ' CutOrFillLeftLayout           Long
        Try : cutOrFillLeftLayout = paramsL.Value("CutOrFillLeftLayout") : Catch : cutOrFillLeftLayout = defCutOrFillLeftLayout : End Try
        ' CutFillRight          Long
        Try : cutOrFillRight = paramsL.Value("CutFillRight") : Catch : cutOrFillRight = defCutFillRight : End Try
        ' CutOrFillRightLayout           Long
        Try : cutOrFillRightLayout = paramsL.Value("CutOrFillRightLayout") : Catch : cutOrFillRightLayout = defCutOrFillRightLayout : End Try

        ' FillMinHeight         Double
        Try : fillMinHeight = paramsD.Value("FillMinHeight") : Catch : fillMinHeight = defFillMinHeight : End Try

        ' FillEarthWidth        Double
        Try : fillEarthWidth = paramsD.Value("FillEarthWidth") : Catch : fillEarthWidth = defFillEarthWidth : End Try
        ' FillEarthSlope        Double
        Try : fillEarthSlope = paramsD.Value("FillEarthSlope") : Catch : fillEarthSlope = defFillEarthSlope : End Try
        ' FillEarthDaylightSlope Double
        Try : fillEarthDaylightSlope = paramsD.Value("FillEarthDaylightSlope") : Catch : fillEarthDaylightSlope = defFillEarthDaylightSlope : End Try

        ' FillBaseExtension     Double
        Try : fillBaseMaxExt = paramsD.Value("FillBaseExtension") : Catch : fillBaseMaxExt = defFillBaseExtension : End Try
        ' FillBaseSlope         Double
        Try : fillBaseSlope = paramsD.Value("FillBaseSlope") : Catch : fillBaseSlope = defFillBaseSlope : End Try

        ' FillSubbaseExtension         Double
        Try : fillSubbaseMaxExt = paramsD.Value("FillSubbaseExtension") : Catch : fillSubbaseMaxExt = defFillSubbaseExtension : End Try
        ' FillSubbaseSlope         Double
        Try : fillSubbaseSlope = paramsD.Value("FillSubbaseSlope") : Catch : fillSubbaseSlope = defFillSubbaseSlope : End Try

        ' CutWidthToDitch       Double
        Try : cutWidthToDitch = paramsD.Value("CutWidthToDitch") : Catch : cutWidthToDitch = defCutWidthToDitch : End Try
        ' CutDitchBaseWidth     Double
        Try : cutDitchBaseWidth = paramsD.Value("CutDitchBaseWidth") : Catch : cutDitchBaseWidth = defCutDitchBaseWidth : End Try

        ' CutDitchInnerSlope    Double
        Try : cutDitchInnerSlope = paramsD.Value("CutDitchInnerSlope") : Catch : cutDitchInnerSlope = defCutDitchInnerSlope : End Try
        ' CutDitchOuterSlope    Double
        Try : cutDitchOuterSlope = paramsD.Value("CutDitchOuterSlope") : Catch : cutDitchOuterSlope = defCutDitchOuterSlope : End Try
        ' CutWidthFromDitch     Double
        Try : cutWidthFromDitch = paramsD.Value("CutWidthFromDitch") : Catch : cutWidthFromDitch = defCutWidthFromDitch : End Try
        ' CutDitchDepth         Double
        Try : tcutDitchDepth = paramsD.Value("CutDitchDepth") : Catch : tcutDitchDepth = defCutDitchDepth : End Try

        ' CutSlopeToDitch       Double
        Try : cutSlopeToDitch = paramsD.Value("CutSlopeToDitch") : Catch : cutSlopeToDitch = defCutSlopeToDitch : End Try
        ' CutSlopeFromDitch     Double
        Try : cutSlopeFromDitch = paramsD.Value("CutSlopeFromDitch") : Catch : cutSlopeFromDitch = defCutSlopeFromDitch : End Try

        ' CutExtensionType      Long
        Try : cutExtensionType = paramsL.Value("CutExtensionType") : Catch : cutExtensionType = defCutExtensionType : End Try
        ' CutEarthDaylightSlope Double
        Try : cutEarthDaylightSlope = paramsD.Value("CutEarthDaylightSlope") : Catch : cutEarthDaylightSlope = defCutEarthDaylightSlope : End Try
        ' CutBaseExtension      Double
        Try : cutBaseMaxExt = paramsD.Value("CutBaseExtension") : Catch : cutBaseMaxExt = defCutBaseExtension : End Try
        ' CutBaseSlope          Double
        Try : cutBaseSlope = paramsD.Value("CutBaseSlope") : Catch : cutBaseSlope = defCutBaseSlope : End Try

        ' CutSubbaseExtension   Double
        Try : cutSubbaseMaxExt = paramsD.Value("CutSubbaseExtension") : Catch : cutSubbaseMaxExt = defCutSubbaseExtension : End Try
        ' CutSubbaseSlope       Double
        Try : cutSubbaseSlope = paramsD.Value("CutSubbaseSlope") : Catch : cutSubbaseSlope = defCutSubbaseSlope : End Try

        ' AlignmentId is the baseline used for the targets and superelevation, and orgPoint gives
        ' the origin station, offset and elevation.
        Dim orgPoint As New PointInMem
        ' Receives the origin station, offset and elevation from the call below. The alignment
        ' lookups and offset comparisons use its station, and the surface test adds its elevation.
        Dim AlignmentId As ObjectId
        ' This call must come before the width and superelevation code, which reads orgPoint and
        ' AlignmentId from here on.
        Utilities.GetAlignmentAndOrigin(corridorState, AlignmentId, orgPoint)

        '------------------- COMPUTATIONS
        Dim widthLeft As Double = medianWidthLeft + laneWidthLeft
        ' Half-width from the origin to the lane edge on each side. Every later offset of the
        ' lanes, layers and shoulders is built from these two values, 12.3 each with the defaults.
        Dim widthRight As Double = medianWidthRight + laneWidthRight

        ' Scratch values shared by both width targets. The right lookup overwrites whatever the
        ' left lookup left in them.
        Dim targetAlign As WidthOffsetTarget
        Dim targetAlignOffset As Double
        Dim targetAlignAngle As Double
        Dim targetAlignSlope As Double
        ' Record that a width target was applied. Profile superelevation (source 2) on a side
        ' requires the matching flag.
        Dim isWidthAlignLeft As Boolean
        Dim isWidthAlignRight As Boolean
        targetAlign = Nothing
        isWidthAlignLeft = False
        isWidthAlignRight = False
        ' In Layout mode no targets are read, and each width stays median plus lane.
        If corridorState.Mode <> CorridorMode.Layout Then
            Try
                ' A failed lookup jumps past the left-side checks, and widthLeft keeps median plus
                ' lane.
                targetAlign = paramOffsetTarget.Value("WidthLeftAlign")
            Catch
                ' Jumps straight to the right-side lookup, and no error is recorded for a missing
                ' left target.
                GoTo NoLeftAlign
            End Try
            ' Computes where the target alignment lies at the origin station, as an offset in the
            ' baseline frame. A False result records an error and leaves widthLeft at median plus
            ' lane.
            If Not Utilities.CalcAlignmentOffsetToThisAlignment(AlignmentId, orgPoint.Station, targetAlign, targetAlignOffset, targetAlignAngle, targetAlignSlope) Then
                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Width Left Alignment", "EastWestMtwy")
            ElseIf targetAlignOffset > orgPoint.Offset - medianWidthLeft Then
                ' Reached when the target lies inside the left median, that is, its offset exceeds
                ' the origin offset minus the median width. Example: origin 0 and median 1.8
                ' reject -1.5 and accept -1.8.
                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Width Left Alignment wrt MedianWidthLeft", "EastWestMtwy")
            Else
                ' The width becomes the distance from the origin to the target. Example: origin
                ' offset 0 and target -13.0 give widthLeft 13.0 instead of 12.3, so the lane is
                ' 11.2 wide.
                widthLeft = Math.Abs(targetAlignOffset - orgPoint.Offset)
                ' Marks the left width as target-driven, which lets profile superelevation run on
                ' this side.
                isWidthAlignLeft = True
            End If

' Reached after the left lookup succeeds, fails or is skipped, so the right lookup always runs
' outside Layout mode.
NoLeftAlign:
            Try
                targetAlign = paramOffsetTarget.Value("WidthRightAlign")
            Catch
                ' A missing right target skips the right checks, and widthRight keeps median plus
                ' lane.
                GoTo NoRightAlign
            End Try
            ' The same offset computation as on the left, for the right target.
            If Not Utilities.CalcAlignmentOffsetToThisAlignment(AlignmentId, orgPoint.Station, targetAlign, targetAlignOffset, targetAlignAngle, targetAlignSlope) Then
                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Width Right Alignment", "EastWestMtwy")
            ElseIf targetAlignOffset <= orgPoint.Offset + medianWidthRight Then
                ' The right target must lie strictly beyond the right median edge. With origin 0
                ' and median 1.8 an offset of exactly 1.8 is rejected here, whereas the left side
                ' accepts -1.8.
                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Width Right Alignment wrt MedianWidthRight", "EastWestMtwy")
            Else
                ' Example: origin offset 0 and target 14.0 give widthRight 14.0, so the right lane
                ' is 14.0 - 1.8 = 12.2 wide.
                widthRight = Math.Abs(orgPoint.Offset - targetAlignOffset)
                ' isWidthAlignRight gates the profile-based right lane slope further down.
                isWidthAlignRight = True
            End If
' End point for a skipped right lookup.
NoRightAlign:
        End If

        ' These default slopes remain in Layout mode and whenever a superelevation or profile
        ' lookup fails, because every Catch below leaves the value unchanged.
        Dim laneSlopeLeft As Double = laneSuperelevSlopeLeft
        Dim laneSlopeRight As Double = laneSuperelevSlopeRight
        ' Each side is resolved independently, so the two source switches may differ, for example
        ' alignment on the left and a fixed slope on the right.
        If corridorState.Mode <> CorridorMode.Layout Then
            ' Source 1 takes the outside-lane cross slope from the superelevation of the baseline
            ' alignment.
            If laneSuperelevSourceLeft = 1 Then
                ' A failed cast or query is swallowed, and laneSlopeLeft keeps the default slope.
                Try
                    TargetAlignment = CType(oTrans.GetObject(AlignmentId, OpenMode.ForRead, False), Alignment)
                    ' The value returned for the left outside lane replaces the default directly,
                    ' with no check on its range or sign.
                    laneSlopeLeft = TargetAlignment.GetCrossSlopeAtStation(orgPoint.Station, SuperelevationCrossSegmentType.LeftOutLaneCrossSlope, True)
                Catch
                End Try

            ElseIf laneSuperelevSourceLeft = 2 Then
                ' Despite its name, this holds the elevation returned by the profile, not a slope.
                Dim targetSlope As Double
                ' Becomes True only once the profile has produced a slope. Otherwise the fallback
                ' below queries the alignment, as source 1 does.
                Dim targetOK As Boolean = False
                ' Without an applied left width target the profile is never consulted, and source
                ' 2 behaves like source 1.
                If Not isWidthAlignLeft Then GoTo nextLaneLeft
                Try
                    Dim TargetProf As SlopeElevationTarget = paramsTarget.Value("SuperelevLeftProf")
                    ' The profile is sampled at corridorState.CurrentStation, while the alignment
                    ' queries use orgPoint.Station.
                    targetSlope = TargetProf.GetElevation(AlignmentId, corridorState.CurrentStation)
                Catch
                    ' A missing or failing profile target goes to the fallback without recording
                    ' an error.
                    GoTo nextLaneLeft
                End Try
                ' The profile gives an elevation, and the slope is that height difference over the
                ' distance to the lane edge. Example: profile 100.2, origin 100.5 and widthLeft
                ' 12.3 give (100.2 - 100.5) / 12.3 = -0.0244.
                laneSlopeLeft = (targetSlope - orgPoint.Elevation) / widthLeft
                ' Stops the fallback from overwriting the slope just derived from the profile.
                targetOK = True
nextLaneLeft:
                ' Fallback used when no width target was applied or the profile lookup failed: the
                ' same alignment query as source 1.
                If Not targetOK Then
                    Try
                        TargetAlignment = CType(oTrans.GetObject(AlignmentId, OpenMode.ForRead, False), Alignment)
                        laneSlopeLeft = TargetAlignment.GetCrossSlopeAtStation(orgPoint.Station, SuperelevationCrossSegmentType.LeftOutLaneCrossSlope, True)
                    Catch
                    End Try
                End If
            End If

            ' The right side repeats the left logic, using the right outside-lane segment and the
            ' right target names.
            If laneSuperelevSourceRight = 1 Then
                Try
                    TargetAlignment = CType(oTrans.GetObject(AlignmentId, OpenMode.ForRead, False), Alignment)
                    laneSlopeRight = TargetAlignment.GetCrossSlopeAtStation(orgPoint.Station, SuperelevationCrossSegmentType.RightOutLaneCrossSlope, True)
                Catch
                End Try

            ElseIf laneSuperelevSourceRight = 2 Then
                Dim targetSlope As Double
                Dim targetOK As Boolean = False
                ' Requires the right width target, as the left side requires the left one.
                If Not isWidthAlignRight Then GoTo nextLaneRight
                Try
                    Dim TargetProf As SlopeElevationTarget = paramsTarget.Value("SuperelevRightProf")
                    targetSlope = TargetProf.GetElevation(AlignmentId, corridorState.CurrentStation)
                Catch
                    GoTo nextLaneRight
                End Try
                ' Same derivation as on the left, over widthRight. Example: profile 100.8, origin
                ' 100.5 and widthRight 12.0 give +0.025, a lane rising outward.
                laneSlopeRight = (targetSlope - orgPoint.Elevation) / widthRight
                targetOK = True
nextLaneRight:
                If Not targetOK Then
                    Try
                        TargetAlignment = CType(oTrans.GetObject(AlignmentId, OpenMode.ForRead, False), Alignment)
                        ' Fallback to the right outside-lane superelevation of the baseline.
                        laneSlopeRight = TargetAlignment.GetCrossSlopeAtStation(orgPoint.Station, SuperelevationCrossSegmentType.RightOutLaneCrossSlope, True)
                    Catch
                    End Try
                End If
            End If
        End If

        ' Pavement 1
        Dim pave1rise1 As Double = pave1Depth / (pave1Slope + laneSlopeLeft)
        ' Horizontal run of the outer face of pavement 1 on each side. Over that run the face
        ' drops exactly pave1Slope times the run, because the lane slope cancels out; a divisor of
        ' zero, where the face slope equals minus the lane slope, divides by zero.
        Dim pave1rise2 As Double = pave1Depth / (pave1Slope + laneSlopeRight)

        Dim ECL(1) As Double
        Dim EInShL(1) As Double
        Dim EBL(1) As Double
        ' Despite the T in their names, EPave1TL and EPave1TR are the bottom outer corners of
        ' pavement 1, one run outside the lane edge.
        Dim EPave1TL(1) As Double
        Dim EPave1CL(1) As Double
        Dim EPave1TR(1) As Double
        Dim EBR(1) As Double
        Dim EInShR(1) As Double

        ' Index 0 is the offset and index 1 the elevation, both relative to the origin, with left
        ' offsets negative. Median and lane share one slope from the axis. With -0.025 the median
        ' edge is at -0.045 and the lane edge, 12.3 out, at -0.3075.
        ECL(0) = 0.0 : ECL(1) = 0.0
        ' The median edge lies on the same line as the lane, so median and lane form one straight
        ' top on each side.
        EInShL(0) = -medianWidthLeft : EInShL(1) = laneSlopeLeft * medianWidthLeft
        EBL(0) = -widthLeft : EBL(1) = laneSlopeLeft * widthLeft
        ' One run further out along the lane slope, then pave1Depth down. With the defaults this
        ' is about (-12.3, -0.3675).
        EPave1TL(0) = -(widthLeft + pave1rise1) : EPave1TL(1) = laneSlopeLeft * (widthLeft + pave1rise1) - pave1Depth
        ' Axis point of the pavement-1 bottom, shared by both bottom links so that each half
        ' follows its own lane slope.
        EPave1CL(0) = 0.0 : EPave1CL(1) = -pave1Depth
        EPave1TR(0) = widthRight + pave1rise2 : EPave1TR(1) = laneSlopeRight * (widthRight + pave1rise2) - pave1Depth
        EBR(0) = widthRight : EBR(1) = laneSlopeRight * widthRight
        EInShR(0) = medianWidthRight : EInShR(1) = laneSlopeRight * medianWidthRight

        '------------------- Calculate Centerline Point
        Dim CL As Point = points.Add(ECL(0), ECL(1), "Axe")
        ' The median edge points carry their own plain codes, EInShL and EInShR. The axis is coded
        ' Axe, and the lane edges use ETW from CodesSpecific.
        Dim pInShL As Point = points.Add(EInShL(0), EInShL(1), "EInShL")
        Dim pETWL As Point = points.Add(EBL(0), EBL(1), CodesSpecific.Codes.ETW.Code)
        ' Starts at the lane edge and moves to the shoulder edge when a left shoulder is drawn.
        ' The surface test reads it to choose cut or fill.
        Dim edgePointLeft As Point = pETWL
        Dim pPave1L As Point = points.Add(EPave1TL(0), EPave1TL(1), CodesSpecific.Codes.ETWPave1.Code)
        ' An uncoded axis point on the bottom of pavement 1.
        Dim pPave1C As Point = points.Add(EPave1CL(0), EPave1CL(1), "")
        Dim pPave1R As Point = points.Add(EPave1TR(0), EPave1TR(1), CodesSpecific.Codes.ETWPave1.Code)
        Dim pETWR As Point = points.Add(EBR(0), EBR(1), CodesSpecific.Codes.ETW.Code)
        ' Right counterpart of edgePointLeft.
        Dim edgePointRight As Point = pETWR
        Dim pInShR As Point = points.Add(EInShR(0), EInShR(1), "EInShR")

        ' Pavement-1 shape: a closed loop of eight links running from the axis to the left lane
        ' edge, down the left layer edge, along the bottom to the right, up the right edge and
        ' back to the axis. Only the bottom and median links carry codes.
        Dim atpnts(1) As Point
        ' Listed in the order the links meet end to end around the outline, starting and ending at
        ' the axis.
        Dim L(7) As Link
        atpnts(0) = CL : atpnts(1) = pInShL
        ' Median-coded top from the axis to the left median edge.
        L(0) = links.Add(atpnts, CodesSpecific.Codes.Median.Code)
        atpnts(0) = pInShL : atpnts(1) = pETWL
        ' Uncoded top of the left lane. The Top and Pave codes come from the separate links added
        ' after the shape.
        L(1) = links.Add(atpnts, "")
        atpnts(0) = pETWL : atpnts(1) = pPave1L
        ' Outer face of pavement 1, effectively vertical with the default slope.
        L(2) = links.Add(atpnts, "")
        atpnts(0) = pPave1L : atpnts(1) = pPave1C
        L(3) = links.Add(atpnts, CodesSpecific.Codes.Pave1.Code)
        atpnts(0) = pPave1C : atpnts(1) = pPave1R
        L(4) = links.Add(atpnts, CodesSpecific.Codes.Pave1.Code)
        atpnts(0) = pPave1R : atpnts(1) = pETWR
        L(5) = links.Add(atpnts, "")
        atpnts(0) = pETWR : atpnts(1) = pInShR
        L(6) = links.Add(atpnts, "")
        atpnts(0) = pInShR : atpnts(1) = CL
        L(7) = links.Add(atpnts, CodesSpecific.Codes.Median.Code)

        Dim apave1Shape As Shape
        ' The shape carries the Pave1 code, while its links keep their own codes.
        apave1Shape = shapes.Add(L, CodesSpecific.Codes.Pave1.Code)

        '----------------- Add pave 1 top links
        Dim baseLink(1) As Link
        ' The top from the axis to each lane edge is added twice with the same endpoints, once
        ' coded Top and once coded Pave, so the surface carries both codes. baseLink keeps only
        ' the second link.
        atpnts(0) = CL : atpnts(1) = pETWL
        baseLink(0) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
        baseLink(0) = links.Add(atpnts, CodesSpecific.Codes.Pave.Code)
        ' The right top link runs from the lane edge to the axis, the reverse of the left one.
        atpnts(0) = pETWR : atpnts(1) = CL
        baseLink(1) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
        baseLink(1) = links.Add(atpnts, CodesSpecific.Codes.Pave.Code)

        ' Pavement 2
        Dim pave2rise1 As Double = pave2Depth / (pave2Slope + laneSlopeLeft)
        ' Same run formula for pavement 2. With slope 1.0 and lane -0.025 the run is 0.09 / 0.975
        ' ≈ 0.0923.
        Dim pave2rise2 As Double = pave2Depth / (pave2Slope + laneSlopeRight)
        ' The top of pavement 2 starts where the bottom edge of pavement 1 ends. With the defaults
        ' that is 12.3 plus about 6e-11.
        Dim widthPave1Left As Double = widthLeft + pave1rise1
        ' Right counterpart. With the defaults both runs of pavement 1 are about 6e-11, so these
        ' widths are 12.3 to many digits.
        Dim widthPave1Right As Double = widthRight + pave1rise2
        ' The top of pavement 2 at the axis is the bottom of pavement 1, -0.06 with the defaults.
        Dim slopeDepthPave2 As Double = -pave1Depth
        Dim EPave2TC(1) As Double
        Dim EPave2TL(1) As Double
        Dim EPave2BL(1) As Double
        Dim EPave2BC(1) As Double
        Dim EPave2BR(1) As Double
        Dim EPave2TR(1) As Double

        EPave2TC(0) = 0.0 : EPave2TC(1) = slopeDepthPave2
        ' The top outer corner of pavement 2 coincides with the bottom outer corner of pavement 1:
        ' -0.06 - 0.025 × 12.3 = -0.3675.
        EPave2TL(0) = -widthPave1Left : EPave2TL(1) = slopeDepthPave2 + laneSlopeLeft * widthPave1Left
        ' One pavement-2 run further out, then pave2Depth down along the lane slope: about
        ' (-12.392, -0.06 - 0.09 - 0.025 × 12.392) ≈ (-12.392, -0.4598).
        EPave2BL(0) = -(widthPave1Left + pave2rise1) : EPave2BL(1) = slopeDepthPave2 - pave2Depth + laneSlopeLeft * (widthPave1Left + pave2rise1)
        ' Axis bottom of pavement 2, -0.15 with the defaults. The base top starts from the same
        ' position.
        EPave2BC(0) = 0.0 : EPave2BC(1) = slopeDepthPave2 - pave2Depth
        EPave2BR(0) = widthPave1Right + pave2rise2 : EPave2BR(1) = slopeDepthPave2 - pave2Depth + laneSlopeRight * (widthPave1Right + pave2rise2)
        EPave2TR(0) = widthPave1Right : EPave2TR(1) = slopeDepthPave2 + laneSlopeRight * widthPave1Right

        ' The inner points of pavement 2 are uncoded; only its two bottom outer corners get
        ' ETWPave2.
        Dim pPave2TC As Point = points.Add(EPave2TC(0), EPave2TC(1), "")
        Dim pPave2TL As Point = points.Add(EPave2TL(0), EPave2TL(1), "")
        Dim pPave2BL As Point = points.Add(EPave2BL(0), EPave2BL(1), CodesSpecific.Codes.ETWPave2.Code)
        Dim pPave2BC As Point = points.Add(EPave2BC(0), EPave2BC(1), "")
        Dim pPave2BR As Point = points.Add(EPave2BR(0), EPave2BR(1), CodesSpecific.Codes.ETWPave2.Code)
        Dim pPave2TR As Point = points.Add(EPave2TR(0), EPave2TR(1), "")

        ' Six-link loop: left top, left face, bottom to the axis, bottom to the right, right face,
        ' right top.
        Dim pave2Links(5) As Link
        atpnts(0) = pPave2TC : atpnts(1) = pPave2TL
        pave2Links(0) = links.Add(atpnts, "")
        atpnts(0) = pPave2TL : atpnts(1) = pPave2BL
        pave2Links(1) = links.Add(atpnts, "")
        atpnts(0) = pPave2BL : atpnts(1) = pPave2BC
        ' Only the bottom links are coded Pave2. The top of pavement 2 lies where the bottom of
        ' pavement 1 lies, but it is a separate uncoded link.
        pave2Links(2) = links.Add(atpnts, CodesSpecific.Codes.Pave2.Code)
        atpnts(0) = pPave2BC : atpnts(1) = pPave2BR
        pave2Links(3) = links.Add(atpnts, CodesSpecific.Codes.Pave2.Code)
        atpnts(0) = pPave2BR : atpnts(1) = pPave2TR
        pave2Links(4) = links.Add(atpnts, "")
        atpnts(0) = pPave2TR : atpnts(1) = pPave2TC
        pave2Links(5) = links.Add(atpnts, "")

        Dim apave2Shape As Shape
        apave2Shape = shapes.Add(pave2Links, CodesSpecific.Codes.Pave2.Code)

        ' Base Surface
        Dim rise1 As Double = widthPave1Left + pave2rise1
        ' Half-width of the base, from the axis to the bottom outer corner of pavement 2: about
        ' 12.392 with the defaults. The subbase and the shoulder code reuse it.
        Dim rise2 As Double = widthPave1Right + pave2rise2
        ' The base top at the axis is -0.06 - 0.09 = -0.15 with the defaults, and the base bottom
        ' lies baseDepth, 0.3, lower.
        Dim slopeDepth As Double = slopeDepthPave2 - pave2Depth
        Dim EBaseTC(1) As Double
        Dim EBaseTL(1) As Double
        Dim EBaseBL(1) As Double
        Dim EBaseBC(1) As Double
        Dim EBaseBR(1) As Double
        Dim EBaseTR(1) As Double

        EBaseTC(0) = 0.0 : EBaseTC(1) = slopeDepth
        ' The base top corner coincides with the bottom outer corner of pavement 2.
        EBaseTL(0) = -rise1 : EBaseTL(1) = slopeDepth + laneSlopeLeft * rise1
        ' Same offset as the top corner, so the outer face of the base is vertical. With the
        ' defaults the corner is at -0.15 - 0.3 - 0.025 × 12.392 ≈ -0.7598.
        EBaseBL(0) = -rise1 : EBaseBL(1) = slopeDepth - baseDepth + laneSlopeLeft * rise1
        ' Base bottom at the axis, -0.45 with the defaults. It is also the subbase top at the
        ' axis.
        EBaseBC(0) = 0.0 : EBaseBC(1) = slopeDepth - baseDepth
        EBaseBR(0) = rise2 : EBaseBR(1) = slopeDepth - baseDepth + laneSlopeRight * rise2
        EBaseTR(0) = rise2 : EBaseTR(1) = slopeDepth + laneSlopeRight * rise2

        Dim pBaseTC As Point = points.Add(EBaseTC(0), EBaseTC(1), "")
        Dim pBaseTL As Point = points.Add(EBaseTL(0), EBaseTL(1), "")
        ' ETWBase marks the bottom outer corners. The shoulder, extension and cut/fill code start
        ' from these corners.
        Dim pBaseBL As Point = points.Add(EBaseBL(0), EBaseBL(1), CodesSpecific.Codes.ETWBase.Code)
        Dim pBaseBC As Point = points.Add(EBaseBC(0), EBaseBC(1), "")
        Dim pBaseBR As Point = points.Add(EBaseBR(0), EBaseBR(1), CodesSpecific.Codes.ETWBase.Code)
        Dim pBaseTR As Point = points.Add(EBaseTR(0), EBaseTR(1), "")

        Dim abaseShape(5) As Link
        ' Base shape loop; only the bottom links carry the Base code.
        atpnts(0) = pBaseTC : atpnts(1) = pBaseTL
        abaseShape(0) = links.Add(atpnts, "")
        atpnts(0) = pBaseTL : atpnts(1) = pBaseBL
        abaseShape(1) = links.Add(atpnts, "")
        atpnts(0) = pBaseBL : atpnts(1) = pBaseBC
        abaseShape(2) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
        atpnts(0) = pBaseBC : atpnts(1) = pBaseBR
        abaseShape(3) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
        atpnts(0) = pBaseBR : atpnts(1) = pBaseTR
        abaseShape(4) = links.Add(atpnts, "")
        atpnts(0) = pBaseTR : atpnts(1) = pBaseTC
        abaseShape(5) = links.Add(atpnts, "")

        Dim baseShape As Shape
        baseShape = shapes.Add(abaseShape, CodesSpecific.Codes.Base.Code)

        ' Subbase Surface
        Dim rise1SB As Double = rise1
        Dim rise2SB As Double = rise2
        ' The subbase top at the axis is -0.45 with the defaults. The subbase keeps the
        ' half-widths of the base.
        Dim slopeDepthSB As Double = slopeDepth - baseDepth

        ' Per side, the slope of the subbase bottom and its depth below the subbase top at three
        ' places: the axis, the ridge point and the edge.
        Dim subbaseSlopeLeft As Double, subbaseSlopeRight As Double
        Dim depthCenterLeft As Double, depthCenterRight As Double
        Dim depthRidgeLeft As Double, depthRidgeRight As Double
        Dim depthEdgeLeft As Double, depthEdgeRight As Double
        ' Difference used to bring the two axis depths to the same value.
        Dim tdepth As Double

        ' SubbaseCrossfallType 1 gives the subbase bottom its own crossfall, subbaseCF, instead of
        ' following the lane. The extra thickness is held as three depths: at the axis, at the
        ' ridge point and at the layer edge. Any other type keeps a uniform subbaseDepth parallel
        ' to the lane.
        If subbaseCFType = 1 Then
            ' The lane already falls outward more steeply than the crossfall, so the bottom
            ' follows the lane at a uniform depth.
            If laneSlopeLeft < -subbaseCF Then
                ' Example: lane -0.06 with crossfall 0.04. The lane already falls faster than the
                ' crossfall, so the bottom runs parallel to it at 0.95.
                subbaseSlopeLeft = laneSlopeLeft
                depthCenterLeft = subbaseDepth
                depthRidgeLeft = subbaseDepth
                depthEdgeLeft = subbaseDepth
            ElseIf laneSlopeLeft < 0.0 Then
                ' Lane falling outward, but less steeply than the crossfall. Example: lane -0.025
                ' gives a bottom at -0.04, with depths 0.95 at the axis, 0.95 + 0.015 × 3.5 =
                ' 1.0025 at the ridge and about 1.136 at the edge.
                subbaseSlopeLeft = -subbaseCF
                ' Here the ridge point lies on the straight bottom and is not a break in it.
                depthCenterLeft = subbaseDepth
                depthRidgeLeft = subbaseDepth + Math.Abs(laneSlopeLeft - subbaseSlopeLeft) * subbaseRidgeDistance
                depthEdgeLeft = subbaseDepth + Math.Abs(laneSlopeLeft - subbaseSlopeLeft) * rise1SB
            ElseIf laneSlopeLeft = 0.0 Then
                ' This branch is reached only by a lane slope of exactly 0.0. With subbaseRidge 0
                ' the bottom falls from the axis. Otherwise the high point of the bottom sits at
                ' the ridge distance and the bottom falls from there toward both the axis and the
                ' edge. Example: subbaseCF 0.04, ridge 3.5 and edge 12.392 give an axis depth of
                ' 0.95 + 0.14 = 1.09, a ridge depth of 0.95 and an edge depth of 0.95 + 0.356 =
                ' 1.306.
                If subbaseRidgeLocation = 0 Then
                    ' Level lane with no ridge: the bottom falls at -0.04 from the axis. The lane
                    ' term in the depth formulas is 0, so the ridge depth is 0.95 + 0.04 × 3.5 =
                    ' 1.09.
                    subbaseSlopeLeft = -subbaseCF
                    depthCenterLeft = subbaseDepth
                    depthRidgeLeft = subbaseDepth + Math.Abs(laneSlopeLeft - subbaseSlopeLeft) * subbaseRidgeDistance
                    depthEdgeLeft = subbaseDepth + Math.Abs(laneSlopeLeft - subbaseSlopeLeft) * rise1SB
                Else
                    subbaseSlopeLeft = -subbaseCF
                    depthCenterLeft = subbaseDepth + Math.Abs(subbaseSlopeLeft) * subbaseRidgeDistance
                    depthRidgeLeft = subbaseDepth
                    depthEdgeLeft = subbaseDepth + Math.Abs(subbaseSlopeLeft) * (rise1SB - subbaseRidgeDistance)
                End If
            ElseIf laneSlopeLeft < subbaseCF Then
                ' Lane rising outward, but less steeply than the crossfall. Example: lane +0.02
                ' makes the bottom rise at +0.04, deepest at the axis with 0.95 + 0.02 × 12.392 ≈
                ' 1.198, and exactly 0.95 at the edge.
                subbaseSlopeLeft = subbaseCF
                depthCenterLeft = subbaseDepth + Math.Abs(laneSlopeLeft - subbaseSlopeLeft) * rise1SB
                ' Ridge depth at the ridge distance: 0.95 + 0.02 × (12.392 - 3.5) ≈ 1.128. This
                ' keeps the ridge point on the straight bottom.
                depthRidgeLeft = subbaseDepth + Math.Abs(laneSlopeLeft - subbaseSlopeLeft) * (rise1SB - subbaseRidgeDistance)
                depthEdgeLeft = subbaseDepth
            Else
                ' Lane rising at or above the crossfall: the bottom runs parallel to the lane at
                ' uniform depth.
                subbaseSlopeLeft = laneSlopeLeft
                depthCenterLeft = subbaseDepth
                depthRidgeLeft = subbaseDepth
                depthEdgeLeft = subbaseDepth
            End If
        Else
            ' Any type other than 1: uniform depth, with the bottom parallel to the lane.
            subbaseSlopeLeft = laneSlopeLeft
            depthCenterLeft = subbaseDepth
            depthRidgeLeft = subbaseDepth
            depthEdgeLeft = subbaseDepth
        End If

        If subbaseCFType = 1 Then
            ' The right half repeats the left rules with laneSlopeRight and rise2SB.
            If laneSlopeRight < -subbaseCF Then
                subbaseSlopeRight = laneSlopeRight
                depthCenterRight = subbaseDepth
                depthRidgeRight = subbaseDepth
                depthEdgeRight = subbaseDepth
            ElseIf laneSlopeRight < 0.0 Then
                subbaseSlopeRight = -subbaseCF
                depthCenterRight = subbaseDepth
                depthRidgeRight = subbaseDepth + Math.Abs(laneSlopeRight - subbaseSlopeRight) * subbaseRidgeDistance
                depthEdgeRight = subbaseDepth + Math.Abs(laneSlopeRight - subbaseSlopeRight) * rise2SB
            ElseIf laneSlopeRight <= 0.0 Then
                ' Only a level right lane reaches this branch, because the previous test caught
                ' every negative slope. The ridge rules match the left side.
                If subbaseRidgeLocation = 0 Then
                    subbaseSlopeRight = -subbaseCF
                    depthCenterRight = subbaseDepth
                    depthRidgeRight = subbaseDepth + Math.Abs(laneSlopeRight - subbaseSlopeRight) * subbaseRidgeDistance
                    depthEdgeRight = subbaseDepth + Math.Abs(laneSlopeRight - subbaseSlopeRight) * rise2SB
                Else
                    subbaseSlopeRight = -subbaseCF
                    depthCenterRight = subbaseDepth + Math.Abs(subbaseSlopeRight) * subbaseRidgeDistance
                    depthRidgeRight = subbaseDepth
                    depthEdgeRight = subbaseDepth + Math.Abs(subbaseSlopeRight) * (rise2SB - subbaseRidgeDistance)
                End If
            ElseIf laneSlopeRight < subbaseCF Then
                subbaseSlopeRight = subbaseCF
                depthCenterRight = subbaseDepth + Math.Abs(laneSlopeRight - subbaseSlopeRight) * rise2SB
                depthRidgeRight = subbaseDepth + Math.Abs(laneSlopeRight - subbaseSlopeRight) * (rise2SB - subbaseRidgeDistance)
                depthEdgeRight = subbaseDepth
            Else
                subbaseSlopeRight = laneSlopeRight
                depthCenterRight = subbaseDepth
                depthRidgeRight = subbaseDepth
                depthEdgeRight = subbaseDepth
            End If
        Else
            subbaseSlopeRight = laneSlopeRight
            depthCenterRight = subbaseDepth
            depthRidgeRight = subbaseDepth
            depthEdgeRight = subbaseDepth
        End If

        ' Both halves share one axis point, pSubBC, and that point is placed from depthCenterLeft
        ' alone. The half with the smaller axis depth is lowered by the difference at all three of
        ' its depths, so the two bottoms meet there. Example: left 0.95 and right 1.09 drop the
        ' whole left bottom by a further 0.14.
        If depthCenterLeft < depthCenterRight Then
            tdepth = depthCenterRight - depthCenterLeft
            depthCenterLeft = depthCenterLeft + tdepth
            depthRidgeLeft = depthRidgeLeft + tdepth
            ' The edge and ridge depths grow by the same amount, so the left bottom keeps its
            ' slope and only moves down as a whole.
            depthEdgeLeft = depthEdgeLeft + tdepth
        ElseIf depthCenterRight < depthCenterLeft Then
            tdepth = depthCenterLeft - depthCenterRight
            depthCenterRight = depthCenterRight + tdepth
            depthRidgeRight = depthRidgeRight + tdepth
            ' The right bottom is moved down as a whole in the same way.
            depthEdgeRight = depthEdgeRight + tdepth
        End If

        Dim ESubTC(1) As Double
        Dim ESubTL(1) As Double
        Dim ESubBL(1) As Double
        Dim ESubRidgeL(1) As Double
        Dim ESubBC(1) As Double
        Dim ESubRidgeR(1) As Double
        Dim ESubBR(1) As Double
        Dim ESubTR(1) As Double

        ' The subbase top follows each lane slope out from the axis. Each bottom point is its top
        ' point minus the depth computed above. The top-to-bottom edges at ±rise1SB are vertical.
        ESubTC(0) = 0.0 : ESubTC(1) = slopeDepthSB
        ' The subbase top corner equals the base bottom corner, about (-12.392, -0.7598) with the
        ' defaults.
        ESubTL(0) = -rise1SB : ESubTL(1) = slopeDepthSB + laneSlopeLeft * rise1SB
        ' With the uniform default depth this corner is 0.95 lower, at about -1.7098.
        ESubBL(0) = -rise1SB : ESubBL(1) = slopeDepthSB + laneSlopeLeft * rise1SB - depthEdgeLeft
        ' The datum runs edge, ridge, axis, ridge, edge. With subbaseRidgeDistance outside
        ' 0..rise1SB the ridge point lies beyond the layer edge and the outline crosses itself.
        ESubRidgeL(0) = -subbaseRidgeDistance : ESubRidgeL(1) = slopeDepthSB + laneSlopeLeft * subbaseRidgeDistance - depthRidgeLeft
        ' By this point both axis depths are equal, so the left depth gives the same point the
        ' right depth would.
        ESubBC(0) = 0.0 : ESubBC(1) = slopeDepthSB - depthCenterLeft
        ' The right ridge point mirrors the left one at +subbaseRidgeDistance. It is added for
        ' every subbase type, and it is an extra vertex whenever the bottom is straight.
        ESubRidgeR(0) = subbaseRidgeDistance : ESubRidgeR(1) = slopeDepthSB + laneSlopeRight * subbaseRidgeDistance - depthRidgeRight
        ESubBR(0) = rise2SB : ESubBR(1) = slopeDepthSB + laneSlopeRight * rise2SB - depthEdgeRight
        ESubTR(0) = rise2SB : ESubTR(1) = slopeDepthSB + laneSlopeRight * rise2SB

        Dim pSubTC As Point = points.Add(ESubTC(0), ESubTC(1), "")
        Dim pSubTL As Point = points.Add(ESubTL(0), ESubTL(1), "")
        ' ETWSubBase marks both bottom outer corners. The shoulder subbase and the cut/fill
        ' subbase extensions start from them.
        Dim pSubBL As Point = points.Add(ESubBL(0), ESubBL(1), CodesSpecific.Codes.ETWSubBase.Code)
        Dim pSubRidgeL As Point = points.Add(ESubRidgeL(0), ESubRidgeL(1), "SubCrL")
        Dim pSubBC As Point = points.Add(ESubBC(0), ESubBC(1), "")
        Dim pSubRidgeR As Point = points.Add(ESubRidgeR(0), ESubRidgeR(1), "SubCrR")
        Dim pSubBR As Point = points.Add(ESubBR(0), ESubBR(1), CodesSpecific.Codes.ETWSubBase.Code)
        Dim pSubTR As Point = points.Add(ESubTR(0), ESubTR(1), "")

        ' Subbase loop of eight links; the four bottom links through both ridge points carry
        ' Datum.
        Dim asubBaseShape(7) As Link
        ' The outline runs: left top, left face, bottom through the left ridge, the axis and the
        ' right ridge, right face, right top.
        atpnts(0) = pSubTC : atpnts(1) = pSubTL
        asubBaseShape(0) = links.Add(atpnts, "")
        atpnts(0) = pSubTL : atpnts(1) = pSubBL
        asubBaseShape(1) = links.Add(atpnts, "")
        atpnts(0) = pSubBL : atpnts(1) = pSubRidgeL
        asubBaseShape(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
        atpnts(0) = pSubRidgeL : atpnts(1) = pSubBC
        asubBaseShape(3) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
        atpnts(0) = pSubBC : atpnts(1) = pSubRidgeR
        asubBaseShape(4) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
        atpnts(0) = pSubRidgeR : atpnts(1) = pSubBR
        asubBaseShape(5) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
        atpnts(0) = pSubBR : atpnts(1) = pSubTR
        asubBaseShape(6) = links.Add(atpnts, "")
        atpnts(0) = pSubTR : atpnts(1) = pSubTC
        asubBaseShape(7) = links.Add(atpnts, "")

        Dim subBaseShape As Shape
        ' The shape carries the SubBase code, and its bottom links carry Datum.
        subBaseShape = shapes.Add(asubBaseShape, CodesSpecific.Codes.SubBase.Code)

        ' Left shoulder
        Dim EShL(1) As Double
        Dim EShLBase(1) As Double
        Dim EShLSub(1) As Double
        ' For each layer, TI and BI are the inner top and bottom corners of its extension at the
        ' lane-side corners, and TO and BO are the outer ones. Without an extension TO and BO
        ' equal TI and BI.
        Dim EShLPave1TI(1) As Double
        Dim EShLPave1BI(1) As Double
        Dim EShLPave1TO(1) As Double
        Dim EShLPave1BO(1) As Double
        Dim EShLPave2TI(1) As Double
        Dim EShLPave2BI(1) As Double
        Dim EShLPave2TO(1) As Double
        Dim EShLPave2BO(1) As Double
        Dim EShLBaseTI(1) As Double
        Dim EShLBaseBI(1) As Double
        Dim EShLBaseTO(1) As Double
        Dim EShLBaseBO(1) As Double

        ' With no left shoulder, this adds the same 22 points that the shoulder branch adds, all
        ' at existing corners. They come in the same order, with the same codes in the matching
        ' slots, so every point added after this block keeps its position in the collection
        ' whichever branch runs.
        If widthToShoulderLeft = 0 Then
            ' The lane edge stands in for all four corners of the pavement-1 extension.
            EShLPave1TI(0) = EBL(0) : EShLPave1TI(1) = EBL(1)
            points.Add(EShLPave1TI(0), EShLPave1TI(1), "")
            points.Add(EShLPave1TI(0), EShLPave1TI(1), "")
            points.Add(EShLPave1TI(0), EShLPave1TI(1), "EShL_Pave")
            points.Add(EShLPave1TI(0), EShLPave1TI(1), "EShL_Pave1")
            ' The top outer corner of pavement 2 stands in for the corners of the pavement-2
            ' extension.
            EShLPave2TI(0) = EPave2TL(0) : EShLPave2TI(1) = EPave2TL(1)
            points.Add(EShLPave2TI(0), EShLPave2TI(1), "")
            points.Add(EShLPave2TI(0), EShLPave2TI(1), "")
            points.Add(EShLPave2TI(0), EShLPave2TI(1), "")
            points.Add(EShLPave2TI(0), EShLPave2TI(1), "EShL_Pave2")
            ' The top corner of the base stands in for the corners of the base extension.
            EShLBaseTI(0) = EBaseTL(0) : EShLBaseTI(1) = EBaseTL(1)
            points.Add(EShLBaseTI(0), EShLBaseTI(1), "")
            points.Add(EShLBaseTI(0), EShLBaseTI(1), "")
            points.Add(EShLBaseTI(0), EShLBaseTI(1), "")
            points.Add(EShLBaseTI(0), EShLBaseTI(1), "")
            ' EShL is set to the lane edge. The placeholder block for a side without cut or fill
            ' reads it.
            EShL(0) = EShLPave1TI(0) : EShL(1) = EShLPave1TI(1)
            points.Add(EShL(0), EShL(1), "EShL")
            points.Add(EShL(0), EShL(1), "EShL_Base")
            points.Add(EShL(0), EShL(1), "")
            points.Add(EShL(0), EShL(1), "")
            points.Add(EShL(0), EShL(1), "")
            points.Add(EShL(0), EShL(1), "")
            ' The subbase bottom corner stands in for the four shoulder-subbase points.
            EShLSub(0) = ESubBL(0) : EShLSub(1) = ESubBL(1)
            points.Add(EShLSub(0), EShLSub(1), "")
            points.Add(EShLSub(0), EShLSub(1), "EShL_Sub")
            points.Add(EShLSub(0), EShLSub(1), "")
            points.Add(EShLSub(0), EShLSub(1), "")
        Else
            ' Shoulder slope source: 0 follows the lane and the subbase, 1 uses the fixed
            ' shoulderSuperelevSlope, 2 applies the rule below, and 3 reads the outside-shoulder
            ' superelevation of the alignment. shoulderSlope sets the surface and shoulderSubSlope
            ' the subbase bottom. Any other value leaves both at 0.
            Select Case shoulderSuperelevSource
                ' Source 0 continues the lane top and the lane subbase bottom, and the breakover
                ' check below does not apply to it.
                Case 0
                    shoulderSlopeLeft = laneSlopeLeft
                    shoulderSubSlopeLeft = subbaseSlopeLeft
                ' Source 1 uses one fixed slope for the top and the bottom. The breakover rule can
                ' still change the top.
                Case 1
                    shoulderSlopeLeft = shoulderSuperelevSlope
                    shoulderSubSlopeLeft = shoulderSuperelevSlope
                Case 2
                    ' Examples with shoulderSuperelevSlope -0.04: lane +0.06 gives a top of
                    ' -0.015, the design reverse slope; lane +0.02 gives -0.04; lane -0.06 gives
                    ' -0.06, following the lane; lane -0.025 gives a top of -0.04 with the subbase
                    ' slope beneath.
                    If laneSlopeLeft > Math.Abs(shoulderSuperelevSlope) Then
                        ' Lane rising outward more steeply than the magnitude of the fixed slope:
                        ' the top switches to the reverse slope, while the subbase bottom keeps
                        ' the fixed slope.
                        shoulderSlopeLeft = shoulderDesignReverseSlope
                        shoulderSubSlopeLeft = shoulderSuperelevSlope
                    ElseIf laneSlopeLeft >= 0.0 Then
                        ' Lane level or rising less steeply than that: the fixed slope on both top
                        ' and bottom.
                        shoulderSlopeLeft = shoulderSuperelevSlope
                        shoulderSubSlopeLeft = shoulderSuperelevSlope
                    ElseIf laneSlopeLeft < shoulderSuperelevSlope Then
                        ' Lane falling more steeply than the fixed slope: the shoulder follows the
                        ' lane, and its bottom follows the lane subbase.
                        shoulderSlopeLeft = laneSlopeLeft
                        shoulderSubSlopeLeft = subbaseSlopeLeft
                    Else
                        ' Lane falling, but less steeply than the fixed slope: a fixed top, with
                        ' the bottom continuing the lane subbase.
                        shoulderSlopeLeft = shoulderSuperelevSlope
                        shoulderSubSlopeLeft = subbaseSlopeLeft
                    End If
                Case 3
                    ' The fixed values are set first, so they remain in Layout mode and after a
                    ' failed lookup.
                    shoulderSlopeLeft = shoulderSuperelevSlope
                    shoulderSubSlopeLeft = shoulderSuperelevSlope
                    ' In Layout mode the fixed slope is used. Otherwise the alignment value is
                    ' copied to the subbase bottom as well, and a failed lookup leaves the fixed
                    ' value in both.
                    If corridorState.Mode <> CorridorMode.Layout Then
                        Try
                            TargetAlignment = CType(oTrans.GetObject(AlignmentId, OpenMode.ForRead, False), Alignment)
                            shoulderSlopeLeft = TargetAlignment.GetCrossSlopeAtStation(orgPoint.Station, SuperelevationCrossSegmentType.LeftOutShoulderCrossSlope, True)
                        Catch
                        End Try
                        ' Runs even after a failed lookup, and then copies the fixed value that
                        ' shoulderSlopeLeft still holds.
                        shoulderSubSlopeLeft = shoulderSlopeLeft
                    End If
            End Select

            ' Only fixed or alignment shoulder slopes are limited. When such a slope differs from
            ' the lane by more than shoulderBreakoverLimit, the shoulder top is set to the lane
            ' slope minus the limit; the subbase bottom slope stays as chosen above. Example: lane
            ' +0.06 and shoulder -0.04 differ by 0.10, which exceeds 0.08, so the shoulder becomes
            ' -0.02.
            If (shoulderSuperelevSource = 1 Or shoulderSuperelevSource = 3) AndAlso Math.Abs(shoulderSlopeLeft - laneSlopeLeft) > shoulderBreakoverLimit Then
                ' The result always lies exactly the limit below the lane slope. With lane +0.06
                ' and limit 0.08 it is -0.02.
                shoulderSlopeLeft = laneSlopeLeft - shoulderBreakoverLimit
            End If

            ' Inner corners of the pavement-1 extension: the lane edge at the top and the layer's
            ' bottom outer corner below it.
            EShLPave1TI(0) = EBL(0) : EShLPave1TI(1) = EBL(1)
            EShLPave1BI(0) = EPave1TL(0) : EShLPave1BI(1) = EPave1TL(1)
            ' The outer corners start equal to the inner ones and move outward only when an
            ' extension is drawn.
            EShLPave1TO(0) = EShLPave1TI(0) : EShLPave1TO(1) = EShLPave1TI(1)
            EShLPave1BO(0) = EShLPave1BI(0) : EShLPave1BO(1) = EShLPave1BI(1)
            ' The extension carries pavement 1, pavement 2 and the base outward by
            ' shoulderPaveExtension at the shoulder slope, each as its own small shape.
            ' paveExtLeft stays 0 when there is no extension, and the shoulder width formulas
            ' below depend on that.
            If shoulderPaveExtension > 0.0 Then
                ' On the left, outward means decreasing offset, hence the subtraction. With the
                ' defaults the top corner moves to (-12.6, -0.3075 - 0.04 × 0.3) = (-12.6,
                ' -0.3195).
                EShLPave1TO(0) = EShLPave1TO(0) - shoulderPaveExtension
                EShLPave1TO(1) = EShLPave1TO(1) + shoulderSlopeLeft * shoulderPaveExtension
                paveExtLeft = shoulderPaveExtension
                ' The bottom corner moves by the same run along the same slope, so the extension
                ' keeps the vertical pavement-1 depth.
                EShLPave1BO(0) = EShLPave1BO(0) - paveExtLeft
                EShLPave1BO(1) = EShLPave1BO(1) + shoulderSlopeLeft * paveExtLeft
                Dim extLinks(3) As Link
                ' New point objects at existing positions. The extension shape gets its own points
                ' rather than sharing those of the lane shapes.
                Dim pIn As Point = points.Add(EShLPave1TI(0), EShLPave1TI(1), "")
                Dim pInBot As Point = points.Add(EShLPave1BI(0), EShLPave1BI(1), "")
                ' The outer corners carry EShL_Pave and EShL_Pave1, the same codes the branch
                ' without an extension puts on its points.
                Dim pOut As Point = points.Add(EShLPave1TO(0), EShLPave1TO(1), "EShL_Pave")
                Dim pOutBot As Point = points.Add(EShLPave1BO(0), EShLPave1BO(1), "EShL_Pave1")
                ' Loop order: outer face down, bottom inward, inner face up, top outward.
                atpnts(0) = pOut : atpnts(1) = pOutBot
                extLinks(0) = links.Add(atpnts, "")
                atpnts(0) = pOutBot : atpnts(1) = pInBot
                extLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Pave1.Code)
                atpnts(0) = pInBot : atpnts(1) = pIn
                extLinks(2) = links.Add(atpnts, "")
                atpnts(0) = pIn : atpnts(1) = pOut
                ' Like the lane top, the top of the extension gets two links, coded Top and Pave.
                extLinks(3) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                extLinks(3) = links.Add(atpnts, CodesSpecific.Codes.Pave.Code)
                ' Each extension layer becomes its own shape with that layer's code.
                Dim extShape As Shape = shapes.Add(extLinks, CodesSpecific.Codes.Pave1.Code)
            Else
                ' These are the same four points as in the extension branch, without links, so the
                ' point count does not depend on the extension.
                points.Add(EShLPave1TI(0), EShLPave1TI(1), "")
                points.Add(EShLPave1BI(0), EShLPave1BI(1), "")
                points.Add(EShLPave1TO(0), EShLPave1TO(1), "EShL_Pave")
                points.Add(EShLPave1BO(0), EShLPave1BO(1), "EShL_Pave1")
            End If

            EShLPave2TI(0) = EPave2TL(0) : EShLPave2TI(1) = EPave2TL(1)
            EShLPave2BI(0) = EPave2BL(0) : EShLPave2BI(1) = EPave2BL(1)
            EShLPave2TO(0) = EShLPave2TI(0) : EShLPave2TO(1) = EShLPave2TI(1)
            EShLPave2BO(0) = EShLPave2BI(0) : EShLPave2BO(1) = EShLPave2BI(1)
            If shoulderPaveExtension > 0.0 Then
                ' The outer top of pavement 2 reuses the outer bottom of pavement 1, so the
                ' extended layers stack without a gap.
                EShLPave2TO(0) = EShLPave1BO(0)
                EShLPave2TO(1) = EShLPave1BO(1)
                ' The bottom corner of pavement 2 moves out by the extension along the shoulder
                ' slope, so the face and depth keep their lane values.
                EShLPave2BO(0) = EShLPave2BO(0) - paveExtLeft
                EShLPave2BO(1) = EShLPave2BO(1) + shoulderSlopeLeft * paveExtLeft
                Dim extLinks(3) As Link
                Dim pIn As Point = points.Add(EShLPave2TI(0), EShLPave2TI(1), "")
                Dim pInBot As Point = points.Add(EShLPave2BI(0), EShLPave2BI(1), "")
                Dim pOut As Point = points.Add(EShLPave2TO(0), EShLPave2TO(1), "")
                ' Only the outer bottom corner of the pavement-2 extension is coded, as
                ' EShL_Pave2.
                Dim pOutBot As Point = points.Add(EShLPave2BO(0), EShLPave2BO(1), "EShL_Pave2")
                atpnts(0) = pOut : atpnts(1) = pOutBot
                extLinks(0) = links.Add(atpnts, "")
                atpnts(0) = pOutBot : atpnts(1) = pInBot
                extLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Pave2.Code)
                atpnts(0) = pInBot : atpnts(1) = pIn
                extLinks(2) = links.Add(atpnts, "")
                atpnts(0) = pIn : atpnts(1) = pOut
                ' The uncoded top of the pavement-2 extension lies under the Pave1-coded bottom of
                ' the pavement-1 extension.
                extLinks(3) = links.Add(atpnts, "")
                Dim extShape As Shape = shapes.Add(extLinks, CodesSpecific.Codes.Pave2.Code)
            Else
                points.Add(EShLPave2TI(0), EShLPave2TI(1), "")
                points.Add(EShLPave2BI(0), EShLPave2BI(1), "")
                points.Add(EShLPave2TO(0), EShLPave2TO(1), "")
                points.Add(EShLPave2BO(0), EShLPave2BO(1), "EShL_Pave2")
            End If

            EShLBaseTI(0) = EBaseTL(0) : EShLBaseTI(1) = EBaseTL(1)
            EShLBaseBI(0) = EBaseBL(0) : EShLBaseBI(1) = EBaseBL(1)
            EShLBaseTO(0) = EShLBaseTI(0) : EShLBaseTO(1) = EShLBaseTI(1)
            EShLBaseBO(0) = EShLBaseBI(0) : EShLBaseBO(1) = EShLBaseBI(1)
            If shoulderPaveExtension > 0.0 Then
                ' The outer top of the base reuses the outer bottom of pavement 2.
                EShLBaseTO(0) = EShLPave2BO(0)
                EShLBaseTO(1) = EShLPave2BO(1)
                ' The base corner moved out by the extension lands at the same offset as the outer
                ' top corner, so the extension face is vertical like the base face.
                EShLBaseBO(0) = EShLBaseBO(0) - paveExtLeft
                EShLBaseBO(1) = EShLBaseBO(1) + shoulderSlopeLeft * paveExtLeft
                Dim extLinks(3) As Link
                Dim pIn As Point = points.Add(EShLBaseTI(0), EShLBaseTI(1), "")
                Dim pInBot As Point = points.Add(EShLBaseBI(0), EShLBaseBI(1), "")
                Dim pOut As Point = points.Add(EShLBaseTO(0), EShLBaseTO(1), "")
                ' None of the base extension points carries a code.
                Dim pOutBot As Point = points.Add(EShLBaseBO(0), EShLBaseBO(1), "")
                atpnts(0) = pOut : atpnts(1) = pOutBot
                extLinks(0) = links.Add(atpnts, "")
                atpnts(0) = pOutBot : atpnts(1) = pInBot
                extLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                atpnts(0) = pInBot : atpnts(1) = pIn
                extLinks(2) = links.Add(atpnts, "")
                atpnts(0) = pIn : atpnts(1) = pOut
                extLinks(3) = links.Add(atpnts, "")
                Dim extShape As Shape = shapes.Add(extLinks, CodesSpecific.Codes.Base.Code)
            Else
                points.Add(EShLBaseTI(0), EShLBaseTI(1), "")
                points.Add(EShLBaseBI(0), EShLBaseBI(1), "")
                points.Add(EShLBaseTO(0), EShLBaseTO(1), "")
                points.Add(EShLBaseBO(0), EShLBaseBO(1), "")
            End If

            ' The shoulder edge lies shoulderWidthLeft beyond the lane edge in total. Example:
            ' lane edge -12.3, extension 0.3 and width 3.1 put the end of the extension at -12.6
            ' and the shoulder edge at -15.4.
            EShL(0) = EShLPave1TO(0) - (shoulderWidthLeft - shoulderPaveExtension)
            ' The elevation continues from the end of the extension on the same slope. With the
            ' defaults: -0.3195 - 0.04 × 2.8 = -0.4315.
            EShL(1) = EShLPave1TO(1) + shoulderSlopeLeft * (shoulderWidthLeft - shoulderPaveExtension)
            ' Subtracting both pavement runs and the extension puts EShL_Base directly below EShL,
            ' at offset -(widthLeft + shoulderWidthLeft), e.g. -15.4, so the outer face of the
            ' shoulder is vertical.
            EShLBase(0) = EShLBaseBO(0) - (shoulderWidthLeft - pave1rise1 - pave2rise1 - paveExtLeft)
            ' Defaults: the extended base corner is at -0.7718, and -0.04 × 2.708 ≈ -0.1083 takes
            ' it to about -0.8801. The shoulder is therefore about 0.449 thick at its outer face.
            EShLBase(1) = EShLBaseBO(1) + shoulderSlopeLeft * (shoulderWidthLeft - pave1rise1 - pave2rise1 - paveExtLeft)
            ' The shoulder edge carries EShL and becomes the point the surface test checks on this
            ' side.
            Dim pShL As Point = points.Add(EShL(0), EShL(1), "EShL")
            edgePointLeft = pShL
            Dim pShLBase As Point = points.Add(EShLBase(0), EShLBase(1), "EShL_Base")
            ' These four points repeat the outer corners of the extension layers, so the shoulder
            ' shape has its own points.
            Dim pShLBaseBO As Point = points.Add(EShLBaseBO(0), EShLBaseBO(1), "")
            Dim pShLPave2BO As Point = points.Add(EShLPave2BO(0), EShLPave2BO(1), "")
            Dim pShLPave1BO As Point = points.Add(EShLPave1BO(0), EShLPave1BO(1), "")
            Dim pShLPave1TO As Point = points.Add(EShLPave1TO(0), EShLPave1TO(1), "")
            ' Shoulder base shape: the vertical outer face, the Base-coded bottom back to the base
            ' corner, up the outer ends of the base and pavement layers, then along the shoulder
            ' top.
            Dim shoulderLinksL(5) As Link
            atpnts(0) = pShL : atpnts(1) = pShLBase
            shoulderLinksL(0) = links.Add(atpnts, "")
            atpnts(0) = pShLBase : atpnts(1) = pShLBaseBO
            ' Only the bottom link is coded Base. The shoulder top gets no Top or Pave link,
            ' unlike the lane top and the extension top.
            shoulderLinksL(1) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
            atpnts(0) = pShLBaseBO : atpnts(1) = pShLPave2BO
            shoulderLinksL(2) = links.Add(atpnts, "")
            atpnts(0) = pShLPave2BO : atpnts(1) = pShLPave1BO
            shoulderLinksL(3) = links.Add(atpnts, "")
            atpnts(0) = pShLPave1BO : atpnts(1) = pShLPave1TO
            shoulderLinksL(4) = links.Add(atpnts, "")
            atpnts(0) = pShLPave1TO : atpnts(1) = pShL
            shoulderLinksL(5) = links.Add(atpnts, "")
            ' The shoulder shape carries the Base code, the same as the lane base.
            Dim shoulderShapeL As Shape = shapes.Add(shoulderLinksL, CodesSpecific.Codes.Base.Code)

            ' EShL_Sub lies at the same offset, below EShL_Base. Its bottom runs out from the
            ' subbase corner at shoulderSubSlopeLeft.
            EShLSub(0) = ESubBL(0) - (shoulderWidthLeft - pave1rise1 - pave2rise1)
            ' Defaults with source 1: about -1.7098 - 0.04 × 3.0077 ≈ -1.830, at offset -15.4,
            ' directly below EShL_Base.
            EShLSub(1) = ESubBL(1) + shoulderSubSlopeLeft * (shoulderWidthLeft - pave1rise1 - pave2rise1)
            ' Loop order: from EShL_Base down the vertical face, inward along the Datum bottom to
            ' the subbase corner, up the lane subbase face, then outward along the base bottom.
            Dim pShLSubStart As Point = points.Add(EShLBase(0), EShLBase(1), "")
            Dim pShLSub As Point = points.Add(EShLSub(0), EShLSub(1), "EShL_Sub")
            Dim pShLSubBot As Point = points.Add(ESubBL(0), ESubBL(1), "")
            Dim pShLSubTop As Point = points.Add(ESubTL(0), ESubTL(1), "")
            Dim shoulderSubLinksL(3) As Link
            atpnts(0) = pShLSubStart : atpnts(1) = pShLSub
            shoulderSubLinksL(0) = links.Add(atpnts, "")
            atpnts(0) = pShLSub : atpnts(1) = pShLSubBot
            ' Only this bottom link is coded Datum, which continues the Datum bottom of the lane
            ' subbase.
            shoulderSubLinksL(1) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
            atpnts(0) = pShLSubBot : atpnts(1) = pShLSubTop
            shoulderSubLinksL(2) = links.Add(atpnts, "")
            atpnts(0) = pShLSubTop : atpnts(1) = pShLSubStart
            shoulderSubLinksL(3) = links.Add(atpnts, "")
            ' The shoulder subbase shape carries the SubBase code.
            Dim shoulderSubShapeL As Shape = shapes.Add(shoulderSubLinksL, CodesSpecific.Codes.SubBase.Code)
        End If

        ' Right shoulder
        Dim EShR(1) As Double
        Dim EShRBase(1) As Double
        Dim EShRSub(1) As Double
        Dim EShRPave1TI(1) As Double
        Dim EShRPave1BI(1) As Double
        Dim EShRPave1TO(1) As Double
        Dim EShRPave1BO(1) As Double
        Dim EShRPave2TI(1) As Double
        Dim EShRPave2BI(1) As Double
        Dim EShRPave2TO(1) As Double
        Dim EShRPave2BO(1) As Double
        Dim EShRBaseTI(1) As Double
        Dim EShRBaseBI(1) As Double
        Dim EShRBaseTO(1) As Double
        Dim EShRBaseBO(1) As Double

        ' The right side mirrors the left. Offsets grow outward here, so every outward step is
        ' added instead of subtracted.
        If widthToShoulderRight = 0 Then
            ' This is the same 22-point sequence as on the left side, for the right shoulder.
            EShRPave1TI(0) = EBR(0) : EShRPave1TI(1) = EBR(1)
            points.Add(EShRPave1TI(0), EShRPave1TI(1), "")
            points.Add(EShRPave1TI(0), EShRPave1TI(1), "")
            points.Add(EShRPave1TI(0), EShRPave1TI(1), "EShR_Pave")
            points.Add(EShRPave1TI(0), EShRPave1TI(1), "EShR_Pave1")
            EShRPave2TI(0) = EPave2TR(0) : EShRPave2TI(1) = EPave2TR(1)
            points.Add(EShRPave2TI(0), EShRPave2TI(1), "")
            points.Add(EShRPave2TI(0), EShRPave2TI(1), "")
            points.Add(EShRPave2TI(0), EShRPave2TI(1), "")
            points.Add(EShRPave2TI(0), EShRPave2TI(1), "EShR_Pave2")
            EShRBaseTI(0) = EBaseTR(0) : EShRBaseTI(1) = EBaseTR(1)
            points.Add(EShRBaseTI(0), EShRBaseTI(1), "")
            points.Add(EShRBaseTI(0), EShRBaseTI(1), "")
            points.Add(EShRBaseTI(0), EShRBaseTI(1), "")
            points.Add(EShRBaseTI(0), EShRBaseTI(1), "")
            EShR(0) = EShRPave1TI(0) : EShR(1) = EShRPave1TI(1)
            points.Add(EShR(0), EShR(1), "EShR")
            points.Add(EShR(0), EShR(1), "EShR_Base")
            points.Add(EShR(0), EShR(1), "")
            points.Add(EShR(0), EShR(1), "")
            points.Add(EShR(0), EShR(1), "")
            points.Add(EShR(0), EShR(1), "")
            ' On this side the placeholder position for the subbase is kept in EShRBase, and the
            ' right block for no cut or fill reads it.
            EShRBase(0) = ESubBR(0) : EShRBase(1) = ESubBR(1)
            points.Add(EShRBase(0), EShRBase(1), "")
            points.Add(EShRBase(0), EShRBase(1), "EShR_Sub")
            points.Add(EShRBase(0), EShRBase(1), "")
            points.Add(EShRBase(0), EShRBase(1), "")
        Else
            ' Same slope rules as for the left shoulder, using the right lane slope, the right
            ' subbase slope and the right outside-shoulder superelevation.
            Select Case shoulderSuperelevSource
                Case 0
                    shoulderSlopeRight = laneSlopeRight
                    shoulderSubSlopeRight = subbaseSlopeRight
                Case 1
                    shoulderSlopeRight = shoulderSuperelevSlope
                    shoulderSubSlopeRight = shoulderSuperelevSlope
                Case 2
                    If laneSlopeRight > Math.Abs(shoulderSuperelevSlope) Then
                        shoulderSlopeRight = shoulderDesignReverseSlope
                        shoulderSubSlopeRight = shoulderSuperelevSlope
                    ElseIf laneSlopeRight >= 0.0 Then
                        shoulderSlopeRight = shoulderSuperelevSlope
                        shoulderSubSlopeRight = shoulderSuperelevSlope
                    ElseIf laneSlopeRight < shoulderSuperelevSlope Then
                        shoulderSlopeRight = laneSlopeRight
                        shoulderSubSlopeRight = subbaseSlopeRight
                    Else
                        shoulderSlopeRight = shoulderSuperelevSlope
                        shoulderSubSlopeRight = subbaseSlopeRight
                    End If
                Case 3
                    shoulderSlopeRight = shoulderSuperelevSlope
                    shoulderSubSlopeRight = shoulderSuperelevSlope
                    If corridorState.Mode <> CorridorMode.Layout Then
                        Try
                            TargetAlignment = CType(oTrans.GetObject(AlignmentId, OpenMode.ForRead, False), Alignment)
                            shoulderSlopeRight = TargetAlignment.GetCrossSlopeAtStation(orgPoint.Station, SuperelevationCrossSegmentType.RightOutShoulderCrossSlope, True)
                        Catch
                        End Try
                        shoulderSubSlopeRight = shoulderSlopeRight
                    End If
            End Select
            ' Same breakover rule as on the left: only sources 1 and 3 are limited, and the result
            ' is the limit below the lane slope.
            If (shoulderSuperelevSource = 1 Or shoulderSuperelevSource = 3) AndAlso Math.Abs(shoulderSlopeRight - laneSlopeRight) > shoulderBreakoverLimit Then
                shoulderSlopeRight = laneSlopeRight - shoulderBreakoverLimit
            End If

            EShRPave1TI(0) = EBR(0) : EShRPave1TI(1) = EBR(1)
            EShRPave1BI(0) = EPave1TR(0) : EShRPave1BI(1) = EPave1TR(1)
            EShRPave1TO(0) = EShRPave1TI(0) : EShRPave1TO(1) = EShRPave1TI(1)
            EShRPave1BO(0) = EShRPave1BI(0) : EShRPave1BO(1) = EShRPave1BI(1)
            If shoulderPaveExtension > 0.0 Then
                ' Outward is increasing offset on this side. The default top corner moves to
                ' (12.6, -0.3195).
                EShRPave1TO(0) = EShRPave1TO(0) + shoulderPaveExtension
                EShRPave1TO(1) = EShRPave1TO(1) + shoulderSlopeRight * shoulderPaveExtension
                paveExtRight = shoulderPaveExtension
                EShRPave1BO(0) = EShRPave1BO(0) + paveExtRight
                EShRPave1BO(1) = EShRPave1BO(1) + shoulderSlopeRight * paveExtRight
                Dim extLinks(3) As Link
                Dim pIn As Point = points.Add(EShRPave1TI(0), EShRPave1TI(1), "")
                Dim pInBot As Point = points.Add(EShRPave1BI(0), EShRPave1BI(1), "")
                Dim pOut As Point = points.Add(EShRPave1TO(0), EShRPave1TO(1), "EShR_Pave")
                Dim pOutBot As Point = points.Add(EShRPave1BO(0), EShRPave1BO(1), "EShR_Pave1")
                ' The right loop runs inner face down, bottom outward, outer face up and top
                ' inward, which is the reverse turning direction of the left loop.
                atpnts(0) = pIn : atpnts(1) = pInBot
                extLinks(0) = links.Add(atpnts, "")
                atpnts(0) = pInBot : atpnts(1) = pOutBot
                extLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Pave1.Code)
                atpnts(0) = pOutBot : atpnts(1) = pOut
                extLinks(2) = links.Add(atpnts, "")
                atpnts(0) = pOut : atpnts(1) = pIn
                extLinks(3) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                extLinks(3) = links.Add(atpnts, CodesSpecific.Codes.Pave.Code)
                Dim extShape As Shape = shapes.Add(extLinks, CodesSpecific.Codes.Pave1.Code)
            Else
                points.Add(EShRPave1TI(0), EShRPave1TI(1), "")
                points.Add(EShRPave1BI(0), EShRPave1BI(1), "")
                points.Add(EShRPave1TO(0), EShRPave1TO(1), "EShR_Pave")
                points.Add(EShRPave1BO(0), EShRPave1BO(1), "EShR_Pave1")
            End If

            EShRPave2TI(0) = EPave2TR(0) : EShRPave2TI(1) = EPave2TR(1)
            EShRPave2BI(0) = EPave2BR(0) : EShRPave2BI(1) = EPave2BR(1)
            EShRPave2TO(0) = EShRPave2TI(0) : EShRPave2TO(1) = EShRPave2TI(1)
            EShRPave2BO(0) = EShRPave2BI(0) : EShRPave2BO(1) = EShRPave2BI(1)
            If shoulderPaveExtension > 0.0 Then
                ' The layers stack as on the left: the outer top of pavement 2 is the outer bottom
                ' of the pavement-1 extension.
                EShRPave2TO(0) = EShRPave1BO(0)
                EShRPave2TO(1) = EShRPave1BO(1)
                EShRPave2BO(0) = EShRPave2BO(0) + paveExtRight
                EShRPave2BO(1) = EShRPave2BO(1) + shoulderSlopeRight * paveExtRight
                Dim extLinks(3) As Link
                Dim pIn As Point = points.Add(EShRPave2TI(0), EShRPave2TI(1), "")
                Dim pInBot As Point = points.Add(EShRPave2BI(0), EShRPave2BI(1), "")
                Dim pOut As Point = points.Add(EShRPave2TO(0), EShRPave2TO(1), "")
                Dim pOutBot As Point = points.Add(EShRPave2BO(0), EShRPave2BO(1), "EShR_Pave2")
                atpnts(0) = pIn : atpnts(1) = pInBot
                extLinks(0) = links.Add(atpnts, "")
                atpnts(0) = pInBot : atpnts(1) = pOutBot
                extLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Pave2.Code)
                atpnts(0) = pOutBot : atpnts(1) = pOut
                extLinks(2) = links.Add(atpnts, "")
                atpnts(0) = pOut : atpnts(1) = pIn
                extLinks(3) = links.Add(atpnts, "")
                Dim extShape As Shape = shapes.Add(extLinks, CodesSpecific.Codes.Pave2.Code)
            Else
                points.Add(EShRPave2TI(0), EShRPave2TI(1), "")
                points.Add(EShRPave2BI(0), EShRPave2BI(1), "")
                points.Add(EShRPave2TO(0), EShRPave2TO(1), "")
                points.Add(EShRPave2BO(0), EShRPave2BO(1), "EShR_Pave2")
            End If

            EShRBaseTI(0) = EBaseTR(0) : EShRBaseTI(1) = EBaseTR(1)
            EShRBaseBI(0) = EBaseBR(0) : EShRBaseBI(1) = EBaseBR(1)
            EShRBaseTO(0) = EShRBaseTI(0) : EShRBaseTO(1) = EShRBaseTI(1)
            EShRBaseBO(0) = EShRBaseBI(0) : EShRBaseBO(1) = EShRBaseBI(1)
            If shoulderPaveExtension > 0.0 Then
                EShRBaseTO(0) = EShRPave2BO(0)
                EShRBaseTO(1) = EShRPave2BO(1)
                ' The outer bottom of the base extension lies at the same offset as its outer top,
                ' so the face is vertical.
                EShRBaseBO(0) = EShRBaseBO(0) + paveExtRight
                EShRBaseBO(1) = EShRBaseBO(1) + shoulderSlopeRight * paveExtRight
                Dim extLinks(3) As Link
                Dim pIn As Point = points.Add(EShRBaseTI(0), EShRBaseTI(1), "")
                Dim pInBot As Point = points.Add(EShRBaseBI(0), EShRBaseBI(1), "")
                Dim pOut As Point = points.Add(EShRBaseTO(0), EShRBaseTO(1), "")
                Dim pOutBot As Point = points.Add(EShRBaseBO(0), EShRBaseBO(1), "")
                atpnts(0) = pIn : atpnts(1) = pInBot
                extLinks(0) = links.Add(atpnts, "")
                atpnts(0) = pInBot : atpnts(1) = pOutBot
                extLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                atpnts(0) = pOutBot : atpnts(1) = pOut
                extLinks(2) = links.Add(atpnts, "")
                atpnts(0) = pOut : atpnts(1) = pIn
                extLinks(3) = links.Add(atpnts, "")
                Dim extShape As Shape = shapes.Add(extLinks, CodesSpecific.Codes.Base.Code)
            Else
                points.Add(EShRBaseTI(0), EShRBaseTI(1), "")
                points.Add(EShRBaseBI(0), EShRBaseBI(1), "")
                points.Add(EShRBaseTO(0), EShRBaseTO(1), "")
                points.Add(EShRBaseBO(0), EShRBaseBO(1), "")
            End If

            ' The shoulder edge is at +15.4 with the defaults, at the same elevation as the left
            ' edge, -0.4315.
            EShR(0) = EShRPave1TO(0) + (shoulderWidthRight - shoulderPaveExtension)
            EShR(1) = EShRPave1TO(1) + shoulderSlopeRight * (shoulderWidthRight - shoulderPaveExtension)
            ' Lands directly below EShR, at offset widthRight + shoulderWidthRight.
            EShRBase(0) = EShRBaseBO(0) + (shoulderWidthRight - pave1rise2 - pave2rise2 - paveExtRight)
            EShRBase(1) = EShRBaseBO(1) + shoulderSlopeRight * (shoulderWidthRight - pave1rise2 - pave2rise2 - paveExtRight)
            Dim pShR As Point = points.Add(EShR(0), EShR(1), "EShR")
            edgePointRight = pShR
            Dim pShRBase As Point = points.Add(EShRBase(0), EShRBase(1), "EShR_Base")
            Dim pShRBaseBO As Point = points.Add(EShRBaseBO(0), EShRBaseBO(1), "")
            Dim pShRPave2BO As Point = points.Add(EShRPave2BO(0), EShRPave2BO(1), "")
            Dim pShRPave1BO As Point = points.Add(EShRPave1BO(0), EShRPave1BO(1), "")
            Dim pShRPave1TO As Point = points.Add(EShRPave1TO(0), EShRPave1TO(1), "")
            ' Loop order: from the shoulder edge inward along the top, down the outer ends of the
            ' extension layers, outward along the Base-coded bottom, then up the vertical outer
            ' face.
            Dim shoulderLinksR(5) As Link
            atpnts(0) = pShR : atpnts(1) = pShRPave1TO
            shoulderLinksR(0) = links.Add(atpnts, "")
            atpnts(0) = pShRPave1TO : atpnts(1) = pShRPave1BO
            shoulderLinksR(1) = links.Add(atpnts, "")
            atpnts(0) = pShRPave1BO : atpnts(1) = pShRPave2BO
            shoulderLinksR(2) = links.Add(atpnts, "")
            atpnts(0) = pShRPave2BO : atpnts(1) = pShRBaseBO
            shoulderLinksR(3) = links.Add(atpnts, "")
            atpnts(0) = pShRBaseBO : atpnts(1) = pShRBase
            shoulderLinksR(4) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
            atpnts(0) = pShRBase : atpnts(1) = pShR
            shoulderLinksR(5) = links.Add(atpnts, "")
            Dim shoulderShapeR As Shape = shapes.Add(shoulderLinksR, CodesSpecific.Codes.Base.Code)

            ' Lands directly below EShR_Base, at the same offset.
            EShRSub(0) = ESubBR(0) + (shoulderWidthRight - pave1rise2 - pave2rise2)
            EShRSub(1) = ESubBR(1) + shoulderSubSlopeRight * (shoulderWidthRight - pave1rise2 - pave2rise2)
            Dim pShRSubStart As Point = points.Add(EShRBase(0), EShRBase(1), "")
            Dim pShRSub As Point = points.Add(EShRSub(0), EShRSub(1), "EShR_Sub")
            Dim pShRSubBot As Point = points.Add(ESubBR(0), ESubBR(1), "")
            Dim pShRSubTop As Point = points.Add(ESubTR(0), ESubTR(1), "")
            Dim shoulderSubLinksR(3) As Link
            ' Loop order: from EShR_Base inward along the base bottom, down the lane subbase face,
            ' outward along the Datum bottom, then up the vertical face.
            atpnts(0) = pShRSubStart : atpnts(1) = pShRSubTop
            shoulderSubLinksR(0) = links.Add(atpnts, "")
            atpnts(0) = pShRSubTop : atpnts(1) = pShRSubBot
            shoulderSubLinksR(1) = links.Add(atpnts, "")
            atpnts(0) = pShRSubBot : atpnts(1) = pShRSub
            shoulderSubLinksR(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
            atpnts(0) = pShRSub : atpnts(1) = pShRSubStart
            shoulderSubLinksR(3) = links.Add(atpnts, "")
            Dim shoulderSubShapeR As Shape = shapes.Add(shoulderSubLinksR, CodesSpecific.Codes.SubBase.Code)
        End If

        ' Target surface
        surfaceOK = False
        ' Reset so the later tests see no surface unless the lookup below succeeds.
        surfaceId = Nothing
        ' A surface is read only when a side draws cut or fill outside Layout mode. A failed
        ' lookup records an error and leaves surfaceOK False, and that forces fill on both sides.
        If (cutOrFillLeft > 0 Or cutOrFillRight > 0) AndAlso corridorState.Mode <> CorridorMode.Layout Then
            Try
                surfaceId = paramsSurface.Value("TargetSurface")
                surfaceOK = True
            Catch
                Utilities.RecordError(corridorState, CType(&H80040004, CorridorError), "TargetSurface", "EastWestMtwy")
            End Try
        End If

        ' Left cut or fill
        If cutOrFillLeft = 0 Then
            ' A side without cut or fill adds 20 points and no links. That matches what a cut or
            ' fill branch adds when both of its extensions are drawn: six base points, four
            ' subbase points and ten earth points.
            Dim EDumSh(1) As Double
            Dim EDumSub(1) As Double
            Dim EDumBase(1) As Double
            ' Placeholder points at EShL, which is the shoulder edge or, without a shoulder, the
            ' lane edge.
            EDumSh(0) = EShL(0) : EDumSh(1) = EShL(1)
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            EDumBase(0) = EShLBase(0) : EDumBase(1) = EShLBase(1)
            points.Add(EDumBase(0), EDumBase(1), "")
            points.Add(EDumBase(0), EDumBase(1), "")
            points.Add(EDumBase(0), EDumBase(1), "")
            points.Add(EDumBase(0), EDumBase(1), "")
            EDumSub(0) = EDumBase(0) : EDumSub(1) = EDumBase(1)
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
        End If

        ' Choosing cut or fill: Layout mode uses CutOrFillLeftLayout, where nonzero means fill and
        ' the default 0 draws cut. Without a surface the side draws fill. Otherwise the surface is
        ' tested at the outermost edge point.
        If cutOrFillLeft = 1 Then
            If corridorState.Mode = CorridorMode.Layout Then
                isFillLeft = cutOrFillLeftLayout <> 0
            ElseIf Not surfaceOK Then
                isFillLeft = True
            Else
                ' The test point is the shoulder edge when a shoulder was drawn, else the lane
                ' edge. Its elevation is made absolute by adding the origin elevation, and
                ' fillMinHeight is passed as the height threshold of the test.
                Dim edgePoint As New PointInMem
                ' Only the offset and the elevation come from the edge point; the station is the
                ' origin's.
                edgePoint.Station = orgPoint.Station
                edgePoint.Offset = edgePointLeft.Offset
                edgePoint.Elevation = orgPoint.Elevation + edgePointLeft.Elevation
                ' True selects fill for this side. The same edge point serves whether it is the
                ' shoulder edge or the lane edge.
                isFillLeft = corridorState.IsAboveSurface(surfaceId, AlignmentId, edgePoint, fillMinHeight)
            End If

            If isFillLeft Then
                Dim baseExtended As Boolean, subbaseExtended As Boolean
                Dim fillBaseLinks() As Link, fillEarthLinks() As Link
                Dim pBaseStart As Point, pBaseTop As Point, pBaseBot As Point, pBaseEnd As Point, pPave2End As Point, pPave1End As Point
                Dim pSubStart As Point, pSubTop As Point, pSubBot As Point, pSubEnd As Point
                Dim pEarthStart As Point, pDaylight As Point, pEarthSub As Point, pEarthSubTop As Point, pEarthBaseBot As Point, pEarthBot As Point
                Dim fillBaseShape As Shape, fillEarthShape As Shape, fillSubShape As Shape
                Dim EBaseTop(1) As Double
                Dim EBaseBot(1) As Double
                Dim ESubTop(1) As Double
                Dim ESubBot(1) As Double
                Dim fillSubLinks(3) As Link
                Dim EBaseEnd(1) As Double
                ' EBaseEnd is where the subbase extension starts: the shoulder base point or the
                ' base corner. It moves to the bottom of the base extension when one is drawn.
                If widthToShoulderLeft > 0 Then
                    ' With a shoulder, the subbase extension starts from the point below the
                    ' shoulder edge, unless a base extension moves it.
                    EBaseEnd(0) = EShLBase(0) : EBaseEnd(1) = EShLBase(1)
                Else
                    EBaseEnd(0) = EBaseBL(0) : EBaseEnd(1) = EBaseBL(1)
                End If
                ' Records whether the base extension was drawn. Only then does the earth section
                ' start from the top of that extension.
                baseExtended = False
                ' With the defaults (extension 0, slope 1.0) this test is 0 + |tan(1.0)| ≈ 1.557,
                ' which exceeds 0.0001, so the base is extended. A slope of 0 makes 1.0 / 0
                ' infinite, its tangent is NaN, the comparison is False and no extension is drawn.
                If fillBaseMaxExt + Math.Abs(Math.Tan(1.0 / fillBaseSlope)) > 0.0001 Then
                    baseExtended = True
                    If widthToShoulderLeft > 0 Then
                        ' The top of the extension moves fillBaseMaxExt out from the shoulder edge
                        ' along fillEarthSlope, the same slope the earth top continues on.
                        EBaseTop(0) = EShL(0) - fillBaseMaxExt
                        ' With the default extension of 0 the top stays exactly at the shoulder
                        ' edge, (-15.4, -0.4315).
                        EBaseTop(1) = EShL(1) + fillEarthSlope * fillBaseMaxExt
                        ' Slopes here are in the offset frame, where offset grows to the right. On
                        ' the left side outward means decreasing offset, so a slope given as rise
                        ' per outward run is passed negated: a shoulder falling 0.04 outward
                        ' becomes +0.04. The finish slope fillBaseSlope is passed as it is, so a
                        ' positive value falls going outward. The right side passes the opposite
                        ' signs.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), fillBaseSlope, EShLBase(0), EShLBase(1), -shoulderSlopeLeft, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            ' Return ends DrawImplement here, so nothing further is added, the
                            ' right side included.
                            Return
                        End If
                        ' Default example: the face from (-15.4, -0.4315) at slope 1.0 meets the
                        ' shoulder base line through (-15.4, -0.8801) at slope +0.04 near
                        ' (-15.867, -0.899). That point becomes the start of the subbase
                        ' extension.
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        ' Loop order: from the shoulder edge out to the extension top, down the
                        ' face, back along the Base-coded bottom to EShL_Base, then up the outer
                        ' face of the shoulder.
                        pBaseStart = points.Add(EShL(0), EShL(1), "")
                        ' EFL_ codes mark the left fill points. The left cut branch uses ECL_, and
                        ' the right side uses EFR_ and ECR_.
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "EFL_BaseTop")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "EFL_BaseBot")
                        pBaseEnd = points.Add(EShLBase(0), EShLBase(1), "")
                        ' These two extra points at EShLBase make this branch add six points, like
                        ' the branch without a shoulder, which adds the two pavement end points
                        ' instead.
                        points.Add(EShLBase(0), EShLBase(1), "")
                        points.Add(EShLBase(0), EShLBase(1), "")
                        fillBaseLinks = New Link(3) {}
                        atpnts(0) = pBaseStart : atpnts(1) = pBaseTop
                        fillBaseLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseBot
                        fillBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseEnd
                        fillBaseLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseEnd : atpnts(1) = pBaseStart
                        fillBaseLinks(3) = links.Add(atpnts, "")
                        fillBaseShape = shapes.Add(fillBaseLinks, CodesSpecific.Codes.Base.Code)
                    Else
                        ' Without a shoulder, the extension starts at the lane edge. Its shape
                        ' closes around the outer ends of both pavement layers, with six links
                        ' instead of four.
                        EBaseTop(0) = EBL(0) - fillBaseMaxExt
                        EBaseTop(1) = EBL(1) + fillEarthSlope * fillBaseMaxExt
                        ' Without a shoulder, the bottom line starts at the base corner and
                        ' follows the lane slope, negated for the left frame.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), fillBaseSlope, EBaseBL(0), EBaseBL(1), -laneSlopeLeft, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        pBaseStart = points.Add(EBL(0), EBL(1), "")
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "EFL_BaseTop")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "EFL_BaseBot")
                        ' The two pavement corners close this shape around the outer ends of the
                        ' lane layers.
                        pBaseEnd = points.Add(EBaseBL(0), EBaseBL(1), "")
                        pPave2End = points.Add(EPave2BL(0), EPave2BL(1), "")
                        pPave1End = points.Add(EPave1TL(0), EPave1TL(1), "")
                        fillBaseLinks = New Link(5) {}
                        atpnts(0) = pBaseStart : atpnts(1) = pBaseTop
                        fillBaseLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseBot
                        fillBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseEnd
                        fillBaseLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseEnd : atpnts(1) = pPave2End
                        fillBaseLinks(3) = links.Add(atpnts, "")
                        atpnts(0) = pPave2End : atpnts(1) = pPave1End
                        fillBaseLinks(4) = links.Add(atpnts, "")
                        atpnts(0) = pPave1End : atpnts(1) = pBaseStart
                        fillBaseLinks(5) = links.Add(atpnts, "")
                        fillBaseShape = shapes.Add(fillBaseLinks, CodesSpecific.Codes.Base.Code)
                    End If
                End If
                ' Bottom slope continued by the earth: the shoulder subbase slope when a shoulder
                ' exists, else the lane subbase slope.
                Dim earthSubSlope As Double
                ' earthSubSlope is the slope, per outward run, of the bottom line that both the
                ' subbase extension face and the earth face meet.
                If widthToShoulderLeft <> 0 Then
                    earthSubSlope = shoulderSubSlopeLeft
                Else
                    earthSubSlope = subbaseSlopeLeft
                End If
                subbaseExtended = False
                ' The test includes the base terms, so with non-negative extensions the subbase is
                ' extended whenever the base is. With the defaults: 0 + 1.557 + 0.2 + 1.557.
                If fillBaseMaxExt + Math.Abs(Math.Tan(1.0 / fillBaseSlope)) + fillSubbaseMaxExt + Math.Abs(Math.Tan(1.0 / fillSubbaseSlope)) > 0.0001 Then
                    subbaseExtended = True
                    If widthToShoulderLeft > 0 Then
                        ' The top of the subbase extension leaves the bottom of the base extension
                        ' and runs a further fillSubbaseMaxExt along the shoulder slope. Its face
                        ' drops at fillSubbaseSlope to the line of the shoulder subbase bottom.
                        ESubTop(0) = EBaseEnd(0) - fillSubbaseMaxExt
                        ' The subbase extension top continues the shoulder slope outward from the
                        ' bottom of the base extension, to about (-16.067, -0.907) with the
                        ' defaults.
                        ESubTop(1) = EBaseEnd(1) + shoulderSlopeLeft * fillSubbaseMaxExt
                        ' The face drops at fillSubbaseSlope until it meets the line through
                        ' EShL_Sub at the shoulder subbase slope, which is negated for this side
                        ' as with the base.
                        If Not CalculateIntersection(ESubTop(0), ESubTop(1), fillSubbaseSlope, EShLSub(0), EShLSub(1), -earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        ' Loop order: from EShL_Base outward along the base-bottom line, down the
                        ' face, back along the Datum bottom to EShL_Sub, then up the shoulder's
                        ' vertical face.
                        pSubStart = points.Add(EShLBase(0), EShLBase(1), "")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "EFL_SubTop")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "EFL_SubBot")
                        pSubEnd = points.Add(EShLSub(0), EShLSub(1), "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubTop
                        fillSubLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubBot
                        fillSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubBot : atpnts(1) = pSubEnd
                        fillSubLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubEnd : atpnts(1) = pSubStart
                        fillSubLinks(3) = links.Add(atpnts, "")
                        fillSubShape = shapes.Add(fillSubLinks, CodesSpecific.Codes.SubBase.Code)
                    Else
                        ESubTop(0) = EBaseEnd(0) - fillSubbaseMaxExt
                        ' Without a shoulder, the top continues the lane slope from the bottom of
                        ' the base extension.
                        ESubTop(1) = EBaseEnd(1) + laneSlopeLeft * fillSubbaseMaxExt
                        If Not CalculateIntersection(ESubTop(0), ESubTop(1), fillSubbaseSlope, ESubBL(0), ESubBL(1), -earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        ' Starts at the lane subbase top corner, which is the same position as the
                        ' base bottom corner.
                        pSubStart = points.Add(ESubTL(0), ESubTL(1), "")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "EFL_SubTop")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "EFL_SubBot")
                        pSubEnd = points.Add(ESubBL(0), ESubBL(1), "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubTop
                        fillSubLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubBot
                        fillSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubBot : atpnts(1) = pSubEnd
                        fillSubLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubEnd : atpnts(1) = pSubStart
                        fillSubLinks(3) = links.Add(atpnts, "")
                        fillSubShape = shapes.Add(fillSubLinks, CodesSpecific.Codes.SubBase.Code)
                    End If
                End If
                Dim EEarthStart(1) As Double
                Dim EDaylight(1) As Double
                Dim EEarthSub(1) As Double
                Dim EEarthBot(1) As Double
                ' The earth section starts at the top of the base extension, else at the shoulder
                ' or lane edge.
                If baseExtended Then
                    EEarthStart(0) = EBaseTop(0) : EEarthStart(1) = EBaseTop(1)
                ElseIf widthToShoulderLeft <> 0 Then
                    EEarthStart(0) = EShL(0) : EEarthStart(1) = EShL(1)
                Else
                    EEarthStart(0) = EBL(0) : EEarthStart(1) = EBL(1)
                End If
                ' When the base is extended, EEarthStart already sits fillBaseMaxExt out, so the
                ' daylight point still ends fillEarthWidth from the shoulder or lane edge.
                ' Example: width 1.5 and slope -0.08 put it 1.5 out and 0.12 lower.
                EDaylight(0) = EEarthStart(0) - (fillEarthWidth - fillBaseMaxExt)
                EDaylight(1) = EEarthStart(1) + fillEarthSlope * (fillEarthWidth - fillBaseMaxExt)
                If subbaseExtended Then
                    ' EEarthSub is the point the earth bottom line passes through: the bottom of
                    ' the subbase extension when one is drawn.
                    EEarthSub(0) = ESubBot(0) : EEarthSub(1) = ESubBot(1)
                ElseIf widthToShoulderLeft <> 0 Then
                    EEarthSub(0) = EShLSub(0) : EEarthSub(1) = EShLSub(1)
                Else
                    EEarthSub(0) = ESubBL(0) : EEarthSub(1) = ESubBL(1)
                End If
                ' The earth face runs from the daylight point at fillEarthDaylightSlope until it
                ' meets the line of the subbase or shoulder-subbase bottom, which gives the foot
                ' of the section. A positive fillEarthDaylightSlope falls going outward on this
                ' side.
                If Not CalculateIntersection(EDaylight(0), EDaylight(1), fillEarthDaylightSlope, EEarthSub(0), EEarthSub(1), -earthSubSlope, EEarthBot(0), EEarthBot(1)) Then
                    Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
                    Return
                End If
                ' With all defaults, the face from the daylight point (-16.9, -0.5515) meets the
                ' bottom line at a foot near (-18.29, -1.95).
                pEarthStart = points.Add(EEarthStart(0), EEarthStart(1), "")
                ' DaylightLink marks where the earth top ends and the face begins.
                pDaylight = points.Add(EDaylight(0), EDaylight(1), "DaylightLink")
                pEarthSub = points.Add(EEarthSub(0), EEarthSub(1), "")
                pEarthSubTop = points.Add(ESubTop(0), ESubTop(1), "")
                pEarthBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "")
                pEarthBot = points.Add(EEarthBot(0), EEarthBot(1), "EFL_EarthBot")
                ' These four points repeat EBaseBot so that the fill branch adds ten earth points,
                ' the same count as the earth section of the cut branch.
                points.Add(EBaseBot(0), EBaseBot(1), "")
                points.Add(EBaseBot(0), EBaseBot(1), "")
                points.Add(EBaseBot(0), EBaseBot(1), "")
                points.Add(EBaseBot(0), EBaseBot(1), "")
                fillEarthLinks = New Link(5) {}
                ' Earth shape: the top and the face are coded Top, the bottom Datum. The inner
                ' side follows the faces of the subbase and base extensions.
                atpnts(0) = pEarthStart : atpnts(1) = pDaylight
                ' Both the earth top and the face are coded Top. In the cut branch only the ground
                ' in front of the face gets Top.
                fillEarthLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                atpnts(0) = pDaylight : atpnts(1) = pEarthBot
                fillEarthLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                atpnts(0) = pEarthSub : atpnts(1) = pEarthBot
                fillEarthLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                atpnts(0) = pEarthSub : atpnts(1) = pEarthSubTop
                fillEarthLinks(3) = links.Add(atpnts, "")
                atpnts(0) = pEarthSubTop : atpnts(1) = pEarthBaseBot
                fillEarthLinks(4) = links.Add(atpnts, "")
                atpnts(0) = pEarthBaseBot : atpnts(1) = pEarthStart
                fillEarthLinks(5) = links.Add(atpnts, "")
                ' The earth shape takes the class's own code string rather than one from
                ' CodesSpecific.
                fillEarthShape = shapes.Add(fillEarthLinks, sCodeSousAccotement)
            Else
                Dim baseExtended As Boolean, subbaseExtended As Boolean, hasDitch As Boolean
                Dim baseExtWidth As Double
                Dim cutBaseLinks() As Link, cutEarthLinks() As Link
                Dim pBaseStart As Point, pBaseTop As Point, pBaseBot As Point, pBaseEnd As Point, pPave2End As Point, pPave1End As Point
                Dim pSubStart As Point, pSubTop As Point, pSubBot As Point, pSubEnd As Point
                Dim pEarthStart As Point, pDitchInTop As Point, pDitchInBot As Point, pDitchOutBot As Point, pDitchOutTop As Point
                Dim pDaylight As Point, pEarthSub As Point, pEarthBot As Point, pEarthSubTop As Point, pEarthBaseBot As Point
                Dim cutBaseShape As Shape, cutEarthShape As Shape, cutSubShape As Shape
                Dim EBaseTop(1) As Double
                Dim EBaseBot(1) As Double
                Dim ESubTop(1) As Double
                Dim ESubBot(1) As Double
                Dim cutSubLinks(3) As Link
                Dim EBaseEnd(1) As Double
                ' As in fill, the subbase extension starts at the shoulder base point or the base
                ' corner until a base extension moves it.
                If widthToShoulderLeft > 0 Then
                    EBaseEnd(0) = EShLBase(0) : EBaseEnd(1) = EShLBase(1)
                Else
                    EBaseEnd(0) = EBaseBL(0) : EBaseEnd(1) = EBaseBL(1)
                End If
                Dim earthSubSlope As Double, topSlope As Double, finishSlope As Double
                ' The inner ditch slope is kept in its own variable because type 0 also uses it as
                ' the finish slope of both extensions.
                Dim innerSlope As Double = cutDitchInnerSlope
                ' The horizontal run of each ditch side is the depth over the side slope.
                ' Defaults: 0.3 / 1.0 = 0.3 for each side.
                Dim innerWidth As Double = tcutDitchDepth / cutDitchInnerSlope
                ' Run of the outer ditch side, 0.3 with the defaults. Both sides of the ditch
                ' share its depth.
                Dim outerWidth As Double = tcutDitchDepth / cutDitchOuterSlope
                ' Type 0 ties the base and subbase extensions to the ditch. The base reaches
                ' cutWidthToDitch, out to the inner top of the ditch, and both faces drop at the
                ' inner slope of the ditch. Other types use the separate cut base and subbase
                ' extension and slope values.
                If cutExtensionType = 0 Then
                    ' With type 0, EBaseTop coincides with D_InTop, since both lie cutWidthToDitch
                    ' out along cutSlopeToDitch. The base face then continues the line of the
                    ' ditch's inner side downward.
                    baseExtWidth = cutWidthToDitch
                    finishSlope = innerSlope
                Else
                    baseExtWidth = cutBaseMaxExt
                    finishSlope = cutBaseSlope
                End If
                baseExtended = False
                ' As in fill, the defaults pass this test: cutWidthToDitch 1.0 + |tan(1.0)| is
                ' well above 0.0001.
                If baseExtWidth + Math.Abs(Math.Tan(1.0 / finishSlope)) > 0.0001 Then
                    baseExtended = True
                    If widthToShoulderLeft > 0 Then
                        EBaseTop(0) = EShL(0) - baseExtWidth
                        ' The top of the base extension runs along cutSlopeToDitch, the same line
                        ' the earth top follows to the ditch.
                        EBaseTop(1) = EShL(1) + cutSlopeToDitch * baseExtWidth
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), finishSlope, EShLBase(0), EShLBase(1), -shoulderSlopeLeft, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        ' Defaults: the top at (-16.4, -0.5115) with a face slope of 1.0 meets the
                        ' shoulder base line near (-16.826, -0.937).
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        pBaseStart = points.Add(EShL(0), EShL(1), "")
                        ' ECL_ codes mark the cut base points on the left.
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "ECL_BaseTop")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "ECL_BaseBot")
                        pBaseEnd = points.Add(EShLBase(0), EShLBase(1), "")
                        ' Two padding points give this branch six points, the same as the branch
                        ' without a shoulder.
                        points.Add(EShLBase(0), EShLBase(1), "")
                        points.Add(EShLBase(0), EShLBase(1), "")
                        cutBaseLinks = New Link(3) {}
                        atpnts(0) = pBaseStart : atpnts(1) = pBaseTop
                        cutBaseLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseBot
                        cutBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseEnd
                        cutBaseLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseEnd : atpnts(1) = pBaseStart
                        cutBaseLinks(3) = links.Add(atpnts, "")
                        cutBaseShape = shapes.Add(cutBaseLinks, CodesSpecific.Codes.Base.Code)
                    Else
                        EBaseTop(0) = EBL(0) - baseExtWidth
                        EBaseTop(1) = EBL(1) + cutSlopeToDitch * baseExtWidth
                        ' Without a shoulder, the base bottom line follows the lane slope from the
                        ' base corner.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), finishSlope, EBaseBL(0), EBaseBL(1), -laneSlopeLeft, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        pBaseStart = points.Add(EBL(0), EBL(1), "")
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "ECL_BaseTop")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "ECL_BaseBot")
                        pBaseEnd = points.Add(EBaseBL(0), EBaseBL(1), "")
                        pPave2End = points.Add(EPave2BL(0), EPave2BL(1), "")
                        pPave1End = points.Add(EPave1TL(0), EPave1TL(1), "")
                        cutBaseLinks = New Link(5) {}
                        atpnts(0) = pBaseStart : atpnts(1) = pBaseTop
                        cutBaseLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseBot
                        cutBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseEnd
                        cutBaseLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseEnd : atpnts(1) = pPave2End
                        cutBaseLinks(3) = links.Add(atpnts, "")
                        atpnts(0) = pPave2End : atpnts(1) = pPave1End
                        cutBaseLinks(4) = links.Add(atpnts, "")
                        atpnts(0) = pPave1End : atpnts(1) = pBaseStart
                        cutBaseLinks(5) = links.Add(atpnts, "")
                        cutBaseShape = shapes.Add(cutBaseLinks, CodesSpecific.Codes.Base.Code)
                    End If
                End If
                ' topSlope continues the subbase extension top. earthSubSlope is the bottom line
                ' that the extension face and the earth face meet.
                If widthToShoulderLeft <> 0 Then
                    topSlope = shoulderSlopeLeft
                    earthSubSlope = shoulderSubSlopeLeft
                Else
                    topSlope = laneSlopeLeft
                    earthSubSlope = subbaseSlopeLeft
                End If
                subbaseExtended = False
                ' Type 0 always extends the subbase. Its top then starts at the bottom of the base
                ' extension, with no extra width.
                If cutExtensionType = 0 Or cutBaseMaxExt + Math.Abs(Math.Tan(1.0 / cutBaseSlope)) + cutSubbaseMaxExt + Math.Abs(Math.Tan(1.0 / cutSubbaseSlope)) > 0.0001 Then
                    subbaseExtended = True
                    If widthToShoulderLeft > 0 Then
                        If cutExtensionType = 0 Then
                            ' Type 0 adds no width, so the subbase face starts where the base face
                            ' ended and continues its line at the inner ditch slope.
                            ESubTop(0) = EBaseEnd(0) : ESubTop(1) = EBaseEnd(1)
                        Else
                            ESubTop(0) = EBaseEnd(0) - cutSubbaseMaxExt
                            ' Other types first step cutSubbaseMaxExt outward along topSlope.
                            ESubTop(1) = EBaseEnd(1) + topSlope * cutSubbaseMaxExt
                        End If
                        If cutExtensionType = 0 Then
                            ' Type 0 uses the inner ditch slope for the subbase face; other types
                            ' use cutSubbaseSlope. Either way, the bottom slope is negated for
                            ' this side.
                            If Not CalculateIntersection(ESubTop(0), ESubTop(1), innerSlope, EShLSub(0), EShLSub(1), -earthSubSlope, ESubBot(0), ESubBot(1)) Then
                                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                                Return
                            End If
                        ElseIf Not CalculateIntersection(ESubTop(0), ESubTop(1), cutSubbaseSlope, EShLSub(0), EShLSub(1), -earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        ' Same outline as the fill subbase, with ECL_ codes.
                        pSubStart = points.Add(EShLBase(0), EShLBase(1), "")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "ECL_SubTop")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "ECL_SubBot")
                        pSubEnd = points.Add(EShLSub(0), EShLSub(1), "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubTop
                        cutSubLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubBot
                        cutSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubBot : atpnts(1) = pSubEnd
                        cutSubLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubEnd : atpnts(1) = pSubStart
                        cutSubLinks(3) = links.Add(atpnts, "")
                        cutSubShape = shapes.Add(cutSubLinks, CodesSpecific.Codes.SubBase.Code)
                    Else
                        If cutExtensionType = 0 Then
                            ESubTop(0) = EBaseEnd(0) : ESubTop(1) = EBaseEnd(1)
                        Else
                            ESubTop(0) = EBaseEnd(0) - cutSubbaseMaxExt
                            ESubTop(1) = EBaseEnd(1) + topSlope * cutSubbaseMaxExt
                        End If
                        If cutExtensionType = 0 Then
                            If Not CalculateIntersection(ESubTop(0), ESubTop(1), innerSlope, ESubBL(0), ESubBL(1), -earthSubSlope, ESubBot(0), ESubBot(1)) Then
                                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                                Return
                            End If
                        ElseIf Not CalculateIntersection(ESubTop(0), ESubTop(1), cutSubbaseSlope, ESubBL(0), ESubBL(1), -earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        ' Without a shoulder, the outline starts at the lane subbase top corner.
                        pSubStart = points.Add(ESubTL(0), ESubTL(1), "")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "ECL_SubTop")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "ECL_SubBot")
                        pSubEnd = points.Add(ESubBL(0), ESubBL(1), "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubTop
                        cutSubLinks(0) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubBot
                        cutSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubBot : atpnts(1) = pSubEnd
                        cutSubLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubEnd : atpnts(1) = pSubStart
                        cutSubLinks(3) = links.Add(atpnts, "")
                        cutSubShape = shapes.Add(cutSubLinks, CodesSpecific.Codes.SubBase.Code)
                    End If
                End If
                Dim EEarthStart(1) As Double
                Dim EDitchInTop(1) As Double
                Dim EDitchInBot(1) As Double
                Dim EDitchOutBot(1) As Double
                Dim EDitchOutTop(1) As Double
                Dim EDaylight(1) As Double
                Dim EEarthSub(1) As Double
                Dim EEarthBot(1) As Double
                If baseExtended Then
                    EEarthStart(0) = EBaseTop(0) : EEarthStart(1) = EBaseTop(1)
                ElseIf widthToShoulderLeft <> 0 Then
                    EEarthStart(0) = EShL(0) : EEarthStart(1) = EShL(1)
                Else
                    EEarthStart(0) = EBL(0) : EEarthStart(1) = EBL(1)
                End If
                ' The inner top of the ditch lies cutWidthToDitch beyond the shoulder or lane
                ' edge, on cutSlopeToDitch.
                If widthToShoulderLeft <> 0 Then
                    EDitchInTop(0) = EShL(0) - cutWidthToDitch
                    EDitchInTop(1) = EShL(1) + cutSlopeToDitch * cutWidthToDitch
                Else
                    EDitchInTop(0) = EBL(0) - cutWidthToDitch
                    EDitchInTop(1) = EBL(1) + cutSlopeToDitch * cutWidthToDitch
                End If
                ' Ditch profile with the defaults, starting from a shoulder edge at -15.4: inner
                ' top at -16.4, 0.08 lower; inner bottom at -16.7, a further 0.3 lower; outer
                ' bottom the same point, since the base width is 0; outer top at -17.0, level with
                ' the inner top; daylight at -17.5, 0.025 higher.
                EDitchInBot(0) = EDitchInTop(0) - innerWidth
                EDitchInBot(1) = EDitchInTop(1) - tcutDitchDepth
                ' The bottom is flat only when cutDitchBaseWidth is above 0. With 0, both bottom
                ' points coincide and the ditch is V-shaped.
                EDitchOutBot(0) = EDitchInBot(0) - cutDitchBaseWidth
                EDitchOutBot(1) = EDitchInBot(1)
                EDitchOutTop(0) = EDitchOutBot(0) - outerWidth
                ' The outer top is level with the inner top, whatever the two side slopes are.
                EDitchOutTop(1) = EDitchInTop(1)
                EDaylight(0) = EDitchOutTop(0) - cutWidthFromDitch
                EDaylight(1) = EDitchOutTop(1) + cutSlopeFromDitch * cutWidthFromDitch
                If subbaseExtended Then
                    EEarthSub(0) = ESubBot(0) : EEarthSub(1) = ESubBot(1)
                ElseIf widthToShoulderLeft <> 0 Then
                    EEarthSub(0) = EShLSub(0) : EEarthSub(1) = EShLSub(1)
                Else
                    EEarthSub(0) = ESubBL(0) : EEarthSub(1) = ESubBL(1)
                End If
                ' Cut takes the opposite sign from fill. The face rises going outward from the
                ' daylight point, so traced back inward it descends until it meets the
                ' subbase-bottom line.
                If Not CalculateIntersection(EDaylight(0), EDaylight(1), -cutEarthDaylightSlope, EEarthSub(0), EEarthSub(1), -earthSubSlope, EEarthBot(0), EEarthBot(1)) Then
                    Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
                    Return
                End If
                ' A ditch exists only when its opening is wider than 0.0001; a depth of 0 with a
                ' base width of 0 gives none.
                If Math.Abs(EDitchInTop(0) - EDitchOutTop(0)) > 0.0001 Then
                    ' Includes any opening of 0.0001 or more. A depth of 0 with a base width of 0
                    ' gives no ditch.
                    hasDitch = True
                Else
                    hasDitch = False
                End If
                pDitchInBot = Nothing
                pDitchOutBot = Nothing
                ' The ten earth points follow in a fixed order: start, inner top, two bottoms,
                ' outer top, daylight, subbase point, foot, subbase top, base bottom.
                pEarthStart = points.Add(EEarthStart(0), EEarthStart(1), "")
                pDitchInTop = points.Add(EDitchInTop(0), EDitchInTop(1), "D_InTop")
                If hasDitch Then
                    ' D_ codes mark the four ditch corners.
                    pDitchInBot = points.Add(EDitchInBot(0), EDitchInBot(1), "D_InBot")
                    pDitchOutBot = points.Add(EDitchOutBot(0), EDitchOutBot(1), "D_OutBot")
                Else
                    ' Without a ditch the two bottom points still exist, collapsed onto the inner
                    ' top and uncoded, so this branch always adds ten earth points.
                    pDitchInBot = points.Add(EDitchInTop(0), EDitchInTop(1), "")
                    pDitchOutBot = points.Add(EDitchInTop(0), EDitchInTop(1), "")
                End If
                pDitchOutTop = points.Add(EDitchOutTop(0), EDitchOutTop(1), "D_OutTop")
                pDaylight = points.Add(EDaylight(0), EDaylight(1), "DaylightLink")
                pEarthSub = points.Add(EEarthSub(0), EEarthSub(1), "")
                pEarthBot = points.Add(EEarthBot(0), EEarthBot(1), "ECL_EarthBot")
                pEarthSubTop = points.Add(ESubTop(0), ESubTop(1), "")
                pEarthBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "")
                ' Slots 0 to 9 belong to the earth shape, and 10 and 11 to the links added after
                ' it. Slots 1 to 3 are filled only when their links are drawn.
                cutEarthLinks = New Link(11) {}
                atpnts(0) = pEarthStart : atpnts(1) = pDitchInTop
                ' Earth top from the start point to the ditch, coded Top.
                cutEarthLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                If hasDitch Then
                    atpnts(0) = pDitchInTop : atpnts(1) = pDitchInBot
                    cutEarthLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                End If
                ' The flowline link is drawn only for a flat-bottomed ditch.
                If cutDitchBaseWidth > 0.0 Then
                    atpnts(0) = pDitchInBot : atpnts(1) = pDitchOutBot
                    ' Ditch bottom coded FlowlineDitch.
                    cutEarthLinks(2) = links.Add(atpnts, CodesSpecific.Codes.FlowlineDitch.Code)
                End If
                If hasDitch Then
                    atpnts(0) = pDitchOutBot : atpnts(1) = pDitchOutTop
                    cutEarthLinks(3) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                End If
                atpnts(0) = pDitchOutTop : atpnts(1) = pDaylight
                ' Ground from the outer ditch top to daylight, coded Top.
                cutEarthLinks(4) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                atpnts(0) = pDaylight : atpnts(1) = pEarthBot
                ' In cut, the face from daylight to the foot is coded Datum; in fill the face is
                ' coded Top.
                cutEarthLinks(5) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                atpnts(0) = pEarthBot : atpnts(1) = pEarthSub
                ' From the foot back to the subbase point along the subbase-bottom line, coded
                ' Datum.
                cutEarthLinks(6) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                atpnts(0) = pEarthSub : atpnts(1) = pEarthSubTop
                ' The inner side of the earth shape runs up the subbase face, along to the base
                ' bottom and up the base face to the start.
                cutEarthLinks(7) = links.Add(atpnts, "")
                atpnts(0) = pEarthSubTop : atpnts(1) = pEarthBaseBot
                cutEarthLinks(8) = links.Add(atpnts, "")
                atpnts(0) = pEarthBaseBot : atpnts(1) = pEarthStart
                cutEarthLinks(9) = links.Add(atpnts, "")
                ' The earth shape carries the class's own code string.
                cutEarthShape = shapes.Add(cutEarthLinks, sCodeSousAccotement)
                If hasDitch Then
                    ' After the shape, a plain link and a Ditch-coded link spanning the opening
                    ' from the inner to the outer top are added.
                    atpnts(0) = pEarthStart : atpnts(1) = pDitchInTop
                    ' A second, uncoded link over the same span as the earth top from the start to
                    ' the ditch.
                    cutEarthLinks(10) = links.Add(atpnts, "")
                    atpnts(0) = pDitchInTop : atpnts(1) = pDitchOutTop
                    ' Ditch-coded link straight across the opening, at the level of the two ditch
                    ' tops.
                    cutEarthLinks(11) = links.Add(atpnts, CodesSpecific.Codes.Ditch.Code)
                End If
            End If
        End If

        ' Right cut or fill
        If cutOrFillRight = 0 Then
            ' Right placeholder block: 20 points, like the left block, at EShR and EShRBase.
            Dim EDumSh(1) As Double
            EDumSh(0) = EShR(0) : EDumSh(1) = EShR(1)
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            points.Add(EDumSh(0), EDumSh(1), "")
            Dim EDumSub(1) As Double
            Dim EDumBase(1) As Double
            EDumBase(0) = EShRBase(0) : EDumBase(1) = EShRBase(1)
            points.Add(EDumBase(0), EDumBase(1), "")
            points.Add(EDumBase(0), EDumBase(1), "")
            points.Add(EDumBase(0), EDumBase(1), "")
            points.Add(EDumBase(0), EDumBase(1), "")
            EDumSub(0) = EDumBase(0) : EDumSub(1) = EDumBase(1)
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
            points.Add(EDumSub(0), EDumSub(1), "")
        End If

        If cutOrFillRight = 1 Then
            ' Declared locally here, whereas the left side uses the method-level isFillLeft.
            Dim isFillRight As Boolean
            ' In Layout mode the right side defaults to fill, since defCutOrFillRightLayout is 1.
            If corridorState.Mode = CorridorMode.Layout Then
                isFillRight = cutOrFillRightLayout <> 0
            ElseIf Not surfaceOK Then
                isFillRight = True
            Else
                ' The same surface test as on the left, at the right edge point.
                Dim edgePoint As New PointInMem
                edgePoint.Station = orgPoint.Station
                edgePoint.Offset = edgePointRight.Offset
                edgePoint.Elevation = orgPoint.Elevation + edgePointRight.Elevation
                isFillRight = corridorState.IsAboveSurface(surfaceId, AlignmentId, edgePoint, fillMinHeight)
            End If

            If isFillRight Then
                Dim baseExtended As Boolean, subbaseExtended As Boolean
                Dim fillBaseLinks() As Link, fillEarthLinks() As Link
                Dim pBaseStart As Point, pBaseTop As Point, pBaseBot As Point, pBaseEnd As Point, pPave2End As Point, pPave1End As Point
                Dim pSubStart As Point, pSubTop As Point, pSubBot As Point, pSubEnd As Point
                Dim pEarthStart As Point, pDaylight As Point, pEarthSub As Point, pEarthSubTop As Point, pEarthBaseBot As Point, pEarthBot As Point
                Dim fillBaseShape As Shape, fillEarthShape As Shape, fillSubShape As Shape
                Dim EBaseTop(1) As Double
                Dim EBaseBot(1) As Double
                Dim ESubTop(1) As Double
                Dim ESubBot(1) As Double
                Dim fillSubLinks(3) As Link
                Dim EBaseEnd(1) As Double
                If widthToShoulderRight > 0 Then
                    EBaseEnd(0) = EShRBase(0) : EBaseEnd(1) = EShRBase(1)
                Else
                    EBaseEnd(0) = EBaseBR(0) : EBaseEnd(1) = EBaseBR(1)
                End If
                baseExtended = False
                If fillBaseMaxExt + Math.Abs(Math.Tan(1.0 / fillBaseSlope)) > 0.0001 Then
                    baseExtended = True
                    If widthToShoulderRight > 0 Then
                        ' Mirror of the left side: the extension top moves to increasing offset.
                        EBaseTop(0) = EShR(0) + fillBaseMaxExt
                        EBaseTop(1) = EShR(1) + fillEarthSlope * fillBaseMaxExt
                        ' This mirrors the left side. Outward is increasing offset here, so the
                        ' finish slope is negated to fall outward and the shoulder slope is passed
                        ' unchanged.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), -fillBaseSlope, EShRBase(0), EShRBase(1), shoulderSlopeRight, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        ' The default result mirrors the left side, at about (15.867, -0.899).
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        ' The right points are added in the reverse order of the left, base end
                        ' first. There are still six of them.
                        pBaseEnd = points.Add(EShRBase(0), EShRBase(1), "")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "EFR_BaseBot")
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "EFR_BaseTop")
                        pBaseStart = points.Add(EShR(0), EShR(1), "")
                        points.Add(EShR(0), EShR(1), "")
                        points.Add(EShR(0), EShR(1), "")
                        fillBaseLinks = New Link(3) {}
                        atpnts(0) = pBaseEnd : atpnts(1) = pBaseBot
                        ' On this side the Base-coded bottom is the first link of the loop.
                        fillBaseLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseTop
                        fillBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseStart
                        fillBaseLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pBaseStart : atpnts(1) = pBaseEnd
                        fillBaseLinks(3) = links.Add(atpnts, "")
                        fillBaseShape = shapes.Add(fillBaseLinks, CodesSpecific.Codes.Base.Code)
                    Else
                        EBaseTop(0) = EBR(0) + fillBaseMaxExt
                        EBaseTop(1) = EBR(1) + fillEarthSlope * fillBaseMaxExt
                        ' Without a shoulder, the right lane slope is passed unchanged, the mirror
                        ' of the left sign.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), -fillBaseSlope, EBaseBR(0), EBaseBR(1), laneSlopeRight, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        pBaseEnd = points.Add(EBaseBR(0), EBaseBR(1), "")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "EFR_BaseBot")
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "EFR_BaseTop")
                        pBaseStart = points.Add(EBR(0), EBR(1), "")
                        ' The pavement corners close the shape in the order pave 1 then pave 2,
                        ' the reverse of the left.
                        pPave1End = points.Add(EPave1TR(0), EPave1TR(1), "")
                        pPave2End = points.Add(EPave2BR(0), EPave2BR(1), "")
                        fillBaseLinks = New Link(5) {}
                        atpnts(0) = pBaseEnd : atpnts(1) = pBaseBot
                        fillBaseLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseTop
                        fillBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseStart
                        fillBaseLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pBaseStart : atpnts(1) = pPave1End
                        fillBaseLinks(3) = links.Add(atpnts, "")
                        atpnts(0) = pPave1End : atpnts(1) = pPave2End
                        fillBaseLinks(4) = links.Add(atpnts, "")
                        atpnts(0) = pPave2End : atpnts(1) = pBaseEnd
                        fillBaseLinks(5) = links.Add(atpnts, "")
                        fillBaseShape = shapes.Add(fillBaseLinks, CodesSpecific.Codes.Base.Code)
                    End If
                End If
                Dim earthSubSlope As Double
                If widthToShoulderRight <> 0 Then
                    earthSubSlope = shoulderSubSlopeRight
                Else
                    earthSubSlope = subbaseSlopeRight
                End If
                subbaseExtended = False
                If fillBaseMaxExt + Math.Abs(Math.Tan(1.0 / fillBaseSlope)) + fillSubbaseMaxExt + Math.Abs(Math.Tan(1.0 / fillSubbaseSlope)) > 0.0001 Then
                    subbaseExtended = True
                    If widthToShoulderRight > 0 Then
                        ' Defaults give about (16.067, -0.907), mirroring the left side.
                        ESubTop(0) = EBaseEnd(0) + fillSubbaseMaxExt
                        ESubTop(1) = EBaseEnd(1) + shoulderSlopeRight * fillSubbaseMaxExt
                        ' The face slope is negated and earthSubSlope passed unchanged: the mirror
                        ' of the left signs.
                        If Not CalculateIntersection(ESubTop(0), ESubTop(1), -fillSubbaseSlope, EShRSub(0), EShRSub(1), earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        ' Reverse order of the left: end, bottom, top, start.
                        pSubEnd = points.Add(EShRSub(0), EShRSub(1), "")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "EFR_SubBot")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "EFR_SubTop")
                        pSubStart = points.Add(EShRBase(0), EShRBase(1), "")
                        atpnts(0) = pSubEnd : atpnts(1) = pSubBot
                        fillSubLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubBot : atpnts(1) = pSubTop
                        fillSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubStart
                        fillSubLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubEnd
                        fillSubLinks(3) = links.Add(atpnts, "")
                        fillSubShape = shapes.Add(fillSubLinks, CodesSpecific.Codes.SubBase.Code)
                    Else
                        ESubTop(0) = EBaseEnd(0) + fillSubbaseMaxExt
                        ' Without a shoulder, the top continues the right lane slope.
                        ESubTop(1) = EBaseEnd(1) + laneSlopeRight * fillSubbaseMaxExt
                        If Not CalculateIntersection(ESubTop(0), ESubTop(1), -fillSubbaseSlope, ESubBR(0), ESubBR(1), earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Fill SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        pSubEnd = points.Add(ESubBR(0), ESubBR(1), "")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "EFR_SubBot")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "EFR_SubTop")
                        ' Starts at the right subbase top corner, the same position as the right
                        ' base bottom corner.
                        pSubStart = points.Add(ESubTR(0), ESubTR(1), "")
                        atpnts(0) = pSubEnd : atpnts(1) = pSubBot
                        fillSubLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubBot : atpnts(1) = pSubTop
                        fillSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubStart
                        fillSubLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubEnd
                        fillSubLinks(3) = links.Add(atpnts, "")
                        fillSubShape = shapes.Add(fillSubLinks, CodesSpecific.Codes.SubBase.Code)
                    End If
                End If
                Dim EEarthStart(1) As Double
                Dim EDaylight(1) As Double
                Dim EEarthSub(1) As Double
                Dim EEarthBot(1) As Double
                If baseExtended Then
                    EEarthStart(0) = EBaseTop(0) : EEarthStart(1) = EBaseTop(1)
                ElseIf widthToShoulderRight <> 0 Then
                    EEarthStart(0) = EShR(0) : EEarthStart(1) = EShR(1)
                Else
                    EEarthStart(0) = EBR(0) : EEarthStart(1) = EBR(1)
                End If
                ' The daylight point lies at increasing offset on this side, fillEarthWidth from
                ' the edge when the base is extended.
                EDaylight(0) = EEarthStart(0) + (fillEarthWidth - fillBaseMaxExt)
                EDaylight(1) = EEarthStart(1) + fillEarthSlope * (fillEarthWidth - fillBaseMaxExt)
                If subbaseExtended Then
                    EEarthSub(0) = ESubBot(0) : EEarthSub(1) = ESubBot(1)
                ElseIf widthToShoulderRight <> 0 Then
                    EEarthSub(0) = EShRSub(0) : EEarthSub(1) = EShRSub(1)
                Else
                    EEarthSub(0) = ESubBR(0) : EEarthSub(1) = ESubBR(1)
                End If
                ' The right face takes -fillEarthDaylightSlope and an unchanged earthSubSlope, the
                ' mirror of the left signs.
                If Not CalculateIntersection(EDaylight(0), EDaylight(1), -fillEarthDaylightSlope, EEarthSub(0), EEarthSub(1), earthSubSlope, EEarthBot(0), EEarthBot(1)) Then
                    Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
                    Return
                End If
                pEarthStart = points.Add(EEarthStart(0), EEarthStart(1), "")
                pDaylight = points.Add(EDaylight(0), EDaylight(1), "DaylightLink")
                pEarthSub = points.Add(EEarthSub(0), EEarthSub(1), "")
                pEarthSubTop = points.Add(ESubTop(0), ESubTop(1), "")
                pEarthBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "")
                ' Foot coded EFR_EarthBot. With all defaults it mirrors the left foot, near
                ' (18.29, -1.95).
                pEarthBot = points.Add(EEarthBot(0), EEarthBot(1), "EFR_EarthBot")
                ' Padding brings the earth section to ten points, as on the left.
                points.Add(EBaseBot(0), EBaseBot(1), "")
                points.Add(EBaseBot(0), EBaseBot(1), "")
                points.Add(EBaseBot(0), EBaseBot(1), "")
                points.Add(EBaseBot(0), EBaseBot(1), "")
                fillEarthLinks = New Link(5) {}
                atpnts(0) = pEarthStart : atpnts(1) = pDaylight
                fillEarthLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                atpnts(0) = pDaylight : atpnts(1) = pEarthBot
                fillEarthLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                atpnts(0) = pEarthBot : atpnts(1) = pEarthSub
                fillEarthLinks(2) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                atpnts(0) = pEarthSub : atpnts(1) = pEarthSubTop
                fillEarthLinks(3) = links.Add(atpnts, "")
                atpnts(0) = pEarthSubTop : atpnts(1) = pEarthBaseBot
                fillEarthLinks(4) = links.Add(atpnts, "")
                atpnts(0) = pEarthBaseBot : atpnts(1) = pEarthStart
                fillEarthLinks(5) = links.Add(atpnts, "")
                ' The fill earth shape carries the class's own code string, as on the left.
                fillEarthShape = shapes.Add(fillEarthLinks, sCodeSousAccotement)
            Else
                Dim baseExtended As Boolean, subbaseExtended As Boolean, hasDitch As Boolean
                Dim baseExtWidth As Double
                Dim cutBaseLinks() As Link, cutEarthLinks() As Link
                Dim pBaseStart As Point, pBaseTop As Point, pBaseBot As Point, pBaseEnd As Point, pPave2End As Point, pPave1End As Point
                Dim pSubStart As Point, pSubTop As Point, pSubBot As Point, pSubEnd As Point
                Dim pEarthStart As Point, pDitchInTop As Point, pDitchInBot As Point, pDitchOutBot As Point, pDitchOutTop As Point
                Dim pDaylight As Point, pEarthSub As Point, pEarthBot As Point, pEarthSubTop As Point, pEarthBaseBot As Point
                Dim cutBaseShape As Shape, cutEarthShape As Shape, cutSubShape As Shape
                Dim EBaseTop(1) As Double
                Dim EBaseBot(1) As Double
                Dim ESubTop(1) As Double
                Dim ESubBot(1) As Double
                Dim cutSubLinks(3) As Link
                Dim EBaseEnd(1) As Double
                If widthToShoulderRight > 0 Then
                    EBaseEnd(0) = EShRBase(0) : EBaseEnd(1) = EShRBase(1)
                Else
                    EBaseEnd(0) = EBaseBR(0) : EBaseEnd(1) = EBaseBR(1)
                End If
                Dim earthSubSlope As Double, topSlope As Double, finishSlope As Double
                Dim innerSlope As Double = cutDitchInnerSlope
                Dim innerWidth As Double = tcutDitchDepth / cutDitchInnerSlope
                Dim outerWidth As Double = tcutDitchDepth / cutDitchOuterSlope
                ' The same type rules as in the left cut.
                If cutExtensionType = 0 Then
                    baseExtWidth = cutWidthToDitch
                    finishSlope = innerSlope
                Else
                    baseExtWidth = cutBaseMaxExt
                    finishSlope = cutBaseSlope
                End If
                baseExtended = False
                If baseExtWidth + Math.Abs(Math.Tan(1.0 / finishSlope)) > 0.0001 Then
                    baseExtended = True
                    If widthToShoulderRight > 0 Then
                        EBaseTop(0) = EShR(0) + baseExtWidth
                        EBaseTop(1) = EShR(1) + cutSlopeToDitch * baseExtWidth
                        ' Right-side cut base: the finish slope is negated and the shoulder slope
                        ' passed unchanged, mirroring the left.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), -finishSlope, EShRBase(0), EShRBase(1), shoulderSlopeRight, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        ' The defaults mirror the left, at about (16.826, -0.937).
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        ' Reverse order of the left cut: base end, bottom, top, start, then two
                        ' padding points.
                        pBaseEnd = points.Add(EShRBase(0), EShRBase(1), "")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "ECR_BaseBot")
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "ECR_BaseTop")
                        pBaseStart = points.Add(EShR(0), EShR(1), "")
                        points.Add(EShR(0), EShR(1), "")
                        points.Add(EShR(0), EShR(1), "")
                        cutBaseLinks = New Link(3) {}
                        atpnts(0) = pBaseEnd : atpnts(1) = pBaseBot
                        cutBaseLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseTop
                        cutBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseStart
                        cutBaseLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pBaseStart : atpnts(1) = pBaseEnd
                        cutBaseLinks(3) = links.Add(atpnts, "")
                        cutBaseShape = shapes.Add(cutBaseLinks, CodesSpecific.Codes.Base.Code)
                    Else
                        EBaseTop(0) = EBR(0) + baseExtWidth
                        EBaseTop(1) = EBR(1) + cutSlopeToDitch * baseExtWidth
                        ' Without a shoulder, the right lane slope is passed unchanged.
                        If Not CalculateIntersection(EBaseTop(0), EBaseTop(1), -finishSlope, EBaseBR(0), EBaseBR(1), laneSlopeRight, EBaseBot(0), EBaseBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut Base Finish Slope is Parallel to Base Slope", "EastWestMtwy")
                            Return
                        End If
                        EBaseEnd(0) = EBaseBot(0) : EBaseEnd(1) = EBaseBot(1)
                        pBaseEnd = points.Add(EBaseBR(0), EBaseBR(1), "")
                        pBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "ECR_BaseBot")
                        pBaseTop = points.Add(EBaseTop(0), EBaseTop(1), "ECR_BaseTop")
                        pBaseStart = points.Add(EBR(0), EBR(1), "")
                        pPave1End = points.Add(EPave1TR(0), EPave1TR(1), "")
                        pPave2End = points.Add(EPave2BR(0), EPave2BR(1), "")
                        cutBaseLinks = New Link(5) {}
                        atpnts(0) = pBaseEnd : atpnts(1) = pBaseBot
                        cutBaseLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Base.Code)
                        atpnts(0) = pBaseBot : atpnts(1) = pBaseTop
                        cutBaseLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pBaseTop : atpnts(1) = pBaseStart
                        cutBaseLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pBaseStart : atpnts(1) = pPave1End
                        cutBaseLinks(3) = links.Add(atpnts, "")
                        atpnts(0) = pPave1End : atpnts(1) = pPave2End
                        cutBaseLinks(4) = links.Add(atpnts, "")
                        atpnts(0) = pPave2End : atpnts(1) = pBaseEnd
                        cutBaseLinks(5) = links.Add(atpnts, "")
                        cutBaseShape = shapes.Add(cutBaseLinks, CodesSpecific.Codes.Base.Code)
                    End If
                End If
                If widthToShoulderRight <> 0 Then
                    topSlope = shoulderSlopeRight
                    earthSubSlope = shoulderSubSlopeRight
                Else
                    topSlope = laneSlopeRight
                    earthSubSlope = subbaseSlopeRight
                End If
                subbaseExtended = False
                ' Type 0 always extends the subbase, as on the left.
                If cutExtensionType = 0 Or cutBaseMaxExt + Math.Abs(Math.Tan(1.0 / cutBaseSlope)) + cutSubbaseMaxExt + Math.Abs(Math.Tan(1.0 / cutSubbaseSlope)) > 0.0001 Then
                    subbaseExtended = True
                    If widthToShoulderRight > 0 Then
                        If cutExtensionType = 0 Then
                            ESubTop(0) = EBaseEnd(0) : ESubTop(1) = EBaseEnd(1)
                        Else
                            ESubTop(0) = EBaseEnd(0) + cutSubbaseMaxExt
                            ESubTop(1) = EBaseEnd(1) + topSlope * cutSubbaseMaxExt
                        End If
                        If cutExtensionType = 0 Then
                            ' Right signs: the face slope is negated and the bottom slope passed
                            ' unchanged.
                            If Not CalculateIntersection(ESubTop(0), ESubTop(1), -innerSlope, EShRSub(0), EShRSub(1), earthSubSlope, ESubBot(0), ESubBot(1)) Then
                                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                                Return
                            End If
                        ElseIf Not CalculateIntersection(ESubTop(0), ESubTop(1), -cutSubbaseSlope, EShRSub(0), EShRSub(1), earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        ' ECR_ codes mark the right cut subbase points, which are added in reverse
                        ' order as in the right fill.
                        pSubEnd = points.Add(EShRSub(0), EShRSub(1), "")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "ECR_SubBot")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "ECR_SubTop")
                        pSubStart = points.Add(EShRBase(0), EShRBase(1), "")
                        atpnts(0) = pSubEnd : atpnts(1) = pSubBot
                        cutSubLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubBot : atpnts(1) = pSubTop
                        cutSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubStart
                        cutSubLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubEnd
                        cutSubLinks(3) = links.Add(atpnts, "")
                        cutSubShape = shapes.Add(cutSubLinks, CodesSpecific.Codes.SubBase.Code)
                    Else
                        If cutExtensionType = 0 Then
                            ESubTop(0) = EBaseEnd(0) : ESubTop(1) = EBaseEnd(1)
                        Else
                            ESubTop(0) = EBaseEnd(0) + cutSubbaseMaxExt
                            ESubTop(1) = EBaseEnd(1) + topSlope * cutSubbaseMaxExt
                        End If
                        If cutExtensionType = 0 Then
                            If Not CalculateIntersection(ESubTop(0), ESubTop(1), -innerSlope, ESubBR(0), ESubBR(1), earthSubSlope, ESubBot(0), ESubBot(1)) Then
                                Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                                Return
                            End If
                        ElseIf Not CalculateIntersection(ESubTop(0), ESubTop(1), -cutSubbaseSlope, ESubBR(0), ESubBR(1), earthSubSlope, ESubBot(0), ESubBot(1)) Then
                            Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Cut SubBase Finish Slope is Parallel to SubBase Slope", "EastWestMtwy")
                            Return
                        End If
                        pSubEnd = points.Add(ESubBR(0), ESubBR(1), "")
                        pSubBot = points.Add(ESubBot(0), ESubBot(1), "ECR_SubBot")
                        pSubTop = points.Add(ESubTop(0), ESubTop(1), "ECR_SubTop")
                        pSubStart = points.Add(ESubTR(0), ESubTR(1), "")
                        atpnts(0) = pSubEnd : atpnts(1) = pSubBot
                        cutSubLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                        atpnts(0) = pSubBot : atpnts(1) = pSubTop
                        cutSubLinks(1) = links.Add(atpnts, "")
                        atpnts(0) = pSubTop : atpnts(1) = pSubStart
                        cutSubLinks(2) = links.Add(atpnts, "")
                        atpnts(0) = pSubStart : atpnts(1) = pSubEnd
                        cutSubLinks(3) = links.Add(atpnts, "")
                        cutSubShape = shapes.Add(cutSubLinks, CodesSpecific.Codes.SubBase.Code)
                    End If
                End If
                Dim EEarthStart(1) As Double
                Dim EDitchInTop(1) As Double
                Dim EDitchInBot(1) As Double
                Dim EDitchOutBot(1) As Double
                Dim EDitchOutTop(1) As Double
                Dim EDaylight(1) As Double
                Dim EEarthSub(1) As Double
                Dim EEarthBot(1) As Double
                If baseExtended Then
                    EEarthStart(0) = EBaseTop(0) : EEarthStart(1) = EBaseTop(1)
                ElseIf widthToShoulderRight <> 0 Then
                    EEarthStart(0) = EShR(0) : EEarthStart(1) = EShR(1)
                Else
                    EEarthStart(0) = EBR(0) : EEarthStart(1) = EBR(1)
                End If
                If widthToShoulderRight <> 0 Then
                    ' On this side the ditch and daylight points step toward increasing offset.
                    EDitchInTop(0) = EShR(0) + cutWidthToDitch
                    EDitchInTop(1) = EShR(1) + cutSlopeToDitch * cutWidthToDitch
                Else
                    EDitchInTop(0) = EBR(0) + cutWidthToDitch
                    EDitchInTop(1) = EBR(1) + cutSlopeToDitch * cutWidthToDitch
                End If
                ' Default right ditch, from a shoulder edge at 15.4: inner top at 16.4, bottom at
                ' 16.7, outer top at 17.0, daylight at 17.5.
                EDitchInBot(0) = EDitchInTop(0) + innerWidth
                EDitchInBot(1) = EDitchInTop(1) - tcutDitchDepth
                EDitchOutBot(0) = EDitchInBot(0) + cutDitchBaseWidth
                EDitchOutBot(1) = EDitchInBot(1)
                EDitchOutTop(0) = EDitchOutBot(0) + outerWidth
                EDitchOutTop(1) = EDitchInTop(1)
                EDaylight(0) = EDitchOutTop(0) + cutWidthFromDitch
                EDaylight(1) = EDitchOutTop(1) + cutSlopeFromDitch * cutWidthFromDitch
                If subbaseExtended Then
                    EEarthSub(0) = ESubBot(0) : EEarthSub(1) = ESubBot(1)
                ElseIf widthToShoulderRight <> 0 Then
                    EEarthSub(0) = EShRSub(0) : EEarthSub(1) = EShRSub(1)
                Else
                    EEarthSub(0) = ESubBR(0) : EEarthSub(1) = ESubBR(1)
                End If
                ' Right-side cut face: cutEarthDaylightSlope is passed unchanged, so the face
                ' rises going outward, toward increasing offset.
                If Not CalculateIntersection(EDaylight(0), EDaylight(1), cutEarthDaylightSlope, EEarthSub(0), EEarthSub(1), earthSubSlope, EEarthBot(0), EEarthBot(1)) Then
                    Utilities.RecordError(corridorState, CType(&H80040016, CorridorError), "Earth and Subbase Slopes are Parallel", "EastWestMtwy")
                    Return
                End If
                ' The same ditch test as on the left.
                If Math.Abs(EDitchInTop(0) - EDitchOutTop(0)) > 0.0001 Then
                    hasDitch = True
                Else
                    hasDitch = False
                End If
                pDitchInBot = Nothing
                pDitchOutBot = Nothing
                pEarthStart = points.Add(EEarthStart(0), EEarthStart(1), "")
                pDitchInTop = points.Add(EDitchInTop(0), EDitchInTop(1), "D_InTop")
                If hasDitch Then
                    pDitchInBot = points.Add(EDitchInBot(0), EDitchInBot(1), "D_InBot")
                    pDitchOutBot = points.Add(EDitchOutBot(0), EDitchOutBot(1), "D_OutBot")
                Else
                    ' Two collapsed, uncoded points at the inner top keep the count at ten. They
                    ' are not stored in variables.
                    points.Add(EDitchInTop(0), EDitchInTop(1), "")
                    points.Add(EDitchInTop(0), EDitchInTop(1), "")
                End If
                pDitchOutTop = points.Add(EDitchOutTop(0), EDitchOutTop(1), "D_OutTop")
                pDaylight = points.Add(EDaylight(0), EDaylight(1), "DaylightLink")
                pEarthSub = points.Add(EEarthSub(0), EEarthSub(1), "")
                pEarthBot = points.Add(EEarthBot(0), EEarthBot(1), "ECR_EarthBot")
                pEarthSubTop = points.Add(ESubTop(0), ESubTop(1), "")
                pEarthBaseBot = points.Add(EBaseBot(0), EBaseBot(1), "")
                cutEarthLinks = New Link(11) {}
                atpnts(0) = pEarthStart : atpnts(1) = pDitchInTop
                ' Earth top to the ditch, coded Top, as on the left.
                cutEarthLinks(0) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                If hasDitch Then
                    atpnts(0) = pDitchInTop : atpnts(1) = pDitchInBot
                    cutEarthLinks(1) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                End If
                If cutDitchBaseWidth > 0.0 Then
                    atpnts(0) = pDitchInBot : atpnts(1) = pDitchOutBot
                    cutEarthLinks(2) = links.Add(atpnts, CodesSpecific.Codes.FlowlineDitch.Code)
                End If
                If hasDitch Then
                    atpnts(0) = pDitchOutBot : atpnts(1) = pDitchOutTop
                    cutEarthLinks(3) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                End If
                atpnts(0) = pDitchOutTop : atpnts(1) = pDaylight
                cutEarthLinks(4) = links.Add(atpnts, CodesSpecific.Codes.Top.Code)
                atpnts(0) = pDaylight : atpnts(1) = pEarthBot
                ' The cut face is coded Datum on this side as well.
                cutEarthLinks(5) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                atpnts(0) = pEarthBot : atpnts(1) = pEarthSub
                cutEarthLinks(6) = links.Add(atpnts, CodesSpecific.Codes.Datum.Code)
                atpnts(0) = pEarthSub : atpnts(1) = pEarthSubTop
                cutEarthLinks(7) = links.Add(atpnts, "")
                atpnts(0) = pEarthSubTop : atpnts(1) = pEarthBaseBot
                cutEarthLinks(8) = links.Add(atpnts, "")
                atpnts(0) = pEarthBaseBot : atpnts(1) = pEarthStart
                cutEarthLinks(9) = links.Add(atpnts, "")
                ' The right cut earth shape, with the class's own code.
                cutEarthShape = shapes.Add(cutEarthLinks, sCodeSousAccotement)
                If hasDitch Then
                    atpnts(0) = pEarthStart : atpnts(1) = pDitchInTop
                    cutEarthLinks(10) = links.Add(atpnts, "")
                    atpnts(0) = pDitchInTop : atpnts(1) = pDitchOutTop
                    ' Ditch-coded link across the opening, as on the left.
                    cutEarthLinks(11) = links.Add(atpnts, CodesSpecific.Codes.Ditch.Code)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Intersects two lines given in point-slope form in the template's offset/elevation frame,
    ''' where a slope is the elevation change per unit of increasing offset. It returns False and
    ''' leaves xRes and yRes unchanged when the slopes differ by less than 0.00001. Example: (0, 0,
    ''' slope 1) and (2, 0, slope -1) give intercepts 0 and 2, so xRes = 2 / 2 = 1 and yRes = 1.
    ''' </summary>
    Public Function CalculateIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal s1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal s2 As Double, _
                                           ByRef xRes As Double, ByRef yRes As Double) As Boolean
        ' Each line is written as y = s·x + intercept in the offset/elevation frame.
        Dim intercept1 As Double, intercept2 As Double
        ' Stays True unless the parallel check fails.
        Dim bRetVal As Boolean = True
        ' Lines closer to parallel than this tolerance count as not intersecting, so the division
        ' below never runs on a near-zero difference. Slopes only just above the tolerance can
        ' still give a very distant crossing point.
        If Math.Abs(s1 - s2) < 0.00001 Then
            ' Example: slopes 1.0 and 1.000005 differ by 5e-6, so the function returns False
            ' without touching xRes and yRes.
            bRetVal = False
            GoTo nomatch
        End If
        ' Elevation of each line at offset 0: y1 - s1·x1 and y2 - s2·x2.
        intercept1 = y1 - s1 * x1
        intercept2 = y2 - s2 * x2
        ' Setting s1·x + b1 equal to s2·x + b2 gives x = (b2 - b1)/(s1 - s2). The check above
        ' keeps the divisor at least 0.00001 in size.
        xRes = (intercept2 - intercept1) / (s1 - s2)
        ' The elevation comes from the first line; the second line gives the same value up to
        ' rounding.
        yRes = s1 * xRes + intercept1
nomatch:
        Return bRetVal
    End Function


End Class
