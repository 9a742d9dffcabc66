// Stand-in for the CAD program's keyword prompts as the map add-on's coordinate-system commands (052)
// build them: keywords added one by one with a display name, hidden or disabled ones, and a message
// to which the visible keywords and the default are appended ("Message [A/B/C] <A>: ").
using System.Linq;

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Keyword
    {
        public string DisplayName { get; internal set; }
        public bool Visible { get; internal set; } = true;
        public bool Enabled { get; internal set; } = true;
    }

    public sealed partial class KeywordCollection
    {
        public void Add(string globalName, string localName, string displayName) { Add(globalName, localName, displayName, true, true); }

        /// <summary>A hidden keyword is not shown but still accepted; a disabled one is not accepted.</summary>
        public void Add(string globalName, string localName, string displayName, bool visible, bool enabled)
        {
            Items.Add(new Keyword(globalName, localName) { DisplayName = displayName, Visible = visible, Enabled = enabled });
        }
    }

    public sealed partial class PromptKeywordOptions
    {
        private readonly bool appendKeywords;

        /// <summary>The keywords are added afterwards; the prompt shows them after the message.</summary>
        public PromptKeywordOptions(string message) : this(message, "") { appendKeywords = true; }

        internal string Prompt
        {
            get
            {
                if (!appendKeywords)
                    return Message;
                string[] shown = Keywords.Items.Where(k => k.Visible && k.Enabled).Select(k => k.DisplayName ?? k.LocalName).ToArray();
                return Message + (shown.Length > 0 ? " [" + string.Join("/", shown) + "]" : "")
                    + (Keywords.Default != null ? " <" + Keywords.Default + ">" : "") + ": ";
            }
        }
    }
}
