/*
 * Narrows the data-name tree to layer choices by overriding the two NodeInserted hooks of the base
 * tree. A geometry node is dropped when its type is in the filter, and a kept one gets a localized
 * suffix on its text. A feature-class node with a table data name is kept only when it matches an
 * entry in m_classFilterList. A dropped node is removed from the tree and the hook returns false.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Resources;
using System.Reflection;

using Autodesk.Gis.Map.Platform;

namespace Autodesk.Gis.Map.UI
{
	public class DataLayerComboBoxTree : DataNameComboBoxTree
	{
		/// <summary>
		/// Create a new instance of this control.
		/// </summary>
		/// <param name="treeWidth"> ref. to SetTreeSize() </param>
		/// <param name="treeHeight"> ref. to SetTreeSize() </param>
        public DataLayerComboBoxTree(int treeWidth, int treeHeight) : base(treeWidth, treeHeight)
		{
		}

        /// <summary>
        /// Create a new instance of this control.
        /// Treewidth is default (= combobox width)
        /// TreeHeight is set to 256
        /// </summary>
        public DataLayerComboBoxTree()
        {
        }

        /// <summary>
        /// Entries are matched on table, schema and feature source in the data-node hook. When the
        /// list is empty, every feature-class node with a table data name is removed.
        /// </summary>
        private readonly List<DataTableDataName> m_classFilterList = new List<DataTableDataName>();
        
		public override string Text
		{
            set
            {
                base.Text = value;
                // Repaints the control so the new text shows at once.
                this.Refresh();
            }
            get
            {
                return base.Text;
            }
		}
        
		protected override bool NodeInserted(ref FeatureClassNode newNode, string  GeomType, StringCollection GeomFiler)
		{          
			// A geometry type found in the filter collection drops the node instead of labelling
			// it.
			if (GeomFiler.Contains(GeomType))
			{
			    newNode.Node.Remove();
			    return false;
			}
            
	        FeatureClassDataName fcDataName = newNode.QualifiedName as FeatureClassDataName;
	        fcDataName.GeomType = GeomType;
	        newNode.QualifiedName = fcDataName;

            // The suffix is looked up with the geometry type string as the key in the base tree's
            // resource set.
            ResourceManager resManager = new System.Resources.ResourceManager("Autodesk.Gis.Map.UI.DataNameComboBoxTree", System.Reflection.Assembly.GetExecutingAssembly());
            newNode.Node.Text += resManager.GetString(GeomType);

			return true;
		}

        protected override bool NodeInserted(ref DataNode newNode)
        {            
		    // Only feature-class nodes are filtered; every other node kind is kept as is.
		    if (newNode.QualifiedName.DataNameType != QualifiedDataName.Type.keFeatureClass)
            {
                return true;
            }
            DataTableDataName dtDataName = newNode.QualifiedName as DataTableDataName;
            if (null == dtDataName)
            {
                return false;
            }

			foreach (DataTableDataName classFilter in m_classFilterList)
			{
				if (MapMgdStringUtils.Equal(classFilter.DataTable,  dtDataName.DataTable) &&
				   MapMgdStringUtils.Equal(classFilter.Schema,  dtDataName.Schema) &&
				   MapMgdStringUtils.Equal(classFilter.FeatureSource,  dtDataName.FeatureSource))
				{
                    return true;
				}
			}

            newNode.Node.Remove();
			return false;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
			    base.Dispose(true);                       
			}
            else
            base.Dispose(false);
		}
	}
}
