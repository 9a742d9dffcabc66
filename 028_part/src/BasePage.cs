/*
 * Page base class that stores the current session ID in the remoting call context under the key
 * SESSION before normal page processing, so code running during the request can read it.
 */
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Renritor.Genuine;
using Renritor.Genuine.Server;
using System.Runtime.Remoting.Messaging;
/// <summary>
/// Base page class to control the session
/// </summary>
public class BasePage : System.Web.UI.Page
{
    public BasePage() : base() 
    {
    }

    override public void ProcessRequest(HttpContext context)
    {
        CallContext.SetData("SESSION", Session.SessionID);
        base.ProcessRequest(context);
    }
}
