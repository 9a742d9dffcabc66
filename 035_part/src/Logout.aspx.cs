/*
 * Abandons the session on the first request to this page, unless a true boolean flag in session
 * asks to skip logout; the flag is cleared when used, so it spares one load only.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Renritor.Genuine;
using Renritor.Web.App;
using Renritor.Web.App.URLInvoking;

public partial class Logout : BasePage
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (Session[URLInvokingConstant.SESSION_URLINVOKING_BLOCK_LOGOUT] != null && Session[URLInvokingConstant.SESSION_URLINVOKING_BLOCK_LOGOUT] is bool)
        {
            bool blockLogout = (bool)Session[URLInvokingConstant.SESSION_URLINVOKING_BLOCK_LOGOUT];
            if (blockLogout)
            {
                // Clearing the flag here lets the next request log out normally.
                Session[URLInvokingConstant.SESSION_URLINVOKING_BLOCK_LOGOUT] = null;
                return;
            }
        }

        if(!IsPostBack)
        {
            // Postbacks leave the session in place.
            Session.Abandon();
        }
    }
}
