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
// looks at the pane as a user would and closes it.
public class SurveyPanelTests
{
    static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(All(x))); }

    [Fact]
    public void TheTaskPaneShowsThePanelWithItsTreeAndNoDataStoreWhileNoneIsOpen()
    {
        SurveyManagerPanel panel = null;
        EventHandler look = (s, e) =>
        {
            // The panel is a native child of the pane (its window parent is the handle the bridge got).
            panel = (SurveyManagerPanel)typeof(AcMapSurvey.SurveyBridge).GetField("panel", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            foreach (Form pane in Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.Text == "Survey").ToList())
                pane.Close();
        };
        Application.Idle += look;
        var output = new StringWriter();
        try { Host.Run(new[] { typeof(SurveyEngine).Assembly.Location }, new StringReader("MAPSURVEYPANEL\n"), output); }
        finally { Application.Idle -= look; }
        Assert.DoesNotContain("; error", output.ToString());
        Assert.NotNull(panel);
        CustomTreeView tree = All(panel).OfType<CustomTreeView>().First();
        Assert.Equal(0, tree.Nodes.Count);
        Assert.Equal(0, All(panel).OfType<ComboBox>().First().Items.Count);
    }
}
