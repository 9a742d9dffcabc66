' Manages one named point-symbol layer on each map listed in the application's shared value
' "MapInfoAllMapsName". Create must run first. For each map that lacks the layer, it builds a
' session SDF feature source and a layer definition from the symbolpoint.xml template, then
' inserts the layer on top. AddSymbol, RemoveSymbol, RemoveAllSymbol and GetSymbolCount then work
' on that feature source, and each of them rebuilds the same
' Session:{session}//{map}_{layer}.FeatureSource path to find it. The symbol settings chosen
' before Create decide between a library symbol and a built-in triangle mark.
Imports System
Imports System.IO
Imports System.Xml
Imports OSGeo.MapGuide
Imports System.Text
Imports System.Collections.Generic

''' <summary>
'''  Represents a Symbol Layer in MapGuide Client
''' </summary>
''' <remarks></remarks>
Public Class ClientSymbolLayer

    ''' <summary>
    ''' Private session ID used for initialize a symbol layer
    ''' </summary>
    ''' <remarks></remarks>
    Private sessionID As String

    ''' <summary>
    ''' Private layer name used for initialize a symbol layer
    ''' </summary>
    ''' <remarks></remarks>
    Private layerName As String

    ''' <summary>
    ''' Private symbolname used for symbolization
    ''' </summary>
    ''' <remarks></remarks>
    Dim mSymbolName As String

    ''' <summary>
    ''' Private symbolwidth used for symbolization
    ''' </summary>
    ''' <remarks></remarks>
    Dim mSymbolWidth As Double

    ''' <summary>
    ''' Private symbolheight used for current symbol layer
    ''' </summary>
    ''' <remarks></remarks>
    Dim mSymbolHeight As Double

    ''' <summary>
    ''' Private symbol unit used for symbolization
    ''' </summary>
    ''' <remarks></remarks>
    Dim mSymbolUnit As String

    ''' <summary>
    ''' Private symbol library used for symbolization
    ''' </summary>
    ''' <remarks></remarks>
    Dim mSymbolLib As String

    ''' <summary>
    ''' Renritor application
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents mApplication As Renritor.Forms.Application

    ''' <summary>
    ''' Private site connection used for mapguide server
    ''' </summary>
    Private msiteConnection As MgSiteConnection

    ''' <summary>
    ''' Represents the default map SRS
    ''' </summary>
    ''' <remarks></remarks>
    Private DEFAULT_MAP_SRS As String = "LOCAL_CS[""Non-Earth (Meter)"",LOCAL_DATUM[""Local Datum"",0],UNIT[""Meter"", 1],AXIS[""X"",EAST],AXIS[""Y"",NORTH]]"

    ''' <summary>
    '''     MapGuide client symbol layer constructor
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub New(ByVal sessionID As String, ByVal layerName As String, ByVal application As Forms.Application, ByRef siteConnection As MgSiteConnection)
        ' The session ID and layer name set here go into every resource path the class builds, and
        ' nothing changes them afterwards.
        Me.sessionID = sessionID
        Me.layerName = layerName
        mApplication = application
        ' This stored connection is used only by CheckSymbolLibrary; the public methods use the
        ' connection passed to each call.
        msiteConnection = siteConnection

        ' Create and AddSymbol use the library symbol only when both the library and the name are
        ' non-empty; the empty defaults select the built-in triangle mark.
        mSymbolName = ""
        ' The default size is 15 by 15, and Create writes these values into the template only when
        ' a library symbol is used.
        mSymbolWidth = 15
        mSymbolHeight = 15
        mSymbolUnit = "Millimeters"
        mSymbolLib = ""
    End Sub

    Public Property SymbolName() As String
        Get
            Return mSymbolName
        End Get
        Set(ByVal value As String)
            mSymbolName = value
        End Set
    End Property

    Public Property SymbolWidth() As Double
        Get
            Return mSymbolWidth
        End Get
        Set(ByVal value As Double)
            mSymbolWidth = value
        End Set
    End Property

    Public Property SymbolHeight() As Double
        Get
            Return mSymbolHeight
        End Get
        Set(ByVal value As Double)
            mSymbolHeight = value
        End Set
    End Property

    Public Property SymbolLibrary() As String
        Get
            Return mSymbolLib
        End Get
        Set(ByVal value As String)
            mSymbolLib = value
        End Set
    End Property

    ''' <summary>
    ''' There is no setter, so the unit written into the layer definition is always the Millimeters
    ''' set in the constructor.
    ''' </summary>
    Public ReadOnly Property SymbolUnit() As String
        Get
            Return mSymbolUnit
        End Get
    End Property

    ''' <summary>
    ''' Gets the all map names of the current environment
    ''' </summary>
    ''' <value>A string array representing all present map names</value>
    ''' <remarks></remarks>
    Private ReadOnly Property AllMapNames() As String()
        Get
            ' The map list is one string with names separated by periods, so "MapA.MapB" gives
            ' {"MapA", "MapB"}. A missing key or an empty value gives an empty array, which makes
            ' the public methods return early, return Nothing or return 0.
            Dim maplist As String = String.Empty
            If mApplication.SharedValues.ContainsKey("MapInfoAllMapsName") Then
                maplist = mApplication.SharedValues.GetValue("MapInfoAllMapsName")
            End If

            If Not String.IsNullOrEmpty(maplist) Then
                Return maplist.Split("."c)
            Else
                Return New String() {}
            End If
        End Get
    End Property

    ''' <summary>
    '''     Get symbol layer
    ''' </summary>
    ''' <returns>Symbol layer</returns>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Function GetSymbolLayer(ByRef siteConnection As MgSiteConnection) As MgLayer
        ' Only the first listed map is opened. Nothing is returned when no maps are listed or when
        ' that map has no layer with this name.
        Dim map As New MgMap()
        Dim resourceService As MgResourceService = siteConnection.CreateService(MgServiceType.ResourceService)
        Dim maps As Object = AllMapNames

        If maps.Length = 0 Then
            Return Nothing
        End If
        map.Open(resourceService, maps(0))
        Return GetLayerByName(map, layerName)
    End Function

    Private Function GetMapSRS(ByRef map As MgMapBase) As String
        Dim srs As String
        ' An empty SRS falls back to the local non-earth meter system, so the WKT-to-code
        ' conversion in Create still receives a WKT string.
        srs = map.MapSRS
        If String.IsNullOrEmpty(srs) Then
            Return DEFAULT_MAP_SRS
        Else
            Return srs
        End If
    End Function

    ''' <summary>
    '''     Create a new point symbol layer in current environment
    ''' </summary>
    ''' <param name="siteConnection">Site connection</param>
    ''' <remarks>
    ''' Waring: layer name of None equals will raise
    '''   exception
    ''' </remarks>
    <CLSCompliant(False)> _
    Public Sub Create(ByRef siteConnection As MgSiteConnection)

        Dim resourceService As MgResourceService = siteConnection.CreateService(MgServiceType.ResourceService)
        Dim fsService As MgFeatureService = siteConnection.CreateService(MgServiceType.FeatureService)
        Dim maps As Object = AllMapNames

        For Each mapname As String In maps
            Dim map As New MgMap()
            map.Open(resourceService, mapname)

            ' Maps that already hold a layer with this name are skipped, so calling Create again
            ' builds no second feature source or layer for them.
            If Not GetLayerByName(map, layerName) Is Nothing Then
                Continue For
            End If

            Dim symbolLayer As MgLayer = Nothing

            ' The feature source lives in the session repository and is named per map and layer.
            ' For example, map "Parcels" and layer "Marks" give
            ' Session:{sessionID}//Parcels_Marks.FeatureSource.
            Dim resourceidentifier As New MgResourceIdentifier(String.Format("Session:{0}//{1}_{2}.FeatureSource", sessionID, mapname, layerName))

            Dim classdef As New MgClassDefinition()
            classdef.SetName(layerName)

            Dim featProperties As MgPropertyDefinitionCollection = classdef.GetProperties()

            Dim pd_lid As New MgDataPropertyDefinition("ID")
            pd_lid.SetDataType(MgPropertyType.Int32)
            pd_lid.SetReadOnly(True)
            pd_lid.SetNullable(False)
            pd_lid.SetAutoGeneration(True)

            featProperties.Add(pd_lid)

            ' FID holds the string that the caller passes to AddSymbol, up to 256 characters, and
            ' it may be null.
            Dim pd_fid As New MgDataPropertyDefinition("FID")
            pd_fid.SetDataType(MgPropertyType.String)
            pd_fid.SetLength(256)
            pd_fid.SetNullable(True)
            featProperties.Add(pd_fid)

            Dim coordFactory As New MgCoordinateSystemFactory()

            'Create a the location geometry
            Dim srs As String = GetMapSRS(map)
            ' Location stores points with measure but no elevation, tied to the map's coordinate
            ' system code. It becomes the default geometry, and RemoveSymbol filters on it
            ' spatially.
            Dim pdgeomLoc As New MgGeometricPropertyDefinition("Location")
            pdgeomLoc.SetGeometryTypes(MgFeatureGeometricType.Point)
            pdgeomLoc.SetHasElevation(False)
            pdgeomLoc.SetHasMeasure(True)
            pdgeomLoc.SetReadOnly(False)
            pdgeomLoc.SetSpatialContextAssociation(coordFactory.ConvertWktToCoordinateSystemCode(srs))
            featProperties.Add(pdgeomLoc)

            Dim idProperties As MgPropertyDefinitionCollection = classdef.GetIdentityProperties()
            idProperties.Add(pd_lid)

            classdef.SetDefaultGeometryPropertyName("Location")

            Dim schema As New MgFeatureSchema()
            schema.SetName("SymbolSchema")
            schema.GetClasses().Add(classdef)

            ' The SDF source is created with the map's own coordinate system code and WKT, so the
            ' points AddSymbol writes are stored in map units.
            Dim fsParams As New MgCreateSdfParams(coordFactory.ConvertWktToCoordinateSystemCode(srs), srs, schema)

            fsService.CreateFeatureSource(resourceidentifier, fsParams)

            ' Now set the layer definition
            Dim layerDefinitionXml As New XmlDocument()
            Dim directoryInfo As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            ' The template is read from the application base directory again on each pass through
            ' the map loop.
            Dim path As Object = String.Concat(directoryInfo.FullName, "symbolpoint.xml")

            layerDefinitionXml.PreserveWhitespace = False
            layerDefinitionXml.Load(path)
            ' The first ResourceId points the layer at the new feature source, and FeatureName
            ' selects the class created above.
            Dim idNode As XmlNode = layerDefinitionXml.GetElementsByTagName("ResourceId").Item(0)
            idNode.InnerText = resourceidentifier.ToString()
            Dim featNode As XmlNode = layerDefinitionXml.GetElementsByTagName("FeatureName").Item(0)
            featNode.InnerText = layerName


            ' Item(1) takes the second occurrence of each tag in document order. The
            ' symbol-reference elements in symbolpoint.xml must therefore follow the first
            ' ResourceId, Unit, SizeX and SizeY for these writes to land on them.
            If mSymbolLib.Length > 0 AndAlso mSymbolName.Length > 0 Then
                idNode = layerDefinitionXml.GetElementsByTagName("ResourceId").Item(1)
                idNode.InnerText = mSymbolLib

                Dim symUnitNode As XmlNode = layerDefinitionXml.GetElementsByTagName("Unit").Item(1)
                symUnitNode.InnerText = mSymbolUnit

                Dim symWidthNode As XmlNode = layerDefinitionXml.GetElementsByTagName("SizeX").Item(1)
                ' The size is written with the invariant culture, so 15 becomes "15" and a
                ' fractional size always uses a period as the decimal separator.
                symWidthNode.InnerText = mSymbolWidth.ToString(System.Globalization.CultureInfo.InvariantCulture)

                Dim symHeightNode As XmlNode = layerDefinitionXml.GetElementsByTagName("SizeY").Item(1)
                symHeightNode.InnerText = mSymbolHeight.ToString(System.Globalization.CultureInfo.InvariantCulture)

                Dim symNameNode As XmlNode = layerDefinitionXml.GetElementsByTagName("LibraryItemName").Item(0)
                symNameNode.InnerText = mSymbolName
            Else
                ' Without a library symbol, the first W2D element under PointSymbolization2D is
                ' replaced by a Mark. The Mark is a solid triangle, 10 by 10 points in device
                ' units, with a zero-thickness edge.
                Dim pointSym2DNode As XmlNode = layerDefinitionXml.GetElementsByTagName("PointSymbolization2D").Item(0)
                Dim w2DNode As XmlNode = layerDefinitionXml.GetElementsByTagName("W2D").Item(0)
                Dim markSb As New StringBuilder()
                markSb.AppendLine("<Mark>")
                markSb.AppendLine("<Unit>Points</Unit>")
                markSb.AppendLine("<SizeContext>DeviceUnits</SizeContext>")
                markSb.AppendLine("<SizeX>10</SizeX>")
                markSb.AppendLine("<SizeY>10</SizeY>")
                markSb.AppendLine("<Rotation>0</Rotation>")
                markSb.AppendLine("<Shape>Triangle</Shape>")
                markSb.AppendLine("<Fill>")
                markSb.AppendLine("<FillPattern>Solid</FillPattern>")
                markSb.AppendLine("<ForegroundColor>FF0000FF</ForegroundColor>")
                markSb.AppendLine("<BackgroundColor>FFFFFFFF</BackgroundColor>")
                markSb.AppendLine("</Fill>")
                markSb.AppendLine("<Edge>")
                markSb.AppendLine("<LineStyle>Solid</LineStyle>")
                markSb.AppendLine("<Thickness>0.0</Thickness>")
                markSb.AppendLine("<Color>ff000000</Color>")
                markSb.AppendLine("<Unit>Points</Unit>")
                markSb.AppendLine("</Edge>")
                markSb.AppendLine("</Mark>")
                ' Reading the markup through an XmlReader and appending it with an XPathNavigator
                ' inserts real child elements, not escaped text.
                Dim markReader As XmlReader = XmlReader.Create(New StringReader(markSb.ToString()))
                pointSym2DNode.RemoveChild(w2DNode)
                Dim symNav As Xml.XPath.XPathNavigator = pointSym2DNode.CreateNavigator()
                symNav.AppendChild(markReader)
            End If


            Dim layerdef As MemoryStream = New MemoryStream()
            ' SerializeTo() triggers validation checks, something we do not want
            layerDefinitionXml.Save(layerdef)

            Dim data() As Byte = layerdef.ToArray()

            Dim enc As Encoding = Encoding.UTF8
            ' The saved bytes are decoded to a string here so that they can be re-encoded as UTF-8
            ' below.
            Dim xmlString As String = New String(enc.GetChars(data))
            ' The buffer is sized from the encoded byte count, and only the bytes written are
            ' passed on.
            data = New Byte(enc.GetByteCount(xmlString) - 1) {}
            ' Encoding starts at character 1, so the first character is left out. When XmlDocument
            ' saves UTF-8 to a stream, that character is the decoded byte order mark, and the
            ' bytes sent then begin with the XML itself.
            Dim count As Integer = enc.GetBytes(xmlString, 1, xmlString.Length - 1, data, 0)

            ' The byte source reads count bytes, not the whole array, because the buffer can be
            ' longer than the bytes actually written.
            Dim byteSource As New MgByteSource(data, count)
            byteSource.SetMimeType("text/xml")

            ' The layer definition follows the same session naming scheme as the feature source,
            ' with a .LayerDefinition suffix.
            Dim resourceID As New MgResourceIdentifier(String.Format("Session:{0}//{1}_{2}.LayerDefinition", sessionID, mapname, layerName))
            resourceService.SetResource(resourceID, byteSource.GetReader(), Nothing)

            'set this as the selection layer
            symbolLayer = New MgLayer(resourceID, resourceService)
            ' The layer takes its name from the constructor, which lets GetLayerByName find it
            ' later. It is inserted at index 0 of the layer collection so it draws above the other
            ' layers, and it is kept out of the legend and out of selection.
            symbolLayer.SetName(layerName)
            symbolLayer.SetLegendLabel(layerName)
            symbolLayer.SetDisplayInLegend(False)
            symbolLayer.SetVisible(True)
            symbolLayer.SetSelectable(False)
            map.GetLayers().Insert(0, symbolLayer)

            ' Saving writes the new layer back to the session repository. Without this, the next
            ' Open of the map would not show the layer, and a later Create would build it again.
            map.Save(resourceService)
        Next
    End Sub

    ''' <summary>
    '''    Check if the specified symbol library exists
    ''' </summary>
    ''' <param name="symbolLib">Symbol library</param>
    ''' <returns>
    '''    True if successful, false if failed
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckSymbolLibrary(ByVal symbolLib As String) As Boolean
        Try
            ' The library counts as existing when its resource content can be fetched and then
            ' parsed as XML.
            Dim resourceService As MgResourceService = msiteConnection.CreateService(MgServiceType.ResourceService)
            Dim resourceIdentifier As MgResourceIdentifier = New MgResourceIdentifier(symbolLib)
            Dim reader As MgByteReader = resourceService.GetResourceContent(resourceIdentifier)
            Dim xmlString As Object = reader.ToString()
            If Not reader Is Nothing Then
                Dim xmlDoc As XmlDocument = New XmlDocument()
                xmlDoc.LoadXml(xmlString)
                Return True
            Else
                Return False
            End If
        Catch ex1 As MgInvalidRepositoryTypeException
            ' A repository-type error, thrown directly or wrapped in an exception whose message
            ' names it, means there is no such library.
            Return False
        Catch ex2 As System.Exception
            If ex2.Message.Contains("MgInvalidRepositoryTypeException") Then
                Return False
            Else
                ' Other errors are shown in a message box, and the function then reaches its end,
                ' which in Visual Basic returns the default False.
                mApplication.MessageBox(ex2.Message + vbCrLf + vbCrLf + My.Resources.ClientSymbolLayerExceptionThrow)
            End If
        End Try
    End Function

    ''' <summary>
    '''   Move specified layer to first
    ''' </summary>
    ''' <param name="layers">Layer collection</param>
    ''' <param name="layer">Current layer</param>
    ''' <remarks></remarks>
    Private Sub MoveLayerToFirst(ByVal layers As MgLayerCollection, ByVal layer As MgLayer)
        ' Nothing changes when the layer is already at index 0. Otherwise it is removed and
        ' reinserted at the top of the draw order.
        Dim index As Integer = layers.IndexOf(layer)
        If Not index = 0 Then
            layers.RemoveAt(index)
            layers.Insert(0, layer)
        End If
    End Sub

    ''' <summary>
    '''    Add a new symbol at the specified position
    ''' </summary>
    ''' <param name="siteConnection">Site connection</param>
    ''' <param name="fid">FID</param>
    ''' <param name="x">Coord x</param>
    ''' <param name="y">Coord y</param>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub AddSymbol(ByRef siteConnection As MgSiteConnection, ByVal fid As String, ByVal x As Double, ByVal y As Double)
        Dim resourceService As MgResourceService = siteConnection.CreateService(MgServiceType.ResourceService)
        Dim fsService As MgFeatureService = siteConnection.CreateService(MgServiceType.FeatureService)
        Dim maps As Object = AllMapNames

        If maps.Length = 0 Then
            Return
        End If

        ' Each listed map gets its own copy of the point in its own feature source. Maps without
        ' the layer, that is maps where Create has not added it, are skipped.
        For Each mapname As String In maps
            Dim map As New MgMap()
            map.Open(resourceService, mapname)

            Dim newFeatureLayer As MgLayer = GetLayerByName(map, layerName)
            If newFeatureLayer Is Nothing Then
                Continue For
            End If
            Dim comands As MgFeatureCommandCollection = New MgFeatureCommandCollection()
            Dim properties As MgPropertyCollection


            properties = New MgPropertyCollection()
            ' Only FID and Location are supplied; the ID value comes from auto-generation.
            properties.Add(New MgStringProperty("FID", fid))

            Dim agf As MgAgfReaderWriter = New MgAgfReaderWriter()
            Dim gfac As MgGeometryFactory = New MgGeometryFactory()
            Dim srs As String = GetMapSRS(map)
            Dim coordinateSystemFactory As MgCoordinateSystemFactory = New MgCoordinateSystemFactory()
            Dim coordinateSystem As MgCoordinateSystem = coordinateSystemFactory.Create(srs)
            ' x and y are stored as given, taken as coordinates in the map's own system; this
            ' method applies no transformation to them.
            Dim cord As MgCoordinate = gfac.CreateCoordinateXY(x, y)
            If mSymbolLib.Length > 0 AndAlso mSymbolName.Length > 0 Then

                Dim textPoint As MgPoint = gfac.CreatePoint(CType(cord, MgCoordinate))
                ' The point is written as AGF binary, the form a geometry property value takes
                ' here.
                properties.Add(New MgGeometryProperty("Location", agf.Write(CType(textPoint, MgGeometry))))
                comands.Add(New MgInsertFeatures(layerName, properties))
            Else
                Dim p As MgPoint = gfac.CreatePoint(CType(cord, MgCoordinate))
                properties.Add(New MgGeometryProperty("Location", agf.Write(CType(p, MgGeometry))))
                comands.Add(New MgInsertFeatures(layerName, properties))
            End If

            Dim resID As MgResourceIdentifier = New MgResourceIdentifier(String.Format("Session:{0}//{1}_{2}.FeatureSource", sessionID, mapname, layerName))
            ' UpdateFeatures returns results by command position, and ReleaseReader closes the
            ' feature reader that the insert result carries.
            ReleaseReader(fsService.UpdateFeatures(resID, comands, False), comands)

            newFeatureLayer.SetVisible(True)
            newFeatureLayer.ForceRefresh()

            ' Moving the layer to the top after each insert keeps the symbols above any layers
            ' added to the map later.
            MoveLayerToFirst(map.GetLayers(), newFeatureLayer)
            map.Save(resourceService)
        Next
    End Sub

    ''' <summary>
    '''    Removes a symbol
    ''' </summary>
    ''' <param name="siteConnection">Site connection</param>
    ''' <param name="coords">Coordinate list</param>
    ''' <param name="radius">Radius</param>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub RemoveSymbol(ByRef siteConnection As MgSiteConnection, ByVal coords() As Double, ByVal radius As Double)

        ' coords holds flat x,y pairs. A null array, an odd length or a radius that is not
        ' positive ends the call before any service is created.
        If coords Is Nothing Then Exit Sub
        If (coords.Length Mod 2) <> 0 Then Exit Sub
        If radius <= 0 Then Exit Sub

        Dim resourceService As MgResourceService = siteConnection.CreateService(MgServiceType.ResourceService)
        Dim fsService As MgFeatureService = siteConnection.CreateService(MgServiceType.FeatureService)
        Dim coord() As Double
        Dim fidList As New List(Of String)()
        Dim maps As Object = AllMapNames

        If maps.Length = 0 Then
            Return
        End If

        For Each mapname As String In maps
            Dim map As New MgMap()
            map.Open(resourceService, mapname)
            Dim polygon As MgCurvePolygon
            Dim selectionLayer As MgLayer = GetLayerByName(map, layerName)
            If selectionLayer Is Nothing Then
                Continue For
            End If
            fidList.Clear()
            ' Each pair yields one circle. For example, coords {10, 20, 30, 40} runs i = 0 and 1,
            ' giving circles centred at (10, 20) and (30, 40).
            For i As Integer = 0 To CInt(coords.Length / 2 - 1)
                coord = New Double() {coords(i * 2), coords(i * 2 + 1)}
                polygon = Me.CreateCircle(coord, radius)

                Dim queryOptions As MgFeatureQueryOptions = New MgFeatureQueryOptions()

                queryOptions.AddFeatureProperty("ID")
                ' Only points that lie inside the circle are selected, and only their ID values
                ' are read.
                queryOptions.SetSpatialFilter("Location", polygon, MgFeatureSpatialOperations.Inside)
                Dim resID As MgResourceIdentifier = New MgResourceIdentifier(selectionLayer.GetFeatureSourceId())
                Dim featureReader As MgFeatureReader = fsService.SelectFeatures(resID, selectionLayer.GetFeatureClassName(), queryOptions)
                While featureReader.ReadNext() = True
                    Dim featNumber As Integer = featureReader.GetInt32("ID")
                    Dim sCurFNumber As String = featNumber.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    ' A point that falls inside two overlapping circles is listed only once.
                    If Not fidList.Contains(sCurFNumber) Then
                        fidList.Add(sCurFNumber)
                    End If
                End While
                featureReader.Close()
            Next

            ' A map where no circle caught a point gets no delete command and is not saved.
            If fidList.Count <= 0 Then
                Continue For
            End If

            ' All IDs go into one filter, so IDs 3 and 7 give "ID IN (3,7)", and each map needs a
            ' single UpdateFeatures call.
            Dim strFilters As String = [String].Format("ID IN ({0})", String.Join(",", fidList.ToArray()))

            Dim comands As MgFeatureCommandCollection = New MgFeatureCommandCollection()
            comands.Add(New MgDeleteFeatures(layerName, strFilters))
            Dim resourceID As MgResourceIdentifier = New MgResourceIdentifier(String.Format("Session:{0}//{1}_{2}.FeatureSource", sessionID, mapname, layerName))
            fsService.UpdateFeatures(resourceID, comands, False)

            selectionLayer.SetVisible(True)
            selectionLayer.ForceRefresh()

            map.Save(resourceService)
        Next
    End Sub

    ''' <summary>
    '''    Create a circle curve polygon
    ''' </summary>
    ''' <param name="coords">Coord</param>
    ''' <param name="radius">Radius</param>
    ''' <returns>Details to reference type 'MgCurvePolygon'</returns>
    ''' <remarks></remarks>
    Private Function CreateCircle(ByVal coords() As Double, ByVal radius As Double) As MgCurvePolygon
        ' coords(0) and coords(1) give the centre, and any further elements are ignored.
        If coords Is Nothing Then Return Nothing
        Dim geomFactory As New MgGeometryFactory()
        Dim segs As New MgCurveSegmentCollection()

        Dim coord As MgCoordinate = geomFactory.CreateCoordinateXY(coords(0), coords(1))
        Dim point1 As MgCoordinate = geomFactory.CreateCoordinateXY(coord.X - radius, coord.Y)
        Dim point2 As MgCoordinate = geomFactory.CreateCoordinateXY(coord.X + radius, coord.Y)
        Dim point3 As MgCoordinate = geomFactory.CreateCoordinateXY(coord.X, coord.Y + radius)
        Dim point4 As MgCoordinate = geomFactory.CreateCoordinateXY(coord.X, coord.Y - radius)

        ' The ring is made of two half-circle arcs through the four axis points. For centre (100,
        ' 50) and radius 5, the first arc runs from (95, 50) to (105, 50) through (100, 45), and
        ' the second returns through (100, 55), closing the ring.
        Dim arc1 As MgArcSegment = geomFactory.CreateArcSegment(point1, point2, point4)

        Dim arc2 As MgArcSegment = geomFactory.CreateArcSegment(point2, point1, point3)

        segs.Add(arc1)
        segs.Add(arc2)

        Dim ring As MgCurveRing = geomFactory.CreateCurveRing(segs)

        ' Passing Nothing for the inner rings makes the polygon a solid disc, which RemoveSymbol
        ' uses as its spatial filter.
        Dim circle As MgCurvePolygon = geomFactory.CreateCurvePolygon(ring, Nothing)

        Return circle
    End Function

    ''' <summary>
    '''    Gets the count of all symbols
    ''' </summary>
    ''' <param name="siteConnection">Site connection</param>
    ''' <returns>
    '''    The count of all symbols
    ''' </returns>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Function GetSymbolCount(ByRef siteConnection As MgSiteConnection) As Integer
        Dim maps As Object = AllMapNames

        If maps.Length = 0 Then
            Return 0
        End If

        Dim count As Integer = 0
        Dim reader2 As MgFeatureReader

        Dim fsService As MgFeatureService = siteConnection.CreateService(MgServiceType.FeatureService)

        Dim queryOptions As MgFeatureQueryOptions = New MgFeatureQueryOptions()
        ' Only the first listed map's feature source is counted, and the count comes from reading
        ' each feature one by one.
        Dim resID As MgResourceIdentifier = New MgResourceIdentifier(String.Format("Session:{0}//{1}_{2}.FeatureSource", sessionID, maps(0), layerName))
        reader2 = fsService.SelectFeatures(resID, layerName, queryOptions)

        While reader2.ReadNext() = True
            count = count + 1
        End While
        reader2.Close()
        Return count
    End Function

    ''' <summary>
    '''    Removes all symbols
    ''' </summary>
    ''' <param name="siteConnection">Site connection</param>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub RemoveAllSymbol(ByRef siteConnection As MgSiteConnection)
        Dim resourceService As MgResourceService = siteConnection.CreateService(MgServiceType.ResourceService)
        Dim fsService As MgFeatureService = siteConnection.CreateService(MgServiceType.FeatureService)
        Dim maps As Object = AllMapNames

        If maps.Length = 0 Then
            Return
        End If

        For Each mapname As String In maps
            Dim map As New MgMap()
            map.Open(resourceService, mapname)
            Dim commands As MgFeatureCommandCollection = New MgFeatureCommandCollection()
            commands.Add(New MgDeleteFeatures(layerName, "ID>=0"))
            Dim resourceID As MgResourceIdentifier = New MgResourceIdentifier(String.Format("Session:{0}//{1}_{2}.FeatureSource", sessionID, mapname, layerName))
            fsService.UpdateFeatures(resourceID, commands, False)

            ' The layer is looked up by name in the collection so that it can be made visible and
            ' refreshed after the deletion.
            Dim layer As MgLayer = map.GetLayers().GetItem(layerName)
            layer.SetVisible(True)
            layer.ForceRefresh()

            map.Save(resourceService)
        Next
    End Sub

    ''' <summary>
    '''    Gets the layer specified by map and layername
    ''' </summary>
    ''' <param name="map">Current map</param>
    ''' <param name="layerName">Current layer name</param>
    ''' <returns>Details to reference type 'MgLayer'</returns>
    ''' <remarks></remarks>
    Private Function GetLayerByName(ByRef map As MgMap, ByVal layerName As String) As MgLayer
        Dim selectionLayer As MgLayer = Nothing

        ' Names are compared case-sensitively and the first match wins. Nothing is returned when
        ' no layer matches.
        For i As Integer = 0 To map.GetLayers().GetCount() - 1
            Dim l As MgLayer = CType(map.GetLayers().GetItem(i), MgLayer)
            If String.Compare(layerName, l.GetName(), False) = 0 Then
                selectionLayer = l
                Exit For
            End If
        Next
        Return selectionLayer
    End Function

    ''' <summary>
    '''     Release the MgReader in FeatureProperty
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(False)> _
    Public Sub ReleaseReader(ByRef res As MgPropertyCollection, ByRef commands As MgFeatureCommandCollection)
        If res Is Nothing Then Exit Sub
        ' Results are matched to commands by position, so result j belongs to command j, and
        ' readers are closed only for insert commands.
        For j As Integer = 0 To res.GetCount() - 1
            Dim fcomm As MgFeatureCommand = commands.GetItem(j)
            If TypeOf fcomm Is MgInsertFeatures Then
                'Release analyzed reader
                Dim fFeatureProperty As MgFeatureProperty = TryCast(res.GetItem(j), MgFeatureProperty)
                If fFeatureProperty Is Nothing Then
                    Continue For
                End If
                Dim fReader As MgFeatureReader = fFeatureProperty.GetValue()
                ' Iteration stops at the first insert result that holds no reader, so later
                ' results are left unchecked.
                If fReader Is Nothing Then
                    Exit Sub
                End If
                fReader.Close()
            End If
        Next
    End Sub
End Class
