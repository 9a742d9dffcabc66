/*
 * A combo box whose dropdown is a tree of data nodes, where each TreeNode's Tag holds the DataNode
 * wrapper that built it. Callers fill the tree through AddFeatureSource and the Add methods of the
 * node classes, then select by data name. SelectedDataName hands the name to FindDataName, and
 * FindTreeNode walks down one level per name part, using FindChildNode to match node text. Reading
 * the selection works the other way: the selected node's wrapper rebuilds its qualified name.
 * Images come from one resource bitmap cut into 16x16 slices, and survey labels are loaded from
 * resources at construction.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Resources;
using System.Reflection;

using Autodesk.Gis.Map;

namespace Autodesk.Gis.Map.UI
{
    /// <summary>
    /// To get an overview of the qualified data name settings 
    /// available for selection form a combobox user-defined control
    /// that displays a tree (hierarchy) in the dropdown part.
    /// Just like a Treeview control, a DataNameComboBoxTree control 
    /// displays a tree of nodes.
    /// </summary>
    public partial class DataNameComboBoxTree : ComboBoxTree
    {
        /// <summary>
        /// Localized labels for the survey part of the tree, filled by LoadResources during
        /// construction; each is null if its resource string is missing.
        /// </summary>
        protected string m_surveyPointsLabel;
        protected string m_surveyAllPointsNodeName;
        protected string m_surveyUnclassifiedPointsNodeName;
        protected string m_surveyUngroupedPointsNodeName;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Create a new instance of this control.
        /// </summary>
        /// <param name="treeWidth"> ref. to SetTreeSize() </param>
        /// <param name="treeHeight"> ref. to SetTreeSize() </param>
        public DataNameComboBoxTree(int treeWidth, int treeHeight) : base(treeWidth, treeHeight)
        {
            try
            {
                // This call is required by the Windows.Forms Designer.
                InitializeComponent();

                // qualified name separator
                // for use in generated node pathes                
                BranchSeparator = ":";
               
                // load localized resource strings                
                LoadResources();
            }
            catch
            {
                // Disposes the partly built control through the base class and then rethrows; a
                // bare throw keeps the original exception and its stack trace.
                base.Dispose(true);
                throw;
            }
        }

        /// <summary>
        /// Create a new instance of this control.
        /// Treewidth is default (= combobox width)
        /// TreeHeight is set to 256
        /// </summary>
        public DataNameComboBoxTree() : this(0, 256)
        {
        }

        /// <summary>
        /// Neither constructor here calls this, so it must be invoked before node images show; the
        /// image indices set by the DataNode classes refer to positions in this list.
        /// </summary>
        public virtual void SetImageList()
        {
            ResourceManager resManager = new System.Resources.ResourceManager("Autodesk.Gis.Map.UI.DataNameComboBoxTree",System.Reflection.Assembly.GetExecutingAssembly());
            this.Imagelist = new ImageList();
            this.Imagelist.ImageSize = new Size(16,16);

            // associate image list
            Bitmap imageList = (System.Drawing.Bitmap)resManager.GetObject("imagelist");            
            // AddStrip cuts the bitmap into consecutive 16x16 images, so image index n is the n-th
            // 16-pixel-wide slice from the left.
            this.Imagelist.Images.AddStrip(imageList);

            // set transparent color
            this.Imagelist.TransparentColor = Color.Magenta;
        }

        /// <summary>
        /// Currently selected Qualified Data Name.
        /// </summary>
        public virtual QualifiedDataName SelectedDataName
        {
            set
            {
                // A name that matches no node leaves both the selection and the text unchanged.
                if (value != null)
                {
                    DataNode node = FindDataName(value);
                    if (node != null && node.Node != null)
                    {
                        this.SelectedNode = node.Node;
                        this.Text = ((DataNode)this.SelectedNode.Tag).Name;
                    }                    
                }
                else
                {
                    // A null value only clears the text; SelectedNode is left as it was, so the
                    // getter can still return that node's name.
                    this.Text = string.Empty;
                }
            }
            get
            {
                if (this.SelectedNode != null)
                {
                    // Every node added through the DataNode classes carries its wrapper in Tag;
                    // most wrappers rebuild the data name on each read, and only those that store
                    // a name return a kept instance.
                    return ((DataNode)SelectedNode.Tag).QualifiedName;
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Find a TreeNode object containing an instance of QualifiedDataName, 
        /// which matches the given instance.
        /// </summary>
        /// <param name="qdn"> 
        /// Qualified data name
        /// </param>
        /// <returns> DataNode object or null </returns>
        public virtual DataNode FindDataName(QualifiedDataName qdn)
        {
            if (null == qdn)
            {
                return null;
            }
            // Returns the wrapper rather than the TreeNode, so callers can reach typed parent
            // links and the data name.
            TreeNode node = FindTreeNode(qdn);

            if (node != null)
            {
                return ((DataNode)node.Tag);
            }

            return null;
        }

        /// <summary>
        /// Resolves a data name to a tree node by descending one level per name part, starting at
        /// the root nodes; any level without a matching child ends the search with null. Only the
        /// feature source, data table, feature class and extension kinds are handled.
        /// </summary>
        public virtual TreeNode FindTreeNode(QualifiedDataName qdn)
        {
            if (null != qdn)
            {
                ResourceManager resManager = new System.Resources.ResourceManager("Autodesk.Gis.Map.UI.DataNameComboBoxTree",System.Reflection.Assembly.GetExecutingAssembly());
                TreeNode featureSourceNode;
                TreeNode schemaNode;
                TreeNode dataTableNode;
                TreeNode featureClassNode;
                TreeNode extensionNode;

                QualifiedDataName.Type dataNameType = qdn.DataNameType;
                switch (dataNameType)
                {
                    case QualifiedDataName.Type.keFeatureSource:
                        {
                            featureSourceNode = FindChildNode(this.Nodes, qdn.FeatureSource);
                            if (featureSourceNode == null)
                            {
                                return null;
                            }

                            // Example: source "F" with schema "S" returns the S node under F; with
                            // an empty schema, the F node itself is returned.
                            if (MapMgdStringUtils.Length(qdn.Schema) > 0)
                            {
                                schemaNode = FindChildNode(featureSourceNode.Nodes, qdn.Schema);
                                if (schemaNode == null)
                                {
                                    return null;
                                }

                                return schemaNode;
                            }

                            return featureSourceNode;
                        }

                    case QualifiedDataName.Type.keDataTable:
                        {
                            // Three lookups: the source among the roots, the schema under it, then
                            // the table under the schema.
                            DataTableDataName ddn = (DataTableDataName)qdn;
                            featureSourceNode = FindChildNode(this.Nodes, ddn.FeatureSource);
                            if (featureSourceNode == null)
                            {
                                return null;
                            }

                            schemaNode = FindChildNode(featureSourceNode.Nodes, ddn.Schema);

                            if (schemaNode == null)
                            {
                                return null;
                            }

                            dataTableNode = FindChildNode(schemaNode.Nodes, ddn.DataTable);
                            if (dataTableNode == null)
                            {
                                return null;
                            }
                                                        
                            return dataTableNode;
                        }

                    case QualifiedDataName.Type.keFeatureClass:
                        {
                            FeatureClassDataName fdn = (FeatureClassDataName)qdn;
                            featureSourceNode = FindChildNode(this.Nodes, fdn.FeatureSource);
                            if (featureSourceNode == null)
                            {
                                return null;
                            }

                            schemaNode = FindChildNode(featureSourceNode.Nodes, fdn.Schema);
                            if (schemaNode == null)
                            {
                                return null;
                            }

                            // The class name is read through DataTable because
                            // FeatureClassDataName stores it there, so a class is looked for at
                            // the same depth as a table.
                            dataTableNode = FindChildNode(schemaNode.Nodes, fdn.DataTable);
                            if (dataTableNode == null)
                            {
                                return null;
                            }
                            
                            return dataTableNode;
                        }

                    case QualifiedDataName.Type.keExtension:
                        {
                            // Four lookups, ending with the extension under its feature class;
                            // ExtensionNode.QualifiedName builds its names along this same path.
                            ExtensionDataName edn = (ExtensionDataName)qdn;
                            featureSourceNode = FindChildNode(this.Nodes, edn.FeatureSource);
                            if (featureSourceNode == null)
                            {
                                return null;
                            }

                            schemaNode = FindChildNode(featureSourceNode.Nodes, edn.Schema);
                            if (schemaNode == null)
                            {
                                return null;
                            }

                            featureClassNode = FindChildNode(schemaNode.Nodes, edn.FeatureClass);
                            if (featureClassNode == null)
                            {
                                return null;
                            }

                            extensionNode = FindChildNode(featureClassNode.Nodes, edn.Extension);
                            if (extensionNode == null)
                            {
                                return null;
                            }
                                                    
                            return extensionNode;
                        }

                    // Layer, survey points, property and any other kinds land here; debug builds
                    // stop on the assertion, and otherwise execution falls through to return null.
                    default:
                        {
                            Debug.Assert(false);
                            break;
                        }
                }
            }

            return null;
        }

        /// <summary>
        /// Searches only the direct children of the given collection, in order, and returns the
        /// first whose text matches sKey according to MapMgdStringUtils.Equal; an empty collection
        /// or no match gives null, and duplicate names resolve to the earliest child.
        /// </summary>
        protected TreeNode FindChildNode(TreeNodeCollection treeNodes, string sKey)
        {
            int count = treeNodes.Count;

            for (int index = 0; index < count; index++)
            {
                TreeNode node = treeNodes[index];

                if (MapMgdStringUtils.Equal(node.Text, sKey))
                {
                    return node;
                }
            }

            return null;
        }

        /// <summary>
        /// The new source is appended after any existing ones, and the wrapper is returned so
        /// callers can add schemas or survey nodes under it.
        /// </summary>
        protected FeatureSourceNode AddFeatureSource(TreeNodeCollection nodes, string sName)
        {
            FeatureSourceNode newNode = new FeatureSourceNode(sName);
            nodes.Add(newNode.Node);

            return newNode;
        }

        /// <summary>
        /// GeomFilter lists geometry types to exclude: a node whose type is listed is detached from
        /// its parent and false is returned, so the node is expected to be in the tree already.
        /// GeomFilter must not be null.
        /// </summary>
        protected virtual bool NodeInserted(ref FeatureClassNode newNode, string GeomType, StringCollection GeomFilter)
        {
            if (GeomFilter.Contains(GeomType))
            {
                newNode.Node.Remove();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Default hook that accepts every node; an override can reject or replace the node, which
        /// the ref parameter allows.
        /// </summary>
        protected virtual bool NodeInserted(ref DataNode newNode)
        {
            return true;
        }

        /// <summary>
        /// Opens the same resource set as SetImageList and FindTreeNode, named after this control
        /// type in the executing assembly.
        /// </summary>
        protected void LoadResources()
        {
            ResourceManager resManager = new System.Resources.ResourceManager("Autodesk.Gis.Map.UI.DataNameComboBoxTree",System.Reflection.Assembly.GetExecutingAssembly());

            // Get names of survey point collections from the dialog resources.
            m_surveyPointsLabel = resManager.GetString("StringSurveys");           
            m_surveyAllPointsNodeName = resManager.GetString("StringSurveyAllPoints");                     
            m_surveyUnclassifiedPointsNodeName = resManager.GetString("StringSurveyUnclassifiedPoints");            
            m_surveyUngroupedPointsNodeName = resManager.GetString("StringSurveyUngroupedPoints");
        }

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // DataNameComboBoxTree
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "DataNameComboBoxTree";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The finally block makes sure base disposal runs even if disposing the designer
            // components throws.
            if (disposing)
            {
                try
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            base.Dispose(false);
        }
    }
}
