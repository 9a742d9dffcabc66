/*
 * Exercises the survey add-on at three levels: scripted commands through CadHost, static
 * data-store and LandXML helpers called directly, and SurveyEngine edits run as Steps actions
 * inside the host. Each store test makes its own temporary .sdf with CreateDataStore, opens an
 * engine on it within one step and closes it there. Any exception is caught into a local and
 * asserted only after Host.Run returns. LandXML objects are reached through reflection because
 * their classes depend on the file's version.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.ImportExport;
using CadHost;
using Xunit;

// The survey commands run through CadHost's loading and dispatch; the data store, the ASCII
// preview and the LandXML file measures run through the engine's own static and import/export
// code (an open engine needs the map add-on's native services, see README).
public class SurveyTests
{
    static readonly string Plugin = typeof(SurveyEngine).Assembly.Location;
    /// <summary>
    /// Sample files sit in a samples folder next to the survey assembly.
    /// </summary>
    static string Sample(string name) { return Path.Combine(Path.GetDirectoryName(Plugin), "samples", name); }

    [Fact]
    public void EveryCommandIsRegisteredAndEndsQuietlyWhenTheDataStoreIsNotOpen()
    {
        var output = new StringWriter();
        Host.Run(new[] { Plugin }, new StringReader(File.ReadAllText(Sample("commands.txt"))), output);
        string text = output.ToString();
        Assert.DoesNotContain("Unknown command", text);
        Assert.DoesNotContain("; error", text);
        // The scripted run must show the data-store prompt exactly 15 times and the zoom prompt
        // answered N exactly twice; changing the script changes these counts.
        Assert.Equal(15, text.Split('\n').Count(l => l.Contains("Enter the File Server Dialog:")));
        Assert.Contains("Enter the Survey ID: 1", text);
        Assert.Equal(2, text.Split('\n').Count(l => l.Contains("Zoom to the unclassified points only? [Y/N]: N")));
    }

    [Fact]
    public void CreateDataStoreWritesASurveySchemaWithItsVersionAndRefusesAnExistingFile()
    {
        // A Guid in "N" form gives a name no earlier run left behind, which matters because
        // CreateDataStore refuses an existing file.
        string file = Path.Combine(Path.GetTempPath(), "survey" + Guid.NewGuid().ToString("N") + ".sdf");
        try
        {
            Assert.False(File.Exists(file));
            SurveyEngine.CreateDataStore(file, "LL84", "GEOGCS[\"LL84\"]", "lat/long");
            Assert.True(SurveyEngine.IsValidSurveyDataStore(file));
            // Assert.Throws needs the thrown type to be exactly Exception, not a subclass.
            var ex = Assert.Throws<Exception>(() => SurveyEngine.CreateDataStore(file, "LL84", "GEOGCS[\"LL84\"]", "lat/long"));
            Assert.Equal("Data store already exists", ex.Message);
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void AsciiPreviewReadsTheFormatsColumnsSkippingComments()
    {
        var engine = new SvImportExportEngine(string.Empty);
        // Single fails if the ASCII key lists no PNEZDC format or more than one.
        ISvIoFormat format = engine.ImportFormatsByKey("ASCII").Single(f => f.Name == "PNEZDC");
        var reader = engine.ImportPreview(Sample("points.csv"), format);
        Assert.Equal(5, reader.PropertyNames.Length);
        Assert.True(reader.ReadNext());
        // Point number and description come back as strings, the three coordinates as doubles.
        Assert.Equal(new object[] { "1", 5000.25, 1000.50, 101.5, "CP" }, reader.GetRowValues());
        Assert.True(reader.ReadNext());
        Assert.True(reader.ReadNext());
        // The sample yields three rows once its comment lines are skipped, then ReadNext returns
        // false.
        Assert.False(reader.ReadNext());
    }

    [Fact]
    public void LandXmlFileMeasuresGiveItsUnitsAndCoordinateSystem()
    {
        var engine = new SvImportExportEngine(string.Empty);
        ISvIoFormat format = engine.ImportFormatsByKey("LandXML").First();
        // Both start null and are filled by GetFileMeasures through ref.
        SvUnits units = null;
        SvCoordinateSystem cs = null;
        Assert.True(engine.GetFileMeasures(Sample("site.xml"), format, ref units, ref cs));
        Assert.Equal("CA83-VIF", cs.Name);
        Assert.Equal("2230", cs.EpsgCode);
        Assert.Equal(Autodesk.Gis.Map.Shared.AsciiImport.LinearType.USSurveyFoot, units.LinearType);
        Assert.Equal(SvAngularType.decimal_degrees, units.AngularType);

        // A coordinate system with no name is named by its horizontal coordinate system.
        string file = Path.Combine(Path.GetTempPath(), "survey" + Guid.NewGuid().ToString("N") + ".xml");
        try
        {
            // Replacing the name attribute leaves the coordinate system with only
            // horizontalCoordinateSystemName, so its name must come from that.
            File.WriteAllText(file, File.ReadAllText(Sample("site.xml")).Replace("name=\"CA83-VIF\"", "horizontalCoordinateSystemName=\"CA83-VIF\""));
            Assert.True(engine.GetFileMeasures(file, format, ref units, ref cs));
            Assert.Equal("CA83-VIF", cs.Name);
        }
        finally { File.Delete(file); }
    }

    [Theory]
    [InlineData("site.xml", LandXmlFormatType.LandXml120, "5000.25 1000.5 101.5")]
    [InlineData("site10.xml", LandXmlFormatType.LandXml100, "100.5 200.25 10")]
    public void LandXmlLoadsIntoTheClassesOfTheFilesVersion(string file, LandXmlFormatType expected, string firstPoint)
    {
        var version = LandXmlFormatType.None;
        // version goes in as None and comes back as the version detected in the file, which also
        // picks the class set the document is loaded into.
        object landXml = Autodesk.Gis.Map.Survey.ImportExport.LandXml.SvLandXmlIo.LoadLandXML(Sample(file), ref version);
        Assert.Equal(expected, version);
        var items = (object[])landXml.GetType().GetProperty("Items").GetValue(landXml);
        object points = items.Single(i => i.GetType().Name == "CgPoints");
        object point = ((object[])points.GetType().GetProperty("CgPoint").GetValue(points)).Single();
        // The point's class must come from the same namespace as the root's, so a 1.0 file is not
        // mixed into 1.2 classes.
        Assert.Equal(landXml.GetType().Namespace, point.GetType().Namespace);
        Assert.Equal(firstPoint, string.Join(" ", (double[])point.GetType().GetProperty("Points").GetValue(point)));
    }

    [Fact]
    public void LandXmlWrittenUnderACommaCultureReadsBackItsCoordinates()
    {
        string file = Path.Combine(Path.GetTempPath(), "survey" + Guid.NewGuid().ToString("N") + ".xml");
        var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        try
        {
            var version = LandXmlFormatType.None;
            object landXml = Autodesk.Gis.Map.Survey.ImportExport.LandXml.SvLandXmlIo.LoadLandXML(Sample("site.xml"), ref version);
            // Switched to de-DE only after loading, so the sample is read under the original
            // culture and only the write and the second read see a comma decimal separator;
            // 5000.25 must still come back as 5000.25.
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
            Assert.True(Autodesk.Gis.Map.Survey.ImportExport.LandXml.SvLandXmlIo.SerializeLandXML(landXml, file));
            landXml = Autodesk.Gis.Map.Survey.ImportExport.LandXml.SvLandXmlIo.LoadLandXML(file, ref version);
            var items = (object[])landXml.GetType().GetProperty("Items").GetValue(landXml);
            object points = items.Single(i => i.GetType().Name == "CgPoints");
            object point = ((object[])points.GetType().GetProperty("CgPoint").GetValue(points)).Single();
            Assert.Equal(new[] { 5000.25, 1000.5, 101.5 }, (double[])point.GetType().GetProperty("Points").GetValue(point));
        }
        finally
        {
            // The original culture is restored even on failure, since later tests on this thread
            // would otherwise run under de-DE.
            System.Threading.Thread.CurrentThread.CurrentCulture = culture;
            File.Delete(file);
        }
    }

    /// <summary>Runs each action as CadHost reads a command line, so it runs inside the host.</summary>
    class Steps : TextReader
    {
        readonly System.Collections.Generic.Queue<Action> steps;
        public Steps(params Action[] steps) { this.steps = new System.Collections.Generic.Queue<Action>(steps); }
        /// <summary>
        /// Each read runs the next action and returns an empty command line; once the queue is
        /// empty it returns null, which ends the host's input.
        /// </summary>
        public override string ReadLine() { if (steps.Count == 0) return null; steps.Dequeue()(); return ""; }
    }

    [Fact]
    public void AProjectMadeAndDeletedInTheStoreLeavesThePointWithItsIdAlone()
    {
        string file = Path.Combine(Path.GetTempPath(), "survey" + Guid.NewGuid().ToString("N") + ".sdf");
        Exception error = null;
        string role = null;
        bool kept = false, latitude = false;
        try
        {
            SurveyEngine.CreateDataStore(file, "LL84", "GEOGCS[\"LL84\"]", "lat/long");
            Host.Run(new[] { Plugin }, new Steps(() =>
            {
                try
                {
                    var engine = new SurveyEngine(file);
                    SurveyPoint point = engine.NewPoint();
                    point.Name = "1"; point.X = 10; point.Y = 20; point.Z = 5; point.Latitude = 47.5; point.RoleType = "observed";
                    engine.Add(point);
                    point.Save();
                    // The id is taken after Save.
                    long id = point.ObjectId;

                    var service = (Autodesk.Gis.Map.Platform.AcMapFeatureService)Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.FeatureService);
                    var insert = new OSGeo.MapGuide.MgPropertyCollection();
                    insert.Add(new OSGeo.MapGuide.MgStringProperty("Name", "Site"));
                    var commands = new OSGeo.MapGuide.MgFeatureCommandCollection();
                    commands.Add(new OSGeo.MapGuide.MgInsertFeatures("Project", insert));
                    service.UpdateFeatures(engine.FeatureSourceId, commands, false);
                    commands = new OSGeo.MapGuide.MgFeatureCommandCollection();
                    // The delete targets Project rows whose ObjectId equals the point's id; the
                    // point with that id must still be there afterwards, with its Latitude and
                    // role intact.
                    commands.Add(new OSGeo.MapGuide.MgDeleteFeatures("Project", "ObjectId = " + id));
                    service.UpdateFeatures(engine.FeatureSourceId, commands, false);

                    SurveyPoint after = engine.Point(id);
                    kept = after != null;
                    if (kept)
                    {
                        // Unloading first makes the following reads come from what the store holds
                        // rather than from values kept in memory.
                        after.UnloadFullObject();
                        latitude = !after.IsNull("Latitude");
                        role = after.RoleType;
                    }
                    engine.Close(false);
                }
                catch (Exception e) { error = e; }
            }), new StringWriter());
        }
        finally { File.Delete(file); }
        Assert.Null(error);
        Assert.True(kept);
        Assert.True(latitude);
        Assert.Equal("observed", role);
    }

    [Fact]
    public void AnEditMadeBeforeAPointIsLoadedIsSaved()
    {
        string file = Path.Combine(Path.GetTempPath(), "survey" + Guid.NewGuid().ToString("N") + ".sdf");
        Exception error = null;
        bool loadedName = false, savedLatitude = false;
        object latitude = null;
        try
        {
            SurveyEngine.CreateDataStore(file, "LL84", "GEOGCS[\"LL84\"]", "lat/long");
            Host.Run(new[] { Plugin }, new Steps(() =>
            {
                try
                {
                    var engine = new SurveyEngine(file);
                    SurveyPoint point = engine.NewPoint();
                    point.Name = "1"; point.X = 10; point.Y = 20; point.Z = 5;
                    engine.Add(point);
                    point.Save();
                    // The point is unloaded before Latitude is set, so the edit lands on a point
                    // whose fields are not loaded; Name must still read as set, and Latitude must
                    // be 47.5 after a second save and unload.
                    point.UnloadFullObject();
                    point.Latitude = 47.5;
                    loadedName = !point.IsNull("Name");
                    point.Save();
                    point.UnloadFullObject();
                    savedLatitude = !point.IsNull("Latitude");
                    // Latitude is boxed so the null case stays distinct; Assert.Equal then
                    // compares it with 47.5.
                    latitude = savedLatitude ? point.Latitude : null;
                    engine.Close(false);
                }
                catch (Exception e) { error = e; }
            }), new StringWriter());
        }
        finally { File.Delete(file); }
        Assert.Null(error);
        Assert.True(loadedName);
        Assert.True(savedLatitude);
        Assert.Equal(47.5, latitude);
    }

    [Fact]
    public void ANewPointGroupHiddenBeforeItsSaveIsSaved()
    {
        string file = Path.Combine(Path.GetTempPath(), "survey" + Guid.NewGuid().ToString("N") + ".sdf");
        Exception error = null;
        int saved = 0;
        try
        {
            SurveyEngine.CreateDataStore(file, "LL84", "GEOGCS[\"LL84\"]", "lat/long");
            Host.Run(new[] { Plugin }, new Steps(() =>
            {
                try
                {
                    var engine = new SurveyEngine(file);
                    SurveyProject project = engine.CreateNewProjectDefinition();
                    SurveyPointGroup group = engine.NewPointGroup();
                    group.Name = "G";
                    project.AssignNewPointGroup(group);
                    engine.Add(group);
                    // Hidden between Add and its first Save; the reopened engine must list exactly
                    // one group named G.
                    group.Visible = false;
                    group.Save();
                    engine.Close(false);
                    // A second engine on the same file sees only what the first one wrote before
                    // closing.
                    engine = new SurveyEngine(file);
                    foreach (SurveyPointGroup g in engine.PointGroups)
                        if (!g.IsNull("Name") && g.Name == "G") saved++;
                    engine.Close(false);
                }
                catch (Exception e) { error = e; }
            }), new StringWriter());
        }
        finally { File.Delete(file); }
        Assert.Null(error);
        Assert.Equal(1, saved);
    }
}
