/*
 * Covers a plot's reload, its printer and paper settings, and the title-block variables. Refresh
 * reloads the plot's row and rebuilds its display model and maps from the database. PlotInfo reads
 * the settings straight from the plot's row, with NaN standing for an unset number.
 * PlotTBVariableHelper builds a plot's default variables on demand and keeps written variables for
 * each TBConnection in a weak table, so they go away together with the connection object.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.CompilerServices;
using Renritor.Data;

namespace Renritor.Plot.Data
{
    internal partial class Plot
    {
        /// <summary>
        /// A new PlotInfo is made on each read and bound to the feature the plot holds now; one
        /// taken before a Refresh keeps reading the older feature.
        /// </summary>
        public IPlotInfo PlotInfo { get { return new PlotInfo(Feature); } }

        public bool InUse { get; set; }

        /// <summary>
        /// Runs in a fixed order: the row is reloaded first, and then the display model and maps
        /// are rebuilt from the new feature. Map objects taken from Maps earlier are no longer in
        /// the list afterwards.
        /// </summary>
        public void Refresh()
        {
            PlotConnection connection = (PlotConnection)Connection;
            // A row that can no longer be found leaves the old feature in place rather than null.
            Feature = connection.Connection.GetFeature(PlotConnection.PlotTable, Feature.FID) ?? Feature;
            DisplayModel = new PlotDisplayModelInfo(Feature);
            maps.Clear();
            foreach (Feature map in connection.ReadMaps(Feature.FID))
                maps.Add(new PlotMap(this, map));
        }
    }

    /// <summary>The plot settings of a plot's row: PLOTTER, PAPER, LANDSCAPE (non-zero), PAPER_WIDTH/HEIGHT, MARGIN_X/Y.</summary>
    internal sealed class PlotInfo : IPlotInfo
    {
        private readonly Feature feature;

        public PlotInfo(Feature feature)
        {
            this.feature = feature;
        }

        public string PlotterName { get { return PlotConnection.Text(feature, "PLOTTER"); } }

        public string PaperName { get { return PlotConnection.Text(feature, "PAPER"); } }

        /// <summary>
        /// An unset LANDSCAPE counts as portrait, and any non-zero value counts as landscape.
        /// </summary>
        public bool IsLandscape
        {
            get
            {
                double landscape = PlotConnection.Number(feature, "LANDSCAPE");
                return !double.IsNaN(landscape) && 0 != landscape;
            }
        }

        public double PaperWidth { get { return PlotConnection.Number(feature, "PAPER_WIDTH"); } }

        public double PaperHeight { get { return PlotConnection.Number(feature, "PAPER_HEIGHT"); } }

        /// <summary>
        /// Null where the column is missing, unlike PaperWidth and PaperHeight, which return NaN.
        /// </summary>
        public double? PlotMarginOffsetX { get { return Optional("MARGIN_X"); } }

        public double? PlotMarginOffsetY { get { return Optional("MARGIN_Y"); } }

        private double? Optional(string column)
        {
            double value = PlotConnection.Number(feature, column);
            return double.IsNaN(value) ? (double?)null : value;
        }
    }

    /// <summary>
    /// The plot's variables (name, scale, id, date) that the drawing's title block and labels show,
    /// kept for each data connection until they are written again.
    /// </summary>
    public class PlotTBVariableHelper
    {
        /// <summary>
        /// Entries are keyed weakly by connection, and each connection's dictionary compares names
        /// ignoring case.
        /// </summary>
        private static readonly ConditionalWeakTable<TBConnection, Dictionary<string, string>> variables =
            new ConditionalWeakTable<TBConnection, Dictionary<string, string>>();

        /// <summary>The variables of a plot: PLOT_NAME, PLOT_FID, PLOT_SCALE (1:n) and PLOT_DATE.</summary>
        public IDictionary<string, string> GetDefaultTBVariables(IPlotBase plot)
        {
            if (null == plot)
                throw new ArgumentNullException("plot");
            Dictionary<string, string> defaults = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            defaults["PLOT_NAME"] = plot.Name ?? string.Empty;
            defaults["PLOT_FID"] = plot.Feature.FID.ToString(CultureInfo.InvariantCulture);
            defaults["PLOT_SCALE"] = plot.PlotScale.IsDefined ? "1:" + plot.PlotScale.Denominator.ToString(CultureInfo.InvariantCulture) : string.Empty;
            defaults["PLOT_DATE"] = DateTime.Today.ToString("d", CultureInfo.CurrentCulture);
            return defaults;
        }

        /// <summary>Forgets the connection's variables of the names (all of them for null).</summary>
        public static void ClearTbVariable(IPlotConnection connection, IEnumerable<string> names)
        {
            Dictionary<string, string> kept;
            // Returns without creating an entry when nothing was ever written for the connection.
            if (null == connection || null == connection.Connection || !variables.TryGetValue(connection.Connection, out kept))
                return;
            // Locks on the connection's own dictionary, the same object WriteTBVariable locks, so
            // clearing and writing do not overlap.
            lock (kept)
            {
                if (null == names)
                    kept.Clear();
                else
                    foreach (string name in names)
                        kept.Remove(name);
            }
        }

        /// <summary>Keeps the variables for the connection (replacing those of the same name).</summary>
        public void WriteTBVariable(TBConnection connection, IDictionary<string, string> newVariables)
        {
            if (null == connection)
                throw new ArgumentNullException("connection");
            if (null == newVariables)
                throw new ArgumentNullException("newVariables");
            // The first write for a connection creates its dictionary; later writes reuse it.
            Dictionary<string, string> kept = variables.GetValue(connection, c => new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase));
            lock (kept)
            {
                // Names already kept are overwritten and all other kept names stay.
                foreach (KeyValuePair<string, string> variable in newVariables)
                    kept[variable.Key] = variable.Value;
            }
        }
    }
}
