// Stand-in for the CAD program: the members the map workflow (066 activities, 069 commands) calls:
// the number of open drawings, work run in the application context, a document's
// window and WPF modal windows with an owner.
using System;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public delegate void ExecuteInApplicationContextCallback(object userData);

    public sealed partial class DocumentCollection
    {
        public int Count { get { return documents.Count; } }

        /// <summary>True while work handed to ExecuteInApplicationContext runs.</summary>
        public bool IsApplicationContext { get; private set; }

        /// <summary>The console host runs one thing at a time: the callback runs at once, in the application context.</summary>
        public void ExecuteInApplicationContext(ExecuteInApplicationContextCallback callback, object data)
        {
            bool outer = IsApplicationContext;
            IsApplicationContext = true;
            try
            {
                callback(data);
            }
            finally
            {
                IsApplicationContext = outer;
            }
        }
    }

    public sealed partial class Document
    {
        /// <summary>The drawing's window: the console host's one window.</summary>
        public Autodesk.AutoCAD.Windows.Window Window { get { return Application.MainWindow; } }
    }

    public static partial class Application
    {
        /// <summary>Shows a WPF window modally over the given owner (the console host's window either way).</summary>
        public static bool? ShowModalWindow(object owner, object window, bool persistSizeAndPosition)
        {
            return ShowModalWindow(window);
        }
    }
}
