using System;
using System.Windows.Forms;

namespace OSGeo.Map.BulkCopyManager
{
    internal static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            BulkCopyForm frm = new BulkCopyForm();
            // The form is started without any initial connections. Both arguments are passed as
            // null.
            frm.IntializeConnection(null, null);
            Application.Run(frm);
       }
    }
}
