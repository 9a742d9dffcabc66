// Stand-in for the CAD program's members the map add-on's label editor (078) calls: the raw window
// messages offered to plug-ins before the program handles them, a WPF window shown modally over a
// window handle, and the in-place text editor.
using System;
using System.Windows.Interop;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed class PreTranslateMessageEventArgs : EventArgs
    {
        internal PreTranslateMessageEventArgs(MSG message) { Message = message; }

        public MSG Message { get; private set; }

        public bool Handled { get; set; }
    }

    public delegate void PreTranslateMessageEventHandler(object sender, PreTranslateMessageEventArgs e);

    public static partial class Application
    {
        /// <summary>The console host has no window messages of its own to offer.</summary>
#pragma warning disable 67
        public static event PreTranslateMessageEventHandler PreTranslateMessage;
#pragma warning restore 67

        /// <summary>Shows a WPF window modally over the given window (the console host's either way).</summary>
        public static bool? ShowModalWindow(IntPtr owner, object window) { return ShowModalWindow(window); }
    }

    public sealed class InplaceTextEditorSettings
    {
        [Flags]
        public enum EditFlags { None = 0, ForceOpaqueBackground = 1, SelectAll = 2, CursorAtEnd = 4 }

        public EditFlags Flags { get; set; }
    }

    /// <summary>The in-place editor of a text: in the console host the new contents are typed on the
    /// command line; an empty answer keeps the text.</summary>
    public static class InplaceTextEditor
    {
        public static void Invoke(MText mtext, InplaceTextEditorSettings settings)
        {
            string line = CadHost.Host.Ask("Text <" + mtext.Contents + ">: ");
            if (!string.IsNullOrEmpty(line))
                mtext.Contents = line;
        }
    }
}
