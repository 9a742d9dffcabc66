using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.Map.Utils;
using Autodesk.Gis.StyleConversion;
using CadHost;
using Xunit;

public class TextEditTests
{
    static readonly string Plugin = typeof(Autodesk.Gis.Map.TextEdit.UI.Commands).Assembly.Location;
    static readonly string Folder = Path.GetDirectoryName(typeof(TextEditTests).Assembly.Location);

    // The commands are registered from the plug-in; their windows are WPF, which Mono lacks, and the
    // label editor's Lisp function takes two whole numbers (the screen point) to the map engine's label
    // lookup, which its stand-in (drawing no map) does not have.
    [Fact]
    public void CommandsAreJoinedAndEndAtTheirWindowsOrTheMapEngine()
    {
        var output = new StringWriter();
        Host.Run(new[] { Plugin }, new StringReader(File.ReadAllText(Path.Combine(Folder, "samples", "TextEdit.txt"))), output);
        string[] lines = output.ToString().Split('\n');
        Assert.DoesNotContain(lines, l => l.StartsWith("Unknown command") || l.Contains("no function definition"));
        Assert.Equal(3, lines.Count(l => l.Contains("PresentationFramework")));
        int real = Array.FindIndex(lines, l => l.StartsWith("nil"));
        Assert.True(real > 0 && lines[real + 1].Contains("EntryPointNotFoundException: CSharp_AcMapMap_GetFeatureLabelFromPointInternal"), output.ToString());
    }

    [Fact]
    public void AnImageBecomesASymbolDefinitionOfItsSizeNamedAfterTheFile()
    {
        string dir = Path.Combine(Path.GetTempPath(), "sym-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        string image = Path.Combine(dir, "tree.png"), symbol = Path.Combine(dir, "tree.xml");
        using (var bitmap = new Bitmap(32, 16))
        {
            bitmap.SetPixel(3, 4, Color.Red);
            bitmap.Save(image, System.Drawing.Imaging.ImageFormat.Png);
        }
        Autodesk.Gis.Map.Utils.ImageConverter.Convert(image, symbol);
        XElement root = XElement.Load(symbol);
        Assert.Equal("tree", (string)root.Element("Name"));
        XElement img = root.Element("Graphics").Element("Image");
        Assert.Equal("32", (string)img.Element("SizeX"));
        Assert.Equal("16", (string)img.Element("SizeY"));
        using (var read = new Bitmap(new MemoryStream(Convert.FromBase64String((string)img.Element("Content")))))
            Assert.Equal(Color.Red.ToArgb(), read.GetPixel(3, 4).ToArgb());
        string[] ids = root.Element("ParameterDefinition").Elements("Parameter").Select(p => (string)p.Element("Identifier")).ToArray();
        foreach (string used in root.Descendants().Where(e => !e.HasElements).Select(e => e.Value).Where(v => v.StartsWith("%")))
            Assert.Contains(used.Trim('%'), ids);
        Directory.Delete(dir, true);
    }

    // A drawing with one block (a 4 x 2 line frame around its base point and a circle) is turned
    // into a symbol fitted into 32 x 32 mm: the block's half-widths 2 and 1 scale by 8.
    [Fact]
    public void BlocksOfADrawingBecomeSymbolsFittedIntoTheSizeAskedFor()
    {
        string dwg = Path.Combine(Path.GetTempPath(), "blocks-" + Guid.NewGuid().ToString("N") + ".dwg");
        using (var db = new Database(true, true))
        {
            using (var trans = db.TransactionManager.StartTransaction())
            {
                var table = (BlockTable)trans.GetObject(db.BlockTableId, OpenMode.ForWrite);
                var block = new BlockTableRecord { Name = "TREE" };
                table.Add(block);
                block.AppendEntity(new Line(new Point3d(-2, -1, 0), new Point3d(2, 1, 0)));
                block.AppendEntity(new Circle(Point3d.Origin, Vector3d.ZAxis, 0.5));
                trans.Commit();
            }
            db.SaveAs(dwg, DwgVersion.Current);
        }
        var converter = new ManagedBlockConverter(dwg);
        var names = new List<string>();
        Assert.True(converter.GetBlockNames(names));
        Assert.Equal(new[] { "TREE" }, names);
        double width = 32, height = 32;
        XElement symbol = XElement.Parse(converter.Convert("TREE", ref width, ref height).ToXml());
        converter.Dispose();
        Assert.Equal(32, width);
        Assert.Equal(16, height);
        Assert.Equal("TREE", (string)symbol.Element("Name"));
        string[] paths = symbol.Element("Graphics").Elements("Path").Select(p => (string)p.Element("Geometry")).ToArray();
        Assert.Equal("M -16,-8 L 16,8", paths[0]);
        Assert.StartsWith("M 4,0 L ", paths[1]);
        Assert.NotNull(symbol.Element("PointUsage"));
        File.Delete(dwg);
    }
}
