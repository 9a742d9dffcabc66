/*
 * Checks the FGDC values AutoGenUtil derives, first from a temporary .tif file and from bare file
 * names, then from an SDF data store built here with one point class and three rows. The open
 * store connection reaches AutoGenUtil as the address of a GCHandle. Each returned object is
 * turned into XML by Xml so it can be compared with a literal string. Temporary files are deleted
 * in finally blocks.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml;
using System.Xml.Serialization;
using Autodesk.Map.Catalog.Resource.Utility;
using Autodesk.Map.Metadata;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using Xunit;

/// <summary>FGDC values the catalog fills from a file's properties and from a data store's schema (060).</summary>
public class AutoGenUtilTests
{
    /// <summary>
    /// Serializes the value and returns only its root element as text, so expected strings need
    /// neither an XML declaration nor namespace attributes.
    /// </summary>
    static string Xml<T>(T value)
    {
        var writer = new StringWriter();
        // Mapping the empty prefix to the empty namespace stops XmlSerializer from adding its
        // default xmlns attributes.
        var none = new XmlSerializerNamespaces();
        none.Add("", "");
        new XmlSerializer(typeof(T)).Serialize(writer, value, none);
        // Reloading the text and taking the root's OuterXml drops the declaration the writer put
        // first.
        var doc = new XmlDocument();
        doc.LoadXml(writer.ToString());
        return doc.DocumentElement.OuterXml;
    }

    [Fact]
    public void FileValuesComeFromItsExtensionSizeAndPath()
    {
        string file = Path.Combine(Path.GetTempPath(), "autogen-" + Guid.NewGuid().ToString("N") + ".tif");
        // 2,500,000 bytes is the size the GetFileSize assertion below expects to read as "2.5".
        File.WriteAllBytes(file, new byte[2500000]);
        try
        {
            Assert.Equal("raster digital data", AutoGenUtil.GetPresentationFormFromFile(file));
            // These names are not created by the test, so the expected values come from the name
            // and its extension alone.
            Assert.Equal("document", AutoGenUtil.GetPresentationFormFromFile("roads.csv"));
            Assert.Equal("audio", AutoGenUtil.GetPresentationFormFromFile("interview.wav"));
            Assert.Equal("video", AutoGenUtil.GetPresentationFormFromFile("flight.avi"));
            Assert.Equal("SDTS", AutoGenUtil.GetFormatNameFromFile("roads.unknown"));
            Assert.Equal("2.5", AutoGenUtil.GetFileSize(file));
            Assert.Equal(file, AutoGenUtil.GetOnlineLinkFromFile(file));
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void DataStoreSchemaGivesSpatialOrganizationAndEntities()
    {
        string file = Path.Combine(Path.GetTempPath(), "autogen-" + Guid.NewGuid().ToString("N") + ".sdf");
        IConnection conn = FeatureAccessManager.GetConnectionManager().CreateConnection("OSGeo.SDF");
        var create = (ICreateDataStore)conn.CreateCommand(CommandType.CommandType_CreateDataStore);
        create.DataStoreProperties.SetProperty("File", file);
        create.Execute();
        conn.ConnectionString = "File=" + file;
        conn.Open();
        var schema = new FeatureSchema("Land", "");
        var wells = new FeatureClass("Wells", "Water wells");
        var id = new DataPropertyDefinition("ID", "Well number") { DataType = DataType.DataType_Int32 };
        wells.Properties.Add(id);
        // ID is both a data property and the class's identity, so the schema has one data
        // attribute before the geometry.
        wells.IdentityProperties.Add(id);
        wells.Properties.Add(new GeometricPropertyDefinition("Geometry", "") { GeometryTypes = (int)GeometricType.GeometricType_Point });
        schema.Classes.Add(wells);
        var apply = (IApplySchema)conn.CreateCommand(CommandType.CommandType_ApplySchema);
        apply.FeatureSchema = schema;
        apply.Execute();
        // Three rows are inserted, which is the point count 3 expected in ptvctcnt below.
        for (int i = 1; i <= 3; i++)
        {
            var insert = (IInsert)conn.CreateCommand(CommandType.CommandType_Insert);
            insert.SetFeatureClassName("Land:Wells");
            insert.PropertyValues.Add(new PropertyValue("ID", new Int32Value(i)));
            insert.Execute().Close();
        }

        // The map program hands its connection by address.
        GCHandle handle = GCHandle.Alloc(conn);
        try
        {
            // Both calls below read the connection through this address, so the handle stays
            // allocated until they return.
            IntPtr address = GCHandle.ToIntPtr(handle);
            Assert.Equal("<spdoinfo><direct>Point</direct><ptvctinf><sdtsterm><sdtstype>Entity Point</sdtstype><ptvctcnt>3</ptvctcnt></sdtsterm></ptvctinf></spdoinfo>",
                Xml(AutoGenUtil.GetSpatialDataOrganizationFromVectorConnection(address)));
            // Geometry has an empty description, which serializes as an empty attrdef element.
            Assert.Equal("<eainfo><detailed><enttyp><enttypl>Wells</enttypl><enttypd>Water wells</enttypd><enttypds>Land</enttypds></enttyp>"
                + "<attr><attrlabl>ID</attrlabl><attrdef>Well number</attrdef><attrdefs>Land</attrdefs></attr>"
                + "<attr><attrlabl>Geometry</attrlabl><attrdef /><attrdefs>Land</attrdefs></attr></detailed></eainfo>",
                Xml(AutoGenUtil.GetEntityFromConnection(address)));
        }
        finally
        {
            // The handle is freed and the connection closed before the store's file is deleted.
            handle.Free();
            conn.Close();
            File.Delete(file);
        }
    }
}
