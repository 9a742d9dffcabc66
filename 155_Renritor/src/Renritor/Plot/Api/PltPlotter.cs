using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    public class PltPlotter : IEquatable<PltPlotter>
    {
        private string plotter;

        internal PltPlotter(string plotter)
        {
            this.plotter = plotter;
        }

        /// <summary>
        /// Gets an enumerator for the paper available to use with this plotter.
        /// Access to AutoCAD plotters and QueryAllowedPapers are synchronized (and may throw Trancation Manager Data Locked exceptions)
        /// </summary>
        /// <returns>enumerator for all papers</returns>
        public PltPaperEnumerator PaperEnumerator
        {
            get
            {
                // Each read builds a new enumerator, which queries the host device again.
                return new PltPaperEnumerator(this);
            }
        }

        public string PlotterName
        {
            get
            {
                string result = plotter;
                return result;
            }
        }

        #region IEquatable<PlotDevice> Members

        public virtual bool Equals(PltPlotter other)
        {
            // Ordinal, case-sensitive comparison of device names.
            return other != null && this.plotter.Equals(other.plotter);
        }

        #endregion
    }
}
