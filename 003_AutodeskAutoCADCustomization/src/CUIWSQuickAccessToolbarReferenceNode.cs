/*
 * Child node under a workspace's quick access toolbar node that shows the referenced toolbar by
 * name. Reordering and repopulation are handed to the parent node. Quick access toolbar nodes
 * dropped onto it become a new reference in the grandparent's workspace. Its context menu offers
 * only removal, or only leaving workspace population mode while that mode is on.
 */
using System;
using Autodesk.AutoCAD.Customization;
using System.Windows.Forms;
using MultiSelectTreeview = Autodesk.AutoCAD.Customization.MultiSelectTreeview;

namespace Autodesk.AutoCAD.Customization
{
  class CUIWSQuickAccessToolbarReferenceNode : CUIContainerTreeNode
  {
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
    {
      new DropPlayloadType(typeof(CUIQATToolbarNode), AllowedDropType.Child)
    };

    public CUIWSQuickAccessToolbarReferenceNode(WorkspaceQuickAccessToolbar wsToolbar,
                                                CustomizationSection cuiFile) :
      base(cuiFile,   //cui
           wsToolbar, //tag
           NodeTypes.QuickAccessToolbars,
           TreeNodeImageIndex.QuickAccessToolbar,
           null,//label,
           false) //isResourceId
    {
      // The label comes from the resolved toolbar rather than a resource id, so it is set once the
      // tag is in place.
      UpdateLabel();
    }
    internal WorkspaceQuickAccessToolbar WorkspaceQuickAccessToolbar
    {
      get
      {
        return Tag as WorkspaceQuickAccessToolbar;
      }
    }
    internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes,
                                                           TreeNode insertionNode,
                                                           bool insertAfter)
    {
      return parentHandleReordering(nodes, insertionNode, insertAfter);
    }

    internal override void rePopulateChildNodes()
    {
      (Parent as CUIContainerTreeNode).rePopulateChildNodes();
    }
    internal override object OnCloneNode(CUITreeNode sourceNode,
                                         CUITreeNode nodeOver,
                                         MultiSelectTreeview.NodeOverMode noMode,
                                         ref MacroCloneAction mAction,
                                         ref ContainerCloneAction cAction)
    {
      CUIQATToolbarNode qatNode = sourceNode as CUIQATToolbarNode;
      CUIWSQuickAccessToolbarNode wsQATNode = sourceNode as CUIWSQuickAccessToolbarNode;
      // The workspace sits two levels up: above this node is the workspace quick access toolbar
      // node, and above that the workspace node.
      Workspace ws = Parent.Parent.Tag as Workspace;
      if (wsQATNode != null)
      {
        WorkspaceQuickAccessToolbar wsToolbar = wsQATNode.Tag as WorkspaceQuickAccessToolbar;
        // The id is resolved in the source node's file. If it is not found, control falls through
        // to the next check, and since the source is not a QAT node, the method returns null.
        QuickAccessToolbar toolbar = sourceNode.CUIFile.getQuickAccessToolbar(
          wsToolbar.ToolbarId);
        if (toolbar != null)
          return mCUIFile.CreateWSQuickAccessToolbar(ws, toolbar, sourceNode.CUIFile);
      }

      if (qatNode != null)
      {
        QuickAccessToolbar toolbar = sourceNode.Tag as QuickAccessToolbar;
        if (toolbar != null)
          return mCUIFile.CreateWSQuickAccessToolbar(ws, toolbar, sourceNode.CUIFile);
      }

      return null;
    }

    internal override void UpdateLabel()
    {
      WorkspaceQuickAccessToolbar qat = Tag as WorkspaceQuickAccessToolbar;
      // An unresolved menu group gives a label built from two resource strings and the group name.
      // If the toolbar id is not found, the label is left unchanged.
      CustomizationSection cuiFile = cuiFileFromGroup(qat.MenuGroup);
      if (cuiFile == null)
      {
        this.Text = LocalResources.GetString("WS_TREE_Unresolved_Node_1") +
                          " (" + LocalResources.GetString("WS_TREE_Unresolved_Node_2") + ": " +
                          qat.MenuGroup + ")";
        return;
      }

      QuickAccessToolbar toolbar = cuiFile.getQuickAccessToolbar(qat.ToolbarId);
      if (toolbar != null)
      {
        if (toolbar.Name == null)
          toolbar.GenerateUniqueName();

        // Ampersands are stripped and line breaks turned into spaces, so the name fits a
        // single-line label.
        Text = Util.ReplaceNewLineWithSpace(toolbar.Name.Replace("&", ""));
      }
    }
    public override void OnShowContextMenu(System.Drawing.Point loc)
    {
      if (MSTreeView.OverrideContextMenu)
      {
        ContextMenu cm = new ContextMenu();
        addMenuItem(cm, "CM_ExitPopulateWorkspace",
                    new EventHandler(cm_ExitWorkspaceMode));
        cm.Show(TreeView, loc);
        return;
      }
      ContextMenu acm = new ContextMenu();
      addEditMenuItem(acm, "CM_Remove", new EventHandler(removeFromWS));
      acm.Show(TreeView, loc);
    }
    private void removeFromWS(object sender, EventArgs e)
    {
      Autodesk.AutoCAD.Customization.Workspace ws = this.Parent.Parent.Tag as Autodesk.AutoCAD.Customization.Workspace;
      // Only two things happen here: the workspace revision is bumped and this tree node is
      // removed.
      if (ws != null)
        ws.UpdateRevision();
      Parent.Nodes.Remove(this);
    }
  }
}
