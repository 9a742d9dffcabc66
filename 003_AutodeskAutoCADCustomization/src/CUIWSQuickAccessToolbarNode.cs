/*
 * Workspace tree node for a workspace's quick access toolbar reference. It resolves the actual
 * toolbar through the menu group and toolbar id, and it listens to that toolbar's Modified event
 * to rebuild its children. It accepts ribbon items, or macros dropped from the command list, and
 * inserts them into the toolbar's ribbon item list. After such a change it replaces itself in the
 * parent workspace node with a fresh instance, which moves the event subscription along. Quick
 * access toolbar nodes dropped from the Customize page create a new workspace reference instead.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Autodesk.AutoCAD.Windows;
using MultiSelectTreeview = Autodesk.AutoCAD.Customization.MultiSelectTreeview;

namespace Autodesk.AutoCAD.Customization
{
  class CUIWSQuickAccessToolbarNode : CUIContainerTreeNode
  {
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
    {
      new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIRibbonControlNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Child)
    };

    public CUIWSQuickAccessToolbarNode(WorkspaceQuickAccessToolbar wsQuickAccessToolbar,
                                       CustomizationSection cuiFile)
      : base(cuiFile, wsQuickAccessToolbar,  //tag
             NodeTypes.QuickAccessToolbars,
             TreeNodeImageIndex.QuickAccessToolbars,
             "TV_QAT",
             true)
		{
      // The subscription is removed again in rePopulateChildNodes before a node is discarded, so a
      // replaced node stops rebuilding.
      QuickAccessToolbar qat = GetQATToolbar();
      if (qat != null)
        qat.Modified += new EventHandler(Toolbar_Modified);
    }
    internal WorkspaceQuickAccessToolbar WorkspaceQuickAccessToolbar
    {
      get
      {
        return Tag as WorkspaceQuickAccessToolbar;
      }
    }
    internal override DropPlayloadType[] GetAllowedDragDropPayLoadTypes()
    {
      // The allowed payloads depend on which page hosts the tree: ribbon items on the Customize
      // page, only whole quick access toolbar nodes on the Workspace page, and none elsewhere.
      TreeViewControl tvControl = this.MSTreeView.Parent as TreeViewControl;
      if (tvControl != null && tvControl.Parent != null)
      {
        if (tvControl.Parent is CustomizeTreeView)
          return AllowedDragDropPayLoadTypes;

        //Drop CUIQATToolbarNode only from the Workspace page
        if (tvControl.Parent is WorkspaceTreeView)
          return new DropPlayloadType[] { new DropPlayloadType(typeof(CUIQATToolbarNode), AllowedDropType.Child)};
      }
      return null;
    }
    internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes,
                                                           TreeNode insertionNode,
                                                           bool insertAfter)
    {
      //reorder Idable objects
      return reOrderingNodes(GetQATToolbar().RibbonItems,
                             nodes,
                             insertionNode,
                             insertAfter);
    }
    internal override void OnCommandListDragOver(CommandList cmdList,
                                                 ref DragDropEffects effect)
    {
      // The loop stops at the first non-macro entry; with a null or empty list the effect is left
      // unchanged.
      if (cmdList != null && cmdList.Count > 0)
        foreach (CommandListEntry cle in cmdList)
          if (cle.isMenuMacro == false)
          {
            //disable drag drop when commandlist contains non-macro
            effect = DragDropEffects.None;
            return;
          }
    }
    internal override object OnCloneNode(CUITreeNode sourceNode,
                                         CUITreeNode nodeOver,
                                         MultiSelectTreeview.NodeOverMode noMode,
                                         ref MacroCloneAction mAction,
                                         ref ContainerCloneAction cAction)
    {
      //Source node is not derived from QuickAccessToolbar. It must be from the customize tab.
      if (sourceNode is CUIQATToolbarNode)
      {
        // The workspace is this node's parent's tag. A source whose tag is not a
        // QuickAccessToolbar produces nothing.
        Workspace ws = this.Parent.Tag as Workspace;
        QuickAccessToolbar qat = sourceNode.Tag as QuickAccessToolbar;
        if (qat != null)
          return mCUIFile.CreateWSQuickAccessToolbar(ws, qat, sourceNode.CUIFile);

        return null;
      }	

      // Any other source is cloned as an item into the resolved toolbar.
      return CUIQATToolbarNode.toolbarClone(mCUIFile, GetQATToolbar(), sourceNode, nodeOver,
                                            noMode, ref mAction, ref cAction);
    }

    internal TreeNode commandListDrop(CustomizationSection cui,
                                      QuickAccessToolbar tb,
                                      TreeNode tbNode,
                                      CommandListEntry cle,
                                      TreeNode insertionNode,
                                      MultiSelectTreeview.NodeOverMode noMode,
                                      MacroCloneAction macroAction)
    {
      // This finds the tag of the item the drop lands at; the flag is true for every drop mode
      // except Top.
      object nodeTag = getInsertionNodeTag(insertionNode,
                                           noMode != MultiSelectTreeview.NodeOverMode.Top);

      //special case when user drop macros to an empty toolbar
      if (nodeTag == null && insertionNode == null)
        nodeTag = getFirstNodeTag(tbNode);

      MultiSelectTreeview tv = tbNode.TreeView as MultiSelectTreeview;
      MenuMacro macro = cloneMenuMacro(cui, cle.MenuMacro);
      if (macro == null)
        return null;

      // IndexOf returns -1 when the tag is null or is not an item of this toolbar, and that sends
      // the button to the end. Example: with items A, B, C and the tag of B, the index is 1 and
      // the list becomes A, new, B, C.
      int insertionIndex = tb.RibbonItems.IndexOf(nodeTag as RibbonItem);

      // The button takes the cloned macro's element id and name, then copies the macro's settings.
      RibbonCommandButton rb = new RibbonCommandButton(tb);
      rb.ElementID = macro.ElementID;
      rb.Text = macro.macro.Name;
      rb.CopyFrom(macro.macro);

      if (insertionIndex > -1 && insertionIndex < tb.RibbonItems.Count)
        tb.RibbonItems.Insert(insertionIndex, rb);
      else
        tb.RibbonItems.Add(rb as RibbonItem);

      // Setting the parent, marking the toolbar modified and firing Modified all follow the
      // insertion. The event runs Toolbar_Modified on subscribed nodes, which rebuilds their
      // children from the updated list.
      rb.Parent = tb;
      tb.SetIsModified(); //set the toolbar dirty bit
      ((VersionableElement)tb).FireModifiedEvent();

      // rePopulateChildNodes swaps the workspace's quick access toolbar node for a new one, which
      // can leave tbNode outside any tree. Its parent and index are saved first so that the
      // replacement at the same position can be used instead.
      TreeNode tbParent = tbNode.Parent;
      int tbIndex = tbNode.Index;
      rePopulateChildNodes();
      if (tbNode.TreeView == null && tbParent != null && tbIndex > -1 && tbIndex < tbParent.Nodes.Count)
        tbNode = tbParent.Nodes[tbIndex];

      // The new tree node is looked up by its tag, which is the button just created.
      return tv.FindTreeNodeTag(rb, tbNode.Nodes);
    }

    internal static void populateToolbarItems(QuickAccessToolbar tb,
                                              CustomizationSection cui,
                                              CUITreeNode parent,
                                              bool reuseNode)
    {
      if (tb == null)
        return;

      // With reuseNode set, existing children are indexed by tag so that items still in the
      // toolbar keep their tree node. When tags repeat, the first node wins.
      Hashtable nodeTable = null;
      if (reuseNode)
      {
        nodeTable = new Hashtable();
        //save the existing nodes
        foreach (CUITreeNode node in parent.Nodes)
        {
          object key = node.Tag;
          if (nodeTable.ContainsKey(key) == false)
            nodeTable.Add(key, node);
        }
        //remove all existing nodes
        parent.Nodes.Clear();
      }

      //repopulate the nodes within this toolbar
      foreach (object cle in tb.RibbonItems)
      {
        RibbonItem cmd = cle as RibbonItem;
        CUITreeNode tcd = null;

        //search existing nodes for a match
        if (reuseNode && nodeTable != null && nodeTable.Contains(cle))
          tcd = nodeTable[cle] as CUITreeNode;

        // Entries that are not a RibbonItem and have no matching node are skipped. Separators get
        // their own node type; any other item goes through CUIRibbonItemNode.Create.
        if (tcd == null)
        {
          if (cmd == null)
            continue;

          if (cmd is RibbonSeparator)
            tcd = new CUIRibbonItemSeparatorNode(cmd as RibbonSeparator, cui);
          else
            tcd = CUIRibbonItemNode.Create(cui, cmd);
        }

        if (tcd != null)
          parent.Nodes.Add(tcd);
      }
    }

    internal override TreeNode OnCommandListDrop(CommandListEntry cle,
                                                 TreeNode insertionNode,
                                                 MultiSelectTreeview.NodeOverMode noMode,
                                                 MacroCloneAction macroAction)
    {
      return commandListDrop(mCUIFile, GetQATToolbar(), this,
                             cle,
                             (noMode == MultiSelectTreeview.NodeOverMode.Middle) ?
                              getLastNode(this)/*node dropped on the toolbar, which is the same
          as saying drop onto the last child node else where*/ :
                              null/*node is dropped into one of the child nodes*/,
                              noMode, macroAction);
    }

    /// <summary>
    /// Resolves the referenced toolbar by ToolbarId in the file of its menu group, else in this
    /// node's own customization file. Returns null when the node has no workspace entry or the id
    /// is unknown.
    /// </summary>
    public QuickAccessToolbar GetQATToolbar()
    {
      if (WorkspaceQuickAccessToolbar == null)
        return null;
      CustomizationSection cui = cuiFileFromGroup(WorkspaceQuickAccessToolbar.MenuGroup);
      if (cui == null)
        cui = mCUIFile;
      QuickAccessToolbar qat = cui.getQuickAccessToolbar(WorkspaceQuickAccessToolbar.ToolbarId);
      return qat;
    }
    internal override void PopulateChildNodes()
    {
      // A reference child is added only when the menu group resolves to a file that holds the
      // toolbar id. Unlike GetQATToolbar, there is no fallback to this node's own file.
      if (WorkspaceQuickAccessToolbar != null)
      {
        CustomizationSection cui = cuiFileFromGroup(WorkspaceQuickAccessToolbar.MenuGroup);
        if (cui != null)
        {
          if (cui.getQuickAccessToolbar(WorkspaceQuickAccessToolbar.ToolbarId) != null)
          {
            CUIWSQuickAccessToolbarReferenceNode node = new CUIWSQuickAccessToolbarReferenceNode(
              WorkspaceQuickAccessToolbar, mCUIFile);
            Nodes.Add(node);
            Expand();
          }
        }
      }
    }

    internal override void rePopulateChildNodes()
    {
      // The rebuild works on the parent workspace node. It finds the first quick access toolbar
      // child there, which need not be this instance, and replaces it at the same index with a new
      // node built from the workspace's current reference.
      CUIWorkspaceNode ws = Parent as CUIWorkspaceNode;
      if (ws == null)
        return;
      int curIndex = -1;
      for (int i = 0; i < ws.Nodes.Count; i++)
      {
        if (ws.Nodes[i] is CUIWSQuickAccessToolbarNode)
        {
          curIndex = i;
          break;
        }
      }

      if (curIndex < 0)
        return;

      CUIWSQuickAccessToolbarNode oldNode = ws.Nodes[curIndex] as CUIWSQuickAccessToolbarNode;
      QuickAccessToolbar oldQat = oldNode.GetQATToolbar();
      // The old node's handler is removed first. Delegate equality matches on target and method,
      // so this new EventHandler instance detaches the one added in the constructor.
      if (oldQat != null)
        oldQat.Modified -= new EventHandler(oldNode.Toolbar_Modified);
      ws.Nodes.RemoveAt(curIndex);
      Workspace w = ws.Tag as Workspace;
      CUIWSQuickAccessToolbarNode wsQatNode = new CUIWSQuickAccessToolbarNode(w.WorkspaceQuickAccessToolbar, mCUIFile);
      ws.Nodes.Insert(curIndex, wsQatNode);
      wsQatNode.PopulateChildNodes(true);
      wsQatNode.Expand();
    }

    private void Toolbar_Modified(object sender, EventArgs e)
    {
      // Rebuilds this node's children from the toolbar's ribbon items in order, reusing child
      // nodes whose tag is one of those items.
      populateToolbarItems(GetQATToolbar(), mCUIFile, this, true);
    }
  }
}
