/*
 * Theme for the if-else designer: a vertical light yellow to burlywood gradient, a dotted dark
 * blue border, a dark slate blue foreground that colours the diamonds, and a drop shadow.
 */
using System.Drawing;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Drawing.Drawing2D;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapIfElseActivityDesignerTheme : CompositeDesignerTheme
    {
        public MapIfElseActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.BackColorStart = Color.LightYellow;
            this.BackColorEnd = Color.BurlyWood;
            
            this.BorderColor = Color.DarkBlue;
            this.BorderStyle = DashStyle.Dot;
            this.ForeColor = Color.DarkSlateBlue;

            this.BackgroundStyle = LinearGradientMode.Vertical;

            // Connectors start with a rectangle anchor and end with a diamond anchor.
            ConnectorStartCap = LineAnchor.RectangleAnchor;
            ConnectorEndCap = LineAnchor.DiamondAnchor;
            ShowDropShadow = true;
        }
    }
}
