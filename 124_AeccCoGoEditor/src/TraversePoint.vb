' Keeps one traverse point's position, point-of-beginning flag, optional name and validity, and
' shows it in the drawing as temporary graphics through the host Traverse's transient manager.
' SetPoint updates that state and only reports whether anything changed. The caller then calls
' Draw, which removes the old markers through EraseGraphics before adding new ones. Each transient
' line is kept in a collection so it can be erased and disposed later. Save and Print turn the
' point into a saved string and into HTML and plain-text report rows.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class TraversePoint
    Public pt As Autodesk.AutoCAD.Geometry.Point3d
    ''' <summary>
    ''' When True, Draw colours the marker with TempGraphicsPOB instead of TempGraphicsPOC.
    ''' </summary>
    Public bPOB As Boolean
    Public sName As String
    ''' <summary>
    ''' Stays False until SetPoint accepts a point; while False, Save returns an empty string, Print
    ''' writes blank cells and Draw only erases.
    ''' </summary>
    Public bValid As Boolean
    Private g_host As Traverse

    ''' <summary>
    ''' Viewport collection that is never filled; it is passed to both AddTransient and
    ''' EraseTransient, so each removal matches how the marker was added.
    ''' </summary>
    Private ic As IntegerCollection
    Private g_drawn As Collection

    Public Sub New(ByRef host As Traverse)
        Try
            g_drawn = New Collection
            g_host = host
            ic = New IntegerCollection
        Catch
        End Try
    End Sub

    Public Function SetPoint(ByVal xpt As Point3d, ByVal bVal As Boolean, Optional ByVal str As String = "") As Boolean
        Try
            Dim bDrawIt As Boolean

            bDrawIt = False
            ' Comparing with Nothing tests against the default Point3d value; such a point marks
            ' this one invalid and removes its markers, and True is returned so the caller
            ' redraws.
            If xpt = Nothing Then
                bValid = False
                EraseGraphics()
                Return True
            End If

            ' A point that was invalid must be drawn even if the new values equal the old ones.
            If bValid = False Then bDrawIt = True
            bValid = True

            If pt <> xpt Then
                pt = xpt
                bDrawIt = True
            End If

            If bPOB <> bVal Then
                bPOB = bVal
                bDrawIt = True
            End If

            If sName <> str Then
                sName = str
                bDrawIt = True
            End If

            ' True means the point became valid or its position, POB flag or name changed; this method never redraws, so
            ' the caller decides whether to call Draw.
            Return bDrawIt

        Catch
        End Try

    End Function


    Public Sub EraseGraphics()

        Dim dwg As Drawable = Nothing
        Try

            If g_drawn.Count > 0 Then
                For Each dwg In g_drawn
                    ' These lines are never added to the database, so each is disposed here after
                    ' being erased.
                    g_host.g_tm.EraseTransient(dwg, ic)
                    dwg.Dispose()
                Next
            End If

            g_drawn.Clear()
        Catch
            Utilities.PrintError("error erase point graphics")
        End Try

    End Sub

    Public Function X() As Double
        Return (pt.X)
    End Function

    Public Function Y() As Double
        Return pt.Y
    End Function

    ''' <summary>
    ''' Gives the name when one is set, otherwise X and Y formatted with g_formatCoordXY, each
    ''' left-padded to 15 characters and joined by a comma.
    ''' </summary>
    Public Function Save() As String

        Save = ""
        If bValid = True Then
            If sName <> "" Then
                Save = sName
            Else
                Save = pt.X.ToString(DialogBase.g_formatCoordXY).PadLeft(15) + "," + pt.Y.ToString(DialogBase.g_formatCoordXY).PadLeft(15)
            End If
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Builds a table row that starts with an sPtName cell, then adds one cell for each code in
    ''' pointOrder: 3 for the name, 4 for northing (Y) and 5 for easting (X); other codes add
    ''' nothing. sTextOut gets matching lines with labels right-aligned to 24 characters, and for an
    ''' invalid point the row gets N blank cells.
    ''' </summary>
    Public Function Print(ByVal sPtName As String, ByRef sTextOut As String, ByVal N As Integer) As String
        Dim strsplit() As String
        Dim i As Integer
        Dim sHTMLout As String = ""
        sTextOut = ""
        Dim str As String
        strsplit = Split(My.Settings.pointOrder, ",")
        sHTMLout = sHTMLout + "<tr><td>" + sPtName + "</td>"

        str = ""
        If bValid = True Then
            For Each str In strsplit
                Select Case str
                    Case "3"
                        If sName <> Nothing Then
                            sHTMLout = sHTMLout + "<td>" + sName + "</td>"
                        Else
                            sHTMLout = sHTMLout + "<td>&nbsp</td>"
                        End If
                        sTextOut = sTextOut + (My.Settings.pointName + " = ").PadLeft(24) + sName + vbCrLf

                    Case "4"
                        sHTMLout = sHTMLout + "<td style=" + Chr(34) + "text-align:right" + Chr(34) + ">"

                        sHTMLout = sHTMLout + pt.Y.ToString(DialogBase.g_sCoordFormat) + "</td>"

                        sTextOut = sTextOut + (My.Settings.pointNorthing + " = ").PadLeft(24) + pt.Y.ToString(DialogBase.g_sCoordFormat).PadLeft(15) + vbCrLf
                    Case "5"
                        sHTMLout = sHTMLout + "<td style=" + Chr(34) + "text-align:right" + Chr(34) + ">"
                        sHTMLout = sHTMLout + pt.X.ToString(DialogBase.g_sCoordFormat) + "</td>"

                        sTextOut = sTextOut + (My.Settings.pointEasting + " = ").PadLeft(24) + pt.X.ToString(DialogBase.g_sCoordFormat).PadLeft(15) + vbCrLf
                End Select
            Next


            sHTMLout = sHTMLout + "</tr>"
        Else
            For i = 1 To N
                sHTMLout = sHTMLout + "<td>&nbsp</td>"
            Next
            sHTMLout = sHTMLout + "</tr>"
            sTextOut = ""
        End If


        Return sHTMLout
    End Function

    ''' <summary>
    ''' Draws four arms at quarter turns around the point, each a radial segment from dist to 2*dist
    ''' with a 2*dist tick across its inner end; dist is one percent of VIEWSIZE. VIEWSIZE 500 gives
    ''' arms from 5 to 10 units out with 10-unit ticks.
    ''' </summary>
    Public Function Draw() As Boolean
        Try
            Dim idx As Integer
            Dim clrIdx As Integer
            Dim dist As Double
            Dim pt1 As Point3d
            Dim pt2 As Point3d
            Dim pt3 As Point3d
            Dim pt4 As Point3d

            ' Erasing first stops repeated calls from stacking markers.
            EraseGraphics()
            If bValid = True Then
                dist = CDbl(Application.GetSystemVariable("VIEWSIZE"))
                dist = dist * 0.01
                pt1 = pt
                pt3 = pt1 + New Vector3d(dist, 0.0, 0.0)
                pt4 = pt1 + New Vector3d(dist * 2.0, 0.0, 0.0)
                pt1 = pt3 + New Vector3d(0.0, dist, 0.0)
                pt2 = pt3 + New Vector3d(0.0, -dist, 0.0)

                clrIdx = My.Settings.TempGraphicsPOC

                If bPOB = True Then
                    clrIdx = My.Settings.TempGraphicsPOB
                End If

                Dim X1 As Drawable
                Dim lin As Line
                Dim lin1 As Line
                idx = 0
                Dim X2 As Drawable
                For idx = 1 To 4
                    ' Every pass turns all four points a further quarter turn about pt, so the
                    ' four passes cover all four directions.
                    pt1 = pt1.RotateBy(Math.PI / 2.0, Vector3d.ZAxis, pt)
                    pt2 = pt2.RotateBy(Math.PI / 2.0, Vector3d.ZAxis, pt)
                    pt3 = pt3.RotateBy(Math.PI / 2.0, Vector3d.ZAxis, pt)
                    pt4 = pt4.RotateBy(Math.PI / 2.0, Vector3d.ZAxis, pt)

                    lin = New Line(pt1, pt2)
                    lin.ColorIndex = clrIdx
                    lin.LineWeight = LineWeight.LineWeight035

                    g_host.g_tm.AddTransient(lin, TransientDrawingMode.DirectTopmost, 0, ic)
                    X1 = lin
                    g_drawn.Add(X1)

                    lin1 = New Line(pt3, pt4)
                    lin1.ColorIndex = clrIdx
                    lin1.LineWeight = LineWeight.LineWeight035

                    g_host.g_tm.AddTransient(lin1, TransientDrawingMode.DirectTopmost, 0, ic)

                    X2 = lin1
                    g_drawn.Add(X2)
                Next

            End If

            Application.UpdateScreen()


            Return True
        Catch
        End Try

    End Function
End Class
