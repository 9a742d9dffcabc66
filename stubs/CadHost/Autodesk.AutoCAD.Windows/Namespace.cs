// Stand-in for the CAD program's Autodesk.AutoCAD.Windows namespace (its palettes and dialogs):
// the colour dialog, a small form that picks a palette index.
using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Windows
{
    public sealed class ColorDialog : Form
    {
        [Flags]
        public enum ColorTabs { ACITab = 1 }

        private readonly NumericUpDown index = new NumericUpDown { Name = "ColorIndex", Minimum = 1, Maximum = 255, Value = 7 };

        public ColorDialog()
        {
            Text = "Select Color";
            Button ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Top = 30 };
            Button cancel = new Button { Name = "Cancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Top = 30, Left = 80 };
            Controls.AddRange(new Control[] { index, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public void SetDialogTabs(ColorTabs value) { }

        public Colors.Color Color
        {
            get { return Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, (short)index.Value); }
            set { index.Value = Math.Max(1, Math.Min(255, (int)value.ColorIndex)); }
        }
    }
}

namespace Autodesk.AutoCAD.Windows
{
    /// <summary>The program's shared visuals: its icon.</summary>
    public static class Visuals
    {
        public static System.Drawing.Icon ApplicationIcon { get { return System.Drawing.SystemIcons.Application; } }
    }
}
