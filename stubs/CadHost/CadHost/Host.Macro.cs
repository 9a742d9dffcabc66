// Stand-in for the CAD program's command line taking a macro (a ribbon button's or a menu's).
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace CadHost
{
    public static partial class Host
    {
        /// <summary>Runs a macro's command; the macro's other words, then the input, answer its prompts.</summary>
        internal static void RunMacro(string macro)
        {
            string[] words = macro.Replace("^C", "\u0003").TrimStart('\u0003').Split(' ', ';');
            if (words[0].Trim('_', '.', '\'').Length == 0)
                return;
            TextReader rest = input;
            input = new MacroReader(words.Skip(1), rest);
            try
            {
                Execute(words[0].Trim('_', '.', '\''));
            }
            finally
            {
                input = rest;
            }
        }

        private sealed class MacroReader : TextReader
        {
            private readonly Queue<string> words;
            private readonly TextReader rest;

            public MacroReader(IEnumerable<string> words, TextReader rest)
            {
                this.words = new Queue<string>(words);
                this.rest = rest;
            }

            public override string ReadLine() { return words.Count > 0 ? words.Dequeue() : rest.ReadLine(); }
        }
    }
}
