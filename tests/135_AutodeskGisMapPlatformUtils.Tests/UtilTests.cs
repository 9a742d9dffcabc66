using System.Linq;
using System.IO;
using Autodesk.Gis.Map.Platform.Utils;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.MapGuide;
using Xunit;

public class UtilTests
{
    const string LL84 = "GEOGCS[\"LL84\",DATUM[\"WGS84\",SPHEROID[\"WGS84\",6378137.000,298.25722293]],PRIMEM[\"Greenwich\",0],UNIT[\"Degree\",0.01745329251994]]";

    // The results file of an analysis: made with its schema (and a date attribute), filled, published as a feature
    // source and read back into the feature table: every feature, its dates as dates.
    [Fact]
    public void ResultsFileIsReadBackIntoTheFeatureTable()
    {
        string file = Path.Combine(Path.GetTempPath(), "util135-results.sdf");
        FeatureSchema schema = Util.CreateResultsFdoSchema("Results", "Buffers", MgFeatureGeometricType.Surface, "Name", DataType.DataType_String);
        schema.Classes["Buffers"].Properties.Add(new DataPropertyDefinition("Surveyed", "") { DataType = DataType.DataType_DateTime });
        Util.CreateSdfFile(file, schema, LL84);

        IConnection connection = FeatureAccessManager.GetConnectionManager().CreateConnection(Util.SDFProviderName);
        connection.ConnectionString = "File=" + file;
        connection.Open();
        foreach (string name in new[] { "Lake", "Road" })
        {
            var insert = (IInsert)connection.CreateCommand(CommandType.CommandType_Insert);
            insert.SetFeatureClassName("Results:Buffers");
            insert.PropertyValues.Add(new PropertyValue("Name", new StringValue(name)));
            insert.PropertyValues.Add(new PropertyValue("Surveyed", new DateTimeValue(new System.DateTime(2024, 5, name == "Lake" ? 3 : 4))));
            insert.Execute().Close();
        }
        connection.Close();

        var id = new MgResourceIdentifier("Library://Util135/Results.FeatureSource");
        var site = new MgSiteConnection();
        var resources = (MgResourceService)site.CreateService(MgServiceType.ResourceService);
        resources.SetResource(id, new MgByteReader(Util.CreateSdfFeatureSourceDefinition(file, true), MgMimeType.Xml), null);
        var features = (MgFeatureService)site.CreateService(MgServiceType.FeatureService);

        MgClassDefinition cls = features.GetClassDefinition(id, "Results", "Buffers");
        MgBatchPropertyCollection batch = Features.GetFeatures(cls, features.SelectFeatures(id, "Results:Buffers", new MgFeatureQueryOptions()));
        var table = new Features(cls, batch, null);

        Assert.Equal(new[] { "Id", "Name" }, new[] { table.Columns[0].ColumnName, table.Columns[1].ColumnName });
        Assert.Equal("Id", table.PrimaryKey[0].ColumnName);
        Assert.Equal(2, table.Rows.Count);
        Assert.Equal("Road", table.Rows.Find(2)["Name"]);
        Assert.Equal(new System.DateTime(2024, 5, 4), table.Rows.Find(2)["Surveyed"]);
        Assert.Equal(MgFeatureGeometricType.Surface, ((MgGeometricPropertyDefinition)cls.GetProperties()["geometry"]).GeometryTypes);
        // A row that breaks the key (a feature read twice) fails the table instead of leaving it part-filled.
        batch.Add(batch[0]);
        Assert.Throws<System.Data.ConstraintException>(() => new Features(cls, batch, null));
    }

    // All classes of a feature source added to the current map (in a drawing): its class and its extension (a
    // calculated property, as 007 stores it) each a layer definition in the feature source's folder (styled by the
    // enhanced-mode converter), at the top of the map, named after the class, in the source's group; each layer
    // reads its features, the extension's with the calculated values.
    [Fact]
    public void AllClassesOfASourceAreAddedToTheCurrentMapAsReadableLayers()
    {
        string file = Path.Combine(Path.GetTempPath(), "util135-map.sdf");
        Util.CreateSdfFile(file, Util.CreateResultsFdoSchema("Results", "Buffers", MgFeatureGeometricType.Surface, "Name", DataType.DataType_String), LL84);
        IConnection connection = FeatureAccessManager.GetConnectionManager().CreateConnection(Util.SDFProviderName);
        connection.ConnectionString = "File=" + file;
        connection.Open();
        var insert = (IInsert)connection.CreateCommand(CommandType.CommandType_Insert);
        insert.SetFeatureClassName("Results:Buffers");
        insert.PropertyValues.Add(new PropertyValue("Name", new StringValue("Lake")));
        insert.Execute().Close();
        connection.Close();
        var id = new MgResourceIdentifier("Library://Util135Map/Results.FeatureSource");
        Util.ResourceService.SetResource(id, new MgByteReader(Util.CreateSdfFeatureSourceDefinition(file, true).Replace("</FeatureSource>",
            "<Extension><CalculatedProperty><Name>Label</Name><Expression>UPPER(Name)</Expression></CalculatedProperty>"
            + "<Name>BuffersExtension</Name><FeatureClass>Results:Buffers</FeatureClass></Extension></FeatureSource>"), MgMimeType.Xml), null);

        string[] layers = null, groups = null, definitions = null, read = null;
        CadHost.Host.Run(new string[0], new Script(() =>
        {
            var added = Util.AddAllToMap(id);
            layers = added.Select(l => l.GetName()).ToArray();
            groups = added.Select(l => l.GetGroup().GetName()).ToArray();
            definitions = added.Select(l => Util.ResourceService.GetResourceContent(l.GetLayerDefinition()).ToString()).ToArray();
            read = added.Select(l =>
            {
                MgFeatureReader reader = l.SelectFeatures(new MgFeatureQueryOptions());
                string values = "";
                while (reader.ReadNext())
                    values += reader.GetString("Name") + (l.GetName() == "BuffersExtension" ? "=" + reader.GetString("Label") : "");
                return values;
            }).ToArray();
        }), new StringWriter());
        Assert.Equal(new[] { "Buffers", "BuffersExtension" }, layers);
        Assert.Equal(new[] { "Results", "Results" }, groups);
        Assert.Contains("<FeatureName>Results:Buffers</FeatureName>", definitions[0]);
        Assert.Contains("<FeatureName>Results:BuffersExtension</FeatureName>", definitions[1]);
        Assert.Contains("CompositeTypeStyle", definitions[0]);
        Assert.Equal(new[] { "Lake", "Lake=LAKE" }, read);
    }

    // A raster feature source with its configuration (an image of the class "ortho" in LL84) added to the
    // current map: the configuration is read back for the image, written anew from the source's spatial
    // context, and the class becomes a grid layer in its group; the map tells its listeners.
    [Fact]
    public void ARasterSourcesImageIsAddedToTheMapFromItsConfiguration()
    {
        string image = Path.Combine(Path.GetTempPath(), "util135-raster", "ortho.jpg");
        Directory.CreateDirectory(Path.GetDirectoryName(image));
        File.WriteAllBytes(image, new byte[] { 0xFF, 0xD8, 0xFF, 0xD9 });
        var id = new MgResourceIdentifier("Library://Util135Raster/Ortho.FeatureSource");
        Util.ResourceService.SetResource(id, new MgByteReader(Util.CreateRasterFeatureSourceDefinition(image, "ortho.jpg"), MgMimeType.Xml), null);
        var context = new SpatialContextInfo(LL84);
        var config = new RasterConfigDocument();
        config.SpatailContexts.Add(context);
        config.AddOverrideInfo(new RasterFileItem(image) { FeatureClassName = "ortho", SpatialContextAssociation = context.Name });
        Util.ResourceService.SetResourceData(id, "config.xml", "Stream", new MgByteSource(config.ToXML(), config.ToXML().Length).GetReader());

        var added = new System.Collections.Generic.List<string>();
        string[] layers = null;
        string definition = null;
        CadHost.Host.Run(new string[0], new Script(() =>
        {
            var map = Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap();
            map.LayerAdded += (sender, e) => added.Add(e.Name);
            MgLayerBase layer = Util.AddFirstFeatureClassToMap(id, "Images");
            layers = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(map.GetLayers(), l => l.GetName()));
            definition = Util.ResourceService.GetResourceContent(layer.GetLayerDefinition()).ToString();
        }), new StringWriter());
        Assert.Equal(layers, added);
        Assert.Single(layers);
        Assert.Contains("GridLayerDefinition", definition);
        Assert.Contains("<ResourceId>Library://Util135Raster/Ortho.FeatureSource</ResourceId>", definition);
        Assert.Equal(new[] { Path.GetDirectoryName(image) + "\\ortho.jpg" }, Util.GetRasterFeatureClassesFromConfig(id));
    }

    sealed class Script : TextReader
    {
        private System.Action job;
        public Script(System.Action job) { this.job = job; }
        public override string ReadLine()
        {
            if (job == null) return null;
            var run = job;
            job = null;
            run();
            return null;
        }
    }
}
