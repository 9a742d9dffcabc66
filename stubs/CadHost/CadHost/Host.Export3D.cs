// Stand-in for the CAD program's command line: the command running now, and text sent to the
// command line by a running command (it runs after that command, before the next typed line).
using System.Linq;
using System.Text.RegularExpressions;

namespace CadHost
{
    public static partial class Host
    {
        /// <summary>The name of the command running now; empty between commands.</summary>
        internal static string CommandInProgress { get; private set; } = "";

        /// <summary>Lines that the command line takes before the next input line; in a line, a space ends a
        /// word as Enter does (a quoted word keeps its spaces).</summary>
        internal static void SendToCommandLine(string text)
        {
            var words = text.Split('\n').Select(line => line.Length == 0 ? line
                : string.Join("\n", Regex.Matches(line, "\"[^\"]*\"|[^ \r]+").Cast<Match>().Select(m => m.Value.Trim('"'))));
            // Text sent while earlier text is queued goes after it, as the command line runs them in turn.
            var queued = input as MacroReader;
            if (queued == null)
                input = queued = new MacroReader(new string[0], input);
            queued.Add(string.Join("\n", words));
        }
    }
}
