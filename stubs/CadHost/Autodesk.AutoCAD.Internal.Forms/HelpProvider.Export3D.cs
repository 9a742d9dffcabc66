// Stand-in for the CAD program's help provider of plug-in forms (Autodesk.AutoCAD.Internal.Forms
// HelpProvider): the console host has no help viewer, so the topic is shown.
namespace Autodesk.AutoCAD.Internal.Forms
{
    public class HelpProvider
    {
        public void InvokeHelp(string topic) { CadHost.Host.Show("Help: " + topic); }
    }
}
