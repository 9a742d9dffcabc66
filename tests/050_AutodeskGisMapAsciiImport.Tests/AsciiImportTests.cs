/*
 * Drives the ASCII import add-on inside CadHost and reads back the block references it inserts.
 * Run hands the host a Script reader whose setup action runs on the first command-line read, so
 * the map projection, a UI answerer and the import call all happen inside the host, while later
 * reads supply the typed lines. The answerer waits on Application.Idle for the import dialog,
 * fills it through its private fields and clicks OK, after which the test walks the current space.
 */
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
            // setup is cleared before it runs because the coordinate-system dialog reads the typed
            // "LL84" line through this same reader while setup is still running; without clearing,
            // that nested read would start the import again.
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

    /// <summary>
    /// Reads a private instance field by reflection; a wrong name makes GetField return null, and
    /// the call then fails with NullReferenceException.
    /// </summary>
    static T Field<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
    }

    // The add-on's call: the current map's SRS (the drawing's UTM84-10N) for the dialog, the file's
    // system typed into the coordinate-system dialog, format PENZDC, OK; then the import under its
    // progress window.
    [Fact]
    public void ImportAsciiFileInsertsTheDefaultBlockPerPointConvertedToTheMapsSystem()
    {
        var inserted = new System.Collections.Generic.List<string>();
        bool result = false;
        Run("LL84\n", () =>
        {
            Autodesk.Gis.Map.HostMapApplicationServices.Application.ActiveProject.Projection = "UTM84-10N";
            EventHandler answer = null;
            answer = (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "AsciiImportUI");
                if (dialog == null) return;
                // The handler removes itself before clicking, since the clicks can pump further
                // Idle events and the dialog must be answered only once.
                Application.Idle -= answer;
                ComboBox format = Field<ComboBox>(dialog, "cboFormat");
                format.SelectedItem = format.Items.Cast<object>().First(f => f.ToString().EndsWith("(*.PENZDC)"));
                Field<Button>(dialog, "btnEditCoordSys").PerformClick();
                Field<Button>(dialog, "btnOk").PerformClick();
            };
            // The handler must already be listening when the import opens its dialog.
            Application.Idle += answer;
            result = AsciiImportBridge.ImportASCIIFile(Path.Combine(Folder, "samples", "points.penzdc"));
            Database db = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead))
                {
                    var point = tr.GetObject(id, OpenMode.ForRead) as BlockReference;
                    // Only block references are kept; each becomes "name X Y tag=value ..." with
                    // one decimal in invariant culture, so an X of 544047.43 would show as
                    // 544047.4.
                    if (point != null)
                        inserted.Add(string.Format(CultureInfo.InvariantCulture, "{0} {1:F1} {2:F1} {3}", point.Name, point.Position.X, point.Position.Y,
                            string.Join(" ", point.AttributeCollection.Cast<ObjectId>().Select(a => (AttributeReference)tr.GetObject(a, OpenMode.ForRead)).Select(a => a.Tag + "=" + a.TextString))));
                }
            }
        });
        Assert.True(result);
        Assert.Equal(new[] { "Map_Survey_Point 544047.4 4178195.3 PTNUM=1 ELEV=10.5 DESC=TREE", "Map_Survey_Point 544922.3 4179309.5 PTNUM=2 ELEV=11.25 DESC=POLE" }, inserted);
    }
}
