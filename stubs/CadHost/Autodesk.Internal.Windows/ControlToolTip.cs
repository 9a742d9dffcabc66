// Stand-in for the CAD program's tooltip control (Autodesk.Internal.Windows.ControlToolTip): a
// Windows Forms tooltip that also shows a content text and the tooltips of a tool strip's items.
namespace Autodesk.Internal.Windows
{
    public partial class ControlToolTip : System.Windows.Forms.ToolTip
    {
        private System.Windows.Forms.Control shownOn;

        /// <summary>The text shown by SetToolTip(control) without a caption.</summary>
        public object Content { get; set; }

        public bool IsOpen { get { return shownOn != null; } }

        public void SetToolTip(System.Windows.Forms.Control control)
        {
            SetToolTip(control, Content == null ? null : Content.ToString());
        }

        /// <summary>A tool strip item shows its own ToolTipText.</summary>
        public void SetToolTip(System.Windows.Forms.ToolStripItem item)
        {
            if (item.Owner != null)
                item.Owner.ShowItemToolTips = true;
        }

        public new void SetToolTip(System.Windows.Forms.Control control, string caption)
        {
            base.SetToolTip(control, caption);
            shownOn = caption == null ? null : control;
        }

        /// <summary>Shows the toolbar buttons' own tooltip texts.</summary>
        public void SetToolTipForChildItems(System.Windows.Forms.ToolBar toolBar)
        {
            toolBar.ShowToolTips = true;
        }

        /// <summary>Shows the content at the cursor over the control it last showed on.</summary>
        public void Show()
        {
            if (shownOn != null && Content != null)
                Show(Content.ToString(), shownOn, shownOn.PointToClient(System.Windows.Forms.Cursor.Position));
        }

        public void Close(bool immediately)
        {
            if (shownOn != null)
                Hide(shownOn);
            shownOn = null;
        }
    }
}
