// Stand-in for the CAD program's user-interface component manager (Autodesk.Windows.ComponentManager).
using Autodesk.Internal.InfoCenter;

namespace Autodesk.Windows
{
    public static class ComponentManager
    {
        static ComponentManager() { InfoCenterToolBar = new InfoToolbar(); }

        /// <summary>The InfoCenter toolbar; the host's INFOCENTERSEARCH command searches from it.</summary>
        public static InfoToolbar InfoCenterToolBar { get; internal set; }

        /// <summary>The clipboard format of ribbon items being dragged.</summary>
        public const string RibbonItemDragFormat = "Autodesk.Windows.RibbonItems";
    }
}
