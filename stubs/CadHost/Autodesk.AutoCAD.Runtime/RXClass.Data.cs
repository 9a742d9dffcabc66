// Stand-in for the CAD program's runtime class name (RXClass.Name), which the map data plug-ins print
// for the objects they load: the class name with the drawing database's prefix (AcDbPoint, ...).
namespace Autodesk.AutoCAD.Runtime
{
    public sealed partial class RXClass
    {
        public string Name { get { return "AcDb" + type.Name; } }
    }
}
