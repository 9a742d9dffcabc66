/*
 * Code-behind for a page that hosts a position-finder user control. It requires a client object in
 * session. On the first request for one viewer type, it takes a session token and a map name from
 * the referrer's query and applies them to the client once the session validates. Page_Load also
 * stores any URL-decoded control options in ViewState, and LoadPositionFinderControl then reads
 * them back as the control's attributes.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Text.RegularExpressions;
using Renritor.Web.App;
using Renritor.Web.App.MapSwitch;
using Renritor.Web.App.Positionfinder;
using Renritor.Forms;
using Control = System.Web.UI.Control; // the page's controls, not the forms' controls of Renritor.Forms
using Resources;

public partial class TBWebPositionFinder : BasePage
{
    #region Constants

    /// <summary>
    /// Virtual path of the user control that LoadControl instantiates on each request.
    /// </summary>
    private const string CTRLNAMEPOSITIONFINDER = "WebCtrlPositionFinder.ascx";

    #endregion

    /// <summary>
    /// Event that is raised when the page is loaded
    /// </summary>
    private void Page_Load(object sender, EventArgs e)
    {
        try
        {	
            // A missing client writes the not-logged-in text and returns, so the control is never
            // loaded.
            Client client = (Client)Session["TBWeb"];
            if (client == null)
            {
                Response.Write(Resources.Resource.ExecuteNotLogIn);
                return;
            }
            if (!Page.IsPostBack)
			{
				
				if(client.WebViewerType == WebViewerType.FusionCustomized)
				{
		            string q = Request.UrlReferrer != null ? Request.UrlReferrer.Query : "";
		            // For a referrer query like "?SESSION=abc&MAPNAME=x%20y&seq=1", these
		            // lookarounds yield "abc" and, after decoding, "x y".
		            MatchCollection matches = new Regex("(?<=[?&]SESSION=).+(?=&MAP)").Matches(q);
		            string mgSession = matches.Count > 0 ? matches[0].Value : "";
		            matches = new Regex("(?<=&MAPNAME=).+(?=&seq)").Matches(q);
		            string mapName = matches.Count > 0 ? matches[0].Value : "";
		            mapName = Server.UrlDecode(mapName);
		            
		            // Both values must be present, otherwise the client's map settings stay
		            // unchanged.
		            if (!string.IsNullOrEmpty(mgSession) && !string.IsNullOrEmpty(mapName))
		            {
		                // A failed validation ends the request before any map state is changed.
		                if (!client.ValidateMGSession(mgSession))
		                {
		                    Response.Write(Resources.Resource.ExecuteNotLogIn);
		                    return;
		                }

		                MapSwitchUtil.SetFusionMapNameForMapDefinition(mapName, (MapInfo[])Session["TB_SESSION_MAPS"], client);
		                
		                client.SetMapName(mapName);
		            }
	            }

	            if (Request.QueryString["ctrloptions"] != null && Request.QueryString["ctrloptions"] != string.Empty)
	            {
	            	// Kept in ViewState so later postbacks, whose query may lack the option, still
	            	// pass the same attributes.
	            	ViewState["CtrlAttributes"] = Server.UrlDecode(Request.QueryString["ctrloptions"]);
	            }
            }

        }
        catch (Exception ex)
        {
            // After an exception, execution continues and the control is still loaded.
            Response.Write(ex.Message);
            Response.Write(ex.StackTrace);
        }

        LoadPositionFinderControl();
    }

	private void LoadPositionFinderControl()
	{
		Control ctrl = LoadControl(CTRLNAMEPOSITIONFINDER);
		ctrl.ID = "PosFinder";
		
		// Controls not implementing the interface get no attributes; without a stored entry the
		// cast yields null.
		IWebGISControl ctrl2 = ctrl as IWebGISControl;
		if (ctrl2 != null)
		{
			ctrl2.Attributes = (string)ViewState["CtrlAttributes"];
		}

		phWebCtrlContent.Controls.Add(ctrl);
		phWebCtrlContent.Visible = true;
	}
	
    /// <summary>
    /// Initialize the components in the page
    /// </summary>
    protected override void OnInit(EventArgs e)
    {
        //
        // CODEGEN: This call is required by the ASP.NET Web Form Designer.
        //
        InitializeComponent();
        // The handlers are attached before base initialization runs.
        base.OnInit(e);
    }

    /// <summary>
    /// Initialize the components in the page
    /// </summary>
    private void InitializeComponent()
    {
        this.Load += new EventHandler(Page_Load);
        this.PreRender += new EventHandler(TBWebPositionFinder_PreRender);
    }

    /// <summary>
    /// Empty, so the page does no work at pre-render.
    /// </summary>
    private void TBWebPositionFinder_PreRender(object sender, EventArgs e)
    {
    }

}
