/*
 * Tree nodes for the customization editor's screen menus and image tile menus, each keeping its
 * model object in Tag. Collection nodes hold the menu collections, menu nodes hold a ScreenMenu or
 * ImageMenu, and leaf nodes hold one screen line or image slide. Children are built from the model
 * lists. Reorders, clones, deletes and command-list drops change the model, and leaf nodes pass
 * reorders, clones and drops up to their parent menu through the parentHandle helpers. Dropping a
 * command onto a menu gives one of its items the cloned macro. DoubleClickActionList is a typed
 * list built on CollectionBase.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    // /////////////////////////////////////////////////////////
    //
    // Class: CUIScreenMenusNode
    // 
    // /////////////////////////////////////////////////////////

    class CUIScreenMenusNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Only screen menu nodes may be dropped here, and they become children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                                new DropPlayloadType[]
                                    {
                                        new DropPlayloadType(typeof(CUIScreenMenuNode),AllowedDropType.Child)                                    
                                    };

        public CUIScreenMenusNode(ScreenMenuCollection screenRoot, CustomizationSection cuiFile)
            : base(cuiFile, screenRoot, NodeTypes.ScreenMenus, TreeNodeImageIndex.ScreenMenus, "TV_ScreenMenus", true)
        {
        }

        // PopulateChildNodes
        //
        internal override void PopulateChildNodes()
        {
            // A Tag that is missing or not a ScreenMenuCollection leaves the node empty.
            ScreenMenuCollection screenMenus = Tag as ScreenMenuCollection;
            if (screenMenus == null)
            {
                return;
            }

            foreach (ScreenMenu screenMenu in screenMenus)
            {
                // The menu node's lines are not built here: its constructor calls UpdateLabel,
                // which calls rePopulateChildNodes.
                CUIScreenMenuNode node = new CUIScreenMenuNode(screenMenu, mCUIFile);
                Nodes.Add(node);
            }
        }


        // addContextMenuItems
        //
        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewScreenMenu", newScreenMenu_Click);

            addContextMenuDuplicateCopyPaste(cm);
        }

        // newScreenMenu_Click
        //
        private void newScreenMenu_Click(object sender, System.EventArgs e)
        {
            // The new menu belongs to the section's MenuGroup. The node is expanded and added,
            // then a label edit starts so the user can name the new menu.
            ScreenMenu screenMenu = new ScreenMenu(mCUIFile.MenuGroup);
            CUIScreenMenuNode node = new CUIScreenMenuNode(screenMenu, mCUIFile);
            node.PopulateChildNodes();

            Expand();
            Nodes.Add(node);
            node.EnsureVisible();
            startLabelEdit(node);
        }

        /// <summary>
        /// A screen menu source is cloned into this collection. When it is dropped over another
        /// menu it is placed relative to that menu: after it unless the drop is on the top part,
        /// and otherwise insertElement stays null. A line dropped over a menu is passed to that
        /// menu node. Any other case returns null.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            if (sourceNode is CUIScreenMenuNode)
            {
                ScreenMenuCollection targetCol = this.Tag as ScreenMenuCollection;
                ScreenMenu sourceElement = sourceNode.Tag as ScreenMenu;
                ScreenMenu insertElement = null;

                if (nodeOver is CUIScreenMenuNode)
                {
                    insertElement = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ScreenMenu;
                }
                return targetCol.Clone(sourceElement, insertElement, ref cAction);
            }
            else if (sourceNode is CUIScreenMenuLineNode)
            {
                if (nodeOver is CUIScreenMenuNode)
                    return nodeOver.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            }

            return null;
        }
    }


    // /////////////////////////////////////////////////////////
    //
    // Class: CUIScreenMenuNode
    //
    // /////////////////////////////////////////////////////////

    class CUIScreenMenuNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Other menus are dropped beside this menu and lines are dropped into it.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                                new DropPlayloadType[]
                                    {
                                        new DropPlayloadType(typeof(CUIScreenMenuNode),AllowedDropType.Sibling),                                    
                                        new DropPlayloadType(typeof(CUIScreenMenuLineNode),AllowedDropType.Child)                                    
                                    };


        // CUIScreenMenuNode ctor
        //
        public CUIScreenMenuNode(ScreenMenu screenMenu, CustomizationSection cuiFile)
            : base(cuiFile, screenMenu, NodeTypes.ScreenMenu, TreeNodeImageIndex.ScreenMenus, null, false)
        {
            // UpdateLabel also rebuilds the line children, and the node then starts collapsed.
            UpdateLabel();
            Collapse();
        }

        public ScreenMenu ScreenMenu
        {
            get { return Tag as ScreenMenu; }
        }


        // UpdateLabel
        //
        internal override void UpdateLabel()
        {
            // Newlines in the name become spaces so the label stays on one line. The lines are
            // rebuilt on every label update, so row numbers follow the current item order.
            Text = Util.ReplaceNewLineWithSpace(this.ScreenMenu.Name);

            rePopulateChildNodes();
        }

        // OnReorderingNodes
        //
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // When the drop target is another menu node, the menus themselves are being moved and
            // the parent collection node handles it. Otherwise lines move within this menu's
            // ScreenMenuItems, and the rebuild renumbers them.
            if (insertionNode.GetType() == this.GetType())
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }
            else
            {
                reOrderingNodes(ScreenMenu.ScreenMenuItems, nodes, insertionNode, insertAfter);
                rePopulateChildNodes();
                return this.Nodes;
            }
        }

        // PopulateChildNodes
        //
        internal override void PopulateChildNodes()
        {
            // Rows are numbered from 1 in list order, so the third item gets row 3 in its label.
            int idx = 1;

            foreach (ScreenMenuItem item in this.ScreenMenu.ScreenMenuItems)
            {
                CUIScreenMenuLineNode node = new CUIScreenMenuLineNode(idx++, item, mCUIFile);
                Nodes.Add(node);
            }
        }


        // setNewName
        //
        protected override void setNewName(string name)
        {
            // A rename writes the new text straight into the model's Name.
            ScreenMenu.Name = name;
        }


        // OnDeleteElement
        //          
        protected override bool OnDeleteElement()
        {
			
			// The menu is removed from its owning MenuGroup's ScreenMenus. With no owning group
			// nothing is removed and false is returned.
			MenuGroup parent = this.ScreenMenu.Parent;
            if (parent != null)
            {
                parent.ScreenMenus.Remove(this.ScreenMenu);
                return true;
            }
            else
                return false;
        }

        // OnCommandListDrop
        //
        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // macros belonging to ScreenMenus must be from the Commands cat
            //
            if (cle.Source == CommandList.kControl)
                return null;

            // The macro is cloned into this section. A null clone cancels the drop.
            MenuMacro clonedMenuMac = CUITreeNode.cloneMenuMacro(mCUIFile, cle.MenuMacro);
            if (clonedMenuMac == null)
                return null;

            return updateOrAssignMacro(clonedMenuMac, insertionNode, noMode);
        }

        // updateOrAssignMacro
        //
        TreeNode updateOrAssignMacro(MenuMacro menuMac, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode)
        {
            // A drop on the middle of a line replaces that item's macro id and name and returns
            // the same node. Any other drop fills the first blank line instead, and if there is
            // none an alert is shown. Both the alert case and a middle drop on a line without a
            // ScreenMenuItem Tag return null.
            if (noMode == MultiSelectTreeview.NodeOverMode.Middle && insertionNode != null && insertionNode is CUIScreenMenuLineNode)
            {
                ScreenMenuItem smi = insertionNode.Tag as ScreenMenuItem;
                if (smi != null)
                {
                    smi.MacroID = menuMac.ElementID;
                    smi.Name = menuMac.macro.Name;
                    CUITreeNode csn = insertionNode as CUITreeNode;
                    csn.UpdateLabel();
                    return insertionNode;
                }
            }
            else
            {
                ScreenMenuItem unassignedItem = null;

                // The menu is expanded so the line it fills can be seen.
                Expand();
                foreach (TreeNode node in this.Nodes)
                {
                    ScreenMenuItem item = node.Tag as ScreenMenuItem;
                    if (item != null && item.BlankLine)
                    {
                        unassignedItem = item;
                        break;
                    }
                }

                if (unassignedItem != null)
                {
                    unassignedItem.MacroID = menuMac.ElementID;
                    unassignedItem.Name = menuMac.macro.Name;
                    // The line node is found again by its Tag so its label can show the new name.
                    CUITreeNode menuItemNode = MSTreeView.FindTreeNodeTag(unassignedItem, this.Nodes) as CUITreeNode;
                    menuItemNode.UpdateLabel();
                    return menuItemNode;
                }
                else
                {
                    MainForm.ShowAlert(LocalResources.GetString("MSG_AllNodeAssigned"));
                }
            }

            return null;
        }

        /// <summary>
        /// A menu source is cloned into the section's MenuGroup.ScreenMenus next to the menu under
        /// the drop. A line source is cloned into this menu's items next to the item under the
        /// drop. In both cases it goes after the target unless the drop is on the top part. Other
        /// sources give null.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode,
                                    CUITreeNode nodeOver, 
                                    MultiSelectTreeview.NodeOverMode noMode,
                                    ref MacroCloneAction mAction,
                                    ref ContainerCloneAction cAction)
        {
            CUIScreenMenuNode screenMenuNode = sourceNode as CUIScreenMenuNode;
            CUIScreenMenuLineNode screenMenuLineNode = sourceNode as CUIScreenMenuLineNode;
            CustomizationSection sourceCust = sourceNode.CUIFile;
            
            CustomizationElement clonedElement = null;

            if (screenMenuNode != null)
            {
                // Passes true, meaning insert after, for every drop except one on the top part.
                ScreenMenu insertElement = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ScreenMenu;
                ScreenMenu sourceElement = screenMenuNode.Tag as ScreenMenu;
                clonedElement = mCUIFile.MenuGroup.ScreenMenus.Clone(sourceElement, insertElement, ref cAction);
            }
            else if (screenMenuLineNode != null)
            {
                ScreenMenuItem insertElement = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ScreenMenuItem;
                ScreenMenuItem sourceElement = screenMenuLineNode.Tag as ScreenMenuItem;
                ScreenMenu target = Tag as ScreenMenu;
                clonedElement = target.ScreenMenuItems.Clone(sourceElement, insertElement);
            }

            return clonedElement;
        }

        // addContextMenuItems
        //
        protected override void addContextMenuItems(ContextMenu cm)
        {
            // Besides the new-menu command offered by the collection node, a menu also offers
            // rename, delete, duplicate, copy and paste.
            addEditMenuItem(cm, "CM_NewScreenMenu", newScreenMenu_Click);

            addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        // newScreenMenu_Click
        // 
        private void newScreenMenu_Click(object sender, System.EventArgs e)
        {
            // The new menu is added to the parent collection node, beside this menu rather than
            // inside it.
            ScreenMenu screenMenu = new ScreenMenu(mCUIFile.MenuGroup);
            CUIScreenMenuNode node = new CUIScreenMenuNode(screenMenu, mCUIFile);
            node.PopulateChildNodes();

            Parent.Nodes.Add(node);
            Expand();
            node.EnsureVisible();
            startLabelEdit(node);
        }
    }


    // /////////////////////////////////////////////////////////
    //
    // Class: CUIScreenMenuLineNode
    //
    // /////////////////////////////////////////////////////////

    class CUIScreenMenuLineNode : CUIItemTreeNode
    {
        /// <summary>
        /// Lines can only be dropped beside other lines.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                                new DropPlayloadType[]
                                    {
                                        new DropPlayloadType(typeof(CUIScreenMenuLineNode),AllowedDropType.Sibling)                                    
                                    };

        /// <summary>
        /// The 1-based row shown in the label. It is set once, when the node is built, and changes
        /// only when the parent menu rebuilds its lines.
        /// </summary>
        private int mRowId;


        // CUIScreenMenuLineNode ctor
        //
        public CUIScreenMenuLineNode(int idx, ScreenMenuItem scrnItem, CustomizationSection cuiFile)
            : base(cuiFile, scrnItem, NodeTypes.ScreenMenuLine, TreeNodeImageIndex.Command, null, false)        
        {
            mRowId = idx;
            UpdateLabel();
        }
 
        internal override void UpdateLabel()
        {
            ScreenMenuItem scrnMenuItm = this.Tag as ScreenMenuItem;
            // The resource format receives the row number and the item's name. A null name is
            // given as an empty string, so row 3 with no name still shows its number.
            string msg = LocalResources.GetString("TV_ScreenMenuLine");
            if (!scrnMenuItm.BlankLine)
            {                
                mCUIFile.getMenuMacro(scrnMenuItm.MacroID);
            }

            if(scrnMenuItm.Name != null)
                Text = string.Format(msg, mRowId, scrnMenuItm.Name);
            else
                Text = string.Format(msg, mRowId, "");
        }


        // OnReorderingNodes
        //
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
           // The parent menu node does the list reorder and the renumbering.
           return parentHandleReordering(nodes, insertionNode, insertAfter);
        }


        // OnDeleteElement
        //                
        protected override bool OnDeleteElement()
        {
            
            // Removes the item only when the parent node holds a ScreenMenu whose item list
            // contains it. Otherwise it returns false and nothing changes.
            ScreenMenu screenMenu = this.Parent.Tag as ScreenMenu;
            if (screenMenu != null)
            {
                ScreenMenuItem sel = this.Tag as ScreenMenuItem;
                if (sel != null && screenMenu.ScreenMenuItems.Contains(sel))
                {
                    screenMenu.ScreenMenuItems.Remove(sel);
                    return true;
                }
            }
            return false;
        }


        internal override object OnCloneNode(CUITreeNode sourceNode,
                                    CUITreeNode nodeOver, 
                                    MultiSelectTreeview.NodeOverMode noMode,
                                    ref MacroCloneAction mAction,
                                    ref ContainerCloneAction cAction)
        {
            // Clones and command drops on a line go to the parent menu, so, for example, a middle
            // drop on a line reassigns that line through updateOrAssignMacro.
            return (parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction));
        }

        // OnCommandListDrop
        //
        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return parentHandleCommandListDrop( cle,  insertionNode,  noMode,  macroAction);
        }


        // addContextMenuItems
        //
        protected override void addContextMenuItems(ContextMenu cm)
        {
            // A line has no rename handler. Its commands are clear assignment, new menu, delete
            // and the duplicate, copy and paste group.
            addEditMenuItem(cm, "CM_ClearAssignment", clearAssignment_Click);

            addEditMenuItem(cm, "CM_NewScreenMenu", newScreenMenu_Click);

            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        private void clearAssignment_Click(object sender, EventArgs e)
        {
            // Acts on every selected node whose Tag is a ScreenMenuItem, not only this one, and
            // skips the others.
            foreach (CUITreeNode node in MSTreeView.SelectedNodes)
            {
                ScreenMenuItem scrnMenuItm = node.Tag as ScreenMenuItem;
                if (scrnMenuItm != null)
                {                    
                    // The section blanks the item and the label is then refreshed to show the
                    // cleared line.
                    mCUIFile.BlankScreenMenuItem(scrnMenuItm);
                    node.UpdateLabel();
                }
            }
        }

        // newScreenMenu_Click
        //
        private void newScreenMenu_Click(object sender, System.EventArgs e)
        {
            ScreenMenu screenMenu = new ScreenMenu(mCUIFile.MenuGroup);
            CUIScreenMenuNode node = new CUIScreenMenuNode(screenMenu, mCUIFile);
            node.PopulateChildNodes();

            // A line's parent is its menu, so the grandparent is the collection node, and the new
            // menu is added there as a top-level menu.
            Parent.Parent.Nodes.Add(node);
            Expand();
            node.EnsureVisible();
            startLabelEdit(node);
        }
    }

    class CUIImageMenusNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Only image menu nodes may be dropped here, and they become children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
            new DropPlayloadType[]
            {
                new DropPlayloadType(typeof(CUIImageMenuNode),AllowedDropType.Child)
            };


        public CUIImageMenusNode(ImageMenuCollection imgRoot, CustomizationSection cuiFile)
            : base(cuiFile, imgRoot, NodeTypes.ImageMenus, TreeNodeImageIndex.ImageMenus, "TV_ImageTileMenus", true) 
        {

        }

        /// <summary>
        /// The new menu's label comes from its DialogTitle, and a label edit starts so the user can
        /// set it.
        /// </summary>
        private void newImageMenu_Click(object s, EventArgs e)
        {
            ImageMenu newImageMenu = new ImageMenu(mCUIFile.MenuGroup);
            TreeNode newNode = new CUIImageMenuNode(newImageMenu, mCUIFile);
            Nodes.Add(newNode);
            Expand();
            newNode.EnsureVisible();
            startLabelEdit(newNode);
        }

        protected override  void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewImageTileMenu", newImageMenu_Click);
            addContextMenuDuplicateCopyPaste(cm);
        }

        // OnReorderingNodes
        //
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // The reorder applies directly to the ImageMenuCollection in the Tag, and the result
            // from reOrderingNodes is returned.
            ImageMenuCollection collec = Tag as ImageMenuCollection;            
            return reOrderingNodes(collec, nodes, insertionNode, insertAfter);
        }

        internal override void PopulateChildNodes()
        {
            ImageMenuCollection items = Tag as ImageMenuCollection;
            foreach (ImageMenu menu in items)
            {
                CUIImageMenuNode node = new CUIImageMenuNode(menu, mCUIFile);
                Nodes.Add(node);
                // Each menu node builds its slides right after it is added.
                node.PopulateChildNodes();
            }
        }

        /// <summary>
        /// Works like the screen menu collection: image menus are cloned into the group's
        /// ImageMenus relative to a menu under the drop, slides dropped over a menu go to that menu
        /// node, and anything else gives null.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, 
                                            CUITreeNode nodeOver, 
                                            MultiSelectTreeview.NodeOverMode noMode,
                                            ref MacroCloneAction mAction, 
                                            ref ContainerCloneAction cAction)
        {
            if (sourceNode is CUIImageMenuNode)
            {
                ImageMenu sourceElement = sourceNode.Tag as ImageMenu;
                ImageMenu insertElement = null;

                if (nodeOver is CUIImageMenuNode)
                {
                    insertElement = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ImageMenu;                    
                }
                return mCUIFile.MenuGroup.ImageMenus.Clone(sourceElement, insertElement, ref cAction);
            }
                
            else if (sourceNode is CUIImageSlideNode)
            {
                if (nodeOver is CUIImageMenuNode)
                    return nodeOver.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            }

            return null;
        }
    }

    class CUIImageMenuNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Slides are dropped into a menu, and other menus are dropped beside it.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
            new DropPlayloadType[]
            {
                new DropPlayloadType(typeof(CUIImageSlideNode),AllowedDropType.Child),
                new DropPlayloadType(typeof(CUIImageMenuNode),AllowedDropType.Sibling)
            };


        public CUIImageMenuNode(ImageMenu imgMenu, CustomizationSection cuiFile)
            : base(cuiFile, imgMenu, NodeTypes.ImageMenu, TreeNodeImageIndex.ImageMenus, null, false)
        {
            UpdateLabel();
        }

        public ImageMenu ImageMenu
        {
            get { return Tag as ImageMenu; }
        }


        internal override void UpdateLabel()
        {
            // The label and renames both use DialogTitle, so a rename changes the dialog title.
            Text = Util.ReplaceNewLineWithSpace(this.ImageMenu.DialogTitle);
        }


        protected override void addContextMenuItems(ContextMenu cm)
        {
            addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }
        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        protected override void setNewName(string name)
        {
            ImageMenu imgMenu = this.Tag as ImageMenu;
            if (imgMenu != null)
                imgMenu.DialogTitle = name;
        }

        /// <summary>
        /// Removes the menu from its owning MenuGroup's ImageMenus, and returns false when there is
        /// no menu or no owning group.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            if (this.ImageMenu != null)
            {
                MenuGroup parent = this.ImageMenu.Parent;
                if (parent != null)
                {
                    parent.ImageMenus.Remove(this.ImageMenu);
                    return true;
                }
            }
                
            return false;
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // A target of the same type means menus are being moved, which the parent handles.
            // Otherwise slides are reordered in this menu's ImageMenuItems, with no rebuild, since
            // slide labels hold no row number.
            if (insertionNode.GetType() == this.GetType())
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }
            else
            {
                ImageMenu imgMenu = Tag as ImageMenu;
                return reOrderingNodes(imgMenu.ImageMenuItems, nodes, insertionNode, insertAfter);
            }
        }

        internal override void PopulateChildNodes()
        {
            ImageMenu imgMenu = Tag as ImageMenu;

            // One slide node for each item, in list order.
            foreach (ImageMenuItem slideItem in imgMenu.ImageMenuItems)
            {
                CUIImageSlideNode node = new CUIImageSlideNode(slideItem, mCUIFile);
                Nodes.Add(node);
            }
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // macros belonging to Image Menu must be from the Commands cat
            //
            if (cle.Source == CommandList.kControl)
                return null;

            // The macro is cloned into this section, and a null clone cancels the drop.
            MenuMacro clonedMenuMac = CUITreeNode.cloneMenuMacro(mCUIFile, cle.MenuMacro);
            if (clonedMenuMac == null)
                return null;
            
            // A middle drop on a slide gives it the macro id and name and clears its slide library
            // and slide name. Any other drop creates a new slide item holding the macro.
            if (noMode == MultiSelectTreeview.NodeOverMode.Middle && insertionNode != null && insertionNode is CUIImageSlideNode)
            {
                ImageMenuItem item= insertionNode.Tag as ImageMenuItem ;
                if (item != null)
                {
                    item.MacroID = clonedMenuMac.ElementID;
                    item.Name = clonedMenuMac.macro.Name;
                    item.SlideLibrary = null;
                    item.SlideName = null;
                    CUITreeNode treeNode = insertionNode as CUITreeNode;
                    treeNode.UpdateLabel();
                    return insertionNode;
                }
            }
            else
            {   
                // Inserts after the target unless the drop is on the top part.
                bool insertAfter = (noMode != MultiSelectTreeview.NodeOverMode.Top);

                int ix = -1;
                TreeNode targetNode;

                if (insertionNode != null)
                {
                    targetNode = getInsertionNode(insertionNode, insertAfter);
                    
                    // getInsertionIndex determines the exact index where to insert the new node
                    ix = getInsertionIndex(Nodes, targetNode);             
                }

                // The same index is given to the new ImageMenuItem and to Nodes.Insert, so the
                // model list and the tree put the slide in the same position.
                ImageMenuItem newSlideItem = new ImageMenuItem(this.ImageMenu, clonedMenuMac, ix);
                TreeNode newTreeNode= new CUIImageSlideNode(newSlideItem, mCUIFile);
                Nodes.Insert(ix, newTreeNode);
                return newTreeNode;
            }

            return null;
        }

        /// <summary>
        /// Works like the screen menu clone: a menu source goes into the group's ImageMenus, and a
        /// slide source goes into this menu's ImageMenuItems. Both are placed after the target
        /// unless the drop is on the top part, and any other source gives null.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUIImageMenuNode sourceMenuNode = sourceNode as CUIImageMenuNode;
            CUIImageSlideNode sourceSlideNode = sourceNode as CUIImageSlideNode;
            CustomizationSection sourceCust = sourceNode.CUIFile;

            CustomizationElement clonedElement = null;

            if (sourceMenuNode != null)
            {
                ImageMenu insertElement = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ImageMenu;
                ImageMenu sourceElement = sourceMenuNode.Tag as ImageMenu;
                clonedElement = mCUIFile.MenuGroup.ImageMenus.Clone(sourceElement, insertElement, ref cAction);               
            }
            else if (sourceSlideNode != null)
            {
                ImageMenuItem insertElement = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ImageMenuItem;
                ImageMenuItem sourceElement = sourceSlideNode.Tag as ImageMenuItem;
                ImageMenu target = Tag as ImageMenu;
                clonedElement = target.ImageMenuItems.Clone(sourceElement, insertElement);
            }

            return clonedElement;
        }
    }

    class CUIImageSlideNode : CUIItemTreeNode
    {
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                        new DropPlayloadType[]
                        {
                            new DropPlayloadType(typeof(CUIImageSlideNode),AllowedDropType.Sibling)
                        };


        public CUIImageSlideNode(ImageMenuItem imgMenuItem, CustomizationSection cuiFile)
            : base(cuiFile,imgMenuItem, NodeTypes.ImageSlide, TreeNodeImageIndex.Command, null, false)        
        {
            UpdateLabel();
        }

        public ImageMenuItem ImageMenuItem
        {
            get { return Tag as ImageMenuItem; }
        }

        internal override void UpdateLabel()
        {
            // Newlines in the name become spaces. A slide with no name shows the TV_None resource
            // text.
            if (this.ImageMenuItem.Name != null)
                Text = Util.ReplaceNewLineWithSpace(this.ImageMenuItem.Name);
            else
                Text = LocalResources.GetString("TV_None");
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // Reorders, clones and command drops are all handled by the parent image menu node.
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        internal override object OnCloneNode(CUITreeNode sourceNode,CUITreeNode nodeOver,MultiSelectTreeview.NodeOverMode noMode
,ref MacroCloneAction mAction,ref ContainerCloneAction cAction)
        {
            return parentHandleCloning(sourceNode, nodeOver, noMode,ref mAction,ref cAction);
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }


        protected override void addContextMenuItems(ContextMenu cm)
        {
            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        protected override bool OnDeleteElement()
        {
            // Removes the slide only when the parent node's ImageMenu contains it. Otherwise it
            // returns false.
            ImageMenu imgMenu = this.Parent.Tag as ImageMenu;
            if (imgMenu != null)
            {
                ImageMenuItem sel = this.Tag as ImageMenuItem;
                if (sel != null && imgMenu.ImageMenuItems.Contains(sel))
                {
                    imgMenu.ImageMenuItems.Remove(sel);
                    return true;
                }
            }
            return false;
        }
    }

    /// <summary>
    /// A list that holds only DoubleClickAction items: the Add method and the indexer both take
    /// that type, so the cast in the getter matches whatever was stored through them.
    /// </summary>
    class DoubleClickActionList : System.Collections.CollectionBase
    {
        public void Add(DoubleClickAction dca)
        {
            this.List.Add(dca);
        }
    
        public DoubleClickAction this[int index] 
        { 
            get
            {
                return (DoubleClickAction) this.List[index];
            }
            set
            {
                this.List[index] = value;
            }
        }
    }

}
