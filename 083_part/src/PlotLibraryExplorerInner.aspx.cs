/*
 * Hands the page to the Client kept in session under "TBWeb" on each load. Before that, it writes
 * session entries naming "Main" as the target and PlotFlyIn's full type name. Without a Client,
 * the load does nothing.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.Profile;


using ASP;
using Renritor;
using Renritor.Web.App;
using Renritor.Plot.Web.Application;

public partial class PlotLibraryExplorerInner : BasePage, IRequiresSessionState
{
    protected HtmlForm form1;

    /// <summary>
    /// Typed view of Context.Profile; the cast throws if the profile is of another type.
    /// </summary>
    protected DefaultProfile Profile
    {
        get { return (DefaultProfile)Context.Profile; }
    }
    protected global_asax ApplicationInstance 
    {
        get { return (global_asax)Context.ApplicationInstance; }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        Client C = (Client)Session["TBWeb"];
        if (C != null)
        {
            // These entries are written before Execute, so they are already in session when it
            // runs.
            Session["Target"] = "Main";
            Session["ExclusiveDocumentFlyInFullName"] = typeof(PlotFlyIn).FullName;

            C.Execute(this);
        }
    }
}
