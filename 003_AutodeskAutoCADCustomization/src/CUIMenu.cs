/*
 * Builds the menu part of the customization editor's tree: top-level menus, the shortcut menu
 * container, shortcut menus, submenu references, menu items, separators, and a menu entry inside a
 * workspace. Each node keeps its customization element in Tag, and edits to the tree are applied
 * to that element model. Container nodes get their children from populateMenuItems, which follows
 * submenu references recursively and stops when a menu would contain itself. Drops from the
 * command list go through commandListDrop, and drag copies go through menuClone, which picks a
 * clone operation from the source node's type. Workspace population mode parks the children in
 * mHiddenItems, so EnterPopulateWorkspaceMode must be followed by ExitPopulateWorkspaceMode to
 * bring them back.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// A node in the CUI File Tree Corresponding to a Pop Menu
  /// </summary>
  public class CUIMenuNode : CUIContainerTreeNode
  {
    /// <summary>
    /// Holds the child nodes that EnterPopulateWorkspaceMode takes out of the tree.
    /// ExitPopulateWorkspaceMode adds them back and empties the list.
    /// </summary>
    private ArrayList mHiddenItems = new System.Collections.ArrayList();

   /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="popMenu"> The Pop Menu Element corresponding to this node</param>
    /// <param name="cuiFile"> A reference to the Mneu Group</param>
    /// <param name="fileLabel">name of Menu Source, such as QUADATOR or partial cuix  </param>
    public CUIMenuNode(PopMenu popMenu, CustomizationSection cuiFile, string fileLabel) : base (cuiFile, 
      popMenu, NodeTypes.Menu, TreeNodeImageIndex.MenuOrSubMenu, null, false)
    {
      // With a file label, the label is added in parentheses after the display name, so a menu
      // shown as "Edit" from source "Extra" reads "Edit (Extra)". UpdateLabel later sets the bare
      // display name, so the suffix does not survive a label refresh.
      if (fileLabel != null)
      {
        Text = popMenu.DisplayName + " (" + fileLabel + ")";
      }
      else
      {
        Text = popMenu.DisplayName;
      }
    }

    /// <summary>
    /// Lets subclasses such as CUIShortcutMenuNode supply their own node type and image while
    /// keeping this class's menu behaviour.
    /// </summary>
    protected CUIMenuNode(CustomizationSection cuiFile, object tag, NodeTypes  nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId, bool isResourceId)
      : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
    {

    }

    /// <summary>
    ///   A reference to the Pop Menu Element corresponding to this node
    /// </summary>
    public PopMenu PopMenu
    {
      // Null when Tag holds anything other than a PopMenu.
      get {return Tag as PopMenu;}
    }


    /// <summary>
    /// Moves every child into mHiddenItems so that only the menu itself is shown. The node is then
    /// checked if the workspace lists this menu as displayed. Children stay hidden until
    /// ExitPopulateWorkspaceMode is called.
    /// </summary>
    public void EnterPopulateWorkspaceMode(Workspace ws)
    {
      foreach (TreeNode tn in Nodes)
      {
        mHiddenItems.Add(tn);
      }

      Nodes.Clear();

      PopMenu popMenu = Tag as PopMenu;
      foreach (WorkspacePopMenu wspm in ws.WorkspacePopMenus)
      {
        // An entry matches only when its menu group equals this file's group and its menu ID
        // equals this menu's ElementID. Entries whose Display is not 1 leave the check state as it
        // is.
        if (wspm.MenuGroup == CUIFile.MenuGroupName && 
            wspm.PopMenuID == popMenu.ElementID && 
            wspm.Display == 1)
        {
            MSTreeView.SetCheckState(this, AcCui.CheckState.AcCuiChecked, true);
        }
      }
    }
    /// <summary>
    /// Adds the hidden children back in the order they were removed, then clears the list so the
    /// next entry into the mode starts empty. The checkbox is made invisible again.
    /// </summary>
    public void ExitPopulateWorkspaceMode()
    {
      foreach (TreeNode tn in mHiddenItems)
      {
        Nodes.Add(tn);
      }

      mHiddenItems.Clear();
      MSTreeView.SetCheckboxState(this, MultiSelectTreeview.CheckboxState.Invisible);
    }

    /// <summary>
    /// Uses the same cloning logic as CUISubMenuNode, with this node as the target container.
    /// </summary>
    internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, 
      MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
    {
      return  CUIMenuNode.menuClone(this, sourceNode, nodeOver, noMode, ref mAction, ref cAction);
    }
    /// <summary>
    /// The target node's Tag may be a PopMenu or a PopMenuRef; a reference is resolved to its menu
    /// through getPopMenu. The source node's type picks the operation. A submenu reference or an
    /// item/separator is cloned into the target's item list before the insertion element. A whole
    /// menu is cloned into the group's menu collection and wrapped in a new PopMenuRef, so it
    /// becomes a submenu. Any other source type returns null.
    /// </summary>
    internal static object menuClone(CUITreeNode node, CUITreeNode sourceNode, 
      CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, 
       ref ContainerCloneAction cAction)
    {
      CustomizationSection parentGroup = node.CUIFile;

      PopMenu popMenu = node.Tag as PopMenu;
      PopMenuRef popMenuRef = node.Tag as PopMenuRef;
      if (popMenuRef != null)
      {
        popMenu  = node.CUIFile.getPopMenu(popMenuRef.MenuReference);
      }
      
      CUISubMenuNode sMenuNode = sourceNode as CUISubMenuNode;

      CUIMenuItemNode menuItem = sourceNode as CUIMenuItemNode;
      CUIMenuItemSeparatorNode menuSeparator = sourceNode as CUIMenuItemSeparatorNode;
      CUIMenuNode menuNode = sourceNode as CUIMenuNode;
  
      object insertionTag = null;
      // A drop onto the container itself leaves insertionTag null. Otherwise the neighbouring
      // element is looked up, with "after" true for every mode except Top.
      if (nodeOver != node) 
      {
        insertionTag = CUITreeNode.getInsertionNodeTag(nodeOver, (noMode != MultiSelectTreeview.NodeOverMode.Top));
      }

      CustomizationElement cElement = null;
      if (sMenuNode != null)
      {
        cElement = popMenu.PopMenuItems.Clone(sMenuNode.Tag as PopMenuRef, insertionTag as PopMenuItemBase);
      }
      else if (menuItem != null ||  menuSeparator != null)
      {
        // Separators are PopMenuItems too, so both source kinds yield the same element type for
        // Clone.
        PopMenuItem item = (menuItem != null) ? menuItem.Tag as PopMenuItem : 
          ((menuSeparator != null) ? menuSeparator.Tag as PopMenuItem : null);
        cElement = popMenu.PopMenuItems.Clone(item, insertionTag as PopMenuItemBase);
      }
      else if (menuNode != null)
      {
        // The clone goes into the group's PopMenus collection, and cAction is passed by reference
        // so the clone call can change it for the caller.
        PopMenu clonedItem = parentGroup.MenuGroup.PopMenus.Clone(menuNode.PopMenu, null, ref cAction);
        // The clone loses the source's aliases.
        clonedItem.Aliases.Clear();
        int index = popMenu.PopMenuItems.IndexOf(insertionTag as PopMenuItemBase);

        // The PopMenuRef placed in the target menu at the insertion index is what makes the cloned
        // menu appear as a submenu.
        cElement = new PopMenuRef(clonedItem, popMenu, index);
        // Only a source that is not a top-level menu passes its Name on to the clone.
        if (!menuNode.PopMenu.TopLevelMenu)
        {
          clonedItem.Name = menuNode.PopMenu.Name;
        }

        // Workspace entries are added for the clone through the source node.
        menuNode.addToWorkspaces(clonedItem);
      }

      return cElement;
    }
    /// <summary>
    /// Turns a command-list entry into a new PopMenuItem in popMenu and a matching tree node under
    /// pmNode, both at the same index. Returns null for control entries or when the macro cannot be
    /// cloned. Otherwise returns the inserted node.
    /// </summary>
    internal static TreeNode commandListDrop(CustomizationSection cui, PopMenu popMenu,
      TreeNode pmNode , CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode,
      MacroCloneAction macroAction)
    {
      if (cle.Source == Autodesk.AutoCAD.Customization.CommandList.kControl)
        return null;

      // The item gets its own copy of the macro.
      MenuMacro mMacro = CUITreeNode.cloneMenuMacro(cui, cle.MenuMacro);
      if (mMacro == null)
        return null;

      TreeNode tNode = CUITreeNode.getInsertionNode(insertionNode, (noMode != MultiSelectTreeview.NodeOverMode.Top));
      // When no insertion node was given and none was resolved, the first child is used, so the
      // item goes at the top. For an empty menu FirstNode is null and the location rule below
      // applies.
      if (tNode == null && insertionNode == null) 
      {
        tNode = pmNode.FirstNode;
      }

      // The tree index and the model index are the same number. For example, a Middle drop onto a
      // menu with 4 children, or a drop after its last child, gives location 4 (append); a Top or
      // Bottom drop with no target gives 0.
      int location = ((tNode != null) ? tNode.Index :
        (noMode == MultiSelectTreeview.NodeOverMode.Middle || insertionNode != null)? pmNode.Nodes.Count : 0 );

      // The neighbour's element is passed with the location; it is null when appending.
      PopMenuItem item = new PopMenuItem(mMacro, mMacro.macro.Name, 
        ((tNode != null) ?  tNode.Tag as PopMenuItemBase : null), popMenu, location);

      TreeNode menuItemNode = new CUIMenuItemNode(item, cui);

      // Inserts the tree node at the same index as the model item, which keeps the tree and the
      // model in the same order.
      pmNode.Nodes.Insert(location, menuItemNode);

      return menuItemNode;
    }


   

    /// <summary>
    /// For a Middle drop the last child is passed as the insertion node, so the item ends up after
    /// the existing children. Every other mode passes null.
    /// </summary>
    internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, 
      MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
    {
      return commandListDrop(mCUIFile, Tag as PopMenu, this, cle, 
        (Autodesk.AutoCAD.Customization.MultiSelectTreeview.NodeOverMode.Middle == noMode) ?
              CUITreeNode.getLastNode(this) : null, noMode, macroAction);
    }
    /// <summary>
    /// When the insertion point is another menu of the same node type, the parent reorders menus.
    /// Otherwise the nodes are reordered inside this menu's item list.
    /// </summary>
    internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
    {
      if (insertionNode.GetType() == GetType())
        return parentHandleReordering(nodes, insertionNode, insertAfter);

      PopMenu menu = Tag as PopMenu;
      return reOrderingNodes(menu.PopMenuItems, nodes, insertionNode, insertAfter);
    }

    /// <summary>
    /// Builds the children from scratch.
    /// </summary>
    internal override void PopulateChildNodes()
    {
      populateMenuItems(Tag as PopMenu, mCUIFile, this, false);
    }
    /// <summary>
    /// Rebuilds the children but reuses existing nodes whose element is still present.
    /// </summary>
    internal override void rePopulateChildNodes()
    {
      populateMenuItems(Tag as PopMenu, mCUIFile, this, true);
    }

    /// <summary>
    /// Walks up from tbItemNode through ancestors that are CUIMenuNode instances, including
    /// subclasses, and reports true when one of them is the menu the submenu refers to. Example: a
    /// menu A containing a reference to A gets a submenu node whose parent's Tag is A, so the
    /// result is true. The walk returns false at a null parent or at the first ancestor that is not
    /// a CUIMenuNode.
    /// </summary>
    internal static bool IsCircularReference(CUISubMenuNode men, CUITreeNode tbItemNode)
    {
      if (tbItemNode == null)
      {
        return false;
      }

      CUIMenuNode menuNode = tbItemNode as CUIMenuNode;
      if (menuNode == null)
      {
        return false;
      }

      if (menuNode.Tag == men.PopMenu)
      {
        return true;
      }

      return IsCircularReference(men, menuNode.Parent as CUITreeNode);
    }

    /// <summary>
    /// Rebuilds the children of parent from popMenu's items, in model order. A null menu leaves the
    /// children untouched. All new children are added in a single AddRange after the loop.
    /// </summary>
    internal static void populateMenuItems(PopMenu popMenu, CustomizationSection cui, CUITreeNode parent, bool reuseNode)
    {
      if (popMenu == null)
        return;

      Hashtable ht = null;
      if (reuseNode == true)
      {
        ht = new Hashtable();
        foreach (CUITreeNode tn in parent.Nodes)
        {
          // Only the first node for a given tag is kept; Hashtable.Add would throw on a duplicate
          // key.
          if (!ht.ContainsKey(tn.Tag))
          {
            ht.Add(tn.Tag, tn);
          }
        }

        // Children are cleared after indexing. Nodes whose element is no longer in the menu are
        // dropped.
        parent.Nodes.Clear();
      }

      ArrayList ar = new System.Collections.ArrayList();
      foreach (PopMenuItemBase menuItem in popMenu.PopMenuItems)
      {
        PopMenuItem mi = menuItem as PopMenuItem;
        PopMenuRef mr = menuItem as PopMenuRef;

        CUITreeNode item = null;
        if (reuseNode == true && ht != null && ht.Contains(menuItem))
        {
          item = ht[menuItem] as CUITreeNode;
        }

        // The node class is chosen by element type: separator item, plain item, or submenu
        // reference. An item of any other PopMenuItemBase type gets no node and is left out.
        if (item == null)
        {
          if (mi != null)
          {
            if (mi.IsSeparator)
            {
              item = new CUIMenuItemSeparatorNode(mi, cui);
            }
            else
            {
              item = new CUIMenuItemNode(mi, cui);
            }
          }
          else if (mr != null)
          {
            // PMREF to element that has been removed
            if (cui.getPopMenu(mr.MenuReference) == null)
            {
              // A reference whose target menu no longer resolves is skipped, so it gets no node.
              continue;
            }

            item = new CUISubMenuNode(mr, cui);
            // The submenu's own children are filled only when no ancestor menu is the referenced
            // menu, which stops endless recursion on self-referencing menus. A submenu node reused
            // from the table is not repopulated here.
            if (!IsCircularReference(item as CUISubMenuNode, parent))
            {
               item.PopulateChildNodes();
            }
          }
        }

        if (item != null)
        {
          ar.Add(item);
        }
      }

      parent.Nodes.AddRange(
        (TreeNode[]) ar.ToArray(typeof(TreeNode)));
    }
    /// <summary>
    /// Removal happens only when the parent node holds a PopMenuCollection that contains this menu.
    /// Workspace entries are removed before the menu itself. Returns whether the menu was removed.
    /// </summary>
    protected override bool OnDeleteElement()
    {
      PopMenuCollection parentElements = Parent.Tag as PopMenuCollection;
      PopMenu element = Tag as PopMenu;

      if (parentElements != null && parentElements.Contains(element))
      {
        removeFromWorkspaces(element);
        parentElements.Remove(element);
        return true;
      }
      return false;
    }
    protected override void setNewName(string name)
    {
      // Renaming is ignored when Tag is not a PopMenu.
      PopMenu tag = Tag as PopMenu;
      if (tag != null)
      {
        tag.Name = name;
      }
    }

    protected override string getName()
    {
      PopMenu tag = Tag as PopMenu;
      // Expects Tag to be a PopMenu.
      return tag.Name;
    }
 

    internal override void UpdateLabel()
    {
      PopMenu Menu = Tag as PopMenu;
      // Line breaks in the display name become spaces so the label stays on one line.
      Text = Util.ReplaceNewLineWithSpace(Menu.DisplayName);
    }

    /// <summary>
    /// Name match ignores case and counts only menus that have a PopAlias. A menu with the same
    /// name but no PopAlias is not a conflict here. Parent.Tag must be a PopMenuCollection.
    /// </summary>
    protected override bool itemExist(string name)
    {
      PopMenuCollection collection = Parent.Tag as PopMenuCollection;
      foreach (PopMenu value in collection)
      {
        if (String.Compare(value.Name, name, true) == 0) // case insensitive
        {
          if (value.PopAlias != null)
          {
            return true;
          }
        }
      }

      return false;
    }

    protected override void addContextMenuItems(ContextMenu cm)
    {
      // The separator is appended after the current last child.
      addEditMenuItem(cm, "CM_InsertSeparator", new EventHandler(appendMenuItemSeparator));
      
      addMenuItemSeparator(cm);
      
      addEditMenuItem(cm, "CM_NewMenu", new EventHandler(cm_NewMenu_Click));
      addEditMenuItem(cm, "CM_NewSub_menu", new EventHandler(appendSubMenu));

      addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
      addContextMenuDuplicateCopyPaste(cm);
    }
    /// <summary>
    /// The new submenu goes after the last child.
    /// </summary>
    private void appendSubMenu(object sender, EventArgs  e)
    {
      addSubMenu(this, LastNode);
    }

    protected void appendMenuItemSeparator(object sender, EventArgs e)
    {
      addMenuItemSeparator(this, LastNode);
    }

    /// <summary>
    /// Items and separators can only be dropped into a menu. Another menu can only be dropped
    /// beside it. Submenus can go either way.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]{
        new DropPlayloadType(typeof(CUIMenuItemNode), AllowedDropType.Child),
        new DropPlayloadType(typeof(CUIMenuItemSeparatorNode), AllowedDropType.Child),
        new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Sibling),
        new DropPlayloadType(typeof(CUISubMenuNode), AllowedDropType.Both)
        };
  }

  /// <summary>
  /// A pop menu Element within a workspace
  /// </summary>
  class CUIWSMenuNode : CUIItemTreeNode
  {
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="workspacePopMenu"> The WorkspaceMenu element corresponding to this node</param>
    /// <param name="cuiFile"> A reference to the Mneu Group</param>
    public CUIWSMenuNode(WorkspacePopMenu workspacePopMenu, CustomizationSection cuiFile)
      : base(cuiFile, workspacePopMenu, NodeTypes.Menu, TreeNodeImageIndex.MenuOrSubMenu, null, false)
    {
    }

    /// <summary>
    /// A reference to the WorkspaceMenu corresponding to this node
    /// </summary>
    internal WorkspacePopMenu WorkspacePopMenu
    {
      get { return Tag as WorkspacePopMenu; }
    }

    /// <summary>
    /// Reordering of workspace menu entries is always left to the parent.
    /// </summary>
    internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
    {
      return parentHandleReordering(nodes, insertionNode, insertAfter);
    }

    /// <summary>
    /// The menu group is appended to the label only when it is set and differs, ignoring case, from
    /// this file's own group. The owning workspace is then marked modified.
    /// </summary>
    internal override void UpdateLabel()
    {
      string menuGroup = WorkspacePopMenu.MenuGroup;
      if (!string.IsNullOrEmpty(menuGroup) &&
          (string.Compare(WorkspacePopMenu.CustomizationSection.MenuGroup.Name, menuGroup, true) != 0))
      {
        Text = String.Format(
          LocalResources.GetString("TV_MenuGroup_Suffix"),
          Text, menuGroup);
      }

      if (Parent != null)
      {
        // The direct parent is a grouping node; the workspace is that node's parent.
        Workspace w = Parent.Parent.Tag as Workspace; // Parent -> CUIItemTreeNode
        if (w != null)
        {
          w.FireModifiedEvent();
        }
      }
    }

    /// <summary>
    /// In override mode only the option to exit workspace population is offered. Otherwise the only
    /// option is Remove.
    /// </summary>
    public override void OnShowContextMenu(System.Drawing.Point loc)
    {
      if (MSTreeView.OverrideContextMenu)
      {
      ContextMenu cm = new ContextMenu();
      addMenuItem(cm, "CM_ExitPopulateWorkspace", new EventHandler(cm_ExitWorkspaceMode));

      cm.Show(TreeView, loc);
      }
      else
      {
      ContextMenu cm = new ContextMenu();
      addEditMenuItem(cm, "CM_Remove", new EventHandler(removeFromWS));

        cm.Show(TreeView, loc);
      }
    }

    /// <summary>
    /// The workspace entry is not deleted; it is hidden by setting Display to 0, and the workspace
    /// revision is updated.
    /// </summary>
    private void removeFromWS(object sender, EventArgs e)
    {
      WorkspacePopMenu.Display = 0;
      // Parent is read before the node is removed below; after removal Parent would no longer lead
      // to the workspace.
      Workspace w = Parent.Parent.Tag as Workspace;
      if (w != null)
      {
        w.UpdateRevision();
      }

      Parent.Nodes.Remove(this);
    }

/// <summary>
/// Workspace menu entries and menus can only be placed beside this entry.
/// </summary>
public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] {
      new DropPlayloadType(typeof(CUIWSMenuNode), AllowedDropType.Sibling),
      new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Sibling)
      };
  }

  /// <summary>
  /// A node in the CUI File Tree Corresponding to the Short Cut Menus
  /// </summary>
  public class CUIShortcutMenusNode : CUIContainerTreeNode
  {
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="popMenus"> The Pop Menu collection corresponding to this node</param>
    /// <param name="cuiFile"> A reference to the Command Group</param>
    public CUIShortcutMenusNode(PopMenuCollection popMenus, CustomizationSection cuiFile)
      : base(
        cuiFile, popMenus, NodeTypes.ShortcutMenus, TreeNodeImageIndex.ShortcutMenus,
        "TV_ShortcutMenus", true)
    {
      // Starts lazy, so the first PopulateChildNodes only creates a placeholder node.
      mLazyLoad = true;
    }

    internal override void PopulateChildNodes()
    {
      if (mLazyLoad == true)
      {
        createLazyNode();
        return;
      }

      PopMenuCollection collection = Tag as PopMenuCollection;
      if (collection != null)
      {
        foreach (PopMenu value in collection)
        {
          // Only menus with a ShortcutAlias appear under this node. Each one is filled at once.
          if (value.ShortcutAlias != null)
          {
            CUIShortcutMenuNode item = new CUIShortcutMenuNode(value, mCUIFile);
            Nodes.Add(item);

            item.PopulateChildNodes();
          }
        }
      }
    }
    /// <summary>
    /// Only shortcut menu sources are cloned, into the group's PopMenus collection, and the clone
    /// is added to workspaces. Any other source returns null.
    /// </summary>
    internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, 
      MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, 
      ref ContainerCloneAction cAction)
    {
      CUIShortcutMenuNode scMenuNode = sourceNode as CUIShortcutMenuNode;
      CustomizationElement cElement = null;

      if (scMenuNode != null)
      {
        cElement = mCUIFile.MenuGroup.PopMenus.Clone(scMenuNode.PopMenu, null, ref cAction);
        addToWorkspaces(cElement);
      }

      return cElement;
    }
    internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
    {
      // Reorders within the whole menu collection, not just the shortcut menus shown here.
      PopMenuCollection collection = Tag as PopMenuCollection;
      return reOrderingNodes(collection, nodes, insertionNode, insertAfter);
    }

    protected override void addContextMenuItems(ContextMenu cm)
    {
      addMenuItemSeparator(cm);

      addEditMenuItem(cm, "CM_NewShortcutMenu", new EventHandler(cm_NewMenu_Click));
      addContextMenuDuplicateCopyPaste(cm);
    }
    /// <summary>
    /// Only shortcut menus can be dropped here, and only as children.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]{
        new DropPlayloadType(typeof(CUIShortcutMenuNode), AllowedDropType.Child)
        };
  }

  /// <summary>
  /// A node in the CUI File Tree Corresponding to a Short Cut Menu
  /// </summary>
  public class CUIShortcutMenuNode : CUIMenuNode
  {
    public CUIShortcutMenuNode (PopMenu popMenu, CustomizationSection cuiFile)
      : base(cuiFile, popMenu, NodeTypes.ShortcutMenu, TreeNodeImageIndex.ShortcutMenu, null, false)
    {
      // Sets the label from the menu's display name, with no file label suffix.
      UpdateLabel();
    }

    /// <summary>
    /// Same as the base check, but a name conflict counts only when the existing menu has a
    /// ShortcutAlias.
    /// </summary>
    protected override bool itemExist(string name)
    {
      PopMenuCollection collection = Parent.Tag as PopMenuCollection;
      foreach (PopMenu value in collection)
      {
        if (String.Compare(value.Name, name, true) == 0) // case insensitive
        {
          if (value.ShortcutAlias != null)
          {
            return true;
          }
        }
      }

      return false;
    }

    protected override void addContextMenuItems(ContextMenu cm)
    {
       addEditMenuItem(cm, "CM_InsertSeparator", new EventHandler(appendMenuItemSeparator));

      addMenuItemSeparator(cm);

      addEditMenuItem(cm, "CM_NewMenu", new EventHandler(cm_NewMenu_Click));
      addEditMenuItem(cm, "CM_NewSub_menu", new EventHandler(appendSubMenu));

      addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
      addContextMenuDuplicateCopyPaste(cm);
    }
    /// <summary>
    /// Has its own handler because the base class handler is private.
    /// </summary>
    private void appendSubMenu(object sender, EventArgs e)
    {
      addSubMenu(this, LastNode);
    }
    /// <summary>
    /// Unlike a top-level menu, a shortcut menu accepts whole menus and submenus as children. Other
    /// shortcut menus go beside it.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]{
        new DropPlayloadType(typeof(CUIMenuItemNode), AllowedDropType.Child),
        new DropPlayloadType(typeof(CUIMenuItemSeparatorNode), AllowedDropType.Child),
        new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Child),
        new DropPlayloadType(typeof(CUIShortcutMenuNode), AllowedDropType.Sibling),
        new DropPlayloadType(typeof(CUISubMenuNode), AllowedDropType.Child),
        };
  }

  /// <summary>
  /// A node in the CUI File Tree Corresponding to a SubMenu Macro
  /// </summary>
  class CUISubMenuNode : CUIContainerTreeNode
  {
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="popRef"> The Pop Menu reference corresponding to this node</param>
    /// <param name="cuiFile"> A reference to the Menu Group</param>
    public CUISubMenuNode(PopMenuRef popRef, CustomizationSection cuiFile)
      : base(
        cuiFile, popRef, NodeTypes.Menu, TreeNodeImageIndex.MenuOrSubMenu, null, false)
    {
    }

    /// <summary>
    /// Resolves the reference on every access. The result is null when the referenced menu no
    /// longer exists.
    /// </summary>
    internal PopMenu PopMenu
    {
      get
      {
        PopMenuRef popRef = Tag as PopMenuRef;
        return mCUIFile.getPopMenu(popRef.MenuReference);
      }
    }

    internal override void PopulateChildNodes()
    {
      populateChildNodes(false);
    }
    internal override void rePopulateChildNodes()
    {
      populateChildNodes(true);
    }
    /// <summary>
    /// Does nothing when the referenced menu cannot be resolved. Otherwise the label is refreshed
    /// before the items are built.
    /// </summary>
    private void populateChildNodes(bool reuseNodes)
    {
      PopMenuRef popMenuRef = Tag as PopMenuRef;
      PopMenu popMenu = mCUIFile.getPopMenu(popMenuRef.MenuReference);

      if (popMenu != null)
      {
        UpdateLabel();

        CUIMenuNode.populateMenuItems(popMenu, mCUIFile, this, reuseNodes);
      }
    }
    internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, 
      MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
    {
      // A Top drop on a submenu that is its parent's first child is handed to the parent with mode
      // Bottom.
      if (Index == 0 && noMode == MultiSelectTreeview.NodeOverMode.Top)
        return parentHandleCommandListDrop(cle, insertionNode, MultiSelectTreeview.NodeOverMode.Bottom, macroAction);

      // Items are added to the referenced menu, not to the menu that holds the reference.
      return CUIMenuNode.commandListDrop(mCUIFile, PopMenu, this, cle, 
        (Autodesk.AutoCAD.Customization.MultiSelectTreeview.NodeOverMode.Middle == noMode) ?
              CUITreeNode.getLastNode(this) : null, noMode, macroAction);
    }

    internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
    {
      // When the insertion point is not one of this node's children, the parent handles the
      // reorder.
      if (!Nodes.Contains(insertionNode))
        return parentHandleReordering(nodes, insertionNode, insertAfter);

      return reOrderingNodes(PopMenu.PopMenuItems, nodes, insertionNode, insertAfter);
    }

    protected override void setNewName(string name)
    {
      PopMenu tag = PopMenu;
      if (tag != null)
      {
        tag.Name = name;
      }
    }

    protected override string getName()
    {
      PopMenu tag = PopMenu;
      return tag.Name;
    }

    internal override void UpdateLabel()
    {
      PopMenu menu = PopMenu;
      Text = Util.ReplaceNewLineWithSpace(menu.DisplayName);
    }
    internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, 
      MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
    {
      return CUIMenuNode.menuClone(this, sourceNode, nodeOver, noMode, ref mAction, ref cAction);
    }
    /// <summary>
    /// Both parent and element may be references and are resolved first. The referenced menu is
    /// removed from its group's menu collection, then the reference is removed from the parent's
    /// items. Returns true only when the reference was removed.
    /// </summary>
    protected override bool OnDeleteElement()
    {
      PopMenu parent = Parent.Tag as PopMenu;
      PopMenuRef parentRef = Parent.Tag as PopMenuRef;
      if (parentRef != null)
      {
        parent = mCUIFile.getPopMenu(parentRef.MenuReference);
      }

      PopMenu element = Tag as PopMenu;
      PopMenuRef elementRef = Tag as PopMenuRef;
      if (elementRef != null)
      {
        element = mCUIFile.getPopMenu(elementRef.MenuReference);
      }

      if (element != null && element.Parent.PopMenus.Contains(element))
      {
        element.Parent.PopMenus.Remove(element);
      }

      if (parent != null && parent.PopMenuItems.Contains(Tag as PopMenuItemBase))
      {
        parent.PopMenuItems.Remove(Tag as PopMenuItemBase);
        return true;
      }

      return false;
    }
    protected override void addContextMenuItems(ContextMenu cm)
    {
      addEditMenuItem(cm, "CM_InsertSeparator", new EventHandler(appendMenuItemSeparator));

      addMenuItemSeparator(cm);

      addEditMenuItem(cm, "CM_NewMenu", new EventHandler(cm_NewMenu_Click));
      addEditMenuItem(cm, "CM_NewSub_menu", new EventHandler(appendSubMenu));

      addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
      addContextMenuDuplicateCopyPaste(cm);
    }
    private void appendSubMenu(object sender, EventArgs e)
    {
      addSubMenu(this, LastNode);
    }

    protected void appendMenuItemSeparator(object sender, EventArgs e)
    {
      addMenuItemSeparator(this, LastNode);
    }
    /// <summary>
    /// Unlike top-level menus, a submenu accepts items and separators both inside and beside
    /// itself.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]{
        new DropPlayloadType(typeof(CUIMenuItemNode), AllowedDropType.Both),
        new DropPlayloadType(typeof(CUIMenuItemSeparatorNode), AllowedDropType.Both),
        new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Child),
        new DropPlayloadType(typeof(CUISubMenuNode), AllowedDropType.Both)
        };
  }

  /// <summary>
  /// A node in the CUI File Tree Corresponding to a Menu Item (PopMenuItem)
  /// </summary>
  class CUIMenuItemNode : CUIItemTreeNode
  {
   /// <summary>
   /// Used by CUIMenuItemSeparatorNode. It does not call UpdateLabel, so the caller's label is
   /// kept.
   /// </summary>
   protected CUIMenuItemNode(CustomizationSection cuiFile, object tag, NodeTypes nodeType, 
     TreeNodeImageIndex imageIndex, string labelOrResourceId, bool isResourceId)
      : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
    {
    }
      
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="menuItem"> The Menu Item Element corresponding to this node</param>
    /// <param name="cuiFile"> A reference to the Menu Group</param>
    public CUIMenuItemNode(PopMenuItem menuItem, CustomizationSection cuiFile)
      : base(
        cuiFile, menuItem, NodeTypes.MenuItem, TreeNodeImageIndex.Command, null, false)
    {
      UpdateLabel();
    }

    /// <summary>
    /// A reference to the Menu Item corresponding to this node
    /// </summary>
    internal PopMenuItem PopMenuItem
    {
      get { return Tag as PopMenuItem; }
    }

    internal override void UpdateLabel()
    {
      Text = Util.ReplaceNewLineWithSpace(PopMenuItem.DisplayName);
    }

    internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, 
      MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
    {
      // Cloning onto an item is handed to the parent container.
      return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
    }

    internal override void cm_Paste_Click(object sender, EventArgs e)
    {
      DoPaste(sender, e, true);
    }
    /// <summary>
    /// A drop on an item goes to the menu that holds the item, resolving a parent reference to its
    /// menu. The parent node is passed as the container and this call's insertion node is passed on
    /// unchanged.
    /// </summary>
    internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, 
      MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
    {
      PopMenu parent = Parent.Tag as PopMenu;
      PopMenuRef parentRef = Parent.Tag as PopMenuRef;
      if (parentRef != null)
      {
        parent = mCUIFile.getPopMenu(parentRef.MenuReference);
      }

      return CUIMenuNode.commandListDrop(mCUIFile, parent, Parent, 
        cle, insertionNode, noMode, macroAction);
    }

    internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
    {
      return parentHandleReordering(nodes, insertionNode, insertAfter);
    }

    protected override void addContextMenuItems(ContextMenu cm)
    {
      addEditMenuItem(cm, "CM_InsertSeparator", new EventHandler(insertMenuItemSeparator));

      addMenuItemSeparator(cm);

      addEditMenuItem(cm, "CM_NewMenu", new EventHandler(cm_NewMenu_Click));
      addEditMenuItem(cm, "CM_NewSub_menu", new EventHandler(appendSubMenu));

      addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), true);
      addContextMenuDuplicateCopyPaste(cm);
    }
    /// <summary>
    /// The new submenu goes after this item in the parent.
    /// </summary>
    private void appendSubMenu(object sender, EventArgs e)
    {
      addSubMenu(CUIParent, this);
    }
    /// <summary>
    /// The separator goes after this item in the parent.
    /// </summary>
    private void insertMenuItemSeparator(object sender, EventArgs e)
    {
      addMenuItemSeparator(CUIParent, this);
    }

    /// <summary>
    /// Resolves the parent menu through a reference when needed and removes this item from it. The
    /// method returns true whether or not anything was removed.
    /// </summary>
    protected override bool OnDeleteElement()
    {
      PopMenu parent = Parent.Tag as PopMenu;
      PopMenuRef parentRef = Parent.Tag as PopMenuRef;
      if (parentRef != null)
      {
        parent = mCUIFile.getPopMenu(parentRef.MenuReference);
      }

      if (parent != null && Tag != null)
      {
        if (parent.PopMenuItems.Contains(Tag as PopMenuItemBase))
        {
          parent.PopMenuItems.Remove(Tag as PopMenuItemBase);
          return true;
        }
      }
      return true;
    }
    /// <summary>
    /// Every allowed payload can only be placed beside an item.
    /// </summary>
    public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]{
        new DropPlayloadType(typeof(CUIMenuItemNode), AllowedDropType.Sibling),
        new DropPlayloadType(typeof(CUIMenuItemSeparatorNode), AllowedDropType.Sibling),
        new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Sibling),
        new DropPlayloadType(typeof(CUISubMenuNode), AllowedDropType.Sibling),
        };
  }
  /// <summary>
  /// A node in the CUI File Tree Corresponding to a Menu Item Separator (PopMenuItem)
  /// </summary>
  class CUIMenuItemSeparatorNode : CUIMenuItemNode
  {
    protected CUIMenuItemSeparatorNode(CustomizationSection cuiFile, object tag, NodeTypes nodeType,
      TreeNodeImageIndex imageIndex, string labelOrResourceId, bool isResourceId)
      : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
    {
    }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="menuItem"> The Menu Item Element corresponding to this node</param>
    /// <param name="cuiFile"> A reference to the Menu Group</param>
    public CUIMenuItemSeparatorNode(PopMenuItem menuItem, CustomizationSection cuiFile)
      : base(
        cuiFile, menuItem, NodeTypes.MenuItemSeparator, TreeNodeImageIndex.Command, 
        "--", false)
    {
    }
  }
}
