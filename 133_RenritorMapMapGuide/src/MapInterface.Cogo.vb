Imports System.Text
Imports OSGeo.MapGuide
Imports Renritor.Data
Imports Renritor.Graphic

''' <summary>
''' The map interface's own helpers its digitizing and distance jobs call: the session's point layer
''' that shows the start point of a distance or orientation ("COGO" session id "Point": an SDF feature
''' source with a text and a point, and its layer definition, in the map server session), emptying
''' it, moving a layer to the top, releasing the readers of inserts, the texts of failed coordinate
''' conversions, the handle of a feature class's connection and zooming to a box.
''' </summary>
Partial Public Class MapInterface

    Private Function CreateOrientationPointLayer(ByVal resourceService As MgResourceService, ByVal featureService As MgFeatureService, ByVal map As MgMap, ByVal layerName As String) As MgLayer
        Dim featureSourceId As New MgResourceIdentifier("Session:" & map.GetSessionId() & "//" & layerName & ".FeatureSource")
        Dim layerDefinitionId As New MgResourceIdentifier("Session:" & map.GetSessionId() & "//" & layerName & ".LayerDefinition")

        Dim classDefinition As New MgClassDefinition()
        classDefinition.SetName(layerName)
        Dim id As New MgDataPropertyDefinition("ID")
        id.SetDataType(MgPropertyType.Int32)
        id.SetAutoGeneration(True)
        id.SetReadOnly(True)
        id.SetNullable(False)
        classDefinition.GetProperties().Add(id)
        classDefinition.GetIdentityProperties().Add(id)
        Dim text As New MgDataPropertyDefinition("Text")
        text.SetDataType(MgPropertyType.String)
        text.SetLength(256)
        text.SetNullable(True)
        classDefinition.GetProperties().Add(text)
        Dim srs As String = map.GetMapSRS()
        If String.IsNullOrEmpty(srs) Then
            srs = DEFAULT_MAP_SRS
        End If
        Dim code As String = New MgCoordinateSystemFactory().ConvertWktToCoordinateSystemCode(srs)
        Dim location As New MgGeometricPropertyDefinition("Location")
        location.SetGeometryTypes(MgFeatureGeometricType.Point)
        location.SetSpatialContextAssociation(code)
        classDefinition.GetProperties().Add(location)
        classDefinition.SetDefaultGeometryPropertyName("Location")
        Dim schema As New MgFeatureSchema()
        schema.SetName("CogoSchema")
        schema.GetClasses().Add(classDefinition)
        featureService.CreateFeatureSource(featureSourceId, New MgCreateSdfParams(code, srs, schema))

        Dim layerDefinition As New StringBuilder()
        layerDefinition.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
        layerDefinition.Append("<LayerDefinition version=""1.0.0""><VectorLayerDefinition>")
        layerDefinition.AppendFormat("<ResourceId>{0}</ResourceId>", featureSourceId.ToString())
        layerDefinition.AppendFormat("<FeatureName>CogoSchema:{0}</FeatureName>", layerName)
        layerDefinition.Append("<FeatureNameType>FeatureClass</FeatureNameType><Geometry>Location</Geometry>")
        layerDefinition.Append("</VectorLayerDefinition></LayerDefinition>")
        resourceService.SetResource(layerDefinitionId, New MgByteReader(layerDefinition.ToString(), "text/xml"), Nothing)

        Dim layer As New MgLayer(layerDefinitionId, resourceService)
        layer.SetName(layerName)
        layer.SetLegendLabel(layerName)
        layer.SetDisplayInLegend(False)
        layer.SetSelectable(False)
        Return layer
    End Function

    ''' <summary>Deletes every feature of the point layer and saves the map.</summary>
    Private Sub RemoveAllFeaturesOnCogoLayer(ByVal map As MgMap, ByVal layer As MgLayer, ByVal resourceService As MgResourceService, ByVal featureService As MgFeatureService)
        If layer Is Nothing Then
            Return
        End If
        Dim commands As New MgFeatureCommandCollection()
        commands.Add(New MgDeleteFeatures(layer.GetFeatureClassName(), "ID >= 0"))
        featureService.UpdateFeatures(New MgResourceIdentifier(layer.GetFeatureSourceId()), commands, False)
        layer.ForceRefresh()
        map.Save(resourceService)
    End Sub

    ''' <summary>Puts the layer, taken from the collection, first (on top); one already first stays.</summary>
    Private Sub MoveLayerToFirst(ByVal layers As MgLayerCollection, ByVal layer As MgLayer)
        Dim index As Integer = layers.IndexOf(layer)
        If index > 0 Then
            layers.RemoveAt(index)
            layers.Insert(0, layer)
        End If
    End Sub

    ''' <summary>Closes the feature readers the insert commands' results hold.</summary>
    Private Sub ReleaseReader(ByVal res As MgPropertyCollection, ByVal commands As MgFeatureCommandCollection)
        If res Is Nothing Then
            Return
        End If
        For j As Integer = 0 To res.GetCount() - 1
            If TypeOf commands.GetItem(j) Is MgInsertFeatures Then
                Dim featureProperty As MgFeatureProperty = TryCast(res.GetItem(j), MgFeatureProperty)
                If featureProperty IsNot Nothing AndAlso featureProperty.GetValue() IsNot Nothing Then
                    featureProperty.GetValue().Close()
                End If
            End If
        Next
    End Sub

    ''' <summary>The message of a failed conversion of the point: the resource text and the point.</summary>
    Private Function GetResourceStringForPoint(ByVal resource As String, ByVal x As Double, ByVal y As Double) As String
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0} ({1}, {2})", resource, x, y)
    End Function

    Private Function GetResourceStringForBounds(ByVal resource As String, ByVal bounds As BoundingCube) As String
        Return GetResourceStringForBounds(resource, New String() {}, bounds)
    End Function

    ''' <summary>The message of a failed conversion of the box: the resource text, the names (coordinate systems) and the box.</summary>
    Private Function GetResourceStringForBounds(ByVal resource As String, ByVal names As String(), ByVal bounds As BoundingCube) As String
        Dim text As New StringBuilder(resource)
        If names.Length > 0 Then
            text.Append(" [").Append(String.Join(", ", names)).Append("]")
        End If
        If bounds IsNot Nothing Then
            text.AppendFormat(Globalization.CultureInfo.InvariantCulture, " ({0}, {1} - {2}, {3})", bounds.MinX, bounds.MinY, bounds.MaxX, bounds.MaxY)
        End If
        Return text.ToString()
    End Function

    Private Function GetResourceStringForBounds(ByVal resource As String, ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double) As String
        Return GetResourceStringForBounds(resource, New BoundingCube(minX, minY, maxX, maxY))
    End Function

    ''' <summary>The handle of the connection that holds the feature class (its name after any "schema:"); -1 for none.</summary>
    Private Function GetHandleId(ByVal featureClassName As String) As Integer
        Dim className As String = featureClassName
        If className.Contains(":") Then
            className = className.Substring(className.IndexOf(":"c) + 1)
        End If
        For Each handle As Integer In Connections
            If GetTBConnection(handle).FeatureClasses(className) IsNot Nothing Then
                Return handle
            End If
        Next
        Return -1
    End Function

    ''' <summary>Zooms to the box (nothing for an empty one).</summary>
    Private Overloads Sub ZoomGoTo(ByVal connectionHandle As Integer, ByVal bounds As BoundingCube, ByVal zoomInfo As Renritor.Map.ZoomInformation)
        If bounds Is Nothing OrElse bounds.MinX > bounds.MaxX OrElse bounds.MinY > bounds.MaxY Then
            Return
        End If
        ZoomGoTo(connectionHandle, bounds.MinX, bounds.MinY, bounds.MaxX, bounds.MaxY)
    End Sub

End Class

''' <summary>
''' Which layers (by index in the map) show the features of a table: triplets of place, layer index and
''' upper-case table name.
''' </summary>
Friend Class TripletArray
    Private ReadOnly triplets As New Dictionary(Of Integer, KeyValuePair(Of Integer, String))

    ''' <summary>Room for the count of layers; a view layer may take more places, one per table.</summary>
    Public Sub New(ByVal count As Integer)
    End Sub

    Public Sub SetValue(ByVal index As Integer, ByVal layerIndex As Integer, ByVal tableName As String)
        triplets(index) = New KeyValuePair(Of Integer, String)(layerIndex, tableName)
    End Sub

    ''' <summary>The layer indexes set for the table name, in the order of their places.</summary>
    Public Function GetIntsViaStr(ByVal tableName As String) As List(Of Integer)
        Dim result As New List(Of Integer)
        For Each index As Integer In triplets.Keys.OrderBy(Function(k) k)
            If triplets(index).Value = tableName Then
                result.Add(triplets(index).Key)
            End If
        Next
        Return result
    End Function
End Class
