// The indicator's start without a parent window or location, as the ASCII import (050) calls it:
// centred on the primary screen.
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.UI
{
    public partial class ProgressIndicator
    {
        public void Start(string title, string message, int delaySeconds)
        {
            Rectangle screen = Screen.PrimaryScreen.Bounds;
            Start(title, message, delaySeconds, new Point(screen.X + screen.Width / 2, screen.Y + screen.Height / 2));
        }
    }
}
