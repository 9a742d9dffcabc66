' Holds the program-wide state and the culvert hydraulics of a drainage design tool. Parallel
' arrays indexed by the current scenario Sc carry the inputs and results for culverts, channels,
' inlets, hydrographs and weirs, and per-tab slot arrays let the forms park and restore the values
' of each option button. Main must run first: it sets the constants, sizes every array and loads
' the centroid table. ComputeCulv drives a culvert run by setting the downstream water surface and
' calling the shape-specific critical-depth, normal-depth and profile routines, which pass results
' through shared scratch fields such as T, TCR, HRDN and HcOvrD. It then weighs inlet control
' against outlet control and, when the upstream water of a circular or box barrel sits at critical
' depth, hands off to SuperCrit to look for a hydraulic jump.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Management
Module Module1

    ''' <summary>
    ''' Scratch values shared by the hydraulic routines. CHECK holds the target section factor
    ''' Q·n/(ManEq·√S) for the normal-depth searches, WP the last wetted perimeter, and T the
    ''' current trial angle or depth. Because they live at module level, a routine that calls
    ''' another can find them overwritten when control returns.
    ''' </summary>
    Private CHECK As Single, WP As Single, T As Single
    ''' <summary>
    ''' Area and wetted perimeter of a half circle of diameter PSPAN. ComputeCulv sets them for arch
    ''' barrels, and CriticalArch, NMCALA and ArchCalc subtract them from the circular-segment
    ''' formulas, so they must be current before any of those run.
    ''' </summary>
    Private HalfArea As Single, HalfWP As Single
    ''' <summary>
    ''' Ratio (critical velocity head + critical depth) / rise. CRITICAL, CriticalArch, ELIP and the
    ''' box branch of ComputeCulv write it, and ComputeCulv reads it as the first term of the
    ''' unsubmerged inlet-control equation.
    ''' </summary>
    Private HcOvrD As Single
    Public ContextID As Short
    Public HelpMe As Int32
    Public Msg As String
    Public INeedSaved As Boolean
    Public GoMetric As Boolean
    Public RunButClicked As Boolean
    Public PreTabIndex As Short
    Public PrintLandscape As Object
    Public CancelPrint As Boolean
    Public PrintMono As Boolean
    Public PrintNumerical As Object
    Public PrintGraph As Object
    Public UnitFormat As String
    Public UnitIn As String, UnitFeet As String, UnitAcre As String, UnitArea As String
    Public UnitQ As String, UnitSlope As String, UnitVel As String, UnitIntensity As String, UnitVol As String
    Public UnitTime As String
    ''' <summary>
    ''' Scale applied to the foot-based tolerances in ComputeCulv and SuperCrit: 0.01·SIFeet near
    ''' critical depth and 2·SIFeet of jump clearance. Main sets it to 1.
    ''' </summary>
    Public SIFeet As Single
    ''' <summary>
    ''' Physical constants filled by UpdateUnit in US customary form: g is 32.16 and ManEq is the
    ''' Manning factor 1.486. Every formula in this module pairs them with the EngValue of the unit
    ''' wrapper types, never with Value.
    ''' </summary>
    Public PI As Single, g As Single, InchPerFt As Single
    Public ManEq As Single, RatK As Single
    Public Cw As Single, Cbcw As Single, CurbK As Single, CWw As Single
    Public ManDia As Single
    Public GutterKc As Single
    ''' <summary>
    ''' Entrance loss coefficient applied to the upstream velocity head in ComputeCulv's
    ''' outlet-control headwater. UpdateUnit zeroes it and GetJLC sets it from the inlet edge and
    ''' barrel shape.
    ''' </summary>
    Public JLC As Single
    ''' <summary>
    ''' Inlet-control coefficients chosen by ComputeCulv for the current inlet edge and shape: c and
    ''' Y feed the submerged equation, K and M the unsubmerged one.
    ''' </summary>
    Public HDS5c As Single, HDS5y As Single, HDS5K As Single, HDS5M As Single
    ''' <summary>
    ''' Design velocity and pipe size limits used by PIPESIZE and SETINVERTS; MNPS and MXPS are
    ''' compared with diameters in inches.
    ''' </summary>
    Public VD As Single, MNPS As Single, MXPS As Single
    ''' <summary>
    ''' When set, PIPESIZE steps a 21, 27 or 33 inch result down to the next smaller 3 inch size.
    ''' </summary>
    Public OMIT21 As Boolean, OMIT27 As Boolean, OMIT33 As Boolean
    Public MinSlope As Single, CurbHeight As Single, NVI As Single, DesignD As Single
    Public DInletLength As Single, DThroatHt As Single, DGrateArea As Single, DGrateWidth As Single, DGrateLength As Single
    Public DSx As Single, DSw As Single, DGutterWidth As Single, DDepression As Single, DGutterNv As Single
    ''' <summary>
    ''' The per-scenario arrays from here on are resized by Main to Max + 1 entries and addressed
    ''' with Sc, or with the X argument of SuperCrit. The hydraulics read and write the EngValue
    ''' member of the unit wrapper types throughout.
    ''' </summary>
    Public CurrentCalc() As Boolean
    Public ErrorCalcStop As Boolean
    ''' <summary>
    ''' Index of the scenario being edited or computed. Every routine here except SuperCrit touches
    ''' only slot Sc of the per-scenario arrays.
    ''' </summary>
    Public Sc As Short
    ''' <summary>
    ''' Highest index of the per-scenario arrays; Main sets it to 1 before its ReDim calls, so each
    ''' array holds slots 0 and 1.
    ''' </summary>
    Public Max As Short
    Public CulvName As String
    Public ChannelName As String
    Public InletName As String
    Public HydName As String
    '
    Public INVD() As LengthFt2M
    Public INVU() As LengthFt2M
    Public RLC() As LengthFt2M
    Public SLINV() As Single ' As SLOPE>0!
    ''' <summary>
    ''' Barrel rise and span. A rise of zero makes ComputeCulv size a round pipe with PIPESIZE,
    ''' which sets the span equal to the rise.
    ''' </summary>
    Public PRISE() As LengthFt2M
    Public PSPAN() As LengthFt2M
    Public LType() As ExpressEnums.EnumLType
    Public NB() As Short
    Public NVC() As Single
    Public INLEDGE() As ExpressEnums.EnumINLEDGE
    Public TOPELEV() As LengthFt2M
    Public TOPWIDTH() As LengthFt2M
    Public CRESTWIDTH() As LengthFt2M
    Public QMIN() As FlowCfs2Cms
    Public QMax() As FlowCfs2Cms
    Public QINCR() As FlowCfs2Cms
    Public QCH() As FlowCfs2Cms
    Public QTop() As FlowCfs2Cms
    Public QTotal() As Single
    ''' <summary>
    ''' Starting downstream condition held as text. It is either one of the resource strings for
    ''' crown, normal, critical or (dc+D)/2, or else an elevation that ComputeCulv reads as a
    ''' number.
    ''' </summary>
    Public StartHG() As String
    ''' <summary>
    ''' Inlet-control headwater elevation, and whether it governs over outlet control; both are set
    ''' at the end of ComputeCulv.
    ''' </summary>
    Public InletControl() As Single
    Public InlControl() As Boolean
    Public JL() As Single
    ''' <summary>
    ''' Water surface elevations at the barrel outlet, at the barrel inlet, and at the governing
    ''' headwater. EGD, EGU and EGJ are the matching energy grades.
    ''' </summary>
    Public HGDN() As LengthFt2M
    Public HGUP() As LengthFt2M
    Public HGJ() As LengthFt2M
    Public EGD() As Single
    Public EGU() As Single
    Public EGJ() As Single
    ''' <summary>
    ''' Velocity heads, squared Manning friction slopes and flow areas at the downstream and
    ''' upstream ends of the barrel.
    ''' </summary>
    Public HVDN() As Single
    Public HVUP() As Single
    Public SEUP() As Single
    Public SEDN() As Single
    Public ARDN() As Single
    Public ARUP() As Single
    Public VDN() As VelFts2Ms
    Public VUP() As VelFts2Ms
    ''' <summary>
    ''' Normal depth, downstream and upstream flow depths (both capped at the rise by ComputeCulv)
    ''' and critical depth, one of each per scenario.
    ''' </summary>
    Public NDepth() As Single
    Public DEPD() As Single
    Public DEPU() As Single
    Public CD() As Single
    ''' <summary>
    ''' Hydraulic radius of the last section evaluated. It is shared scratch for all the culvert
    ''' routines, so its value only holds until the next geometry step.
    ''' </summary>
    Public HRDN As Single
    ''' <summary>
    ''' When True, ELIP stops once normal depth is known. ComputeCulv sets it only around the
    ''' normal-depth call for a Normal start and clears it right after.
    ''' </summary>
    Public FindNormal As Boolean
    ''' <summary>
    ''' Critical reference that ends the profile searches. It is a depth for box and arch barrels
    ''' and a central angle for circular barrels once CRITICAL has run.
    ''' </summary>
    Public TCR As Single
    ''' <summary>
    ''' Hydraulic jump results written by SuperCrit: the water surface and velocity head on each
    ''' side of the jump, its distance from the outlet, its length, and whether a jump was found.
    ''' </summary>
    Public HGJ2() As Single
    Public HGJ1() As Single
    Public HVJ2() As Single
    Public HVJ1() As Single
    Public JmpLoc() As Single
    Public JmpLen() As Single
    Public Jump() As Boolean
    ''' <summary>
    ''' Table of 101 centroid-depth ratios, filled by LoadCentroid and read through GetCentroid.
    ''' </summary>
    Public Centroid() As Single
    Public Q() As FlowCfs2Cms
    Public QT() As FlowCfs2Cms
    Public VelD() As VelFts2Ms
    Public VelU() As VelFts2Ms
    Public DD() As LengthFt2M
    Public DU() As LengthFt2M
    Public HGD() As LengthFt2M
    Public HGU() As LengthFt2M
    Public HGE() As LengthFt2M
    Public HJ1() As Single
    Public HJ2() As Single
    Public ED() As Single
    Public EU() As Single
    Public EJ() As Single
    Public VHJ1() As Single
    Public VHJ2() As Single
    Public Jmp() As Boolean
    Public InlCtl() As Boolean
    Public InletCtl() As Single
    Public JmpL() As Single
    Public JmpTh() As Single
    Public ChCurrentCalc() As Boolean
    Public ChType() As ExpressEnums.EnumChType
    Public BWidth() As LengthFt2M
    Public SideSlopeL() As Single
    Public SideSlopeR() As Single
    Public DepthDia() As LengthFt2M
    Public Sx() As Single
    Public Sw() As Single
    Public GutterWidth() As LengthFt2M
    Public ChSLINV() As Single
    Public ChNVC() As Single
    Public ChMethod() As ExpressEnums.EnumChMethod
    Public ChQMIN() As FlowCfs2Cms
    Public ChQMax() As FlowCfs2Cms
    Public ChQINCR() As Single
    Public ChKnownD() As LengthFt2M
    Public StaEl(,,) As LengthFt2M
    Public ChInvEl() As LengthFt2M
    Public ChUNVC(,) As Single
    Public CompNV As Single
    Public ChQ() As FlowCfs2Cms
    Public ChDepth() As LengthFt2M
    Public ChArea() As AreaSqft2Sqm
    Public ChVel() As VelFts2Ms
    Public ChWp() As LengthFt2M
    Public ChYc() As LengthFt2M
    Public ChTopWid() As LengthFt2M
    Public ChEGL() As LengthFt2M
    Public InCurrentCalc() As Boolean
    Public InlType() As ExpressEnums.EnumInlType
    Public INL() As LengthFt2M
    Public INGS() As Single
    Public INSW() As Single
    Public INSX() As Single
    Public INTH() As LengthIn2MM
    Public INGW() As LengthFt2M
    Public GAREA() As AreaSqft2Sqm
    Public GTL() As LengthFt2M
    Public GTW() As LengthFt2M
    Public INLSAG() As ExpressEnums.EnumINLSAG
    Public DEPINL() As LengthIn2MM
    Public GUTTERNV() As Single
    Public InlMethod() As ExpressEnums.EnumInlMethod
    Public InlQMIN() As FlowCfs2Cms
    Public InlQMax() As FlowCfs2Cms
    Public InlMaxD() As LengthIn2MM
    Public QC() As Single
    Public QBY() As Single
    Public InletSpread() As Single
    Public InletDepth() As Single
    Public GutterSpread() As Single
    Public GutterDepth() As Single
    Public GutterVel As Single
    Public GDepth As Single
    Public GSpread As Single
    Public InlQ() As FlowCfs2Cms
    Public InlQC() As FlowCfs2Cms
    Public InlQBY() As FlowCfs2Cms
    Public InlISpread() As Single
    Public InlIDepth() As LengthFt2M
    Public InlGSpread() As LengthFt2M
    Public InlGDepth() As Single
    Public InlGVel() As VelFts2Ms
    Public InlEff() As Single
    Public InlBypDepth() As LengthFt2M
    Public InlBypSpread() As LengthFt2M
    Public IDF As Short
    Public HydCurrentCalc() As Boolean
    Public HydType() As ExpressEnums.EnumHydType
    Public AR() As AreaAc2Ha
    Public CN() As Single
    ''' <summary>
    ''' Composite curve number and area pairs per scenario. Main dimensions them (Max, 6), and the
    ''' copy routines use columns 1 to 6.
    ''' </summary>
    Public CompCN(,) As Single
    Public CompA(,) As AreaAc2Ha
    Public TcMethod() As ExpressEnums.EnumTcMethod
    Public TC() As Short
    Public DIST() As ExpressEnums.EnumDIST
    Public STDUR() As Single
    Public SHF() As Single
    Public FI() As Short
    Public QTarget() As FlowCfs2Cms
    Public TPU As Single
    Public TBU As Single
    Public QPU As Single
    Public B2 As IntensityInhr2Cmhr, B1 As IntensityInhr2Cmhr, B3 As IntensityInhr2Cmhr, B10 As IntensityInhr2Cmhr
    Public B5 As IntensityInhr2Cmhr, B25 As IntensityInhr2Cmhr, B50 As IntensityInhr2Cmhr, B100 As IntensityInhr2Cmhr
    Public D2 As IntensityInhr2Cmhr, D1 As IntensityInhr2Cmhr, D3 As IntensityInhr2Cmhr, D10 As IntensityInhr2Cmhr
    Public D5 As IntensityInhr2Cmhr, D25 As IntensityInhr2Cmhr, D50 As IntensityInhr2Cmhr, D100 As IntensityInhr2Cmhr
    Public E2 As IntensityInhr2Cmhr, E1 As IntensityInhr2Cmhr, E3 As IntensityInhr2Cmhr, E10 As IntensityInhr2Cmhr
    Public E5 As IntensityInhr2Cmhr, E25 As IntensityInhr2Cmhr, E50 As IntensityInhr2Cmhr, E100 As IntensityInhr2Cmhr
    Public F2 As IntensityInhr2Cmhr, F1 As IntensityInhr2Cmhr, F3 As IntensityInhr2Cmhr, F10 As IntensityInhr2Cmhr
    Public F5 As IntensityInhr2Cmhr, F25 As IntensityInhr2Cmhr, F50 As IntensityInhr2Cmhr, F100 As IntensityInhr2Cmhr
    Public MIN5() As IntensityInhr2Cmhr
    Public MIN15() As IntensityInhr2Cmhr
    Public MIN30() As IntensityInhr2Cmhr
    Public MIN60() As IntensityInhr2Cmhr
    Public H35 As Short
    Public NOAA As Short
    Public IDFType As ExpressEnums.EnumIDFType
    Public IDFFILN As String
    Public IDFTITLE As String
    Public Title As String
    Public FILN As String
    Public ProductKey As String
    Public SCSP() As IntensityInhr2Cmhr
    Public SCS6() As IntensityInhr2Cmhr
    Public PT() As Single
    Public PRECIPFILN As String
    Public PRECIPTITLE As String
    Public DUR() As Short
    Public Hyd() As Single
    Public VOLIn() As Single
    Public HOut() As Single
    Public VOLOut() As Single
    Public ReqStor() As Single
    Public PStage() As Single
    Public ReqDia() As Single
    Public ReqVel() As Single
    Public ReqTime() As Single
    Public OrifArea() As Single
    Public Hydro() As Single
    Public QPK() As FlowCfs2Cms
    Public TPK() As Short
    Public VOL() As VolCuft2Cum
    Public MSTOR() As VolCuft2Cum
    Public TOTP() As Single
    Public INTENS() As Single
    Public PN As Short
    Public HydNPoints As Short
    Public StageMax As Short
    ''' <summary>
    ''' Time-of-concentration flow segments per scenario, dimensioned (Max, 3). The copy routines
    ''' use segments 1 to 3.
    ''' </summary>
    Public SHEETNV(,) As Single
    Public SHEETFL(,) As LengthFt2M
    Public SHEETPRECIP(,) As LengthIn2CM
    Public SHEETSLOPE(,) As Single
    Public SHALLOWFL(,) As LengthFt2M
    Public SHALLOWSLOPE(,) As Single
    Public SHALLOWVEL(,) As ExpressEnums.EnumSHALLOWVEL
    Public CHANNELAREA(,) As AreaSqft2Sqm
    Public CHANNELWP(,) As LengthFt2M
    Public CHANNELSLOPE(,) As Single
    Public CHANNELNV(,) As Single
    Public CHANNELFL(,) As LengthFt2M
    Public BS() As Single
    Public HYL() As LengthFt2M
    Public WeirName As String
    Public WeirMethod() As ExpressEnums.EnumWeirMethod
    Public WeirType() As ExpressEnums.EnumWeirType
    Public WeirL() As LengthFt2M
    Public WeirD() As LengthFt2M
    Public Weira() As LengthFt2M
    Public Weirz() As Single
    Public Weirx() As LengthFt2M
    Public WeirCoeff() As Single
    Public WeirCrest() As ExpressEnums.EnumWeirCrest
    Public WeirCurrentCalc() As Boolean
    Public WeirQINCR() As Short
    Public WeirQMax() As FlowCfs2Cms
    Public WeirKnownD() As LengthFt2M
    Public WeirQ() As FlowCfs2Cms
    Public WeirDepth() As LengthFt2M
    Public WeirTopWid() As LengthFt2M
    Public WeirArea() As AreaSqft2Sqm
    Public WeirVel() As VelFts2Ms
    Public WeirEGL() As LengthFt2M
    Public increm As Single
    Public mdf As Single
    Public CHANNEL_RADIO As Short
    Public INLET_RADIO As Short
    Public HYD_RADIO As Short
    Public WEIR_RADIO As Short

    ''' <summary>
    ''' Platform invoke declaration of the GDI FloodFill function, which fills from point (x, y) on
    ''' device context hDC out to the boundary colour crColor.
    ''' </summary>
    Public Declare Ansi Function FloodFill Lib "gdi32" (ByVal hDC As Integer, ByVal x As Integer, ByVal y As Integer, ByVal crColor As Integer) As Integer

    Public TableArray As New DataTable()

    Public LocalRootFolder As String = String.Empty
    Public LocalRootFolderExpress As String = String.Empty
    Public LocalRootFolderIDF As String = String.Empty
    Public AppRootFolder As String = String.Empty

    'Values kept for each option button of the channel, inlet, hydrograph and weir tabs
    Public CHANNEL_BWidth(6) As LengthFt2M
    Public CHANNEL_SideSlopeL(6) As Single
    Public CHANNEL_SideSlopeR(6) As Single
    Public CHANNEL_DepthDia(6) As LengthFt2M
    Public CHANNEL_Sx(6) As Single
    Public CHANNEL_Sw(6) As Single
    Public CHANNEL_GutterWidth(6) As LengthFt2M
    Public CHANNEL_ChInvEl(6) As LengthFt2M
    Public CHANNEL_ChSLINV(6) As Single
    Public CHANNEL_ChNVC(6) As Single
    Public CHANNEL_ChMethod(6) As ExpressEnums.EnumChMethod
    Public CHANNEL_ChQINCR(6) As Single
    Public CHANNEL_ChQMIN(6) As FlowCfs2Cms
    Public CHANNEL_ChQMax(6) As FlowCfs2Cms
    Public CHANNEL_ChKnownD(6) As LengthFt2M
    Public INLET_INLSAG(6) As ExpressEnums.EnumINLSAG
    Public INLET_INL(6) As LengthFt2M
    Public INLET_INTH(6) As LengthIn2MM
    Public INLET_GAREA(6) As AreaSqft2Sqm
    Public INLET_GTW(6) As LengthFt2M
    Public INLET_GTL(6) As LengthFt2M
    Public INLET_INSW(6) As Single
    Public INLET_INSX(6) As Single
    Public INLET_DEPINL(6) As LengthIn2MM
    Public INLET_INGW(6) As LengthFt2M
    Public INLET_INGS(6) As Single
    Public INLET_GUTTERNV(6) As Single
    Public INLET_InlMethod(6) As ExpressEnums.EnumInlMethod
    Public INLET_InlMaxD(6) As LengthIn2MM
    Public INLET_InlQMIN(6) As FlowCfs2Cms
    Public INLET_InlQMax(6) As FlowCfs2Cms
    ''' <summary>
    ''' Hydrograph slots run 0 to 3. Composite pairs live in the second index (1 to 7) and flow-path
    ''' segments in indexes 1 to 4, but the copy routines use only composite columns 1 to 6 and
    ''' segments 1 to 3.
    ''' </summary>
    Public HYD_AR(3) As AreaAc2Ha
    Public HYD_CN(3) As Single
    Public HYD_CompCN(3, 7) As Single
    Public HYD_CompA(3, 7) As AreaAc2Ha
    Public HYD_TcMethod(3) As ExpressEnums.EnumTcMethod
    Public HYD_TC(3) As Single
    Public HYD_DIST(3) As ExpressEnums.EnumDIST
    Public HYD_STDUR(3) As Single
    Public HYD_SHF(3) As Single
    Public HYD_FI(3) As Short
    Public HYD_QTarget(3) As FlowCfs2Cms
    Public HYD_BS(3) As Single
    Public HYD_HYL(3) As LengthFt2M
    Public HYD_SHEETNV(3, 4) As Single
    Public HYD_SHEETFL(3, 4) As LengthFt2M
    Public HYD_SHEETPRECIP(3, 4) As LengthIn2CM
    Public HYD_SHEETSLOPE(3, 4) As Single
    Public HYD_SHALLOWFL(3, 4) As LengthFt2M
    Public HYD_SHALLOWSLOPE(3, 4) As Single
    Public HYD_SHALLOWVEL(3, 4) As ExpressEnums.EnumSHALLOWVEL
    Public HYD_CHANNELAREA(3, 4) As AreaSqft2Sqm
    Public HYD_CHANNELWP(3, 4) As LengthFt2M
    Public HYD_CHANNELSLOPE(3, 4) As Single
    Public HYD_CHANNELNV(3, 4) As Single
    Public HYD_CHANNELFL(3, 4) As LengthFt2M
    Public WEIR_WeirCrest(6) As ExpressEnums.EnumWeirCrest
    Public WEIR_WeirL(6) As LengthFt2M
    Public WEIR_WeirD(6) As LengthFt2M
    Public WEIR_Weirx(6) As LengthFt2M
    Public WEIR_Weirz(6) As Single
    Public WEIR_Weira(6) As LengthFt2M
    Public WEIR_WeirCoeff(6) As Single
    Public WEIR_WeirMethod(6) As ExpressEnums.EnumWeirMethod
    Public WEIR_WeirQINCR(6) As Short
    Public WEIR_WeirQMax(6) As FlowCfs2Cms
    Public WEIR_WeirKnownD(6) As LengthFt2M

    ''' <summary>
    ''' Resets the slot arrays to zero or to their default enum. It covers channel and weir slots 0
    ''' to 5, only the listed inlet fields, and hydrograph slots 0 to 2 with composite columns 1 to
    ''' 6 and segments 1 to 3. Per-scenario arrays such as BWidth are not touched.
    ''' </summary>
    Public Sub ClearAllVariables()

        For i As Int16 = 0 To 5
            CHANNEL_BWidth(i).Value = 0
            CHANNEL_SideSlopeL(i) = 0
            CHANNEL_SideSlopeR(i) = 0
            CHANNEL_DepthDia(i).Value = 0
            CHANNEL_Sx(i) = 0
            CHANNEL_Sw(i) = 0
            CHANNEL_GutterWidth(i).Value = 0
            CHANNEL_ChInvEl(i).Value = 0
            CHANNEL_ChSLINV(i) = 0
            CHANNEL_ChNVC(i) = 0
            CHANNEL_ChQINCR(i) = 0
            CHANNEL_ChQMIN(i).Value = 0
            CHANNEL_ChQMax(i).Value = 0
            CHANNEL_ChKnownD(i).Value = 0
            'INLET
            INLET_INLSAG(i) = ExpressEnums.EnumINLSAG.ExpressApp_Sag
            ' Inlet slots fall back to sag placement with zero grade, depth and flow range. INL,
            ' INTH, GAREA and the other inlet geometry slots keep whatever they held.
            INLET_INGS(i) = 0
            INLET_InlMaxD(i).Value = 0
            INLET_InlQMIN(i).Value = 0
            INLET_InlQMax(i).Value = 0
            'HYDROGRAPH
            If i <= 2 Then
                ' Hydrograph slots are dimensioned 0 to 3, but this branch clears only 0 to 2.
                ' Index 3, and the zero column of the two-dimensional slots, keep their values.
                HYD_AR(i).Value = 0
                HYD_CN(i) = 0
                HYD_TC(i) = 0
                HYD_STDUR(i) = 0
                HYD_SHF(i) = 0
                HYD_FI(i) = 0
                HYD_QTarget(i).Value = 0
                HYD_BS(i) = 0
                HYD_HYL(i).Value = 0
                For j As Int16 = 1 To 6
                    HYD_CompCN(i, j) = 0
                    HYD_CompA(i, j).Value = 0
                Next
                For j As Int16 = 1 To 3
                    HYD_SHEETNV(i, j) = 0
                    HYD_SHEETFL(i, j).Value = 0
                    HYD_SHEETPRECIP(i, j).Value = 0
                    HYD_SHEETSLOPE(i, j) = 0
                    HYD_SHALLOWFL(i, j).Value = 0
                    HYD_SHALLOWSLOPE(i, j) = 0
                    HYD_SHALLOWVEL(i, j) = ExpressEnums.EnumSHALLOWVEL.NONE
                    HYD_CHANNELAREA(i, j).Value = 0
                    HYD_CHANNELWP(i, j).Value = 0
                    HYD_CHANNELSLOPE(i, j) = 0
                    HYD_CHANNELNV(i, j) = 0
                    HYD_CHANNELFL(i, j).Value = 0
                Next
            End If
            'WEIR
            WEIR_WeirL(i).Value = 0
            WEIR_WeirD(i).Value = 0
            WEIR_Weirx(i).Value = 0
            WEIR_Weirz(i) = 0
            WEIR_Weira(i).Value = 0
            WEIR_WeirCoeff(i) = 0
            WEIR_WeirQINCR(i) = 0
            WEIR_WeirQMax(i).Value = 0
            WEIR_WeirKnownD(i).Value = 0
        Next
    End Sub

    ''' <summary>
    ''' Stores only the curve-number data of scenario Sc into hydrograph slot RadioID: total area,
    ''' curve number and the six area/CN pairs. Any TABID other than 4 does nothing, and RadioID
    ''' must lie within 0 to 3.
    ''' </summary>
    Public Sub SaveComp(ByVal TABID As Short, ByVal RadioID As Short)
        If TABID = 4 Then
            HYD_AR(RadioID).Value = AR(Sc).Value
            HYD_CN(RadioID) = CN(Sc)
            For i As Short = 1 To 6
                HYD_CompCN(RadioID, i) = CompCN(Sc, i)
                HYD_CompA(RadioID, i).Value = CompA(Sc, i).Value
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stores the travel-time data of scenario Sc into hydrograph slot RadioID: TC, BS, HYL, and
    ''' the sheet, shallow and channel values of segments 1 to 3. The curve-number slots are left
    ''' alone. Only TABID 4 has an effect, and TC, a Short, lands in a Single slot.
    ''' </summary>
    Public Sub SaveTR55(ByVal TABID As Short, ByVal RadioID As Short)
        If TABID = 4 Then
            HYD_TC(RadioID) = TC(Sc)
            HYD_BS(RadioID) = BS(Sc)
            HYD_HYL(RadioID).Value = HYL(Sc).Value
            For i As Short = 1 To 3
                HYD_SHEETNV(RadioID, i) = SHEETNV(Sc, i)
                HYD_SHEETFL(RadioID, i).Value = SHEETFL(Sc, i).Value
                HYD_SHEETPRECIP(RadioID, i).Value = SHEETPRECIP(Sc, i).Value
                HYD_SHEETSLOPE(RadioID, i) = SHEETSLOPE(Sc, i)
                HYD_SHALLOWFL(RadioID, i).Value = SHALLOWFL(Sc, i).Value
                HYD_SHALLOWSLOPE(RadioID, i) = SHALLOWSLOPE(Sc, i)
                HYD_SHALLOWVEL(RadioID, i) = SHALLOWVEL(Sc, i)
                HYD_CHANNELAREA(RadioID, i).Value = CHANNELAREA(Sc, i).Value
                HYD_CHANNELWP(RadioID, i).Value = CHANNELWP(Sc, i).Value
                HYD_CHANNELSLOPE(RadioID, i) = CHANNELSLOPE(Sc, i)
                HYD_CHANNELNV(RadioID, i) = CHANNELNV(Sc, i)
                HYD_CHANNELFL(RadioID, i).Value = CHANNELFL(Sc, i).Value
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the inputs of scenario Sc into slot RadioID so that RecoverVariables can put them
    ''' back when that option button is chosen again. TABID 2 is the channel tab, 3 the inlet tab, 4
    ''' the hydrograph tab and 5 the weir tab; other codes do nothing. RadioID must stay within the
    ''' slot bounds: 0 to 6, or 0 to 3 for hydrographs.
    ''' </summary>
    Public Sub SaveVariables(ByVal TABID As Short, ByVal RadioID As Short)
        Select Case TABID
            Case 2
                CHANNEL_BWidth(RadioID).Value = BWidth(Sc).Value
                CHANNEL_SideSlopeL(RadioID) = SideSlopeL(Sc)
                CHANNEL_SideSlopeR(RadioID) = SideSlopeR(Sc)
                CHANNEL_DepthDia(RadioID).Value = DepthDia(Sc).Value
                CHANNEL_Sx(RadioID) = Sx(Sc)
                CHANNEL_Sw(RadioID) = Sw(Sc)
                CHANNEL_GutterWidth(RadioID).Value = GutterWidth(Sc).Value
                CHANNEL_ChInvEl(RadioID).Value = ChInvEl(Sc).Value
                CHANNEL_ChSLINV(RadioID) = ChSLINV(Sc)
                CHANNEL_ChNVC(RadioID) = ChNVC(Sc)
                CHANNEL_ChMethod(RadioID) = ChMethod(Sc)
                CHANNEL_ChQINCR(RadioID) = ChQINCR(Sc)
                CHANNEL_ChQMIN(RadioID).Value = ChQMIN(Sc).Value
                CHANNEL_ChQMax(RadioID).Value = ChQMax(Sc).Value
                CHANNEL_ChKnownD(RadioID).Value = ChKnownD(Sc).Value
            Case 3
                INLET_INLSAG(RadioID) = INLSAG(Sc)
                ' INL, INTH, GAREA, GTW, GTL, INSW, INSX, DEPINL, INGW and GUTTERNV are written to
                ' all slots 0 to 5, so every inlet option button ends up sharing them. INLSAG,
                ' INGS, InlMethod, InlMaxD and the flow range go only to RadioID.
                For i As Short = 0 To 5
                    INLET_INL(i).Value = INL(Sc).Value
                    INLET_INTH(i).Value = INTH(Sc).Value
                    INLET_GAREA(i).Value = GAREA(Sc).Value
                    INLET_GTW(i).Value = GTW(Sc).Value
                    INLET_GTL(i).Value = GTL(Sc).Value
                    INLET_INSW(i) = INSW(Sc)
                    INLET_INSX(i) = INSX(Sc)
                    INLET_DEPINL(i).Value = DEPINL(Sc).Value
                    INLET_INGW(i).Value = INGW(Sc).Value
                    INLET_GUTTERNV(i) = GUTTERNV(Sc)
                Next
                INLET_INGS(RadioID) = INGS(Sc)
                INLET_InlMethod(RadioID) = InlMethod(Sc)
                INLET_InlMaxD(RadioID).Value = InlMaxD(Sc).Value
                INLET_InlQMIN(RadioID).Value = InlQMIN(Sc).Value
                INLET_InlQMax(RadioID).Value = InlQMax(Sc).Value
            Case 4
                HYD_AR(RadioID).Value = AR(Sc).Value
                HYD_CN(RadioID) = CN(Sc)
                HYD_TcMethod(RadioID) = TcMethod(Sc)
                HYD_TC(RadioID) = TC(Sc)
                HYD_DIST(RadioID) = DIST(Sc)
                HYD_STDUR(RadioID) = STDUR(Sc)
                HYD_SHF(RadioID) = SHF(Sc)
                HYD_FI(RadioID) = FI(Sc)
                HYD_QTarget(RadioID).Value = QTarget(Sc).Value
                HYD_BS(RadioID) = BS(Sc)
                HYD_HYL(RadioID).Value = HYL(Sc).Value
                For j As Short = 1 To 6
                    HYD_CompCN(RadioID, j) = CompCN(Sc, j)
                    HYD_CompA(RadioID, j).Value = CompA(Sc, j).Value
                Next
                For k As Short = 1 To 3
                    HYD_SHEETNV(RadioID, k) = SHEETNV(Sc, k)
                    HYD_SHEETFL(RadioID, k).Value = SHEETFL(Sc, k).Value
                    HYD_SHEETPRECIP(RadioID, k).Value = SHEETPRECIP(Sc, k).Value
                    HYD_SHEETSLOPE(RadioID, k) = SHEETSLOPE(Sc, k)
                    HYD_SHALLOWFL(RadioID, k).Value = SHALLOWFL(Sc, k).Value
                    HYD_SHALLOWSLOPE(RadioID, k) = SHALLOWSLOPE(Sc, k)
                    HYD_SHALLOWVEL(RadioID, k) = SHALLOWVEL(Sc, k)
                    HYD_CHANNELAREA(RadioID, k).Value = CHANNELAREA(Sc, k).Value
                    HYD_CHANNELWP(RadioID, k).Value = CHANNELWP(Sc, k).Value
                    HYD_CHANNELSLOPE(RadioID, k) = CHANNELSLOPE(Sc, k)
                    HYD_CHANNELNV(RadioID, k) = CHANNELNV(Sc, k)
                    HYD_CHANNELFL(RadioID, k).Value = CHANNELFL(Sc, k).Value
                Next
            Case 5
                WEIR_WeirCrest(RadioID) = WeirCrest(Sc)
                WEIR_WeirL(RadioID).Value = WeirL(Sc).Value
                WEIR_WeirD(RadioID).Value = WeirD(Sc).Value
                WEIR_Weirx(RadioID).Value = Weirx(Sc).Value
                WEIR_Weirz(RadioID) = Weirz(Sc)
                WEIR_Weira(RadioID).Value = Weira(Sc).Value
                WEIR_WeirCoeff(RadioID) = WeirCoeff(Sc)
                WEIR_WeirMethod(RadioID) = WeirMethod(Sc)
                WEIR_WeirQINCR(RadioID) = WeirQINCR(Sc)
                WEIR_WeirQMax(RadioID).Value = WeirQMax(Sc).Value
                WEIR_WeirKnownD(RadioID).Value = WeirKnownD(Sc).Value
        End Select
    End Sub

    ''' <summary>
    ''' Reverse of SaveVariables: loads slot RadioID back into scenario Sc using the same TABID
    ''' codes, and unknown codes leave Sc unchanged. WeirType and all computed results are not part
    ''' of the slots, so they keep their current Sc values.
    ''' </summary>
    Public Sub RecoverVariables(ByVal TABID As Short, ByVal RadioID As Short)
        Select Case TABID
            Case 2
                BWidth(Sc).Value = CHANNEL_BWidth(RadioID).Value
                SideSlopeL(Sc) = CHANNEL_SideSlopeL(RadioID)
                SideSlopeR(Sc) = CHANNEL_SideSlopeR(RadioID)
                DepthDia(Sc).Value = CHANNEL_DepthDia(RadioID).Value
                Sx(Sc) = CHANNEL_Sx(RadioID)
                Sw(Sc) = CHANNEL_Sw(RadioID)
                GutterWidth(Sc).Value = CHANNEL_GutterWidth(RadioID).Value
                ChInvEl(Sc).Value = CHANNEL_ChInvEl(RadioID).Value
                ChSLINV(Sc) = CHANNEL_ChSLINV(RadioID)
                ChNVC(Sc) = CHANNEL_ChNVC(RadioID)
                ChMethod(Sc) = CHANNEL_ChMethod(RadioID)
                ChQINCR(Sc) = CHANNEL_ChQINCR(RadioID)
                ChQMIN(Sc).Value = CHANNEL_ChQMIN(RadioID).Value
                ChQMax(Sc).Value = CHANNEL_ChQMax(RadioID).Value
                ChKnownD(Sc).Value = CHANNEL_ChKnownD(RadioID).Value
            Case 3
                INLSAG(Sc) = INLET_INLSAG(RadioID)
                INL(Sc).Value = INLET_INL(RadioID).Value
                INTH(Sc).Value = INLET_INTH(RadioID).Value
                GAREA(Sc).Value = INLET_GAREA(RadioID).Value
                GTW(Sc).Value = INLET_GTW(RadioID).Value
                GTL(Sc).Value = INLET_GTL(RadioID).Value
                INSW(Sc) = INLET_INSW(RadioID)
                INSX(Sc) = INLET_INSX(RadioID)
                DEPINL(Sc).Value = INLET_DEPINL(RadioID).Value
                INGW(Sc).Value = INLET_INGW(RadioID).Value
                INGS(Sc) = INLET_INGS(RadioID)
                GUTTERNV(Sc) = INLET_GUTTERNV(RadioID)
                InlMethod(Sc) = INLET_InlMethod(RadioID)
                InlMaxD(Sc).Value = INLET_InlMaxD(RadioID).Value
                InlQMIN(Sc).Value = INLET_InlQMIN(RadioID).Value
                InlQMax(Sc).Value = INLET_InlQMax(RadioID).Value
            Case 4
                AR(Sc).Value = HYD_AR(RadioID).Value
                CN(Sc) = HYD_CN(RadioID)
                TcMethod(Sc) = HYD_TcMethod(RadioID)
                ' The slot is a Single while TC is a Short, so CShort rounds any fraction, with
                ' halves going to the even neighbour (12.5 becomes 12). A value above 32767 would
                ' raise an overflow error.
                TC(Sc) = CShort(HYD_TC(RadioID))
                DIST(Sc) = HYD_DIST(RadioID)
                STDUR(Sc) = HYD_STDUR(RadioID)
                SHF(Sc) = HYD_SHF(RadioID)
                FI(Sc) = HYD_FI(RadioID)
                QTarget(Sc).Value = HYD_QTarget(RadioID).Value
                BS(Sc) = HYD_BS(RadioID)
                HYL(Sc).Value = HYD_HYL(RadioID).Value
                For i As Short = 1 To 6
                    CompCN(Sc, i) = HYD_CompCN(RadioID, i)
                    CompA(Sc, i).Value = HYD_CompA(RadioID, i).Value
                Next
                For j As Short = 1 To 3
                    SHEETNV(Sc, j) = HYD_SHEETNV(RadioID, j)
                    SHEETFL(Sc, j).Value = HYD_SHEETFL(RadioID, j).Value
                    SHEETPRECIP(Sc, j).Value = HYD_SHEETPRECIP(RadioID, j).Value
                    SHEETSLOPE(Sc, j) = HYD_SHEETSLOPE(RadioID, j)
                    SHALLOWFL(Sc, j).Value = HYD_SHALLOWFL(RadioID, j).Value
                    SHALLOWSLOPE(Sc, j) = HYD_SHALLOWSLOPE(RadioID, j)
                    SHALLOWVEL(Sc, j) = HYD_SHALLOWVEL(RadioID, j)
                    CHANNELAREA(Sc, j).Value = HYD_CHANNELAREA(RadioID, j).Value
                    CHANNELWP(Sc, j).Value = HYD_CHANNELWP(RadioID, j).Value
                    CHANNELSLOPE(Sc, j) = HYD_CHANNELSLOPE(RadioID, j)
                    CHANNELNV(Sc, j) = HYD_CHANNELNV(RadioID, j)
                    CHANNELFL(Sc, j).Value = HYD_CHANNELFL(RadioID, j).Value
                Next
            Case 5
                WeirCrest(Sc) = WEIR_WeirCrest(RadioID)
                WeirL(Sc).Value = WEIR_WeirL(RadioID).Value
                WeirD(Sc).Value = WEIR_WeirD(RadioID).Value
                Weirx(Sc).Value = WEIR_Weirx(RadioID).Value
                Weirz(Sc) = WEIR_Weirz(RadioID)
                Weira(Sc).Value = WEIR_Weira(RadioID).Value
                WeirCoeff(Sc) = WEIR_WeirCoeff(RadioID)
                WeirMethod(Sc) = WEIR_WeirMethod(RadioID)
                WeirQINCR(Sc) = WEIR_WeirQINCR(RadioID)
                WeirQMax(Sc).Value = WEIR_WeirQMax(RadioID).Value
                WeirKnownD(Sc).Value = WEIR_WeirKnownD(RadioID).Value
        End Select
    End Sub

    ''' <summary>
    ''' Outlet-control profile for a pipe-arch barrel. Given the downstream water surface HGDN, it
    ''' finds the upstream water surface HGUP that balances energy over the barrel length, then sets
    ''' DEPU. The section is modelled as a semicircle of diameter PSPAN standing on a flat invert,
    ''' with depths measured from that invert. HalfArea and HalfWP must already be set by
    ''' ComputeCulv, and CD by CriticalArch.
    ''' </summary>
    Public Sub ArchCalc()
        Dim XQcor As Single
        Dim D As Boolean, U As Boolean, Cros As Boolean
        Dim DELTA As Single
        Dim WPo As Object, Max_Q As Object, OldD As Object
        Dim CheckUp As Short
        Dim DEPTH As Object
        Dim HRUP As Object, Se As Object
        Dim Cntr As Short
        Dim XqcorTemp As Single
        Dim Max_Tq As Object, CDo As Object
        DELTA = 0.05
        ' DEPTH keeps the unclipped downstream depth for the partial-flow geometry below, while
        ' DEPD itself is capped at the rise.
        DEPD(Sc) = HGDN(Sc).EngValue - INVD(Sc).EngValue
        DEPTH = DEPD(Sc)
        If DEPD(Sc) > PRISE(Sc).EngValue Then DEPD(Sc) = PRISE(Sc).EngValue
        '
        If DEPD(Sc) = PRISE(Sc).EngValue Then
            ARDN(Sc) = HalfArea
            WP = HalfWP + PSPAN(Sc).EngValue
        Else
            ' A partly full section uses T = π + 2·atan(depth/half chord), the angle of the
            ' circular segment whose part above the base is wet. Example: span 4 ft and depth 1 ft
            ' give half chord 1.732 and T = 4.189 rad. The area is then 16/8·(4.189 + 0.866) −
            ' 6.283 = 3.83 sq ft.
            CDo = ((PSPAN(Sc).EngValue * 0.5) ^ 2 - DEPTH * DEPTH) ^ 0.5
            T = PI + 2 * Math.Atan(DEPTH / CDo)
            ARDN(Sc) = PSPAN(Sc).EngValue * PSPAN(Sc).EngValue * 0.125 * (T - Math.Sin(T))
            ARDN(Sc) = ARDN(Sc) - HalfArea
            WP = 0.5 * T * PSPAN(Sc).EngValue - HalfWP + PSPAN(Sc).EngValue
        End If
        ' Downstream hydraulic radius, velocity, Manning friction slope and velocity head. The
        ' exponent 0.667 stands for 2/3 here and in every routine below.
        HRDN = ARDN(Sc) / WP
        VDN(Sc).EngValue = QCH(Sc).EngValue / ARDN(Sc)
        SEDN(Sc) = (QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARDN(Sc) * HRDN ^ 0.667)) ^ 2
        HVDN(Sc) = VDN(Sc).EngValue ^ 2 / (2 * g)
        ' Search state: Max_Q holds the smallest mismatch seen so far and Max_Tq the trial depth
        ' that produced it. Cntr = 1 means the downstream water already stands at or above the
        ' upstream crown, so the upstream end starts out full.
        CheckUp = 0
        Max_Tq = 0
        Max_Q = 1000000.0F
        TCR = CD(Sc)
        If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then
            Cntr = 1
        Else
            Cntr = 0
        End If
        '
        D = False
        U = False
        Cros = False
        '
        If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then
            ' Submerged case: the first pass takes the U branch to LBL47, which sets HGUP = HGDN
            ' and evaluates a full upstream section.
            U = True
            XQcor = T
        Else
            ' Otherwise the scan starts just above the larger of two depths: the upstream depth
            ' implied by HGDN, and critical depth.
            DEPTH = HGDN(Sc).EngValue - INVU(Sc).EngValue
            If DEPTH < CD(Sc) Then DEPTH = CD(Sc)
        End If
        '
        While True
            'LOOK FOR CROWN
            T = DEPTH + 0.001
' Each pass either scans trial upstream depths T in 0.01 steps up to the rise, or, when flag D, U
' or Cros is set, re-evaluates one chosen T. The flags are cleared as they are consumed, so the
' pass after that returns to the plain range test.
LBL44:      'TOP OF BARREL
            ' Skipped once the scan passes the rise; control then drops to the code that re-runs
            ' the best trial with CheckUp = 1.
            If T <= PRISE(Sc).EngValue Or D Or U Or Cros Then
                '
                If D Then
                    D = False
                    'UPSTREAM WATER ELEV
                    T = XQcor
                ElseIf U Then
                    U = False
                    'NORMAL DEPTH UPSTREAM CONTROL
                    T = XQcor
                    GoTo LBL47
                ElseIf Cros Then
                    Cros = False
                    'CRITICAL DEPTH
                    T = XQcor
                    GoTo LBL48
                End If
                '
                'HGUP ARE WATER ELEVATIONS NOT DEPTHS
                HGUP(Sc).EngValue = T + INVU(Sc).EngValue
                GoTo LBL48
                '
LBL47:          'UPSTREAM CONTROL IS NORMAL DEPTH, UPSTREAM WSEL>PIPE DIAMETER
                ' HGUP = HGDN here; LBL48 then caps DEPU at the rise, so the upstream section is
                ' taken as full.
                HGUP(Sc).EngValue = HGDN(Sc).EngValue
                '
LBL48:          'TO THE TOP OF THE BARREL
                ' Upstream section from the trial water surface, with the same arch geometry as
                ' the downstream end.
                DEPU(Sc) = HGUP(Sc).EngValue - INVU(Sc).EngValue
                If DEPU(Sc) > PRISE(Sc).EngValue Then DEPU(Sc) = PRISE(Sc).EngValue
                If DEPU(Sc) = PRISE(Sc).EngValue Then
                    ARUP(Sc) = HalfArea
                    WP = HalfWP + PSPAN(Sc).EngValue
                Else
                    CDo = ((PSPAN(Sc).EngValue * 0.5) ^ 2 - DEPU(Sc) * DEPU(Sc)) ^ 0.5
                    XqcorTemp = PI + 2 * Math.Atan(DEPU(Sc) / CDo)
                    ARUP(Sc) = PSPAN(Sc).EngValue * PSPAN(Sc).EngValue * 0.125 * (XqcorTemp - Math.Sin(XqcorTemp))
                    ARUP(Sc) = ARUP(Sc) - HalfArea
                    WP = 0.5 * XqcorTemp * PSPAN(Sc).EngValue - HalfWP + PSPAN(Sc).EngValue
                End If
                HRUP = ARUP(Sc) / WP
                VUP(Sc).EngValue = QCH(Sc).EngValue / ARUP(Sc)
                SEUP(Sc) = (QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARUP(Sc) * HRUP ^ 0.667)) ^ 2
                HVUP(Sc) = VUP(Sc).EngValue ^ 2 / (2 * g)
                Se = (SEUP(Sc) + SEDN(Sc)) / 2
                SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
                ' OldD is the upstream water surface the energy equation gives for this trial:
                ' downstream water surface + length × average friction slope + downstream velocity
                ' head − upstream velocity head. The search looks for the T where OldD agrees with
                ' the trial HGUP.
                OldD = RLC(Sc).EngValue * Se + HGDN(Sc).EngValue + HVDN(Sc) - HVUP(Sc)
                ' T equal to TCR means the critical-depth fallback has just been evaluated, and it
                ' is accepted as it stands.
                If T = TCR Then GoTo LBL64
                ' Once the best trial has been re-run (CheckUp = 1), agreement within DELTA = 0.05
                ' ends the search.
                If System.Math.Abs(HGUP(Sc).EngValue - OldD) < DELTA And CheckUp = 1 Then GoTo LBL64
                ' If the best trial still misses by DELTA or more, LBL49 retries with the upstream
                ' end full.
                If CheckUp = 1 Then GoTo LBL49
                WPo = System.Math.Abs(OldD - HGUP(Sc).EngValue)
                If WPo < Max_Q Then Max_Q = WPo
                If Max_Q = WPo Then Max_Tq = T
                ' With the upstream end full there is nothing to scan, so the energy result is
                ' taken directly at LBL46.
                If Cntr = 1 Then GoTo LBL46
                T = T + 0.01
                If T <= PRISE(Sc).EngValue Then GoTo LBL44
            End If
            ' Reached after the scan passes the rise: the trial with the smallest mismatch is
            ' re-run. A Max_Tq of zero means no trial was recorded, so critical depth is used
            ' instead.
            CheckUp = 1
            T = Max_Tq
            If T = 0 Then GoTo LBL50Tcr
            D = True
            XQcor = T
            Continue While
LBL46:
            HGUP(Sc).EngValue = OldD
            ' The full-barrel result stands only if it is at or above both the upstream crown and
            ' the downstream water surface. Otherwise the upstream water is set to critical depth
            ' at LBL50Tcr.
            If Not (OldD < INVU(Sc).EngValue + PRISE(Sc).EngValue Or OldD < HGDN(Sc).EngValue) Then Exit While
            GoTo LBL50Tcr
            '
LBL49:
            ' Full-barrel retry: HGUP is placed at the upstream crown, Cros re-enters at LBL48,
            ' and Cntr = 1 sends the new energy result to LBL46.
            T = PRISE(Sc).EngValue
            Cntr = 1
            HGUP(Sc).EngValue = INVU(Sc).EngValue + PRISE(Sc).EngValue
            CheckUp = 0
            Cros = True
            XQcor = T
            Continue While
            '
LBL50Tcr:
            ' Critical-depth fallback: T = TCR (equal to CD) makes the next pass set HGUP = INVU +
            ' CD, and the T = TCR test then stops the loop.
            T = TCR
            D = True
            XQcor = T
        End While
        '
LBL64:
        ' The upstream depth is taken from HGUP and can exceed the rise at this point; ComputeCulv
        ' caps DEPU afterwards.
        WPo = 0
        CheckUp = 0
        Max_Tq = 0
        '
        DEPU(Sc) = HGUP(Sc).EngValue - INVU(Sc).EngValue
    End Sub

    ' -------------
    Public Sub CriticalArch()
        ' --------------------
        'CRITICAL DEPTH OF FLOW FOR PIPE ARCH
        Dim YC As Single, Yd As Single, Ec As Single
        ' Critical depth of the semicircular arch section. It scans the segment angle T from just
        ' past π toward 2π in 0.01 rad steps, computing specific energy depth + Q²/(2gA²) for the
        ' depth above the base. It stops at the first angle where the energy rises again, one step
        ' past the minimum. CD and TCR receive that depth, and HcOvrD gets the inlet-control
        ' ratio; HalfArea must already be set.
        Dim Cntr As Short
        T = PI + 0.01
LBL33:  '
        YC = PSPAN(Sc).EngValue * 0.5 * (1 - Math.Cos(T * 0.5))
        YC = YC - PSPAN(Sc).EngValue * 0.5
        ' Yd keeps the energy of the previous step. Ec starts at zero, which is why the first step
        ' is kept out of the rise test by the condition T > π + 0.01.
        Yd = Ec
        ARDN(Sc) = PSPAN(Sc).EngValue ^ 2 / 8 * (T - Math.Sin(T))
        ARDN(Sc) = ARDN(Sc) - HalfArea
        Ec = YC + QCH(Sc).EngValue * QCH(Sc).EngValue / (2 * g * ARDN(Sc) * ARDN(Sc))
        TCR = T
        If Ec > Yd And T > PI + 0.01 Then GoTo LBL36
        T = T + 0.01F
        ' If the energy keeps falling all the way to 2π, the last near-full depth is used.
        If T <= 6.283F Then
            GoTo LBL33
        End If
LBL36:  'Computation of CD
        Cntr = 0
        CD(Sc) = YC
        TCR = CD(Sc)
        ' HcOvrD = (Vc²/2g + dc)/rise. Example: Vc = 6 ft/s, dc = 1.2 ft and rise 3 ft give
        ' (36/64.32 + 1.2)/3 = 0.587.
        HcOvrD = ((QCH(Sc).EngValue / ARDN(Sc)) ^ 2) / (2 * g)
        HcOvrD = (HcOvrD + CD(Sc)) / PRISE(Sc).EngValue
    End Sub

    ' ------
    Public Sub GetJLC()
        ' -------------------
        Select Case INLEDGE(Sc)
            ' Sets the entrance loss coefficient JLC from the inlet edge of scenario Sc; only
            ' projecting inlets depend on the barrel shape. An edge or shape not listed leaves JLC
            ' at its previous value. ComputeCulv multiplies JLC by the upstream velocity head: JLC
            ' 0.5 with HVUP 0.8 ft adds 0.4 ft to the outlet-control headwater.
            Case ExpressEnums.EnumINLEDGE.ExpressApp_Projecting
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        JLC = 0.9
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        JLC = 0.5
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        JLC = 0.5
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        JLC = 0.5
                End Select
            Case ExpressEnums.EnumINLEDGE.ExpressApp_Mitered
                JLC = 0.7
            Case ExpressEnums.EnumINLEDGE.MainMenu_Sq_Edge
                JLC = 0.5
            Case ExpressEnums.EnumINLEDGE.MainMenu_Beveled
                JLC = 0.2
        End Select
    End Sub

    ' -------
    Public Sub NMCALA()
        ' -------------------
        'Computation of normal depth in pipe arch
        Dim YC As Object
        ' Normal depth in the arch. SLINV is recomputed from the inverts, and a flat or adverse
        ' slope has no normal depth, so the rise is returned. Otherwise CHECK = Q·n/(1.486·√S) is
        ' the section factor A·R^(2/3) that the flow needs. Angles from π upward are tried until
        ' the section supplies it.
        SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
        If SLINV(Sc) <= 0 Then
            NDepth(Sc) = PRISE(Sc).EngValue
            Exit Sub
        End If
        CHECK = QCH(Sc).EngValue * NVC(Sc) / (ManEq * SLINV(Sc) ^ 0.5)
        '
        T = PI + 0.01
LBL34:  '
        ' YC is the full segment height; taking away half the span gives the depth above the base.
        YC = PSPAN(Sc).EngValue * 0.5 * (1 - Math.Cos(T * 0.5))
        ARDN(Sc) = PSPAN(Sc).EngValue ^ 2 / 8 * (T - Math.Sin(T))
        ARDN(Sc) = ARDN(Sc) - HalfArea
        WP = 0.5 * T * PSPAN(Sc).EngValue - HalfWP + PSPAN(Sc).EngValue
        HRDN = ARDN(Sc) / WP
        If ARDN(Sc) * HRDN ^ 0.667 >= CHECK Then
            NDepth(Sc) = YC - PSPAN(Sc).EngValue * 0.5
            Exit Sub
        End If
        T = T + 0.01F
        If T <= 6.283F Then GoTo LBL34
        ' No angle up to 2π carries the flow, so normal depth is taken as the rise.
        T = 2 * PI
        YC = PRISE(Sc).EngValue
        NDepth(Sc) = YC

    End Sub

    ' --------
    Private Sub SETINVERTS()
        ' ------------
        'CALCULATION OF INVERTS IS NOT REQUIRED.
        'CATCH DATA AND MAKE REQUIRED CALCULATIONS
        Dim AS1 As Single, HydRad As Single
        ' Fills in inverts when they are missing, since zero means "not entered". A zero
        ' downstream invert is replaced by one rise below the downstream water surface. It is then
        ' kept away from exactly zero (0.001), because ComputeCulv tests for zero.
        If INVD(Sc).EngValue = 0 Then INVD(Sc).EngValue = HGDN(Sc).EngValue - PRISE(Sc).EngValue
        If INVD(Sc).EngValue = 0 Then INVD(Sc).EngValue = 0.001
        '
        AS1 = 0.25 * PI * PRISE(Sc).EngValue * PSPAN(Sc).EngValue
        HydRad = AS1 / (PI * PRISE(Sc).EngValue)
        HydRad = HydRad ^ 0.667
        SLINV(Sc) = VD * NVC(Sc) / (ManEq * HydRad)
        SLINV(Sc) = SLINV(Sc) ^ 2
        ' MinSlope is in percent, hence the factor 100.
        If SLINV(Sc) * 100 < MinSlope Then SLINV(Sc) = MinSlope / 100
        INVU(Sc).EngValue = INVD(Sc).EngValue + RLC(Sc).EngValue * SLINV(Sc)
    End Sub

    ' ------
    Public Sub BOXCAL()
        ' ----------
        Dim XQcor As Single
        ' Outlet-control profile for a box barrel, using the same trial-and-check search as
        ' ArchCalc with rectangular geometry. The area is depth × span, and the wetted perimeter
        ' is 2·depth + span, or 2·rise + 2·span when full so the top slab counts. It needs CD from
        ' ComputeCulv's box branch, and leaves HGUP, DEPU, and the areas, velocities, slopes and
        ' velocity heads of both ends.
        Dim D As Boolean, U As Boolean, Cros As Boolean
        Dim DELTA As Single
        Dim WPo As Object, Max_Q As Object, OldD As Object
        Dim CheckUp As Short
        Dim DEPTH As Object
        Dim HRUP As Object, Se As Object
        Dim Cntr As Short
        Dim Max_Tq As Object
        'ESTE SUBRUTINE ESTA HARDCODIADO PARA UN BOX CULVERT CON SECCION SIMPLE
        'PARA INCLUIRLE EL CASO GENERAL UNA RUTINA BASKARA SE DEBE HACER PRIMERO
        DELTA = 0.05
        DEPD(Sc) = HGDN(Sc).EngValue - INVD(Sc).EngValue
        If DEPD(Sc) > PRISE(Sc).EngValue Then DEPD(Sc) = PRISE(Sc).EngValue
        ' Example: depth 1.5 ft in a 4 ft wide, 3 ft high box gives area 6 sq ft, perimeter 7 ft
        ' and R = 0.857 ft.
        ARDN(Sc) = DEPD(Sc) * PSPAN(Sc).EngValue
        If DEPD(Sc) = PRISE(Sc).EngValue Then
            WP = 2 * DEPD(Sc) + 2 * PSPAN(Sc).EngValue
        Else
            WP = 2 * DEPD(Sc) + PSPAN(Sc).EngValue
        End If
        HRDN = ARDN(Sc) / WP
        VDN(Sc).EngValue = QCH(Sc).EngValue / ARDN(Sc)
        SEDN(Sc) = (QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARDN(Sc) * HRDN ^ 0.667)) ^ 2
        HVDN(Sc) = VDN(Sc).EngValue ^ 2 / (2 * g)
        CheckUp = 0
        Max_Tq = 0
        Max_Q = 1000000.0F
        TCR = CD(Sc)
        If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then
            Cntr = 1
        Else
            Cntr = 0
        End If
        '
        D = False
        U = False
        Cros = False
        '
        If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then
            U = True
            XQcor = T
        Else
            DEPTH = HGDN(Sc).EngValue - INVU(Sc).EngValue
            If DEPTH < CD(Sc) Then DEPTH = CD(Sc)
            ' Unlike ArchCalc, the first trial depth is set once here, outside the loop. Later
            ' passes get T either from the 0.01 step or from XQcor.
            T = DEPTH + 0.001
        End If
        '
        While True
            'TOP OF BARREL
            If T <= PRISE(Sc).EngValue Or D Or U Or Cros Then
                '
                If D Then
                    T = XQcor
                    D = False
                ElseIf U Then
                    T = XQcor
                    U = False
                    GoTo LBL47
                ElseIf Cros Then
                    T = XQcor
                    Cros = False
                    GoTo LBL48
                End If
                'HGUP ARE WATER ELEVATIONS NOT DEPTHS
                HGUP(Sc).EngValue = T + INVU(Sc).EngValue
                GoTo LBL48
LBL47:          'UPSTREAM CONTROL IS NORMAL DEPTH, UPSTREAM WSEL>PIPE DIAMETER
                HGUP(Sc).EngValue = HGDN(Sc).EngValue
                '
LBL48:          'TO THE TOP OF THE BARREL
                DEPU(Sc) = HGUP(Sc).EngValue - INVU(Sc).EngValue
                If DEPU(Sc) > PRISE(Sc).EngValue Then DEPU(Sc) = PRISE(Sc).EngValue
                ARUP(Sc) = DEPU(Sc) * PSPAN(Sc).EngValue
                If DEPU(Sc) = PRISE(Sc).EngValue Then
                    WP = 2 * DEPU(Sc) + 2 * PSPAN(Sc).EngValue
                Else
                    WP = 2 * DEPU(Sc) + PSPAN(Sc).EngValue
                End If
                HRUP = ARUP(Sc) / WP
                VUP(Sc).EngValue = QCH(Sc).EngValue / ARUP(Sc)
                SEUP(Sc) = (QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARUP(Sc) * HRUP ^ 0.667)) ^ 2
                HVUP(Sc) = VUP(Sc).EngValue ^ 2 / (2 * g)
                Se = (SEUP(Sc) + SEDN(Sc)) / 2
                SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
                ' Same energy balance as ArchCalc. Here the accepting tests leave the While
                ' directly, and the final bookkeeping runs after it.
                OldD = RLC(Sc).EngValue * Se + HGDN(Sc).EngValue + HVDN(Sc) - HVUP(Sc)
                If T = TCR Then Exit While
                If System.Math.Abs(HGUP(Sc).EngValue - OldD) < DELTA And CheckUp = 1 Then Exit While
                If CheckUp = 1 Then GoTo LBL49
                WPo = System.Math.Abs(OldD - HGUP(Sc).EngValue)
                If WPo < Max_Q Then Max_Q = WPo
                If Max_Q = WPo Then Max_Tq = T
                If Cntr = 1 Then GoTo LBL46
                T = T + 0.01
                If T <= PRISE(Sc).EngValue Then Continue While
            End If
            ' Scan exhausted: the trial with the smallest mismatch is retried. If none was
            ' recorded, critical depth is used.
            CheckUp = 1
            T = Max_Tq
            If T = 0 Then GoTo LBL50Tcr
            D = True
            XQcor = T
            Continue While
            '
LBL46:
            HGUP(Sc).EngValue = OldD
            ' A full upstream end is kept only when its energy result reaches both the crown and
            ' the downstream water surface; otherwise LBL50Tcr takes critical depth.
            If Not (OldD < INVU(Sc).EngValue + PRISE(Sc).EngValue Or OldD < HGDN(Sc).EngValue) Then Exit While
            GoTo LBL50Tcr
            '
LBL49:
            T = PRISE(Sc).EngValue
            Cntr = 1
            HGUP(Sc).EngValue = INVU(Sc).EngValue + PRISE(Sc).EngValue
            CheckUp = 0
            Cros = True
            XQcor = T
            Continue While
            '
LBL50Tcr:
            T = TCR
            D = True
            XQcor = T
        End While
        '
        WPo = 0
        CheckUp = 0
        Max_Tq = 0
        DEPU(Sc) = HGUP(Sc).EngValue - INVU(Sc).EngValue
    End Sub

    ' ------------
    Public Function GetCentroid(ByRef Cy As Object) As Single
        ' -------------
        Dim X As Short
        ' Converts a fill ratio (depth/rise) to a table index. Assigning to a Short rounds to the
        ' nearest integer, so 0.456 gives index 46 and returns 0.194. A ratio below −0.005 or
        ' above 1.005 falls outside the 0 to 100 table.
        X = Cy * 100
        GetCentroid = Centroid(X)
    End Function

    ' ------------
    Public Sub LoadCentroid()
        ' -------------
        Centroid(0) = 0
        ' Entries 0 to 99 give, at 1 % steps of fill, the depth of the flow area's centroid below
        ' the water surface as a fraction of the diameter. At half full, 0.212 matches 4r/(3π) for
        ' a semicircle. SuperCrit multiplies the value by the rise to get YBar. Entry 100 holds 1,
        ' which SuperCrit's downstream profile reads as a full barrel. Main must dimension
        ' Centroid(100) before this runs.
        Centroid(1) = 0.004
        Centroid(2) = 0.008
        Centroid(3) = 0.012
        Centroid(4) = 0.016
        Centroid(5) = 0.02
        Centroid(6) = 0.024
        Centroid(7) = 0.028
        Centroid(8) = 0.032
        Centroid(9) = 0.036
        Centroid(10) = 0.04
        Centroid(11) = 0.044
        Centroid(12) = 0.049
        Centroid(13) = 0.053
        Centroid(14) = 0.057
        Centroid(15) = 0.061
        Centroid(16) = 0.065
        Centroid(17) = 0.069
        Centroid(18) = 0.073
        Centroid(19) = 0.077
        Centroid(20) = 0.082
        Centroid(21) = 0.086
        Centroid(22) = 0.09
        Centroid(23) = 0.094
        Centroid(24) = 0.098
        Centroid(25) = 0.103
        Centroid(26) = 0.107
        Centroid(27) = 0.111
        Centroid(28) = 0.115
        Centroid(29) = 0.119
        Centroid(30) = 0.124
        Centroid(31) = 0.128
        Centroid(32) = 0.132
        Centroid(33) = 0.137
        Centroid(34) = 0.141
        Centroid(35) = 0.145
        Centroid(36) = 0.15
        Centroid(37) = 0.154
        Centroid(38) = 0.158
        Centroid(39) = 0.163
        Centroid(40) = 0.167
        Centroid(41) = 0.172
        Centroid(42) = 0.176
        Centroid(43) = 0.181
        Centroid(44) = 0.185
        Centroid(45) = 0.189
        Centroid(46) = 0.194
        Centroid(47) = 0.199
        Centroid(48) = 0.203
        Centroid(49) = 0.208
        Centroid(50) = 0.212
        Centroid(51) = 0.217
        Centroid(52) = 0.221
        Centroid(53) = 0.226
        Centroid(54) = 0.231
        Centroid(55) = 0.235
        Centroid(56) = 0.24
        Centroid(57) = 0.245
        Centroid(58) = 0.25
        Centroid(59) = 0.254
        Centroid(60) = 0.259
        Centroid(61) = 0.264
        Centroid(62) = 0.269
        Centroid(63) = 0.274
        Centroid(64) = 0.279
        Centroid(65) = 0.284
        Centroid(66) = 0.289
        Centroid(67) = 0.294
        Centroid(68) = 0.299
        Centroid(69) = 0.304
        Centroid(70) = 0.309
        Centroid(71) = 0.314
        Centroid(72) = 0.32
        Centroid(73) = 0.325
        Centroid(74) = 0.33
        Centroid(75) = 0.336
        Centroid(76) = 0.341
        Centroid(77) = 0.347
        Centroid(78) = 0.352
        Centroid(79) = 0.358
        Centroid(80) = 0.363
        Centroid(81) = 0.369
        Centroid(82) = 0.375
        Centroid(83) = 0.381
        Centroid(84) = 0.387
        Centroid(85) = 0.393
        Centroid(86) = 0.399
        Centroid(87) = 0.405
        Centroid(88) = 0.411
        Centroid(89) = 0.418
        Centroid(90) = 0.424
        Centroid(91) = 0.431
        Centroid(92) = 0.438
        Centroid(93) = 0.445
        Centroid(94) = 0.452
        Centroid(95) = 0.459
        Centroid(96) = 0.466
        Centroid(97) = 0.474
        Centroid(98) = 0.482
        Centroid(99) = 0.491
        Centroid(100) = 1
    End Sub

    ' -------------
    Public Sub SuperCrit(ByRef X As Short, ByRef TCR As Single)
        ' ---------------
        'Purpose: Calculate the water surface profile of a culvert which is controlled
        'by critical or supercritical depth at its upstream end, and locate the hydraulic jump.
        Dim AngleLimit As Single, HGUpStep As Single, HRUp As Single, Angle As Single, XQcor As Single, XQcor2 As Single
        ' Builds two water-surface profiles over ten equal reaches. One steps upstream from the
        ' downstream water surface (the subcritical side); the other steps downstream from
        ' critical depth at the inlet, trying only states shallower than critical. Each reach uses
        ' a standard-step energy balance with averaged Manning slopes, and each station stores
        ' depth, velocity head and the momentum function Q²/(gA) + ȳA. Where the downstream
        ' profile's momentum first reaches that of the upstream profile, a jump is recorded for
        ' scenario X. TCR is ByRef, so when ComputeCulv passes the module field, the box branch
        ' overwrites it with CD.
        On Error GoTo LBLERR
        Dim AreaUp As Single, AreaDn As Single, YBar As Single, Diff As Single, MinDiff As Single, HGCalc As Single
        Dim CheckUp As Short
        Dim Depth As Single, HGDnStep As Single, InvDn As Single, InvUp As Single
        Dim i As Short, jj As Short
        Dim DELTA As Single = 0.05
        Dim ErrFlag As Object
        Dim Se As Single, SfDn As Single, SfUp As Single
        Dim ArrDimension As Short = 10
        Dim Cntr As Short
        Dim Max_Tq As Single, HalfChord As Single, VelUp As Single, VelDn As Single
        Dim HvDnStep As Single, HvUpStep As Single, WetPerim As Single, Offset As Single
        Dim DepUp(ArrDimension) As Single        'Water depths computed from the upstream end
        Dim DepDn(ArrDimension) As Single        'Water depths computed from the downstream end
        Dim MomUp(ArrDimension) As Single        'Momentum function of the upstream profile
        Dim MomDn(ArrDimension) As Single        'Momentum function of the downstream profile
        Dim HvUpProfile(ArrDimension) As Single  'Velocity heads of the upstream profile
        Dim HvDnProfile(ArrDimension) As Single  'Velocity heads of the downstream profile
        Dim D As Boolean, U As Boolean, Cros As Boolean, DownFlag As Boolean, CrosFlag As Boolean

        'PROFILE FROM THE DOWNSTREAM END
        DepDn(0) = DEPD(X)
        AreaDn = ARDN(X)
        VelDn = VDN(X).EngValue
        HGDnStep = HGDN(X).EngValue
        ' Reach i runs from (i−1)/10 to i/10 of the length upstream of the outlet. Example: INVD
        ' 100, slope 0.02 and length 50 put reach 3 between inverts 100.2 and 100.3.
        For i = 1 To ArrDimension
            InvDn = INVD(X).EngValue + SLINV(X) * (i - 1) / ArrDimension * RLC(X).EngValue
            InvUp = INVD(X).EngValue + SLINV(X) * i / ArrDimension * RLC(X).EngValue
            Depth = DepDn(i - 1)
            Select Case LType(X)
                Case ExpressEnums.EnumLType.ExpressApp_Cir
                    AngleLimit = 6.28
                    If Depth >= PRISE(X).EngValue Then
                        ' 0.78525 approximates π/4, the full-circle area factor.
                        AreaDn = PRISE(X).EngValue * PRISE(X).EngValue * 0.78525
                        Angle = 2 * PI
                    Else
                        ' Central angle of the wet segment from the offset between pipe centre and
                        ' water surface. A negative offset means water above the centre, which
                        ' gives an angle past π.
                        Offset = PRISE(X).EngValue * 0.5 - Depth
                        HalfChord = ((PRISE(X).EngValue * 0.5) ^ 2 - Offset * Offset) ^ 0.5
                        Select Case Offset
                            Case 0
                                Angle = PI
                            Case Is < 0
                                Offset *= -1
                                Angle = PI + 2 * Math.Atan(Offset / HalfChord)
                            Case Else
                                Angle = 2 * Math.Atan(HalfChord / Offset)
                        End Select
                        AreaDn = PRISE(X).EngValue * PRISE(X).EngValue * 0.125 * (Angle - Math.Sin(Angle))
                    End If
                    ' Circular hydraulic radius D/4·(1 − sinθ/θ); a full pipe at θ = 2π gives D/4.
                    HRDN = PRISE(X).EngValue * 0.25 * (1 - Math.Sin(Angle) / Angle)
                Case ExpressEnums.EnumLType.ExpressApp_Box
                    AngleLimit = PRISE(X).EngValue
                    If Depth >= PRISE(X).EngValue Then
                        AreaDn = PRISE(X).EngValue * PSPAN(X).EngValue
                        WetPerim = 2 * PRISE(X).EngValue + 2 * PSPAN(X).EngValue
                    Else
                        AreaDn = Depth * PSPAN(X).EngValue
                        WetPerim = 2 * Depth + PSPAN(X).EngValue
                    End If
                    HRDN = AreaDn / WetPerim
                    ' For boxes the trial variable is the depth itself, so the scan limit is the
                    ' rise and TCR is reset to critical depth in every reach.
                    TCR = CD(X)
            End Select
            VelDn = QCH(X).EngValue / AreaDn
            SfDn = QCH(X).EngValue * NVC(X) / (ManEq * AreaDn * HRDN ^ 0.667)
            SfDn *= SfDn
            HvDnStep = VelDn * VelDn / (2 * g)
            DepDn(i) = DepDn(i - 1)
            If DepDn(i) > PRISE(X).EngValue Then DepDn(i) = PRISE(X).EngValue
            ' Water above the crown at the reach's upstream end makes the reach full: the U path
            ' sets the upstream water equal to the downstream water, and Cntr = 1. Otherwise the
            ' scan starts just above TCR.
            If HGDnStep >= PRISE(X).EngValue + InvUp Then Angle = 2 * PI
            CheckUp = 0
            Max_Tq = 0
            MinDiff = 10000000.0F
            If HGDnStep >= PRISE(X).EngValue + InvUp Then
                Cntr = 1
            Else
                Cntr = 0
            End If
            U = False
            D = False
            Cros = False
            If HGDnStep >= PRISE(X).EngValue + InvUp Then
                U = True
                XQcor = Angle
            Else
                Angle = TCR + 0.01
            End If
            ' Same trial search as ComputeCulv's circular loop, applied to one tenth of the
            ' barrel. Label 355 turns a trial into a depth and water surface, and 370 evaluates
            ' the upstream section. The best trial is re-run with CheckUp = 1, 421 retries a full
            ' section, and 422 falls back to TCR.
            While True
                If Angle <= AngleLimit Or U Or D Or Cros Then
                    If U Then
                        Angle = XQcor
                        U = False
                        GoTo 365
                    ElseIf D Then
                        Angle = XQcor
                        D = False
                    ElseIf Cros Then
                        Angle = XQcor
                        Cros = False
                        GoTo 370
                    End If
355:                If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                        Depth = Angle
                        If Depth = 0 Then Depth = TCR
                    Else
                        Depth = PRISE(X).EngValue * 0.5 * (1 - Math.Cos(Angle * 0.5))
                    End If
                    HGUpStep = Depth + InvUp
                    GoTo 370
365:                HGUpStep = HGDnStep
370:                If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                        If Depth >= PRISE(X).EngValue Then
                            AreaUp = PRISE(X).EngValue * PSPAN(X).EngValue
                            WetPerim = 2 * PRISE(X).EngValue + 2 * PSPAN(X).EngValue
                        Else
                            AreaUp = Depth * PSPAN(X).EngValue
                            WetPerim = 2 * Depth + PSPAN(X).EngValue
                        End If
                        HRUp = AreaUp / WetPerim
                    Else
                        AreaUp = PRISE(X).EngValue * PRISE(X).EngValue * 0.125 * (Angle - Math.Sin(Angle))
                        HRUp = PRISE(X).EngValue * 0.25 * (1 - Math.Sin(Angle) / Angle)
                    End If
                    VelUp = QCH(X).EngValue / AreaUp
                    SfUp = QCH(X).EngValue * NVC(X) / (ManEq * AreaUp * HRUp ^ 0.667)
                    SfUp *= SfUp
                    HvUpStep = VelUp ^ 2 / (2 * g)
                    Se = (SfUp + SfDn) * 0.5
                    ' Energy balance over one reach: upstream water surface = downstream water
                    ' surface + (length/10) × average friction slope + downstream velocity head −
                    ' upstream velocity head.
                    HGCalc = RLC(X).EngValue / ArrDimension * Se + HGDnStep + HvDnStep - HvUpStep
                    If Angle = TCR Then Exit While
                    If Math.Abs(HGUpStep - HGCalc) < DELTA And CheckUp = 1 Then Exit While
                    If CheckUp = 1 Then GoTo 421
                    Diff = Math.Abs(HGCalc - HGUpStep)
                    If Diff < MinDiff Then MinDiff = Diff
                    If MinDiff = Diff Then Max_Tq = Angle
                    If Cntr = 1 Then GoTo 420
                    Angle = Angle + 0.01
                    If Angle <= AngleLimit Then Continue While
                End If
                CheckUp = 1
                Angle = Max_Tq
                D = True
                XQcor = Angle
                Continue While
420:            HGUpStep = HGCalc
                If Not (HGCalc < InvUp + PRISE(X).EngValue Or HGCalc < HGDnStep) Then Exit While
                GoTo 422
421:            If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                    Angle = PRISE(X).EngValue
                Else
                    Angle = 2 * PI
                End If
                Cntr = 1
                HGUpStep = InvUp + PRISE(X).EngValue
                CheckUp = 0
                Cros = True
                XQcor = Angle
                Continue While
422:            Angle = TCR
                D = True
                XQcor = Angle
            End While
424:        Diff = 0
            CheckUp = 0
            Max_Tq = 0
            ' Stores the station: depth capped at the rise, centroid depth YBar, momentum and
            ' velocity head. The downstream water surface then moves up one reach for the next i.
            DepDn(i) = HGUpStep - InvUp
            If DepDn(i) > PRISE(X).EngValue Then DepDn(i) = PRISE(X).EngValue
            If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                ' A box centroid sits at half the depth. When the water stands above the crown,
                ' the pressure head above the invert is used instead.
                YBar = DepDn(i) * 0.5
                If HGUpStep - InvUp > DepDn(i) Then YBar = HGUpStep - InvUp
            Else
                ' Round barrels read the centroid table, and a result of 1 (full) switches to the
                ' pressure head above the invert.
                YBar = GetCentroid(DepDn(i) / PRISE(X).EngValue)
                If YBar >= 1 Then YBar = HGUpStep - InvUp Else YBar *= PRISE(X).EngValue
            End If
            ' Momentum function example: Q = 20 cfs, A = 2 sq ft and ȳ = 0.4 ft give 400/(32.16·2)
            ' + 0.8 = 6.22 + 0.8 = 7.02.
            MomDn(i) = QCH(X).EngValue ^ 2 / (g * AreaUp)
            MomDn(i) = MomDn(i) + YBar * AreaUp
            HvDnProfile(i) = VelUp ^ 2 / (2 * g)
            HGDnStep = HGUpStep
        Next

        'PROFILE FROM THE UPSTREAM END
        DepUp(0) = HGUP(X).EngValue - INVU(X).EngValue
        AreaUp = ARUP(X)
        VelUp = VUP(X).EngValue
        ' The supercritical profile starts from critical depth at the inlet, not from HGUP. Its
        ' stations count downstream, so station i lies i/10 of the length below the inlet.
        HGUpStep = CD(X) + INVU(X).EngValue
        For i = 1 To ArrDimension
            InvUp = INVU(X).EngValue - SLINV(X) * (i - 1) / ArrDimension * RLC(X).EngValue
            InvDn = INVU(X).EngValue - SLINV(X) * i / ArrDimension * RLC(X).EngValue
            Depth = DepUp(i - 1)
            Select Case LType(X)
                Case ExpressEnums.EnumLType.ExpressApp_Cir
                    AngleLimit = 6.28
                    If Depth >= PRISE(X).EngValue Then
                        AreaUp = PRISE(X).EngValue * PRISE(X).EngValue * 0.78525
                        Angle = 2 * PI
                    Else
                        Offset = PRISE(X).EngValue * 0.5 - Depth
                        HalfChord = ((PRISE(X).EngValue * 0.5) ^ 2 - Offset * Offset) ^ 0.5
                        Select Case Offset
                            Case 0
                                Angle = PI
                            Case Is < 0
                                Offset *= -1
                                Angle = PI + 2 * Math.Atan(Offset / HalfChord)
                            Case Else
                                Angle = 2 * Math.Atan(HalfChord / Offset)
                        End Select
                        AreaUp = PRISE(X).EngValue * PRISE(X).EngValue * 0.125 * (Angle - Math.Sin(Angle))
                    End If
                    HRUp = PRISE(X).EngValue * 0.25 * (1 - Math.Sin(Angle) / Angle)
                Case ExpressEnums.EnumLType.ExpressApp_Box
                    AngleLimit = PRISE(X).EngValue
                    If Depth >= PRISE(X).EngValue Then
                        AreaUp = PRISE(X).EngValue * PSPAN(X).EngValue
                        WetPerim = 2 * PRISE(X).EngValue + 2 * PSPAN(X).EngValue
                    Else
                        AreaUp = Depth * PSPAN(X).EngValue
                        WetPerim = 2 * Depth + PSPAN(X).EngValue
                    End If
                    HRUp = AreaUp / WetPerim
                    TCR = CD(X)
            End Select
            VelUp = QCH(X).EngValue / AreaUp
            SfUp = QCH(X).EngValue * NVC(X) / (ManEq * AreaUp * HRUp ^ 0.667)
            SfUp *= SfUp
            HvUpStep = VelUp * VelUp / (2 * g)
            DepUp(i) = DepUp(i - 1)
            If DepUp(i) > PRISE(X).EngValue Then DepUp(i) = PRISE(X).EngValue
            CheckUp = 0
            Max_Tq = 0
            MinDiff = 10000000.0F
            Cntr = 0
            DownFlag = False
            CrosFlag = False
            ' Trial angles, or box depths, run from 0.01 up to just below TCR, so only flows
            ' shallower than critical are tried. After the best one is re-run (CheckUp = 1), the
            ' loop ends without a tolerance test.
            Angle = 0.01
            While True
                If Angle <= TCR - 0.01 Or DownFlag Or CrosFlag Then
                    If DownFlag Then
                        Angle = XQcor2
                        DownFlag = False
                    ElseIf CrosFlag Then
                        Angle = XQcor2
                        CrosFlag = False
                        GoTo 570
                    End If
555:                If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                        Depth = Angle
                    Else
                        Depth = PRISE(X).EngValue * 0.5 * (1 - Math.Cos(Angle * 0.5))
                    End If
                    HGDnStep = Depth + InvDn
570:                If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                        If Depth >= PRISE(X).EngValue Then
                            AreaDn = PRISE(X).EngValue * PSPAN(X).EngValue
                            WetPerim = 2 * PRISE(X).EngValue + 2 * PSPAN(X).EngValue
                        Else
                            AreaDn = Depth * PSPAN(X).EngValue
                            WetPerim = 2 * Depth + PSPAN(X).EngValue
                        End If
                        ' A zero perimeter, angle or area would divide by zero in the lines that
                        ' follow, so these cases go straight to the error handler.
                        If WetPerim = 0 Then GoTo LBLERR
                        HRDN = AreaDn / WetPerim
                    Else
                        If Angle = 0 Then GoTo LBLERR
                        AreaDn = PRISE(X).EngValue * PRISE(X).EngValue * 0.125 * (Angle - Math.Sin(Angle))
                        HRDN = PRISE(X).EngValue * 0.25 * (1 - Math.Sin(Angle) / Angle)
                    End If
                    If AreaDn = 0 Then GoTo LBLERR
                    VelDn = QCH(X).EngValue / AreaDn
                    SfDn = QCH(X).EngValue * NVC(X) / (ManEq * AreaDn * HRDN ^ 0.667)
                    SfDn *= SfDn
                    HvDnStep = VelDn ^ 2 / (2 * g)
                    Se = (SfDn + SfUp) * 0.5
                    ' Energy balance stepping downstream: downstream water surface = upstream
                    ' water surface + upstream velocity head − downstream velocity head − friction
                    ' loss over length/10.
                    HGCalc = HGUpStep + HvUpStep - HvDnStep - RLC(X).EngValue / ArrDimension * Se
                    If Angle = TCR Then Exit While
                    If CheckUp = 1 Then Exit While
                    Diff = Math.Abs(HGCalc - HGDnStep)
                    If Diff < MinDiff Then
                        MinDiff = Diff
                        Max_Tq = Angle
                    End If
                    If Cntr = 1 Then GoTo 620
                    Angle = Angle + 0.01
                    If Angle <= TCR - 0.01 Then Continue While
                End If
                CheckUp = 1
                Angle = Max_Tq
                DownFlag = True
                XQcor2 = Angle
                Continue While
620:            HGDnStep = HGCalc
                If Not (HGCalc < InvDn + PRISE(X).EngValue Or HGCalc > HGUpStep) Then Exit While
622:            Angle = TCR
                DownFlag = True
                XQcor2 = Angle
            End While
624:        Diff = 0
            CheckUp = 0
            Max_Tq = 0
            DepUp(i) = HGDnStep - InvDn
            If DepUp(i) > PRISE(X).EngValue Then DepUp(i) = PRISE(X).EngValue
            If LType(X) = ExpressEnums.EnumLType.ExpressApp_Box Then
                YBar = DepUp(i) * 0.5
            Else
                YBar = GetCentroid(DepUp(i) / PRISE(X).EngValue)
                YBar *= PRISE(X).EngValue
            End If
            MomUp(i) = QCH(X).EngValue ^ 2 / (g * AreaDn)
            MomUp(i) = MomUp(i) + YBar * AreaDn
            HvUpProfile(i) = VelDn ^ 2 / (2 * g)
            HGUpStep = HGDnStep
        Next

        'LOOK FOR THE HYDRAULIC JUMP
        HGJ2(X) = 0
        HGJ1(X) = 0
        JmpLoc(X) = 0
        JmpLen(X) = 0
        Jump(X) = False
        HVJ2(X) = 0
        HVJ1(X) = 0
        ' Station i of the downstream profile and station 10 − i of the upstream profile are the
        ' same point, and the scan starts near the inlet. A jump is recorded where subcritical
        ' momentum first reaches supercritical momentum. Its length is five times the
        ' downstream-profile depth. A jump that would not end at least one reach below the inlet
        ' is dropped. Example: length 100, i = 3 and depth 1.2 give location 30, length 6 and end
        ' 36 ≤ 90, so the jump is kept.
        For i = ArrDimension - 1 To 1 Step -1
            jj = ArrDimension - i
            If MomDn(i) >= MomUp(jj) Then
                JmpLoc(X) = i / ArrDimension * RLC(X).EngValue
                JmpLen(X) = DepDn(i) * 5
                If JmpLoc(X) + JmpLen(X) > RLC(X).EngValue - RLC(X).EngValue / ArrDimension Then
                    JmpLoc(X) = 0
                    JmpLen(X) = 0
                    Exit Sub
                End If
                If i = 0 Then
                    HGJ2(X) = HGDN(X).EngValue
                    HVJ2(X) = HVDN(X)
                Else
                    HGJ2(X) = INVD(X).EngValue + SLINV(X) * JmpLoc(X) + DepDn(i)
                    HVJ2(X) = HvDnProfile(i)
                End If
                ' The upstream side of the jump uses the invert at the jump's far end plus the
                ' supercritical depth of the matching station.
                HGJ1(X) = INVD(X).EngValue + SLINV(X) * (JmpLoc(X) + JmpLen(X)) + DepUp(jj)
                HVJ1(X) = HvUpProfile(jj)
                Jump(X) = True
                Exit Sub
            End If
        Next
        ' With no momentum crossing, a Critical or Normal start lets the supercritical flow carry
        ' through. Its last step, at the outlet, replaces the downstream water surface, velocity,
        ' depth, area and velocity head.
        If StartHG(X) = My.Resources.ExpressApp_Critical Or StartHG(X) = My.Resources.ExpressApp_Normal Then
            HGDN(X).EngValue = HGDnStep
            VDN(X).EngValue = VelDn
            DEPD(X) = HGDnStep - INVD(X).EngValue
            ARDN(X) = AreaDn
            HVDN(X) = VelDn * VelDn / (2 * g)
            Exit Sub
        End If
        ' Otherwise a jump is placed at the first station from the outlet whose downstream-profile
        ' depth is within 0.01 ft (times SIFeet) of critical depth. Its length is trimmed to stay
        ' 2 ft clear of the inlet, and never drops below zero. Example: length 50, i = 8 and depth
        ' 2 ft give location 40 and length 10; the end at 50 exceeds 48, so the length becomes 8.
        For i = 1 To ArrDimension - 1
            If Math.Abs(DepDn(i) - CD(X)) <= 0.01 * SIFeet Then
                JmpLoc(X) = i / ArrDimension * RLC(X).EngValue
                JmpLen(X) = DepDn(i) * 5
                If JmpLoc(X) + JmpLen(X) > RLC(X).EngValue - 2 * SIFeet Then
                    JmpLen(X) = RLC(X).EngValue - JmpLoc(X) - 2 * SIFeet
                End If
                If JmpLen(X) < 0 Then JmpLen(X) = 0
                HGJ2(X) = INVD(X).EngValue + SLINV(X) * JmpLoc(X) + DepDn(i)
                HVJ2(X) = HvDnProfile(i)
                HGJ1(X) = INVD(X).EngValue + SLINV(X) * (JmpLoc(X) + JmpLen(X)) + DepUp(ArrDimension - i)
                HVJ1(X) = HvUpProfile(ArrDimension - i)
                Jump(X) = True
                Exit Sub
            End If
        Next
        Exit Sub
LBLERR:
        ' Reached through On Error or the zero checks above. It reports the failure and sets
        ' ErrorCalcStop, leaving any partly computed values in place.
        Msg = My.Resources.Module1_An_error_occurred_during_supercritical_flow_calculation__Please_check_data_for_integrity_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Calculation_Error)
        ErrFlag = 0
        ErrorCalcStop = True
        On Error GoTo 0
    End Sub

    ' ------
    Public Sub CRITICAL()
        ' --------------------
        'CRITICAL DEPTH OF FLOW FOR CIRCULAR PIPE
        Dim YC As Single, Yd As Single, Ec As Single
        ' Critical depth for a circular pipe. It scans the central angle from 0.5 rad in 0.01
        ' steps and stops one step past the minimum of specific energy y + Q²/(2gA²). TCR keeps
        ' that angle, CD its depth and ARDN its area. For θ = π in a 2 ft pipe, the depth is 1 ft
        ' and the area 1.571 sq ft.
        Dim Cntr As Short
        T = 0.5
        Do
            YC = PRISE(Sc).EngValue * 0.5 * (1 - Math.Cos(T * 0.5))
            Yd = Ec
            ARDN(Sc) = PRISE(Sc).EngValue * PRISE(Sc).EngValue * 0.125 * (T - Math.Sin(T))
            Ec = YC + QCH(Sc).EngValue * QCH(Sc).EngValue / (2 * g * ARDN(Sc) * ARDN(Sc))
            TCR = T
            If Ec > Yd And T > 0.5 Then Exit Do
            T = T + 0.01F
        Loop While T <= 6.28F
        ' If no minimum turns up before 2π, the full pipe area is what HcOvrD is computed from.
        If T > 6.28 Then
            CD(Sc) = PRISE(Sc).EngValue
            ARDN(Sc) = PI * PRISE(Sc).EngValue ^ 2 * 0.25
        End If
        Cntr = 0
        CD(Sc) = YC
        HcOvrD = ((QCH(Sc).EngValue / ARDN(Sc)) ^ 2) / (2 * g)
        HcOvrD = (HcOvrD + CD(Sc)) / PRISE(Sc).EngValue
    End Sub

    ' ------
    Public Sub NMCALB()
        ' -------------------
        'Computation of normal depth in box culvert cross section
        Dim DELTA As Single, YC As Single
        ' Normal depth in a box. A flat or adverse slope returns the rise. Otherwise depths from
        ' 0.02 ft upward in 0.02 ft steps are tried until A·R^0.667 reaches CHECK. Example: Q = 60
        ' cfs, n = 0.013, S = 0.01 and a 4 ft width give CHECK = 5.25. A depth of 1.46 ft yields
        ' 5.22 and 1.48 ft yields 5.31, so normal depth comes out near 1.48 ft.
        CHECK = 0
        WP = 0
        SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
        If SLINV(Sc) <= 0 Then
            NDepth(Sc) = PRISE(Sc).EngValue
            Exit Sub
        End If
        CHECK = QCH(Sc).EngValue * NVC(Sc) / (ManEq * SLINV(Sc) ^ 0.5)
        DELTA = 0.02
        YC = PRISE(Sc).EngValue
        T = DELTA
        While T <= YC
            ARDN(Sc) = T * PSPAN(Sc).EngValue
            If T >= PRISE(Sc).EngValue Then
                WP = 2 * PRISE(Sc).EngValue + 2 * PSPAN(Sc).EngValue
            Else
                WP = 2 * T + PSPAN(Sc).EngValue
            End If
            HRDN = ARDN(Sc) / WP
            If ARDN(Sc) * HRDN ^ 0.667 >= CHECK Then
                NDepth(Sc) = T
                Exit Sub
            End If
            T = T + DELTA
        End While
        ' No depth up to the rise suffices, so normal depth is the rise.
        T = PRISE(Sc).EngValue
        NDepth(Sc) = T
    End Sub

    ' ------
    Public Sub ELIP()
        ' --------
        Dim D As Boolean, Cros As Boolean
        ' Elliptical barrel, handled with tables instead of geometry. Rows 1 to 20 stand for
        ' depths of 5 % to 100 % of the rise and hold area and hydraulic radius as fractions of
        ' the full values, so every depth used is rounded up to a 5 % step. Unless FindNormal is
        ' set, it estimates critical depth first. It always finds normal depth, and then, again
        ' unless FindNormal is set, sets the downstream section and searches the upstream one row
        ' by row with ArchCalc's scheme.
        Dim XQcor As Single
        Dim CritIndex As Short
        Dim NA() As Single, NAV() As Single
        Dim HbyD As Single, Pc As Single, HrofFullPipe As Single
        Dim Final As Short
        Dim Pct As Object, WPo As Object, Max_Q As Object, OldD As Object, Depth As Object
        Dim Q2g As Object, Ycr As Object
        Dim CheckUp As Short
        Dim HRUP As Object, Se As Object
        Dim ArrDim As Short, n As Short
        Dim Cntr As Short
        Dim Max_Tq As Object
        SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
        ' Compute area and hydraulic radius of the full elliptical cross section
        HbyD = 0.25 * PI * PRISE(Sc).EngValue * PSPAN(Sc).EngValue
        ' HbyD holds the full area π·rise·span/4, and Pc approximates the perimeter as π·(rise +
        ' span)/2. A 2 ft by 3 ft barrel gives 4.712 sq ft, 7.854 ft and a full hydraulic radius
        ' of 0.6 ft.
        Pc = PI * (PRISE(Sc).EngValue + PSPAN(Sc).EngValue) / 2 ' Wetted Perim
        HrofFullPipe = HbyD / Pc
        ' Tabulated area and hydraulic radius for depths of 5% to 100% of the rise
        ArrDim = 20
        ReDim NA(ArrDim)
        ReDim NAV(ArrDim)
        NA(1) = 0.02 * HbyD
        NA(2) = 0.054 * HbyD
        NA(3) = 0.098 * HbyD
        NA(4) = 0.148 * HbyD
        NA(5) = 0.202 * HbyD
        NA(6) = 0.259 * HbyD
        NA(7) = 0.317 * HbyD
        NA(8) = 0.377 * HbyD
        NA(9) = 0.438 * HbyD
        NA(10) = 0.5 * HbyD
        NA(11) = 0.561 * HbyD
        NA(12) = 0.623 * HbyD
        NA(13) = 0.683 * HbyD
        NA(14) = 0.741 * HbyD
        NA(15) = 0.798 * HbyD
        NA(16) = 0.852 * HbyD
        NA(17) = 0.902 * HbyD
        NA(18) = 0.946 * HbyD
        NA(19) = 0.98 * HbyD
        NA(20) = 1 * HbyD
        NAV(1) = 0.111 * HrofFullPipe
        NAV(2) = 0.214 * HrofFullPipe
        NAV(3) = 0.324 * HrofFullPipe
        NAV(4) = 0.434 * HrofFullPipe
        NAV(5) = 0.543 * HrofFullPipe
        NAV(6) = 0.647 * HrofFullPipe
        NAV(7) = 0.745 * HrofFullPipe
        NAV(8) = 0.835 * HrofFullPipe
        NAV(9) = 0.919 * HrofFullPipe
        NAV(10) = 1 * HrofFullPipe
        NAV(11) = 1.071 * HrofFullPipe
        NAV(12) = 1.136 * HrofFullPipe
        NAV(13) = 1.19 * HrofFullPipe
        NAV(14) = 1.235 * HrofFullPipe
        NAV(15) = 1.271 * HrofFullPipe
        NAV(16) = 1.291 * HrofFullPipe
        NAV(17) = 1.294 * HrofFullPipe
        NAV(18) = 1.265 * HrofFullPipe
        NAV(19) = 1.192 * HrofFullPipe
        NAV(20) = 1 * HrofFullPipe
        If Not FindNormal Then
            'Find critical depth
            Q2g = QCH(Sc).EngValue ^ 2 / g
            ' Critical depth estimate: Ycr = (Q²/(g·rise²))^(1/4), scaled by 0.84·span^0.22 and
            ' then raised to the first 5 % row at or above it. CritIndex keeps that row for the
            ' critical-depth fallback later on.
            Ycr = (Q2g / PRISE(Sc).EngValue ^ 2) ^ 0.25
            CD(Sc) = 0.84 * PSPAN(Sc).EngValue ^ 0.22 * Ycr
            For n = 1 To 20
                Pct = n * 0.05
                Depth = Pct * PRISE(Sc).EngValue
                If Depth >= CD(Sc) Then GoTo LBL40
            Next n
            ' A For loop that runs to the end leaves n at 21, so n is pulled back to the last row,
            ' which is full.
            n = 20
LBL40:
            CD(Sc) = Depth
            HcOvrD = ((QCH(Sc).EngValue / NA(n)) ^ 2) / (2 * g)
            HcOvrD = (HcOvrD + CD(Sc)) / PRISE(Sc).EngValue
            CritIndex = n
        End If
        'Normal depth
        If SLINV(Sc) > 0 Then
            CHECK = QCH(Sc).EngValue * NVC(Sc) / (ManEq * SLINV(Sc) ^ 0.5)
        Else
            ' With no positive slope no step reaches the target, so the loop ends at step 20 and
            ' normal depth equals the rise.
            CHECK = Single.MaxValue
        End If
        Depth = 0
        ' The first table row whose A·R^0.667 reaches CHECK gives normal depth. NDepth is written
        ' before the test, so with no match it ends at the full rise.
        For n = 1 To 20
            Pct = n * 0.05
            NDepth(Sc) = Pct * PRISE(Sc).EngValue
            If NA(n) * NAV(n) ^ 0.667 >= CHECK Then Exit For
        Next n
        If FindNormal Then Exit Sub
        ' A (dc+D)/2 start puts the downstream water halfway between critical depth and the crown.
        ' Example: dc 1.2 ft and rise 3 ft give 2.1 ft above the invert.
        If StartHG(Sc) = My.Resources.ExpressApp__dc_D__2 Then
            HGDN(Sc).EngValue = INVD(Sc).EngValue + (CD(Sc) + PRISE(Sc).EngValue) * 0.5
        End If
        ' The downstream water is never set below critical depth. At or above the crown the full
        ' section is used; otherwise the first row at or above the water surface supplies area and
        ' hydraulic radius.
        If HGDN(Sc).EngValue < INVD(Sc).EngValue + CD(Sc) Then HGDN(Sc).EngValue = INVD(Sc).EngValue + CD(Sc)
        If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVD(Sc).EngValue Then GoTo LBL41
        For n = 1 To 20
            Pct = n * 0.05
            Depth = Pct * PRISE(Sc).EngValue
            If INVD(Sc).EngValue + Depth >= HGDN(Sc).EngValue Then GoTo LBL45
        Next n
        GoTo LBL41
LBL45:
        ARDN(Sc) = NA(n)
        HRDN = NAV(n)
        GoTo LBL42
LBL41:
        ARDN(Sc) = HbyD
        HRDN = HrofFullPipe
LBL42:
        DEPD(Sc) = HGDN(Sc).EngValue - INVD(Sc).EngValue ' Downstream depth in the culvert
        If DEPD(Sc) > PRISE(Sc).EngValue Then
            DEPD(Sc) = PRISE(Sc).EngValue
        End If
        VDN(Sc).EngValue = QCH(Sc).EngValue / ARDN(Sc)
        HVDN(Sc) = (VDN(Sc).EngValue ^ 2) / (2 * g)
        SEDN(Sc) = QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARDN(Sc) * HRDN ^ 0.667)
        SEDN(Sc) = SEDN(Sc) * SEDN(Sc)
        Final = 0
        Max_Q = 1000000.0
        CheckUp = 0
        Cntr = 0
        ' Water above the upstream crown skips the row scan and starts from a full upstream
        ' section.
        If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then GoTo LBL49
        D = False
        Cros = False
        n = 1
LBL20:
        If n <= 20 Or D Or Cros Then
            If D Then
                n = CShort(XQcor)
                D = False
            ElseIf Cros Then
                n = CShort(XQcor)
                Cros = False
                GoTo LBL29
            End If
            Pct = n * 0.05
            DEPU(Sc) = Pct * PRISE(Sc).EngValue
            ' Rows whose upstream water surface would lie below the downstream one are skipped.
            If DEPU(Sc) + INVU(Sc).EngValue < HGDN(Sc).EngValue Then GoTo LBL27
            HGUP(Sc).EngValue = DEPU(Sc) + INVU(Sc).EngValue
LBL29:
            ARUP(Sc) = NA(n)
            HRUP = NAV(n)
            VUP(Sc).EngValue = QCH(Sc).EngValue / ARUP(Sc)
            SEUP(Sc) = QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARUP(Sc) * HRUP ^ 0.667)
            SEUP(Sc) = SEUP(Sc) * SEUP(Sc)
            HVUP(Sc) = VUP(Sc).EngValue * VUP(Sc).EngValue / (2 * g)
            Se = (SEUP(Sc) + SEDN(Sc)) * 0.5
            OldD = RLC(Sc).EngValue * Se + HGDN(Sc).EngValue + HVDN(Sc) - HVUP(Sc)
            If Final = -1 Then GoTo LBL64
            ' The acceptance tolerance scales with the barrel at 2.5 % of the rise, for example
            ' 0.1 ft for a 4 ft rise. Final = −1 marks the critical-row fallback, which is
            ' accepted without a test.
            If Math.Abs(HGUP(Sc).EngValue - OldD) < 0.025 * PRISE(Sc).EngValue And CheckUp = 1 Then GoTo LBL64
            If CheckUp = 1 Then GoTo LBL49
            WPo = Math.Abs(OldD - HGUP(Sc).EngValue)
            If WPo < Max_Q Then Max_Q = WPo
            If Max_Q = WPo Then Max_Tq = n
            If Cntr = 1 Then GoTo LBL46
LBL27:
            n = n + 1
            If n <= 20 Then GoTo LBL20
        End If
        ' All rows scanned: the row with the smallest mismatch is re-run with CheckUp = 1.
        CheckUp = 1
        n = Max_Tq
        D = True
        XQcor = n
        GoTo LBL20
LBL46:
        HGUP(Sc).EngValue = OldD
        ' If the full-barrel result lies below the crown or below the downstream water, the
        ' upstream section falls back to the critical row CritIndex.
        If Not (OldD < INVU(Sc).EngValue + PRISE(Sc).EngValue Or OldD < HGDN(Sc).EngValue) Then GoTo LBL64
        GoTo LBL50
LBL49:
        n = 20
        Cntr = 1
        DEPU(Sc) = PRISE(Sc).EngValue
        HGUP(Sc).EngValue = INVU(Sc).EngValue + PRISE(Sc).EngValue
        CheckUp = 0
        Cros = True
        XQcor = n
        GoTo LBL20
LBL50:
        n = CritIndex
        Final = -1
        D = True
        XQcor = n
        GoTo LBL20
LBL64:
        WPo = 0
        CheckUp = 0
        Max_Tq = 0
        If DEPU(Sc) > PRISE(Sc).EngValue Then
            DEPU(Sc) = PRISE(Sc).EngValue
        End If
    End Sub

    '**********************************************************
    Public Sub NMCAL()
        ' -------------------
        'Computation of normal depth in circular culvert cross section
        Dim YC As Object
        ' Normal depth in a circular pipe, using the same section-factor search as NMCALA over
        ' angles from 0.05 rad upward. Depth, area and hydraulic radius come from the segment
        ' formulas D/2·(1 − cos θ/2), D²/8·(θ − sin θ) and D/4·(1 − sin θ/θ). A flat or adverse
        ' slope, or no angle up to 2π that carries the flow, gives the rise.
        SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
        If SLINV(Sc) <= 0 Then
            NDepth(Sc) = PRISE(Sc).EngValue
            Exit Sub
        End If
        CHECK = QCH(Sc).EngValue * NVC(Sc) / (ManEq * SLINV(Sc) ^ 0.5)

        T = 0.05
        Do
            YC = PRISE(Sc).EngValue / 2 * (1 - Math.Cos(T / 2)) 'Current depth
            ARDN(Sc) = PRISE(Sc).EngValue ^ 2 / 8 * (T - Math.Sin(T)) ' Area
            HRDN = PRISE(Sc).EngValue / 4 * (1 - Math.Sin(T) / T) ' Hydraulic radius
            If ARDN(Sc) * HRDN ^ 0.667 >= CHECK Then
                NDepth(Sc) = YC
                Exit Sub
            End If
            T = T + 0.01F
        Loop While T <= 6.283F
        T = 2 * PI
        YC = PRISE(Sc).EngValue
        NDepth(Sc) = YC

    End Sub

    ' ------
    Public Sub PIPESIZE()
        ' ------------------
        Dim VA1 As Single
        ' Picks a round pipe for scenario Sc: the diameter whose full area carries QCH at the
        ' design velocity, D = √(4Q/(π·VD)). The diameter is converted to inches and rounded down,
        ' to 3 inch steps below 37.5 in and 6 inch steps above. It is then moved off omitted sizes
        ' and clamped to MNPS..MXPS. Example: Q = 10 cfs and VD = 3 give 24.7 in, so 24 in. Q = 13
        ' cfs gives 28.2 in, which rounds to 27 in and becomes 24 in when OMIT27 is set.
        Dim VB1 As Object, VC1 As Object
        VA1 = (QCH(Sc).EngValue * 4 / (PI * VD)) ^ 0.5
        VB1 = VA1 * InchPerFt
        If VB1 >= 37.5 Then
            VC1 = Int(VB1 / 6)
            VC1 = VC1 * 6
        Else
            VC1 = Int(VB1 / 3)
            VC1 = VC1 * 3
        End If
        If VC1 = 21 And OMIT21 Then VC1 = 18
        If VC1 = 27 And OMIT27 Then VC1 = 24
        If VC1 = 33 And OMIT33 Then VC1 = 30
        If VC1 < MNPS Then VC1 = MNPS
        If VC1 > MXPS Then VC1 = MXPS
        ' Stored in feet, with the span set equal to the rise.
        PRISE(Sc).EngValue = VC1 / InchPerFt
        PSPAN(Sc).EngValue = PRISE(Sc).EngValue
    End Sub

    '*************************************************************************************
    Public Sub ComputeCulv()
        '*************************************************************************************
        Dim FullArea As Single, XQcor As Single
        ' Computes culvert scenario Sc. It clears the results, sizes the pipe or sets inverts when
        ' they are missing, picks the downstream water surface from StartHG, and runs the shape's
        ' critical-depth and outlet-control routines to get the upstream water surface. That is
        ' then compared with inlet-control headwater, and the governing value sets HGJ and EGJ.
        ' Circular and box barrels with critical upstream water go on to SuperCrit. Errors, and
        ' flows below 0 or above 32000, end at LBLERR with a message and ErrorCalcStop set.
        Dim D As Boolean, U As Boolean, Cros As Boolean
        Dim WPo As Object
        Dim Max_Q As Single, OldD As Single
        Dim CheckUp As Short
        Dim Depth As Single, HWi As Single, HWsub As Single, HWunsub As Single
        Dim MaxCritical As Object, HRUP As Object
        Dim DELTA As Single = 0.05
        Dim ErrFlag As Object
        Dim Counter As Short
        Dim QoverB2 As Object, Se As Object
        Dim SlopeCorr As Single
        Dim Cntr As Short
        Dim Angle As Single, Max_Tq As Single, HalfChord As Single, Offset As Single
        HGDN(Sc).EngValue = 0
        HGUP(Sc).EngValue = 0
        HVDN(Sc) = 0
        HVUP(Sc) = 0
        HGJ(Sc).EngValue = 0
        EGD(Sc) = 0
        EGU(Sc) = 0
        EGJ(Sc) = 0
        SEDN(Sc) = 0
        SEUP(Sc) = 0
        ARDN(Sc) = 0
        ARUP(Sc) = 0
        DEPD(Sc) = 0
        DEPU(Sc) = 0
        CD(Sc) = 0
        NDepth(Sc) = 0
        InletControl(Sc) = 0
        InlControl(Sc) = False
        HGJ2(Sc) = 0
        HGJ1(Sc) = 0
        JmpLoc(Sc) = 0
        JmpLen(Sc) = 0
        Jump(Sc) = False
        ' From here on, errors go to LBLERR. Before SuperCrit runs, the handler is switched off,
        ' since SuperCrit installs its own.
        On Error GoTo LBLERR
10:     HGJ2(Sc) = 0
        HGJ1(Sc) = 0
        HVJ2(Sc) = 0
        HVJ1(Sc) = 0
        JmpLoc(Sc) = 0
        JmpLen(Sc) = 0
        Jump(Sc) = False
        MaxCritical = 1000000.0F
        ' A rise of zero means no barrel size was given, so PIPESIZE chooses one.
        If PRISE(Sc).EngValue = 0 Then PIPESIZE()
        ' Missing inverts: the starting condition is read as a number, so text such as the crown
        ' label reads as 0 through Val, and SETINVERTS derives the inverts from it.
        If INVD(Sc).EngValue = 0 Or INVU(Sc).EngValue = 0 Then HGDN(Sc).Value = HHVal(StartHG(Sc)) : SETINVERTS()
        ' Half-circle area and perimeter for the arch geometry, needed before CriticalArch, NMCALA
        ' and ArchCalc run.
        If LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Arch Then
            HalfArea = PI * PSPAN(Sc).EngValue ^ 2 * 0.25 * 0.5
            HalfWP = PI * PSPAN(Sc).EngValue * 0.5
        End If
        'Starting downstream water surface
        Select Case StartHG(Sc)
            ' Crown puts the downstream water at the top of the barrel.
            Case My.Resources.ExpressApp_Crown
                HGDN(Sc).EngValue = INVD(Sc).EngValue + PRISE(Sc).EngValue
            ' Normal finds normal depth with the shape's routine. FindNormal makes ELIP stop after
            ' that step, and it is cleared again straight afterwards.
            Case My.Resources.ExpressApp_Normal
                FindNormal = True
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        NMCAL()
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        ELIP()
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        NMCALB()
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        NMCALA()
                End Select
                HGDN(Sc).EngValue = NDepth(Sc) + INVD(Sc).EngValue
                FindNormal = False
            ' Critical and (dc+D)/2 starts begin at zero. The shape branches below then raise HGDN
            ' to at least critical depth, or set the halfway value.
            Case My.Resources.ExpressApp_Critical, My.Resources.ExpressApp__dc_D__2
                HGDN(Sc).EngValue = 0
            ' Any other text is taken as an elevation. It goes in through Value, while the
            ' hydraulics read EngValue.
            Case Else
                HGDN(Sc).Value = StartHG(Sc)
        End Select
        Select Case LType(Sc)
            Case ExpressEnums.EnumLType.ExpressApp_Ell
                ELIP()
            Case ExpressEnums.EnumLType.ExpressApp_Box
                ' Box critical depth: dc = (q²/g)^(1/3) with q = Q/span, capped at the rise. Q =
                ' 60 cfs in a 4 ft wide box gives q = 15 and dc ≈ 1.91 ft.
                QoverB2 = (QCH(Sc).EngValue / PSPAN(Sc).EngValue) ^ 2
                CD(Sc) = (QoverB2 / g) ^ 0.333
                If CD(Sc) > PRISE(Sc).EngValue Then CD(Sc) = PRISE(Sc).EngValue
                HcOvrD = (QCH(Sc).EngValue / (PSPAN(Sc).EngValue * CD(Sc))) ^ 2 / (2 * g)
                HcOvrD = (HcOvrD + CD(Sc)) / PRISE(Sc).EngValue
                Counter = 0
                If StartHG(Sc) = My.Resources.ExpressApp__dc_D__2 Then
                    HGDN(Sc).EngValue = INVD(Sc).EngValue + (CD(Sc) + PRISE(Sc).EngValue) * 0.5
                End If
                If HGDN(Sc).EngValue < INVD(Sc).EngValue + CD(Sc) Then HGDN(Sc).EngValue = INVD(Sc).EngValue + CD(Sc)
                BOXCAL()
            Case ExpressEnums.EnumLType.ExpressApp_Arch
                ' Arch barrels compute critical depth first, then the starting water surface, then
                ' the profile, because ArchCalc relies on the CD set by CriticalArch.
                CriticalArch()
                If StartHG(Sc) = My.Resources.ExpressApp__dc_D__2 Then
                    HGDN(Sc).EngValue = INVD(Sc).EngValue + (CD(Sc) + PRISE(Sc).EngValue) * 0.5
                End If
                If HGDN(Sc).EngValue < INVD(Sc).EngValue + CD(Sc) Then HGDN(Sc).EngValue = INVD(Sc).EngValue + CD(Sc)
                ArchCalc()
        End Select
        ' Circular barrels are solved inline. CRITICAL sets CD, TCR (an angle) and HcOvrD, the
        ' downstream water is kept at or above critical depth, and the loop below works on the
        ' central angle.
        If LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Cir Then
            CRITICAL()
            If HGDN(Sc).EngValue < INVD(Sc).EngValue + CD(Sc) Then HGDN(Sc).EngValue = INVD(Sc).EngValue + CD(Sc)
            If StartHG(Sc) = My.Resources.ExpressApp__dc_D__2 Then
                HGDN(Sc).EngValue = INVD(Sc).EngValue + (CD(Sc) + PRISE(Sc).EngValue) * 0.5
            End If
325:        Depth = HGDN(Sc).EngValue - INVD(Sc).EngValue
            ' Downstream section from the water depth; it is full at or above the rise. Example: D
            ' = 2 ft and depth 0.5 ft give offset 0.5, half chord 0.866 and angle 2·atan(1.732) =
            ' 2.094 rad. The area is then 0.5·(2.094 − 0.866) = 0.614 sq ft.
            If Depth >= PRISE(Sc).EngValue Then
                ARDN(Sc) = PRISE(Sc).EngValue * PRISE(Sc).EngValue * 0.78525
                Angle = 2 * PI
            Else
                Offset = PRISE(Sc).EngValue * 0.5 - Depth
                HalfChord = ((PRISE(Sc).EngValue * 0.5) ^ 2 - Offset * Offset) ^ 0.5
                Select Case Offset
                    Case 0
                        Angle = PI
                    Case Is < 0
                        Offset *= -1
                        Angle = PI + 2 * Math.Atan(Offset / HalfChord)
                    Case Else
                        Angle = 2 * Math.Atan(HalfChord / Offset)
                End Select
                ARDN(Sc) = PRISE(Sc).EngValue * PRISE(Sc).EngValue * 0.125 * (Angle - Math.Sin(Angle))
            End If
            HRDN = PRISE(Sc).EngValue * 0.25 * (1 - Math.Sin(Angle) / Angle)
            VDN(Sc).EngValue = QCH(Sc).EngValue / ARDN(Sc)
            SEDN(Sc) = QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARDN(Sc) * HRDN ^ 0.667)
            SEDN(Sc) = SEDN(Sc) * SEDN(Sc)
            HVDN(Sc) = VDN(Sc).EngValue * VDN(Sc).EngValue / (2 * g)
            DEPD(Sc) = HGDN(Sc).EngValue - INVD(Sc).EngValue
            If DEPD(Sc) > PRISE(Sc).EngValue Then DEPD(Sc) = PRISE(Sc).EngValue
            ' A submerged upstream end takes angle 2π and the U path, which reuses HGDN as the
            ' upstream water surface. Otherwise the scan starts just above the critical angle TCR.
            If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then Angle = 2 * PI
            CheckUp = 0
            Max_Tq = 0
            Max_Q = 10000000.0F
            If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then
                Cntr = 1
            Else
                Cntr = 0
            End If
            U = False
            D = False
            Cros = False
            If HGDN(Sc).EngValue >= PRISE(Sc).EngValue + INVU(Sc).EngValue Then
                U = True
                XQcor = Angle
            Else
                Angle = TCR + 0.01
            End If
            While True
                ' Trial loop over central angles up to 6.28 rad. Each trial gives an upstream
                ' depth and water surface, and the energy balance gives OldD. The smallest
                ' mismatch is re-run with CheckUp = 1. If that still misses by DELTA, label 421
                ' tries the full pipe, and if the full result falls below the crown or the
                ' downstream water, 422 uses the critical angle.
                If Angle <= 6.28 Or U Or D Or Cros Then
                    If U Then
                        Angle = XQcor
                        U = False
                        GoTo 365
                    ElseIf D Then
                        Angle = XQcor
                        D = False
                    ElseIf Cros Then
                        Angle = XQcor
                        Cros = False
                        GoTo 370
                    End If
355:                Depth = PRISE(Sc).EngValue * 0.5 * (1 - Math.Cos(Angle * 0.5))
                    HGUP(Sc).EngValue = Depth + INVU(Sc).EngValue
                    GoTo 370
365:                HGUP(Sc).EngValue = HGDN(Sc).EngValue
370:                ARUP(Sc) = PRISE(Sc).EngValue * PRISE(Sc).EngValue * 0.125 * (Angle - Math.Sin(Angle))
                    HRUP = PRISE(Sc).EngValue * 0.25 * (1 - Math.Sin(Angle) / Angle)
                    VUP(Sc).EngValue = QCH(Sc).EngValue / ARUP(Sc)
                    SEUP(Sc) = QCH(Sc).EngValue * NVC(Sc) / (ManEq * ARUP(Sc) * HRUP ^ 0.667)
                    SEUP(Sc) = SEUP(Sc) * SEUP(Sc)
                    HVUP(Sc) = VUP(Sc).EngValue * VUP(Sc).EngValue / (2 * g)
                    Se = (SEUP(Sc) + SEDN(Sc)) * 0.5
                    SLINV(Sc) = (INVU(Sc).EngValue - INVD(Sc).EngValue) / RLC(Sc).EngValue
                    ' OldD is the upstream water surface that energy over the whole barrel
                    ' requires.
                    OldD = RLC(Sc).EngValue * Se + HGDN(Sc).EngValue + HVDN(Sc) - HVUP(Sc)
                    ' An angle equal to TCR is the critical fallback, and it is accepted at once.
                    If Angle = TCR Then Exit While
                    If Math.Abs(HGUP(Sc).EngValue - OldD) < DELTA And CheckUp = 1 Then Exit While
                    If CheckUp = 1 Then GoTo 421
                    WPo = Math.Abs(OldD - HGUP(Sc).EngValue)
                    If WPo < Max_Q Then Max_Q = WPo
                    If Max_Q = WPo Then Max_Tq = Angle
                    If Cntr = 1 Then GoTo 420
                    Angle = Angle + 0.01
                    If Angle <= 6.28 Then Continue While
                End If
                CheckUp = 1
                Angle = Max_Tq
                D = True
                XQcor = Angle
                Continue While
420:            HGUP(Sc).EngValue = OldD
                If Not (OldD < INVU(Sc).EngValue + PRISE(Sc).EngValue Or OldD < HGDN(Sc).EngValue) Then Exit While
                GoTo 422
421:            Angle = 2 * PI
                Cntr = 1
                HGUP(Sc).EngValue = INVU(Sc).EngValue + PRISE(Sc).EngValue
                CheckUp = 0
                Cros = True
                XQcor = Angle
                Continue While
422:            Angle = TCR
                D = True
                XQcor = Angle
            End While
424:        WPo = 0
            CheckUp = 0
            Max_Tq = 0
            DEPU(Sc) = HGUP(Sc).EngValue - INVU(Sc).EngValue
        End If
429:    If DEPU(Sc) > PRISE(Sc).EngValue Then DEPU(Sc) = PRISE(Sc).EngValue
        HWsub = 0
        HWunsub = 0
        'Full area of the barrel
        Select Case LType(Sc)
            ' Full barrel area for the inlet-control equations; the arch uses π·rise²/2.
            Case ExpressEnums.EnumLType.ExpressApp_Cir
                FullArea = PI * PRISE(Sc).EngValue ^ 2 / 4
            Case ExpressEnums.EnumLType.ExpressApp_Ell
                FullArea = 0.25 * PI * PRISE(Sc).EngValue * PSPAN(Sc).EngValue
            Case ExpressEnums.EnumLType.ExpressApp_Box
                FullArea = PRISE(Sc).EngValue * PSPAN(Sc).EngValue
            Case ExpressEnums.EnumLType.ExpressApp_Arch
                FullArea = PI * PRISE(Sc).EngValue ^ 2 / 2
        End Select
        'Inlet control coefficients, submerged
        Select Case INLEDGE(Sc)
            ' Submerged coefficients c and Y by inlet edge and shape. An edge or shape not listed
            ' keeps the values from the previous run.
            Case ExpressEnums.EnumINLEDGE.ExpressApp_Projecting
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5c = 0.0496
                        HDS5y = 0.57
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5c = 0.0317
                        HDS5y = 0.69
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5c = 0.0419
                        HDS5y = 0.64
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5c = 0.0317
                        HDS5y = 0.69
                End Select
            Case ExpressEnums.EnumINLEDGE.ExpressApp_Mitered
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5c = 0.0463
                        HDS5y = 0.75
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5c = 0.0463
                        HDS5y = 0.75
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5c = 0.0463
                        HDS5y = 0.75
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5c = 0.0463
                        HDS5y = 0.75
                End Select
            Case ExpressEnums.EnumINLEDGE.MainMenu_Sq_Edge
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5c = 0.0379
                        HDS5y = 0.69
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5c = 0.0398
                        HDS5y = 0.67
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5c = 0.04
                        HDS5y = 0.8
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5c = 0.0398
                        HDS5y = 0.67
                End Select
            Case ExpressEnums.EnumINLEDGE.MainMenu_Beveled
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5c = 0.0269
                        HDS5y = 0.77
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5c = 0.03
                        HDS5y = 0.74
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5c = 0.0327
                        HDS5y = 0.75
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5c = 0.0368
                        HDS5y = 0.83
                End Select
        End Select
        ' Submerged ratio HW/D = c·(Q/(A·√D))² + Y − 0.5·S. Example: a projecting round 2 ft pipe
        ' (c 0.0317, Y 0.69) with Q = 10 cfs and S = 0.01 has Q/(A√D) = 2.251. That gives HW/D =
        ' 0.161 + 0.69 − 0.005 = 0.846, so HWsub = 1.69 ft.
        HWi = HDS5c * (QCH(Sc).EngValue / (FullArea * PRISE(Sc).EngValue ^ 0.5)) ^ 2
        HWi = HWi + HDS5y - SLINV(Sc) * 0.5
        ' The submerged form counts only when the upstream energy reaches the inlet crown.
        ' Otherwise it is zero, and the unsubmerged form wins.
        If HGUP(Sc).EngValue + 1 * HVUP(Sc) >= INVU(Sc).EngValue + PRISE(Sc).EngValue Then
            HWsub = HWi * PRISE(Sc).EngValue
        Else
            HWsub = 0
        End If
        ' The unsubmerged slope term is 0.5·S². Beveled box and elliptical inlets set it and
        ' HcOvrD to zero below, which reduces the equation to the pure power form K·(Q/(A√D))^M.
        SlopeCorr = SLINV(Sc) ^ 2 * 0.5
        'Inlet control coefficients, unsubmerged
        Select Case INLEDGE(Sc)
            Case ExpressEnums.EnumINLEDGE.ExpressApp_Projecting
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5K = 0.034
                        HDS5M = 1.5
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5K = 0.0045
                        HDS5M = 2
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5K = 0.0145
                        HDS5M = 1.75
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5K = 0.0045
                        HDS5M = 2
                End Select
            Case ExpressEnums.EnumINLEDGE.ExpressApp_Mitered
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5K = 0.03
                        HDS5M = 1
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5K = 0.021
                        HDS5M = 1.33
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5K = 0.03
                        HDS5M = 1
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5K = 0.03
                        HDS5M = 1
                End Select
            Case ExpressEnums.EnumINLEDGE.MainMenu_Sq_Edge
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5K = 0.0083
                        HDS5M = 2
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5K = 0.0098
                        HDS5M = 2
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        HDS5K = 0.061
                        HDS5M = 0.75
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        HDS5K = 0.001
                        HDS5M = 2
                End Select
            Case ExpressEnums.EnumINLEDGE.MainMenu_Beveled
                Select Case LType(Sc)
                    Case ExpressEnums.EnumLType.ExpressApp_Arch
                        HDS5K = 0.003
                        HDS5M = 2
                    Case ExpressEnums.EnumLType.ExpressApp_Cir
                        HDS5K = 0.0018
                        HDS5M = 2.5
                    Case ExpressEnums.EnumLType.ExpressApp_Box
                        SlopeCorr = 0
                        HcOvrD = 0
                        HDS5K = 0.498
                        HDS5M = 0.667
                    Case ExpressEnums.EnumLType.ExpressApp_Ell
                        SlopeCorr = 0
                        HcOvrD = 0
                        HDS5K = 0.536
                        HDS5M = 0.622
                End Select
        End Select
        ' Unsubmerged HW/D = HcOvrD + K·(Q/(A√D))^M − slope term, so HcOvrD from this scenario's
        ' critical-depth step must already be in place.
        HWi = HcOvrD + HDS5K * (QCH(Sc).EngValue / (FullArea * PRISE(Sc).EngValue ^ 0.5)) ^ HDS5M
        HWi -= SlopeCorr
        HWunsub = HWi * PRISE(Sc).EngValue
        ' Inlet-control headwater is the larger of the two forms, measured above the upstream
        ' invert. It governs when it exceeds the outlet-control headwater HGUP + JLC·HVUP. Under
        ' inlet control EGJ equals HGJ; under outlet control EGJ works out to HGUP + HVUP.
        If HWunsub > HWsub Then
            InletControl(Sc) = INVU(Sc).EngValue + HWunsub
        Else
            InletControl(Sc) = INVU(Sc).EngValue + HWsub
        End If
        If InletControl(Sc) > HGUP(Sc).EngValue + JLC * HVUP(Sc) Then
            InlControl(Sc) = True
        Else
            InlControl(Sc) = False
        End If
        If InlControl(Sc) Then
            HGJ(Sc).EngValue = InletControl(Sc)
            EGJ(Sc) = HGJ(Sc).EngValue
        Else
            HGJ(Sc).EngValue = HGUP(Sc).EngValue + JLC * HVUP(Sc)
            EGJ(Sc) = HGJ(Sc).EngValue + (1 - JLC) * HVUP(Sc)
        End If
        EGD(Sc) = HGDN(Sc).EngValue + HVDN(Sc)
        EGU(Sc) = HGUP(Sc).EngValue + HVUP(Sc)
        ' Flows below zero or above 32000 are set to zero and fall through to LBLERR, so the run
        ' is flagged as failed.
        If QCH(Sc).EngValue < 0 Or QCH(Sc).EngValue > 32000 Then
            QCH(Sc).EngValue = 0
        Else
            ' Circular and box barrels whose upstream water is within 0.01 ft (times SIFeet) of
            ' critical depth get the supercritical profile. For round pipes CRITICAL runs again,
            ' so that TCR holds the critical angle and ARDN the critical area when SuperCrit
            ' starts.
            If LType(Sc) <> ExpressEnums.EnumLType.ExpressApp_Ell And LType(Sc) <> ExpressEnums.EnumLType.ExpressApp_Arch AndAlso Math.Abs(HGUP(Sc).EngValue - (INVU(Sc).EngValue + CD(Sc))) < 0.01 * SIFeet Then
                On Error GoTo 0
                If LType(Sc) = ExpressEnums.EnumLType.ExpressApp_Cir Then CRITICAL()
                SuperCrit(Sc, TCR)
            End If
            On Error GoTo 0
            Exit Sub
        End If
LBLERR:
        Msg = My.Resources.Module1_An_error_occurred_during_calculations_
        MsgBox(Msg, MsgBoxStyle.Critical, My.Resources.ExpressApp_Calculation_Error)
        ErrFlag = 0
        ErrorCalcStop = True
        On Error GoTo 0
    End Sub

    ' -------------
    Public Sub UpdateUnit()
        ' Sets the US customary constants used by every formula, and rebuilds the parenthesised
        ' unit labels from the current unit types. The constants do not change with the unit
        ' system; only the labels and UnitFormat do (four decimals for SI, two otherwise). It also
        ' sets IDF to 8, which Main needs before sizing the intensity arrays, and resets JLC to
        ' zero.
        PI = 3.1415925
        g = 32.16
        InchPerFt = 12
        ManEq = 1.486
        RatK = 1
        Cw = 2.3
        Cbcw = 3.09
        CurbK = 0.6
        CWw = 3
        ManDia = 2.16
        GutterKc = 0.56
        IDF = 8
        JLC = 0
        UnitFormat = IIf(UnitConvertersManager.IsSI, "0.0000", "0.00")
        UnitIn = "(" & LengthIn2MM.Unit & ")"
        UnitFeet = "(" & LengthFt2M.Unit & ")"
        UnitAcre = "(" & AreaAc2Ha.Unit & ")"
        UnitArea = "(" & AreaSqft2Sqm.Unit & ")"
        UnitQ = "(" & FlowCfs2Cms.Unit & ")"
        UnitSlope = "(" & LengthFt2M.Unit & "/" & LengthFt2M.Unit & ")"
        UnitVel = "(" & VelFts2Ms.Unit & ")"
        UnitIntensity = "(" & IntensityInhr2Cmhr.Unit & ")"
        UnitVol = "(" & VolCuft2Cum.Unit & ")"
        UnitTime = My.Resources.ExpressApp__hrs_
    End Sub

    ''' <summary>
    ''' Start-up: sets constants and design defaults, sizes every per-scenario array to Max + 1 = 2
    ''' entries, loads the centroid table and shows the splash form. UpdateUnit must run before the
    ''' IDF-sized arrays are created, and Centroid must be dimensioned before LoadCentroid fills it.
    ''' ReDim without Preserve leaves every array at default values.
    ''' </summary>
    Public Sub Main()
        Max = 1
        UpdateUnit()
        SIFeet = 1
        GoMetric = False
        VD = 3 ' Design velocity
        MNPS = 12 ' Minimum pipe size
        MXPS = 120 ' Maximum pipe size
        OMIT21 = True ' Default is to omit 21 In
        OMIT27 = True ' Default is to omit 27 In
        OMIT33 = True ' Default is to omit 33 In
        MinSlope = 0.2 ' Minimum slope
        CurbHeight = 0.5
        NVI = 0.016 ' Manning coefficient
        DesignD = 0.3 ' Design depth

        Title = My.Resources.ExpressApp_New_hxp
        IDFTITLE = My.Resources.ExpressApp_New_idf
        ' The intensity tables get IDF + 1 = 9 entries, using the IDF value UpdateUnit has just
        ' set.
        ReDim MIN5(IDF)
        ReDim MIN15(IDF)
        ReDim MIN30(IDF)
        ReDim MIN60(IDF)
        H35 = 0
        NOAA = 0

        IDFType = ExpressEnums.EnumIDFType.ExpressApp_FHA

        ReDim CurrentCalc(Max)
        ReDim INVD(Max)
        ReDim INVU(Max)
        ReDim RLC(Max)
        ReDim SLINV(Max)
        ReDim PRISE(Max)
        ReDim PSPAN(Max)
        ReDim LType(Max)
        ReDim NB(Max)
        ReDim NVC(Max)
        ReDim INLEDGE(Max)
        ReDim TOPELEV(Max)
        ReDim TOPWIDTH(Max)
        ReDim CRESTWIDTH(Max)
        ReDim QMIN(Max)
        ReDim QMax(Max)
        ReDim QINCR(Max)
        ReDim QCH(Max)
        ReDim QTop(Max)
        ReDim QTotal(Max)
        ReDim StartHG(Max)
        ReDim InletControl(Max)
        ReDim InlControl(Max)
        ReDim JL(Max)
        ReDim HGDN(Max)
        ReDim HGUP(Max)
        ReDim HGJ(Max)
        ReDim EGD(Max)
        ReDim EGU(Max)
        ReDim EGJ(Max)
        ReDim HVDN(Max)
        ReDim HVUP(Max)
        ReDim SEUP(Max)
        ReDim SEDN(Max)
        ReDim ARDN(Max)
        ReDim ARUP(Max)
        ReDim VDN(Max)
        ReDim VUP(Max)
        ReDim NDepth(Max)
        ReDim DEPD(Max)
        ReDim DEPU(Max)
        ReDim CD(Max)
        ReDim HGJ2(Max)
        ReDim HGJ1(Max)
        ReDim HVJ2(Max)
        ReDim HVJ1(Max)
        ReDim JmpLoc(Max)
        ReDim JmpLen(Max)
        ReDim Jump(Max)

        ReDim Centroid(100)
        LoadCentroid()
        ReDim ChCurrentCalc(Max)
        ReDim ChType(Max)
        ReDim BWidth(Max)
        ReDim SideSlopeL(Max)
        ReDim SideSlopeR(Max)
        ReDim DepthDia(Max)
        ReDim Sx(Max)
        ReDim Sw(Max)
        ReDim GutterWidth(Max)
        ReDim ChSLINV(Max)
        ReDim ChNVC(Max)
        ReDim ChMethod(Max)
        ReDim ChQMIN(Max)
        ReDim ChQMax(Max)
        ReDim ChQINCR(Max)
        ReDim ChKnownD(Max)
        ReDim ChInvEl(Max)
        ReDim StaEl(50, 1, Max) ' station (0) and elevation (1) of each point of the section
        ReDim ChUNVC(50, Max)
        ReDim InCurrentCalc(Max)
        ReDim InlType(Max)
        ReDim INL(Max)
        ReDim INGS(Max)
        ReDim INSW(Max)
        ReDim INSX(Max)
        ReDim INTH(Max)
        ReDim INGW(Max)
        ReDim GAREA(Max)
        ReDim GTL(Max)
        ReDim GTW(Max)
        ReDim INLSAG(Max)
        ReDim DEPINL(Max)
        ReDim GUTTERNV(Max)
        ReDim InlMethod(Max)
        ReDim InlQMIN(Max)
        ReDim InlQMax(Max)
        ReDim InlMaxD(Max)
        ReDim QC(Max)
        ReDim QBY(Max)
        ReDim InletSpread(Max)
        ReDim InletDepth(Max)
        ReDim GutterSpread(Max)
        ReDim GutterDepth(Max)
        ReDim HydCurrentCalc(Max)
        ReDim HydType(Max)
        ReDim AR(Max)
        ReDim CN(Max)
        ReDim CompCN(Max, 6)
        ReDim CompA(Max, 6)
        ReDim TcMethod(Max)
        ReDim TC(Max)
        ReDim DIST(Max)
        ReDim STDUR(Max)
        ReDim SHF(Max)
        ReDim FI(Max)
        ReDim QTarget(Max)
        ReDim DUR(Max)
        ReDim Hydro(Max)
        ReDim QPK(Max)
        ReDim TPK(Max)
        ReDim VOL(Max)
        ReDim TOTP(Max)
        ReDim MSTOR(Max)
        ReDim Hyd(Max)
        ReDim VOLIn(Max)
        ReDim HOut(Max)
        ReDim VOLOut(Max)
        ReDim INTENS(Max)
        ReDim ReqStor(Max)
        ReDim SCSP(IDF)
        ReDim SCS6(IDF)
        ReDim PT(Max)
        ' StageMax sizes the five stage arrays below to 11 entries each.
        PN = 2880
        StageMax = 10
        ReDim PStage(StageMax)
        ReDim ReqDia(StageMax)
        ReDim ReqVel(StageMax)
        ReDim ReqTime(StageMax)
        ReDim OrifArea(StageMax)
        ReDim SHEETNV(Max, 3)
        ReDim SHEETFL(Max, 3)
        ReDim SHEETPRECIP(Max, 3)
        ReDim SHEETSLOPE(Max, 3)
        ReDim SHALLOWFL(Max, 3)
        ReDim SHALLOWSLOPE(Max, 3)
        ReDim SHALLOWVEL(Max, 3)
        ReDim CHANNELAREA(Max, 3)
        ReDim CHANNELWP(Max, 3)
        ReDim CHANNELSLOPE(Max, 3)
        ReDim CHANNELNV(Max, 3)
        ReDim CHANNELFL(Max, 3)
        ReDim BS(Max)
        ReDim HYL(Max)
        ReDim WeirType(Max)
        ReDim WeirMethod(Max)
        ReDim WeirL(Max)
        ReDim WeirD(Max)
        ReDim Weira(Max)
        ReDim Weirz(Max)
        ReDim Weirx(Max)
        ReDim WeirCoeff(Max)
        ReDim WeirCrest(Max)
        ReDim WeirCurrentCalc(Max)
        ReDim WeirQINCR(Max)
        ReDim WeirQMax(Max)
        ReDim WeirKnownD(Max)
        ' The splash form is shown only after all state is ready.
        My.Forms.SplashScreen.Show()
    End Sub

    ''' <summary>
    ''' Reads a number from text. Strings that IsNumeric accepts are converted whole, following the
    ''' current culture. Anything else goes through Val, which reads leading digits with a period as
    ''' decimal mark: "12.5 ft" gives 12.5, and a word such as the crown label gives 0.
    ''' </summary>
    Public Function HHVal(ByVal str As String) As Single
        If IsNumeric(str) Then
            Return str
        Else
            Return Val(str)
        End If
    End Function

    ' ---------------
    Public Sub HHWriteLine(ByVal FN As Int32, ByVal ParamArray OBJ() As Object)
        ' Replaces Nothing arguments with empty strings before FileSystem.WriteLine writes them to
        ' open file number FN. When a caller passes an array directly as the ParamArray, that
        ' array itself is changed.
        For I As Integer = 0 To OBJ.Length - 1
            If OBJ(I) Is Nothing Then OBJ(I) = String.Empty
        Next
        FileSystem.WriteLine(FN, OBJ)
    End Sub

End Module
