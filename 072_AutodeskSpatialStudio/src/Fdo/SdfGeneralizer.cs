using System;

namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// Responsible for the generalization of the polygons and lines
    /// </summary>
    public partial class SdfGeneralizer
    {
        public SdfGeneralizer()
        {
        }

        public void Dispose()
        {
            // Callers must call Dispose; finalization is suppressed, so native resources are not
            // released any other way.
            GC.SuppressFinalize(this);
            ReleaseNativeResources();
        }
    }
}
