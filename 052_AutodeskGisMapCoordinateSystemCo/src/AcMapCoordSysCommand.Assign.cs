using Autodesk.Gis.Map;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.CoordinateSystem.Commands
{
    public partial class AcMapCoordSysCommand
    {
        /// <summary>
        /// The system picked in the library becomes the current drawing's: its code is set as the
        /// drawing's map project's projection.
        /// </summary>
        static void AssignCoordinateSystem(MgCoordinateSystem definition)
        {
            if (definition == null)
                return;
            HostMapApplicationServices.Application.ActiveProject.Projection = definition.GetCsCode();
        }
    }
}

/// <summary>The part's native helpers.</summary>
internal static class Module1
{
    /// <summary>
    /// Set the native coordinate-system UI's help and customer-involvement handlers before a
    /// window opens; the windows here are managed and take no such handlers, so nothing is set.
    /// </summary>
    internal static void SetHelpAndCipHandler()
    {
    }
}
