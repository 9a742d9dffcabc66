/*
 * Builds raster, WMS and ODBC configuration documents in memory, serializes each with ToXML and
 * checks the resulting XML through XPath queries. Names binds the fdo, gml and xs prefixes plus
 * the mapping namespace of one provider, and Load turns the UTF-8 bytes into a document. Each
 * document needs a spatial context in SpatailContexts before AddOverrideInfo accepts an item that
 * names it; otherwise AddOverrideInfo throws ArgumentException. The tests follow item settings
 * into the schema and mapping sections of the output.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Autodesk.Gis.Map.Platform.Utils;
using OSGeo.FDO.Schema;
using OSGeo.MapGuide;
using Xunit;

public class ConfigDocumentTests
{
    /// <summary>
    /// Well-known-text coordinate system whose name, LL84, is the spatial context name the raster
    /// item refers to.
    /// </summary>
    const string LL84 = "GEOGCS[\"LL84\",DATUM[\"WGS84\",SPHEROID[\"WGS84\",6378137.000,298.25722293]],PRIMEM[\"Greenwich\",0],UNIT[\"Degree\",0.01745329251994]]";

    /// <summary>
    /// Only the mapping namespace differs between providers, so each test passes its own; the other
    /// three prefixes are the same for all documents.
    /// </summary>
    static XmlNamespaceManager Names(XmlDocument doc, string mapping)
    {
        var ns = new XmlNamespaceManager(doc.NameTable);
        ns.AddNamespace("fdo", "http://fdo.osgeo.org/schemas");
        ns.AddNamespace("gml", "http://www.opengis.net/gml");
        ns.AddNamespace("xs", "http://www.w3.org/2001/XMLSchema");
        ns.AddNamespace("mapping", mapping);
        return ns;
    }

    static XmlDocument Load(byte[] xml)
    {
        var doc = new XmlDocument();
        // Decoding keeps a leading byte-order mark as the character U+FEFF in the string, and
        // trimming it leaves text that begins with the XML itself.
        doc.LoadXml(System.Text.Encoding.UTF8.GetString(xml).TrimStart('\uFEFF'));
        return doc;
    }

    [Fact]
    public void RasterDocumentHoldsContextClassAndFileLocation()
    {
        var doc = new RasterConfigDocument();
        doc.SpatailContexts.Add(new SpatialContextInfo(LL84));
        var item = new RasterFileItem("/data/img/ortho.tif") { SpatialContextAssociation = "LL84" };
        // The first value comes back as the InsertionPointX text checked below.
        item.SetPosition(100, 200, 0.5, 0.5, 0, 0);
        doc.AddOverrideInfo(item);

        var xml = Load(doc.ToXML());
        var ns = Names(xml, "http://www.autodesk.com/isd/fdo/RasterFileProvider");
        Assert.Equal("LL84", xml.SelectSingleNode("fdo:DataStore/gml:DerivedCRS/@gml:id", ns).Value);
        // The bounding box's first position is the lower corner of a whole-world longitude and
        // latitude area.
        Assert.Equal("-180 -90", xml.SelectSingleNode("fdo:DataStore/gml:DerivedCRS/gml:validArea/gml:boundingBox/gml:pos", ns).InnerText);
        // The class type is named after the file name without its extension plus "Type": ortho.tif
        // gives orthoType.
        Assert.NotNull(xml.SelectSingleNode("fdo:DataStore/xs:schema/xs:complexType[@name='orthoType']/xs:sequence/xs:element[@name='Image']", ns));
        // The path the utilities read raster file names back by.
        var location = xml.SelectSingleNode("fdo:DataStore/mapping:SchemaMapping/mapping:complexType/mapping:RasterDefinition/mapping:Location", ns);
        // Location splits the path: its first attribute holds the folder /data/img, and its first
        // child's first attribute holds the file name ortho.tif.
        Assert.Equal("/data/img", location.Attributes[0].Value);
        Assert.Equal("ortho.tif", location.FirstChild.Attributes[0].Value);
        Assert.Equal("100", location.SelectSingleNode(".//mapping:InsertionPointX", ns).InnerText);
    }

    [Fact]
    public void RasterItemsNeedAKnownSpatialContext()
    {
        var empty = new RasterConfigDocument();
        // With no spatial context at all, and then with only the default one against the name
        // "Other", the item is rejected; a null item fails with NullReferenceException instead.
        Assert.Throws<ArgumentException>(() => empty.AddOverrideInfo(new RasterFileItem("/data/a.tif") { SpatialContextAssociation = "Default" }));

        var doc = new RasterConfigDocument();
        doc.SpatailContexts.Add(new SpatialContextInfo());
        Assert.Throws<ArgumentException>(() => doc.AddOverrideInfo(new RasterFileItem("/data/a.tif") { SpatialContextAssociation = "Other" }));
        Assert.Throws<NullReferenceException>(() => doc.AddOverrideInfo((RasterFileItem)null));
    }

    [Fact]
    public void WmsDocumentCombinesLayersUnderOneClass()
    {
        var doc = new WmsConfigDocument();
        doc.SpatailContexts.Add(new SpatialContextInfo());
        // The color "FF00FF80" is written as 0x00FF80: the first two hex digits are dropped and
        // the rest gets a 0x prefix.
        var roads = new RasterWmsItem("roads") { FeatureClassName = "Streets", SpatialContextAssociation = "Default", ImageFormat = "image/png", Transparent = true, WmsStyle = "thin", BackgroundColor = new MgColor("FF00FF80") };
        var rivers = new RasterWmsItem("rivers") { FeatureClassName = "Streets", SpatialContextAssociation = "Default" };
        // Both items share the class name Streets, so with true passed they become two Layer
        // elements under one RasterDefinition and one complexType in the schema, and the settings
        // of roads appear once on that definition.
        doc.AddOverrideInfo(new List<RasterWmsItem> { roads, rivers }, true);

        var xml = Load(doc.ToXML());
        var ns = Names(xml, "http://fdowms.osgeo.org/schemas");
        var raster = xml.SelectSingleNode("fdo:DataStore/mapping:SchemaMapping[@name='WMSLayers']/mapping:complexType/mapping:RasterDefinition", ns);
        Assert.Equal("0x00FF80", raster.SelectSingleNode("mapping:BackgroundColor", ns).InnerText);
        Assert.Equal("true", raster.SelectSingleNode("mapping:Transparent", ns).InnerText);
        Assert.Equal(2, raster.SelectNodes("mapping:Layer", ns).Count);
        Assert.Equal("thin", raster.SelectSingleNode("mapping:Layer[@name='roads']/mapping:Style/@name", ns).Value);
        Assert.Equal(1, xml.SelectNodes("fdo:DataStore/xs:schema/xs:complexType", ns).Count);
    }

    [Fact]
    public void OdbcDocumentTurnsCoordinateColumnsIntoAPointGeometry()
    {
        var table = new Class("Wells", "");
        var id = new DataPropertyDefinition("WellId", "") { DataType = DataType.DataType_Int32 };
        table.Properties.Add(id);
        table.IdentityProperties.Add(id);
        foreach (var n in new[] { "Easting", "Northing", "Depth" })
            table.Properties.Add(new DataPropertyDefinition(n, "") { DataType = DataType.DataType_Double });

        var doc = new OdbcConfigDocument();
        // AddOverrideInfo throws before any spatial context exists, and again once one exists but
        // a named column is not in the table.
        Assert.Throws<ArgumentException>(() => doc.AddOverrideInfo("Fdo", table, "Default", "Easting", "Northing", null));
        doc.SpatailContexts.Add(new SpatialContextInfo());
        Assert.Throws<ArgumentException>(() => doc.AddOverrideInfo("Fdo", table, "Default", "Easting", "Missing", null));
        // The class comes back as a feature class whose first two properties are WellId, still the
        // identity, and Geometry; since a z column is given, the geometry has elevation, and the
        // three column names are kept as attributes of its mapping element.
        doc.AddOverrideInfo("Fdo", table, "Default", "Easting", "Northing", "Depth");

        var wells = (FeatureClass)doc.Schemas[0].Classes["Wells"];
        Assert.Equal(new[] { "WellId", "Geometry" }, new[] { wells.Properties[0].Name, wells.Properties[1].Name });
        Assert.Equal("WellId", wells.IdentityProperties[0].Name);
        Assert.True(wells.GeometryProperty.HasElevation);

        var xml = Load(doc.ToXML());
        var ns = Names(xml, "http://fdoodbc.osgeo.org/schemas");
        var geometry = xml.SelectSingleNode("fdo:DataStore/mapping:SchemaMapping/mapping:complexType/mapping:element[@name='Geometry']", ns);
        Assert.Equal(("Easting", "Northing", "Depth"), (geometry.Attributes["xColumnName"].Value, geometry.Attributes["yColumnName"].Value, geometry.Attributes["zColumnName"].Value));
    }
}
