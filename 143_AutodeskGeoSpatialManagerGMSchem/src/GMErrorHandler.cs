/*
 * Shows errors, warnings and yes/no questions to the user as modal message boxes under one
 * localized title, through a single shared instance obtained from Instance(). Every method accepts
 * a sender argument but never uses it.
 */
using System;
using System.Text;
using System.Windows.Forms;
using OSGeo.FDO.Connections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    internal class GMErrorHandler
    {
        /// <summary>
        /// Read once, when the class is first used, and reused as the caption of every box.
        /// </summary>
        private static string _title = GMSchemaEditor.LocalizedStrings.GetString("ErrorHandler.ErrorTitle");
        private static GMErrorHandler gmErrorHandler = null;

        private GMErrorHandler()
        {
        }

        /// <summary>
        /// Creates the instance on the first call and returns that same instance afterwards.
        /// </summary>
        public static GMErrorHandler Instance()
        {
            if (null == gmErrorHandler)
            {
                gmErrorHandler = new GMErrorHandler();
            }

            return gmErrorHandler;
        }

        public void HandleException(object sender, Exception e)
        {
            // The box text is the exception message, a newline, then its stack trace.
            HandleErrorMessage(sender, e.Message + "\n" + e.StackTrace);
        }

        public void HandleError(object sender, string message)
        {
                HandleErrorMessage(sender, message);
        }

        public void HandleWarning(object sender, string message)
        {
               HanldeWarningMessage(sender, message);
        }

        public DialogResult HanldeYesNo(object sender, string message)
        {
            return HanldeYesNoMessage(sender, message);
        }

        public void HandleErrorMessage(object sender, string message)
        {
            MessageBox.Show(message, _title, MessageBoxButtons.OK,
                MessageBoxIcon.Error);
        }

        public void HanldeWarningMessage(object sender, string message)
        {
            MessageBox.Show(message, _title, MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Returns DialogResult.Yes or DialogResult.No according to the user's choice.
        /// </summary>
        public DialogResult HanldeYesNoMessage(object sender, string message)
        {
            return MessageBox.Show(message, _title, MessageBoxButtons.YesNo,
                MessageBoxIcon.Question);
        }

        /// <summary>
        /// Has an empty body, so calls to it produce no output.
        /// </summary>
        public void ConsoleWriteLine(string message)
        {
        }
    }
}
