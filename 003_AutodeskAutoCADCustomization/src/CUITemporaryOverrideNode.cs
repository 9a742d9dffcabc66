/*
 * Represents one temporary override as a renamable, deletable tree item and applies edits to the
 * override object held in its Tag. Cloning goes through CUITemporaryOverridesNode.cloneOverride,
 * while reordering and command list drops go to the parent node. Deleting also removes the
 * override's entry from the shortcuts group before removing the override from the parent's
 * collection.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    class CUITemporaryOverrideNode : CUIToolbarItemNode
    {
        public CUITemporaryOverrideNode(TemporaryOverride ovr, CustomizationSection cuiFile)
		: base(cuiFile, ovr, NodeTypes.TemporaryOverride, TreeNodeImageIndex.TemporaryOverride, ovr.Name, false)
        {
        }

        internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            // A non-empty command list dragged over this node is refused; with a null or empty
            // list, the effect is left as it was.
            if (cmdList != null && cmdList.Count > 0)
            {
                effect = DragDropEffects.None;
            }
        }

        internal override void UpdateLabel()
        {
            TemporaryOverride ovr = Tag as TemporaryOverride;
            // Line breaks in the name become spaces so the label stays on one line; the
            // constructor uses the name as given.
            Text = Util.ReplaceNewLineWithSpace(ovr.Name);
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // The second argument is true for every drop mode except Top.
            object insertionNodeTag = CUITreeNode.getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top);
            return CUITemporaryOverridesNode.cloneOverride(mCUIFile, sourceNode, insertionNodeTag, ref mAction, ref cAction);
        }

        protected override bool OnDeleteElement()
        {
            TemporaryOverrideCollection overrides = Parent.Tag as TemporaryOverrideCollection;
            TemporaryOverride ovr = Tag as TemporaryOverride;
            if (overrides != null && overrides.Contains(ovr))
            {
                // The shortcuts entry is removed by ElementID before the override leaves the
                // collection.
                MainForm.mainTab.ShortcutsGroup.removeEntry(mCUIFile, ovr.ElementID);
                overrides.Remove(ovr);
                return true;
            }
            return false;
        }

        protected override void setNewName(string name)
        {
            TemporaryOverride ovr = Tag as TemporaryOverride;
            // Renaming does nothing when the Tag is not a TemporaryOverride.
            if (ovr != null)
            {
                ovr.Name = name;
            }
        }

        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addContextMenuRenameDelete(cm,
                                       new EventHandler(cm_Rename_Click),
                                       new EventHandler(cm_Remove_Click),
                                       false);
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            base.DoPaste(sender, e, true);
        }

        /// <summary>
        /// Other temporary override nodes may be dropped beside this one as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                new DropPlayloadType[] { new DropPlayloadType(typeof(CUITemporaryOverrideNode),
                                                              AllowedDropType.Sibling)
        };
    }
}
