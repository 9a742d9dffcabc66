/*
 * Paints the root sequential workflow in the map workflow designer and records whether its
 * activity has changed. OnPaint first fills the background through DrawDesignerBackground, which
 * builds its outline with GetDesignerPath. It then draws the title text and image, the expand
 * button, the contained designers, the connectors or the help text, and finally the header and
 * footer. GetRectangleFromAlignment places a content size inside a destination rectangle. When the
 * designer theme is not a CompositeDesignerTheme, only the background, text and image are drawn.
 */
using System.Workflow.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using System;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    [ActivityDesignerThemeAttribute(typeof(MapSequentialWorkflowDesignerTheme))]
    public class MapSequentialWorkflowDesigner : SequentialWorkflowRootDesigner
    {
        /// <summary>
        /// Set to true by OnActivityChanged after each reported change to the root activity;
        /// nothing in this class sets it back to false, so it stays raised until it is reset
        /// through IsActivityChanged.
        /// </summary>
        private bool mIsActivityChanged;
        public bool IsActivityChanged
        {
            get
            {
                return mIsActivityChanged;
            }
            set
            {
                mIsActivityChanged = value;
            }
        }

        private string title;
        public string Title
        {
            get
            {
                return title;
            }
            set
            {
                title = value;
            }
        }

        /// <summary>
        /// Title starts as the localized MapWorkflow string; the setter can replace it later.
        /// </summary>
        public MapSequentialWorkflowDesigner()
        {
            this.title = Resource.LocalizedStrings.GetString("MapWorkflow");
        }

        /// <summary>
        /// The base handler runs first, and then the flag is raised.
        /// </summary>
        protected override void OnActivityChanged(ActivityChangedEventArgs e)
        {
            base.OnActivityChanged(e);
            mIsActivityChanged = true;
        }

        /// <summary>
        /// Adds 5 pixels to the title height computed by the base class, so a base height of 30
        /// becomes 35.
        /// </summary>
        protected override int TitleHeight
        {
            get
            {
                return base.TitleHeight + 5;
            }
        }

        protected override SequentialWorkflowHeaderFooter Header
        {
            get
            {
                SequentialWorkflowHeaderFooter header = base.Header;
                return header;
            }
        }

        protected override SequentialWorkflowHeaderFooter Footer
        {
            get
            {
                SequentialWorkflowHeaderFooter footer = base.Footer;
                return footer;
            }
        }

        /// <summary>
        /// The Designer help text for initial dragging
        /// </summary>
        protected override string HelpText
        {
            // The getter always returns the localized DragDropMapActivity text, so a value given
            // to the setter is passed to the base class but is not what this property returns.
            get
            {
                return Resource.LocalizedStrings.GetString("DragDropMapActivity");
            }
            set
            {
                base.HelpText = value;
            }
        }

        /// <summary>
        /// Returning false keeps the smart tag from being shown on the root designer.
        /// </summary>
        protected override bool ShowSmartTag
        {
            get
            {
                return false;
            }
        }

        // This method has been overridden for drawing the design area for the root activity.
        protected override void OnPaint(ActivityDesignerPaintEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            // The background is filled first, so the text, image, connectors and header drawn
            // afterwards appear on top of it.
            DrawDesignerBackground(e.Graphics, this);

            #region Copied and modified from Processdesigner
            // Draw Text
            if (!string.IsNullOrEmpty(Text))
            {
                Rectangle textBounds = TextRectangle;
                Size textSize = textBounds.Size;
                // An empty text rectangle means there is no room for the label, so the label is
                // not drawn.
                if (!textSize.IsEmpty)
				{
                    Font labelFont = e.DesignerTheme.Font;
                    ActivityDesignerPaint.DrawText(e.Graphics, labelFont, Text, TextRectangle, StringAlignment.Near, e.AmbientTheme.TextQuality, e.DesignerTheme.ForegroundBrush);
                }
            }

            // Draw Image
            if (Image != null)
            {
                Rectangle imageBounds = ImageRectangle;
                Size imageSize = imageBounds.Size;
                if (!imageSize.IsEmpty)
				{
                    ActivityDesignerPaint.DrawImage(e.Graphics, Image, ImageRectangle, DesignerContentAlignment.Fill);
                }
            }

            // Draw Expand/Collapse Button
            CompositeDesignerTheme theme = e.DesignerTheme as CompositeDesignerTheme;
            // The expand button, child designers, connectors, watermark and header/footer all
            // depend on composite theme values, so all of them are skipped when the theme is not a
            // CompositeDesignerTheme.
            if (theme != null)
            {
                if (CanExpandCollapse)
                {
                    Rectangle rectangleEB = ExpandButtonRectangle;
                    Size sizeEB = rectangleEB.Size;
                    if (!sizeEB.IsEmpty)
                    {
                        ActivityDesignerPaint.DrawExpandButton(e.Graphics, rectangleEB, !Expanded, theme);
                    }
                }
                if (Expanded)
                {
                    // Child designers are painted only while the root is expanded.
                    PaintContainedDesigners(e);
                }
            }
            #endregion Copied and modified from Processdesigner

            #region Copied and modified from SequentialWorkflowDesigner
            if (Expanded && theme != null)
            {
                Rectangle helpTextRectangles = HelpTextRectangle;
                // Every connector is drawn when a drag is hovering over a slot (CurrentDropTarget
                // is not -1) or when there is no help text area; otherwise only the first
                // connector is drawn, split around the help text.
                if (CurrentDropTarget != -1 || helpTextRectangles.Size.IsEmpty)
                {
                    Rectangle[] connectorRectangles = GetConnectors();
                    for (int i = 0; i < connectorRectangles.Length; i++)
                    {
                        // The connector at the current drop target uses the drop indicator pen,
                        // which shows where a dragged activity would be inserted.
                        Pen pen = (i == CurrentDropTarget) ? e.AmbientTheme.DropIndicatorPen : theme.ForegroundPen;
                        LineAnchor startLineAnchor = theme.ConnectorStartCap;
                        // Only the first connector has no end cap; every later one gets the
                        // theme's end cap.
                        LineAnchor endLineAnchor = (i == 0) ? LineAnchor.None : theme.ConnectorEndCap;
                        // Each connector is a vertical line through the horizontal centre of its
                        // rectangle, inset 2 pixels at top and bottom; a rectangle with Left 100,
                        // Width 20, Top 50 and Bottom 90 gives the points (110,52) and (110,88).
                        Point[] points = new Point[]{
                            new System.Drawing.Point(connectorRectangles[i].Left + (connectorRectangles[i].Width / 2), connectorRectangles[i].Top + 2),
                            new System.Drawing.Point(connectorRectangles[i].Left + (connectorRectangles[i].Width / 2), connectorRectangles[i].Bottom - 2)};
                        DrawConnectors(e.Graphics, pen, points, startLineAnchor, endLineAnchor);
                    }
                }
                else
                {
                    Rectangle[] connectorRectangles = GetConnectors();
                    // With no connectors, only the help text is drawn.
                    if (connectorRectangles.Length > 0)
                    {
                        // The first connector is split into two segments that stop 2 pixels above
                        // and below the help text, so the line never crosses the text; the start
                        // cap goes on the upper segment and the end cap on the lower.
                        Point[] points = new Point[]{
                            new System.Drawing.Point(connectorRectangles[0].X + (connectorRectangles[0].Width / 2), connectorRectangles[0].Y + 2), 
                            new System.Drawing.Point(connectorRectangles[0].X + (connectorRectangles[0].Width / 2), helpTextRectangles.Top - 2)};
                        DrawConnectors(e.Graphics, theme.ForegroundPen, points, theme.ConnectorStartCap, LineAnchor.None);
                        points = new Point[]{
                            new System.Drawing.Point(connectorRectangles[0].X + (connectorRectangles[0].Width / 2), helpTextRectangles.Bottom + 2), 
                            new System.Drawing.Point(connectorRectangles[0].X + (connectorRectangles[0].Width / 2), connectorRectangles[0].Bottom - 2)};
                        DrawConnectors(e.Graphics, theme.ForegroundPen, points, LineAnchor.None, theme.ConnectorEndCap);
                    }

                    ActivityDesignerPaint.DrawText(e.Graphics, theme.Font, HelpText, helpTextRectangles, StringAlignment.Center, e.AmbientTheme.TextQuality, theme.ForegroundBrush);
                }
            }

            if (theme != null)
            {
                if (theme.WatermarkImage != null)
                {
                    // draw watermark image. First get the bounds.
                    Rectangle boundRect = Bounds;
                    // Negative inflation shrinks the bounds by the ambient margin on every side,
                    // so the width drops by twice the margin width and the height by twice the
                    // margin height.
                    boundRect.Inflate(-e.AmbientTheme.Margin.Width, -e.AmbientTheme.Margin.Height);

                    Rectangle imageRect = MapSequentialWorkflowDesigner.GetRectangleFromAlignment(theme.WatermarkAlignment, boundRect, theme.WatermarkImage.Size);
                }

                // Header and footer are painted last, so they sit above the workflow content.
                if (Header != null)
                {
                    Header.OnPaint(e);
                }
                if (Footer != null)
                {
                    Footer.OnPaint(e);
                }
            }
            #endregion Copied and modified from SequentialWorkflowDesigner
        }

        #region Copied from SequentialWorkflowDesigner
        /// <summary>
        /// Fills the designer outline with white and, when an expanded composite designer has a
        /// watermark, draws it at 0.25 transparency. A gray border is added if the ambient theme
        /// asks for one. The origin is moved to the designer's location and the path is built with
        /// the negated offset, so the path starts at (0,0).
        /// </summary>
        internal static void DrawDesignerBackground(Graphics graphics, ActivityDesigner designer)
        {
            ActivityDesignerTheme theme = designer.DesignerTheme;
            CompositeDesignerTheme compositeTheme = theme as CompositeDesignerTheme;

            Rectangle rectangle = designer.Bounds;
            Point offset = rectangle.Location;
            rectangle.Location = Point.Empty;
            // The transform is saved before translating so it can be put back once drawing ends.
            Matrix transform = graphics.Transform;
            graphics.TranslateTransform(offset.X, offset.Y);
            using (GraphicsPath path = MapSequentialWorkflowDesigner.GetDesignerPath(designer, new Point(-offset.X, -offset.Y), Size.Empty, DesignerEdges.None, false))
            {
                RectangleF rectangleF = path.GetBounds();
                // The image area is the path bounds rounded up to whole pixels; bounds of 200.3 by
                // 99.1 give a 201 by 100 rectangle at the origin.
                Rectangle backgroundImageRectangle = new Rectangle(Point.Empty, new Size(Convert.ToInt32(Math.Ceiling(rectangleF.Width)),
                    Convert.ToInt32(Math.Ceiling(rectangleF.Height))));
                graphics.FillPath(Brushes.White, path);
                // A designer that is not composite counts as collapsed, so it never gets a
                // watermark.
                bool expended = (designer is CompositeActivityDesigner) ? ((CompositeActivityDesigner)designer).Expanded : false;
                if (compositeTheme != null)
                {
                    if (expended && (compositeTheme.WatermarkImage != null))
                    {
                        // Draw if there is enough room.
                        Size margin = WorkflowTheme.CurrentTheme.AmbientTheme.Margin;
                        backgroundImageRectangle.Inflate(-margin.Width, -margin.Height);
                        ActivityDesignerPaint.DrawImage(graphics, compositeTheme.WatermarkImage, backgroundImageRectangle, new Rectangle(Point.Empty,
                            compositeTheme.WatermarkImage.Size), compositeTheme.WatermarkAlignment, 0.25f, false);
                    }
                }
                if (WorkflowTheme.CurrentTheme.AmbientTheme.ShowDesignerBorder)
                {
                    graphics.DrawPath(Pens.Gray, path);
                }
            }

            // reset the transform
            graphics.Transform = transform;
            transform.Dispose();
        }

        /// <summary>
        /// Builds a path from the designer bounds shifted by offset, and grows only the edges
        /// flagged in edgeToInflate. Growing Left or Top moves the origin back and enlarges the
        /// size, so the opposite edge stays put; X 10 and Width 100 with an inflate width of 5 on
        /// Left become X 5 and Width 105. A rounded path with radius 8 is used only when rounding
        /// is enabled and the theme geometry is RoundedRectangle. DrawDesignerBackground disposes
        /// the returned path through using.
        /// </summary>
        internal static GraphicsPath GetDesignerPath(ActivityDesigner designer, Point offset, Size inflate, DesignerEdges edgeToInflate, bool enableRoundedCorners)
        {
            GraphicsPath path = new GraphicsPath();
            Rectangle bounds = designer.Bounds;
            bounds.Offset(offset);
            // Modify bounds on a per edge basis
            if ((edgeToInflate & DesignerEdges.Left) > 0)
            {
                bounds.X -= inflate.Width;
                bounds.Width += inflate.Width;
            }
            if ((edgeToInflate & DesignerEdges.Right) > 0)
            {
                bounds.Width += inflate.Width;
            }
            if ((edgeToInflate & DesignerEdges.Top) > 0)
            {
                bounds.Y -= inflate.Height;
                bounds.Height += inflate.Height;
            }
            if ((edgeToInflate & DesignerEdges.Bottom) > 0)
            {
                bounds.Height += inflate.Height;
            }
            ActivityDesignerTheme theme = designer.DesignerTheme;
            if ((enableRoundedCorners && (theme != null)) && (theme.DesignerGeometry == DesignerGeometry.RoundedRectangle))
            {
                path.AddPath(ActivityDesignerPaint.GetRoundedRectanglePath(bounds, 8), true);
            }
            else
            {
                path.AddRectangle(bounds);
            }
            return path;
        }

        /// <summary>
        /// Returns Rectangle.Empty when either the size or the destination is empty, and the whole
        /// destination when Fill is set. Otherwise it returns the size clamped to the destination
        /// and positioned by the horizontal and vertical flags, centred on any axis that has no
        /// flag.
        /// </summary>
        internal static Rectangle GetRectangleFromAlignment(DesignerContentAlignment alignment, Rectangle destination, Size size)
        {
            if (size.IsEmpty || destination.IsEmpty)
            {
                return Rectangle.Empty;
            }
            Rectangle result = Rectangle.Empty;
            // Clamping keeps the result inside the destination; a 300 by 50 image in a 200 by 100
            // destination becomes 200 by 50.
            result.Width = Math.Min(size.Width, destination.Width);
            result.Height = Math.Min(size.Height, destination.Height);
            if ((alignment & DesignerContentAlignment.Fill) > 0)
            {
                return destination;
            }
            if ((alignment & DesignerContentAlignment.Left) > 0)
            {
                result.X = destination.Left;
            }
            else if ((alignment & DesignerContentAlignment.Right) > 0)
            {
                result.X = (destination.Right - result.Width);
            }
            else
            {
                // Centring subtracts half the result width from the destination centre; Left 0,
                // Width 100 and a result width of 30 give X = 50 - 15 = 35.
                result.X = (destination.Left + (destination.Width / 2)) - (result.Width / 2);
            }
            if ((alignment & DesignerContentAlignment.Top) > 0)
            {
                result.Y = destination.Top;
            }
            else
            {
                if ((alignment & DesignerContentAlignment.Bottom) > 0)
                {
                    result.Y = destination.Bottom - result.Height;
                    // This early return gives the same result as falling through to the final
                    // return.
                    return result;
                }
                result.Y = (destination.Top + (destination.Height / 2)) - (result.Height / 2);
            }

            return result;
        }
        #endregion Copied from SequentialWorkflowDesigner
    }
}
