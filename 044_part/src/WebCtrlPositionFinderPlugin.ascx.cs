/*
 * A user control that takes up to five text parameters, runs a plug-in search and zooms the
 * document's map to the result. Page_Load looks up the search entry's metadata on first load only,
 * from the session if it matches the control's attributes and otherwise through
 * PositionFinderUtils. It then keeps the metadata in ViewState and shows one panel for each
 * non-null statement title. OnInit wires the Find button. Its handler passes the visible inputs to
 * a WebPageSearchLogic made from the session's client and turns the returned geometry into a box
 * to zoom to. It reports found, nothing found or the error in lblMessage.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Renritor.Data;
using Renritor.Graphic;
using Renritor.Web.App;
using Renritor.Web.App.Positionfinder;

/// <summary>
/// The position finder's plug-in search (GUI type Plugin), which WebCtrlPositionFinder loads for such an
/// entry: a text box for each parameter the entry's titles name; Find hands the values to the entry's
/// search plug-in (Renritor.FeatureSearch.IPlugIn, loaded from the site's bin folder) and zooms the
/// document's map to the geometry it finds.
/// </summary>
public partial class WebCtrlPositionFinderPlugin : System.Web.UI.UserControl, IWebGISControl
{
    private string _sAttributes;
    private TBPositionFinderMeta positionFinderMeta;

    public string Attributes
    {
        get { return _sAttributes; }
        set { _sAttributes = value; }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        try
        {
            // Metadata saved on an earlier request takes precedence, so the lookup and label setup
            // below run only when ViewState holds none.
            if (ViewState["TBPositionFinderMeta"] != null)
            {
                positionFinderMeta = (TBPositionFinderMeta)ViewState["TBPositionFinderMeta"];
            }

            if (positionFinderMeta == null)
            {
                string sDocumentID = PositionFinderUtils.GetAttribute(Attributes, "TBDocumentID");
                string sPositionFinderEntryID = PositionFinderUtils.GetAttribute(Attributes, "TBPfeFID");
                if (sDocumentID == null || sPositionFinderEntryID == null)
                {
                    throw new Exception(Resources.Resource.WebCtrlPositionFinderPluginNullValueForTBPostionFinderDocumentID);
                }

                positionFinderMeta = Session["TBPositionFinderMeta"] as TBPositionFinderMeta;
                // The session copy is reused only when it is a Plugin entry for the same document
                // id and the same entry id; the entry id is compared as a string.
                if (positionFinderMeta == null || positionFinderMeta.GUIType != PositionFinderEntry.GUITypeEnum.Plugin ||
                    !positionFinderMeta.DocumentID.Equals(sDocumentID) || !sPositionFinderEntryID.Equals(Convert.ToString(positionFinderMeta.PositionFinderEntryID)))
                {
                    positionFinderMeta = PositionFinderUtils.GetPositionFinderEntryMeta(sDocumentID, sPositionFinderEntryID,
                        Resources.Resource.WebCtrlPositionFinderPluginNullValueForTBPositionFinder,
                        Resources.Resource.WebCtrlPositionFinderPluginNullValueForTBPositionFinder,
                        (Client)Session["TBWeb"], this.Page);
                }
                // The lookup itself can return null, which becomes an exception caught below.
                if (positionFinderMeta == null)
                {
                    throw new NullReferenceException(Resources.Resource.WebCtrlPositionFinderPluginNullValueForTBPositionFinder);
                }
                ViewState["TBPositionFinderMeta"] = positionFinderMeta;

                ShowParameter(Panel1, LblTitle1, positionFinderMeta.StatementTitle1);
                ShowParameter(Panel2, LblTitle2, positionFinderMeta.StatementTitle2);
                ShowParameter(Panel3, LblTitle3, positionFinderMeta.StatementTitle3);
                ShowParameter(Panel4, LblTitle4, positionFinderMeta.StatementTitle4);
                ShowParameter(Panel5, LblTitle5, positionFinderMeta.StatementTitle5);
                butFind.Text = Resources.Resource.WebCtrlPositionFinderFlatFind;
                lblMessage.Text = string.Empty;
            }
        }
        catch (Exception ex)
        {
            // Any failure while loading is written into the response rather than thrown, so the
            // rest of the page still renders.
            Response.Write(PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
        }
    }

    protected override void OnInit(EventArgs e)
    {
        // The handler is attached during init, before postback events are raised, so the button's
        // click reaches butFind_Click.
        butFind.Click += new EventHandler(butFind_Click);
        base.OnInit(e);
    }

    private static void ShowParameter(Panel panel, Label title, string text)
    {
        // A null title hides the panel; the label is still set, and since HtmlEncode returns null
        // for null, its text becomes just ":".
        panel.Visible = text != null;
        title.Text = HttpUtility.HtmlEncode(text) + ":";
    }

    /// <summary>The values of the shown parameters, in order.</summary>
    private ArrayList getParameters()
    {
        ArrayList values = new ArrayList();
        TextBox[] inputs = { Input1, Input2, Input3, Input4, Input5 };
        Panel[] panels = { Panel1, Panel2, Panel3, Panel4, Panel5 };
        for (int i = 0; i < inputs.Length; i++)
        {
            // Hidden panels are skipped, so if titles 1, 2 and 4 are set, the list holds the texts
            // of Input1, Input2 and Input4 at positions 0, 1 and 2.
            if (panels[i].Visible)
                values.Add(inputs[i].Text);
        }
        return values;
    }

    private void butFind_Click(object sender, EventArgs e)
    {
        Client client = (Client)Session["TBWeb"];
        // Without a client in the session, the click does nothing and shows no message.
        if (client == null)
            return;

        // Begin pairs with Finish in the finally block, which also disposes the logic even when
        // the search or zoom throws.
        client.Begin(this.Page);
        WebPageSearchLogic logic = (WebPageSearchLogic)client.CreateInstance(typeof(WebPageSearchLogic));
        try
        {
            Geometry geometry = logic.PfeExecutePluginSearch(positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID,
                Client.BinDirectory, getParameters());
            double[] extent = Extent(geometry);
            // Null covers a null result, an empty line and any geometry that is neither a point
            // nor a line string.
            if (extent == null)
            {
                lblMessage.Text = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderFlatNothingFound);
            }
            else
            {
                logic.MapZoomGoTo(positionFinderMeta.DocumentID, extent[0], extent[1], extent[2], extent[3]);
                lblMessage.Text = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderFlatFound);
            }
        }
        catch (Exception ex)
        {
            lblMessage.Text = HttpUtility.HtmlEncode(ex.Message);
        }
        finally
        {
            logic.Dispose();
            client.Finish(this.Page);
        }
    }

    /// <summary>The lower left and upper right corners (x1, y1, x2, y2) around a point or line; null for none.</summary>
    private static double[] Extent(Geometry geometry)
    {
        Point point = geometry as Point;
        if (point != null)
        {
            // A point gives a box of zero size; for example, (5, 7) gives {5, 7, 5, 7}.
            return new double[] { point.X, point.Y, point.X, point.Y };
        }
        LineString line = geometry as LineString;
        if (line == null || line.Count == 0)
        {
            return null;
        }
        // Starts inverted so that the first vertex sets all four bounds; for example, vertices (1,
        // 4) and (3, 2) give {1, 2, 3, 4}.
        double[] extent = { double.MaxValue, double.MaxValue, double.MinValue, double.MinValue };
        for (int i = 0; i < line.Count; i++)
        {
            LinePoint vertex = line[i];
            extent[0] = Math.Min(extent[0], vertex.X);
            extent[1] = Math.Min(extent[1], vertex.Y);
            extent[2] = Math.Max(extent[2], vertex.X);
            extent[3] = Math.Max(extent[3], vertex.Y);
        }
        return extent;
    }
}
