/*
 * Theme for the parallel designer: a dashed light grey border, dark slate blue foreground, a
 * vertical gradient from a pale lavender white to a grey green, and a drop shadow.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapParallelActivityDesignerTheme : CompositeDesignerTheme
    {
        public MapParallelActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ShowDropShadow = true;

            // Both connector caps are off, so branch connectors draw as plain lines.
            this.ConnectorStartCap = LineAnchor.None;
            this.ConnectorEndCap = LineAnchor.None;

            this.ForeColor = Color.DarkSlateBlue;
            this.BorderColor = Color.FromArgb(255, 224, 224, 224);
            this.BorderStyle = DashStyle.Dash;
            this.BackColorStart = Color.FromArgb(255, 246, 246, 252);
            this.BackColorEnd = Color.FromArgb(255, 129, 165, 148);
            this.BackgroundStyle = LinearGradientMode.Vertical;
        }
    }
}
