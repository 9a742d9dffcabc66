using System;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Connection;
using Autodesk.Gis.Map.Workspace;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Catalog.Resource.MapSession;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Schema;
using Xunit;

/// <summary>The map-session resources of the working drawing, as the catalog lists them (059).</summary>
public class MapSessionStorageTests
{
    /// <summary>A drawing whose map project has one data connection, an SDF store with schema Land and class Wells.</summary>
    static Database Drawing(string dwg)
    {
        var database = new Database(true, false);
        database.SaveAs(dwg, DwgVersion.Current);
        var properties = new FdoDataStorePropertyDictionary();
        string sdf = Path.ChangeExtension(dwg, ".sdf");
        properties.SetProperty("DefaultFileLocation", sdf);
        var session = new AECSession(database);
        session.MapApplication.ActiveProject.Connections.AddConnection(session.CreateDataStore(Providers.Sdf, "Wells store", properties));
        var conn = FeatureAccessManager.GetConnectionManager().CreateConnection("OSGeo.SDF");
        conn.ConnectionString = "File=" + sdf;
        conn.Open();
        var schema = new FeatureSchema("Land", "");
        var wells = new FeatureClass("Wells", "");
        wells.Properties.Add(new GeometricPropertyDefinition("Geometry", "") { GeometryTypes = (int)GeometricType.GeometricType_Point });
        schema.Classes.Add(wells);
        var apply = (IApplySchema)conn.CreateCommand(CommandType.CommandType_ApplySchema);
        apply.FeatureSchema = schema;
        apply.Execute();
        conn.Close();
        return database;
    }

    // The session of a saved drawing is named by its file; it holds the feature resources and object classes
    // folders; the drawing's data connection lists its schemas and their classes, each kind named as the catalog
    // reports it; disconnecting lets go of the session.
    [Fact]
    public void SessionListsTheDrawingsConnectionsSchemasAndClasses()
    {
        string dwg = Path.Combine(Path.GetTempPath(), "session-" + Guid.NewGuid().ToString("N") + ".dwg");
        HostApplicationServices.WorkingDatabase = Drawing(dwg);
        var storage = new MapSessionStorage();
        Assert.Equal(ResourceStorageState.Connected, storage.Connect());
        Resource root = storage.RootResource;
        Assert.Equal(Path.GetFileName(dwg), root.DisplayName);
        root.Initialize();
        Assert.Equal(new[] { ConstantValue.FEATURERESOURCES, ConstantValue.OBJECTCLASSES }, root.Items.Select(i => i.DisplayName));
        Resource schema = storage.GetResource(new ResourceURI(root.Identifer.Protocol, root.Identifer.Host, ConstantValue.FEATURERESOURCES + "/Wells store/Land", dwg));
        Assert.NotNull(schema);
        Assert.Equal("Schema of " + ((Resource)schema.Parent).GetCIPType(), schema.GetCIPType());
        schema.Initialize();
        Assert.Equal("Wells", schema.Items.Single().DisplayName);
        Assert.Equal("Object class set in DWG", ((Resource)root.Items[1]).GetCIPType());
        storage.Disconnect();
        Assert.Equal(ResourceStorageState.Disconnected, storage.State);
    }
}
