/*
 * Runs a position-finder search in a popup window and hands the chosen result back to the window
 * that opened it. Page_Load reads the ATTR and PARA query values and checks that the document and
 * entry IDs in ATTR match the metadata held in session. On every request with a non-empty ATTR,
 * postbacks included, it then runs ExecutePositionFinderSearch, so _results is rebuilt before the
 * OK and paging handlers read it. On first load, zero or one result makes the popup submit the
 * opener's form and close, with a single result stored in Session["PositionFinderResults"].
 * Several results are bound to a paged grid through ArrayListToDataView, and ButtonOK_Click stores
 * the picked row under the same session key.
 */
using System;
using System.Data;
using System.Collections;
using System.Globalization;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text;

public partial class _Default : BasePage
{
    /// <summary>
    /// Taken from Session["TBPositionFinderMeta"]; it stays null when the session holds none, and
    /// Page_Load then rejects the request.
    /// </summary>
    private Renritor.Web.App.Positionfinder.TBPositionFinderMeta positionFinderMeta;
    private ArrayList _results;
    private string _sAttributes = "";
    private string _parameters = "";
    /// <summary>
    /// int.MaxValue marks that no field number was found in session; for a non-flat search
    /// ExecutePositionFinderSearch then skips the text-box search and leaves the results null.
    /// </summary>
    private int _fieldNumber = int.MaxValue;

    protected void Page_Load(object sender, EventArgs e)
    {
        if (Session["TBPositionFinderMeta"] != null)
        {
            positionFinderMeta = (Renritor.Web.App.Positionfinder.TBPositionFinderMeta)Session["TBPositionFinderMeta"];
        }

        // QueryString yields null, not an empty string, when a key is absent.
        _sAttributes = Request.QueryString["ATTR"];
        _parameters = Request.QueryString["PARA"];

        if (Session["PositionFinderFieldNumber"] != null)
        {
            // The session value is cast to string, so it must be stored as a string; it is parsed
            // with the invariant culture so the server locale does not affect it.
            _fieldNumber = int.Parse((string)Session["PositionFinderFieldNumber"], 
                CultureInfo.InvariantCulture);
        }

        if (_sAttributes != "")
        {
            string sDocumentID = Renritor.Web.App.Positionfinder.PositionFinderUtils.GetAttribute(_sAttributes, "TBDocumentID");
            string sPFID = Renritor.Web.App.Positionfinder.PositionFinderUtils.GetAttribute(_sAttributes, "TBPfeFID");
            if (sDocumentID == null || sPFID == null)
                throw new Exception(Resources.Resource.WebCtrlPositionFinderNoValueForTBDocumentID);

            // Rejects the request when there is no metadata, when the metadata is for a solution
            // search, or when it belongs to another document or entry. The entry ID is compared as
            // text through Convert.ToString.
            if (positionFinderMeta == null || positionFinderMeta.GUIType == Renritor.Data.PositionFinderEntry.GUITypeEnum.SOLUTION_SEARCH ||
                !positionFinderMeta.DocumentID.Equals(sDocumentID) ||
                !sPFID.Equals(Convert.ToString(positionFinderMeta.PositionFinderEntryID)))
            {
                throw new Exception(Resources.Resource.PositionFinderDataResultPFEDataMissing);
            }

            // The checks above already rule out null metadata, so the checks that matter here are
            // a missing DocumentID and a missing first statement title.
            validateTBPositionFinderMeta(positionFinderMeta);

            // PARA holds pipe-separated values, so "a|b" gives ["a","b"]; an empty PARA gives a
            // single empty string.
            string[] parameters = _parameters.Split('|');
            _results = ExecutePositionFinderSearch(parameters, positionFinderMeta.GUIType);
            // A null result means the search failed or already registered an alert, so no count or
            // "no data" message is shown.
            if (_results != null)
            {
                if (_results.Count > 0)
                    LabelCount.Text = string.Format(Resources.Resource.PositionFinderDataResultRecords, _results.Count.ToString());

                // With no hits the popup shows an alert and closes itself through a startup
                // script.
                if (_results.Count == 0)
                    MessageBox("NoDataFound", Resources.Resource.NoDataFound, true);
            }
        }

        // Postbacks skip this block, so the grid keeps its view state and the OK and paging
        // handlers act on it instead.
        if (Page.IsPostBack == false)
        {
            try
            {
                if (_results == null)
                {
                    return;
                }

                // With at most one hit no grid is shown. A single hit is stored in session, and
                // the opener is resubmitted so it can read it; with no hits the session key is not
                // written.
                if (_results.Count <= 1)
                {
                    if (_results.Count == 1)
                    {
                        Session["PositionFinderResults"] = _results;
                    }

                    StringBuilder sbRefreshingScript = new StringBuilder();
                    sbRefreshingScript.AppendLine("<script type ='text/javascript'>");
                    sbRefreshingScript.AppendLine("\tif(window.opener!=null)");
                    sbRefreshingScript.AppendLine("\t\t{");
                    sbRefreshingScript.AppendLine("\t\t\tvar form=window.opener.document.getElementById ('Form1');");
                    sbRefreshingScript.AppendLine("\t\t\tform.submit();");
                    sbRefreshingScript.AppendLine("\t\t}");
                    sbRefreshingScript.AppendLine("window.opener=null;");
                    sbRefreshingScript.AppendLine("window.close();");
                    sbRefreshingScript.AppendLine("</script>");
                    Response.Write(sbRefreshingScript.ToString());
                    
                }
                else
                {
                    // ArrayListToDataView returns null after writing an error message, so the grid
                    // then binds to nothing.
                    DataView dv = ArrayListToDataView();

                    GridViewResults.DataSource = dv;
                    GridViewResults.DataBind();

                    StringBuilder sbScript = new StringBuilder();
                    sbScript.AppendLine("<script type ='text/javascript'>");
                    sbScript.AppendLine("\tself.moveTo (screen.width/3,screen.height/6 );");
                    sbScript.AppendLine("</script>");
                    Response.Write(sbScript.ToString());
                }

            }
            catch (Exception ex)
            {
                Response.Write(
                    Renritor.Web.App.Positionfinder.PositionFinderUtils.ShowApplicationExceptionMessage ( ex,ex.Message));
            }
        }
    }

    /// <summary>
    /// Turns _results into a one-table view for the grid. For a flat search the first column holds
    /// the key and then one column is added for each non-null statement title; any other search
    /// produces a single item column.
    /// </summary>
    private DataView ArrayListToDataView()
    {
        try
        {
            DataTable dt = new DataTable();
            DataRow dr;

            if (positionFinderMeta.GUIType == Renritor.Data.PositionFinderEntry.GUITypeEnum.FLAT_FUNCTION)
            {
                // Marks which of the five statement titles are missing, so the values under those
                // titles can be left out of each row.
                bool[] columnsEmpty = new bool[5];
                for (int i = 0; i < 5; i++)
                    columnsEmpty[i] = false;

                dt.Columns.Add(new DataColumn(Resources.Resource.PositionFinderDataResultFeatureId, typeof(string)));
                if (positionFinderMeta.StatementTitle1 != null)
                {
                    dt.Columns.Add(new DataColumn(positionFinderMeta.StatementTitle1, typeof(string)));
                }
                else
                {
                    columnsEmpty[0] = true;
                }
                if (positionFinderMeta.StatementTitle2 != null)
                {
                    dt.Columns.Add(new DataColumn(positionFinderMeta.StatementTitle2, typeof(string)));
                }
                else
                {
                    columnsEmpty[1] = true;
                }
                if (positionFinderMeta.StatementTitle3 != null)
                {
                    dt.Columns.Add(new DataColumn(positionFinderMeta.StatementTitle3, typeof(string)));
                }
                else
                {
                    columnsEmpty[2] = true;
                }
                if (positionFinderMeta.StatementTitle4 != null)
                {
                    dt.Columns.Add(new DataColumn(positionFinderMeta.StatementTitle4, typeof(string)));
                }
                else
                {
                    columnsEmpty[3] = true;
                }
                if (positionFinderMeta.StatementTitle5 != null)
                {
                    dt.Columns.Add(new DataColumn(positionFinderMeta.StatementTitle5, typeof(string)));
                }
                else
                {
                    columnsEmpty[4] = true;
                }
                 
                ArrayList arrayList = new ArrayList();
                // Each row holds the key first, then only the values whose title exists. For
                // example, with titles 1 and 3 set and Values [v1,v2,v3], the row is [key,v1,v3],
                // which matches the three columns added.
                foreach (Renritor.Data.PositionFinderEntry.PFFlatResult a in _results)
                {
                    dr = dt.NewRow();
                    // The list is reused for each row, so it is cleared before each row is filled.
                    arrayList.Clear();
                    arrayList.Add(a.Key);

                    for (int i = 0; i < a.Values.Length; i++)
                    {
                        if ( columnsEmpty[i] == false )
                            arrayList.Add(a.Values[i]);
                    }

                    // The item array must not hold more entries than the table has columns, which
                    // is why the skipped values above matter.
                    dr.ItemArray = arrayList.ToArray();
                    dt.Rows.Add(dr);
                }
            }
            else
            {
                dt.Columns.Add(new DataColumn(Resources.Resource.PositionFinderDataResultItem, typeof(string)));

                ArrayList arrayList = new ArrayList();
                foreach (Renritor.Data.PositionFinderEntry.PFSeqResult a in _results)
                {
                    dr = dt.NewRow();
                    arrayList.Clear();
                    arrayList.Add(a.Value);
                    dr.ItemArray = arrayList.ToArray();
                    dt.Rows.Add(dr);
                }
            }

            return new DataView(dt);
        }
        catch (Exception ex)
        {
            // Errors are written into the response, and the method returns null instead of
            // throwing.
            Response.Write(
                Renritor.Web.App.Positionfinder.PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
            return null;
        }
    }

    /// <summary>
    /// Throws a TBPositionFinderException, with a resource message, for missing metadata, a missing
    /// DocumentID or a missing first statement title.
    /// </summary>
    private void validateTBPositionFinderMeta(Renritor.Web.App.Positionfinder.TBPositionFinderMeta TBPfMeta)
    {
        if ( TBPfMeta == null )
            throw new Renritor.Web.App.Positionfinder.TBPositionFinderException(
                Resources.Resource.PositionFinderDataResultPFEDataMissing);

        if (TBPfMeta.DocumentID == null)
            throw new Renritor.Web.App.Positionfinder.TBPositionFinderException(
                Resources.Resource.PositionFinderDataResultPFMDocumentId);

        if (TBPfMeta.StatementTitle1 == null)
            throw new Renritor.Web.App.Positionfinder.TBPositionFinderException(
                Resources.Resource.PositionFinderDataResultPFMStatement);
    }

    /// <summary>
    /// Registers an alert as a startup script keyed by msgName. RegisterStartupScript ignores a
    /// second script with the same type and key, so repeated calls with one name show only the
    /// first message.
    /// </summary>
    private void MessageBox(string msgName, string msg, bool closeGrid)
    {
        //register client script with the page for javascript message box
        msg = msg.Trim();
        // Swaps double quotes for single ones so the message cannot end the JavaScript string
        // literal that wraps it in double quotes.
        msg = msg.Replace("\"", "'");
        StringBuilder sbRefreshingScript = new StringBuilder();
        sbRefreshingScript.AppendLine("<script type='text/javascript'>");
        sbRefreshingScript.AppendLine("\t alert(\"" + msg + "\");");
        if (closeGrid)
        {
            // Closes the popup itself after the alert is dismissed.
            sbRefreshingScript.AppendLine("self.close();");
        }
        sbRefreshingScript.AppendLine("</script>");
        Page.ClientScript.RegisterStartupScript(this.GetType(), msgName, sbRefreshingScript.ToString());
    }

    /// <summary>
    /// Uses the client in Session["TBWeb"] to create the search logic and runs either the flat
    /// search or the text-box search for the given field. The text-box search passes the PARA
    /// values as keywords. A non-empty message coming back by ref is shown as an alert that closes
    /// the popup, and null is returned.
    /// </summary>
    private ArrayList ExecutePositionFinderSearch(string[] parameters, Renritor.Data.PositionFinderEntry.GUITypeEnum type)
    {
        try
        {
            ArrayList results = null;

            Renritor.Web.App.Client client = (Renritor.Web.App.Client)Session["TBWeb"];
            if (client == null)
                throw new Exception(Resources.Resource.WebCtrlPositionFinderFlatRenritorWebClientIsNull); 
            // Begin and Finish bracket the use of the client for this page; Finish and Dispose
            // also run when the search throws.
            client.Begin(Page);
            Renritor.Web.App.Positionfinder.WebPageSearchLogic webPageSearchLogic = null;
            string msg = "";
            try
            {
            webPageSearchLogic = 
                (Renritor.Web.App.Positionfinder.WebPageSearchLogic)client.CreateInstance(typeof(Renritor.Web.App.Positionfinder.WebPageSearchLogic));

            if (type == Renritor.Data.PositionFinderEntry.GUITypeEnum.FLAT_FUNCTION)
            {
                results = webPageSearchLogic.PfeExecuteFlatSearch(positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID,
                                       parameters, ref msg);
            }
            else
            {
                // keywordsFound is filled by reference but is not read afterwards.
                ArrayList keywordsFound = new ArrayList();
                ArrayList keywords = new ArrayList(parameters);
                if (_fieldNumber != int.MaxValue)
                {
                    results = webPageSearchLogic.PfeExecuteSearchTextbox(positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID, _fieldNumber,
                                                              keywords, ref keywordsFound, ref msg);
                }
            }            
            }
            finally
            {
            // The search object is disposed only if CreateInstance got far enough to return one.
            if (webPageSearchLogic != null)
                webPageSearchLogic.Dispose();

            client.Finish(Page);
            }

            // The message is checked only after Finish, so the client is always released before
            // the alert is registered.
            if (msg.Length > 0)
            {
                MessageBox("ErrorInPositionFinderSearch", msg, true);
                return null;
            }
            else
            {
                return results;
            }

        }
        catch (Exception ex)
        {
            Response.Write(
                Renritor.Web.App.Positionfinder.PositionFinderUtils.ShowApplicationExceptionMessage
                    (ex, ex.Message));
            return null;
        }
    }

    protected void ButtonOK_Click(object sender, EventArgs e)
    {
        try{       
            int index;
            // The grid pages over the full result list, so the row index within the current page
            // plus the rows of earlier pages gives the position in _results; with no selection
            // SelectedIndex is -1 and the index is kept negative on every page.
            index = GridViewResults.SelectedIndex < 0 ? -1 : GridViewResults.SelectedIndex + GridViewResults.PageSize * GridViewResults.PageIndex;
            // For example, with a page size of 10, the row at SelectedIndex 3 on page 2 gives 3 +
            // 10×2 = 23.
            if (index >= 0)
            {
                ArrayList results = new ArrayList();
                // This indexes the list rebuilt by this request's Page_Load, so it relies on the
                // search returning rows in the same order as when the grid was drawn.
                results.Add(_results[index]);
                // A one-element list, the same shape Page_Load stores when the search finds a
                // single hit.
                Session["PositionFinderResults"] = results;

                //output JavaScript to client
                StringBuilder sbRefreshingScript = new StringBuilder();
                sbRefreshingScript.AppendLine("<script type ='text/javascript'>");
                sbRefreshingScript.AppendLine("\tif(window.opener!=null)");
                sbRefreshingScript.AppendLine("\t\t{");
                // Unlike the Page_Load script, this one submits the opener's first form rather
                // than looking up the element named Form1.
                sbRefreshingScript.AppendLine("\t\t\twindow.opener.document.forms[0].submit();");
                sbRefreshingScript.AppendLine("\t\t}");
                sbRefreshingScript.AppendLine("window.close();");
                sbRefreshingScript.AppendLine("</script>");
                Response.Write(sbRefreshingScript.ToString());
            }
            else
            {
                Response.Write( "<script type ='text/javascript'>" );
                // The resource text is placed inside single quotes in the alert.
                Response.Write( "\talert('" + Resources.Resource.PositionFinderDataResultPleaseSelectItem + "');" );
                Response.Write( "</script>" );
            }
      }
      catch (Exception ex)
      {
          Response.Write(
              Renritor.Web.App.Positionfinder.PositionFinderUtils.ShowApplicationExceptionMessage
                  (ex, ex.Message));
      }
    }
    /// <summary>
    /// The grid has no data source kept between requests, so the view is rebuilt from the freshly
    /// searched _results. PageIndex is set before DataBind so the new page is the one rendered.
    /// </summary>
    protected void GridViewResults_PageIndexChanging(Object sender, GridViewPageEventArgs e)
    {
        try{
            string[] parameters = _parameters.Split('|');
            LabelCount.Text = string.Format(Resources.Resource.PositionFinderDataResultRecords, _results.Count.ToString());
            DataView dv = (DataView)ArrayListToDataView();
            GridViewResults.DataSource = dv;
            GridViewResults.PageIndex = e.NewPageIndex;
            GridViewResults.DataBind();
        }
        catch (Exception ex)
            {
                Response.Write(
                    Renritor.Web.App.Positionfinder.PositionFinderUtils.ShowApplicationExceptionMessage
                        (ex, ex.Message));
            }
    }
    protected void ButtonHelp_Click(object sender, EventArgs e)
    {
        // Shows the help topic for this result dialog.
        Renritor.Util.Help.HelpUtility.ShowWebHelp(this, Resources.Resource.Helpresult_form_dialog_box);
    }
}
