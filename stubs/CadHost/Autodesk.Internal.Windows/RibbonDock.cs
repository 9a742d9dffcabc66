// Stand-in for the CAD program's ribbon docking states (Autodesk.Internal.Windows.RibbonDock).
namespace Autodesk.Internal.Windows
{
    public enum RibbonDock { None = 0, Top = 1, Left = 2, Right = 3 }
}
