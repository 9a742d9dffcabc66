/*
 * Round-trips DrawingSource XML through parsing, Serialize and Clone, and checks change events,
 * culture-independent numbers and the errors for unreadable text. Root parses serialized text into
 * an element so tests compare inner XML instead of raw strings, which keeps them free of
 * declaration and attribute formatting.
 */
using System;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Threading;
using System.Xml;
using Autodesk.Gis.ObjectModels.DrawingSource;
using Xunit;

public class DrawingSourceTests
{
    // Two sheets of a plan in a local coordinate space.
    const string Body =
        "<SourceName>Library://Plan.DrawingSource/plan.dwf</SourceName><CoordinateSpace>LOCAL_CS[\"Non-Earth (Meter)\"]</CoordinateSpace>" +
        "<Sheet><Name>A1</Name><Extent><MinX>-1.5</MinX><MinY>0</MinY><MaxX>10.25</MaxX><MaxY>20</MaxY></Extent></Sheet>" +
        "<Sheet><Name>A2</Name><Extent><MinX>0</MinX><MinY>0</MinY><MaxX>1</MaxX><MaxY>1</MaxY></Extent></Sheet>";

    static XmlElement Root(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        return doc.DocumentElement;
    }

    [Fact]
    public void LoadsSavesAndClonesASource()
    {
        // A declaration and a comment before the root are accepted; they are not part of the
        // compared inner XML.
        var source = new DrawingSource("<?xml version=\"1.0\"?><!-- plan --><DrawingSource>" + Body + "</DrawingSource>");
        string saved = source.Serialize(true);

        var root = Root(saved);
        // With Serialize(true) the root carries the xsi schema location "DrawingSource-1.0.0.xsd".
        Assert.Equal("DrawingSource-1.0.0.xsd", root.GetAttribute("noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance"));
        // Element order and number text survive as given, such as -1.5 and 10.25 in sheet A1.
        Assert.Equal(Root("<DrawingSource>" + Body + "</DrawingSource>").InnerXml, root.InnerXml);

        var copy = (DrawingSource)source.Clone();
        // The clone holds its own sheets, yet serializes to identical text.
        Assert.NotSame(source.Sheets[0], copy.Sheets[0]);
        Assert.Equal(saved, copy.Serialize(true));
    }

    [Fact]
    public void TheDefaultCoordinateSpaceIsLeftOutAndComesBack()
    {
        var source = new DrawingSource("<DrawingSource><SourceName>a.dwf</SourceName></DrawingSource>");
        string saved = source.Serialize(false);

        // A source read without CoordinateSpace writes none, and reading that output back gives a
        // GEOGCS LL84 value.
        Assert.Null(Root(saved).SelectSingleNode("CoordinateSpace"));
        Assert.StartsWith("GEOGCS[\"LL84\"", new DrawingSource(saved).CoordinateSpace);
    }

    [Fact]
    public void SheetChangesReachTheSource()
    {
        var source = new DrawingSource("<DrawingSource>" + Body + "</DrawingSource>");
        object sender = null;
        source.ModelChanged += (s, e) => sender = s;

        source.Sheets[1].Extent.MaxX = 3;
        // The sender is the innermost object changed: the extent, then the Sheets collection on
        // Add, then the added sheet itself once it belongs to the source.
        Assert.Same(source.Sheets[1].Extent, sender);

        var sheet = new Sheet();
        source.Sheets.Add(sheet);
        Assert.Same(source.Sheets, sender);
        sheet.Name = "A3";
        Assert.Same(sheet, sender);
    }

    [Fact]
    public void NumbersAreWrittenTheSameUnderAnyCulture()
    {
        var old = Thread.CurrentThread.CurrentCulture;
        Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
        try
        {
            var source = new DrawingSource("<DrawingSource>" + Body + "</DrawingSource>");
            Assert.Equal(10.25, source.Sheets[0].Extent.MaxX);
            // Under de-DE, where the decimal separator is a comma, 10.25 must still read as 10.25
            // and be written with a point.
            Assert.Contains("<MaxX>10.25</MaxX>", source.Serialize(false));
        }
        finally
        {
            Thread.CurrentThread.CurrentCulture = old;
        }
    }

    [Fact]
    public void RejectsTextItCannotRead()
    {
        // A namespace-prefixed root does not count as the DrawingSource element.
        var e = Assert.Throws<Exception>(() => new DrawingSource("<ds:DrawingSource xmlns:ds=\"urn:x\" />"));
        Assert.Equal("Could not find DrawingSource element in XML string.", e.Message);
        // Non-numeric extent text such as "west" raises FormatException.
        Assert.Throws<FormatException>(() => new DrawingSource("<DrawingSource><Sheet><Extent><MinX>west</MinX></Extent></Sheet></DrawingSource>"));
    }
}
