// Stand-in for the map add-on's ribbon wrapper (AcMapRibbonWrapper), as the survey panel (102) uses
// it: the ribbon's option events (the console host has no ribbon, so the option never changes) and
// its display-manager commands, which run their command id on the command line.
namespace AcMapRibbonWrapper
{
    public partial class RuleEventOption
    {
        public delegate void AutoUpdateEditsOptionChangedHandler(bool bAutoUpdate);

#pragma warning disable 67 // No ribbon option changes in the console host.
        public event AutoUpdateEditsOptionChangedHandler OnAutoUpdateEditsOptionChanged;
#pragma warning restore 67
    }

    public class AcMapDMCommand
    {
        public void Execute(string commandId)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(commandId + "\n", true, false, false);
        }
    }
}
