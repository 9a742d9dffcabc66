/*
 * Runs the connection-point plug-in's commands in CadHost from scripted prompt answers and
 * inspects the resulting drawing through ConnectionPointReferenceUtil. Run puts the TwoConnectors
 * script in front of each test's own lines, so those tests start from a parent point and two
 * connectors. They then open the connectors by their fixed handles in the active document. Other
 * tests check the XML files written to and read from the plug-in folder, the tooltip switch as
 * seen by HOVER, editing through the attribute editor and an insert left unanswered.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Interop.ConnectionPoint;
using CadHost;
using Xunit;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

// Each test runs the plug-in's commands through the CadHost stand-in with a line-per-prompt script.
// POINT makes the parent (handle 100); the first insert adds the connector block (101-105) and
// connector 106, the second one connector 107.
public class ConnectorCommandTests
{
    static readonly string Plugin = typeof(ConnectionPointManager).Assembly.Location;
    /// <summary>
    /// Export files and the engineering data file are read and written in this folder, so the tests
    /// must delete what they create there.
    /// </summary>
    static readonly string PluginFolder = Path.GetDirectoryName(Plugin);
    /// <summary>
    /// Each insert answers the parent handle, the position and two points for the direction; the
    /// first goes from 0,0,0 to 1,0,0 and is read back as the X axis.
    /// </summary>
    static readonly string[] TwoConnectors = {
        "POINT", "0,0,0",
        "AutodeskConnectionPoint", "Insert", "100", "5,5,0", "0,0,0", "1,0,0",
        "AutodeskConnectionPoint", "Insert", "100", "10,0,0", "0,0,0", "0,0,1" };

    static string Run(params string[] lines)
    {
        var output = new StringWriter();
        // The fixed script and the test's own lines are joined with newlines, one answer per
        // prompt.
        Host.Run(new[] { Plugin }, new StringReader(string.Join("\n", TwoConnectors.Concat(lines))), output);
        return output.ToString();
    }

    static ConnectionPointReferenceUtil Connector(long handle)
    {
        Database db = Application.DocumentManager.MdiActiveDocument.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
            return new ConnectionPointReferenceUtil((BlockReference)tr.GetObject(db.GetObjectId(false, new Handle(handle), 0), OpenMode.ForRead));
    }

    static void AssertClose(Vector3d expected, Vector3d actual)
    {
        // Vectors are compared by the angle between them, so only the direction matters; 1e-9
        // radians allows for rounding.
        Assert.True(expected.GetAngleTo(actual) < 1e-9, actual.ToString());
    }

    [Fact]
    public void InsertPlacesAConnectorAtThePointAlongTheDirectionAttachedToTheParent()
    {
        Run();
        ConnectionPointReferenceUtil connector = Connector(0x106);
        Assert.True(connector.IsValid);
        // The connector records the handle of the point it was attached to, 0x100.
        Assert.Equal(0x100, connector.AttachedTo.Value);
        Assert.Equal("(5,5,0)", connector.Position.ToString());
        AssertClose(Vector3d.XAxis, connector.Direction);
        // Each insert gets a GUID of its own until a Connect joins them.
        Assert.NotEqual(connector.Guid, Connector(0x107).Guid);
    }

    [Fact]
    public void ListPrintsTheConnectorFields()
    {
        string output = Run("AutodeskConnectionPoint", "List", "106");
        // The leading space makes the match start at the field text as the listing prints it.
        Assert.Contains(" JALRANIX_CONNECTION_POINT", output);
        Assert.Contains(" DWG Handle: 100", output);
        Assert.Contains(" GUID: " + Connector(0x106).Guid, output);
    }

    [Fact]
    public void ConnectGivesTheFirstConnectorTheGuidOfTheSecond()
    {
        Assert.Contains("Connection succeeded", Run("AutodeskConnectionPoint", "Connect", "106", "107"));
        // After Connect, connector 106 carries 107's GUID, and that shared GUID links the two.
        Assert.Equal(Connector(0x107).Guid, Connector(0x106).Guid);
    }

    [Fact]
    public void DisconnectGivesTheConnectorANewGuidAndKeepsItsParent()
    {
        Assert.Contains("Disconnect succeeded",
            Run("AutodeskConnectionPoint", "Connect", "106", "107", "AutodeskConnectionPoint", "Disconnect", "106"));
        // Disconnect gives 106 a fresh GUID but must keep its parent link.
        Assert.NotEqual(Connector(0x107).Guid, Connector(0x106).Guid);
        Assert.Equal(0x100, Connector(0x106).AttachedTo.Value);
    }

    [Fact]
    public void ChangeTurnsTheConnectorToTheNewDirectionInPlace()
    {
        Run("AutodeskConnectionPoint", "Change", "106", "0,0,0", "0,1,0");
        AssertClose(Vector3d.YAxis, Connector(0x106).Direction);
        // Change turns the direction to the Y axis while the position stays at 5,5,0.
        Assert.Equal("(5,5,0)", Connector(0x106).Position.ToString());
    }

    [Fact]
    public void HighlightShowsEveryConnectorSharingTheGuidWithItsParent()
    {
        // The final empty line answers the next prompt with Enter; unconnected, 107 shares no GUID
        // with 106 and must not be highlighted.
        string output = Run("AutodeskConnectionPoint", "Highlight", "106", "");
        Assert.DoesNotContain("Highlighted 107", output);

        output = Run("AutodeskConnectionPoint", "Connect", "106", "107", "AutodeskConnectionPoint", "Highlight", "106", "");
        // The output is cut at the last connector prompt, so only the Highlight run made after
        // Connect is checked.
        string highlight = output.Substring(output.LastIndexOf("Select connector"));
        // Carriage returns are dropped so the expected sequence (the partner connector, then the
        // parent) matches whatever line endings the host writes.
        Assert.Contains("Highlighted 107\nHighlighted 100", highlight.Replace("\r", ""));
    }

    [Fact]
    public void ExportWritesTheConnectorBesideThePlugin()
    {
        Run("AutodeskConnectionPoint", "Export", "106");
        // The export file is named after the connector's GUID; the finally block removes it even
        // when an assertion fails.
        string file = Path.Combine(PluginFolder, "JalranixConnectionPoint_" + Connector(0x106).Guid + ".xml");
        try
        {
            var props = ConnectionPointManager.LoadProperties(file);
            Assert.Equal("(5,5,0)", props["Location"]);
            Assert.Equal("100", props["DWG Handle"]);
            Assert.Equal("JALRANIX_CONNECTION_POINT", props["RegAppName"]);
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void TooltipsShowOnThePointMonitorFromOnUntilOffAndEnterKeepsThem()
    {
        // ON turns tooltips on, an empty answer keeps the current setting and lowercase off turns
        // them off; the split leaves the text before the first HOVER in hovers[0].
        string output = Run("ACPTOOLTIPS", "ON", "HOVER", "106", "ACPTOOLTIPS", "", "HOVER", "106", "ACPTOOLTIPS", "off", "HOVER", "106");
        string[] hovers = output.Split(new[] { "Command: HOVER" }, StringSplitOptions.None);
        Assert.Contains("Tooltip: Tooltips", hovers[1]);
        Assert.Contains("Tooltip: Tooltips", hovers[2]);
        Assert.DoesNotContain("Tooltip", hovers[3]);
    }

    [Fact]
    public void EngineeringDataIsAddedOnYesExceptHiddenFieldsAndEditChangesIt()
    {
        string data = Path.Combine(PluginFolder, "JalranixConnectionPoint.xml");
        File.WriteAllText(data, "<ConnectionPoint><Attributes><Attribute name='Size' value='100'/>" +
            "<Attribute name='GUID' value='not a guid'/></Attributes></ConnectionPoint>");
        // The Idle handler runs each time the UI thread goes idle and acts only once an attribute
        // editor is open.
        EventHandler edit = (s, e) =>
        {
            Form editor = System.Windows.Forms.Application.OpenForms.OfType<AttributeEditor>().FirstOrDefault();
            if (editor == null) return;
            DataGridView grid = editor.Controls.OfType<DataGridView>().Single();
            Assert.Equal(1, grid.Rows.Count);
            grid.Rows[0].Cells[1].Value = "150";
            // Setting DialogResult closes the modal editor with OK after Size is changed to 150.
            editor.DialogResult = DialogResult.OK;
        };
        System.Windows.Forms.Application.Idle += edit;
        try
        {
            Host.Run(new[] { Plugin }, new StringReader(string.Join("\n",
                "POINT", "0,0,0", "AutodeskConnectionPoint", "Insert", "100", "5,5,0", "0,0,0", "0,0,1", "Yes",
                "AutodeskConnectionPoint", "Edit", "106")), new StringWriter());
            Assert.Equal("150", Connector(0x106).GetProperty("Size"));
            Assert.True(Connector(0x106).IsValid);
        }
        finally
        {
            // The handler is removed so it cannot answer an editor opened by another test.
            System.Windows.Forms.Application.Idle -= edit;
            File.Delete(data);
        }
    }

    [Fact]
    public void AnInsertCancelledAtAPromptLeavesTheDrawingUnchanged()
    {
        var output = new StringWriter();
        // The script ends after Insert, leaving its prompts unanswered, so neither the block
        // definition nor the registered application may be added.
        Host.Run(new[] { Plugin }, new StringReader("AutodeskConnectionPoint\nInsert\n"), output);
        Database db = Application.DocumentManager.MdiActiveDocument.Database;
        Assert.False(ConnectionPointManager.IsBlockTableRecordDefined(db));
        using (Transaction tr = db.TransactionManager.StartTransaction())
            Assert.False(((RegAppTable)tr.GetObject(db.RegAppTableId, OpenMode.ForRead)).Has("JALRANIX_CONNECTION_POINT"));
    }
}
