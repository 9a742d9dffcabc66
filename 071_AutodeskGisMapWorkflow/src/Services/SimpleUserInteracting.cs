/*
 * Shows task dialogs for exceptions, errors, warnings and information, all through showDialog. The
 * three message methods use a Close button set as the default and return nothing. ShowInformation
 * and ShowTaskDialog take their buttons from the caller and return the Show result. showDialog
 * unrolls the host palette set while the dialog is open, then restores the auto roll-up setting.
 */
using System;
using System.Text;
using Autodesk.Windows;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Windows;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class SimpleUserInteracting
    {
        /// <summary>
        /// Passed as DefaultButton alongside the Close common button.
        /// </summary>
        private const int CloseButtonId = 8;

        public static void ShowException(string message)
        {
            TaskDialog dialog = new TaskDialog();
            dialog.AllowDialogCancellation = true;
            dialog.WindowTitle = LocalizedStrings.GetString("Error");
            dialog.MainIcon = TaskDialogIcon.Error;
            // The message is placed into a localized template, whereas ShowError shows it as
            // given.
            dialog.MainInstruction = string.Format(LocalizedStrings.GetString("ExceptionMessage"), message);
            dialog.CommonButtons = TaskDialogCommonButtons.Close;
            dialog.DefaultButton = CloseButtonId;
            showDialog(dialog);
        }

        public static void ShowError(string message)
        {
            TaskDialog dialog = new TaskDialog();
            dialog.AllowDialogCancellation = true;
            dialog.WindowTitle = LocalizedStrings.GetString("Error");
            dialog.MainIcon = TaskDialogIcon.Error;
            dialog.MainInstruction = message;
            dialog.CommonButtons = TaskDialogCommonButtons.Close;
            dialog.DefaultButton = CloseButtonId;
            showDialog(dialog);
        }

        public static void ShowWarning(string message)
        {
            TaskDialog dialog = new TaskDialog();
            dialog.AllowDialogCancellation = true;
            dialog.WindowTitle = LocalizedStrings.GetString("Warning");
            dialog.MainIcon = TaskDialogIcon.Warning;
            dialog.MainInstruction = message;
            dialog.CommonButtons = TaskDialogCommonButtons.Close;
            dialog.DefaultButton = CloseButtonId;

            showDialog(dialog);
        }

        public static int ShowInformation(string title, string message, TaskDialogCommonButtons buttons)
        {
            TaskDialog dialog = new TaskDialog();
            dialog.AllowDialogCancellation = true;
            dialog.WindowTitle = title;
            dialog.MainIcon = TaskDialogIcon.Information;
            dialog.MainInstruction = message;
            dialog.CommonButtons = buttons;
            return showDialog(dialog);
        }
        
        public static int ShowTaskDialog(string windowTitle, string mainInstruction, TaskDialogIcon icon, TaskDialogCommonButtons buttons)
        {
            TaskDialog dialog = new TaskDialog();
            dialog.AllowDialogCancellation = true;
            dialog.WindowTitle = windowTitle; 
            dialog.MainIcon = icon;
            dialog.MainInstruction = mainInstruction; 
            dialog.CommonButtons = buttons;
            return showDialog(dialog);
        }

        /// <summary>
        /// The icon is loaded from the application's resources on every call and disposed once Show
        /// returns or throws. The original auto roll-up value is read before unrolling, so the
        /// restore call puts back the earlier state. When no host callbacks are set, the read gives
        /// false, and unrolling and restoring do nothing.
        /// </summary>
        private static int showDialog(TaskDialog taskDialog)
        {
            System.Drawing.Icon icon;
            using (System.IO.Stream iconStream = System.Windows.Application.GetResourceStream(new Uri(@"/Autodesk.Map.Workflow.Services;component/Resources/adskmap.ico", UriKind.RelativeOrAbsolute)).Stream)
            {
                // Requests the 16 by 16 image from the icon stream.
                icon = new System.Drawing.Icon(iconStream, new System.Drawing.Size(16, 16));
            }
            taskDialog.WindowIcon = icon;

            // unroll palette set
            bool rollUpState = MapWorkflowCallback.InvokePaletteSetAutoRollUpCallback(MapWorkflowCallback.OriginalPaletteSetAutoRollUp);
            MapWorkflowCallback.InvokePaletteSetCallback(MapWorkflowCallback.UnRollPaletteSet);

            int result;
            try
            {
                result = taskDialog.Show();
            }
            finally
            {
                taskDialog.WindowIcon = null;
                icon.Dispose();
            }

            MapWorkflowCallback.InvokeRestorePaletteSetAutoRollUpCallback(MapWorkflowCallback.RestorePaletteSetAutoRollUp, rollUpState);
            return result;
        }
    }
}
