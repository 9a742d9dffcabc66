// Stand-in for the CAD program's editor: the members the map workflow (066 activities, 069 commands)
// calls: the editor's document, a distance's default, sub-selections, the pickfirst set from a
// selection set and a file name asked on the command line.
namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class PromptDistanceOptions
    {
        /// <summary>Offered only where UseDefaultValue is set; kept.</summary>
        public double DefaultValue { get; set; }
    }

    public sealed partial class PromptSelectionOptions
    {
        /// <summary>Objects are picked whole, by handle, so this is only kept.</summary>
        public bool AllowSubSelections { get; set; }
    }

    public sealed class PromptOpenFileOptions
    {
        public PromptOpenFileOptions(string message) { Message = message; }

        public string Message { get; private set; }
        public string Filter { get; set; }
        public string InitialDirectory { get; set; }
        public bool PreferCommandLine { get; set; }
    }

    public sealed class PromptFileNameResult : PromptResult
    {
        internal PromptFileNameResult(PromptStatus status, string fileName) : base(status, fileName) { }
    }

    public sealed partial class Editor
    {
        public void SetImpliedSelection(SelectionSet selectionSet)
        {
            SetImpliedSelection(selectionSet == null ? null : selectionSet.GetObjectIds());
        }

        /// <summary>The file name is typed on the command line; an empty answer gives None.</summary>
        public PromptFileNameResult GetFileNameForOpen(PromptOpenFileOptions options)
        {
            string line = CadHost.Host.Ask(options.Message + ": ");
            if (line == null)
                return new PromptFileNameResult(PromptStatus.Cancel, null);
            line = line.Trim();
            return new PromptFileNameResult(line.Length == 0 ? PromptStatus.None : PromptStatus.OK, line);
        }
    }
}
