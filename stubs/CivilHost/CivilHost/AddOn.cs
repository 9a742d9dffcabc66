// Stand-in for the civil add-on as the CAD program loads it: it puts its default styles into each
// new drawing. CadHost loads it at start when it lies beside CadHost.exe.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.DatabaseServices.Styles;

namespace CivilHost
{
    public sealed class AddOn : IExtensionApplication
    {
        public void Initialize()
        {
            Database.DefaultDrawingBuilding -= StylesRoot.AddDefaults;
            Database.DefaultDrawingBuilding += StylesRoot.AddDefaults;
        }

        public void Terminate() { }
    }
}
