/*
 * Hosts a combo-box tree control on a ToolStrip and shows it as a tree of data names. The
 * constructor sets up the tree once. The host then re-raises the control's DropDown and
 * DropDownClosed as its own events. When the list opens, the current selection is saved,
 * subscribers are notified, the tree is rebuilt, and the selection is restored if that name still
 * exists.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// This class used to host the ComboBoxTree control to ToolStrip
    /// </summary>
    internal class DataViewComboBoxTreeStrip : ToolStripControlHost
    {
        /// <summary>
        /// If any setup step throws, the host is disposed before the exception is rethrown, so a
        /// half-configured instance is not left behind.
        /// </summary>
        public DataViewComboBoxTreeStrip() : base(new Autodesk.Gis.Map.UI.DataSurveyComboBoxTree(180, 280))
        {
            try
            {
                // AutoSize is off so the host keeps a fixed size, and that size is then copied
                // onto the hosted tree.
                this.AutoSize = false;
                ((Autodesk.Gis.Map.UI.DataNameComboBoxTree)ComboTree).AbsoluteChildrenSelectableOnly = true;
                System.Drawing.Size controlSize = Size;
                ComboTree.Size = controlSize;

                ((Autodesk.Gis.Map.UI.DataNameComboBoxTree)ComboTree).AutoExpand = false;
                ((Autodesk.Gis.Map.UI.DataNameComboBoxTree)ComboTree).FullPathText = false;
                ((Autodesk.Gis.Map.UI.DataNameComboBoxTree)ComboTree).SetImageList();
                ((Autodesk.Gis.Map.UI.DataNameComboBoxTree)ComboTree).AllowSameSelection = true;
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        /// <summary>
        /// Uses an 'as' cast, so this returns null if the hosted control is not that type.
        /// </summary>
        public Autodesk.Gis.Map.UI.DataLayerComboBoxTree ComboTree
        {
            get
            {
                return Control as Autodesk.Gis.Map.UI.DataLayerComboBoxTree;
            }
        }

        public event EventHandler DropDown;
        public event EventHandler DropDownClosed;

        public QualifiedDataName SelectedItem
        {
            set
            {
                ComboTree.SelectedDataName = value;
            }
            get
            {
                return ComboTree.SelectedDataName;
            }
        }

        public void SetText(string visibleText)
        {
            ComboTree.Text = visibleText;
        }

        /// <summary>
        /// The selection is read before subscribers run and before InitializeTree rebuilds the
        /// nodes. It is reapplied only if FindTreeNode still locates that name; otherwise the
        /// selected node stays cleared.
        /// </summary>
        private void OnDropDown(Object sender, EventArgs e)
        {
            QualifiedDataName name = ComboTree.SelectedDataName;
            if (DropDown != null)
                DropDown(this, e);

            ComboTree.InitializeTree();

            //restore the selction after refresh
            if (name != null)
            {
                ComboTree.SelectedNode = null;
                if (ComboTree.FindTreeNode(name) != null)
                    ComboTree.SelectedDataName = name;
            }
        }

        /// <summary>
        /// Closing the list with no data name selected raises nothing.
        /// </summary>
        private void OnDropDownClosed(Object sender, EventArgs e)
        {
            if (ComboTree.SelectedDataName != null)
                if (DropDownClosed != null)
                    DropDownClosed(this, e);
        }

        /// <summary>
        /// ToolStripControlHost calls this when the control is attached, and the unsubscribe
        /// override below removes the same pair of handlers.
        /// </summary>
        protected override void OnSubscribeControlEvents(Control c)
        {
            base.OnSubscribeControlEvents(c);
            Autodesk.Gis.Map.UI.DataLayerComboBoxTree item = c as Autodesk.Gis.Map.UI.DataLayerComboBoxTree;
            item.DropDown += new EventHandler(OnDropDown);
            item.DropDownClosed += new EventHandler(OnDropDownClosed);

        }

        protected override void OnUnsubscribeControlEvents(Control c)
        {
            base.OnUnsubscribeControlEvents(c);
            Autodesk.Gis.Map.UI.DataLayerComboBoxTree item = c as Autodesk.Gis.Map.UI.DataLayerComboBoxTree;
            // Removing a new delegate works because delegates compare equal when they have the
            // same target and method.
            item.DropDown -= new EventHandler(OnDropDown);
            item.DropDownClosed -= new EventHandler(OnDropDownClosed);
        }
    }
}
