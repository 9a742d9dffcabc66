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
// works the panel as a user would: its New Data Store dialog makes an SDF survey data store in a
// coordinate system of the catalog and opens it, New Project adds a project to it and New Point Group a
// point group to the project (the tree shows them); then, on the command line, a point is made in the
// project (MAPSURVEYCREATEPOINT) and the view zoomed to the project (MAPSURVEYZOOMTOPROJECT).
public class SurveyPanelTests
{
    static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x))); }
    static T Field<T>(object o, string name) { return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o); }
    static IEnumerable<TreeNode> Nodes(TreeNodeCollection nodes) { return nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(Nodes(n.Nodes))); }

    static string Store(string file) { return "fsd://" + Path.GetFileNameWithoutExtension(file); }

    /// <summary>The command lines; the pane's steps run before the second (as a user works the pane, then types on).</summary>
    class Script : TextReader
    {
        Action steps;
        readonly Queue<string> lines;
        bool first = true;
        public Script(Action steps, params string[] lines) { this.steps = steps; this.lines = new Queue<string>(lines); }
        public override string ReadLine()
        {
            if (!first && steps != null) { steps(); steps = null; }
            first = false;
            if (lines.Count > 0 && lines.Peek() == "CLOSEPANE")
            {
                lines.Dequeue();
                foreach (Form pane in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Text == "Survey").ToList())
                    pane.Close();
            }
            return lines.Count == 0 ? null : lines.Dequeue();
        }
    }

    [Fact]
    public void ANewDataStoreGetsAProjectAPointGroupAndAPointZoomedTo()
    {
        string file = Path.Combine(Path.GetTempPath(), "panel" + Guid.NewGuid().ToString("N") + ".sdf");
        SurveyManagerPanel panel = null;
        EventHandler drive = (s, e) =>
        {
            Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "NewDataStoreUI");
            if (dialog != null && Field<TextBox>(dialog, "txtFileLocation").Text.Length == 0)
            {
                Field<ComboBox>(dialog, "cboCoordSys").Text = "UTM84-32N";
                Field<TextBox>(dialog, "txtFileLocation").Text = file;
                Field<Button>(dialog, "btnOk").PerformClick();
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
        };
        Application.Idle += drive;
        var output = new StringWriter();
        try
        {
            try { Host.Run(new[] { typeof(SurveyEngine).Assembly.Location }, new Script(steps, "MAPSURVEYPANEL", "", "MAPSURVEYCREATEPOINT", Store(file), "-1", "1", "-1", "500210,5500130,99",
                "MAPSURVEYZOOMTOPROJECT", Store(file), "1", "N", "CLOSEPANE"), output); }
            finally { Application.Idle -= drive; }
            Assert.DoesNotContain("; error", output.ToString());
            Assert.True(SurveyEngine.IsValidSurveyDataStore(file));
            CustomTreeView tree = All(panel).OfType<CustomTreeView>().First();
            Assert.Equal(Path.GetFileNameWithoutExtension(file), All(panel).OfType<ComboBox>().First().Text);
            Assert.Contains(@"Survey Data File\Project 1\PointGroup 1", Nodes(tree.Nodes).Select(n => n.FullPath));
            // The point made in the project is where the project's zoom centres the view.
            var view = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView();
            Assert.Equal(500210, view.CenterPoint.X, 3);
            Assert.Equal(5500130, view.CenterPoint.Y, 3);
        }
        finally { File.Delete(file); }
    }
}
