// Stand-in for the CAD program's main window (Application.MainWindow): the console host's window is a
// hidden form, made when first asked for, that owns the forms shown over it.
using System;

namespace Autodesk.AutoCAD.Windows
{
    public class Window
    {
        private System.Windows.Forms.Form form;

        public IntPtr Handle
        {
            get
            {
                if (form == null || form.IsDisposed)
                    form = new System.Windows.Forms.Form { Text = "CadHost", ShowInTaskbar = false };
                return form.Handle;
            }
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static Autodesk.AutoCAD.Windows.Window MainWindow { get; } = new Autodesk.AutoCAD.Windows.Window();
    }
}
