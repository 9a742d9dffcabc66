/*
 * Drives a cascading search across up to four sequential fields and shows the matching feature on
 * a map. Each field is rendered as a plain textbox, an autocomplete textbox or a dropdown, as the
 * entry metadata decides. Page_Load restores or loads that metadata before any event handler runs.
 * A confirmed selection for field N is kept in ViewState as KeyN/ValueN. setIntField and
 * UpdateStatus keep these pairs consistent, so changing field N discards every later field.
 * Searches go through a WebPageSearchLogic created from the session client; PreRender then
 * consumes a result list placed in session and highlights the deepest confirmed field that has
 * geometry.
 */
using System;
using System.Data;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Renritor.Data.Provider;
using System.Collections;
using System.Text;
using Renritor.Web.App.Servercontrols;
using Renritor.Web.App;
using Renritor.Data;
using System.Globalization;

using Renritor.Web.App.Positionfinder;

[System.Reflection.Obfuscation(Exclude=true, ApplyToMembers=true)] 
public partial class WebCtrlPositionFinderStandard : System.Web.UI.UserControl, IWebGISControl
{
	/// <summary>
	/// Value of the "choose" placeholder that fillListField puts first in every non-empty dropdown;
	/// getValueField and the dropdown handlers treat an item with this value as no selection.
	/// </summary>
	const string CHOOSEKEY = "-1";
	/// <summary>
	/// Value of the single placeholder item added when a dropdown search yields nothing, so
	/// selecting it stores an empty key.
	/// </summary>
	const string NOKEY = "";

	/// <summary>
	/// Script include registered under one key by RegisterAutoCompleteScriptInclude; it must
	/// provide the client init function that the onFocus handlers built by
	/// InitializeJavaScriptMethod call.
	/// </summary>
	private string clientScriptIncludePath = "jsFiles/AutoComplete.js";

	/// <summary>
	/// The web service path, method name and the two parameter names below are passed to the client
	/// init call as quoted string arguments.
	/// </summary>
	private string webServiceName = "Webservices/AutoComplete.asmx";
	private string webServiceMethodeName = "GetAutoCompleteResult";

	private string webServiceParameter1 = "prefix";
	private string webServiceParameter2 = "fieldNumber";

	/// <summary>
	/// Upper bound on choices copied into ListBoxChoice; with 250 matching values
	/// SearchInputElement adds the first 200 and stops.
	/// </summary>
	private int MAXCHOOSE = 200;

	/// <summary>
	/// Entry metadata for the current document; restored from ViewState at the start of every
	/// Page_Load and read by almost every method below, so no handler may run before Page_Load has
	/// set it.
	/// </summary>
	private TBPositionFinderMeta positionFinderMeta;

	/// <summary>
	/// Panel1 stays hidden until ShowField(1) shows it, so the large block below runs on first
	/// render, resolving metadata, wiring client attributes, setting titles and caching message
	/// templates. Autocomplete setup and the posted autocomplete selection are handled on every
	/// request. Any exception is written into the response instead of propagating.
	/// </summary>
	private void Page_Load(object sender, System.EventArgs e)
	{		
		try
		{
			// The ViewState copy is read first so postbacks reuse the metadata without the session
			// lookup below.
			if (this.ViewState["TBPositionFinderMeta"] != null) 
			{
				positionFinderMeta = (TBPositionFinderMeta) this.ViewState["TBPositionFinderMeta"];
			}

			// If metadata has Field1 false, Panel1 never becomes visible and this setup block runs
			// again on each postback.
			if (Panel1.Visible == false) 
			{						
				
				if (Attributes != null)
				{
					// Stored only under this key; nothing in this class reads "CtrlAttributes"
					// back.
					this.ViewState["CtrlAttributes"] = this.Attributes;
				}
				string DocumentID = PositionFinderUtils.GetAttribute(this.Attributes, "TBDocumentID");
				string PositionFinderEntryID = PositionFinderUtils.GetAttribute(this.Attributes, "TBPfeFID");

				// Both the document id and the entry id must be present in the attribute string,
				// otherwise the catch below prints the resource message.
				if (DocumentID == null || PositionFinderEntryID == null)
					throw new Exception(Resources.Resource.WebCtrlPositionFinderStandardNoValueForTBDocumentID);

				// Session copy is reused only if it passes the four checks below.
				if (Session["TBPositionFinderMeta"] != null) 
				{
					positionFinderMeta = (TBPositionFinderMeta) Session["TBPositionFinderMeta"];
				}
				

				// The cached metadata is reloaded when it is missing, is not of the Standard GUI
				// type, or belongs to another document or entry; the entry id is compared as text,
				// so attribute "12" matches numeric id 12.
				if (
					( positionFinderMeta == null ) ||
					( positionFinderMeta.GUIType != PositionFinderEntry.GUITypeEnum.Standard ) ||
					( positionFinderMeta.DocumentID.Equals(DocumentID) == false ) ||
					( PositionFinderEntryID.Equals( Convert.ToString(positionFinderMeta.PositionFinderEntryID)) == false )
				)
				{
							
					// Loads the entry metadata for the document through the session client; the
					// two resource texts are handed to the loader for its own messages.
					positionFinderMeta = PositionFinderUtils.GetPositionFinderEntryMeta( DocumentID, PositionFinderEntryID, 
						 Resources.Resource.WebCtrlPositionFinderStandardNothingIsAccepted, Resources.Resource.WebCtrlPositionFinderStandardIdIsNotCorrect, 
						 (Client) Session["TBWeb"], this.Page );
					
					// The same four conditions are checked on the fresh load; a mismatch throws
					// with the entry id and the document id formatted into the message.
					if (
						( positionFinderMeta == null ) ||
						( positionFinderMeta.GUIType != PositionFinderEntry.GUITypeEnum.Standard ) ||
						( positionFinderMeta.DocumentID.Equals(DocumentID) == false ) ||
						( PositionFinderEntryID.Equals( Convert.ToString(positionFinderMeta.PositionFinderEntryID)) == false )
					)
					{
					
						throw new Exception( string.Format(Resources.Resource.WebCtrlPositionFinderStandardCantGetPositionFinderEntry, PositionFinderEntryID, DocumentID));
					}
				
					//saving positionFinderMeta to Session
					Session["TBPositionFinderMeta"] = positionFinderMeta;			
				}
			
				if( positionFinderMeta == null )
				{
					throw new System.NullReferenceException( Resources.Resource.WebCtrlPositionFinderStandardNoTBPositionFinderMetaParameters );
				}

				//saving Meta-Objekt in ViewState
				this.ViewState["TBPositionFinderMeta"] = positionFinderMeta;

				//Input1 Textbox (Numeric-, Longtext-, and simple Textinput)
					Input1.Attributes.Add("style","width:97%;");

				//AC Autocomplete Textbox
					ACInput1.Attributes.Add("style","width:97%;");
					// On focus the autocomplete box runs the client init call for field 1; the
					// call string is built by InitializeJavaScriptMethod.
					ACInput1.Attributes.Add("onFocus", this.InitializeJavaScriptMethod(ACInput1, 1));

				//Dropdownlist
					Dropdownlist1.Attributes.Add("style","width:100%;");


				//Input2 Textbox (Numeric-, Longtext-, and simple Textinput)
					Input2.Attributes.Add("style","width:97%;");

				//AC Autocomplete Textbox
					ACInput2.Attributes.Add("style","width:97%;");
					ACInput2.Attributes.Add("onFocus", this.InitializeJavaScriptMethod(ACInput2, 2));

				//Dropdownlist
					Dropdownlist2.Attributes.Add("style","width:100%;");


				//Input3 Textbox (Numeric-, Longtext-, and simple Textinput)
					Input3.Attributes.Add("style","width:97%;");

				//AC Autocomplete Textbox
					ACInput3.Attributes.Add("style","width:97%;");
					ACInput3.Attributes.Add("onFocus", this.InitializeJavaScriptMethod(ACInput3, 3));

				//Dropdownlist
					Dropdownlist3.Attributes.Add("style","width:100%;");


			
				//Input4 Textbox (Numeric-, Longtext-, and simple Textinput)
					Input4.Attributes.Add("style","width:97%;");
					
				//AC Autocomplete Textbox
					ACInput4.Attributes.Add("style","width:97%;");
					ACInput4.Attributes.Add("onFocus", this.InitializeJavaScriptMethod(ACInput4, 4));

				//Dropdownlist
					Dropdownlist4.Attributes.Add("style","width:100%;");


				//Choices
					ListBoxChoice.Attributes.Add("style","width:100%;");

			

				//Buttons
					butOk.Attributes.Add("onClick","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					// Every control that posts back reveals the element 'wait1' before the request
					// leaves; the existence check prevents a script error on pages without that
					// element.
					butClear.Attributes.Add("onClick","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					InputGo1.Attributes.Add("onClick","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					InputGo2.Attributes.Add("onClick","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					InputGo3.Attributes.Add("onClick","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					InputGo4.Attributes.Add("onClick","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					Dropdownlist1.Attributes.Add("onchange","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					Dropdownlist2.Attributes.Add("onchange","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					Dropdownlist3.Attributes.Add("onchange","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					Dropdownlist4.Attributes.Add("onchange","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");
					ListBoxChoice.Attributes.Add("onchange","if(document.getElementById('wait1'))document.getElementById('wait1').style.visibility = 'visible';");


				//Enter-Support
					Input1.Attributes.Add("onchange","if(document.forms[0]." + InputGo1.ClientID + ")document.forms[0]." + InputGo1.ClientID + ".focus();"); 
					// Changing a plain textbox moves focus to its Go button, so pressing Enter
					// afterwards activates that field's search.
					Input2.Attributes.Add("onchange","if(document.forms[0]." + InputGo2.ClientID + ")document.forms[0]." + InputGo2.ClientID + ".focus();"); 
					Input3.Attributes.Add("onchange","if(document.forms[0]." + InputGo3.ClientID + ")document.forms[0]." + InputGo3.ClientID + ".focus();"); 
					Input4.Attributes.Add("onchange","if(document.forms[0]." + InputGo4.ClientID + ")document.forms[0]." + InputGo4.ClientID + ".focus();");

		
				//Title
					LblTitle1.Text = HttpUtility.HtmlEncode( positionFinderMeta.StatementTitle1 ) + ":";
					// Titles are HTML-encoded because Label text renders as markup; these label
					// texts are later substituted into the Temp*Message texts.
					LblTitle2.Text = HttpUtility.HtmlEncode( positionFinderMeta.StatementTitle2 ) + ":";
					LblTitle3.Text = HttpUtility.HtmlEncode( positionFinderMeta.StatementTitle3 ) + ":";
					LblTitle4.Text = HttpUtility.HtmlEncode( positionFinderMeta.StatementTitle4 ) + ":";
				
					// Each of the four titles gets the same Arial, small and bold styling.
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

		
					// Message templates are HTML-encoded once and kept in ViewState so the
					// Temp*Message methods can use them on later postbacks, when this block no
					// longer runs; they are filled with string.Format and inserted as literal
					// markup.
					this.ViewState["SelectChooseMsg"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardSelect);
					this.ViewState["SelectItemMsg"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardSelectItem);
					this.ViewState["noDisplay"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardCannotDisplay);

					this.ViewState["NoInputMsg"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardInputValue);
					this.ViewState["ExecuteFirstMsg"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardExecuteFirst);
					this.ViewState["ShowObjectMsg"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardDisplay);
					this.ViewState["NoData"] = HttpUtility.HtmlEncode(Resources.Resource.WebCtrlPositionFinderStandardNoMatch);

					// These two are used as ListItem texts in fillListField rather than literal
					// markup, so they are stored without HTML encoding.
					this.ViewState["noValueCbx"] = Resources.Resource.WebCtrlPositionFinderStandardNoData;
					this.ViewState["chooseValue"] = Resources.Resource.WebCtrlPositionFinderStandardChoose;

					#region Init Field1, Field2, Field3 and Field4
						// Only field 1 is shown here; ShowField chains itself on to later textbox
						// or autocomplete fields.
						if (positionFinderMeta.Field1 == true) 
						{
							ShowField(1);
						}
					#endregion
				
			}

			// Runs on every request because script includes and hidden fields must be registered
			// again for each rendered page.
			InitializeAutoComplete();
			

				
			// Acts on an autocomplete selection posted through the hidden fields; this happens
			// during Page_Load, before the control event handlers.
			ValidateAutoCompleteHiddenField();

			
			// The final guard makes the catch below report a missing metadata object, for example
			// when neither ViewState nor the first-render block supplied one.
			if( positionFinderMeta == null )
			{
				throw new System.NullReferenceException( Resources.Resource.WebCtrlPositionFinderStandardNoTBPositionFinderMetaParameters );
			}
		}
		catch (Exception ex)
		{
			// Errors are written straight into the response via the utility's message markup, so
			// they never reach the page-level error handling.
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}

	}
	#region Web Form Designer generated code
	/// <summary>
	/// The event handlers are wired by InitializeComponent before base.OnInit, so they are in place
	/// for the postback events of this request.
	/// </summary>
	override protected void OnInit(EventArgs e)
	{
		//
		// CODEGEN: This call is required by the ASP.NET Web Form Designer.
		//
		InitializeComponent();
		base.OnInit(e);
	}
	
	/// <summary>
	/// Required method for Designer support - do not modify
	/// the contents of this method with the code editor.
	/// </summary>
	private void InitializeComponent()
	{    
		
		this.InputGo1.Click += new System.EventHandler(this.InputGo1_Click);
		this.Dropdownlist1.SelectedIndexChanged += new System.EventHandler(this.Dropdownlist1_SelectedIndexChanged);
		this.InputGo2.Click += new System.EventHandler(this.InputGo2_Click);
		this.Dropdownlist2.SelectedIndexChanged += new System.EventHandler(this.Dropdownlist2_SelectedIndexChanged);
		this.InputGo3.Click += new System.EventHandler(this.InputGo3_Click);
		this.Dropdownlist3.SelectedIndexChanged += new System.EventHandler(this.Dropdownlist3_SelectedIndexChanged);
		this.InputGo4.Click += new System.EventHandler(this.InputGo4_Click);
		this.Dropdownlist4.SelectedIndexChanged += new System.EventHandler(this.Dropdownlist4_SelectedIndexChanged);
		this.ListBoxChoice.SelectedIndexChanged += new System.EventHandler(this.ListBoxChoice_SelectedIndexChanged);
		this.butOk.Click += new System.EventHandler(this.butOk_Click);
		this.butClear.Click += new System.EventHandler(this.butClear_Click);
		this.PreRender += new System.EventHandler(this.WebCtrlPositionFinderStandard_PreRender);

	}
	#endregion

	/// <summary>
	/// Backing field for the attribute string.
	/// </summary>
	private string _sAttributes;
	/// <summary>
	/// A plain string of control attributes, parsed by PositionFinderUtils.GetAttribute for
	/// "TBDocumentID" and "TBPfeFID" and appended as ATTR to the result window URL. Declaring it
	/// hides UserControl.Attributes, so this.Attributes in this class means this string, not the
	/// attribute collection.
	/// </summary>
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

	#region AutoComplete
	
	/// <summary>
	/// Fields 1 to 4 are checked in order, and only the first that is enabled and configured as an
	/// autocomplete textbox is set up; each branch returns at once. For example, with fields 2 and
	/// 3 both autocomplete, only field 2 triggers the connection and script include. Hidden fields
	/// are registered only when the following field is a combobox.
	/// </summary>
	private void InitializeAutoComplete()
	{	
		// the AutoComplete function only is avaible for the first defined AutoComplete TextBox
		if (
			( positionFinderMeta.Field1 == true ) && 
			( positionFinderMeta.ACInputTypeTextbox1 == true )
		)
		{
			this.OpenRenritorConnection();
			this.RegisterAutoCompleteScriptInclude();

			//Only if the next Element is a DropDownList or a simple TextBox the HiddenFields have to be inialized
			//Otherwise they will be initialized over AC-Control.
			if (
				( positionFinderMeta.Field2 == true ) &&
				( positionFinderMeta.InputType2 == PositionFinderEntry.InputType.Combobox )
			)
			{
				// These hidden fields let the client post an autocomplete selection back, which
				// ValidateAutoCompleteHiddenField turns into a search for the next field.
				this.RegisterAutoCompleteHiddenFields();
			}

			return;
		}

		// the AutoComplete function only is avaible for the first defined AutoComplete TextBox
		if (
			( positionFinderMeta.Field2 == true ) && 
			( positionFinderMeta.ACInputTypeTextbox2 == true ) 
		)
		{
			this.OpenRenritorConnection();
			this.RegisterAutoCompleteScriptInclude();

			//Only if the next Element is a DropDownList or a simple TextBox the HiddenFields have to be inialized
			//Otherwise they will be initialized over AC-Control.
			if (
				( positionFinderMeta.Field3 == true ) &&
				( positionFinderMeta.InputType3 == PositionFinderEntry.InputType.Combobox )
			)
			{
				this.RegisterAutoCompleteHiddenFields();
			}
			return;
		}
		// the AutoComplete function only is avaible for the first defined AutoComplete TextBox
		if (
			( positionFinderMeta.Field3 == true ) && 
			( positionFinderMeta.ACInputTypeTextbox3 == true ) 
		)
		{
			this.OpenRenritorConnection();
			this.RegisterAutoCompleteScriptInclude();

			//Only if the next Element is a DropDownList or a simple TextBox the HiddenFields have to be inialized
			//Otherwise they will be initialized over AC-Control.
			if (
				( positionFinderMeta.Field4 == true ) &&
				( positionFinderMeta.InputType4 == PositionFinderEntry.InputType.Combobox )
			)
			{
				this.RegisterAutoCompleteHiddenFields();
			}
			return;
		}

		// the AutoComplete function only is avaible for the first defined AutoComplete TextBox
		if (
			( positionFinderMeta.Field4 == true ) && 
			( positionFinderMeta.ACInputTypeTextbox4 == true ) 
		)
		{
			// Field 4 has no following field, so no hidden fields are registered for it.
			this.OpenRenritorConnection();
			this.RegisterAutoCompleteScriptInclude();
			return;
		}

	}	

	/// <summary>
	/// Builds a connection from optional session credentials: user name, password and service name
	/// each default to empty when their session entry is absent.
	/// </summary>
	private void OpenRenritorConnection()
	{
		string strUsername = "";
		string strPassword = "";
		string strDocumentService = "";

		Connection connection = null;

		// private connection in session exist ?
		if ( Session["DocumentUserName"] != null ) 
		{
			strUsername =  Session["DocumentUserName"].ToString();
		}

		if ( Session["DocumentPassword"] != null ) 
		{
			strPassword =  Session["DocumentPassword"].ToString();
		}

		if ( Session["DocumentServicename"] != null ) 
		{
			strDocumentService =  Session["DocumentServicename"].ToString();
		}		

		// With an empty user name or password no connection is created and the method ends without
		// doing anything further; an empty service name is still accepted.
		if (connection == null && !String.IsNullOrEmpty(strUsername) && !String.IsNullOrEmpty(strPassword)) 
		{
			Renritor.Data.Provider.ConnectionIdentifier.Oracle privateConnIdentifier = 
				Renritor.Data.Provider.ConnectionIdentifier.Create<Renritor.Data.Provider.ConnectionIdentifier.Oracle>();
			privateConnIdentifier.UserName		= strUsername;
			privateConnIdentifier.Password		= strPassword;
			privateConnIdentifier.ServiceName	= strDocumentService;

			connection = new Connection(privateConnIdentifier, true);                      
		}	

		// The connection is opened only if it exists and is not already open.
		if ( connection != null && ! connection.IsOpen  ) 
		{
			connection.Open();
		}
	}

	private void RegisterAutoCompleteScriptInclude()
	{
		// The fixed key "AutoCompleteScript" makes ClientScriptManager emit the include once even
		// if this method is called more than once per page.
		this.Page.ClientScript.RegisterClientScriptInclude("AutoCompleteScript", clientScriptIncludePath);
	}
	private void RegisterAutoCompleteHiddenFields()
	{
		// Both fields start empty; ValidateAutoCompleteHiddenField reads these two names from the
		// posted form.
		this.Page.ClientScript.RegisterHiddenField("AutoCompleteLoadSelectionField", string.Empty);
		this.Page.ClientScript.RegisterHiddenField("AutoCompleteElementValue", string.Empty);

		// Nothing in this class reads this flag back on the server.
		this.Page.ClientScript.RegisterHiddenField("IsNextControlSelectionList", "true");
	}

	/// <summary>
	/// A search runs only when both posted fields are non-empty. The field number goes through
	/// Convert.ToInt16, so text that is not a number throws and the Page_Load catch reports it.
	/// Example: posting "2" and "Main" stores "Main" for field 2 and runs inputGO(2). A number of 0
	/// or less is ignored, and one above 4 makes inputGO throw ArgumentOutOfRangeException.
	/// </summary>
	private void ValidateAutoCompleteHiddenField()
	{
		if (
			( !String.IsNullOrEmpty (Request.Form["AutoCompleteLoadSelectionField"]) ) && 
			( !String.IsNullOrEmpty (Request.Form["AutoCompleteElementValue"]) ) 
		)
		{
			int FieldNumberToLoadSelectionList = System.Convert.ToInt16(Request.Form["AutoCompleteLoadSelectionField"]);
			string AutoCompleteElementValue = System.Convert.ToString(Request.Form["AutoCompleteElementValue"]);

			if (FieldNumberToLoadSelectionList > 0)
			{
				this.SaveAutoCompleteValue(FieldNumberToLoadSelectionList, AutoCompleteElementValue);
				this.inputGO( FieldNumberToLoadSelectionList );
			}
		}
	}

	/// <summary>
	/// Seven arguments are single-quoted and the last two are bare numbers. For field 1 the result
	/// reads init('formId', 'boxId', 'panelId_boxId', 'Webservices/AutoComplete.asmx',
	/// 'GetAutoCompleteResult', 'prefix', 'fieldNumber', 1, 0);, where the ids are the rendered
	/// client ids and the result panel id is suffixed with the box's client id.
	/// </summary>
	private string InitializeJavaScriptMethod(AutoCompleteTextBox acTextBox, int autoCompleteFieldNumber)
	{
		string jsMethod = "init('{0}', '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', {7}, {8});";

		jsMethod = string.Format (
			jsMethod, 
			Page.Form.ClientID, 
			acTextBox.ClientID, 
			acTextBox.AutoCompleteResultPanelID + "_" + acTextBox.ClientID, 
			webServiceName,
			webServiceMethodeName,
			webServiceParameter1,
			webServiceParameter2,
			autoCompleteFieldNumber,
			0);
			
		return jsMethod;		
	}
	
	#endregion

	/// <summary>
	/// The placeholder is removed only while at least one other item remains, so a list holding
	/// nothing but the placeholder keeps it; a null list is ignored.
	/// </summary>
	private void removeChooseItem(ListControl listCtrl)
	{
		if (listCtrl == null)
			return;

		if ( 
			( listCtrl.Items.Count > 1 ) && 
			( listCtrl.Items[0].Value.Equals(CHOOSEKEY) )
		)
		{
			listCtrl.Items.RemoveAt(0);			
		}
	}

	/// <summary>
	/// The Go button appears only when the field's plain textbox panel is visible; autocomplete and
	/// dropdown fields never get one here.
	/// </summary>
	private void showInputGo(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		switch (fieldNumber)
		{
			case 1:
			{
				if (PanelInput1.Visible == true)
				{
					PanelInput1Go.Visible = true;
					InputGo1.Visible = true;
				}
				break;
			}
			case 2:
			{
				if (PanelInput2.Visible == true)
				{
					PanelInput2Go.Visible = true;
					InputGo2.Visible = true;
				}
				break;
			}
			case 3:
			{
				if (PanelInput3.Visible == true)
				{
					PanelInput3Go.Visible = true;
					InputGo3.Visible = true;
				}
				break;
			}
			case 4:
			{
				if (PanelInput4.Visible == true)
				{
					PanelInput4Go.Visible = true;
					InputGo4.Visible = true;
				}
				break;
			}
		
		}
	}

	/// <summary>
	/// Panels 1 through fieldNumber are shown and the higher ones hidden. Each shown panel after
	/// the first also reveals the previous field's Go button. Stored selections of hidden panels
	/// are then cleared. Example: showPanel(2) shows Panels 1 and 2, hides 3 and 4, shows field 1's
	/// Go button and removes Key3/Value3 and Key4/Value4.
	/// </summary>
	private void showPanel(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		if (fieldNumber >= 1)
		{
			Panel1.Visible = true;
		}
		else
		{
			Panel1.Visible = false;
		}

		if (fieldNumber >= 2)
		{
			Panel2.Visible = true; 
			this.showInputGo(1);
		}
		else
		{
			Panel2.Visible = false;
		}
		if (fieldNumber >= 3)
		{
			Panel3.Visible = true; 
			this.showInputGo(2);
		}
		else
		{
			Panel3.Visible = false;
		}
		if (fieldNumber >= 4)
		{
			Panel4.Visible = true;
			this.showInputGo(3);
		}
		else
		{
			Panel4.Visible = false;
		}

		if (Panel1.Visible == false)
			this.clearIntField(1);
		if (Panel2.Visible == false)
			this.clearIntField(2);
		if (Panel3.Visible == false)
			this.clearIntField(3);
		if (Panel4.Visible == false)
			this.clearIntField(4);
	}

	/// <summary>
	/// Empty key and value make setIntField take its delete path, which also removes all later
	/// fields but never shows a next field.
	/// </summary>
	private void clearIntField(int fieldNumber)
	{
		this.setIntField(fieldNumber, string.Empty, string.Empty);
	}

	/// <summary>
	/// The pair is deleted only when key and value are both null or empty; one empty half is still
	/// stored. All fields after fieldNumber are discarded afterwards, because their options
	/// depended on this one. A stored value for fields 1 to 3 then shows the next field, which may
	/// run a dropdown search. Example: setIntField(2, "17", "North") stores Key2/Value2, removes
	/// fields 3 and 4 and calls ShowField(3).
	/// </summary>
	private void setIntField(int fieldNumber, string Key, string Value)
	{
		checkFieldNumberRange(fieldNumber);

		bool deleteField = false;

		if ( Key == null || Key == string.Empty )
		{
			if ( Value == null || Value == string.Empty )
			{
				deleteField = true;
			}
		}

		if (deleteField == false)
		{
			switch(fieldNumber)
			{
				case 1: 
				{
					this.ViewState["Key1"]=Key;
					this.ViewState["Value1"]=Value;
					break;
				}
				case 2: 
				{
					this.ViewState["Key2"]=Key;
					this.ViewState["Value2"]=Value;
					break;
				}
				case 3: 
				{
					this.ViewState["Key3"]=Key;
					this.ViewState["Value3"]=Value;
					break;
				}
				case 4: 
				{
					this.ViewState["Key4"]=Key;
					this.ViewState["Value4"]=Value;
					break;
				}
			}
		}
		else //Delete
		{
			switch(fieldNumber)
			{
				case 1: 
				{
					this.ViewState.Remove("Key1");
					this.ViewState.Remove("Value1");
					break;
				}
				case 2: 
				{
					this.ViewState.Remove("Key2");
					this.ViewState.Remove("Value2");
					break;
				}
				case 3: 
				{
					this.ViewState.Remove("Key3");
					this.ViewState.Remove("Value3");
					break;
				}
				case 4: 
				{
					this.ViewState.Remove("Key4");
					this.ViewState.Remove("Value4");
					break;
				}
				
			}
		}

		// Fields after fieldNumber are removed: for 2, fields 3 and 4 go; for 4, none.
		if (fieldNumber < 1)
		{
			this.ViewState.Remove("Key1");
			this.ViewState.Remove("Value1");
		}
		if (fieldNumber < 2)
		{
			this.ViewState.Remove("Key2");
			this.ViewState.Remove("Value2");
		}
		if (fieldNumber < 3)
		{
			this.ViewState.Remove("Key3");
			this.ViewState.Remove("Value3");
		}
		if (fieldNumber < 4)
		{
			this.ViewState.Remove("Key4");
			this.ViewState.Remove("Value4");
		}

		// Showing the next field happens after the later fields were cleared, so its dropdown
		// search sees only the selections up to this field.
		if ( (false == deleteField) && (fieldNumber >= 1) && (fieldNumber < 4) )
		{
			ShowField(fieldNumber + 1);
		}

	}

	/// <summary>
	/// Returns the stored key of the field or an empty string when none is stored, never null;
	/// callers compare against string.Empty to tell whether a field is confirmed.
	/// </summary>
	private string getIntFieldKey(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		string Value = string.Empty;

		switch(fieldNumber)
		{
			case 1: 
			{
				if ( this.ViewState["Key1"] != null)
				{
					Value = (string)(this.ViewState["Key1"]);
				}
				break;
			}
			case 2: 
			{
				if ( this.ViewState["Key2"] != null)
				{
					Value = (string)(this.ViewState["Key2"]);
				}
				break;
			}
			case 3: 
			{
				if ( this.ViewState["Key3"] != null)
				{
					Value = (string)(this.ViewState["Key3"]);
				}
				break;
			}
			case 4: 
			{
				if ( this.ViewState["Key4"] != null)
				{
					Value = (string)(this.ViewState["Key4"]);
				}	
				break;
			}
		}

		return Value;
	}

	/// <summary>
	/// Same lookup for the stored display value; UpdateStatus compares it with the text currently
	/// on screen.
	/// </summary>
	private string getintFieldValue(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		string Value = string.Empty;

		switch(fieldNumber)
		{
			case 1: 
			{
				if ( this.ViewState["Value1"] != null)
				{
					Value = (string)(this.ViewState["Value1"]);
				}
				break;
			}
			case 2: 
			{
				if ( this.ViewState["Value2"] != null)
				{
					Value = (string)(this.ViewState["Value2"]);
				}
				break;
			}
			case 3: 
			{
				if ( this.ViewState["Value3"] != null)
				{
					Value = (string)(this.ViewState["Value3"]);
				}
				break;
			}
			case 4: 
			{
				if ( this.ViewState["Value4"] != null)
				{
					Value = (string)(this.ViewState["Value4"]);
				}	
				break;
			}		
		}

		return Value;
	}

	/// <summary>
	/// Rebuilds a dropdown from a search over this field that gets the current parameters of all
	/// four fields. Without a session client it returns and leaves the list untouched. A search
	/// error text is shown as an alert, but the list is still rebuilt: a placeholder followed by
	/// one item per result, or the single no-data item.
	/// </summary>
	private void fillListField(ListControl listCtrl, int fieldNumber, ArrayList parameters)
	{
		checkFieldNumberRange(fieldNumber);

		string errorMessage = "";
		Client webGIS = (Client)Session["TBWeb"];
		if (webGIS == null)
			return;
		// Begin and Finish bracket every use of the client with this page in this class.
		webGIS.Begin(this.Page);

		Renritor.Web.App.Positionfinder.WebPageSearchLogic logic =
			(Renritor.Web.App.Positionfinder.WebPageSearchLogic)(webGIS.CreateInstance(typeof(Renritor.Web.App.Positionfinder.WebPageSearchLogic)));

		// The result may be null as well as empty; both lead to the no-data item below.
		ArrayList values = logic.PfeExecuteSearch( positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID, fieldNumber, parameters, ref errorMessage);

		logic.Dispose();
		
		webGIS.Finish(this.Page);

		if (errorMessage.Length > 0)
		{
			MessageBox("ErrorInFillListField", errorMessage);
		}


		// Clearing first keeps repeated calls for the same field from piling up items.
		listCtrl.Items.Clear();

		if ((values != null) && (values.Count > 0))
		{
			listCtrl.Items.Add(new ListItem((string)this.ViewState["chooseValue"], CHOOSEKEY));
			
			foreach (PositionFinderEntry.PFSeqResult result in values)
			{
				listCtrl.Items.Add(new ListItem(result.Value, result.Key));
			}
		}
		else
		{
			listCtrl.Items.Add(new ListItem((string)this.ViewState["noValueCbx"], NOKEY));
		}
	}

	/// <summary>
	/// Shows msg as a browser alert at page startup. msgName is the registration key, so a second
	/// message under the same key on one page is not added again.
	/// </summary>
	private void MessageBox(string msgName, string msg)
	{
		msg = msg.Trim();
		// Double quotes become single quotes before escaping, so the alert text never contains a
		// double quote.
		msg = msg.Replace("\"","'");

		System.Text.StringBuilder st = new System.Text.StringBuilder();

		st.AppendLine("<script type='text/javascript'>");
		st.AppendLine("\t alert(\"" + EscapeJavaScriptString(msg) + "\");");
		st.AppendLine("</script>"); 
		
		this.Page.ClientScript.RegisterStartupScript(this.GetType(), msgName, st.ToString());
	}

	/// <summary>
	/// Escapes text for a double- or single-quoted JavaScript string inside an HTML script block.
	/// &lt;, &gt; and &amp; become hex escapes, so a "&lt;/script&gt;" in the text cannot end the
	/// block. Null yields an empty string.
	/// </summary>
	private static string EscapeJavaScriptString(string value)
	{
		if (value == null)
			return string.Empty;

		System.Text.StringBuilder sb = new System.Text.StringBuilder(value.Length);
		foreach (char c in value)
		{
			switch (c)
			{
				case '\\': sb.Append("\\\\"); break;
				case '\'': sb.Append("\\'"); break;
				case '"': sb.Append("\\\""); break;
				case '\r': sb.Append("\\r"); break;
				case '\n': sb.Append("\\n"); break;
				case '<': sb.Append("\\x3c"); break;
				case '>': sb.Append("\\x3e"); break;
				case '&': sb.Append("\\x26"); break;
				default:
					if (c < ' ' || c == '\u2028' || c == '\u2029')
						sb.AppendFormat(CultureInfo.InvariantCulture, "\\u{0:x4}", (int)c);
					else
						sb.Append(c);
					break;
			}
		}
		return sb.ToString();
	}



	/// <summary>
	/// Shows one field if the metadata enables it and picks its input form by priority: plain
	/// textbox, then autocomplete, then dropdown. A dropdown is filled by a search at once. The
	/// method recurses into the next field when that field is enabled and is a textbox or
	/// autocomplete box, since those need no data. A dropdown next field waits until setIntField
	/// stores a selection.
	/// </summary>
	private void ShowField(int fieldNumber)
	{		
		checkFieldNumberRange(fieldNumber);

		// Parameters are collected before any panel changes, so the dropdown search below uses the
		// inputs as they were when this call started.
		ArrayList parameters = this.getParameters();
		
		//Switch off the choice-control
		DisableChoice();
		
		switch (fieldNumber)
		{
			case 1:
			{
				if ( positionFinderMeta.Field1 == true )
				{
					// Shows panels up to this field and clears the stored state of all higher
					// ones.
					showPanel(fieldNumber);

					//Textbox
					if ( positionFinderMeta.InputTypeTextbox1 == true )
					{
						ACPanelInput1.Visible = false;
						PanelInput1.Visible = true;
						PanelList1.Visible = false;

						// A plain textbox gets its Go button right away, because its search only
						// starts from that button.
						PanelInput1Go.Visible = true;
						InputGo1.Visible = true;
						
						if ( 
							( positionFinderMeta.Field2 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox2 == true) ||
								( positionFinderMeta.ACInputTypeTextbox2 == true )
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
					//AC-AutocompleteTextbox
					else if ( positionFinderMeta.ACInputTypeTextbox1 == true)
					{
						ACPanelInput1.Visible = true;
						PanelInput1.Visible = false;
						PanelList1.Visible = false;
						// The field's select statement is placed in session under a per-field key;
						// nothing in this class reads it back.
						Session["SelectStatement1"] = positionFinderMeta.SelectStatement1;
						
						if ( 
							( positionFinderMeta.Field2 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox2 == true) ||
								( positionFinderMeta.ACInputTypeTextbox2 == true )
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
					//Dropdown
					else
					{				
						ACPanelInput1.Visible = false;
						PanelInput1.Visible = false;
						PanelList1.Visible = true;

						// The dropdown options depend on the values of the other fields, which are
						// passed as parameters.
						fillListField(Dropdownlist1, fieldNumber, parameters);		

						if ( 
							( positionFinderMeta.Field2 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox2 == true) ||
								( positionFinderMeta.ACInputTypeTextbox2 == true )
								)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
								
				}
				break;
			
			}
			case 2:
			{
				if ( positionFinderMeta.Field2 == true )
				{
					showPanel(fieldNumber);

					if (positionFinderMeta.InputTypeTextbox2 == true)
					{
						ACPanelInput2.Visible = false;
						PanelInput2.Visible = true;
						PanelList2.Visible = false;
						
						PanelInput2Go.Visible = true;
						InputGo2.Visible = true;
						
						if ( 
							( positionFinderMeta.Field3 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox3 == true) || 
								( positionFinderMeta.ACInputTypeTextbox3 == true)
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
					//AC-AutocompleteTextbox
					else if ( positionFinderMeta.ACInputTypeTextbox2 == true)
					{
						ACPanelInput2.Visible = true;
						PanelInput2.Visible = false;
						PanelList2.Visible = false;
						Session["SelectStatement2"] = positionFinderMeta.SelectStatement2;
						
						if ( 
							( positionFinderMeta.Field2 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox3 == true) ||
								( positionFinderMeta.ACInputTypeTextbox3 == true )
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
					else
					{
						ACPanelInput2.Visible = false;
						PanelInput2.Visible = false;
						PanelList2.Visible = true;

						fillListField(Dropdownlist2, fieldNumber, parameters);
									
						if ( 
							( positionFinderMeta.Field3 == true ) && 
							( 
								( positionFinderMeta.InputTypeTextbox3 == true) || 
								( positionFinderMeta.ACInputTypeTextbox3 == true)
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
				}
				break;
			}
			case 3:
			{
				if ( positionFinderMeta.Field3 == true )
				{
					showPanel(fieldNumber);

					if (positionFinderMeta.InputTypeTextbox3 == true)
					{
						ACPanelInput3.Visible = false;
						PanelInput3.Visible = true;
						PanelList3.Visible = false;

						PanelInput3Go.Visible = true;
						InputGo3.Visible = true;
						
						if ( 
							( positionFinderMeta.Field4 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox4 == true) || 
								( positionFinderMeta.ACInputTypeTextbox4 == true)
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
					//AC-AutocompleteTextbox
					else if ( positionFinderMeta.ACInputTypeTextbox3 == true)
					{
						ACPanelInput3.Visible = true;
						PanelInput3.Visible = false;
						PanelList3.Visible = false;
						Session["SelectStatement3"] = positionFinderMeta.SelectStatement3;
						
						if ( 
							( positionFinderMeta.Field2 == true ) &&
							( 
								( positionFinderMeta.InputTypeTextbox4 == true) || 
								( positionFinderMeta.ACInputTypeTextbox4 == true )
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
					else 
					{
						ACPanelInput3.Visible = false;
						PanelInput3.Visible = false;
						PanelList3.Visible = true;

						fillListField(Dropdownlist3, fieldNumber, parameters);

						if ( 
							( positionFinderMeta.Field4 == true ) &&
							(
								( positionFinderMeta.InputTypeTextbox4 == true) || 
								( positionFinderMeta.ACInputTypeTextbox4 == true )
							)
						)
						{
							this.ShowField(fieldNumber + 1);
						}
					}
				}
				break;
				
			}
			case 4:
			{
				// Field 4 is the last, so none of its branches recurses.
				if ( positionFinderMeta.Field4 == true )
				{
					showPanel(fieldNumber);

					if (positionFinderMeta.InputTypeTextbox4 == true)
					{
						ACPanelInput4.Visible = false;
						PanelInput4.Visible = true;
						PanelList4.Visible = false;
						
						PanelInput4Go.Visible = true;
						InputGo4.Visible = true;
					}
					//AC-AutocompleteTextbox
					else if ( positionFinderMeta.ACInputTypeTextbox4 == true)
					{
						ACPanelInput4.Visible = true;
						PanelInput4.Visible = false;
						PanelList4.Visible = false;
						Session["SelectStatement4"] = positionFinderMeta.SelectStatement4;
					}
					else 
					{
						ACPanelInput4.Visible = false;
						PanelInput4.Visible = false;
						PanelList4.Visible = true;

						fillListField(Dropdownlist4, fieldNumber, parameters);
					}
				}
				break;
				
			
			}
		}
	}

	/// <summary>
	/// Searches the first field that has no confirmed key if it is a textbox or autocomplete field;
	/// otherwise the "cannot display" message is added when msgNoFound is set.
	/// </summary>
	private void searchField(bool msgNoFound, bool showTo)
	{
		int fieldNo = nextFieldToSearch();
		if ( (fieldNo >= 1) && (InputTypeTextbox(fieldNo)) )
			SearchInputElement(fieldNo);
		else if (msgNoFound) 
			TempClientMessage((string)this.ViewState["noDisplay"]);
	}

	/// <summary>
	/// Defaults: report when nothing can be searched, and allow highlighting.
	/// </summary>
	private void showOrSearchField()
	{
		showOrSearchField(true, true);
	}

	private void showOrSearchField(bool msgNoFound)
	{
		showOrSearchField(msgNoFound, true);
	}

	/// <summary>
	/// Copies autocomplete texts into ViewState and drops stale selections first, so the decisions
	/// below see the current inputs. Then it either highlights the deepest confirmed field that has
	/// geometry or searches the next open field; showTo false skips the highlight check. Errors are
	/// written into the response.
	/// </summary>
	private void showOrSearchField(bool msgNoFound, bool showTo) 
	{
		try
		{			
			UpdateAutoCompleteStatus();
			UpdateStatus();

			int highlightFieldNumber = -1;

			if (showTo) 
			{
				highlightFieldNumber = SearchFieldToShow();
			}

			if (highlightFieldNumber >= 1)
			{
				HighlightFeatureOnMap(highlightFieldNumber);
			}
			else
			{
				searchField(msgNoFound, showTo);
			}

		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	/// <summary>
	/// Only the deepest field with a stored key is examined, because of the else-if chain. It is
	/// returned only if it has geometry and every later visible field is still empty. Example: keys
	/// for fields 1 and 2, GeometryFid2 true, Input3 empty and Panel4 hidden gives 2. If field 3 is
	/// keyed but GeometryFid3 is false, the result is -1 even when field 2 has geometry.
	/// </summary>
	private int SearchFieldToShow()
	{
		if (this.getIntFieldKey(4) != string.Empty)
		{
			if ( positionFinderMeta.GeometryFid4 == true )
			{
				return 4;
			}
		}
		else if (this.getIntFieldKey(3) != string.Empty)
		{
			if ( 
				( positionFinderMeta.GeometryFid3 == true ) &&
				( Panel4.Visible == false || getValueField(4) == string.Empty) 
			)
			{
				return 3;
			}
		}
		else if (this.getIntFieldKey(2) != string.Empty)
		{
			if ( 
				( positionFinderMeta.GeometryFid2 == true ) && 
				( Panel3.Visible == false || getValueField(3) == string.Empty) && 
				( Panel4.Visible == false || getValueField(4) == string.Empty) 
			)
			{
				return 2;
			}
		}
		else if (this.getIntFieldKey(1) != string.Empty)
		{
			if ( positionFinderMeta.GeometryFid1 == true ) 
			{
				if (Panel2.Visible == false || getValueField(2) == string.Empty)
				{
					if (Panel3.Visible == false || getValueField(3) == string.Empty)
					{
						if (Panel4.Visible == false || getValueField(4) == string.Empty)
						{
							return 1;
						}
					}
				}
			}
		}

		return -1;
	}

	/// <summary>
	/// Autocomplete values have no separate key, so the typed text is stored as both key and value
	/// and written back into the visible input. Empty text removes the pair. Field numbers outside
	/// 1 to 4 fall through the switch and are ignored.
	/// </summary>
	private void SaveAutoCompleteValue( int fieldNumber, string fieldValue)
	{
		switch (fieldNumber)
		{
			case 1:
			{	
				if ( fieldValue == string.Empty )
				{
					this.ViewState.Remove("Key1");
					this.ViewState.Remove("Value1");
					break;
				}

				this.ViewState["Key1"] = fieldValue;
				this.ViewState["Value1"] = fieldValue;						
				this.setInputValueField(fieldNumber, fieldValue);						
				break;
			}
			case 2:
			{				
				if ( fieldValue == string.Empty )
				{
					this.ViewState.Remove("Key2");
					this.ViewState.Remove("Value2");
					break;
				}

				this.ViewState["Key2"] = fieldValue;
				this.ViewState["Value2"] = fieldValue;
				this.setInputValueField(fieldNumber, fieldValue);
				break;
			}
			case 3:
			{
				if ( fieldValue == string.Empty )
				{
					this.ViewState.Remove("Key3");
					this.ViewState.Remove("Value3");
					break;
				}

				this.ViewState["Key3"] = fieldValue;
				this.ViewState["Value3"] = fieldValue;
				this.setInputValueField(fieldNumber, fieldValue);
				break;
			}
			case 4:
			{
				if ( fieldValue == string.Empty )
				{
					this.ViewState.Remove("Key4");
					this.ViewState.Remove("Value4");
					break;
				}

				this.ViewState["Key4"] = fieldValue;
				this.ViewState["Value4"] = fieldValue;
				this.setInputValueField(fieldNumber, fieldValue);
				break;
			}
		}
	}

	/// <summary>
	/// Mirrors each autocomplete textbox into its KeyN/ValueN pair: the text itself, or removal
	/// when it is empty. Fields of other input types are left alone.
	/// </summary>
	private void UpdateAutoCompleteStatus()
	{
		for (int i = 1; i < 5; i++)
		{
			switch (i)
			{
				case 1:
				{
					if (positionFinderMeta.InputType1 == PositionFinderEntry.InputType.AC_Textbox)
					{
						if(ACInput1.Text == string.Empty)
						{
							this.ViewState.Remove("Key1");
							this.ViewState.Remove("Value1");
						}
						else
						{
							this.ViewState["Key1"]=ACInput1.Text;
							this.ViewState["Value1"]=ACInput1.Text;
						}
					}
					break;
				}
				case 2:
				{
					if (positionFinderMeta.InputType2 == PositionFinderEntry.InputType.AC_Textbox)
					{
						if(ACInput2.Text == string.Empty)
						{
							this.ViewState.Remove("Key2");
							this.ViewState.Remove("Value2");
						}
						else
						{
							this.ViewState["Key2"]=ACInput2.Text;
							this.ViewState["Value2"]=ACInput2.Text;
						}
					}
					break;
				}
				case 3:
				{
					if (positionFinderMeta.InputType3 == PositionFinderEntry.InputType.AC_Textbox)
					{
						if(ACInput3.Text == string.Empty)
						{
							this.ViewState.Remove("Key3");
							this.ViewState.Remove("Value3");
						}
						else
						{
							this.ViewState["Key3"]=ACInput3.Text;
							this.ViewState["Value3"]=ACInput3.Text;
						}
					}
					break;
				}
				case 4:
				{
					if (positionFinderMeta.InputType4 == PositionFinderEntry.InputType.AC_Textbox)
					{
						if(ACInput4.Text == string.Empty)
						{
							this.ViewState.Remove("Key4");
							this.ViewState.Remove("Value4");
						}
						else
						{
							this.ViewState["Key4"]=ACInput4.Text;
							this.ViewState["Value4"]=ACInput4.Text;
						}
					}
					break;
				}
			}
		}
	}

	/// <summary>
	/// Clears the first field whose stored state no longer matches the screen: its panel is hidden,
	/// no key is stored, or the stored value differs from the current text. Clearing it also clears
	/// every later field. Example: Value1 is "Main" and the user edits Input1 to "Mains", so fields
	/// 1 to 4 are all discarded.
	/// </summary>
	private void UpdateStatus()
	{
		if ( Panel1.Visible == false || (getIntFieldKey(1) == string.Empty) || getintFieldValue(1).Equals(getValueField(1)) == false)
		{
			clearIntField(1);
		}
		else if ( Panel2.Visible == false || (getIntFieldKey(2) == string.Empty) || getintFieldValue(2).Equals(getValueField(2)) == false)
		{
			clearIntField(2);
		}
		else if ( Panel3.Visible == false || (getIntFieldKey(3) == string.Empty) || getintFieldValue(3).Equals(getValueField(3)) == false)
		{
			clearIntField(3);
		}
		else if ( Panel4.Visible == false || (getIntFieldKey(4) == string.Empty) || getintFieldValue(4).Equals(getValueField(4)) == false)
		{
			clearIntField(4);
		}
	}

	/// <summary>
	/// Returns the first field without a stored key when its panel is visible, or -1. The chain
	/// stops at the first keyless field even when its panel is hidden, and yields -1 when all four
	/// are keyed.
	/// </summary>
	private int nextFieldToSearch()
	{
		UpdateStatus();
		if (getIntFieldKey(1) == string.Empty)
		{
			if (Panel1.Visible)
			{
				return 1;
			}
			else 
			{
				//no path in Panel1
			}
		}
		else if (getIntFieldKey(2) == string.Empty)
		{
			if (Panel2.Visible)
			{
				return 2;
			}
			else 
			{
				//no path in Panel2
			}

		}
		else if (getIntFieldKey(3) == string.Empty)
		{
			if (Panel3.Visible)
			{
				return 3;
			}
			else 
			{
				//no path in Panel3
			}
		}
		else if (getIntFieldKey(4) == string.Empty)
		{
			if (Panel4.Visible)
			{
				return 4;
			}
			else
			{
				//no path in Panel4
			}
			
		}

		return -1;
	}
			
	/// <summary>
	/// Default overload: a choice picked later from the list continues to the highlight step.
	/// </summary>
	private bool SearchInputElement(int fieldNumber)
	{
		return SearchInputElement(fieldNumber, true);
		
	}
	/// <summary>
	/// Runs the textbox search for one field. Results with feature ids open a result window, and
	/// only that case returns true. Results with values alone fill ListBoxChoice, capped at
	/// MAXCHOOSE. No results at all show the not-found message. A search error shows an alert and
	/// returns false.
	/// </summary>
	private bool SearchInputElement(int fieldNumber, bool showTo)
	{
		checkFieldNumberRange(fieldNumber);

		// Dropdown fields cannot be searched this way and raise a formatted error.
		if (!InputTypeTextbox(fieldNumber))
			throw new Exception(string.Format(Resources.Resource.WebCtrlPositionFinderStandardSearchInputElement, fieldNumber));

		ArrayList searchParameters = getParameters();
		string searchValue = (string)searchParameters[fieldNumber - 1];
		// An empty input matches everything as "%", and * is turned into the % wildcard, so "Ma*"
		// is searched as "Ma%".
		if (searchValue.Length == 0) searchValue = "%";
		searchValue = searchValue.Replace("*", "%");
		searchParameters[fieldNumber - 1] = searchValue;


		ArrayList values = new ArrayList();
		ArrayList fids = null;

		string errorMessage = "";
		Client webGIS = (Client)Session["TBWeb"];
		if (webGIS == null)
			return false;
		webGIS.Begin(this.Page);

		Renritor.Web.App.Positionfinder.WebPageSearchLogic logic =
			(Renritor.Web.App.Positionfinder.WebPageSearchLogic)(webGIS.CreateInstance(typeof(Renritor.Web.App.Positionfinder.WebPageSearchLogic)));

		fids = logic.PfeExecuteSearchTextbox( positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID, fieldNumber, searchParameters, ref values, ref errorMessage);
	
		logic.Dispose();
		
		webGIS.Finish(this.Page);
																			 
		if (errorMessage.Length > 0)
		{
			MessageBox("ErrorInSearchInputElement", errorMessage);
			return false;
		}

		

		if (fids.Count >= 1)
		{
			string parameters = null;
			// All four parameters are joined with '|' and the trailing separator is cut; a null
			// entry adds nothing but its separator. Example: "Main", "Ma%", null, null gives
			// "Main|Ma%||".
			foreach (string param in searchParameters)
				parameters += param + '|';

			parameters = parameters.Substring(0, parameters.Length - 1);
			// Only PARA is URL-encoded; the attribute string is appended as it stands.
			string setAttributes = "PositionFinderDataResult.aspx?PARA=" + HttpUtility.UrlEncode(parameters) + "&ATTR=" + this.Attributes;

			// PreRender reads this back as the field that the window's result belongs to.
			Session["PositionFinderFieldNumber"] = fieldNumber.ToString(CultureInfo.InvariantCulture);
						
			System.Text.StringBuilder st = new System.Text.StringBuilder();
			st.AppendLine("<script type ='text/javascript'>");
			// The fixed window name 'DataResult' makes repeated searches reuse the same browser
			// window.
			st.AppendLine("\t\tvar resultsWindow=window.open ('" + EscapeJavaScriptString(setAttributes) + "','DataResult','height=330, width=500, top=50, left=20000, toolbar=no, menubar=no, scrollbars=no, resizable=yes,location=no, status=no');");
			st.AppendLine("</script>"); 
			// The script tags are already in the text, so addScriptTags is false.
			this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "CreateNewWindow", st.ToString(), false);

			return true;
		}
		else
		{
			if (values.Count > 0)
			{

				TempChooseDataMessage(fieldNumber);

				ListBoxChoice.Items.Clear();
				int i = 0;
				foreach(PositionFinderEntry.PFSeqResult entry in values)
				{
					i++;
					if (i > MAXCHOOSE)
					{
						break;
					}

					ListBoxChoice.Items.Add(new ListItem(entry.Value, entry.Key));
				}
				

				// ListBoxChoice_SelectedIndexChanged reads both entries to learn which field the
				// choice fills and whether to continue to the highlight step.
				this.ViewState["ChoiceField"] = fieldNumber;
				if (showTo) 
					this.ViewState["ChoiceShow"] = true;
				else 
					this.ViewState["ChoiceShow"] = false;

				enableChoice(fieldNumber);

				return false;
			}
			else
			{
				TempNoDataMessage(fieldNumber);

				return false;
			}

		}
	}


	/// <summary>
	/// Gets the feature ids for the field from the search logic with all four parameters. On a
	/// search error it shows an alert instead of highlighting. The logic is disposed and the client
	/// finished even when a call throws. Without a session client it returns without any message.
	/// Any failure is rethrown wrapped in a resource message.
	/// </summary>
	private void HighlightFeatureOnMap(int fieldNumber)
	{
		try
		{
			ArrayList parameters = getParameters();
			string errorMessage = "";
			Client webGIS = (Client)Session["TBWeb"];
			if (webGIS == null)
				return;
			webGIS.Begin(this.Page);

			Renritor.Web.App.Positionfinder.WebPageSearchLogic logic = null;
			try
			{
				logic =
					(Renritor.Web.App.Positionfinder.WebPageSearchLogic)(webGIS.CreateInstance(typeof(Renritor.Web.App.Positionfinder.WebPageSearchLogic)));

				long[] fids = logic.GetSequentialFid(positionFinderMeta.DocumentID, positionFinderMeta.PositionFinderEntryID, fieldNumber, parameters, ref errorMessage);

				if (errorMessage.Length > 0)
				{
					MessageBox("ShowSqlMessage", errorMessage);
					fids = null;
				}
				else
				{
					logic.MapHighlightFeatures(positionFinderMeta.DocumentID, fids, true);
				}
			}
			finally
			{
				if (logic != null)
					logic.Dispose();
			
				webGIS.Finish(this.Page);
			}
			// The confirmation message is added only after the client work has finished.
			TempShowObjectMessage(fieldNumber);
		}
		catch (Exception ex)
		{
			throw new Exception(string.Format(Resources.Resource.WebCtrlPositionFinderStandardHighlighFeature, ex.Message), ex);
		}
	}

	/// <summary>
	/// Removes the map marking for the document named in the attribute string rather than in the
	/// metadata; failures are rethrown with the full exception text in the message.
	/// </summary>
	private void UnHighlightFeatureOnMap()
	{
		try
		{
			Client webGIS = (Client)Session["TBWeb"];
			if (webGIS == null)
				return;
			webGIS.Begin(this.Page);

			Renritor.Web.App.Positionfinder.WebPageSearchLogic logic =
				(Renritor.Web.App.Positionfinder.WebPageSearchLogic)(webGIS.CreateInstance(typeof(Renritor.Web.App.Positionfinder.WebPageSearchLogic)));

			string tbDocumentId = PositionFinderUtils.GetAttribute(this.Attributes, "TBDocumentID");

			logic.UnmarkPoints(tbDocumentId);

			logic.Dispose();
			
			webGIS.Finish(this.Page);
		}
		catch (Exception ex)
		{
			throw new Exception( string.Format(Resources.Resource.WebCtrlPositionFinderStandardUnhighlightfeature, ex.ToString() ), ex);
		}
	}

	/// <summary>
	/// Returns the text currently shown for a field: null if its panel is hidden, the textbox or
	/// autocomplete text, or the selected dropdown item's text. No selection or the placeholder
	/// gives an empty string, which UpdateStatus and SearchFieldToShow treat as no input.
	/// </summary>
	private string getValueField(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		switch (fieldNumber)
		{
			case 1:
			{
				if (Panel1.Visible == true)
				{
					if (PanelInput1.Visible == true)
					{
						return Input1.Text;
					}
					else if (ACPanelInput1.Visible == true)
					{
						return ACInput1.Text;
					}
					else
					{
						ListItem li1 = Dropdownlist1.SelectedItem;
						if((li1 != null) && (!li1.Value.Equals(CHOOSEKEY)) )
							return li1.Text;
						else
							return string.Empty;
					}
				}
				else
				{
					return null;
				}
			}
			case 2:
			{
				if (Panel2.Visible == true)
				{
					if (PanelInput2.Visible == true)
					{
						return Input2.Text;
					}
					else if (ACPanelInput2.Visible == true)
					{
						return ACInput2.Text;
					}
					else
					{
						ListItem li2 = Dropdownlist2.SelectedItem;
						if((li2 != null) && (!li2.Value.Equals(CHOOSEKEY)) )
							return li2.Text;
						else
							return string.Empty;
					}
				}
				else
				{
					return null;
				}
			}
			case 3:
			{
				if (Panel3.Visible == true)
				{
					if (PanelInput3.Visible == true)
					{
						return Input3.Text;
					}
					if (ACPanelInput3.Visible == true)
					{
						return ACInput3.Text;
					}
					else
					{
						ListItem li3 = Dropdownlist3.SelectedItem;
						if((li3 != null) && (!li3.Value.Equals(CHOOSEKEY)) )
							return li3.Text;
						else
							return string.Empty;
					}
				}
				else
				{
					return null;
				}
			}
			case 4:
			{
				if (Panel4.Visible == true)
				{
					if (PanelInput4.Visible == true)
					{
						return Input4.Text;
					}
					else if (ACPanelInput4.Visible == true)
					{
						return ACInput4.Text;
					}
					else
					{
						ListItem li4 = Dropdownlist4.SelectedItem;
						if((li4 != null) && (!li4.Value.Equals(CHOOSEKEY)) )
							return li4.Text;
						else
							return string.Empty;
					}
				}
				else
				{
					return null;
				}
			}
			default:
			{
				return null;
			}
		}
	}

	/// <summary>
	/// Like getValueField, but a dropdown yields SelectedValue, which is "-1" when the placeholder
	/// is selected; getParameters uses it when no key is stored.
	/// </summary>
	private string getKeyValueField(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		switch (fieldNumber)
		{
			case 1:
			{
				if (Panel1.Visible)
				{
					if (PanelInput1.Visible)
					{
						return Input1.Text;
					}
					else if (ACPanelInput1.Visible)
					{
						return ACInput1.Text;
					}
					else
					{
						return Dropdownlist1.SelectedValue;
					}
				}
				else
				{
					return null;
				}
			}
			case 2:
			{
				if (Panel2.Visible)
				{
					if (PanelInput2.Visible)
					{
						return Input2.Text;
					}
					else if (ACPanelInput2.Visible)
					{
						return ACInput2.Text;
					}
					else
					{
						return Dropdownlist2.SelectedValue;
					}
				}
				else
				{
					return null;
				}
			}
			case 3:
			{
				if (Panel3.Visible)
				{
					if (PanelInput3.Visible)
					{
						return Input3.Text;
					}
					else if (ACPanelInput3.Visible)
					{
						return ACInput3.Text;
					}
					else
					{
						return Dropdownlist3.SelectedValue;
					}
				}
				else
				{
					return null;
				}
			}
			case 4:
			{
				if (Panel4.Visible)
				{
					if (PanelInput4.Visible)
					{
						return Input4.Text;
					}
					else if (ACPanelInput4.Visible)
					{
						return ACInput4.Text;
					}
					else
					{
						return Dropdownlist4.SelectedValue;
					}
				}
				else
				{
					return null;
				}
			}
			default:
			{
				return null;
			}
		}
	}

	/// <summary>
	/// Writes only into a visible plain or autocomplete textbox; dropdown fields and hidden panels
	/// are left unchanged.
	/// </summary>
	private void setInputValueField(int fieldNumber, string Value)
	{
		checkFieldNumberRange(fieldNumber);

		switch (fieldNumber)
		{
			case 1:
			{
				if (Panel1.Visible == true)
				{
					if (PanelInput1.Visible == true)
					{
						Input1.Text = Value;
					}
					else if (ACPanelInput1.Visible == true)
					{
						ACInput1.Text = Value;
					}
				}
				break;
			}
			case 2:
			{
				if (Panel2.Visible == true)
				{
					if (PanelInput2.Visible == true)
					{
						Input2.Text = Value;
					}
					else if (ACPanelInput2.Visible == true)
					{
						ACInput2.Text = Value;
					}
				}
				break;
			}
			case 3:
			{
				if (Panel3.Visible == true)
				{
					if (PanelInput3.Visible == true)
					{
						Input3.Text = Value;
					}
					else if (ACPanelInput3.Visible == true)
					{
						ACInput3.Text = Value;
					}
				}
				break;
			}
			case 4:
			{
				if (Panel4.Visible == true)
				{
					if (PanelInput4.Visible == true)
					{
						Input4.Text = Value;
					}
					else if ( ACPanelInput4.Visible == true)
					{
						ACInput4.Text = Value;
					}
				}
				break;
			}
			default:
			{
				break;
			}
		}
	}

	/// <summary>
	/// True when the field is searched through text input. For InputType Textbox it returns the
	/// plain-textbox flag; for any other input type it returns the autocomplete flag.
	/// </summary>
	private bool InputTypeTextbox(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		switch (fieldNumber)
		{
			case 1:
			{
				if (positionFinderMeta.InputType1 == PositionFinderEntry.InputType.Textbox)
				{
					return positionFinderMeta.InputTypeTextbox1;
				}
				else
				{
					return positionFinderMeta.ACInputTypeTextbox1;
				}
				
			}
			case 2:
			{
				if (positionFinderMeta.InputType2 == PositionFinderEntry.InputType.Textbox)
				{
					return positionFinderMeta.InputTypeTextbox2;
				}
				else
				{
					return positionFinderMeta.ACInputTypeTextbox2;
				}
			}
			case 3:
			{
				if (positionFinderMeta.InputType3 == PositionFinderEntry.InputType.Textbox)
				{
					return positionFinderMeta.InputTypeTextbox3;
				}
				else
				{
					return positionFinderMeta.ACInputTypeTextbox3;
				}
			}
			case 4:
			{
				if (positionFinderMeta.InputType4 == PositionFinderEntry.InputType.Textbox)
				{
					return positionFinderMeta.InputTypeTextbox4;
				}
				else
				{
					return positionFinderMeta.ACInputTypeTextbox4;
				}
			}
			default:
			{
				return false;
			}
		}
	}

	/// <summary>
	/// Always returns four entries, with index N-1 holding field N. A stored key is preferred over
	/// the live control value, and hidden panels give null. Example: Key1 "17", field 2 a textbox
	/// showing "Ma*" and panels 3 and 4 hidden gives ["17", "Ma*", null, null].
	/// </summary>
	private ArrayList getParameters()
	{
		ArrayList parameters = new ArrayList(4);

		string Key1 = this.getIntFieldKey(1);
		if (Key1 != string.Empty)
			parameters.Add(Key1);
		else
			parameters.Add(this.getKeyValueField(1));


		string Key2 = this.getIntFieldKey(2);
		if (Key2 != string.Empty)
			parameters.Add(Key2);
		else
			parameters.Add(this.getKeyValueField(2));

		string Key3 = this.getIntFieldKey(3);
		if (Key3 != string.Empty)
			parameters.Add(Key3);
		else
			parameters.Add(this.getKeyValueField(3));

		string Key4 = this.getIntFieldKey(4);
		if (Key4 != string.Empty)
			parameters.Add(Key4);
		else
			parameters.Add(this.getKeyValueField(4));

		return parameters;
	}

	private void DisableChoice()
	{
		ListBoxChoice.Visible = false;
	}

	/// <summary>
	/// The field number is only range-checked; the list shows whatever SearchInputElement put into
	/// it.
	/// </summary>
	private void enableChoice(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		ListBoxChoice.Visible = true;
	}

	/// <summary>
	/// Handles a Go click or an autocomplete post. Stale state is dropped first. Field 1 is always
	/// searched, while fields 2 to 4 are searched only after the previous field has a key;
	/// otherwise the user is asked to complete that field first. showTo is false, so a choice taken
	/// from the list only stores its selection.
	/// </summary>
	private void inputGO(int fieldNumber)
	{		
		checkFieldNumberRange(fieldNumber);
		
		UpdateStatus();

		DisableChoice();

		if (fieldNumber == 1)
		{
			SearchInputElement(fieldNumber, false);
		}
		else if( (fieldNumber >= 2) && (fieldNumber <= 4) ) 
		{
			if (getIntFieldKey(fieldNumber - 1) != string.Empty)
			{
				SearchInputElement(fieldNumber, false);
			}
			else
			{
				TempExecuteFirstMessage(fieldNumber - 1);
			}
		}
	}

	private void checkFieldNumberRange(int fieldNumber)
	{
		// The only accepted field numbers are 1 to 4 inclusive; every per-field method calls this
		// first.
		if (fieldNumber <= 0 ||fieldNumber > 4)
		{
			throw new ArgumentOutOfRangeException("FieldNumber",fieldNumber, Resources.Resource.WebCtrlPositionFinderStandardValueMustBe);
		}
	}

	/// <summary>
	/// Reports which object is shown: the template gets the field title as {0} and the stored value
	/// as {1}. The value is HTML-encoded because the message is added as literal markup.
	/// </summary>
	private void TempShowObjectMessage(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		if (this.ViewState["ShowObjectMsg"] != null)
		{
			string field = null;
			string Value = HttpUtility.HtmlEncode(getintFieldValue(fieldNumber));

			if (fieldNumber == 1) 
				field = LblTitle1.Text;
			if (fieldNumber == 2) 
				field = LblTitle2.Text;
			if (fieldNumber == 3) 
				field = LblTitle3.Text;
			if (fieldNumber == 4) 
				field = LblTitle4.Text;

			TempClientMessage(string.Format((string)this.ViewState["ShowObjectMsg"], field, Value));
		}
	}

	/// <summary>
	/// Asks the user to select an item in the named dropdown; used when the placeholder is chosen.
	/// </summary>
	private void TempSelectItemMessage(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		if (this.ViewState["SelectItemMsg"] != null)
		{
			string field = null;

			if (fieldNumber == 1) field = LblTitle1.Text;
			if (fieldNumber == 2) field = LblTitle2.Text;
			if (fieldNumber == 3) field = LblTitle3.Text;
			if (fieldNumber == 4) field = LblTitle4.Text;

			TempClientMessage(string.Format((string)this.ViewState["SelectItemMsg"], field));
		}
	}

	/// <summary>
	/// Asks the user to pick from a choice list or dropdown for the named field.
	/// </summary>
	private void TempChooseDataMessage(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		if (this.ViewState["SelectChooseMsg"] != null)
		{
			string field = null;

			if (fieldNumber == 1) field = LblTitle1.Text;
			if (fieldNumber == 2) field = LblTitle2.Text;
			if (fieldNumber == 3) field = LblTitle3.Text;
			if (fieldNumber == 4) field = LblTitle4.Text;

			TempClientMessage(string.Format((string)this.ViewState["SelectChooseMsg"], field));
		}
	}


	/// <summary>
	/// Asks for an input value in the named field; nothing in this class calls it.
	/// </summary>
	private void TempNoInputMessage(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		if (this.ViewState["NoInputMsg"] != null)
		{
			string field = null;
			if (fieldNumber == 1) 
				field = LblTitle1.Text;
			if (fieldNumber == 2) 
				field = LblTitle2.Text;
			if (fieldNumber == 3) 
				field = LblTitle3.Text;
			if (fieldNumber == 4) 
				field = LblTitle4.Text;

			TempClientMessage(string.Format((string)this.ViewState["NoInputMsg"], field));
		}
	}

	/// <summary>
	/// For a textbox predecessor it says that its search must run first; for a dropdown it asks for
	/// a choice instead.
	/// </summary>
	private void TempExecuteFirstMessage(int fieldNumber)
	{
		checkFieldNumberRange(fieldNumber);

		if (InputTypeTextbox(fieldNumber))
		{
			if (this.ViewState["ExecuteFirstMsg"] != null)
			{
				string field = null;
				if (fieldNumber == 1)
					field = LblTitle1.Text;
				if (fieldNumber == 2)
					field = LblTitle2.Text;
				if (fieldNumber == 3)
					field = LblTitle3.Text;
				if (fieldNumber == 4)
					field = LblTitle4.Text;
				TempClientMessage(string.Format((string)this.ViewState["ExecuteFirstMsg"], field));
			}
		}
		else
		{
			this.TempChooseDataMessage(fieldNumber);
		}
	}
	/// <summary>
	/// Only textbox fields get a not-found message. The field's own NotFoundMsgN is preferred;
	/// HtmlEncode returns null for a null string, which falls back to the generic text. The chosen
	/// text is formatted with the field title as {0}.
	/// </summary>
	private void TempNoDataMessage(int fieldNumber)
	{
		checkFieldNumberRange( fieldNumber );
		if (this.InputTypeTextbox(fieldNumber) == false)
			return;

		if (this.ViewState["NoData"] != null)
		{
			string noDataText = null;
			string field = null;

			if (fieldNumber == 1)
			{
				field = LblTitle1.Text;
				noDataText = HttpUtility.HtmlEncode(positionFinderMeta.NotFoundMsg1);
			}
			if (fieldNumber == 2)
			{
				field = LblTitle2.Text;
				noDataText = HttpUtility.HtmlEncode(positionFinderMeta.NotFoundMsg2);
			}
			if (fieldNumber == 3)
			{
				field = LblTitle3.Text;
				noDataText = HttpUtility.HtmlEncode(positionFinderMeta.NotFoundMsg3);
			}
			if (fieldNumber == 4)
			{
				field = LblTitle4.Text;
				noDataText = HttpUtility.HtmlEncode(positionFinderMeta.NotFoundMsg4);
			}

			if (noDataText == null)
			{
				noDataText = (string)this.ViewState["NoData"];
			}

			TempClientMessage(string.Format(noDataText, field));
		}
	}

	/// <summary>
	/// Messages are appended to PlaceHolderMessage, so several on one request render one after
	/// another; null or empty text is dropped.
	/// </summary>
	private void TempClientMessage(string Text)
	{
		if ((Text != null) && (Text != string.Empty))
			PlaceHolderMessage.Controls.Add(new LiteralControl(Text));
	}

	/// <summary>
	/// Choosing the placeholder only shows a prompt. A real item is stored as key and text, which
	/// clears later fields and shows the next one; then the placeholder is removed so it cannot be
	/// chosen again.
	/// </summary>
	private void Dropdownlist1_SelectedIndexChanged(object sender, System.EventArgs e)
	{
		try
		{
			ListItem objSelect = Dropdownlist1.SelectedItem;
			if ((objSelect.Value == null) || (objSelect.Value.Equals(CHOOSEKEY)) )
			{
				TempSelectItemMessage(1);
			}
			else
			{
				setIntField(1, objSelect.Value, objSelect.Text );

				removeChooseItem(Dropdownlist1);
			}
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	private void Dropdownlist2_SelectedIndexChanged(object sender, System.EventArgs e)
	{
		try
		{
			ListItem objSelect = Dropdownlist2.SelectedItem;
			if ((objSelect.Value == null) || (objSelect.Value.Equals(CHOOSEKEY)) )
			{
				TempSelectItemMessage(2);
			}
			else
			{
				setIntField(2, objSelect.Value, objSelect.Text );

				removeChooseItem(Dropdownlist2);
			}
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	private void Dropdownlist3_SelectedIndexChanged(object sender, System.EventArgs e)
	{
		try
		{
			ListItem objSelect = Dropdownlist3.SelectedItem;
			if ((objSelect.Value == null) || (objSelect.Value.Equals(CHOOSEKEY)) )
			{
				TempSelectItemMessage(3);
			}
			else
			{
				setIntField(3, objSelect.Value, objSelect.Text );

				removeChooseItem(Dropdownlist3);
			}
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	private void Dropdownlist4_SelectedIndexChanged(object sender, System.EventArgs e)
	{
		try
		{
			ListItem objSelect = Dropdownlist4.SelectedItem;
			if ((objSelect.Value == null) || (objSelect.Value.Equals(CHOOSEKEY)) )
			{
				TempSelectItemMessage(4);
			}
			else
			{
				setIntField(4, objSelect.Value, objSelect.Text );

				removeChooseItem(Dropdownlist4);
			}
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	/// <summary>
	/// Hides the choice list and applies the picked entry to the field saved by SearchInputElement.
	/// Its text goes into the plain textbox, and its key and text are stored. If the search was
	/// started with showTo, processing continues to highlight or search. Without a selection or a
	/// stored field nothing happens.
	/// </summary>
	private void ListBoxChoice_SelectedIndexChanged(object sender, System.EventArgs e)
	{
		try
		{
			ListItem objSelect = ListBoxChoice.SelectedItem;
			
			//Show or hide Choices?
			DisableChoice();
		
			if ((objSelect != null) && (this.ViewState["ChoiceField"] != null))
			{
				
				int field = (int)this.ViewState["ChoiceField"];
				// SearchInputElement always writes ChoiceShow together with ChoiceField, so this
				// cast finds a bool.
				bool showTo = (bool)this.ViewState["ChoiceShow"];

				switch (field)
				{
					case 1:
					{
						Input1.Text = objSelect.Text;
						setIntField(1, objSelect.Value, objSelect.Text);
							
						if(showTo) 
							showOrSearchField();
						break;
					}
					case 2:
					{
						Input2.Text = objSelect.Text;
						setIntField(2, objSelect.Value, objSelect.Text);			

						if(showTo) 
							showOrSearchField();
						break;
					}
					case 3:
					{
						Input3.Text = objSelect.Text;
						setIntField(3, objSelect.Value, objSelect.Text);
						
						if(showTo) 
							showOrSearchField();
						break;
					}
					case 4:
					{
						Input4.Text = objSelect.Text;
						setIntField(4, objSelect.Value, objSelect.Text);
	
						if(showTo) 
							showOrSearchField();
						break;
					}
				}

			}
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	/// <summary>
	/// The OK button runs the full flow, with messages for unsearchable fields and highlighting
	/// allowed.
	/// </summary>
	private void butOk_Click(object sender, System.EventArgs e)
	{
		try
		{
			showOrSearchField();
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	/// <summary>
	/// Only the map marking is removed; stored selections and inputs remain.
	/// </summary>
	private void butClear_Click(object sender, System.EventArgs e)
	{
		try
		{
			UnHighlightFeatureOnMap();
		}
		catch (Exception ex)
		{
			Response.Write(
				PositionFinderUtils.ShowApplicationExceptionMessage( ex, ex.Message) );
		}
	}

	/// <summary>
	/// Unlike the other handlers, the Go handlers do not catch exceptions in this class.
	/// </summary>
	private void InputGo1_Click(object sender, System.EventArgs e)
	{
		this.inputGO(1);
	}

	private void InputGo2_Click(object sender, System.EventArgs e)
	{
		this.inputGO(2);
	}

	private void InputGo3_Click(object sender, System.EventArgs e)
	{
		this.inputGO(3);
	}

	private void InputGo4_Click(object sender, System.EventArgs e)
	{
		this.inputGO(4);
	}

	/// <summary>
	/// When fieldNumber is the second-to-last of the configured searches, the value is also written
	/// into the last field's input. Example: NumberOfSequentialSearches 3 and fieldNumber 2 put the
	/// value into field 3.
	/// </summary>
	private void UpdateFinalInputText(int fieldNumber, string value)
	{
		checkFieldNumberRange(fieldNumber);
		int finalField = positionFinderMeta.NumberOfSequentialSearches;
		if (fieldNumber == (finalField - 1))
			setInputValueField(fieldNumber + 1, value);
	}
	
	/// <summary>
	/// Consumes a result list placed in session, using only its first entry. The field number saved
	/// by SearchInputElement is parsed with the invariant culture; a missing entry makes
	/// Int32.Parse throw. The input is written before setIntField so that the stored value matches
	/// the text and UpdateStatus keeps it on the next request. Both session entries are cleared
	/// afterwards, even for an empty list, so a result is applied once.
	/// </summary>
	private void WebCtrlPositionFinderStandard_PreRender(object sender, System.EventArgs e)
	{
		if ( Session["PositionFinderResults"] != null )
		{
			ArrayList results = (ArrayList)Session["PositionFinderResults"];
			if ( results != null && results.Count > 0 )
			{
				PositionFinderEntry.PFSeqResult entry = (PositionFinderEntry.PFSeqResult)results[0];
				int fieldNumber = Int32.Parse((string)Session["PositionFinderFieldNumber"], CultureInfo.InvariantCulture);
				setInputValueField(fieldNumber, entry.Value);
				this.UpdateFinalInputText( fieldNumber, entry.Value );
				// Storing the key cascades to clear later fields and show the next one, before the
				// highlight check below.
				setIntField(fieldNumber, entry.Key, entry.Value);
				int highlightFieldNumber = SearchFieldToShow();
				if (highlightFieldNumber >= 1)
				{
					HighlightFeatureOnMap(highlightFieldNumber);
				}
			}
			
			Session["PositionFinderFieldNumber"] = null;
			Session["PositionFinderResults"] = null;
		}
	}
}
