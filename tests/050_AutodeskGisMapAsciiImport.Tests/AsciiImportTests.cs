using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.UI;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.AsciiImport.UI;
using Xunit;

public class AsciiImportTests
{
    static readonly string Folder = Path.GetDirectoryName(typeof(AsciiImportTests).Assembly.Location);
    static readonly Assembly Part = typeof(AsciiImportBridge).Assembly;

    sealed class Script : TextReader
    {
        private Action setup;
        private readonly StringReader lines;
        public Script(string text, Action setup) { this.setup = setup; lines = new StringReader(text); }
        public override string ReadLine()
        {
            if (setup != null) { var s = setup; setup = null; s(); }
            return lines.ReadLine();
        }
    }

    static string Run(string input, Action inDrawing)
    {
        var output = new StringWriter();
        CadHost.Host.Run(new[] { Path.Combine(Folder, "AutodeskGisMapAsciiImport.dll") }, new Script(input, inDrawing), output);
        return output.ToString();
    }

    [Fact]
    public void ImportAsciiFileEndsAtTheCurrentMapOfTheNativeEngine()
    {
        bool result = true;
        string output = Run("", () => result = AsciiImportBridge.ImportASCIIFile(Path.Combine(Folder, "samples", "points.penzdc")));
        Assert.False(result);
        Assert.Contains("; error: System.DllNotFoundException", output);
        Assert.Contains("Cannot load spatial context", output);
    }

    static T Field<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
    }

    // Behind the map read: the dialog on the drawing's system (the bridge's userCS), the file's
    // system typed into the coordinate-system dialog, format PENZDC, OK (its progress window); then
    // the import as the bridge runs it after OK, under its progress window.
    [Fact]
    public void ImportInsertsTheDefaultBlockPerPointConvertedToTheDrawingsSystem()
    {
        var inserted = new System.Collections.Generic.List<string>();
        Run("LL84\n", () =>
        {
            object processor = Activator.CreateInstance(Part.GetType("Autodesk.Gis.Map.AsciiImport.UI.AsciiImportProcessor"), true);
            MgCoordinateSystem drawing = new MgCoordinateSystemFactory().CreateFromCode("UTM84-10N");
            using (Form dialog = (Form)Activator.CreateInstance(Part.GetType("Autodesk.Gis.Map.AsciiImport.UI.AsciiImportUI"),
                new object[] { Path.Combine(Folder, "samples", "points.penzdc"), processor, drawing }))
            {
                dialog.Shown += (s, e) =>
                {
                    ComboBox format = Field<ComboBox>(dialog, "cboFormat");
                    format.SelectedItem = format.Items.Cast<object>().First(f => f.ToString().EndsWith("(*.PENZDC)"));
                    Field<Button>(dialog, "btnEditCoordSys").PerformClick();
                    Field<Button>(dialog, "btnOk").PerformClick();
                };
                Assert.Equal(DialogResult.OK, dialog.ShowDialog());
                using (var progress = new ProgressIndicator())
                {
                    processor.GetType().GetProperty("CancelHandler").SetValue(processor, Activator.CreateInstance(Part.GetType("Autodesk.Gis.Map.AsciiImport.UI.IOCancelHandler"), progress));
                    progress.Start("Import ASCII File", "", 1);
                    Assert.True((bool)processor.GetType().GetMethod("Import").Invoke(processor,
                        new[] { dialog.GetType().GetProperty("FileName").GetValue(dialog), dialog.GetType().GetProperty("SelectedFormat").GetValue(dialog), 1.0 }));
                }
            }
            Database db = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead))
                {
                    var point = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (point != null)
                        inserted.Add(string.Format(CultureInfo.InvariantCulture, "{0} {1:F1} {2:F1} {3}", point.Name, point.Position.X, point.Position.Y,
                            string.Join(" ", point.AttributeCollection.Cast<ObjectId>().Select(a => (AttributeReference)tr.GetObject(a, OpenMode.ForRead)).Select(a => a.Tag + "=" + a.TextString))));
                }
            }
        });
        Assert.Equal(new[] { "Map_Survey_Point 544047.4 4178195.3 PTNUM=1 ELEV=10.5 DESC=TREE", "Map_Survey_Point 544922.3 4179309.5 PTNUM=2 ELEV=11.25 DESC=POLE" }, inserted);
    }
}
