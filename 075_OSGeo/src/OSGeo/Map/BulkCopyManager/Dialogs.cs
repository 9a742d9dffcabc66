// The bulk copy program's small dialogs and its log, written from their callers: the result (objects
// copied; Yes shows the log), the warnings before a copy starts (with "do not show again") and before
// one is cancelled, the log window, and the log file a copy writes its ignored errors to.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>A message with a row of buttons below it.</summary>
    public class BulkCopyMessageDialog : Form
    {
        protected readonly Label message = new Label { Dock = DockStyle.Fill, Padding = new Padding(12), Name = "message" };
        protected readonly FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };

        protected BulkCopyMessageDialog(string title)
        {
            Text = title;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 130);
            Controls.Add(message);
            Controls.Add(buttons);
        }

        protected Button AddButton(string name, string text, DialogResult result)
        {
            var button = new Button { Name = name, Text = text, DialogResult = result };
            buttons.Controls.Add(button);
            return button;
        }
    }

    public class BulkCopyResultInfoDialog : BulkCopyMessageDialog
    {
        public BulkCopyResultInfoDialog() : base(LocalizedStrings.GetString("BulkCopyResultInfoDialog.Title"))
        {
            AcceptButton = AddButton("okButton", LocalizedStrings.GetString("Dialog.OK"), DialogResult.OK);
            AddButton("viewLogButton", LocalizedStrings.GetString("BulkCopyResultInfoDialog.ViewLog"), DialogResult.Yes);
        }

        public int CopiedNum
        {
            set { message.Text = string.Format(LocalizedStrings.GetString("BulkCopyResultInfoDialog.Message"), value); }
        }
    }

    public class BulkCopyStartWarningDialog : BulkCopyMessageDialog
    {
        private readonly CheckBox doNotShowAgain = new CheckBox { Name = "doNotShowAgain", Dock = DockStyle.Bottom, Padding = new Padding(12, 0, 0, 0) };

        public BulkCopyStartWarningDialog() : base(LocalizedStrings.GetString("BulkCopyStartWarningDialog.Title"))
        {
            message.Text = LocalizedStrings.GetString("BulkCopyStartWarningDialog.Message");
            doNotShowAgain.Text = LocalizedStrings.GetString("BulkCopyStartWarningDialog.DoNotShowAgain");
            Controls.Add(doNotShowAgain);
            CancelButton = AddButton("cancelButton", LocalizedStrings.GetString("Dialog.Cancel"), DialogResult.Cancel);
            AcceptButton = AddButton("okButton", LocalizedStrings.GetString("Dialog.OK"), DialogResult.OK);
        }

        /// <summary>False once the user ticked "do not show again".</summary>
        public bool ShowAgain { get { return !doNotShowAgain.Checked; } }
    }

    public class BulkCopyCancelWarningDialog : BulkCopyMessageDialog
    {
        public BulkCopyCancelWarningDialog() : base(LocalizedStrings.GetString("BulkCopyCancelWarningDialog.Title"))
        {
            message.Text = LocalizedStrings.GetString("BulkCopyCancelWarningDialog.Message");
            CancelButton = AddButton("noButton", LocalizedStrings.GetString("Dialog.No"), DialogResult.No);
            AddButton("yesButton", LocalizedStrings.GetString("Dialog.Yes"), DialogResult.Yes);
        }
    }

    public class LogFileWindow : Form
    {
        private readonly TextBox log = new TextBox { Name = "log", Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };

        public LogFileWindow()
        {
            Text = LocalizedStrings.GetString("LogFileWindow.Title");
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 320);
            var close = new Button { Name = "closeButton", Text = LocalizedStrings.GetString("Dialog.Close"), DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(log);
            Controls.Add(close);
            AcceptButton = CancelButton = close;
        }

        public string Log
        {
            get { return log.Text; }
            set { log.Text = value; }
        }
    }

    /// <summary>The log file of the copy under way: a new one in the temporary folder for each copy.</summary>
    public class LogFileHelper
    {
        public static readonly LogFileHelper Instance = new LogFileHelper();

        private LogFileHelper() { }

        public string LogFilename { get; private set; }

        /// <summary>A new log file name; it becomes the current log.</summary>
        public string NewLogFileName
        {
            get
            {
                LogFilename = Path.Combine(Path.GetTempPath(), "BulkCopy_" + DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") + ".log");
                return LogFilename;
            }
        }

        public bool IsEmpty
        {
            get { return LogFilename == null || !File.Exists(LogFilename) || new FileInfo(LogFilename).Length == 0; }
        }

        public string Content
        {
            get { return IsEmpty ? string.Empty : File.ReadAllText(LogFilename); }
        }
    }
}
