/*
 * Lets a user choose a document, then one of that document's position-finder queries, and then
 * loads the matching entry user control into a placeholder. On first load, Page_Load fills
 * ListDocument through a WebPageSearchLogic instance created by the session's Client; every use of
 * that client is wrapped in Begin and Finish. Choosing a document fills ListQuery. Choosing a
 * query fetches its meta and stores a control path and control ID in ViewState, then validates the
 * meta by GUI type and either loads the control or shows a red error label. Because the child
 * control is dynamic, LoadPositionFinderEntryControl recreates it from ViewState on every request.
 * When the Attributes string carries TBDocumentID or TBPfeFID, or a list has only one real choice,
 * the handlers select it themselves and call each other.
 */
using System;
using System.Collections;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Renritor.Data;
using Renritor.Forms;
// The page's controls, not the forms' controls of Renritor.Forms.
using Control = System.Web.UI.Control;
using Label = System.Web.UI.WebControls.Label;
using Renritor.Web.App;
using Renritor.Web.App.Positionfinder;
using static Renritor.Data.Provider.ConnectionIdentifier;
using System.Drawing;

public partial class WebCtrlPositionFinder : System.Web.UI.UserControl, IWebGISControl
{
    /// <summary>
    /// Value of the leading "choose" item; both handlers ignore a selection with this value and
    /// remove the item once a real entry is picked.
    /// </summary>
    private const string CHOOSEKEY = "-1";
    /// <summary>
    /// Value of the single item shown when a lookup returns no entries; the handlers' guards reject
    /// it, so selecting it does nothing.
    /// </summary>
    private const string NOKEY = "";

    /// <summary>
    /// Relative control paths passed to LoadControl; ListQuery_SelectedIndexChanged stores one of
    /// them in ViewState["PfeCtrl"] according to the query's GUI type.
    /// </summary>
    private const string CTRLNAMEPOSITIONFINDERSTANDARD = "WebCtrlPositionFinderStandard.ascx";
    private const string CTRLNAMEPOSITIONFINDERFLAT = "WebCtrlPositionFinderFlat.ascx";
    private const string CTRLNAMEPOSITIONFINDERPLUGIN = "WebCtrlPositionFinderPlugin.ascx";

    /// <summary>
    /// Backing field of Attributes, a comma-separated key=value string read by
    /// PositionFinderUtils.GetAttribute for TBDocumentID and TBPfeFID during autoselection.
    /// </summary>
    private string _sAttributes;

    /// <summary>
    /// GUI types handed to PositionFinderEntries, so ListQuery only lists queries of the three
    /// kinds that have an entry control here.
    /// </summary>
    int[] PFEGUITYPES = new int[] { (int)PositionFinderEntry.GUITypeEnum.Standard, (int)PositionFinderEntry.GUITypeEnum.Flat, (int)PositionFinderEntry.GUITypeEnum.Plugin };

    /// <summary>
    /// Typed view of the context profile and, below, of the application instance; both simply cast
    /// what Context returns.
    /// </summary>
    protected new System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return (System.Web.Profile.DefaultProfile)Context.Profile;
        }
    }

    protected new global::ASP.global_asax ApplicationInstance
    {
        get
        {
            return (ASP.global_asax)this.Context.ApplicationInstance;
        }
    }

    #region "Methoden"

    /// <summary>
    /// Übernimmt das Laden der Web-Ansicht. 
    /// </summary>
    /// <param name="sender">Objekt des Absenders</param>
    /// <param name="e">Parameter des Ereignisses</param>
    /// <remarks></remarks>
    protected void Page_Load(Object sender, EventArgs e)
    {
        // Any exception thrown while loading is written into the response by PositionFinderUtils
        // instead of being passed up to the page.
        try
        {
            // Set only when first-load autoselection picks a document; it makes the document
            // handler run after the entry control has been recreated.
            bool bDocumentAutoselect = false;

            // An empty document list marks the first load; on postbacks the list items come back
            // from view state, so labels, attributes and the document lookup are set up once.
            if (ListDocument.Items.Count == 0)
            {
                if (Attributes != null)
                {
                    // Copies the host's attributes into ViewState so
                    // LoadPositionFinderEntryControl can pass them to the child control on later
                    // postbacks.
                    ViewState["CtrlAttributes"] = Attributes;
                }

                // Titles
                lblDocument.Text = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderDocument) + ":";
                lblQuery.Text = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderQuery) + ":";
                lblWait.Text = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderWait);

                lblDocument.Font.Name = "Arial";
                lblDocument.Font.Bold = true;
                lblDocument.Font.Size = FontUnit.Small;

                lblQuery.Font.Name = "Arial";
                lblQuery.Font.Bold = true;
                lblQuery.Font.Size = FontUnit.Small;

                // Localized placeholder texts are kept in ViewState because both handlers build
                // list items from them on later postbacks.
                ViewState["noValueCbx"] = Resources.Resource.WebCtrlPositionFinderNoData;
                ViewState["chooseValue"] = Resources.Resource.WebCtrlPositionFinderChoose;
                ListDocument.Attributes.Add("style", "width:100%;");
                ListQuery.Attributes.Add("style", "width:100%;");
                // Client script shows the element with id 'wait1', if it exists, as soon as either
                // list changes and before the postback returns.
                ListDocument.Attributes.Add("onchange", "if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
                ListQuery.Attributes.Add("onchange", "if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");

                // The session key "TBWeb" must hold a Client; without it the exception is caught
                // below and rendered as a message.
                Client renritorWeb = (Client)Session["TBWeb"];
                if (renritorWeb == null)
                {
                    throw new Exception(Resources.Resource.WebCtrlPositionFinderRenritorWebClientIsNull);
                }

                // Begin and Finish bracket the lookup; the search logic instance is created and
                // disposed between them.
                renritorWeb.Begin(this.Page);
                WebPageSearchLogic webPageSL = (WebPageSearchLogic)(renritorWeb.CreateInstance(typeof(WebPageSearchLogic)));
                //Nach Dokumenten mit FID_POSFINDER suchen
                ArrayList arLDocuments = webPageSL.DocumentsWithPosFinder;
                //Listbox der Positionssuchen leeren
                ListDocument.Items.Clear();
                //Entries in Listbox einfügen
                if (arLDocuments.Count > 0)
                {
                    // The choose item goes first, so real documents occupy index 1 and later.
                    ListDocument.Items.Add(new ListItem((string)ViewState["chooseValue"], CHOOSEKEY));
                    foreach (TBDictionaryEntry entry in arLDocuments)
                    {
                        ListDocument.Items.Add(new ListItem(entry.Name, entry.Id));
                    }
                }
                else
                {
                    // With no documents the list holds only this item, so the count is 1 and
                    // neither autoselection branch applies.
                    ListDocument.Items.Add(new ListItem((string)ViewState["noValueCbx"], NOKEY));
                }
                webPageSL.Dispose();
                renritorWeb.Finish(this.Page);

                // Try to Autoselect Entry from URL Parameter
                if (ListDocument.Items.Count == 2)
                {
                    // If there are only 2 entries, then only the default ("choose...") and one regular entry exists. 
                    // Then the regular entry will be selected.
                    ListDocument.SelectedIndex = 1;
                    // Document is set
                    bDocumentAutoselect = true;
                }
                else if (ListDocument.Items.Count > 2 && PositionFinderUtils.GetAttribute(_sAttributes, "TBDocumentID") != null)
                {
                    //Select the element if the attributes are given
                    string strSelectedGuid = PositionFinderUtils.GetAttribute(_sAttributes, "TBDocumentID");
                    // Example: TBDocumentID=D7 in the attributes and items [choose, D3, D7] select
                    // index 2; the match uses string Equals, so it is case-sensitive.
                    int iEntryCount = ListDocument.Items.Count;

                    for (int i = 0; i < iEntryCount; i++)
                    {
                        ListItem item = ListDocument.Items[i];
                        if (item.Value.Equals(strSelectedGuid))
                        {
                            ListDocument.SelectedIndex = i;
                            // Document has been set
                            bDocumentAutoselect = true;
                            break;
                        }
                    }
                }
            }
            // Runs on every request, because dynamically added controls must be recreated each
            // time to keep their state and receive their events. It must come before the
            // autoselect call, since that handler unloads and may replace the control.
            LoadPositionFinderEntryControl();

            // autoselect document
            if (bDocumentAutoselect)
            {
                // Setting SelectedIndex in code raises no SelectedIndexChanged, so the handler is
                // called directly.
                ListDocument_SelectedIndexChanged(ListDocument, EventArgs.Empty);
            }
        }
        catch (Exception ex)
        {
            Response.Write(PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
        }
    }

    /// <summary>
    /// Override the OnInit method to add the eventhandlers
    /// </summary>
    /// <param name="e"></param>
    /// <remarks></remarks>
    protected override void OnInit(EventArgs e)
    {
        // CODEGEN: Dieser Aufruf ist für den ASP.NET-Designer erforderlich.
        InitializeComponent();
        // Runs after InitializeComponent, so the list and PreRender handlers are already attached
        // when base initialization proceeds.
        base.OnInit(e);
    }
        
    /// <summary>
    /// Methode für die Designerunterstützung. Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden. 
    /// </summary>
    /// <remarks></remarks>
    private void InitializeComponent()
    {
        ListDocument.SelectedIndexChanged += new System.EventHandler(ListDocument_SelectedIndexChanged);
        ListQuery.SelectedIndexChanged += new System.EventHandler(ListQuery_SelectedIndexChanged);
        this.PreRender += new System.EventHandler(this.WebCtrlPositionFinder_PreRender);
    }

    #endregion


    #region IWebGISControl Members

    /// <summary>
    /// Implementierung des Interfaces
    /// </summary>
    /// <value>Attribute</value>
    /// <remarks></remarks>
    public string Attributes
    {
        // Keys and values are separated by '=' and pairs by commas, as
        // RemoveDocPfeIDCtrlAttributes and LoadPositionFinderEntryControl show.
        get { return _sAttributes; }
        set { _sAttributes = value; }
    }

    #endregion

    /// <summary>
    /// Acts only when both ViewState["PfeCtrl"] and ViewState["PfeID"] are set; otherwise nothing
    /// is loaded and the placeholder stays as it is.
    /// </summary>
    private void LoadPositionFinderEntryControl()
    {
        if ((ViewState["PfeCtrl"] != null) && (ViewState["PfeID"] != null))
        {
            Control ctlPfe = LoadControl((string)ViewState["PfeCtrl"]);
            // Reusing the stored ID gives the recreated control the same ID on every postback, so
            // its posted values and view state map back to it.
            ctlPfe.ID = (string)ViewState["PfeID"];
            IWebGISControl webGISControl = ctlPfe as IWebGISControl;
            if (webGISControl != null)
            {
                // Strips earlier TBDocumentID and TBPfeFID pairs from the stored attributes so the
                // pairs appended next appear only once.
                RemoveDocPfeIDCtrlAttributes();
                // Example: CtrlAttributes "Mode=1", TBDocumentID "D7" and TBPfeFID "Q3" give
                // "Mode=1,TBDocumentID=D7,TBPfeFID=Q3". If CtrlAttributes is null, concatenation
                // treats it as empty and the result starts with a comma.
                webGISControl.Attributes = (string)ViewState["CtrlAttributes"] + (ViewState["TBDocumentID"] != null ? ",TBDocumentID=" + (string)ViewState["TBDocumentID"] : "") + (ViewState["TBPfeFID"] != null ? ",TBPfeFID=" + (string)ViewState["TBPfeFID"] : "");
            }
            PlaceHolderCtrlEntry.Controls.Add(ctlPfe);
            PlaceHolderCtrlEntry.Visible = true;
        }
    }

    private void UnloadPositionFinderEntryControl()
    {
        // Clears the old entry control or error label. Removing both keys makes
        // LoadPositionFinderEntryControl load nothing until a new query sets them again.
        PlaceHolderCtrlEntry.Controls.Clear();
        PlaceHolderCtrlEntry.Visible = false;
        ViewState.Remove("PfeCtrl");
        ViewState.Remove("PfeID");
    }

    private void RemoveDocPfeIDCtrlAttributes()
    {
        string strCtrlAttributes = (string)ViewState["CtrlAttributes"];
        if (strCtrlAttributes != null)
        {
            //Remove TBDocumentID
            String regEx1 = @"TBDocumentID=.*?(,|$)";
            // The lazy match runs to the first comma or to the end and removes the pair together
            // with its comma, e.g. "A=1,TBDocumentID=D7,B=2" becomes "A=1,B=2"; the match ignores
            // case.
            strCtrlAttributes = Regex.Replace(strCtrlAttributes, regEx1, "", RegexOptions.IgnoreCase);
            //Remove TBPfeFID
            regEx1 = @"TBPfeFID=.*?(,|$)";
            strCtrlAttributes = Regex.Replace(strCtrlAttributes, regEx1, "", RegexOptions.IgnoreCase);
            // An empty result is stored as null so that the next concatenation starts from the
            // appended pairs alone.
            if (strCtrlAttributes != string.Empty)
            {
                ViewState["CtrlAttributes"] = strCtrlAttributes;
            }
            else
            {
                ViewState["CtrlAttributes"] = null;
            }
        }
    }

    #region "EventHandler"

    /// <summary>
    /// Übernimmt die Änderung der Auswahl im Feld TBPositionFinderDocument
    /// </summary>
    /// <param name="sender">Objekt des Absenders</param>
    /// <param name="e">Parameter des Ereignisses</param>
    /// <remarks></remarks>
    private void ListDocument_SelectedIndexChanged(System.Object sender, System.EventArgs e)
    {
        try
        {
            // Acts only for a real document; the choose and no-data values leave the lists and the
            // entry control unchanged.
            if (ListDocument.SelectedValue != null && ListDocument.SelectedValue != string.Empty && !ListDocument.SelectedValue.Equals(NOKEY) && !ListDocument.SelectedValue.Equals(CHOOSEKEY) && ListDocument.Items.Count > 0)
            {
                // Drops the previous query's entry control before the query list is rebuilt for
                // the new document.
                UnloadPositionFinderEntryControl();
                //remove first entry
                if (ListDocument.Items[0].Value == CHOOSEKEY)
                {
                    // The choose item is removed after the first real pick, so the user cannot
                    // return to it.
                    ListDocument.Items.RemoveAt(0);
                }
                string strDocumentId = ListDocument.SelectedValue;
                Client renritorWeb = (Client)Session["TBWeb"];
                // Unlike Page_Load, a missing client here ends the handler without a message.
                if (renritorWeb == null)
                    return;
                renritorWeb.Begin(this.Page);
                WebPageSearchLogic webPageSL = null;
                // The try/finally disposes the search logic and calls Finish even when a lookup
                // throws; the exception then reaches the outer catch.
                try
                {
                webPageSL = (WebPageSearchLogic)(renritorWeb.CreateInstance(typeof(WebPageSearchLogic)));
                //Evt. die Connectioninformationen setzen
                string userName;
                string password;
                string servicename;
                // Credentials and service name of the chosen document go into Session only when
                // they are non-empty, so values from an earlier document remain otherwise.
                Oracle oraIdent = webPageSL.GetDocumentConnectionIdentifier(strDocumentId) as Oracle;
                userName = oraIdent.UserName;
                password = oraIdent.Password;
                servicename = webPageSL.GetDocumentServicename(strDocumentId);
                if (!String.IsNullOrEmpty(userName))
                    Session["DocumentUserName"] = userName;
                if (!String.IsNullOrEmpty(password))
                    Session["DocumentPassword"] = password;
                if (!String.IsNullOrEmpty(servicename))
                    Session["DocumentServicename"] = servicename;
                // Queries of the document, restricted to PFEGUITYPES, fill ListQuery with the same
                // choose or no-data layout as ListDocument.
                ArrayList arlStrDocuments = webPageSL.PositionFinderEntries(strDocumentId, PFEGUITYPES);
                //Listbox der Positionssuchen leeren
                ListQuery.Items.Clear();
                //Entries in Listbox einfügen
                if (arlStrDocuments.Count > 0)
                {
                    ListQuery.Items.Add(new ListItem((string)ViewState["chooseValue"], CHOOSEKEY));
                    foreach (TBDictionaryEntry entry in arlStrDocuments)
                    {
                        ListQuery.Items.Add(new ListItem(entry.Name, entry.Id));
                    }
                }
                else
                {
                    ListQuery.Items.Add(new ListItem((string)ViewState["noValueCbx"], NOKEY));
                }
                }
                finally
                {
                    if (webPageSL != null)
                        webPageSL.Dispose();
                    // Finish runs before the query list is shown and before the query handler may
                    // start its own Begin and Finish pair.
                    renritorWeb.Finish(this.Page);
                }
                //Panel anzeigen
                PanelQuery.Visible = true;

                // Try to Autoselect Entry from URL Parameter
                if (ListQuery.Items.Count == 2)
                {
                    // If there are only 2 entries, then only the default ("choose...") and one regular entry exists. 
                    // Then the regular entry will be selected.
                    ListQuery.SelectedIndex = 1;
                    // Fire the event manually 
                    ListQuery_SelectedIndexChanged(ListQuery, EventArgs.Empty);
                }
                else if (ListQuery.Items.Count > 2 && PositionFinderUtils.GetAttribute(_sAttributes, "TBPfeFID") != null)
                {
                    //Select the element if the attributes are given
                    string strSelectedGuid = PositionFinderUtils.GetAttribute(_sAttributes, "TBPfeFID");
                    // Same selection by attribute as for documents, keyed by TBPfeFID; the query
                    // handler is then called directly because the change came from code.
                    int iEntryCount = ListQuery.Items.Count;

                    for (int i = 0; i < iEntryCount; i++)
                    {
                        ListItem item = ListQuery.Items[i];
                        if (item.Value.Equals(strSelectedGuid))
                        {
                            ListQuery.SelectedIndex = i;
                            // Fire the event manually 
                            ListQuery_SelectedIndexChanged(ListQuery, EventArgs.Empty);
                            break;
                        }
                    }
                }
            }
        }
        catch (Exception ex)
        {
            Response.Write(PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
        }
    }

    /// <summary>
    /// Übernimmt die Änderung der Auswahl im Feld TBPositionFinderEntry
    /// </summary>
    /// <param name="sender">Objekt des Absenders</param>
    /// <param name="e">Parameter des Ereignisses</param>
    /// <remarks></remarks>
    private void ListQuery_SelectedIndexChanged(System.Object sender, System.EventArgs e)
    {

        try
        {
            // Same guard as the document handler: placeholder values and an empty list are
            // ignored.
            if (ListQuery.SelectedValue != null && ListQuery.SelectedValue != string.Empty && !ListQuery.SelectedValue.Equals(NOKEY) && !ListQuery.SelectedValue.Equals(CHOOSEKEY) && ListQuery.Items.Count > 0)
            {
                UnloadPositionFinderEntryControl();
                //remove first entry
                if (ListQuery.Items[0].Value == CHOOSEKEY)
                {
                    ListQuery.Items.RemoveAt(0);
                }
                // The document ID is read from ListDocument because the meta lookup needs both
                // IDs.
                string strDocumentId = ListDocument.SelectedValue;
                string strPositionFinderEntryId = ListQuery.SelectedValue;
                Client renritorWeb = (Client)Session["TBWeb"];
                if (renritorWeb == null)
                    return;
                renritorWeb.Begin(this.Page);
                WebPageSearchLogic webPageSL = null;
                TBPositionFinderMeta tbPfMeta = null;
                try
                {
                webPageSL = (WebPageSearchLogic)(renritorWeb.CreateInstance(typeof(WebPageSearchLogic)));
                tbPfMeta = webPageSL.PositionFinderEntryMeta(strDocumentId, strPositionFinderEntryId);
                // Save the Document ID and Position Finder ID to the ViewState
                ViewState["TBDocumentID"] = strDocumentId;
                // Both IDs are kept in ViewState so LoadPositionFinderEntryControl appends them to
                // the child's attributes on every postback. The meta is put in Session for the
                // entry controls.
                ViewState["TBPfeFID"] = strPositionFinderEntryId;
                Session["TBPositionFinderMeta"] = tbPfMeta;
                //GUI FLAT SEARCH
                if (tbPfMeta != null && tbPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Flat)
                {
                    // Each GUI type maps to one control path and a fresh ID: a GUID with its
                    // dashes removed, 32 hex digits. If the meta is null or has another type,
                    // PfeCtrl stays removed and no control loads.
                    ViewState["PfeCtrl"] = CTRLNAMEPOSITIONFINDERFLAT;
                    ViewState["PfeID"] = System.Guid.NewGuid().ToString().Replace(@"-", "");
                }
                //GUI SEQUENTIAL SEARCH
                if (tbPfMeta != null && tbPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Standard)
                {
                    ViewState["PfeCtrl"] = CTRLNAMEPOSITIONFINDERSTANDARD;
                    ViewState["PfeID"] = System.Guid.NewGuid().ToString().Replace(@"-", "");
                }
                //GUI PLUGIN SEARCH
                if (tbPfMeta != null && tbPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Plugin)
                {
                    ViewState["PfeCtrl"] = CTRLNAMEPOSITIONFINDERPLUGIN;
                    ViewState["PfeID"] = System.Guid.NewGuid().ToString().Replace(@"-", "");
                }
                }
                finally
                {
                    if (webPageSL != null)
                        webPageSL.Dispose();
                    renritorWeb.Finish(this.Page);
                }
                //validate meta
                String strErrInfoNoEntry = String.Empty;
                // The outcome of the meta check decides between loading the entry control and
                // showing a red error label in the same placeholder.
                if (validateTBPositionFinderMeta(tbPfMeta, out strErrInfoNoEntry))
                {
                    LoadPositionFinderEntryControl();
                }
                else
                {
                    //Label erstellen
                    StringBuilder sbLabel = new StringBuilder();
                    Label l = new Label();
                    l.ForeColor = Color.Red;
                    // The query name comes from the meta, or from the selected list text when the
                    // meta is null, and fills the localized format string.
                    sbLabel.AppendLine(String.Format(Resources.Resource.WebCtrlPositionFinderInvalidQuery, tbPfMeta != null ? tbPfMeta.PositionFinderEntryName : ListQuery.SelectedItem.Text));
                    sbLabel.AppendLine(strErrInfoNoEntry);
                    l.Text = sbLabel.ToString();
                    //Anzeigen des Textes
                    PlaceHolderCtrlEntry.Controls.Add(l);
                    PlaceHolderCtrlEntry.Visible = true;
                }

            }
        }
        catch (Exception ex)
        {
            Response.Write(PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
        }

    }

    /// <summary>
    /// Checks run in order and return the resource text of the first failure: meta present,
    /// DocumentID set, StatementTitle1 set.
    /// </summary>
    bool ValidateFlatSearchMeta(TBPositionFinderMeta TBPfMeta, out String errorInfo)
    {
        errorInfo = String.Empty;
        if (TBPfMeta == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderFlatNullValueForTBPositionFinder;
            return false;
        }
        if (TBPfMeta.DocumentID == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderFlataNullValueForTBPostionFinderDocumentID;
            return false;
        }
        if (TBPfMeta.StatementTitle1 == null)
        {
            errorInfo = Resources.Resource.PositionFinderDataResultAttribute1ShouldBeSet;
            return false;
        }

        return true;
    }

    /// <summary>
    /// Also handles a null meta for validateTBPositionFinderMeta, so that case gets the standard
    /// missing-meta message.
    /// </summary>
    bool ValidateSequentialSearchMeta(TBPositionFinderMeta TBPfMeta, out String errorInfo)
    {
        errorInfo = String.Empty;
        //Wenn TBPosFinderMeta NULL ist
        if (TBPfMeta == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderStandardNullValueForTBPositionFinder;
            return false;
        }
        //If there is no documentID set
        if (TBPfMeta.DocumentID == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderStandardNoValueForTBDocumentID;
            return false;
        }
        //If no searches are set
        if (TBPfMeta.NumberOfSequentialSearches == 0)
        {
            // The query name is appended in single quotes so the message names the query it refers
            // to.
            errorInfo = Resources.Resource.WebCtrlPositionFinderStandardTBPositioniFinder + @"'" + TBPfMeta.PositionFinderEntryName + @"'";
            return false;
        }
        // No Statements
        if (TBPfMeta.StatementTitle1 == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderStandardTBPositionFinderStatement + @"'" + TBPfMeta.PositionFinderEntryName + @"'";
            return false;
        }
        //Standard TBPositionFinderEntry kann keine Plugins enthalten
        if (TBPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Standard)
        {
            // Only the geometry flag of the last step is checked; with 3 searches only
            // GeometryFid3 counts, and counts outside 1 to 4 skip this check.
            switch (TBPfMeta.NumberOfSequentialSearches)
            {
                case 1:
                    if (!TBPfMeta.GeometryFid1)
                    {
                        errorInfo = Resources.Resource.WebCtrlPositionFinderStandardTBPosNoGeoForSearch1 + @"'" + TBPfMeta.PositionFinderEntryName + @"'";
                        return false;
                    }
                    break;
                case 2:
                    if (!TBPfMeta.GeometryFid2)
                    {
                        errorInfo = Resources.Resource.WebCtrlPositionFinderStandardTBPosNoGeoForSearch2 + @"'" + TBPfMeta.PositionFinderEntryName + @"'";
                        return false;
                    }
                    break;
                case 3:
                    if (!TBPfMeta.GeometryFid3)
                    {
                        errorInfo = Resources.Resource.WebCtrlPositionFinderStandardTBPosNoGeoForSearch3 + @"'" + TBPfMeta.PositionFinderEntryName + @"'";
                        return false;
                    }
                    break;
                case 4:
                    if (!TBPfMeta.GeometryFid4)
                    {
                        errorInfo = Resources.Resource.WebCtrlPositionFinderStandardTBPosNoGeoForSearch4 + @"'" + TBPfMeta.PositionFinderEntryName + @"'";
                        return false;
                    }
                    break;
            }
        }

        return true;
    }

    /// <summary>
    /// Requires DocumentID, then the three select statements, whose error messages name the plugin
    /// assembly, namespace and class, and then StatementTitle1.
    /// </summary>
    bool ValidatePluginSearchMeta(TBPositionFinderMeta TBPfMeta, out String errorInfo)
    {
        errorInfo = String.Empty;
        //TB Meta vorhanden
        if (TBPfMeta == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderPluginNullValueForTBPositionFinder;
            return false;
        }
        //Document vorhanden
        if (TBPfMeta.DocumentID == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderPluginNullValueForTBPostionFinderDocumentID;
            return false;
        }
        //PluginAssemblyName vorhanden
        if (TBPfMeta.SelectStatement1 == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderPluginNullValueForPluginAssemblyName;
            return false;
        }
        //Namespace vorhanden
        if (TBPfMeta.SelectStatement2 == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderPluginNullValueForPluginNamespace;
            return false;
        }
        //ClassName vorhanden
        if (TBPfMeta.SelectStatement3 == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderPluginNullValueForPluginClassName;
            return false;
        }
        // No Statements
        if (TBPfMeta.StatementTitle1 == null)
        {
            errorInfo = Resources.Resource.WebCtrlPositionFinderPluginParameterDescription1ShouldBeSet;
            return false;
        }
        return true;
    }

    /// <summary>
    /// Dispatches on GUI type. A null meta is sent to the sequential validator for its null
    /// message, and an unknown type returns true; in that case ViewState["PfeCtrl"] is unset and
    /// nothing loads.
    /// </summary>
    bool validateTBPositionFinderMeta(TBPositionFinderMeta TBPfMeta, out String errorInfo)
    {
        errorInfo = String.Empty;
        if (TBPfMeta == null)
        {
            return ValidateSequentialSearchMeta(TBPfMeta, out errorInfo);
        }
       //FLAT SEARCH
        if (TBPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Flat)
        {
            return ValidateFlatSearchMeta(TBPfMeta, out errorInfo);
        }
        //SEQUENTIAL SEARCH
        if (TBPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Standard)
        {
            return ValidateSequentialSearchMeta(TBPfMeta, out errorInfo);
        }
        //PLUGIN SEARCH
        if (TBPfMeta.GUIType == PositionFinderEntry.GUITypeEnum.Plugin)
        {
            return ValidatePluginSearchMeta(TBPfMeta, out errorInfo);
        }
        return true;


    }
   
    /// <summary>
    /// Attached to PreRender in InitializeComponent; its body is empty, so it has no effect on
    /// rendering.
    /// </summary>
    private void WebCtrlPositionFinder_PreRender(object sender, EventArgs e)
    {
    }
    #endregion

}
