Imports Renritor.Map.MapServices.MapInterfaceService

''' <summary>
''' The application's map interface service of this map interface: registered by the map
''' interface in its application, it hands the map interface to the services that need it.
''' </summary>
Public Class MgInterfaceService
    Implements IMapInterfaceService

    Private ReadOnly mMapInterface As MapInterface

    Public Sub New(ByVal mapInterface As MapInterface)
        mMapInterface = mapInterface
    End Sub

    Public ReadOnly Property MapInterface() As Renritor.Map.MapInterface Implements IMapInterfaceService.MapInterface
        Get
            Return mMapInterface
        End Get
    End Property

    Public Function IsCompatible(ByVal service As Renritor.Services.IService) As Boolean Implements Renritor.Services.IService.IsCompatible
        Return Not TypeOf service Is IMapInterfaceService
    End Function

    Public Sub RegisterRequiredServices() Implements Renritor.Services.IService.RegisterRequiredServices
    End Sub
End Class

''' <summary>Kept per map resource while its drawing is in use.</summary>
Public Class SafeDispose
End Class
