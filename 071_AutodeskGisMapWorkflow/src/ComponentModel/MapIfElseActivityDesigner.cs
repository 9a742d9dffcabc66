/*
 * Designer for an if-else composite drawn as parallel branches. It admits only
 * IfElseBranchActivity children, creates such a branch when one is added, and refuses moves or
 * removals that would leave no branch. When expanded and shown in its own view, it paints two
 * diamonds built by GetDiamondPath: one in the connector area under the title and one above the
 * bottom edge. A mouse release selects the activity if it is not already selected and, for the
 * right button, opens the selection context menu.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Drawing.Drawing2D;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Workflow.Activities;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// The attribute ties this designer to MapIfElseActivityDesignerTheme, whose ForegroundBrush
    /// and ForegroundPen fill and outline the diamonds in OnPaint.
    /// </summary>
    [ActivityDesignerTheme(typeof(MapIfElseActivityDesignerTheme))]
    class MapIfElseActivityDesigner : ParallelActivityDesigner
    {
        public MapIfElseActivityDesigner()
        {
        }

        protected override bool ShowSmartTag
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// One item that is not an IfElseBranchActivity, or a subclass of it since the test uses
        /// is, rejects the whole batch before the base checks run. An empty batch goes straight to
        /// the base.
        /// </summary>
        public override bool CanInsertActivities(HitTestInfo insertLocation, ReadOnlyCollection<Activity> activitiesToInsert)
        {

            foreach (Activity activity in activitiesToInsert)
            {
                if (!(activity is IfElseBranchActivity))
                {
                    return false;
                }
            }

            return base.CanInsertActivities(insertLocation, activitiesToInsert);
        }

        public override bool CanMoveActivities(HitTestInfo moveLocation, ReadOnlyCollection<Activity> activitiesToMove)
        {
            // Refuses a move out of this designer when fewer than one branch would stay. With two
            // branches, moving one elsewhere leaves 1 and is allowed, while moving both leaves 0
            // and is refused. Moves whose target is this designer itself are not limited by this
            // check.
            if (((this.ContainedDesigners.Count - activitiesToMove.Count) < 1) && (moveLocation != null) && (moveLocation.AssociatedDesigner != this))
            {
                return false;
            }

            return base.CanMoveActivities(moveLocation, activitiesToMove);
        }

        public override bool CanRemoveActivities(ReadOnlyCollection<Activity> activitiesToRemove)
        {
            // Same floor as for moves: removing every branch, for example 3 of 3, gives 0 and is
            // refused.
            if ((this.ContainedDesigners.Count - activitiesToRemove.Count) < 1)
            {
                return false;
            }
            return base.CanRemoveActivities(activitiesToRemove);
        }


        /// <summary>
        /// Returns a closed diamond through the midpoints of the four sides. The right and bottom
        /// points use Right - 1 and Bottom - 1 so they stay inside the rectangle. For a rectangle
        /// at (0,0) sized 10 by 9, the points are (5,0), (9,4), (5,8) and (0,4). The caller
        /// disposes the path.
        /// </summary>
        private GraphicsPath GetDiamondPath(Rectangle rectangle)
        {
            Point[] element = new Point[] { new Point((rectangle.Left + (rectangle.Width / 2)), rectangle.Top), new Point((rectangle.Right - 1), (rectangle.Top + (rectangle.Height / 2))), new Point((rectangle.Left + (rectangle.Width / 2)), (rectangle.Bottom - 1)), new Point(rectangle.Left, (rectangle.Top + (rectangle.Height / 2))), new Point((rectangle.Left + (rectangle.Width / 2)), rectangle.Top) };
            GraphicsPath path = new GraphicsPath();
            path.AddLines(element);
            path.CloseFigure();
            return path;
        }

        protected override CompositeActivity OnCreateNewBranch()
        {
            return new IfElseBranchActivity();
        }

        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseUp(e);
            ISelectionService service = GetService(typeof(ISelectionService)) as ISelectionService;
            if (!service.GetComponentSelected(Activity))
            {
                service.SetSelectedComponents(new List<Activity>() { Activity });
                if (e.Button == MouseButtons.Right)
                {
                    IMenuCommandService service1 = GetService(typeof(IMenuCommandService)) as IMenuCommandService;
                    service1.ShowContextMenu(WorkflowMenuCommands.SelectionMenu, e.X, e.Y);
                }
            }
        }

        protected override void OnPaint(ActivityDesignerPaintEventArgs e)
        {
            base.OnPaint(e);

            if (Expanded && ContainedDesigners.Count != 0 && this == this.ActiveView.AssociatedDesigner)
            {
                CompositeDesignerTheme designerTheme = e.DesignerTheme as CompositeDesignerTheme;
                if (designerTheme != null)
                {
                    Rectangle bounds = Bounds;
                    Rectangle imageRectangle = ImageRectangle;
                    Rectangle empty = Rectangle.Empty;

                    // The diamond size comes from the connector height less four ambient margins.
                    // With a connector height of 20 and a margin of 2, the width is 20 - 8 + 1 =
                    // 13 and the height is 12. The diamond is centred horizontally on the bounds
                    // and vertically within the connector band.
                    empty.Width = designerTheme.ConnectorSize.Height - (4 * e.AmbientTheme.Margin.Height) + 1;
                    empty.Height = empty.Width - 1;
                    empty.X = bounds.Left + bounds.Width / 2 - empty.Width / 2;
                    empty.Y = bounds.Top + TitleHeight + (designerTheme.ConnectorSize.Height - empty.Height) / 2;
                    using (GraphicsPath graphicsPath = GetDiamondPath(empty))
                    {
                        e.Graphics.FillPath(designerTheme.ForegroundBrush, graphicsPath);
                        e.Graphics.DrawPath(designerTheme.ForegroundPen, graphicsPath);
                    }


                    empty.Y = bounds.Bottom - designerTheme.ConnectorSize.Height + (designerTheme.ConnectorSize.Height - empty.Height) / 2;
                    using (GraphicsPath graphicsPath = GetDiamondPath(empty))
                    {
                        e.Graphics.FillPath(designerTheme.ForegroundBrush, graphicsPath);
                        e.Graphics.DrawPath(designerTheme.ForegroundPen, graphicsPath);
                    }

                }
            }
        }
    }
}
