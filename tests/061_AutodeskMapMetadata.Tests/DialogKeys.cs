using System;
using System.Reflection;
using System.Windows.Forms;

/// <summary>Keys pressed in a dialog by key messages, as the message loop hands them on (shared by the dialog tests of
/// 061, 063 and 143).</summary>
static class DialogKeys
{
    static readonly MethodInfo WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance);

    // A key pressed on the focused control as the message loop hands it on: first to the control's and the dialog's keys
    // (an Accept button's Return), then, if none took it, to the control.
    internal static void Press(Control control, Keys key)
    {
        foreach (int msg in key == Keys.Return ? new[] { 0x100, 0x102, 0x101 } : new[] { 0x100, 0x101 })
        {
            Message m = Message.Create(control.Handle, msg, (IntPtr)(msg == 0x102 ? '\r' : (int)key), IntPtr.Zero);
            if (control.PreProcessControlMessage(ref m) != PreProcessControlState.MessageProcessed) WndProc.Invoke(control, new object[] { m });
            Application.DoEvents();
        }
    }

    // Opens the list, moves the given number of entries down and presses Return, by keys; answers the entry taken, or
    // that the dialog closed or the list stayed open.
    internal static string Choose(Form form, ComboBox list, int down = 1)
    {
        list.Focus();
        list.DroppedDown = true;
        for (int i = 0; i < down; i++) Press(list, Keys.Down);
        Press(list, Keys.Return);
        return !form.Visible || form.DialogResult != DialogResult.None ? list.Name + " closed the dialog" : list.DroppedDown ? list.Name + " stayed open" : list.Text;
    }
}
