using System.Text;
using System.Web;
using Renritor.Forms.FlyIns;

namespace Renritor.Workflows
{
    /// <summary>
    /// The workflow explorer that WorkflowExplorerInner.aspx shows alone: the commands of the open document
    /// a workflow can run, each a link that runs it (Target=Execute&amp;Command=...).
    /// </summary>
    public class WorkflowExplorerWebFlyIn : DocumentFlyIn
    {
        public WorkflowExplorerWebFlyIn()
        {
            Text = "Workflow Explorer";
        }

        protected override void WriteContent(StringBuilder html)
        {
            html.Append("<ul class='WorkflowExplorer'>\n");
            foreach (Renritor.CommandRegistry.API.RegisteredCommand command in Document.Commands.Commands)
                html.AppendFormat("<li><a href='WorkflowExplorerInner.aspx?Target=Execute&amp;Command={0}'>{1}</a></li>\n", HttpUtility.UrlEncode(command.Name), HttpUtility.HtmlEncode(command.Name));
            html.Append("</ul>\n");
        }
    }
}
