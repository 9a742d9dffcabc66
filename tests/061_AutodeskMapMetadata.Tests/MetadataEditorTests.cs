using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Xunit;

/// <summary>The metadata editor (Windows Forms, under Xvfb) on metadata of the current standard: an edit through its property tree is applied and saved.</summary>
public class MetadataEditorTests
{
    [Fact]
    public void EditInThePropertyTreeIsAppliedAndSaved()
    {
        MetadataService service = MetadataServiceTests.Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            Metadata applied = null;
            editor.EditCommitted += (s, e) => applied = e.Metadata;
            editor.Metadata = metadata;
            editor.InitializeUI();
            editor.Show();
            Application.DoEvents();

            // The identification tab holds the citation's title.
            MetadataTestSupport.All(editor).OfType<TabStrip>().Single().SelectedIndex = System.Array.IndexOf(service.Handler.GetMetadtaTabs(editor.RootNode), "idinfo");
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
            PropertyTreeNode title = MetadataTestSupport.Find(view.RootNode, "title");
            Assert.NotNull(title);
            Assert.Equal("Parcels", title.Value);
            Assert.True(view.CommitValue(title, "Parcels 2024"));
            Button apply = MetadataTestSupport.All(editor).OfType<Button>().Single(b => b.Name == "_btnApply");
            Assert.True(apply.Enabled);
            apply.PerformClick();

            Assert.Same(metadata, applied);
            using (var stream = new MemoryStream())
            {
                service.SerializerMetadata(stream, applied);
                stream.Position = 0;
                Metadata saved = service.DeserializerMetadata(stream);
                Assert.Equal("Parcels 2024", saved.Content.SelectSingleNode("idinfo/citation/citeinfo/title").InnerText);
            }
        }
    }
}
