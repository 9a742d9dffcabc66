// Stand-in for the CAD program's Layer Manager palette (Autodesk.AutoCAD.LayerManager.PaletteHost):
// the host command LAYER opens it in a window of its own; the first time in a run of the program
// it raises FirstRunESW, which plug-ins use to add their toolbar buttons and menu items.
using System;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using DocumentCollection = Autodesk.AutoCAD.ApplicationServices.DocumentCollection;

namespace Autodesk.AutoCAD.LayerManager
{
    public sealed class PaletteHost
    {
        private static EventHandler firstRun;
        private static PaletteHost current;
        // The program run the palette and the FirstRunESW handlers belong to (its open drawings).
        private static DocumentCollection session;

        private readonly Form window;

        private PaletteHost()
        {
            LayerManagerControl = new LayerManagerControl();
            window = new Form { Text = "Layer Properties Manager", ClientSize = LayerManagerControl.Size };
            LayerManagerControl.Dock = DockStyle.Fill;
            window.Controls.Add(LayerManagerControl);
            window.FormClosing += (sender, e) =>
            {
                if (e.CloseReason == CloseReason.UserClosing)
                {
                    e.Cancel = true;
                    window.Hide();
                }
            };
        }

        /// <summary>Raised once per run of the program, when the palette is first shown.</summary>
        public static event EventHandler FirstRunESW
        {
            add { StartOfSession(); firstRun += value; }
            remove { firstRun -= value; }
        }

        public LayerManagerControl LayerManagerControl { get; private set; }

        /// <summary>The palette's control while the palette is open, else null.</summary>
        internal static LayerManagerControl OpenControl { get { return current != null && current.window.Visible ? current.LayerManagerControl : null; } }

        /// <summary>A new run of the program (the tests run the host several times in one process)
        /// starts without the palette and the handlers of the run before it.</summary>
        private static void StartOfSession()
        {
            if (session == Application.DocumentManager)
                return;
            session = Application.DocumentManager;
            firstRun = null;
            if (current != null)
                current.window.Dispose();
            current = null;
        }

        /// <summary>Shows the palette; the first time, FirstRunESW runs before the layers are listed.</summary>
        internal static void Open()
        {
            StartOfSession();
            bool first = current == null;
            if (first)
                current = new PaletteHost();
            current.window.Show();
            if (first && firstRun != null)
                Raise(() => firstRun(current, EventArgs.Empty));
            // Mono's ToolBar.Buttons.Insert, unlike Add, leaves the button without its toolbar: it gets no place, and
            // no click or tooltip finds it. Each button the first run inserted is set in its place again.
            if (first)
                foreach (ToolBar bar in new[] { current.LayerManagerControl.TreeToolBar, current.LayerManagerControl.ListToolBar })
                    for (int i = 0; i < bar.Buttons.Count; i++)
                        bar.Buttons[i] = bar.Buttons[i];
            current.LayerManagerControl.UpdateLayerManagerRequest(LayerManagerControl.RestoreType.Filter, false);
        }

        /// <summary>Runs a plug-in's event handlers; an error they throw is shown on the command line
        /// and the palette goes on.</summary>
        internal static void Raise(Action handlers)
        {
            try
            {
                handlers();
            }
            catch (System.Exception e)
            {
                CadHost.Host.Show("; error: " + e.GetType().FullName + ": " + e.Message);
            }
        }
    }
}
