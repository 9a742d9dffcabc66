// Stand-in for the CAD program's command registration: a command under its global name with flags.
namespace Autodesk.AutoCAD.Runtime
{
    public sealed partial class CommandMethodAttribute
    {
        public CommandMethodAttribute(string globalName, CommandFlags flags) : this("", globalName, flags) { }
    }
}
