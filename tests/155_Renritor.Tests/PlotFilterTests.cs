/*
 * Each test builds a temporary folder holding the Town display model and a new SQLite plot
 * database for plot 7, which has two maps. PltApiUtils loads map 70's display model map from that
 * folder, computes the map's capture polygon and sets filters on the map's three layers. The
 * filters are checked after InHost returns, on the dmMap object that was loaded inside the host.
 * The folder is deleted in finally, and an IOException while deleting it is ignored.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Data.Sys;
using Renritor.Display.DisplayModelManagement;
using Renritor.Graphic;
using Renritor.Plot.Data;
using Xunit;

namespace Renritor.Plot.Api.Tests
{
    // A plot's map place holder from the plot tables: its display model map loaded from a repository,
    // its world capture and the filters the plot sets on the map's layers (PltApiUtils).
    public partial class PlotApiTests
    {
        /// <summary>
        /// Columns of PLT_PLOT_MAP after ID and parent: draw index, scale, orientation, world
        /// point, paper box, display model. Map 70 has scale 1000, orientation 100, world point
        /// 1000,2000 and paper 0,0 to 200,100. Map 71 has no scale, world point or display model.
        /// </summary>
        private const string PlotTables =
            "CREATE TABLE PLT_PLOT (ID INTEGER PRIMARY KEY, PLOT_NAME TEXT, ROTATION REAL, SCALE REAL, DISPLAYMODEL TEXT, DISPLAYMODEL_MAP TEXT);" +
            "CREATE TABLE PLT_PLOT_MAP (ID INTEGER PRIMARY KEY, FID_PARENT_PLOT INTEGER REFERENCES PLT_PLOT (ID), DRAW_INDEX INTEGER, SCALE REAL, ORIENTATION REAL," +
            " WORLD_X REAL, WORLD_Y REAL, PAPER_XMIN REAL, PAPER_YMIN REAL, PAPER_XMAX REAL, PAPER_YMAX REAL, DISPLAYMODEL TEXT, DISPLAYMODEL_MAP TEXT);" +
            "CREATE TABLE PLT_PLOT_COVER (ID INTEGER PRIMARY KEY, FID_PARENT_MAP INTEGER REFERENCES PLT_PLOT_MAP (ID));" +
            "INSERT INTO PLT_PLOT VALUES (7, 'Town', 0, 1000, NULL, NULL);" +
            "INSERT INTO PLT_PLOT_MAP VALUES (70, 7, 0, 1000, 100, 1000, 2000, 0, 0, 200, 100, 'Library://Plots/Town.DisplayModel', 'Town');" +
            "INSERT INTO PLT_PLOT_MAP VALUES (71, 7, 1, NULL, 0, NULL, NULL, 0, 0, 50, 50, NULL, NULL);";

        /// <summary>
        /// Three layers in this order: the cover, the frame, and a pipe class whose map layer Pipes
        /// is hidden. The filter assertions index them 0, 1 and 2.
        /// </summary>
        private const string TownModel =
            "<DisplayModel><Map Name='Town' CoordinateSystem='UTM84-32N'>" +
            "<Layer FeatureClass='PLT_PLOT_COVER' /><Layer FeatureClass='PLT_V_FRAME' /><Layer FeatureClass='WW_PIPE'><MapLayer Name='Pipes' Visible='false' /></Layer>" +
            "</Map></DisplayModel>";

        [Fact]
        public void PlotMapCaptureAndLayerFiltersComeFromThePlotTables()
        {
            string folder = Path.Combine(Path.GetTempPath(), "plt155-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                File.WriteAllText(Path.Combine(folder, "Town.xml"), TownModel);
                // An empty file that the SQLite connection opens as a database; the CREATE
                // statements below fill it.
                File.WriteAllBytes(Path.Combine(folder, "plot.db"), new byte[0]);
                using (SysConnection system = new SysConnection(new ConnectionIdentifier.SQLite(Path.Combine(folder, "plot.db"))))
                {
                    using (var command = system.CreateCommand(PlotTables))
                        command.ExecuteNonQuery();
                    TBConnection connection = new TBConnection(system);
                    // Azimuths are in grad, so map 70's orientation of 100 is a quarter turn.
                    connection.SetUnit(Renritor.Data.UnitSupport.MeasuringUnitType.Azimuth, Renritor.Data.UnitSupport.MeasuringUnit.Grad);
                    IPlotConnection plots = PlotConnectionFactory.Instance.CreateConnection(connection);
                    Assert.NotNull(plots);
                    IPlotBase plot = ((PlotConnection)plots).GetPlot(7);
                    Assert.Equal(2, plot.Maps.Count);
                    IPlotMap map = plot.MainMap;
                    // MainMap here is map 70, the one with draw index 0.
                    Assert.Equal(70, map.Feature.FID);

                    IDisplayModelMap dmMap = null;
                    InHost(() =>
                    {
                        dmMap = PltApiUtils.LoadDisplayModelMap(map, new[] { DisplayModelsRepositoryFactory.Create(folder) });
                        Polygon capture = null;
                        Assert.True(PltApiUtils.ApplySpatialFilterToPlotMap(map, dmMap, ref capture));
                        // 200 x 100 m from 1000,2000, turned 100 gon (a quarter) counter-clockwise.
                        Assert.Equal(900.0, capture[2].X, 6);
                        // Corner 2 is the paper's far corner, 200,100 m at 1:1000. A quarter turn
                        // counter-clockwise maps x,y to -y,x, giving -100,200, and adding the
                        // world point 1000,2000 gives 900,2200.
                        Assert.Equal(2200.0, capture[2].Y, 6);
                        foreach (IPlotMap other in plot.Maps)
                            if (other != map)
                                Assert.Throws<ArgumentException>(() => PltApiUtils.ApplySpatialFilterToPlotMap(other, dmMap));
                    });
                    // The cover layer is filtered on its parent map to both of the plot's maps, 70
                    // and 71. The frame layer is filtered on the parent plot, and the pipe layer
                    // gets a spatial GEOM INTERSECTS filter.
                    Assert.Equal("FID_PARENT_MAP IN (70,71)", dmMap.Layers[0].DisplayModelMapLayerType.Filter);
                    Assert.Equal("FID_PARENT_PLOT = 7", dmMap.Layers[1].DisplayModelMapLayerType.Filter);
                    Assert.StartsWith("GEOM INTERSECTS", dmMap.Layers[2].DisplayModelMapLayerType.Filter);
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
