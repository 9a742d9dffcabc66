using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace ClrMarshalling
{
    /// <summary>
    /// Owns one plot settings object and disposes it with the handle, unless ownership is handed
    /// back through release.
    /// </summary>
    internal class PlotSettingsHandle : IDisposable
    {
        private PlotSettings settings;

        public PlotSettingsHandle(PlotSettings _ptr)
        {
            settings = _ptr;
        }

        public PlotSettings GetPlotSettings()
        {
            return settings;
        }

        public PlotSettings release()
        {
            PlotSettings result = settings;
            settings = null;
            return result;
        }

        public void Dispose()
        {
            if (settings != null)
            {
                settings.Dispose();
            }
            settings = null;
            GC.SuppressFinalize(this);
        }
    }
}
