// Stand-in for the CAD program: the application's quit and document events, WPF modal windows, text
// sent to the command line and drawing coordinate systems.
using System;
using System.Linq;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
#pragma warning disable 67 // The console host does not quit while plug-ins run.
        public static event EventHandler BeginQuit;
#pragma warning restore 67

        /// <summary>Shows a WPF window modally (the window's own ShowDialog).</summary>
        public static bool? ShowModalWindow(object window)
        {
            return (bool?)window.GetType().GetMethod("ShowDialog", Type.EmptyTypes).Invoke(window, null);
        }
    }

    public sealed class DocumentDestroyedEventArgs : EventArgs
    {
        public DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; private set; }
    }

    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);

    public sealed partial class DocumentCollection
    {
#pragma warning disable 67 // The host opens drawings without switching or closing them.
        public event DocumentCollectionEventHandler DocumentCreateStarted;
        public event DocumentCollectionEventHandler DocumentActivated;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
#pragma warning restore 67
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>A coordinate system in the drawing: origin and axes.</summary>
    public struct CoordinateSystem3d
    {
        public CoordinateSystem3d(Geometry.Point3d origin, Geometry.Vector3d xAxis, Geometry.Vector3d yAxis)
        {
            Origin = origin;
            Xaxis = xAxis;
            Yaxis = yAxis;
        }

        public Geometry.Point3d Origin { get; private set; }
        public Geometry.Vector3d Xaxis { get; private set; }
        public Geometry.Vector3d Yaxis { get; private set; }
    }
}
