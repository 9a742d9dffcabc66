/*
 * Tests that drive the Data Connect plugins the way a host would, using a new SDF data store
 * created in the temp folder as the connection target. The plugins are expected to refuse
 * Initialize until Attach has given them a host. The last test calls a non-public static Main by
 * reflection and checks the text it writes to the console.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Gis.Map.DataConnect.Plugins;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using Xunit;

public class DataConnectPluginTests
{
    /// <summary>
    /// A minimal host whose HostApplication returns itself, so that Attach has something to
    /// receive.
    /// </summary>
    class Host : IDataConnectPluginHost
    {
        public object HostApplication { get { return this; } }
    }

    static string MakeSdf()
    {
        // A GUID in "N" form gives each run its own file name, so tests cannot collide on one
        // store.
        string file = Path.Combine(Path.GetTempPath(), "dc-" + Guid.NewGuid().ToString("N") + ".sdf");
        var conn = FeatureAccessManager.GetConnectionManager().CreateConnection("OSGeo.SDF");
        var create = (ICreateDataStore)conn.CreateCommand(CommandType.CommandType_CreateDataStore);
        create.DataStoreProperties.SetProperty("File", file);
        create.Execute();
        return file;
    }

    // The Data Connect dialog's way: attach, initialize for a provider, fill the parameters, log in.
    [Fact]
    public void ConnectionPluginFillsParametersAndLogsIn()
    {
        string file = MakeSdf();
        using (var plugin = new GenericProviderConnectionPlugin())
        using (var form = new Form())
        {
            form.Controls.Add(plugin.ClientControl);
            form.Show();
            // Calling Initialize before Attach must throw InvalidOperationException.
            Assert.Throws<InvalidOperationException>(() => plugin.Initialize("OSGeo.SDF"));
            plugin.Attach(new Host());
            plugin.Initialize("OSGeo.SDF");
            Assert.Equal("GenericProviderConnectionPlugin", plugin.Title);
            Assert.Equal(new[] { "File", "ReadOnly" }, plugin.ConnectionParameterNames);
            // File has no value yet, so the parameters are invalid and the login button stays
            // disabled.
            Assert.False(plugin.ConnectionParametersValid);
            var login = plugin.Controls.Find("buttonLogin", true).Cast<Button>().Single();
            Assert.False(login.Enabled);

            string changed = null;
            // The handler records the name carried by the last ParameterValueChangedEvent, so the
            // next assertion can check it was "File".
            plugin.ParameterValueChangedEvent += (s, e) => changed = e.ParameterName;
            plugin.SetConnectionParameter("File", file);
            Assert.Equal("File", changed);
            Assert.True(plugin.ConnectionParametersValid && login.Enabled);

            var readOnly = (ComboBox)plugin.Controls.Find("ReadOnly", true).Single();
            // The ReadOnly choice stays disabled until login succeeds, and then it offers "FALSE"
            // and "TRUE".
            Assert.False(readOnly.Enabled);
            login.PerformClick();
            Assert.True(readOnly.Enabled);
            Assert.Equal(new object[] { "FALSE", "TRUE" }, readOnly.Items.Cast<object>().ToArray());
            Assert.Equal(file, plugin.GetConnectionParameter("File"));
        }
        // The file is deleted only after the using blocks have disposed the plugin and the form.
        File.Delete(file);
    }

    [Fact]
    public void BrowsePluginChecksItsArguments()
    {
        using (var plugin = new GenericProviderBrowseSchemaPlugin())
        {
            Assert.Throws<InvalidOperationException>(() => plugin.Initialize("OSGeo.SDF", "Parcels"));
            plugin.Attach(new Host());
            // An empty feature source name is rejected with ArgumentException, even after Attach.
            Assert.Throws<ArgumentException>(() => plugin.Initialize("OSGeo.SDF", ""));
            plugin.Initialize("OSGeo.SDF", "Parcels");
            Assert.Equal("Parcels", plugin.FeatureSourceName);
        }
    }

    // The part's own attribute self-test (its Main), run as written.
    [Fact]
    public void AttributeSelfTestListsProviders()
    {
        var main = typeof(DataConnectPluginAttribute).Assembly.GetType("Autodesk.Gis.Map.DataConnect.Plugins.UnitTestDataConnectPluginAttributes")
            .GetMethod("Main", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic);
        var output = new StringWriter();
        var old = Console.Out;
        Console.SetOut(output);
        // Restoring Console.Out in finally keeps output from staying redirected if Main throws.
        try { main.Invoke(null, new object[] { new string[0] }); }
        finally { Console.SetOut(old); }
        // Removing "\r" makes the comparison independent of the platform's line endings.
        Assert.Equal("Class TestAttributesClassSingle supports provider 'Autodesk.Oracle.3.0'.\n" +
            "Class TestAttributesClassMultiple supports provider 'Autodesk.Oracle.3.0'.\n" +
            "Class TestAttributesClassMultiple supports provider 'Autodesk.Oracle.3.1'.\n", output.ToString().Replace("\r", ""));
    }
}
