Imports Autodesk.Civil.Runtime
Imports Autodesk.Civil

Imports Autodesk.Civil.Roadway.DatabaseServices


''' <summary>
''' This is a subassembly that draws a chain of up to 12 coded links from the attachment point. Each
''' link has its own width, height, point code and link codes. The links are then closed into a
''' single coded shape, on either side.
''' </summary>
Public Class CodedLinkMulti2
    Inherits SATemplate
    '============================================================================
    'SubassemblyName	    : CodedLinkMulti2
    'SubassemblyCode	    : CDL8
    'Units				    : Imperial/Metric
    'Summary			    : Create a Coded Link with a multiple point code
    '                           between each extension
    'Description		    : Please refer to the subassembly's driving tutorial
    'Revision History	    :
    '                       23/09/2013 Rev 1
    '----------------------------------------------------------------------------
    'This is a custom subassembly
    '============================================================================
#Region "Codes"

    ''' <summary>
    ''' A value of 1 selects the left side, and any other value selects the right.
    ''' </summary>
    Private Const SideDef As Int32 = 0
    ''' <summary>
    ''' With the default of zero links, the draw step exits before adding anything.
    ''' </summary>
    Private Const NoOfLinksDef As Int32 = 0
    Private Const ShapeCodesDef As String = "Beton"

    Private Const PointCode0Def As String = "P0"
    Private Const PointCode1Def As String = "P1"
    Private Const PointCode2Def As String = "P2"
    Private Const PointCode3Def As String = "P3"
    Private Const PointCode4Def As String = "P4"
    Private Const PointCode5Def As String = "P5"
    Private Const PointCode6Def As String = "P6"
    Private Const PointCode7Def As String = "P7"
    Private Const PointCode8Def As String = "P8"
    Private Const PointCode9Def As String = "P9"
    Private Const PointCode10Def As String = "P10"
    Private Const PointCode11Def As String = "P11"
    Private Const PointCode12Def As String = "P12"

    Private Const LinkCode1Def As String = "L1"
    Private Const LinkCode2Def As String = "L2"
    Private Const LinkCode3Def As String = "L3"
    Private Const LinkCode4Def As String = "L4"
    Private Const LinkCode5Def As String = "L5"
    Private Const LinkCode6Def As String = "L6"
    Private Const LinkCode7Def As String = "L7"
    Private Const LinkCode8Def As String = "L8"
    Private Const LinkCode9Def As String = "L9"
    Private Const LinkCode10Def As String = "L10"
    Private Const LinkCode11Def As String = "L11"
    Private Const LinkCode12Def As String = "L12"

    ''' <summary>
    ''' All increments default to zero. In the draw step a zero width becomes 0.001, so a default
    ''' chain has points 0.001 apart horizontally.
    ''' </summary>
    Private Const W0Def As Double = 0.0R
    Private Const Z0Def As Double = 0.0R
    Private Const W1Def As Double = 0.0R
    Private Const Z1Def As Double = 0.0R
    Private Const W2Def As Double = 0.0R
    Private Const Z2Def As Double = 0.0R
    Private Const W3Def As Double = 0.0R
    Private Const Z3Def As Double = 0.0R
    Private Const W4Def As Double = 0.0R
    Private Const Z4Def As Double = 0.0R
    Private Const W5Def As Double = 0.0R
    Private Const Z5Def As Double = 0.0R
    Private Const W6Def As Double = 0.0R
    Private Const Z6Def As Double = 0.0R
    Private Const W7Def As Double = 0.0R
    Private Const Z7Def As Double = 0.0R
    Private Const W8Def As Double = 0.0R
    Private Const Z8Def As Double = 0.0R
    Private Const W9Def As Double = 0.0R
    Private Const Z9Def As Double = 0.0R
    Private Const W10Def As Double = 0.0R
    Private Const Z10Def As Double = 0.0R
    Private Const W11Def As Double = 0.0R
    Private Const Z11Def As Double = 0.0R
    Private Const W12Def As Double = 0.0R
    Private Const Z12Def As Double = 0.0R

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' This registers every parameter with its default. The names must match the strings read in
    ''' DrawImplement, because a read that finds no value silently falls back to the default
    ''' constant.
    ''' </summary>
    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)
        MyBase.GetInputParametersImplement(corridorState)

        Dim nameParamStringCollection As ParamStringCollection = corridorState.ParamsString
        Dim doubleParamDoubleCollection As ParamDoubleCollection = corridorState.ParamsDouble
        Dim longParamLongCollection As ParamLongCollection = corridorState.ParamsLong

        ' Add input parameters
        longParamLongCollection.Add("Side", SideDef)
        ' The draw step caps this at 12 and treats negative values as zero after recording an
        ' error.
        longParamLongCollection.Add("NoOfLinks", NoOfLinksDef)
        nameParamStringCollection.Add("CodeForme", ShapeCodesDef)

        ' Point code for P0
        nameParamStringCollection.Add("CodeP0", PointCode0Def)

        ' Offset of P0 from the attachment point
        doubleParamDoubleCollection.Add("dW0", W0Def)
        doubleParamDoubleCollection.Add("dZ0", Z0Def)

        ' Horizontal and vertical increments, point and link codes for the group P1-L1
        ' P0 to P1 distance
        doubleParamDoubleCollection.Add("dW1", W1Def)
        doubleParamDoubleCollection.Add("dZ1", Z1Def)
        nameParamStringCollection.Add("CodeP1", PointCode1Def)
        nameParamStringCollection.Add("CodeL1", LinkCode1Def)

        ' Horizontal and vertical increments, point and link codes for the group P2-L2
        ' P1 to P2 distance
        doubleParamDoubleCollection.Add("dW2", W2Def)
        doubleParamDoubleCollection.Add("dZ2", Z2Def)
        nameParamStringCollection.Add("CodeP2", PointCode2Def)
        nameParamStringCollection.Add("CodeL2", LinkCode2Def)

        ' Horizontal and vertical increments, point and link codes for the group P3
        ' P2 to P3 distance
        doubleParamDoubleCollection.Add("dW3", W3Def)
        doubleParamDoubleCollection.Add("dZ3", Z3Def)
        nameParamStringCollection.Add("CodeP3", PointCode3Def)
        nameParamStringCollection.Add("CodeL12", LinkCode12Def)

        ' Horizontal and vertical increments, point and link codes for the group P4-L3
        ' P3 to P4 distance
        doubleParamDoubleCollection.Add("dW4", W4Def)
        doubleParamDoubleCollection.Add("dZ4", Z4Def)
        nameParamStringCollection.Add("CodeP4", PointCode4Def)
        nameParamStringCollection.Add("CodeL3", LinkCode3Def)

        ' Horizontal and vertical increments, point and link codes for the group P5-L4
        ' P4 to P5 distance
        doubleParamDoubleCollection.Add("dW5", W5Def)
        doubleParamDoubleCollection.Add("dZ5", Z5Def)
        nameParamStringCollection.Add("CodeP5", PointCode5Def)
        nameParamStringCollection.Add("CodeL4", LinkCode4Def)

        ' Horizontal and vertical increments, point and link codes for the group P6-L5
        ' P5 to P6 distance
        doubleParamDoubleCollection.Add("dW6", W6Def)
        doubleParamDoubleCollection.Add("dZ6", Z6Def)
        nameParamStringCollection.Add("CodeP6", PointCode6Def)
        nameParamStringCollection.Add("CodeL5", LinkCode5Def)

        ' Horizontal and vertical increments, point and link codes for the group P7-L6
        ' P6 to P7 distance
        doubleParamDoubleCollection.Add("dW7", W7Def)
        doubleParamDoubleCollection.Add("dZ7", Z7Def)
        nameParamStringCollection.Add("CodeP7", PointCode7Def)
        nameParamStringCollection.Add("CodeL6", LinkCode6Def)

        ' Horizontal and vertical increments, point and link codes for the group P8-L7
        ' P7 to P8 distance
        doubleParamDoubleCollection.Add("dW8", W8Def)
        doubleParamDoubleCollection.Add("dZ8", Z8Def)
        nameParamStringCollection.Add("CodeP8", PointCode8Def)
        nameParamStringCollection.Add("CodeL7", LinkCode7Def)

        ' Horizontal and vertical increments, point and link codes for the group P9-L8
        ' P8 to P9 distance
        doubleParamDoubleCollection.Add("dW9", W9Def)
        doubleParamDoubleCollection.Add("dZ9", Z9Def)
        nameParamStringCollection.Add("CodeP9", PointCode9Def)
        nameParamStringCollection.Add("CodeL8", LinkCode8Def)

        ' Horizontal and vertical increments, point and link codes for the group P10-L9
        ' P9 to P10 distance
        doubleParamDoubleCollection.Add("dW10", W10Def)
        doubleParamDoubleCollection.Add("dZ10", Z10Def)
        nameParamStringCollection.Add("CodeP10", PointCode10Def)
        nameParamStringCollection.Add("CodeL9", LinkCode9Def)

        ' Horizontal and vertical increments, point and link codes for the group P11-L10
        ' P10 to P11 distance
        doubleParamDoubleCollection.Add("dW11", W11Def)
        doubleParamDoubleCollection.Add("dZ11", Z11Def)
        nameParamStringCollection.Add("CodeP11", PointCode11Def)
        nameParamStringCollection.Add("CodeL10", LinkCode10Def)

        ' Horizontal and vertical increments, point and link codes for the group P12-L11
        ' P11 to P12 distance
        doubleParamDoubleCollection.Add("dW12", W12Def)
        doubleParamDoubleCollection.Add("dZ12", Z12Def)
        nameParamStringCollection.Add("CodeP12", PointCode12Def)
        nameParamStringCollection.Add("CodeL11", LinkCode11Def)
    End Sub

    ''' <summary>
    ''' This draws the base point P0 offset from the attachment point, then one point and one link
    ''' per step, each step moving by its own width and height. All the links are then closed into
    ''' one shape coded with CodeForme.
    ''' </summary>
    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)
        ' You can obtain the corresponding PointCollection, Links, or Shapes
        ' from the corridorState object using the Points, Links, or Shapes
        ' properties.

        ' for each point in the link's point array, increment 
        ' the current offset by the value of the W array and the current elevation
        ' by the value of the Z array

        Dim pPoints As PointCollection
        Dim pLinks As LinkCollection
        Dim pShapes As ShapeCollection

        '---- variables for parameters handling

        Dim vdCurrentOffsetInit As Double
        Dim vdOffset As Double
        Dim vdCurrentElevation As Double
        Dim vnSide As Long
        Dim vsCodeForme As String

        'Point, horizontal and vertical increment and link codes
        Dim vdW() As Double
        Dim vdZ() As Double
        Dim vsCodes() As String
        Dim vsPCodeP0 As String
        Dim vsPCodeP1 As String
        Dim vsPCodeP2 As String
        Dim vsPCodeP3 As String
        Dim vsPCodeP4 As String
        Dim vsPCodeP5 As String
        Dim vsPCodeP6 As String
        Dim vsPCodeP7 As String
        Dim vsPCodeP8 As String
        Dim vsPCodeP9 As String
        Dim vsPCodeP10 As String
        Dim vsPCodeP11 As String
        Dim vsPCodeP12 As String

        Dim vsCodeL0 As String
        Dim vsCodeL1 As String
        Dim vsCodeL2 As String
        Dim vsCodeL3 As String
        Dim vsCodeL4 As String
        Dim vsCodeL5 As String
        Dim vsCodeL6 As String
        Dim vsCodeL7 As String
        Dim vsCodeL8 As String
        Dim vsCodeL9 As String
        Dim vsCodeL10 As String
        Dim vsCodeL11 As String

        Dim vdW0 As Double
        Dim vdZ0 As Double
        Dim vdW1 As Double
        Dim vdZ1 As Double
        Dim vdW2 As Double
        Dim vdZ2 As Double
        Dim vdW3 As Double
        Dim vdZ3 As Double
        Dim vdW4 As Double
        Dim vdZ4 As Double
        Dim vdW5 As Double
        Dim vdZ5 As Double
        Dim vdW6 As Double
        Dim vdZ6 As Double
        Dim vdW7 As Double
        Dim vdZ7 As Double
        Dim vdW8 As Double
        Dim vdZ8 As Double
        Dim vdW9 As Double
        Dim vdZ9 As Double
        Dim vdW10 As Double
        Dim vdZ10 As Double
        Dim vdW11 As Double
        Dim vdZ11 As Double
        Dim vdW12 As Double
        Dim vdZ12 As Double

        Dim vsPoints() As Autodesk.Civil.Roadway.DatabaseServices.Point
        Dim vsLinks() As Autodesk.Civil.Roadway.DatabaseServices.Link

        ' -- Retrieves values of parameters   
        Try
            ' Every parameter read is wrapped the same way. If the value cannot be read, the
            ' matching default constant is used instead, so drawing never stops for a missing
            ' parameter.
            vnSide = corridorState.ParamsLong.Value("Side")
        Catch
            vnSide = SideDef
        End Try

        vdCurrentOffsetInit = 1

        ' Only a Side value of 1 flips the sign to left. Every other value, including out-of-range
        ' ones, is drawn on the right. The sign multiplies every horizontal width, so widths are
        ' entered as positive distances away from the attachment point.
        If vnSide = 1 Then ' the subassembly is on the left side
            vdCurrentOffsetInit = -1
        End If

        'Retrieves the number of links
        Dim vnNoOfLinks As Long
        Try
            vnNoOfLinks = corridorState.ParamsLong.Value("NoOfLinks")
        Catch
            vnNoOfLinks = NoOfLinksDef
        End Try

        ' A count of zero leaves before any point is added, so nothing is drawn. A negative count
        ' records an error and is then treated as zero. In that case drawing continues: the base
        ' point is still added, the loop does not run, and the shape receives an empty link array.
        If vnNoOfLinks = 0 Then
            Exit Sub
        ElseIf vnNoOfLinks < 0 Then
            Utilities.RecordError(corridorState, CorridorError.NoOfOcurrencesOutOfRange, "NoOfLinks", "LinkMulti")
            vnNoOfLinks = 0
        End If

        '--- Code Parameters

        ' Shape code
        Try
            vsCodeForme = corridorState.ParamsString.Value("CodeForme")
        Catch
            vsCodeForme = ShapeCodesDef
        End Try

        ' --- Point codes

        ' P0 Point Code
        Try
            vsPCodeP0 = corridorState.ParamsString.Value("CodeP0")
        Catch
            vsPCodeP0 = PointCode0Def
        End Try

        ' P1 Point Code	
        Try
            vsPCodeP1 = corridorState.ParamsString.Value("CodeP1")
        Catch
            vsPCodeP1 = PointCode1Def
        End Try

        ' P2 Point Code	
        Try
            vsPCodeP2 = corridorState.ParamsString.Value("CodeP2")
        Catch
            vsPCodeP2 = PointCode2Def
        End Try

        ' P3 Point Code	
        Try
            vsPCodeP3 = corridorState.ParamsString.Value("CodeP3")
        Catch
            vsPCodeP3 = PointCode3Def
        End Try

        ' P4 Point Code	
        Try
            vsPCodeP4 = corridorState.ParamsString.Value("CodeP4")
        Catch
            vsPCodeP4 = PointCode4Def
        End Try

        ' P5 Point Code	
        Try
            vsPCodeP5 = corridorState.ParamsString.Value("CodeP5")
        Catch
            vsPCodeP5 = PointCode5Def
        End Try

        ' P6 Point Code	
        Try
            vsPCodeP6 = corridorState.ParamsString.Value("CodeP6")
        Catch
            vsPCodeP6 = PointCode6Def
        End Try

        ' P7 Point Code	
        Try
            vsPCodeP7 = corridorState.ParamsString.Value("CodeP7")
        Catch
            vsPCodeP7 = PointCode7Def
        End Try

        ' P8 Point Code	
        Try
            vsPCodeP8 = corridorState.ParamsString.Value("CodeP8")
        Catch
            vsPCodeP8 = PointCode8Def
        End Try

        ' P9 Point Code	
        Try
            vsPCodeP9 = corridorState.ParamsString.Value("CodeP9")
        Catch
            vsPCodeP9 = PointCode9Def
        End Try

        ' P10 Point Code	
        Try
            vsPCodeP10 = corridorState.ParamsString.Value("CodeP10")
        Catch
            vsPCodeP10 = PointCode10Def
        End Try

        ' P11 Point Code	
        Try
            vsPCodeP11 = corridorState.ParamsString.Value("CodeP11")
        Catch
            vsPCodeP11 = PointCode11Def
        End Try

        ' P12 Point Code	
        Try
            vsPCodeP12 = corridorState.ParamsString.Value("CodeP12")
        Catch
            vsPCodeP12 = PointCode12Def
        End Try

        ' --- Link codes

        'L1 Link Code
        Try
            ' The link variables are numbered one below their parameter: vsCodeL0 holds CodeL1,
            ' and so on up to vsCodeL11 holding CodeL12. vsCodes(i) is therefore the code of the
            ' link drawn at step i.
            vsCodeL0 = corridorState.ParamsString.Value("CodeL1")
        Catch
            vsCodeL0 = LinkCode1Def
        End Try

        'L2 Link Code	
        Try
            vsCodeL1 = corridorState.ParamsString.Value("CodeL2")
        Catch
            vsCodeL1 = LinkCode2Def
        End Try

        'L3 Link Code	
        Try
            vsCodeL2 = corridorState.ParamsString.Value("CodeL3")
        Catch
            vsCodeL2 = LinkCode3Def
        End Try

        'L4 Link Code	
        Try
            vsCodeL3 = corridorState.ParamsString.Value("CodeL4")
        Catch
            vsCodeL3 = LinkCode4Def
        End Try

        'L5 Link Code	
        Try
            vsCodeL4 = corridorState.ParamsString.Value("CodeL5")
        Catch
            vsCodeL4 = LinkCode5Def
        End Try

        'L6 Link Code	
        Try
            vsCodeL5 = corridorState.ParamsString.Value("CodeL6")
        Catch
            vsCodeL5 = LinkCode6Def
        End Try

        'L7 Link Code	
        Try
            vsCodeL6 = corridorState.ParamsString.Value("CodeL7")
        Catch
            vsCodeL6 = LinkCode7Def
        End Try

        'L8 Link Code	
        Try
            vsCodeL7 = corridorState.ParamsString.Value("CodeL8")
        Catch
            vsCodeL7 = LinkCode8Def
        End Try

        'L9 Link Code	
        Try
            vsCodeL8 = corridorState.ParamsString.Value("CodeL9")
        Catch
            vsCodeL8 = LinkCode9Def
        End Try

        'L10 Link Code	
        Try
            vsCodeL9 = corridorState.ParamsString.Value("CodeL10")
        Catch
            vsCodeL9 = LinkCode10Def
        End Try

        'L11 Link Code	
        Try
            vsCodeL10 = corridorState.ParamsString.Value("CodeL11")
        Catch
            vsCodeL10 = LinkCode11Def
        End Try

        'L12 Link Code	
        Try
            vsCodeL11 = corridorState.ParamsString.Value("CodeL12")
        Catch
            vsCodeL11 = LinkCode12Def
        End Try

        ' --- Coord Parameters

        '------- Base point P0

        'horizontal offset W0	
        Try
            vdW0 = corridorState.ParamsDouble.Value("dW0")
        Catch
            vdW0 = W0Def
        End Try

        'Vertical offset Z0	
        Try
            vdZ0 = corridorState.ParamsDouble.Value("dZ0")
        Catch
            vdZ0 = Z0Def
        End Try

        '------- Group P1-L1

        'horizontal offset W1	
        Try
            vdW1 = corridorState.ParamsDouble.Value("dW1")
        Catch
            vdW1 = W1Def
        End Try
        'Vertical offset Z1	
        Try
            vdZ1 = corridorState.ParamsDouble.Value("dZ1")
        Catch
            vdZ1 = Z1Def
        End Try

        '------- Group P2-L2

        'horizontal offset W2	
        Try
            vdW2 = corridorState.ParamsDouble.Value("dW2")
        Catch
            vdW2 = W2Def
        End Try
        'Vertical offset Z2	
        Try
            vdZ2 = corridorState.ParamsDouble.Value("dZ2")
        Catch
            vdZ2 = Z2Def
        End Try

        '------- Group P3-L3

        'horizontal offset W3	
        Try
            vdW3 = corridorState.ParamsDouble.Value("dW3")
        Catch
            vdW3 = W3Def
        End Try
        'Vertical offset Z3	
        Try
            vdZ3 = corridorState.ParamsDouble.Value("dZ3")
        Catch
            vdZ3 = Z3Def
        End Try

        '------- Group P4-L4

        'horizontal offset W4	
        Try
            vdW4 = corridorState.ParamsDouble.Value("dW4")
        Catch
            vdW4 = W4Def
        End Try
        'Vertical offset Z4	
        Try
            vdZ4 = corridorState.ParamsDouble.Value("dZ4")
        Catch
            vdZ4 = Z4Def
        End Try

        '------- Group P5-L5

        'horizontal offset W5	
        Try
            vdW5 = corridorState.ParamsDouble.Value("dW5")
        Catch
            vdW5 = W5Def
        End Try
        'Vertical offset Z5	
        Try
            vdZ5 = corridorState.ParamsDouble.Value("dZ5")
        Catch
            vdZ5 = Z5Def
        End Try

        '------- Group P6-L6

        'horizontal offset W6	
        Try
            vdW6 = corridorState.ParamsDouble.Value("dW6")
        Catch
            vdW6 = W6Def
        End Try
        'Vertical offset Z6	
        Try
            vdZ6 = corridorState.ParamsDouble.Value("dZ6")
        Catch
            vdZ6 = Z6Def
        End Try

        '------- Group P7-L7

        'horizontal offset W7	
        Try
            vdW7 = corridorState.ParamsDouble.Value("dW7")
        Catch
            vdW7 = W7Def
        End Try
        'Vertical offset Z7	
        Try
            vdZ7 = corridorState.ParamsDouble.Value("dZ7")
        Catch
            vdZ7 = Z7Def
        End Try

        '------- Group P8-L8

        'horizontal offset W8	
        Try
            vdW8 = corridorState.ParamsDouble.Value("dW8")
        Catch
            vdW8 = W8Def
        End Try
        'Vertical offset Z8	
        Try
            vdZ8 = corridorState.ParamsDouble.Value("dZ8")
        Catch
            vdZ8 = Z8Def
        End Try

        '------- Group P9-L9

        'horizontal offset W9	
        Try
            vdW9 = corridorState.ParamsDouble.Value("dW9")
        Catch
            vdW9 = W9Def
        End Try
        'Vertical offset Z9	
        Try
            vdZ9 = corridorState.ParamsDouble.Value("dZ9")
        Catch
            vdZ9 = Z9Def
        End Try

        '------- Group P10-L10

        'horizontal offset W10	
        Try
            vdW10 = corridorState.ParamsDouble.Value("dW10")
        Catch
            vdW10 = W10Def
        End Try
        'Vertical offset Z10	
        Try
            vdZ10 = corridorState.ParamsDouble.Value("dZ10")
        Catch
            vdZ10 = Z10Def
        End Try

        '------- Group P11-L11

        'horizontal offset W11	
        Try
            vdW11 = corridorState.ParamsDouble.Value("dW11")
        Catch
            vdW11 = W11Def
        End Try
        'Vertical offset Z11	
        Try
            vdZ11 = corridorState.ParamsDouble.Value("dZ11")
        Catch
            vdZ11 = Z11Def
        End Try

        '------- Group P12-L12

        'horizontal offset W12	
        Try
            vdW12 = corridorState.ParamsDouble.Value("dW12")
        Catch
            vdW12 = W12Def
        End Try
        'Vertical offset Z12	
        Try
            vdZ12 = corridorState.ParamsDouble.Value("dZ12")
        Catch
            vdZ12 = Z12Def
        End Try


        'dim each link with the respective point and link code data

        ReDim vdW(11)
        ReDim vdZ(11)
        ReDim vsCodes(11)

        vsCodes(0) = vsCodeL0
        vsCodes(1) = vsCodeL1
        vsCodes(2) = vsCodeL2
        vsCodes(3) = vsCodeL3
        vsCodes(4) = vsCodeL4
        vsCodes(5) = vsCodeL5
        vsCodes(6) = vsCodeL6
        vsCodes(7) = vsCodeL7
        vsCodes(8) = vsCodeL8
        vsCodes(9) = vsCodeL9
        vsCodes(10) = vsCodeL10
        vsCodes(11) = vsCodeL11

        ' Array slot i holds the increments of group i + 1. dW0 and dZ0 are kept apart because
        ' they place the base point, not a link.
        vdW(0) = vdW1
        vdZ(0) = vdZ1
        vdW(1) = vdW2
        vdZ(1) = vdZ2
        vdW(2) = vdW3
        vdZ(2) = vdZ3
        vdW(3) = vdW4
        vdZ(3) = vdZ4
        vdW(4) = vdW5
        vdZ(4) = vdZ5
        vdW(5) = vdW6
        vdZ(5) = vdZ6
        vdW(6) = vdW7
        vdZ(6) = vdZ7
        vdW(7) = vdW8
        vdZ(7) = vdZ8
        vdW(8) = vdW9
        vdZ(8) = vdZ9
        vdW(9) = vdW10
        vdZ(9) = vdZ10
        vdW(10) = vdW11
        vdZ(10) = vdZ11
        vdW(11) = vdW12
        vdZ(11) = vdZ12


        ' The array has 13 rows (0 to 12) and one column. Row 0 holds the CodeP0 value and is used
        ' for the base point. The point that ends step i (0-based) takes row i + 1, so with 12
        ' steps the last point reads row 12, which holds the CodeP12 value.
        Dim vsPointsCodes(12, 0) As String
        vsPointsCodes(0, 0) = vsPCodeP0
        vsPointsCodes(1, 0) = vsPCodeP1
        vsPointsCodes(2, 0) = vsPCodeP2
        vsPointsCodes(3, 0) = vsPCodeP3
        vsPointsCodes(4, 0) = vsPCodeP4
        vsPointsCodes(5, 0) = vsPCodeP5
        vsPointsCodes(6, 0) = vsPCodeP6
        vsPointsCodes(7, 0) = vsPCodeP7
        vsPointsCodes(8, 0) = vsPCodeP8
        vsPointsCodes(9, 0) = vsPCodeP9
        vsPointsCodes(10, 0) = vsPCodeP10
        vsPointsCodes(11, 0) = vsPCodeP11
        vsPointsCodes(12, 0) = vsPCodeP12

        ' Two slots are reused for every step. Slot 0 is the previous point and slot 1 is the new
        ' one, and slot 0 is moved forward after each link.
        ReDim vsPoints(1)

        ' Gets the collections 
        pPoints = corridorState.Points
        pLinks = corridorState.Links
        pShapes = corridorState.Shapes

        ' Adjusts the base point for the subassembly side	
        vdOffset = corridorState.CurrentOffset + vdCurrentOffsetInit * vdW0
        ' dZ0 lifts the base point above the attachment elevation and is not scaled by side.
        vdCurrentElevation = corridorState.CurrentElevation + vdZ0

        'creates links and points for each

        Dim vnCodesIndex As Int32
        Dim vsCodeIndex As Int32

        Dim vsCodesDummy() As String

        ' Twelve is the most steps the width, elevation and code arrays hold (indices 0 to 11).
        ' Larger counts are silently cut to 12, while the index vnCodesIndex + 1 into
        ' vsPointsCodes reaches row 12 at most.
        If vnNoOfLinks > 12 Then
            vnNoOfLinks = 12
        End If

        ' The array is sized to the final link count, so the shape is built from exactly the links
        ' drawn in the loop. The count is clamped to 12 before this line so the array never
        ' exceeds the number of defined steps.
        ReDim Preserve vsLinks(CInt(vnNoOfLinks) - 1)

        ' -- Adjust for Base Point
        Dim pPtA As Autodesk.Civil.Roadway.DatabaseServices.Point
        ' Points are added relative to the attachment point, so the current offset and elevation
        ' that were folded into vdOffset and vdCurrentElevation are subtracted back out. For
        ' example, right side, CurrentOffset 10, dW0 2, dZ0 0.3 gives vdOffset 12, and the base
        ' point lands at (2, 0.3).
        pPtA = pPoints.Add(vdOffset - corridorState.CurrentOffset, vdCurrentElevation - corridorState.CurrentElevation, vsPointsCodes(0, 0))

        'first point
        vsPoints(0) = pPtA

        Dim pLink As Autodesk.Civil.Roadway.DatabaseServices.Link

        For vnCodesIndex = 0 To CInt(vnNoOfLinks) - 1

            ' Don t allow to have a Point and Link at dw = 0
            If vdW(vnCodesIndex) = 0 Then
                ' A zero width is replaced so that two consecutive points never share an offset.
                ' The replacement is multiplied by the side sign on the next line, so the
                ' net step is 0.001 outward on either side. For example, left side gives -1 ×
                ' 0.001 = -0.001.
                vdW(vnCodesIndex) = 0.001
            End If

            ' --- Computes points Pt(x+1) from Pt(x)  (for x=0 : first point = Base Point)
            vdOffset = vdOffset + vdCurrentOffsetInit * vdW(vnCodesIndex)
            vdCurrentElevation = vdCurrentElevation + vdZ(vnCodesIndex)

            ' The offset is rebuilt from the running absolute value each step, so every point's
            ' position depends on all earlier widths. For example, right side, dW0 1, dW1 2, dW2 3
            ' puts points at relative offsets 1, 3 and 6.
            vsPoints(1) = pPoints.Add(vdOffset - corridorState.CurrentOffset, vdCurrentElevation - corridorState.CurrentElevation, vsPointsCodes(vnCodesIndex + 1, 0))

            ' --- Computes and stocks link Coll(x)  (for x=0 : first link# = link from Base Point to first point)
            ' * at this step point vsPoints(0) = pPt(x)  (since it was set to be pPt(x+1) at previous loop)
            ' * at this step point vsPoints(1) = pPt(x+1)  (due to previous instruction)

            vsCodesDummy = Split(vsCodes(vnCodesIndex), ",")

            ' vsPoints always holds exactly two points, the start and end of the current link. The
            ' link is created without a code, and its codes are attached right after.
            pLink = pLinks.Add(vsPoints, "")

            ' UBound of the split result is at least 0, so every link gets at least one code
            ' entry.
            For vsCodeIndex = 0 To UBound(vsCodesDummy)
                pLink.Codes.Add(vsCodesDummy(vsCodeIndex))
            Next vsCodeIndex

            ' Links are stored in drawing order. The shape at the end of the method is closed from
            ' this array in that same order.
            vsLinks(vnCodesIndex) = pLink

            ' --- set new first point	(= pPt(x+1))
            vsPoints(0) = vsPoints(1)

        Next vnCodesIndex

        ' -- Creates the shape --
        pShapes.Add(vsLinks, vsCodeForme)


    End Sub
    '************************************************************************************************************************
    Private Sub FillCodesFromTable(ByVal sPointCodesArray(,) As String)
        ' The array passed in must have an upper bound of at least 12 in its first dimension and
        ' at least 0 in its second. Each of the 13 rows in column 0 is set to an empty string.
        sPointCodesArray(0, 0) = ""
        sPointCodesArray(1, 0) = ""
        sPointCodesArray(2, 0) = ""
        sPointCodesArray(3, 0) = ""
        sPointCodesArray(4, 0) = ""
        sPointCodesArray(5, 0) = ""
        sPointCodesArray(6, 0) = ""
        sPointCodesArray(7, 0) = ""
        sPointCodesArray(8, 0) = ""
        sPointCodesArray(9, 0) = ""
        sPointCodesArray(10, 0) = ""
        sPointCodesArray(11, 0) = ""
        sPointCodesArray(12, 0) = ""

    End Sub

End Class
