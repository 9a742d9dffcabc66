using System.Collections;
using System.Windows.Forms;
using Autodesk.Gis.Map.DataConnect.UI;
using Xunit;

public class DataConnectPluginTests
{
    // The connect step's generic editor: the plug-in's panel is shown, attached to the provider, given
    // the step's saved parameters, and read back when the editor closes.
    [Fact]
    public void AProviderPluginTakesTheSavedParametersAndGivesThemBack()
    {
        var plugin = new SQLiteConnectionPlugin();
        using (var form = new Form())
        {
            Control panel = plugin.PluginControl;
            form.Controls.Add(panel);
            form.Show();
            Assert.NotNull(panel.Controls["buttonConnect"]);
            Assert.NotNull(panel.Controls["textBoxConnectionName"]);

            plugin.Attach("OSGeo.SQLite.3.6", null);
            Assert.Equal("OSGeo.SQLite.3.6", plugin.ProviderName);
            plugin.ConnectionParameters = new Hashtable { { "File", "/data/parcels.sqlite" }, { "Unknown", "x" } };

            IDictionary back = plugin.ConnectionParameters;
            Assert.Equal("/data/parcels.sqlite", back["File"]);
            Assert.False(back.Contains("Unknown"));
        }
    }
}
