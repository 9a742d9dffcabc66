// Stand-in for the CAD program's ribbon contents (Autodesk.Windows.RibbonPanel, RibbonItem,
// RibbonButton, RibbonSplitButton; Autodesk.AutoCAD.Ribbon.RibbonCommandButton): a tab's panels
// hold items, a split button holds more; the active tab and where the ribbon is docked.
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

    /// <summary>A button that runs a command of the program.</summary>
    public class RibbonCommandButton : Autodesk.Windows.RibbonButton { }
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

    public class RibbonItem
    {
        public string Id { get; set; }
        public string Text { get; set; }
        public bool IsEnabled { get; set; } = true;
    }

    public class RibbonButton : RibbonItem { }

    public class RibbonSplitButton : RibbonButton
    {
        public Collection<RibbonItem> Items { get; } = new Collection<RibbonItem>();

#pragma warning disable 67 // The console host has no ribbon on screen whose drop-down a user opens.
        public event EventHandler DropDownOpened;
#pragma warning restore 67
    }
}
