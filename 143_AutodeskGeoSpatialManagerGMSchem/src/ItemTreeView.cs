using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ItemTreeView : TreeView
    {
        /// <summary>
        /// The AfterSelect event is raised again on request, so the selection panel refreshes even
        /// when the selection has not changed.
        /// </summary>
        public void Select(bool displayPanel)
        {
            this.Select();
            if (displayPanel == true)
            {
                TreeViewEventArgs treeArag = new TreeViewEventArgs(this.SelectedNode);
                OnAfterSelect(treeArag);
            }
        }

        /// <summary>
        /// When the tree gets focus, the current selection is raised again so the panel matches it.
        /// </summary>
        protected override void OnEnter(EventArgs e)
        {
            if (this.SelectedNode != null)
            {
                TreeViewEventArgs treeArag = new TreeViewEventArgs(this.SelectedNode);
                OnAfterSelect(treeArag);
            }
            base.OnEnter(e);
        }

        /// <summary>
        /// Mono captures the mouse for a press only after the focus it gives has raised OnEnter: where that opened a
        /// message box (the open panel's check), the box took the button's release, and the tree lets the mouse go.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (Control.MouseButtons == MouseButtons.None)
                this.Capture = false;
            base.OnMouseDown(e);
        }
    }

}
