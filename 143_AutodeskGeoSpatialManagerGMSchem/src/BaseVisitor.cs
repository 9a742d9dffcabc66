/*
 * Gives each visitor a target item that subclasses set and callers read through Target.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public abstract class BaseVisitor
    {
        protected Item target;

        public Item Target
        {
            get
            {
                return target;
            }
        }
    }
}
