' Reads an XML digitization result into a list of points, snapping each point to the nearest
' feature vertex when the point carries selection data. The expected input is a DigiResult root
' with GeometryType and NumberOfPoints, plus a last child named Points. Parse clears earlier
' results and reads each point. For non-empty snap info it opens the map through the site
' connection, loads the selection, queries each selected layer and class, and walks the geometries
' through FindSnapPoint and its helpers. The helpers share miniDistance as the best distance found
' so far. ToString then serialises the result with pipe separators.
Imports System.Text
Imports System.Collections
Imports System.Globalization
Imports System.Xml
Imports OSGeo.MapGuide
Imports Renritor.Forms
Imports Renritor.Graphic

Public Class DigitizationResultParser
    ''' <summary>
    ''' Remains Nothing until a DigiResult is parsed, and Reset puts it back to Nothing; ToString
    ''' and the line-closing check both branch on it.
    ''' </summary>
    Private geomType As String = Nothing
    Private numberOfPoint As Integer = 0
    Private digitizedPoints As New ArrayList
    Private mapName As String
    Private siteConnection As Global.OSGeo.MapGuide.MgSiteConnection
    Private WithEvents mApplication As Application
    ''' <summary>
    ''' Shared by all the snap helpers. Parse loads it from each point's threshold, and each closer
    ''' vertex found lowers it, so it always holds the distance to beat.
    ''' </summary>
    Private miniDistance As Double
    ''' <summary>
    ''' Fallback WKT for a local, non-earth system in meters, so distances can still be measured
    ''' when the map has no coordinate system of its own.
    ''' </summary>
    Private DEFAULT_MAP_SRS As String = "LOCAL_CS[""Non-Earth (Meter)"",LOCAL_DATUM[""Local Datum"",0],UNIT[""Meter"", 1],AXIS[""X"",EAST],AXIS[""Y"",NORTH]]"

    ''' <summary>
    ''' Only stores the references. miniDistance starts at 0 and is set again from each point's snap
    ''' data during Parse.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub New(ByVal mapName As String, ByRef siteConnection As Global.OSGeo.MapGuide.MgSiteConnection, ByRef application As Application)
        Me.mapName = mapName
        Me.siteConnection = siteConnection
        Me.mApplication = application
        Me.miniDistance = 0
    End Sub

    ''' <summary>
    ''' Returns the map's own coordinate system WKT, or DEFAULT_MAP_SRS when that text is Nothing or
    ''' empty.
    ''' </summary>
    Private Function GetMapSRS(ByRef map As OSGeo.MapGuide.MgMapBase) As String

        Dim wkt As String = map.MapSRS

        If String.IsNullOrEmpty(wkt) Then
            Return DEFAULT_MAP_SRS
        Else
            Return wkt
        End If

    End Function

    ''' <summary>
    ''' Returns False for blank input, a missing site connection or an empty map name. The Reset
    ''' call first means a failed call never leaves the previous result behind.
    ''' </summary>
    Public Function Parse(ByVal snapResult As String) As Boolean
        Me.Reset()
        If (snapResult.Trim.Length = 0) Then
            Return False
        End If

        If (Me.siteConnection Is Nothing) Then
            Return False
        End If

        If (Me.mapName Is Nothing OrElse Me.mapName.Length = 0) Then
            Return False
        End If

        Try
            Dim miniRadius As Double
            Dim doc As New XmlDocument()
            Dim originalPoint As Point
            Dim snapPoint As Point
            Dim miniDistanceString As String

            doc.LoadXml(snapResult)

            ' The root name is compared ignoring case. Any other root skips all point parsing.
            If String.Compare(doc.DocumentElement.Name, "DigiResult", True) = 0 Then
                Me.geomType = doc.DocumentElement.Item("GeometryType").InnerText
                ' A missing GeometryType or NumberOfPoints element makes Item return Nothing, and
                ' the InnerText access then throws. The Catch below turns that into a message box
                ' and a False result.
                Me.numberOfPoint = Integer.Parse(doc.DocumentElement.Item("NumberOfPoints").InnerText, CultureInfo.InvariantCulture)
                If Not (doc.DocumentElement.Item("SelectionRadius") Is Nothing) Then
                    miniRadius = Me.StringToDouble(doc.DocumentElement.Item("SelectionRadius").InnerText)
                End If
                ' A declared count of zero or less rejects the whole result, even if Points has
                ' children.
                If Me.numberOfPoint <= 0 Then
                    Me.Reset()
                    Return False
                End If

                'Parse points
                Dim pointsElem As XmlNode = doc.DocumentElement.LastChild
                ' Points has to be the root's last child, and this name comparison is
                ' case-sensitive, unlike the root check.
                If String.Compare(pointsElem.Name, "Points") <> 0 Then
                    Me.Reset()
                    Return False
                End If

                'Extract points informations
                Dim nodeEnumerator As IEnumerator = pointsElem.ChildNodes.GetEnumerator
                ' Each child of Points needs X and Y children, and its last child is the snap-info
                ' node.
                While (nodeEnumerator.MoveNext())
                    Dim pointNode As XmlNode = CType(nodeEnumerator.Current, XmlNode)
                    Dim p1 As Double = Me.StringToDouble(pointNode.Item("X").InnerText)
                    Dim p2 As Double = Me.StringToDouble(pointNode.Item("Y").InnerText)
                    ' Both points start at the digitized coordinates, so a point with no snap
                    ' candidates keeps its own position.
                    originalPoint = New Point(p1, p2)          ' Generally, snap coordinate and point coordinate are same.
                    snapPoint = New Point(p1, p2)

                    Dim snapInfoNode As XmlNode = CType(pointNode.LastChild, XmlNode)
                    ' The snap node's first attribute is the search threshold for this point.
                    ' Example: threshold 5 with vertices at distances 7, 3 and 4 gives 7 rejected,
                    ' 3 accepted with the threshold dropping to 3, then 4 rejected, so the point
                    ' snaps to the vertex at distance 3.
                    miniDistanceString = snapInfoNode.Attributes.Item(0).InnerText
                    miniDistance = Me.StringToDouble(miniDistanceString)
                    'Find snap point
                    If Not Me.ParseSnapInformation(snapInfoNode.InnerXml, originalPoint, snapPoint) Then
                        Me.Reset()
                        Return False
                    End If
                    Me.digitizedPoints.Add(New Point(snapPoint.X, snapPoint.Y))    'Could be snap point or orignal point
                    ' Puts the threshold back after the search has lowered it, so the checks after
                    ' the loop use the last point's threshold and not its snapped distance.
                    miniDistance = Me.StringToDouble(miniDistanceString)
                End While

            End If

            ' Read as (geomType Is Nothing) = False, so this runs when a geometry type was parsed
            ' or the threshold is positive. Or evaluates both sides.
            If Me.geomType Is Nothing = False Or miniDistance > 0 Then
                ' Only a LineString (case-insensitive) with at least two points is checked.
                If (String.Compare(geomType, "LineString", True) = 0 And _
                          digitizedPoints.Count > 1) Then
                    Dim startPoint As Point = CType(digitizedPoints(0), Point)
                    Dim endPoint As Point = CType(digitizedPoints(digitizedPoints.Count - 1), Point)
                    ' The map is opened again to measure in its coordinate system. An invalid WKT
                    ' raises the exception that the Catch reports specially.
                    Dim resSvc As MgResourceService = CType(Me.siteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)
                    Dim map As New MgMap()
                    map.Open(resSvc, mapName)
                    Dim factory As MgCoordinateSystemFactory = New MgCoordinateSystemFactory()
                    Dim coordSys As MgCoordinateSystem = factory.Create(Me.GetMapSRS(map))
                    Dim measure As MgCoordinateSystemMeasure = coordSys.GetMeasure()
                    Dim dist As Double = measure.GetDistance(startPoint.X, startPoint.Y, endPoint.X, endPoint.Y)
                    ' Example: threshold 2, start (0,0), end (1,1). The distance is about 1.414,
                    ' which is below 2, so endPoint is given the start coordinates (0,0).
                    If (dist < miniDistance) Then
                        endPoint.X = startPoint.X
                        endPoint.Y = startPoint.Y
                    End If
                End If
            End If

            Return True

        Catch ex As System.Exception
            Dim exMessage As String
            Parse = False
            ' Coordinate-system failures are found by searching the message text. They get the
            ' localized hint plus the full exception text, while other errors show only their
            ' message.
            If (ex.Message.Contains("MgInvalidCoordinateSystemException")) Then

                exMessage = My.Resources.PleaseSpecifyCoordinateSystem + ex.ToString()
                mApplication.MessageBox(exMessage)
            Else

                mApplication.MessageBox(ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' A "Point" geometry (case-sensitive) outputs only the first point as "x|y". Anything else,
    ''' Nothing included, outputs every point followed by a pipe: (1,2),(3,4) gives "1|2|3|4|".
    ''' Invariant culture keeps the decimal point fixed.
    ''' </summary>
    Public Overrides Function ToString() As String
            Dim strBuilder As New StringBuilder()
            Dim i As Integer

            If String.Compare(Me.geomType, "Point") = 0 Then
                If Me.digitizedPoints.Count > 0 Then
                    Dim p As Point = CType(digitizedPoints(0), Point)
                    strBuilder.Append(p.X.ToString(CultureInfo.InvariantCulture) + "|" + p.Y.ToString(CultureInfo.InvariantCulture))
                End If
            Else
                For i = 0 To Me.digitizedPoints.Count - 1
                    Dim p As Point = CType(Me.digitizedPoints(i), Point)
                    strBuilder.Append(p.X.ToString(CultureInfo.InvariantCulture) + "|" + p.Y.ToString(CultureInfo.InvariantCulture) + "|")
                Next
            End If

            Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' These properties declare no type, so they return Object.
    ''' </summary>
    Public ReadOnly Property GeometryType()
        Get
            Return Me.geomType
        End Get
    End Property

    ''' <summary>
    ''' Returns the count declared in the XML, not the number of points actually read.
    ''' </summary>
    Public ReadOnly Property PointCount()
        Get
            Return Me.numberOfPoint
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal list itself, so the next Parse clears what a caller is holding.
    ''' </summary>
    Public ReadOnly Property Points()
        Get
            Return Me.digitizedPoints
        End Get
    End Property

    ''' <summary>
    ''' Returns True both when there is nothing to snap and after a search. Failures from the map
    ''' services propagate to the Try in Parse. Each call opens the map again and creates fresh
    ''' service instances.
    ''' </summary>
    Private Function ParseSnapInformation(ByVal snapInfo As String, ByRef originalPoint As Point, ByRef snapPoint As Point) As Boolean
        If (snapInfo.Trim.Length = 0) Then
            Return True
        End If

        Dim geomFactory As New MgGeometryFactory()
        Dim orgPoint As MgCoordinate = geomFactory.CreateCoordinateXY(originalPoint.X, originalPoint.Y)
        Dim selInfo As String = snapInfo
        Dim resSvc As MgResourceService = CType(Me.siteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)
        Dim featSvc As MgFeatureService = CType(Me.siteConnection.CreateService(MgServiceType.FeatureService), MgFeatureService)
        Dim map As New MgMap()
        map.Open(resSvc, mapName)
        Dim mgSelect As New MgSelection(map)
        mgSelect.FromXml(selInfo)
        ' A selection with no layers leaves snapPoint equal to the original point.
        If mgSelect.GetLayers() Is Nothing Then
            Return True
        End If

        Dim factory As MgCoordinateSystemFactory = New MgCoordinateSystemFactory()
        Dim coordSys As MgCoordinateSystem = factory.Create(Me.GetMapSRS(map))

        Dim measure As MgCoordinateSystemMeasure = coordSys.GetMeasure()
        Dim options As MgFeatureQueryOptions = New MgFeatureQueryOptions()
        Dim mgLayerColl As MgReadOnlyLayerCollection = mgSelect.GetLayers()
        For i As Integer = 0 To mgLayerColl.GetCount() - 1
            Dim layer As MgLayer = CType(mgLayerColl.GetItem(i), MgLayer)
            If layer Is Nothing Then
                Continue For
            End If
            ' The selected feature classes are looked up per layer by object id. Layers or class
            ' names that are missing are skipped.
            Dim nameColl As MgStringCollection = mgSelect.GetClasses(layer.GetObjectId())
            If nameColl Is Nothing Then
                Continue For
            End If
            For j As Integer = 0 To nameColl.GetCount - 1
                Dim cls As String = nameColl.GetItem(j)
                If cls Is Nothing Then
                    Continue For
                End If
                ' Builds a filter that limits the query to the features selected in this class. It
                ' reuses selInfo, whose selection XML has already been consumed.
                selInfo = mgSelect.GenerateFilter(layer, cls)
                Dim id1 As New MgResourceIdentifier(layer.GetFeatureSourceId())
                options.SetFilter(selInfo)
                'Incorrect, but can't find another way for get count of filter in MgFeatueQueryOptions
                Dim filters() As String = selInfo.Split(New String() {"OR"}, StringSplitOptions.RemoveEmptyEntries)
                Dim paramCount As Integer = filters.GetLength(0)
                Dim reader As MgFeatureReader = featSvc.SelectFeatures(id1, cls, options)
                Dim pointFounded As Boolean = False
                ' Every geometry-typed property of every matching feature is searched, so one
                ' feature may offer several geometries.
                While reader.ReadNext()
                    For k As Integer = 0 To reader.GetPropertyCount - 1
                        Dim propName As String = reader.GetPropertyName(k)
                        Dim propType As Integer = reader.GetPropertyType(propName)
                        If propType = MgPropertyType.Geometry Then
                            Dim lineIn As MgByteReader = reader.GetGeometry(propName)
                            Dim geomReader As New MgAgfReaderWriter()
                            Dim geom As MgGeometry = geomReader.Read(lineIn)
                            Me.FindSnapPoint(geom, orgPoint, measure, snapPoint, pointFounded)
                        End If
                    Next
                    If (pointFounded = True) Then
                        pointFounded = False
                    End If
                End While
                ' Closes the reader before the next class is queried.
                reader.Close()
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Dispatches on geometry type to the vertex scanners, recursing into MultiGeometry members. A
    ''' CurvePolygon contributes only its exterior ring, curve segments only their end coordinates,
    ''' and types not listed here are skipped without error.
    ''' </summary>
    Private Sub FindSnapPoint(ByRef geomObj As MgGeometry, ByRef orgPoint As MgCoordinate, ByRef measure As MgCoordinateSystemMeasure, ByRef snapPoint As Point, ByRef pointFounded As Boolean)
        'Check the type of the geometry
        Select Case geomObj.GetGeometryType
            Case MgGeometryType.CurvePolygon
                Dim geom As MgCurvePolygon = CType(geomObj, MgCurvePolygon)
                Dim ring As MgCurveRing = geom.GetExteriorRing()
                Dim coordIterator As MgCoordinateIterator = ring.GetCoordinates()
                Me.FindCoordinatesSnapPoint(coordIterator, orgPoint, measure, snapPoint, pointFounded)
            Case MgGeometryType.CurveString
                Dim curveString As MgCurveString = CType(geomObj, MgCurveString)
                For i As Integer = 0 To curveString.GetCount() - 1
                    Dim segment As MgCurveSegment = curveString.GetSegment(i)
                    Me.FindCurveSegmentSnapPoint(segment, orgPoint, measure, snapPoint, pointFounded)
                Next
            Case MgGeometryType.LineString
                Dim lineString As MgLineString = CType(geomObj, MgLineString)
                Me.FindLineStringSnapPoint(lineString, orgPoint, measure, snapPoint, pointFounded)
            Case MgGeometryType.MultiCurvePolygon
                Dim multiPoly As MgMultiCurvePolygon = CType(geomObj, MgMultiCurvePolygon)
                For i As Integer = 0 To multiPoly.GetCount() - 1
                    Dim polygon As MgCurvePolygon = multiPoly.GetCurvePolygon(i)
                    Dim coordIterator As MgCoordinateIterator = polygon.GetCoordinates()
                    Me.FindCoordinatesSnapPoint(coordIterator, orgPoint, measure, snapPoint, pointFounded)
                Next
            Case MgGeometryType.MultiCurveString
                Dim multiCurveString As MgMultiCurveString = CType(geomObj, MgMultiCurveString)
                For i As Integer = 0 To multiCurveString.GetCount() - 1
                    Dim curveString As MgCurveString = multiCurveString.GetCurveString(i)
                    For j As Integer = 0 To curveString.GetCount() - 1
                        Dim segment As MgCurveSegment = curveString.GetSegment(j)
                        Me.FindCurveSegmentSnapPoint(segment, orgPoint, measure, snapPoint, pointFounded)
                    Next
                Next
            Case MgGeometryType.MultiGeometry
                Dim multiGeom As MgMultiGeometry = CType(geomObj, MgMultiGeometry)
                For i As Integer = 0 To multiGeom.GetCount() - 1
                    Dim geom As MgGeometry = multiGeom.GetGeometry(i)
                    Me.FindSnapPoint(geom, orgPoint, measure, snapPoint, pointFounded)
                Next
            Case MgGeometryType.MultiLineString
                Dim multiLine As MgMultiLineString = CType(geomObj, MgMultiLineString)
                For i As Integer = 0 To multiLine.GetCount() - 1
                    Dim lineString As MgLineString = multiLine.GetLineString(i)
                    Me.FindLineStringSnapPoint(lineString, orgPoint, measure, snapPoint, pointFounded)
                Next
            Case MgGeometryType.MultiPoint
                Dim multiPoint As MgMultiPoint = CType(geomObj, MgMultiPoint)
                For i As Integer = 0 To multiPoint.GetCount() - 1
                    Dim point As MgPoint = multiPoint.GetPoint(i)
                    Me.FindCoordinatesSnapPoint(point.GetCoordinates(), orgPoint, measure, snapPoint, pointFounded)
                Next
            Case MgGeometryType.MultiPolygon
                Dim multiPoly As MgMultiPolygon = CType(geomObj, MgMultiPolygon)
                For i As Integer = 0 To multiPoly.GetCount() - 1
                    Dim polygon As MgPolygon = multiPoly.GetPolygon(i)
                    Me.FindCoordinatesSnapPoint(polygon.GetCoordinates(), orgPoint, measure, snapPoint, pointFounded)
                Next
            Case MgGeometryType.Point
                Dim point As MgPoint = CType(geomObj, MgPoint)
                Me.FindCoordinatesSnapPoint(point.GetCoordinates(), orgPoint, measure, snapPoint, pointFounded)
            Case MgGeometryType.Polygon
                Dim poly As MgPolygon = CType(geomObj, MgPolygon)
                Me.FindCoordinatesSnapPoint(poly.GetCoordinates(), orgPoint, measure, snapPoint, pointFounded)
        End Select
    End Sub

    ''' <summary>
    ''' Tests every vertex of the line. Because the test is strictly less-than, the first vertex
    ''' found at a given distance wins over later ties.
    ''' </summary>
    Private Sub FindLineStringSnapPoint(ByRef lineString As MgLineString, ByRef orgPoint As MgCoordinate, ByRef measure As MgCoordinateSystemMeasure, ByRef snapPoint As Point, ByRef pointFounded As Boolean)
        Dim coordIterator As MgCoordinateIterator = lineString.GetCoordinates()
        While coordIterator.MoveNext()
            Dim coord As MgCoordinate = coordIterator.GetCurrent()
            ' Declared as Object, so the comparison below is late-bound against the Double field.
            Dim distance As Object = measure.GetDistance(orgPoint, coord)
            If distance < Me.miniDistance Then
                snapPoint.X = coord.GetX()
                snapPoint.Y = coord.GetY()
                Me.miniDistance = CType(distance, Double)
                pointFounded = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' Only a segment's start and end coordinates are candidates, not points along an arc between
    ''' them.
    ''' </summary>
    Private Sub FindCurveSegmentSnapPoint(ByRef segment As MgCurveSegment, ByRef orgPoint As MgCoordinate, ByRef measure As MgCoordinateSystemMeasure, ByRef snapPoint As Point, ByRef pointFounded As Boolean)
        Dim coord As MgCoordinate
        Dim distance As Object

        coord = segment.GetStartCoordinate()
        distance = measure.GetDistance(orgPoint, coord)
        If (distance < Me.miniDistance) Then
            snapPoint.X = coord.GetX()
            snapPoint.Y = coord.GetY()
            Me.miniDistance = CType(distance, Double)
            pointFounded = True
        End If

        coord = segment.GetEndCoordinate()
        distance = measure.GetDistance(orgPoint, coord)
        If (distance < Me.miniDistance) Then
            snapPoint.X = coord.GetX()
            snapPoint.Y = coord.GetY()
            Me.miniDistance = CType(distance, Double)
            pointFounded = True
        End If
    End Sub

    ''' <summary>
    ''' A generic scan over any coordinate iterator. It follows the same strict-less-than rule and
    ''' lowers the shared threshold with each accepted vertex.
    ''' </summary>
    Private Sub FindCoordinatesSnapPoint(ByRef coordIterator As MgCoordinateIterator, ByRef orgPoint As MgCoordinate, ByRef measure As MgCoordinateSystemMeasure, ByRef snapPoint As Point, ByRef pointFounded As Boolean)
        While coordIterator.MoveNext()
            Dim coord As MgCoordinate = coordIterator.GetCurrent()
            Dim distance As Object = measure.GetDistance(orgPoint, coord)
            If (distance < Me.miniDistance) Then
                snapPoint.X = coord.GetX()
                snapPoint.Y = coord.GetY()
                Me.miniDistance = CType(distance, Double)
                pointFounded = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' Clears the parse results but leaves miniDistance, which Parse sets again per point.
    ''' </summary>
    Private Sub Reset()
        Me.geomType = Nothing
        Me.numberOfPoint = 0
        Me.digitizedPoints.Clear()
    End Sub

    ''' <summary>
    ''' Invariant culture makes a period the decimal separator whatever the server locale. Text that
    ''' cannot be parsed throws, and the Catch in Parse handles it.
    ''' </summary>
    Private Function StringToDouble(ByVal value As String) As Double
        Return Double.Parse(value, CultureInfo.InvariantCulture)
    End Function


End Class 'DigitizationResultParser
