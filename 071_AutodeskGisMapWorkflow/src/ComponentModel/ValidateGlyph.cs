/*
 * Marks a MapSequence that has a parameter problem with an error icon, and opens the sequence's
 * input editor when the icon is clicked. It derives from the workflow ConfigErrorGlyph, so it
 * keeps its own rectangle and image instead of using the shared map glyph base. The image is
 * loaded once from this assembly's resources when the glyph is built.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Reflection;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// This glyph shows that the sequence has a parameter problem
    /// </summary>
    internal class ValidateGlyph : System.Workflow.ComponentModel.Design.ConfigErrorGlyph
    {
        MapSequence activity;
        Rectangle bounds;
        Image image;

        public ValidateGlyph(MapSequence activity, Rectangle bounds)
        {
            this.activity = activity;
            this.bounds = bounds;

            image = ImageResourceHelper.GetDrawingImage(Assembly.GetAssembly(this.GetType()),
                                                            "Autodesk.Gis.Map.Workflow.Services.Resources.problem_with_parameter.ico");
        }

        /// <summary>
        /// Ignores both the designer and the activated state and always returns the rectangle given
        /// at construction.
        /// </summary>
        public override System.Drawing.Rectangle GetBounds(ActivityDesigner designer, bool activated)
        {
            return this.bounds;
        }

        /// <summary>
        /// Handle click events on the glyph by
        /// displaying the sequence's input editor
        /// at the glyph's position
        /// </summary>
        protected override void OnActivate(ActivityDesigner designer)
        {
            MapSequence seq = this.activity;
            if (seq == null)
            {
                return;
            }

            // This local hides the field but holds the same rectangle; with bounds at (40,10) the
            // editor opens at point (40,10).
            System.Drawing.Rectangle bounds = this.GetBounds(designer, true);

            seq.DisplayInputEditor(new System.Drawing.Point(bounds.X, bounds.Y));
        }

        protected override void OnPaint(Graphics graphics, bool activated, System.Workflow.ComponentModel.Design.AmbientTheme ambientTheme, ActivityDesigner designer)
        {
            // A null image means nothing is drawn, and the glyph stays clickable through its
            // bounds.
            if (image != null)
            {
                // The whole image is used as the source rectangle and scaled into the glyph
                // bounds, so a 32x32 icon in 16x16 bounds is drawn at half size.
                graphics.DrawImage(image, GetBounds(designer, activated),
                                   new Rectangle(Point.Empty, image.Size),
                                   System.Drawing.GraphicsUnit.Pixel);
            }
        }
    }
}
