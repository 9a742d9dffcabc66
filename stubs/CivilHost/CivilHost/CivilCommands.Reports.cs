// Stand-in for the civil add-on's command that adds a breakline to a surface, as a user adds one
// on screen: the surface (handle), the breakline's name, then points x,y,z until an empty line.
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.Land.DatabaseServices;

namespace CivilHost
{
    public sealed partial class CivilCommands
    {
        [CommandMethod("CIVILHOST", "ADDBREAKLINE", CommandFlags.Modal)]
        public void BreaklineCommand()
        {
            TinSurface surface = Objects.Get<TinSurface>(AskObject<TinSurface>("Surface (handle): "));
            string name = Ask("Breakline name: ");
            if (name != null)
                surface.AddBreakline(name, AskNumbers("Point x,y,z: ").Select(p => new Point3d(p[0], p[1], p[2])));
        }
    }
}
