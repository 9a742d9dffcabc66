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

        /// <summary>The windows' messages waiting now, then the program's idle time. Mono's DoEvents hands keys to
        /// their windows without the program's message loop's pre-processing of dialog keys (Enter ending a
        /// cell's edit, Tab, Escape, the arrows): the keys it takes go through it first (DialogKeys).</summary>
        private static void PumpMessages()
        {
            if (!HasDisplay)
                return;
            if (dialogKeys == null)
                System.Windows.Forms.Application.AddMessageFilter(dialogKeys = new DialogKeys());
            bool pumping = DialogKeys.Pumping;
            System.Windows.Forms.Form dialog = DialogKeys.Dialog;
            DialogKeys.Pumping = true;
            DialogKeys.Dialog = DialogKeys.TopDialog();
            try { System.Windows.Forms.Application.DoEvents(); }
            finally { DialogKeys.Pumping = pumping; DialogKeys.Dialog = dialog; }
            System.Windows.Forms.Application.RaiseIdle(EventArgs.Empty);
        }

        private static DialogKeys dialogKeys;

        /// <summary>Pre-processes a key the command line's pump takes, as the program's message loop does; a modal
        /// dialog opened meanwhile runs a message loop of its own, which does so itself.</summary>
        private sealed class DialogKeys : System.Windows.Forms.IMessageFilter
        {
            /// <summary>While the thread pumps for the command line: the modal dialog on top when it began.</summary>
            [ThreadStatic] public static bool Pumping;
            [ThreadStatic] public static System.Windows.Forms.Form Dialog;

            public static System.Windows.Forms.Form TopDialog()
            {
                return System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().LastOrDefault(f => f.Modal);
            }

            /// <summary>The menu that takes the keys while it is open (Mono's loop hands them to it first).</summary>
            private static readonly System.Reflection.PropertyInfo KeyboardCapture = typeof(System.Windows.Forms.Application)
                .GetProperty("KeyboardCapture", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static);

            /// <summary>WM_KEYDOWN to WM_SYSKEYUP but WM_DEADCHAR: true where the key was a dialog key of an open
            /// menu or of the window it was sent to.</summary>
            public bool PreFilterMessage(ref System.Windows.Forms.Message m)
            {
                if (!Pumping || m.Msg < 0x100 || m.Msg > 0x106 || m.Msg == 0x103 || TopDialog() != Dialog)
                    return false;
                var menu = (System.Windows.Forms.Control)KeyboardCapture?.GetValue(null);
                System.Windows.Forms.Message toMenu = m;
                toMenu.HWnd = menu?.Handle ?? IntPtr.Zero;
                System.Windows.Forms.Control control = System.Windows.Forms.Control.FromHandle(m.HWnd);
                return menu != null && menu.PreProcessControlMessage(ref toMenu) == System.Windows.Forms.PreProcessControlState.MessageProcessed
                    || control != null && control.PreProcessControlMessage(ref m) == System.Windows.Forms.PreProcessControlState.MessageProcessed;
            }
        }
    }
}
