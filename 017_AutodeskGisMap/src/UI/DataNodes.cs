/*
 * Wraps each TreeNode of the data name tree in a typed object that keeps links to its parent
 * wrappers, sets the node's image index, and stores itself in the node's Tag so the combo box can
 * get from a TreeNode back to its wrapper. Parents create children through their Add methods,
 * which build the wrapper with the right parent links and append its TreeNode. Sources hold
 * schemas, schemas hold feature classes and data tables, and classes hold extensions. The survey
 * branch runs from project to survey to point group to points, and levels may be skipped. Each
 * wrapper's QualifiedName rebuilds a data name from the chain of parent names.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Resources;                // for ResourceManager
using System.Reflection;               // for Assembly.GetExecutingAssembly()

namespace Autodesk.Gis.Map.UI
{
    /// <summary>
    /// Base wrapper that creates and keeps its own TreeNode; both base QualifiedName accessors
    /// throw FieldAccessException, so any subclass that is asked for a name must override the
    /// getter.
    /// </summary>
    public abstract class DataNode
    {
        private TreeNode   m_Node;

        protected DataNode(string sName)
        {
            m_Node     = new TreeNode(sName);
            // This back-reference in Tag is what DataNameComboBoxTree casts to DataNode when it
            // reads a selected or found node.
            m_Node.Tag = this;
        }

        /// <summary>
        /// Name is the live TreeNode text, so changing that text also changes every qualified name
        /// built from this node and what FindChildNode matches.
        /// </summary>
        public virtual string Name
        {
            get { return m_Node.Text; }
        }

        public virtual QualifiedDataName QualifiedName
        {
            get { throw new System.FieldAccessException(); }
            // Only FeatureClassNode overrides the setter; setting the name on any other node type
            // throws.
            set { throw new System.FieldAccessException(); }
        }

        public TreeNode Node
        {
            get { return(m_Node); }
        }
    }

    public class ExtensionNode : DataNode
    {
        private FeatureClassNode m_oFeatureClass;

        public ExtensionNode(FeatureClassNode oFeatureClass, string sName) : base(sName)
        {
            m_oFeatureClass      = oFeatureClass;
            // Image indices select positions in the image list built by SetImageList; the fixed
            // indices differ between node types, and LabelNode takes its index from the caller.
            Node.ImageIndex      = 7;
            Node.SelectedImageIndex = 7;
        }

        public FeatureClassNode FeatureClass
        {
            get { return m_oFeatureClass; }
        }

        public override QualifiedDataName QualifiedName
        {
            get
            {
                FeatureClassNode oFeatureClass = m_oFeatureClass;
                SchemaNode       oSchema       = oFeatureClass.Schema;

                // Example: source "F", schema "S", class "C" and extension "E" give
                // ExtensionDataName(F, S, C, E), which FindTreeNode resolves back to this node by
                // the same four names; a new object is built on each read.
                return(new ExtensionDataName(oSchema.FeatureSource.Name, oSchema.Name,
                                             oFeatureClass.Name, Name));
            }
        }
    }

    /// <summary>
    /// Shown under sVisibleName, which need not match the layer in dataName; FindTreeNode has no
    /// case for layer names, so they reach its default branch.
    /// </summary>
    public class LayerNode : DataNode
    {
        private LayerDataName m_dataName;

        public LayerNode(LayerDataName dataName, string sVisibleName) : base(sVisibleName)
        {
            m_dataName           = dataName;
            Node.ImageIndex      = 8;
            Node.SelectedImageIndex = 8;
        }

        public override QualifiedDataName QualifiedName
        {
            // Returns the stored instance itself, so changes to its DisplayName or GeomType are
            // seen by every reader.
            get { return(m_dataName); }
        }
    }

    /// <summary>
    /// The image index is chosen by the caller; the name it reports has the same shape as a feature
    /// source's, its own text plus an empty string.
    /// </summary>
    public class LabelNode : DataNode
    {
        public LabelNode(string sName, int nImageIndex) : base(sName)
        {
            Node.ImageIndex        = nImageIndex;
            Node.SelectedImageIndex = nImageIndex;
        }

        public override QualifiedDataName QualifiedName
        {
            get { return(new UnknownDataName(Name, "")); }
        }
    }

    public class FeatureClassNode : DataNode
    {
        private SchemaNode m_oSchema;
        /// <summary>
        /// Set only through the QualifiedName setter; once set, it replaces the derived name,
        /// including any GeomType it carries.
        /// </summary>
        private FeatureClassDataName
                   m_dataName = null; // when null the data name should be derived from other data

        public FeatureClassNode(SchemaNode oSchema, string sName) : base(sName)
        {
            m_oSchema               = oSchema;
            Node.ImageIndex         = 5;
            Node.SelectedImageIndex = 5;
        }

        public SchemaNode Schema
        {
            get { return m_oSchema; }
        }

        public ExtensionNode AddExtension(string sName)
        {
            ExtensionNode oExtension = new ExtensionNode(this, sName);

            Node.Nodes.Add(oExtension.Node);

            return (oExtension);
        }

        public override QualifiedDataName QualifiedName
        {
            get
            {
                // Example: when unset, with text "C" under schema "S" of source "F", a new
                // FeatureClassDataName(F, S, C) is built on each read.
                return this.m_dataName ??
                       new FeatureClassDataName(Schema.FeatureSource.Name, Schema.Name, this.Name);
            }
            set
            {
                // A null value fails this test too and throws, so a stored name cannot be cleared
                // back to the derived one.
                if (value is FeatureClassDataName)
                {
                    m_dataName = value as FeatureClassDataName;
                    return;
                }
                ResourceManager rm = new ResourceManager("Autodesk.Gis.Map.UI.DataNameComboBoxTree", System.Reflection.Assembly.GetExecutingAssembly());
                throw new Exception(rm.GetString("StringInvalidFeatureClassDataNameType"));
            }
        }
    }

    public class DataTableNode : DataNode
    {
        private SchemaNode m_oSchema;

        public DataTableNode(SchemaNode oSchema, string sName) : base(sName)
        {
            m_oSchema               = oSchema;
            Node.ImageIndex         = 6;
            Node.SelectedImageIndex = 6;
        }

        public SchemaNode Schema
        {
            get { return(m_oSchema); }
        }

        public override QualifiedDataName QualifiedName
        {
            // Built fresh on each read from the schema's source name, the schema name and this
            // node's text.
            get { return(new DataTableDataName(Schema.FeatureSource.Name, Schema.Name, Name)); }
        }
    }

    public class SchemaNode : DataNode
    {
        private FeatureSourceNode m_oFeatureSource;

        public SchemaNode(FeatureSourceNode oFeatureSource, string sName) : base(sName)
        {
            m_oFeatureSource        = oFeatureSource;
            Node.ImageIndex         = 3;
            Node.SelectedImageIndex = 3;
        }

        public FeatureSourceNode FeatureSource
        {
            get { return(m_oFeatureSource); }
        }

        public override QualifiedDataName QualifiedName
        {
            // Built on each read from the parent source's name and this schema's text.
            get { return(new UnknownDataName(m_oFeatureSource.Name, Name)); }
        }

        /// <summary>
        /// Add methods append in call order and do not check for an existing child with the same
        /// name; FindChildNode returns the first such child.
        /// </summary>
        public FeatureClassNode AddFeatureClass(string sName)
        {
            FeatureClassNode oFeatureClass = new FeatureClassNode(this, sName);

            Node.Nodes.Add(oFeatureClass.Node);

            return (oFeatureClass);
        }

        public DataTableNode AddDataTable(string sName)
        {
            DataTableNode oDataTable = new DataTableNode(this, sName);

            Node.Nodes.Add(oDataTable.Node);

            return (oDataTable);
        }
    }

    public class SurveyPointsNode : DataNode
    {
        /// <summary>
        /// Which parent links are set depends on where the node was added: under a feature source
        /// all three are null, under a project the survey and group are null, under a survey the
        /// group is null, and under a point group only the survey may be null.
        /// </summary>
        private bool m_bUnclassified;
        private SurveyProjectNode m_oProject;
        private SurveySurveyNode m_oSurvey;
        private SurveyPointGroupNode m_oPointGroup;
        /// <summary>
        /// Always passed by the Add methods that create these nodes and dereferenced in
        /// QualifiedName, so it must not be null.
        /// </summary>
        private FeatureSourceNode m_oFeatureSource;

        public SurveyPointsNode(FeatureSourceNode oFeatureSource, SurveyProjectNode oProjectSource,
                                SurveySurveyNode oSurveySource, SurveyPointGroupNode oPointGroupSource,
                                string sName, bool bUnclassified) : base(sName)
        {
            m_bUnclassified = bUnclassified;
            m_oProject = oProjectSource;
            m_oSurvey = oSurveySource;
            m_oPointGroup = oPointGroupSource;

            m_oFeatureSource = oFeatureSource;

            // The choice between the two image indices depends only on the unclassified flag.
            if (true == m_bUnclassified)
            {
                Node.ImageIndex = 18;
                Node.SelectedImageIndex = 18;
            }
            else
            {
                Node.ImageIndex = 16;
                Node.SelectedImageIndex = 16;
            }
        }

        public FeatureSourceNode FeatureSource
        {
            get { return (m_oFeatureSource); }
        }

        public SurveyProjectNode Project
        {
            get { return (m_oProject); }
        }

        public SurveySurveyNode Survey
        {
            get { return (m_oSurvey); }
        }

        public SurveyPointGroupNode PointGroup
        {
            get { return (m_oPointGroup); }
        }

        public bool UnclassifiedPoints
        {
            get { return (m_bUnclassified); }
        }

        public override QualifiedDataName QualifiedName
        {
            get
            {
                string sPointGroup;
                if (null != m_oPointGroup)
                    sPointGroup = m_oPointGroup.Name;
                else
                    sPointGroup = "";

                string sSurvey;
                if (null != m_oSurvey)
                    sSurvey = m_oSurvey.Name;
                else
                    sSurvey = "";

                string sProject;
                if (null != m_oProject)
                    sProject = m_oProject.Name;
                else
                    sProject = "";

                bool bUnclassified = m_bUnclassified;

                // Missing parents become empty strings; example: flag true under project "P" of
                // source "F" gives SurveyPointsDataName(F, P, "", "", true), whose string is
                // "P:::1@F". This node's own text is not part of the name.
                return (new SurveyPointsDataName(m_oFeatureSource.Name,
                                                        sProject, sSurvey, sPointGroup,
                                                        bUnclassified));
            }
        }
    }

    public class SurveyPointGroupNode : DataNode
    {
        private SurveyProjectNode m_oProject;
        private SurveySurveyNode m_oSurvey;

        public SurveyPointGroupNode(SurveyProjectNode oProjectSource,
                                    SurveySurveyNode oSurveySource, string sName) : base(sName)
        {
            // The project is dereferenced by AddPointsNode and QualifiedName, so it must not be
            // null; the survey is null when the group sits directly under a project.
            m_oProject = oProjectSource;
            m_oSurvey = oSurveySource;

            Node.ImageIndex = 15;
            Node.SelectedImageIndex = 15;
        }

        public SurveyProjectNode Project
        {
            get { return (m_oProject); }
        }

        public SurveySurveyNode Survey
        {
            get { return (m_oSurvey); }
        }

        public SurveyPointsNode AddPointsNode(string sName, bool bUnclassified)
        {
            SurveyProjectNode oProject = m_oProject;
            SurveyPointsNode oPointsNode = new SurveyPointsNode(oProject.FeatureSource,
                                                                oProject, m_oSurvey, this, sName, bUnclassified);

            Node.Nodes.Add(oPointsNode.Node);
            return oPointsNode;
        }

        public override QualifiedDataName QualifiedName
        {
            get
            {
                string sSurvey;
                if (null != m_oSurvey)
                    sSurvey = m_oSurvey.Name;
                else
                    sSurvey = "";

                SurveyProjectNode oProject = m_oProject;
                // The group's own text fills the point group slot, and the unclassified flag is
                // always false.
                return (new SurveyPointsDataName(oProject.FeatureSource.Name, oProject.Name,
                                                    sSurvey, Name, false));
            }
        }
    }

    public class SurveySurveyNode : DataNode
    {
        private SurveyProjectNode m_oProject;

        public SurveySurveyNode(SurveyProjectNode oProjectSource, string sName) : base(sName)
        {
            m_oProject = oProjectSource;

            Node.ImageIndex = 17;
            Node.SelectedImageIndex = 17;
        }

        public SurveyProjectNode Project
        {
            get { return (m_oProject); }
        }

        public SurveyPointGroupNode AddPointGroupNode(string sName)
        {
            // The new group takes this survey's project link as well as the survey itself.
            SurveyPointGroupNode oPointGroup = new SurveyPointGroupNode(m_oProject, this,
                                                                        sName);

            Node.Nodes.Add(oPointGroup.Node);
            return oPointGroup;
        }

        public SurveyPointsNode AddPointsNode(string sName, bool bUnclassified)
        {
            SurveyProjectNode oProject = m_oProject;
            SurveyPointsNode oPointsNode = new SurveyPointsNode(oProject.FeatureSource,
                                                                oProject, this, null, sName, bUnclassified);

            Node.Nodes.Add(oPointsNode.Node);
            return oPointsNode;
        }

        public override QualifiedDataName QualifiedName
        {
            get {
                    SurveyProjectNode oProject = m_oProject;
                    // The survey's text fills the survey slot; the point group is empty and the
                    // flag is false.
                    return (new SurveyPointsDataName(oProject.FeatureSource.Name, oProject.Name,
                                                        Name, "", false));
                }
        }
    }

    public class SurveyProjectNode : DataNode
    {
        private FeatureSourceNode m_oFeatureSource;

        public SurveyProjectNode(FeatureSourceNode oFeatureSource, string sName) : base(sName)
        {
            m_oFeatureSource = oFeatureSource;

            Node.ImageIndex = 19;
            Node.SelectedImageIndex = 19;
        }

        public FeatureSourceNode FeatureSource
        {
            get { return (m_oFeatureSource); }
        }

        public SurveySurveyNode AddSurveyNode(string sName)
        {
            SurveySurveyNode oSurvey = new SurveySurveyNode(this, sName);

            Node.Nodes.Add(oSurvey.Node);
            return oSurvey;
        }

        public SurveyPointGroupNode AddPointGroupNode(string sName)
        {
            // A group added here has no survey, so its name and the names of its points carry an
            // empty survey part.
            SurveyPointGroupNode oPointGroup = new SurveyPointGroupNode(this, null, sName);

            Node.Nodes.Add(oPointGroup.Node);
            return oPointGroup;
        }

        public SurveyPointsNode AddPointsNode(string sName, bool bUnclassified)
        {
            SurveyPointsNode oPointsNode = new SurveyPointsNode(m_oFeatureSource, this,
                                                                null, null, sName, bUnclassified);

            Node.Nodes.Add(oPointsNode.Node);
            return oPointsNode;
        }

        public override QualifiedDataName QualifiedName
        {
            get {
                    FeatureSourceNode oFeatureSource = m_oFeatureSource;
                    string sSurvey = "";
                    string sPointGroup = "";
                    // Only the source and project names are set; the survey and point group stay
                    // empty and the flag is false.
                    return (new SurveyPointsDataName(oFeatureSource.Name,
                                                        Name, sSurvey, sPointGroup, false));
                }
        }
    }

    /// <summary>
    /// Root of each branch, added through DataNameComboBoxTree.AddFeatureSource; its children are
    /// schemas, survey projects or points nodes.
    /// </summary>
    public class FeatureSourceNode : DataNode
    {
        public FeatureSourceNode(string sName) : base(sName)
        {
            Node.ImageIndex = 1;
            Node.SelectedImageIndex = 1;
        }

        public SchemaNode AddSchema(string sName)
        {
            SchemaNode oSchema = new SchemaNode(this, sName);

            Node.Nodes.Add(oSchema.Node);

            return (oSchema);
        }

        public SurveyProjectNode AddSurveyProject(string sName)
        {
            SurveyProjectNode oSurveyProject = new SurveyProjectNode(this, sName);

            Node.Nodes.Add(oSurveyProject.Node);

            return (oSurveyProject);
        }

        public SurveyPointsNode AddPointsNode(string sName, bool bUnclassified)
        {
            // All survey parents are null, so the resulting points name has empty project, survey
            // and group parts.
            SurveyPointsNode oPointsNode = new SurveyPointsNode(this, null,
                                                                null, null, sName, bUnclassified);

            Node.Nodes.Add(oPointsNode.Node);

            return (oPointsNode);
        }

        public override QualifiedDataName QualifiedName
        {
            // Same shape as LabelNode's name: this source's text plus an empty string.
            get { return(new UnknownDataName(Name, "")); }
        }


    }
}
