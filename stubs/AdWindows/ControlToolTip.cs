// Stand-in for the CAD program's WPF tooltip (AdWindows: Autodesk.Internal.Windows.ControlToolTip), as
// the enhanced style editor's parameter tooltips derive from it: a WPF tooltip whose content the
// caller sets.
namespace Autodesk.Internal.Windows
{
    public class ControlToolTip : System.Windows.Controls.ToolTip
    {
    }
}
