// Stand-in for the CAD program's palette sets: the members the map catalog viewer (058) uses beside the rest of
// the palette set stand-in: a named Windows Forms palette added to the set, and the set let go of.
using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Windows
{
    public partial class PaletteSet : IDisposable
    {
        /// <summary>Adds a Windows Forms control as a palette, filling the set's window.</summary>
        public void Add(string name, Control control)
        {
            AddVisual(name, control);
        }

        /// <summary>Closes the set's window for good.</summary>
        public void Dispose()
        {
            window.Dispose();
        }

        /// <summary>The set's window (the stand-in shows a set as a window of its own).</summary>
        public Form Window { get { return window; } }
    }
}
