/*
 * A web user control that lets a user search one flat data table through up to five autocomplete
 * text boxes, then shows the chosen record in a popup result page. On load it gets the
 * position-finder metadata from view state, from session, or from a lookup keyed by the document
 * and entry IDs parsed from the Attributes string. It then sets captions and client-side focus
 * handlers, and stores one autocomplete SQL template per configured column in session, under keys
 * numbered like the field numbers passed to the client script. Find opens the result page with the
 * URL-encoded inputs. Clear empties the boxes and unmarks map points. In PreRender, a result left
 * in session is highlighted on the map, copied back into the boxes, and then removed from session.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Security.Principal;
using System.Globalization;

using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Genuine;
using Renritor.Web.App.Servercontrols;

namespace Renritor.Web.App.Positionfinder
{
    using Exception = System.Exception;

    public partial class WebCtrlPositionFinderFlat : System.Web.UI.UserControl, IWebGISControl
    {
        #region variables and constant declarations

        /// <summary>
        /// These fragments build an autocomplete query: {0} is the input column and {1} the table
        /// name. The LIKE fragment is appended without formatting, so its {0} stays in the stored
        /// statement for the typed prefix to be substituted later.
        /// </summary>
        private const string FLATSEARCH_AUTOCOMPLETE_SQL = @"SELECT DISTINCT {0} FROM {1} WHERE UPPER({0})";
        private const string FLATSEARCH_AUTOCOMPLETE_ORDERBY = @" ORDER BY {0}";
        private const string FLATSEARCH_AUTOCOMPLETE_LIKE = @" LIKE UPPER('{0}')";

        /// <summary>
        /// Raw attribute string set by the host; TBDocumentID and TBPfeFID are read from it, and it
        /// is passed unchanged to the result page in ATTR.
        /// </summary>
        private string _sAttributes;
        /// <summary>
        /// Kept in view state across postbacks and in session across requests, so the lookup runs
        /// only when the cached copy does not match.
        /// </summary>
        private TBPositionFinderMeta positionFinderMeta = null;
        /// <summary>
        /// Holds the last result-page URL built in butFind_Click.
        /// </summary>
        private string maddress;

        #endregion

        #region event handling

        // Page-Load-Event
        protected void Page_Load(object sender, EventArgs e)
        {
            try
            {
                // Restored first on every request, because postbacks skip the setup block below
                // and rely on this copy.
                if (this.ViewState["TBPositionFinderMeta"] != null)
                {
                    this.positionFinderMeta = (TBPositionFinderMeta)this.ViewState["TBPositionFinderMeta"];
                }

                // While Panel1 is hidden the full setup runs. Panel1 becomes visible below once
                // InputColumn1 is configured, and its visibility survives postbacks, so later
                // postbacks skip this block.
                if (!this.Panel1.Visible)
                {
                    if (Attributes != null)
                    {
                        this.ViewState["CtrlAttributes"] = Attributes;
                    }
                    string sDocumentID = PositionFinderUtils.GetAttribute(Attributes, "TBDocumentID");
                    string sPositionFinderEntryID = PositionFinderUtils.GetAttribute(Attributes, "TBPfeFID");

                    // Both IDs are required. Missing either one throws, and the catch at the end
                    // writes the message into the response.
                    if (sDocumentID == null || sPositionFinderEntryID == null)
                    {
                        throw new Exception(Resources.Resource.WebCtrlPositionFinderFlatNoValueForTBDocumentID);
                    }

                    // The session copy replaces the view-state copy, but it may belong to another
                    // document, entry or GUI type, so it is checked next.
                    if (Session["TBPositionFinderMeta"] != null)
                    {
                        this.positionFinderMeta = (TBPositionFinderMeta)Session["TBPositionFinderMeta"];
                    }
                    

                    // The metadata is reloaded if it is absent, is not FLAT, has another document
                    // ID, or has an entry ID whose string form differs. For example, attribute "7"
                    // matches ID 7, but "07" does not.
                    if (this.positionFinderMeta == null || this.positionFinderMeta.GUIType != PositionFinderEntry.GUITypeEnum.FLAT ||
                        !this.positionFinderMeta.DocumentID.Equals(sDocumentID) || !sPositionFinderEntryID.Equals(Convert.ToString(this.positionFinderMeta.PositionFinderEntryID)))
                    {
                        this.positionFinderMeta = PositionFinderUtils.GetPositionFinderEntryMeta(sDocumentID, sPositionFinderEntryID,
                            Resources.Resource.WebCtrlPositionFinderFlatNothingIsNotAccepted, 
                            Resources.Resource.WebCtrlPositionFinderFlatIdIsNotCorrect,
                            (Client)Session["TBWeb"], this.Page);

                        // The same test is repeated on the looked-up result, so a mismatching
                        // lookup fails with both IDs in the message instead of being cached.
                        if (this.positionFinderMeta == null || this.positionFinderMeta.GUIType != PositionFinderEntry.GUITypeEnum.FLAT ||
                            !this.positionFinderMeta.DocumentID.Equals(sDocumentID) || !sPositionFinderEntryID.Equals(Convert.ToString(this.positionFinderMeta.PositionFinderEntryID)))
                        {
                            throw new Exception(String.Format(Resources.Resource.WebCtrlPositionFinderFlatCantGetPositionfinderEntry, sPositionFinderEntryID, sDocumentID));
                        }
                        // Cached in session so later requests with the same IDs skip the lookup.
                        Session["TBPositionFinderMeta"] = this.positionFinderMeta;
                    }

                    if (this.positionFinderMeta == null)
                    {
                        throw new NullReferenceException(Resources.Resource.WebCtrlPositionFinderFlatNoTBPositionFinderMeta);
                    }
                    // Saved in view state so the restore at the top of Page_Load finds it on
                    // postbacks.
                    this.ViewState["TBPositionFinderMeta"] = this.positionFinderMeta;

                    // add attribut to HTML input tag

                    Input1.Attributes.Add("style", "width:100%;");
                    // Focusing a box calls the client-side init with that box's IDs and its field
                    // number (1 to 5); see InitializeJavaScriptMethod.
                    Input1.Attributes.Add("onFocus", this.InitializeJavaScriptMethod(Input1, 1));

                    Input2.Attributes.Add("style", "width:100%;");
                    Input2.Attributes.Add("onFocus", InitializeJavaScriptMethod(Input2, 2));

                    Input3.Attributes.Add("style", "width:100%;");
                    Input3.Attributes.Add("onFocus", InitializeJavaScriptMethod(Input3, 3));

                    Input4.Attributes.Add("style", "width:100%;");
                    Input4.Attributes.Add("onFocus", InitializeJavaScriptMethod(Input4, 4));

                    Input5.Attributes.Add("style", "width:100%;");
                    Input5.Attributes.Add("onFocus", InitializeJavaScriptMethod(Input5, 5));

                    // Both buttons show the element 'wait1', if the page has one, before posting
                    // back.
                    this.butFind.Attributes.Add("onClick", "if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
                    this.butClear.Attributes.Add("onClick", "if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");

                    // Titles are HTML-encoded because the label renders its text as markup. A null
                    // title yields just ":".
                    LblTitle1.Text = HttpUtility.HtmlEncode(this.positionFinderMeta.StatementTitle1) + ":";
                    LblTitle2.Text = HttpUtility.HtmlEncode(this.positionFinderMeta.StatementTitle2) + ":";
                    LblTitle3.Text = HttpUtility.HtmlEncode(this.positionFinderMeta.StatementTitle3) + ":";
                    LblTitle4.Text = HttpUtility.HtmlEncode(this.positionFinderMeta.StatementTitle4) + ":";
                    LblTitle5.Text = HttpUtility.HtmlEncode(this.positionFinderMeta.StatementTitle5) + ":";

                    LblTitle1.Font.Name = "Arial";
                    LblTitle1.Font.Size = FontUnit.Small;
                    LblTitle1.Font.Bold = true;

                    LblTitle2.Font.Name = "Arial";
                    LblTitle2.Font.Size = FontUnit.Small;
                    LblTitle2.Font.Bold = true;

                    LblTitle3.Font.Name = "Arial";
                    LblTitle3.Font.Size = FontUnit.Small;
                    LblTitle3.Font.Bold = true;

                    LblTitle4.Font.Name = "Arial";
                    LblTitle4.Font.Size = FontUnit.Small;

                    LblTitle4.Font.Bold = true;

                    LblTitle5.Font.Name = "Arial";
                    LblTitle5.Font.Size = FontUnit.Small;
                    LblTitle5.Font.Bold = true;

                    this.butFind.Text = Resources.Resource.WebCtrlPositionFinderFlatFind;
                    this.butClear.Text = Resources.Resource.WebCtrlPositionFinderFlatClear;

                    this.lblMessage.Text = string.Empty;
                }

                // Checked again for postbacks, where the metadata comes only from view state.
                if (this.positionFinderMeta == null)
                {
                    throw new NullReferenceException(Resources.Resource.WebCtrlPositionFinderFlatNoTBPositionFinderMeta);
                }

                // The script include and the connection are handled on every request, postbacks
                // included.
                RegisterAutoCompleteScriptInclude();
                OpenRenritorConnection();

                // The columns cascade: column N is used only if columns 1 to N-1 are all set. For
                // example, with columns 1, 2 and 4 configured, panels 1 and 2 are shown and column
                // 4 is ignored. SelectStatementN matches field number N.
                if (!string.IsNullOrEmpty(this.positionFinderMeta.InputColumn1))
                {
                    Session["SelectStatement1"] = this.GetFlatSearchSqlStatement(this.positionFinderMeta.InputColumn1);
                    this.Panel1.Visible = true;
                    if (!string.IsNullOrEmpty(this.positionFinderMeta.InputColumn2))
                    {
                        Session["SelectStatement2"] = this.GetFlatSearchSqlStatement(this.positionFinderMeta.InputColumn2);
                        this.Panel2.Visible = true;
                        if (!string.IsNullOrEmpty(this.positionFinderMeta.InputColumn3))
                        {
                            Session["SelectStatement3"] = this.GetFlatSearchSqlStatement(this.positionFinderMeta.InputColumn3);
                            this.Panel3.Visible = true;
                            if (!string.IsNullOrEmpty(this.positionFinderMeta.InputColumn4))
                            {
                                Session["SelectStatement4"] = this.GetFlatSearchSqlStatement(this.positionFinderMeta.InputColumn4);
                                this.Panel4.Visible = true;
                                if (!string.IsNullOrEmpty(this.positionFinderMeta.InputColumn5))
                                {
                                    Session["SelectStatement5"] = this.GetFlatSearchSqlStatement(this.positionFinderMeta.InputColumn5);
                                    this.Panel5.Visible = true;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Without a first input column the search cannot work, so a message is shown
                    // and both buttons are disabled.
                    this.PlaceHolderMessage.Controls.Add(new LiteralControl(Resources.Resource.FlatsearchIsInvalid));
                    this.butFind.Enabled = false;
                    this.butClear.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                // Exceptions from loading are written into the response instead of propagating, so
                // the rest of the page still renders.
                Response.Write(PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
            }
        }

        protected override void OnInit(EventArgs e)
        {
            // The handlers are wired before base.OnInit runs.
            InitializeComponent();
            base.OnInit(e);
        }

        private void InitializeComponent()
        {
            butFind.Click += new System.EventHandler(this.butFind_Click);
            butClear.Click += new System.EventHandler(this.butClear_Click);
            this.PreRender += new EventHandler(this.WebCtrlPositionFinderFlat_PreRender);
        }

        #endregion

        #region properties

        public string Attributes
        {
            get
            {
                return _sAttributes;
            }
            set
            {
                _sAttributes = value;
            }
        }

        #endregion

        #region procedures

        /// <summary>
        /// Shows a browser alert at page startup. Double quotes become single quotes so the message
        /// cannot end the JavaScript string literal. msgName is the script key, and a second
        /// registration with the same key in one request is ignored.
        /// </summary>
        private void MessageBox(string msgName, string msg)
        {
            msg = msg.Trim();
            msg = msg.Replace(@"""", "'");
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.AppendLine(@"<script type='text/javascript'>");
            sb.AppendLine("\t alert(\"" + msg + "\");");
            sb.AppendLine("</script>");
            this.Page.ClientScript.RegisterStartupScript(this.GetType(), msgName, sb.ToString());
        }

        /// <summary>
        /// Always returns five entries in box order, including the empty text of hidden boxes.
        /// </summary>
        private ArrayList getParameters()
        {
            ArrayList ValueList = new ArrayList(5);
            ValueList.Add(this.Input1.Text);
            ValueList.Add(this.Input2.Text);
            ValueList.Add(this.Input3.Text);
            ValueList.Add(this.Input4.Text);
            ValueList.Add(this.Input5.Text);
            return ValueList;
        }

        /// <summary>
        /// Builds the onFocus call. The result-list ID is the box's AutoCompleteResultPanelID, "_",
        /// and its client ID. The field number selects which SelectStatement the autocomplete uses,
        /// and the last argument is always 1.
        /// </summary>
        private String InitializeJavaScriptMethod(AutoCompleteTextBox acTextBox, int autoCompleteFieldNumber)
        {
            //first parameter: Current form ID
            //second parameter: Current TextBox ID
            //third parameter: Current autocomplete list ID
            //fourth parameter: web service location name
            //fifth parameter: web service method name
            //sixth parameter: web service method parameter1
            //seventh parameter: web service method parameter2
            //eighth parameter: automcomplete field number
            String script = "init('{0}', '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', {7}, {8});";
            script = String.Format(script, Page.Form.ClientID
                                          , acTextBox.ClientID
                                          , acTextBox.AutoCompleteResultPanelID + "_" + acTextBox.ClientID
                                          , webServiceName
                                          , webServiceMethodeName
                                          , webServiceParameter1
                                          , webServiceParameter2
                                          , autoCompleteFieldNumber
                                          , 1);
            return script;
        }

        private void RegisterAutoCompleteScriptInclude()
        {
            // Registered under a fixed key, so repeated calls add the include only once per page.
            this.Page.ClientScript.RegisterClientScriptInclude("AutoCompleteScript", clientScriptIncludePath);
        }

        /// <summary>
        /// Reads database credentials from session and opens an Oracle connection. If the user name
        /// or password is missing or empty, nothing is created. The service name may be empty.
        /// </summary>
        private void OpenRenritorConnection()
        {
            string myUserName = "";
            string myPassword = "";
            string myServicename = "";
            Connection myConnection = null;

            if (Session["DocumentUserName"] != null)
            {
                myUserName = Session["DocumentUserName"].ToString();
            }
            if (Session["DocumentPassword"] != null)
            {
                myPassword = Session["DocumentPassword"].ToString();
            }
            if (Session["DocumentServicename"] != null)
            {
                myServicename = Session["DocumentServicename"].ToString();
            }

            if (myConnection == null && !string.IsNullOrEmpty(myUserName) && !string.IsNullOrEmpty(myPassword))
            {
                Renritor.Data.Provider.ConnectionIdentifier.Oracle ident
                    = Renritor.Data.Provider.ConnectionIdentifier.Create<Renritor.Data.Provider.ConnectionIdentifier.Oracle>();
                ident.UserName = myUserName;
                ident.Password = myPassword;
                ident.ServiceName = myServicename;
                myConnection = new Renritor.Data.Provider.Connection(ident, true);
            }

            if (myConnection != null && !myConnection.IsOpen)
            {
                myConnection.Open();
            }
        }

        private static string EncodeJsString(string value)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder(value.Length);
            foreach (char c in value)
            {
                if ((c >= 'a' && c <= 'z') || (c >= 'A' && c <= 'Z') || (c >= '0' && c <= '9') || "/?=&.%-_:|+".IndexOf(c) >= 0)
                {
                    sb.Append(c);
                }
                else
                {
                    sb.Append("\\u").Append(((int)c).ToString("x4", CultureInfo.InvariantCulture));
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Example: column STREET and table ADDR give "SELECT DISTINCT STREET FROM ADDR WHERE
        /// UPPER(STREET) LIKE UPPER('{0}') ORDER BY STREET". The {0} is kept literally.
        /// </summary>
        private String GetFlatSearchSqlStatement(String inputColumn)
        {
            String sqlStatement = String.Format(CultureInfo.CurrentCulture, FLATSEARCH_AUTOCOMPLETE_SQL, inputColumn, this.positionFinderMeta.TableName);
            String OrderByStringPart = String.Format(CultureInfo.CurrentCulture, FLATSEARCH_AUTOCOMPLETE_ORDERBY, inputColumn);
            return sqlStatement + FLATSEARCH_AUTOCOMPLETE_LIKE + OrderByStringPart;
        }

        #endregion

        #region button click handler

        /// <summary>
        /// Checks the current entry with the search logic and, if it is valid, opens the result
        /// page in a popup carrying all five inputs.
        /// </summary>
        private void butFind_Click(object sender, EventArgs e)
        {
            ArrayList Parameters = getParameters();
            Client client = (Client)Session["TBWeb"];

            // Without a client in session the click does nothing and shows no message.
            if (client == null)
                return;

            client.Begin(this.Page);
            WebPageSearchLogic logic = (WebPageSearchLogic)client.CreateInstance(typeof(WebPageSearchLogic));
            string errorString = "";
            // If the check fails with an empty error string, no alert is shown.
            if (!logic.CheckValidForFlatSearch(positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID, ref errorString))
            {
                if (errorString.Length > 0)
                    MessageBox("MessageBox", errorString);
            }
            else
            {
               
                // Starts as null; in C#, null + string gives the string, so the first item needs
                // no special case.
                String sendingParameters = null;
                this.lblMessage.Text = string.Empty;
                
                // concatenate the flater search parameters to one string
                foreach (string item in Parameters)
                {
                    sendingParameters += HttpUtility.UrlEncode(item) + "|"; // pipe is for splitting in the resulting page
                }
                // There are always five items, so the string ends with a pipe. For example, "Main
                // St", "12", "", "", "" gives "Main+St|12||||", which is trimmed to
                // "Main+St|12|||".
                sendingParameters = sendingParameters.Substring(0, sendingParameters.Length - 1); // remove pipe from the end of the list
                this.maddress = "PositionFinderDataResult.aspx?PARA=" + sendingParameters + "&ATTR=" + this.Attributes;
                // Open the flat search windows
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                sb.AppendLine(@"<script type ='text/javascript'>");
                // The window name DataResult makes repeat searches reuse the same popup.
                sb.AppendLine("\t\tvar resultsWindow=window.open ('" + EncodeJsString(maddress) + "','DataResult','height=330, width=500, top=50, left=20000, toolbar=no, menubar=no, scrollbars=no, resizable=yes,location=no, status=no');");
                sb.AppendLine("</script>");
                // addScriptTags is false because the block already contains its own script tags.
                this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "CreateNewWindow", sb.ToString(), false);


            }

            // The logic instance is disposed and the client finished on both the valid and invalid
            // paths.
            logic.Dispose();
            client.Finish(this.Page);
        }

        /// <summary>
        /// The boxes and message are cleared first, so they end up empty even if no client is in
        /// session. Then the document's marked points are removed.
        /// </summary>
        private void butClear_Click(object sender, EventArgs e)
        {
            try
            {
                this.Input1.Text = string.Empty;
                this.Input2.Text = string.Empty;
                this.Input3.Text = string.Empty;
                this.Input4.Text = string.Empty;
                this.Input5.Text = string.Empty;
                this.lblMessage.Text = string.Empty;

                Client client = (Client)Session["TBWeb"];
                if (client == null)
                    return;

                client.Begin(this.Page);
                WebPageSearchLogic logic = (WebPageSearchLogic)client.CreateInstance(typeof(WebPageSearchLogic));
                // The document ID is parsed again from Attributes rather than taken from the
                // cached metadata.
                string sDocumentID = PositionFinderUtils.GetAttribute(Attributes, "TBDocumentID");

                logic.UnmarkPoints(sDocumentID);



                logic.Dispose();
                client.Finish(this.Page);
            }
            catch (Exception ex)
            {
                Response.Write(PositionFinderUtils.ShowApplicationExceptionMessage(ex, ex.Message));
            }
        }

        #endregion

        /// <summary>
        /// Runs after the click handlers. It applies a result that another page left in session
        /// under PositionFinderResults.
        /// </summary>
        void WebCtrlPositionFinderFlat_PreRender(object sender, EventArgs e)
        {
            if (Session["PositionFinderResults"] != null)
            {
                ArrayList PFResults = (ArrayList)Session["PositionFinderResults"];
                if (PFResults != null && PFResults.Count > 0)
                {
                    // Only the first result is used. Its Key must parse as a long, or long.Parse
                    // throws.
                    PositionFinderEntry.PFFlatResult element = (PositionFinderEntry.PFFlatResult)PFResults[0];
                    long _key = long.Parse(element.Key);
                    Client client = (Client)Session["TBWeb"];

                    if (client == null)
                        return;

                    client.Begin(this.Page);
                    WebPageSearchLogic logic = (WebPageSearchLogic)client.CreateInstance(typeof(WebPageSearchLogic));

                    long[] _keylist = { _key };

                    // The single key is passed as a one-element array to highlight that feature on
                    // the document's map.
                    logic.MapHighlightFeatures(this.positionFinderMeta.DocumentID, _keylist, true);

                    logic.Dispose();
                    client.Finish(this.Page);
                    // Values are copied back only into boxes whose statement title is not null.
                    if (positionFinderMeta.StatementTitle1 != null)
                    {
                        Input1.Text = element.Value1;
                    }
                    if (positionFinderMeta.StatementTitle2 != null)
                    {
                        Input2.Text = element.Value2;
                    }
                    if (positionFinderMeta.StatementTitle3 != null)
                    {
                        Input3.Text = element.Value3;
                    }
                    if (positionFinderMeta.StatementTitle4 != null)
                    {
                        Input4.Text = element.Value4;
                    }
                    if (positionFinderMeta.StatementTitle5 != null)
                    {
                        Input5.Text = element.Value5;
                    }
                }
                else
                {
                    // A present but empty result list shows the no-record message.
                    this.lblMessage.Text = Resources.Resource.WebCtrlPositionFinderFlatNoRecordFound;
                }
                // Cleared so each result is applied only once.
                Session["PositionFinderResults"] = null;
            }
        }

        #region private constants

        /// <summary>
        /// Paths and names passed to the script include and to each init call. They are relative to
        /// the application.
        /// </summary>
        private string clientScriptIncludePath = @"jsFiles/AutoComplete.js";
        private string webServiceName = @"Webservices/AutoComplete.asmx"; // specific webservice host name
        private string webServiceMethodeName = @"GetAutoCompleteResult";
        private string webServiceParameter1 = @"prefix";
        private string webServiceParameter2 = @"fieldNumber";
        #endregion
    }
}
