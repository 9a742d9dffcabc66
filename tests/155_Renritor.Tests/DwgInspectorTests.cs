/*
 * Builds what a plot leaves in a drawing: one layer carrying the plot's extended data, one layer
 * without it, and a layout whose extension dictionary holds the ADSK_RENRITOR_PLOT_MAIN_LAYOUT
 * record. The test then checks that PltDwgInspector reports only the marked layer and that layout.
 * Before anything is added, GetLayout returns null.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Xunit;

namespace Renritor.Plot.Api.Tests
{
    // What a plot left in a drawing, as PltDwgInspector finds it: the layers marked with the plot's
    // extended data and the layout holding the plot's settings record.
    public partial class PlotApiTests
    {
        [Fact]
        public void InspectorFindsThePlotsLayersAndLayout()
        {
            InHost(() =>
            {
                Document document = Application.DocumentManager.MdiActiveDocument;
                Database database = document.Database;
                PltDwgInspector inspector = new PltDwgInspector(document);
                Assert.Null(inspector.GetLayout());
                // Kept outside the transaction so its ObjectId can be compared after the commit.
                Layout layout = new Layout();
                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    LayerTable layers = (LayerTable)transaction.GetObject(database.LayerTableId, OpenMode.ForWrite);
                    foreach (string name in new[] { "PLOT_FRAME", "OTHER" })
                    {
                        LayerTableRecord layer = new LayerTableRecord { Name = name };
                        layers.Add(layer);
                        transaction.AddNewlyCreatedDBObject(layer, true);
                        // OTHER gets no extended data, so the inspector must not report it.
                        if (name == "OTHER")
                            continue;
                        PltXDataWriter writer = new PltXDataWriter(layer, database);
                        writer.AddValue(PltConstants.LayoutPaperKey, "A4");
                        // Values are collected with AddValue and only written onto the layer by
                        // WriteXDataStack.
                        writer.WriteXDataStack();
                    }
                    DBDictionary layouts = (DBDictionary)transaction.GetObject(database.LayoutDictionaryId, OpenMode.ForWrite);
                    // A second layout without the marker, so the inspector has to pick the layout
                    // by its record and not merely because it is a layout.
                    layouts.SetAt("Layout1", new Layout());
                    layouts.SetAt("Plot", layout);
                    // Comes after SetAt, so the layout is already in the database when its
                    // extension dictionary is created.
                    layout.CreateExtensionDictionary();
                    DBDictionary extension = (DBDictionary)transaction.GetObject(layout.ExtensionDictionary, OpenMode.ForWrite);
                    extension.SetAt("ADSK_RENRITOR_PLOT_MAIN_LAYOUT", new Xrecord());
                    transaction.Commit();
                }
                using (Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    // Called while a transaction is open, and the layer names are read inside it.
                    Assert.Equal(new[] { "PLOT_FRAME" }, System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(inspector.GetPlotOwnedLayers(), l => l.Name)));
                    transaction.Commit();
                }
                // GetLayout is called with no transaction open and must find the marked layout,
                // not Layout1.
                Assert.Equal(layout.ObjectId, inspector.GetLayout().ObjectId);
            });
        }
    }
}
