// Stand-in for the CAD program's file dialog (Autodesk.AutoCAD.Windows.OpenFileDialog): a Windows
// Forms open-file dialog, or with FILEDIA 0 a command-line prompt for the file names (separated by ;).
using System;
using System.Linq;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Windows
{
    public class OpenFileDialog
    {
        [Flags]
        public enum OpenFileDialogFlags
        {
            None = 0,
            AllowMultiple = 0x1000,
            FileMustExist = 0x10,
            NoChangeDirectory = 0x4,
            SearchPath = 0x8,
            DoNotTransferRemoteFiles = 0x80,
        }

        private readonly string title;
        private readonly string defaultName;
        private readonly string extension;
        private readonly OpenFileDialogFlags flags;
        private string[] fileNames = new string[0];

        /// <summary>
        /// The dialog name is not used in this stub, and the SearchPath and
        /// DoNotTransferRemoteFiles flags change nothing.
        /// </summary>
        public OpenFileDialog(string title, string defaultName, string extension, string dialogName, OpenFileDialogFlags flags)
        {
            this.title = title;
            this.defaultName = defaultName;
            this.extension = extension;
            this.flags = flags;
        }

        public string Filename { get { return fileNames.FirstOrDefault(); } }

        public string[] GetFilenames() { return fileNames; }

        public DialogResult ShowDialog()
        {
            if (Convert.ToInt32(ApplicationServices.Application.GetSystemVariable("FILEDIA")) == 0)
            {
                // As the window keeps its dialog open, a name that does not exist is refused and asked again.
                while (true)
                {
                    string answer = CadHost.Host.Ask(title + ": ");
                    if (string.IsNullOrWhiteSpace(answer))
                        return DialogResult.Cancel;
                    fileNames = answer.Split(';').Select(f => f.Trim()).Where(f => f.Length > 0).ToArray();
                    string missing = (flags & OpenFileDialogFlags.FileMustExist) != 0 ? fileNames.FirstOrDefault(f => !System.IO.File.Exists(f)) : null;
                    if (missing == null)
                        return DialogResult.OK;
                    CadHost.Host.Show("File not found: " + missing);
                }
            }
            using (System.Windows.Forms.OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog())
            {
                dialog.Title = title;
                dialog.FileName = defaultName;
                dialog.Filter = extension + " (*." + extension + ")|*." + extension;
                dialog.Multiselect = (flags & OpenFileDialogFlags.AllowMultiple) != 0;
                dialog.CheckFileExists = (flags & OpenFileDialogFlags.FileMustExist) != 0;
                dialog.RestoreDirectory = (flags & OpenFileDialogFlags.NoChangeDirectory) != 0;
                DialogResult result = dialog.ShowDialog();
                if (result == DialogResult.OK)
                    fileNames = dialog.FileNames;
                return result;
            }
        }
    }
}
