using System;
using System.Collections;
using System.Collections.Specialized;
using AcAp = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Synchronizes access to the AutoCAD database when using the QueryAllowedPapers
    /// </summary>  
    internal class GcRootHandle : IDisposable
    {
        private object lockObject;

        /// <summary>
        /// Takes the monitor in the constructor. Dispose must run exactly once, on the same thread,
        /// or Monitor.Exit throws.
        /// </summary>
        public GcRootHandle(object monitorObject)
        {
            lockObject = monitorObject;
            System.Threading.Monitor.Enter(lockObject); 
        }

        private void MonitorUnlock()
        {
             System.Threading.Monitor.Exit(lockObject); 
        }

        protected virtual void Dispose([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                MonitorUnlock();
            }
        }

        #region implementation of IDisposable
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }


    // this class is used by the Plotter to enumerate it's avalible papers. 
    // The Plotter does not do this, but does the temporary passing
    // of the settings object, witch nees to be cleared of after use.
    public class PltPaperEnumerator
    {
        private string[] papers;

        public PltPaperEnumerator(PltPlotter plotter)
        {
            this.Plotter = plotter;

            // Plotter lock this, so that no other object can use it. 
            using (PlotSettings devSettings = new PlotSettings(true))
            {
            PlotSettingsValidator validator = PlotSettingsValidator.Current;
            validator.SetPlotConfigurationName(devSettings, plotter.PlotterName, null);
            // Only the media-list query runs while the document manager's monitor is held.
            using (GcRootHandle lockIt = new GcRootHandle(AcAp.DocumentManager))
            {
                StringCollection mediaNameCol = validator.GetCanonicalMediaNameList(devSettings);
                // Copies the names into an array, so later changes on the host do not alter this
                // enumerator.
                papers = new string[mediaNameCol.Count];
                Int32 i = 0;
                foreach (string item in mediaNameCol)
                {
                    this.papers[i] = item;
                    i++;
                }
                // Leaving from inside the using block still disposes the handle and releases the
                // monitor.
                return;
            }
            }
        }

        public PltPlotter Plotter { get; private set; }


        #region IEnumerator Members


        public PltPaper Item(Int32 i)
        {
            // Valid indexes run from 0 to the paper count minus one. Each call returns a new
            // PltPaper, which the caller owns and disposes.
            if (0 <= i && i < this.papers.Length)
            {
                return new PltPaper(this.Plotter, this.papers[i]);
            }
            else
            {
                throw new ArgumentOutOfRangeException("i");
            }
        }
        #endregion
    }
}
