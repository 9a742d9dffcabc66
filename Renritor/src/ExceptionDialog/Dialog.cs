using System;
using System.Drawing;
using System.Windows.Forms;
using Renritor.Exception;

namespace Renritor.ExceptionDialog
{
    /// <summary>
    /// The product's error window: the message and its details, and a choice to continue or to
    /// end the program. An exception with a fixed response allows only that one. Ending the
    /// program raises <see cref="ProcessKill"/> first, then ends the process with exit code 1.
    /// </summary>
    public class Dialog : Form
    {
        private readonly TextBox details;
        private readonly Button continueButton;
        private readonly Button exitButton;

        /// <summary>Raised just before the dialog ends the process.</summary>
        public static event EventHandler ProcessKill;

        /// <summary>Set by tests: called instead of Environment.Exit with the exit code.</summary>
        internal static Action<int> Exit = Environment.Exit;

        private Dialog(System.Exception exception)
        {
            Text = "Error";
            ClientSize = new Size(520, 300);
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = false;
            MaximizeBox = false;

            Label message = new Label
            {
                Name = "MessageLabel",
                Text = exception == null ? string.Empty : exception.Message,
                Dock = DockStyle.Top,
                Height = 48,
                Padding = new Padding(8)
            };
            details = new TextBox
            {
                Name = "DetailsTextBox",
                Multiline = true,
                ReadOnly = true,
                ScrollBars = ScrollBars.Both,
                Dock = DockStyle.Fill,
                Text = exception == null ? string.Empty : exception.ToString()
            };
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 40, FlowDirection = FlowDirection.RightToLeft };
            exitButton = new Button { Name = "ExitButton", Text = "Exit program", AutoSize = true, DialogResult = DialogResult.Abort };
            continueButton = new Button { Name = "ContinueButton", Text = "Continue", AutoSize = true, DialogResult = DialogResult.OK };
            buttons.Controls.Add(exitButton);
            buttons.Controls.Add(continueButton);
            Controls.Add(details);
            Controls.Add(message);
            Controls.Add(buttons);

            RenritorException renritorException = exception as RenritorException;
            Response? fixedResponse = renritorException == null ? null : renritorException.DialogResponse;
            if (fixedResponse == Response.ExitProgram)
                continueButton.Visible = false;
            else if (fixedResponse == Response.Continue)
                exitButton.Visible = false;
            AcceptButton = continueButton.Visible ? continueButton : exitButton;
        }

        /// <summary>
        /// Shows the exception; ends the process when the user (or the exception) chooses to end
        /// the program.
        /// </summary>
        public static void ShowExceptionDialog(System.Exception exception)
        {
            Response response;
            using (Dialog dialog = new Dialog(exception))
            {
                response = dialog.ShowDialog() == DialogResult.Abort ? Response.ExitProgram : Response.Continue;
            }
            if (response == Response.ExitProgram)
            {
                EventHandler handler = ProcessKill;
                if (handler != null)
                    handler(null, EventArgs.Empty);
                Exit(1);
            }
        }
    }
}
