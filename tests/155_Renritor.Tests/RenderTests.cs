/*
 * Each test builds a temporary SQLite plot database and runs its job inside the host's drawing.
 * WithPlot creates plots 7 and 8, opens the plot connection, hands the chosen plot to the job
 * through InHost and deletes the file afterwards. The layout and view tests work through
 * PltPlotRenderer's PltPlotDwg: they create the plot layout, switch between model space and the
 * layout (TileMode), turn the view and UCS with the plot and send the layout to the plotter, whose
 * report appears in the host's output. The rendering tests call Render in the application context
 * and check cancellation, validation, and the maps, layers, filters and viewports drawn for sample
 * plot 201. The last test places a map as a block of its exported drawing.
 */
using System;
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Display.DisplayModelManagement;
using Renritor.Display.GraphicsGeneration;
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
        /// <summary>
        /// Plot 7 is named Town, with rotation 0.5, scale 1000, a plotter, paper A4 and the
        /// landscape flag set. Plot 8 has no name, plotter or paper, and its landscape flag is 0.
        /// </summary>
        private const string RenderPlotTables =
            "CREATE TABLE PLT_PLOT (ID INTEGER PRIMARY KEY, PLOT_NAME TEXT, ROTATION REAL, SCALE REAL, DISPLAYMODEL TEXT, DISPLAYMODEL_MAP TEXT," +
            " PLOTTER TEXT, PAPER TEXT, LANDSCAPE INTEGER);" +
            "CREATE TABLE PLT_PLOT_MAP (ID INTEGER PRIMARY KEY, FID_PARENT_PLOT INTEGER REFERENCES PLT_PLOT (ID), DRAW_INDEX INTEGER, SCALE REAL, ORIENTATION REAL," +
            " WORLD_X REAL, WORLD_Y REAL, PAPER_XMIN REAL, PAPER_YMIN REAL, PAPER_XMAX REAL, PAPER_YMAX REAL, DISPLAYMODEL TEXT, DISPLAYMODEL_MAP TEXT);" +
            "INSERT INTO PLT_PLOT VALUES (7, 'Town', 0.5, 1000, NULL, NULL, 'Default Windows System Printer.pc3', 'A4', 1);" +
            "INSERT INTO PLT_PLOT VALUES (8, NULL, 0, 500, NULL, NULL, NULL, NULL, 0);";

        /// <summary>Runs the job in the host's drawing with plot 7 or 8 of a plot database made for it; gives the host's output.</summary>
        private static string WithPlot(long fid, Action<IPlotBase> job)
        {
            // Each call gets its own file, so tests share no data; the file is deleted in finally.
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
                    // The job runs inside the using block, so the connection stays open while the
                    // host runs it.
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
                // With create false and no layout made yet, the result is null.
                Assert.Null(plotDwg.GetPlotLayout(false, null));
                // Create true makes the layout, which a later lookup without create then finds.
                PltPlotLayout layout = plotDwg.GetPlotLayout(true, null);
                Assert.Equal(layout.LayoutExists, plotDwg.GetPlotLayout(false, null).LayoutExists);
                layout.ResetPaper();
                // SwitchView(false) moves to the plot's layout and clears TileMode;
                // SwitchView(true) goes back to model space and sets it again.
                plotDwg.SwitchView(false);
                Assert.False(document.Database.TileMode);
                Assert.True(layout.PlottingServiceAvailable);
                // The host reports the plot as a line in its output naming plot, drawing, plotter,
                // paper, rotation and copies; the assertion after the run checks that line.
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
                // Turning this on aligns the UCS and sets the view twist to plot 7's rotation,
                // 0.5.
                plotDwg.PlotUcsView = true;
                Assert.True(plotDwg.IsUcsAlignedToPlot());
                Assert.Equal(0.5, document.Editor.GetCurrentView().ViewTwist, 9);
                // Turning it off takes the alignment away again.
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
                // This handler cancels every rendering as soon as it starts. The canceled handler
                // records whether the event names this renderer.
                connector.PlottingRendering += (sender, e) => e.Cancel = true;
                connector.PlottingRenderingCanceled += (sender, e) => canceled = e.Renderer == renderer;
                // Render outside the application context throws; ExecuteInApplicationContext runs
                // the same call inside it.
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

        // The sample's plot 201 (Renritor/sample/renritor.sql: A4 landscape on the plotter's portrait sheet, its map
        // 277 x 190 mm at 1:500 from the world point 990,1990) with a second place holder 120 x 80 mm at 1:1000 from
        // 1000,2000, turned 30 degrees (the connection's azimuth unit), whose display model of its own is in another
        // coordinate system, so it is drawn into a drawing of its own. The display models are the program's own
        // (DisplayModels beside it), as the renderer reads a place holder's.
        private const string NetworkModel =
            "<DisplayModel><Map Name='Network' CoordinateSystem='UTM84-32N'><Layer FeatureClass='PLT_PLOT_COVER' /><Layer FeatureClass='PLT_V_FRAME' />" +
            "<Layer FeatureClass='WW_PIPE'><MapLayer Name='Pipes' Visible='false' /></Layer></Map></DisplayModel>";

        [Fact]
        public void RenderDrawsTheSamplePlotsMapsAndViewports()
        {
            string file = Path.Combine(Path.GetTempPath(), "plt155-" + Guid.NewGuid().ToString("N") + ".db");
            File.WriteAllBytes(file, new byte[0]);
            // The folder the graphics generator reads display models from; it is created if
            // missing, and the two files written into it are removed in finally.
            string models = GraphicsGeneratorFactory.Instance.DisplayModelRepository.RepositoryDirectory;
            Directory.CreateDirectory(models);
            // Results are copied out of the host run and asserted only after the finally block, so
            // the files are deleted even when an assertion fails.
            string[] layers = null, windows = null;
            string frame = null, cover = null, frames = null, pipes = null, changed = null, definitions = "";
            try
            {
                File.WriteAllText(Path.Combine(models, "1.xml"), NetworkModel);
                using (SysConnection system = new SysConnection(new ConnectionIdentifier.SQLite(file)))
                {
                    // The sample script is split on a semicolon followed by a newline. A piece
                    // runs only if it has a line that is neither blank nor a -- comment, so empty
                    // or comment-only pieces, such as the text after the last statement, are
                    // skipped.
                    foreach (string statement in File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "renritor.sql")).Split(new[] { ";\n" }, StringSplitOptions.None))
                        if (System.Linq.Enumerable.Any(statement.Split('\n'), line => line.Trim().Length > 0 && !line.TrimStart().StartsWith("--")))
                            using (var command = system.CreateCommand(statement))
                                command.ExecuteNonQuery();
                    TBConnection connection = new TBConnection(system);
                    // Other.xml also names its map Network but uses LL84, a coordinate system
                    // unlike the plot's UTM84-32N. Its pipe layer takes the connection's document
                    // as its feature source.
                    File.WriteAllText(Path.Combine(models, "Other.xml"), "<DisplayModel><Map Name='Network' CoordinateSystem='LL84'><Layer FeatureClass='PLT_V_FRAME' /><Layer FeatureClass='WW_PIPE' FeatureSourceResourceId='"
                        + connection.DocumentName + "'><MapLayer Name='Pipes' /></Layer></Map></DisplayModel>");
                    // The paper box 160,20 to 280,100 is the 120 x 80 mm window of the second
                    // place holder, with draw index 1, scale 1000, orientation 30 and display
                    // model Other.
                    using (var command = system.CreateCommand("INSERT INTO PLT_PLOT_MAP VALUES (302, 201, 1, 1000, 30, 1000, 2000, 160, 20, 280, 100, 'Other', 'Other', NULL, NULL)"))
                        command.ExecuteNonQuery();
                    connection.SetUnit(Renritor.Data.UnitSupport.MeasuringUnitType.Length, Renritor.Data.UnitSupport.MeasuringUnit.Meter);
                    // Because azimuths are in degrees, orientation 30 becomes a viewport twist of
                    // minus 30 degrees, -pi/6 = -0.523599 radians.
                    connection.SetUnit(Renritor.Data.UnitSupport.MeasuringUnitType.Azimuth, Renritor.Data.UnitSupport.MeasuringUnit.Degree);
                    IPlotBase plot = ((PlotConnection)PlotConnectionFactory.Instance.CreateConnection(connection)).GetPlot(201);
                    InHost(() =>
                    {
                        PltPlotRenderer renderer = new PltPlotRenderer(plot, Application.DocumentManager.MdiActiveDocument);
                        renderer.ShowProgressBar = false;
                        Application.DocumentManager.ExecuteInApplicationContext(data => renderer.Render(), null);
                        // The map Network whose layers are read below is the one in the plot
                        // drawing's database.
                        var service = Autodesk.Gis.Map.Platform.AcMapMapManagementService.GetInstance(renderer.PlotDwg.QuadatorDocument.Database);
                        var network = service.GetMaps().GetItem("Network").GetLayers();
                        layers = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(network, l => l.GetName() + " " + l.GetFeatureClassName() + " " + l.IsVisible()));
                        // Every layer of the plot's map reads from the connection's document.
                        Assert.True(System.Linq.Enumerable.All(network, l => l.GetFeatureSourceId() == connection.DocumentName));
                        var resources = (OSGeo.MapGuide.MgResourceService)Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.ResourceService);
                        // The frame layer's definition XML; its filter is checked after the run.
                        frame = resources.GetResourceContent(network.GetItem("PLT_V_FRAME").GetLayerDefinition()).ToString();
                        var features = (OSGeo.MapGuide.MgFeatureService)Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.FeatureService);
                        // Selects a layer's features with a filter (null for none) and joins each
                        // GEOM, read from its binary form and written as WKT, each followed by a
                        // semicolon and a space.
                        Func<string, string, string> read = (name, filter) =>
                        {
                            var layer = network.GetItem(name);
                            var options = new OSGeo.MapGuide.MgFeatureQueryOptions();
                            options.SetFilter(filter);
                            var reader = features.SelectFeatures(new OSGeo.MapGuide.MgResourceIdentifier(layer.GetFeatureSourceId()), layer.GetFeatureClassName(), options);
                            string read_ = "";
                            while (reader.ReadNext())
                                read_ += new OSGeo.MapGuide.MgWktReaderWriter().Write(new OSGeo.MapGuide.MgAgfReaderWriter().Read(reader.GetGeometry("GEOM"))) + "; ";
                            reader.Close();
                            return read_;
                        };
                        cover = read("PLT_PLOT_COVER", "FID_PARENT_PLOT = 201");
                        frames = read("PLT_V_FRAME", "FID_PARENT_PLOT = 201");
                        pipes = read("Pipes", null);
                        // Pipe 2 is changed between two reads, so the second read shows whether
                        // the layer returns the row as it is now.
                        using (var command = system.CreateCommand("UPDATE WW_PIPE SET GEOM = 'LINESTRING (1050 2000, 1100 2050)' WHERE ID = 2"))
                            command.ExecuteNonQuery();
                        changed = read("Pipes", null);
                        // Each viewport of the plot layout is opened read-only and recorded as its
                        // size, view height, twist and the rounded corners of its model-space
                        // extents.
                        using (Transaction transaction = renderer.PlotDwg.QuadatorDocument.TransactionManager.StartTransaction())
                            windows = System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Select(renderer.PlotDwg.GetPlotLayout(false, null).Viewports, v =>
                            {
                                Viewport viewport = (Viewport)transaction.GetObject(v.ViewportObjectId, OpenMode.ForRead);
                                // The view height is the model-space height on view. The 210 mm
                                // sheet at 1:500 shows 105 m, the 190 mm map 95 m, and the 80 mm
                                // place holder at 1:1000 shows 80 m.
                                return viewport.Width + " x " + viewport.Height + ", " + Math.Round(viewport.ViewHeight, 3) + " high, twist " + Math.Round(viewport.TwistAngle, 6) + ":"
                                    + string.Concat(System.Linq.Enumerable.Select(v.ModelSpaceViewExtents, p => " " + Math.Round(p.X, 3) + "," + Math.Round(p.Y, 3)));
                            }));
                        // One layout element definition per viewport: the first is named
                        // MapViewport, and later ones add their index, 1, 2 and so on.
                        for (int i = 0; i < windows.Length; i++)
                            definitions += resources.GetResourceContent(new OSGeo.MapGuide.MgResourceIdentifier("Library://MapViewport" + (i == 0 ? "" : i.ToString()) + ".PrintLayoutElementDefinition")).ToString();
                    });
                }
            }
            finally
            {
                File.Delete(file);
                File.Delete(Path.Combine(models, "1.xml"));
                File.Delete(Path.Combine(models, "Other.xml"));
            }
            // The plot's map holds the display model's layers, each over its class within the document's schema.
            string schema = Path.GetFileNameWithoutExtension(file);
            // Class names carry the database file's name, without its extension, as their schema.
            Assert.Equal(new[] { "PLT_PLOT_COVER " + schema + ":PLT_PLOT_COVER True", "PLT_V_FRAME " + schema + ":PLT_V_FRAME True", "Pipes " + schema + ":WW_PIPE False" }, layers);
            // The other drawing's same-named map left the plot's definitions as they were.
            Assert.Contains("<Filter>FID_PARENT_PLOT = 201</Filter>", frame);
            // The plot's cover (the sheet, 985,1985 - 1133.5,2090, its map's frame left open) and the place holders' frames on it.
            Assert.Equal("POLYGON ((985 1985, 1133.5 1985, 1133.5 2090, 985 2090, 985 1985), (990 1990, 1128.5 1990, 1128.5 2085, 990 2085, 990 1990)); ", cover);
            // The sheet's paper origin lies at world 985,1985, and 1 mm of paper is 0.5 m at
            // 1:500. The main map's paper 10,10 to 287,200 gives 990,1990 to 1128.5,2085. The
            // place holder's paper 160,20 to 280,100 gives 1065,1995 to 1125,2035.
            Assert.Equal("POLYGON ((990 1990, 1128.5 1990, 1128.5 2085, 990 2085, 990 1990)); POLYGON ((1065 1995, 1125 1995, 1125 2035, 1065 2035, 1065 1995)); ", frames);
            // The layers read the user's rows, a changed row as it is now.
            Assert.Equal("LINESTRING (1000 2000, 1050 2000); LINESTRING (1050 2000, 1100 2030); ", pipes);
            // After the update, the second geometry ends at 1100,2050 instead of 1100,2030.
            Assert.Equal("LINESTRING (1000 2000, 1050 2000); LINESTRING (1050 2000, 1100 2050); ", changed);
            // The main viewport spans the turned sheet at 1:500; the place holders show their world windows: 138.5 x 95 m,
            // and 120 x 80 m turned 30 degrees (120 cos 30 = 103.923, 80 cos 30 = 69.282).
            Assert.Equal(new[]
            {
                "297 x 210, 105 high, twist 0: 985,1985 1133.5,1985 1133.5,2090 985,2090 985,1985",
                "277 x 190, 95 high, twist 0: 990,1990 1128.5,1990 1128.5,2085 990,2085 990,1990",
                "120 x 80, 80 high, twist -0.523599: 1000,2000 1103.923,2060 1063.923,2129.282 960,2069.282 1000,2000",
            }, windows);
            // The two viewports over the plot's map hide its visible cover (the other map has none).
            Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(definitions, "<HiddenLayers>\\s*<Name>PLT_PLOT_COVER</Name>").Count);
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
                        // InsertUnscaled fills placed; the repository is disposed when the block
                        // ends.
                        using (PltExternalDrawingRepository repository = new PltExternalDrawingRepository(new PltPlotRenderer(plot, document).PlotDwg))
                        {
                            // Map 70 is exported to a drawing file of its own and inserted as a
                            // block into the current document, which stays the active one.
                            repository.InsertUnscaled(ref placed, plot.MainMap, new[] { DisplayModelsRepositoryFactory.Create(folder) });
                            Assert.True(File.Exists(repository.GetFilename(plot.MainMap)));
                            Assert.Same(document, Application.DocumentManager.MdiActiveDocument);
                        }
                        using (Transaction transaction = document.Database.TransactionManager.StartTransaction())
                        {
                            // The block is named after map 70, carries that FID under
                            // ADSK_RENRITOR_PLOT_BLOCK_MAP_FID, and its reference sits on a layer
                            // named after the block.
                            BlockReference reference = (BlockReference)transaction.GetObject(placed.BlockRefId, OpenMode.ForRead);
                            BlockTableRecord block = (BlockTableRecord)transaction.GetObject(reference.BlockTableRecord, OpenMode.ForRead);
                            Assert.Equal("Plot Map 70", block.Name);
                            Assert.Equal("70", new PltXDataReader(block).GetParameter("ADSK_RENRITOR_PLOT_BLOCK_MAP_FID"));
                            Assert.Equal("Plot Map 70 Reference", reference.Layer);
                            transaction.Commit();
                        }
                    });
                }
            }
            finally
            {
                // Cleanup does not fail the test when the folder is still in use.
                try { Directory.Delete(folder, true); } catch (IOException) { }
            }
        }
    }
}
