/*
 * Activates documents for a logged-in session client: it reads the DOC request value and writes
 * either an error message or the activation result directly into the response body.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Renritor.Web.App;
using Resources;
public class ActivateDocument : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    protected System.Web.Profile.DefaultProfile Profile { get { return ((System.Web.Profile.DefaultProfile)(Context.Profile)); } }
    protected ASP.global_asax ApplicationInstance { get { return ((ASP.global_asax)(Context.ApplicationInstance)); } }
    protected void Page_Load(object sender, System.EventArgs e)
    {
        // Keeps caches from serving a stored result without rechecking, so each request reaches
        // the activation.
        Response.CacheControl = "no-cache";
        Client client = ((Client)(this.Session["TBWeb"]));
        if ((client == null))
        {
            Response.Write(Resources.Resource.ExecuteNotLogIn);
            return;
        }
        // Appending an empty string turns a missing DOC value (null) into an empty one, so the
        // check below covers both.
        string documentsGUIDs = (Request["DOC"] + "");
        if (string.IsNullOrEmpty(documentsGUIDs))
        {
            Response.Write(Resources.Resource.Exception_NoDocumentGUID);
            return;
        }
        DocumentActivater documentActivater = ((DocumentActivater)(client.CreateInstance(typeof(DocumentActivater))));
        // The returned string is written unchanged as the response.
        Response.Write(documentActivater.ActivateDocument(documentsGUIDs));
    }
}
