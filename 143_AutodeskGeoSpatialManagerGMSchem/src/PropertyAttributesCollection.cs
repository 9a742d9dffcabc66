using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Base of the attribute sets a property shows in the property grid (data, geometry, object and
    /// association attributes); each kind copies itself (ICloneable), and Clone gives that copy.
    /// </summary>
    public abstract class PropertyAttributesCollection
    {
        public object Clone()
        {
            return ((ICloneable)this).Clone();
        }
    }
}
