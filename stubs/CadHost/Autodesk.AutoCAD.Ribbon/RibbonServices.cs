// Stand-in for the CAD program's ribbon (Autodesk.AutoCAD.Ribbon.RibbonServices and
// Autodesk.Windows.RibbonControl, RibbonTab): the host's ribbon holds the tabs plug-ins add.
using System.Collections.ObjectModel;
using System.Linq;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Ribbon
{
    public sealed partial class RibbonPaletteSet
    {
        internal RibbonPaletteSet() { RibbonControl = new RibbonControl(); }

        public RibbonControl RibbonControl { get; private set; }
    }

    public static class RibbonServices
    {
        /// <summary>
        /// Always set here, unlike AutoCAD, where it stays null until the ribbon has been created.
        /// </summary>
        public static RibbonPaletteSet RibbonPaletteSet { get; internal set; } = new RibbonPaletteSet();
    }
}

namespace Autodesk.Windows
{
    public partial class RibbonTab
    {
        public string Id { get; set; }
        public bool IsVisible { get; set; } = true;
    }

    public partial class RibbonControl
    {
        public Collection<RibbonTab> Tabs { get; } = new Collection<RibbonTab>();

        public RibbonTab FindTab(string id) { return Tabs.FirstOrDefault(t => t.Id == id); }
    }
}
