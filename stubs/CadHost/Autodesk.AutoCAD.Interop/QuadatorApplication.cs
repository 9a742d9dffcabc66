// Stand-in for the CAD program's COM automation application
// (Autodesk.AutoCAD.Interop.QuadatorApplication, IQuadatorApplication): its preferences and zoom.
using Autodesk.AutoCAD.Interop.Common;

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IQuadatorApplication
    {
        Common.QuadatorPreferences Preferences { get; }
        void ZoomExtents();
    }

    public partial class QuadatorApplication : IQuadatorApplication
    {
        private readonly QuadatorPreferences preferences = new QuadatorPreferences();

        public Common.QuadatorPreferences Preferences { get { return preferences; } }

        /// <summary>The console host has no screen to zoom.</summary>
        public void ZoomExtents() { }
    }

    /// <summary>The program's options as the Preferences object of the application gives them.</summary>
    public class QuadatorPreferences : Common.QuadatorPreferences
    {
    }
}
