using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    //
    // Summary:
    //     This class represents the CUIRibbonPanelSlideoutSeparatorNode tree node.
    //
    //
    internal class CUIRibbonPanelSlideoutSeparatorNode : CUIRibbonContainerTreeNode
    {
        //
        // Summary:
        //     Allowed drops on the CUIRibbon Tree
        //
        //
        public static new DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { new DropPlayloadType(typeof(CUIRibbonRowNode), AllowedDropType.Sibling) };

        //
        // Summary:
        //     Ribbon Separator Node constructor. This function is called to construct
        //     a new Ribbon Panel Break based on the given model.
        //
        // Parameters:
        //   rowBreak:
        //     underlying ribbon panel break model.
        //
        //   cuiFile:
        //     new CustomizationSection specifying current cui file
        public CUIRibbonPanelSlideoutSeparatorNode(RibbonPanelBreak rowBreak, CustomizationSection cuiFile)
            : base(cuiFile, rowBreak, NodeTypes.PanelSeparator, TreeNodeImageIndex.NoIcon, null /* we don't have SearchNodeHelperFunc defined for this node */, false)
        {
            // The label comes from resources rather than from the model.
            Text = LocalResources.GetString("TV_PanelSeparator");
        }

        //
        // Summary:
        //     Holds the underlying panel break node of the CUIRibbonPanelSlideoutSeparatorNode node.
        //
        internal RibbonPanelBreak PanelBreak
        {
            get { return this.Tag as RibbonPanelBreak; }
        }

        //
        // Summary:
        //     Overriden. Called to delete underlying element.
        //
        // Returns:
        //     returns true if deletion succeeds or false otherwise.
        protected override bool OnDeleteElement()
        {
            // Deletion is always refused, so a panel separator cannot be removed through this
            // node.
            return false;
        }

        //
        // Summary:
        //     Overriden. Called when re-ordering purposes.
        //
        // Parameters:
        //   nodes:
        //     list of nodes to re-order
        //
        //   insertionNode:
        //     insertion node - node after or before the nodes list is to be added
        //
        //   insertAfter:
        //     flag specifying whether the nodes list needs to inserted after or before the insertionNode
        //
        // Returns:
        //     returns the collection of tree nodes controling the tree structure of the underlying node.
        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // Separators have no children, so any reorder targeting one is handled by the parent.
            return this.parentHandleReordering(nodes, insertionNode, insertAfter);
        }
        //
        // Summary:
        //     Overriden. Called by context menu to append context menu specific
        //     to the current tree view node
        //
        // Parameters:
        //   cm:
        //     Parent menu to which the items are appended.
        //
        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewPanel", new System.EventHandler(this.cm_NewRibbonPanel_Click));
            this.addEditMenuItem(cm, "CM_NewRow", new System.EventHandler(this.cm_NewRibbonRow_Click));
        }
    }
}
