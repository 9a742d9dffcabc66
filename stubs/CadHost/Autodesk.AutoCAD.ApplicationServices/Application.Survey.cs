// Stand-in for the CAD program (Autodesk.AutoCAD.ApplicationServices, .EditorInput, .Runtime): the
// members the map survey commands (054) call beside the rest of this stand-in: an integer is typed
// as a number.
using System;
using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class DocumentCollection
    {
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
        }    }
}
