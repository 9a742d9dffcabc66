using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using Autodesk.Gis.Map.MapPublish;
using Autodesk.MapGuide.Studio.Site;
using OSGeo.MapGuide;
using Xunit;

public class MapPublishTests
{
    const string Site = "http://localhost/mapguide/mapagent/mapagent.fcgi";
    /// <summary>
    /// The folder of this test assembly, which holds the add-on dll and the samples folder the UI
    /// test reads.
    /// </summary>
    static readonly string Folder = Path.GetDirectoryName(typeof(MapPublishTests).Assembly.Location);
    /// <summary>
    /// A single resource service shared by every test, so resources written by one test stay
    /// visible to the others.
    /// </summary>
    static readonly MgResourceService Repository = (MgResourceService)new MgSiteConnection().CreateService(MgServiceType.ResourceService);

    static void Put(string id, string xml)
    {
        Repository.SetResource(new MgResourceIdentifier(id), new MgByteReader(xml, MgMimeType.Xml), null);
    }

    // The add-on's map: map definition -> layer definition -> feature source (with its SDF data).
    static MgResourceIdentifier MakeMap(string name)
    {
        string fs = "Library://Work/" + name + "/Roads.FeatureSource";
        Put(fs, "<FeatureSource><Provider>OSGeo.SDF</Provider></FeatureSource>");
        // The three bytes are stored as the file "roads.sdf", and the first test checks that the
        // published copy keeps length 3.
        Repository.SetResourceData(new MgResourceIdentifier(fs), "roads.sdf", "File", new MgByteSource(new byte[] { 1, 2, 3 }, 3).GetReader());
        string layer = "Library://Work/" + name + "/Roads.LayerDefinition";
        Put(layer, "<LayerDefinition><VectorLayerDefinition><ResourceId>" + fs + "</ResourceId></VectorLayerDefinition></LayerDefinition>");
        string map = "Library://Work/" + name + "/" + name + ".MapDefinition";
        Put(map, "<MapDefinition><MapLayer><Name>Roads</Name><ResourceId>" + layer + "</ResourceId></MapLayer></MapDefinition>");
        return new MgResourceIdentifier(map);
    }

    [Fact]
    public void PublishingCopiesTheMapItsLayersAndFeatureSourcesIntoTheSiteFolder()
    {
        MapPublisher publisher = MapPublisher.GetMapPublisher();
        publisher.Connect(Site, "author", "");
        var layers = new List<string>();
        // The handler records each published layer id and returns altered XML, which the test then
        // expects to find in the stored layer.
        MapPublisher.LayerToBeAddedEventHandler renameLayer = (url, xml) => { layers.Add(url); return xml.Replace("<LayerDefinition>", "<LayerDefinition version=\"published\">"); };
        publisher.OnLayerToBeAdded += renameLayer;
        try
        {
            var log = new AcMapMgpLog();
            publisher.UploadMap("Library://Published/", PublishingOptions.Overwrite, log, Repository, MakeMap("Town"), "Town");
            string layer = Repository.GetResourceContent(new MgResourceIdentifier("Library://Published/Town/Roads.LayerDefinition")).ToString();
            Assert.Equal(new[] { "Library://Published/Town/Roads.LayerDefinition" }, layers);
            Assert.Contains("version=\"published\"", layer);
            Assert.Contains("<ResourceId>Library://Published/Town/Roads.FeatureSource</ResourceId>", layer);
            Assert.Contains("Library://Published/Town/Roads.LayerDefinition", Repository.GetResourceContent(new MgResourceIdentifier("Library://Published/Town/Town.MapDefinition")).ToString());
            Assert.Equal(3, Repository.GetResourceData(new MgResourceIdentifier("Library://Published/Town/Roads.FeatureSource"), "roads.sdf").GetLength());
            Assert.Equal("Library://Published/Town/Town.MapDefinition", publisher.BrowserTargetResourceId);
            Assert.Equal(3, log.Entries.Length);

            // Published again as a new copy, it goes into a numbered folder beside the first.
            publisher.UploadMap("Library://Published/", PublishingOptions.NewCopy, log, Repository, MakeMap("Town"), "Town");
            // NewCopy finds "Town" already taken, so the second copy goes into "Town (1)".
            Assert.True(Repository.ResourceExists(new MgResourceIdentifier("Library://Published/Town (1)/Town.MapDefinition")));
        }
        finally
        {
            // The handler is detached in finally so it is not left attached when an assertion
            // fails.
            publisher.OnLayerToBeAdded -= renameLayer;
        }
    }

    // Two layers of one name from different folders, each with its own feature source of one name:
    // each gets its own id in the site's folder and keeps pointing at its own source.
    [Fact]
    public void ResourcesOfOneNameFromDifferentFoldersArePublishedApart()
    {
        MgResourceIdentifier map = MakeMap("Port");
        Put("Library://Work/Other/Roads.FeatureSource", "<FeatureSource><Provider>OSGeo.SHP</Provider></FeatureSource>");
        Put("Library://Work/Other/Roads.LayerDefinition", "<LayerDefinition><VectorLayerDefinition><ResourceId>Library://Work/Other/Roads.FeatureSource</ResourceId></VectorLayerDefinition></LayerDefinition>");
        // This overwrites the Port map so that it lists both Roads layers, one from Port and one
        // from Other.
        Put(map.ToString(), "<MapDefinition><MapLayer><Name>Roads</Name><ResourceId>Library://Work/Port/Roads.LayerDefinition</ResourceId></MapLayer>"
            + "<MapLayer><Name>Other roads</Name><ResourceId>Library://Work/Other/Roads.LayerDefinition</ResourceId></MapLayer></MapDefinition>");
        MapPublisher publisher = MapPublisher.GetMapPublisher();
        publisher.Connect(Site, "author", "");
        publisher.UploadMap("Library://Published/", PublishingOptions.Overwrite, new AcMapMgpLog(), Repository, map, "Port");
        string published = Repository.GetResourceContent(new MgResourceIdentifier("Library://Published/Port/Port.MapDefinition")).ToString();
        Assert.Contains("Library://Published/Port/Roads.LayerDefinition", published);
        // The second Roads layer gets the suffix " (1)", and so does its feature source.
        Assert.Contains("Library://Published/Port/Roads (1).LayerDefinition", published);
        Assert.Contains("Library://Published/Port/Roads (1).FeatureSource", Repository.GetResourceContent(new MgResourceIdentifier("Library://Published/Port/Roads (1).LayerDefinition")).ToString());
        // The provider names show that each published source came from its own original: SHP from
        // Other, SDF from Port.
        Assert.Contains("OSGeo.SHP", Repository.GetResourceContent(new MgResourceIdentifier("Library://Published/Port/Roads (1).FeatureSource")).ToString());
        Assert.Contains("OSGeo.SDF", Repository.GetResourceContent(new MgResourceIdentifier("Library://Published/Port/Roads.FeatureSource")).ToString());
    }

    [Fact]
    public void ASiteOnAnotherMachineDoesNotConnect()
    {
        MapPublisher publisher = MapPublisher.GetMapPublisher();
        var error = Assert.Throws<WebException>(() => publisher.Connect("http://mapserver.example.invalid/mapguide", "author", ""));
        Assert.Equal(WebExceptionStatus.ConnectFailure, error.Status);
        // After the failed connect, the publisher reports itself invalid and refuses to browse
        // folders.
        Assert.False(publisher.IsValid());
        Assert.Throws<MapPublishException>(() => publisher.GetFolders("Library://"));
    }

    static T Find<T>(Control parent, string name) where T : Control
    {
        // The search is recursive; a missing name gives null, which fails later at the first use
        // of the control.
        return (T)parent.Controls.Find(name, true).FirstOrDefault();
    }

    /// <summary>The window's buttons and labels show their whole captions inside it, and no two buttons read the same.</summary>
    static void AssertCaptionsShown(Form form)
    {
        // The list is built once and reused for both the layout checks and the duplicate-caption
        // check.
        var captioned = Captioned(form).ToList();
        foreach (Control c in captioned)
        {
            // The measured width of the caption in the control's own font must not exceed the
            // control's width.
            Assert.True(TextRenderer.MeasureText(c.Text, c.Font).Width <= c.Width, form.Name + "." + c.Name + " '" + c.Text + "' " + c.Width);
            // This maps the control's client area to form coordinates through screen coordinates,
            // so controls nested in panels are compared in the same space.
            Rectangle inForm = form.RectangleToClient(c.RectangleToScreen(c.ClientRectangle));
            Assert.True(form.ClientRectangle.Contains(inForm), form.Name + "." + c.Name + " " + inForm + " outside " + form.ClientRectangle);
        }
        var buttons = captioned.OfType<Button>().Select(b => b.Text).ToList();
        // Two buttons with the same caption make the distinct count smaller than the total count.
        Assert.Equal(buttons.Count, buttons.Distinct().Count());
    }

    static IEnumerable<Control> Captioned(Control parent)
    {
        foreach (Control c in parent.Controls)
        {
            // Only visible controls with non-empty text count: any ButtonBase or Label except
            // LinkLabel.
            if (c.Visible && (c is ButtonBase || c is Label) && !(c is LinkLabel) && c.Text.Length > 0) yield return c;
            // The recursion descends into every child, including controls that were not yielded
            // themselves.
            foreach (Control below in Captioned(c)) yield return below;
        }
    }

    // MAPPUBLISHTOMAPGUIDE through CadHost: log in, make a folder, delete a referenced feature source
    // (confirmed), publish the current map (a layer of Bay's roads), close. Each step waits for its
    // window; the clicks that open a modal window are posted.
    [Fact]
    public void MapPublishToMapGuideLogsInBrowsesAndEditsTheSiteLibrary()
    {
        // Harbour supplies the feature source deleted later; Bay supplies the roads layer added to
        // the current map.
        MakeMap("Harbour");
        var roads = new MgResourceIdentifier("Library://Work/Bay/Roads.LayerDefinition");
        MakeMap("Bay");
        string status = null;
        // A step returns false while its window is not ready, which leaves it at the head of the
        // queue to retry on the next idle.
        var steps = new Queue<Func<Form[], bool>>();
        var shown = new List<string>();
        string[] rootNodes = null, workNodes = null;
        steps.Enqueue(forms =>
        {
            Form main = forms.FirstOrDefault(f => f.Name == "FormMapPublish");
            if (main == null) return false;
            // The layer is added only once the main window exists, so the later publish picks it
            // up from the current map.
            Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap().GetLayers().Add(Autodesk.Gis.Map.Platform.AcMapLayer.Create(roads, Repository));
            Find<ComboBox>(main, "comboBoxSite").Text = Site;
            // A direct click would block inside this idle handler until the login dialog closed,
            // so the next step could never run.
            main.BeginInvoke((Action)(() => Find<Button>(main, "buttonLogin").PerformClick()));
            return true;
        });
        steps.Enqueue(forms =>
        {
            Form login = forms.FirstOrDefault(f => f.Name == "FormLogin");
            if (login == null) return false;
            AssertCaptionsShown(login);
            Find<TextBox>(login, "textBox1").Text = "author";
            Find<Button>(login, "buttonOK").PerformClick();
            return true;
        });
        steps.Enqueue(forms =>
        {
            Form main = forms.First(f => f.Name == "FormMapPublish");
            TreeView tree = Find<TreeView>(main, "treeViewLibrary");
            // The tree fills only after a successful login; while it is empty, the step keeps
            // waiting.
            if (tree.Nodes.Count == 0) return false;
            rootNodes = tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
            Find<Button>(main, "buttonNewFolder").PerformClick();
            TreeNode work = tree.Nodes[0].Nodes.Cast<TreeNode>().First(n => n.Text == "Work");
            work.Expand();
            workNodes = work.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
            TreeNode harbour = work.Nodes.Cast<TreeNode>().First(n => n.Text == "Harbour");
            harbour.Expand();
            // Harbour's layer references this feature source, so deleting it should raise the
            // referenced-resource confirmation.
            tree.SelectedNode = harbour.Nodes.Cast<TreeNode>().First(n => n.Text == "Roads.FeatureSource");
            main.BeginInvoke((Action)(() => Find<Button>(main, "buttonDelete").PerformClick()));
            return true;
        });
        steps.Enqueue(forms =>
        {
            Form confirm = forms.FirstOrDefault(f => f.Name == "ConfirmationDialog");
            if (confirm == null) return false;
            // The dialog's Text is kept and later expected to equal
            // "ConfirmationDialog.ReferencedResource".
            shown.Add(confirm.Text);
            AssertCaptionsShown(confirm);
            Find<Button>(confirm, "buttonYes").PerformClick();
            return true;
        });
        steps.Enqueue(forms =>
        {
            Form main = forms.First(f => f.Name == "FormMapPublish");
            main.BeginInvoke((Action)(() => Find<Button>(main, "buttonPublish").PerformClick()));
            return true;
        });
        steps.Enqueue(forms =>
        {
            Form main = forms.First(f => f.Name == "FormMapPublish");
            status = Find<Label>(main, "labelStatus").Text;
            // A window titled "Map Publish" is taken as an error box; its text, read from a
            // private field, becomes the status so the final assertion shows it.
            Form error = forms.FirstOrDefault(f => f.Text == "Map Publish");
            if (error != null)
                status = (string)error.GetType().GetField("msgbox_text", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(error);
            else if (!status.StartsWith("Published "))
                return false;
            error?.Close();
            // Closing the main window ends the command, which lets Host.Run return.
            main.Close();
            return true;
        });
        EventHandler drive = (s, e) =>
        {
            // Only visible forms are offered, so hidden ones cannot satisfy a step.
            Form[] forms = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToArray();
            // Only the head step runs, and it is removed only when it succeeds, so steps run in
            // order and at most one per idle event.
            if (steps.Count > 0 && steps.Peek()(forms)) steps.Dequeue();
        };
        Application.Idle += drive;
        try
        {
            // CadHost loads the add-on and reads the command script from the sample text; its
            // output is thrown away.
            CadHost.Host.Run(new[] { Path.Combine(Folder, "AutodeskGisMapMapPublishUI.dll") }, new StringReader(File.ReadAllText(Path.Combine(Folder, "samples", "MAPPUBLISHTOMAPGUIDE.txt"))), new StringWriter());
        }
        finally
        {
            Application.Idle -= drive;
        }
        // An empty queue shows that every step ran before the command ended.
        Assert.Empty(steps);
        Assert.Contains("Work", rootNodes);
        // A folder shows its own subfolders and documents, not its subfolders' documents.
        Assert.Contains("Harbour", workNodes);
        Assert.DoesNotContain("Roads.FeatureSource", workNodes);
        Assert.True(Repository.ResourceExists(new MgResourceIdentifier("Library://New Folder/")));
        Assert.Equal("ConfirmationDialog.ReferencedResource", shown[0]);
        Assert.False(Repository.ResourceExists(new MgResourceIdentifier("Library://Work/Harbour/Roads.FeatureSource")));
        // The current map's definition, its layer and the layer's feature source are in the site's folder.
        Assert.True(status.StartsWith("Published "), status);
        string map = status.Substring("Published ".Length);
        string published = Repository.GetResourceContent(new MgResourceIdentifier(map)).ToString();
        string layer = map.Substring(0, map.LastIndexOf('/') + 1) + "Roads.LayerDefinition";
        Assert.Contains(layer, published);
        Assert.Contains("Roads.FeatureSource", Repository.GetResourceContent(new MgResourceIdentifier(layer)).ToString());
    }
}
