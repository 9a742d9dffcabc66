// Stand-in for the CAD program's tooltip (Autodesk.Internal.Windows.ToolTip) as 008's data grid uses it:
// shown at the mouse, closed with or without fading, with a help source it links to.
using System;
using System.Windows.Forms;

namespace Autodesk.Internal.Windows
{
    public partial class ToolTip
    {
        public Uri HelpSource { get; set; }

        public void Show()
        {
            Show(Cursor.Position.X, Cursor.Position.Y + 16);
        }

        public void Close(bool fade)
        {
            Close();
        }
    }
}
