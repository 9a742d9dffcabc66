/*
 * Shows the LISP files listed in a menu group as tree nodes and edits that list in place.
 * CUILispFilesNode holds the LspFileCollection in its Tag and builds one CUILispFileNode per
 * stored path. Reordering, cloning and the load dialog change that collection first, and the
 * children are then rebuilt from it. CUILispFileNode holds a single full path in its Tag and hands
 * reordering back to its parent, while its unload and delete actions remove paths from the
 * parent's collection. Loading, unloading and reordering mark the LISP file items of the menu
 * group as modified.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Windows;
using ErrorStatus = Autodesk.AutoCAD.Runtime.ErrorStatus;
using OpenFileDialog = Autodesk.AutoCAD.Windows.OpenFileDialog;

namespace Autodesk.AutoCAD.Customization
{
    class CUILispFilesNode : CUIContainerTreeNode
    {
        public CUILispFilesNode(LspFileCollection lispFiles, CustomizationSection cuiFile)
                : base(cuiFile, lispFiles, NodeTypes.LispFiles, TreeNodeImageIndex.LispFiles, "TV_LISPFiles", true)
        {
        }

        internal override void PopulateChildNodes()
        {
            // The child nodes follow the collection order, so rebuilding after an edit keeps the
            // tree and the list in step.
            LspFileCollection files = Tag as LspFileCollection;
            if (files != null)
            {
                foreach (string fileName in files)
                {
                    CUILispFileNode node = new CUILispFileNode(fileName, mCUIFile);
                    Nodes.Add(node);
                }
            }
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            TreeNode insNode = getInsertionNode(insertionNode, insertAfter);
            // Nothing moves when the drop target is one of the dragged paths. Otherwise the paths
            // are pulled out and reinserted in front of the target. Example: with files [a, b, c,
            // d], dragging [d] onto target b removes d to give [a, b, c]; IndexOf(b) is 1, and
            // InsertRange yields [a, d, b, c].
            if (insNode == null || !nodes.Contains(insNode.Tag))
            {
                LspFileCollection files = Tag as LspFileCollection;
                foreach (string fn in nodes)
                {
                    files.Remove(fn);
                }

                // With no insertion node, the moved paths go to the top of the list.
                int index = insNode == null ? 0 : files.IndexOf(insNode.Tag as string);
                files.InsertRange(index, nodes);
                rePopulateChildNodes();
                mCUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.kLspFiles | MenuGroup.ItemsCollection.kLispFilesList);
            }
            return Nodes;
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // An insertion position is only taken from the drop target when that target is a
            // LISP file node; otherwise the file is inserted at the front, index 0.
            object insertionNodeTag = nodeOver is CUILispFileNode ? CUITreeNode.getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) : null;

            CUILispFileNode sourceFileNode = sourceNode as CUILispFileNode;
            if (sourceFileNode != null)
            {
                // The full path from the source node is what gets inserted, and it is also
                // returned as the clone result; a source that is not a LISP file node returns
                // null.
                string source = sourceFileNode.Tag as string;

                LspFileCollection files = Tag as LspFileCollection;

                int insIndex = 0;
                if (insertionNodeTag != null)
                {
                    // This looks up the index of the target path.
                    insIndex = files.IndexOf(insertionNodeTag as string);
                }
                else if (nodeOver is CUILispFileNode)
                {
                    // Dropped after the last file: it is appended.
                    insIndex = files.Count;
                }
                files.Insert(insIndex, source);
                return source;
            }
            return null;
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            // The load entry opens the multi-select file dialog through OnLoadLispFile.
            addEditMenuItem(cm, "CM_LoadLISP", new EventHandler(onLoadLisp_Click));
        }

        private void onLoadLisp_Click(object s, EventArgs e)
        {
            // OnLoadLisp
            OnLoadLispFile();
        }


        internal void OnLoadLispFile()
        {
            // The dialog uses the LSP extension, lets several existing files be picked at once,
            // and leaves the current directory unchanged.
            OpenFileDialog dlg = new OpenFileDialog(LocalResources.GetString("DLG_LoadLispFiles")
                                                    , String.Empty
                                                    , "LSP"
                                                    , String.Empty
                                                    , OpenFileDialog.OpenFileDialogFlags.AllowMultiple // Multi-selectable
                                                    | OpenFileDialog.OpenFileDialogFlags.FileMustExist
                                                    | OpenFileDialog.OpenFileDialogFlags.NoChangeDirectory  // 4112
                );
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                LspFileCollection files = Tag as LspFileCollection;
                foreach (string fileName in dlg.GetFilenames())
                {
                    bool bFound = false;
                    // Paths are compared without regard to letter case. A pick already in the
                    // list, in any case, raises an alert and is skipped, while the other picks are
                    // still added.
                    foreach (string currFileName in files)
                    {
                        if (String.Compare(currFileName, fileName, true) == 0)
                        {
                            string alertString = String.Format(LocalResources.GetString("MSG_LispFileAlreadyLoaded"), fileName);
                            MainForm.ShowAlert(alertString);
                            bFound = true;
                            break;
                        }
                    }
                    
                    if (!bFound)
                    {
                        // The modified flag is set only when a new path is actually added.
                        mCUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.kLspFiles | MenuGroup.ItemsCollection.kLispFilesList);
                        files.Add(fileName);
                    }
                }
            }

            // The tree is rebuilt even when the dialog is cancelled.
            rePopulateChildNodes();
        }

        /// <summary>
        /// Only LISP file nodes may be dropped in, and only as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                                new DropPlayloadType[] { new DropPlayloadType(typeof(CUILispFileNode), AllowedDropType.Child),
        };
    }

    class CUILispFileNode : CUIItemTreeNode
    {
        public CUILispFileNode(string lispFile, CustomizationSection cuiFile)
                : base(cuiFile, lispFile, NodeTypes.LispFile, TreeNodeImageIndex.LispFile, Path.GetFileName(lispFile), false)
        {
        }

        protected override bool OnDeleteElement()
        {
            // The path is removed only when the parent's collection still contains it; returning
            // false reports that nothing was deleted.
            LspFileCollection lspFileList = Parent.Tag as LspFileCollection;
            if (lspFileList != null && lspFileList.Contains(Tag as string))
            {
                lspFileList.Remove(Tag as string);
                return true;
            }
            return false;
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // Reordering is handled by the parent, which holds the collection.
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_LoadLISP", new EventHandler(looadLisp_Click));
            addEditMenuItem(cm, "CM_Unload", new EventHandler(unload_Click));
            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), true);
        }

        private void unload_Click(object sender, EventArgs e)
        {
            // Acts on the whole ordered selection, not just this node. Each selected path is
            // removed from the parent's list, and the parent is rebuilt once afterwards.
            IList files = Parent.Tag as IList;
            if (files == null)
            {
                return;
            }

            foreach (CUITreeNode node in MSTreeView.GetOrderedSelection())
            {
                string fn = node.Tag as string;
                if (fn != null)
                {
                    files.Remove(fn);
                    mCUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.kLspFiles | MenuGroup.ItemsCollection.kLispFilesList);
                }
            }
            CUIParent.rePopulateChildNodes();
        }

        private void looadLisp_Click(object sender, EventArgs e)
        {
            CUILispFilesNode parentNode = Parent as CUILispFilesNode;
            // The items are flagged as modified before the dialog opens, so the flag is set even
            // if nothing is loaded.
            mCUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.kLspFiles | MenuGroup.ItemsCollection.kLispFilesList);
            if (parentNode != null)
            {
                parentNode.OnLoadLispFile();
            }
        }

        /// <summary>
        /// Another LISP file node may be dropped next to this one as a sibling.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                new DropPlayloadType[] { new DropPlayloadType(typeof(CUILispFileNode), AllowedDropType.Sibling)
        };
    }
}
