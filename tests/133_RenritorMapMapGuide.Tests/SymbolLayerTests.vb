Imports OSGeo.MapGuide
Imports Renritor.Map.MapGuide
Imports Xunit

Partial Public Class MapInterfaceTests

    ''' <summary>The symbols on the symbol layer of a map of the session, as WKT.</summary>
    Private Shared Function Symbols(ByVal connection As MgSiteConnection, ByVal mapName As String) As String()
        Dim map As New MgMap()
        map.Open(CType(connection.CreateService(MgServiceType.ResourceService), MgResourceService), mapName)
        Dim reader As MgFeatureReader = map.GetLayers().GetItem("symbolMarker").SelectFeatures(New MgFeatureQueryOptions())
        Dim points As New Collections.Generic.List(Of String)
        While reader.ReadNext()
            points.Add(New MgWktReaderWriter().Write(New MgAgfReaderWriter().Read(reader.GetGeometry("Location"))))
        End While
        Return points.ToArray()
    End Function

    <Fact>
    Public Sub UnmarkingRemovesTheSymbolsNearThePointsOnEachMap()
        ' In a domain over the bin as the site's client makes one per session (its base ends in a separator).
        Dim domain As AppDomain = AppDomain.CreateDomain("S2", Nothing, New AppDomainSetup() With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"})
        domain.DoCallBack(AddressOf MarkAndUnmarkOnTwoMaps)
        ' B has no symbol at 10,10; A's goes all the same.
        Assert.Equal({"POINT (50 50)", "POINT (90 90)"}, CType(domain.GetData("A"), String()))
        ' 50,50 is A's second symbol and B's first: its second (90,90) stays.
        Assert.Equal({"POINT (90 90)"}, CType(domain.GetData("B"), String()))
    End Sub

    Private Shared Sub MarkAndUnmarkOnTwoMaps()
        Dim application As New Renritor.Forms.Application()
        Dim connection As New MgSiteConnection()
        Dim session As String = Guid.NewGuid().ToString()
        connection.Open(New MgUserInformation(session))
        Dim resources As MgResourceService = CType(connection.CreateService(MgServiceType.ResourceService), MgResourceService)
        For Each name As String In {"A", "B"}
            Dim map As New MgMap()
            map.Create("", New MgEnvelope(0, 0, 100, 100), name)
            map.Save(resources, New MgResourceIdentifier("Session:" & session & "//" & name & ".Map"))
        Next
        Dim layer As New ClientSymbolLayer(session, "symbolMarker", application, connection)
        ' A symbol of a library, its name of several letters beyond ASCII.
        layer.SymbolLibrary = "Library://Renritor/Symbols.SymbolLibrary"
        layer.SymbolName = "Übergabeschächte"
        ' Map B joins the session's maps after the first mark.
        application.SharedValues.SetValue("MapInfoAllMapsName", "A")
        layer.Create(connection)
        layer.AddSymbol(connection, "m1", 10, 10)
        application.SharedValues.SetValue("MapInfoAllMapsName", "B.A")
        layer.Create(connection)
        layer.AddSymbol(connection, "m2", 50, 50)
        layer.AddSymbol(connection, "m3", 90, 90)

        layer.RemoveSymbol(connection, New Double() {10, 10}, 1)
        AppDomain.CurrentDomain.SetData("A", Symbols(connection, "A"))
        application.SharedValues.SetValue("MapInfoAllMapsName", "A.B")
        layer.RemoveSymbol(connection, New Double() {50, 50}, 1)
        AppDomain.CurrentDomain.SetData("B", Symbols(connection, "B"))
    End Sub

End Class
