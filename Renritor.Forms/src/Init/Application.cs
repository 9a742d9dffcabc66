/*
 * Builds a sign-in dialog in code, as a two-column table of labels and inputs whose buttons act on
 * one shared `logic` object. A sign-in must succeed before the workspace list and the Open button
 * are enabled. Opening a workspace shows its document modally and then closes the workspace on
 * every exit path. The same `logic` serves every sign-in and opening made in this window and is
 * disposed only when the window closes.
 */
using System;
using System.Drawing;
using System.IO;
using System.Threading;
using Renritor.Data.Provider;
using Renritor.Data.Sys;

namespace Renritor.Forms.Init
{
    using System.Windows.Forms; // its controls, not the web controls of Renritor.Forms

    /// <summary>
    /// The product's startup window: sign in on a database (the SQLite file "renritor.db"
    /// beside the program unless another is chosen), choose one of the workspaces, open it.
    /// The open workspace shows in its document window; when that closes the workspace closes
    /// and another can be opened. Closing this window ends the session.
    /// </summary>
    public class Application : Form
    {
        private readonly Renritor.Forms.Application logic = new Renritor.Forms.Application();
        private readonly TextBox databaseTextBox = new TextBox { Name = "DatabaseTextBox", Width = 300 };
        private readonly TextBox userTextBox = new TextBox { Name = "UserTextBox", Width = 300 };
        private readonly TextBox passwordTextBox = new TextBox { Name = "PasswordTextBox", Width = 300, UseSystemPasswordChar = true };
        private readonly Button signInButton = new Button { Name = "SignInButton", Text = "Sign in", AutoSize = true };
        /// <summary>
        /// Stays disabled until a sign-in succeeds; SignInButton_Click enables it together with the
        /// Open button and disables both again at the start of each new attempt.
        /// </summary>
        private readonly ListBox workspaceListBox = new ListBox { Name = "WorkspaceListBox", Width = 300, Height = 120, Enabled = false };
        private readonly Button openButton = new Button { Name = "OpenButton", Text = "Open", AutoSize = true, Enabled = false };
        /// <summary>
        /// A maximum width of 420 with height 0 makes long error messages wrap instead of widening
        /// the auto-sized form.
        /// </summary>
        private readonly Label statusLabel = new Label { Name = "StatusLabel", AutoSize = true, MaximumSize = new Size(420, 0) };

        public Application()
        {
            Text = "Renritor";
            StartPosition = FormStartPosition.CenterScreen;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;

            databaseTextBox.Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "renritor.db");
            // With two columns, each AddRow call fills one row, label on the left and control on
            // the right.
            TableLayoutPanel layout = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
            AddRow(layout, "Database", databaseTextBox);
            AddRow(layout, "User", userTextBox);
            AddRow(layout, "Password", passwordTextBox);
            AddRow(layout, string.Empty, signInButton);
            AddRow(layout, "Workspace", workspaceListBox);
            AddRow(layout, string.Empty, openButton);
            AddRow(layout, string.Empty, statusLabel);
            Controls.Add(layout);
            // Enter signs in at first; a successful sign-in switches it to the Open button.
            AcceptButton = signInButton;

            signInButton.Click += SignInButton_Click;
            openButton.Click += OpenButton_Click;
            // A double-click opens through the same handler, which returns at once when no
            // workspace is selected.
            workspaceListBox.DoubleClick += OpenButton_Click;
            // The logic outlives each workspace opened here and is released only when this window
            // itself closes.
            FormClosed += delegate { logic.Dispose(); };
        }

        /// <summary>The application logic of this session.</summary>
        public Renritor.Forms.Application Logic
        {
            get { return logic; }
        }

        /// <summary>The product's texts follow the user's regional settings.</summary>
        public void SetCultureInfo()
        {
            // Only the calling thread's UI culture, the one used for resource lookup, is changed,
            // to match its formatting culture.
            Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture;
        }

        private static void AddRow(TableLayoutPanel layout, string label, Control control)
        {
            // An empty label still takes the left cell, so the control always lands in the right
            // column.
            layout.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
            layout.Controls.Add(control);
        }

        private void SignInButton_Click(object sender, EventArgs e)
        {
            // Clearing and disabling first means a failed attempt leaves no workspaces from an
            // earlier sign-in selectable.
            workspaceListBox.Items.Clear();
            workspaceListBox.Enabled = openButton.Enabled = false;
            // Any exception while connecting or checking the user ends the attempt with its
            // message in the status label.
            try
            {
                logic.Login(new ConnectionIdentifier.SQLite(databaseTextBox.Text), userTextBox.Text, passwordTextBox.Text);
            }
            catch (System.Exception ex)
            {
                statusLabel.Text = ex.Message;
                return;
            }
            foreach (Workspace workspace in logic.Connection.Workspaces)
                workspaceListBox.Items.Add(workspace);
            // The first workspace is preselected so Open or Enter work at once; with none listed,
            // Open does nothing.
            if (workspaceListBox.Items.Count > 0)
                workspaceListBox.SelectedIndex = 0;
            workspaceListBox.Enabled = openButton.Enabled = true;
            AcceptButton = openButton;
            statusLabel.Text = "Signed in as " + logic.Connection.SelectedUser.Name;
        }

        private void OpenButton_Click(object sender, EventArgs e)
        {
            Workspace workspace = workspaceListBox.SelectedItem as Workspace;
            if (workspace == null)
                return;
            // Failure comes back as false, and the reason is then read from InitErrors.
            if (!logic.OpenWorkspace(workspace.Name))
            {
                statusLabel.Text = logic.InitErrors.Description;
                return;
            }
            statusLabel.Text = string.Empty;
            try
            {
                // ShowDialog blocks until the document window closes, and the using then disposes
                // of the window.
                using (DocumentWindow window = new DocumentWindow(logic.Document))
                    window.ShowDialog(this);
            }
            finally
            {
                // The workspace is closed in finally, so even when the window throws, another
                // workspace can then be opened.
                logic.CloseWorkspace();
            }
        }
    }
}
