// Stand-in for the architecture add-on as the CAD program loads it: it puts its default mass
// element style and display representations into each new drawing. CadHost loads it at start when it lies beside CadHost.exe.
using Autodesk.Aec.DatabaseServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace AecHost
{
    public sealed class AddOn : IExtensionApplication
    {
        public void Initialize()
        {
            Database.DefaultDrawingBuilding -= DictionaryMassElementStyle.AddDefaults;
            Database.DefaultDrawingBuilding += DictionaryMassElementStyle.AddDefaults;
            Database.DefaultDrawingBuilding -= DisplayRepresentationManager.AddDefaults;
            Database.DefaultDrawingBuilding += DisplayRepresentationManager.AddDefaults;
        }

        public void Terminate() { }
    }
}
