/*
 * Theme for if-else branches: a dashed light grey border, dark green foreground, a ghost white to
 * light goldenrod gradient and a drop shadow.
 */
using System.Drawing;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Drawing.Drawing2D;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapIfElseBranchActivityDesignerTheme : CompositeDesignerTheme
    {
        public MapIfElseBranchActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ShowDropShadow = true;

            // Connectors inside a branch have no start cap and end in an arrow.
            this.ConnectorStartCap = LineAnchor.None;
            ConnectorEndCap = LineAnchor.ArrowAnchor;

            this.ForeColor = Color.FromArgb(255, 0, 100, 0);
            this.BorderColor = Color.FromArgb(255, 224, 224, 224);
            this.BorderStyle = DashStyle.Dash;
            this.BackColorStart = Color.GhostWhite;
            this.BackColorEnd = Color.LightGoldenrodYellow;
        }
    }
}
