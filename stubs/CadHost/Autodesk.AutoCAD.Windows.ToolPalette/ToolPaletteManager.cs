// Stand-in for the CAD program's tool palettes (Autodesk.AutoCAD.Windows.ToolPalette): plug-ins
// import the namespace; none of its members is called.
namespace Autodesk.AutoCAD.Windows.ToolPalette
{
    public sealed class ToolPaletteManager
    {
        private ToolPaletteManager() { }
    }
}
