/*
 * Workspace tree node that lists the toolbars a workspace shows. Children are created only for
 * workspace toolbar entries that are displayed and are not quick access toolbars. Entries whose
 * text is empty get numbered placeholder labels. Dropping a toolbar or workspace toolbar node
 * creates a workspace entry, and reordering children reorders the workspace collection.
 */
using MultiSelectTreeview = Autodesk.AutoCAD.Customization.MultiSelectTreeview;

namespace Autodesk.AutoCAD.Customization
{
  class CUIWSToolbarsNode : CUIContainerTreeNode
  {
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
    {
      new DropPlayloadType(typeof(CUIWSToolbarNode), AllowedDropType.Child),
      new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Child)
    };

    public CUIWSToolbarsNode(WorkspaceToolbarCollection tbs,
                             CustomizationSection cuiFile)
      : base(cuiFile,  //cui
             tbs,       //tag
             NodeTypes.ToolBars,
             TreeNodeImageIndex.ToolBars,
             "TV_Toolbars",
             true)
    {
    }
    internal WorkspaceToolbarCollection WorkspaceToolbars
    {
      get
      {
        return Tag as WorkspaceToolbarCollection;
      }
    }
    internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(
      System.Collections.ArrayList nodes,
      System.Windows.Forms.TreeNode insertionNode,
      bool insertAfter)
    {
      //reorder Idable objects
      return reOrderingNodes(WorkspaceToolbars,
                             nodes,
                             insertionNode,
                             insertAfter);
    }
    internal override object OnCloneNode(CUITreeNode sourceNode,
                                         CUITreeNode nodeOver,
                                         MultiSelectTreeview.NodeOverMode noMode,
                                         ref MacroCloneAction mAction,
                                         ref ContainerCloneAction cAction)
    {
      CUIToolbarNode tbNode = sourceNode as CUIToolbarNode;
      CUIWSToolbarNode wsTbNode = sourceNode as CUIWSToolbarNode;
      Workspace ws = this.Parent.Tag as Workspace;
      if (wsTbNode != null)
      {
        WorkspaceToolbar wsToolbar = wsTbNode.Tag as WorkspaceToolbar;
        Toolbar toolbar = sourceNode.CUIFile.getToolbar(wsToolbar.ToolbarId);
        if (toolbar != null)
          return mCUIFile.CreateWSToolbar(ws, toolbar, sourceNode.CUIFile);
        //else it will fall through.
      }

      if (tbNode != null)
      {
        Toolbar toolbar = sourceNode.Tag as Toolbar;
        if (toolbar != null)
        {
          // A null result is taken to mean the entry already exists, so it is looked up instead.
          // Either way the entry is made visible by setting Display to 1, and this branch returns
          // null.
          WorkspaceToolbar newWsToolbar = mCUIFile.CreateWSToolbar(ws, toolbar, sourceNode.CUIFile);
          //Check if the workspace toolbar already exists
          if (newWsToolbar == null)
            newWsToolbar = mCUIFile.FindWSToolbar(ws, toolbar, toolbar.Parent.Name);

          //show the workspace toolbar
          if (newWsToolbar != null)
            newWsToolbar.Display = 1;
        }
      }

      return null;
    }
    protected override bool EnableContextMenu
    {
      get
      {
        // The menu is turned off only when hosted in a WorkspaceTreeView that is not in population
        // mode; any other host keeps it on.
        WorkspaceTreeView view = this.TreeView.Parent.Parent as WorkspaceTreeView;
        if (view != null && view.InPopulateWorkspaceMode == false)
          return false;

        return true;
      }
    }
    internal override void PopulateChildNodes()
    {
      if (WorkspaceToolbars != null)
      {
        // Only entries that receive a placeholder label are counted, so two such entries read 1
        // and 2 no matter how many labeled toolbars lie between them.
        int noLabelToolbarCount = 0;
        foreach (WorkspaceToolbar toolbar in WorkspaceToolbars)
        {
          //do not show workspace toolbars when it's display state is not shown.
          if (toolbar.Display == 0)
            continue;

          CUIWSToolbarNode wsToolbarNode = new CUIWSToolbarNode(toolbar, mCUIFile);
          const string quickAccessToolbarID = "ID_QAT";
          // This is the same six-character ordinal prefix test as for the toolbar collection: ids
          // beginning with "ID_QAT" are not listed.
          if (string.CompareOrdinal(toolbar.ToolbarId, 0, quickAccessToolbarID, 0, quickAccessToolbarID.Length) != 0)
          {
            // An empty text gets the placeholder label. The single group and id pair checked below
            // is skipped entirely and does not use up a number.
            if (wsToolbarNode.Text == "")//Fix bug 61607, in-place editing of the name encounters the same "unresolved reference problem" as with which 8 to fix.
            {
              //Fix bug#363619:  RIBBON: Content Search ContentSearch Options a default ribbon in ribbon panel can't restore back
              if (toolbar.MenuGroup == "CONTENTSEARCH" && toolbar.ToolbarId == "TB_0011")
                continue;

              wsToolbarNode.Text = LocalResources.GetString("WS_TREE_Unresolved_Node_1") +
                                   " " + (++noLabelToolbarCount).ToString() +
                                   " (" + LocalResources.GetString("WS_TREE_Unresolved_Node_2") + ": " +
                                   toolbar.MenuGroup + ")";
            }
            Nodes.Add(wsToolbarNode);
          }
        }
      }
    }
  }
}
