// Stand-in for the CAD program's window services that the map survey panel (102) uses: the
// application status bar with its panes (kept, the console host draws no status bar), the tooltip of
// the user-interface library (Autodesk.Internal.Windows: a small Windows Forms window at a screen
// point), and the task dialog's custom icon.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Autodesk.AutoCAD.Windows
{
    public enum PaneStyles { Normal = 1, NoBorders = 2, PopOut = 4, Command = 8, Stretch = 16 }

    public class Pane
    {
        public string Text { get; set; }
        public bool Visible { get; set; } = true;
        public PaneStyles Style { get; set; } = PaneStyles.Normal;
    }

    public class PaneCollection : List<Pane> { }

    public class StatusBar
    {
        public PaneCollection Panes { get; } = new PaneCollection();

        /// <summary>The console host draws no status bar; the panes are only kept.</summary>
        public void Update() { }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        private static readonly Autodesk.AutoCAD.Windows.StatusBar statusBar = new Autodesk.AutoCAD.Windows.StatusBar();

        public static Autodesk.AutoCAD.Windows.StatusBar StatusBar { get { return statusBar; } }
    }
}

namespace Autodesk.Internal.Windows
{
    /// <summary>A tooltip shown at a screen point with its content as text.</summary>
    public partial class ToolTip
    {
        private Form window;

        public object Content { get; set; }
        public object ContentSource { get; set; }
        public bool IsOpen { get { return window != null && window.Visible; } }

        public void Show(int x, int y)
        {
            Close();
            window = new Form
            {
                FormBorderStyle = FormBorderStyle.None, ShowInTaskbar = false, StartPosition = FormStartPosition.Manual,
                Location = new Point(x, y), AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, BackColor = SystemColors.Info
            };
            string text = Convert.ToString(Content ?? ContentSource);
            // Content written as XAML (WPF does not run here) shows the text of its TextBlocks, one a line.
            XNamespace xaml = "http://schemas.microsoft.com/winfx/2006/xaml/presentation";
            if (text.Contains(xaml.NamespaceName))
                text = string.Join(Environment.NewLine, XElement.Parse(text).Descendants(xaml + "TextBlock").Select(e => (string)e.Attribute("Text") ?? e.Value));
            window.Controls.Add(new Label { Text = text, AutoSize = true, Padding = new Padding(4) });
            window.Show();
        }

        public void Close()
        {
            if (window != null)
            {
                window.Close();
                window = null;
            }
        }
    }

    /// <summary>A tool strip item's tooltip is its own ToolTipText.</summary>
    public partial class ControlToolTip
    {
        public void SetToolTip(ToolStripItem item, string caption)
        {
            item.ToolTipText = caption;
            SetToolTip(item);
        }
    }
}

namespace Autodesk.Windows
{
    public partial class TaskDialog
    {
        /// <summary>The icon the dialog shows instead of a standard one.</summary>
        public Icon CustomMainIcon { get; set; }

        /// <summary>Shows the dialog over the given window (the console host centres it on the screen).</summary>
        public int Show(IWin32Window owner) { return Show(); }
    }
}
