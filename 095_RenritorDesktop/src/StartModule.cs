/*
 * Starts the desktop client: hooks handlers so unhandled exceptions from the UI thread or other
 * threads show an exception dialog, configures logging with the product name, then runs a startup
 * wizard modally. After the wizard closes it updates metrics and returns 0.
 */
using System;
using System.Windows.Forms;
using Renritor.Desktop.My.Resources;

namespace Renritor.Desktop
{
    public class StartModule
    {
        [STAThread]
        public static int Main(string[] CmdArgs)
        {
            // Registered before any form is created, so failures during the rest of startup also
            // reach the dialog.
            AppDomain.CurrentDomain.UnhandledException
                += AppDomain_UnhandledException;
            Application.ThreadException
                += Application_ThreadException;
            Application.EnableVisualStyles();
            Application.DoEvents();
            Renritor.Logging.Log4Net.Configure(
                Config.ProductInfo.ClientProductName);

            Forms.Init.Application startupWizard =
                new Forms.Init.Application();
            
            startupWizard.SetCultureInfo();
            // ShowDialog blocks until the wizard closes, so the metrics update runs only
            // afterwards.
            startupWizard.ShowDialog();
                        
            try
            {
                CER.CERManager.UpdateMetrics();
            }
            catch (Exception ex)
            {
                // The same resource string serves as text and caption.
                MessageBox.Show(
                    Renritor.Desktop.My.Resources.Resources.
                        UpdateMetricsExpMsg,
                    Renritor.Desktop.My.Resources.Resources.
                    UpdateMetricsExpMsg);
            }
            
            return 0;
        }

        static void Application_ThreadException(
            object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            Renritor.ExceptionDialog.Dialog.ShowExceptionDialog(e.Exception);
        }


        static void AppDomain_UnhandledException(
            object sender, UnhandledExceptionEventArgs e)
        {
            Exception exception = (Exception)e.ExceptionObject;
            Renritor.ExceptionDialog.Dialog.ShowExceptionDialog(exception);
            // When the runtime is terminating, exits with code 1 once the dialog returns.
            if (e.IsTerminating)
                Environment.Exit(1);
        }
    }
}
