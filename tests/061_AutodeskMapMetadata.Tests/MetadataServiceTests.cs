/*
 * Exercises the metadata service on the Default profile: creating a document from variables,
 * saving it as a template, creating from that template, serializing and loading back, refusing bad
 * input, and merging an older user configuration. Start points the service at a new temporary user
 * folder each time, and the service writes its templates and configuration there, so assertions
 * can read the user configuration file directly.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Autodesk.Map.Metadata;
using Xunit;

/// <summary>The metadata service as the map add-on uses it: the test folder is the installation (handlers, Support\Metadata), a temporary folder the user's.</summary>
public class MetadataServiceTests
{
    /// <summary>
    /// Profile Default; an optional user configuration is written before Initialize reads it.
    /// </summary>
    internal static MetadataService Start(string userConfiguration = null) { return MetadataTestSupport.Start("Default", userConfiguration); }

    /// <summary>
    /// Paths here start at the document's root element (metadata/...); answers null when the
    /// element is absent.
    /// </summary>
    static string Text(Metadata metadata, string path)
    {
        XmlElement e = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(path, metadata.Content);
        return e == null ? null : e.InnerText;
    }

    [Fact]
    public void CreateFromVariablesSaveAsTemplateAndLoadBack()
    {
        MetadataService service = Start();
        Assert.Equal("Autodesk.Map.Metadata.Default.DefaultSpecializationHandler", service.Handler.GetType().FullName);

        // Each variable fills its field, e.g. the west bounding coordinate string "-71.5" lands in
        // westbc unchanged on this profile.
        var variables = new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" }, { "AUTOSYNC_WEST_BOUNDING_COORDINATE", "-71.5" }, { "AUTOSYNC_ABSTRACT", "Land parcels" } };
        Metadata metadata = service.CreateMetadata(variables);
        Assert.True(service.ValidateMetadata(metadata));
        Assert.Equal("Parcels", Text(metadata, "metadata/idinfo/citation/citeinfo/title"));
        Assert.Equal("-71.5", Text(metadata, "metadata/idinfo/spdom/bounding/westbc"));
        Assert.Equal("Land parcels", Text(metadata, "metadata/idinfo/descript/abstract"));
        Assert.Equal("FGDC Content Standards for Digital Geospatial Metadata", Text(metadata, "metadata/metainfo/metstdn"));

        // Saving a template writes its file and registers it by name in the user configuration.
        MetadataTemplate template = service.CreateMetadataTemplate("Parcels", metadata);
        Assert.True(File.Exists(template.Path));
        Assert.Contains("Name=\"Parcels\"", File.ReadAllText(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW));

        // A template keeps its values; variables applied without forcing refresh only the forced fields (the title).
        Metadata fromTemplate = service.CreateMetadataFromTemplate(template.Path, new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Roads" }, { "AUTOSYNC_ABSTRACT", "Streets" } });
        Assert.Equal("Roads", Text(fromTemplate, "metadata/idinfo/citation/citeinfo/title"));
        Assert.Equal("Land parcels", Text(fromTemplate, "metadata/idinfo/descript/abstract"));

        // Serialize then deserialize must give identical XML, so nothing is lost or reordered on
        // the way.
        using (var stream = new MemoryStream())
        {
            service.SerializerMetadata(stream, fromTemplate);
            stream.Position = 0;
            Metadata loaded = service.DeserializerMetadata(stream);
            Assert.Equal(fromTemplate.Content.OuterXml, loaded.Content.OuterXml);
        }
    }

    [Fact]
    public void LoadingRefusesAnotherStandardsDocument()
    {
        // Three failures: a root element of another standard and unclosed XML are parsing errors,
        // a missing template file throws FileNotFoundException.
        MetadataService service = Start();
        using (var stream = new MemoryStream(System.Text.Encoding.UTF8.GetBytes("<MD_Metadata/>")))
            Assert.Throws<MetadataParsingException>(() => service.DeserializerMetadata(stream));
        using (var stream = new MemoryStream(System.Text.Encoding.UTF8.GetBytes("<metadata>")))
            Assert.Throws<MetadataParsingException>(() => service.DeserializerMetadata(stream));
        Assert.Throws<FileNotFoundException>(() => service.CreateMetadataFromTemplate(Path.Combine(Path.GetTempPath(), "none.xml"), null));
    }

    [Fact]
    public void UserConfigurationOfAnOlderVersionKeepsItsOptionsAndTemplatesOnTheNewDefaults()
    {
        // Version 0 with non-default options and a user template in the FGDC profile.
        string older = "<MetadataConfiguration Version=\"0\" CurrentStandard=\"FGDC\"><AutoUpdate>false</AutoUpdate><AutoGenerate>false</AutoGenerate>"
            + "<LatitudePrecision>3</LatitudePrecision><LongitudePrecision>4</LongitudePrecision>"
            + "<MetadataStandard Name=\"FGDC\"><MetadataProfile Name=\"Default\"><MetadataTemplateSet><MetadataTemplate Name=\"Mine\" Path=\"/tmp/mine.xml\" /></MetadataTemplateSet></MetadataProfile></MetadataStandard>"
            + "</MetadataConfiguration>";
        MetadataService service = Start(older);
        // Loading raises the version to 1 while keeping the old options (AutoGenerate false,
        // precisions 3 and 4) and the template Mine.
        Assert.Equal("1", service.MetadataConfiguration.Version);
        Assert.False(service.MetadataConfiguration.AutoGenerate);
        Assert.Equal(3, service.MetadataConfiguration.LatitudePrecision);
        Assert.Equal(4, service.MetadataConfiguration.LongitudePrecision);
        Assert.True(service.MetadataConfiguration.MetadataStandard[0].MetadataProfile[0].MetadataTemplateSet.Exists("Mine"));
        // The merged configuration is saved, so the next start reads the current version.
        Assert.Contains("Version=\"1\"", File.ReadAllText(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW));
    }
}
