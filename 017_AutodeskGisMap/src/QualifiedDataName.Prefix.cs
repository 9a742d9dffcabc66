using System;

namespace Autodesk.Gis.Map
{
    public abstract partial class QualifiedDataName
    {
        /// <summary>
        /// The feature source as the library names it: a name alone stands for Library://name.FeatureSource
        /// (008's grid takes either form).
        /// </summary>
        public string PrefixFeatureSource
        {
            get
            {
                if (m_sFeatureSource == null || m_sFeatureSource.Contains("://"))
                    return m_sFeatureSource;
                return "Library://" + m_sFeatureSource + ".FeatureSource";
            }
        }
    }
}
