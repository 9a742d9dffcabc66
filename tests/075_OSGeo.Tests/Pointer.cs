using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

/// <summary>A user's pointer on the windows of a test (also linked into 007's, 008's and 013's tests): clicks where a control
/// shows, and the layout check of a screen.</summary>
static class Pointer
{
    static readonly MethodInfo WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance);

    public static void Send(Control c, int msg, int wParam, Point at)
    {
        WndProc.Invoke(c, new object[] { Message.Create(c.Handle, msg, (IntPtr)wParam, (IntPtr)((at.Y << 16) | (at.X & 0xFFFF))) });
    }

    /// <summary>Clicks the window where a user sees the point (screen), on the control the pointer reaches there.</summary>
    public static void Click(Control window, Point screen)
    {
        Assert.True(window.ClientRectangle.Contains(window.PointToClient(screen)), "outside the window: " + screen);
        Control c = window;
        for (Control k; (k = c.GetChildAtPoint(c.PointToClient(screen), GetChildAtPointSkip.Invisible)) != null; c = k) { }
        Send(c, 0x201, 1, c.PointToClient(screen));
        Send(c, 0x202, 0, c.PointToClient(screen));
    }

    public static void Click(Control window, Control control)
    {
        Click(window, control.PointToScreen(new Point(control.Width / 2, control.Height / 2)));
    }

    /// <summary>Clicks a node's plus box, check box or text in its tree.</summary>
    public static void Click(Control window, TreeView tree, TreeNode node, TreeViewHitTestLocations where)
    {
        int y = node.Bounds.Y + node.Bounds.Height / 2;
        int x = Enumerable.Range(0, tree.ClientSize.Width).First(i => tree.HitTest(i, y).Location == where && tree.HitTest(i, y).Node == node);
        Click(window, tree.PointToScreen(new Point(x + 2, y)));
    }

    /// <summary>Every visible control lies inside its container's client area, covers no visible sibling, and a button
    /// or label has text, a label tall enough for Mono to draw it (17); a tool strip places its own items, what does not
    /// fit in its overflow drop-down.</summary>
    public static void AssertLaidOut(Control container)
    {
        Control[] shown = container.Controls.Cast<Control>().Where(c => c.Visible).ToArray();
        foreach (Control c in shown)
        {
            Assert.True(container.ClientRectangle.Contains(c.Bounds), c.Name + " " + c.Bounds + " outside " + container.Name + " " + container.ClientRectangle);
            Control covered = shown.FirstOrDefault(d => d != c && d.Bounds.IntersectsWith(c.Bounds));
            Assert.True(covered == null, c.Name + " covers " + covered?.Name);
            Assert.True(!(c is ButtonBase || c is Label) || c.Text.Trim().Length > 0, c.Name + " has no text");
            Assert.True(!(c is Label) || c.Height >= 17, c.Name + " is " + c.Height + " high");
            if (!(c is ToolStrip))
                AssertLaidOut(c);
        }
    }
}
