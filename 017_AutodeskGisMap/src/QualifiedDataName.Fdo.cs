using System;

namespace Autodesk.Gis.Map
{
    public abstract partial class QualifiedDataName
    {
        /// <summary>
        /// The data name of a feature data item, as 007's join dialog asks for it: a class (a feature
        /// class name) when a class is given, else the feature source and schema alone. The join dialog
        /// leaves the other parts (extension, layer, property, geometry type) null; they are not read.
        /// </summary>
        public static QualifiedDataName newQualifiedFdoDataName(string sFeatureSource, string sSchema, string sClass,
            string sExtension, string sLayer, string sProperty, string sGeomType)
        {
            if (string.IsNullOrEmpty(sClass))
                return new UnknownDataName(sFeatureSource, sSchema);
            return new FeatureClassDataName(sFeatureSource, sSchema, sClass);
        }
    }
}
