using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UI.Controls;
using CadHost;
using Xunit;

// The map add-on's task pane command (MAPSURVEYPANEL) creates the panel through its bridge; the test
// works the panel as a user would: its New Data Store dialog refuses a path in a folder that does not
// exist (the error names the folder; no store is made), then makes an SDF survey data store in a
// coordinate system of the catalog and opens it, New Project adds a project to it and New Point Group a
// point group to the project (the tree shows them), the project is renamed in the tree and the data menu's
// Import ASCII reads a point file into the store; the data menu's Import LandXML reads a file into a
// new project, the project's Import ASCII adds a point file's points to it, the data menu's Export
// writes that project (its survey's header with its head of power too) to a LandXML file and its table button shows its points in 008's grid palette; the
// tree's right-clicks give each node its menu, and the project's Import ASCII through the file dialog leaves
// no progress window; then, on the command line, a point is made in the first project (MAPSURVEYCREATEPOINT) and the view
// zoomed to it (MAPSURVEYZOOMTOPROJECT); the first project's point group's menu makes a point (Create New Point, shown in
// 008's view of the group) and starts a COGO point, the project's Properties stores a value typed in its dialog, Tools >
// Input runs during a command and without one, and the group's Delete All Points deletes its points; last the store
// (whose groups hold points) is disconnected and opened again, and the panel's Zoom To on the file's point group
// centres the drawing (in LL84) on its point.
public class SurveyPanelTests
{
    static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x))); }
    static T Field<T>(object o, string name) { return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o); }
    static IEnumerable<TreeNode> Nodes(TreeNodeCollection nodes) { return nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(Nodes(n.Nodes))); }

    static string Store(string file) { return "fsd://" + Path.GetFileNameWithoutExtension(file); }

    /// <summary>The command lines; a line STEP runs the next step (the user's work in the pane, whose commands run
    /// after it) and is read as an empty line.</summary>
    class Script : TextReader
    {
        readonly Queue<Action> steps;
        readonly Queue<string> lines;
        public Script(Action[] steps, params string[] lines) { this.steps = new Queue<Action>(steps); this.lines = new Queue<string>(lines); }
        public override string ReadLine()
        {
            if (lines.Count > 0 && lines.Peek() == "CLOSEPANE")
            {
                lines.Dequeue();
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                    form.Close();
            }
            if (lines.Count > 0 && lines.Peek() == "STEP")
            {
                lines.Dequeue();
                steps.Dequeue()();
                return "";
            }
            return lines.Count == 0 ? null : lines.Dequeue();
        }
    }

    [Fact]
    public void ANewDataStoreGetsProjectsGroupsImportedFilesAndAPointZoomedTo()
    {
        string dir = Path.Combine(Path.GetTempPath(), "panel" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        string file = Path.Combine(dir, "site.sdf"), missing = Path.Combine(dir, "missing"), xml = Path.Combine(dir, "in.xml"), csv = Path.Combine(dir, "in.csv"), store = Path.Combine(dir, "store.csv"), ascii = csv, export = Path.Combine(dir, "out.xml");
        File.WriteAllText(xml, "<?xml version=\"1.0\"?><LandXML xmlns=\"http://www.landxml.org/schema/LandXML-1.2\" version=\"1.2\" date=\"2026-12-15\" time=\"08:00:00\">"
            + "<Units><Metric linearUnit=\"meter\" areaUnit=\"squareMeter\" volumeUnit=\"cubicMeter\" angularUnit=\"decimal degrees\" /></Units>"
            + "<CoordinateSystem name=\"UTM84-32N\" epsgCode=\"32632\" /><Project name=\"Site\" />"
            + "<CgPoints name=\"Control\"><CgPoint name=\"1\" code=\"CP\">5500130 500210 99</CgPoint></CgPoints>"
            + "<Survey><SurveyHeader name=\"Field\"><HeadOfPower name=\"Crown\" /></SurveyHeader><CgPoints name=\"Shots\" /></Survey></LandXML>");
        File.WriteAllText(csv, "1,5500140,500220,100,TREE\n2,5500150,500230,101,CP\n");
        File.WriteAllText(store, "11,5500160,500240,102,FENCE\n12,5500170,500250,103,FENCE\n");
        SurveyManagerPanel panel = null;
        string[] points = null, shown = null;
        var menus = new List<string>();
        bool browse = false, pickerKept = false, accepted = false;
        var seen = new HashSet<Form>();
        EventHandler drive = (s, e) =>
        {
            foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Modal && seen.Add(f)).ToList())
            {
                switch (dialog.GetType().Name)
                {
                    case "NewDataStoreUI":
                        Field<ComboBox>(dialog, "cboCoordSys").Text = "UTM84-32N";
                        // First a path in a folder that does not exist: the error is shown, the dialog stays open.
                        Field<TextBox>(dialog, "txtFileLocation").Text = Path.Combine(missing, "site.sdf");
                        Field<Button>(dialog, "btnOk").PerformClick();
                        Field<TextBox>(dialog, "txtFileLocation").Text = file;
                        Field<Button>(dialog, "btnOk").PerformClick();
                        break;
                    case "OpenFileDetailDialog":
                        ((Autodesk.Gis.Map.Shared.Controls.CommonFileDetailDialog)dialog).FileName = browse ? ascii : dialog.Text == "Open Data File" ? file : xml;
                        if (!browse)
                        {
                            Click(dialog, "ok");
                            break;
                        }
                        // Return in the open format list takes the entry; then Return presses OK.
                        ComboBox formats = All(dialog).OfType<ComboBox>().Single();
                        formats.Focus();
                        formats.DroppedDown = true;
                        Press(formats, Keys.Down);
                        Press(formats, Keys.Return);
                        pickerKept = dialog.DialogResult == DialogResult.None && !formats.DroppedDown;
                        Press(formats, Keys.Return);
                        break;
                    case "AsciiImportUI":
                        if (browse)
                            Pointer.Click(dialog, Field<Button>(dialog, "btnBrowse"));
                        else
                            Field<TextBox>(dialog, "txtFileLocation").Text = ascii;
                        Field<ComboBox>(dialog, "cboFormat").SelectedItem = Field<ComboBox>(dialog, "cboFormat").Items.Cast<Autodesk.Gis.Map.Survey.ImportExport.SvIoFormat>().First(f => f.Name == "PNEZDC");
                        Field<ComboBox>(dialog, "cboCoordSys").Text = "UTM84-32N";
                        Field<Button>(dialog, "btnOk").PerformClick();
                        accepted = dialog.DialogResult == DialogResult.OK;
                        break;
                    case "SurveyObjEditor":
                        // The project's Description typed into its row (Enter takes it), then OK.
                        PropertyGrid properties = All(dialog).OfType<PropertyGrid>().Single();
                        GridItem root = properties.SelectedGridItem;
                        while (root.Parent != null)
                            root = root.Parent;
                        properties.SelectedGridItem = root.GridItems.Cast<GridItem>().SelectMany(c => c.GridItems.Cast<GridItem>()).First(i => i.Label == "Description");
                        TextBox value = All(properties).OfType<TextBox>().Single(t => t.Visible);
                        value.Text = "North lot";
                        Press(value, Keys.Return);
                        Pointer.Click(dialog, All(dialog).OfType<Button>().Single(b => b.Text == "OK"));
                        break;
                    case "ExportUI":
                        // The file name as the grid's file editor sets it; the project checked in the tree.
                        object settings = Field<object>(dialog, "exposeSettings");
                        settings.GetType().GetProperty("FileName").SetValue(settings, new Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty(false, export));
                        Field<TreeView>(dialog, "tvLandXmlContent").Nodes.Cast<TreeNode>().First(n => n.Text == "Site").Checked = true;
                        Field<ComboBox>(dialog, "cboCoordSys").Text = "UTM84-32N";
                        Field<Button>(dialog, "btnOk").PerformClick();
                        break;
                }
            }
        };

        Action steps = () =>
        {
            // The panel is a native child of the pane (its window parent is the handle the bridge got).
            panel = (SurveyManagerPanel)typeof(AcMapSurvey.SurveyBridge).GetField("panel", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            Field<ToolStripMenuItem>(panel, "tsmNewSvDs").PerformClick();
            Field<ToolStripMenuItem>(panel, "tsmNewProject").PerformClick();
            // New Point Group on the new project (selected in the tree).
            Field<ToolStripMenuItem>(panel, "tsmrNewObject").PerformClick();
            // The project renamed in the tree (its menu's Rename, a name typed, Enter).
            CustomTreeView panelTree = All(panel).OfType<CustomTreeView>().First();
            panelTree.SelectedNode = Nodes(panelTree.Nodes).First(n => n.FullPath == @"Survey Data File\Project 1");
            Field<ToolStripMenuItem>(panel, "tsmrRenameObject").PerformClick();
            panelTree.Controls.OfType<TextBox>().Single().Text = "Lot 4";
            panelTree.SelectedNode.EndEdit(false);
            Field<ToolStripMenuItem>(panel, "tsmImportLandXMLSvDs").PerformClick();
            panelTree.SelectedNode = Nodes(panelTree.Nodes).First(n => n.FullPath == @"Survey Data File\Site");
            Field<ToolStripMenuItem>(panel, "tsmrImportAscii").PerformClick();
            Field<ToolStripMenuItem>(panel, "tsmExportToLandXml").PerformClick();
            Field<ToolStripMenuItem>(panel, "tsmrShowPointTable").PerformClick();
            // The data menu's Import ASCII: a point file into the store itself.
            ascii = store;
            Field<ToolStripMenuItem>(panel, "tsmImportAsciiSvDs").PerformClick();
        };
        // The table button's command (008's +MAPSURVEYPOINTSTABLE) shows the project's points in the grid palette.
        Action table = () =>
        {
            DataGridView grid = Application.OpenForms.Cast<Form>().Where(f => f.Visible).SelectMany(All).OfType<DataGridView>().Single();
            points = Enumerable.Range(0, grid.RowCount).Select(r => grid["Name", r].Value + " " + grid["Description", r].Value + grid["Code", r].Value).ToArray();
        };
        // With the store's node selected, a right-click on the project Site opens its menu (under Mono the menu opens before the
        // tree's click selects the node), one on the store's node while it is up the store's, one on Site again Site's, whose
        // New Point Group adds a group to it; Site's Import ASCII picks its file in the file dialog.
        Action rightClicks = () =>
        {
            CustomTreeView tree = All(panel).OfType<CustomTreeView>().First();
            tree.SelectedNode = tree.Nodes[0];
            ToolStripMenuItem newObject = Field<ToolStripMenuItem>(panel, "tsmrNewObject");
            RightClick(panel, @"Survey Data File\Site");
            menus.Add(newObject.Text);
            RightClick(panel, "Survey Data File");
            menus.Add(newObject.Text);
            Choose(RightClick(panel, @"Survey Data File\Site"), newObject);
            browse = true;
            Choose(RightClick(panel, @"Survey Data File\Site"), Field<ToolStripMenuItem>(panel, "tsmrImportAscii"));
            browse = false;
            shown = Application.OpenForms.Cast<Form>().Where(f => f.Visible).Select(f => f.Text).ToArray();
        };
        // Lot 4's point group: Create New Point (its point typed at the prompt), shown in 008's view of the group; Lot 4's
        // Properties; Create COGO Point, during whose prompt Tools > Input sends the COGO command transparently; Tools > Input
        // with no command running; the group's Delete All Points (Yes typed at its question).
        string group = @"Survey Data File\Lot 4\PointGroup 1";
        string[] groupView = null, groupPoints = null;
        Action newPoint = () => Choose(RightClick(panel, group), Field<ToolStripMenuItem>(panel, "tsmrCreateNewPoint"));
        Action cogoPoint = () =>
        {
            DataGridView grid = Application.OpenForms.Cast<Form>().Where(f => f.Visible).SelectMany(All).OfType<DataGridView>().Single();
            groupView = Enumerable.Range(0, grid.RowCount).Select(r => Convert.ToString(grid["ObjectId", r].Value)).ToArray();
            groupPoints = ((SurveyPointGroup)Element(panel, group)).Points.Cast<SurveyPoint>().Where(p => groupView.Contains(p.ObjectId.ToString())).Select(p => p.X + " " + p.Y + " " + p.Z).ToArray();
            Choose(RightClick(panel, @"Survey Data File\Lot 4"), Field<ToolStripMenuItem>(panel, "tsmrProperties"));
            Choose(RightClick(panel, group), Field<ToolStripMenuItem>(panel, "tsmrCreateCOGOPoint"));
        };
        Action input = () => Field<ToolStripMenuItem>(panel, "tsmCOGOInput").PerformClick();
        Action removeAll = () => Choose(RightClick(panel, group + @"\<points>"), Field<ToolStripMenuItem>(panel, "tsmrDeleteAllPoints"));
        // The store disconnected (its command runs), then opened again and the file's point group zoomed to in a drawing in LL84.
        double[] projectView = null;
        Action disconnect = () =>
        {
            var center = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView().CenterPoint;
            projectView = new[] { center.X, center.Y };
            Field<ToolStripMenuItem>(panel, "tsmDisconnectSvDs").PerformClick();
        };
        Action reopen = () =>
        {
            Field<ToolStripMenuItem>(panel, "tsmConnectToSvDs").PerformClick();
            Autodesk.Gis.Map.HostMapApplicationServices.Application.ActiveProject.Projection = "LL84";
            CustomTreeView panelTree = All(panel).OfType<CustomTreeView>().First();
            panelTree.SelectedNode = Nodes(panelTree.Nodes).First(n => n.FullPath == @"Survey Data File\Site\Control");
            Field<ToolStripMenuItem>(panel, "tsmrZoomTo").PerformClick();
        };
        Application.Idle += drive;
        // What a window's handler throws (Mono passes it to the application's handler, the CAD program ends).
        Exception thrown = null;
        System.Threading.ThreadExceptionEventHandler onThrow = (s, e) => thrown = thrown ?? e.Exception;
        Application.ThreadException += onThrow;
        var output = new StringWriter();
        // A desktop's window manager, under which Mono's Form.Close leaves a window shown in a dialog (the import's progress
        // window) on the screen once another modal dialog was opened there; it is up once it activates a window.
        var windowManager = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("jwm") { UseShellExecute = false, RedirectStandardError = true });
        windowManager.BeginErrorReadLine();
        using (var probe = new Form())
        {
            bool active = false;
            probe.Activated += (s, e) => active = true;
            probe.Show();
            for (var clock = System.Diagnostics.Stopwatch.StartNew(); !active && clock.Elapsed.TotalSeconds < 20; System.Threading.Thread.Sleep(10))
                Application.DoEvents();
        }
        try
        {
            try { Host.Run(new[] { typeof(SurveyEngine).Assembly.Location, typeof(Autodesk.Gis.Map.DataGrid.UI.GridApp).Assembly.Location }, new Script(new[] { steps, table, rightClicks, newPoint, cogoPoint, input, input, removeAll, disconnect, reopen }, "MAPSURVEYPANEL", "STEP", "", "STEP", "STEP", "MAPSURVEYCREATEPOINT", Store(file), "-1", "1", "-1", "500210,5500130,99",
                "MAPSURVEYZOOMTOPROJECT", Store(file), "1", "N", "STEP", "500300,5500300,50", "STEP", "STEP", "STEP", "", "STEP", "1001", "STEP", "STEP", "CLOSEPANE"), output); }
            finally { Application.Idle -= drive; Application.ThreadException -= onThrow; windowManager.Kill(); }
            Assert.Null(thrown);
            Assert.DoesNotContain("Failed to", output.ToString());
            Assert.DoesNotContain("; error", output.ToString());
            Assert.Contains("SurveyErrorMessage=The folder '" + missing + "' does not exist.", output.ToString());
            Assert.False(Directory.Exists(missing));
            // The project's points: the file's (a code) and the two ASCII points (a description).
            Assert.Equal(new[] { "1 CP", "1 TREE", "2 CP" }, points);
            Assert.True(SurveyEngine.IsValidSurveyDataStore(file));
            CustomTreeView tree = All(panel).OfType<CustomTreeView>().First();
            Assert.Equal(Path.GetFileNameWithoutExtension(file), All(panel).OfType<ComboBox>().First().Text);
            Assert.Contains(@"Survey Data File\Lot 4\PointGroup 1", Nodes(tree.Nodes).Select(n => n.FullPath));
            // The store's own (ungrouped) points: its point file's two.
            Assert.Equal(2, ((SurveyEngine)typeof(SurveyManagerPanel).GetProperty("ActiveSurveyEngine", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(panel)).UnclassifiedPoints.Count);
            Assert.Contains(@"Survey Data File\Site\Control", Nodes(tree.Nodes).Select(n => n.FullPath));
            Func<string, string> text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString;
            Assert.Equal(new[] { text("RckNewPointGroup"), text("RckNewProject") }, menus);
            Assert.Contains(Nodes(tree.Nodes), n => n.Parent != null && n.Parent.FullPath == @"Survey Data File\Site" && n.Text.StartsWith("PointGroup"));
            Assert.True(pickerKept, "Return in the open format list closed the file dialog");
            // The import done, its progress window is gone.
            Assert.True(accepted);
            Assert.DoesNotContain(text("SetupCoordSysTitle"), shown);
            var exported = System.Xml.Linq.XDocument.Load(export).Root;
            System.Xml.Linq.XNamespace ns = "http://www.landxml.org/schema/LandXML-1.2";
            Assert.Equal("Site", (string)exported.Element(ns + "Project").Attribute("name"));
            Assert.Equal("UTM84-32N", (string)exported.Element(ns + "CoordinateSystem").Attribute("name"));
            Assert.Equal("meter", (string)exported.Element(ns + "Units").Element(ns + "Metric").Attribute("linearUnit"));
            Assert.Equal("decimal degrees", (string)exported.Element(ns + "Units").Element(ns + "Metric").Attribute("angularUnit"));
            // The file's survey keeps its header's head of power.
            Assert.Equal("Crown", (string)exported.Element(ns + "Survey").Element(ns + "SurveyHeader").Element(ns + "HeadOfPower").Attribute("name"));
            // The file's point stays in its group; the two ASCII points are the project's own.
            var groups = exported.Elements(ns + "CgPoints").ToList();
            Assert.Equal(new[] { "1 5500130 500210 99" }, groups.Single(g => (string)g.Attribute("name") == "Control").Elements(ns + "CgPoint").Select(p => (string)p.Attribute("name") + " " + p.Value.Trim()));
            Assert.Equal(new[] { "1 5500140 500220 100", "2 5500150 500230 101" }, groups.Single(g => g.Attribute("name") == null).Elements(ns + "CgPoint").Select(p => (string)p.Attribute("name") + " " + p.Value.Trim()));
            // The point made in the project is where the project's zoom centres the view; the group's point
            // (UTM84-32N 500210 E, 5500130 N) where the panel's Zoom To centres the drawing in LL84.
            Assert.Equal(500210, projectView[0], 3);
            Assert.Equal(5500130, projectView[1], 3);
            var view = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView();
            Assert.Equal(9.002909, view.CenterPoint.X, 6);
            Assert.Equal(49.653712, view.CenterPoint.Y, 6);
            // The group's view shows its one point, made where it was typed; the project's Description is in the store read
            // again; Tools > Input sent the COGO command alone during a command (CMDACTIVE), and MAPSURVEYCREATEPOINT with none.
            Assert.Single(groupView);
            Assert.Equal(new[] { "500300 5500300 50" }, groupPoints);
            Assert.Equal("North lot", ((SurveyProject)Element(panel, @"Survey Data File\Lot 4")).Description);
            Assert.Contains("Command: '_mapcogofunction", output.ToString());
            Assert.Equal(3, System.Text.RegularExpressions.Regex.Matches(output.ToString(), "Command: _MAPSURVEYCREATEPOINT").Count);
            // Only the COGO point's and Input's point prompts take the COGO function (Create New Point's takes the point).
            Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(output.ToString(), "Pick the new point:'_mapcogofunction").Count);
        }
        finally { Directory.Delete(dir, true); }
    }

    /// <summary>The survey object of the tree's node.</summary>
    static object Element(SurveyManagerPanel panel, string path)
    {
        object tag = Nodes(All(panel).OfType<CustomTreeView>().First().Nodes).First(n => n.FullPath == path).Tag;
        return tag.GetType().GetProperty("BaseObject").GetValue(tag);
    }

    /// <summary>A right-click (the right button pressed and let go) on the tree's node; the panel's menu.</summary>
    static ContextMenuStrip RightClick(SurveyManagerPanel panel, string path)
    {
        CustomTreeView tree = All(panel).OfType<CustomTreeView>().First();
        System.Drawing.Rectangle node = Nodes(tree.Nodes).First(n => n.FullPath == path).Bounds;
        var at = new System.Drawing.Point(node.X + node.Width / 2, node.Y + node.Height / 2);
        Pointer.Send(tree, 0x204, 2, at);
        Pointer.Send(tree, 0x205, 0, at);
        return Field<ContextMenuStrip>(panel, "cmsRightClick");
    }

    /// <summary>The pointer moves onto the menu's item and clicks it.</summary>
    static void Choose(ContextMenuStrip menu, ToolStripItem item)
    {
        var at = new System.Drawing.Point(item.Bounds.X + item.Width / 2, item.Bounds.Y + item.Height / 2);
        Pointer.Send(menu, 0x200, 0, at);
        Pointer.Click(menu, menu.PointToScreen(at));
    }

    static readonly MethodInfo WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance);

    /// <summary>A key pressed on the focused control, as the message loop hands it on: to the control's and the dialog's
    /// keys first (an Accept button's Return), then to the control if none took it.</summary>
    static void Press(Control control, Keys key)
    {
        Message down = Message.Create(control.Handle, 0x100, (IntPtr)(int)key, IntPtr.Zero);
        if (control.PreProcessControlMessage(ref down) != PreProcessControlState.MessageProcessed)
            WndProc.Invoke(control, new object[] { down });
        Application.DoEvents();
    }

    static void Click(Form dialog, string name)
    {
        for (Type t = dialog.GetType(); t != null; t = t.BaseType)
        {
            FieldInfo f = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
            if (f != null) { ((Button)f.GetValue(dialog)).PerformClick(); return; }
        }
    }
}
