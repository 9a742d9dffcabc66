using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Map.Catalog;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Metadata;
using CadHost;

/// <summary>What the catalog tests share: the metadata service and the catalog's configuration on a new user folder,
/// a fresh program start, the open viewer and its fields, dialogs answered as a user would.</summary>
static class CatalogTestSupport
{
    internal static readonly string Plugin = typeof(MetadataCatalogExtApp).Assembly.Location;
    internal static readonly string Starter = typeof(AcMapGMSchemaEditorStarter.MyCommands).Assembly.Location;
    internal static string Install { get { return Path.GetDirectoryName(Plugin) + Path.DirectorySeparatorChar; } }
    internal static string User;

    /// <summary>A new user folder for the metadata service and the catalog, as on a first start of the program.</summary>
    internal static void Start()
    {
        User = Path.Combine(Path.GetTempPath(), "catalog-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        Directory.CreateDirectory(User);
        MetadataConstants.METADATA_CONFIGURATION_PATH = Install;
        MetadataConstants.METADATA_DEFAULT_CONFIGURATION_FILE_NEW = Path.Combine(Install, "Support", "Metadata", "MetadataConfig.xml");
        MetadataConstants.METADATA_CONFIGURATION_FILE = User + "MetadataConfiguration.xml";
        MetadataConstants.METADATA_CONFIGURATION_FILE_NEW = User + "MetadataConfig.xml";
        MetadataConstants.METADATA_BACKUP_DIRECTORY = User;
        MetadataConstants.METADATA_TEMPLATE_DIRECTORY = User + "Template" + Path.DirectorySeparatorChar;
        ResourceStorageManager.CONFIGURATION_FILE = User + "ResourceStorageConfiguration.xml";
        MetadataService.Instance.Initialize(true);
        Restart();
    }

    /// <summary>The program started again: the palette is set up on its first showing in a program's life.</summary>
    internal static void Restart()
    {
        typeof(MetadataCatalogExtApp).GetField("bFirstShowing", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, true);
    }

    internal static string Run(string script, params string[] plugins)
    {
        var output = new StringWriter();
        Host.Run(plugins.Length == 0 ? new[] { Plugin } : plugins, new StringReader(script), output);
        return output.ToString();
    }

    internal static string Sample(string name)
    {
        return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples", name));
    }

    internal static IEnumerable<Control> All(Control c) { return new[] { c }.Concat(c.Controls.Cast<Control>().SelectMany(All)); }

    internal static T Field<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
    }

    /// <summary>Acts on the first visible form the finder finds once it shows, then closes it (a palette is hidden).</summary>
    internal static void WhenShown(Func<Form, bool> finder, Action<Form> act)
    {
        var timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && finder(f));
            if (form == null) return;
            timer.Stop();
            try { act(form); }
            finally
            {
                // A form a modal dialog left disabled (Mono does when the dialog ends by hiding) closes once enabled.
                form.Enabled = true;
                if (form.Visible && form.DialogResult == DialogResult.None) form.Close();
            }
        };
        timer.Start();
    }

    /// <summary>Runs the action on the viewer once its palette shows, then hides the palette.</summary>
    internal static void WhenViewerShown(Action<MetadataViewer> act)
    {
        WhenShown(f => All(f).OfType<MetadataViewer>().Any(), f => act(All(f).OfType<MetadataViewer>().Single()));
    }

    internal static TreeNode Node(TreeNodeCollection nodes, params string[] path)
    {
        TreeNode node = null;
        foreach (string name in path)
        {
            node = nodes.Cast<TreeNode>().Single(n => n.Text == name);
            node.Expand();
            nodes = node.Nodes;
        }
        return node;
    }

    internal static string Tree(TreeNodeCollection nodes, string indent = "")
    {
        return string.Concat(nodes.Cast<TreeNode>().Select(n => indent + n.Text + "\n" + Tree(n.Nodes, indent + "  ")));
    }
}
