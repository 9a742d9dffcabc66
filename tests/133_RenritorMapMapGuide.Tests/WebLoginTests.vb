Imports OSGeo.MapGuide
Imports Renritor.Data.Provider
Imports Xunit

''' <summary>
''' The web client as the site starts it (158's Client: a session domain over the site's bin folder, the
''' web client made there by its factory) signing in with a map interface's name.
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
    Public Sub MapGuideWebLoadsTheMapServerMapInterface()
        ' Its map jobs run from the site, on the runtime map the viewer makes (tests/028_part.Tests).
        Assert.Equal("Renritor.Map.MapGuide.MapInterface", SignIn(StartClient(), "MapGuideWeb").MapInterfaceType)
    End Sub

    <Fact>
    Public Sub AnotherMapInterfaceNameLoadsNoMapInterface()
        Assert.Equal("", SignIn(StartClient(), "MapGuide").MapInterfaceType)
    End Sub

End Class

''' <summary>The session's application, as the site's pages reach it in the session's domain.</summary>
Public Class ViewerSession
    Inherits MarshalByRefObject

    Private ReadOnly application As Renritor.Forms.Application

    Public Sub New(ByVal application As Renritor.Forms.Application)
        Me.application = application
    End Sub

    Public ReadOnly Property MapInterfaceType As String
        Get
            Return If(application.MapInterface Is Nothing, "", application.MapInterface.GetType().FullName)
        End Get
    End Property

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class
