Imports OSGeo.MapGuide
Imports Renritor.CoordinateSystem.API

''' <summary>
''' The map's coordinate systems: the catalog and transformations of the factory the constructor
''' makes, and the system of the session's map (its SRS, the local metre system where it has none),
''' kept per map resource.
''' </summary>
Partial Public Class MapInterface

    Public Overrides ReadOnly Property CoordinateSystems() As ICoordinateSystems
        Get
            Return csSystems
        End Get
    End Property

    Public Overrides ReadOnly Property Transformations() As ITransformations
        Get
            Return csTransformables
        End Get
    End Property

    Public Overrides ReadOnly Property DrawingCoordinateSystem() As ICoordinateSystem
        Get
            If Not OpenSiteConnection(mSessionID) Then
                Return Nothing
            End If
            Dim resourceService As MgResourceService = DirectCast(mSiteConnection.CreateService(MgServiceType.ResourceService), MgResourceService)
            Dim map As New MgMap()
            map.Open(resourceService, MapName)
            Dim mapId As MgResourceIdentifier = map.GetMapDefinition()
            SyncLock csLock
                For Each known As KeyValuePair(Of MgResourceIdentifier, ICoordinateSystem) In mapsResourceIdsToCs
                    If known.Key.ToString() = mapId.ToString() Then
                        Return known.Value
                    End If
                Next
                Dim wkt As String = map.GetMapSRS()
                If String.IsNullOrEmpty(wkt) Then
                    wkt = DEFAULT_MAP_SRS
                End If
                Dim cs As ICoordinateSystem = csSystems.CreateFromWKT(wkt)
                mapsResourceIdsToCs.Add(mapId, cs)
                Return cs
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' True when geometry of the map's system can be moved into the target; otherwise False, and
    ''' where asked the user is told so.
    ''' </summary>
    Public Overrides Function ValidateCsConversion(ByVal target As ICoordinateSystem, ByVal showMessage As Boolean) As Boolean
        Dim source As ICoordinateSystem = DrawingCoordinateSystem
        If source IsNot Nothing AndAlso target IsNot Nothing AndAlso csTransformables.Create(source, target) IsNot Nothing Then
            Return True
        End If
        If showMessage Then
            WriteMessage(String.Format(My.Resources.Resources.MapInterfaceNoCsConversion, If(source Is Nothing, "", source.Name), If(target Is Nothing, "", target.Name)), True)
        End If
        Return False
    End Function

End Class
