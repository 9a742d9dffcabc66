using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Xunit;

/// <summary>The ISO 19139 handler (123) as the metadata service loads it from the configuration's ISO19139 profile.</summary>
public class ISO19139HandlerTests
{
    const string Gmd = "http://www.isotc211.org/2005/gmd";

    static string Text(XmlElement root, string path)
    {
        XmlElement e = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(path, root);
        return e == null ? null : e.InnerText;
    }

    [Fact]
    public void DocumentIsReadCompactUpdatedFromVariablesAndSavedWithItsWrappers()
    {
        MetadataService service = MetadataTestSupport.Start("ISO19139");
        Assert.Equal("Autodesk.Map.Metadata.ISO19139.ISO19139SpecializationHandler", service.Handler.GetType().FullName);
        Assert.Equal(new[] { "general", "identificationInfo", "dataQualityInfo", "referenceSystemInfo", "distributionInfo" }, service.Handler.GetMetadtaTabs(null));

        Metadata metadata;
        using (Stream file = File.OpenRead(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "samples", "parcels.xml")))
            metadata = service.DeserializerMetadata(file);
        // Read: the class and value wrappers are gone, a code list's value moves onto its property.
        Assert.Equal("Parcels", metadata.Content.SelectSingleNode("*[local-name()='identificationInfo']/*[local-name()='citation']/*/*[local-name()='title']").InnerXml);
        Assert.Equal("pointOfContact", ((XmlElement)metadata.Content.SelectSingleNode("//*[local-name()='role']")).GetAttribute("codeListValue"));
        Assert.True(service.ValidateMetadata(metadata));

        service.ApplyMetadataVariables(metadata, new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels 2024" }, { "AUTOSYNC_WEST_BOUNDING_COORDINATE", "-71.25" }, { "AUTOSYNC_FORMAT_NAME", "SDF" } }, true);
        Assert.Equal("Parcels 2024", Text(metadata.Content, "MD_Metadata/identificationInfo/citation/CI_Citation/title"));
        Assert.Equal("-71.250000", Text(metadata.Content, "MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/westBoundLongitude"));
        Assert.Equal("ISO 19139", Text(metadata.Content, "MD_Metadata/metadataStandardName"));
        // Variables the resource does not give remove their elements (the abstract).
        Assert.Null(Text(metadata.Content, "MD_Metadata/identificationInfo/abstract"));

        using (var stream = new MemoryStream())
        {
            service.SerializerMetadata(stream, metadata);
            stream.Position = 0;
            XmlDocument saved = new XmlDocument();
            saved.Load(stream);
            var ns = new XmlNamespaceManager(saved.NameTable);
            ns.AddNamespace("gmd", Gmd);
            Assert.Equal("Parcels 2024", saved.SelectSingleNode("/gmd:MD_Metadata/gmd:identificationInfo/gmd:MD_DataIdentification/gmd:citation/gmd:CI_Citation/gmd:title/gmd:CharacterString", ns).InnerText);
            Assert.Equal("SDF", saved.SelectSingleNode("//gmd:distributionInfo/gmd:MD_Distribution/gmd:distributionFormat/gmd:MD_Format/gmd:name/gmd:CharacterString", ns).InnerText);
            Assert.Equal("pointOfContact", ((XmlElement)saved.SelectSingleNode("//gmd:role/gmd:CI_RoleCode", ns)).GetAttribute("codeListValue"));
            stream.Position = 0;
            Assert.Equal(metadata.Content.OuterXml, service.DeserializerMetadata(stream).Content.OuterXml);
        }

        // The editor's identification tab shows the compact elements as rows.
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            editor.InitializeUI();
            editor.Show();
            Application.DoEvents();
            MetadataTestSupport.All(editor).OfType<TabStrip>().Single().SelectedIndex = 1;
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
            Assert.Equal("Parcels 2024", MetadataTestSupport.Find(view.RootNode, "title").Value);
        }

        // Another standard's document is refused.
        Metadata fgdc = service.GetHandler("FGDC").CreateEmptyMetadata();
        Assert.False(service.ValidateMetadata(fgdc));
    }
}
