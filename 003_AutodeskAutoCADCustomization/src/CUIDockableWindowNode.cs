/*
 * Builds the tree nodes for a workspace's dockable windows. CUIWSDockableWindowsNode holds the
 * WorkspaceDockableWindowCollection in its tag and has the collection refill itself from the
 * registry. It then adds one CUIDockableWindowTreeNode per window, leaving out the entry with the
 * dashboard class string when TreeViewControl.EnableDashboard is false. Each window node picks its
 * icon by comparing the window's ClassName against a fixed set of strings. Label updates on a
 * window node rename nothing; they only raise the Modified event of the workspace two levels up.
 */
using System.Windows.Forms;
using AcQuery;
using Autodesk.AutoCAD.Customization.Converter;

namespace Autodesk.AutoCAD.Customization
{
	class CUIDockableWindowTreeNode : CUITreeNode
	{
		public CUIDockableWindowTreeNode(WorkspaceDockableWindow esw, CustomizationSection cui ) : 
			base(cui, esw, NodeTypes.Unknown, TreeNodeImageIndex.AutoCAD,esw.Name, false ) 
		{
            // The normal and selected image get the same index, so the icon stays the same when
            // the node is selected.
            ImageIndex = SelectedImageIndex = getImageIndex(esw);

		}

		/// <summary>
		/// Matches ClassName by exact, case-sensitive string equality. A class string that differs
		/// only in letter case, or any string not listed, falls through to the final else and gets
		/// the generic AutoCAD icon.
		/// </summary>
		private int getImageIndex(WorkspaceDockableWindow w)
		{
            string windowClsid = w.ClassName;
			TreeNodeImageIndex imageIndex = TreeNodeImageIndex.AutoCAD;

			if (windowClsid == "{D5CF410D-3E11-4D0C-AE69-A75C9B788C47}")
			{
				 imageIndex =TreeNodeImageIndex.ESWCommandLine;
			}
			else if(windowClsid == "{6D32A2D9-832E-11D2-A83C-0060B0872C0B}")
			{
				imageIndex =TreeNodeImageIndex.ESWProperties;
			}
			else if(windowClsid == "{B371F8AA-7FF7-11D2-BA58-0060B0B5E151}")
			{
				imageIndex =TreeNodeImageIndex.ESWDCCenter;
			}
			else if(windowClsid == "{B17B40A6-2761-4BCC-BC48-2B8A465AA5EB}")
			{
				imageIndex =TreeNodeImageIndex.ESWToolPalettes;
			}
			else if(windowClsid == "{BEBBB318-2898-4C03-ADA2-360DC6B7AA69}") 
			{
				imageIndex =TreeNodeImageIndex.ESWSheetSetManager;
			}
			else if(windowClsid == "{941D0ACA-4F95-45E6-AA36-EEA7773D4924}")
			{
				imageIndex =TreeNodeImageIndex.ESWInfoPalette;
			}
			else if(windowClsid == "{B6BCB9F4-84B2-11D2-A127-0060B0CE2DA0}")
			{
				imageIndex =TreeNodeImageIndex.ESWDbConnect;
			}
			else if(windowClsid == "{9403002C-2B99-4281-B9DD-F708E0858542}")
            {
				imageIndex =TreeNodeImageIndex.ESWMarkUp;
			}
			else if(windowClsid == "{ACA19CF8-C061-4301-8E75-49DACFF072AD}")
			{
				imageIndex =TreeNodeImageIndex.ESWQuickCalc;
			}
			else if(windowClsid == "{1A11B0B9-1AA0-4E71-95D1-C77737444340}")
			{
				imageIndex =TreeNodeImageIndex.ESWExternalReferences;
			}
			else if(windowClsid == "{888F0E83-D9B4-48A5-AEA9-3867A6121478}")
			{
				imageIndex =TreeNodeImageIndex.ESWRenderSettings;
			}
			else if(windowClsid == "{12F4DCC5-8FDB-4937-8387-E628D5C2ABBF}")
			{
				imageIndex =TreeNodeImageIndex.ESWDashboard;
			}
			else if(windowClsid == "{3DE1200A-089D-4CDF-9B39-EC44F585FE73}")
			{
				imageIndex =TreeNodeImageIndex.ESWMaterials;
			}
			else if(windowClsid == "{60284BE8-5CB0-474B-BD85-9D3335F5E471}")
			{
				imageIndex =TreeNodeImageIndex.ESWVisualStyleManager;
			}
			else if(windowClsid == "{0939E07C-FCEF-4C0D-8349-662031189B8A}")
			{
				imageIndex =TreeNodeImageIndex.ESWLightList;
			}
			else if(windowClsid == "{26C7CFE0-7187-4736-9B70-EF21C803A601}") 
			{
				imageIndex =TreeNodeImageIndex.ESWSunProperties;
			}
			else if(windowClsid == "{B1AC3ED0-9573-4569-A97A-D9CAE382F5D2}") 
			{
				imageIndex =TreeNodeImageIndex.ESWRibbon;
			}
			else if(windowClsid == "{F1517EC6-62B7-4600-A00C-127FA2170291}") 
			{
				imageIndex =TreeNodeImageIndex.ESWLayerPropManager;
			}
			else if(windowClsid == "{9278AB26-9620-4FC2-87F1-E4C1187D2EEA}")
			{
				imageIndex =TreeNodeImageIndex.ESWMaterials;
			}
            else if (windowClsid == "{2E558694-CA42-44DA-8B6B-9D455D210B2E}")
			{
				imageIndex = TreeNodeImageIndex.ESWMaterialEditor;
			}
			else
			{
				imageIndex =TreeNodeImageIndex.AutoCAD;
			}

            return (int)imageIndex;
        }

		/// <summary>
		/// Window nodes never offer a context menu, whatever mode the tree is in.
		/// </summary>
		protected override bool EnableContextMenu
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Assumes the chain window node, dockable-windows container, workspace node; if the
		/// grandparent's tag is not a Workspace, nothing happens.
		/// </summary>
		internal override void UpdateLabel()
		{
			// go grand-prent
			Workspace ws = Parent.Parent.Tag as Workspace;
			if (ws != null)
				ws.FireModifiedEvent();
			
		}
	}

	class CUIWSDockableWindowsNode : CUIContainerTreeNode
	{
		public CUIWSDockableWindowsNode(WorkspaceDockableWindowCollection dockableWindows, CustomizationSection cui) : 
			base(cui, dockableWindows, NodeTypes.Unknown, TreeNodeImageIndex.DockableWindows, "TV_DockableWindows", true)
		{
		}

        internal override void PopulateChildNodes()
        {
            // PopulateFromRegistry runs on every call before the loop, so the child list reflects
            // the collection as refreshed at that moment.
            WorkspaceDockableWindowCollection wsdcc = Tag as WorkspaceDockableWindowCollection;
            wsdcc.PopulateFromRegistry();
            foreach (WorkspaceDockableWindow ws in wsdcc)

            {
                // Only the dashboard entry is affected, and only while EnableDashboard is false;
                // it stays in the collection and is simply not shown.
                if (false == TreeViewControl.EnableDashboard && ws.ClassName == "{12F4DCC5-8FDB-4937-8387-E628D5C2ABBF}")
                    continue;
                var node = new CUIDockableWindowTreeNode(ws, mCUIFile);
                Nodes.Add(node);
            }
        }

        /// <summary>
        /// Inside a WorkspaceTreeView the menu appears only in populate-workspace mode; in any
        /// other tree view it is enabled.
        /// </summary>
        protected override bool EnableContextMenu
        {
            get
            {
                WorkspaceTreeView wsView = TreeView.Parent.Parent as WorkspaceTreeView;
                if (wsView != null && !wsView.InPopulateWorkspaceMode)
                    return false;
                return true;
            }
        }
    }

}
