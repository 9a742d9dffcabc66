/*
 * Starts the desktop application by routing unhandled exceptions to an exception dialog, setting
 * the running product and logging, and then showing the main form modally. Once that form closes,
 * metrics are updated, and a message box reports any failure.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using Autodesk.UUDM.Embedded;
using JetBrains.Annotations;
using Renritor.CER;
using Renritor.Config;
using Renritor.ExceptionDialog;
using Renritor.Logging;
using Renritor.SqlSheet;

namespace SqlSheet
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            // Both handlers are attached before any other setup, so exceptions raised during
            // startup also reach the dialog.
            AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;
            Application.ThreadException += Application_ThreadException;

            ProductInfo.SetCurrentlyRunningProduct(Product.SqlSheet);
            Log4Net.Configure(ProductInfo.SqlSheetProductName);

            // When the dialog raises ProcessKill, the handler first tries to delete the session
            // temp path.
            Dialog.ProcessKill += delegate
            {
                EmbeddedConstants.TryDeleteSessionTempPath();
            };

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            Application.DoEvents();

            var form = new SqlSheetForm();
            // ShowDialog blocks until the form closes, so the metrics update runs only after the
            // user exits.
            form.ShowDialog();

            try
            {
                CERManager.UpdateMetrics();
            }
            catch (Exception)
            {
                // The exception is swallowed after this message, which uses the same resource
                // string for both text and caption.
                MessageBox.Show(Properties.Resources.UpdateMetricsExpMsg,
                    Properties.Resources.UpdateMetricsExpMsg);
            }
        }

        private static void CurrentDomain_UnhandledException(
            [NotNull] object sender, [NotNull] UnhandledExceptionEventArgs e)
        {
            Dialog.ShowExceptionDialog(e.ExceptionObject as Exception);

            // For a terminating exception, the process exits with code 1 once the dialog returns.
            if (e.IsTerminating)
                Environment.Exit(1);
        }

        private static void Application_ThreadException(
            [NotNull] object sender, [NotNull] ThreadExceptionEventArgs e)
        {
            // Exceptions on the UI thread only show the dialog, so the application keeps running.
            Dialog.ShowExceptionDialog(e.Exception);
        }
    }
}
