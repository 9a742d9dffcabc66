// Stand-in for the civil add-on's common-dialog helper (AeccShowCommonDialogs): file dialogs for
// its plug-ins' forms, and the switch that keeps its floating windows still while a modal
// dialog is open. As in the CAD program, FILEDIA 0 asks for the file on the command line
// (the title as prompt; an empty answer cancels).
using System;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.AECC.Interop.UiLand
{
    public static class AeccShowCommonDialogs
    {
        /// <summary>The console host has no floating windows to keep still.</summary>
        public static void EnableFloatingWindow(bool enable) { }

        /// <summary>The file chosen in an open (or save) dialog with the filter, start folder and
        /// title given; empty when cancelled.</summary>
        public static string ShowFileDlg(IWin32Window owner, bool open, string filter, string initialDirectory, string title)
        {
            if (Convert.ToInt32(Application.GetSystemVariable("FILEDIA")) == 0)
                return Application.DocumentManager.MdiActiveDocument.Editor.GetString(title + ": ").StringResult ?? "";
            using (FileDialog dialog = open ? (FileDialog)new OpenFileDialog() : new SaveFileDialog())
            {
                if (filter != null && filter.Contains("|"))
                    dialog.Filter = filter;
                dialog.InitialDirectory = initialDirectory;
                dialog.Title = title;
                return dialog.ShowDialog(owner) == DialogResult.OK ? dialog.FileName : "";
            }
        }
    }
}
