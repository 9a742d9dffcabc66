/*
 * Gives the page to a Client object kept in session under "TBWeb" on each load, after setting the
 * session values for the target and the fly-in type name; if no client is stored, the page does
 * nothing.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Renritor.Modules.ElectricNA.Forms;
using Renritor.Web.App;

public partial class ElectricExplorerInner : BasePage, System.Web.SessionState.IRequiresSessionState
{
    protected HtmlForm form1;

    protected new System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return (System.Web.Profile.DefaultProfile)(base.Context.Profile);
        }
    }

    protected new ASP.global_asax ApplicationInstance
    {
        get
        {
            return (ASP.global_asax)(base.Context.ApplicationInstance);
        }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        // A missing session entry yields null and skips the load; an entry of another type makes
        // this cast throw.
        Client client = (Client)this.Session["TBWeb"];
        if (client != null)
        {
            this.Session["Target"] = "Main";
            // Stores the type's full name as a string rather than an instance.
            this.Session["ExclusiveDocumentFlyInFullName"] = typeof(WebElectricExplorerDocumentFlyIn).FullName;
            client.Execute(this);
        }
    }
}
