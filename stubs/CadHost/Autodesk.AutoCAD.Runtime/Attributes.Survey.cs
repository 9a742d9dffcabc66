// Stand-in for the CAD program's command registration attribute (Autodesk.AutoCAD.Runtime): the
// form with a global name and flags only, which the map survey commands (054) use.
namespace Autodesk.AutoCAD.Runtime
{
    public sealed partial class CommandMethodAttribute
    {
        public CommandMethodAttribute(string globalName, CommandFlags flags) : this("", globalName, flags) { }
    }
}
