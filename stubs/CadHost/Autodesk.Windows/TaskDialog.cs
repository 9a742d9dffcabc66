// Stand-in for the CAD program's task dialogs (Autodesk.Windows.TaskDialog) and the ribbon enums
// of Autodesk.Windows that plug-ins convert from. A task dialog shows on the command line: its id
// and texts, then the next input line answers it with a button number (empty: the default, 1).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Windows
{
    public enum RibbonItemSize { Standard, Large }

    public enum GalleryDisplayMode { Window, ComboBox, LargeButton, StandardButton }

    public enum TaskDialogNotification { Created, ButtonClicked, VerificationClicked }

    public class TaskDialogCallbackArgs : EventArgs
    {
        public TaskDialogNotification Notification { get; internal set; }
        public bool VerificationFlagChecked { get; internal set; }
    }

    public class ActiveTaskDialog
    {
        private readonly HashSet<int> disabled = new HashSet<int>();

        public void EnableButton(int buttonId, bool enable)
        {
            if (enable)
                disabled.Remove(buttonId);
            else
                disabled.Add(buttonId);
        }

        internal bool IsEnabled(int buttonId) { return !disabled.Contains(buttonId); }
    }

    public delegate bool TaskDialogCallback(ActiveTaskDialog taskDialog, TaskDialogCallbackArgs args, object callbackData);

    public class TaskDialog
    {
        private readonly string id;
        private readonly IDictionary<string, string> substitutions;

        private TaskDialog(string id, IDictionary<string, string> substitutions)
        {
            this.id = id;
            this.substitutions = substitutions ?? new Dictionary<string, string>();
        }

        public TaskDialogCallback Callback { get; set; }

        public static TaskDialog CreateFromFile(string source, string id) { return new TaskDialog(id, null); }

        public static TaskDialog CreateFromFile(string source, string id, IDictionary<string, string> substitutions)
        {
            return new TaskDialog(id, substitutions);
        }

        public int Show() { return Show(IntPtr.Zero); }

        /// <summary>Asks for a button number; a "v" before it ticks the verification box first.</summary>
        public int Show(IntPtr owner)
        {
            ActiveTaskDialog active = new ActiveTaskDialog();
            string texts = string.Join(", ", substitutions.Select(s => s.Key + "=" + s.Value));
            string answer = CadHost.Host.Ask("Task dialog " + id + (texts.Length > 0 ? " (" + texts + ")" : "") + " <1>: ") ?? "";
            answer = answer.Trim();
            if (answer.StartsWith("v", StringComparison.OrdinalIgnoreCase))
            {
                if (Callback != null)
                    Callback(active, new TaskDialogCallbackArgs { Notification = TaskDialogNotification.VerificationClicked, VerificationFlagChecked = true }, null);
                answer = answer.Substring(1).Trim();
            }
            int button;
            if (!int.TryParse(answer, out button))
                button = 1;
            return active.IsEnabled(button) ? button : 1;
        }
    }
}
