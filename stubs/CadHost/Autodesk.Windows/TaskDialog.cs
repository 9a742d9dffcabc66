// Stand-in for the CAD program's task dialogs (Autodesk.Windows.TaskDialog) and the ribbon enums
// of Autodesk.Windows that plug-ins convert from. A task dialog shows on the command line: its id
// (or title and instruction) and texts, then the next input line answers it with a button number
// (empty: the default button, else 1).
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

    public enum TaskDialogIcon { None = 0, Warning = 1, Error = 2, Information = 3, Shield = 4, IconError = Error }

    [Flags]
    public enum TaskDialogCommonButtons
    {
        None = 0, Ok = 1, OK = 1, Yes = 2, No = 4, YesNo = 6, Cancel = 8, Retry = 16, Close = 32
    }

    public class TaskDialogButton
    {
        public TaskDialogButton() { }

        public TaskDialogButton(int id, string text)
        {
            ButtonId = id;
            ButtonText = text;
        }

        public int ButtonId { get; set; }
        public string ButtonText { get; set; }
    }

    public delegate bool TaskDialogCallback(ActiveTaskDialog taskDialog, TaskDialogCallbackArgs args, object callbackData);

    public partial class TaskDialog
    {
        private readonly string id;
        private readonly IDictionary<string, string> substitutions;

        private TaskDialog(string id, IDictionary<string, string> substitutions)
        {
            this.id = id;
            this.substitutions = substitutions ?? new Dictionary<string, string>();
        }

        public TaskDialog() : this(null, null) { }

        public TaskDialogCallback Callback { get; set; }
        public string WindowTitle { get; set; }
        public string MainInstruction { get; set; }
        public string ContentText { get; set; }
        public TaskDialogIcon MainIcon { get; set; }
        public TaskDialogCommonButtons CommonButtons { get; set; }
        public int DefaultButton { get; set; }
        public bool AllowDialogCancellation { get; set; }
        public bool UseCommandLinks { get; set; }
        public bool ShowProgressBar { get; set; }
        public System.Drawing.Icon WindowIcon { get; set; }
        public List<TaskDialogButton> Buttons { get; } = new List<TaskDialogButton>();

        /// <summary>A dialog of a task-dialog resource of the program (those resources are not here): its id and the
        /// messages its placeholders take (a dictionary of names and texts, as the callers give it).</summary>
        public static TaskDialog CreateFromFile(Uri uri, string id, object substitutions) { return new TaskDialog(id, substitutions as IDictionary<string, string>); }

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
            int byDefault = DefaultButton != 0 ? DefaultButton : 1;
            string name = id ?? WindowTitle + ": " + MainInstruction;
            string answer = CadHost.Host.Ask("Task dialog " + name + (texts.Length > 0 ? " (" + texts + ")" : "") + " <" + byDefault + ">: ") ?? "";
            answer = answer.Trim();
            if (answer.StartsWith("v", StringComparison.OrdinalIgnoreCase))
            {
                if (Callback != null)
                    Callback(active, new TaskDialogCallbackArgs { Notification = TaskDialogNotification.VerificationClicked, VerificationFlagChecked = true }, null);
                answer = answer.Substring(1).Trim();
            }
            int button;
            if (!int.TryParse(answer, out button))
                button = byDefault;
            return active.IsEnabled(button) ? button : byDefault;
        }
    }
}
