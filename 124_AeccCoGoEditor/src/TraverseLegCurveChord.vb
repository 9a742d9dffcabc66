' Turns a chord and a signed radius into a circular arc. Calculate derives the central angle,
' bulge and centre from the chord that the base calculation leaves in sPt, vec and dLength. Draw
' then sets the arc's angles and end tangent from that centre and refreshes the transient.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System

Public Class TraverseLegCurveChord
    Inherits TraverseLegCurve
    Public Sub New(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, ByVal rawDistance As String, ByVal rawRadius As String, ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean, ByRef host As Traverse)
        MyBase.New(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, host)
    End Sub
    ''' <summary>
    ''' The angle and distance give the chord. The centre lies on the chord's perpendicular
    ''' bisector, to the left for a positive radius (counterclockwise) and to the right for a
    ''' negative one. A chord longer than the diameter has no curve.
    ''' </summary>
    Public Overloads Overrides Sub Calculate()
        Try
            MyBase.Calculate()
            Dim dHalfChord As Double = dLength / 2
            ' The half-chord check keeps the asin argument at most 1 and the square root below
            ' non-negative; a zero radius is rejected as well.
            If Not GetDistance(sRawRadius, dRadius) OrElse dRadius = 0 OrElse dHalfChord > System.Math.Abs(dRadius) Then
                gHost.g_Dialog.SetErrorOnCell(3, iSide - 1, My.Resources.Resources.AECCTRT_STR_INVALID_RADIUS_VALUE)
                Exit Sub
            Else
                gHost.g_Dialog.ClearErrorOnCell(3, iSide - 1)
            End If

            ' Example: chord 10 and radius 10 give asin(0.5) = 30°, so a 60° central angle and a
            ' bulge of tan(15°) ≈ 0.268.
            dDeltaAngle = 2 * System.Math.Asin(dHalfChord / System.Math.Abs(dRadius))
            dBulge = System.Math.Tan(dDeltaAngle / 4) * System.Math.Sign(dRadius)
            ' Turning vec a quarter turn counterclockwise and scaling it by sign/dLength gives a
            ' unit normal to the chord when vec has length dLength; in the example the centre sits
            ' sqrt(100 − 25) ≈ 8.66 off the chord midpoint.
            Dim vOffset As Vector3d = vec.RotateBy(System.Math.PI / 2, Vector3d.ZAxis) * (System.Math.Sign(dRadius) / dLength)
            cPt = sPt + vec * 0.5 + vOffset * System.Math.Sqrt(dRadius * dRadius - dHalfChord * dHalfChord)
            Draw()
        Catch e As Exception
            PrintError("error: chord Calculate")
        End Try
    End Sub
    Public Overloads Overrides Sub Draw()
        Try
            MyBase.Draw()
            oArc.Center = cPt
            oArc.Radius = System.Math.Abs(dRadius)
            ' An arc runs counterclockwise from StartAngle to EndAngle, so a negative radius swaps
            ' the ends, and its end tangent is the start angle minus a quarter turn rather than
            ' the end angle plus one.
            If dRadius > 0 Then
                oArc.StartAngle = cPt.GetVectorTo(sPt).AngleOnPlane(xyz)
                oArc.EndAngle = cPt.GetVectorTo(ePt).AngleOnPlane(xyz)
                endDirection = oArc.EndAngle + System.Math.PI / 2
            Else
                oArc.StartAngle = cPt.GetVectorTo(ePt).AngleOnPlane(xyz)
                oArc.EndAngle = cPt.GetVectorTo(sPt).AngleOnPlane(xyz)
                endDirection = oArc.StartAngle - System.Math.PI / 2
            End If
            If gHost.bScaleRotate Then oArc.TransformBy(gHost.m3)
            gHost.g_tm.UpdateTransient(oArc, iC)
        Catch e As Exception
        End Try
    End Sub
End Class
