/*
 * Extends a WinForms tree view with multi-node selection, buffered painting, custom check boxes
 * and drag and drop of customization elements. Mouse and key handlers funnel through
 * OnBeforeSelect and OnStartSelect, which add to, range-fill or replace mSelectedNodes. SelectNode
 * highlights nodes by setting their colors, and FireSelectedItemEvent reports the set to a parent
 * TreeViewControl. A drag carries the sorted selection. OnDragOver records the pointer zone in
 * mNodeOverMode and an index path in mNodeMap, which OnDragDrop reads to reorder, move or clone
 * elements and then reselect them by Tag. Check states travel as state image indices through tree
 * view messages.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Windows;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The native SelectedNode is only the focused node; mSelectedNodes holds every highlighted
    /// node. Ctrl and Shift additions are limited to nodes that share SelectedNode's parent.
    /// </summary>
    public class MultiSelectTreeview : TreeView
    {
        /// <summary>
        /// Check state indices, used both as positions in mCheckedImgList and as the values shifted
        /// into a node's state image bits. They combine by bitwise OR: Unchecked (1) | Checked (2)
        /// gives Indeterminate (3), which ChangeParent relies on.
        /// </summary>
        public const int NoCheck = 0;
        public const int Unchecked = 1;
        public const int Checked = 2;
        public const int Indeterminate = 3;

        /// <summary>The state that hides a node's check box.</summary>
        public static class CheckboxState
        {
            public const int Invisible = NoCheck;
        }

        /// <summary>
        /// Selects the state image list, not the normal one, in TVM_SETIMAGELIST; the state list
        /// supplies the check box pictures.
        /// </summary>
        const uint TVSIL_STATE = 2u;

        //GetItem/SetItem mask flags
        const uint TVIF_STATE = 8u;
        /// <summary>
        /// TVIF_STATE together with TVIF_HANDLE tells the control that hItem names the item and
        /// that only the state and stateMask fields are used.
        /// </summary>
        const uint TVIF_HANDLE = 16u;

        //TreeView Messages
        const uint TV_FIRST = 0x1100;
        /// <summary>
        /// ANSI message variants. The mask never requests text, so only the handle and state fields
        /// are exchanged.
        /// </summary>
        const uint TVM_GETITEMA = 0x1100 + 12;
        const uint TVM_SETITEMA = 0x1100 + 13;
        const uint TVM_SETIMAGELIST = 0x1100 + 9;

        //Mask values
        const uint TVIS_STATEIMAGEMASK = 0xF000;
        const int GWL_STYLE = -16; //hex constant for GetWindowLong()
        const int TVS_CHECKBOXES = 0x00000100; //style for as checkboxes

        /// <summary>
        /// Laid out field by field to match the native item structure. Being a class, it is passed
        /// to SendMessage as a pointer, and GetCheckState reads state back from the same instance
        /// after the call.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private class TVITEMA
        {
            public uint mask = 0;
            public IntPtr hItem = IntPtr.Zero;
            public uint state = 0;
            public uint stateMask = 0;
            public uint pszText = 0;
            public int cchTextMax = 0;
            public int iImage = 0;
            public int iSelectedImage = 0;
            public int cChildren = 0;
            public uint lParam = 0;
        }

        #region API stuff
        [DllImport("user32.dll", SetLastError = true)]
        static extern int GetWindowLong(IntPtr hWnd, int nIndex);

        [DllImport("user32.dll", SetLastError = true)]
        static extern int SetWindowLong(IntPtr hWnd, int nIndex, int dwNewLong);

        /// <summary>
        /// SendMessage under a name that fits its use here. For TVM_GETITEM and TVM_SETITEM the
        /// reply is zero on failure, and both check state methods turn that into an exception.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        static extern uint GetSetCheckState(IntPtr hwnd, uint msg, uint zero, TVITEMA item);
        /// <summary>
        /// SendMessage overload for TVM_SETIMAGELIST, whose last argument is an image list handle;
        /// IntPtr.Zero removes the list.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        static extern uint SetImageList(IntPtr hwnd, uint msg, uint imageListType, IntPtr imageList);
        #endregion API stuff

        /// <summary>
        /// Orders nodes by their position among their own siblings, which gives tree order for a
        /// selection taken from one parent. Nodes under different parents with equal Index compare
        /// as equal.
        /// </summary>
        private class TreeNodeComparer : IComparer
        {
            public int Compare(Object x, Object y)
            {
                TreeNode tx = (TreeNode)x;
                TreeNode ty = (TreeNode)y;
                return tx.Index.CompareTo(ty.Index);

            }
        }
        #region Private variables
        /// <summary>
        /// Where the pointer sits on the hovered row during a drag. OnDragOver sets Top for the
        /// upper third, Bottom for the lower third and Middle between. Middle means drop into the
        /// node; the other two mean drop before or after it.
        /// </summary>
        internal enum NodeOverMode { Top = 0, Middle = 1, Bottom = 2 }
        private bool mAllowDrag = true;
        /// <summary>
        /// Written by OnDragOver and read by OnDragDrop, cloneTreeNodes, movingTreeNodes and
        /// DropCommandEntries; pasteTreeNode and duplicateTreeNode force it to Middle.
        /// </summary>
        private NodeOverMode mNodeOverMode = NodeOverMode.Middle;

        // When the default selection is activated (the first root node is selected)
        // It became false on any other selection.
        static ImageList _cachedImageList = null;
        /// <summary>
        /// While this is set, OnMouseDown clears the whole selection, so the first click does not
        /// extend the default selection.
        /// </summary>
        private bool bDefaultSelectionActivated = false;
        /// <summary>
        /// Off-screen buffer the size of the control. On WM_PAINT the tree and the Paint handlers
        /// draw into it, and it is then copied to the screen in one step. OnResize recreates it.
        /// </summary>
        Bitmap internalBitmap;
        Graphics internalGraphics;
        /// <summary>
        /// True only while the base control processes TVM_DELETEITEM. OnStartSelect then ignores
        /// Ctrl and Shift, so selection changes caused by the deletion replace the selection
        /// instead of extending it.
        /// </summary>
        private bool m_bInsideTVM_DELETEITEM = false;

        /// <summary>
        /// Every highlighted node, in the order added; the last entry is the anchor used by Shift
        /// range selection. It holds TreeNode objects, which most code casts to CUITreeNode.
        /// </summary>
        ArrayList mSelectedNodes;
        private Timer autoExpandTimer = new Timer();
        private Timer treeNodeEditorTimer = new Timer();
        /// <summary>
        /// Set by OnDragEnter, which every OnDragOver also calls, and cleared when a drop or a
        /// leave ends the drag; exposed as IsDragging.
        /// </summary>
        bool mDragging = false;
        bool mOverrideContextMenu = false;
        /// <summary>
        /// Records whether OnKeyDown consumed the key, so OnKeyPress can mark the matching
        /// character as handled too.
        /// </summary>
        bool mKeyHandled = false;
        /// <summary>
        /// Guards OnBeforeSelect against re-entry, because assigning SelectedNode from inside it
        /// raises the event again.
        /// </summary>
        bool mInsideOnBeforeSelect = false;
        /// <summary>
        /// Node under the pointer at mouse down, or null if the press missed every node; OnMouseUp
        /// returns at once when it is null.
        /// </summary>
        TreeNode mMouseDownNode = null;
        /// <summary>
        /// A node just removed by Ctrl+click. The next OnBeforeSelect for that node is cancelled
        /// once, so the node is not selected again.
        /// </summary>
        TreeNode mNodeUnSelected = null;
        /// <summary>
        /// Whether mMouseDownNode was already selected at mouse down; OnMouseUp uses it to decide
        /// click-to-rename and Ctrl+click removal.
        /// </summary>
        bool mMouseDownNodeSelected = false;
        /// <summary>
        /// Set by a double click, so the mouse up that follows skips the click handling.
        /// </summary>
        bool dbClicked = false;
        /// <summary>
        /// Index path of the node last hovered during a drag, such as "0|3|2". It is emptied when
        /// the position is refused, and OnDragDrop ignores node drops while it is empty.
        /// </summary>
        string mNodeMap;
        /// <summary>
        /// While true, OnAfterSelect does not raise AfterSelect. OnItemDrag sets it when it focuses
        /// the dragged node, and clears it after firing the selection event itself.
        /// </summary>
        bool mSupressAfterSelectEvent = false;
        /// <summary>
        /// Node that received the last drop feedback; read through CurrentNodeOver and reset at the
        /// start of each drag.
        /// </summary>
        private TreeNode mCurrentNodeOver;
        /// <summary>
        /// Node waiting for the auto-expand timer. A non-null value means a timer is pending, and
        /// startAutoExpandTimer will not start another.
        /// </summary>
        TreeNode mNodeToExpand = null;
        /// <summary>
        /// Node that treeNodeEditorTimer renames when it fires.
        /// </summary>
        CUITreeNode mNodeToEdit = null;

        /// <summary>
        /// State image list last applied through CheckStateImageList; the ImageList and CheckBoxes
        /// setters apply it again.
        /// </summary>
        protected ImageList checkStateImages;
        protected ImageList mCheckedImgList;
        /// <summary>
        /// Set while a check box click is processed, so the mouse up that ends that click opens no
        /// context menu; OnMouseUp resets it.
        /// </summary>
        bool mCheckingInProgress;
        #endregion Private variables

        /// <summary>
        /// Adds the named icon from the global resources when it exists. A missing resource adds
        /// nothing, which shifts every later image to a lower index.
        /// </summary>
        private void AddGlobalIcon(ImageList im, String rcname)
        {
            Icon icon = (Icon)GlobalResources.GetObject(rcname);

            if (icon != null)
            {
                im.Images.Add(icon);
                icon.Dispose();
            }
        }

        private Icon QuadatorAppIcon()
        {
            return Visuals.ApplicationIcon;
        }

        //Constructor
        public MultiSelectTreeview()
        {
            // Builds the node image list once per process and shares it through a static field. It
            // then builds a per-instance check box image list and installs it as the state image
            // list.
            mSelectedNodes = new ArrayList();
            // Later instances reuse the list built by the first one, and the icons are not loaded
            // again.
            if (_cachedImageList != null)
            {
                ImageList = _cachedImageList;
            }
            else
            {
                // Node image indices refer to positions in this list, so the order of the calls
                // below matters. The repeated names keep later entries at their positions.
                ImageList im = new ImageList();
                im.ImageSize = new Size(16, 16);
                im.TransparentColor = Color.Transparent;
                im.ColorDepth = ColorDepth.Depth32Bit;

                AddGlobalIcon(im, "WorkSpacesCollectionTreeNode_16");
                AddGlobalIcon(im, "WorkSpaceItemTreeNode_16");
                AddGlobalIcon(im, "ToolbarsCollectionTreeNode_16");
                AddGlobalIcon(im, "ToolbarItemTreeNode_16");
                AddGlobalIcon(im, "MenusCollectionTreeNode_16");
                AddGlobalIcon(im, "MenusItemTreeNode_16");
                AddGlobalIcon(im, "partial_CUI_files_16");
                AddGlobalIcon(im, "partial_CUI_files_16");
                AddGlobalIcon(im, "ShortcutMenusCollectionTreeNode_16");
                AddGlobalIcon(im, "ShortcutMenuItemTreeNode_16");
                AddGlobalIcon(im, "mouseButtons_collection_16");
                AddGlobalIcon(im, "mouseButtons_16");
                AddGlobalIcon(im, "keyboardShortcuts_collection_16");
                AddGlobalIcon(im, "shortcutKeys_collection_16");
                AddGlobalIcon(im, "shortcutKeys_16");
                AddGlobalIcon(im, "temporaryOveridesCollection_16");
                AddGlobalIcon(im, "temporaryOverides_16");
                AddGlobalIcon(im, "LISP_files_collection_16");
                AddGlobalIcon(im, "LISP_files_16");
                AddGlobalIcon(im, "legacyCollection_16");
                AddGlobalIcon(im, "tabletMenus_16");
                AddGlobalIcon(im, "tabletButtonCollection_16");
                AddGlobalIcon(im, "screenMenus_collection_16");
                AddGlobalIcon(im, "imageTilesMenu_16");
                AddGlobalIcon(im, "palettesColletion_16");
                AddGlobalIcon(im, "genericCommandIcon_16");
                AddGlobalIcon(im, "genericCommandIcon_16");
                AddGlobalIcon(im, "doubleClickActions_collection_16");
                AddGlobalIcon(im, "doubleClickActions_16");
                AddGlobalIcon(im, "doubleClickActionsItem_Error_16");
                AddGlobalIcon(im, "CommandLineESW_icon");
                AddGlobalIcon(im, "PropertiesESW_icon");
                AddGlobalIcon(im, "ToolsPalettesESW_icon");
                AddGlobalIcon(im, "DesignCenterESW_icon");
                AddGlobalIcon(im, "SheetSetMgrESW_icon");
                AddGlobalIcon(im, "InfoPaletteESW");
                AddGlobalIcon(im, "DBConnectESW_icon");
                AddGlobalIcon(im, "MarkupSetManagerESW_icon");
                AddGlobalIcon(im, "QuickCalcESW_icon");
                AddGlobalIcon(im, "ExternalReferenceMgrESW_icon");
                AddGlobalIcon(im, "VisualStylesMgrESW_icon");
                AddGlobalIcon(im, "DashboardESW");
                AddGlobalIcon(im, "AdvancedRenderSettingsESW_icon");
                AddGlobalIcon(im, "MaterialsBrowserESW_icon");
                AddGlobalIcon(im, "MaterialsEditorESW_icon");
                AddGlobalIcon(im, "LightListESW_icon");
                AddGlobalIcon(im, "SunPropertiesESW_icon");
                AddGlobalIcon(im, "LayerPropertiesMgrESW_icon");
                AddGlobalIcon(im, "RibbonESW_icon");
                AddGlobalIcon(im, "QuickPropertiesCollectionTreeNode_16");
                AddGlobalIcon(im, "RolloverTooltipsCollectionTreeNode_16");

                AddGlobalIcon(im, "quickAccessToolbar_collection_16");
                AddGlobalIcon(im, "quickAccessToolbar_16");

                AddGlobalIcon(im, "RibbonRootNode_16");
                AddGlobalIcon(im, "RibbonTabsCollectionTreeNode_16");
                AddGlobalIcon(im, "RibbonTabItemTreeNode_16");
                AddGlobalIcon(im, "RibbonContextualTabStatesNode_16");
                AddGlobalIcon(im, "RibbonContextualTabStatesItemNode_16");
                AddGlobalIcon(im, "RibbonPanelsCollectionTreeNode_16");
                AddGlobalIcon(im, "RibbonPanelItemTreeNode_16");
                AddGlobalIcon(im, "RibbonPanelItemTreeNode_16");
                AddGlobalIcon(im, "RibbonPanelItemTreeNode_16");
                AddGlobalIcon(im, "RibbonFlyoutNode_16");
                AddGlobalIcon(im, "RibbonPanelDialogBoxLauncher_16");

                // The application icon goes last and only when a host application is present, so
                // its index depends on how many icons loaded.
                if (HostApplicationServices.Current != null)
                {
                    im.Images.Add(QuadatorAppIcon());
                }
                _cachedImageList = im;
                ImageList = im;
            }

            // Four images at positions 0 to 3, matching NoCheck, Unchecked, Checked and
            // Indeterminate. The native control reads state image index 0 as no state image, so
            // the first entry only fills that slot.
            mCheckedImgList = new ImageList();
            mCheckedImgList.ColorDepth = ColorDepth.Depth32Bit;
            mCheckedImgList.ImageSize = new Size(16, 16);
            mCheckedImgList.TransparentColor = Color.Transparent;
            AddGlobalIcon(mCheckedImgList, "CheckedImageList00");
            AddGlobalIcon(mCheckedImgList, "Checkbox_unchecked");
            AddGlobalIcon(mCheckedImgList, "Checkbox_checked");
            AddGlobalIcon(mCheckedImgList, "Checkbox_indeterminate");
            // The setter reads Handle, which creates the native window here if it does not exist
            // yet.
            CheckStateImageList = mCheckedImgList;

            // Keeps highlighting visible when the control loses focus; SelectNode then paints the
            // multi-selection with the inactive colors.
            HideSelection = false;
        }

        /// <summary>
        /// Disposes the graphics before the bitmap it draws on. The fields keep their references,
        /// so callers must replace them before use, as OnResize does.
        /// </summary>
        protected void DisposeInternal()
        {
            if (internalGraphics != null)
            {
                internalGraphics.Dispose();
            }
            if (internalBitmap != null)
            {
                internalBitmap.Dispose();
            }

        }


        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                DisposeInternal();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Keeps the paint buffer the same size as the control. A zero width or height keeps the
        /// old buffer, since a Bitmap cannot have a zero dimension; a later size change recreates
        /// it.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            if (internalBitmap == null ||
               internalBitmap.Width != Width || internalBitmap.Height != Height)
            {
                if (Width != 0 && Height != 0)
                {
                    DisposeInternal();
                    internalBitmap = new Bitmap(Width, Height);
                    internalGraphics = Graphics.FromImage(internalBitmap);
                }
            }
        }

        /// <summary>
        /// Paints through the off-screen buffer and flags item deletion; every other message goes
        /// to the base control.
        /// </summary>
        protected override void WndProc(ref Message message)
        {
            //Fix: FB2531944: Deleting the first item (whether selected or not) produces a flickering effect
            if (message.Msg == WndMsg.TVM_DELETEITEM)
            {
                try
                {
                    // The flag is reset in finally, so an exception during deletion cannot leave
                    // Ctrl and Shift selection disabled.
                    m_bInsideTVM_DELETEITEM = true;
                    base.WndProc(ref message);
                }
                finally
                {
                    m_bInsideTVM_DELETEITEM = false;
                }
            }
            else if (message.Msg == WndMsg.WM_PAINT)
            {
                // The buffer may not exist yet when the first paint arrives before any resize.
                if (internalGraphics == null)
                    OnResize(EventArgs.Empty);

                Win32.RECT rect = new Win32.RECT();
                // Paints only when part of the window is invalid; otherwise the base control
                // handles the message.
                if (Win32.GetUpdateRect(message.HWnd, out rect, false) != 0)
                {
                    Win32.PAINTSTRUCT ps = new Win32.PAINTSTRUCT();
                    IntPtr hdc = Win32.BeginPaint(message.HWnd, out ps);
                    Graphics g = Graphics.FromHdc(hdc);
                    try
                    {
                        // The native control renders its items into the buffer through
                        // WM_PRINTCLIENT. OnPaint then lets Paint handlers draw on that image for
                        // the invalid rectangle, and the finished bitmap is copied to the window
                        // in one draw.
                        IntPtr privateHdc = internalGraphics.GetHdc();
                        Message dm = Message.Create(Handle, WndMsg.WM_PRINTCLIENT, privateHdc, IntPtr.Zero);
                        DefWndProc(ref dm);
                        internalGraphics.ReleaseHdc(privateHdc);
                        OnPaint(new PaintEventArgs(internalGraphics, Rectangle.FromLTRB(rect.left, rect.top, rect.right, rect.bottom)));
                        g.DrawImage(internalBitmap, 0, 0);
                    }
                    finally
                    {
                        if (g != null)
                        {
                            g.Dispose();
                        }
                    }
                    // EndPaint pairs with BeginPaint and validates the region, so the window stops
                    // receiving WM_PAINT for it.
                    Win32.EndPaint(message.HWnd, ref ps);
                }
                else
                {
                    base.WndProc(ref message);
                }
            }
            else if (message.Msg == 0x0014) // WM_ERASEBKGND
            {
                // The background is painted with the buffered image.
            }
            else
            {
                base.WndProc(ref message);
            }
        }
        /// <summary>
        /// Redeclared so the Paint event shows in the designer and in code completion. Handlers are
        /// stored on the base event, which the WM_PAINT handler raises through OnPaint.
        /// </summary>
        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always)]
        public new event PaintEventHandler Paint
        {
            add
            {
                base.Paint += value;
            }
            remove
            {
                base.Paint -= value;
            }
        }

        #region Public properties

        /// <summary>
        /// Gets or sets the selected nodes as ArrayList
        /// </summary>
        [Category("Selection"), Description("Gets or sets the selected nodes as ArrayList")]
        public ICollection SelectedNodes
        {
            // Returns the live list itself, so callers see later selection changes.
            get
            {
                return mSelectedNodes;
            }
        }

        /// <summary>
        /// Copies the selection and sorts the copy by sibling index, so mSelectedNodes keeps its
        /// click order and its anchor. For nodes picked in the order 5, 2, 3 the result is 2, 3, 5.
        /// </summary>
        public ICollection GetOrderedSelection()
        {
            ArrayList ordered = new ArrayList(mSelectedNodes);
            ordered.Sort(new TreeNodeComparer());
            return ordered;
        }

        public bool AllowDrag
        {
            get
            {
                return mAllowDrag;
            }
            set
            {
                mAllowDrag = value;
            }
        }

        public bool IsDragging
        {
            get
            {
                return mDragging;
            }
        }

        public bool OverrideContextMenu
        {
            get
            {
                return mOverrideContextMenu;
            }
            set
            {
                mOverrideContextMenu = value;
            }
        }
        #endregion Public properties

        #region Public methods
        /// <summary>
        /// Reports the whole selection to the parent, and only when the parent is a TreeViewControl
        /// and at least one node is selected.
        /// </summary>
        private void FireSelectedItemEvent()
        {
            Control parent = Parent;
            TreeViewControl tv = parent as TreeViewControl;
            if (tv != null && mSelectedNodes.Count > 0)
            {
                tv.FireSelectedItemEvent(new TVCItemSelectedArgs(mSelectedNodes));
            }
        }

        /// <summary>
        /// Ctrl and Shift additions must share a parent with SelectedNode; with nothing selected,
        /// any node qualifies.
        /// </summary>
        private bool IsSameKindNodeInSelected(TreeNode node1)
        {
            if (mSelectedNodes.Count == 0 || SelectedNode == null)
                return true; // always true
            else
                return IsSameKindNode(node1, SelectedNode);
        }

        /// <summary>
        /// Two nodes are of the same kind when they have the same parent; two root nodes both have
        /// a null parent and so count as the same kind.
        /// </summary>
        private bool IsSameKindNode(TreeNode node1, TreeNode node2)
        {
            return node1.Parent == node2.Parent;
        }

        /// <summary>
        /// True when the runtime types are equal or one derives from the other.
        /// </summary>
        private bool isSimilarType(object o1, object o2)
        {
            Type t1 = o1.GetType();
            Type t2 = o2.GetType();
            if (t1 == t2 || t1.IsSubclassOf(t2) || t2.IsSubclassOf(t1))
                return true;
            return false;
        }

        [Conditional("DEBUG")]
        private void AssertSelectionConsistency()
        {
            int count = mSelectedNodes.Count;
            for (int i = 0; i < count; i++)
            {
                for (int j = 0; j < count; j++)
                {
                }
            }
        }

        /// <summary>
        /// With an empty selection, selects the first root node and marks the selection as default,
        /// so the next mouse press clears it. With an existing selection it only repaints and fires
        /// the event. An empty tree leaves the selection empty.
        /// </summary>
        public void SetDefaultSelection()
        {
            if (mSelectedNodes.Count == 0)
            {
                TreeNodeCollection nodes = Nodes; // Gets the collection
                foreach (TreeNode node in nodes)  // Get the first node
                {
                    mSelectedNodes.Add(node);
                    bDefaultSelectionActivated = true;
                    break;
                }
            }
            SelectNodes();

        }

        /// <summary>
        /// The last entry becomes SelectedNode (the focused node), and the rest are placed before it.
        /// The list passed in is changed: its last element is removed.
        /// </summary>
        public void SelectNodes(ArrayList nodes)
        {
            // Clearing first and setting SelectedNode to null makes the later assignment a real
            // selection change, even when lastNode was already selected.
            ClearSelectedNodes();
            SelectedNode = null;

            // With an empty list the selection stays empty, SelectedNode stays null and no event
            // fires.
            if (nodes.Count > 0)
            {
                TreeNode lastNode = nodes[nodes.Count - 1] as TreeNode;
                // Don't trigger TreeNode.OnAfterSelect from here (SP2 integration request)
                // MultiSelectTreeview will fire the selected item event by itself.

                nodes.RemoveAt(nodes.Count - 1);

                // Assigning SelectedNode runs OnBeforeSelect and OnStartSelect, which, with no
                // modifier key held, leave lastNode as the only entry. The other nodes are
                // inserted in front of it so it stays last, where Shift range selection takes its
                // anchor. For [A, B, C], C becomes SelectedNode and the list ends as [A, B, C].
                SelectedNode = lastNode;

                // Bug fix: FB925154 - Copy and paste of Panel overrides the existing one
                mSelectedNodes.InsertRange(0, nodes);
                SelectNodes();
            }
        }
        #endregion Public methods

        #region selection management
        /// <summary>
        /// Repaints each selected node without firing per node, then fires one event for the whole
        /// set.
        /// </summary>
        private void SelectNodes()
        {
            foreach (TreeNode tn in mSelectedNodes)
            {
                SelectNode(tn, false);
            }

            FireSelectedItemEvent();
        }

        /// <summary>
        /// The event is not fired from here while the left button is down, because a left press may
        /// still become a drag, which OnItemDrag reports itself. Keyboard selection and other
        /// buttons fire at once.
        /// </summary>
        private void SelectNode(TreeNode node)
        {
            SelectNode(node, (Control.MouseButtons != MouseButtons.Left));
        }

        /// <summary>
        /// Highlights by setting node colors instead of using native selection; nodes no longer in
        /// a tree are skipped. A focused tree uses the highlight colors and an unfocused one the
        /// control colors, which is why OnGotFocus and OnLostFocus repaint through here.
        /// </summary>
        private void SelectNode(TreeNode node, bool fireEvent)
        {

            if (node == null || node.TreeView == null) return;

            CUITreeNode tn = node as CUITreeNode;

            if (Focused)
            {
                tn.BackColor = SystemColors.Highlight;
                tn.ForeColor = SystemColors.HighlightText;
            }
            else
            {
                tn.BackColor = SystemColors.Control;
                tn.ForeColor = SystemColors.ControlText;
            }
            if (fireEvent)
                FireSelectedItemEvent();
        }

        /// <summary>
        /// Repaints the selection in the colors that match the current focus, without firing
        /// events.
        /// </summary>
        private void RedrawSelectedNodes()
        {
            foreach (TreeNode tn in mSelectedNodes)
            {
                SelectNode(tn, false);
            }
        }

        /// <summary>
        /// Returns early when the first entry has left the tree, treating the whole list as
        /// detached; otherwise gives each entry the tree's colors again. The list itself is not
        /// changed.
        /// </summary>
        private void DeselectNodes()
        {
            if (mSelectedNodes.Count == 0)
            {
                return;
            }

            TreeNode nodeSelected = (TreeNode)mSelectedNodes[0];
            if (nodeSelected == null || nodeSelected.TreeView == null)
            {
                return;
            }

            foreach (CUITreeNode tn in mSelectedNodes)
            {
                DeselectNode(tn);
            }
        }

        private void ClearSelectedNodes()
        {
            DeselectNodes(); // causes screen blinking !
            mSelectedNodes.Clear();
        }

        /// <summary>
        /// Undoes SelectNode's colors by copying the tree's own colors; a node outside any tree is
        /// left alone.
        /// </summary>
        private void DeselectNode(TreeNode node)
        {
            if (node.TreeView == null) return;

            CUITreeNode tn = node as CUITreeNode;
            tn.ForeColor = tn.TreeView.ForeColor;
            tn.BackColor = tn.TreeView.BackColor;
        }

        #endregion selection management

        /// <summary>
        /// Ctrl+A handler: every sibling of the first selected node ends up in the list. Siblings
        /// already listed get tree colors from DeselectNode but stay in the list, so the closing
        /// SelectNodes paints them highlighted again together with the newly added ones.
        /// </summary>
        private void SelectAllSiblingNodes()
        {
            if (mSelectedNodes.Count == 0)
            {
                return;
            }

            TreeNode selectedNode = (TreeNode)mSelectedNodes[0];
            TreeNodeCollection nodes = (selectedNode.Parent != null) ? selectedNode.Parent.Nodes : Nodes;
            foreach (TreeNode tn in nodes)
            {
                if (mSelectedNodes.Contains(tn))
                {
                    DeselectNode(tn);
                }
                else if (IsSameKindNode(selectedNode, tn))
                {
                    mSelectedNodes.Add(tn);
                    bDefaultSelectionActivated = false;
                }
            }
            SelectNodes();
        }

        /// <summary>
        /// Handles shortcut keys before the base control does; cases that set mKeyHandled also mark
        /// the matching KeyPress as handled. The duplicate, copy and paste commands act on
        /// SelectedNode only, and only when that node allows them.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            mKeyHandled = false;
            switch (e.KeyData)
            {
                // Select all
                case (Keys.A | Keys.Control):
                    SelectAllSiblingNodes();
                    mKeyHandled = e.Handled = true;
                    break;

                // Clear selection
                case (Keys.Escape):
                    // Escape shrinks the selection to the focused node, or to nothing when no node
                    // is focused.
                    ClearSelectedNodes();
                    if (SelectedNode != null)
                    {
                        mSelectedNodes.Add(SelectedNode);
                        bDefaultSelectionActivated = false;
                    }

                    SelectNodes();
                    mKeyHandled = e.Handled = true;
                    break;

                // Duplicate
                case (Keys.D | Keys.Control):
                    {
                        if (mSelectedNodes.Count >= 1)
                        {
                            CUITreeNode tn = SelectedNode as CUITreeNode;
                            if (tn != null && tn.IsDuplicateAllowed())
                            {
                                tn.cm_Duplicate_Click(null, null);
                            }
                        }
                        break;
                    }

                // Copy
                case (Keys.C | Keys.Control):
                    {
                        if (mSelectedNodes.Count >= 1)
                        {
                            CUITreeNode tn = SelectedNode as CUITreeNode;
                            if (tn != null && tn.IsCopyAllowed())
                            {
                                tn.cm_Copy_Click(null, null);
                            }
                        }
                        break;
                    }

                // Paste
                case (Keys.V | Keys.Control):
                    {
                        if (mSelectedNodes.Count >= 1)
                        {
                            CUITreeNode tn = SelectedNode as CUITreeNode;
                            if (tn != null && tn.IsPasteAllowed())
                            {
                                tn.cm_Paste_Click(null, null);
                            }
                        }
                        break;
                    }

                // Backward
                case (Keys.B | Keys.Control):
                    break;
            }
            // Any key press cancels a pending click-to-rename.
            if (treeNodeEditorTimer.Enabled)
                treeNodeEditorTimer.Stop();
            base.OnKeyDown(e);
        }

        /// <summary>
        /// Deletes every selected node or none: a single node that cannot be deleted cancels the
        /// whole request. The confirmation text depends on whether more than one node is selected.
        /// includeSubNodes picks DeleteTree over Delete for each node.
        /// </summary>
        public void RemoveSelectedNodes(bool includeSubNodes, bool bSuppressConfirm)
        {

            foreach (CUITreeNode tn in mSelectedNodes)
            {
                if (!tn.IsDeleteable())
                    return;
            }

            if (!bSuppressConfirm && !MainForm.ConfirmDelete((1 < mSelectedNodes.Count)))
            {
                return;
            }

            // Works on an array snapshot, so any change to mSelectedNodes while nodes are deleted
            // does not disturb the loop.
            CUITreeNode[] nodes = (CUITreeNode[])mSelectedNodes.ToArray(typeof(CUITreeNode));
            for (int i = 0; i < nodes.Length; i++)
            {
                if (includeSubNodes)
                    nodes[i].DeleteTree();
                else
                    nodes[i].Delete();
            }
            // After the deletion, the parent of a tablet button, mouse button or tablet menu node
            // is rebuilt.
            if (SelectedNode is CUITabletButtonNode || SelectedNode is CUIMouseButtonNode || SelectedNode is CUITabletMenuNode)
            {
                CUITreeNode tn = SelectedNode.Parent as CUITreeNode;
                tn.rePopulateChildNodes();
            }

            // Raises AfterSelect for whichever node has focus after the deletion, so listeners
            // refresh.
            if (SelectedNode != null)
                OnAfterSelect(new TreeViewEventArgs(SelectedNode));
        }

        /// <summary>
        /// Handles Delete, F2 and the context menu key here, and base processing still runs for
        /// every key. Delete is skipped during label editing and for tablet rows, tablet columns
        /// and panel separators. Menus and sub menus are deleted with their children after
        /// confirmation, and the item types in the second test are deleted without confirmation.
        /// Every other type is deleted alone after confirmation.
        /// </summary>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            if ((keyData & Keys.KeyCode) == Keys.Delete
                && !LabelEdit
                // bug fix #253149
                && !(SelectedNode is CUITabletMenuRowNode)
                && !(SelectedNode is CUITabletMenuColumnNode)
                && !(SelectedNode is CUIPanelSeparatorNode)
                )
            {
                if (SelectedNode is CUIMenuNode || SelectedNode is CUIMenusNode || SelectedNode is CUISubMenuNode)
                    RemoveSelectedNodes(true, false);
                else if (SelectedNode is CUIMenuItemNode || SelectedNode is CUIToolbarItemNode || SelectedNode is CUIPanelItemNode || SelectedNode is CUILispFileNode)
                    RemoveSelectedNodes(false, true);
                else
                    RemoveSelectedNodes(false, false);
            }

            // Rename through F2 works only when exactly one node is selected.
            if ((keyData & Keys.KeyCode) == Keys.F2
                && mSelectedNodes.Count == 1)
            {
                CUITreeNode tn = SelectedNode as CUITreeNode;

                if (tn != null && tn.IsRenameable())
                    tn.cm_Rename_Click(null, null);
            }

            // When the ContextMenu key is pressed then the context menu is hook up
            // to the TreeNode.
            if ((keyData & Keys.KeyCode) == Keys.Apps)
            {
                CUITreeNode tn = SelectedNode as CUITreeNode;
                if (tn != null)
                {
                    // Opens the node's menu at the middle of its bottom edge: for bounds with left
                    // 40, width 60 and bottom 120 the point is (70, 120). Without a customization
                    // node, the parent's default menu is shown.
                    Rectangle node = tn.Bounds;
                    tn.OnShowContextMenu(new Point(node.Left + node.Width / 2, node.Bottom));
                }
                else
                {
                    TreeViewControl tvc = Parent as TreeViewControl;
                    if (tvc != null)
                        tvc.ShowDefaultContextMenu();
                }
            }

            return base.ProcessDialogKey(keyData);
        }

        /// <summary>
        /// Suppresses the character produced by a key that OnKeyDown already handled, such as
        /// Ctrl+A.
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            e.Handled = mKeyHandled;

            base.OnKeyPress(e);
        }

        /// <summary>
        /// With more than one node selected, Escape is not treated as an input key, so it goes
        /// through dialog key processing first.
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            if (keyData == Keys.Escape && mSelectedNodes.Count > 1)
            {
                return false;
            }

            return base.IsInputKey(keyData);
        }

        /// <summary>
        /// Repaints the selection in the inactive colors.
        /// </summary>
        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            RedrawSelectedNodes();
        }

        /// <summary>
        /// Raises AfterSelect again for the focused node so listeners catch up, then repaints the
        /// selection in the active colors.
        /// </summary>
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (SelectedNode != null)
                OnAfterSelect(new TreeViewEventArgs(SelectedNode));
            RedrawSelectedNodes();
        }

        /// <summary>
        /// Replaces native single selection with the multi-selection logic. Nested calls, raised
        /// when SelectedNode is assigned below, only set Cancel and return, and so do calls for the
        /// node just removed by Ctrl+click. Otherwise the base event runs, the focused node is set,
        /// the selection is allowed and OnStartSelect updates mSelectedNodes.
        /// </summary>
        protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
        {
            // Setting e.Cancel to true will avoid that the default
            // logic is executed. This will preserve our selection
            // when we start a drag.
            e.Cancel = true;

            if (mInsideOnBeforeSelect) return;
            if (e.Node == mNodeUnSelected)
            {
                mNodeUnSelected = null;
                return;
            }

            mInsideOnBeforeSelect = true;
            try
            {
                base.OnBeforeSelect(e);
                // Fix: 69003: "Duplicate" and "Extrude" buttons aren't enabled
                if (SelectedNode != e.Node)
                    SelectedNode = e.Node; // Updates the "selected node" in the treeview.
                e.Cancel = false;
                OnStartSelect(e.Node);
            }
            finally
            {
                mInsideOnBeforeSelect = false;
            }
        }

        /// <summary>
        /// Decides how the newly focused node changes the selection. Ctrl alone adds it and Shift
        /// alone fills a range; both require the node to share SelectedNode's parent and are
        /// ignored during item deletion. Every other case, Ctrl+Shift included, replaces the
        /// selection with the node.
        /// </summary>
        protected void OnStartSelect(TreeNode node)
        {
            CUITreeNode tn = node as CUITreeNode;

            if (tn == null) return;

            bool doMultiSelect = ((Control.ModifierKeys == Keys.Control) &&
                            IsSameKindNodeInSelected(tn) &&
                            !m_bInsideTVM_DELETEITEM);   // ctrl + mouse down
            bool doRangeSelect = ((Control.ModifierKeys == Keys.Shift) &&
                            IsSameKindNodeInSelected(tn) &&
                            !m_bInsideTVM_DELETEITEM);   // shift + mouse down

            // The range runs from the clicked node to the anchor, the last entry of the list,
            // using indices among siblings. With anchor index 2 and clicked index 5, l is 3 and
            // the loop adds nodes 5, 4, 3 and 2 through PrevNode. The anchor is added last, so it
            // stays the anchor for the next Shift+click.
            if (doRangeSelect && mSelectedNodes.Count > 0)
            {
                TreeNode anchorNode = (TreeNode)mSelectedNodes[mSelectedNodes.Count - 1];

                TreeNode currentNode = tn;

                int anchorIndex = anchorNode.Index;
                int currentIndex = currentNode.Index;
                //+Deselect nodes first
                ClearSelectedNodes();
                TreeNode picker = currentNode;
                int l = Math.Abs(currentIndex - anchorIndex);
                for (int i = l; i >= 0; i--) // Include the current index in the range
                {
                    mSelectedNodes.Add(picker);
                    bDefaultSelectionActivated = false;

                    if (anchorIndex > currentIndex)
                        picker = picker.NextNode;
                    else
                        picker = picker.PrevNode;
                }

                SelectNodes();
            }
            else if (doMultiSelect)
            {
                // Check whether the node isn't alreaduy selected.
                if (!mSelectedNodes.Contains(tn))
                {
                    mSelectedNodes.Add(tn);
                    bDefaultSelectionActivated = false;
                }
                // A node that is already selected is only repainted here; OnMouseUp removes it on
                // Ctrl+click.
                SelectNode(tn);
            }
            else
            {
                // A plain click makes the node the only selected node.
                ClearSelectedNodes();
                mSelectedNodes.Add(tn);
                bDefaultSelectionActivated = false;
                SelectNode(tn);
            }
        }

        /// <summary>
        /// Clears a default selection first, then records the node under the pointer and whether it
        /// was already selected. It also cancels a pending rename, so the second press of a double
        /// click stops the timer started by the first.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Bug fix: B156029, The treview item should not be initially selected
            if (bDefaultSelectionActivated)
            {
                ClearSelectedNodes();
                bDefaultSelectionActivated = false;
            }
            base.OnMouseDown(e);

            mMouseDownNode = GetNodeAt(new Point(e.X, e.Y));
            mMouseDownNodeSelected = mSelectedNodes.Contains(mMouseDownNode);

            if (treeNodeEditorTimer.Enabled)
                treeNodeEditorTimer.Stop();
        }

        /// <summary>
        /// Finishes a click. The right button shows a context menu, a plain left click on the only
        /// selected node starts a delayed rename, and Ctrl+click on a selected node removes it from
        /// the selection.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);

            // Tricky. When the mouse is up outisde the scope of the tree,
            // we do nothing.

            if (mMouseDownNode == null)
            {
                return;
            }

            // Fix bug: FB1023320 Crash when using LToolbar in workspace.
            if (dbClicked)
            {
                dbClicked = false;
                return;
            }

            if (e.Button == MouseButtons.Right && !mCheckingInProgress)
            {
                // The round trip through screen coordinates gives back the same client point,
                // which is where the menu opens.
                Point scrPos = PointToScreen(new Point(e.X, e.Y));
                Point trPos = PointToClient(scrPos);

                CUITreeNode tn = mMouseDownNode as CUITreeNode;
                if (tn != null)
                {
                    // Right-click moves focus to the node under the pointer before its menu opens.
                    SelectedNode = tn;
                    tn.OnShowContextMenu(trPos);
                }
                else
                {
                    TreeViewControl tvc = Parent as TreeViewControl;
                    if (tvc != null)
                        tvc.ShowDefaultContextMenu();
                }
            }
            else
            {
                bool doMultiSelect = ((Control.ModifierKeys == Keys.Control) && IsSameKindNodeInSelected(mMouseDownNode));

                // bug fix 247512
                CUITreeNode tn;
                // Rename starts only when the released node was the only selection before the
                // press and the release falls inside its bounds. Another press within the 500 ms
                // stops the timer through OnMouseDown.
                if (e.Button == MouseButtons.Left && Control.ModifierKeys == Keys.None
                    && mMouseDownNodeSelected && mSelectedNodes.Count == 1)
                {
                    if (mMouseDownNode.Bounds.Contains(e.X, e.Y))
                    {
                        // Check whether the node is renameable.
                        tn = mMouseDownNode as CUITreeNode;
                        if (tn.IsRenameable() && !treeNodeEditorTimer.Enabled)
                            startEditorTimer(tn, 500); // miliseconds to wait before start editing the node.
                    }
                }// end bug fix 247512

                // Ctrl+click on an already selected node removes it and moves focus to the first
                // other selected node. If it is the only selected node, the loop finds no other
                // node and nothing changes. mNodeUnSelected keeps the native control from
                // selecting it again.
                if (doMultiSelect && mMouseDownNodeSelected)
                {
                    int count = mSelectedNodes.Count;
                    for (int i = 0; i < count; i++)
                    {
                        if (mSelectedNodes[i] != mMouseDownNode)
                        {
                            TreeNode tn1 = (TreeNode)mSelectedNodes[i];
                            DeselectNode(mMouseDownNode);
                            mSelectedNodes.Remove(mMouseDownNode);
                            mNodeUnSelected = mMouseDownNode;
                            SelectedNode = tn1;
                            break;
                        }
                    }
                }
            }
            // Reset on every mouse up that gets past the early returns above.
            mCheckingInProgress = false;
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            dbClicked = true;
            base.OnMouseDoubleClick(e);
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
        }

        /// <summary>
        /// The only gate for AfterSelect in this control; OnItemDrag uses the flag to hold the
        /// event back while it changes the focused node.
        /// </summary>
        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            if (!mSupressAfterSelectEvent)
                base.OnAfterSelect(e);
        }

        #region drag and drop
        /// <summary>
        /// Starts a drag of the ordered selection. A node outside the selection is focused first
        /// with AfterSelect held back, which normally makes it the selection through OnStartSelect.
        /// If the node refuses dragging, or the drag ends with no effect or while AfterSelect is
        /// held back, the selection event is fired once here and the flag cleared.
        /// </summary>
        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            mCurrentNodeOver = null;
            if (!mAllowDrag) { return; }

            if (mSelectedNodes.Count == 0 && e.Item == null)
                return;

            if (!mSelectedNodes.Contains(e.Item))
            {
                mSupressAfterSelectEvent = true;
                SelectedNode = e.Item as TreeNode;
            }

            CUITreeNode CUIitem = e.Item as CUITreeNode;
            if (!CUIitem.IsStartDragAllowed())
            {
                if (mSupressAfterSelectEvent)
                {
                    FireSelectedItemEvent();
                    mSupressAfterSelectEvent = false;
                }
                return;
            }
            // DoDragDrop blocks until the drop ends. The payload carries a sorted copy of the
            // selection and the node the drag started from.
            DragDropEffects dde = DoDragDrop(new DragDropNodes(GetOrderedSelection(), e.Item as TreeNode),
                                                                DragDropEffects.Copy | DragDropEffects.Move);
            // Drop was canceled: the selection was not changed and an
            // OnAfterSelect event will not be fired on mouse up.
            if (dde == DragDropEffects.None || mSupressAfterSelectEvent)
            {
                FireSelectedItemEvent();
                mSupressAfterSelectEvent = false;
            }
        }

        /// <summary>
        /// Maps nodes to their Tag objects, keeping the same order.
        /// </summary>
        private ArrayList getCUIItems(ICollection al)
        {
            ArrayList CUItems = new ArrayList();
            foreach (TreeNode n in al)
            {
                CUItems.Add(n.Tag);
            }
            return CUItems;
        }

        /// <summary>
        /// Applies a drop. Command lists go to DropCommandEntries. Dragged nodes are handled only
        /// when the last OnDragOver stored a position in mNodeMap and a customization node lies
        /// under the cursor. A Move within the dragged node's own parent, or onto that parent,
        /// reorders in place; any other drop moves or clones under a parent derived from mNodeMap
        /// and mNodeOverMode.
        /// </summary>
        protected override void OnDragDrop(DragEventArgs e)
        {
            cancelAutoExpandTimer();
            if (e.Data.GetDataPresent(typeof(CommandList)) && mNodeMap != "")
            {
                // MultSelectTreeView has to fire the itemSelected event
                DropCommandEntries(e);
                base.OnDragDrop(e);
                return;
            }

            // The drop target is recomputed from the cursor position, not taken from the drag
            // arguments.
            CUITreeNode NodeOver = GetNodeAt(this.PointToClient(Cursor.Position)) as CUITreeNode;

            if (e.Data.GetDataPresent(typeof(DragDropNodes)) && mNodeMap != "" && NodeOver != null)
            {
                DragDropNodes ddn = (DragDropNodes)e.Data.GetData(typeof(DragDropNodes));
                CUITreeNode dropPoint = ddn.PointOfDrag as CUITreeNode;
                // The payload's point of drag must be a customization node; otherwise only the
                // base handler runs.
                if (dropPoint == null)
                {
                    base.OnDragDrop(e);
                    return;
                }

                //Move vs Copy
                if ((dropPoint.Parent == NodeOver || dropPoint.Parent == NodeOver.Parent)
                    && e.Effect == DragDropEffects.Move)
                { // Make sure that when dragging over yourself, you just move,
                    // even if Control is down (copy => replace ALL)
                    BeginUpdate();
                    try
                    {
                        // Dropping onto the parent itself places the nodes before its first child,
                        // at the top of the list.
                        if (dropPoint.Parent == NodeOver)
                        {
                            NodeOver = NodeOver.FirstNode as CUITreeNode;
                            mNodeOverMode = NodeOverMode.Top;
                        }

                        // See FB205760: Multiselect without flashing
                        // Copy the data to be restored after the re-insertion
                        ArrayList TF = new ArrayList();  //titles
                        bool isPanelRow = false;
                        foreach (TreeNode node in ddn.TreeNodes)
                        {
                            TF.Add(node.Text);
                            if (node is CUIPanelRowNode)
                                isPanelRow = true;
                        }

                        // Unselect the rows before the move - bug #252708
                        DeselectNodes();

                        ArrayList items;
                        // Panel rows are reordered together with the Tag of each row's first
                        // child, so the panel behind each row moves with it.
                        if (!isPanelRow)
                            items = getCUIItems(ddn.TreeNodes);
                        else
                        {
                            items = new ArrayList();
                            foreach (TreeNode nodeRow in ddn.TreeNodes)
                            {
                                items.Add(nodeRow);
                                // Pass the respective panel - bug #252707
                                if (nodeRow.Nodes.Count > 0)
                                    items.Add(nodeRow.Nodes[0].Tag);
                            }
                        }
                        // mNodeOverMode determines if the drop occurs below (Bottom) or
                        // above (Top) the drop point. bugs 70169 & 70221
                        TreeNodeCollection nodes = NodeOver.OnReorderingNodes(items, NodeOver, mNodeOverMode != NodeOverMode.Top);

                        // find selected treenode again, (fix 70221)
                        TreeNode selectedNode = null;
                        // When the selection changes, the SelectedNodes array store stale data
                        // We need to re-populate the SelectedNodes based on nodes.Tag property
                        ArrayList temp = new ArrayList();
                        // The reorder rebuilds nodes, so the old TreeNode objects in the selection
                        // may be stale. Each moved element is found again by its Tag in the
                        // returned collection; for panel rows, the row is the parent of the node
                        // found.
                        foreach (object obj in items)
                        {
                            selectedNode = FindTreeNodeTag(obj, nodes);
                            if (selectedNode != null)
                            {
                                if (isPanelRow)
                                    selectedNode = selectedNode.Parent;
                                temp.Add(selectedNode);
                            }
                        }

                        // Selects the rebuilt nodes. selectedNode still holds the result of the
                        // last lookup, so the last moved element is scrolled into view when it was
                        // found.
                        SelectNodes(temp); // FB501595 - New undo

                        if (selectedNode != null) // FB508311 - usability of node rearrangement.
                            selectedNode.EnsureVisible();
                    }
                    finally
                    {
                        // Drawing resumes and the drag flag is cleared even when reordering
                        // throws.
                        EndUpdate();
                        mDragging = false;
                    }
                    base.OnDragDrop(e);
                    return;
                }

                // File Case
                bool isControlDown = (Control.ModifierKeys == Keys.Control);
                // A move is possible only without Ctrl and within one customization file;
                // otherwise the nodes cannot be moved.
                bool isSameCUI = (dropPoint.CUIFile == NodeOver.CUIFile);
                bool canMove = !isControlDown && isSameCUI; // dropping with Control always copies

                BeginUpdate();
                try
                {
                    // Get the position of the mouse point, process up and down events.
                    string[] map = mNodeMap.Split('|');
                    // mNodeMap holds indices from the root down to the hovered node, and walking
                    // all but the last index stops on the hovered node's parent. For "0|3|2",
                    // node2 ends as Nodes[0].Nodes[3]. A root-level node has a one-entry path, so
                    // node2 stays null and the hovered node is used.
                    TreeNodeCollection nodes = Nodes;
                    TreeNode node2 = null;
                    for (int i = 0; i < map.Length - 1; i++)
                    {
                        node2 = nodes[int.Parse(map[i])];
                        nodes = nodes[int.Parse(map[i])].Nodes;
                    }
                    CUITreeNode parentNode = node2 as CUITreeNode;
                    // A Middle drop goes into the hovered node; Top and Bottom drops go beside it,
                    // under its parent.
                    if (parentNode == null || mNodeOverMode == NodeOverMode.Middle)
                    {
                        parentNode = NodeOver;
                    }

                    // This holds the types in an array for use with Array.IndexOf() to determine if parentNode is in the List.
                    Type[] TopNodes = {
                                          typeof(CUIMenuNode), typeof(CUIMenusNode),
                                          typeof(CUISubMenuNode), typeof(CUIToolbarNode),
                                          typeof(CUIToolbarsNode), typeof(CUIToolbarFlyoutNode),
                                          typeof(CUIQATToolbarNode), typeof(CUIQATToolbarsNode),
                                          typeof(CUIShortcutMenuNode), typeof(CUIPanelsNode),
                                          typeof(CUIPanelNode), typeof(CUIPanelRowNode),
                                          typeof(CUIPanelFlyoutNode), typeof(CUIRibbonPanelSourceNode),
                                          typeof(CUIRibbonItemNode), typeof(CUIRibbonRowNode),
                                          typeof(CUIWSRibbonPanelNode)
                                    };
                    // Only these parent types accept a move, so drops under any other parent are
                    // never moved. The test uses the exact runtime type, so subclasses of the
                    // listed types do not count.
                    bool isTopNode = (Array.IndexOf(TopNodes, parentNode.GetType()) != -1);

                    // if the two nodes are different types then the nodes are copied.
                    bool isToolbarToRibbonPanels = false;
                    bool isPanelToRibbonPanels = false;
                    bool canMoveNodes = true;
                    // The listed parent and child type pairs force a clone instead of a move, and
                    // the first pair found ends the check. Toolbars or panels dropped on the
                    // ribbon panels root are flagged so the user can confirm the conversion first.
                    foreach (CUITreeNode n in ddn.TreeNodes)
                    {
                        if ((parentNode is CUIToolbarsNode && n is CUIMenuNode)
                            || (parentNode is CUIAbstractToolbarNode && n is CUIMenuNode)
                            || (parentNode is CUIPanelRowNode && n is CUIPanelRowNode)
                            || (parentNode is CUIPanelRowNode && n is CUIAbstractToolbarNode)
                            || (parentNode is CUIPanelNode && n is CUIAbstractToolbarNode)
                            || (parentNode is CUIRibbonPanelSourceNode && n is CUIRibbonRowNode)
                            || (parentNode is CUIRibbonRowNode && n is CUIRibbonRowPanelNode)
                            || (parentNode is CUIRibbonRowNode && n is CUIRibbonFoldPanelNode)
                            || (parentNode is CUIRootRibbonPanelsNode && n is CUIToolbarNode)
                            || (parentNode is CUIRootRibbonPanelsNode && n is CUIPanelNode))
                        {
                            if (parentNode is CUIRootRibbonPanelsNode && n is CUIToolbarNode)
                                isToolbarToRibbonPanels = true;
                            else if (parentNode is CUIRootRibbonPanelsNode && n is CUIPanelNode)
                                isPanelToRibbonPanels = true;
                            canMoveNodes = false;
                            break;
                        }
                    }

                    const int dialogYes = 6;
                    int result = 0;
                    // The conversion to ribbon panels happens only when the dialog returns
                    // dialogYes; any other answer adds nothing.
                    if (isToolbarToRibbonPanels)
                    {
                        Dictionary<string, string> dlgContents = new Dictionary<string, string>();
                        dlgContents.Add("InterfaceElements", Autodesk.AutoCAD.Customization.LocalAPIResources.GetString("TaskDialog_Toolbar"));
                        TaskDialog dlg = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), QuadatorTaskDialogs.CustomizationComfirmCopytoRibbonPanels, dlgContents);
                        result = dlg.Show(Handle);
                        if (result == dialogYes)
                        {
                            cloneTreeNodes(parentNode, NodeOver, ddn.TreeNodes, isSameCUI);
                        }
                    }
                    else if (isPanelToRibbonPanels)
                    {
                        Dictionary<string, string> dlgContents = new Dictionary<string, string>();
                        dlgContents.Add("InterfaceElements", Autodesk.AutoCAD.Customization.LocalAPIResources.GetString("TaskDialog_DashboardPanel"));
                        TaskDialog dlg = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), QuadatorTaskDialogs.CustomizationComfirmCopytoRibbonPanels, dlgContents);
                        result = dlg.Show(Handle);
                        if (result == dialogYes)
                        {
                            cloneTreeNodes(parentNode, NodeOver, ddn.TreeNodes, isSameCUI);
                        }
                    }
                    else if (canMove && isTopNode && canMoveNodes)
                    {
                        movingTreeNodes(parentNode, NodeOver, ddn.TreeNodes);
                    }
                    else
                    {
                        cloneTreeNodes(parentNode, NodeOver, ddn.TreeNodes, isSameCUI);
                    }
                }
                finally
                {
                    EndUpdate();
                    // Refresh repaints the whole tree, which erases the drop indicator drawn
                    // directly on the screen.
                    this.Refresh();
                    mDragging = false;
                }
            }
            mDragging = false;
            base.OnDragDrop(e);
        }
        /// <summary>
        /// Pastes into the node where the paste was requested, placing the clones relative to that
        /// same node.
        /// </summary>
        internal void pasteTreeNode(ArrayList nodesCopied, CUITreeNode nodePasted)
        {
            if (nodesCopied == null || nodesCopied.Count == 0 || nodePasted == null)
                return;
            pasteTreeNode(nodePasted, nodesCopied, nodePasted);
        }

        /// <summary>
        /// Forces Middle mode and judges whether the files match by the first copied node only.
        /// </summary>
        internal void pasteTreeNode(CUITreeNode parentNode, ArrayList nodesCopied, CUITreeNode nodePasted)
        {
            // Fix 151273 - Can't paste SubMenus: CAD locks up
            if (parentNode == null || nodesCopied == null || nodesCopied.Count == 0 || nodePasted == null)
                return;

            CUITreeNode firstNode = nodesCopied[0] as CUITreeNode;
            if (firstNode == null)
                return;

            bool isSameCUI = (firstNode.CUIFile == nodePasted.CUIFile);
            mNodeOverMode = NodeOverMode.Middle;

            cloneTreeNodes(parentNode, nodePasted, nodesCopied, isSameCUI);
        }

        /// <summary>
        /// Duplicates next to the first given node, under its parent, always as same-file clones; a
        /// node without a customization parent is not duplicated.
        /// </summary>
        internal void duplicateTreeNode(ArrayList nodesDuplicated)
        {
            if (nodesDuplicated == null || nodesDuplicated.Count == 0)
                return;

            mNodeOverMode = NodeOverMode.Middle;

            CUITreeNode nodePasted = nodesDuplicated[0] as CUITreeNode;
            CUITreeNode parentNode = nodePasted.Parent as CUITreeNode;
            if (parentNode != null)
                cloneTreeNodes(parentNode, nodePasted, nodesDuplicated, true);
        }

        /// <summary>
        /// Clones each node under parentNode through OnCloneNode. Same-file clones reuse existing
        /// macros and rename conflicting containers, while cross-file clones start with the
        /// apply-to-all variants of those choices. When any clone returns an object, the parent is
        /// rebuilt and expanded, and the clones are found by those objects and selected.
        /// </summary>
        private void cloneTreeNodes(CUITreeNode parentNode, CUITreeNode nodeOver, ICollection nodes, bool sameCUI)
        {
            MacroCloneAction macroAction = (sameCUI) ? MacroCloneAction.UseExist : MacroCloneAction.UseExist_UseAll;
            ContainerCloneAction containerAction = (sameCUI) ? ContainerCloneAction.Rename : ContainerCloneAction.Rename_RenameAll;

            bool droppingPanelRow = false;
            ArrayList nodesToSelect = new ArrayList();
            // Bottom mode works through the list from last to first. If each clone lands directly
            // below nodeOver, dropping A, B, C this way yields nodeOver, A, B, C rather than C, B,
            // A.
            nodesToSelect.AddRange(nodes);

            // if we are dropping at the last node position, Bottom case works as Middle case (thus will not escallate up)
            if (mNodeOverMode == NodeOverMode.Bottom)
                nodesToSelect.Reverse();

            // The target collection comes from the parent's Tag, either directly or through
            // ICustomizationContainer. Parents whose collection lives elsewhere are resolved below
            // by node type.
            ICollection container = parentNode.Tag as ICollection;
            if (container == null && parentNode.Tag is ICustomizationContainer)
            {
                container = (parentNode.Tag as ICustomizationContainer).ContainerCollection;
            }
            if (container == null)
            {
                //no suitable direct container (aliased container collection):
                //CUISubMenuNode -> > insert before or after parent or inside parent popmenu
                //Panel -> Find Panel.UpperToolPanel anbd its toolbaritems
                //PanelRow -> find Panel via ToolPanel.RowSetBegin / RowSetEnd -- need panel!!!
                //PanelFLyout -> Panel=ToolPanel.HostPanel
                CUIPanelNode cuipp = parentNode as CUIPanelNode;
                CUISubMenuNode cuisubp = parentNode as CUISubMenuNode;
                CUIToolbarFlyoutNode cuiflyo = parentNode as CUIToolbarFlyoutNode;
                CUIPanelFlyoutNode cuifly = parentNode as CUIPanelFlyoutNode;
                CUIWSQuickAccessToolbarNode wsQat = parentNode as CUIWSQuickAccessToolbarNode;

                if (cuipp != null)
                {
                    // Dropping onto a panel row targets that row's tool panel; any other position
                    // in a panel targets the upper tool panel.
                    CUIPanelRowNode cuip = nodeOver as CUIPanelRowNode;
                    if (cuip != null)
                    {
                        container = cuip.ToolPanel.ToolbarItems;
                    }
                    else
                    {
                        container = ((ToolPanel)cuipp.Panel.UpperToolPanel).ToolbarItems;
                    }
                }
                if (cuisubp != null)
                    container = cuisubp.PopMenu.PopMenuItems;
                if (cuiflyo != null)
                    container = cuiflyo.Toolbar.ToolbarItems;
                if (cuifly != null && cuifly.ToolPanel != null)
                    container = cuifly.ToolPanel.ToolbarItems;
                if (wsQat != null)
                {
                    QuickAccessToolbar cuiqata = wsQat.GetQATToolbar();
                    if (cuiqata != null)
                    {
                        container = cuiqata.RibbonItems;
                    }
                }
            }

            // Every node is checked before any clone starts, so one invalid node abandons the
            // whole operation instead of leaving it half done. Sub menus, toolbar flyouts and
            // panel flyouts are checked through the element they wrap.
            foreach (CUITreeNode n in nodesToSelect)
            {
                ICustomizationContainer cc = n.Tag as ICustomizationContainer;

                CUISubMenuNode cuisub = n as CUISubMenuNode;
                CUIToolbarFlyoutNode cuiflyout = n as CUIToolbarFlyoutNode;
                CUIPanelFlyoutNode cuiflyoutp = n as CUIPanelFlyoutNode;

                if (cuisub != null)
                    cc = cuisub.PopMenu;
                if (cuiflyout != null)
                    cc = cuiflyout.Toolbar;
                if (cuiflyoutp != null)
                    cc = cuiflyoutp.ToolPanel;

                if (cc != null && cc.ContainerCollection == container)
                {
                    // A container cannot be cloned into its own collection,
                    // except for panels (Panel or PanelFlyout excluded).
                    if (!(cc is ToolPanel) || cuiflyoutp != null || parentNode is CUIPanelFlyoutNode)
                        return;
                }
            }

            ArrayList al = new ArrayList();

            // Each node is retried until it clones or an exception escapes. Panel rows dropped
            // under a panel are reselected through their parents afterwards.
            foreach (CUITreeNode n in nodesToSelect)
            {
                if (n is CUIPanelRowNode && parentNode is CUIPanelNode)
                    droppingPanelRow = true;
                MacroCloneAction nodeMacroAction = macroAction;
                ContainerCloneAction nodeContainerAction = containerAction;
                while (true)
                // if duplicate abbreviation exists, allow user to choose: replace or rename
                // if duplicate container exists allow user to choose: replace or rename
                {
                    try
                    {
                        // OnCloneNode may change the actions through ref. A change is copied into
                        // the shared actions, so it also applies to the nodes that follow.
                        MacroCloneAction prevMacroAction = nodeMacroAction;
                        ContainerCloneAction prevContainerAction = nodeContainerAction;
                        // Ends lazy loading so the parent's child nodes exist before cloning
                        // touches them.
                        parentNode.exitLazyLoadMode();
                        object o = parentNode.OnCloneNode(n, nodeOver, mNodeOverMode, // the parent is spawning the creation of the selected node?
                                                         ref nodeMacroAction, ref nodeContainerAction);
                        // Sync our persistent actions with the newly cloned node actions.
                        if (nodeMacroAction != prevMacroAction)
                            macroAction = nodeMacroAction;
                        if (nodeContainerAction != prevContainerAction)
                            containerAction = nodeContainerAction;

                        // Each result is collected once. When OnCloneNode returns null, the
                        // hovered node's element is collected instead.
                        if (o != null)
                        {
                            if (!al.Contains(o))
                                al.Add(o);
                        }
                        else if (nodeOver.Tag != null && !al.Contains(nodeOver.Tag))
                        {
                            //With interface elements this cropped up because indirect stuff with panels and panelrows.
                            al.Add(nodeOver.Tag);
                        }

                        break;
                    }
                    catch (DuplicateContainerException e)
                    {
                        // An alias conflict cannot be resolved here: an alert names the element
                        // and the alias, and the exception propagates.
                        if (e.IsAliasConflict)
                        {
                            string s = LocalResources.GetString("MSG_ContainerAliasConflict");
                            string text = string.Format(s, getElementName(n), e.ConflictingAliasName, n.Text);
                            MainForm.ShowAlert(text);
                            throw;
                        }
                        else
                        {
                            // The user's choice sets the action and retries the same node. Rename
                            // and Replace apply to this node only; the All variants also apply to
                            // every node after it. Cancel rethrows, which abandons the remaining
                            // nodes.
                            MsgBox.DialogResults dr = MsgBox.ShowContainerConflictDialog(n.Text, getContainerConflictMsg(n));
                            if (dr == MsgBox.DialogResults.Cancel)
                                throw; // propagate table collision
                            if (dr == MsgBox.DialogResults.Rename)
                            {
                                nodeContainerAction = ContainerCloneAction.Rename;
                                continue;
                            }
                            if (dr == MsgBox.DialogResults.RenameAll)
                            {
                                nodeContainerAction = ContainerCloneAction.Rename;
                                containerAction = ContainerCloneAction.Rename;
                                continue;
                            }
                            if (dr == MsgBox.DialogResults.Replace)
                            {
                                nodeContainerAction = ContainerCloneAction.Replace;
                                continue;
                            }
                            if (dr == MsgBox.DialogResults.ReplaceAll)
                            {
                                nodeContainerAction = ContainerCloneAction.Replace;
                                containerAction = ContainerCloneAction.Replace;
                                continue;
                            }
                        }
                    }
                    catch (Exception)
                    {
                        throw;
                    }
                }
            }

            // Nothing is reselected when no clone returned an object.
            if (al.Count > 0)
            {
                ClearSelectedNodes();
                parentNode.rePopulateChildNodes(); // Fix B124146 - Panels+Seaprator don't reinsert after BACK.
                if (!parentNode.IsExpanded)
                    parentNode.Expand();
                ArrayList temp = new ArrayList();
                TreeNode tn = null;
                foreach (object obj in al) // cnodes of reinserted entries
                {
                    tn = FindTreeNodeTag(obj, parentNode.Nodes);
                    if (tn != null)
                    {
                        // For panel rows, the row node is the parent of the node carrying the
                        // element.
                        tn = (droppingPanelRow ? tn.Parent : tn);
                        temp.Add(tn);
                    }
                }
                SelectNodes(temp);

                // FB508311 - usability of node rearrangement.
                if (tn != null)
                    tn.EnsureVisible();
            }
        }

        /// <summary>
        /// Moves whole panel rows; within a tool panel's item list, rows are separated by row-break
        /// buttons. The method adds row breaks, moves each row's elements before an anchor item in
        /// the target list and strips trailing row breaks. It then rebuilds the affected tree nodes
        /// and reselects the moved rows.
        /// </summary>
        private void movingPanelRowTreeNodes(CUITreeNode parentNode, CUITreeNode nodeOver, ArrayList nodes)
        {
            ArrayList newItems;
            CustomizationCollection destItems;
            CUIPanelRowNode cuirow = null;
            ToolPanel targetPanel = null;
            // we process the nodes to be sure two rows don't share toolpanel / panel objects
            ArrayList modifiedPanels = new ArrayList();
            ArrayList panelsBeginningWithRowBreak = new ArrayList();

            // The target tool panel is the hovered row's panel, the upper or lower panel when over
            // the separator, or else the upper panel. Over the separator, a new tool panel is
            // created and attached through ToolPanelRef when none exists.
            if (nodeOver is CUIPanelRowNode)
                targetPanel = ((CUIPanelRowNode)nodeOver).ToolPanel;
            else if (nodeOver is CUIPanelSeparatorNode)
            {
                targetPanel = ((mNodeOverMode == NodeOverMode.Top) ? ((CUIPanelNode)parentNode).Panel.UpperToolPanel : ((CUIPanelNode)parentNode).Panel.LowerToolPanel);
                if (targetPanel == null)
                {
                    // The panel has no tool panel at this position yet: create one.
                    targetPanel = new ToolPanel(((ElementBase)parentNode.CUIFile).CustomizationSection.MenuGroup);
                    new ToolPanelRef(targetPanel, ((CUIPanelNode)parentNode).Panel, PanelPosition.Lower);
                }
            }
            else
                targetPanel = ((CUIPanelNode)parentNode).Panel.UpperToolPanel;

            // Without a target panel, nothing is moved.
            if (targetPanel == null)
                return;
            destItems = ((Toolbar)targetPanel).ToolbarItems;

            // Sentinel RowBreak approach, if this panel is empty skip row breaking...
            ToolbarButton sentinel;
            // Every panel touched is recorded so that a trailing row break can be removed from it
            // later. A nonempty target gets a row-break button; an empty one needs none.
            modifiedPanels.Add(targetPanel);
            if (((Toolbar)targetPanel).ToolbarItems.Count > 0)
            {
                sentinel = new ToolbarButton((Toolbar)targetPanel);
                sentinel.IsRowBreak = true;
                panelsBeginningWithRowBreak.Add(targetPanel);
            }

            ToolbarButton tbb;
            // Source panels are recorded now, while the row nodes still reference them, and each
            // nonempty source gets one row-break button. The list of panels that already have one
            // keeps it to one per panel.
            foreach (CUITreeNode ctn in nodes)
            {
                cuirow = ctn as CUIPanelRowNode;
                if (cuirow != null)
                {
                    // Populate the targets collection with
                    // The sourece panel. We do this now because
                    // we will iterate over this information later on.
                    // At later lapses of time these references may have been removed
                    if (!modifiedPanels.Contains(cuirow.ToolPanel))
                        modifiedPanels.Add(cuirow.ToolPanel);

                    // Again we have a "row controling" item that we need to 
                    // account for when dealing with an "empty" panel
                    if ((((Toolbar)cuirow.ToolPanel).ToolbarItems.Count > 0)
                        && !panelsBeginningWithRowBreak.Contains(cuirow.ToolPanel))
                    {
                        tbb = new ToolbarButton((Toolbar)cuirow.ToolPanel);
                        tbb.IsRowBreak = true;
                        // At later lapses of time these references may have been removed
                        panelsBeginningWithRowBreak.Add(cuirow.ToolPanel);
                    }
                }
            }

            object anchor;
            // anchor is the item the moved rows are inserted before; null means the end of the
            // target list.
            if (nodeOver is CUIPanelRowNode)
            {
                // Get the "to be moved" recepient panelrow
                CUIPanelRowNode anchorRow = nodeOver as CUIPanelRowNode;

                // Answer the indexof the controling rowbreak toolbarbutton
                int destAnchorIndex;

                // Match towards the current mouseover, Top / Bottom
                if (mNodeOverMode == NodeOverMode.Top)
                    destAnchorIndex = anchorRow.ToolPanel.indexOfRowBreak(anchorRow.RowIndex - 1);
                else
                    destAnchorIndex = anchorRow.ToolPanel.indexOfRowBreak(anchorRow.RowIndex);

                // indexOfRowBreak finds the break that closes a row: for Top, the break ending the
                // previous row, otherwise the break ending the hovered row. If that break sits at
                // index 4, the rows go before item 5; past the end, they are appended.
                destAnchorIndex++; // Insert after the rowbreak item!
                if (destAnchorIndex < ((Toolbar)anchorRow.ToolPanel).ToolbarItems.Count)
                    anchor = ((Toolbar)anchorRow.ToolPanel).ToolbarItems[destAnchorIndex];
                else
                    // inserting at the bottom of the target row and
                    // bug 70169 on if: the object type is a "separator"
                    anchor = null;
            }
            else if (nodeOver is CUIPanelSeparatorNode)
            {
                // Empty target PanelRow, so set it equal to null
                if (mNodeOverMode == NodeOverMode.Top)
                    anchor = null;
                else
                    // Insert at the top of the target PanelRow ...
                    anchor = (destItems.Count > 0) ? destItems[0] : null;
            }
            else
                anchor = (nodeOver != parentNode) ? CUITreeNode.getInsertionNodeTag(nodeOver, (mNodeOverMode != NodeOverMode.Top)) : null;

            // Get the "to be moved" rows.
            newItems = new ArrayList();
            // For each row, newItems holds its element list for the move, and elements holds its
            // first element, which finds the row again after the tree is rebuilt.
            ArrayList elements = new ArrayList();
            foreach (CUITreeNode ctn in nodes)
            {
                cuirow = ctn as CUIPanelRowNode;
                if (cuirow == null)
                {
                    // Just a safe measure in the event there is a mix of node
                    // types -- shouldn't happen but ya never know.
                    newItems.Add(ctn.Tag);
                }
                else
                {
                    // We get the CUISrouceElement for Undo-ing purposes
                    newItems.Add(cuirow.CUIElements);
                    // Get the first element the the CUISourceElement node 
                    // set for the equal search of the populateNodes() method
                    elements.Add(cuirow.CUIElements[0]);
                }
            }

            // Move the rows "manager" for each one of the previous selected rows.
            for (int i = 0; i < nodes.Count; i++)
            {
                // Moves each row's elements from its own panel into the target, before the anchor;
                // newItems is indexed in step with nodes.
                cuirow = nodes[i] as CUIPanelRowNode;
                ((ElementBase)parentNode.CUIFile).CustomizationSection.MoveItems(
                    ((Toolbar)cuirow.ToolPanel).ToolbarItems, destItems, anchor,
                                                newItems[i] as ArrayList);
            }

            // This code needs to re-examin which panl rows need RowBreak buttons
            CUITreeNode tree;
            // A row break left as the last item of a panel closes no row and is removed. The tree
            // node showing that panel is then rebuilt through its parent.
            foreach (ToolPanel panel in modifiedPanels)
            {
                // if the current panel is empty, we should empty it from a rowbreak toolbar button
                if (((Toolbar)panel).ToolbarItems.Count > 0)
                {
                    ToolbarButton tb = ((Toolbar)panel).ToolbarItems[((Toolbar)panel).ToolbarItems.Count - 1] as ToolbarButton;
                    if (tb != null && tb.IsRowBreak)
                    {
                        ((Toolbar)panel).ToolbarItems.Remove(tb);
                    }
                }

                tree = FindTreeNodeTag(panel) as CUITreeNode;
                if (tree != null)
                    tree.CUIParent.rePopulateChildNodes();
            }

            // Again update FB205760: Multiselect without flashing
            parentNode.rePopulateChildNodes();
            // Rows are reselected through the parent of the node that holds each row's first
            // element.
            ArrayList temp = new ArrayList();
            TreeNode tn = null;
            foreach (object element in elements)
            {
                tn = FindTreeNodeTag(element, parentNode.Nodes);
                if (tn != null)
                {
                    tn = tn.Parent;
                    temp.Add(tn);
                }
            }
            SelectNodes(temp);

            // FB508311 - usability of node rearrangement.
            if (tn != null)
                tn.EnsureVisible();
        }

        /// <summary>
        /// Moves nodes within one customization file. It rejects type pairs that cannot go under
        /// parentNode, hands panel rows to movingPanelRowTreeNodes and finds the source and
        /// destination collections. Some elements change form on the way: menu references, menus
        /// and toolbars. The data moves through MoveItems or the ribbon container's own method, and
        /// the tree mirrors the move before nodes are reselected by element.
        /// </summary>
        private void movingTreeNodes(CUITreeNode parentNode, CUITreeNode nodeOver, ICollection nodes) //cloning menus and stuff
        {
            // Fix #911868: Drag and Drop not working in Tablet Tree
            if (nodes.Count == 0) return;

            ArrayList nodesToSelect = new ArrayList();
            nodesToSelect.AddRange(nodes);
            // One forbidden pair anywhere cancels the whole move without changing anything.
            foreach (CUITreeNode n in nodesToSelect)
            {
                if ((parentNode is CUIMenusNode && n is CUIMenuItemNode)
                || (parentNode is CUIToolbarsNode && n is CUIToolbarItemNode)
                || (parentNode is CUIQATToolbarsNode && !(n is CUIQATToolbarNode))
                || (parentNode is CUIShortcutKeysNode && n is CUIMenuNode)
                || (parentNode is CUIDoubleClickActionNode && n is CUIDoubleClickCmdNode)
                || (parentNode is CUIPanelsNode && !(n is CUIPanelNode))
                || (parentNode is CUIPanelNode && n is CUIPanelItemNode)
                || (parentNode is CUIPanelFlyoutNode && n is CUIPanelFlyoutNode)
                || (parentNode is CUIRibbonPanelSourceNode && n is CUIRibbonItemNode)
                || (parentNode is CUIRibbonRowNode && n is CUIRibbonRowNode)
                || (parentNode is CUIRibbonRowPanelNode && n is CUIRibbonRowPanelNode)
                || (parentNode is CUIRibbonSplitButtonNode && n is CUIRibbonSplitButtonNode)
                )
                {
                    //an invalid node type cropped up, the move is ignored
                    return;
                }
            }

            CollectionBase destCC = null; //pass this to the moveoperation.
            CollectionBase collectionForNewItems = null;

            // The source collection is taken from the first node only, so all the moved nodes are
            // treated as sharing it.
            CUITreeNode cuitr = nodesToSelect[0] as CUITreeNode;
            CustomizationElement eleDor = cuitr.Tag as CustomizationElement;

            if (cuitr is CUIPanelRowNode)
            {
                movingPanelRowTreeNodes(parentNode, nodeOver, nodesToSelect);
                return;
            }

            //1. determine the source collection of the moved elements.
            if (eleDor != null)
            {
                // A container parent supplies its collection directly. A menu group supplies the
                // list that matches the element type; other element types leave it null.
                ICustomizationContainer parentContainer = eleDor.Parent as ICustomizationContainer;
                if (parentContainer != null)
                    collectionForNewItems = parentContainer.ContainerCollection;
                else if (eleDor.Parent is MenuGroup)
                {
                    MenuGroup parentCollection = (MenuGroup)eleDor.Parent;

                    if (eleDor is PopMenu)
                        collectionForNewItems = parentCollection.PopMenus;
                    else if (eleDor is ToolPanel)
                        collectionForNewItems = parentCollection.ToolPanels;
                    else if (eleDor is Toolbar)
                        collectionForNewItems = parentCollection.Toolbars;
                }
            }

            //2. determine the destination collection.
            if (parentNode is CUIMenuNode)
            {
                // The destination collection depends on the parent type; a parent type not listed
                // leaves destCC null.
                PopMenu menu = parentNode.Tag as PopMenu;
                destCC = menu.PopMenuItems;
            }
            else if (parentNode is CUIToolbarNode)
            {
                Toolbar tb = parentNode.Tag as Toolbar;
                destCC = tb.ToolbarItems;
            }
            else if (parentNode is CUIQATToolbarNode)
            {
                QuickAccessToolbar qat = parentNode.Tag as QuickAccessToolbar;
                destCC = qat.RibbonItems;
            }
            else if (parentNode is CUISubMenuNode)
            {
                CUISubMenuNode subNode = parentNode as CUISubMenuNode;
                destCC = subNode.PopMenu.PopMenuItems;
            }
            else if (parentNode is CUIToolbarFlyoutNode)
            {
                CUIToolbarFlyoutNode flyNode = parentNode as CUIToolbarFlyoutNode;
                destCC = flyNode.Toolbar.ToolbarItems;
            }
            else if (parentNode is CUIPanelNode)
            {
                // Inside a panel, the hovered row's tool panel receives the items; any other
                // position uses the upper tool panel.
                CUIPanelRowNode rowOver = nodeOver as CUIPanelRowNode;
                if (rowOver != null)
                    destCC = rowOver.ToolPanel.ToolbarItems;
                else
                    destCC = ((CUIPanelNode)parentNode).Panel.UpperToolPanel.ToolbarItems;
            }
            else if (parentNode is CUIPanelRowNode)
            {
                CUIPanelRowNode rowNode = parentNode as CUIPanelRowNode;
                destCC = rowNode.ToolPanel.ToolbarItems;
            }
            else if (parentNode is CUIPanelFlyoutNode)
            {
                CUIPanelFlyoutNode panelFlyNode = parentNode as CUIPanelFlyoutNode;
                if (panelFlyNode.ToolPanel == null)
                    return;
                destCC = panelFlyNode.ToolPanel.ToolbarItems;
            }
            else if (parentNode is CUIMenusNode || parentNode is CUIToolbarsNode || parentNode is CUIPanelsNode)
            {
                destCC = parentNode.Tag as CollectionBase;
            }

            // A container cannot be moved into its own collection.
            foreach (CUITreeNode sNode in nodesToSelect)
            {
                // Sub menus and flyouts are checked through the menu, toolbar or tool panel they
                // wrap, and a single match cancels the whole move.
                ICustomizationContainer container = sNode.Tag as ICustomizationContainer;

                CUISubMenuNode cuisub = sNode as CUISubMenuNode;
                CUIToolbarFlyoutNode cuiflyout = sNode as CUIToolbarFlyoutNode;
                CUIPanelFlyoutNode cuiflyoutp = sNode as CUIPanelFlyoutNode;

                if (cuisub != null)
                    container = cuisub.PopMenu;

                if (cuiflyout != null)
                    container = cuiflyout.Toolbar;

                if (cuiflyoutp != null)
                    container = cuiflyoutp.ToolPanel;

                if (container != null && container.ContainerCollection == destCC)
                    return;
            }

            // process the resulting nodes and populate them into the moveitems method.
            ArrayList newItems = getCUIItems(nodesToSelect);

            // The BeginUpdate on the destination pairs with the EndUpdate that runs after the tree
            // has been updated.
            ClearSelectedNodes();
            if (destCC is CustomizationCollection)
            {
                (destCC as CustomizationCollection).BeginUpdate();
            }

            // anchor is the element taken from the hovered node that the moved elements go before
            // or after; dropping on the parent itself passes null.
            object anchor = (nodeOver != parentNode) ? CUITreeNode.getInsertionNodeTag(nodeOver, (mNodeOverMode != NodeOverMode.Top)) : null;

            // Bug fix: FB920936: Cannot reorder ribbon row buttons
            if (anchor == null && parentNode is CUIPanelRowNode)
            {
                // With no anchor inside a panel row, the row's closing row break becomes the
                // anchor, so the items land at the end of that row rather than at the end of the
                // panel. Past the end of the list, the anchor stays null.
                CUIPanelRowNode cuipr = (CUIPanelRowNode)parentNode;
                int anchorIndex = cuipr.ToolPanel.indexOfRowBreak(cuipr.RowIndex);
                anchor = (anchorIndex < ((Toolbar)cuipr.ToolPanel).ToolbarItems.Count) ? ((Toolbar)cuipr.ToolPanel).ToolbarItems[anchorIndex] : null;
            }

            //Fix:Collection was modified, How FB2620338 +  FB2620348
            Hashtable tempNodes = new Hashtable();

            // Fix: Bug :FB923217 It is possible to drop in a position that cannot
            // hold popmenuitems into a popmenu in the drag drop tree and shortcut menu tree
            for (int i = 0; i < nodesToSelect.Count; i++)
            {
                // Some elements change form during the move. tempNodes maps an old tree node to
                // the node that replaces it in the tree, and entries handled here are set to null
                // in newItems.
                CUITreeNode tn = nodesToSelect[i] as CUITreeNode;
                object refObj = tn.Tag;
                // A menu reference dropped on the menus list becomes a top-level menu. The
                // referenced menu gets an alias if it has none, the reference leaves its parent
                // menu, and a new menu node replaces the old tree node.
                if (refObj is PopMenuRef && parentNode is CUIMenusNode)
                {
                    PopMenuRef pmtr = refObj as PopMenuRef;
                    PopMenu originalPM = pmtr.CustomizationSection.getPopMenu(pmtr.MenuReference);
                    if (originalPM != null)
                    {
                        if (originalPM.PopAlias == null)
                        {
                            originalPM.Aliases.Add(pmtr.CustomizationSection.MenuGroup.PopMenus.NextAlias(false));
                        }

                        pmtr.Parent.PopMenuItems.Remove(pmtr);
                        CUIMenuNode menuInst = new CUIMenuNode(originalPM, originalPM.CustomizationSection, null);
                        menuInst.PopulateChildNodes();
                        newItems[i] = null;
                        tempNodes[tn] = menuInst;
                    }
                }

                // A menu dropped into a menu or sub menu is inserted as a sub menu reference at
                // the anchor's position and loses its aliases. IndexOf gives -1 when the anchor is
                // null or not in the list.
                if (refObj is PopMenu)
                {
                    if (parentNode is CUIMenuNode || parentNode is CUISubMenuNode)
                    {
                        PopMenu menuz = refObj as PopMenu;
                        PopMenu parentMenu = parentNode.Tag as PopMenu;

                        PopMenuRef parentSubMenu = parentNode.Tag as PopMenuRef;
                        if (parentSubMenu != null)
                        {
                            parentMenu = parentSubMenu.CustomizationSection.getPopMenu(parentSubMenu.MenuReference);
                        }
                        if (parentMenu == null)
                            continue;

                        // FB507213 - Option-menu alias gone when dragged into pop-up (option) menu in the same file
                        menuz.Aliases.Clear();

                        PopMenuItemBase anchor2 = anchor as PopMenuItemBase;
                        int parentInsertion_2 = parentMenu.PopMenuItems.IndexOf(anchor2);
                        PopMenuRef popMenuRef2 = new PopMenuRef(menuz, parentMenu, parentInsertion_2);

                        newItems[i] = popMenuRef2;
                        CUISubMenuNode subMenuInst = new CUISubMenuNode(popMenuRef2, popMenuRef2.CustomizationSection);
                        subMenuInst.Text = menuz.Name;
                        subMenuInst.PopulateChildNodes();
                        tempNodes[tn] = subMenuInst;
                        newItems[i] = null;
                    }
                }
                // A toolbar dropped on a toolbar or a toolbar flyout creates a flyout at the
                // anchor's position. Its entry in nodesToSelect is set to null, so the toolbar's
                // node stays where it was in the tree.
                if (refObj is Toolbar)
                {
                    if (parentNode is CUIToolbarNode || parentNode is CUIToolbarFlyoutNode)
                    {
                        Toolbar tbMoved = refObj as Toolbar;
                        Toolbar parentTool = parentNode.Tag as Toolbar;

                        ToolbarFlyout parentFlyout = parentNode.Tag as ToolbarFlyout;
                        if (parentFlyout != null)
                        {
                            CUIToolbarFlyoutNode pfNode = parentNode as CUIToolbarFlyoutNode;
                            parentTool = pfNode.Toolbar;
                        }

                        // Fix: 902002: The new flyout is not listed under the Toolbars collection in "Tool Palettes file"
                        ToolbarItemBase anchor2 = anchor as ToolbarItemBase;
                        int parentInsertion = parentTool.ToolbarItems.IndexOf(anchor2);

                        new ToolbarFlyout(tbMoved.Name,
                                     tbMoved.Description,
                                      tbMoved.CustomizationSection.MenuGroupName,
                                      tbMoved.Aliases[0],
                                      parentTool,
                                      parentInsertion);
                        newItems[i] = null;
                        nodesToSelect[i] = null;
                    }
                }

                // A flyout dropped on the toolbars list is removed from both lists. Decrementing i
                // makes the loop visit the element that moved into slot i.
                if (refObj is ToolbarFlyout && parentNode is CUIToolbarsNode)
                {
                    nodesToSelect.RemoveAt(i);
                    newItems.RemoveAt(i);
                    i--;
                }
            }

            // Tree node that the moved nodes are inserted before; null means they are appended.
            TreeNode rest = (nodeOver != parentNode) ? CUITreeNode.getInsertionNode(nodeOver, (mNodeOverMode != NodeOverMode.Top)) : null;
            // Ribbon containers move their own elements and nodes; every other parent goes through
            // the section's MoveItems.
            if (parentNode is CUIRibbonContainerTreeNode)
            {
                CUIRibbonContainerTreeNode cuiRibContainer = parentNode as CUIRibbonContainerTreeNode;
                cuiRibContainer.moveTreeNodes(nodeOver, rest, nodesToSelect);
            }
            else
                ((ElementBase)parentNode.CUIFile).CustomizationSection.MoveItems(
                    collectionForNewItems, destCC, anchor, newItems);

            // remove the moved nodes from their old place in the tree and insert them at the new one
            for (int i = 0; i < nodesToSelect.Count; i++)
            {
                // Each remaining node leaves its old parent and is inserted before rest, or
                // appended. Inserting several at rest.Index keeps their order: A at index 3 pushes
                // rest to 4, then B at 4 gives A, B, rest. Toolbar item and flyout nodes are left
                // where they are.
                if (nodesToSelect[i] != null)
                {
                    CUITreeNode cuiItem = nodesToSelect[i] as CUITreeNode;

                    // bug fix: 899033
                    if ((cuiItem is CUIToolbarItemNode) || (cuiItem is CUIToolbarFlyoutNode))
                        continue;

                    cuiItem.Parent.Nodes.Remove(cuiItem); // remove it from the tree

                    // Bug fix :FB2620338-[E#7449] User-crash dialog appears when 'Shortcut Keys' is dragged onto 'Shortcut Keys' (node itself)
                    if (tempNodes.Contains(cuiItem))
                    {
                        // A replacement built above is inserted in place of the old node.
                        cuiItem = tempNodes[cuiItem] as CUITreeNode;
                    }

                    if (rest != null)
                        parentNode.Nodes.Insert(rest.Index, cuiItem);
                    else
                        parentNode.Nodes.Add(cuiItem);
                }
            }

            if (destCC is CustomizationCollection)
            {
                (destCC as CustomizationCollection).EndUpdate();
            }

            //re-select the inserted nodes:
            {
                ArrayList temp = new ArrayList();
                TreeNode tn = null;
                // Reselects the moved nodes by element under parentNode. tn holds the result of
                // the last lookup, which is scrolled into view when found.
                foreach (object obj in newItems)
                {
                    tn = FindTreeNodeTag(obj, parentNode.Nodes);
                    if (tn != null)
                    {
                        temp.Add(tn);
                    }
                }
                SelectNodes(temp);

                // FB508311 - usability of node rearrangement.
                // FB965689 - incorrect select
                if (tn != null)
                    tn.EnsureVisible();
            }
        }

        /// <summary>
        /// Drops a command list on the node under the cursor; a drop outside any customization node
        /// does nothing. The drag flag is cleared and the tree repainted in every case.
        /// </summary>
        private void DropCommandEntries(DragEventArgs e)
        {
            try
            {
                CUITreeNode nodeOver = GetNodeAt(this.PointToClient(Cursor.Position)) as CUITreeNode;
                if (nodeOver == null)
                    return;

                CommandList cl = (CommandList)e.Data.GetData(typeof(CommandList));
                DropCommandEntries(nodeOver, cl);
            }
            finally
            {
                mDragging = false;
                this.Refresh();
            }
        }

        /// <summary>
        /// Adds one node per command entry to nodeOver through OnCommandListDrop and marks each new
        /// element as modified. It then expands nodeOver and selects the dropped nodes.
        /// </summary>
        internal void DropCommandEntries(CUITreeNode nodeOver, CommandList cl)
        {
            if (nodeOver == null)
                return;

            ClearSelectedNodes();

            // Dropping below a collapsed last container drops into its parent.
            if (!(nodeOver.Parent.Tag is CollectionBase)
                && nodeOver.Parent.LastNode == nodeOver
                && nodeOver is CUIContainerTreeNode
                && !nodeOver.IsExpanded
                && nodeOver.Nodes.Count > 0
                && mNodeOverMode == NodeOverMode.Bottom)
            {
                // The drop moves one level up and becomes a drop into that parent, so the entries
                // go into the parent instead of into the collapsed container.
                nodeOver = nodeOver.Parent as CUITreeNode;
                mNodeOverMode = NodeOverMode.Middle;
            }

            // Every entry uses UseExist for its macro; OnCommandListDrop receives it by value and
            // cannot change it for later entries.
            MacroCloneAction macroAction = MacroCloneAction.UseExist;
            ArrayList droppedNodes = new ArrayList();
            foreach (CommandListEntry entry in cl)
            {
                TreeNode dropped = nodeOver.OnCommandListDrop(entry, nodeOver, mNodeOverMode, macroAction);
                if (dropped != null)
                {
                    droppedNodes.Add(dropped);
                    if (dropped.Tag is ElementBase)
                        ((ElementBase)dropped.Tag).SetIsModified();
                }
            }

            if (!nodeOver.IsExpanded)
                nodeOver.Expand();

            SelectNodes(droppedNodes);

            // A workspace quick access toolbar node is rebuilt when the drop target sits directly
            // under it.
            CUIWSQuickAccessToolbarNode wsQat = nodeOver.Parent as CUIWSQuickAccessToolbarNode;
            if (wsQat != null)
                wsQat.rePopulateChildNodes();
        }

        /// <summary>
        /// A KeyState of 9 is the left button (1) plus Ctrl (8) with nothing else; any other
        /// combination, Ctrl+Shift included, moves. OnDragOver calls this on each move, so the
        /// effect follows the Ctrl key during the drag.
        /// </summary>
        protected override void OnDragEnter(DragEventArgs e)
        {
            mDragging = true;
            // Left mouse button + Control key
            if (e.KeyState == 9)
            {
                e.Effect = DragDropEffects.Copy;
                return;
            }
            e.Effect = DragDropEffects.Move;
        }

        /// <summary>
        /// Runs on every pointer move during a drag. It scrolls at the edges, asks the hovered node
        /// and the drop tables whether the payload may land there, and sorts the pointer into Top,
        /// Middle or Bottom. It stores the index path and redraws the indicator only when the path
        /// or the mode changed.
        /// </summary>
        protected override void OnDragOver(DragEventArgs e)
        {
            // Scroll the tree when dragging at its borders
            Point pt = PointToClient(new Point(e.X, e.Y));
            // With an ItemHeight of 16 and a client height of 400, a pointer at y 390 is 10 from
            // the bottom, so the next visible node is scrolled into view.
            int distanceFromBottom = ClientSize.Height - pt.Y;
            // Only the row at the bottom edge scrolls the tree down one node (at each DragOver),
            // and the row at the top edge up one node; elsewhere the rows stay under the pointer.
            if (distanceFromBottom < ItemHeight && distanceFromBottom > 0)
            {
                TreeNode node = GetNodeAt(pt.X, pt.Y);
                if (node != null && node.NextVisibleNode != null)
                    node.NextVisibleNode.EnsureVisible();
            }
            if (pt.Y < ItemHeight && pt.Y >= 0)
            {
                TreeNode node = GetNodeAt(pt.X, pt.Y);
                if (node != null && node.PrevVisibleNode != null)
                    node.PrevVisibleNode.EnsureVisible();
            }

            // The drop target comes from the cursor position; an area without a customization node
            // refuses the drop.
            CUITreeNode nodeOver = GetNodeAt(this.PointToClient(Cursor.Position)) as CUITreeNode;
            if (nodeOver == null)
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            DragDropNodes ddn = e.Data.GetData(typeof(DragDropNodes)) as DragDropNodes;
            CUITreeNode nodeMoving = null;
            if (ddn != null && ddn.TreeNodes.Count > 0)
                nodeMoving = ddn.PointOfDrag as CUITreeNode;

            // The effect is reset from the key state, then the hovered node may veto it by setting
            // None, which also clears the stored path.
            OnDragEnter(e);
            nodeOver.OnDragOver(e);
            if (e.Effect == DragDropEffects.None)
            {
                mNodeMap = string.Empty;
                return;
            }

            // Hovering the dragged node itself, or one of its descendants, changes nothing more;
            // isOverChild also clears the path, so a drop there is ignored.
            if (nodeOver == nodeMoving)
                return;

            if (isOverChild(nodeOver, nodeMoving))
                return;

            // A command list drop looks up the hovered node's type in the shared table, and a node
            // drag looks up the dragged node's type in the hovered node's table. Matching uses
            // exact types and the first entry wins; with no match, the drop type stays Stop.
            AllowedDropType dropType = AllowedDropType.Stop;
            DropPlayloadType[] payloadTypes = null;
            if (nodeMoving == null)
            {
                payloadTypes = CUITreeNode.mAllowedCommandListDropTypes;
                if (payloadTypes != null)
                {
                    Type overType = nodeOver.GetType();
                    foreach (DropPlayloadType payload in payloadTypes)
                    {
                        if (payload.NodeType == overType)
                        {
                            dropType = payload.DropType;
                            break;
                        }
                    }
                }
            }
            else
            {
                payloadTypes = nodeOver.GetAllowedDragDropPayLoadTypes();
                if (payloadTypes != null)
                {
                    Type movingType = nodeMoving.GetType();
                    foreach (DropPlayloadType payload in payloadTypes)
                    {
                        if (payload.NodeType == movingType)
                        {
                            dropType = payload.DropType;
                            break;
                        }
                    }
                }
            }

            if (dropType == AllowedDropType.Stop)
            {
                e.Effect = DragDropEffects.None;
                mNodeMap = string.Empty;
                return;
            }

            NodeOverMode previousMode = mNodeOverMode;
            // The row is split into thirds. For a height of 18, an offset under 6 is Top, over 12
            // is Bottom, and 6 to 12 is Middle.
            int offset = PointToClient(Cursor.Position).Y - nodeOver.Bounds.Top;
            if (offset < nodeOver.Bounds.Height / 3)
                mNodeOverMode = NodeOverMode.Top;
            else if (offset > nodeOver.Bounds.Height - nodeOver.Bounds.Height / 3)
                mNodeOverMode = NodeOverMode.Bottom;
            else
                mNodeOverMode = NodeOverMode.Middle;

            // Nodes that cannot be dropped into are placed above or below
            if (mNodeOverMode == NodeOverMode.Middle && dropType == AllowedDropType.Sibling)
            {
                // A node that takes only siblings is split at half instead: with a height of 18,
                // an offset up to 9 is Top and above 9 is Bottom.
                if (offset <= nodeOver.Bounds.Height / 2)
                    mNodeOverMode = NodeOverMode.Top;
                else
                    mNodeOverMode = NodeOverMode.Bottom;
            }

            // storePlaceHolder runs first and always records the current path. The indicator is
            // redrawn only when the path or the mode changed, so it is not repainted on every
            // move.
            if (!storePlaceHolder(nodeOver) && previousMode == mNodeOverMode)
                return;

            drawDropFeedback(nodeOver, nodeMoving, dropType);
        }

        /// <summary>
        /// Ends the drag when the pointer leaves, cancels any pending auto-expand and repaints to
        /// erase the indicator.
        /// </summary>
        protected override void OnDragLeave(EventArgs e)
        {
            mDragging = false;
            cancelAutoExpandTimer();
            this.Refresh();
        }
        #endregion drag and drop
        /// <summary>
        /// Picks the conflict message by the node's type. The first matching test wins, so a type
        /// must stay ahead of any listed type it derives from; other types give an empty string.
        /// </summary>
        internal string getContainerConflictMsg(object o)
        {
            if (o is CUIShortcutMenuNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_ShortcutMenu");
            }
            else if (o is CUIScreenMenuNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_ScreenMenu");
            }
            else if (o is CUIImageMenuNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_ImageTileMenu");
            }
            else if (o is CUIMenuNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_PopMenu");
            }
            else if (o is CUIToolbarNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_Toolbar");
            }
            else if (o is CUIWorkspaceNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_Workspace");
            }
            else if (o is CUIPanelNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_Panel");
            }
            else if (o is CUIRibbonPanelSourceNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_RibbonPanel");
            }
            else if (o is CUIQATToolbarNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_QuickAccessToolbar");
            }
            else if (o is CUITemporaryOverrideNode)
            {
                return LocalResources.GetString("MSG_ContainerConflict_TemporaryOverride");
            }

            return string.Empty;

        }

        /// <summary>
        /// Localized name of the element a node stands for, used in the alias conflict alert. The
        /// first match wins, and unknown types give an empty string.
        /// </summary>
        internal string getElementName(object o)
        {
            if (o is CUIShortcutMenuNode)
            {
                return LocalResources.GetString("NAME_ShortcutMenu");
            }
            else if (o is CUIWorkspaceNode)
            {
                return LocalResources.GetString("NAME_Workspace");
            }
            else if (o is CUIDockableWindowTreeNode)
            {
                return LocalResources.GetString("NAME_DockableWindow");
            }
            else if (o is CUIShortcutKeyNode)
            {
                return LocalResources.GetString("NAME_Shortcut");
            }
            else if (o is CUITemporaryOverrideNode)
            {
                return LocalResources.GetString("NAME_TemporaryOverride");
            }
            else if (o is CUIMouseClickNode || o is CUITabletClickNode)
            {
                return LocalResources.GetString("NAME_ClickNode");
            }
            else if (o is CUIMouseButtonNode || o is CUITabletButtonNode)
            {
                return LocalResources.GetString("NAME_ButtonNode");
            }
            else if (o is CUITabletMenuNode)
            {
                return LocalResources.GetString("NAME_TabletMenu");
            }
            else if (o is CUITabletMenuRowNode)
            {
                return LocalResources.GetString("NAME_TabletRow");
            }
            else if (o is CUITabletMenuColumnNode)
            {
                return LocalResources.GetString("NAME_TabletColumn");
            }
            else if (o is CUIScreenMenuNode)
            {
                return LocalResources.GetString("NAME_ScreenMenu");
            }
            else if (o is CUIScreenMenuLineNode)
            {
                return LocalResources.GetString("NAME_ScreenMenuLine");
            }
            else if (o is CUIImageMenuNode)
            {
                return LocalResources.GetString("NAME_ImageTileMenu");
            }
            else if (o is CUIImageSlideNode)
            {
                return LocalResources.GetString("NAME_ImageSlide");
            }
            else if (o is CUIPartialCUIFileNode)
            {
                return LocalResources.GetString("NAME_PartialFile");
            }
            else if (o is CUILispFileNode)
            {
                return LocalResources.GetString("NAME_LISPFile");
            }
            else if (o is CUIToolbarNode || o is CUIWSToolbarNode)
            {
                return LocalResources.GetString("NAME_Toolbar");
            }
            else if (o is CUIToolbarItemNode || o is CUIToolbarControlNode || o is CUIToolbarFlyoutNode
                        || o is CUIToolbarItemSeparatorNode)
            {
                return LocalResources.GetString("NAME_ToolbarButton");
            }
            else if (o is CUIMenuNode || o is CUIWSMenuNode)
            {
                return LocalResources.GetString("NAME_PopMenu");
            }
            else if (o is CUIMenuItemNode || o is CUISubMenuNode || o is CUIMenuItemSeparatorNode)
            {
                return LocalResources.GetString("NAME_PopMenuItem");
            }
            else if (o is CUIPanelNode)
            {
                return LocalResources.GetString("NAME_Panel");
            }
            else if (o is CUIRibbonPanelSourceNode)
            {
                return LocalResources.GetString("NAME_Ribonpanel");
            }
            else if (o is CUIQATToolbarNode)
            {
                return LocalResources.GetString("NAME_quickaccesstoolbar_lc");
            }

            return string.Empty;
        }

        /// <summary>
        /// Localized text for a selection of nodes of the given type, in the plural form when
        /// plural is true. The first match wins, and unknown types give an empty string.
        /// </summary>
        internal string getSelectedMsgFor(object o, bool plural)
        {
            if (o is CUIShortcutMenuNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ShortcutMenus");
                else
                    return LocalResources.GetString("MSG_Selected_ShortcutMenu");
            }
            else if (o is CUIWorkspaceNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_Workspaces");
                else
                    return LocalResources.GetString("MSG_Selected_Workspace");
            }
            else if (o is CUIDockableWindowTreeNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_DockableWindows");
                else
                    return LocalResources.GetString("MSG_Selected_DockableWindow");
            }
            else if (o is CUIShortcutKeyNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_Shortcuts");
                else
                    return LocalResources.GetString("MSG_Selected_Shortcut");
            }
            else if (o is CUITemporaryOverrideNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_TemporaryOverrides");
                else
                    return LocalResources.GetString("MSG_Selected_TemporaryOverride");
            }
            else if (o is CUIMouseClickNode || o is CUITabletClickNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ClickNodes");
                else
                    return LocalResources.GetString("MSG_Selected_ClickNode");
            }
            else if (o is CUIMouseButtonNode || o is CUITabletButtonNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ButtonNodes");
                else
                    return LocalResources.GetString("MSG_Selected_ButtonNode");
            }
            else if (o is CUITabletMenuNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_TabletMenus");
                else
                    return LocalResources.GetString("MSG_Selected_TabletMenu");
            }
            else if (o is CUITabletMenuRowNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_TabletRows");
                else
                    return LocalResources.GetString("MSG_Selected_TabletRow");
            }
            else if (o is CUITabletMenuColumnNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_TabletColumns");
                else
                    return LocalResources.GetString("MSG_Selected_TabletColumn");
            }
            else if (o is CUIScreenMenuNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ScreenMenus");
                else
                    return LocalResources.GetString("MSG_Selected_ScreenMenu");
            }
            else if (o is CUIScreenMenuLineNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ScreenMenuLines");
                else
                    return LocalResources.GetString("MSG_Selected_ScreenMenuLine");
            }
            else if (o is CUIImageMenuNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ImageTileMenus");
                else
                    return LocalResources.GetString("MSG_Selected_ImageTileMenu");
            }
            else if (o is CUIImageSlideNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ImageSlides");
                else
                    return LocalResources.GetString("MSG_Selected_ImageSlide");
            }
            else if (o is CUIPartialCUIFileNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_PartialFiles");
                else
                    return LocalResources.GetString("MSG_Selected_PartialFile");
            }
            else if (o is CUILispFileNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_LISPFiles");
                else
                    return LocalResources.GetString("MSG_Selected_LISPFile");
            }
            else if (o is CUIToolbarNode || o is CUIWSToolbarNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_Toolbars");
                else
                    return LocalResources.GetString("MSG_Selected_Toolbar");
            }
            else if (o is CUIToolbarItemNode || o is CUIToolbarControlNode || o is CUIToolbarFlyoutNode
                        || o is CUIToolbarItemSeparatorNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_ToolbarButtons");
                else
                    return LocalResources.GetString("MSG_Selected_ToolbarButton");
            }
            else if (o is CUIRibbonTabNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_RibbonTabs");
                else
                    return LocalResources.GetString("MSG_Selected_RibbonTab");
            }
            else if (o is CUIRibbonPanelSourceNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_RibbonPanels");
                else
                    return LocalResources.GetString("MSG_Selected_RibbonPanel");
            }
            else if (o is CUIMenuNode || o is CUIWSMenuNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_PopMenus");
                else
                    return LocalResources.GetString("MSG_Selected_PopMenu");
            }
            else if (o is CUIMenuItemNode || o is CUISubMenuNode || o is CUIMenuItemSeparatorNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_PopMenuItems");
                else
                    return LocalResources.GetString("MSG_Selected_PopMenuItem");
            }
            else if (o is CUIDoubleClickActionNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_DoubleClickActions");
                else
                    return LocalResources.GetString("MSG_Selected_DoubleClickAction");
            }
            else if (o is CUIDoubleClickCmdNode)
            {
                if (plural)
                    return LocalResources.GetString("MSG_Selected_DoubleClickCmds");
                else
                    return LocalResources.GetString("MSG_Selected_DoubleClickCmd");
            }

            return string.Empty;
        }

        #region nested helper classes

        /// <summary>
        /// Holds a <see cref="ICollection"/> of dragged <see cref="TreeNode"/> objects and the drag drop point of drag of the drag operation.
        /// </summary>
        public class DragDropNodes
        {
            /// <summary>
            /// Contails a collection with the ordered selected nodes to be affected by the drag drop operation.
            /// </summary>
            private ICollection mTreeNodes;
            /// <summary>
            /// Holds the single node from were the drag and drop operation ewas originated.
            /// </summary>
            private TreeNode mTreeNodePointOfDrag;

            /// <summary>
            /// ctor.
            /// </summary>
            /// <param name="nodes">The selected nodes.</param>
            /// <param name="pointOfDrag">The point of drag is the point the user started the drag drop operation at.</param>
            public DragDropNodes(ICollection nodes, TreeNode pointOfDrag)
            {
                // Stores the references as given. GetOrderedSelection passes a new sorted list, so
                // later selection changes do not alter the payload of a running drag.
                mTreeNodes = nodes;
                mTreeNodePointOfDrag = pointOfDrag;
            }

            /// <summary>
            /// Accesor property for the selected nodes.
            /// </summary>
            public ICollection TreeNodes
            {
                get
                {
                    return mTreeNodes;
                }
            }

            /// <summary>
            /// Accesor property for the single point of drag.
            /// </summary>
            public TreeNode PointOfDrag
            {
                get
                {
                    return mTreeNodePointOfDrag;
                }
            }
        }

        #endregion nested helper classes

        #region Filling in missing XPManifest support
        /// <summary>
        /// Sends TVM_SETIMAGELIST with the state list kind, so the native control draws these
        /// images as check boxes; null removes the list.
        /// </summary>
        public ImageList CheckStateImageList
        {
            get { return checkStateImages; }
            set
            {
                SetImageList(Handle, TVM_SETIMAGELIST, TVSIL_STATE, value == null ? IntPtr.Zero : value.Handle);
                checkStateImages = value;
            }
        }
        /// <summary>
        /// After the base setter, the stored check box images are sent again, so the custom check
        /// boxes survive a change of the node image list.
        /// </summary>
        public new ImageList ImageList
        {
            get { return base.ImageList; }
            set
            {
                base.ImageList = value;
                if (checkStateImages != null)
                {
                    CheckStateImageList = checkStateImages;
                }
            }
        }

        /// <summary>
        /// Turning check boxes on goes through the base setter and then installs the custom state
        /// images again.
        /// </summary>
        public new bool CheckBoxes
        {
            get { return base.CheckBoxes; }
            set
            {
                base.CheckBoxes = value;
                if (value && checkStateImages != null)
                {
                    CheckStateImageList = checkStateImages;
                }
            }
        }

        /// <summary>
        /// Writes only the item's state image bits: the mask names the item by handle and the state
        /// fields, and stateMask limits the change to the 0xF000 bits. Checked (2) becomes 0x2000.
        /// A zero reply from the control throws ApplicationException.
        /// </summary>
        public void SetCheckState(TreeNode node, int state)
        {
            TVITEMA lParam = new TVITEMA();
            lParam.mask = TVIF_STATE | TVIF_HANDLE;
            lParam.hItem = node.Handle;
            lParam.stateMask = TVIS_STATEIMAGEMASK;

            //zero based binary indexes are needed for TVM_SETITEM
            lParam.state = (uint)IndexToStateImageMask(state);

            uint result = GetSetCheckState(Handle, TVM_SETITEMA, 0, lParam);

            if (result == 0)
            {
                throw new ApplicationException("Unable to set check state: " + state);
            }
        }

        /// <summary>
        /// Can also recompute the states up the parent chain after setting the one node.
        /// </summary>
        public void SetCheckState(TreeNode node, int state, bool updateParent)
        {
            SetCheckState(node, state);
            if (updateParent)
            {
                ChangeParent(node.Parent);
            }
        }

        /// <summary>
        /// Reads the item's state, shifts it right by 12 to get the check index, and throws when
        /// the control reports failure. A state of 0x3000 gives Indeterminate (3).
        /// </summary>
        public int GetCheckState(TreeNode node)
        {
            TVITEMA lParam = new TVITEMA();
            lParam.mask = TVIF_STATE | TVIF_HANDLE;
            lParam.hItem = node.Handle;
            lParam.stateMask = TVIS_STATEIMAGEMASK;

            uint result = GetSetCheckState(Handle, TVM_GETITEMA, 0, lParam);

            if (result == 0)
            {
                throw new ApplicationException("Unable to get check state");
            }

            return StateImageMaskToIndex((int)(lParam.state));
        }

        /// <summary>
        /// Sets the same state on a node and its whole subtree, without asking BeforeCheck and
        /// without touching ancestors.
        /// </summary>
        public void SetCheckboxState(TreeNode tn, int state)
        {
            SetCheckState(tn, state);
            foreach (TreeNode sTn in tn.Nodes)
            {
                SetCheckboxState(sTn, state);
            }
        }

        /// <summary>
        /// Depth-first search in tree order, by reference; returns null when the node is not in
        /// this tree.
        /// </summary>
        public TreeNode FindTreeNode(TreeNode node)
        {
            return FindTreeNode(node, Nodes);
        }

        public TreeNode FindTreeNode(string nodeText)
        {
            return FindTreeNode(nodeText, Nodes);
        }

        internal TreeNode FindTreeNode(TreeNode node, TreeNodeCollection nodes)
        {
            foreach (TreeNode pNode in nodes)
            {
                if (pNode == node)
                {
                    return pNode;
                }
                TreeNode subNode = FindTreeNode(node, pNode.Nodes);
                if (subNode != null)
                {
                    return subNode;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first node in tree order whose text equals the given text exactly, case
        /// included, or null when none does.
        /// </summary>
        internal TreeNode FindTreeNode(string text, TreeNodeCollection nodes)
        {
            foreach (TreeNode pNode in nodes)
            {
                if (pNode.Text == text)
                {
                    return pNode;
                }
                TreeNode subNode = FindTreeNode(text, pNode.Nodes);
                if (subNode != null)
                {
                    return subNode;
                }
            }
            return null;
        }

        /// <summary>
        /// Finds the temporary override keys node of a customization file by walking localized
        /// labels: the file's node by menu group name, then its keyboard shortcuts node, then the
        /// overrides node. The shortcuts node leaves lazy loading first so its children exist, and
        /// any missing step returns null.
        /// </summary>
        public CUITreeNode FindTemporaryOverrideKeysNode(CustomizationSection cui)
        {
            TreeNode cusTn = FindTreeNode(cui.MenuGroupName);
            if (cusTn == null)
                return null;
            CUITreeNode shTn = FindTreeNode(LocalResources.GetString("TV_KeyboardShortcuts"), cusTn.Nodes) as CUITreeNode;
            if (shTn == null)
                return null;
            shTn.exitLazyLoadMode();
            shTn = FindTreeNode(LocalResources.GetString("TV_TemporaryOverrideKeys"), shTn.Nodes) as CUITreeNode;
            return shTn;
        }

        internal TreeNode FindTreeNodeTag(object tag)
        {
            return FindTreeNodeTag(tag, Nodes);
        }

        /// <summary>
        /// Matches Tag by reference, searching in tree order, and the first match wins. It finds
        /// nodes again after the tree has been rebuilt.
        /// </summary>
        public TreeNode FindTreeNodeTag(object tag, TreeNodeCollection nodes)
        {
            foreach (TreeNode pNode in nodes)
            {
                if (pNode.Tag == tag)
                {
                    return pNode;
                }
                TreeNode subNode = FindTreeNodeTag(tag, pNode.Nodes);
                if (subNode != null)
                {
                    return subNode;
                }
            }
            return null;
        }

        /// <summary>
        /// Places a check index in the state image bits 12 to 15: Indeterminate (3) becomes 0x3000.
        /// </summary>
        protected int IndexToStateImageMask(int i)
        {
            return i << 12;
        }

        protected int StateImageMaskToIndex(int i)
        {
            return (int)((uint)i >> 12);
        }

        /// <summary>
        /// Takes over check box toggling. When the base event is not cancelled, the new state is
        /// applied here to the node, its subtree and its ancestors, and AfterCheck is raised. The
        /// native toggle is then cancelled so the state is not changed a second time.
        /// </summary>
        protected override void OnBeforeCheck(TreeViewCancelEventArgs e)
        {
            base.OnBeforeCheck(e);
            if (e.Cancel)
            {
                return;
            }
            else
            {
                mCheckingInProgress = true;
                ChangeNodeState(e.Node);
                OnAfterCheck(new TreeViewEventArgs(e.Node));
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Cycles a node: Unchecked goes to Checked, and Checked or Indeterminate goes to
        /// Unchecked. A node that shows no check box is left alone. Drawing is suspended while the
        /// subtree and the ancestors change.
        /// </summary>
        private void ChangeNodeState(TreeNode node)
        {
            int stateIndex = GetCheckState(node);

            if (stateIndex == NoCheck)
            {
                return;
            }
            else
            {
                BeginUpdate();
                int newStateIndex = Unchecked;

                if (stateIndex == Unchecked)
                {
                    newStateIndex = Checked;
                }
                else
                {
                    newStateIndex = Unchecked;
                }
                //Set whole tree's check state 
                CheckNode(node, newStateIndex);
                //Set parent's state
                ChangeParent(node.Parent);

                EndUpdate();
            }
        }

        /// <summary>
        /// Applies a state to a node and its subtree, giving each node a BeforeCheck chance. A
        /// cancelled node keeps its state, and its whole subtree is skipped.
        /// </summary>
        private void CheckNode(TreeNode node, int state)
        {
            TreeViewCancelEventArgs e = new TreeViewCancelEventArgs(node, false, TreeViewAction.Unknown);
            base.OnBeforeCheck(e);
            if (e.Cancel)
            {
                return;
            }
            else
            {
                SetCheckState(node, state);
                foreach (TreeNode tn in node.Nodes)
                {
                    CheckNode(tn, state);
                }
            }
        }

        ///Check all parent nodes,if all children are unchecked,check current parent   
        ///OtherWise,uncheck an indeterminate node 
        private void ChangeParent(TreeNode node)
        {
            // Sets each ancestor's state to the OR of its children's states and continues upward;
            // an ancestor without a check box stops the walk. Children that are all Unchecked give
            // 1 and all Checked give 2; any mix, or any Indeterminate child, gives 3. Children
            // without a check box add 0.
            if (node == null)
                return;

            int stateIndex = GetCheckState(node);

            if (stateIndex == NoCheck)
            {
                return;
            }

            stateIndex = GetCheckState(node.FirstNode);

            foreach (TreeNode childNode in node.Nodes)
            {
                stateIndex = stateIndex | GetCheckState(childNode);
            }
            InternalSetChecked(node, stateIndex);

            ChangeParent(node.Parent);
        }

        private void InternalSetChecked(TreeNode node, int state)
        {
            SetCheckState(node, state);
        }

        /// <summary>
        /// Loads every node of a subtree and gives each one the tree's colors again, which also
        /// removes any selection highlight.
        /// </summary>
        private void exitLazyLoadMode(TreeNode node)
        {
            CUITreeNode cuiNode = node as CUITreeNode;
            cuiNode.exitLazyLoadMode();

            foreach (TreeNode tn in node.Nodes)
                exitLazyLoadMode(tn);

            node.ForeColor = ForeColor;
            node.BackColor = BackColor;
        }

        /// <summary>
        /// Forces the whole tree to load fully.
        /// </summary>
        public void LoadNodes()
        {
            foreach (TreeNode tn in Nodes)
                exitLazyLoadMode(tn);
        }

        #endregion Filling in missing XPManifest support

        #region auto expand treenode
        /// <summary>
        /// The Tick handler is removed before it is added again, so only one stays attached.
        /// </summary>
        private void startEditorTimer(CUITreeNode tn, int interval)
        {
            mNodeToEdit = tn;
            treeNodeEditorTimer.Interval = interval;
            treeNodeEditorTimer.Tick -= new EventHandler(treeNodeEditorTimer_Tick);
            treeNodeEditorTimer.Tick += new EventHandler(treeNodeEditorTimer_Tick);
            treeNodeEditorTimer.Start();
        }

        /// <summary>
        /// Stops the timer first, so each start leads to one rename.
        /// </summary>
        private void treeNodeEditorTimer_Tick(object sender, EventArgs e)
        {
            stopEditorTimer();
            mNodeToEdit.cm_Rename_Click(null, null);
        }

        private void stopEditorTimer()
        {
            treeNodeEditorTimer.Stop();
        }
        /// <summary>
        /// Expands the node once the delay has passed, repaints and detaches the handler.
        /// </summary>
        private void TimerAutoExpandEventProcessor(Object myObject, EventArgs myEventArgs)
        {
            if (mNodeToExpand != null)
            {
                mNodeToExpand.Expand();
                this.Refresh();
            }
            cancelAutoExpandTimer();
        }

        /// <summary>
        /// Only one expansion may be pending. The handler added here is removed by
        /// cancelAutoExpandTimer, which also clears the pending node.
        /// </summary>
        private void startAutoExpandTimer(TreeNode tn, int interval)
        {
            if (mNodeToExpand != null)
            {
                return;
            }

            mNodeToExpand = tn;
            autoExpandTimer.Tick += new EventHandler(TimerAutoExpandEventProcessor);
            autoExpandTimer.Interval = interval;
            autoExpandTimer.Start();
        }

        /// <summary>
        /// Stops the timer, detaches the handler and clears the pending node; it runs when the
        /// pointer moves to another node, on drop and on leave.
        /// </summary>
        private void cancelAutoExpandTimer()
        {
            autoExpandTimer.Stop();
            autoExpandTimer.Tick -= new EventHandler(TimerAutoExpandEventProcessor);
            mNodeToExpand = null;
        }

        #endregion auto expand treenode
        /// <summary>
        /// Sets a drag-drop highlighting, by marking nodes.
        /// </summary>
        /// <param name="nodeOver">Node being checked for highlighting</param>
        /// <param name="nodeMoving">Potential orphan</param>
        private void drawDropFeedback(TreeNode nodeOver, TreeNode nodeMoving, AllowedDropType dropType)
        {
            // A pending expansion of another node is cancelled as the pointer moves on.
            if (mNodeToExpand == null || mNodeToExpand != nodeOver)
                cancelAutoExpandTimer();

            bool doubleChoice = (dropType == AllowedDropType.Sibling || dropType == AllowedDropType.Both);
            bool canDropInto = (dropType == AllowedDropType.Child || dropType == AllowedDropType.Both);

            // The indicator starts 8 pixels left of the node's text, plus 20 when check boxes
            // show, plus the width of the node's image: with check boxes and a 16 pixel image, 44
            // pixels.
            int indent = 8;
            if (nodeOver.TreeView.CheckBoxes)
            {
                indent += 20;
            }

            if (nodeOver.ImageIndex != -1)
            {
                indent += ImageList.Images[nodeOver.ImageIndex].Size.Width;
            }

            //Colors Node when mouse is on top of an item
            if ((mNodeOverMode == NodeOverMode.Top) && doubleChoice)
            {
                // A Top drop gets a line across the top edge, from the indent to just before the
                // scroll bar, with a small triangle at each end.
                int linePosition = nodeOver.Bounds.Left - indent;
                int rightBorder = Width - scrollbarWidth;
                Point[] LeftTriangle = new Point[5]{
		                new Point(linePosition, nodeOver.Bounds.Top-4),
		                new Point(linePosition, nodeOver.Bounds.Top+4),
		                new Point(linePosition+4,nodeOver.Bounds.Y),
		                new Point(linePosition+4, nodeOver.Bounds.Top-1),
		                new Point(linePosition,nodeOver.Bounds.Top-5)
		                };

                Point[] RightTriangle = new Point[5]{
		                new Point(rightBorder, nodeOver.Bounds.Top-4),
		                new Point(rightBorder, nodeOver.Bounds.Top+4),
		                new Point(rightBorder-4,nodeOver.Bounds.Y),
		                new Point(rightBorder-4, nodeOver.Bounds.Top-1),
		                new Point(rightBorder,nodeOver.Bounds.Top-5)
		                };

                drawPlaceHolder(LeftTriangle, RightTriangle, linePosition, rightBorder, nodeOver.Bounds.Top);
                mCurrentNodeOver = nodeOver;
                return;
            }
            else if ((mNodeOverMode == NodeOverMode.Bottom) && doubleChoice
                      && (nodeOver.Parent != null))
            {
                // A Bottom drop draws a line only under the first or the last sibling. For other
                // siblings, the method falls through to the expand and drop-into handling.
                if (nodeOver.Index == 0 ||
                      (nodeOver.Index == nodeOver.Parent.Nodes.Count - 1))
                {
                    int linePosition = nodeOver.Bounds.Left - indent;
                    int rightBorder = Width - scrollbarWidth;
                    Point[] LeftTriangle = new Point[5]{
		                    new Point(linePosition, nodeOver.Bounds.Bottom-4),
		                    new Point(linePosition, nodeOver.Bounds.Bottom+4),
		                    new Point(linePosition+4,nodeOver.Bounds.Bottom),
		                    new Point(linePosition+4, nodeOver.Bounds.Bottom-1),
		                    new Point(linePosition,nodeOver.Bounds.Bottom-5)
		                    };

                    Point[] RightTriangle = new Point[5]{
		                    new Point(rightBorder, nodeOver.Bounds.Bottom-4),
		                    new Point(rightBorder, nodeOver.Bounds.Bottom+4),
		                    new Point(rightBorder-4,nodeOver.Bounds.Bottom),
		                    new Point(rightBorder-4, nodeOver.Bounds.Bottom-1),
		                    new Point(rightBorder,nodeOver.Bounds.Bottom-5)
		                    };

                    drawPlaceHolder(LeftTriangle, RightTriangle, linePosition, rightBorder, nodeOver.Bounds.Bottom);

                    mCurrentNodeOver = nodeOver;
                    return;
                }
            }

            // A collapsed node with children that is not its parent's last child opens after 2.5
            // seconds of hovering, when no other expansion is pending. Root nodes are not expanded
            // this way.
            if (nodeOver.Nodes != null && nodeOver.Nodes.Count > 0
                    && !nodeOver.IsExpanded && mNodeToExpand == null
                    && (mNodeToExpand != nodeOver)
                    && (nodeOver.Parent != null && nodeOver.Index != nodeOver.Parent.Nodes.Count - 1))
            {
                startAutoExpandTimer(nodeOver, 2500);
            }
            // Nodes that accept no children get no drop-into indicator.
            if (!canDropInto) return;

            drawPlaceHolder(nodeOver);

            mCurrentNodeOver = nodeOver;
        }

        public TreeNode CurrentNodeOver
        {
            get { return mCurrentNodeOver; }
        }

        /// <summary>
        /// Width taken up by borders and the scroll bar, plus 4 pixels. For a Width of 200 and a
        /// ClientSize.Width of 183 it is 21, so the line ends at 179.
        /// </summary>
        private int scrollbarWidth
        {
            get { return Width - ClientSize.Width + 4; }
        }

        /// <summary>
        /// Determines the new mNodeMap and compares to the previous one.
        /// Escape out if map is same as the previous one(nothing to do).
        /// </summary>
        private bool storePlaceHolder(TreeNode nodeOver)
        {
            // The path runs from the root: index 2 under index 3 under root index 0 gives "0|3|2",
            // the format OnDragDrop splits on '|'.
            TreeNode trav = nodeOver;
            string map = nodeOver.Index.ToString();
            while (trav.Parent != null)
            {
                trav = trav.Parent;
                map = trav.Index.ToString() + '|' + map;
            }
            if (map == mNodeMap) return false;
            mNodeMap = map;
            return true;
        }

        /// <summary>
        /// Walks the ancestors of nodeOver. Finding nodeMoving among them means the drop would put
        /// a node inside itself, so the stored path is cleared and OnDragDrop ignores the drop. A
        /// null nodeMoving never matches.
        /// </summary>
        private bool isOverChild(TreeNode nodeOver, TreeNode nodeMoving)
        {
            TreeNode trav = nodeOver;
            while (trav.Parent != null)
            {
                if (trav.Parent == nodeMoving)
                {
                    mNodeMap = "";
                    return true;
                }
                trav = trav.Parent;
            }
            return false;
        }

        /// <summary>
        /// Refresh first erases earlier feedback, because drawing through CreateGraphics does not
        /// survive later repaints. An arrow is then filled 6 pixels to the right of the node's
        /// bounds, centred on the row.
        /// </summary>
        private void drawPlaceHolder(TreeNode node)
        {
            Refresh();
            int rightBorder = node.Bounds.Right + 6;
            Point[] RightTriangle = new Point[5]{
				                new Point(rightBorder, node.Bounds.Y+node.Bounds.Height/2+4),
				                new Point(rightBorder, node.Bounds.Y+node.Bounds.Height/2+4),
				                new Point(rightBorder-4, node.Bounds.Y+node.Bounds.Height/2),
				                new Point(rightBorder-4, node.Bounds.Y+node.Bounds.Height/2-1),
				                new Point(rightBorder, node.Bounds.Y+node.Bounds.Height/2-5)
				                };

            using (Graphics g = CreateGraphics())
            {
                g.FillPolygon(SystemBrushes.Highlight, RightTriangle);
            }
        }

        /// <summary>
        /// Erases earlier feedback, fills both triangles and draws a 2 pixel line between the two
        /// ends at height y.
        /// </summary>
        private void drawPlaceHolder(Point[] LeftTriangle, Point[] RightTriangle, int LeftPos, int RightPos, int y)
        {
            Refresh();
            using (Graphics g = CreateGraphics())
            {
                Brush b = SystemBrushes.Highlight;
                g.FillPolygon(b, LeftTriangle);
                g.FillPolygon(b, RightTriangle);
                using (Pen p = new Pen(SystemColors.Highlight, 2f))
                {
                    g.DrawLine(p, new Point(LeftPos, y), new Point(RightPos, y));
                }
            }
        }
    }
}
