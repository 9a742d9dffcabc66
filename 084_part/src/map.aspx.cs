/*
 * Page whose load handler writes the session's TBSID value into the response output.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

public partial class Map : BasePage
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Written during load, so the value comes before any markup the page renders afterward.
        Response.Write(Session["TBSID"]);
    }
}
