/*
 * Resolves workflow text by id through LocalizedStrings and through property attributes that
 * TypeDescriptor exposes as a PropertyDescriptor's display name, description and category. A
 * recorded id yields its text, a missing id leaves the description null, and the display name
 * falls back to the id itself.
 */
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Xunit;

public class WorkflowStringsTests
{
    // Declared as the workflow activities declare their properties.
    class Activity
    {
        [MapWorkflowDisplayName("SourceFeatureClass"), MapWorkflowDescription("TypeOfOverlay"), MapCategory("Required Input Parameters")]
        public string Source { get; set; }

        /// <summary>
        /// The output attribute's display name is a placeholder pattern, not a plain label.
        /// </summary>
        [MapWorkflowOutputDisplayName("OverlayLayerPattern")]
        public string Output { get; set; }

        /// <summary>
        /// Both attributes name an id with no recorded text, and the display name is given a null
        /// host.
        /// </summary>
        [MapWorkflowDescription("NoSuchId"), LocalizedDisplayName("NoSuchId", null)]
        public string Unknown { get; set; }
    }

    /// <summary>
    /// PropertyDescriptorCollection's indexer returns null for a name the type does not declare.
    /// </summary>
    static PropertyDescriptor Property(string name)
    {
        return TypeDescriptor.GetProperties(typeof(Activity))[name];
    }

    [Fact]
    public void LooksUpTheRecordedText()
    {
        Assert.Equal("{0}:{1} [{2}]", LocalizedStrings.GetString("OverlayFeatureClassPattern"));
    }

    [Fact]
    public void AttributesShowTheLookedUpText()
    {
        PropertyDescriptor source = Property("Source");
        Assert.Equal("SourceFeatureClass", source.DisplayName);
        Assert.Equal("TypeOfOverlay", source.Description);
        Assert.Equal("Required Input Parameters", source.Category);
        // The pattern id resolves to its recorded text with two placeholders.
        Assert.Equal("{0} [{1}]", Property("Output").DisplayName);
    }

    [Fact]
    public void MissingIdsGiveNullAndANullHostGivesTheId()
    {
        // A missing id gives a null description, while the display name still shows the raw id.
        PropertyDescriptor unknown = Property("Unknown");
        Assert.Null(unknown.Description);
        Assert.Equal("NoSuchId", unknown.DisplayName);
    }
}
