/*
 * Tests of the symbol definition object model: reading a SimpleSymbolDefinition or
 * CompoundSymbolDefinition from an XmlElement, editing it, and writing it back with ToXml. One
 * test checks that an unchanged model, its clone and a single graphic write back character for
 * character. Another makes edits and checks that new and changed elements land in schema order,
 * that removed ones disappear, and how many ModelChanged events are raised. The last checks that a
 * compound symbol keeps its simple symbols in order.
 */
using System.Linq;
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Xunit;

public class SymbolDefinitionTests
{
    /// <summary>
    /// Holds no whitespace between elements, because ToXml output is compared with this string
    /// exactly. The second parameter has no DataType and is expected to read as String.
    /// </summary>
    const string Simple =
        "<SimpleSymbolDefinition><Name>Label</Name><Description></Description>" +
        "<Graphics><Path><Geometry>M -1,0 L 1,0</Geometry><LineColor>%COLOR%</LineColor><LineWeight>0.5</LineWeight></Path>" +
        "<Text><Content>%CONTENT%</Content><FontName>'Arial'</FontName><Height>2.5</Height><Frame><LineColor>ff000000</LineColor></Frame><Markup>'Plain'</Markup></Text>" +
        "<Image><Content>AAEC</Content><SizeX>4</SizeX><SizeY>4</SizeY></Image></Graphics>" +
        "<ResizeBox><SizeX>1</SizeX><SizeY>1</SizeY></ResizeBox>" +
        "<PointUsage><Angle>15</Angle></PointUsage>" +
        "<ParameterDefinition><Parameter><Identifier>COLOR</Identifier><DefaultValue>ff000000</DefaultValue><DataType>LineColor</DataType></Parameter>" +
        "<Parameter><Identifier>CONTENT</Identifier><DefaultValue>'x'</DefaultValue></Parameter></ParameterDefinition>" +
        "<ExtendedData1><Any>kept</Any></ExtendedData1></SimpleSymbolDefinition>";

    /// <summary>
    /// Parses the text and returns the document element, which is what the model constructors take.
    /// </summary>
    static XmlElement Root(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        return doc.DocumentElement;
    }

    [Fact]
    public void ReadsTheModelAndWritesItBackAsRead()
    {
        var symbol = new SimpleSymbolDefinition(Root(Simple));

        Assert.Equal("Label", symbol.Name);
        var graphics = symbol.Graphics.GraphicBases;
        // The three graphics keep their document order and come back as their own typed classes.
        Assert.Equal(new[] { typeof(Path), typeof(Text), typeof(Image) }, graphics.Select(g => g.GetType()));
        // Placeholders such as %COLOR% stay raw text in the model and are not replaced by
        // parameter defaults.
        Assert.Equal("%COLOR%", ((Path)graphics[0]).LineColor);
        Assert.Equal("ff000000", ((Text)graphics[1]).Frame.LineColor);
        Assert.Equal("4", ((Image)graphics[2]).SizeX);
        Assert.Equal("15", symbol.PointUsage.Angle);
        // An element absent from the XML, here LineUsage, reads as null.
        Assert.Null(symbol.LineUsage);
        Assert.Equal(DataType.LineColor, symbol.ParameterDefinition.Parameters[0].DataType);
        Assert.Equal(DataType.String, symbol.ParameterDefinition.Parameters[1].DataType);

        // The unchanged model, and its clone, write back exactly the input, including the empty
        // Description and the ExtendedData1 content.
        Assert.Equal(Simple, symbol.ToXml());
        Assert.Equal(Simple, symbol.Clone().ToXml());
        // A single graphic writes just its own element, with no surrounding Graphics.
        Assert.Equal("<Text><Content>%CONTENT%</Content><FontName>'Arial'</FontName><Height>2.5</Height><Frame><LineColor>ff000000</LineColor></Frame><Markup>'Plain'</Markup></Text>",
            graphics[1].ToXml());
    }

    [Fact]
    public void ChangesGoToTheirPlaceInTheSchemaOrder()
    {
        var symbol = new SimpleSymbolDefinition(Root(Simple));
        int changes = 0;
        // Counts events so the total of the six edits below can be checked at the end.
        symbol.ModelChanged += (s, e) => changes++;

        // Repeat is assigned before AngleControl, yet the written XML puts AngleControl first, so
        // order comes from the schema and not from assignment.
        symbol.LineUsage = new LineUsage { Repeat = "10", AngleControl = "'FromGeometry'" };
        ((Text)symbol.Graphics.GraphicBases[1]).Bold = "true";
        ((Text)symbol.Graphics.GraphicBases[1]).Markup = null;
        // Removes the Image graphic, leaving Path and Text.
        symbol.Graphics.GraphicBases.RemoveAt(2);
        symbol.ParameterDefinition.Parameters.RemoveAt(1);
        // A parameter with no DefaultValue; only Identifier and DataType are checked in the
        // written XML.
        symbol.ParameterDefinition.Parameters.Add(new Parameter { Identifier = "SIZE", DataType = DataType.Real });

        var written = Root(symbol.ToXml());
        // The new LineUsage lands after PointUsage and before ParameterDefinition, not at the end.
        Assert.Equal(new[] { "Name", "Description", "Graphics", "ResizeBox", "PointUsage", "LineUsage", "ParameterDefinition", "ExtendedData1" },
            written.ChildNodes.Cast<XmlElement>().Select(e => e.Name));
        Assert.Equal("<AngleControl>'FromGeometry'</AngleControl><Repeat>10</Repeat>", written["LineUsage"].InnerXml);
        // Bold is written between FontName and Height, and setting Markup to null removed its
        // element.
        Assert.Equal("<Content>%CONTENT%</Content><FontName>'Arial'</FontName><Bold>true</Bold><Height>2.5</Height><Frame><LineColor>ff000000</LineColor></Frame>",
            written["Graphics"]["Text"].InnerXml);
        Assert.Null(written["Graphics"]["Image"]);
        // Skip(1) passes over the COLOR parameter, which is kept, leaving only the added SIZE with
        // DataType Real.
        Assert.Equal("SIZE|Real", string.Join(";", written["ParameterDefinition"].ChildNodes.Cast<XmlElement>().Skip(1)
            .Select(p => p["Identifier"].InnerText + "|" + p["DataType"].InnerText)));
        // Six edits were made, but exactly three events are expected.
        Assert.Equal(3, changes);
    }

    [Fact]
    public void CompoundSymbolHoldsItsSimpleSymbolsInOrder()
    {
        // One simple symbol with an inline SymbolDefinition and a RenderingPass, and one that
        // refers to a definition by ResourceId.
        string xml = "<CompoundSymbolDefinition><Name>Both</Name><SimpleSymbol><SymbolDefinition><Name>A</Name></SymbolDefinition><RenderingPass>1</RenderingPass></SimpleSymbol>" +
            "<SimpleSymbol><ResourceId>Library://B.SymbolDefinition</ResourceId></SimpleSymbol></CompoundSymbolDefinition>";
        var compound = new CompoundSymbolDefinition(Root(xml));
        Assert.Equal("A", compound.SimpleSymbols[0].SimpleSymbolDefinition.Name);
        Assert.Equal("Library://B.SymbolDefinition", compound.SimpleSymbols[1].ResourceId);
        Assert.Equal(xml, compound.Clone().ToXml());

        // Built from scratch: Name is set after a symbol is added, yet it is still written before
        // the SimpleSymbol elements.
        var made = new CompoundSymbolDefinition();
        made.SimpleSymbols.Add(new SimpleSymbol { SimpleSymbolDefinition = new SimpleSymbolDefinition { Name = "C" } });
        made.Name = "New";
        Assert.Equal("<CompoundSymbolDefinition><Name>New</Name><SimpleSymbol><SymbolDefinition><Name>C</Name></SymbolDefinition></SimpleSymbol></CompoundSymbolDefinition>",
            made.ToXml());
    }
}
