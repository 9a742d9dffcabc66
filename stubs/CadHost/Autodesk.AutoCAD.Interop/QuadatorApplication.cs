// Stand-in for the CAD program's COM automation application
// (Autodesk.AutoCAD.Interop.QuadatorApplication, IQuadatorApplication): its preferences and zoom.
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IQuadatorApplication
    {
        QuadatorPreferences Preferences { get; }
        void ZoomExtents();
    }

    public partial class QuadatorApplication : IQuadatorApplication
    {
        private readonly QuadatorPreferences preferences = new QuadatorPreferences();

        public QuadatorPreferences Preferences { get { return preferences; } }

        /// <summary>The console host has no screen to zoom.</summary>
        public void ZoomExtents() { }
    }
}
