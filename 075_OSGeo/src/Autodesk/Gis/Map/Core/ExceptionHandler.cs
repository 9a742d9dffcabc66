// The map add-on core's message and error handler (Autodesk.Gis.Map.Core.ExceptionHandler), as the
// bulk copy program calls it: messages and warnings (answered Yes or No) in message boxes over the
// active window, errors with their message.
using System;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.Core
{
    public class ExceptionHandler
    {
        public static readonly ExceptionHandler Handler = new ExceptionHandler();

        private const string Title = "Bulk Copy";

        private static IWin32Window Owner { get { return Form.ActiveForm; } }

        public void LogMessage(string message)
        {
            MessageBox.Show(Owner, message, Title, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>True when the user goes on.</summary>
        public bool Warn(string message)
        {
            return MessageBox.Show(Owner, message, Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes;
        }

        public void Push(Exception exception)
        {
            if (exception != null)
                MessageBox.Show(Owner, exception.Message, Title, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}
