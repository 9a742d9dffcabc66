' Holds a survey traverse: a starting control point, a closing control point and an ordered
' collection of legs that are edited one grid row at a time. UpdateLeg builds or refreshes the leg
' for a row and keeps the collection sorted by side number. It then recomputes that leg and every
' later one and draws the result as transient graphics. Adjust measures the misclosure between the
' last leg's end and the closing point and spreads it by the chosen rule, or solves up to two
' unknown lengths or directions when unknowns are flagged. The adjusted end points feed the drawn
' polyline, the COGO points and the HTML and plain-text reports. SetHost must attach the dialog
' before SetScaleRotate or the non-.trv branch of Save runs, because both read or write its
' members.
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports AeccCoGoEditor.DialogBase
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land

Partial Public Class Traverse
    ''' <summary>
    ''' Starting control point. Adjusted chains begin at its pt, and the scale/rotation matrix
    ''' pivots on it.
    ''' </summary>
    Public pPOB As TraversePoint
    ''' <summary>
    ''' Closing control point. Closure error and unknown resolution are measured against its pt, and
    ''' the closure report treats the traverse as open when it is not valid.
    ''' </summary>
    Public pPOC As TraversePoint
    ''' <summary>
    ''' VB Collection, 1-based, whose keys are side numbers as strings. Contains(key) looks up by
    ''' key while cLegs(Integer) indexes by position, so the two agree only when sides run 1..n
    ''' without gaps.
    ''' </summary>
    Public cLegs As Collection 'of traverse legs
    Public iCurrentSide As Integer = 1
    ''' <summary>
    ''' When True, Adjust ignores the requested rule and runs ResolveUnknowns instead.
    ''' </summary>
    Public bHasUnknowns As Boolean = False
    ''' <summary>
    ''' Passed to Matrix3d.Rotation, which takes radians.
    ''' </summary>
    Public dRotation As Double
    Public dScaleFactor As Double = 1
    ''' <summary>
    ''' When set, AddAsPolyline and AddCOGOPoints take end points from oLineAdjusted1 rather than
    ''' ePtA.
    ''' </summary>
    Public bScaleRotate As Boolean = False
    ''' <summary>
    ''' Built as Rotation * Scaling, so a transformed point is scaled about the starting point first
    ''' and then rotated. For example, scale 2 with rotation 0 moves a point 10 units east of the
    ''' start to 20 units east.
    ''' </summary>
    Public m3 As Matrix3d
    ''' <summary>
    ''' Kept between calls to Adjust, so an unrecognised rule string reuses the previous rule.
    ''' AdjustmentName also reads it.
    ''' </summary>
    Public eAdjustmentType As eAdjustment
    ''' <summary>
    ''' World XY plane. AngleOnPlane measures counterclockwise from the X axis within it, and
    ''' Convert2d against it drops Z.
    ''' </summary>
    Dim xyz As New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
    Public g_tm As Autodesk.AutoCAD.GraphicsInterface.TransientManager
    Public g_Dialog As DialogBase
    ''' <summary>
    ''' Only PrintClosureReport derives this, from the validity of the two control points and
    ''' whether they coincide.
    ''' </summary>
    Enum TraverseType
        eOpen = 1
        eClosed = 2
        eClosedLoop = 3
    End Enum
    ''' <summary>
    ''' Orders legs by ascending iSide, and Nothing sorts before any leg.
    ''' </summary>
    Class CompareBySideIndex
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim bRes As Integer

            If x Is Nothing And y Is Nothing Then
                ' "It doesn't matter" in this case, we'll say 0  
                Return 0
            End If

            If x Is Nothing Then
                ' x is considered "lower" when one is null  
                Return -1
            End If

            If y Is Nothing Then
                ' y is considered "lower" when one is null  
                Return 1
            End If

            ' x and y are both non-null references  

            ' x and y are both traverse legs  
            Dim tLeg1 As TraverseLeg = DirectCast(x, TraverseLeg)
            Dim tLeg2 As TraverseLeg = DirectCast(y, TraverseLeg)
            ' Only the sign of the side difference is returned. For example, sides 3 and 7 give
            ' -4, which maps to -1.
            bRes = (tLeg1.iSide - tLeg2.iSide)

            If bRes = 0 Then
                Return 0
            End If
            If bRes < 0 Then
                Return -1
            End If
            If bRes > 0 Then
                Return 1
            End If
        End Function
    End Class

    ''' <summary>
    ''' Creates both control points owned by this traverse and an empty leg collection. Any failure
    ''' is reported through PrintError rather than thrown.
    ''' </summary>
    Sub New()
        Try
            pPOB = New TraversePoint(Me)
            pPOC = New TraversePoint(Me)
            cLegs = New Collection
            m3 = New Matrix3d
            g_tm = TransientManager.CurrentTransientManager
        Catch
            PrintError("new traverse")
        End Try
    End Sub
    ''' <summary>
    ''' SetScaleRotate and Save use the stored dialog, so call this first.
    ''' </summary>
    Public Sub SetHost(ByRef host As DialogBase)
        g_Dialog = host
    End Sub
    ''' <summary>
    ''' SetPOB and SetPOC differ only in the flag they pass to SetPoint.
    ''' </summary>
    Public Function SetPOB(ByVal pt As Point3d, Optional ByVal str As String = "") As Boolean
        Return pPOB.SetPoint(pt, True, str)
    End Function
    Public Function SetPOC(ByVal pt As Point3d, Optional ByVal str As String = "") As Boolean
        Return pPOC.SetPoint(pt, False, str)
    End Function
    ''' <summary>
    ''' A non-numeric scale falls back to 1 and an unparsable rotation to 0. For example, "abc" and
    ''' "" give Rotation(0) * Scaling(1), which is the identity.
    ''' </summary>
    Public Sub SetScaleRotate(ByVal sScale As String, ByVal sRotate As String, ByVal bFlag As Boolean)
        Try
            bScaleRotate = bFlag
            If IsNumeric(sScale) Then
                ' Implicit String-to-Double conversion, guarded by the IsNumeric check above.
                dScaleFactor = sScale
            Else
                dScaleFactor = 1
            End If
            If GetAngleFromString(sRotate, dRotation) = False Then
                dRotation = 0
            End If
            ' The matrix pivots on pPOB.pt as it is at this moment, so setting the starting point
            ' later leaves the old pivot in place. The negated angle makes a positive rotation
            ' turn clockwise.
            m3 = Matrix3d.Rotation(-dRotation, Vector3d.ZAxis, pPOB.pt)
            m3 = m3 * Matrix3d.Scaling(dScaleFactor, pPOB.pt)

            ' Mirrors the parsed values back into the dialog's globals.
            g_Dialog.g_dblScaleFactor = dScaleFactor
            g_Dialog.g_dblRotationAngle = dRotation
        Catch
            PrintError("Error SetScaleRotate")
        End Try
    End Sub

    ''' <summary>
    ''' Row index 0 becomes side 1. Cells 0 through 6 hold code, angle, distance, radius, delta,
    ''' description and the hold flag. A cell whose Value is Nothing makes ToString throw, and the
    ''' catch reports "update leg".
    ''' </summary>
    Public Sub UpdateLeg(ByVal oRow As DataGridViewRow)
        Try

            Dim k As Integer = oRow.Index + 1
            Dim bHoldSide As Boolean
            Dim tLeg As TraverseLeg
            Dim code = Trim(oRow.Cells(0).Value.ToString)
            Dim rawAngle = Trim(oRow.Cells(1).Value.ToString)
            Dim rawDistance = Trim(oRow.Cells(2).Value.ToString)
            Dim rawRadius = Trim(oRow.Cells(3).Value.ToString)
            Dim rawDelta = Trim(oRow.Cells(4).Value.ToString)
            Dim description = Trim(oRow.Cells(5).Value.ToString)

            ' Implicit Boolean conversion of the checkbox cell.
            bHoldSide = oRow.Cells(6).Value
            tLeg = Nothing
            ' Existence is checked by key, but the leg is then fetched by position k.
            If cLegs.Contains(k.ToString) Then
                tLeg = DirectCast(cLegs(k), TraverseLeg)
                ' A changed code needs a different leg subclass. The old leg's graphics are
                ' erased, and a new object replaces it under the same key.
                If tLeg.sCode <> code Then
                    tLeg.EraseGraphics(False)
                    ' An unrecognised code makes SetLegType return Nothing. The steps that follow
                    ' then throw, and the catch reports the error.
                    tLeg = SetLegType(k, code, rawAngle, rawDistance, rawRadius, rawDelta, description, bHoldSide)
                    cLegs.Remove(k)
                    ' Add appends to the end of the collection, so the sort below restores side
                    ' order.
                    cLegs.Add(tLeg, k.ToString)
                    SortTraverseLegs()
                Else
                    ' Same code: the existing object is kept and only its raw inputs are replaced
                    ' before recalculating.
                    tLeg.SetRawAngle(rawAngle)
                    tLeg.SetRawDistance(rawDistance)
                    tLeg.SetRawRadius(rawRadius)
                    tLeg.SetRawDelta(rawDelta)
                    tLeg.sDesc = description
                    tLeg.bHoldSide = bHoldSide
                End If
                tLeg.Calculate()
            Else
                tLeg = SetLegType(k, code, rawAngle, rawDistance, rawRadius, rawDelta, description, bHoldSide)
                ' The key comes from iSide, which SetLegType set to k.
                cLegs.Add(tLeg, tLeg.iSide.ToString)
                SortTraverseLegs()
                tLeg.Calculate()
            End If
            tLeg.Draw()
            ' Recomputes side k and every later position, then refreshes the screen.
            UpdateTraverse(k)
        Catch
            PrintError("update leg")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the collection in ascending iSide with keys reset to iSide. There is no catch here,
    ''' so errors reach the caller's handler. Two legs with the same iSide make Collection.Add throw
    ''' on the duplicate key.
    ''' </summary>
    Public Sub SortTraverseLegs()
        Dim tLeg As TraverseLeg
        Dim aList As ArrayList
        ' Copies the items in their current collection order.
        aList = New ArrayList(cLegs)
        aList.Sort(New CompareBySideIndex)
        cLegs.Clear()
        For Each tLeg In aList
            cLegs.Add(tLeg, tLeg.iSide.ToString)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the vertices as the start point of each leg (with a curve's bulge) followed by
    ''' the end of the last leg. Every vertex takes the widths of the first existing vertex.
    ''' </summary>
    Public Sub UpdatePolyline()
        ' Does nothing unless the global update flag is on and a polyline id is held. Comparing
        ' with Nothing compares against the default ObjectId.
        If (g_bUpdatePolyline AndAlso g_oidPolyline <> Nothing) Then
            Dim oPoly As Polyline = Nothing
            Dim oEnt As Entity = Nothing
            Dim oDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim oDb As Database = oDoc.Database
            Dim oTM As Autodesk.AutoCAD.DatabaseServices.TransactionManager = oDb.TransactionManager
            ' The transaction is committed only after the Try succeeds. The Return in the Catch
            ' leaves the Using block without committing, so every change in it is discarded.
            Using oTrans As Transaction = oTM.StartTransaction
                Try
                    oEnt = DirectCast(oTrans.GetObject(g_oidPolyline, OpenMode.ForWrite), Entity)
                    ' ConvertFrom with True moves the old entity's ObjectId onto the new
                    ' lightweight polyline, which is then registered with the transaction.
                    If TypeOf oEnt Is Polyline2d Then
                        oPoly = New Polyline()
                        oPoly.ConvertFrom(oEnt, True)
                        oTrans.AddNewlyCreatedDBObject(oPoly, True)
                    ElseIf TypeOf oEnt Is Polyline3d Then
                        ' A 3D polyline cannot become a lightweight one: its vertices move to the
                        ' start of each leg and the end of the last, keeping their Z.
                        Dim iVert As Integer = 0
                        ' Vertex n below the leg count takes the start of leg n+1, and vertex n
                        ' equal to the count takes the last leg's end. Later vertices stay where
                        ' they are. For example, with 3 legs and 5 vertices, v0 to v2 get the
                        ' three starts, v3 gets the end of leg 3, and v4 is unchanged.
                        For Each vId As ObjectId In DirectCast(oEnt, Polyline3d)
                            If iVert <= cLegs.Count AndAlso cLegs.Count > 0 Then
                                Dim leg As TraverseLeg = CType(cLegs(Math.Min(iVert + 1, cLegs.Count)), TraverseLeg)
                                Dim pt As Point3d = If(iVert < cLegs.Count, leg.sPt, leg.ePt)
                                Dim v3d As PolylineVertex3d = DirectCast(oTrans.GetObject(vId, OpenMode.ForWrite), PolylineVertex3d)
                                v3d.Position = New Point3d(pt.X, pt.Y, v3d.Position.Z)
                            End If
                            iVert += 1
                        Next
                        ' Jumps past the Catch to Commit, skipping the lightweight rebuild below.
                        Exit Try
                    ElseIf TypeOf oEnt Is Polyline Then
                        ' An existing lightweight polyline is edited in place.
                        oPoly = CType(oEnt, Polyline)
                    End If

                    Dim dblStartWidth, dblEndWidth As Double
                    Dim iCurrentVertex, iVertexCount As Integer
                    Dim lineSeg As TraverseLeg
                    ' An entity of any other type leaves oPoly as Nothing, so this throws and the
                    ' catch returns without committing.
                    iVertexCount = oPoly.NumberOfVertices
                    dblStartWidth = 0
                    dblEndWidth = 0
                    ' The widths must be read before Reset clears the vertices. An empty polyline
                    ' gives widths of 0.
                    If (iVertexCount > 0) Then
                        dblStartWidth = oPoly.GetStartWidthAt(0)
                        dblEndWidth = oPoly.GetEndWidthAt(0)
                    End If
                    ' Removes all vertices, so the shape comes only from the legs.
                    oPoly.Reset(False, 0)

                    iCurrentVertex = 0
                    ' Adds one vertex per collection entry at its start point. A bulge applies to
                    ' the segment leaving its vertex, so a curve's bulge goes on its start vertex.
                    ' For example, a line followed by a curve with bulge 0.5 gives (start1, 0),
                    ' (start2, 0.5), (end2, 0).
                    For Each lineSeg In cLegs
                        oPoly.AddVertexAt(iCurrentVertex, New Point2d(lineSeg.sPt.X, lineSeg.sPt.Y), If(TypeOf lineSeg Is TraverseLegCurve, CType(lineSeg, TraverseLegCurve).dBulge, 0), dblStartWidth, dblEndWidth)
                        iCurrentVertex += 1
                    Next
                    If (cLegs.Count > 0) Then
                        ' The closing vertex is the last leg's end, with bulge 0.
                        lineSeg = CType(cLegs(cLegs.Count), TraverseLeg)
                        oPoly.AddVertexAt(iCurrentVertex, New Point2d(lineSeg.ePt.X, lineSeg.ePt.Y), 0, dblStartWidth, dblEndWidth)
                    End If
                Catch
                    PrintError("update polyline")
                    Return
                End Try
                oTrans.Commit()
            End Using
            Application.UpdateScreen()
        End If
    End Sub
    ''' <summary>
    ''' Compares the grid code to the resource strings. A code that matches none of the five returns
    ''' Nothing. The new leg receives i as its side number and this traverse as its owner.
    ''' </summary>
    Private Function SetLegType(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, ByVal rawDistance As String, ByVal rawRadius As String, ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean) As TraverseLeg
        Try
            Dim tLeg As TraverseLeg = Nothing
            Select Case code
                Case My.Resources.AECCTRT_STR_LINE
                    tLeg = New TraverseLeg(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, Me)
                Case My.Resources.AECCTRT_STR_SIDE_SHOT
                    tLeg = New TraverseLegSideShot(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, Me)
                Case My.Resources.AECCTRT_STR_CHORD_CURVE
                    tLeg = New TraverseLegCurveChord(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, Me)
                Case My.Resources.AECCTRT_STR_TANGENT_CURVE
                    tLeg = New TraverseLegCurveTangent(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, Me)
                Case My.Resources.AECCTRT_STR_RADIAL_CURVE
                    tLeg = New TraverseLegCurveRadial(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, Me)
            End Select

            Return tLeg
        Catch
            PrintError("error set leg type")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Redraws both control point markers.
    ''' </summary>
    Public Sub UpdateControlPoints()
        pPOB.Draw()
        pPOC.Draw()
    End Sub
    ''' <summary>
    ''' Recalculates positions i through Count in collection order. An empty collection only
    ''' refreshes the screen, and an index below 1 throws into the catch.
    ''' </summary>
    Public Sub UpdateTraverse(ByVal i As Integer)
        Try
            If cLegs.Count > 0 Then
                While i <= cLegs.Count
                    Dim tLeg As TraverseLeg = DirectCast(cLegs(i), TraverseLeg)
                    ' Each cast is assigned back to a TraverseLeg variable, so the Calculate call
                    ' below is compiled against TraverseLeg whichever branch runs.
                    If TypeOf tLeg Is TraverseLegSideShot Then
                        tLeg = CType(tLeg, TraverseLegSideShot)
                    ElseIf TypeOf tLeg Is TraverseLegCurveChord Then
                        tLeg = CType(tLeg, TraverseLegCurveChord)
                    ElseIf TypeOf tLeg Is TraverseLegCurveTangent Then
                        tLeg = CType(tLeg, TraverseLegCurveTangent)
                    ElseIf TypeOf tLeg Is TraverseLegCurveRadial Then
                        tLeg = CType(tLeg, TraverseLegCurveRadial)
                    ElseIf TypeOf tLeg Is TraverseLeg Then
                        tLeg = CType(tLeg, TraverseLeg)
                    End If
                    tLeg.Calculate()
                    i += 1
                End While
            End If
            Application.UpdateScreen()
        Catch
            PrintError("Update Traverse")
        End Try
    End Sub
    ''' <summary>
    ''' Indexes outside 1..Count are ignored. Unlike UpdateTraverse, each branch calls Draw through
    ''' the subtype reference.
    ''' </summary>
    Public Sub DrawLeg(ByVal iLegIndex As Integer)
        Try
            If (cLegs.Count > 0 AndAlso iLegIndex > 0 AndAlso iLegIndex <= cLegs.Count) Then
                Dim tLeg As TraverseLeg = DirectCast(cLegs(iLegIndex), TraverseLeg)
                If IsNothing(tLeg) Then
                    Return
                End If

                If TypeOf tLeg Is TraverseLegSideShot Then
                    CType(tLeg, TraverseLegSideShot).Draw()
                ElseIf TypeOf tLeg Is TraverseLegCurveChord Then
                    CType(tLeg, TraverseLegCurveChord).Draw()
                ElseIf TypeOf tLeg Is TraverseLegCurveTangent Then
                    CType(tLeg, TraverseLegCurveTangent).Draw()
                ElseIf TypeOf tLeg Is TraverseLegCurveRadial Then
                    CType(tLeg, TraverseLegCurveRadial).Draw()
                ElseIf TypeOf tLeg Is TraverseLeg Then
                    tLeg.Draw()
                End If
                Application.UpdateScreen()
            End If
        Catch
            PrintError("draw leg error")
        End Try
    End Sub
    ''' <summary>
    ''' With no legs there is nothing to adjust. An unmatched rule string keeps the previous
    ''' eAdjustmentType.
    ''' </summary>
    Public Sub Adjust(ByVal str As String)
        Try
            If cLegs.Count = 0 Then
                Return
            End If
            Select Case str
                Case My.Resources.AECCTRT_STR_NO_ADJUSTMENT
                    eAdjustmentType = eAdjustment.eNone
                Case My.Resources.AECCTRT_STR_COMPASS_RULE
                    eAdjustmentType = eAdjustment.eCompas
                Case My.Resources.AECCTRT_STR_TRANSIT_RULE
                    eAdjustmentType = eAdjustment.eTransit
                Case My.Resources.AECCTRT_STR_CRANDALL_RULE
                    eAdjustmentType = eAdjustment.eCrandall
                Case My.Resources.AECCTRT_STR_LEAST_SQUARES
                    eAdjustmentType = eAdjustment.eLeastSquares
                Case My.Resources.AECCTRT_STR_ROTATE_AND_SCALE_TO_KNOWN_LINE
                    eAdjustmentType = eAdjustment.eScaleRotate
            End Select
            If bHasUnknowns Then
                eAdjustmentType = eAdjustment.eResolveUnknowns
            End If
            Dim tLeg As TraverseLeg = Nothing
            Dim dblClosureX, dblClosureY, dblTotalX, dblTotalY, dblTotLength As Double
            Dim i As Integer = 1
            dblTotLength = 0
            dblTotalX = 0
            dblTotalY = 0
            dblClosureX = 0
            dblClosureY = 0
            If bScaleRotate Then
                i = 2
            End If

            ' After this loop, tLeg holds the last leg, which the closure lines and the
            ' scale-and-rotate case use.
            For Each tLeg In cLegs
                ' Held legs and side shots are left out of the totals, so they receive no share of
                ' the correction.
                If Not tLeg.bHoldSide AndAlso tLeg.eSideType <> SideType.eSideShot Then
                    dblTotLength += tLeg.Length()
                    dblTotalX += Math.Abs(tLeg.Vector().X)
                    dblTotalY += Math.Abs(tLeg.Vector().Y)
                End If
                dblClosureX += tLeg.Vector().X
                dblClosureY += tLeg.Vector().Y
            Next
            ' The closure is the vector from the last leg's computed end to the closing point, and
            ' it replaces the running sums above. For example, an end at (100, 50) and a closing
            ' point at (100.3, 49.8) give (0.3, -0.2).
            dblClosureX = pPOC.X - tLeg.ePt.X
            dblClosureY = pPOC.Y - tLeg.ePt.Y
            Select Case eAdjustmentType
                Case eAdjustment.eNone
                    AdjustNone()
                Case eAdjustment.eCompas
                    ' The compass rule receives the closure per unit length. For example, (0.3,
                    ' -0.2) over a total length of 500 gives (0.0006, -0.0004). Lengths summing to
                    ' zero give Infinity or NaN rather than an exception.
                    AdjustCompass(dblClosureX / dblTotLength, dblClosureY / dblTotLength)
                Case eAdjustment.eTransit
                    AdjustTransit(dblClosureX, dblClosureY, dblTotalX, dblTotalY)
                Case eAdjustment.eCrandall
                    AdjustCrandall(dblClosureX, dblClosureY, dblTotalX, dblTotalY)
                Case eAdjustment.eLeastSquares
                    AdjustLeastSquares()
                Case eAdjustment.eScaleRotate
                    AdjustScaleAndRotate(tLeg.ePt)
                Case eAdjustment.eResolveUnknowns
                    ResolveUnknowns()
            End Select
            Application.UpdateScreen()
        Catch
            PrintError("Error adjust")
        End Try
    End Sub
    ''' <summary>
    ''' Chains adjusted points from the start point. A free leg's end moves by its length times the
    ''' per-unit closure, so the corrections of all free legs add up to the whole closure. For
    ''' example, a 200-unit leg with (0.0006, -0.0004) gets (0.12, -0.08).
    ''' </summary>
    Private Sub AdjustCompass(ByVal dX As Double, ByVal dY As Double)
        Try
            Dim pt1, pt2 As Point3d
            Dim i As Integer
            pt1 = pPOB.pt
            Dim pVec As New Vector3d
            i = 1
            If bScaleRotate Then
                i = 2
            End If

            For Each tLeg As TraverseLeg In cLegs
                ' A side shot gets the current chain point as its start but does not advance the
                ' chain.
                tLeg.sPtA = pt1
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    If Not tLeg.bHoldSide Then
                        pVec = New Vector3d(tLeg.Length * dX, tLeg.Length * dY, 0)
                        pt2 = tLeg.sPtA + tLeg.Vector + pVec
                        tLeg.ePtA = pt2
                        ' deltaVec records the correction for the adjustment report.
                        tLeg.deltaVec = pVec
                    Else
                        ' Held legs keep their computed vector unchanged.
                        tLeg.ePtA = tLeg.sPtA + tLeg.Vector
                    End If
                    pt1 = tLeg.ePtA
                End If
                tLeg.DrawAdjusted1()
                i += 1
            Next
        Catch
            PrintError("error compass")
        End Try
    End Sub
    ''' <summary>
    ''' Each axis is corrected in proportion to the leg's absolute component on that axis. For
    ''' example, a closure X of 0.3, a total |dX| of 600 and a leg with |dX| 200 give a 0.1 X
    ''' correction. A total of zero on one axis yields Infinity or NaN on that axis.
    ''' </summary>
    Private Sub AdjustTransit(ByVal dblClosureX As Double, ByVal dblClosureY As Double, ByVal dblTotalX As Double, ByVal dblTotalY As Double)
        Try
            Dim p As String = ""
            Dim pt1, pt2 As Point3d
            Dim i As Integer
            pt1 = pPOB.pt
            Dim pVec As New Vector3d
            i = 1
            If bScaleRotate Then
                i = 2
            End If

            For Each tLeg As TraverseLeg In cLegs
                tLeg.sPtA = pt1
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    If Not tLeg.bHoldSide Then
                        pVec = New Vector3d(Math.Abs(tLeg.Vector().X) * dblClosureX / dblTotalX, Math.Abs(tLeg.Vector().Y) * dblClosureY / dblTotalY, 0)
                        pt2 = tLeg.sPtA + tLeg.Vector + pVec
                        tLeg.ePtA = pt2
                        tLeg.deltaVec = pVec
                    Else
                        tLeg.ePtA = tLeg.sPtA + tLeg.Vector
                    End If
                    pt1 = tLeg.ePtA
                End If
                tLeg.DrawAdjusted1()
                i += 1
            Next
        Catch
            PrintError("error transit")
        End Try
    End Sub
    ''' <summary>
    ''' Fits one polynomial y(x) through the traverse points. Each free leg's adjusted end keeps its
    ''' computed X and takes the fitted Y, and held legs keep their vector.
    ''' </summary>
    Private Sub AdjustLeastSquares()
        Try
            ' can do a polynomial least squares fit, but first and second point have to match
            Dim tLeg As TraverseLeg
            Dim pt1, pt2 As Point3d
            Dim i As Integer
            pt1 = pPOB.pt
            Dim pVec As New Vector3d
            i = 1
            If bScaleRotate Then
                i = 2
            End If

            ' n legs give at most n + 1 points; a side shot adds none.
            Dim nData As Integer = cLegs.Count + 1
            ' Sized for every leg plus the closing point. Side shots leave trailing slots unused.
            Dim dx(nData), dy(nData) As Double
            Dim order As Integer

            ' Six coefficients, that is a polynomial of degree five in x minus the mean X.
            order = 6
            Dim a(order) As Double
            Dim rdblAverage As Double
            i = 0
            For Each tLeg In cLegs
                If tLeg.eSideType <> SideType.eSideShot Then
                    dx(i) = tLeg.sPt.X
                    dy(i) = tLeg.sPt.Y
                    i += 1
                End If
            Next
            ' The end of the last collection entry closes the point list. Adjust has already
            ' returned when the collection is empty.
            tLeg = cLegs(cLegs.Count)
            dx(i) = tLeg.ePt.X
            dy(i) = tLeg.ePt.Y
            ' nData now counts only the points actually stored.
            nData = i + 1
            ' With six or fewer points, LeastSquares caps the order at the point count. The fit
            ' then reproduces the points, and the adjusted ends match the computed ones.
            LeastSquares(dx, dy, nData, a, order, rdblAverage)
            Dim dx0(nData) As Double
            For i = 0 To nData - 1
                ' Horner evaluation of the fitted polynomial in powers of (x minus mean).
                ' Coefficients above the capped order were zeroed by LeastSquares, so they add
                ' nothing.
                dx0(i) = a(order - 1)
                For j As Integer = order - 2 To 0 Step -1
                    dx0(i) = a(j) + dx0(i) * (dx(i) - rdblAverage)
                Next
            Next

            ' loop through all legs to calculate adjusted lines
            i = 1
            For Each tLeg In cLegs
                tLeg.sPtA = pt1
                If tLeg.eSideType <> SideType.eSideShot Then
                    If Not tLeg.bHoldSide Then
                        pt2 = New Point3d(dx(i), dx0(i), 0)
                        tLeg.ePtA = pt2
                        pVec = pt2 - tLeg.sPtA
                        ' The correction stored is the difference between the adjusted vector and
                        ' the computed one.
                        tLeg.deltaVec = pVec - tLeg.Vector
                    Else
                        tLeg.ePtA = tLeg.sPtA + tLeg.Vector
                    End If
                    pt1 = tLeg.ePtA
                    i += 1
                End If

                tLeg.DrawAdjusted1()
            Next

        Catch
            PrintError("error least squares")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the vectors of fully known legs and collects at most two legs with an unknown distance
    ''' or angle. A third such leg stops with a message. Because vector addition is order-free, the
    ''' unknown legs may sit anywhere in the traverse.
    ''' </summary>
    Sub ResolveUnknowns()
        Try
            Dim i As Integer

            Dim tLeg As TraverseLeg
            Dim tLeg2, tLeg3 As TraverseLeg
            Dim pMatch As Point3d
            Dim vGap As Vector3d

            tLeg2 = Nothing
            tLeg3 = Nothing

            i = 0
            vGap = New Vector3d()
            For Each tLeg In cLegs
                ' Side shots take no part in either the known sum or the unknowns.
                If (tLeg.eSideType <> SideType.eSideShot AndAlso Not tLeg.bUnknownD AndAlso Not tLeg.bUnknownA) Then
                    vGap = vGap + tLeg.Vector()
                Else
                    If (tLeg.eSideType <> SideType.eSideShot) Then
                        If (tLeg2 Is Nothing) Then
                            tLeg2 = tLeg
                            ' Bit code: first unknown leg distance = 1 and angle = 2, second leg
                            ' distance = 4 and angle = 8. For example, a distance unknown on the
                            ' first leg and an angle unknown on the second give 9.
                            If (tLeg2.bUnknownD) Then
                                i = 1
                            End If
                            If (tLeg2.bUnknownA) Then
                                i = i + 2
                            End If
                        ElseIf (tLeg3 Is Nothing) Then
                            tLeg3 = tLeg
                            If (tLeg3.bUnknownD) Then
                                i = i + 4
                            End If
                            If (tLeg3.bUnknownA) Then
                                i = i + 8
                            End If
                        Else
                            MsgBox(My.Resources.AECCTRT_STR_TOO_MANY_UNKNOWN_LEGS_TO_RESOLVE_FOR, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
                            Return
                        End If
                    End If
                End If
            Next

            ' The gap runs from where the known legs end to the closing point, and the unknown
            ' legs must span it.
            pMatch = pPOB.pt + vGap
            vGap = pMatch.GetVectorTo(pPOC.pt)

            ' resolve angle & distance 
            Select Case i
                ' 0 means no leg had an unknown, so nothing changes. Codes such as 7, 11 or 15
                ' mean three or more unknowns and fall to Case Else.
                Case 0
                    Return
                Case 1
                    ' Code 1: only a distance is unknown on one leg.
                    Resolve1Leg1Direction(tLeg2, vGap)
                Case 2
                    Resolve1Leg1Angle(tLeg2, vGap)
                Case 3
                    Resolve1Leg(tLeg2, vGap)
                Case 5
                    Resolve2Distances(tLeg2, tLeg3, vGap)
                Case 6, 9
                    ' 6 and 9 both pair one leg with an unknown angle and the other with an
                    ' unknown distance, in either order.
                    Resolve2Legs(tLeg2, tLeg3, vGap)
                Case 10
                    Resolve2Angles(tLeg2, tLeg3, vGap)
                Case Else
                    MsgBox(My.Resources.AECCTRT_STR_TOO_MANY_UNKNOWNS_TO_RESOLVE_FOR, MsgBoxStyle.Critical, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
                    Return
            End Select

            ' Redraws the chain from each leg's dLength and dDirection, which now hold the solved
            ' values.
            Dim point1 As Point3d
            point1 = pPOB.pt
            For Each tLeg In cLegs
                If tLeg.eSideType <> SideType.eSideShot Then
                    tLeg.sPtA = point1
                    ' A vector of the leg's length along X, rotated by its direction about Z,
                    ' gives the leg's vector.
                    Dim vPt As New Vector3d(tLeg.dLength, 0, 0)
                    vPt = vPt.RotateBy(tLeg.dDirection, Vector3d.ZAxis)
                    tLeg.ePtA = tLeg.sPtA + vPt
                    tLeg.DrawAdjusted1()
                    point1 = tLeg.ePtA
                End If
            Next
            Application.UpdateScreen()
        Catch
            PrintError("ResolveUnknowns")
        End Try
    End Sub
    ''' <summary>
    ''' Same chain rebuild as in ResolveUnknowns. Colour 1 draws the first candidate with
    ''' DrawAdjusted1, and any other value draws through DrawAdjusted2(0) so that a second candidate
    ''' can be shown beside the first.
    ''' </summary>
    Private Sub DrawResolvedTraverse(ByVal iColor As Integer)
        Try
            Dim pt1 As Point3d
            pt1 = pPOB.pt
            For Each tLeg As TraverseLeg In cLegs
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    tLeg.sPtA = pt1
                    Dim vPt As New Vector3d(tLeg.dLength, 0, 0)
                    vPt = vPt.RotateBy(tLeg.dDirection, Vector3d.ZAxis)
                    tLeg.ePtA = tLeg.sPtA + vPt
                    Select Case iColor
                        Case 1
                            tLeg.DrawAdjusted1()
                        Case Else
                            tLeg.DrawAdjusted2(0)
                    End Select
                    pt1 = tLeg.ePtA
                End If
            Next
        Catch
            PrintError("draw resolved")
        End Try
    End Sub
    ''' <summary>
    ''' With both values unknown on one leg, that leg is the gap itself. For example, a gap of (3,
    ''' 4) gives length 5 and direction of about 0.9273 rad. Exceptions here are swallowed without a
    ''' message.
    ''' </summary>
    Private Sub Resolve1Leg(ByVal tLeg As TraverseLeg, ByVal gapVector As Vector3d)
        Try
            ' there is one unknown angle and one unknown distance, but we do have an AVG meanline from the control points
            ' depending on the type of traverse, this traverse leg can have 2 solutions.  if we are closing a rectangle for example
            Dim vLine As New Vector3d(tLeg.Length(), 0, 0)
            tLeg.dDirection = gapVector.AngleOnPlane(xyz)
            tLeg.dLength = gapVector.Length
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' tLegC has a known length and unknown direction, and tLegL a known direction and unknown
    ''' length. tLegC reaches a circle of its length about the gap start, and tLegL runs backward
    ''' from the gap end along its direction. Each intersection is a solution.
    ''' </summary>
    Private Sub Resolve2Legs(ByVal tLeg1 As TraverseLeg, ByVal tLeg2 As TraverseLeg, ByVal gapVector As Vector3d)
        Try
            ' there is one unknown angle and one distance for each leg
            ' depending on the type of traverse, this traverse leg can have 2 solutions.  
            Dim tLegC, tLegL As TraverseLeg
            If (tLeg1.bUnknownA) Then
                tLegC = tLeg1
                tLegL = tLeg2
            Else
                tLegC = tLeg2
                tLegL = tLeg1
            End If

            ' first we try to find exactly one intersection point
            Dim pt1 As Point2d = New Point2d(0, 0)
            Dim circle1 As New CircularArc2d(pt1, tLegC.dLength)
            Dim pt2 As Point2d = New Point2d(gapVector.X, gapVector.Y)
            ' Rotating (-9999999, 0) by tLegL's direction points it backward along that direction.
            ' Intersections farther than that length are not found.
            Dim vec As Vector2d = New Vector2d(-9999999, 0)
            vec = vec.RotateBy(tLegL.dDirection)
            Dim line As New LineSegment2d(pt2, vec)
            Dim ipts() As Point2d = circle1.IntersectWith(line)

            ' For example, a tLegC length of 5, a gap of (8, 0) and a tLegL direction of 0 meet
            ' the circle at (5, 0) and (-5, 0). That gives direction 0 with length 3, or direction
            ' pi with length 13.
            If (ipts.GetLength(0) = 2) Then
                ' the requested point can be reached with two different direction angle of tleg1
                Dim dir1 As Double = pt1.GetVectorTo(ipts(0)).Angle
                Dim dir2 As Double = pt1.GetVectorTo(ipts(1)).Angle

                Dim len1 As Double = pt2.GetDistanceTo(ipts(0))
                Dim len2 As Double = pt2.GetDistanceTo(ipts(1))

                tLegC.dDirection = dir1
                tLegL.dLength = len1
                ' Both candidates are drawn so the user can compare them in the modal form.
                DrawResolvedTraverse(1)

                tLegC.dDirection = dir2
                tLegL.dLength = len2
                DrawResolvedTraverse(2)
                Application.UpdateScreen()

                Dim dlgResult As DialogResult
                Dim solFrm As New SolutionForm()
                dlgResult = Application.ShowModalDialog(solFrm)
                ' OK restores and keeps the first candidate and erases the drawing of the second.
                ' Any other result leaves the second candidate's values in the legs.
                If (dlgResult = Windows.Forms.DialogResult.OK) Then
                    tLeg1.EraseSolution2()
                    tLeg2.EraseSolution2()
                    tLegC.dDirection = dir1
                    tLegL.dLength = len1
                End If
            ElseIf (ipts.GetLength(0) = 1) Then
                Dim dir1 As Double = pt1.GetVectorTo(ipts(0)).Angle
                Dim len1 As Double = pt2.GetDistanceTo(ipts(0))

                tLegC.dDirection = dir1
                tLegL.dLength = len1
            Else
                ' No intersection leaves both legs unchanged.
                MsgBox(My.Resources.AECCTRT_STR_NO_SOLUTION_FOUND)
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Both directions are known. A ray from the gap start along leg 1 and a ray from the gap end
    ''' backward along leg 2 meet at the shared point, and each length is its distance to that
    ''' point. For example, directions 0 and pi/2 with a gap of (3, 4) meet at (3, 0), giving
    ''' lengths 3 and 4.
    ''' </summary>
    Private Sub Resolve2Distances(ByVal tLeg1 As TraverseLeg, ByVal tLeg2 As TraverseLeg, ByVal gapVector As Vector3d)
        Try
            Dim origin As Point3d = New Point3d(0, 0, 0)
            Dim vec1 As New Vector3d(999999, 0, 0)
            vec1 = vec1.RotateBy(tLeg1.dDirection, Vector3d.ZAxis)
            Dim line1 As New LineSegment3d(origin, origin + vec1)

            Dim origin2 As Point3d = origin + gapVector
            Dim vec2 As New Vector3d(99999, 0, 0)
            vec2 = vec2.RotateBy(tLeg2.dDirection, Vector3d.ZAxis)
            Dim line2 As New LineSegment3d(origin2, origin2 - vec2)

            Dim ipts() As Point3d = line1.IntersectWith(line2)
            ' Parallel or non-meeting segments leave both lengths unchanged and show no message.
            If (ipts.GetLength(0) = 1) Then
                Dim ipt As Point3d = ipts(0)
                vec1 = New Vector3d(origin.DistanceTo(ipt), 0, 0)
                vec1 = vec1.RotateBy(tLeg1.dDirection, Vector3d.ZAxis)
                ' Rotating does not change a vector's length, so each length is just the distance
                ' to the intersection.
                tLeg1.dLength = vec1.Length
                vec2 = New Vector3d(origin2.DistanceTo(ipt), 0, 0)
                vec2 = vec2.RotateBy(tLeg2.dDirection, Vector3d.ZAxis)
                tLeg2.dLength = vec2.Length
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Both lengths are known. Circles of those radii about the gap start and the gap end intersect
    ''' at the shared point, and each leg's direction points into or out of it. For example, lengths
    ''' 3 and 4 with a gap of (5, 0) give the points (1.8, 2.4) and (1.8, -2.4).
    ''' </summary>
    Private Sub Resolve2Angles(ByVal tLeg1 As TraverseLeg, ByVal tLeg2 As TraverseLeg, ByVal gapVector As Vector3d)
        Try
            ' first we try to find exactly one intersection point
            Dim pt1 As Point2d = New Point2d(0, 0)
            Dim circle1 As New CircularArc2d(pt1, tLeg1.dLength)
            Dim pt2 As Point2d = New Point2d(gapVector.X, gapVector.Y)
            Dim circle2 As New CircularArc2d(pt2, tLeg2.dLength)

            Dim ipts() As Point2d = circle1.IntersectWith(circle2)
            Dim ipt As Point2d = New Point2d
            If (ipts.GetLength(0) = 2) Then
                ' the requested point can be reached with two different direction angle of tleg1
                Dim dir11 As Double = pt1.GetVectorTo(ipts(0)).Angle
                Dim dir12 As Double = ipts(0).GetVectorTo(pt2).Angle
                Dim dir21 As Double = pt1.GetVectorTo(ipts(1)).Angle
                Dim dir22 As Double = ipts(1).GetVectorTo(pt2).Angle


                tLeg1.dDirection = dir11
                tLeg2.dDirection = dir12
                DrawResolvedTraverse(1)
                Application.UpdateScreen()
                tLeg1.dDirection = dir21
                tLeg2.dDirection = dir22
                DrawResolvedTraverse(2)

                Dim dlgResult As DialogResult
                Dim solFrm As New SolutionForm()
                dlgResult = Application.ShowModalDialog(solFrm)
                ' OK keeps the first candidate and erases the drawing of the second. Any other
                ' result leaves the second candidate's directions.
                If (dlgResult = Windows.Forms.DialogResult.OK) Then
                    tLeg1.EraseSolution2()
                    tLeg2.EraseSolution2()
                    tLeg1.dDirection = dir11
                    tLeg2.dDirection = dir12
                End If

            ElseIf (ipts.GetLength(0) = 1) Then
                ipt = ipts(0)
                tLeg1.dDirection = pt1.GetVectorTo(ipt).Angle()
                tLeg2.dDirection = ipt.GetVectorTo(pt2).Angle()
            Else
                MsgBox(My.Resources.AECCTRT_STR_NO_SOLUTION_FOUND)
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Used for code 1, where only the distance is unknown. The length always becomes the gap
    ''' length. A given direction more than 1e-6 rad off the gap direction prompts a replacement,
    ''' and answering No keeps the given direction, so the leg's end then misses the closing point.
    ''' </summary>
    Private Sub Resolve1Leg1Direction(ByVal tLeg As TraverseLeg, ByVal gapVector As Vector3d)
        Try
            ' there is only one unknown angle, but we do have an AVG meanline from the control points
            Dim newDir, Dir As Double
            newDir = gapVector.AngleOnPlane(xyz)
            Dir = tLeg.dDirection
            If (Math.Abs(newDir - Dir) > 0.000001) Then
                Dim strMsg As String = "Given direction of " & AngleToBearing(Dir, g_formatDirectionPrec) & " in Row: " & tLeg.iSide.ToString() &
                " needs to be changed to " & vbCrLf
                strMsg = strMsg & AngleToBearing(newDir, g_formatAnglePrec) & vbCrLf
                strMsg = strMsg & "Otherwise there is no solution"
                If (MsgBox(strMsg, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR) = MsgBoxResult.Yes) Then
                    tLeg.dDirection = newDir
                End If
            End If
            tLeg.dLength = gapVector.Length
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Used for code 2, where only the angle is unknown. The direction always becomes the gap
    ''' direction. A given length more than 1e-5 off the gap length prompts a replacement; for
    ''' example, 100.0000 against a gap of 100.0200 shows 100.0200.
    ''' </summary>
    Private Sub Resolve1Leg1Angle(ByVal tLeg As TraverseLeg, ByVal gapVector As Vector3d)
        Try
            ' there is only one unknown distance, but we do have an AVG meanline from the control points
            Dim newLength, Length As Double
            newLength = gapVector.Length
            Length = tLeg.Length
            If (Math.Abs(newLength - Length) > 0.00001) Then
                Dim strMsg As String = String.Format(My.Resources.AECCTRT_STR_GIVEN_DISTANCE_NEEDS_TO_BE_CHANGED_TO, tLeg.dLength.ToString("0.0000"), tLeg.iSide) & vbCrLf
                strMsg = strMsg & gapVector.Length.ToString("0.0000") & vbCrLf
                strMsg = strMsg & My.Resources.AECCTRT_STR_OTHERWISE_NO_SOLUTION & vbCrLf
                strMsg = strMsg & My.Resources.AECCTRT_STR_DO_YOU_WANT_TO_USE_THIS_VALUE
                If (MsgBox(strMsg, MsgBoxStyle.YesNo, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR) = MsgBoxResult.Yes) Then
                    tLeg.dLength = gapVector.Length
                End If
            End If


            tLeg.dDirection = gapVector.AngleOnPlane(xyz)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Adds a lightweight polyline through the start point and each non-side-shot leg's adjusted
    ''' end through the COM database, then sets curve bulges and the configured layer.
    ''' </summary>
    Public Sub AddAsPolyline()
        Try
            Dim pt1, pt2 As Point2d
            Dim quadatorDb As QuadatorDatabase
            Dim pline As QuadatorLWPolyline
            pt1 = pPOB.pt.Convert2d(xyz)
            Dim i As Integer
            i = 2
            ' Room for the start point plus one point per leg, as interleaved X, Y pairs.
            Dim pointArray(cLegs.Count * 2 + 1) As Double
            pointArray(0) = pt1.X
            pointArray(1) = pt1.Y
            For Each tLeg As TraverseLeg In cLegs
                If (Not TypeOf tLeg Is TraverseLegSideShot) Then
                    If Not bScaleRotate Then
                        pt1 = New Point2d(tLeg.ePtA.X, tLeg.ePtA.Y)
                    Else
                        ' With scale/rotate active, the transformed adjusted line's end is used
                        ' instead of ePtA.
                        pt1 = New Point2d(tLeg.oLineAdjusted1.EndPoint.X, tLeg.oLineAdjusted1.EndPoint.Y)

                    End If
                    pointArray(i) = pt1.X
                    pointArray(i + 1) = pt1.Y
                    i += 2
                Else
                    Dim n As Integer = pointArray.GetLength(0)
                    ' Each side shot drops one unused point from the tail. For example, three legs
                    ' including one side shot shrink 8 slots to 6: the start point and two ends.
                    ' Unwritten slots are always at the tail, so the order of the side shot does
                    ' not matter.
                    ReDim Preserve pointArray(n - 3)

                    Dim pt3 As Point3d = New Point3d()
                    If Not bScaleRotate Then
                        pt3 = CType(tLeg, TraverseLegSideShot).ePtSideShot
                    Else
                        pt3 = CType(tLeg, TraverseLegSideShot).oLineAdjusted1.EndPoint
                    End If
                    ' Side shots become separate lines only when the setting asks for them.
                    Dim bDraw As Boolean = My.Settings.DrawSideShot
                    If (bDraw) Then
                        DrawSideShotLine(tLeg.sPtA, pt3)
                    End If
                End If

            Next
            quadatorDb = AeccDoc.Application.ActiveDocument.Database
            pline = quadatorDb.ModelSpace.AddLightWeightPolyline(pointArray)
            ' Vertex i is the start of the i-th non-side-shot leg (vertex 0 is the start point),
            ' so a curve's bulge goes on the vertex where it begins.
            i = 0
            For Each tLeg As TraverseLeg In cLegs
                If (TypeOf tLeg Is TraverseLegCurve) Then
                    Dim bulge As Double = CType(tLeg, TraverseLegCurve).dBulge
                    pline.SetBulge(i, bulge)
                End If
                If Not TypeOf tLeg Is TraverseLegSideShot Then i += 1
            Next tLeg

            pline.Layer = My.Settings.TraverseLayer
            Application.UpdateScreen()
            MsgBox(String.Format(My.Resources.AECCTRT_STR_POLYLINE_ADDED_TO_DRAWING_ADJUSTED_BY, AdjustmentName()), _
MsgBoxStyle.Information, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
        Catch
            PrintError("add poly")
        End Try
    End Sub
    ''' <summary>
    ''' Adds one model-space line on the side-shot layer. ToArray gives the three coordinates the
    ''' COM AddLine call expects.
    ''' </summary>
    Private Sub DrawSideShotLine(ByVal pt1 As Point3d, ByVal pt2 As Point3d)
        Try
            InitCivil3D()

            Dim quadatorDb As QuadatorDatabase
            quadatorDb = AeccDoc.Application.ActiveDocument.Database
            Dim firstPoint(2) As Double
            firstPoint = pt1.ToArray()
            Dim secondPoint(2) As Double
            secondPoint = pt2.ToArray()
            Dim quadatorLine As QuadatorLine = quadatorDb.ModelSpace.AddLine(firstPoint, secondPoint)
            quadatorLine.Layer = My.Settings.SideShotLayer
        Catch
            PrintError("error side shot")
        End Try
    End Sub
    ''' <summary>
    ''' Adds COGO points for the start point when its sName is Nothing, for each radial curve's
    ''' centre, and for each leg or side-shot end, with the leg description copied to the point.
    ''' </summary>
    Public Sub AddCOGOPoints()
        Dim pts As AeccPoints
        Dim newpt As AeccPoint
        Try
            ' draw legs

            InitCivil3D()
            pts = AeccDoc.Points
            If pPOB.sName Is Nothing Then
                newpt = pts.Add(pPOB.pt.ToArray)

            End If
            For Each tLeg As TraverseLeg In cLegs
                ' A radial curve adds an extra point at its centre before its end point.
                If tLeg.eSideType = SideType.eRadialCurve Then
                    If Not bScaleRotate Then
                        newpt = pts.Add(CType(tLeg, TraverseLegCurveRadial).cPt.ToArray)
                    Else
                        newpt = pts.Add(CType(tLeg, TraverseLegCurveRadial).oLine.EndPoint.ToArray)
                    End If
                    newpt.Update()

                End If
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    If Not bScaleRotate Then
                        newpt = pts.Add(tLeg.ePtA.ToArray)
                    Else
                        newpt = pts.Add(tLeg.oLineAdjusted1.EndPoint.ToArray)
                    End If
                    newpt.RawDescription = tLeg.sDesc
                    newpt.Update()
                Else
                    If Not bScaleRotate Then
                        newpt = pts.Add(CType(tLeg, TraverseLegSideShot).ePtSideShot.ToArray)
                    Else
                        newpt = pts.Add(CType(tLeg, TraverseLegSideShot).oLineAdjusted1.EndPoint.ToArray)
                    End If
                    newpt.RawDescription = tLeg.sDesc
                    newpt.Update()
                End If
            Next

        Catch
            PrintError("error add cogo points")
        End Try
    End Sub

    ''' <summary>
    ''' Returns an HTML table and fills sTextOut with a plain-text version. closureFields is a comma
    ''' list of codes 1 to 6 that chooses which rows appear in the HTML and in what order.
    ''' </summary>
    Public Function PrintClosureReport(ByRef sTextOut As String) As String
        Dim line As String = ""

        line &= "<h2>" & My.Settings.ClosureTitle & "</h2>"
        line &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"


        sTextOut = ""
        sTextOut &= vbCrLf & "------------- " & My.Settings.ClosureTitle & "-------------" & vbCrLf

        Dim iTraverseType As TraverseType = TraverseType.eOpen
        Try
            ' Both points valid gives a closed traverse, and identical points give a closed loop.
            ' An invalid closing point gives an open traverse. An invalid start point adds a
            ' notice and keeps the open default.
            If pPOB.bValid Then
                If pPOC.bValid Then
                    iTraverseType = TraverseType.eClosed

                    If (pPOB.pt = pPOC.pt) Then
                        iTraverseType = TraverseType.eClosedLoop
                    End If
                Else
                    iTraverseType = TraverseType.eOpen
                End If
            Else
                sTextOut &= "            No POB found" & vbCrLf
                sTextOut &= "--------------------------------------------" & vbCrLf & vbCrLf
            End If

            Dim strErrPart, strNorth, strEast As String
            Dim dErr, dBear As Double
            Dim iLen1, iLen2 As Integer
            Dim strTemp As String = ""

            Dim arrClosure() As String = Split(My.Settings.closureFields, ",")
            ' With no legs, the table lists the selected labels with blank values, and sTextOut
            ' keeps only its heading lines.
            If cLegs.Count = 0 Then
                For Each fields As String In arrClosure
                    line &= "<tr>"

                    Select Case fields
                        Case "1"
                            line &= "<td>" & My.Settings.closureLength & "</td>"
                            line &= "<td width=""50%"">&nbsp</td>"
                        Case "2"
                            line &= "<td>" & My.Settings.closureError & "</td>"
                            line &= "<td>&nbsp</td>"
                        Case "3"
                            line &= "<td>" & My.Settings.closurePart & "</td>"
                            line &= "<td>&nbsp</td>"
                        Case "4"
                            line &= "<td>" & My.Settings.closureNorth & "</td>"
                            line &= "<td>&nbsp</td>"
                        Case "5"
                            line &= "<td>" & My.Settings.closureEast & "</td>"
                            line &= "<td>&nbsp</td>"
                        Case "6"
                            line &= "<td>" & My.Settings.closureDirection & "</td>"
                            line &= "<td>&nbsp</td>"
                    End Select

                    line &= "</tr>"
                Next fields
                line &= "</table>"

                Return line
            End If

            ' calculate distance
            Dim dLength As Double = 0
            Dim tLeg As TraverseLeg = Nothing
            Dim i As Integer = 1
            If bScaleRotate Then
                i = 2
            End If

            ' The total length counts every leg except side shots.
            For Each tLeg In cLegs
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    dLength += tLeg.Length()
                End If
            Next

            sTextOut &= My.Settings.closureLength & " = " & dLength.ToString(g_formatDist) & vbCrLf

            tLeg = CType(cLegs(cLegs.Count), TraverseLeg)
            strErrPart = ""
            dErr = 0
            If iTraverseType = TraverseType.eClosed OrElse iTraverseType = TraverseType.eClosedLoop Then
                ' Error is the distance from the last leg's end to the closing point. Precision is
                ' length over error, for example 1500 / 0.05 = 30000, and any error below 1e-6 is
                ' reported as "Infinite".
                dErr = tLeg.ePt.DistanceTo(pPOC.pt)
                sTextOut &= (My.Settings.closureError & " = ").PadLeft(24) & dErr.ToString(g_sDistFormat) & vbCrLf
                If dErr < 0.000001 Then
                    strErrPart = "Infinite"
                Else
                    strErrPart = (dLength / dErr).ToString(g_formatDist)
                End If
                sTextOut &= (My.Settings.closurePart & " = ").PadLeft(24) & strErrPart.PadRight(31) & vbCrLf
            Else
                sTextOut &= "Open loop traverse, closure error not calculated" & vbCrLf
            End If
            ' Despite the names, strNorth holds the X difference and strEast the Y difference. The
            ' lines below print the Y difference under the north label and the X difference under
            ' the east label, as the HTML rows do.
            strNorth = (pPOC.pt.X - tLeg.ePt.X).ToString(g_sCoordFormat)
            strEast = (pPOC.pt.Y - tLeg.ePt.Y).ToString(g_sCoordFormat)
            iLen1 = Len(strNorth)
            iLen2 = Len(strEast)
            ' Both values are padded to the wider one so they line up.
            Dim iLen As Integer = Math.Max(iLen1, iLen2)
            sTextOut &= (My.Settings.closureNorth & " = ").PadLeft(24) & strEast.PadLeft(iLen) & vbCrLf
            sTextOut &= (My.Settings.closureEast & " = ").PadLeft(24) & strNorth.PadLeft(iLen) & vbCrLf
            dBear = tLeg.ePt.GetVectorTo(pPOC.pt).AngleOnPlane(xyz)
            sTextOut &= (My.Settings.closureDirection & " = ").PadLeft(24) & AngleToBearing(dBear, g_formatDirectionPrec) & vbCrLf
            sTextOut &= "--------------------------------------------" & vbCrLf & vbCrLf

            For Each fields As String In arrClosure
                line &= "<tr>"

                Select Case fields
                    Case "1"
                        line &= "<td>" & My.Settings.closureLength & "</td>"
                        line &= "<td>" & dLength.ToString(g_sDistFormat) & "</td>"
                    Case "2"
                        line &= "<td>" & My.Settings.closureError & "</td>"
                        line &= "<td>" & dErr.ToString(g_sDistFormat) & "</td>"
                    Case "3"
                        line &= "<td>" & My.Settings.closurePart & "</td>"
                        line &= "<td>" & strErrPart & "</td>"
                    Case "4"
                        line &= "<td>" & My.Settings.closureNorth & "</td>"
                        line &= "<td>" & (pPOC.pt.Y - tLeg.ePt.Y).ToString(g_sCoordFormat) & "</td>"
                    Case "5"
                        line &= "<td>" & My.Settings.closureEast & "</td>"
                        line &= "<td>" & (pPOC.pt.X - tLeg.ePt.X).ToString(g_sCoordFormat) & "</td>"
                    Case "6"
                        line &= "<td>" & My.Settings.closureDirection & "</td>"
                        ' The HTML bearing is formatted with g_iDirection, and the text version
                        ' with g_formatDirectionPrec.
                        line &= "<td>" & AngleToBearing(dBear, g_iDirection) & "</td>"
                End Select

                line &= "</tr>"
            Next fields
            line &= "</table>"

            Return line

        Catch
            PrintError("DisplayClosureReport")
            ' On error, both outputs are returned empty.
            sTextOut = ""
            Return ""
        End Try

    End Function
    Public Sub PrintRotatedReport()
    End Sub

    ''' <summary>
    ''' pointOrder codes 3 to 5 add column headers and count them in x. Codes 1 and 2 select the
    ''' start-point and closing-point rows, which a second pass prints in the listed order with x
    ''' passed to Print so it can emit matching cells.
    ''' </summary>
    Public Function PrintPointInformation(ByRef sTextOut As String) As String
        sTextOut = ""
        sTextOut &= vbCrLf & "------------- " & My.Settings.PointTitle & "-------------" & vbCrLf


        Dim line As String = ""

        line &= "<h2>" & My.Settings.PointTitle & "</h2>"
        line &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"

        Dim temp As String = ""

        Dim arrValues() As String = Split(My.Settings.pointOrder, ",")

        line &= "<th>&nbsp</th>"
        Dim x As Integer = 0
        Dim needHeaders = False

        For Each fields As String In arrValues
            Select Case fields
                Case "1"
                    needHeaders = True

                Case "2"
                    needHeaders = True

                Case "3"
                    line &= "<th>" & My.Settings.pointName & "</th>"
                    x = x + 1

                Case "4"
                    line &= "<th>" & My.Settings.pointNorthing & "</th>"
                    x = x + 1

                Case "5"
                    line &= "<th>" & My.Settings.pointEasting & "</th>"
                    x = x + 1

            End Select
        Next fields

        Dim strPOC As String = ""

        If needHeaders = True Then
            For Each fields As String In arrValues
                Select Case fields
                    Case "1"
                        sTextOut &= (My.Settings.pointPOB & ":").PadLeft(24) & vbCrLf
                        ' strPOC is reused as the ByRef text output of each point's Print.
                        line &= pPOB.Print(My.Settings.pointPOB, strPOC, x)
                        sTextOut &= strPOC
                    Case "2"
                        sTextOut &= (My.Settings.pointPOC & ":").PadLeft(24) & vbCrLf
                        line &= pPOC.Print(My.Settings.pointPOC, strPOC, x)
                        sTextOut &= strPOC
                End Select
            Next fields
        End If

        sTextOut &= "--------------------------------------------" & vbCrLf & vbCrLf
        line &= "</table>"

        ' With nothing selected, only the heading is returned.
        If x = 0 AndAlso needHeaders = False Then
            line = "<h2>" & My.Settings.PointTitle & "</h2>"
        End If

        Return line
    End Function

    ''' <summary>
    ''' Header columns follow inputOrder, and each leg adds its own row and text through
    ''' PrintRawLeg. On error, both outputs are returned empty.
    ''' </summary>
    Public Function PrintRawValues(ByRef sTextOut As String) As String
        Try

            sTextOut = ""
            sTextOut &= vbCrLf & "------------- " & My.Settings.InputTitle & "-------------" & vbCrLf

            Dim line As String = ""

            line &= "<h2>" & My.Settings.InputTitle & "</h2>"
            line &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"

            Dim arrValues() As String = Split(My.Settings.inputOrder, ",")

            line &= "<tr>"

            For Each fields As String In arrValues
                Select Case fields
                    Case "1"
                        line &= "<th>" & My.Settings.inputSide & "</th>"
                        sTextOut &= My.Settings.inputSide.PadLeft(24)

                    Case "2"
                        line &= "<th>" & My.Settings.inputAngle & "</th>"
                        sTextOut &= My.Settings.inputAngle.PadLeft(24)

                    Case "3"
                        line &= "<th>" & My.Settings.inputDistance & "</th>"
                        sTextOut &= My.Settings.inputDistance.PadLeft(24)

                    Case "4"
                        line &= "<th>" & My.Settings.inputRadius & "</th>"
                        sTextOut &= My.Settings.inputRadius.PadLeft(24)

                    Case "5"
                        line &= "<th>" & My.Settings.inputDelta & "</th>"
                        sTextOut &= My.Settings.inputDelta.PadLeft(24)

                    Case "6"
                        line &= "<th>" & My.Settings.inputDescription & "</th>"
                        sTextOut &= My.Settings.inputDescription.PadLeft(24)

                End Select
            Next fields

            line &= "</tr>"

            sTextOut &= vbCrLf

            Dim strTemp As String = ""
            For Each tLeg As TraverseLeg In cLegs
                line &= tLeg.PrintRawLeg(strTemp)
                sTextOut &= strTemp
            Next tLeg

            line &= "</table>"

            sTextOut &= "--------------------------------------------" & vbCrLf & vbCrLf

            Return line
        Catch
            PrintError("print raw values error")
            sTextOut = ""
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Header columns follow traverseOrder, and bRotated is passed to each leg's PrintADD to choose
    ''' what it prints.
    ''' </summary>
    Public Function PrintRecordData(ByRef sTextOut As String, Optional ByVal bRotated As Boolean = False) As String
        sTextOut = ""
        sTextOut &= vbCrLf & "------------- " & My.Settings.TraverseTitle & "-------------" & vbCrLf

        Dim line As String = ""
        line &= "<h2>" & My.Settings.TraverseTitle & "</h2>"
        line &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"

        Dim arrValues() As String = Split(My.Settings.traverseOrder, ",")

        For Each fields As String In arrValues
            Select Case fields
                Case "1"
                    line &= "<th>" & My.Settings.traverseSide & "</th>"
                    sTextOut &= My.Settings.traverseSide.PadLeft(24)
                Case "2"
                    line &= "<th>" & My.Settings.traverseDirection & "</th>"
                    sTextOut &= My.Settings.traverseDirection.PadLeft(24)
                Case "3"
                    line &= "<th>" & My.Settings.traverseAngle & "</th>"
                    sTextOut &= My.Settings.traverseAngle.PadLeft(24)
                Case "4"
                    line &= "<th>" & My.Settings.traverseDistance & "</th>"
                    sTextOut &= My.Settings.traverseDistance.PadLeft(24)
                Case "5"
                    line &= "<th>" & My.Settings.traverseNorth & "</th>"
                    sTextOut &= My.Settings.traverseNorth.PadLeft(24)
                Case "6"
                    line &= "<th>" & My.Settings.traverseEast & "</th>"
                    sTextOut &= My.Settings.traverseEast.PadLeft(24)
            End Select
        Next fields

        line &= "</tr>"

        sTextOut &= vbCrLf

        Dim strTemp As String = ""
        For Each tLeg As TraverseLeg In cLegs
            line &= tLeg.PrintADD(strTemp, bRotated)
            sTextOut &= strTemp
        Next tLeg

        line &= "</table>"

        sTextOut &= "--------------------------------------------" & vbCrLf & vbCrLf
        Return line

    End Function
    ''' <summary>
    ''' Lists only non-side-shot legs under the current adjustment name. On error, whatever HTML and
    ''' text was built so far is returned rather than cleared.
    ''' </summary>
    Public Function PrintAdjustmentReport(ByRef sTextOut As String) As String
        sTextOut = ""
        sTextOut &= vbCrLf & "------------- " & My.Settings.AdjustmentTitle & "-------------" & vbCrLf

        Dim line As String = ""

        Try

            line &= "<h2>" & My.Settings.AdjustmentTitle & "</h2>"
            line &= "<table  border=""1"" cellspacing=""0"" width=""100%"">"
            line &= "<h3>" & AdjustmentName() & "</h3>"

            Dim arrValues() As String = Split(My.Settings.adjustmentOrder, ",")

            For Each fields As String In arrValues
                Select Case fields
                    Case "1"
                        line &= "<th>" & My.Settings.adjustmentSide & "</th>"
                        sTextOut &= My.Settings.adjustmentSide.PadLeft(24)
                    Case "2"
                        line &= "<th>" & My.Settings.adjustmentBearing & "</th>"
                        sTextOut &= My.Settings.adjustmentBearing.PadLeft(24)
                    Case "3"
                        line &= "<th>" & My.Settings.adjustmentDistance & "</th>"
                        sTextOut &= My.Settings.adjustmentDistance.PadLeft(24)
                    Case "4"
                        line &= "<th>" & My.Settings.adjustmentDeltaY & "</th>"
                        sTextOut &= My.Settings.adjustmentDeltaY.PadLeft(24)
                    Case "5"
                        line &= "<th>" & My.Settings.adjustmentDeltaX & "</th>"
                        sTextOut &= My.Settings.adjustmentDeltaX.PadLeft(24)
                    Case "6"
                        line &= "<th>" & My.Settings.adjustmentDeltaA & "</th>"
                        sTextOut &= My.Settings.adjustmentDeltaA.PadLeft(24)
                    Case "7"
                        line &= "<th>" & My.Settings.adjustmentDeltaD & "</th>"
                        sTextOut &= My.Settings.adjustmentDeltaD.PadLeft(24)
                    Case "8"
                        line &= "<th>" & My.Settings.adjustmentNorthing & "</th>"
                        sTextOut &= My.Settings.adjustmentNorthing.PadLeft(24)
                    Case "9"
                        line &= "<th>" & My.Settings.adjustmentEasting & "</th>"
                        sTextOut &= My.Settings.adjustmentEasting.PadLeft(24)
                End Select
            Next fields

            line &= "</tr>"

            sTextOut &= vbCrLf

            Dim strTemp As String = ""
            For Each tLeg As TraverseLeg In cLegs
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    line &= tLeg.PrintAdjustedLeg(strTemp)
                    sTextOut &= strTemp
                End If
            Next tLeg
            line &= "</table>"
            sTextOut &= "--------------------------------------------" & vbCrLf & vbCrLf
        Catch
            PrintError("PrintAdjustmentReport")
        End Try
        Return line
    End Function
    ''' <summary>
    ''' File.CreateText creates or overwrites the file. A ".trv" extension selects the quoted
    ''' record-data layout, and any other extension selects the labelled layout, which reads the
    ''' scale/rotation grid of the dialog from SetHost.
    ''' </summary>
    Public Sub Save(ByVal sFileName As String)
        Try
            Dim fi As FileInfo = New FileInfo(sFileName)
            Dim sw As StreamWriter = File.CreateText(sFileName)

            If fi.Extension = ".trv" Then

                sw.WriteLine("""Record Data file""")

                ' Only the names of the control points are written in this layout. A valid but
                ' unnamed start point is written as an empty name, and the user is told.
                If pPOB.bValid AndAlso pPOB.sName <> "" Then
                    sw.WriteLine("""" & pPOB.sName & """")
                Else
                    sw.WriteLine("""""")
                    If pPOB.bValid Then
                        MsgBox(My.Resources.AECCTRT_STR_POB_NOT_WRITTEN_TO_FILE, MsgBoxStyle.Information, My.Resources.AECCTRT_STR_COORDINATE_GEOMETRY_EDITOR)
                    End If
                End If

                If pPOC.bValid AndAlso pPOC.sName <> "" Then
                    sw.WriteLine("""" & pPOC.sName & """")
                Else
                    sw.WriteLine("""""")
                End If

                ' The scale and rotation entries in this layout are fixed placeholders, and the
                ' values are not written.
                sw.WriteLine("""scale""")
                sw.WriteLine("""""")
                sw.WriteLine("""""")
                sw.WriteLine("rotation")

                Dim tLeg As TraverseLeg = Nothing
                For Each tLeg In cLegs
                    sw.WriteLine(tLeg.FileOut(True))
                Next tLeg
                sw.WriteLine("""Version 3.2"""",""""," & """"",""""")
                sw.WriteLine("""False""")
            Else
                sw.WriteLine("Traverse Data")
                sw.WriteLine(pPOB.Save())
                sw.WriteLine(pPOC.Save())
                sw.WriteLine("Use Scale Factor")

                ' Row 0 of the scale/rotation grid: column 0 is the on/off flag saved as 0 or 1,
                ' column 1 the scale, and columns 2, 4 and 6 the rotation values.
                If g_Dialog.ScaleRotateDataGridView(0, 0).Value = False Then
                    sw.WriteLine("0")
                Else
                    sw.WriteLine("1")
                End If

                sw.WriteLine("Scale Factor")
                sw.WriteLine(g_Dialog.ScaleRotateDataGridView(1, 0).Value.ToString)
                Dim strRot1 As String = g_Dialog.ScaleRotateDataGridView(2, 0).Value.ToString()
                Dim strRot2 As String = g_Dialog.ScaleRotateDataGridView(4, 0).Value.ToString()
                Dim strRotation As String = g_Dialog.ScaleRotateDataGridView(6, 0).Value.ToString()
                sw.WriteLine("rotation 1")
                sw.WriteLine(strRot1)
                sw.WriteLine("rotation 2")
                sw.WriteLine(strRot2)
                sw.WriteLine("Rotation")
                sw.WriteLine(strRotation)

                Dim tLeg As TraverseLeg = Nothing
                For Each tLeg In cLegs
                    sw.WriteLine(tLeg.FileOut(False))
                Next tLeg
            End If
            sw.Close()
        Catch
            PrintError("save traverse")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the current rule back to its display string. eResolveUnknowns has no case, so it
    ''' returns "".
    ''' </summary>
    Private Function AdjustmentName() As String
        Dim t As String = ""

        Select Case eAdjustmentType
            Case eAdjustment.eNone
                t = My.Resources.AECCTRT_STR_NO_ADJUSTMENT
            Case eAdjustment.eCompas
                t = My.Resources.AECCTRT_STR_COMPASS_RULE
            Case eAdjustment.eTransit
                t = My.Resources.AECCTRT_STR_TRANSIT_RULE
            Case eAdjustment.eCrandall
                t = My.Resources.AECCTRT_STR_CRANDALL_RULE
            Case eAdjustment.eScaleRotate
                t = My.Resources.AECCTRT_STR_ROTATE_AND_SCALE_TO_KNOWN_LINE
            Case eAdjustment.eLeastSquares
                t = My.Resources.AECCTRT_STR_LEAST_SQUARES
        End Select

        Return t
    End Function

    ''' <summary>
    ''' Fits y against (x minus mean x) with orthogonal polynomials built by a three-term
    ''' recurrence. Each coefficient comes from one pass over the data, and a collects them as
    ''' coefficients of powers of (x minus mean). For example, the points (0, 0) and (2, 2) give
    ''' a(0) = 1 and a(1) = 1, that is y = 1 + (x - 1).
    ''' </summary>
    Sub LeastSquares(ByVal X() As Double, ByVal Y() As Double, ByVal n As Integer, ByRef a() As Double, ByVal m As Integer, ByRef rdblAverageX As Double)
        ' X = array of x values 
        ' Y = array of y values 
        ' n = number of data values (x,y pairs) 
        ' a = array of regression coefficients where y = a(0) + a(1)x + a(2)x^2 + ... 
        ' m = polynomial order desired 
        Dim i As Integer, j As Integer, k As Integer
        Dim o As Double
        Dim c(19), ot(19), p(19), r1 As Double
        Dim dblSumY, dblSumD, dblSumO, dblSumXT, dblSSt As Double

        ' The caller's full order is zeroed before m is capped, so coefficients above the capped
        ' order read as 0.
        For i = 0 To m - 1
            a(i) = 0
        Next

        ' At most n coefficients can be fitted, and the working arrays hold 20.
        If m > n Then m = n
        If m > 20 Then m = 20

        '   Determine the sum of "Independent Variable"
        r1 = 0
        ' rdblAverageX is added onto its incoming value, so the caller must pass 0 to get the
        ' mean. r1 is the same mean, used for centring.
        For i = 0 To n - 1
            rdblAverageX = rdblAverageX + X(i)
            r1 = r1 + (X(i) / (1.0 * n))
        Next

        rdblAverageX /= n


        '   Initialize the data for the first iteration
        p(0) = 1.0
        dblSSt = 1.0 * n
        dblSumXT = 0.0
        dblSumY = 0.0

        '   Gather statistics for k = 0 and fit the data with a constant. 
        For i = 0 To n - 1
            dblSumXT = dblSumXT + X(i) - r1
            dblSumY = dblSumY + Y(i)
        Next

        dblSumY = dblSumY / dblSSt
        dblSumXT = dblSumXT / dblSSt

        '   Regression coefficient for k = 0
        a(0) = dblSumY * p(0)

        '   Gather statistics for k = 1 and calculate the first order polynomial.
        If m > 1 Then
            c(1) = 1.0
            c(0) = -1.0 * dblSumXT
            dblSumD = 0.0
            dblSumY = 0.0
            dblSumO = 0.0

            ' o is the degree-1 orthogonal polynomial at each point. dblSumD is the sum of its
            ' squares and sets that coefficient's denominator. If every X is equal, dblSumD is 0
            ' and the coefficients become NaN.
            For i = 0 To n - 1
                o = X(i) - r1 - dblSumXT
                dblSumD = dblSumD + o * o
                dblSumY = dblSumY + Y(i) * o
                dblSumO = dblSumO + (X(i) - r1) * o * o
            Next

            dblSumY = dblSumY / dblSumD                                                     ' y * (x - r)
            dblSumXT = dblSumO / dblSumD                                                    ' r
            ' o is reused here as the ratio of successive sums of squares, which the recurrence
            ' needs for the next degree.
            o = dblSumD / dblSSt                                                            ' p
            dblSSt = dblSumD                                                                ' preserve value 
            a(1) = dblSumY * c(1)
            a(0) = dblSumY * c(0) + a(0)
        End If

        '   Higher order polynomials
        For j = 2 To m - 1
            ' ot is the next polynomial: (x - r - alpha) times the current one c, minus the ratio
            ' o times the previous one p, where alpha is dblSumXT.
            ot(j) = c(j - 1)
            ot(j - 1) = -1.0 * dblSumXT * c(j - 1) + c(j - 2)
            If j >= 3 Then
                For k = j - 2 To 1 Step -1
                    ot(k) = -1.0 * dblSumXT * c(k) + c(k - 1) - o * p(k)
                Next
            End If
            ot(0) = -1.0 * dblSumXT * c(0) - o * p(0)

            '       Gather statistics for the current iteration
            dblSumD = 0.0
            dblSumY = 0.0
            dblSumO = 0.0
            For i = 0 To n - 1
                o = ot(j)

                ' This inner loop evaluates the nested polynomial
                For k = j - 1 To 0 Step -1
                    o = o * (X(i) - r1) + ot(k)
                Next

                dblSumD = dblSumD + o * o
                dblSumY = dblSumY + Y(i) * o
                dblSumO = dblSumO + (X(i) - r1) * o * o
            Next

            dblSumY = dblSumY / dblSumD                                                     ' y * (x - r)
            dblSumXT = dblSumO / dblSumD                                                    ' r
            o = dblSumD / dblSSt                                                            ' p 
            dblSSt = dblSumD
            ' Adds this degree's contribution to every coefficient, then shifts the current
            ' polynomial into p and the new one into c for the next degree.
            a(j) = dblSumY * ot(j)
            c(j) = ot(j)
            For k = j - 1 To 0 Step -1
                a(k) = dblSumY * ot(k) + a(k)
                p(k) = c(k)
                c(k) = ot(k)
            Next
        Next

    End Sub
End Class
