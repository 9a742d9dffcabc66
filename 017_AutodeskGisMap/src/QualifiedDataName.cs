using System;

namespace Autodesk.Gis.Map
{
    /// <summary>
    /// Base of the qualified data names: every name carries the feature source and the schema it
    /// lies in; the derived names add the table, class, extension, layer or survey path and say
    /// which kind they are.
    /// </summary>
    public abstract partial class QualifiedDataName
    {
        public enum Type
        {
            keFeatureSource,
            keDataTable,
            keFeatureClass,
            keExtension,
            keLayer,
            keSurveyPoints,
            keFeatureClassProperty,
            keExtensionProperty,
            // The names 066's workflow activities give the same two kinds.
            FeatureClass = keFeatureClass,
            Layer = keLayer
        }

        private string m_sFeatureSource;
        private string m_sSchema;

        protected QualifiedDataName(string sFeatureSource, string sSchema)
        {
            m_sFeatureSource = sFeatureSource;
            m_sSchema = sSchema;
        }

        public abstract QualifiedDataName.Type DataNameType { get; }

        public string FeatureSource
        {
            get { return m_sFeatureSource; }
        }

        public string Schema
        {
            get { return m_sSchema; }
        }

    }

    /// <summary>
    /// A name that is no concrete data item: a feature source alone, or a feature source and one of
    /// its schemas (and the labels of the tree, whose text stands as the source). The tree looks
    /// it up as a feature source, down to the schema when one is given.
    /// </summary>
    public class UnknownDataName : QualifiedDataName
    {
        public UnknownDataName(string sFeatureSource, string sSchema) : base(sFeatureSource, sSchema)
        {
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keFeatureSource; }
        }
    }
}
