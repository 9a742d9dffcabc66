using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    public partial class PltPlotter : IEquatable<PltPlotter>
    {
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
    }
}
