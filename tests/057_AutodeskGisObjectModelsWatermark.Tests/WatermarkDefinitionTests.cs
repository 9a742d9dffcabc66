/*
 * Checks WatermarkDefinition on a tiled and a once-placed sample: each must parse, serialize with
 * version 2.3.0 and the same inner XML, and clone deeply. It also checks that edits report through
 * ModelChanged only while the edited object is still attached, and which exception malformed text
 * raises.
 */
using System;
using System.Xml;
using Autodesk.Gis.ObjectModels.WatermarkDefinition;
using Xunit;

public class WatermarkDefinitionTests
{
    // A tiled watermark showing a compound symbol.
    const string Tiled =
        "<WatermarkDefinition><Content><CompoundSymbolDefinition><Name>Stamp</Name><SimpleSymbol><ResourceId>Library://Stamp.SymbolDefinition</ResourceId><RenderingPass>1</RenderingPass></SimpleSymbol></CompoundSymbolDefinition></Content>" +
        "<Appearance><Transparency>50</Transparency><Rotation>30.5</Rotation></Appearance>" +
        "<Position><TilePosition><TileWidth>200</TileWidth><TileHeight>150</TileHeight>" +
        "<HorizontalPosition><Offset>5</Offset><Unit>Pixels</Unit><Alignment>Left</Alignment></HorizontalPosition>" +
        "<VerticalPosition><Offset>-2.5</Offset><Unit>Points</Unit><Alignment>Bottom</Alignment></VerticalPosition></TilePosition></Position>" +
        "<ExtendedData1><Note>n</Note></ExtendedData1></WatermarkDefinition>";

    // A watermark placed once, showing a simple symbol.
    const string Placed =
        "<WatermarkDefinition><Content><SimpleSymbolDefinition><Name>Draft</Name><Graphics><Text><Content>'DRAFT'</Content></Text></Graphics></SimpleSymbolDefinition></Content>" +
        "<Appearance /><Position><XYPosition><XPosition><Offset>0</Offset><Unit>Points</Unit><Alignment>Right</Alignment></XPosition>" +
        "<YPosition><Offset>0</Offset><Unit>Inches</Unit><Alignment>Top</Alignment></YPosition></XYPosition></Position></WatermarkDefinition>";

    static XmlElement Root(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        return doc.DocumentElement;
    }

    [Theory]
    [InlineData(Tiled)]
    [InlineData(Placed)]
    public void LoadsSavesAndClonesADefinition(string xml)
    {
        var definition = new WatermarkDefinition(xml);
        string saved = definition.Serialize(false);

        var root = Root(saved);
        // The samples carry no version, so 2.3.0 is supplied on writing.
        Assert.Equal("2.3.0", root.GetAttribute("version"));
        // Tiled and XY positions, the empty Appearance and the ExtendedData1 note all round-trip
        // unchanged.
        Assert.Equal(Root(xml).InnerXml, root.InnerXml);

        var copy = (WatermarkDefinition)definition.Clone();
        Assert.NotSame(definition.Position, copy.Position);
        Assert.Equal(saved, copy.Serialize(false));
    }

    [Fact]
    public void ChangesReachTheDefinitionOnlyFromItsCurrentChildren()
    {
        var definition = new WatermarkDefinition(Tiled);
        object sender = null;
        definition.ModelChanged += (s, e) => sender = s;

        // Position.Position holds the concrete placement; for the Tiled sample it is a
        // TilePosition.
        var tile = (TilePosition)definition.Position.Position;
        tile.HorizontalPosition.Offset = 7;
        Assert.Same(tile.HorizontalPosition, sender);

        // After Position is replaced, the old tile no longer reports to the definition.
        definition.Position = new Position2();
        sender = null;
        tile.TileWidth = 10;
        Assert.Null(sender);
    }

    [Fact]
    public void RejectsTextItCannotRead()
    {
        var e = Assert.Throws<Exception>(() => new WatermarkDefinition("<LayerDefinition />"));
        Assert.Equal("Could not find WatermarkDefinition element in XML string.", e.Message);
        // Unit values are case-sensitive: "pixels" gives ArgumentException.
        Assert.Throws<ArgumentException>(() => new WatermarkDefinition(Tiled.Replace("<Unit>Pixels</Unit>", "<Unit>pixels</Unit>")));
        // An empty TileWidth is not a number and gives FormatException.
        Assert.Throws<FormatException>(() => new WatermarkDefinition(Tiled.Replace("<TileWidth>200</TileWidth>", "<TileWidth />")));
    }
}
