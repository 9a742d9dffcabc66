// Stand-in for the CAD program's ribbon contents (Autodesk.Windows.RibbonPanel, RibbonPanelSource):
// a tab's panels hold items, a split button holds more; the active tab and where the ribbon is docked.
using System;
using System.Collections.ObjectModel;
using System.Linq;
using Autodesk.Internal.Windows;

namespace Autodesk.AutoCAD.Ribbon
{
    public sealed partial class RibbonPaletteSet
    {
        public RibbonDock DockState { get; set; } = RibbonDock.Top;
    }
}

namespace Autodesk.Windows
{
    public partial class RibbonControl
    {
        public RibbonTab ActiveTab { get; set; }
    }

    public partial class RibbonTab
    {
        public string Title { get; set; }

        public Collection<RibbonPanel> Panels { get; } = new Collection<RibbonPanel>();

        /// <summary>The first item with the id on the tab's panels, searching split buttons' items too.</summary>
        public RibbonItem FindItem(string id)
        {
            return Panels.Where(p => p.Source != null).SelectMany(p => p.Source.Items).Select(i => Find(i, id)).FirstOrDefault(i => i != null);
        }

        private static RibbonItem Find(RibbonItem item, string id)
        {
            if (item.Id == id)
                return item;
            RibbonSplitButton split = item as RibbonSplitButton;
            return split == null ? null : split.Items.Select(i => Find(i, id)).FirstOrDefault(i => i != null);
        }
    }

    public class RibbonPanel
    {
        public RibbonPanelSource Source { get; set; }
    }

    public class RibbonPanelSource
    {
        public Collection<RibbonItem> Items { get; } = new Collection<RibbonItem>();
    }
}
