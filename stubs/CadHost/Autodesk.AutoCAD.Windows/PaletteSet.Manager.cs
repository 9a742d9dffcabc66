// Stand-in for the CAD program: the members the map workflow commands (069) call beyond the rest of
// the palette set and task dialog stand-ins: the state a palette set's state change reports, and a
// task dialog's width (kept; the stand-in's window sizes itself to its text).
namespace Autodesk.AutoCAD.Windows
{
    public enum StateEventIndex { Hide = 0, Show = 1, ThemeChange = 2, ShowBegin = 3 }

    public partial class PaletteSetStateEventArgs
    {
        public PaletteSetStateEventArgs() { }
        public PaletteSetStateEventArgs(StateEventIndex newState) { NewState = newState; }
        public StateEventIndex NewState { get; private set; }
    }
}

namespace Autodesk.Windows
{
    public partial class TaskDialog
    {
        public int Width { get; set; }
    }
}
