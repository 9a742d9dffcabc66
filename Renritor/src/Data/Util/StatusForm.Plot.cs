using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace Renritor.Data.Util
{
    /// <summary>What a job shown in a status form reports: its message and its progress (0 to the maximum).</summary>
    public interface IStatusDisplay
    {
        string Status { get; set; }

        int Value { get; set; }
    }

    /// <summary>The look of a status form's progress bar.</summary>
    public enum RenritorProgressBarType
    {
        SmallBar,
        Continuous
    }

    /// <summary>A job run by a status form, reporting through the form's display.</summary>
    public delegate void StatusJob<T>(IStatusDisplay jobResult, params T[] arguments);

    /// <summary>
    /// A small window with a message, a progress bar and a cancel button. Once shown it runs its job on
    /// a thread of its own and closes when the job returns; the job reports through the form.
    /// </summary>
    public class StatusForm<T> : Form, IStatusDisplay
    {
        private readonly StatusJob<T> job;
        private readonly T[] arguments;
        private readonly Label statusLabel = new Label { Dock = DockStyle.Top, Height = 24 };
        private readonly ProgressBar progressBar = new ProgressBar { Dock = DockStyle.Top, Height = 20 };
        private readonly Button cancelButton = new Button { Text = "Cancel", Dock = DockStyle.Bottom };
        private Thread jobThread;

        public StatusForm(StatusJob<T> job, params T[] arguments)
        {
            this.job = job;
            this.arguments = arguments;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new Size(320, 80);
            Controls.Add(cancelButton);
            Controls.Add(progressBar);
            Controls.Add(statusLabel);
            cancelButton.Click += delegate { CancelClicked?.Invoke(this, EventArgs.Empty); };
        }

        public event EventHandler CancelClicked;

        public int Maximum { get { return progressBar.Maximum; } set { progressBar.Maximum = value; } }

        public RenritorProgressBarType Type
        {
            get { return progressBar.Style == ProgressBarStyle.Marquee ? RenritorProgressBarType.Continuous : RenritorProgressBarType.SmallBar; }
            set { progressBar.Style = value == RenritorProgressBarType.Continuous ? ProgressBarStyle.Marquee : ProgressBarStyle.Blocks; }
        }

        public bool CancelButtonVisible { get { return cancelButton.Visible; } set { cancelButton.Visible = value; } }

        public bool CancelButtonEnabled { get { return cancelButton.Enabled; } set { OnUiThread(() => cancelButton.Enabled = value); } }

        public string Status
        {
            get { return statusLabel.Text; }
            set { OnUiThread(() => statusLabel.Text = value ?? string.Empty); }
        }

        public int Value
        {
            get { return progressBar.Value; }
            set { OnUiThread(() => progressBar.Value = Math.Max(progressBar.Minimum, Math.Min(progressBar.Maximum, value))); }
        }

        /// <summary>Shows a form with a running (marquee) bar and the text until the job returns.</summary>
        public static void ShowContinuousForm(string text, StatusJob<T> job, params T[] arguments)
        {
            using (StatusForm<T> form = new StatusForm<T>(job, arguments))
            {
                form.Type = RenritorProgressBarType.Continuous;
                form.CancelButtonVisible = false;
                form.Status = text;
                form.ShowDialog();
            }
        }

        /// <summary>The job starts as soon as the form is shown, whether or not its thread pumps messages.</summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (Visible && jobThread == null)
            {
                jobThread = new Thread(RunJob) { IsBackground = true };
                jobThread.Start();
            }
        }

        private void RunJob()
        {
            try
            {
                job(this, arguments);
            }
            finally
            {
                if (IsHandleCreated)
                    BeginInvoke(new MethodInvoker(Close));
            }
        }

        private void OnUiThread(MethodInvoker action)
        {
            if (IsHandleCreated && InvokeRequired)
                BeginInvoke(action);
            else
                action();
        }
    }
}
