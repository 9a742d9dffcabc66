/*
 * Checks the layer definition object model: reading XML into a LayerDefinition, writing it back
 * with Serialize, deep copying with Clone, change notification and rejecting bad input. The tests
 * load the vector, grid and drawing layer texts held in Sample, and Root parses a string and
 * returns its document element for XPath checks. A handler on the root's ModelChanged receives the
 * object that changed, even several levels down. Numbers are read and written with a dot whatever
 * the thread culture.
 */
using System;
using System.Globalization;
using System.Threading;
using System.Xml;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Xunit;

public class LayerDefinitionTests
{
    static XmlElement Root(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        return doc.DocumentElement;
    }

    /// <summary>
    /// Runs once for each layer kind; attribute arguments must be compile-time constants, so the
    /// Sample members are constants.
    /// </summary>
    [Theory]
    [InlineData(Sample.Vector)]
    [InlineData(Sample.Grid)]
    [InlineData(Sample.Drawing)]
    public void LoadsSavesAndClonesEachLayerKind(string xml)
    {
        var layer = new LayerDefinition(xml);
        string saved = layer.Serialize(false);

        var root = Root(saved);
        // Serialize puts the version and schema location on the root, while everything inside the
        // root must match the input exactly.
        Assert.Equal("2.3.0", root.GetAttribute("version"));
        Assert.Equal("LayerDefinition-2.3.0.xsd", root.GetAttribute("noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance"));
        Assert.Equal(Root(xml).InnerXml, root.InnerXml);

        var copy = (LayerDefinition)layer.Clone();
        // Clone copies the inner definition rather than sharing it, yet writes the same text.
        Assert.NotSame(layer.BaseLayerDefinition, copy.BaseLayerDefinition);
        Assert.Equal(saved, copy.Serialize(false));
    }

    [Fact]
    public void SymbolInstanceLeavesUnspecifiedContextsOut()
    {
        var layer = new LayerDefinition(Sample.Vector);
        var vector = (VectorLayerDefinition)layer.BaseLayerDefinition;
        // Index 3 of the first scale range's styles is expected to be the composite style; the
        // cast throws InvalidCastException if Sample.Vector orders them otherwise.
        var composite = (CompositeTypeStyle)vector.VectorScaleRanges[0].FeatureTypeStyles[3];
        var instance = composite.CompositeRules[0].CompositeSymbolization.SymbolInstances[0];
        Assert.Equal(UsageContextType.Point, instance.UsageContext);

        // Unspecified contexts are left out of ToXml entirely, while the other children, such as
        // ScaleX and the symbol's graphics, are still written.
        instance.UsageContext = UsageContextType.Unspecified;
        instance.GeometryContext = GeometryContextType.Unspecified;
        var written = Root(instance.ToXml());
        Assert.Null(written.SelectSingleNode("UsageContext"));
        Assert.Null(written.SelectSingleNode("GeometryContext"));
        Assert.Equal("2.0", written.SelectSingleNode("ScaleX").InnerText);
        Assert.NotNull(written.SelectSingleNode("SimpleSymbolDefinition/Graphics/Path"));
    }

    [Fact]
    public void ChangesDeepInTheTreeReachTheRoot()
    {
        var layer = new LayerDefinition(Sample.Vector);
        object sender = null;
        layer.ModelChanged += (s, e) => sender = s;

        var vector = (VectorLayerDefinition)layer.BaseLayerDefinition;
        var line = (LineTypeStyle)vector.VectorScaleRanges[0].FeatureTypeStyles[1];
        var stroke = line.LineRules[0].LineSymbolization2Ds[1];
        // The handler keeps only the latest sender, so after each change it must be the very
        // object that was changed, not the layer.
        stroke.Color = "ff00ff00";
        Assert.Same(stroke, sender);

        var watermark = vector.Watermarks.Watermarks[0];
        watermark.Name = "Final";
        Assert.Same(watermark, sender);
    }

    [Fact]
    public void NumbersAreWrittenTheSameUnderAnyCulture()
    {
        var old = Thread.CurrentThread.CurrentCulture;
        // German culture uses a comma as the decimal separator, so reading 0.75 and writing
        // <Opacity>0.75</Opacity> show that both directions ignore it; the finally block restores
        // the culture for later tests on this thread.
        Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
        try
        {
            var layer = new LayerDefinition(Sample.Drawing);
            Assert.Equal(0.75, layer.BaseLayerDefinition.Opacity);
            Assert.Contains("<Opacity>0.75</Opacity>", layer.Serialize(false));
        }
        finally
        {
            Thread.CurrentThread.CurrentCulture = old;
        }
    }

    [Fact]
    public void RejectsTextItCannotRead()
    {
        // Each kind of bad input has its own exception: no LayerDefinition root gives a plain
        // Exception with this message, unclosed XML an XmlException, the FeatureNameType value
        // Class an ArgumentException, and a non-numeric Opacity a FormatException.
        var e = Assert.Throws<Exception>(() => new LayerDefinition("<FeatureSource />"));
        Assert.Equal("Could not find LayerDefinition element in XML string.", e.Message);
        Assert.Throws<XmlException>(() => new LayerDefinition("<LayerDefinition>"));
        Assert.Throws<ArgumentException>(() => new LayerDefinition(
            "<LayerDefinition><VectorLayerDefinition><FeatureNameType>Class</FeatureNameType></VectorLayerDefinition></LayerDefinition>"));
        Assert.Throws<FormatException>(() => new LayerDefinition(
            "<LayerDefinition><GridLayerDefinition><Opacity>half</Opacity></GridLayerDefinition></LayerDefinition>"));
    }
}
