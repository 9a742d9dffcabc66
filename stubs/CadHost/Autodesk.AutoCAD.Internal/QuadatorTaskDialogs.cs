// Stand-in for the CAD program's task dialog definitions (Autodesk.AutoCAD.Internal.QuadatorTaskDialogs):
// the ids of the dialogs and buttons the customization editor shows, and three name dialogs.
using System;
using System.Collections.Generic;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Internal
{
    public static class QuadatorTaskDialogs
    {
        public const string CustomizationComfirmCopytoRibbonPanels = "CUI.ConfirmCopyToRibbonPanels";
        public const string QPRestoreDefault = "CUI.QPRestoreDefault";
        public const string RollOverRestoreDefault = "CUI.RollOverRestoreDefault";
        public const string QPSyncWithTooptip = "CUI.QPSyncWithTooltip";
        public const string CUIRestoreBackup = "CUI.RestoreBackup";
        public const string CUIReset = "CUI.Reset";
        public const int QPRestoreDefault_RestorQPeSettingsButon = 1001;
        public const int QPRestoreDefault_KeepQPCustomButon = 1002;
        public const int RollOverRestoreDefault_KeepCustomButon = 1002;

        /// <summary>The file the task dialogs are defined in.</summary>
        public static string Source() { return "CadHost.TaskDialogs"; }

        public static int ShowDuplicateNameErrorTD(string kind, string name, IntPtr owner)
        {
            return TaskDialog.CreateFromFile(Source(), "DuplicateName", new Dictionary<string, string> { { "Kind", kind }, { "Name", name } }).Show(owner);
        }

        public static int ShowInvalidNameEmptyNameTD(string kind, string name, IntPtr owner)
        {
            return TaskDialog.CreateFromFile(Source(), "InvalidNameEmpty", new Dictionary<string, string> { { "Kind", kind }, { "Name", name } }).Show(owner);
        }

        public static int ShowInvalidNameUnsupportedCharactersTD(string kind, string name, IntPtr owner)
        {
            return TaskDialog.CreateFromFile(Source(), "InvalidNameCharacters", new Dictionary<string, string> { { "Kind", kind }, { "Name", name } }).Show(owner);
        }
    }
}
