' Shared base for the curved traverse legs: it holds the radius, central angle, bulge, end tangent
' and centre that the chord, radial and tangent legs compute, plus the arc shown as a transient
' graphic. The arc is registered when the leg is built and erased together with the leg's other
' graphics.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System

Public MustInherit Class TraverseLegCurve
    Inherits TraverseLeg
    Protected dRadius As Double = 0
    Protected dDeltaAngle As Double = 0
    ''' <summary>
    ''' Heading at the end of the arc, which the tangent leg reads as its incoming direction.
    ''' </summary>
    Public endDirection As Double = 0
    Public dBulge As Double = 0
    Protected oArc As Arc = New Arc
    Protected oArcAdjusted As Arc = New Arc
    Public cPt As Point3d
    Public Sub New(ByVal i As Integer, ByVal code As String, ByVal rawAngle As String, ByVal rawDistance As String, ByVal rawRadius As String, ByVal rawDelta As String, ByVal description As String, ByVal holdSide As Boolean, ByRef host As Traverse)
        MyBase.New(i, code, rawAngle, rawDistance, rawRadius, rawDelta, description, holdSide, host)
        oArc.LineWeight = 35
        oArc.ColorIndex = My.Settings.TempGraphicsChain
        gHost.g_tm.AddTransient(oArc, GraphicsInterface.TransientDrawingMode.DirectTopmost, 0, iC)
    End Sub
    Public Overrides Sub EraseGraphics(Optional ByVal bAdj As Boolean = False)
        MyBase.EraseGraphics(bAdj)
        If bAdj Then
            gHost.g_tm.EraseTransient(oArcAdjusted.Drawable, iC)
        Else
            gHost.g_tm.EraseTransient(oArc.Drawable, iC)
        End If
    End Sub
End Class
