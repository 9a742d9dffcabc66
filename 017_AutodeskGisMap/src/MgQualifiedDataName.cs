/*
 * Defines the concrete qualified data names. Each is a small value holder that carries a feature
 * source and a schema, kept by the QualifiedDataName base, plus the extra parts that pick out one
 * kind of item: a data table, a feature class, an extension, a layer, survey points, or a property
 * of a class or extension. Each type reports its kind through DataNameType, and callers switch on
 * that before casting to the concrete type. Every part is fixed by the constructor except the
 * geometry type, the display name and the survey fields, which have setters. FeatureClassDataName
 * reuses the data table slot for the class name, so DataTable and ToString both see the class
 * name.
 */
using System;

namespace Autodesk.Gis.Map
{
    public class DataTableDataName : QualifiedDataName
    {
        /// <summary>
        /// Table name as passed in; for a FeatureClassDataName this holds the feature class name,
        /// because that constructor forwards it here.
        /// </summary>
        private string m_sDataTable;

        public DataTableDataName(string sFeatureSource, string sSchema, string sDataTable) : base(sFeatureSource, sSchema)
        {
            m_sDataTable = sDataTable;
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keDataTable; }
        }

        public string DataTable
        {
            get { return m_sDataTable; }
        }

        public override string ToString()
        {
            // The pattern lays out schema, table and source, so schema "S", table "T" and source
            // "F" give "S:T@F"; FeatureClassDataName inherits this, so a class "C" shows as
            // "S:C@F".
            return MapMgdStringUtils.Format3("{0}:{1}@{2}", Schema, m_sDataTable, FeatureSource);
        }
    }

    /// <summary>
    /// Adds only a kind tag and an optional geometry type; the class name travels through the
    /// DataTable property, which is what FindTreeNode in the combo box reads for this kind.
    /// </summary>
    public class FeatureClassDataName : DataTableDataName
    {
        /// <summary>
        /// Not set by the constructor, so it stays null until GeomType is assigned.
        /// </summary>
        private string m_sGeomType;

        public FeatureClassDataName(string sFeatureSource, string sSchema, string sFeatureClass)
            : base(sFeatureSource, sSchema, sFeatureClass)
        {
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keFeatureClass; }
        }

        public string GeomType
        {
            get { return m_sGeomType; }
            set { m_sGeomType = value; }
        }
    }

    /// <summary>
    /// Names an extension under a feature class; there is no ToString override here, so its string
    /// form comes from the base class.
    /// </summary>
    public class ExtensionDataName : QualifiedDataName
    {
        private string m_sFeatureClass;
        private string m_sExtension;

        public ExtensionDataName(string sFeatureSource, string sSchema,
                                 string sFeatureClass, string sExtension) : base(sFeatureSource, sSchema)
        {
            m_sFeatureClass = sFeatureClass;
            m_sExtension = sExtension;
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keExtension; }
        }

        public string FeatureClass
        {
            get { return m_sFeatureClass; }
        }

        public string Extension
        {
            get { return m_sExtension; }
        }
    }

    /// <summary>
    /// Unlike the other names, ToString returns only the layer name, with no schema or source.
    /// </summary>
    public class LayerDataName : QualifiedDataName
    {
        private string m_sFeatureClass;
        /// <summary>
        /// DisplayName and GeomType are not set by the constructor and stay null until assigned.
        /// </summary>
        private string m_sDisplayName;
        private string m_sGeomType;
        private string m_sLayer;

        public LayerDataName(string sFeatureSource, string sSchema,
                                     string sFeatureClass, string sLayer)
            : base(sFeatureSource, sSchema)
        {
            m_sFeatureClass = sFeatureClass;
            m_sLayer = sLayer;
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keLayer; }
        }

        public string FeatureClass
        {
            get { return m_sFeatureClass; }
        }

        public string DisplayName
        {
            get { return m_sDisplayName; }
            set { m_sDisplayName = value; }
        }

        public string GeomType
        {
            get { return m_sGeomType; }
            set { m_sGeomType = value; }
        }

        public string Layer
        {
            get { return m_sLayer; }
        }

        public override string ToString()
        {
            return m_sLayer;
        }
    }

    /// <summary>
    /// The schema passed to the base is always "Survey"; the survey nodes in the tree build these
    /// with empty strings for any parent level they lack.
    /// </summary>
    public class SurveyPointsDataName : QualifiedDataName
    {
        private string m_sProject;
        private string m_sSurvey;
        private string m_sPointGroup;
        private string m_sFeatureClass;
        private bool m_bShowUnclassifiedPoints;

        public SurveyPointsDataName(string sFeatureSource,
                                    string sProject, string sSurvey, string sPointGroup, bool bShowUnclassifiedPoints)
            : base(sFeatureSource, "Survey")
        {
            m_sProject = sProject;
            m_sSurvey = sSurvey;
            m_sPointGroup = sPointGroup;
            // Default feature class; the setter can replace it, and it does not appear in
            // ToString.
            m_sFeatureClass = "SurveyPoint";
            m_bShowUnclassifiedPoints = bShowUnclassifiedPoints;
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keSurveyPoints; }
        }

        public string FeatureClass
        {
            get { return m_sFeatureClass; }
            set { m_sFeatureClass = value; }
        }

        public string Project
        {
            get { return m_sProject; }
            set { m_sProject = value; }
        }

        public string Survey
        {
            get { return m_sSurvey; }
            set { m_sSurvey = value; }
        }

        public string PointGroup
        {
            get { return m_sPointGroup; }
            set { m_sPointGroup = value; }
        }

        public bool ShowUnclassifiedPoints
        {
            get { return m_bShowUnclassifiedPoints; }
            set { m_bShowUnclassifiedPoints = value; }
        }

        /// <summary>
        /// Example: project "P", survey "", point group "G", flag true and source "F" give
        /// "P::G:1@F"; the flag is written as 1 or 0 and the schema is left out.
        /// </summary>
        public override string ToString()
        {
            string sShowUnclassifiedPoints;

            if (m_bShowUnclassifiedPoints)
                sShowUnclassifiedPoints = "1";
            else
                sShowUnclassifiedPoints = "0";

            return MapMgdStringUtils.Format5("{0}:{1}:{2}:{3}@{4}", m_sProject, m_sSurvey, m_sPointGroup,
                                             sShowUnclassifiedPoints, FeatureSource);
        }
    }

    /// <summary>
    /// All parts are read-only after construction, and there is no ToString override, so the string
    /// form comes from the base class.
    /// </summary>
    public class FeatureClassPropertyDataName : QualifiedDataName
    {
        private string m_sFeatureClass;
        private string m_sPropertyName;

        public FeatureClassPropertyDataName(string sFeatureSource, string sSchema,
                                            string sFeatureClass, string sPropertyName) : base(sFeatureSource, sSchema)
        {
            m_sFeatureClass = sFeatureClass;
            m_sPropertyName = sPropertyName;
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keFeatureClassProperty; }
        }

        public string FeatureClass
        {
            get { return m_sFeatureClass; }
        }

        public string PropertyName
        {
            get { return m_sPropertyName; }
        }
    }

    /// <summary>
    /// Same shape as FeatureClassPropertyDataName with an extension name between the class and the
    /// property; all parts are read-only after construction.
    /// </summary>
    public class ExtensionPropertyDataName : QualifiedDataName
    {
        private string m_sFeatureClass;
        private string m_sExtension;
        private string m_sPropertyName;

        public ExtensionPropertyDataName(string sFeatureSource, string sSchema,
                                         string sFeatureClass, string sExtension, string sPropertyName)
            : base(sFeatureSource, sSchema)
        {
            m_sFeatureClass = sFeatureClass;
            m_sExtension = sExtension;
            m_sPropertyName = sPropertyName;
        }

        public override QualifiedDataName.Type DataNameType
        {
            get { return QualifiedDataName.Type.keExtensionProperty; }
        }

        public string FeatureClass
        {
            get { return m_sFeatureClass; }
        }

        public string Extension
        {
            get { return m_sExtension; }
        }

        public string PropertyName
        {
            get { return m_sPropertyName; }
        }
    }
}
