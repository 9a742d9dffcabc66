/*
 * Theme for the sequence designer: a dashed light grey border, dark slate blue foreground, a
 * vertical gradient from near white to a tan, and a drop shadow.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;


namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapSequenceActivityDesignerTheme : CompositeDesignerTheme
    {
        public MapSequenceActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ShowDropShadow = true;

            // Connectors between children have no start cap and end with an arrow.
            this.ConnectorStartCap = LineAnchor.None;
            this.ConnectorEndCap = LineAnchor.ArrowAnchor;
            
            this.ForeColor = Color.DarkSlateBlue;
            this.BorderColor = Color.FromArgb(255, 224, 224, 224);
            this.BorderStyle = DashStyle.Dash;
            this.BackColorStart = Color.FromArgb(255, 250, 255, 254);
            this.BackColorEnd = Color.FromArgb(255, 205, 185, 156);
            this.BackgroundStyle = LinearGradientMode.Vertical;
        }
    }
}
