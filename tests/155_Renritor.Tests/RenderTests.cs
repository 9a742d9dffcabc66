using System;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Display.DisplayModelManagement;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Data.Sys;
using Renritor.Plot.Data;
using Xunit;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;

namespace Renritor.Plot.Api.Tests
{
    // Plotting as the plot API is started: the renderer of a plot and its drawing (PltPlotRenderer,
    // PltPlotDwg), the plot's layout with its plot settings sent to the plotter (PltPlotLayout), the
    // start of a rendering (its rendering event and the plot's validation), and a plot map placed as a
    // block from its exported drawing, as the renderer does once the map engine has drawn the maps
    // (PltExternalDrawingRepository, PlotMapBlockImporter).
    public partial class PlotApiTests
    {
        private const string RenderPlotTables =
            "CREATE TABLE PLT_PLOT (ID INTEGER PRIMARY KEY, PLOT_NAME TEXT, ROTATION REAL, SCALE REAL, DISPLAYMODEL TEXT, DISPLAYMODEL_MAP TEXT," +
            " PLOTTER TEXT, PAPER TEXT, LANDSCAPE INTEGER);" +
            "CREATE TABLE PLT_PLOT_MAP (ID INTEGER PRIMARY KEY, FID_PARENT_PLOT INTEGER REFERENCES PLT_PLOT (ID), DRAW_INDEX INTEGER, SCALE REAL, ORIENTATION REAL," +
            " WORLD_X REAL, WORLD_Y REAL, PAPER_XMIN REAL, PAPER_YMIN REAL, PAPER_XMAX REAL, PAPER_YMAX REAL, DISPLAYMODEL TEXT, DISPLAYMODEL_MAP TEXT);" +
            "INSERT INTO PLT_PLOT VALUES (7, 'Town', 0.5, 1000, NULL, NULL, 'Default Windows System Printer.pc3', 'A4', 1);" +
            "INSERT INTO PLT_PLOT VALUES (8, NULL, 0, 500, NULL, NULL, NULL, NULL, 0);" +
            "INSERT INTO PLT_PLOT VALUES (9, 'Town', 0, 1000, 'Library://Plots/Town.DisplayModel', 'Town', 'Default Windows System Printer.pc3', 'A4', 0);" +
            "INSERT INTO PLT_PLOT_MAP VALUES (90, 9, 0, 500, 1.5707963267948966, 1000, 2000, 10, 10, 410, 287, NULL, NULL);" +
            "CREATE TABLE TB_FEATURECLASS (ID INTEGER PRIMARY KEY, NAME TEXT, TYPE TEXT, TABLE_NAME TEXT);" +
            "INSERT INTO TB_FEATURECLASS VALUES (1, 'Pipe', 'Line', 'WW_PIPE');" +
            "CREATE TABLE WW_PIPE (ID INTEGER PRIMARY KEY, X REAL, Y REAL); INSERT INTO WW_PIPE VALUES (1, 1050, 2100); INSERT INTO WW_PIPE VALUES (2, 1150, 2120);";

        /// <summary>Runs the job in the host's drawing with plot 7 or 8 of a plot database made for it; gives the host's output.</summary>
        private static string WithPlot(long fid, Action<IPlotBase> job)
        {
            string file = Path.Combine(Path.GetTempPath(), "plt155-" + Guid.NewGuid().ToString("N") + ".db");
            File.WriteAllBytes(file, new byte[0]);
            try
            {
                using (SysConnection system = new SysConnection(new ConnectionIdentifier.SQLite(file)))
                {
                    using (var command = system.CreateCommand(RenderPlotTables))
                        command.ExecuteNonQuery();
                    IPlotConnection plots = PlotConnectionFactory.Instance.CreateConnection(new TBConnection(system));
                    IPlotBase plot = ((PlotConnection)plots).GetPlot(fid);
                    return InHost(() => job(plot));
                }
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void PlotLayoutTakesThePlotsPlotterAndPaperAndIsPlotted()
        {
            string output = WithPlot(7, plot =>
            {
                Document document = Application.DocumentManager.MdiActiveDocument;
                PltPlotDwg plotDwg = new PltPlotRenderer(plot, document).PlotDwg;
                Assert.Null(plotDwg.GetPlotLayout(false, null));
                PltPlotLayout layout = plotDwg.GetPlotLayout(true, null);
                Assert.Equal(layout.LayoutExists, plotDwg.GetPlotLayout(false, null).LayoutExists);
                layout.ResetPaper();
                plotDwg.SwitchView(false);
                Assert.False(document.Database.TileMode);
                Assert.True(layout.PlottingServiceAvailable);
                Assert.True(layout.SendToPlotter(false, 2));
                plotDwg.SwitchView(true);
                Assert.True(document.Database.TileMode);
            });
            // A landscape plot on the portrait A4 sheet is turned a quarter.
            Assert.Contains("Plotted Town of Drawing1.dwg: Default Windows System Printer.pc3, A4, Degrees090, 2 copies", output);
        }

        [Fact]
        public void PlotDrawingsViewAndUcsTurnWithThePlot()
        {
            WithPlot(7, plot =>
            {
                Document document = Application.DocumentManager.MdiActiveDocument;
                PltPlotDwg plotDwg = new PltPlotRenderer(plot, document).PlotDwg;
                Assert.False(plotDwg.IsUcsAlignedToPlot());
                plotDwg.PlotUcsView = true;
                Assert.True(plotDwg.IsUcsAlignedToPlot());
                Assert.Equal(0.5, document.Editor.GetCurrentView().ViewTwist, 9);
                plotDwg.PlotUcsView = false;
                Assert.False(plotDwg.IsUcsAlignedToPlot());
                // The drawing has no layout of the plot yet.
                Assert.Throws<PlotLayoutNotFoundException>(() => plotDwg.SwitchView(false));
            });
        }

        [Fact]
        public void RenderingCanBeCancelledAndNeedsANamedPlot()
        {
            WithPlot(7, plot =>
            {
                PltPlotRenderer renderer = new PltPlotRenderer(plot, Application.DocumentManager.MdiActiveDocument);
                renderer.ShowProgressBar = false;
                PltAutoCadConnector connector = PltAutoCadConnector.GetCurrent(plot.Connection);
                bool canceled = false;
                connector.PlottingRendering += (sender, e) => e.Cancel = true;
                connector.PlottingRenderingCanceled += (sender, e) => canceled = e.Renderer == renderer;
                Assert.Throws<NotInApplicationContextException>(() => renderer.Render());
                Application.DocumentManager.ExecuteInApplicationContext(data => renderer.Render(), null);
                Assert.True(renderer.Canceled && canceled);
            });
            WithPlot(8, plot =>
            {
                PltPlotRenderer renderer = new PltPlotRenderer(plot, Application.DocumentManager.MdiActiveDocument);
                renderer.ShowProgressBar = false;
                Assert.Throws<PlotDataInvalidException>(() =>
                    Application.DocumentManager.ExecuteInApplicationContext(data => renderer.Render(), null));
                Assert.False(renderer.Canceled);
            });
        }

        // A plot with a display model (of a folder repository) and a place holder (400 x 277 mm at 1:500, the world
        // turned a quarter) is rendered: its map drawn by the graphics generator into a map of the plot drawing named
        // after the display model map, with a layer per display model layer reading the plot connection's features, the plot's paper space layout made with
        // the place holder's viewport showing its world capture, and the rendered event raised.
        [Fact]
        public void RenderDrawsThePlotsDisplayModelMap()
        {
            string folder = Path.Combine(Path.GetTempPath(), "plt155-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "Town.xml"), TownModel);
            string[] maps = null, layers = null, window = null, sheet = null;
            string viewport = null, frame = null, source = null, pipes = null, changed = null;
            double viewHeight = 0;
            bool rendered = false;
            WithPlot(9, plot =>
            {
                PltAutoCadConnector.GetCurrent(plot.Connection).PlottingRendered += (sender, e) => rendered = true;
                PltPlotRenderer renderer = new PltPlotRenderer(plot, Application.DocumentManager.MdiActiveDocument);
                renderer.ShowProgressBar = false;
                renderer.DisplayModelLookupRepositories.Add(DisplayModelsRepositoryFactory.Create(folder));
                plot.Connection.Connection.SetUnit(Renritor.Data.UnitSupport.MeasuringUnitType.Length, Renritor.Data.UnitSupport.MeasuringUnit.Meter);
                Application.DocumentManager.ExecuteInApplicationContext(data => renderer.Render(), null);
                var service = Autodesk.Gis.Map.Platform.AcMapMapManagementService.GetInstance(renderer.PlotDwg.QuadatorDocument.Database);
                maps = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(service.GetMaps(), m => m.GetName()));
                var town = service.GetMaps().GetItem("Town").GetLayers();
                layers = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(town, l => l.GetName() + " " + l.GetFeatureClassName() + " " + l.IsVisible()));
                source = plot.Connection.Connection.DocumentName;
                Assert.True(System.Linq.Enumerable.All(town, l => l.GetFeatureSourceId() == source));
                var resources = (OSGeo.MapGuide.MgResourceService)Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.ResourceService);
                frame = resources.GetResourceContent(town.GetItem("PLT_V_FRAME").GetLayerDefinition()).ToString();
                var features = (OSGeo.MapGuide.MgFeatureService)Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.FeatureService);
                Func<string> read = () =>
                {
                    var layer = town.GetItem("Pipes");
                    var reader = features.SelectFeatures(new OSGeo.MapGuide.MgResourceIdentifier(layer.GetFeatureSourceId()), layer.GetFeatureClassName(), null);
                    string points = "";
                    while (reader.ReadNext())
                        points += new OSGeo.MapGuide.MgAgfReaderWriter().Read(reader.GetGeometry("Geometry")).Envelope().LowerLeft.X + " ";
                    reader.Close();
                    return points;
                };
                pipes = read();
                using (var command = plot.Connection.Connection.TBSysConnection.CreateCommand("UPDATE WW_PIPE SET X = 1250 WHERE ID = 2"))
                    command.ExecuteNonQuery();
                changed = read();
                PltPlotLayout layout = renderer.PlotDwg.GetPlotLayout(false, null);
                PltPlotViewport placeHolder = System.Linq.Enumerable.Last(layout.Viewports);
                window = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(placeHolder.ModelSpaceViewExtents, p => Math.Round(p.X, 3) + "," + Math.Round(p.Y, 3)));
                using (Transaction transaction = renderer.PlotDwg.QuadatorDocument.TransactionManager.StartTransaction())
                    viewHeight = ((Viewport)transaction.GetObject(placeHolder.ViewportObjectId, OpenMode.ForRead)).ViewHeight;
                viewport = resources.GetResourceContent(new OSGeo.MapGuide.MgResourceIdentifier("Library://MapViewport.PrintLayoutElementDefinition")).ToString()
                    + resources.GetResourceContent(new OSGeo.MapGuide.MgResourceIdentifier("Library://MapViewport1.PrintLayoutElementDefinition")).ToString();
                sheet = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(System.Linq.Enumerable.First(layout.Viewports).ModelSpaceViewExtents, p => Math.Round(p.X, 3) + "," + Math.Round(p.Y, 3)));
            });
            Directory.Delete(folder, true);
            Assert.Contains("Town", maps);
            Assert.True(rendered);
            // The map holds the display model's layers over the plot connection's classes, with their names, visibility and filters.
            Assert.Equal(new[] { "PLT_PLOT_COVER PLT_PLOT_COVER True", "PLT_V_FRAME PLT_V_FRAME True", "Pipes WW_PIPE False" }, layers);
            Assert.Contains("<Filter>FID_PARENT_PLOT = 9</Filter>", frame);
            // The layers read the user's features from the plot connection's document: a changed row is read as it is.
            Assert.Equal("1050 1150 ", pipes);
            Assert.Equal("1050 1250 ", changed);
            // The place holder's viewport shows its world capture: 200 m x 138.5 m from (1000, 2000), turned a quarter.
            Assert.Equal(138.5, viewHeight, 9);
            Assert.Equal(new[] { "1000,2000", "1000,2200", "861.5,2200", "861.5,2000", "1000,2000" }, window);
            // The main viewport shows the A4 sheet at the plot's 1:1000, the place holder's corner at its world point.
            Assert.Equal(new[] { "990,1990", "1200,1990", "1200,2287", "990,2287", "990,1990" }, sheet);
            // The place holder's map viewport is defined over a map of its own, the plot's over the plot map, in metres.
            Assert.Contains("<MapName>Map 1</MapName>", viewport);
            Assert.Contains("<MapName>Town</MapName>", viewport);
            Assert.Contains("<LengthUnitCode>1</LengthUnitCode>", viewport);
        }

        [Fact]
        public void PlotMapIsPlacedAsAMarkedBlockOfItsExportedDrawing()
        {
            string folder = Path.Combine(Path.GetTempPath(), "plt155-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                File.WriteAllText(Path.Combine(folder, "Town.xml"), TownModel);
                File.WriteAllBytes(Path.Combine(folder, "plot.db"), new byte[0]);
                using (SysConnection system = new SysConnection(new ConnectionIdentifier.SQLite(Path.Combine(folder, "plot.db"))))
                {
                    using (var command = system.CreateCommand(PlotTables))
                        command.ExecuteNonQuery();
                    IPlotBase plot = ((PlotConnection)PlotConnectionFactory.Instance.CreateConnection(new TBConnection(system))).GetPlot(7);
                    InHost(() =>
                    {
                        Document document = Application.DocumentManager.MdiActiveDocument;
                        PltDisplayModelMapBlockRefDescriptor placed = null;
                        using (PltExternalDrawingRepository repository = new PltExternalDrawingRepository(new PltPlotRenderer(plot, document).PlotDwg))
                        {
                            repository.InsertUnscaled(ref placed, plot.MainMap, new[] { DisplayModelsRepositoryFactory.Create(folder) });
                            Assert.True(File.Exists(repository.GetFilename(plot.MainMap)));
                            Assert.Same(document, Application.DocumentManager.MdiActiveDocument);
                        }
                        using (Transaction transaction = document.Database.TransactionManager.StartTransaction())
                        {
                            BlockReference reference = (BlockReference)transaction.GetObject(placed.BlockRefId, OpenMode.ForRead);
                            BlockTableRecord block = (BlockTableRecord)transaction.GetObject(reference.BlockTableRecord, OpenMode.ForRead);
                            Assert.Equal("string_exportBlockName 70", block.Name);
                            Assert.Equal("70", new PltXDataReader(block).GetParameter("ADSK_RENRITOR_PLOT_BLOCK_MAP_FID"));
                            Assert.Equal("string_exportBlockRefLayerName string_exportBlockName 70", reference.Layer);
                            transaction.Commit();
                        }
                    });
                }
            }
            finally
            {
                try { Directory.Delete(folder, true); } catch (IOException) { }
            }
        }
    }
}
