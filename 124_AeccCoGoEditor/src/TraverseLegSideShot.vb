' Handles a side shot, a measured line that branches off a station without advancing the traverse.
' Calculate gets the incoming heading through StartFromLastLeg, derives the shot's own direction
' and end point, and keeps the leg's end on its start. Draw shows the shot line with an arrow, and
' DrawAdjusted adds it again as a separately coloured transient from the adjusted start.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System

Public Class TraverseLegSideShot
    Inherits TraverseLeg
    Private dShotDirection As Double = 0
    Public ePtSideShot As Point3d
    Public Sub New(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, ByVal rawDistance As String, ByVal rawRadius As String, ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean, ByRef host As Traverse)
        MyBase.New(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, host)
    End Sub
    Public Overloads Sub SetAngle(ByVal lastAng As Double, ByVal bLastAngleUnknown As Boolean)
        '
        '   Set side shot angle.
        '
        Try
            MyBase.SetAngle(lastAng, bLastAngleUnknown)
            ' Whatever direction the base SetAngle leaves in dDirection becomes the shot's own,
            ' and dDirection is put back to lastAng so the leg passes the incoming heading through
            ' unchanged.
            dShotDirection = dDirection
            dDirection = lastAng
        Catch e As Exception
            PrintError("error SetAngle " + iSide.ToString)
        End Try

    End Sub
    Public Overrides Sub Calculate()
        Try
            Dim lastAng As Double = 0
            Dim bLastAngleUnknown As Boolean = False
            StartFromLastLeg(lastAng, bLastAngleUnknown)
            SetAngle(lastAng, bLastAngleUnknown)
            ' The shot runs out from the station, and the chain goes on from the station itself.
            ePtSideShot = sPt + New Vector3d(dLength, 0, 0).RotateBy(dShotDirection, Vector3d.ZAxis)
            ' Example: length 50 at shot direction 90° puts ePtSideShot 50 units above sPt, while
            ' ePt stays at sPt and vec is zero, so the leg adds no run to the chain.
            ePt = sPt
            vec = New Vector3d
            ePtA = ePtSideShot
            Draw()
        Catch e As Exception
            PrintError("error Calculate side shot" + iSide.ToString)
        End Try
    End Sub
    Public Overloads Sub Draw()
        '
        '   Draw side shot line.
        '
        Try
            ' Skipped while the angle or distance is unknown; the adjusted line's endpoints are
            ' only refreshed here, and DrawAdjusted is what shows it.
            If bUnknownA OrElse bUnknownD Then Exit Sub
            oLine.StartPoint = sPt
            oLine.EndPoint = ePtSideShot
            If gHost.bScaleRotate Then oLine.TransformBy(gHost.m3)
            'also update adjusted line
            oLineAdjusted1.StartPoint = sPtA
            oLineAdjusted1.EndPoint = ePtSideShot
            If gHost.bScaleRotate Then oLineAdjusted1.TransformBy(gHost.m3)
            oLine.ColorIndex = My.Settings.TempGraphicsSideShots
            oArrow1.ColorIndex = My.Settings.TempGraphicsSideShots
            oArrow2.ColorIndex = My.Settings.TempGraphicsSideShots
            If iSide = gHost.iCurrentSide Then
                oLine.ColorIndex = My.Settings.TempGraphicsCurrentSide
                oArrow1.ColorIndex = My.Settings.TempGraphicsCurrentSide
                oArrow2.ColorIndex = My.Settings.TempGraphicsCurrentSide
            End If
            gHost.g_tm.UpdateTransient(oLine, iC)

            DrawArrow(oLine.EndPoint, oLine.Angle + System.Math.PI)
        Catch e As Exception
            PrintError("Draw side shot" + iSide.ToString)
        End Try
    End Sub
    Public Overloads Sub DrawAdjusted(Optional ByVal iColor As Integer = 0)
        '
        '   Draw side shot line in balanced color..
        '
        Try
            ' Colour 0 means the balance colour and first erases the earlier adjusted graphics; an
            ' explicit colour skips the erase, and every call adds oLineAdjusted1 as a new
            ' transient.
            If iColor = 0 Then EraseGraphics(True)
            oLineAdjusted1.StartPoint = sPtA
            oLineAdjusted1.EndPoint = ePtSideShot
            If gHost.bScaleRotate Then oLineAdjusted1.TransformBy(gHost.m3)
            If iColor = 0 Then
                oLineAdjusted1.ColorIndex = My.Settings.TempGraphicsBalance
            Else
                oLineAdjusted1.ColorIndex = iColor
            End If

            gHost.g_tm.AddTransient(oLineAdjusted1, GraphicsInterface.TransientDrawingMode.DirectTopmost, 0, iC)
        Catch e As Exception
            PrintError("DrawAdjusted side shot" + iSide.ToString)
        End Try
    End Sub
End Class
