// Stand-in for the CAD program's initial-setup tool (MyAutoCAD.dll): the window the INITIALSETUP
// command starts. The tool scans the user's industry choices and writes the workspace it made to
// the registry; the stand-in records that it was started and what it was asked to do.
using System;

namespace Autodesk.AutoCAD.MyAutoCAD
{
    public static class Enums
    {
        public enum Action
        {
            InitialSetupScan,
        }
    }

    public class MainWindow
    {
        /// <summary>The action of the last start (for the host's output).</summary>
        public static Enums.Action? LastAction { get; private set; }

        public void StartFromDialog(Enums.Action action)
        {
            LastAction = action;
            Console.WriteLine("Initial setup: " + action);
        }
    }
}

namespace MyAutoCAD
{
    /// <summary>A document of the setup tool.</summary>
    public class Document
    {
    }
}
