using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Utilities.PointCloud;
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI;
using Xunit;

// The point-cloud and surface managers' Generate runs these tasks on each row (the palettes are WPF).
public class PointCloudTaskTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "pc065-" + Guid.NewGuid().ToString("N"));

    public PointCloudTaskTests() { Directory.CreateDirectory(dir); }
    public void Dispose() { Directory.Delete(dir, true); }

    string Points(string name, params string[] lines)
    {
        string file = Path.Combine(dir, name);
        File.WriteAllLines(file, lines);
        return file;
    }

    // A text point file is imported into an index with its coordinate system, filtered by elevation,
    // and made into a grid surface (a gap is filled from its neighbour when asked).
    [Fact]
    public void ImportFilterAndGridMakeASurfaceOfTheKeptPoints()
    {
        string source = Points("a.xyz", "0,0,1,10,2", "1 0 2 20 2", "0;1;3;30;2", "2.5 2.5 50 40 6");
        string index = Path.Combine(dir, "a.isd");
        var import = new ImportTask(source, index, 32610);
        Assert.Equal(ErrCode.NoError, import.Do());
        Assert.Equal(ErrCode.NoError, import.GetResultCode());
        var info = new ISDFileInfo(index);
        Assert.Equal(32610, info.EPSG);
        Assert.Equal(50, info.ZMax);

        var elevation = new SelectionDef();
        elevation.InitElevation(0, 10);
        Assert.Equal(ErrCode.NoError, new PointDeleteTask(index, new List<SelectionDef> { elevation }).Do());
        Assert.Equal(3, ReadIndex(index).Length);

        string grid = Path.Combine(dir, "a.asc");
        var gp = new GridCreateParams { Type = FileType.ESRIAsc, CellSize = 1, SearchRadius = 2, Units = CellUnits.METER, FillGaps = true };
        var create = new GridCreateTask(index, grid, gp, false);
        Assert.Equal(ErrCode.NoError, create.Do());
        string[] lines = File.ReadAllLines(grid);
        Assert.Equal(new[] { "ncols 2", "nrows 2" }, lines.Take(2));
        Assert.Equal("3 3", lines[6]);
        Assert.Equal("1 2", lines[7]);
    }

    static string[] ReadIndex(string file) { return File.ReadAllLines(file).Skip(1).ToArray(); }

    // Add to Map of the surface manager (in a drawing; its rows are WPF-bound, so the helper's steps are called as
    // AddGridLayersToMap calls them for a folder of grids): the folder is connected as a raster feature source and
    // its class becomes a grid layer at the top of the current map, which tells its listeners.
    [Fact]
    public void GridsAreAddedToTheMapAsGridLayers()
    {
        var gp = new GridCreateParams { Type = FileType.ESRIAsc, CellSize = 1, SearchRadius = 2, Units = CellUnits.METER };
        string index = Path.Combine(dir, "s.isd");
        new ImportTask(Points("s.xyz", "0 0 1", "1 0 2", "0 1 3", "1 1 4"), index, 32610).Do();
        foreach (string grid in new[] { "two/a.asc", "two/b.asc" })
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dir, grid)));
            Assert.Equal(ErrCode.NoError, new GridCreateTask(index, Path.Combine(dir, grid), gp, false).Do());
        }
        Func<string, object[], object> helper = (name, args) => typeof(AddGridLayerHelper).GetMethod(name, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static,
            null, args.Select(a => a.GetType()).ToArray(), null).Invoke(null, args);

        var added = new List<string>();
        string[] layers = null, definitions = null;
        var files = new List<string>();
        CadHost.Host.Run(new string[0], new Script(() =>
        {
            var map = Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap();
            map.LayerAdded += (sender, e) => added.Add(e.Name);
            helper("AddToMap", new[] { helper("ConnectToRasterFolder", new object[] { Path.Combine(dir, "two") }), true });
            layers = map.GetLayers().Select(l => l.GetName()).ToArray();
            definitions = map.GetLayers().Select(l => Autodesk.Gis.Map.Platform.Utils.Util.ResourceService.GetResourceContent(l.GetLayerDefinition()).ToString()).ToArray();
            // The grid layer reads its class's features: one per grid file.
            var reader = map.GetLayers().First().SelectFeatures(new OSGeo.MapGuide.MgFeatureQueryOptions());
            while (reader.ReadNext())
                files.Add(Path.GetFileName(reader.GetString("FeatId")));
        }), new StringWriter());
        Assert.Equal(new[] { "default" }, layers);
        Assert.Equal(layers, added);
        Assert.Contains("GridLayerDefinition", definitions[0]);
        Assert.Contains("<ResourceId>Library://two.FeatureSource</ResourceId>", definitions[0]);
        Assert.Contains("<FeatureName>default:default</FeatureName>", definitions[0]);
        Assert.Equal(new[] { "a.asc", "b.asc" }, files.OrderBy(f => f));
    }

    sealed class Script : TextReader
    {
        private Action job;
        public Script(Action job) { this.job = job; }
        public override string ReadLine()
        {
            if (job == null) return null;
            var run = job;
            job = null;
            run();
            return null;
        }
    }

    // A group's files are merged into one index that takes the group's coordinate system.
    [Fact]
    public void MergeJoinsTheGroupsFiles()
    {
        string a = Points("a.xyz", "0 0 1", "1 1 2");
        string b = Points("b.txt", "5 5 9 100 3");
        string merged = Path.Combine(dir, "g.isd");
        Assert.Equal(ErrCode.NoError, new MergeTask(new List<string> { a, b }, merged, 4326, false).Do());
        Assert.Equal("ISD 4326", File.ReadLines(merged).First());
        Assert.Equal(3, ReadIndex(merged).Length);
    }

    // Failures come back as the codes the row shows: a missing source, a file that is no point file,
    // and a reprojection between two systems (the engine's transformations are not here).
    [Fact]
    public void FailuresGiveTheirCodes()
    {
        Assert.Equal(ErrCode.FileNotFound, new ImportTask(Path.Combine(dir, "none.xyz"), Path.Combine(dir, "n.isd"), 0).Do());
        Assert.Equal(ErrCode.FileWrongFormat, new ImportTask(Points("bad.xyz", "x y z"), Path.Combine(dir, "b.isd"), 0).Do());
        string index = Path.Combine(dir, "c.isd");
        new ImportTask(Points("c.xyz", "0 0 0"), index, 4326).Do();
        Assert.Equal(ErrCode.CoordSysReprojectFail, new CoorSysReprojectorTask(index, Path.Combine(dir, "d.isd"), 3857).Do());
        Assert.Equal(ErrCode.NoError, new CoorSysAssignerTask(index, 3857).Do());
        Assert.Equal(3857, new ISDFileInfo(index).EPSG);
    }
}
