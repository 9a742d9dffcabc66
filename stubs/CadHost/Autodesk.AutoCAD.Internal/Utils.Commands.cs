// Stand-in for the CAD program's internal command services (Autodesk.AutoCAD.Internal.Utils.Do_Cmd,
// CipUtils): a macro is run at once as typed on the command line; usage logging records nothing.
namespace Autodesk.AutoCAD.Internal
{
    public static partial class Utils
    {
        /// <summary>Runs the macro: cancels (^C, Ctrl+C) end what is running, a space or ; is Enter;
        /// its first word is the command, the others answer its prompts.</summary>
        public static void Do_Cmd(string macro, bool restoreSelection, bool menuMacro, bool hideCommand, bool wait)
        {
            CadHost.Host.RunMacro(macro);
        }
    }

    /// <summary>The customer involvement program's log: the stand-in sends no usage data.</summary>
    public sealed class CipUtils
    {
        private static readonly CipUtils instance = new CipUtils();

        public static CipUtils Instance() { return instance; }

        public void LogRibbonItemCommandExecute(string macro, string tabName, string panelName, bool menuMacro, int dock) { }
    }
}
