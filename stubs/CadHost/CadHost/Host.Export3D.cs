// Stand-in for the CAD program's command line: the command running now, and text sent to the
// command line by a running command (it runs after that command, before the next typed line).
using System.IO;

namespace CadHost
{
    public static partial class Host
    {
        /// <summary>The name of the command running now; empty between commands.</summary>
        internal static string CommandInProgress { get; private set; } = "";

        /// <summary>Lines that the command line takes before the next input line.</summary>
        internal static void SendToCommandLine(string text)
        {
            input = new QueuedReader(text, input);
        }

        private sealed class QueuedReader : TextReader
        {
            private readonly StringReader queued;
            private readonly TextReader rest;

            public QueuedReader(string text, TextReader rest)
            {
                queued = new StringReader(text);
                this.rest = rest;
            }

            public override string ReadLine() { return queued.ReadLine() ?? rest.ReadLine(); }
        }
    }
}
