/*
 * Top-level tree node for a menu group's toolbar collection. Its children are built lazily: until
 * lazy mode is left only a placeholder exists, and after that one toolbar node is added per
 * toolbar, except quick access toolbars. Drops of toolbar, flyout or menu nodes become new
 * toolbars in the collection and are added to workspaces. Reordering children reorders the
 * collection itself. Workspace population mode is forwarded to every child toolbar node.
 */
using System.Windows.Forms;
using MultiSelectTreeview = Autodesk.AutoCAD.Customization.MultiSelectTreeview;

namespace Autodesk.AutoCAD.Customization
{
  class CUIToolbarsNode : CUIContainerTreeNode
  {
    public CUIToolbarsNode(ToolbarCollection tbs,
                           CustomizationSection cuiFile)
      : base(cuiFile,  //cui
             tbs,       //tag
             NodeTypes.ToolBars,
             TreeNodeImageIndex.ToolBars,
             "TV_Toolbars",
             true)
    {
      // Children are not built at construction; PopulateChildNodes only adds a placeholder until
      // lazy mode is exited.
      mLazyLoad = true;
    }

    public ToolbarCollection Toolbars
    {
      get
      {
        return Tag as ToolbarCollection;
      }
    }
    public void EnterPopulateWorkspaceMode(Workspace ws)
    {
      // Lazy mode must be left first so that real toolbar nodes exist to receive the workspace.
      if (mLazyLoad)
        exitLazyLoadMode();

      foreach (CUIToolbarNode node in Nodes)
      {
        node.EnterPopulateWorkspaceMode(ws);
      }
    }

    public void ExitPopulateWorkspaceMode()
    {
      foreach (CUIToolbarNode node in Nodes)
      {
        node.ExitPopulateWorkspaceMode();
      }
    }
    internal override void PopulateChildNodes()
    {
      if (mLazyLoad)
      {
        createLazyNode();
        return;
      }

      ToolbarCollection tbs = Tag as ToolbarCollection;
      if (tbs == null)
        return;

     const string quickAccessToolbarID = "ID_QAT";
      foreach (Toolbar tb in tbs)
      {
        CUIToolbarNode node = new CUIToolbarNode(tb, mCUIFile);
        // This is an ordinal prefix match on the first six characters, so an element id starting
        // with "ID_QAT" gets no tree node and quick access toolbars stay out of this list. The
        // node object is constructed before the check in either case.
        if (string.CompareOrdinal(tb.ElementID, 0, quickAccessToolbarID, 0, quickAccessToolbarID.Length) != 0)
        {
          Nodes.Add(node);
          node.PopulateChildNodes();
        }
      }
    }
    internal override object OnCloneNode(CUITreeNode sourceNode,
                                         CUITreeNode nodeOver,
                                         MultiSelectTreeview.NodeOverMode noMode,
                                         ref MacroCloneAction mAction,
                                         ref ContainerCloneAction cAction)
    {
      CUIToolbarFlyoutNode flyoutNode = sourceNode as CUIToolbarFlyoutNode;
      CUIToolbarControlNode controlNode = sourceNode as CUIToolbarControlNode;
      CUIToolbarItemNode itemNode = sourceNode as CUIToolbarItemNode;
      CUIToolbarItemSeparatorNode sepNode = sourceNode as CUIToolbarItemSeparatorNode;
      CUIToolbarNode tbNode = sourceNode as CUIToolbarNode;
      CUIMenuNode menuNode = sourceNode as CUIMenuNode;
      CustomizationSection cui = sourceNode.CUIFile;
      CustomizationElement ele= null;

      // The target toolbar is null when dropping straight onto this collection node. Otherwise it
      // comes from the hovered node, and the flag tells whether the drop is anywhere but that
      // node's top edge.
      Toolbar tb = nodeOver == this ? null :
                    getInsertionNodeTag(nodeOver,
                      noMode != MultiSelectTreeview.NodeOverMode.Top) as Toolbar;
      // A flyout becomes a standalone copy of the toolbar it points at.
      if (flyoutNode != null)
      {
        Toolbar flyout = flyoutNode.Toolbar;
        ele = mCUIFile.MenuGroup.Toolbars.Clone(flyout,
                                                tb,
                                                ref cAction);
        addToWorkspaces(ele);
      }
      else if (controlNode != null || itemNode != null || sepNode != null)
      {
        //create a new flyout for the control node
        Toolbar flyout = new Toolbar(mCUIFile.MenuGroup);
        // For a single control, button or separator, a new toolbar is created to hold it and is
        // added to workspaces. The returned element is the copied item, passed -1 as its position,
        // not the new toolbar.
        addToWorkspaces(flyout);
        if (controlNode != null)
          ele = new ToolbarControl(controlNode.Tag as ToolbarControl, flyout, -1);
        else
        {
          ToolbarButton tmp = itemNode != null ? itemNode.Tag as ToolbarButton :
                              sepNode != null ? sepNode.Tag as ToolbarButton : null;
          ele = new ToolbarButton(tmp, flyout, -1);
        }
      }
      else if (tbNode != null)
      {
        ele = mCUIFile.MenuGroup.Toolbars.Clone(tbNode.Tag as Toolbar,
                                                tb,
                                                ref cAction);
        addToWorkspaces(ele);
      }
      else if (menuNode != null)
      {
        // Menus are converted into toolbars; a node whose tag is not a PopMenu yields nothing.
        PopMenu menu = menuNode.Tag as PopMenu;
        if (menu != null)
        {
          ele = mCUIFile.MenuGroup.Toolbars.Clone(menu,
                                                  tb,
                                                  ref cAction);
          addToWorkspaces(ele);
        }
      }
      
      // The result is null when the source node matches none of the handled types.
      return ele;
    }
    internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes,
                                                           TreeNode insertionNode,
                                                           bool insertAfter)
    {
      //reorder Idable objects
      return reOrderingNodes(Toolbars,
                             nodes,
                             insertionNode,
                             insertAfter);
    }
    protected override void addContextMenuItems(ContextMenu cm)
    {
      addMenuItemSeparator(cm);//seperator
      addEditMenuItem(cm, "CM_NewToolbar", cm_NewToolbar_Click);
      addContextMenuRenameDelete(cm, null, null, false);
      addContextMenuDuplicateCopyPaste(cm);
    }
    /// <summary>
    /// Only toolbar, flyout and menu nodes may be dropped here, and only as children.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
    {
      new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIToolbarFlyoutNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Child)
    };
  }
}
