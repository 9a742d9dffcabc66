// Stand-in for the CAD program's command line: the command running now, text sent to the command line
// by a running command or a window (it runs in turn once the command or prompt running ends, before the
// next typed line; the words after a sent command answer that command's prompts), and the typed lines.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;

namespace CadHost
{
    public static partial class Host
    {
        /// <summary>The name of the command running now; empty between commands.</summary>
        internal static string CommandInProgress { get; private set; } = "";

        private static CommandLine commandLine;

        /// <summary>Lines that the command line takes before the next input line; in a line, a space ends a
        /// word as Enter does (a quoted word keeps its spaces).</summary>
        internal static void SendToCommandLine(string text)
        {
            var words = text.Split('\n').Select(line => line.Length == 0 ? line
                : string.Join("\n", Regex.Matches(line, "\"[^\"]*\"|[^ \r]+").Cast<Match>().Select(m => m.Value.Trim('"'))));
            // Text sent while earlier text is queued goes after it, as the command line runs them in turn.
            var lines = new StringReader(string.Join("\n", words));
            for (string line; (line = lines.ReadLine()) != null;)
                commandLine.Sent.Enqueue(line);
        }

        /// <summary>The command line: the text sent to it, then the typed lines. The console's lines are read
        /// on a thread of their own, so that while the command line waits for one the windows keep their
        /// messages (they are painted and take clicks) and what they send runs in turn.</summary>
        private sealed class CommandLine : TextReader
        {
            public readonly Queue<string> Sent = new Queue<string>();
            /// <summary>While a command that was sent runs, the sent lines queued before it began: its prompts take them.</summary>
            public int Feeding;
            private readonly TextReader typed;
            private readonly BlockingCollection<string> lines;

            public CommandLine(TextReader typed)
            {
                this.typed = typed;
                if (typed != Console.In)
                    return;
                lines = new BlockingCollection<string>();
                new Thread(() => { for (string line; (line = typed.ReadLine()) != null;) lines.Add(line); lines.CompleteAdding(); }) { IsBackground = true }.Start();
            }

            public override string ReadLine()
            {
                bool sent;
                string line = Read(Feeding > 0, out sent);
                Feeding -= sent ? 1 : 0;
                return line;
            }

            /// <summary>The next command's line: a sent one first (its command's prompts then take the sent
            /// lines queued now), else a typed one. A prompt a window shows while it waits takes a typed line.</summary>
            public string NextCommand()
            {
                bool sent;
                Feeding = 0;
                string line = Read(true, out sent);
                Feeding = sent ? Sent.Count : 0;
                return line;
            }

            private string Read(bool takeSent, out bool sent)
            {
                string line = null;
                while (!(takeSent && Sent.Count > 0) && lines != null && !lines.TryTake(out line, 20) && !lines.IsCompleted)
                    PumpMessages();
                sent = takeSent && Sent.Count > 0;
                return sent ? Sent.Dequeue() : lines == null ? typed.ReadLine() : line;
            }
        }

        /// <summary>The windows' messages waiting now, then the program's idle time.</summary>
        private static void PumpMessages()
        {
            if (!HasDisplay)
                return;
            System.Windows.Forms.Application.DoEvents();
            System.Windows.Forms.Application.RaiseIdle(EventArgs.Empty);
        }
    }
}
