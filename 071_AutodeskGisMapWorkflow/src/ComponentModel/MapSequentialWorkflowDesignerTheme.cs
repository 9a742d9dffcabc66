/*
 * Theme for the sequential workflow root: a dotted blue border, dark slate blue foreground, a
 * vertical grey-blue gradient and arrow-ended connectors.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapSequentialWorkflowDesignerTheme : CompositeDesignerTheme
    {
        public MapSequentialWorkflowDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ShowDropShadow = true;
            // These lines change the AmbientTheme of the WorkflowTheme passed in, not this
            // designer theme. The designer border, rounded drawing, control-light background,
            // anti-aliased text and dash-dot-dot forest green grid therefore apply to every
            // designer drawn with that theme.
            theme.AmbientTheme.ShowDesignerBorder = true;
            theme.AmbientTheme.DrawRounded = true;
            theme.AmbientTheme.BackColor = SystemColors.ControlLight;

            theme.AmbientTheme.TextQuality = TextQuality.AntiAliased;
            theme.AmbientTheme.ShowGrid = true;
            theme.AmbientTheme.GridStyle = DashStyle.DashDotDot;
            theme.AmbientTheme.GridColor = Color.ForestGreen;

            this.ConnectorEndCap = LineAnchor.ArrowAnchor;
            this.ForeColor = Color.DarkSlateBlue;
            this.BorderColor = Color.FromArgb(255, 1, 20, 209);
            this.BorderStyle = DashStyle.Dot;
            this.BackColorStart = Color.FromArgb(255, 240, 240, 245);
            this.BackColorEnd = Color.FromArgb(255, 109, 129, 151);
            this.BackgroundStyle = LinearGradientMode.Vertical;
        }


    }
}
