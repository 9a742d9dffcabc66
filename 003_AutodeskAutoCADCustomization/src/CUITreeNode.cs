/*
 * Provides the abstract tree node used for items in the customization tree. Each node ties a
 * WinForms TreeNode to a CustomizationSection held in mCUIFile and to a data element kept in Tag,
 * and the creation helpers change both the element and the tree. Children can load lazily: a
 * placeholder child stays until exitLazyLoadMode clears it and runs the derived
 * PopulateChildNodes. Drag-over and paste checks read DropPlayloadType tables: the static
 * mAllowedCommandListDropTypes for command lists, and a per-class AllowedDragDropPayLoadTypes
 * field found by reflection for dragged nodes. Copy, duplicate and paste share
 * MainForm.mainTab.mCopiedItems, and label editing ends in afterLabelEdit, which calls the derived
 * setNewName.
 */
using System;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Text;
using System.IO;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Internal.Windows;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Derived node classes supply behavior by overriding hooks such as PopulateChildNodes,
    /// OnDeleteElement, setNewName, getName and addContextMenuItems. Several members, including
    /// IsDeleteable and IsRenameable, use reflection to detect whether those hooks were overridden
    /// at all.
    /// </summary>
    public abstract class CUITreeNode : TreeNode
    {
        /// <summary>
        /// While true, the children are a placeholder rather than real content. exitLazyLoadMode
        /// acts only while this is set and clears it before populating, so population runs once per
        /// lazy period.
        /// </summary>
        protected bool mLazyLoad;
        /// <summary>
        /// Stays Unknown unless the full constructor sets it. Delete reads it to decide whether the
        /// menu group's Lisp collection must also be flagged as modified.
        /// </summary>
        protected NodeTypes mNodeType;
        /// <summary>
        /// The customization file the node belongs to. Its ReadOnly flag gates editing, dragging
        /// and deletion, and comparing it with Document.EnterpriseCUIFile blocks delete and rename
        /// for enterprise content.
        /// </summary>
        protected CustomizationSection mCUIFile;

        /// <summary>
        /// Leaves mCUIFile unset, so CUIFileDoc returns null for such a node. Members that read
        /// mCUIFile.ReadOnly need the field assigned first.
        /// </summary>
        public CUITreeNode()
            : base()
        {
            mNodeType = NodeTypes.Unknown;
        }

        /// <summary>
        /// labelOrResourceId is either literal label text or a resource key, depending on
        /// isResourceId. A null or empty value leaves Text at the TreeNode default.
        /// </summary>
        protected CUITreeNode(CustomizationSection cuiFile, object tag,
            NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId, bool isResourceId)
            : base()
        {
            mCUIFile = cuiFile;
            this.Tag = tag;
            mNodeType = nodeType;
            // The same image index is used for the selected and unselected states, so the icon
            // does not change when the node is selected.
            this.SelectedImageIndex = this.ImageIndex = (int)imageIndex;
            if (labelOrResourceId != null && 0 < labelOrResourceId.Length)
            {
                // With isResourceId true, the key is resolved through LocalResources.GetString;
                // otherwise the string becomes the label as given.
                this.Text = isResourceId ? LocalResources.GetString(labelOrResourceId) : labelOrResourceId;
            }
        }

        /// <summary>
        /// Decides e.Effect while something is dragged over this node. Command lists are delegated
        /// to OnCommandListDragOver. Dragged tree nodes are matched against this node's payload
        /// table, and the first match decides. Any other payload, or a node type with no table or
        /// no match, gets DragDropEffects.None.
        /// </summary>
        internal virtual void OnDragOver(DragEventArgs e)
        {
            // Nothing may be dropped into a read-only customization file, whatever the payload.
            if (mCUIFile.ReadOnly)
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            Object od = e.Data.GetData(typeof(CommandList));
            if (od != null)
            {
                // e.Effect is a property and cannot be passed by ref, so it is copied into a local
                // and written back after the call.
                DragDropEffects effect = e.Effect;
                OnCommandListDragOver(od as CommandList, ref effect);
                e.Effect = effect;
                return;
            }
            
            // DragDropNodes is the payload MultiSelectTreeview uses for dragged tree nodes;
            // PointOfDrag is the node the drag started from.
            od = e.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes));
            if (od != null)
            {
                MultiSelectTreeview.DragDropNodes ddn = (MultiSelectTreeview.DragDropNodes)od;
                // The table comes from the most derived class that declares an
                // AllowedDragDropPayLoadTypes field; see GetAllowedDragDropPayLoadTypes.
                DropPlayloadType[] arrDropPlayloadTypes = GetAllowedDragDropPayLoadTypes();
                if (arrDropPlayloadTypes != null)
                {
                    // The outer loop walks from the dragged node's exact type up through its base
                    // types. For example, a node of a subclass with no entry of its own still
                    // matches the entry for its base class. Because the nearest type is tested
                    // first, an entry for a specific subclass takes precedence over one for its
                    // base.
                    Type tDrag = ddn.PointOfDrag.GetType();
                    for (Type tBase = tDrag; tBase != null; tBase = tBase.BaseType)
                    {
                        foreach (DropPlayloadType dropType in arrDropPlayloadTypes)
                        {
                            if (dropType.NodeType == tBase)
                            {
                                // A Stop entry explicitly rejects this payload type even though it
                                // appears in the table.
                                if (dropType.DropType == AllowedDropType.Stop)
                                {
                                    e.Effect = DragDropEffects.None;
                                }
                                else if (AllowedDropType.Child == dropType.DropType && 
                                    this.Parent != null && this.Parent is CUITreeNode && 
                                    !(this.Parent as CUITreeNode).IsChildAcceptableByParent(ddn.PointOfDrag))
                                {
                                    // For Child drops the parent node may veto the dragged node
                                    // through IsChildAcceptableByParent. The check is skipped when
                                    // this node has no CUITreeNode parent.
                                    e.Effect = DragDropEffects.None;
                                }

                                // The first matching entry ends the search. In the accepted cases
                                // e.Effect is left as the caller set it, so acceptance means not
                                // forcing None.
                                return;
                            }
                        }
                    }
                }
            }

            // Reached when no table exists or when neither the dragged type nor any of its base
            // types appears in it.
            e.Effect = DragDropEffects.None;
            return;
        }

        /// <summary>
        /// Default lets every child through. Parent node types override it to refuse particular
        /// nodes dropped as their children; OnDragOver consults it only for Child entries.
        /// </summary>
        protected virtual bool IsChildAcceptableByParent(TreeNode childNode)
        {
            return true;
        }

        /// <summary>
        /// A command list is accepted only when this node's type has a non-Stop entry in
        /// mAllowedCommandListDropTypes and the list holds at least one menu macro or ribbon
        /// control entry. For example, a CUIToolbarNode (Child entry) over a list with one macro
        /// keeps the effect, while the same list without such entries gets None.
        /// </summary>
        internal virtual void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            if (cmdList == null || mCUIFile.ReadOnly)
            {
                effect = DragDropEffects.None;
                return;
            }

            // The exact runtime type is compared with no base-type walk, unlike OnDragOver. A
            // subclass therefore needs an entry of its own.
            Type tNode = this.GetType();

            foreach (DropPlayloadType dropType in mAllowedCommandListDropTypes)
            {
                if (tNode == dropType.NodeType && AllowedDropType.Stop != dropType.DropType)
                {
                    foreach (CommandListEntry entry in cmdList)
                    {
                        // One qualifying entry is enough to accept the whole list; the remaining
                        // entries are not inspected.
                        if (entry.isMenuMacro || entry.IsRibbonControl)
                        {
                            return; // good allowed
                        }
                    }

                    // Only the first entry for this node type is considered. If its list had no
                    // qualifying entry, control falls through to None.
                    break;
                }
            }

            effect = DragDropEffects.None;
        }

        /// <summary>
        /// Finds the public field named AllowedDragDropPayLoadTypes by reflection and reads it from
        /// this instance. Returns null when no class in the hierarchy declares it, or when its
        /// value is not a DropPlayloadType array.
        /// </summary>
        internal virtual DropPlayloadType[] GetAllowedDragDropPayLoadTypes()
        {
            Type tNode = this.GetType();
            // Type.GetField(string) finds public instance and static fields but does not return
            // static fields declared on base classes. The loop below climbs base types so that a
            // static table declared higher up is still found.
            FieldInfo allowedDropTypes = tNode.GetField("AllowedDragDropPayLoadTypes");
            while (allowedDropTypes == null && tNode.BaseType != null)
            {
                allowedDropTypes = tNode.BaseType.GetField("AllowedDragDropPayLoadTypes");
                tNode = tNode.BaseType;
            }
            if (allowedDropTypes != null)
            {
                // GetValue(this) works for both static and instance fields; for a static field the
                // instance argument is ignored.
                return allowedDropTypes.GetValue(this) as DropPlayloadType[];
            }

            return null;
        }

        /// <summary>
        /// Hook for parents that build a copy of a dropped or pasted node. The base returns null,
        /// meaning no clone; children reach it through parentHandleCloning.
        /// </summary>
        internal virtual object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return null;
        }

        /// <summary>
        /// Hook for parents that turn a dropped command list entry into a child node. The base
        /// creates nothing and returns null; children reach it through parentHandleCommandListDrop.
        /// </summary>
        internal virtual TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return null;
        }

        /// <summary>
        /// Base behavior performs no reordering and just returns the current children. Overrides
        /// typically call reOrderingNodes.
        /// </summary>
        internal virtual TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return this.Nodes;
        }

        internal virtual TreeNodeCollection OnReorderingNodes(CustomizationCollection nodes, TreeNode insertionNode, bool insertAfter)
        {
            return this.Nodes;
        }

        /// <summary>
        /// Container and root node types listed here cannot start a drag, and the same answer
        /// governs copy and duplicate availability. Array.IndexOf compares the exact runtime type,
        /// so subclasses of a listed type are not blocked.
        /// </summary>
        internal virtual bool IsStartDragAllowed()
        {
            System.Type[] restrictedTypes = {
                                                typeof(CUIMainCUIFileNode),
                                                typeof(CUILegacyNode),
                                                typeof(CUILispFilesNode),
                                                typeof(CUIWorkspacesNode),
                                                typeof(CUIMenusNode),
                                                typeof(CUIToolbarsNode),
                                                typeof(CUIImageMenusNode),
                                                typeof(CUIShortcutMenusNode),
                                                typeof(CUIMouseButtonsNode),
                                                typeof(CUIMouseClickNode),
                                                typeof(CUIKeyboardShortCutsNode),
                                                typeof(CUIShortcutKeysNode),
                                                typeof(CUITemporaryOverridesNode),
                                                typeof(CUILispFilesNode),
                                                typeof(CUITabletMenusNode),
                                                typeof(CUITabletMenuRowNode),
                                                typeof(CUITabletButtonsNode),
                                                typeof(CUITabletClickNode),
                                                typeof(CUIScreenMenusNode),
                                                typeof(CUIImageMenusNode),
                                                typeof(CUIDoubleClickActionsNode),
                                                typeof(CUIPanelsNode),
                                                typeof(CUIPanelSeparatorNode),
                                                typeof(CUIRootRibbonPanelsNode),
                                                typeof(CUIRootRibbonTabsNode),
                                                typeof(CUIRootRibbonNode),
                                                typeof(CUIRibbonContextualTabStatesNode),
                                                typeof(CUIQATToolbarsNode)
                                            };

            System.Type objCurrentType = this.GetType();
            // IndexOf returns -1 when the type is absent, which is the only case where dragging is
            // permitted.
            int nIndexFound = System.Array.IndexOf(restrictedTypes as System.Type[], objCurrentType);
            if (nIndexFound < 0)
            {
                // not found
                return true;
            }

            return false; // start drag is not allowed on this type.
        }

        /// <summary>
        /// Moves movedItems inside container to the position named by insertionNode and
        /// insertAfter, then rebuilds this node's children in the container's new order. Returns
        /// this.Nodes in every case, including the no-op case.
        /// </summary>
        internal TreeNodeCollection reOrderingNodes(CollectionBase container, ArrayList movedItems, TreeNode insertionNode, bool insertAfter)
        {
            // Resolves the node that should follow the moved items. For example, with children A,
            // B, C and insertion after B, this is C; insertion after C gives null, meaning the
            // end.
            TreeNode nodeInsertion = CUITreeNode.getInsertionNode(insertionNode, insertAfter);

            // Moving items relative to one of themselves has no meaning, so the tree and data are
            // left untouched.
            if (nodeInsertion != null && movedItems.Contains(nodeInsertion.Tag))
            {
                return this.Nodes;
            }

            // BeginUpdate and EndUpdate bracket the move only for CustomizationCollection
            // containers; other CollectionBase containers are moved without them.
            if (container is CustomizationCollection)
            {
                ((CustomizationCollection)container).BeginUpdate();
            }

            // Source and destination are the same container, so this is a reorder within one
            // collection. A null reference element is passed when the items go to the end.
            mCUIFile.CustomizationSection.MoveItems(container, container,
                                                  nodeInsertion != null ? nodeInsertion.Tag as CustomizationElement : null
                                                  , movedItems);
            if (container is CustomizationCollection)
            {
                ((CustomizationCollection)container).EndUpdate();
            }

            // The data order is now authoritative; the tree nodes are detached and re-added to
            // match it.
            reOrderNode(container);

            return this.Nodes;
        }

        /// <summary>
        /// Clones a menu macro into cuiFile through CloneMenuMacro with false as its flag. When the
        /// result is a new object or belongs to a different group, image settings that are not
        /// valid bitmap resource ids are cleared on the copy.
        /// </summary>
        protected static MenuMacro cloneMenuMacro(CustomizationSection cuiFile, MenuMacro menuMacro)
        {
            MenuMacro mm = cuiFile.CloneMenuMacro(menuMacro, false);
            // If CloneMenuMacro returned the very same object with the same parent name, the macro
            // is returned unchanged and its images are not touched.
            if (mm.Parent.Name != menuMacro.Parent.Name || !System.Object.ReferenceEquals(mm, menuMacro))
            {
                // An empty image setting is skipped; only a non-empty value failing
                // BitmapCache.isValidResourceId is set to null. The large image gets the same
                // treatment below.
                if (!Util.IsEmpty(mm.macro.SmallImage))
                {
                    if (!BitmapCache.isValidResourceId(mm.macro.SmallImage))
                    {
                        mm.macro.SmallImage = null;
                    }
                }
                if (!Util.IsEmpty(mm.macro.LargeImage))
                {
                    if (!BitmapCache.isValidResourceId(mm.macro.LargeImage))
                    {
                        mm.macro.LargeImage = null;
                    }
                }
            }

            return mm;
        }

        /// Returns if lazy load is set or not
        internal bool IsLazyLoaded
        {
            get { return mLazyLoad; }
        }

        /// Look for a Node that is being expanded
        /// Then call exitLazyLoadMode so that lazy loading is turned off
        internal void OnBeforeExpand(TreeViewCancelEventArgs e)
        {
            // The e.Node comparison allows this to be called for any expand event; only the node
            // that is actually expanding leaves lazy mode.
            if (mLazyLoad && e.Node == this)
            {
                this.exitLazyLoadMode();
            }
        }

        /// Set the lazy load flag to be false
        /// clear the existing nodes and then
        /// re-populate the child nodes.
        internal void exitLazyLoadMode()
        {
            // Does nothing for nodes already populated, so repeated calls are cheap and will not
            // wipe real children.
            if (mLazyLoad)
            {
                // The flag is cleared before population, so any call back into exitLazyLoadMode
                // during PopulateChildNodes returns immediately instead of clearing the new
                // children.
                mLazyLoad = false;

                // clear existing label nodes.
                this.Nodes.Clear();

                // The wait cursor is shown while the derived PopulateChildNodes builds the
                // children, and set back to Default afterwards.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                // populate all childnodes
                this.PopulateChildNodes();

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
        }

        /// Create a lazy load node
        /// and add it to the collection as a child node
        internal void createLazyNode()
        {
            // The placeholder CUILabelTreeNode gives the node a child, so the tree shows an expand
            // box before the real children exist; exitLazyLoadMode clears it on first expand.
            CUILabelTreeNode thenewnode = new CUILabelTreeNode();
            this.Nodes.Add(thenewnode);
        }


        /// Used to populate child node(s) of a node on demand.
        /// By overriding this function, child node(s) should
        /// be created and children nodes of the node be populated.
        /// In general, most customized node would need to
        /// to override this function on demand.
        internal virtual void PopulateChildNodes()
        {
            // base implementation of this method does nothing.
            // to be implemented by derived classes.
        }

        /// <summary>
        /// With forceExitLazyMode false this is a plain call to PopulateChildNodes. With true it
        /// also takes every direct child out of lazy mode; deeper levels are reached only if those
        /// children populate further themselves. The foreach casts each child, so all children must
        /// be CUITreeNode instances.
        /// </summary>
        internal void PopulateChildNodes(bool forceExitLazyMode)
        {
            // In lazy mode, exitLazyLoadMode already calls PopulateChildNodes, so population is
            // not run a second time.
            if (forceExitLazyMode && mLazyLoad)
            {
                exitLazyLoadMode();
            }
            else
            {
                PopulateChildNodes();
            }

            // Runs after this node's own population, so the loop sees the newly built children
            // rather than the placeholder.
            if (forceExitLazyMode)
            {
                foreach (CUITreeNode node in Nodes)
                {
                    node.exitLazyLoadMode();
                }
            }
        }

        /// <summary>
        /// Discards all children and rebuilds them, with forced population of the direct children,
        /// then expands the node. Unlike exitLazyLoadMode, it works whether or not the node is in
        /// lazy mode.
        /// </summary>
        internal virtual void rePopulateChildNodes()
        {
            this.Nodes.Clear();
            this.PopulateChildNodes(true);
            this.Expand();
        }

        /// Delete a tree node (but do not delete sub-tree)
        public bool Delete()
        {
            // A read-only file refuses the deletion with false before OnDeleteElement is ever
            // called.
            if (mCUIFile.ReadOnly)
            {
                return false;
            }

            // OnDeleteElement is the derived hook that removes the underlying data. The base
            // version returns false, so a node type that does not override it is never deleted.
            if (OnDeleteElement())
            {
                if (Tag is ElementBase)
                {
                    ((ElementBase)Tag).SetIsModified();
                }
                // Lisp file entries need the Lisp collection of the menu group flagged in addition
                // to the element itself.
                if (NodeTypes.LispFile == mNodeType)
                {
                    mCUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.LispCollection);
                }

                // A top-level node has no parent and stays in the tree view's root collection even
                // though its data was deleted.
                if (Parent != null)
                {
                    Parent.Nodes.Remove(this);
                }

                return true;
            }
            return false;
        }

        /// <summary>
        /// Deletes the subtree bottom-up, then the node itself. The return value reports only this
        /// node's own deletion, not whether every descendant went away.
        /// </summary>
        public bool DeleteTree()
        {
            if (mCUIFile.ReadOnly)
            {
                return false;
            }

            // A successful child delete removes the child from Nodes, so the same index then
            // refers to the next child; only a failed delete advances the index. For example, with
            // children A, B, C where B refuses, A goes, B stays at index 0, index moves to 1, C
            // goes.
            int index = 0;
            while ((this as TreeNode).Nodes.Count > index)
            {
                if (!((CUITreeNode)(this as TreeNode).Nodes[index]).DeleteTree())
                {
                    index++;
                }
            }

            // Delete runs even if some children remained; whether this node may be deleted is left
            // to its own OnDeleteElement.
            return Delete();
        }

        /// Event handler for handling context menu "Find..." right-click
        ///
        protected void cm_Find(object sender, EventArgs e)
        {
            // Find and Replace both open the main form's find dialog on this tree; the boolean
            // selects replace mode.
            MainForm.mainTab.doFindReplace2(this.TreeView, false);
        }

        /// Event handler for handling context menu "Replace..." right-click
        ///
        protected void cm_Replace(object sender, EventArgs e)
        {
            MainForm.mainTab.doFindReplace2(this.TreeView, true);
        }

        protected void cm_LoadFileAsPartial(object sender, EventArgs e)
        {
            // Loading as a partial needs a file name on disk, so an unsaved file only triggers an
            // alert.
            if (mCUIFile.CUIFileName == null)
            {
                MainForm.ShowAlert(LocalResources.GetString("MSG_PleaseSaveCUIFirst"));
                return;
            }
            // This menu entry is offered only on the Transfer tab when the other side is the main
            // file; see OnShowContextMenu. The file is attached to the main file as a partial, and
            // the header is flagged so the change is saved.
            Document doc = Document.OpenFileForPartial(mCUIFile.CUIFileName, false);
            if (null != doc)
            {
                Document.MainCuiDoc.CUIFile.AddPartialMenu(doc.CUIFile);
                Document.MainCuiDoc.CUIFile.SetHeaderSectionIsModified();
            }
        }

        /// Helper function for adding context menu separators.
        /// If a item has already been added to the menu,
        /// a separator will be added to the menu
        /// otherwise, this functions call will be ignored.
        protected void addMenuItemSeparator(System.Windows.Forms.Menu cm)
        {
            // Prevents a separator from being the first entry: on an empty menu the call is
            // ignored. The text "-" is the WinForms convention for a separator item.
            if (0 < cm.MenuItems.Count)
            {
                cm.MenuItems.Add("-");
            }
        }

        /// Helper function for adding context menu items
        protected MenuItem addMenuItem(System.Windows.Forms.Menu cm,
            string resName, EventHandler handler, bool enable)
        {
            // resName is a resource key, resolved through LocalResources before the item is built.
            return addMenuItemEx(cm, LocalResources.GetString(resName), handler, enable);
        }

        /// <summary>
        /// Unlike addMenuItem, the text is used as given, with no resource lookup.
        /// </summary>
        protected MenuItem addMenuItemEx(System.Windows.Forms.Menu cm,
            string text, EventHandler handler, bool enable)
        {
            MenuItem mi = new MenuItem(text, handler);
            mi.Enabled = enable;
            cm.MenuItems.Add(mi);
            return mi;
        }

        protected MenuItem addMenuItem(System.Windows.Forms.Menu cm,
            string resName, EventHandler handler)
        {
            return addMenuItem(cm, resName, handler, true);
        }

        /// <summary>
        /// Edit entries are enabled only when IsEditEnable is true, which by default means the file
        /// is not read-only.
        /// </summary>
        protected MenuItem addEditMenuItem(System.Windows.Forms.Menu cm,
            string resName, EventHandler handler)
        {
            return addMenuItem(cm, resName, handler, IsEditEnable);
        }


        /// Helper function for adding context menu items
        /// (1) Rename
        /// (2) Delete
        /// No separator item is added before the above two items
        protected void addContextMenuRenameDeleteNoSeparator(ContextMenu cm,
                EventHandler ren, EventHandler del, bool useRemoveString)
        {
            // A null handler produces a disabled entry rather than no entry. useRemoveString only
            // picks the label for the delete entry.
            addMenuItem(cm, "CM_Rename", ren, ren != null && IsEditEnable);
            if (useRemoveString)
            {
                addMenuItem(cm, "CM_Remove_Command", del, del != null && IsEditEnable);
            }
            else
            {
                addMenuItem(cm, "CM_Delete", del, del != null && IsEditEnable);
            }
        }

        /// Helper function for adding context menu items
        /// (1) Separator
        /// (2) Rename
        /// (3) Delete
        protected void addContextMenuRenameDelete(ContextMenu cm,
                EventHandler ren, EventHandler del, bool useRemoveString)
        {
            addMenuItemSeparator(cm);
            addContextMenuRenameDeleteNoSeparator(cm, ren, del, useRemoveString);
        }

        /// Helper function for adding context menu items
        /// (1) Separator
        /// (2) "Find..."
        protected void addContextMenuFindReplace(ContextMenu cm)
        {
            // Find is always added and enabled. Replace is added only when the tree view's control
            // is hosted in a CustomizeTreeView, and is disabled for non-editable nodes.
            addMenuItemSeparator(cm);

            addMenuItem(cm, "CM_Find", new EventHandler(this.cm_Find));
            // Assumes the tree view is parented by a TreeViewControl whose own parent is the
            // hosting view.
            TreeViewControl ctrl = MSTreeView.Parent as TreeViewControl;
            Control ownerCtrl = ctrl.Parent;
            if (ownerCtrl is CustomizeTreeView)
            {
                addMenuItem(cm, "CM_Replace", new EventHandler(this.cm_Replace), IsEditEnable);
            }
        }

        /// <summary>
        /// Duplicate and Copy appear only for node types that may start a drag. Paste is always
        /// listed, enabled by IsPasteAllowed together with IsEditEnable.
        /// </summary>
        protected void addContextMenuDuplicateCopyPaste(ContextMenu cm)
        {
            addMenuItemSeparator(cm);

            // Duplicate additionally requires an editable node, while Copy does not.
            if (IsStartDragAllowed())
            {
                addMenuItem(cm, "CM_Duplicate", new EventHandler(this.cm_Duplicate_Click), IsEditEnable);
                addMenuItem(cm, "CM_Copy", new EventHandler(this.cm_Copy_Click));
            }
            addMenuItem(cm, "CM_Paste", new EventHandler(this.cm_Paste_Click), IsPasteAllowed() && IsEditEnable);
        }

        /// <summary>
        /// Checks that every non-null entry of the shared copy buffer could be pasted here, and
        /// that the node is editable. Command list entries need a non-Stop entry for this node's
        /// exact type in mAllowedCommandListDropTypes. Copied objects of other types need their
        /// exact type listed in this node's payload table, whatever its DropType. An empty buffer
        /// passes the item checks.
        /// </summary>
        internal virtual bool IsPasteAllowed() {
        	bool validCopiedNodes = true;
        	foreach(object node in MainForm.mainTab.mCopiedItems)
        	{
        		if(node != null)
        		{
        			// Command list entries are judged by the target node's type alone; the entry's
        			// own content is not inspected here, unlike OnCommandListDragOver.
        			if(node is CommandListEntry)
        			{
        				Type tNode = this.GetType();
				        bool isFound = false;
				        foreach (DropPlayloadType dropType in mAllowedCommandListDropTypes)
				        {
				            if (dropType != null && tNode == dropType.NodeType &&
				                AllowedDropType.Stop != dropType.DropType)
				            {
				                isFound = true;
				                break;
				            }
				        }
				        if(isFound == false)
				        {
        					validCopiedNodes = false;
        					break;
        				}
        			} else
        			{
        				// Matching uses the copied object's exact type with no base-type walk,
        				// unlike OnDragOver.
        				Type tsNodesa = node.GetType();
				        DropPlayloadType[] arrDropPlayloadTypes = GetAllowedDragDropPayLoadTypes();
				        if (arrDropPlayloadTypes != null)
				        {
				            bool isFound = false;
				            foreach (DropPlayloadType dropType in arrDropPlayloadTypes)
				            {
				                if (dropType.NodeType == tsNodesa)
				                {
				                	isFound = true;
				                    break;
				                }
				            }
				            if(isFound == false)
				            {
				            	validCopiedNodes = false;
    							break;
				            }
				        } else
				        {
				        	validCopiedNodes = false;
    						break;
				        }
        			}
        		}
        	}

            // Editability is required even when all copied items fit.
            return validCopiedNodes && IsEditEnable;
        }

        /// <summary>
        /// Copy availability follows the drag rule exactly.
        /// </summary>
        internal bool IsCopyAllowed()
        {
            return IsStartDragAllowed();
        }

        /// <summary>
        /// Duplicate also changes data, so it additionally requires an editable node.
        /// </summary>
        internal bool IsDuplicateAllowed()
        {
            return IsStartDragAllowed() && IsEditEnable;
        }

        /// <summary>
        /// Duplicate also replaces the shared copy buffer with the current ordered selection, so a
        /// later Paste reuses the duplicated items.
        /// </summary>
        internal void cm_Duplicate_Click(object sender, EventArgs e)
        {
            MainForm.mainTab.mCopiedItems.Clear();
            MainForm.mainTab.mCopiedItems.AddRange(MSTreeView.GetOrderedSelection());
            MSTreeView.duplicateTreeNode(MainForm.mainTab.mCopiedItems);
        }

        /// <summary>
        /// The buffer lives on MainForm.mainTab, so items copied from one node can be pasted onto
        /// any other node.
        /// </summary>
        internal void cm_Copy_Click(object sender, EventArgs e)
        {
            MainForm.mainTab.mCopiedItems.Clear();
            MainForm.mainTab.mCopiedItems.AddRange(MSTreeView.GetOrderedSelection());
        }
        /// <summary>
        /// Pastes onto this node itself; subclasses may override to paste beside it instead through
        /// DoPaste with bOnParent true.
        /// </summary>
        internal virtual void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, false);
        }
        
        /// <summary>
        /// The first buffered item decides the path, and an empty buffer does nothing. With
        /// bOnParent true, tree nodes are pasted into CUIParent with this node as the reference
        /// position instead of into this node.
        /// </summary>
        protected void DoPaste(object sender, EventArgs e, bool bOnParent)
        {
            if (0 == MainForm.mainTab.mCopiedItems.Count)
            {
                return;
            }

            // The foreach casts every buffered item to CommandListEntry, so this path expects a
            // buffer holding only command list entries.
            if (MainForm.mainTab.mCopiedItems[0] is CommandListEntry)
            {
                CommandList lstCopiedCmds = new CommandList();

                foreach (CommandListEntry cle in MainForm.mainTab.mCopiedItems)
                {
                    lstCopiedCmds.Add(cle);
                }

                // The entries are rebuilt into a CommandList so that the same code as a
                // drag-and-drop of commands handles the paste.
                MSTreeView.DropCommandEntries(this, lstCopiedCmds);
            }

            if (MainForm.mainTab.mCopiedItems[0] is CUITreeNode)
            {
                if (bOnParent)
                {
                    MSTreeView.pasteTreeNode(CUIParent, MainForm.mainTab.mCopiedItems, this);
                }
                else
                {
                    MSTreeView.pasteTreeNode(MainForm.mainTab.mCopiedItems, this);
                }
            }
        }

        /// By overriding this method, the class would handle the deletion
        /// operation based on the attribute settings of the current node.
        /// This method should return true after proper deletion has been
        /// performed. If no delete should be performed, this should return
        /// false.
        protected virtual bool OnDeleteElement()
        {
            return false;
        }

        /// <summary>
        /// A node is deletable only if all its children are, its class overrides OnDeleteElement,
        /// and its file is neither read-only nor the enterprise file. Children are checked first,
        /// so one child without an override makes the whole subtree undeletable.
        /// </summary>
        internal virtual bool IsDeleteable()
        {
            // GetMethod with NonPublic and Instance finds the protected virtual on the runtime
            // type. DeclaringType is the most derived class that overrides it, so it equals
            // CUITreeNode only when no override exists.
            System.Reflection.MethodInfo mi = this.GetType().GetMethod("OnDeleteElement",
                System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            foreach (CUITreeNode child in this.Nodes)
            {
                if (!child.IsDeleteable())
                    return false;
            }
            if (mi.DeclaringType != typeof(CUITreeNode) && !mCUIFile.ReadOnly)
            {
                if (mCUIFile == Document.EnterpriseCUIFile)
                {
                    return false;
                }
                return true;
            }
            else
            {
                return false;
            }
        }

        internal virtual bool IsRenameable()
        {
            // Same reflection test as IsDeleteable, applied to setNewName; children are not
            // consulted, and enterprise or read-only files block renaming.
            System.Reflection.MethodInfo mi = this.GetType().GetMethod("setNewName",
                System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
            if (mi.DeclaringType != typeof(CUITreeNode) && !mCUIFile.ReadOnly && mCUIFile != Document.EnterpriseCUIFile)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// The flags passed to RemoveSelectedNodes depend on the type of the tree's selected node,
        /// not on this node. Menu containers pass (true, false); menu, toolbar and panel items and
        /// Lisp files pass (false, true); everything else passes (false, false).
        /// </summary>
        protected virtual void cm_Remove_Click(object sender, EventArgs e)
        {
            if (MSTreeView.SelectedNode is CUIMenuNode ||
                    MSTreeView.SelectedNode is CUIMenusNode ||
                    MSTreeView.SelectedNode is CUISubMenuNode)
            {
                // select all children node
                MSTreeView.RemoveSelectedNodes(true, false);
            }
            else if (MSTreeView.SelectedNode is CUIMenuItemNode ||
                    MSTreeView.SelectedNode is CUIToolbarItemNode ||
                    MSTreeView.SelectedNode is CUIPanelItemNode ||
                    MSTreeView.SelectedNode is CUILispFileNode)
            {
                // don't select all children node
                MSTreeView.RemoveSelectedNodes(false, true);
            }
            else
            {
                // don't select all children node
                MSTreeView.RemoveSelectedNodes(false, false);
            }
        }

        /// <summary>
        /// Returns this node or its nearest ancestor assignable to ancestorType, or null at the
        /// root. IsAssignableFrom lets subclasses of ancestorType match.
        /// </summary>
        protected TreeNode GetAncestorOfType(System.Type ancestorType)
        {
            TreeNode node = this;
            while (node != null)
            {
                if (ancestorType.IsAssignableFrom(node.GetType()))
                {
                    break;
                }
                node = node.Parent;
            }

            return node;
        }

        protected virtual void cm_NewMenu_Click(object sender, EventArgs e)
        {
            // A new menu is made a shortcut menu when the clicked node sits anywhere under the
            // shortcut menus container.
            OnNewMenu(GetAncestorOfType(typeof(CUIShortcutMenusNode)) != null);
        }

        /// <summary>
        /// Searches only the direct children and returns the first whose type is assignable to
        /// nodeType, or null. Each child is cast, so all children must be CUITreeNode instances.
        /// </summary>
        protected CUITreeNode FindNodeOfType(System.Type nodeType, TreeNodeCollection nodes)
        {
            foreach (CUITreeNode child in nodes)
            {
                if (nodeType.IsAssignableFrom(child.GetType()))
                {
                    return child;
                }
            }

            return null;
        }

        protected CUITreeNode GetMenusNode()
        {
            // Both menu containers are located as siblings of the node tagged with the menu
            // group's PopMenus collection; that node's own collection is searched, including the
            // node itself.
            TreeNode menusNode = MSTreeView.FindTreeNodeTag(CUIFile.MenuGroup.PopMenus);

            TreeNodeCollection enumerator = null;
            // A root node has no Parent, so its siblings are the tree view's root collection.
            if (menusNode.Parent == null)
            {
                enumerator = menusNode.TreeView.Nodes;
            }
            else
            {
                enumerator = menusNode.Parent.Nodes;
            }

            return (CUIMenusNode)FindNodeOfType(typeof(CUIMenusNode), enumerator);
        }

        protected CUITreeNode GetShortcutMenusNode()
        {
            TreeNode menusNode = MSTreeView.FindTreeNodeTag(CUIFile.MenuGroup.PopMenus);

            TreeNodeCollection enumerator = null;
            if (menusNode.Parent == null)
            {
                enumerator = menusNode.TreeView.Nodes;
            }
            else
            {
                enumerator = menusNode.Parent.Nodes;
            }

            return (CUIShortcutMenusNode)FindNodeOfType(typeof(CUIShortcutMenusNode), enumerator);
        }

        /// <summary>
        /// The container nodes are found by the data collection in their Tag. The direct casts
        /// throw InvalidCastException if a node of another type carries that tag; a null result
        /// passes through.
        /// </summary>
        protected CUITreeNode GetToolbarsNode()
        {
            return (CUIToolbarsNode)MSTreeView.FindTreeNodeTag(
                CUIFile.MenuGroup.Toolbars);
        }

        protected CUITreeNode GetQATToolbarsNode()
        {
            // Unlike the other lookups, an as-cast is used, so a node of another type yields null
            // rather than an exception.
            return (MSTreeView.FindTreeNodeTag(CUIFile.MenuGroup.QuickAccessToolbars) as CUIQATToolbarsNode);
        }

        protected CUITreeNode GetPanelsNode()
        {
            return (CUIPanelsNode)MSTreeView.FindTreeNodeTag(
                CUIFile.MenuGroup.DashboardPanelSet.Panels);
        }

        protected CUITreeNode GetRibbonPanelsNode()
        {
            return (CUIRootRibbonPanelsNode)MSTreeView.FindTreeNodeTag(
                CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources);
        }

        protected CUITreeNode GetRibbonTabsNode()
        {
            return (CUIRootRibbonTabsNode)MSTreeView.FindTreeNodeTag(
                CUIFile.MenuGroup.RibbonRoot.RibbonTabSources);
        }

        protected CUITreeNode GetDoubleClickActionsNode()
        {
            return (CUIDoubleClickActionsNode)MSTreeView.FindTreeNodeTag(
                CUIFile.MenuGroup.DoubleClickActions);
        }

        /// <summary>
        /// Creates a shortcut or standard pop menu, appends its node to the matching container and
        /// starts renaming it. If the data creation returns null, the tree is left unchanged.
        /// </summary>
        protected void OnNewMenu(bool shortcut)
        {
            CustomizationSection cui = CUIFile;
            CUITreeNode parent;
            CUIMenuNode newMenuNode = null;

            if (shortcut)
            {
                parent = GetShortcutMenusNode();
                // The container leaves lazy mode before the node is added, because
                // exitLazyLoadMode clears Nodes and a later expansion would otherwise drop the new
                // node.
                parent.exitLazyLoadMode();

                PopMenu newMenu = cui.CreateShortcutMenu();
                if (null == newMenu)
                {
                    return;
                }

                newMenuNode = new CUIShortcutMenuNode(newMenu, cui);
            }
            else
            {
                parent = GetMenusNode();
                parent.exitLazyLoadMode();

                PopMenu newMenu = cui.CreatePopMenu(true);
                if (null == newMenu)
                {
                    return;
                }
                // Only standard menus are added to the workspaces; the shortcut menu branch skips
                // this.
                addToWorkspaces(newMenu);
                newMenuNode = new CUIMenuNode(newMenu, cui, null);
            }

            parent.Expand();
            TreeNodeCollection enumerator = parent.Nodes;
            // Passing the last child appends the new node. For example, with three children the
            // last has index 2, so insertAfterNode inserts at index 3; with none it inserts at 0.
            insertAfterNode(enumerator, newMenuNode, enumerator.Count == 0 ? null :
                enumerator[enumerator.Count - 1]);
            newMenuNode.EnsureVisible();
            this.startLabelEdit(newMenuNode);
        }

        /// <summary>
        /// createNewToolbar(false) makes a visible toolbar, which is also added to every workspace.
        /// </summary>
        protected void cm_NewToolbar_Click(object sender, EventArgs e)
        {
            CUIToolbarNode newToolbarNode = createNewToolbar(false);
            newToolbarNode.EnsureVisible();
            this.startLabelEdit(newToolbarNode);
        }

        protected void cm_NewQATToolbar_Click(object sender, EventArgs e)
        {
            CUIQATToolbarNode newQATToolbarNode = createNewQATToolbar(false);
            newQATToolbarNode.EnsureVisible();
            this.startLabelEdit(newQATToolbarNode);
        }

        protected void cm_NewPanel_Click(object sender, EventArgs e)
        {
            CUIPanelNode newPanelNode = createNewPanel();
            newPanelNode.EnsureVisible();
            // The new panel node is populated immediately, before renaming starts.
            newPanelNode.PopulateChildNodes();
            this.startLabelEdit(newPanelNode);
        }

        /// <summary>
        /// Shown for toolbar and dashboard panel nodes. After confirmation it copies the current
        /// selection into the shared buffer and pastes it into the Ribbon Panels node of the tree
        /// that displays this file. Any other node type returns before the dialog.
        /// </summary>
        protected void cm_CopyToRibbonPanels_Click(object sender, EventArgs e)
        {
            // Only a dialog result equal to target continues. Any other result returns before the
            // shared copy buffer is touched.
            int target = 6;
            int res = 0;
            if (this.NodeType == NodeTypes.ToolBar)
            {
                // The dialog text placeholder InterfaceElements receives the localized name of the
                // element kind being copied.
                Dictionary<string, string> expandedContentVariables = new Dictionary<string, string>();
                expandedContentVariables.Add("InterfaceElements", LocalAPIResources.GetString("TaskDialog_Toolbar")); 
                TaskDialog td = TaskDialog.CreateFromFile(Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.Source(), Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.CustomizationComfirmCopytoRibbonPanels, expandedContentVariables);
                
                res = td.Show(MainForm.mainTab.Handle);
            }
            else if (this.NodeType == NodeTypes.Panel)
            {
                Dictionary<string, string> expandedContentVariables = new Dictionary<string, string>();
                expandedContentVariables.Add("InterfaceElements", LocalAPIResources.GetString("TaskDialog_DashboardPanel"));
                TaskDialog td = TaskDialog.CreateFromFile(Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.Source(), Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.CustomizationComfirmCopytoRibbonPanels, expandedContentVariables);
                
                res = td.Show(MainForm.mainTab.Handle);
            }
            else
            {
                return;
            }

            if (res != target)
            {
                return;
            }

            // Like Copy, this overwrites the shared buffer, and it does so even when no Ribbon
            // Panels node is found later.
            MainForm.mainTab.mCopiedItems.Clear();
            MainForm.mainTab.mCopiedItems.AddRange(MSTreeView.GetOrderedSelection());

            if (MainForm.mainTab.mCopiedItems.Count == 0)
            {
                return;
            }

            // find the ribbon panels node
            MainForm mainForm = MainForm.mainTab;
            // The tree to paste into depends on the active tab. The Customize tab uses the
            // customize tree; the Transfer tab uses whichever side shows this node's file as its
            // main file, else the right side. Any other tab ends here.
            MainForm.TabPageIndex tabIndex = mainForm.SelectedTab;
            TreeViewControl TVControl = null;
            if (tabIndex == MainForm.TabPageIndex.CustomizeTab)
            {
                CustomizeTreeView cstmTreeView = mainForm.TheCustomizeTreeView;
                if (cstmTreeView == null)
                {
                    return;
                }
                TVControl = cstmTreeView.TreeViewControl;
            }
            else if (tabIndex == MainForm.TabPageIndex.TransferTab)
            {
                TransferTreeView transTreeView;
                if (CUIFile == mainForm.getLeftTransferTreeView.MainCUIFile)
                {
                    transTreeView = mainForm.getLeftTransferTreeView;
                }
                else
                {
                    transTreeView = mainForm.getRightTransferTreeView;
                }
                if (transTreeView == null)
                {
                    return;
                }
                TVControl = transTreeView.TreeViewControl;
            }
            if (TVControl == null)
            {
                return;
            }
            MultiSelectTreeview msTreeview = TVControl.TreeView;
            if(msTreeview == null)
            {
                return;
            }
            CUITreeNode pastetreeNode = null;
            // walk the tree to find the ribbon panels node of the first root node
            if (tabIndex == MainForm.TabPageIndex.CustomizeTab)
            {
                if (msTreeview.Nodes.Count == 0)
                {
                    return;
                }
                // On the Customize tab the first root must be the main file node. Its Ribbon Root
                // child is located by its localized label text and taken out of lazy mode, so that
                // its Ribbon Panels child exists to be found.
                CUIMainCUIFileNode mainCuiFileNode = msTreeview.Nodes[0] as CUIMainCUIFileNode;
                if (mainCuiFileNode == null)
                {
                    return;
                }
                foreach (TreeNode RibbonRootNode in mainCuiFileNode.Nodes)
                {
                    if (RibbonRootNode.Text == LocalResources.GetString("TV_RibbonRoot"))
                    {
                        (RibbonRootNode as CUITreeNode).exitLazyLoadMode();
                        foreach (TreeNode RibbonPanelsNode in RibbonRootNode.Nodes)
                        {
                            if (RibbonPanelsNode.Text == LocalResources.GetString("TV_RibbonPanels"))
                            {
                                pastetreeNode = RibbonPanelsNode as CUITreeNode;
                                break;
                            }
                        }

                        break;
                    }
                }
            }
            else if (tabIndex == MainForm.TabPageIndex.TransferTab)
            {
                // On the Transfer tab the roots are searched directly. Each root visited is taken
                // out of lazy mode before its label is compared, including those that do not
                // match.
                foreach (TreeNode RibbonRootNode in msTreeview.Nodes)
                {
                    (RibbonRootNode as CUITreeNode).exitLazyLoadMode();
                    if (RibbonRootNode.Text == LocalResources.GetString("TV_RibbonRoot"))
                    {
                        foreach (TreeNode RibbonPanelsNode in RibbonRootNode.Nodes)
                        {
                            if (RibbonPanelsNode.Text == LocalResources.GetString("TV_RibbonPanels"))
                            {
                                pastetreeNode = RibbonPanelsNode as CUITreeNode;
                                break;
                            }
                        }

                        break;
                    }

                }
            }
            
            // Nothing is pasted when the Ribbon Panels node was not found.
            if (pastetreeNode != null)
            {
                msTreeview.pasteTreeNode(MainForm.mainTab.mCopiedItems, pastetreeNode);
            }
        }

        internal CUIPanelNode createNewPanel()
        {
            // Both this node and the panels container leave lazy mode before anything is added, so
            // the new node cannot be wiped by a later population.
            exitLazyLoadMode();

            CUITreeNode parent = GetPanelsNode();

            parent.exitLazyLoadMode();

            // The new Panel is constructed on the panel set held by the panels container node.
            Panel panel = new Panel(((CUIPanelsNode)parent).PanelSet);
            if (null == panel)
            {
                return null;
            }
            ToolPanel toolPanel = new ToolPanel(mCUIFile.MenuGroup);
            // A ToolPanel is created in this file's menu group and a ToolPanelRef is constructed
            // over it and the panel with the default position. The reference is not kept in a
            // variable here.
            new ToolPanelRef(toolPanel, panel, PanelPosition.Default);

            addToWorkspaces(panel);
            CUIPanelNode panelNode = new CUIPanelNode(panel, CUIFile);
            TreeNodeCollection enumerator = parent.Nodes;
            insertAfterNode(enumerator, panelNode, enumerator.Count == 0 ? null :
                enumerator[enumerator.Count - 1]);
            return panelNode;
        }

        /// <summary>
        /// With hide true the toolbar is created hidden and kept out of the workspaces;
        /// addToolbarFlyout uses such toolbars as flyout targets. Either way its node is appended
        /// to the toolbars container.
        /// </summary>
        internal CUIToolbarNode createNewToolbar(bool hide)
        {
            CustomizationSection cui = CUIFile;
            CUITreeNode parent = GetToolbarsNode();

            parent.exitLazyLoadMode();

            Toolbar toolbar = new Toolbar(cui.MenuGroup);
            // Visibility is fixed from hide before the workspace step, which is skipped for hidden
            // toolbars.
            toolbar.ToolbarVisible = (hide ? ToolbarVisible.Hide : ToolbarVisible.Show);

            if (null == toolbar)
            {
                return null;
            }
            if (!hide)
                addToWorkspaces(toolbar);

            CUIToolbarNode toolbarNode = new CUIToolbarNode(toolbar, cui);
            TreeNodeCollection enumerator = parent.Nodes;
            insertAfterNode(enumerator, toolbarNode, enumerator.Count == 0 ? null :
                enumerator[enumerator.Count - 1]);
            return toolbarNode;
        }

        /// <summary>
        /// Creates a new quick access toolbar seeded with the standard commands found on the
        /// current QAT, appends its node to the QAT container and populates it.
        /// </summary>
        internal CUIQATToolbarNode createNewQATToolbar(bool hide)
        {
            CustomizationSection cui = CUIFile;
            CUITreeNode parent = GetQATToolbarsNode();
            parent.exitLazyLoadMode();    
            QuickAccessToolbar qatToolbar = new QuickAccessToolbar(cui.MenuGroup);

            if (null == qatToolbar)
            {
                return null;
            }
            // NonZeroDocQAT supplies the current QAT items used as the seed; null entries are
            // skipped.
            System.Collections.ObjectModel.Collection<Autodesk.Windows.RibbonItem> qatItems = Autodesk.AutoCAD.Internal.Windows.RibbonContent.NonZeroDocQAT;
            foreach (Autodesk.Windows.RibbonItem item in qatItems)
            {
                if (item != null)
                {
                    // The id must match a whole entry of a space-separated list. Only ids in that
                    // list are copied, so custom commands on the current toolbar are not copied.
                    if (Array.IndexOf("AcQATNew AcQATOpen AcQATSave AcQATUndo AcQATRedo AcQATPlot".Split(' '), item.Id) >= 0)  // do not add custom QAT commands
                    {
                    // Each copied entry becomes a QuickAccessToolbarStandardItem carrying only the
                    // Id and Text of the current item.
                    QuickAccessToolbarStandardItem qatItem = new QuickAccessToolbarStandardItem(qatToolbar);
                    qatItem.Id = item.Id;
                        qatItem.Text = item.Text;
                    qatToolbar.RibbonItems.Add(qatItem);
                }
            }
            }

            CUIQATToolbarNode qatToolbarNode = new CUIQATToolbarNode(qatToolbar, cui);
            TreeNodeCollection enumerator = parent.Nodes;
            insertAfterNode(enumerator, qatToolbarNode, enumerator.Count == 0 ? null :
                enumerator[enumerator.Count - 1]);
            qatToolbarNode.PopulateChildNodes(); // populate items so other CAD products are updated as well
            return qatToolbarNode;
        }

        /// <summary>
        /// pmNode may stand for a PopMenu or for a PopMenuRef to a submenu. For a reference, the
        /// referenced PopMenu is fetched by MenuReference so the new submenu goes into the real
        /// menu.
        /// </summary>
        protected void addSubMenu(CUITreeNode pmNode, TreeNode insertAfter)
        {
            CustomizationSection cui = this.CUIFile;
            PopMenu pm = pmNode.Tag as PopMenu;
            PopMenuRef pmRef = pmNode.Tag as PopMenuRef;

            if (pmRef != null)
            {
                pm = mCUIFile.getPopMenu(pmRef.MenuReference);
            }

            PopMenu newSubMenu = cui.CreatePopMenu(false);
            // The data position is that of the item shown after insertAfter. When insertAfter is
            // null or the last child, the tag is null.
            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
            int insertionIndex = pm.PopMenuItems.IndexOf(insertionNodeTag as PopMenuItemBase);
            pmRef = new PopMenuRef(newSubMenu, pm, insertionIndex);
            CUISubMenuNode child = new CUISubMenuNode(pmRef, cui);
            child.Text = newSubMenu.Name;
            // In the tree, a null insertAfter puts the new submenu node first among pmNode's
            // children.
            insertAfterNode(pmNode.Nodes, child, insertAfter);
            child.EnsureVisible();
            this.startLabelEdit(child);
        }

        /// <summary>
        /// Renaming goes through label editing; afterLabelEdit validates the name and applies it
        /// through setNewName.
        /// </summary>
        internal virtual void cm_Rename_Click(object sender, EventArgs e)
        {
            this.startLabelEdit(this);
        }

        /// Derived class would override this function to
        /// plugin context menu entries.
        protected virtual void addContextMenuItems(ContextMenu cm)
        {
            // base implementation of this method does nothing.
            // to be implemented by derived classes.
        }


        /// Override this method and return true or false,
        /// allowing or disallowing a context menu to be
        /// displayed when right-clicking on a tree node.
        protected virtual bool EnableContextMenu
        {
            get { return true; } // enable context menu
        }
        
        /// On context menu context menu items of a treenode.
        /// Menu items may be added through method
        /// addContextMenuItems, which has empty implementation and has
        /// to be overridden by derived classes accordingly.
        public virtual void OnShowContextMenu(Point loc)
        {
            // Derived types can suppress the menu entirely through EnableContextMenu.
            if (!EnableContextMenu)
            {
                // no context menu
                return;
            }

            // While the tree is being filled from the workspace customization feature, the menu
            // offers only the entry that ends that mode.
            if (MSTreeView.OverrideContextMenu)
            {
                ContextMenu thisMenu = new ContextMenu();
                addEditMenuItem(thisMenu, "CM_ExitPopulateWorkspace", new EventHandler(this.cm_ExitWorkspaceMode));
                thisMenu.Show(TreeView, loc);
                return;
            }

            ContextMenu cm = new ContextMenu();
            MainForm mf = MainForm.mainTab;
            // On the Transfer tab, a file that is not the main file can be loaded as a partial of
            // it, offered only when the other transfer side shows the main file.
            if (mf != null && mf.SelectedTab == MainForm.TabPageIndex.TransferTab && Document.MainCuiDoc != null && mCUIFile != Document.MainCuiDoc.CUIFile)
            {
                if ((mf.TransferLeftMainCUIFile == mCUIFile && Document.MainCuiDoc.CUIFile == mf.TransferRightMainCUIFile) ||
                    (mf.TransferRightMainCUIFile == mCUIFile && Document.MainCuiDoc.CUIFile == mf.TransferLeftMainCUIFile))
                {
                    addMenuItem(cm, "CM_LoadFileAsPartial", new EventHandler(cm_LoadFileAsPartial));
                }
            }

            // Derived entries come first, and Find and Replace are always appended last with their
            // own separator.
            this.addContextMenuItems(cm);
            this.addContextMenuFindReplace(cm);

            cm.Show(TreeView, loc);
        }

        /// Event Handler for exiting Workspace dialog from MainForm
        /// The MainForm is suspending context menu display when the
        /// treenodes are being populated with content from Workspace
        /// dialog customization feature.
        public void cm_ExitWorkspaceMode(object sender, EventArgs e)
        {
            MainForm mf = MainForm.mainTab;
            if (mf != null)
            {
                mf.PopuplateWorkspaceModeDone();
            }
        }

        /// <summary>
        /// After confirmation, reloads the quick properties object types from the file of the same
        /// name under UserDataCache\Support beside the executable. Those types replace this file's
        /// quick properties types, and the properties view is refreshed.
        /// </summary>
        protected void cm_QPRestoreDefault_Click(object sender, EventArgs e)
        {
            TaskDialog td = TaskDialog.CreateFromFile(Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.Source(), Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.QPRestoreDefault);
            td.Callback = QPRestoreDefaultTDCallback;

            int res = td.Show(MainForm.mainTab.Handle);
            // Any other dialog result leaves the current settings unchanged.
            if (res == Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.QPRestoreDefault_RestorQPeSettingsButon)
            {
                //search the Support folder for the relative file and replace the data with data from original file.

                string pathOfOriginalRolloverCUI = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\UserDataCache\\Support\\" + Path.GetFileName(CUIFile.CUIFileName);
                // The original file is loaded as a separate CustomizationSection. For example, if
                // this file is custom.cuix, the path is the executable's folder plus
                // \UserDataCache\Support\custom.cuix.
                CustomizationSection cui = new CustomizationSection(pathOfOriginalRolloverCUI);

                CloneObjectTypes(cui.MenuGroup.QuickPropertiesObjectTypes, CUIFile.MenuGroup.QuickPropertiesObjectTypes);

                MainForm.mainTab.DisplayGeneralProperties();
            }
        }

        /// <summary>
        /// Keeps the keep-custom button enabled only while the dialog's verification box is
        /// unchecked. Returns false for every notification.
        /// </summary>
        private bool QPRestoreDefaultTDCallback(ActiveTaskDialog taskDialog, TaskDialogCallbackArgs args, object mpCallbackData)
        {
            if (args.Notification == TaskDialogNotification.VerificationClicked)
            {
                taskDialog.EnableButton(QuadatorTaskDialogs.QPRestoreDefault_KeepQPCustomButon, !args.VerificationFlagChecked);
            }
            return false;
        }

        /// <summary>
        /// Same flow as cm_QPRestoreDefault_Click, but for the rollover tooltip object types.
        /// </summary>
        protected void cm_RollOverRestoreDefault_Click(object sender, EventArgs e)
        {
            TaskDialog td = TaskDialog.CreateFromFile(Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.Source(), Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.RollOverRestoreDefault);
            td.Callback = RollOverRestoreDefaultTDCallback;

            int res = td.Show(MainForm.mainTab.Handle);
            // Only result 1001 performs the restore.
            if (1001 == res)
            {
                //search the Support folder for the relative file and replace the data with data from original file.

                string pathOfOriginalRolloverCUI = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\\UserDataCache\\Support\\"+ Path.GetFileName(CUIFile.CUIFileName);
                CustomizationSection cui = new CustomizationSection(pathOfOriginalRolloverCUI);

                CloneObjectTypes(cui.MenuGroup.RolloverTooltipObjectTypes, CUIFile.MenuGroup.RolloverTooltipObjectTypes);

                MainForm.mainTab.DisplayGeneralProperties();
            }
        }

        /// <summary>
        /// Mirrors QPRestoreDefaultTDCallback for the rollover dialog's keep-custom button.
        /// </summary>
        private bool RollOverRestoreDefaultTDCallback(ActiveTaskDialog taskDialog, TaskDialogCallbackArgs args, object mpCallbackData)
        {
            if (args.Notification == TaskDialogNotification.VerificationClicked)
            {
                taskDialog.EnableButton(QuadatorTaskDialogs.RollOverRestoreDefault_KeepCustomButon, !args.VerificationFlagChecked);
            }
            return false;
        }

        /// <summary>
        /// Synchronizes the two object type lists of this file's menu group in either direction.
        /// Result 1001 copies rollover tooltip types into quick properties; 1002 copies quick
        /// properties into rollover tooltips. Any other result changes nothing.
        /// </summary>
        protected void cm_QPSyncQuickProps_Click(object sender, EventArgs e)
        {
            MenuGroup mg = CUIFile.MenuGroup;

            TaskDialog td = TaskDialog.CreateFromFile(Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.Source(), Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.QPSyncWithTooptip);
            int res = td.Show(MainForm.mainTab.Handle);
            if (res == 1001)
            {
                mg.QuickPropertiesObjectTypes.Clear();
                CloneObjectTypes(mg.RolloverTooltipObjectTypes, mg.QuickPropertiesObjectTypes);
                MainForm.mainTab.DisplayGeneralProperties();
            }
            else if (res == 1002)
            {
                mg.RolloverTooltipObjectTypes.Clear();
                CloneObjectTypes(mg.QuickPropertiesObjectTypes, mg.RolloverTooltipObjectTypes);
                MainForm.mainTab.DisplayGeneralProperties();
            }
        }

        /// <summary>
        /// Replaces the target list with clones of every source entry, then refreshes dependent
        /// views. The refresh runs after the copy so the views read the new content.
        /// </summary>
        protected void CloneObjectTypes(ObjectTypeCollection sourceCollection, ObjectTypeCollection targetCollection)
        {
            targetCollection.Clear();
            foreach (ObjectType ot in sourceCollection)
            {
                targetCollection.Clone(ot, null);
            }            

            // The target's own kind decides which list is reset in every loaded file: rollover
            // tooltips or quick properties.
            bool bIsRolloverTooltip = targetCollection.IsRooloverTooltip;

            MainForm.mainTab.resetAllLoadedCUIsObjectTypeList(bIsRolloverTooltip);

            MainForm.mainTab.updateObjectTypeCollectionTreeForOverrides(targetCollection);

            MainForm.mainTab.UpdateObjectTypesView();
        }

        /// <summary>
        /// Adds a new ribbon panel source with one row and a slideout separator, then starts
        /// renaming it. mSetTitleToo asks the panel node to apply the edited name to its title as
        /// well.
        /// </summary>
        protected void cm_NewRibbonPanel_Click(object sender, EventArgs e)
        {
            exitLazyLoadMode();

            // When the Ribbon Panels container cannot be found by its tag, this node is used if it
            // is that container; otherwise nothing happens.
            CUITreeNode parent = GetRibbonPanelsNode();
            if (null == parent)
            {
                parent = this as CUIRootRibbonPanelsNode;
            }
            if (null == parent)
            {
                return;
            }

            CUIRibbonPanelSourceNode newPanelNode = ((CUIRootRibbonPanelsNode)parent).CreateNewRibbonSourcePanel();
            if (null != newPanelNode)
            {
                newPanelNode.EnsureVisible();
                // The row is created before the separator, so in the tree the row comes first and
                // the separator is appended after it.
                CUIRibbonRowNode newRowNode = newPanelNode.CreateNewRibbonRow();
                newRowNode.EnsureVisible();
                // The RibbonPanelBreak is added to the panel source's items, and its node is
                // attached directly to the new panel node.
                RibbonPanelBreak item = new RibbonPanelBreak(newPanelNode.PanelSource);
                newPanelNode.PanelSource.Items.Add(item);
                CUIRibbonPanelSlideoutSeparatorNode ChildItem = new CUIRibbonPanelSlideoutSeparatorNode(item, CUIFile);
                newPanelNode.Nodes.Add(ChildItem);
                ChildItem.EnsureVisible();

                newPanelNode.mSetTitleToo = true;

                this.startLabelEdit(newPanelNode);
            }
        }

        /// <summary>
        /// Fold panels are created by the parent, which must be a ribbon row; for any other parent
        /// CreateNewRibbonFoldPanel returns null and nothing is shown.
        /// </summary>
        protected void cm_NewRibbonFoldPanel_Click(object sender, EventArgs e)
        {
            if (this.Parent != null && this.Parent is CUITreeNode)
            {
                CUIRibbonFoldPanelNode newPanelNode = (this.Parent as CUITreeNode).CreateNewRibbonFoldPanel();
                if (null != newPanelNode)
                {
                    newPanelNode.EnsureVisible();
                }
            }
        }

        /// <summary>
        /// Creates a uniquely named RibbonPanelSource, adds it to the ribbon root and appends its
        /// node. It returns null when no Ribbon Panels container is available.
        /// </summary>
        internal CUIRibbonPanelSourceNode CreateNewRibbonSourcePanel()
        {
            CUITreeNode parent = GetRibbonPanelsNode() ?? (this as CUIRootRibbonPanelsNode);
            if (null == parent)
            {
                return null;
            }
            bool nameexist = true;
            string name = null;
            string defaultName = LocalResources.GetString("CSTW_DefaultPNLName");
            int number = 1;
            // Tries the default name with 1, 2, 3 and so on until parent.itemExist rejects no
            // more. For example, if the default name is P and P1 and P2 exist, the result is P3.
            while (nameexist)
            {
                name = defaultName + number.ToString();
                nameexist = parent.itemExist(name);
                number++;
            }

            // The naming search accepts any CUITreeNode parent, but creation requires the
            // container to be a CUIRootRibbonPanelsNode.
            CUIRootRibbonPanelsNode root = parent as CUIRootRibbonPanelsNode;
            if (null == root)
            {
                return null;
            }

            RibbonPanelSource Newitem = new RibbonPanelSource(CUIFile.MenuGroup.RibbonRoot);
            if (null == Newitem)
            {
                return null;
            }

            // Text and Name both start out as the generated name.
            Newitem.Text = Newitem.Name = name;
            CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources.Add(Newitem);

            TreeNodeCollection enumerator = root.Nodes;
            CUIRibbonPanelSourceNode Child = new CUIRibbonPanelSourceNode(Newitem, CUIFile);
            Child.Text = name;
            insertAfterNode(enumerator, Child, enumerator.Count == 0 ? null :
                enumerator[enumerator.Count - 1]);
            return Child;
        }

        /// <summary>
        /// Creates a sub-panel in this row and gives it a first row of its own.
        /// </summary>
        protected void cm_NewRibbonSubPanel_Click(object sender, EventArgs e)
        {
            CUITreeNode newrow = CreateNewRibbonRowPanel();
            if (newrow != null)
            {
                newrow.EnsureVisible();
                CUIRibbonRowNode subrow = (newrow as CUIRibbonRowPanelNode).CreateNewRibbonRow();
                if (null != subrow)
                {
                    subrow.EnsureVisible();
                }
            }
        }

        /// <summary>
        /// Adds a RibbonRowPanel to the row this node represents and names it after the count of
        /// sub-panels in the row. It returns null unless this node is a CUIRibbonRowNode.
        /// </summary>
        internal CUIRibbonRowPanelNode CreateNewRibbonRowPanel()
        {
            TreeNodeCollection EnumeratorNode = null;

            CUIRibbonRowNode parentRow = this as CUIRibbonRowNode;
            if (parentRow == null)
            {
                return null;
            }
            // The row leaves lazy mode before the child is added, so population cannot replace the
            // new node.
            parentRow.exitLazyLoadMode();

            RibbonRowPanel item = new RibbonRowPanel(parentRow.Row);
            parentRow.Row.Items.Add(item);

            EnumeratorNode = parentRow.Nodes;
            CUIRibbonRowPanelNode childNode = new CUIRibbonRowPanelNode(item, CUIFile);
            insertAfterNode(EnumeratorNode, childNode, EnumeratorNode.Count == 0 ? null :
                EnumeratorNode[EnumeratorNode.Count - 1]);
            int count = 0;

            // Counts fold and row sub-panels, including the new one. For example, with one fold
            // panel already present the count is 2. The foreach casts every child to
            // CUIContainerTreeNode.
            foreach (CUIContainerTreeNode Child in EnumeratorNode)
            {
                if (Child is CUIRibbonFoldPanelNode || Child is CUIRibbonRowPanelNode)
                {
                    count++;
                }
            }

            // The name is the TV_Sub_Panel text with the count appended, whereas
            // CreateNewRibbonFoldPanel formats the count into its resource string.
            string name = LocalResources.GetString("TV_Sub_Panel") + count;

            childNode.Text = name;
            item.Text = name;
            // The name is applied to the node label, to the item's Text and through setNewName, so
            // all three agree.
            childNode.setNewName(name);

            return childNode;
        }

        /// <summary>
        /// Same flow as CreateNewRibbonRowPanel, but adds a RibbonFoldPanel. The count, again
        /// including the new node, fills the placeholder of the TV_FoldPanel format string.
        /// </summary>
        internal CUIRibbonFoldPanelNode CreateNewRibbonFoldPanel()
        {
            TreeNodeCollection EnumeratorNode = null;

            CUIRibbonRowNode parentRow = this as CUIRibbonRowNode;
            if (parentRow == null)
            {
                return null;
            }
            parentRow.exitLazyLoadMode();
            RibbonFoldPanel item = new RibbonFoldPanel(parentRow.Row);
            parentRow.Row.Items.Add(item);

            EnumeratorNode = parentRow.Nodes;
            CUIRibbonFoldPanelNode childNode = new CUIRibbonFoldPanelNode(item, CUIFile);
            insertAfterNode(EnumeratorNode, childNode, EnumeratorNode.Count == 0 ? null :
                EnumeratorNode[EnumeratorNode.Count - 1]);
            int count = 0;

            foreach (CUIContainerTreeNode Child in EnumeratorNode)
            {
                if (Child is CUIRibbonFoldPanelNode || Child is CUIRibbonRowPanelNode)
                {
                    count++;
                }
            }

            string name = String.Format(LocalResources.GetString("TV_FoldPanel"), count);

            childNode.Text = name;
            item.Text = name;
            childNode.setNewName(name);

            return childNode;
        }

        /// <summary>
        /// Adds a row beside or below this node and makes it visible; nothing happens when no
        /// suitable container is found.
        /// </summary>
        protected void cm_NewRibbonRow_Click(object sender, EventArgs e)
        {        
            CUIRibbonRowNode newRow = CreateNewRibbonRow();
            if (newRow == null)
            {
                return;
            }

            newRow.EnsureVisible();
        }

        /// <summary>
        /// Finds the panel source or row panel that should receive a new row, creates the row there
        /// and appends its node. It returns null when no such container exists.
        /// </summary>
        internal CUIRibbonRowNode CreateNewRibbonRow()
        {
            TreeNodeCollection EnumeratorNode = null;
            CUIRibbonPanelSourceNode ribbonPanelSourceNode = this as CUIRibbonPanelSourceNode;
            CUIRibbonRowPanelNode ribbonRowPanelNode = this as CUIRibbonRowPanelNode;
            CUIRibbonRowNode parentRibbonRowNode = this as CUIRibbonRowNode;
            CUIRibbonPanelSlideoutSeparatorNode ribbonSlideoutSeparatorNode = this as CUIRibbonPanelSlideoutSeparatorNode;
            // A row or slideout separator is itself inside the container, so its parent is used.
            if (parentRibbonRowNode != null || ribbonSlideoutSeparatorNode != null)
            {
                ribbonPanelSourceNode = Parent as CUIRibbonPanelSourceNode;
                if (ribbonPanelSourceNode == null)
                {
                    ribbonRowPanelNode = Parent as CUIRibbonRowPanelNode;
                }
            }
            // Falls back to the grandparent. For example, a ribbon command node inside a row
            // inside a panel source matches none of the types above, so its grandparent, the panel
            // source, receives the row.
            if (ribbonPanelSourceNode == null && ribbonRowPanelNode == null)
            {
                ribbonPanelSourceNode = this.Parent.Parent as CUIRibbonPanelSourceNode;
                if (ribbonPanelSourceNode == null)
                {
                    ribbonRowPanelNode = this.Parent.Parent as CUIRibbonRowPanelNode;
                }
            }
            if (ribbonPanelSourceNode == null && ribbonRowPanelNode == null)
            {
                return null;
            }

            // The data container is the panel source's element or the row panel's element,
            // whichever was found.
            RibbonItem targetElement = null;
            if (ribbonPanelSourceNode != null)
            {
                targetElement = ribbonPanelSourceNode.PanelSource;
            }
            else if (ribbonRowPanelNode != null)
            {
                targetElement = ribbonRowPanelNode.RowPanel;
            }
            RibbonRow newRow = new RibbonRow(targetElement);
            if (newRow == null)
            {
                return null;
            }
           
            CUIRibbonRowNode newRowNode = new CUIRibbonRowNode(newRow, CUIFile);
            if (newRowNode == null)
            {
                return null;
            }

            if (null != ribbonPanelSourceNode)
            {
                ribbonPanelSourceNode.PanelSource.Items.Add(newRow);

                EnumeratorNode = ribbonPanelSourceNode.Nodes;
            }
            if (null != ribbonRowPanelNode)
            {
                if (ribbonRowPanelNode.RowPanel == null)
                {
                    return null;
                }
                ((AbstractRibbonSubPanel)ribbonRowPanelNode.RowPanel).Items.Add(newRow);

                EnumeratorNode = ribbonRowPanelNode.Nodes;
            }
            // The new row node is appended after the container's last child.
            insertAfterNode(EnumeratorNode, newRowNode, EnumeratorNode.Count == 0 ? null :
                EnumeratorNode[EnumeratorNode.Count - 1]);

            // Panel sources keep per-row flags and labels that must be recomputed after a row is
            // added; row panels skip this step.
            if (null != ribbonPanelSourceNode)
            {
                ribbonPanelSourceNode.UpdateRowFlagAndLabel();
            }

            return newRowNode;
        }

        /// <summary>
        /// This node serves both as the container and as the reference node for the new separator.
        /// </summary>
        protected void appendRibbonItemSeparator (object sender, EventArgs e)
        {
            CUIRibbonItemSeparatorNode newNode = CreateRibbonItemSeparator(this, this);
            newNode.EnsureVisible();
        }

        /// <summary>
        /// Appends a RibbonSeparator to a ribbon row or to a split button, in both the data and the
        /// tree. It returns null for any other parent.
        /// </summary>
        internal CUIRibbonItemSeparatorNode CreateRibbonItemSeparator(CUITreeNode parent, TreeNode insertAfter)
        {
            TreeNodeCollection EnumeratorNode = null;
            CUIRibbonRowNode CUIRibbonRow = parent as CUIRibbonRowNode;
            CUIRibbonSplitButtonNode CUISplitButton = parent as CUIRibbonSplitButtonNode;


            RibbonSeparator item = null;
            if (CUIRibbonRow != null)
            {
                item = new RibbonSeparator(CUIRibbonRow.Row);
                CUIRibbonRow.Row.Items.Add(item);
            }
            else if (CUISplitButton != null)
            {
                item = new RibbonSeparator(CUISplitButton.SplitButton);
                CUISplitButton.SplitButton.Items.Add(item);
            }
            else
            {
                return null;
            }

            // The separator node is placed after the parent's last child.
            CUIRibbonItemSeparatorNode childNode = new CUIRibbonItemSeparatorNode(item, CUIFile);
            EnumeratorNode = parent.Nodes;
            insertAfterNode(EnumeratorNode, childNode, EnumeratorNode.Count == 0 ? null :
                EnumeratorNode[EnumeratorNode.Count - 1]);
            return childNode;
        }

        /// <summary>
        /// Finds the nearest QAT toolbar node, starting with this node itself, adds a flyout there
        /// and starts renaming it. The QAT collection is flagged as modified only when the flyout
        /// was created.
        /// </summary>
        protected void appendQATToolbarNewFlyout(object sender, EventArgs e)
        {
            CUIQATToolbarNode CUIParent = null;
            TreeNode node = this;
            while (node != null)
            {
                CUIParent = node as CUIQATToolbarNode;
                if (CUIParent != null)
                {
                    break;
                }
                node = node.Parent;
            }

            if (null == CUIParent)
            {
                return;
            }
            CUIRibbonSplitButtonNode newNode = AddQATToolbarFlyout(CUIParent, this);
            if (null != newNode)
            {
                newNode.EnsureVisible();
                newNode.startLabelEdit(newNode);
                CUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.QuickAccessToolbarsCollection);
            }
        }

        /// <summary>
        /// Creates a split button on the QAT toolbar and appends its node after the last child. It
        /// returns null unless parent is a CUIQATToolbarNode.
        /// </summary>
        internal CUIRibbonSplitButtonNode AddQATToolbarFlyout(CUITreeNode parent, TreeNode insertAfter)
        {
            TreeNodeCollection EnumeratorNode = null;
            CUIQATToolbarNode qatNode = parent as CUIQATToolbarNode;
            if (null == qatNode)
            {
                return null;
            }

            // The toolbar leaves lazy mode first so the node added below is not cleared by a later
            // population.
            qatNode.exitLazyLoadMode();

            RibbonSplitButton item = new RibbonSplitButton(qatNode.QATToolbar);
            if (null == item)
            {
                return null;
            }
            item.Text = LocalResources.GetString("CM_NewDropdown");
            CUIRibbonSplitButtonNode childNode = new CUIRibbonSplitButtonNode(item, mCUIFile);
            EnumeratorNode = parent.Nodes;

            insertAfterNode(EnumeratorNode, childNode, EnumeratorNode.Count == 0 ? null :
                EnumeratorNode[EnumeratorNode.Count - 1]);

            // The data item is added after the tree node was inserted; both end up last in their
            // collections.
            qatNode.QATToolbar.RibbonItems.Add(item);

            parent.Expand();

            return childNode;
        }

        /// <summary>
        /// Works on this node when it is a ribbon row, otherwise on its parent row; elsewhere
        /// nothing happens.
        /// </summary>
        protected void appendRibbonNewFlyout(object sender, EventArgs e)
        {
            CUIContainerTreeNode parent = this as CUIRibbonRowNode;
            if (parent == null)
            {
                parent = Parent as CUIRibbonRowNode;
            }
            if (parent == null)
            {
                return;
            }

            CUIRibbonSplitButtonNode newNode = AddRibbonFlyout(parent as CUITreeNode, this);
            if (null != newNode)
            {
                newNode.EnsureVisible();
                newNode.startLabelEdit(newNode);
            }
        }

        /// <summary>
        /// Adds a split button labeled with the localized new-dropdown text to a ribbon row. The
        /// node is appended as the row's last child, and null is returned unless parent is a ribbon
        /// row.
        /// </summary>
        internal CUIRibbonSplitButtonNode AddRibbonFlyout(CUITreeNode parent, TreeNode insertAfter)
        {
            TreeNodeCollection EnumeratorNode = null;
            CUIRibbonRowNode parentRow = parent as CUIRibbonRowNode;
            if (parentRow == null)
            {
                return null;
            }
            parentRow.exitLazyLoadMode();
            RibbonSplitButton item = new RibbonSplitButton(parentRow.Row);
            parentRow.Row.Items.Add(item);
            CUIRibbonSplitButtonNode childNode = new CUIRibbonSplitButtonNode(item, mCUIFile);
            EnumeratorNode = parentRow.Nodes;

            // The item's Text is copied from the node label so the data and the tree show the same
            // name.
            childNode.Text = LocalResources.GetString("CM_NewDropdown");
            item.Text = childNode.Text;

            parentRow.Expand();

            insertAfterNode(EnumeratorNode, childNode, EnumeratorNode.Count == 0 ? null :
                EnumeratorNode[EnumeratorNode.Count - 1]);
            return childNode;
        }

        /// <summary>
        /// Hook invoked after label editing ends, so derived nodes can redraw their label; the base
        /// does nothing.
        /// </summary>
        internal virtual void UpdateLabel()
        {
        }

        public NodeTypes NodeType
        {
            get { return mNodeType; }
        }

        /// <summary>
        /// Null when the node is not in a tree or the tree is not a MultiSelectTreeview.
        /// </summary>
        public MultiSelectTreeview MSTreeView
        {
            get { return TreeView as MultiSelectTreeview; }
        }

        /// <summary>
        /// Null for root nodes and for parents that are plain TreeNodes.
        /// </summary>
        public CUITreeNode CUIParent
        {
            get { return this.Parent as CUITreeNode; }
        }

        public CustomizationSection CUIFile
        {
            get { return mCUIFile; }
        }

        /// <summary>
        /// Maps the node's file to its open Document. The main and enterprise documents are checked
        /// first; any other file is looked up as a partial by its file name.
        /// </summary>
        public Document CUIFileDoc
        {
            get
            {
                if (mCUIFile == null)
                {
                    return null;
                }

                Document doc;
                if (Document.MainCuiDoc != null && mCUIFile == Document.MainCuiDoc.CUIFile)
                {
                    doc = Document.MainCuiDoc;
                }
                else if (Document.EnterpriseCUIDoc != null && mCUIFile == Document.EnterpriseCUIDoc.CUIFile)
                {
                    doc = Document.EnterpriseCUIDoc;
                }
                else
                {
                    doc = Document.GetPartialDocument(mCUIFile.CUIFileName);
                }

                return doc;
            }
        }

        /// <summary>
        /// Built only for a Tag that is a CustomizationElement with a non-empty ElementID and a
        /// known file; otherwise null.
        /// </summary>
        public UidPair UidPair
        {
            get
            {
                CustomizationElement element = this.Tag as CustomizationElement;
                if (element != null && CUIFile != null && element.ElementID != null && 0 < element.ElementID.Length)
                {
                    return new UidPair(CUIFile, element.ElementID);
                }
                return null;
            }
        }

        /// Add the element to all Workspaces.
        internal void addToWorkspaces(CustomizationElement element)
        {
            // Adds new toolbars, pop menus and quick access toolbars to every workspace, then
            // marks the current workspace as modified.
            if (element == null)
            {
                return;
            }

            CustomizationSection cui = mCUIFile;
            // Workspace changes go to ParentCUI when it is set, otherwise to this file, and this
            // file is passed along as the element's source.
            CustomizationSection cuiParent = cui.ParentCUI != null ? cui.ParentCUI : cui;

            // A read-only target file gets no workspace changes and no modified event.
            if (cuiParent.ReadOnly)
            {
                return;
            }

            // Tool panels return early, so they do not raise the modified event either.
            if (element is ToolPanel)
            {
                return;
            }
            else if (element is Toolbar)
            {
                cuiParent.AddWSToolbarToAllWorkspaces(
                    element as Toolbar, cui);
            }
            else if (element is PopMenu)
            {
                PopMenu pm = element as PopMenu;
                // Pop menus without a PopAlias are not added to the workspaces.
                if (pm.PopAlias != null)
                {
                    cuiParent.AddWSPopToAllWorkspaces(pm, cui);
                }
            }
            else if (element is QuickAccessToolbar)
            {
                cuiParent.AddWSQuickAccessToolbarToAllWorkspaces(
                    element as QuickAccessToolbar, cui);
            }
            // The current workspace raises its modified event after any element that gets this
            // far, even a type that matched no branch.
            if (MainForm.WSCURRENT != null)
            {
                ((VersionableElement)MainForm.WSCURRENT).FireModifiedEvent();
            }
        }

        /// <summary>
        /// Mirrors addToWorkspaces for removal, but handles only toolbars and pop menus with an
        /// alias, then raises the current workspace's modified event.
        /// </summary>
        internal void removeFromWorkspaces(CustomizationElement element)
        {
            if (element == null)
            {
                return;
            }

            CustomizationSection cui = mCUIFile;
            CustomizationSection cuiParent = cui.ParentCUI != null ? cui.ParentCUI : cui;
            if (cuiParent.ReadOnly)
            {
                return;
            }

            if (element is Toolbar)
            {
                cuiParent.RemoveWSToolbarFromAllWorkspaces(
                    element as Toolbar, cui);
            }
            else if (element is PopMenu)
            {
                PopMenu pm = element as PopMenu;
                if (pm.PopAlias != null)
                {
                    cuiParent.RemoveWSPopFromAllWorkspaces(pm, cui);
                }
            }
            if (MainForm.WSCURRENT != null)
            {
                ((VersionableElement)MainForm.WSCURRENT).FireModifiedEvent();
            }
        }

        /// check if the workspace name given already exists
        internal static bool workspaceExists(string name, CustomizationSection cui)
        {
            foreach (Workspace ws in cui.Workspaces)
            {
                // Names are compared case-insensitively, so a name differing only in case counts
                // as existing.
                if (string.Compare(ws.Name, name, true) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// Given a qualified group name, returns the cui
        public CustomizationSection cuiFileFromGroup(string groupName)
        {
            // Resolves a menu group name to its file: the node's own file first, then the main
            // file, then the enterprise file, compared case-sensitively. Failing those, the
            // partials of the node's file, the main file and the enterprise file are searched in
            // that order. Null means no match.
            CustomizationSection cui = null;
            CustomizationSection cuiMain = Document.MainCuiFile;
            CustomizationSection cuiEnterprise = Document.EnterpriseCUIFile;

            if (groupName == mCUIFile.MenuGroupName) // check if it's the current cui file
            {
                cui = mCUIFile;
            }
            else if (cuiMain != null && groupName == cuiMain.MenuGroupName) // check if it's the main cui file
            {
                cui = cuiMain;
            }
            else if (cuiEnterprise != null && groupName == cuiEnterprise.MenuGroupName) // check if it's the enterprise cui file
            {
                cui = cuiEnterprise;
            }
            else
            {   // otherwise, it's a partial cui file 
                // first check with the active CUI file for the partial CUI.
                // if it is not found, check with the main CUI. If main
                // CUI have the partial CUI, get it from the main CUI.
                cui = mCUIFile.getPartialCUI(groupName);
                // A partial found under the node's file is returned as is; the other files are
                // tried only when that lookup returns null.
                if (null == cui)
                {
                    if (cuiMain != null)
                    {
                        cui = cuiMain.getPartialCUI(groupName);
                        if (null != cui)
                        {
                            return cui;
                        }
                    }
                    if (cuiEnterprise != null)
                    {
                        cui = cuiEnterprise.getPartialCUI(groupName);
                        if (null != cui)
                        {
                            return cui;
                        }
                    }
                }
            }

            return cui;

        }

        /// <summary>
        /// Inserts newNode right after afterThisNode. For example, after the node at index 2 the
        /// new node goes to index 3. A null afterThisNode, or one not in the collection, gives
        /// IndexOf -1 and so index 0, the front.
        /// </summary>
        protected static void insertAfterNode(TreeNodeCollection nodes,
            TreeNode newNode, TreeNode afterThisNode)
        {
            int idx = (afterThisNode == null) ? -1 : nodes.IndexOf(afterThisNode);
            idx += 1;
            nodes.Insert(idx, newNode);
        }

        /// <summary>
        /// Adds a separator to a toolbar or to the toolbar behind a flyout node, placed before the
        /// item that follows insertAfter. No tree node is created here; the separator's node is
        /// looked up among tbNode's children by its tag and selected.
        /// </summary>
        internal void addToolbarItemSeparator(CUITreeNode tbNode, TreeNode insertAfter)
        {
            CustomizationSection cui = CUIFile;
            Toolbar tb = tbNode.Tag as Toolbar;
            // For a flyout node the separator goes into the toolbar the flyout refers to, not into
            // the Tag element.
            CUIToolbarFlyoutNode tbFlyoutNode = tbNode as CUIToolbarFlyoutNode;

            if (tbFlyoutNode != null)
            {
                tb = tbFlyoutNode.Toolbar;
            }
            // Tag of the item after insertAfter, or null when inserting at the end.
            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
            
            int insertionIndex = tb.ToolbarItems.IndexOf(insertionNodeTag as ToolbarItemBase);

            ToolbarButton tbItemSep = new ToolbarButton(tb, insertionIndex);

            tbNode.MSTreeView.SelectedNode = tbNode.MSTreeView.FindTreeNodeTag(tbItemSep, tbNode.Nodes);
        }

        /// <summary>
        /// Adds a ribbon separator to a quick access toolbar or a split button, chosen from the
        /// node itself or its parent. It is placed before the item following insertAfter, or at the
        /// end, and its node is selected if the tree already shows it.
        /// </summary>
        internal void addQATToolbarItemSeparator(CUITreeNode treeNode, TreeNode insertAfter)
        {
            CustomizationSection cui = CUIFile;
            CUITreeNode parentNode = null;
            RibbonItemCollection parentCollection = null;

            // The node itself is the container when it holds a QAT or a split button; otherwise
            // its parent is checked for the same two types.
            if (treeNode.Tag is QuickAccessToolbar)
            {
                parentNode = treeNode;
                parentCollection = (parentNode.Tag as QuickAccessToolbar).RibbonItems;
            }
            else if(treeNode.Tag is RibbonSplitButton)
            {
                parentNode = treeNode;
                parentCollection = (parentNode.Tag as RibbonSplitButton).Items;
            }
            else if (treeNode.Parent != null)
            {
                if (treeNode.Parent.Tag is QuickAccessToolbar)
                {
                    parentNode = treeNode.Parent as CUITreeNode;
                    parentCollection = (parentNode.Tag as QuickAccessToolbar).RibbonItems;
                }
                else if (treeNode.Parent.Tag is RibbonSplitButton)
                {
                    parentNode = treeNode.Parent as CUITreeNode;
                    parentCollection = (parentNode.Tag as RibbonSplitButton).Items;
                }
            }
            if (parentNode == null || parentCollection == null)
            {
                return;
            }
            CustomizationElement currentCollection = parentNode.Tag as CustomizationElement;
            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);

            int insertionIndex = parentCollection.IndexOf(insertionNodeTag as RibbonItem);
            RibbonItem tbItemSep = new RibbonSeparator(currentCollection); 

            // IndexOf gives -1 for a missing or null tag, so the separator is appended; a valid
            // index inserts before that item.
            if (insertionIndex > -1 && insertionIndex < parentCollection.Count)
            {
                parentCollection.Insert(insertionIndex, tbItemSep);
            }
            else
            {
                parentCollection.Add(tbItemSep);
            }

            // The modified event is raised on the container element, the QAT or the split button.
            currentCollection.FireModifiedEvent();

            TreeNode separatorNode = null;
            if (parentNode != null)
            {
                separatorNode = parentNode.MSTreeView.FindTreeNodeTag(tbItemSep, parentNode.Nodes);
            }
            if (separatorNode != null)
            {
                parentNode.MSTreeView.SelectedNode = separatorNode;
            }
        } 
        
        /// <summary>
        /// Adds a separator menu item before the item that follows insertAfter in the real PopMenu,
        /// resolving a PopMenuRef first as addSubMenu does. The separator node is inserted right
        /// after insertAfter.
        /// </summary>
        protected void addMenuItemSeparator(CUITreeNode pmNode, TreeNode insertAfter)
        {
            CustomizationSection cui = this.CUIFile;
            PopMenu pm = pmNode.Tag as PopMenu;
            PopMenuRef pmRef = pmNode.Tag as PopMenuRef;

            if (pmRef != null)
            {
                pm = mCUIFile.getPopMenu(pmRef.MenuReference);
            }

            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
            int insertionIndex = pm.PopMenuItems.IndexOf(insertionNodeTag as PopMenuItemBase);

            PopMenuItem pmItem = new PopMenuItem(pm, insertionIndex);
            CUIItemTreeNode itemNode = new CUIMenuItemSeparatorNode(pmItem, cui);
            insertAfterNode(pmNode.Nodes, itemNode, insertAfter);
            itemNode.EnsureVisible();
        }

        /// <summary>
        /// Adds a separator to a panel row or a panel flyout; other parents are ignored. The new
        /// node is inserted after insertAfter and selected.
        /// </summary>
        internal void addPanelItemSeparator(CUITreeNode parent, TreeNode insertAfter)
        {
            CUIPanelRowNode panelRowNode = parent as CUIPanelRowNode;
            CUIPanelFlyoutNode flyoutNode = parent as CUIPanelFlyoutNode;

            int insertionIndex;

            ToolPanel tp;
            if (null != panelRowNode)
            {
                tp = panelRowNode.ToolPanel;
                object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
                // With no following item in the row, the insertion index is the one
                // indexOfRowBreak returns for this row.
                if (null == insertionNodeTag)
                {
                    insertionIndex = tp.indexOfRowBreak(panelRowNode.RowIndex);
                }
                else
                {
                    insertionIndex = tp.ToolbarItems.IndexOf(insertionNodeTag as ToolbarItemBase);
                }
            }
            else if (null != flyoutNode)
            {
                tp = flyoutNode.ToolPanel;
                object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
                // For a flyout a missing following item gives -1.
                insertionIndex = (null == insertionNodeTag) ? -1 : tp.ToolbarItems.IndexOf(insertionNodeTag as ToolbarItemBase);
            }
            else
            {
                return;
            }

            ToolbarButton tpItem = new ToolbarButton(tp, insertionIndex);
            CUIPanelItemSeparatorNode itemNode = new CUIPanelItemSeparatorNode(tpItem, mCUIFile);
            insertAfterNode(parent.Nodes, itemNode, insertAfter);
            itemNode.EnsureVisible();
            parent.MSTreeView.SelectedNode = itemNode;
        }

        /// <summary>
        /// Adds a flyout to a panel row that points at a newly created tool panel, inserting it
        /// before the item after insertAfter or at this row's row-break index. It returns null for
        /// any parent other than a panel row.
        /// </summary>
        internal CUIPanelFlyoutNode addPanelFlyout(CUITreeNode parent, TreeNode insertAfter)
        {
            CUIPanelRowNode panelRowNode = parent as CUIPanelRowNode;
            if (null == panelRowNode)
            {
                return null;
            }

            int insertionIndex;

            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
            if (null == insertionNodeTag)
            {
                insertionIndex = panelRowNode.ToolPanel.indexOfRowBreak(panelRowNode.RowIndex);
            }
            else
            {
                insertionIndex = panelRowNode.ToolPanel.ToolbarItems.IndexOf(insertionNodeTag as ToolbarItemBase);
            }

            ToolbarFlyout tbFlyout = new ToolbarFlyout(panelRowNode.ToolPanel, insertionIndex);

            // get a new undocked panel to referencing
            ToolPanel newPanel = new ToolPanel(mCUIFile.MenuGroup, true); // create alias
            // The flyout refers to the new panel through its first alias and takes its name.
            tbFlyout.ToolbarReference = newPanel.Aliases[0];
            tbFlyout.FlyoutName = newPanel.Name;

            CUIPanelFlyoutNode flyoutNode = new CUIPanelFlyoutNode(tbFlyout, mCUIFile);
            insertAfterNode(panelRowNode.Nodes, flyoutNode, insertAfter);

            return flyoutNode;
        }

        /// <summary>
        /// Inserts a row break into the tool panel and a matching row node into the panel node.
        /// rowModifier offsets both the row index and the data position, and isUpperPanel changes
        /// the tree position.
        /// </summary>
        internal CUIPanelRowNode addPanelRow(ToolPanel tp, CUIPanelNode parent, int insertAfter,
            bool isUpperPanel, int rowModifier)
        {
            // Example: insertAfter 2 and rowModifier 0 insert the break just after the break of
            // row 2 and number the new row 3. A lower panel node goes to tree index 3, an upper
            // one to index 2.
            int insertionIndex = tp.indexOfRowBreak(insertAfter - rowModifier) + 1;
            // add the row break item
            ToolbarButton tbRowBreak = new ToolbarButton(tp, insertionIndex);
            // The flag is forced so the new button counts as a row break rather than an ordinary
            // separator.
            tbRowBreak.IsRowBreak = true; // force row break flag
            // add the row node
            CUIPanelRowNode newNode = new CUIPanelRowNode(insertAfter + 1 - rowModifier, rowModifier, mCUIFile, tp, isUpperPanel);
            if (!isUpperPanel)
            {
                insertAfter += 1; 
            }
            parent.Nodes.Insert(insertAfter, newNode);
            // The parent renumbers rows relative to the new node by 1, once the node is in place.
            parent.UpdateRowIndex(newNode, 1);
            newNode.EnsureVisible();
            parent.MSTreeView.SelectedNode = newNode;
            return newNode;
        }

        /// <summary>
        /// Adds a flyout to a toolbar, or to the toolbar behind a flyout node, that points at a
        /// newly created hidden toolbar. The flyout's node is then looked up under node by its tag
        /// and selected.
        /// </summary>
        internal void addToolbarFlyout(CUITreeNode node, TreeNode insertAfter)
        {
            CUIToolbarNode tbNode = node as CUIToolbarNode;
            CUIToolbarFlyoutNode tbFlyoutNode = node as CUIToolbarFlyoutNode;
            Toolbar tb = null;

            // If node is neither a toolbar nor a toolbar flyout node, tb stays null and nothing is
            // created.
            if (tbNode != null)
            {
                tb = tbNode.Toolbar;
            }
            if (tbFlyoutNode != null)
            {
                tb = tbFlyoutNode.Toolbar;
            }

            if (tb == null)
            {
                return;
            }

            // get a new undocked toolbar to referencing.
            // force creation of a new Toolbar
            CUIToolbarNode newTBNode = createNewToolbar(true);

            CustomizationSection cui = CUIFile;

            // The flyout is placed before the item that follows insertAfter, using the same lookup
            // as the separator helpers.
            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(insertAfter, true);
            int insertionIndex = tb.ToolbarItems.IndexOf(insertionNodeTag as ToolbarItemBase);

            // create the flyout item
            Toolbar toolbar = newTBNode.Tag as Toolbar;
            // The flyout copies the hidden toolbar's name, description and group name and
            // references its first alias.
            ToolbarFlyout tbFlyout = new ToolbarFlyout(toolbar.Name, toolbar.Description,
                toolbar.CustomizationSection.MenuGroupName, toolbar.Aliases[0],
                tb, insertionIndex);

            TreeNode theFlyoutNode = node.MSTreeView.FindTreeNodeTag(
                tbFlyout, node.Nodes);
            node.MSTreeView.SelectedNode = theFlyoutNode;
        }

        /// <summary>
        /// Helpers returning the first or last child, or its tag; each returns null when there are
        /// no children.
        /// </summary>
        protected static object getLastNodeTag(TreeNode node)
        {
            if (node.Nodes.Count == 0)
            {
                return null;
            }
            return node.Nodes[node.Nodes.Count - 1].Tag;
        }

        protected static object getFirstNodeTag(TreeNode node)
        {
            if (node.Nodes.Count == 0)
            {
                return null;
            }
            return node.Nodes[0].Tag;
        }

        protected TreeNode getLastNode()
        {
            if (this.Nodes.Count == 0)
            {
                return null;
            }
            return this.Nodes[Nodes.Count - 1];
        }

        internal static TreeNode getLastNode(TreeNode node)
        {
            if (node.Nodes.Count == 0)
            {
                return null;
            }
            return node.Nodes[node.Nodes.Count - 1];
        }

        /// <summary>
        /// Returns the node that should follow inserted items, or null for the end. With
        /// insertAfter the next sibling is used, so inserting after the last child also gives null;
        /// otherwise insertionNode itself.
        /// </summary>
        internal static TreeNode getInsertionNode(TreeNode insertionNode, bool insertAfter)
        {
            if (insertionNode == null)
            {
                // add to end, return null to indicate insert position at end.
                return null;
            }

            if (insertAfter)
            {
                return insertionNode.NextNode;
            }

            return insertionNode;
        }

        /// <summary>
        /// Same as getInsertionNode but yields the data element in the node's Tag, with null
        /// meaning the end.
        /// </summary>
        internal static object getInsertionNodeTag(TreeNode insertionNode, bool insertAfter)
        {
            TreeNode node = getInsertionNode(insertionNode, insertAfter);
            if (node == null)
            {
                return null;
            }

            return node.Tag;
        }

        /// <summary>
        /// A null insertionNode means append, so the collection count is returned; otherwise the
        /// node's own Index among its siblings.
        /// </summary>
        internal static int getInsertionIndex(TreeNodeCollection nodes, TreeNode insertionNode)
        {
            if (insertionNode == null)
            {
                return nodes.Count;
            }

            return insertionNode.Index;
        }

        /// <summary>
        /// Finds the position of insertionNode's data element in al. A tag not in the list gives
        /// -1, and a null node gives the count, meaning append.
        /// </summary>
        protected int getInsertionIndex(ArrayList al, TreeNode insertionNode)
        {
            if (insertionNode != null)
            {
                return al.IndexOf(insertionNode.Tag);
            }
            return al.Count;
        }

        /// <summary>
        /// True only for tree nodes dragged within MultiSelectTreeview; command lists and other
        /// payloads do not count.
        /// </summary>
        protected bool hasOurDragDropData(DragEventArgs e)
        {
            return (e.Data.GetDataPresent(typeof(MultiSelectTreeview.DragDropNodes)));
        }

        /// <summary>
        /// Rebuilds Nodes in the order of items, matching by reference between each node's Tag and
        /// the item. Children whose Tag is not in items are dropped from the tree, and items
        /// without a node are skipped. For example, items [C, A] with nodes A, B, C leave the
        /// children C, A.
        /// </summary>
        protected void reOrderNode(IList items)
        {
            ArrayList currents = new ArrayList();
            currents.AddRange(this.Nodes);
            this.Nodes.Clear();

            ArrayList reOrderedNodes = new ArrayList();

            foreach (Object item in items)
            {
                foreach (TreeNode node in currents)
                {
                    if (node.Tag == item)
                    {
                        reOrderedNodes.Add(node);
                        break;
                    }
                }
            }

            // Re-adding with one AddRange inserts the nodes in a single call after the collection
            // was emptied above.
            this.Nodes.AddRange((TreeNode[])reOrderedNodes.ToArray(typeof(TreeNode)));

            currents.Clear();
            reOrderedNodes.Clear();
        }

        /// <summary>
        /// These helpers forward the reorder, clone and command-drop requests to CUIParent, so they
        /// need a CUITreeNode parent.
        /// </summary>
        protected TreeNodeCollection parentHandleReordering(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return CUIParent.OnReorderingNodes(nodes, insertionNode, insertAfter);
        }

        protected TreeNodeCollection parentHandleReordering(CustomizationCollection nodes, TreeNode insertionNode, bool insertAfter)
        {
            return CUIParent.OnReorderingNodes(nodes, insertionNode, insertAfter);
        }

        internal object parentHandleCloning(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
            ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return CUIParent.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        internal TreeNode parentHandleCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return CUIParent.OnCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        /// <summary>
        /// Default editability follows the file's ReadOnly flag; subclasses can restrict it
        /// further.
        /// </summary>
        protected virtual bool IsEditEnable
        {
            get { return !mCUIFile.ReadOnly; }
        }

        /// <summary>
        /// The is checks also accept subclasses of the listed shortcut and temporary override node
        /// types.
        /// </summary>
        public bool isShortcutNode()
        {
            if ((this is CUIKeyboardShortCutsNode) ||
                (this is CUIShortcutKeysNode) ||
                (this is CUIShortcutKeyNode) ||
                (this is CUITemporaryOverridesNode) ||
                (this is CUITemporaryOverrideNode))
            {
                return true;
            }
            return false;
        }

        /// event handler of afterLabelEdit
        protected void afterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            // The handler is one-shot: it unsubscribes first, and each retry through
            // startLabelEdit subscribes it again.
            TreeView.AfterLabelEdit -= new System.Windows.Forms.NodeLabelEditEventHandler(this.afterLabelEdit);
            // A null label means the edit was cancelled. The label editing mode is switched off
            // and UpdateLabel restores the displayed text.
            if (e.Label == null)
            {
                e.Node.EndEdit(false);
                MSTreeView.SelectedNode = e.Node;
                TreeView.LabelEdit = false;
                UpdateLabel();
            }
            else
            {
                // Names are trimmed, so surrounding spaces are never stored and a label of only
                // spaces counts as empty.
                string newname = e.Label.Trim();
                if (newname.Length > 0)
                {
                    CUITreeNode tn = e.Node as CUITreeNode;
                    // Workspace names containing any of these characters are rejected and the edit
                    // is restarted.
                    if (tn is CUIWorkspaceNode && newname.IndexOfAny(new char[]{'<', '>', '/', '\\', '"', ':', ';', '?', '*', '|', ',', '=', '`'}) != -1)
                    {
                        e.CancelEdit = true;
                        QuadatorTaskDialogs.ShowInvalidNameUnsupportedCharactersTD(LocalResources.GetString("MSG_WORKSPACE_TD_NAME"), LocalResources.GetString("MSG_TD_NAME"), IntPtr.Zero);
                        startLabelEdit(e.Node);
                        return;
                    }
                    
                    // A name equal to the current label ignoring case is accepted without a
                    // duplicate check. Otherwise tn.itemExist must reject it; the base version
                    // compares it with the labels in tn.Nodes, ignoring case.
                    if (string.Compare(newname, tn.Text, true) == 0 || !tn.itemExist(newname))
                    {
                        try
                        {
                            CUITreeNode node = e.Node as CUITreeNode;

                            e.Node.EndEdit(true);
                            // Cancelling the tree view's own commit stops it from writing the raw
                            // label; the trimmed name is set on Text explicitly below.
                            e.CancelEdit = true;

                            // setNewName updates the data element first, and the label follows.
                            tn.setNewName(newname);
                            tn.Text = newname;

                            node.UpdateLabel();

                            TreeView.LabelEdit = false;

                            if (node.Tag is ElementBase)
                            {
                                ((ElementBase)node.Tag).SetIsModified();
                            }
                            // The properties panel is refreshed so it shows the new name.
                            MainForm.mainTab.CustPagePropertyControl.Refresh2();
                        }
                        catch (Exception ex)
                        {
                            // If renaming fails, label editing is switched off and the innermost
                            // exception is reported, without retrying.
                            TreeView.LabelEdit = false;
                            MainForm.ReportException(ex.GetBaseException());
                        }
                    }
                    else
                    {
                        // Duplicate names show an error and reopen the editor for another try.
                        e.CancelEdit = true;
                        string nodename = MSTreeView.getElementName(this);
                        QuadatorTaskDialogs.ShowDuplicateNameErrorTD(LocalResources.GetString("MSG_WORKSPACE_TD_NAME"), nodename, IntPtr.Zero);  
                        startLabelEdit(e.Node);
                    }
                }
                else
                {
                    // An empty name after trimming is rejected in the same way.
                    e.CancelEdit = true;
                    string nodename = MSTreeView.getElementName(this);
                    QuadatorTaskDialogs.ShowInvalidNameEmptyNameTD(LocalResources.GetString("MSG_WORKSPACE_TD_NAME"), LocalResources.GetString("MSG_TD_NAME"), IntPtr.Zero);
                    startLabelEdit(e.Node);
                }
            }
        }

        /// <summary>
        /// Selects the node, enables label editing on its tree and begins editing.
        /// </summary>
        protected static void startLabelEdit2(CUITreeNode node)
        {
            node.MSTreeView.SelectedNode = node;
            node.TreeView.LabelEdit = true;

            // The handler is attached only when an edit actually begins, so a second call during
            // an active edit does not add another subscription.
            if (!node.IsEditing)
            {
                node.BeginEdit();
                node.TreeView.AfterLabelEdit += new NodeLabelEditEventHandler(node.afterLabelEdit);
            }
        }

        /// <summary>
        /// Resets this node's label to getName() and then edits node. The reset applies to this
        /// node, not to node, and the two differ when a container starts editing a newly created
        /// child.
        /// </summary>
        protected void startLabelEdit(TreeNode node)
        {
            Text = getName();
            startLabelEdit2(node as CUITreeNode);
        }

        /// <summary>
        /// Derived classes apply the name to their data element here; overriding it is also what
        /// makes IsRenameable return true.
        /// </summary>
        protected virtual void setNewName(string name)
        {
            //derived class must override this
        }

        /// <summary>
        /// Text shown when editing starts; subclasses can return a name that differs from the
        /// displayed label.
        /// </summary>
        protected virtual string getName()
        {
            return Text;
        }

        /// itemExist. This function only checks for siblings at the same level.
        /// For different levels, it will just report no duplicate condition.
        protected virtual bool itemExist(string name)
        {
            // A null name is treated as absent.
            if (name == null)
            {
                return false;
            }
            int i;
            // Compares each child label with Util.IsEqualNoCase; the loop breaks on the first hit.
            for (i = 0; i < this.Nodes.Count; i++)
            {
                if (Util.IsEqualNoCase(this.Nodes[i].Text, name))
                {
                    break;
                }
            }
            // Reaching the count means no child matched.
            if (i == this.Nodes.Count)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Builds a copy name for a workspace that no sibling label already uses, ignoring case. It
        /// starts from the TV_CopyOf format and then uses TV_CopyNumOf with a counter from 2. A
        /// null node gives an empty string.
        /// </summary>
        protected string generateWSCopyName(CUIWorkspaceNode node)
        {
            if (node == null)
            {
                return string.Empty;
            }
            Workspace ws = node.Workspace;
            string name = ws.Name;
            TreeNode parent = node.Parent;
            string copyOf = LocalResources.GetString("TV_CopyOf");
            string copyNumOf = LocalResources.GetString("TV_CopyNumOf");
            string copyName = string.Format(copyOf, name);
            int i = 2;
            bool named = false;
            // Each clash advances the counter and restarts the scan of all siblings. For example,
            // if both the TV_CopyOf name and the counter-2 name are taken, the result uses 3.
            do
            {
                named = false;
                foreach (TreeNode childNode in parent.Nodes)
                {
                    if (string.Compare(childNode.Text, copyName, true) == 0)
                    {
                        copyName = string.Format(copyNumOf, name, i++);
                        named = true;
                        break;
                    }
                }
            }
            while (named);

            return copyName;
        }

        /// This table keeps track of what type of node can be dropped on.
        /// This is used for command list dragging and drop with a copy operation.
        /// We allow command list dragging and drop to be within the same document,
        /// however, this is not checked via this data structure.
        internal static DropPlayloadType[] mAllowedCommandListDropTypes = new DropPlayloadType[] {
            /*both before sibling, after sibling and child are allowed against the following node types.*/

            new DropPlayloadType(typeof(CUIMenuItemNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIMenuItemSeparatorNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUISubMenuNode), AllowedDropType.Both),
            new DropPlayloadType(typeof(CUIShortcutMenuNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIToolbarFlyoutNode), AllowedDropType.Both),
            new DropPlayloadType(typeof(CUIToolbarItemNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIToolbarControlNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIToolbarItemSeparatorNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIMouseButtonNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIMouseClickNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUITabletButtonNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUITabletMenuColumnNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUITabletMenuRowNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUITabletClickNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIShortcutKeyNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIShortcutKeysNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIScreenMenuNode), AllowedDropType.Stop),
            new DropPlayloadType(typeof(CUIScreenMenuLineNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIImageMenuNode), AllowedDropType.Stop),
            new DropPlayloadType(typeof(CUIImageSlideNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIDoubleClickActionNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIDoubleClickCmdNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIPanelRowNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIPanelItemNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIPanelFlyoutNode), AllowedDropType.Both),
            new DropPlayloadType(typeof(CUIPanelItemSeparatorNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIPanelControlNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRootRibbonPanelsNode), AllowedDropType.Stop),
            new DropPlayloadType(typeof(CUIRibbonPanelSourceNode), AllowedDropType.Stop),
            new DropPlayloadType(typeof(CUIRibbonRowNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonRowPanelNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonFoldPanelNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonItemNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Both),
            new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonToggleButtonNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonControlNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonDialogBoxLauncherNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonSplitButtonCommandNode), AllowedDropType.Both),
            new DropPlayloadType(typeof(CUIQATToolbarNode), AllowedDropType.Child),
        };
    }
}
