// Stand-in for the CAD program's command line taking a macro (a ribbon button's or a menu's).
using System;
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
            input = new StringReader(string.Join("\n", words.Skip(1)) + "\n" + rest.ReadToEnd());
            try
            {
                Execute(words[0].Trim('_', '.', '\''));
            }
            finally
            {
                input = new StringReader(input.ReadToEnd());
            }
        }
    }
}
