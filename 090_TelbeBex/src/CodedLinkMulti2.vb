' Defines a corridor subassembly that draws a chain of up to twelve links from a start point and
' joins them into a single shape, with a code on each point and one or more codes on each link.
' GetInputParametersImplement registers the long, double and string parameters under string keys.
' DrawImplement reads those same keys back one at a time, and each lookup falls back to its
' constant default if it throws. DrawImplement then places point 0 at an offset of (W0, Z0) from
' the current corridor location and steps through width/depth pairs 1 to NoOfLinks, adding one
' point and one link per step. Point codes are held in a 13-row table that FillCodesFromTable
' blanks before it is filled.
Option Strict Off
Option Explicit On

Imports System
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.Runtime

''' <summary>
''' Overrides two hooks of SATemplate: parameter registration and drawing. DrawImplement looks up
''' each parameter by the exact string used when it was registered, so the names in both methods
''' must match.
''' </summary>
Public Class CodedLinkMulti2
    Inherits SATemplate
    ''' <summary>
    ''' DrawImplement mirrors widths only when Side equals 1, so this default of 0 keeps them in the
    ''' positive offset direction.
    ''' </summary>
    Private Const SideDef As Integer = 0
    ''' <summary>
    ''' With zero links by default, DrawImplement returns before adding any point, link or shape.
    ''' </summary>
    Private Const NoOfLinksDef As Integer = 0
    ''' <summary>
    ''' Default code for the single shape built from all the links.
    ''' </summary>
    Private Const ShapeCodesDef As String = "Beton"
    ''' <summary>
    ''' Point codes run from P0 to P12, one more than the link codes, because n chained links need
    ''' n+1 points; P0 is the code of the start point.
    ''' </summary>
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
    ''' <summary>
    ''' Default link codes. A user value may hold several codes separated by commas, and each of
    ''' them is added to the same link.
    ''' </summary>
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
    ''' W0 and Z0 place the start point relative to the current offset and elevation; W1 to Z12 are
    ''' increments from the previous point. All of them default to zero.
    ''' </summary>
    Private Const W0Def As Double = 0
    Private Const Z0Def As Double = 0
    Private Const W1Def As Double = 0
    Private Const Z1Def As Double = 0
    Private Const W2Def As Double = 0
    Private Const Z2Def As Double = 0
    Private Const W3Def As Double = 0
    Private Const Z3Def As Double = 0
    Private Const W4Def As Double = 0
    Private Const Z4Def As Double = 0
    Private Const W5Def As Double = 0
    Private Const Z5Def As Double = 0
    Private Const W6Def As Double = 0
    Private Const Z6Def As Double = 0
    Private Const W7Def As Double = 0
    Private Const Z7Def As Double = 0
    Private Const W8Def As Double = 0
    Private Const Z8Def As Double = 0
    Private Const W9Def As Double = 0
    Private Const Z9Def As Double = 0
    Private Const W10Def As Double = 0
    Private Const Z10Def As Double = 0
    Private Const W11Def As Double = 0
    Private Const Z11Def As Double = 0
    Private Const W12Def As Double = 0
    Private Const Z12Def As Double = 0

    ''' <summary>
    ''' Calls the base registration first, then adds Side and NoOfLinks as longs, the widths and
    ''' depths as doubles, and the shape, point and link codes as strings. A key renamed here must
    ''' also be renamed in DrawImplement, or its lookup will fall back to the default.
    ''' </summary>
    Protected Overrides Sub GetInputParametersImplement(ByVal corridorState As CorridorState)
        MyBase.GetInputParametersImplement(corridorState)
        Dim sParams As ParamStringCollection = corridorState.paramsString
        Dim dParams As ParamDoubleCollection = corridorState.paramsDouble
        Dim lParams As ParamLongCollection = corridorState.paramsLong

        lParams.Add("Side", SideDef)
        lParams.Add("NoOfLinks", NoOfLinksDef)
        sParams.Add("CodeForme", ShapeCodesDef)

        ' Step 0 has no link code because it only places the start point; from step 1 on, each
        ' step has a width, a depth, a point code and a link code.
        dParams.Add("dW0", W0Def)
        dParams.Add("dZ0", Z0Def)
        sParams.Add("CodeP0", PointCode0Def)
        dParams.Add("dW1", W1Def)
        dParams.Add("dZ1", Z1Def)
        sParams.Add("CodeP1", PointCode1Def)
        sParams.Add("CodeL1", LinkCode1Def)
        dParams.Add("dW2", W2Def)
        dParams.Add("dZ2", Z2Def)
        sParams.Add("CodeP2", PointCode2Def)
        sParams.Add("CodeL2", LinkCode2Def)
        dParams.Add("dW3", W3Def)
        dParams.Add("dZ3", Z3Def)
        sParams.Add("CodeP3", PointCode3Def)
        sParams.Add("CodeL3", LinkCode3Def)
        dParams.Add("dW4", W4Def)
        dParams.Add("dZ4", Z4Def)
        sParams.Add("CodeP4", PointCode4Def)
        sParams.Add("CodeL4", LinkCode4Def)
        dParams.Add("dW5", W5Def)
        dParams.Add("dZ5", Z5Def)
        sParams.Add("CodeP5", PointCode5Def)
        sParams.Add("CodeL5", LinkCode5Def)
        dParams.Add("dW6", W6Def)
        dParams.Add("dZ6", Z6Def)
        sParams.Add("CodeP6", PointCode6Def)
        sParams.Add("CodeL6", LinkCode6Def)
        dParams.Add("dW7", W7Def)
        dParams.Add("dZ7", Z7Def)
        sParams.Add("CodeP7", PointCode7Def)
        sParams.Add("CodeL7", LinkCode7Def)
        dParams.Add("dW8", W8Def)
        dParams.Add("dZ8", Z8Def)
        sParams.Add("CodeP8", PointCode8Def)
        sParams.Add("CodeL8", LinkCode8Def)
        dParams.Add("dW9", W9Def)
        dParams.Add("dZ9", Z9Def)
        sParams.Add("CodeP9", PointCode9Def)
        sParams.Add("CodeL9", LinkCode9Def)
        dParams.Add("dW10", W10Def)
        dParams.Add("dZ10", Z10Def)
        sParams.Add("CodeP10", PointCode10Def)
        sParams.Add("CodeL10", LinkCode10Def)
        dParams.Add("dW11", W11Def)
        dParams.Add("dZ11", Z11Def)
        sParams.Add("CodeP11", PointCode11Def)
        sParams.Add("CodeL11", LinkCode11Def)
        dParams.Add("dW12", W12Def)
        dParams.Add("dZ12", Z12Def)
        sParams.Add("CodeP12", PointCode12Def)
        sParams.Add("CodeL12", LinkCode12Def)
    End Sub

    ''' <summary>
    ''' Reads every parameter first, then builds points and links outward from the current offset
    ''' and elevation. Each Try/Catch replaces a failed lookup with the matching constant, so one
    ''' bad parameter does not stop the whole draw.
    ''' </summary>
    Protected Overrides Sub DrawImplement(ByVal corridorState As CorridorState)
        Dim lParams As ParamLongCollection = corridorState.paramsLong
        Dim dParams As ParamDoubleCollection = corridorState.paramsDouble
        Dim sParams As ParamStringCollection = corridorState.paramsString

        Dim iSide As Long
        Try
            iSide = lParams.Value("Side")
        Catch
            iSide = SideDef
        End Try
        ' dSide multiplies every width, W0 included. Side 1 gives -1 and mirrors the chain; any
        ' other value, such as 0, 2 or -1, keeps +1. Depths are never mirrored.
        Dim dSide As Double = 1.0#
        If iSide = 1 Then dSide = -1
        Dim iNoOfLinks As Long
        Try
            iNoOfLinks = lParams.Value("NoOfLinks")
        Catch
            iNoOfLinks = NoOfLinksDef
        End Try
        ' A count of zero returns before any point is added, so nothing is drawn.
        If iNoOfLinks = 0 Then
            Exit Sub
        End If
        ' A negative count is reported through RecordError and then set to zero. This test comes
        ' after the zero test, so in this case execution goes on to the code below.
        If iNoOfLinks < 0 Then
            Utilities.RecordError(corridorState, CorridorError.ValueShouldNotBeLessThanZero, "NoOfLinks", "LinkMulti")
            iNoOfLinks = 0
        End If
        Dim sShapeCodeForme As String
        Try
            sShapeCodeForme = sParams.Value("CodeForme")
        Catch
            sShapeCodeForme = ShapeCodesDef
        End Try
        Dim sShapeCode As String = sShapeCodeForme
        ' Point codes 0 to 12 are read one by one and later stored in rows 0 to 12 of pointCodes,
        ' where row i codes point i and row 0 is the start point.
        Dim sPointCode0 As String
        Try
            sPointCode0 = sParams.Value("CodeP0")
        Catch
            sPointCode0 = PointCode0Def
        End Try

        Dim sPointCode1 As String
        Try
            sPointCode1 = sParams.Value("CodeP1")
        Catch
            sPointCode1 = PointCode1Def
        End Try

        Dim sPointCode2 As String
        Try
            sPointCode2 = sParams.Value("CodeP2")
        Catch
            sPointCode2 = PointCode2Def
        End Try

        Dim sPointCode3 As String
        Try
            sPointCode3 = sParams.Value("CodeP3")
        Catch
            sPointCode3 = PointCode3Def
        End Try

        Dim sPointCode4 As String
        Try
            sPointCode4 = sParams.Value("CodeP4")
        Catch
            sPointCode4 = PointCode4Def
        End Try

        Dim sPointCode5 As String
        Try
            sPointCode5 = sParams.Value("CodeP5")
        Catch
            sPointCode5 = PointCode5Def
        End Try

        Dim sPointCode6 As String
        Try
            sPointCode6 = sParams.Value("CodeP6")
        Catch
            sPointCode6 = PointCode6Def
        End Try

        Dim sPointCode7 As String
        Try
            sPointCode7 = sParams.Value("CodeP7")
        Catch
            sPointCode7 = PointCode7Def
        End Try

        Dim sPointCode8 As String
        Try
            sPointCode8 = sParams.Value("CodeP8")
        Catch
            sPointCode8 = PointCode8Def
        End Try

        Dim sPointCode9 As String
        Try
            sPointCode9 = sParams.Value("CodeP9")
        Catch
            sPointCode9 = PointCode9Def
        End Try

        Dim sPointCode10 As String
        Try
            sPointCode10 = sParams.Value("CodeP10")
        Catch
            sPointCode10 = PointCode10Def
        End Try

        Dim sPointCode11 As String
        Try
            sPointCode11 = sParams.Value("CodeP11")
        Catch
            sPointCode11 = PointCode11Def
        End Try

        Dim sPointCode12 As String
        Try
            sPointCode12 = sParams.Value("CodeP12")
        Catch
            sPointCode12 = PointCode12Def
        End Try

        ' Link codes 1 to 12 are later stored at PointList indices 0 to 11, so link i uses
        ' PointList(i - 1).
        Dim sLinkCode1 As String
        Try
            sLinkCode1 = sParams.Value("CodeL1")
        Catch
            sLinkCode1 = LinkCode1Def
        End Try
        Dim sLinkCode2 As String
        Try
            sLinkCode2 = sParams.Value("CodeL2")
        Catch
            sLinkCode2 = LinkCode2Def
        End Try
        Dim sLinkCode3 As String
        Try
            sLinkCode3 = sParams.Value("CodeL3")
        Catch
            sLinkCode3 = LinkCode3Def
        End Try
        Dim sLinkCode4 As String
        Try
            sLinkCode4 = sParams.Value("CodeL4")
        Catch
            sLinkCode4 = LinkCode4Def
        End Try
        Dim sLinkCode5 As String
        Try
            sLinkCode5 = sParams.Value("CodeL5")
        Catch
            sLinkCode5 = LinkCode5Def
        End Try
        Dim sLinkCode6 As String
        Try
            sLinkCode6 = sParams.Value("CodeL6")
        Catch
            sLinkCode6 = LinkCode6Def
        End Try
        Dim sLinkCode7 As String
        Try
            sLinkCode7 = sParams.Value("CodeL7")
        Catch
            sLinkCode7 = LinkCode7Def
        End Try
        Dim sLinkCode8 As String
        Try
            sLinkCode8 = sParams.Value("CodeL8")
        Catch
            sLinkCode8 = LinkCode8Def
        End Try
        Dim sLinkCode9 As String
        Try
            sLinkCode9 = sParams.Value("CodeL9")
        Catch
            sLinkCode9 = LinkCode9Def
        End Try
        Dim sLinkCode10 As String
        Try
            sLinkCode10 = sParams.Value("CodeL10")
        Catch
            sLinkCode10 = LinkCode10Def
        End Try
        Dim sLinkCode11 As String
        Try
            sLinkCode11 = sParams.Value("CodeL11")
        Catch
            sLinkCode11 = LinkCode11Def
        End Try
        Dim sLinkCode12 As String
        Try
            sLinkCode12 = sParams.Value("CodeL12")
        Catch
            sLinkCode12 = LinkCode12Def
        End Try

        ' W0 and Z0 place the start point. W1 to W12 and Z1 to Z12 are per-step increments, copied
        ' below into dWidth and dDepth at index i - 1.
        Dim W0 As Double
        Try
            W0 = dParams.Value("dW0")
        Catch
            W0 = W0Def
        End Try
        Dim Z0 As Double
        Try
            Z0 = dParams.Value("dZ0")
        Catch
            Z0 = Z0Def
        End Try
        Dim W1 As Double
        Try
            W1 = dParams.Value("dW1")
        Catch
            W1 = W1Def
        End Try
        Dim Z1 As Double
        Try
            Z1 = dParams.Value("dZ1")
        Catch
            Z1 = Z1Def
        End Try
        Dim W2 As Double
        Try
            W2 = dParams.Value("dW2")
        Catch
            W2 = W2Def
        End Try
        Dim Z2 As Double
        Try
            Z2 = dParams.Value("dZ2")
        Catch
            Z2 = Z2Def
        End Try
        Dim W3 As Double
        Try
            W3 = dParams.Value("dW3")
        Catch
            W3 = W3Def
        End Try
        Dim Z3 As Double
        Try
            Z3 = dParams.Value("dZ3")
        Catch
            Z3 = Z3Def
        End Try
        Dim W4 As Double
        Try
            W4 = dParams.Value("dW4")
        Catch
            W4 = W4Def
        End Try
        Dim Z4 As Double
        Try
            Z4 = dParams.Value("dZ4")
        Catch
            Z4 = Z4Def
        End Try
        Dim W5 As Double
        Try
            W5 = dParams.Value("dW5")
        Catch
            W5 = W5Def
        End Try
        Dim Z5 As Double
        Try
            Z5 = dParams.Value("dZ5")
        Catch
            Z5 = Z5Def
        End Try
        Dim W6 As Double
        Try
            W6 = dParams.Value("dW6")
        Catch
            W6 = W6Def
        End Try
        Dim Z6 As Double
        Try
            Z6 = dParams.Value("dZ6")
        Catch
            Z6 = Z6Def
        End Try
        Dim W7 As Double
        Try
            W7 = dParams.Value("dW7")
        Catch
            W7 = W7Def
        End Try
        Dim Z7 As Double
        Try
            Z7 = dParams.Value("dZ7")
        Catch
            Z7 = Z7Def
        End Try
        Dim W8 As Double
        Try
            W8 = dParams.Value("dW8")
        Catch
            W8 = W8Def
        End Try
        Dim Z8 As Double
        Try
            Z8 = dParams.Value("dZ8")
        Catch
            Z8 = Z8Def
        End Try
        Dim W9 As Double
        Try
            W9 = dParams.Value("dW9")
        Catch
            W9 = W9Def
        End Try
        Dim Z9 As Double
        Try
            Z9 = dParams.Value("dZ9")
        Catch
            Z9 = Z9Def
        End Try
        Dim W10 As Double
        Try
            W10 = dParams.Value("dW10")
        Catch
            W10 = W10Def
        End Try
        Dim Z10 As Double
        Try
            Z10 = dParams.Value("dZ10")
        Catch
            Z10 = Z10Def
        End Try
        Dim W11 As Double
        Try
            W11 = dParams.Value("dW11")
        Catch
            W11 = W11Def
        End Try
        Dim Z11 As Double
        Try
            Z11 = dParams.Value("dZ11")
        Catch
            Z11 = Z11Def
        End Try
        Dim W12 As Double
        Try
            W12 = dParams.Value("dW12")
        Catch
            W12 = W12Def
        End Try
        Dim Z12 As Double
        Try
            Z12 = dParams.Value("dZ12")
        Catch
            Z12 = Z12Def
        End Try

        ' dWidth, dDepth and PointList each hold twelve entries (indices 0 to 11), which matches
        ' the twelve-link limit applied before the loop.
        Dim dWidth(11) As Double
        Dim dDepth(11) As Double
        Dim iPCount As Integer
        Dim iLCount As Integer
        Dim W As Double, Z As Double
        Dim Tabs() As String
        Dim PointList(11) As String
        ' PointList holds link codes: index k is the code string for the link from point k to
        ' point k+1.
        PointList(0) = sLinkCode1
        PointList(1) = sLinkCode2
        PointList(2) = sLinkCode3
        PointList(3) = sLinkCode4
        PointList(4) = sLinkCode5
        PointList(5) = sLinkCode6
        PointList(6) = sLinkCode7
        PointList(7) = sLinkCode8
        PointList(8) = sLinkCode9
        PointList(9) = sLinkCode10
        PointList(10) = sLinkCode11
        PointList(11) = sLinkCode12
        ' Index k holds the step from point k to point k+1; for example, dWidth(0) = W1 and
        ' dDepth(0) = Z1 lead from the start point to point 1.
        dWidth(0) = W1
        dDepth(0) = Z1
        dWidth(1) = W2
        dDepth(1) = Z2
        dWidth(2) = W3
        dDepth(2) = Z3
        dWidth(3) = W4
        dDepth(3) = Z4
        dWidth(4) = W5
        dDepth(4) = Z5
        dWidth(5) = W6
        dDepth(5) = Z6
        dWidth(6) = W7
        dDepth(6) = Z7
        dWidth(7) = W8
        dDepth(7) = Z8
        dWidth(8) = W9
        dDepth(8) = Z9
        dWidth(9) = W10
        dDepth(9) = Z10
        dWidth(10) = W11
        dDepth(10) = Z11
        dWidth(11) = W12
        dDepth(11) = Z12

        ' Thirteen rows by one column; only column 0 is used, and row i is the code for point i.
        Dim pointCodes(12, 0) As String
        ' The table is blanked first and every row is then overwritten, so each point code ends up
        ' as the value read above.
        FillCodesFromTable(pointCodes)
        pointCodes(0, 0) = sPointCode0
        pointCodes(1, 0) = sPointCode1
        pointCodes(2, 0) = sPointCode2
        pointCodes(3, 0) = sPointCode3
        pointCodes(4, 0) = sPointCode4
        pointCodes(5, 0) = sPointCode5
        pointCodes(6, 0) = sPointCode6
        pointCodes(7, 0) = sPointCode7
        pointCodes(8, 0) = sPointCode8
        pointCodes(9, 0) = sPointCode9
        pointCodes(10, 0) = sPointCode10
        pointCodes(11, 0) = sPointCode11
        pointCodes(12, 0) = sPointCode12

        Dim p(1) As Autodesk.Civil.DatabaseServices.Point
        Dim PtR As Autodesk.Civil.DatabaseServices.Point
        Dim aLink As Autodesk.Civil.DatabaseServices.Link
        Dim LCoord() As Autodesk.Civil.DatabaseServices.Link
        Dim PointColl As Autodesk.Civil.DatabaseServices.PointCollection
        Dim LinkColl As Autodesk.Civil.DatabaseServices.LinkCollection
        Dim Shapes As Autodesk.Civil.DatabaseServices.ShapeCollection

        ' All geometry is added to the corridor state's own point, link and shape collections.
        PointColl = corridorState.Points
        LinkColl = corridorState.Links
        Shapes = corridorState.Shapes

        ' Absolute coordinates of the start point. For example, a current offset of 10, W0 = 2 and
        ' Side = 1 give W = 10 + (-1)(2) = 8.
        W = corridorState.currentOffset + dSide * W0
        Z = corridorState.currentElevation + Z0

        ' Values above 12 are clamped because the width, depth and link-code arrays have only
        ' twelve entries.
        If iNoOfLinks > 12 Then
            iNoOfLinks = 12
        End If
        ' LCoord gets one slot per link, and the loop below fills slots 0 to iNoOfLinks - 1.
        ReDim Preserve LCoord(iNoOfLinks - 1)
        ' Points are added relative to the current location: subtracting the offset and elevation
        ' leaves dSide * W0 and Z0. Continuing the example, W = 8 gives a relative offset of -2.
        PtR = PointColl.Add(W - corridorState.CurrentOffset, Z - corridorState.CurrentElevation, pointCodes(0, 0))
        p(0) = PtR
        ' Each pass moves one width/depth step from the previous point. Continuing the example
        ' with dWidth(0) = 3, Z0 = 0.5 and dDepth(0) = -0.2, point 1 lands at relative offset -5
        ' and relative elevation 0.3, with code pointCodes(1, 0).
        For iPCount = 0 To iNoOfLinks - 1
            ' A zero width becomes 0.001 before use, so no step has an exactly zero change in
            ' offset. Negative widths are left as they are and move against the side direction.
            If dWidth(iPCount) = 0.0# Then
                dWidth(iPCount) = 0.001
            End If
            W = W + dSide * dWidth(iPCount)
            Z = Z + dDepth(iPCount)
            p(1) = PointColl.Add(W - corridorState.CurrentOffset, Z - corridorState.CurrentElevation, pointCodes(iPCount + 1, 0))

            ' The link code string is split on commas, so "L1,Top" gives two codes, and both are
            ' added to this link.
            Tabs = Split(PointList(iPCount), ",")

            ' The link runs from p(0) to p(1) and is created with an empty code; its codes are
            ' added afterwards from Tabs.
            aLink = LinkColl.Add(p, "")
            For iLCount = 0 To UBound(Tabs)
                aLink.Codes.Add(Tabs(iLCount))
            Next
            ' Links are stored in creation order, and that order is the order in which the shape
            ' receives them.
            LCoord(iPCount) = aLink
            ' Moving the end point into p(0) makes the next link start where this one ended, which
            ' keeps the chain continuous.
            p(0) = p(1)
        Next
        ' A single shape is built from all the links in the chain and tagged with the shape code
        ' read from CodeForme.
        Shapes.Add(LCoord, sShapeCode)

    End Sub

    'Fonction pour nettoyer la table de codes
    Private Sub FillCodesFromTable(ByVal sPointCodesArray(,) As String)
        ' Arrays are reference types, so clearing elements here changes the caller's array even
        ' though it is passed ByVal. All thirteen rows are blanked before the caller fills rows 0
        ' to 12.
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
