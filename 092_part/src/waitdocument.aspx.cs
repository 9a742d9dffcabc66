/*
 * Shows a localized loading message on the page's first request only, taking the text from the
 * resource file; the properties give typed access to the request's profile and application
 * instance.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.Profile;

public class WaitDocument : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected Label LoadingLabel;
    protected HtmlForm form1;

    /// <summary>
    /// Casts the current profile, so a profile of any other type throws InvalidCastException on
    /// access.
    /// </summary>
    protected DefaultProfile Profile
    {
        get { return (DefaultProfile)Context.Profile; }
    }

    protected ASP.global_asax ApplicationInstance
    {
        get { return (ASP.global_asax)Context.ApplicationInstance; }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        // Postbacks skip this assignment.
        if (!IsPostBack)
        {
            LoadingLabel.Text = Resources.Resource.DocumentLoadLabel;
        }
    }
    
}
