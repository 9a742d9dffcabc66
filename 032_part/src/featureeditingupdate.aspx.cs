/*
 * Updates the geometry of one feature on a named map layer. It reads five request parameters,
 * takes the client object stored in session state, has it create an updater, and writes the
 * updater's returned text to the response. Any exception's message is written back in place of
 * that text, then logged.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.Profile;

using log4net.Config;
using Renritor.Web.App;

public partial class FeatureEditingUpdate : System.Web.UI.Page
{
    private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(FeatureEditingUpdate));
    private const int SLASH_NUM = 80;

    protected void Page_Load(object sender, EventArgs e)
    {
        // Get mapName and geometry from request.
        string strMapName = Request["mapname"];
        string strSession = Request["session"];
        string strId = Request["id"];
        string strGeometry = Request["geometry"];
        string strLayerName = Request["layername"];
        if (string.IsNullOrEmpty(strMapName) || string.IsNullOrEmpty(strSession)
            || string.IsNullOrEmpty(strId) || string.IsNullOrEmpty(strGeometry)
            || string.IsNullOrEmpty(strLayerName))
        {
            // Returning here leaves the response body empty, with no error text for the caller.
            return;
        }

        try
        {
            // A session value of another type throws InvalidCastException, which the catch below
            // reports like any other failure.
            Client client = (Client)Session["TBWeb"];
            if (client == null)
            {
                // Should not happened.
                Response.Write(Resources.Resource.MainSessionHasAbandoned);
                return;
            }


            FeatureEditingUpdater updater = (FeatureEditingUpdater)client.CreateInstance(typeof(FeatureEditingUpdater));

            Response.Write(updater.UpdateFeature(strSession, strMapName, strLayerName, strId, strGeometry));
        }
        catch (Exception ex)
        {
            Response.Write(ex.Message);
            // A logging failure is swallowed so the error message already written still reaches
            // the caller.
            try
            {
                logger.Fatal(Resources.Resource.FeatureEditingUpdateError, ex);
            }
            catch (Exception) {}
        }

    }
}
