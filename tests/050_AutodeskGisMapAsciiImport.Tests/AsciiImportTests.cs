using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.AsciiImport.UI;
using Xunit;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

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

    static T Field<T>(object o, string name) { return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o); }

    // Behind the map read: the dialog on a PENZDC file with UTM84-32N, OK, then the import.
    [Fact]
    public void TheDialogAndTheImportInsertTheDefaultBlockWithItsAttributesPerPoint()
    {
        var blocks = new List<string[]>();
        Run("", () =>
        {
            object processor = Activator.CreateInstance(Part.GetType("Autodesk.Gis.Map.AsciiImport.UI.AsciiImportProcessor"), true);
            var form = (Form)Activator.CreateInstance(Part.GetType("Autodesk.Gis.Map.AsciiImport.UI.AsciiImportUI"),
                BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance, null, new object[] { Path.Combine(Folder, "samples", "points.penzdc"), processor, null }, null);
            var format = Field<ComboBox>(form, "cboFormat");
            format.SelectedIndex = format.Items.Cast<object>().ToList().FindIndex(f => f.ToString().Contains("(*.PENZDC)"));
            Field<ComboBox>(form, "cboCoordSys").Text = "UTM84-32N";
            Assert.Equal(2, Field<ListView>(form, "lstvPreview").Items.Count);
            form.GetType().GetMethod("btnOk_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
            Assert.Equal(DialogResult.OK, form.DialogResult);
            object selected = form.GetType().GetProperty("SelectedFormat").GetValue(form);
            form.Dispose();
            processor.GetType().GetMethod("Import").Invoke(processor, new object[] { Path.Combine(Folder, "samples", "points.penzdc"), selected, 2.0 });

            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var model = (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead);
                foreach (ObjectId id in model)
                {
                    var br = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    if (br == null) continue;
                    var values = new List<string> { br.Name, br.Position.X + "," + br.Position.Y + "," + br.Position.Z, br.BlockUnit.ToString() };
                    foreach (ObjectId a in br.AttributeCollection)
                    {
                        var ar = (AttributeReference)tr.GetObject(a, OpenMode.ForRead);
                        values.Add(ar.Tag + "=" + ar.TextString);
                    }
                    blocks.Add(values.ToArray());
                }
            }
        });
        Assert.Equal(2, blocks.Count);
        Assert.Equal(new[] { "Map_Survey_Point", "100,200,10.5", "Meters", "PTNUM=1", "ELEV=10.5", "DESC=TREE" }, blocks[0]);
        Assert.Equal("PTNUM=2", blocks[1][3]);
    }
}
