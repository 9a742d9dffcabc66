// Stand-in for the CAD program's palette sets (Autodesk.AutoCAD.Windows.PaletteSet): a window of its
// own holding the palettes added to it; shown and hidden through Visible.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Windows
{
    [Flags]
    public enum PaletteSetStyles
    {
        ShowPropertiesMenu = 0x2, ShowAutoHideButton = 0x4, ShowCloseButton = 0x8, NameEditable = 0x10,
        ShowTabForSingle = 0x40, UsePaletteNameAsTitleForSingle = 0x80, Snappable = 0x20
    }

    [Flags]
    public enum DockSides { None = 0, Left = 0x1000, Right = 0x2000, Top = 0x4000, Bottom = 0x8000 }

    public class PaletteSetSizeEventArgs : EventArgs
    {
        public PaletteSetSizeEventArgs(int width, int height) { Width = width; Height = height; }
        public int Width { get; private set; }
        public int Height { get; private set; }
    }

    public partial class PaletteSetStateEventArgs : EventArgs { }

    public class PaletteSetHelpEventArgs : EventArgs { }

    public delegate void PaletteSetSizeEventHandler(object sender, PaletteSetSizeEventArgs e);
    public delegate void PaletteSetStateEventHandler(object sender, PaletteSetStateEventArgs e);
    public delegate void PaletteSetHelpEventHandler(object sender, PaletteSetHelpEventArgs e);

    public partial class PaletteSet
    {
        private readonly Form window;

        /// <summary>
        /// The command name and id are not used in this stub, unlike AutoCAD, which keys the set's
        /// saved layout on the id.
        /// </summary>
        public PaletteSet(string name, string commandName, Guid id)
        {
            Name = name;
            window = new Form { Text = name, ShowInTaskbar = false };
            window.SizeChanged += (s, e) => { if (SizeChanged != null) SizeChanged(this, new PaletteSetSizeEventArgs(window.ClientSize.Width, window.ClientSize.Height)); };
            window.FormClosing += (s, e) => { e.Cancel = true; window.Hide(); };
        }

        public string Name { get; set; }
        public PaletteSetStyles Style { get; set; }
        /// <summary>
        /// Docking, style, focus and roll-up values are only stored here; the stub's window neither
        /// docks nor rolls up.
        /// </summary>
        public DockSides DockEnabled { get; set; }
        public DockSides Dock { get; set; }
        public virtual bool KeepFocus { get; set; }
        public bool RolledUp { get; set; }

        public bool Visible
        {
            get { return window.Visible; }
            set { window.Visible = value; }
        }

        public Size Size
        {
            get { return window.Size; }
            set { window.Size = value; }
        }

        public Size PaletteSize { get { return window.ClientSize; } }

        public Size MinimumSize
        {
            get { return window.MinimumSize; }
            set { window.MinimumSize = value; }
        }

#pragma warning disable 67 // The stand-in's palette window has no roll-up state or help button.
        /// <summary>
        /// These two events are never raised in this stub, so show and hide reach no StateChanged
        /// handler.
        /// </summary>
        public event PaletteSetStateEventHandler StateChanged;
        public event PaletteSetHelpEventHandler Help;
#pragma warning restore 67
        public event PaletteSetSizeEventHandler SizeChanged;

        /// <summary>Adds a Windows Forms control as a palette; a WPF visual (which Mono cannot show) is kept as is.</summary>
        public void AddVisual(string name, object visual)
        {
            Control control = visual as Control;
            if (control != null)
            {
                control.Dock = DockStyle.Fill;
                window.Controls.Add(control);
            }
        }
    }
}
