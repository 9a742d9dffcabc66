using System;
using System.Web;
using Renritor.Web.App;

namespace ASP
{
    /// <summary>
    /// The site's application (Global.asax, precompiled): it sets up the log and the product as each
    /// session's domain does, and when a session ends (Logout.aspx abandons it, or it times out) its
    /// Renritor client is logged out.
    /// </summary>
    public class global_asax : HttpApplication
    {
        protected void Application_Start(object sender, EventArgs e)
        {
            new AppDomainStarter().Init();
        }

        protected void Session_End(object sender, EventArgs e)
        {
            Client client = Session["TBWeb"] as Client;
            if (client != null)
            {
                client.LogOut(this);
            }
        }
    }
}
