using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// The plot API's link to the CAD program for one plot connection: the plotters (the CAD program's
    /// plot devices, each made once and kept until the device list is refreshed) and the drawing plots
    /// are rendered into.
    /// </summary>
    public partial class PltAutoCadConnector
    {
        private static readonly Dictionary<IPlotConnection, PltAutoCadConnector> connectors = new Dictionary<IPlotConnection, PltAutoCadConnector>();

        private readonly Dictionary<string, PltPlotter> plotters = new Dictionary<string, PltPlotter>(StringComparer.Ordinal);
        private StringCollection deviceNames;

        private PltAutoCadConnector(IPlotConnection connection)
        {
            Connection = connection;
        }

        /// <summary>The connector of the plot connection, made when first asked for; null for no connection.</summary>
        public static PltAutoCadConnector GetCurrent(IPlotConnection connection)
        {
            if (null == connection)
                return null;
            lock (connectors)
            {
                PltAutoCadConnector connector;
                if (!connectors.TryGetValue(connection, out connector))
                    connectors.Add(connection, connector = new PltAutoCadConnector(connection));
                return connector;
            }
        }

        public IPlotConnection Connection { get; private set; }

        /// <summary>The drawing plots are rendered into; setting it makes it the CAD program's working drawing.</summary>
        public Document ActiveDocument
        {
            get { return activeDocument; }
            set
            {
                activeDocument = value;
                if (null != value)
                    HostApplicationServices.WorkingDatabase = value.Database;
            }
        }

        private Document activeDocument;

        /// <summary>
        /// The plotter of the device name; null where the CAD program has no such device. With refresh
        /// the device list is read again and plotters made before are dropped (their papers too).
        /// </summary>
        public PltPlotter GetPlotter(string plotterName, bool refresh)
        {
            if (string.IsNullOrEmpty(plotterName))
                throw new ArgumentNullException("plotterName");
            StringCollection names = DeviceNames(refresh);
            if (!names.Contains(plotterName))
                return null;
            PltPlotter plotter;
            if (!plotters.TryGetValue(plotterName, out plotter))
                plotters.Add(plotterName, plotter = new PltPlotter(plotterName));
            return plotter;
        }

        private StringCollection DeviceNames(bool refresh)
        {
            if (refresh || null == deviceNames)
            {
                PlotSettingsValidator validator = PlotSettingsValidator.Current;
                if (refresh)
                {
                    using (PlotSettings settings = new PlotSettings(false))
                        validator.RefreshLists(settings);
                    foreach (PltPlotter plotter in plotters.Values)
                        plotter.Dispose();
                    plotters.Clear();
                }
                deviceNames = validator.GetPlotDeviceList();
            }
            return deviceNames;
        }
    }
}
