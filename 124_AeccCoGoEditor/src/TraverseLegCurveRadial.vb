' Builds a curve leg whose angle and distance point from the start to the arc's centre. Calculate
' parses the radius and central angle, places the centre, then calls Draw, which swings the start
' radius through the central angle to find the end point. Draw shows the arc plus two radial
' lines, start to centre and centre to end, each with an arrowhead. Calculate takes the chord
' vector only after Draw has set ePt.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System

Public Class TraverseLegCurveRadial
    Inherits TraverseLegCurve
    ''' <summary>
    ''' Second radial line, from centre to end point, with its two arrowhead arms; the inherited
    ''' oLine carries the first radial.
    ''' </summary>
    Private oLine2 As Line = New Line
    Private oArrow3 As Line = New Line
    Private oArrow4 As Line = New Line

    Public Sub New(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, ByVal rawDistance As String, ByVal rawRadius As String, ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean, ByRef host As Traverse)
        MyBase.New(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, host)
        oLine2.LineWeight = 35
        oArrow3.LineWeight = 35
        oArrow4.LineWeight = 35
        gHost.g_tm.AddTransient(oLine2, GraphicsInterface.TransientDrawingMode.DirectTopmost, 0, iC)
        gHost.g_tm.AddTransient(oArrow3, GraphicsInterface.TransientDrawingMode.DirectTopmost, 0, iC)
        gHost.g_tm.AddTransient(oArrow4, GraphicsInterface.TransientDrawingMode.DirectTopmost, 0, iC)
    End Sub
    Public Overloads Overrides Sub EraseGraphics(Optional ByVal bAdj As Boolean = False)
        MyBase.EraseGraphics(bAdj)
        Try
            ' The adjusted pass erases only through the base; the radial lines and the second
            ' arrow stay as they are.
            If bAdj Then Exit Sub
            gHost.g_tm.EraseTransient(oLine2.Drawable, iC)
            gHost.g_tm.EraseTransient(oArrow3.Drawable, iC)
            gHost.g_tm.EraseTransient(oArrow4.Drawable, iC)
        Catch e As Exception
            PrintError("error: erase radial")
        End Try
    End Sub

    Public Overloads Overrides Sub Draw()
        Try
            Dim v1 As Vector3d
            ' Working copy, so the stored central angle keeps its sign and only the rotation
            ' direction is flipped.
            Dim dTempDeltaAngle As Double = dDeltaAngle

            oArc.Center = cPt
            oArc.Radius = dRadius
            dBulge = System.Math.Tan(dTempDeltaAngle / 4)

            v1 = cPt.GetVectorTo(sPt)
            ' When dAngle lies strictly between 0 and π, the end point comes from turning the
            ' start radius counterclockwise, which gives a positive bulge. Otherwise it turns
            ' clockwise, the arc's ends swap because an arc runs counterclockwise from StartAngle,
            ' and the bulge is negated.
            If dAngle > 0 And dAngle < System.Math.PI Then
                v1 = v1.RotateBy(dTempDeltaAngle, Vector3d.ZAxis)
                ePt = cPt + v1
                oArc.StartAngle = cPt.GetVectorTo(sPt).AngleOnPlane(xyz)
                oArc.EndAngle = cPt.GetVectorTo(ePt).AngleOnPlane(xyz)
                endDirection = oArc.EndAngle + System.Math.PI / 2
            Else
                dTempDeltaAngle = dDeltaAngle * -1.0
                v1 = v1.RotateBy(dTempDeltaAngle, Vector3d.ZAxis)
                ePt = cPt + v1
                oArc.StartAngle = cPt.GetVectorTo(ePt).AngleOnPlane(xyz)
                oArc.EndAngle = cPt.GetVectorTo(sPt).AngleOnPlane(xyz)

                endDirection = oArc.StartAngle - System.Math.PI / 2
                dBulge *= -1.0
            End If
            oLine.StartPoint = sPt
            oLine.EndPoint = cPt
            oLine2.StartPoint = cPt
            oLine2.EndPoint = ePt
            If gHost.bScaleRotate Then
                oArc.TransformBy(gHost.m3)
                oLine.TransformBy(gHost.m3)
                oLine2.TransformBy(gHost.m3)
            End If

            gHost.g_tm.UpdateTransient(oArc, iC)

            ' Both radial lines and all four arrow arms share one colour, which switches to the
            ' current-side colour when iSide matches gHost.iCurrentSide.
            oLine.ColorIndex = My.Settings.TempGraphicsTraverse
            If iSide = gHost.iCurrentSide Then oLine.ColorIndex = My.Settings.TempGraphicsCurrentSide
            oArrow1.ColorIndex = oLine.ColorIndex
            oArrow2.ColorIndex = oLine.ColorIndex
            gHost.g_tm.UpdateTransient(oLine, iC)
            ' Turned by π so the arms open back along the line, putting the arrowhead at the
            ' centre; the second arrow likewise sits at the end point.
            DrawArrow(oLine.EndPoint, oLine.Angle + System.Math.PI)

            oLine2.ColorIndex = oLine.ColorIndex
            oArrow3.ColorIndex = oLine.ColorIndex
            oArrow4.ColorIndex = oLine.ColorIndex
            DrawArrow2(oLine2.EndPoint, oLine2.Angle + System.Math.PI)
            gHost.g_tm.UpdateTransient(oLine2, iC)
        Catch e As Exception
            PrintError("error: radial draw")
        End Try
    End Sub
    Public Overloads Overrides Sub Calculate()
        Try
            MyBase.Calculate()
            ' Radius is column 3 of the grid, row iSide - 1. An invalid radius stops before any
            ' geometry is built.
            If Not GetDistance(sRawRadius, dRadius) Then
                gHost.g_Dialog.SetErrorOnCell(3, iSide - 1, My.Resources.Resources.AECCTRT_STR_INVALID_RADIUS_VALUE)
                Exit Sub
            Else
                gHost.g_Dialog.ClearErrorOnCell(3, iSide - 1)
            End If

            ' A bad delta is flagged in column 4, but the centre and arc are still built from
            ' whatever dDeltaAngle holds.
            If Not GetAngleFromString(sRawDelta, dDeltaAngle) Then
                gHost.g_Dialog.SetErrorOnCell(4, iSide - 1, My.Resources.Resources.AECCTRT_STR_INVALID_DELTA_ANGLE)
            Else
                gHost.g_Dialog.ClearErrorOnCell(4, iSide - 1)
            End If
            ' The centre lies |radius| from the start point along dDirection; for example, radius
            ' 20 and direction 90° put it 20 units straight up from sPt.
            Dim v1 As New Vector3d(System.Math.Abs(dRadius), 0, 0)
            v1 = v1.RotateBy(dDirection, Vector3d.ZAxis)
            cPt = sPt + v1
            v1 *= -1.0
            Draw()
            ' Taken after Draw, since Draw is what sets ePt.
            vec = sPt.GetVectorTo(ePt)

        Catch e As Exception
            PrintError("error: radial Calculate")
        End Try
    End Sub

    Public Sub DrawArrow2(ByVal pt As Point3d, ByVal dir As Double)
        Try
            'arrow2
            oArrow3.StartPoint = pt
            oArrow4.StartPoint = pt

            Dim v1 As Vector3d
            ' Arrow size follows the zoom: it is 1% of VIEWSIZE, the current view height in
            ' drawing units.
            Dim dArrowSize As Double = Application.GetSystemVariable("VIEWSIZE")
            dArrowSize *= 0.01
            ' Each arm reaches 2s along dir and s to one side; with VIEWSIZE 100, s is 1 and the
            ' arms end at (2, 1) and (2, −1) before rotation, each about 2.24 long.
            v1 = New Vector3d(dArrowSize * 2, dArrowSize, 0)
            v1 = v1.RotateBy(dir, Vector3d.ZAxis)
            oArrow3.EndPoint = pt + v1
            gHost.g_tm.UpdateTransient(oArrow3.Drawable, iC)

            v1 = New Vector3d(dArrowSize * 2, -dArrowSize, 0)
            v1 = v1.RotateBy(dir, Vector3d.ZAxis)
            oArrow4.EndPoint = pt + v1
            gHost.g_tm.UpdateTransient(oArrow4.Drawable, iC)
        Catch e As Exception
            PrintError("error: radial DrawArrow2")
        End Try
    End Sub

End Class
