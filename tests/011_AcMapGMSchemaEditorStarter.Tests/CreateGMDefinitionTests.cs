/*
 * Runs the schema-editor plug-in inside CadHost with scripted prompt answers, then opens each
 * store it made through FDO. For each store it checks the Default class, the spatial context and
 * the project's connections. Run rewrites the script's drawing path into a new folder for each
 * test. The first test runs the sample script shipped beside the plug-in, and the second supplies
 * its own short script. The project checks read the active document after Host.Run returns.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Gis.Map.Connection;
using CadHost;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Schema;
using Xunit;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

// The sample script saves the drawing as <folder>/site.dwg, then makes the SDF, SQLite and SHP stores
// beside it with the coordinate system LL84 (UTM84-33N for SQLite) typed at the dialog stand-in's prompt.
public class CreateGMDefinitionTests
{
    /// <summary>
    /// The assembly path is used both to load the plug-in into the host and to find the samples
    /// folder beside it.
    /// </summary>
    static readonly string Plugin = typeof(AcMapGMSchemaEditorStarter.MyCommands).Assembly.Location;

    static string Run(string folder, string script)
    {
        var output = new StringWriter();
        // Every occurrence of out/site.dwg is replaced, so the drawing and the stores saved beside
        // it land in the test's own folder; all prompt and error text goes into output.
        Host.Run(new[] { Plugin }, new StringReader(script.Replace("out/site.dwg", Path.Combine(folder, "site.dwg"))), output);
        return output.ToString();
    }

    [Fact]
    public void CreatesEachStoreBesideTheDrawingWithSchemaSpatialContextAndProjectConnection()
    {
        string folder = Path.Combine(Path.GetTempPath(), "gm-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        string output = Run(folder, File.ReadAllText(Path.Combine(Path.GetDirectoryName(Plugin), "samples", "CreateGMDefinition.txt")));
        // An error raised while a command runs is written to the output with "error" in it, as the
        // second test's message shows, so any failed step fails this test.
        Assert.DoesNotContain("error", output);
        // Each file extension is paired with the FDO provider that opens it.
        foreach (var (extension, provider) in new[] { (".sdf", "OSGeo.SDF"), (".sqlite", "OSGeo.SQLite"), (".shp", "OSGeo.SHP") })
        {
            var conn = FeatureAccessManager.GetConnectionManager().CreateConnection(provider);
            conn.ConnectionString = "File=" + Path.Combine(folder, "site" + extension);
            conn.Open();
            var schema = ((IDescribeSchema)conn.CreateCommand(CommandType.CommandType_DescribeSchema)).Execute()[0];
            var cls = schema.Classes["Default"];
            Assert.Equal("ID", cls.IdentityProperties[0].Name);
            // The property order is asserted exactly, so adding or reordering a property in the
            // created class breaks this check.
            Assert.Equal(new[] { "Location", "Context", "ID", "ShortClassDef", "Theme", "ClassDef", "ConnectionName", "Dictionary", "FeatureClass" },
                cls.Properties.Select(p => p.Name).ToArray());
            using (var contexts = ((IGetSpatialContexts)conn.CreateCommand(CommandType.CommandType_GetSpatialContexts)).Execute())
            {
                Assert.True(contexts.ReadNext());
                // The context name differs by provider: SDF keeps the drawing file name, SQLite
                // gets site_dwg and SHP gets ShapeFiles.
                Assert.Equal(extension == ".sqlite" ? "site_dwg" : extension == ".shp" ? "ShapeFiles" : "site.dwg", contexts.GetName());
                string code = extension == ".sqlite" ? "UTM84-33N" : "LL84";
                Assert.Equal(code, contexts.GetCoordinateSystem());
                // The projected UTM code gives WKT that begins with PROJCS and has LL84 as its
                // geographic base; LL84 itself gives WKT that begins with GEOGCS.
                Assert.StartsWith(extension == ".sqlite" ? "PROJCS[\"UTM84-33N\",GEOGCS[\"LL84\"" : "GEOGCS[\"LL84\"", contexts.GetCoordinateSystemWkt());
            }
            conn.Close();
        }
        var project = new AECSession(Application.DocumentManager.MdiActiveDocument.Database).MapApplication.ActiveProject;
        // Connections are listed in the order the stores were made, and the last one made is the
        // active one.
        Assert.Equal(new[] { "site.dwg", "site_dwg", "ShapeFiles" }, project.Connections.Select(c => c.Name).ToArray());
        Assert.Equal("ShapeFiles", project.ActiveConnection);
        Directory.Delete(folder, true);
    }

    [Fact]
    public void AStoreThatExistsIsNotMadeAgain()
    {
        string folder = Path.Combine(Path.GetTempPath(), "gm-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        // The same SDF command is run twice against one saved drawing, answering LL84 both times.
        string output = Run(folder, "SAVEAS\nout/site.dwg\nCreateGMDefinitionSDF\nLL84\nCreateGMDefinitionSDF\nLL84\n");
        Assert.Contains("; error: System.Exception: File '" + Path.Combine(folder, "site.sdf") + "' already exists.", output);
        var project = new AECSession(Application.DocumentManager.MdiActiveDocument.Database).MapApplication.ActiveProject;
        // The failed second run leaves the project with the one connection from the first run.
        Assert.Single(project.Connections);
        Directory.Delete(folder, true);
    }
}
