// Stand-in for the CAD program's LAYER command: opens the Layer Manager palette.
using Autodesk.AutoCAD.LayerManager;
using Autodesk.AutoCAD.Runtime;

namespace CadHost
{
    internal partial class HostCommands
    {
        /// <summary>Shows the Layer Manager palette (FirstRunESW the first time in a run).</summary>
        [CommandMethod("CADHOST", "LAYER", CommandFlags.Modal)]
        public void Layer()
        {
            PaletteHost.Open();
        }
    }
}
