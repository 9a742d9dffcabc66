using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Runtime;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Class used to communicate between the AutoCAD command line and the
    /// Dynamite Export form
    /// </summary>
    [Obfuscation(Exclude = true, ApplyToMembers = false)]
    public class Commands
    {
        /// <summary>
        /// Short macro to launch the export form from AutoCAD.
        /// The macro action is "^C^C(ObreRel.Civil3D.Export.Commands.VSP3DExportMacro)" in the quadator.mnu
        /// </summary>
        [Obfuscation(StripAfterObfuscation = false, Exclude = true)]
        public static void VSP3DExportMacro()
        {
            // Goes through the command line so the macro runs as the registered VSP3DExport
            // command, after any command already in progress is cancelled.
            RunCommand("VSP3DExport");
        }

        /// <summary>
        /// Command: VSP3DExport
        /// Opens the Dynamite Export form
        /// </summary>
        [CommandMethod("VSP3DExport")]
        [Obfuscation(StripAfterObfuscation = false, Exclude = false)]
        public static void DynamiteExport()
        {
            // populate the Gio with any overrides, doesn't work if this is in the Gio constructor
            Gio.GetOverrides();
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            // Gio.GetOverrides has to run before Initialize, or the overrides are not in place for
            // initialization.
            if (!Gio.Initialize())
            {
                editor.WriteMessage(Localizer.Get("ErrFailedToInitializeGlobals") + "\n");
                return;
            }
            ExportForm exportForm = new ExportForm();
            // A modal form is disposed as soon as ShowDialog returns; a modeless one is left to
            // close itself, so it is never disposed here.
            if (!Gio.DebugDiggerModal)
            {
                exportForm.ShowDialog();
                exportForm.Dispose();
            }
            else
            {
                exportForm.Show();
            }
        }

        /// <summary>
        /// Command: VSP3DDigger
        /// Opens the Dynamite Debug Digger form IF THE debug_digger AND debug_mode OVERRIDES ARE ON
        /// </summary>
        [Obfuscation(StripAfterObfuscation = false, Exclude = false)]
        [CommandMethod("VSP3DDigger")]
        public static void DynamiteDigger()
        {
            // populate the G with any overrides
            Gio.GetOverrides();
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            if (!Gio.Initialize())
            {
                editor.WriteMessage(Localizer.Get("ErrFailedToInitializeGlobals") + "\n");
                return;
            }
            // The digger only opens when both DebugMode and DebugDigger are on; otherwise the
            // command returns without a message.
            if (!Gio.DebugMode || !Gio.DebugDigger) return;
            DebugForm debugForm = new DebugForm();
            if (Gio.DebugDiggerModal)
            {
                debugForm.ShowDialog();
                debugForm.Dispose();
            }
            else
            {
                debugForm.Show();
            }
        }

        /// <summary>
        /// Send a command to the AutoCAD command line
        /// This has the undesirable effect that it appears in the AutoCAD command line,
        /// and if there are lots of function steps in a button macro, you'll see each step
        /// displayed separately, because they become individual, separate commands from the AutoCAD command line.
        /// </summary>
        [Obfuscation(StripAfterObfuscation = false, Exclude = false)]
        private static void RunCommand(string commandString)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            // Two Ctrl+C characters are sent only while a command is active, to cancel it and any
            // nested prompt before the new command string is queued.
            if (!string.IsNullOrEmpty(doc.CommandInProgress))
            {
                QuadatorDocument quadatorDoc = (QuadatorDocument) doc.QuadatorDocument;
                quadatorDoc.SendCommand("\x0003\x0003");
            }
            // The trailing newline submits the command; the flags activate the document, keep it
            // from being echoed and wrap it in an undo group.
            doc.SendStringToExecute(commandString + "\n", true, false, true);
        }
    }
}
