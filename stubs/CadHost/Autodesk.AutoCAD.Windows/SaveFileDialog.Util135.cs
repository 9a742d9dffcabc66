// Stand-in for the CAD program's save-file dialog (Autodesk.AutoCAD.Windows.SaveFileDialog), called by
// 130's feature-source picker: a Windows Forms save-file dialog over the extensions given (separated
// by ;), or with FILEDIA 0 a command-line prompt for the file name.
using System;
using System.Linq;

namespace Autodesk.AutoCAD.Windows
{
    public class SaveFileDialog
    {
        [Flags]
        public enum SaveFileDialogFlags
        {
            None = 0,
            PromptOverwrite = 0x2,
        }

        private readonly string title;
        private readonly string defaultName;
        private readonly string[] extensions;
        private readonly SaveFileDialogFlags flags;

        /// <summary>
        /// The dialog name is not used in this stub.
        /// </summary>
        public SaveFileDialog(string title, string defaultName, string extension, string dialogName, SaveFileDialogFlags flags)
        {
            this.title = title;
            this.defaultName = defaultName;
            extensions = extension.Split(';');
            this.flags = flags;
        }

        public string Filename { get; private set; }

        public bool? ShowModal()
        {
            if (Convert.ToInt32(ApplicationServices.Application.GetSystemVariable("FILEDIA")) == 0)
            {
                string answer = CadHost.Host.Ask(title + ": ");
                if (string.IsNullOrWhiteSpace(answer))
                    return false;
                Filename = answer.Trim();
                return true;
            }
            using (var dialog = new System.Windows.Forms.SaveFileDialog())
            {
                dialog.Title = title;
                dialog.FileName = defaultName;
                dialog.Filter = string.Join("|", extensions.Select(e => e + " (*." + e + ")|*." + e));
                dialog.OverwritePrompt = (flags & SaveFileDialogFlags.PromptOverwrite) != 0;
                if (dialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                    return false;
                Filename = dialog.FileName;
                return true;
            }
        }
    }
}
