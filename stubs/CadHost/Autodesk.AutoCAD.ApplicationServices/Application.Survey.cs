// Stand-in for the CAD program (Autodesk.AutoCAD.ApplicationServices, .EditorInput, .Runtime): the
// members the map survey commands (054) call beside the rest of this stand-in. A string sent to the
// command line (Document.SendStringToExecute) runs after the lines already given to the running
// command, one line per input line; an integer is typed as a number; the module loader has no
// native modules loaded.
using System;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        /// <summary>Queues the text on the command line: each line of it (\n) is an input line;
        /// cancels (Ctrl+C) have nothing running to end between commands.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand)
        {
            CadHost.Host.QueueInput(command.Replace("\u0003", ""));
        }
    }

    public sealed partial class DocumentCollection
    {
        public Document GetDocument(Database database) { return documents.FirstOrDefault(d => d.Database == database); }

#pragma warning disable 67 // The console host keeps its drawing current, so it is not raised.
        public event DocumentCollectionEventHandler DocumentBecameCurrent;
#pragma warning restore 67
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed class PromptIntegerResult : PromptResult
    {
        internal PromptIntegerResult(PromptStatus status, int value) : base(status, null) { Value = value; }

        public int Value { get; private set; }
    }

    public sealed partial class PromptPointOptions
    {
        public bool AllowNone { get; set; }
    }

    public sealed partial class Editor
    {
        /// <summary>An integer is typed as a number; an empty line answers None.</summary>
        public PromptIntegerResult GetInteger(string message)
        {
            while (true)
            {
                string line = CadHost.Host.Ask(message);
                if (line == null)
                    return new PromptIntegerResult(PromptStatus.Cancel, 0);
                if (line.Trim().Length == 0)
                    return new PromptIntegerResult(PromptStatus.None, 0);
                int value;
                if (int.TryParse(line.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out value))
                    return new PromptIntegerResult(PromptStatus.OK, value);
                CadHost.Host.Write("Requires an integer value.\n");
            }
        }

        public void SetImpliedSelection(SelectionSet selectionSet)
        {
            SetImpliedSelection(selectionSet == null ? new ObjectId[0] : selectionSet.GetObjectIds());
        }
    }
}

namespace Autodesk.AutoCAD.Runtime
{
    public partial class DynamicLinker
    {
        /// <summary>No native module is ever loaded (see LoadModule).</summary>
        public bool IsModuleLoaded(string fileName) { return false; }

        public bool UnloadModule(string fileName, bool asCmd) { return false; }
    }
}

namespace CadHost
{
    public static partial class Host
    {
        /// <summary>Puts the text's lines before the input not read yet.</summary>
        internal static void QueueInput(string text)
        {
            string[] lines = text.Split('\n');
            if (lines.Length > 1 && lines[lines.Length - 1].Length == 0)
                lines = lines.Take(lines.Length - 1).ToArray();
            input = new MacroReader(lines, input);
        }
    }
}
