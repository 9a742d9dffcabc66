/*
 * Reads plots and their map place holders from the SQLite database behind a data connection. The
 * factory first checks sqlite_master for both plot tables and only then builds a PlotConnection,
 * optionally tied to the application document that uses the same connection. PlotConnection loads
 * plot rows and map rows; a Plot reads its maps, in draw order, when it is built. Plot and PlotMap
 * read every value straight from their feature through the shared Number and Text helpers. A
 * missing column becomes NaN or null, and callers treat that as "not set".
 */
using System;
using System.Collections.Generic;
using System.Data;
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;
using Renritor.Plot.Data.Model;

namespace Renritor.Plot.Data
{
    /// <summary>Makes the plot connection of a data connection whose database holds the plot data model.</summary>
    public sealed class PlotConnectionFactory
    {
        /// <summary>
        /// Single shared factory; the private constructor leaves Instance as the only way to reach
        /// it.
        /// </summary>
        private static readonly PlotConnectionFactory instance = new PlotConnectionFactory();

        private PlotConnectionFactory() { }

        public static PlotConnectionFactory Instance { get { return instance; } }

        /// <summary>Whether the database holds the plot tables (PLT_PLOT and PLT_PLOT_MAP).</summary>
        public bool HasPlotDataModel(TBConnection connection)
        {
            if (null == connection)
                return false;
            // Counts the table names that match either plot table, ignoring case; only a count of
            // two counts as a plot data model.
            int found = 0;
            // sqlite_master lists every object in the database, and the type filter keeps only
            // tables.
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT name FROM sqlite_master WHERE type = 'table'"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    string name = reader.GetString(0);
                    if (string.Equals(name, PlotConnection.PlotTable, StringComparison.OrdinalIgnoreCase) ||
                        string.Equals(name, PlotConnection.PlotMapTable, StringComparison.OrdinalIgnoreCase))
                        found++;
                }
            }
            // A database that holds only one of the two tables gives false, as does a null
            // connection.
            return found == 2;
        }

        /// <summary>The plot connection of the data connection; null where its database has no plot data model.</summary>
        public IPlotConnection CreateConnection(TBConnection connection)
        {
            // No plot connection is made unless both tables are found.
            return HasPlotDataModel(connection) ? new PlotConnection(connection) : null;
        }

        /// <summary>The plot connection of the data connection of one of the application's open documents (that document's); null as above.</summary>
        public IPlotConnection CreateConnection(Renritor.Forms.Application application, TBConnection connection)
        {
            // The cast holds because the other overload returns either a PlotConnection or null.
            PlotConnection plotConnection = (PlotConnection)CreateConnection(connection);
            if (null != plotConnection && null != application)
            {
                // Every document is checked, so if several documents share the connection, the
                // last one found is kept.
                foreach (Renritor.Forms.Document document in application.Documents)
                {
                    if (document.Connection == connection)
                        plotConnection.Document = document;
                }
            }
            return plotConnection;
        }
    }

    /// <summary>
    /// The plots of a data connection: plots and templates in PLT_PLOT (name, rotation, scale,
    /// display model and map), their map place holders in PLT_PLOT_MAP (parent plot, draw index,
    /// scale, orientation, world point, paper rectangle, display model and map).
    /// </summary>
    public sealed partial class PlotConnection : IPlotConnection
    {
        internal const string PlotTable = "PLT_PLOT";
        internal const string PlotMapTable = "PLT_PLOT_MAP";

        internal PlotConnection(TBConnection connection)
        {
            Connection = connection;
        }

        public TBConnection Connection { get; private set; }

        /// <summary>
        /// Uses the connection's length unit only when it really is a length unit and falls back to
        /// metres otherwise; measuringUnitComplying tells the caller which case applied, and
        /// isPhysical is always set to true.
        /// </summary>
        public void GetDefaultLengthUnit(ref MeasuringUnit lengthUnit, ref bool measuringUnitComplying, ref bool isPhysical)
        {
            MeasuringUnit unit = Connection.GetUnit(MeasuringUnitType.Length);
            measuringUnitComplying = MeasuringUnitType.Length == UnitDefinitions.UnitDef(unit).UnitType;
            lengthUnit = measuringUnitComplying ? unit : MeasuringUnit.Meter;
            isPhysical = true;
        }

        /// <summary>The plot (or template) of the id with its maps; null where there is none.</summary>
        public IPlotBase GetPlot(long fid)
        {
            // With no group given, CreatePlot builds a template or a plain plot from IS_TEMPLATE,
            // and the plot finds its parent group later on demand.
            Feature feature = Connection.GetFeature(PlotTable, fid);
            return null == feature ? null : CreatePlot(feature, null);
        }

        /// <summary>
        /// The map rows of a plot, sorted by DRAW_INDEX so that the plot's Maps list comes out in
        /// draw order.
        /// </summary>
        internal List<Feature> ReadMaps(long plotFid)
        {
            List<Feature> maps = new List<Feature>();
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand(
                "SELECT ID FROM PLT_PLOT_MAP WHERE FID_PARENT_PLOT = @plot ORDER BY DRAW_INDEX", "@plot", plotFid))
            using (IDataReader reader = command.ExecuteReader())
            {
                // All ids are read and the reader is closed before any feature is loaded, so no
                // further reads run while the query is still open.
                List<long> ids = new List<long>();
                while (reader.Read())
                    ids.Add(Convert.ToInt64(reader.GetValue(0)));
                reader.Close();
                foreach (long id in ids)
                    maps.Add(Connection.GetFeature(PlotMapTable, id));
            }
            return maps;
        }

        /// <summary>
        /// NaN where the feature has no attribute of that column; the callers test for NaN to mean
        /// "not set".
        /// </summary>
        internal static double Number(Feature feature, string column)
        {
            Renritor.Data.Attribute attribute = feature.Attributes[column];
            return null == attribute ? double.NaN : attribute.ValueDouble;
        }

        /// <summary>
        /// Null where the feature has no attribute of that column.
        /// </summary>
        internal static string Text(Feature feature, string column)
        {
            Renritor.Data.Attribute attribute = feature.Attributes[column];
            return null == attribute ? null : attribute.ValueString;
        }
    }

    /// <summary>A display model and its map, as a plot or map place holder names them.</summary>
    internal sealed class PlotDisplayModelInfo : IPlotDisplayModelInfo
    {
        public PlotDisplayModelInfo()
        {
        }

        /// <summary>
        /// Reads the display model and its map from the DISPLAYMODEL and DISPLAYMODEL_MAP columns
        /// of a plot or map row.
        /// </summary>
        public PlotDisplayModelInfo(Feature feature)
        {
            DisplayModel = PlotConnection.Text(feature, "DISPLAYMODEL");
            DisplayModelMap = PlotConnection.Text(feature, "DISPLAYMODEL_MAP");
        }

        public string DisplayModel { get; set; }

        public string DisplayModelMap { get; set; }
    }

    /// <summary>A plot (or template) of the plot table with its map place holders, the main map (draw index 0) first.</summary>
    internal partial class Plot : IPlotBase
    {
        private readonly List<IPlotMap> maps = new List<IPlotMap>();

        /// <summary>
        /// The maps are read once, here; they are only rebuilt by Refresh.
        /// </summary>
        public Plot(PlotConnection connection, Feature feature)
        {
            Connection = connection;
            Feature = feature;
            DisplayModel = new PlotDisplayModelInfo(feature);
            foreach (Feature map in connection.ReadMaps(feature.FID))
                maps.Add(new PlotMap(this, map));
        }

        public Feature Feature { get; private set; }

        public IPlotConnection Connection { get; private set; }

        public string Name { get { return PlotConnection.Text(Feature, "PLOT_NAME"); } }

        public ICollection<IPlotMap> Maps { get { return maps; } }

        public IPlotMap MainMap
        {
            // Null when no map has draw index 0; when several do, the first in draw order is
            // returned.
            get { return maps.Find(m => 0 == m.DrawIndex); }
        }

        public IPlotDisplayModelInfo DisplayModel { get; private set; }

        public double Rotation
        {
            get
            {
                double rotation = PlotConnection.Number(Feature, "ROTATION");
                // A plot with no ROTATION value counts as unrotated.
                return double.IsNaN(rotation) ? 0.0 : rotation;
            }
        }

        /// <summary>
        /// A missing SCALE reaches Scale as NaN.
        /// </summary>
        public Scale PlotScale { get { return new Scale(PlotConnection.Number(Feature, "SCALE")); } }
    }

    /// <summary>A map place holder of a plot.</summary>
    internal sealed partial class PlotMap : IPlotMap
    {
        public PlotMap(Plot parent, Feature feature)
        {
            Parent = parent;
            Feature = feature;
            displayModel = new PlotDisplayModelInfo(feature);
        }

        public Feature Feature { get; private set; }

        public IPlotConnection Connection { get { return Parent.Connection; } }

        public IPlotBase Parent { get; private set; }

        public int DrawIndex { get { return (int)PlotConnection.Number(Feature, "DRAW_INDEX"); } }

        public Polygon PlotCapture
        {
            get
            {
                double xMin = PlotConnection.Number(Feature, "PAPER_XMIN"), yMin = PlotConnection.Number(Feature, "PAPER_YMIN");
                double xMax = PlotConnection.Number(Feature, "PAPER_XMAX"), yMax = PlotConnection.Number(Feature, "PAPER_YMAX");
                // A single NaN makes the sum NaN, so one test covers any missing bound; an empty
                // or inverted rectangle gives null too. For example, PAPER_XMIN 10 and PAPER_XMAX
                // 10 gives null.
                if (double.IsNaN(xMin + yMin + xMax + yMax) || xMax <= xMin || yMax <= yMin)
                    return null;
                // A closed ring that starts at (xMin, yMin) and is (xMax - xMin) wide and (yMax -
                // yMin) high.
                return Plot.Rectangle(xMin, yMin, xMax, yMax);
            }
        }

        public Point WorldCapture
        {
            get
            {
                double x = PlotConnection.Number(Feature, "WORLD_X"), y = PlotConnection.Number(Feature, "WORLD_Y");
                // Null when either coordinate is missing; a point is only made from both.
                return double.IsNaN(x + y) ? null : new Point(x, y);
            }
        }

        /// <summary>
        /// NaN where no orientation is set; IsCaptureDefined relies on that.
        /// </summary>
        public double Orientation { get { return PlotConnection.Number(Feature, "ORIENTATION"); } }

        public Scale PlotMapScale { get { return new Scale(PlotConnection.Number(Feature, "SCALE")); } }

        /// <summary>
        /// Collects a flag for each part that is set, then is true only if every requested flag is
        /// among them. Asking for Geometry | Scale when only the paper rectangle is set gives
        /// Geometry, which is not the request, so the result is false; asking for None is always
        /// true.
        /// </summary>
        public bool IsCaptureDefined(CaptureDefinitions definitions)
        {
            CaptureDefinitions defined = CaptureDefinitions.None;
            if (null != PlotCapture)
                defined |= CaptureDefinitions.Geometry;
            if (PlotMapScale.IsDefined)
                defined |= CaptureDefinitions.Scale;
            if (null != WorldCapture)
                defined |= CaptureDefinitions.WorldPoint;
            if (!double.IsNaN(Orientation))
                defined |= CaptureDefinitions.Orientation;
            if (!string.IsNullOrEmpty(DisplayModel.DisplayModel))
                defined |= CaptureDefinitions.DisplayModel;
            return definitions == (defined & definitions);
        }
    }
}
