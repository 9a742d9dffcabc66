' Pulls the horizontal geometry of an alignment and the PVIs of a profile, limited to a station
' range, into two shared SortedLists. ExtractDataFromAlign walks the alignment's entity chain and
' splits each group entity into its tangent, arc and spiral pieces. It passes each piece to
' ExtractDataEntity, which appends a fixed-size Object array keyed by a running counter.
' ExtractDataFromProfile builds one array per PVI, with a nested array for any vertical curve,
' keyed by the PVI station. The Format helpers turn numbers into display strings using unit,
' precision, rounding and sign read from the drawing's ambient settings on each call, and each
' extraction clears its list first, so a call replaces what the previous call left.
Imports System.Math
Imports DataExtractor = Autodesk.ADSK.LandXDEHtml.DataExtractor
Imports ReportFormat = Autodesk.ADSK.LandXDEHtml.DataExtractor.ReportFormat
Imports ReportApplication = Autodesk.ADSK.LandXDEHtml.Application
Friend Class CheckAxePl_DataExtractor

    ' Pour les Alignements:
    Public Const nAlignStartStationIndex As Integer = 0      ' - Index utilisé pour le stockage de la Station de début
    Public Const nAlignEndStationIndex As Integer = 1        ' - Index utilisé pour le stockage de la Station de fin
    Public Const nAlignLengthValueIndex As Integer = 2       ' - Index utilisé pour le stockage de la longueur
    Public Const nAlignEntityTypeIndex As Integer = 3        ' - Index utilisé pour le stockage du type d'entité
    ''' <summary>
    ''' The tested value depends on the entity: the length again for a tangent, the radius for an
    ''' arc, and one of the two end radii for a spiral.
    ''' </summary>
    Public Const nAlignTestedValueIndex As Integer = 4      ' - Index utilisé pour le stockage de la valeur testée.
    Public Const nAlignLastIndex As Integer = nAlignTestedValueIndex       ' - Index utilisé pour le stockage de l'index max

    ''' <summary>
    ''' Running key for AlignDataArr, shared by all calls; ExtractDataFromAlign resets it to 0 and
    ''' it is incremented before each store, so the first stored entity gets key 1.
    ''' </summary>
    Private Shared m_CurElt As Integer

    ' Pour les Profils:
    Public Const nProfileStationIndex As Integer = 0
    Public Const nProfileStationDblIndex As Integer = 1
    Public Const nProfileGradeOutIndex As Integer = 2
    Public Const nProfileGradeOutDblIndex As Integer = 3
    Public Const nProfileCurveInfo As Integer = 4
    Public Const nProfileLastIndex As Integer = 4

    ' Pour les informations de courbe des Profils:
    Public Const nProfileCurvTypeIndex As Integer = 0
    Public Const nProfilePVCStationIndex As Integer = 1
    Public Const nProfilePVCStationDblIndex As Integer = 2
    Public Const nProfilePVTStationIndex As Integer = 3
    Public Const nProfilePVTStationDblIndex As Integer = 4
    Public Const nProfileCurveLenIndex As Integer = 5
    ''' <summary>
    ''' Holds K for a parabola, the radius for a circular curve and VerticalLength1 for an
    ''' asymmetric curve.
    ''' </summary>
    Public Const nProfileKIndex As Integer = 6
    ''' <summary>
    ''' Set to 0 for a sag curve and to 1 for any other vertical curve type.
    ''' </summary>
    Public Const nProfilePointHautIndex As Integer = 7
    Public Const nProfileLastCurInfoIndex As Integer = 7

    ''' <summary>
    ''' Keys are the integers 1, 2, 3 and so on, in the order entities are met along the chain, so
    ''' sorted order equals walk order.
    ''' </summary>
    Public Shared AlignDataArr As New SortedList     ' Tableau qui contiendra les données Axe en plan
    ''' <summary>
    ''' Keys are the PVI stations as Double, so entries come out sorted by station whatever order
    ''' oProfile.PVIs returns.
    ''' </summary>
    Public Shared ProfilDataArr As New SortedList   ' Tableau qui contiendra les données profiles

    ' Formatage suivant Coord/alignment du DB
    Private Shared Function FormatCoordSettings(ByVal dDis As Double,
                                          Optional ByVal unitIndicator As Boolean = False) As String

        ' Uses the coordinate settings of the alignment ambient settings; only tangent lengths are
        ' formatted here, while arc and spiral values go through FormatDistSettings.
        With ReportApplication.AeccXDatabase.Settings.AlignmentSettings.AmbientSettings.CoordinateSettings
            FormatCoordSettings = ReportFormat.FormatDistance(dDis,
                                                                 .Unit.Value,
                                                                 .Precision.Value,
                                                                 .Rounding.Value,
                                                                 .Sign.Value,
                                                                 unitIndicator)

        End With

    End Function

    ' Formatage suivant Elev/profile du DB
    Private Shared Function FormatElevSettings(ByVal dDis As Double,
                                           Optional ByVal unitIndicator As Boolean = False) As String

        ' Follows the same pattern as the coordinate formatter, but with the profile elevation
        ' settings.
        With ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.ElevationSettings
            FormatElevSettings = ReportFormat.FormatDistance(dDis,
                                                             .Unit.Value,
                                                             .Precision.Value,
                                                             .Rounding.Value,
                                                             .Sign.Value,
                                                              unitIndicator)
        End With

    End Function
    ' Formatage suivant Dist/profile du DB
    Public Shared Function FormatDistSettings(ByVal dDis As Double,
                                                 Optional ByVal unitIndicator As Boolean = False) As String

        ' The cast gives typed access to Unit, Precision, Rounding and Sign through the
        ' AeccSettingsDistance interface; this formatter serves arc and spiral lengths and radii
        ' and vertical curve lengths.
        With CType(ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.DistanceSettings,
            Autodesk.AECC.Interop.Land.AeccSettingsDistance)
            FormatDistSettings = ReportFormat.FormatDistance(dDis,
                                                               .Unit.Value,
                                                               .Precision.Value,
                                                               .Rounding.Value,
                                                               .Sign.Value,
                                                               unitIndicator)
        End With

    End Function

    ' Formatage suivant pente/profile du DB
    Public Shared Function FormatGradSettings(ByVal dGrad As Double) As String

        ' Grade uses Format rather than Unit from the profile grade/slope settings; an empty
        ' result is replaced further down by ExtractDataFromProfile.
        With ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.GradeSlopeSettings
            FormatGradSettings = ReportFormat.FormatGrade(dGrad,
                                                            .Format.Value,
                                                            .Precision.Value,
                                                            .Rounding.Value,
                                                            .Sign.Value)
        End With

    End Function
    ''' <summary>
    ''' Fills AlignDataArr with one entry per tangent, arc or spiral of non-zero length that touches
    ''' the range stationStart to stationEnd. Group entities are never stored themselves; their
    ''' pieces are passed on one at a time, in the order each group's branch lists them.
    ''' </summary>
    Public Shared Function ExtractDataFromAlign(ByVal oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment,
                                           ByVal stationStart As Double,
                                           ByVal stationEnd As Double) As Boolean

        ' Both shared values are reset so keys restart at 1 and no entry from an earlier alignment
        ' survives.
        AlignDataArr.Clear()
        m_CurElt = 0

        With oAlignment.Entities
            Dim idEntity As Long
            Dim oAlignEntity As Autodesk.AECC.Interop.Land.AeccAlignmentEntity
            Dim oSCSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSCSGroup
            Dim oSubEntity As Autodesk.AECC.Interop.Land.AeccAlignmentEntity
            ' The entities form a chain: FirstEntity gives the first id, each entity's EntityAfter
            ' gives the next, and id 0 ends the walk.
            idEntity = .FirstEntity
            Do Until idEntity = 0
                oAlignEntity = .EntityAtId(idEntity)

                ' The tests are separate Ifs rather than ElseIf, but an entity has one Type, so at
                ' most one branch runs; a type matched by none of them adds nothing.
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccTangent Then
                    ExtractDataEntity(oAlignment,
                                      oAlignEntity,
                                      stationStart,
                                      stationEnd)
                End If

                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccArc Then
                    ExtractDataEntity(oAlignment,
                                      oAlignEntity,
                                      stationStart,
                                      stationEnd)
                End If

                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiral Then
                    ExtractDataEntity(oAlignment,
                                      oAlignEntity,
                                      stationStart,
                                      stationEnd)
                End If

                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralCurveSpiralGroup Then
                    ' The assignment to the group interface is an implicit conversion that matches
                    ' because the Type test just above selected it; the same holds in every group
                    ' branch below.
                    oSCSGroup = oAlignEntity
                    oSubEntity = oSCSGroup.SpiralIn
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSGroup.Arc
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSGroup.SpiralOut
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If

                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralTangentSpiralGroup Then
                    Dim oSTSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSTSGroup
                    oSTSGroup = oAlignEntity
                    oSubEntity = oSTSGroup.SpiralIn
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSTSGroup.Tangent
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSTSGroup.SpiralOut
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralTangentGroup Then
                    Dim oSTGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSTGroup
                    oSTGroup = oAlignEntity
                    oSubEntity = oSTGroup.SpiralIn
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSTGroup.TangentOut
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccTangentSpiralGroup Then
                    Dim oTSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentTSGroup
                    oTSGroup = oAlignEntity
                    oSubEntity = oTSGroup.TangentIn
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oTSGroup.SpiralOut
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralCurveGroup Then
                    Dim oSCGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSCGroup
                    oSCGroup = oAlignEntity
                    oSubEntity = oSCGroup.SpiralIn
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCGroup.ArcOut
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccCurveSpiralGroup Then
                    Dim oCSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentCSGroup
                    oCSGroup = oAlignEntity
                    oSubEntity = oCSGroup.ArcIn
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oCSGroup.SpiralOut
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                ' In this group the two spirals are stored before the arc, following its Spiral1,
                ' Spiral2, Arc properties.
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralSpiralCurveGroup Then
                    Dim oSSCGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSSCGroup
                    oSSCGroup = oAlignEntity
                    oSubEntity = oSSCGroup.Spiral1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSSCGroup.Spiral2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSSCGroup.Arc
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccCurveSpiralSpiralGroup Then
                    Dim oCSSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentCSSGroup
                    oCSSGroup = oAlignEntity
                    oSubEntity = oCSSGroup.Arc
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oCSSGroup.Spiral1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oCSSGroup.Spiral2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralCurveSpiralCurveSpiralGroup Then
                    Dim oSCSCSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSCSCSGroup
                    oSCSCSGroup = oAlignEntity
                    oSubEntity = oSCSCSGroup.Spiral1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSCSGroup.Arc1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSCSGroup.Spiral2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSCSGroup.Arc2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSCSGroup.Spiral3
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralCurveSpiralSpiralCurveSpiralGroup Then
                    Dim oSCSSCSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSCSSCSGroup
                    oSCSSCSGroup = oAlignEntity
                    oSubEntity = oSCSSCSGroup.Spiral1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSSCSGroup.Arc1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSSCSGroup.Spiral2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSSCSGroup.Spiral3
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSSCSGroup.Arc2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSCSSCSGroup.Spiral4
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If
                If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiralSpiralGroup Then
                    Dim oSSGroup As Autodesk.AECC.Interop.Land.AeccAlignmentSSGroup
                    oSSGroup = oAlignEntity
                    oSubEntity = oSSGroup.Spiral1
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                    oSubEntity = oSSGroup.Spiral2
                    ExtractDataEntity(oAlignment, oSubEntity, stationStart, stationEnd)
                End If

                ' The walk advances from the outer entity, not from the last sub-entity, so a
                ' group is stepped over as a whole.
                idEntity = oAlignEntity.EntityAfter
            Loop
        End With
        ' True is returned on every path; an empty AlignDataArr is what shows that nothing fell in
        ' the range.
        Return True
    End Function

    ''' <summary>
    ''' Stores one five-slot array for a single tangent, arc or spiral. It returns False only when
    ''' the entity lies outside the range; a zero-length entity is not stored but still returns
    ''' True. A Type other than these three leaves result True, so an array of Nothing values is
    ''' stored.
    ''' </summary>
    Private Shared Function ExtractDataEntity(ByRef oAlignment As Autodesk.AECC.Interop.Land.AeccAlignment,
                                              ByRef oAlignEntity As Autodesk.AECC.Interop.Land.AeccAlignmentEntity,
                                              ByVal dStationStart As Double,
                                              ByVal dStationEnd As Double) As Boolean

        ' A new array is created on each call, so every entry in AlignDataArr owns its own slots.
        Dim oData(nAlignLastIndex) As Object
        Dim oTangent As Autodesk.AECC.Interop.Land.AeccAlignmentTangent
        Dim oArc As Autodesk.AECC.Interop.Land.AeccAlignmentArc
        Dim oSpiral As Autodesk.AECC.Interop.Land.AeccAlignmentSpiral
        Dim result As Boolean = True
        ' Each of the three branches below does its own range test and fill, reading properties
        ' specific to that entity type.
        If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccTangent Then
            oTangent = oAlignEntity

            ' An entity is dropped only when it lies wholly outside the range, bounds included.
            ' With a range of 100 to 200, a tangent from 150 to 250 is kept and
            ' one from 210 to 300 is dropped.
            If oTangent.EndingStation < dStationStart Or
               oTangent.StartingStation > dStationEnd Then
                Return False
            End If

            ' A zero or negative length leaves the array unfilled and clears result, so the entity
            ' is not stored and m_CurElt does not advance.
            If oTangent.Length > 0 Then
                oData(nAlignStartStationIndex) = oAlignment.GetStationStringWithEquations(oTangent.StartingStation)
                oData(nAlignEndStationIndex) = oAlignment.GetStationStringWithEquations(oTangent.EndingStation)
                ' The tangent length is formatted with the coordinate settings and goes into both
                ' the length slot and the tested slot.
                oData(nAlignLengthValueIndex) = FormatCoordSettings(oTangent.Length)
                oData(nAlignEntityTypeIndex) = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccTangent
                oData(nAlignTestedValueIndex) = FormatCoordSettings(oTangent.Length)
            Else
                result = False
            End If
        End If

        If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccArc Then
            oArc = oAlignEntity
            ' This uses the same range test as for tangents.
            If oArc.EndingStation < dStationStart Or
               oArc.StartingStation > dStationEnd Then
                Return False
            End If

            If oArc.Length > 0 Then
                oData(nAlignStartStationIndex) = oAlignment.GetStationStringWithEquations(oArc.StartingStation)
                oData(nAlignEndStationIndex) = oAlignment.GetStationStringWithEquations(oArc.EndingStation)
                ' Arc values use the profile distance settings, and the tested slot takes the
                ' radius.
                oData(nAlignLengthValueIndex) = FormatDistSettings(oArc.Length)
                oData(nAlignEntityTypeIndex) = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccArc
                oData(nAlignTestedValueIndex) = FormatDistSettings(oArc.Radius)
            Else

                result = False
            End If
        End If

        If oAlignEntity.Type = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiral Then
            oSpiral = oAlignEntity
            If oSpiral.EndingStation < dStationStart Or
               oSpiral.StartingStation > dStationEnd Then
                Return False
            End If

            If oSpiral.Length > 0 Then
                oData(nAlignStartStationIndex) = oAlignment.GetStationStringWithEquations(oSpiral.StartingStation)
                oData(nAlignEndStationIndex) = oAlignment.GetStationStringWithEquations(oSpiral.EndingStation)
                oData(nAlignLengthValueIndex) = FormatDistSettings(oSpiral.Length)
                oData(nAlignEntityTypeIndex) = Autodesk.AECC.Interop.Land.AeccAlignmentEntityType.aeccSpiral
                ' With curvature type aeccAlignmentSpiralCurvatureIn the tested slot takes
                ' RadiusOut; with any other curvature type it takes RadiusIn.
                If oSpiral.Curvature = Autodesk.AECC.Interop.Land.AeccAlignmentSpiralCurvatureType.aeccAlignmentSpiralCurvatureIn Then
                    oData(nAlignTestedValueIndex) = FormatDistSettings(oSpiral.RadiusOut)
                Else
                    oData(nAlignTestedValueIndex) = FormatDistSettings(oSpiral.RadiusIn)
                End If
            Else

                result = False
            End If
        End If

        ' The counter goes up before the store, so stored keys run 1, 2, 3 without gaps even when
        ' entities are skipped.
        If result Then
            m_CurElt = m_CurElt + 1
            AlignDataArr(m_CurElt) = oData
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills ProfilDataArr with one array per PVI of oProfile inside the range, plus a nested curve
    ''' array for each PVI that carries a vertical curve.
    ''' </summary>
    Public Shared Function ExtractDataFromProfile(ByVal oProfile As Autodesk.AECC.Interop.Land.AeccProfile,
                                                                 ByVal stationStart As Double, ByVal stationEnd As Double) As Boolean

        Dim oPvi As Autodesk.AECC.Interop.Land.AeccProfilePVI
        Dim oPviCurve As Autodesk.AECC.Interop.Land.AeccProfilePVICurve
        Dim nIndex As Integer = 0
        Dim oData(nProfileCurveInfo) As Object
        ' This is the station display precision, used below to round the PVI station before the
        ' upper-bound test.
        Dim iPrec As Integer = ReportApplication.AeccXDatabase.Settings.ProfileSettings.AmbientSettings.StationSettings.Precision.Value
        ProfilDataArr.Clear()
        ' From the first pass through the loop, On Error Resume Next covers the rest of the
        ' method: a statement that raises an error is skipped and the next one runs, and the
        ' partly filled array is still stored.
        For Each oPvi In oProfile.PVIs
            On Error Resume Next
            ' A new array is needed for each PVI because ProfilDataArr stores the array reference;
            ' reusing one array would make every entry show the last PVI.
            oData = Nothing
            ReDim oData(nProfileCurveInfo)

            ' The lower bound is tested on the raw station and the upper bound on the station
            ' rounded to iPrec. With iPrec 2 and stationEnd 200, a PVI at 200.004 rounds to 200.00
            ' and is kept, while one at 200.006 rounds to 200.01 and is dropped.
            If oPvi.Station >= stationStart And Round(oPvi.Station, iPrec) <= stationEnd Then
                ' The string form goes through the profile's alignment so station equations are
                ' applied, and the raw Double is stored in the next slot.
                oData(nProfileStationIndex) = oProfile.Alignment.GetStationStringWithEquations(oPvi.Station)
                oData(nProfileStationDblIndex) = oPvi.Station
                oData(nProfileGradeOutIndex) = FormatGradSettings(oPvi.GradeOut)
                oData(nProfileGradeOutDblIndex) = oPvi.GradeOut
                ' When the formatted grade compares equal to vbNullString, the HTML entity for a
                ' non-breaking space is stored instead.
                If oData(2) = vbNullString Then
                    oData(nProfileGradeOutIndex) = "&nbsp;"
                End If
                ' The variable is reset and then cast. For a PVI that is not a curve the
                ' conversion fails, the error is skipped and oPviCurve stays Nothing, which the
                ' next test uses to treat the PVI as plain.
                oPviCurve = Nothing
                oPviCurve = oPvi
                If Not oPviCurve Is Nothing Then
                    Dim oProfilePVICurveInfo(nProfileLastCurInfoIndex) As Object
                    ReDim oProfilePVICurveInfo(nProfileLastCurInfoIndex)
                    oProfilePVICurveInfo(nProfileCurvTypeIndex) = oPviCurve.EntityType
                    ' The begin and end stations of the curve are stored both as strings with
                    ' equations and as raw Doubles.
                    oProfilePVICurveInfo(nProfilePVCStationIndex) = oProfile.Alignment.GetStationStringWithEquations(oPviCurve.BeginStation)
                    oProfilePVICurveInfo(nProfilePVCStationDblIndex) = oPviCurve.BeginStation
                    oProfilePVICurveInfo(nProfilePVTStationIndex) = oProfile.Alignment.GetStationStringWithEquations(oPviCurve.EndStation)
                    oProfilePVICurveInfo(nProfilePVTStationDblIndex) = oPviCurve.EndStation
                    oProfilePVICurveInfo(nProfileCurveLenIndex) = FormatDistSettings(oPviCurve.CurveLength)
                    Dim oPviCurveParabolic As Autodesk.AECC.Interop.Land.AeccProfilePVICurveParabolic
                    ' Only one of the three type tests below fills the K and sag/crest slots; for
                    ' any other EntityType both stay Nothing while the station and length slots
                    ' are still filled.
                    If oPviCurve.EntityType = Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccParabola Then
                        oPviCurveParabolic = oPviCurve
                        oProfilePVICurveInfo(nProfileKIndex) = oPviCurveParabolic.K
                        If oPviCurve.VerticalCurveType = Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccSag Then
                            oProfilePVICurveInfo(nProfilePointHautIndex) = 0
                        Else
                            oProfilePVICurveInfo(nProfilePointHautIndex) = 1
                        End If
                    Else
                        Dim oPviCurveCircular As Autodesk.AECC.Interop.Land.AeccProfilePVICurveCircular
                        If oPviCurve.EntityType = Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccProfileArc Then
                            oPviCurveCircular = oPviCurve
                            ' For a circular curve the K slot takes the radius, unformatted.
                            oProfilePVICurveInfo(nProfileKIndex) = oPviCurveCircular.Radius
                            If oPviCurveCircular.VerticalCurveType = Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccSag Then
                                oProfilePVICurveInfo(nProfilePointHautIndex) = 0
                            Else
                                oProfilePVICurveInfo(nProfilePointHautIndex) = 1
                            End If
                        Else
                            Dim oPviCurveAsymmetric As Autodesk.AECC.Interop.Land.AeccProfilePVICurveAsymmetric
                            If oPviCurve.EntityType = Autodesk.AECC.Interop.Land.AeccProfilePVICurveType.aeccAsymmetric Then
                                oPviCurveAsymmetric = oPviCurve
                                ' For an asymmetric curve the K slot takes VerticalLength1.
                                oProfilePVICurveInfo(nProfileKIndex) = oPviCurveAsymmetric.VerticalLength1
                                If oPviCurveAsymmetric.VerticalCurveType = Autodesk.AECC.Interop.Land.AeccProfileVerticalCurveType.aeccSag Then
                                    oProfilePVICurveInfo(nProfilePointHautIndex) = 0
                                Else
                                    oProfilePVICurveInfo(nProfilePointHautIndex) = 1
                                End If
                            End If
                        End If
                    End If
                    ' The nested array is attached only for a curve PVI; a plain PVI keeps Nothing
                    ' in this slot.
                    oData(nProfileCurveInfo) = oProfilePVICurveInfo
                End If

                ' The Item setter adds a new key or overwrites an existing one, so two PVIs at
                ' exactly the same station leave only the later one and raise no exception, as Add
                ' would.
                ProfilDataArr.Item(oPvi.Station) = oData
                nIndex = nIndex + 1
            End If
        Next
        ' True is returned on every path, including when errors were skipped inside the loop.
        Return True
    End Function

End Class
