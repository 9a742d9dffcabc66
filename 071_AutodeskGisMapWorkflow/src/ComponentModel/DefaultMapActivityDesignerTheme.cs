using System.Drawing;
using System.Drawing.Drawing2D;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Theme for a plain map activity, in the colours of the sequence theme.
    /// </summary>
    class DefaultMapActivityDesignerTheme : ActivityDesignerTheme
    {
        public DefaultMapActivityDesignerTheme(WorkflowTheme theme)
            : base(theme)
        {
            this.ForeColor = Color.DarkSlateBlue;
            this.BorderColor = Color.FromArgb(255, 224, 224, 224);
            this.BorderStyle = DashStyle.Solid;
            this.BackColorStart = Color.FromArgb(255, 250, 255, 254);
            this.BackColorEnd = Color.FromArgb(255, 205, 185, 156);
            this.BackgroundStyle = LinearGradientMode.Vertical;
        }
    }

    /// <summary>
    /// Designer for the while loop, with its own theme; like the replicator it holds one enabled
    /// child.
    /// </summary>
    [ActivityDesignerTheme(typeof(MapWhileActivityDesignerTheme))]
    class MapWhileActivityDesigner : MapReplicatorActivityDesigner
    {
    }
}
