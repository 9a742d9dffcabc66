// Stand-in for the CAD program's command and Lisp events of a document
// (Autodesk.AutoCAD.ApplicationServices.Document.CommandWillStart, CommandEnded, ...). The console
// host does not raise them yet: their one listener (the map workflow's AutoCADCommandService) does
// not load under Mono.
using System;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string globalCommandName) { GlobalCommandName = globalCommandName; }

        public string GlobalCommandName { get; private set; }
    }

    public class UnknownCommandEventArgs : EventArgs
    {
        public UnknownCommandEventArgs(string globalCommandName) { GlobalCommandName = globalCommandName; }

        public string GlobalCommandName { get; private set; }
    }

    public class LispWillStartEventArgs : EventArgs
    {
        public LispWillStartEventArgs(string firstLine) { FirstLine = firstLine; }

        public string FirstLine { get; private set; }
    }

    public delegate void CommandEventHandler(object sender, CommandEventArgs e);
    public delegate void UnknownCommandEventHandler(object sender, UnknownCommandEventArgs e);
    public delegate void LispWillStartEventHandler(object sender, LispWillStartEventArgs e);

    public sealed partial class Document
    {
#pragma warning disable 67
        public event CommandEventHandler CommandWillStart;
        public event CommandEventHandler CommandEnded;
        public event CommandEventHandler CommandFailed;
        public event CommandEventHandler CommandCancelled;
        public event UnknownCommandEventHandler UnknownCommand;
        public event LispWillStartEventHandler LispWillStart;
        public event EventHandler LispEnded;
        public event EventHandler LispCancelled;
#pragma warning restore 67
    }
}
