/*
 * Writes a plain status page on load that lets each logged-in client held in application state
 * write its own info, then reports how many entries that store holds.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Renritor.Genuine;

public class Info : BasePage
{
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        // The as-cast gives null when the key is absent or holds another type, and the count then
        // stays 0.
        Hashtable clients = Application["TBWebClients"] as Hashtable;
        Response.Write("<HTML>\n");
        Response.Write("<HEAD>\n");
        Response.Write("<META http-equiv='Pragma' content='no-cache'>\n");
        Response.Write("</HEAD>\n");
        Response.Write(String.Format("{0}<br>\n", Renritor.Config.ProductInfo.WebProductName));

        Response.Write("<br>\n");
        int count = 0;
        if (clients != null)
        {
            // Counts every entry, even ones that are not clients or not logged in, so 3 entries
            // with 1 logged in still show 3.
            count = clients.Count;
            Renritor.Web.App.Client client;
            foreach (DictionaryEntry item in clients)
            {
                client = item.Value as Renritor.Web.App.Client;
                if (client != null)
                {
                    if (client.IsLoggedIn)
                        client.Info(this.Page);
                }
            }
        }
        Response.Write("<br>\n");
        Response.Write("<br>\n");
        Response.Write(count + Resources.Resource.InfoTBClientsInMemory);
        Response.Write("<br>\n");
    }
}
