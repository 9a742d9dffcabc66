/*
 * Theme for a while designer: a dashed light grey border, dark slate blue foreground, a vertical
 * gradient from a warm off-white to pale blue, and a drop shadow.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapWhileActivityDesignerTheme : CompositeDesignerTheme
    {
        public MapWhileActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ShowDropShadow = true;

            // Connectors have no start cap and end with an arrow.
            this.ConnectorStartCap = LineAnchor.None;
            this.ConnectorEndCap = LineAnchor.ArrowAnchor;

            this.ForeColor = Color.DarkSlateBlue;
            this.BorderColor = Color.FromArgb(255, 224, 224, 224);
            this.BorderStyle = DashStyle.Dash;
            this.BackColorEnd = Color.FromArgb(255, 212, 215, 254);
            this.BackColorStart = Color.FromArgb(255, 251, 248, 244);
            this.BackgroundStyle = LinearGradientMode.Vertical;
        }
    }
}
