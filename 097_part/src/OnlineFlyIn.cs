using System.Collections.Generic;
using System.Text;
using System.Web;
using Renritor.Data;
using Renritor.Forms.FlyIns;

namespace Renritor.Management.Web
{
    /// <summary>
    /// The feature explorer that featureexplorerinner.aspx shows alone: the data models of the open
    /// document's database, by code and name.
    /// </summary>
    public class OnlineFlyIn : DocumentFlyIn
    {
        public OnlineFlyIn()
        {
            Text = "Feature Explorer";
        }

        protected override void WriteContent(StringBuilder html)
        {
            html.Append("<ul class='FeatureExplorer'>\n");
            foreach (KeyValuePair<DMCodeNumber, string> model in Document.Connection.DataModelCodes)
                html.AppendFormat("<li>{0} {1}</li>\n", HttpUtility.HtmlEncode(model.Key.ToString()), HttpUtility.HtmlEncode(model.Value));
            html.Append("</ul>\n");
        }
    }
}
