/*
 * Pans the workflow view by dragging. A left press starts a drag and records the mouse point. Each
 * later move shifts the scroll position against the mouse offset since that point, and releasing
 * any button ends the drag. The cursor is the hand on enter and move, and the default again on
 * dispose.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.Designer
{
    /// <summary>
    /// Pan mode of the workflow view: while the left button is held, dragging moves the view's
    /// scroll position with the mouse; the view shows the hand cursor.
    /// </summary>
    internal class MapPanningMessageFilter : WorkflowDesignerMessageFilter
    {
        /// <summary>
        /// Mouse position at the previous drag step; each move measures its offset from it.
        /// </summary>
        private Point lastPoint;
        private bool panning;

        protected override bool OnMouseEnter(MouseEventArgs eventArgs)
        {
            ParentView.Cursor = Cursors.Hand;
            return true;
        }

        protected override bool OnMouseDown(MouseEventArgs eventArgs)
        {
            if (eventArgs.Button == MouseButtons.Left)
            {
                panning = true;
                lastPoint = new Point(eventArgs.X, eventArgs.Y);
            }
            return true;
        }

        protected override bool OnMouseMove(MouseEventArgs eventArgs)
        {
            ParentView.Cursor = Cursors.Hand;
            if (panning)
            {
                Point scroll = ParentView.ScrollPosition;
                // Example: scroll (100, 50), last point (10, 10) and mouse at (15, 12) give scroll
                // (95, 48), so the content follows the pointer.
                ParentView.ScrollPosition = new Point(scroll.X - (eventArgs.X - lastPoint.X), scroll.Y - (eventArgs.Y - lastPoint.Y));
                // Re-anchoring makes each move apply only its own offset; without it, offsets
                // would add up.
                lastPoint = new Point(eventArgs.X, eventArgs.Y);
            }
            return true;
        }

        protected override bool OnMouseUp(MouseEventArgs eventArgs)
        {
            // Ends the drag for any button, not only the left one.
            panning = false;
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (ParentView != null)
                ParentView.Cursor = Cursors.Default;
            base.Dispose(disposing);
        }
    }
}
