using System.Text;
using System.Web;
using Renritor.Forms.FlyIns;

namespace Renritor.Modules.ElectricNA.Forms
{
    /// <summary>
    /// The electric network explorer that electricexplorerinner.aspx shows alone: the open document's
    /// workspace, whose network it explores.
    /// </summary>
    public class WebElectricExplorerDocumentFlyIn : DocumentFlyIn
    {
        public WebElectricExplorerDocumentFlyIn()
        {
            Text = "Electric Explorer";
        }

        protected override void WriteContent(StringBuilder html)
        {
            html.AppendFormat("<div class='ElectricExplorer'>{0}</div>\n", HttpUtility.HtmlEncode(Document.Name));
        }
    }
}
