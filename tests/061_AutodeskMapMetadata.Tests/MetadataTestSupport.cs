using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Xunit;

/// <summary>What the metadata tests share (compiled into each handler's tests): the service started on this folder, controls and nodes found by name.</summary>
static class MetadataTestSupport
{
    // The test assembly's folder (a runner without a test domain has its own as the domain's base).
    static string Install { get { return Path.GetDirectoryName(typeof(MetadataTestSupport).Assembly.Location) + Path.DirectorySeparatorChar; } }

    /// <summary>
    /// Points the service at the installation (the test folder: handlers, Support/Metadata) and a new user folder, whose
    /// configuration file is given or absent, and makes the given profile current.
    /// </summary>
    internal static MetadataService Start(string standard, string userConfiguration = null)
    {
        string user = Path.Combine(Path.GetTempPath(), "metadata-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        Directory.CreateDirectory(user);
        MetadataConstants.METADATA_CONFIGURATION_PATH = Install;
        MetadataConstants.METADATA_DEFAULT_CONFIGURATION_FILE_NEW = Path.Combine(Install, "Support", "Metadata", "MetadataConfig.xml");
        MetadataConstants.METADATA_CONFIGURATION_FILE = user + "MetadataConfiguration.xml";
        MetadataConstants.METADATA_CONFIGURATION_FILE_NEW = user + "MetadataConfig.xml";
        MetadataConstants.METADATA_BACKUP_DIRECTORY = user;
        MetadataConstants.METADATA_TEMPLATE_DIRECTORY = user + "Template" + Path.DirectorySeparatorChar;
        if (userConfiguration != null) File.WriteAllText(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW, userConfiguration);
        MetadataService service = MetadataService.Instance;
        Assert.True(service.Initialize(true));
        Assert.Equal("FGDC", service.Standard); // the shipped configuration's current profile
        service.Standard = standard;
        return service;
    }

    internal static IEnumerable<Control> All(Control c) { return new[] { c }.Concat(c.Controls.Cast<Control>().SelectMany(All)); }

    /// <summary>
    /// What a user of the shown window cannot see or reach: a visible control outside its container's client area (a
    /// scrolling one's scrolled area), two visible sibling controls overlapping, a button, check box or label without text
    /// (a label one or two pixels high is a rule). Empty when every control is placed, readable and reachable.
    /// </summary>
    internal static string Misplaced(Control window)
    {
        Application.DoEvents();
        var faults = new List<string>();
        foreach (Control c in All(window).Where(c => c.Visible && c != window))
        {
            var scrolling = c.Parent as ScrollableControl;
            Rectangle area = scrolling != null && scrolling.AutoScroll ? scrolling.DisplayRectangle : c.Parent.ClientRectangle;
            if (!area.Contains(c.Bounds))
                faults.Add(c.Name + " " + c.Bounds + " outside " + c.Parent.Name + " " + area);
            if ((c is ButtonBase || c is Label && c.Height > 2) && c.Text.Trim().Length == 0)
                faults.Add(c.Name + " " + c.GetType().Name + " without text");
            faults.AddRange(c.Parent.Controls.Cast<Control>().Where(o => o.Visible && c.Parent.Controls.IndexOf(o) > c.Parent.Controls.IndexOf(c) && o.Bounds.IntersectsWith(c.Bounds))
                .Select(o => c.Name + " " + c.Bounds + " overlaps " + o.Name + " " + o.Bounds));
        }
        return string.Join("\n", faults);
    }

    internal static PropertyTreeNode Find(PropertyTreeNode node, string name)
    {
        if (node.Name == name) return node;
        foreach (PropertyTreeNode child in node.Nodes)
        {
            PropertyTreeNode found = Find(child, name);
            if (found != null) return found;
        }
        return null;
    }
}
