Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The traverse members the editor calls that no file held: erasing the drawn traverse and the
''' adjustment rules besides compass, transit and least squares.
''' </summary>
Partial Public Class Traverse

    ''' <summary>
    ''' Takes every leg's graphics off the screen and empties the leg list, so the grid rebuilds it
    ''' row by row. Without bSavePoints the POB and POC are dropped as well.
    ''' </summary>
    Public Sub EraseTraverse(ByVal bSavePoints As Boolean)
        Try
            For Each tLeg As TraverseLeg In cLegs
                tLeg.EraseGraphics(False)
                tLeg.EraseGraphics(True)
            Next
            cLegs.Clear()
            If Not bSavePoints Then
                pPOB.SetPoint(Nothing, True)
                pPOC.SetPoint(Nothing, False)
            End If
        Catch
            PrintError("erase traverse")
        End Try
    End Sub

    ''' <summary>
    ''' No adjustment: the adjusted chain is the computed one, with no correction.
    ''' </summary>
    Private Sub AdjustNone()
        Try
            Dim pt1 As Point3d = pPOB.pt
            For Each tLeg As TraverseLeg In cLegs
                tLeg.sPtA = pt1
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    tLeg.ePtA = tLeg.sPtA + tLeg.Vector
                    tLeg.deltaVec = New Vector3d
                    pt1 = tLeg.ePtA
                End If
                tLeg.DrawAdjusted1()
            Next
        Catch
            PrintError("error no adjustment")
        End Try
    End Sub

    ''' <summary>
    ''' Crandall rule: directions are held and only lengths change, each free leg by
    ''' λx·dx + λy·dy along itself, weighted by 1/length. λ solves the 2×2 system that makes the
    ''' corrections add up to the closure (dblClosureX, dblClosureY). Legs all in one direction
    ''' leave the system singular and the result NaN, as with the other rules.
    ''' </summary>
    Private Sub AdjustCrandall(ByVal dblClosureX As Double, ByVal dblClosureY As Double, ByVal dblTotalX As Double, ByVal dblTotalY As Double)
        Try
            Dim dXX, dXY, dYY As Double
            For Each tLeg As TraverseLeg In cLegs
                If tLeg.eSideType <> SideType.eSideShot AndAlso Not tLeg.bHoldSide Then
                    dXX += tLeg.Vector.X * tLeg.Vector.X / tLeg.Length
                    dXY += tLeg.Vector.X * tLeg.Vector.Y / tLeg.Length
                    dYY += tLeg.Vector.Y * tLeg.Vector.Y / tLeg.Length
                End If
            Next
            Dim dDet As Double = dXX * dYY - dXY * dXY
            Dim dLambdaX As Double = (dblClosureX * dYY - dblClosureY * dXY) / dDet
            Dim dLambdaY As Double = (dblClosureY * dXX - dblClosureX * dXY) / dDet

            Dim pt1 As Point3d = pPOB.pt
            For Each tLeg As TraverseLeg In cLegs
                tLeg.sPtA = pt1
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    If Not tLeg.bHoldSide Then
                        Dim dStretch As Double = (dLambdaX * tLeg.Vector.X + dLambdaY * tLeg.Vector.Y) / tLeg.Length
                        tLeg.deltaVec = New Vector3d(tLeg.Vector.X * dStretch, tLeg.Vector.Y * dStretch, 0)
                        tLeg.ePtA = tLeg.sPtA + tLeg.Vector + tLeg.deltaVec
                    Else
                        tLeg.ePtA = tLeg.sPtA + tLeg.Vector
                    End If
                    pt1 = tLeg.ePtA
                End If
                tLeg.DrawAdjusted1()
            Next
        Catch
            PrintError("error crandall")
        End Try
    End Sub

    ''' <summary>
    ''' Rotates and scales the whole traverse about the POB so that the end of the last leg
    ''' (ptEnd) falls on the POC; the legs keep their shape.
    ''' </summary>
    Private Sub AdjustScaleAndRotate(ByVal ptEnd As Point3d)
        Try
            Dim vEnd As Vector3d = pPOB.pt.GetVectorTo(ptEnd)
            Dim vKnown As Vector3d = pPOB.pt.GetVectorTo(pPOC.pt)
            Dim dScale As Double = vKnown.Length / vEnd.Length
            Dim dRotate As Double = vKnown.AngleOnPlane(xyz) - vEnd.AngleOnPlane(xyz)

            Dim pt1 As Point3d = pPOB.pt
            For Each tLeg As TraverseLeg In cLegs
                tLeg.sPtA = pt1
                If (tLeg.eSideType <> SideType.eSideShot) Then
                    Dim pVec As Vector3d = tLeg.Vector.RotateBy(dRotate, Vector3d.ZAxis) * dScale
                    tLeg.ePtA = tLeg.sPtA + pVec
                    tLeg.deltaVec = pVec - tLeg.Vector
                    pt1 = tLeg.ePtA
                End If
                tLeg.DrawAdjusted1()
            Next
        Catch
            PrintError("error scale and rotate")
        End Try
    End Sub

End Class
