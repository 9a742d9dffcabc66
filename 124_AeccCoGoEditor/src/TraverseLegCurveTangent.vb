' Builds a curve leg that starts tangent to the leg stored at gHost.cLegs(iSide - 1). Calculate
' parses the radius and central angle, takes the incoming heading, places the centre square to
' that heading and sweeps to the end point. It then leaves the chord direction, arc length and
' chord vector on the leg, after which Draw applies the view transform and refreshes the arc.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System

Public Class TraverseLegCurveTangent
    Inherits TraverseLegCurve
    Private dInTangent As Double = 0
    Public Sub New(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, ByVal rawDistance As String, ByVal rawRadius As String, ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean, ByRef host As Traverse)
        MyBase.New(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, host)
    End Sub
    Public Overloads Overrides Sub Draw()
        MyBase.Draw()

        If gHost.bScaleRotate Then oArc.TransformBy(gHost.m3)
        gHost.g_tm.UpdateTransient(oArc, iC)
    End Sub
    Public Overloads Overrides Sub Calculate()
        Try
            MyBase.Calculate()

            If Not GetDistance(sRawRadius, dRadius) Then
                gHost.g_Dialog.SetErrorOnCell(3, iSide - 1, My.Resources.Resources.AECCTRT_STR_INVALID_RADIUS_VALUE)
                Exit Sub
            Else
                gHost.g_Dialog.ClearErrorOnCell(3, iSide - 1)
            End If

            ' Provisional length only; it is replaced by the arc length once the end point is
            ' known.
            dLength = dRadius
            If Not GetAngleFromString(sRawDelta, dDeltaAngle) Then
                gHost.g_Dialog.SetErrorOnCell(4, iSide - 1, My.Resources.Resources.AECCTRT_STR_INVALID_DELTA_ANGLE)
                Exit Sub
            Else
                gHost.g_Dialog.ClearErrorOnCell(4, iSide - 1)
            End If

            Dim TraverseLegLast As TraverseLeg = Nothing
            ' A curved predecessor supplies its end tangent and any other leg supplies its
            ' direction; with no predecessor, dInTangent keeps its earlier value.
            If iSide > 1 Then TraverseLegLast = gHost.cLegs(iSide - 1)
            If TypeOf (TraverseLegLast) Is TraverseLegCurve Then
                dInTangent = CType(TraverseLegLast, TraverseLegCurve).endDirection
            ElseIf Not TraverseLegLast Is Nothing Then
                dInTangent = TraverseLegLast.dDirection
            End If

            If sRawRadius = "" Then Exit Sub
            Dim dArcRadius As Double = System.Math.Abs(dRadius)
            dBulge = System.Math.Tan(dDeltaAngle / 4)

            cPt = sPt
            ' (0, R) turned by the tangent is perpendicular to it, left of travel for a positive
            ' radius and right for a negative one; negated, it becomes the centre-to-start radius.
            Dim v1 As New Vector3d(0, dRadius, 0)
            v1 = v1.RotateBy(dInTangent, Vector3d.ZAxis)
            cPt += v1

            oArc.Center = cPt
            v1 *= -1.0

            oArc.Radius = dArcRadius
            ' Example: start at the origin heading 0, with radius 10 and delta 90°. The centre is
            ' (0, 10), and the radius (0, −10) turns to (10, 0), so ePt is (10, 10), endDirection
            ' is 90°, the arc length is 15.71 and the bulge is tan(22.5°) ≈ 0.414.
            If dRadius > 0 Then
                v1 = v1.RotateBy(dDeltaAngle, Vector3d.ZAxis)
                ePt = cPt + v1
                oArc.StartAngle = cPt.GetVectorTo(sPt).AngleOnPlane(xyz)
                oArc.EndAngle = cPt.GetVectorTo(ePt).AngleOnPlane(xyz)
                endDirection = oArc.EndAngle + System.Math.PI / 2
            Else
                v1 = v1.RotateBy(-dDeltaAngle, Vector3d.ZAxis)
                ePt = cPt + v1
                oArc.StartAngle = cPt.GetVectorTo(ePt).AngleOnPlane(xyz)
                oArc.EndAngle = cPt.GetVectorTo(sPt).AngleOnPlane(xyz)
                endDirection = oArc.StartAngle - System.Math.PI / 2
                dBulge *= -1.0
            End If
            dDirection = sPt.GetVectorTo(ePt).AngleOnPlane(xyz)

            dLength = dArcRadius * System.Math.Abs(dDeltaAngle)
            vec = sPt.GetVectorTo(ePt)

            Draw()
        Catch e As Exception
            PrintError("Error: chord calculate")
        End Try
    End Sub

End Class
