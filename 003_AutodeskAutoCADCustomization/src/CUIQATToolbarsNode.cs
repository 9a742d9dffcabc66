/*
 * Acts as the tree node for the whole collection of quick access toolbars. It starts in lazy-load
 * mode, so the first population adds only a placeholder. Once loading is on, it creates a
 * CUIQATToolbarNode for each toolbar and populates it. The workspace methods forward to every
 * child, and entering workspace mode forces the lazy load first so that all toolbar nodes exist.
 */
using System;
using System.Windows.Forms;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    class CUIQATToolbarsNode : CUIContainerTreeNode
    {
        public CUIQATToolbarsNode(QuickAccessToolbarCollection qatbs, CustomizationSection cuiFile):
        base(cuiFile, qatbs, NodeTypes.QuickAccessToolbars, TreeNodeImageIndex.QuickAccessToolbars, "TV_QuickAccessToolbars",true)
        {
            // With this flag set, PopulateChildNodes adds only the lazy placeholder until
            // exitLazyLoadMode is called.
            mLazyLoad = true;
        }

        #region Properties

        public QuickAccessToolbarCollection QuickAccessToolbars
        {
            get
            {
                return Tag as QuickAccessToolbarCollection;
            }
        }

        #endregion


        #region Workspace Methods

        public void EnterPopulateWorkspaceMode(Workspace ws)
        {
            if (mLazyLoad)
            {
                // The foreach below casts every child to CUIQATToolbarNode, so real toolbar nodes
                // must be present, not the lazy placeholder.
                exitLazyLoadMode();
            }

            foreach (CUIQATToolbarNode node in Nodes)
            {
                node.EnterPopulateWorkspaceMode(ws);
            }
        }

        public void ExitPopulateWorkspaceMode()
        {
            // The same cast applies here, so every child must be a CUIQATToolbarNode.
            foreach (CUIQATToolbarNode node in Nodes)
            {
                node.ExitPopulateWorkspaceMode();
            }
        }
        #endregion

        internal override void PopulateChildNodes()
        {
            if (mLazyLoad)
            {
                createLazyNode();
                return;
            }

            if (QuickAccessToolbars != null)
            {
                foreach (QuickAccessToolbar qatb in QuickAccessToolbars)
                {
                    // Unnamed toolbars get a generated name first, because the toolbar node's
                    // constructor takes the name as its label.
                    if ((qatb.Name == null) || (qatb.Name.Length < 1))
                    {
                        qatb.GenerateUniqueName();
                    }
                    CUIQATToolbarNode tbNode = new CUIQATToolbarNode(qatb,mCUIFile);
                    
                    // An empty label falls back to the node's Name, and then to "Default".
                    if (tbNode.Text.Length == 0)
                    {
                        tbNode.Text = tbNode.Name;
                    }
                    if (tbNode.Text.Length == 0)
                    {
                        tbNode.Text = "Default";
                    }
                    this.Nodes.Add(tbNode);
                    tbNode.PopulateChildNodes();
                }
            }
        }

        #region Context Menu

        protected override void addContextMenuItems(System.Windows.Forms.ContextMenu cm)
        {
			this.addMenuItemSeparator( cm );
			this.addEditMenuItem( cm, "CM_New_QuickAccessToolbar", new System.EventHandler(this.cm_NewQATToolbar_Click ) );
			this.addContextMenuRenameDelete( cm, null, null, false );
            this.addContextMenuDuplicateCopyPaste(cm);
        }
        #endregion

        #region DnD

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUIQATToolbarNode tbNode = sourceNode as CUIQATToolbarNode;
            CustomizationElement retNode = null;
            // Dropping directly on this root gives a null anchor. Otherwise the insertion node's
            // tag is used when it is a QuickAccessToolbar.
            QuickAccessToolbar tagData = nodeOver == this ? null :
                CUITreeNode.getInsertionNodeTag(nodeOver, (noMode != MultiSelectTreeview.NodeOverMode.Top)) as QuickAccessToolbar;
            if (tbNode != null)
            {
				QuickAccessToolbar tbData = tbNode.Tag as QuickAccessToolbar;
                // The source toolbar is cloned into this file's menu group collection next to the
                // anchor. Sources that are not toolbar nodes return null.
                retNode = this.mCUIFile.MenuGroup.QuickAccessToolbars.Clone(tbData, tagData, ref cAction);
            }
            return retNode;
        }
        #endregion
        #region Reordering
        internal override TreeNodeCollection OnReorderingNodes( System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter )
        {
            // Nodes are reordered within the toolbar collection itself.
            return reOrderingNodes( this.QuickAccessToolbars, nodes, insertionNode, insertAfter );
        }

        #endregion
        /// <summary>
        /// Quick access toolbar nodes and split button nodes are accepted as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIQATToolbarNode),AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonSplitButtonNode),AllowedDropType.Child)  //Copy from Dashboard to QuickAccessToolbar        
        };
    }
}
