/*
 * Covers FeatureSource the same way as the other resource models: a full source with parameters,
 * spatial context, long transaction, a joined extension and extended data must parse, serialize
 * back to the same inner XML and clone deeply. The change test checks that ModelChanged reports
 * the changed object and that a replaced collection no longer reports. Malformed text must fail
 * with the exception type asserted for each case.
 */
using System;
using System.Xml;
using Autodesk.Gis.ObjectModels.FeatureSource;
using Xunit;

public class FeatureSourceTests
{
    // An SDF source with a spatial context and an extension joining a second source.
    const string Body =
        "<Provider>OSGeo.SDF</Provider><Parameter><Name>File</Name><Value>%MG_DATA_FILE_PATH%parcels.sdf</Value></Parameter>" +
        "<Parameter><Name>ReadOnly</Name><Value>False</Value></Parameter>" +
        "<SupplementalSpatialContextInfo><Name>Default</Name><CoordinateSystem>LL84</CoordinateSystem></SupplementalSpatialContextInfo>" +
        "<LongTransaction>Root</LongTransaction>" +
        "<Extension><CalculatedProperty><Name>Half</Name><Expression>AREA / 2</Expression></CalculatedProperty>" +
        "<AttributeRelate><RelateProperty><FeatureClassProperty>ID</FeatureClassProperty><AttributeClassProperty>PID</AttributeClassProperty></RelateProperty>" +
        "<AttributeClass>Owners:Owner</AttributeClass><ResourceId>Library://Owners.FeatureSource</ResourceId><Name>Own</Name><RelateType>Inner</RelateType><ForceOneToOne>false</ForceOneToOne></AttributeRelate>" +
        "<AttributeRelate><AttributeClass>Tax:Bill</AttributeClass><ResourceId>Library://Tax.FeatureSource</ResourceId><Name>Tax</Name><AttributeNameDelimiter>_</AttributeNameDelimiter></AttributeRelate>" +
        "<Name>Joined</Name><FeatureClass>Parcels:Parcel</FeatureClass></Extension>" +
        "<ExtendedData1><Cache size=\"5\" /></ExtendedData1>";

    static XmlElement Root(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        return doc.DocumentElement;
    }

    [Fact]
    public void LoadsSavesAndClonesASource()
    {
        var source = new FeatureSource("<FeatureSource version=\"1.0.0\">" + Body + "</FeatureSource>");
        string saved = source.Serialize(false);

        var root = Root(saved);
        // The version attribute given on input comes back on the root.
        Assert.Equal("1.0.0", root.GetAttribute("version"));
        // Everything else, including the second relate's delimiter and the Cache element under
        // ExtendedData1, must come back in the same order.
        Assert.Equal(Root("<FeatureSource>" + Body + "</FeatureSource>").InnerXml, root.InnerXml);

        var copy = (FeatureSource)source.Clone();
        // Extensions are copied, not shared.
        Assert.NotSame(source.Extensions[0], copy.Extensions[0]);
        Assert.Equal(saved, copy.Serialize(false));
    }

    [Fact]
    public void WritesTheParametersACallerAdds()
    {
        // As the platform helpers build a source for a provider.
        var source = new FeatureSource();
        source.Provider = "OSGeo.SDF";
        source.Parameters = new NameValuePairCollection();
        source.Parameters.Add(new NameValuePair { Name = "File", Value = "a.sdf" });

        // A source built entirely in code, with a new parameter collection, must serialize to text
        // the constructor reads back.
        var read = new FeatureSource(source.Serialize(true));
        Assert.Equal("OSGeo.SDF", read.Provider);
        Assert.Equal("a.sdf", Assert.Single(read.Parameters).Value);
    }

    [Fact]
    public void ChangesReachTheSourceOnlyThroughItsCurrentCollections()
    {
        var source = new FeatureSource("<FeatureSource>" + Body + "</FeatureSource>");
        object sender = null;
        source.ModelChanged += (s, e) => sender = s;

        var relate = source.Extensions[0].AttributeRelates[1];
        relate.RelateType = RelateTypeEnum.RightOuter;
        // Changing the second relate reports that relate as sender.
        Assert.Same(relate, sender);

        var old = source.Parameters;
        source.Parameters = new NameValuePairCollection();
        // sender is cleared so only events after the replacement count: the old collection and an
        // item added to it are detached and must raise nothing.
        sender = null;
        var added = new NameValuePair();
        old.Add(added);
        added.Value = "x";
        Assert.Null(sender);
    }

    [Fact]
    public void RejectsTextItCannotRead()
    {
        var e = Assert.Throws<Exception>(() => new FeatureSource("<?xml version=\"1.0\"?><DrawingSource />"));
        Assert.Equal("Could not find FeatureSource element in XML string.", e.Message);
        // Lower-case "inner" is not a RelateType name and gives ArgumentException.
        Assert.Throws<ArgumentException>(() => new FeatureSource(Body.Replace("Inner", "inner").Insert(0, "<FeatureSource>") + "</FeatureSource>"));
        // ForceOneToOne "0" gives FormatException; the ReadOnly parameter's "False" is untouched
        // because the replace is case-sensitive.
        Assert.Throws<FormatException>(() => new FeatureSource(Body.Replace(">false<", ">0<").Insert(0, "<FeatureSource>") + "</FeatureSource>"));
    }
}
