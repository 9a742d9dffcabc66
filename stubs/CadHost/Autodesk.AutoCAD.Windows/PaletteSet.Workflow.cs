// Stand-in for the CAD program's palette sets: the members 069's workflow palette uses: a palette set
// without a command name, its window handle, auto roll-up and the context menu's items.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Windows
{
    public enum PaletteSetMenuCommand { PaletteSetCommandControlVisibility }

    public class PaletteAddContextMenuEventArgs : EventArgs
    {
        private readonly List<PaletteSetMenuCommand> removeMenuItems = new List<PaletteSetMenuCommand>();

        public List<PaletteSetMenuCommand> RemoveMenuItems { get { return removeMenuItems; } }
    }

    public delegate void PaletteAddContextMenuEventHandler(object sender, PaletteAddContextMenuEventArgs e);

    public partial class PaletteSet
    {
        public PaletteSet(string name, Guid id) : this(name, null, id) { }

        public IntPtr Handle { get { return window.Handle; } }

        public bool AutoRollUp { get; set; }

#pragma warning disable 67 // The stand-in's palette window has no context menu.
        public event PaletteAddContextMenuEventHandler PaletteAddContextMenu;
#pragma warning restore 67
    }
}
