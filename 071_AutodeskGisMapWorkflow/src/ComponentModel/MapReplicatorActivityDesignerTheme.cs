/*
 * Theme for the replicator designer: a dashed light grey border, dark slate blue foreground, a
 * vertical gradient from near white to a muted purple, and a drop shadow.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapReplicatorActivityDesignerTheme : CompositeDesignerTheme
    {
        public MapReplicatorActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ShowDropShadow = true;

            // Connectors have no start cap and end with an arrow.
            this.ConnectorStartCap = LineAnchor.None;
            this.ConnectorEndCap = LineAnchor.ArrowAnchor;

            this.ForeColor = Color.DarkSlateBlue;
            this.BorderColor = Color.FromArgb(255, 224, 224, 224);
            this.BorderStyle = DashStyle.Dash;
            this.BackColorEnd = Color.FromArgb(255, 186, 162, 191);
            this.BackColorStart = Color.FromArgb(255, 252, 245, 255);
            this.BackgroundStyle = LinearGradientMode.Vertical;
        }
    }
}
