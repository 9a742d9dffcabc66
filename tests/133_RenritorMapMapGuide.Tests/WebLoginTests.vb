Imports OSGeo.MapGuide
Imports Renritor.Data.Provider
Imports Xunit

''' <summary>
''' The web client as the site starts it (158's Client: a session domain over the site's bin folder, the
''' web client made there by its factory) signing in with a map interface's name, and the map jobs of the
''' map server map interface it loads, on the sample workspace's map in the map server stand-in.
''' </summary>
Public Class WebLoginTests

    Private Shared ReadOnly bin As String = IO.Path.Combine(IO.Path.GetTempPath(), "map133-site", "web", "bin") & IO.Path.DirectorySeparatorChar

    ''' <summary>
    ''' The web client in a session domain over a site folder of its own: web/bin with these tests' assemblies
    ''' and, above it, the site's map server web tier (028's webconfig.ini and library).
    ''' </summary>
    Private Shared Function StartClient() As Renritor.Forms.WebClient.IClient
        Dim site As String = IO.Path.Combine(IO.Path.GetTempPath(), "map133-site")
        Dim webTier As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "028_part", "src", "web-tier"))
        IO.Directory.CreateDirectory(bin)
        For Each file As String In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
            IO.File.Copy(file, bin & IO.Path.GetFileName(file), True)
        Next
        For Each file As String In IO.Directory.GetFiles(webTier, "*", IO.SearchOption.AllDirectories)
            Dim target As String = IO.Path.Combine(site, file.Substring(webTier.Length + 1))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(target))
            IO.File.Copy(file, target, True)
        Next
        Dim domain As AppDomain = AppDomain.CreateDomain("TBClient" & Guid.NewGuid().ToString("N"), Nothing, New AppDomainSetup() With {.ApplicationBase = bin})
        Dim factory As Renritor.Forms.WebClient.Factory = CType(domain.CreateInstanceFromAndUnwrap(bin & "Renritor.Forms.dll", "Renritor.Forms.WebClient.Factory"), Renritor.Forms.WebClient.Factory)
        Return factory.Create(bin & "Renritor.Forms.dll", "Renritor.Forms.WebClient.WebApp")
    End Function

    Private Shared Function SignIn(ByVal client As Renritor.Forms.WebClient.IClient, ByVal mapInterface As String) As ViewerSession
        Assert.Equal("", client.WebLogin("S9", New ConnectionIdentifier.SQLite(MapInterfaceTests.SampleDatabase()), "admin", "renritor", "", "127.0.0.1", Nothing, "test", mapInterface, "WebTUX", False, False))
        Return CType(client.WebCreateInstance(bin & IO.Path.GetFileName(GetType(ViewerSession).Assembly.Location), GetType(ViewerSession).FullName), ViewerSession)
    End Function

    <Fact>
    Public Sub MapServerInterfaceZoomsAndMarksTheSessionsMap()
        Dim session As ViewerSession = SignIn(StartClient(), "MapGuideWeb")
        Assert.Equal("Renritor.Map.MapGuide.MapInterface", session.MapInterfaceType)
        Dim mgSession As String = session.OpenViewer()

        Dim zoom As String = session.Zoom(1000, 2000, 1100, 2100)
        Assert.StartsWith("var MainWindow=window.open('','MainS9');", zoom)
        Assert.Contains("MapWindow.TB_MGMapName='Wastewater';", zoom)
        ' The map shows 800 x 600 pixels at 1:1000 (96 dpi: 211.7 x 158.75 m); 100 m high fits at about 1:630.
        Assert.Contains("var scale=629.92", zoom)
        Assert.Contains("MapWindow.TB_ZoomToView(1050,2050,scale,refresh);", zoom)

        ' Marking makes its symbol layer's feature source in the map server session the main page opened (which the stand-in does not make).
        Assert.Equal("alert('Invalid repository type: Session:" & mgSession & "//Wastewater_symbolMarker.FeatureSource');", session.Mark(1050, 2050))
    End Sub

    <Fact>
    Public Sub AnotherMapInterfaceNameLoadsNoMapInterface()
        Assert.Equal("", SignIn(StartClient(), "MapGuide").MapInterfaceType)
    End Sub

End Class

''' <summary>
''' What the site's pages and the map viewer do in the session's domain around the map interface: the main
''' page's map server session, the workspace opened with its data connection shown in the map, the runtime
''' map the viewer makes from the workspace's web layout (800 x 600 pixels at 1:1000), and the map jobs.
''' </summary>
Public Class ViewerSession
    Inherits MarshalByRefObject

    Private ReadOnly application As Renritor.Forms.Application
    Private handle As Integer

    Public Sub New(ByVal application As Renritor.Forms.Application)
        Me.application = application
    End Sub

    Public ReadOnly Property MapInterfaceType As String
        Get
            Return If(application.MapInterface Is Nothing, "", application.MapInterface.GetType().FullName)
        End Get
    End Property

    ''' <summary>Opens the map server session and the workspace's map as the main page and the viewer do; answers the session.</summary>
    Public Function OpenViewer() As String
        MapGuideApi.MgInitializeWebTier(application.RootDirectory & "..\webconfig.ini")
        Dim site As New MgSite()
        site.Open(New MgUserInformation("Administrator", "admin"))
        application.SharedValues.SetValue("MgSessionId", site.CreateSession())
        If Not application.OpenWorkspace("Wastewater") Then Throw New InvalidOperationException(application.InitErrors.Description)
        ' The workspace's web layout is shown in the AJAX viewer (as 158's workspace opener sets it).
        application.Web.WebViewerType = Renritor.Forms.WebViewerType.Ajax
        ' Opening the workspace added its data connection to the map interface (its map logic's).
        handle = application.MapInterface.GetConnectionHandle(application.Document.Connection)

        Dim resources As MgResourceService = CType(New MgSiteConnection().CreateService(MgServiceType.ResourceService), MgResourceService)
        Dim definition As New MgResourceIdentifier(New MgWebLayout(resources, New MgResourceIdentifier(application.Workspace.WebLayout)).GetMapDefinition())
        Dim map As New MgMap()
        map.Create(resources, definition, definition.GetName())
        map.SetViewScale(1000)
        map.SetDisplaySize(800, 600)
        map.Save(resources)
        ' The display models' maps, as the site's client lists them for the session (158's map info getter).
        application.SharedValues.SetValue("MapInfoAllMapsName", definition.GetName())
        Return application.SharedValues.GetValue("MgSessionId")
    End Function

    Public Function Zoom(ByVal minX As Double, ByVal minY As Double, ByVal maxX As Double, ByVal maxY As Double) As String
        application.MapInterface.ZoomGoTo(handle, minX, minY, maxX, maxY)
        Return application.Web.TakeJavaScriptCode()
    End Function

    ''' <summary>Marks the point; answers the script for the viewer.</summary>
    Public Function Mark(ByVal x As Double, ByVal y As Double) As String
        application.MapInterface.MarkPoints(handle, New Double() {x, y}, "Mark")
        Return application.Web.TakeJavaScriptCode()
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class
