// Stand-in for the CAD program's task dialog (Autodesk.Windows.TaskDialog of its user-interface
// assembly): a Windows Forms window with the instruction, the content text and one button per
// common or custom button; Show answers the id of the button pressed.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Windows
{
    public enum TaskDialogIcon { None = 0, Warning = 1, Error = 2, Information = 3, Shield = 4 }

    [Flags]
    public enum TaskDialogCommonButtons
    {
        None = 0, Ok = 1, OK = 1, Yes = 2, No = 4, YesNo = 6, Cancel = 8, Retry = 16, Close = 32
    }

    public class TaskDialogButton
    {
        public TaskDialogButton(int id, string text)
        {
            ButtonId = id;
            ButtonText = text;
        }

        public int ButtonId { get; set; }
        public string ButtonText { get; set; }
    }

    public partial class TaskDialog
    {
        // The ids the common buttons answer, as the callers compare them (Yes is 6, Close 8).
        private static readonly int[,] CommonIds = { { 1, 1 }, { 2, 6 }, { 4, 7 }, { 8, 2 }, { 16, 4 }, { 32, 8 } };

        public TaskDialog()
        {
            Buttons = new List<TaskDialogButton>();
        }

        public string WindowTitle { get; set; }
        public string MainInstruction { get; set; }
        public string ContentText { get; set; }
        public TaskDialogIcon MainIcon { get; set; }
        public TaskDialogCommonButtons CommonButtons { get; set; }
        public int DefaultButton { get; set; }
        public bool AllowDialogCancellation { get; set; }
        public bool UseCommandLinks { get; set; }
        public bool ShowProgressBar { get; set; }
        public Icon WindowIcon { get; set; }
        public List<TaskDialogButton> Buttons { get; private set; }

        /// <summary>
        /// A dialog described in a task-dialog file of the CAD program; those files are not here,
        /// so the dialog has the id as its title and the two buttons ids 1001 and 1002.
        /// </summary>
        public static TaskDialog CreateFromFile(Uri uri, string id, object owner)
        {
            TaskDialog dialog = new TaskDialog();
            dialog.WindowTitle = id;
            dialog.Buttons.Add(new TaskDialogButton(1001, "1001"));
            dialog.Buttons.Add(new TaskDialogButton(1002, "1002"));
            dialog.CommonButtons = TaskDialogCommonButtons.Cancel;
            return dialog;
        }

        public int Show()
        {
            using (Form form = new Form())
            {
                form.Text = WindowTitle;
                form.Icon = WindowIcon;
                form.AutoSize = true;
                form.AutoSizeMode = AutoSizeMode.GrowAndShrink;
                form.StartPosition = FormStartPosition.CenterScreen;
                FlowLayoutPanel panel = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true };
                panel.Controls.Add(new Label { Text = MainInstruction, AutoSize = true, Font = new Font(form.Font, FontStyle.Bold) });
                panel.Controls.Add(new Label { Text = ContentText, AutoSize = true });
                int result = AllowDialogCancellation ? 2 : 0;
                List<TaskDialogButton> all = new List<TaskDialogButton>(Buttons);
                for (int i = 0; i < CommonIds.GetLength(0); i++)
                {
                    if (((int)CommonButtons & CommonIds[i, 0]) != 0)
                        all.Add(new TaskDialogButton(CommonIds[i, 1], ((TaskDialogCommonButtons)CommonIds[i, 0]).ToString()));
                }
                foreach (TaskDialogButton b in all)
                {
                    Button button = new Button { Text = b.ButtonText, AutoSize = true, Tag = b.ButtonId };
                    button.Click += (s, e) => { result = (int)((Button)s).Tag; form.Close(); };
                    panel.Controls.Add(button);
                    if (b.ButtonId == DefaultButton)
                        form.AcceptButton = button;
                }
                form.Controls.Add(panel);
                form.ShowDialog();
                return result;
            }
        }
    }
}
