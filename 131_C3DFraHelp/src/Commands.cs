using System;
using System.Diagnostics;
using Autodesk.AutoCAD.Runtime;
using System.IO;


namespace C3DFraHelp
{

    /// <summary>
    /// CommandFlags.Modal means the command runs only when no other command is active.
    /// </summary>
    public class Commands
    {
        /// This is the command for Civil 3D France country content.  This is the command
        /// that will be used to open the localized pdf's.

        [CommandMethod("C3DFraHelpCommand", "C3DFraHelpPdf", CommandFlags.Modal)]
        public void C3DFraHelpPdf()
        {
            // Folder and file names must match the installed kit exactly.
            string pdfFolderName = "France Content Kit for Autodesk Civil 3D 2024 Documentation";
            string pdfFileName = "Country Kit 2024 Documentation France.pdf";

            // Get the base path for the Documents folder and create the full path to the PDF file
            string documentsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            string pdfFilePath = Path.Combine(documentsPath, pdfFolderName, pdfFileName);

            // Open the PDF using the default application
            Process.Start(pdfFilePath);
        }


    }
}
