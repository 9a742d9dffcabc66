using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Globalization;
using System.Web.Profile;

using Renritor.Web.App;
using Renritor.Data.Sys;
using Renritor.Util.Help;
using Renritor.Config;

/// <summary>
/// This class implements the open project form
/// </summary>
public partial class OpenProject : BasePage
{
	/// <summary>
	/// This table stores all the available workspace names 
	/// accessed by the current user
	/// </summary>
	private Table workspaceTable;

	/// <summary>
	/// Handles the Load event of the Page control.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
	protected void Page_Load( object sender, EventArgs e )
	{
		// set the title of the form to the web product name
		this.Page.Title = String.Format("{0}", ProductInfo.WebProductName);

		// construct the workspace table
		this.workspaceTable = new Table();
		this.workspaceTable.CssClass = "";

		// get all the workspace names which are accessed by the current user
		ArrayList workspaceList = new ArrayList();
		// Redirect with false does not end the response, so the rest of Page_Load still runs. With
		// an empty list no table is built.
		if ( !Page.IsPostBack )
		{
			// store the workspace url suffix
			string project = Request.QueryString["Project"] + "";
			// if the user not launches the workspace from a URL, then show the workspace dialog
			if ( project == "" )
			{
				// get the current client
				Client client = (Client)Session["TBWeb"];
				// Without a client in the session the list stays empty and ViewState is never set.
				// A later postback then reads null and shows no table.
				if ( client != null )
				{
					// Remove the workspace to open for empty the WorkspaceList
					client.SetSharedValue( WorkspaceOpener.WORKSPACEOPEN, string.Empty );

					//Remove the fusion shared name
					client.SetSharedValue( "FusionMapName", string.Empty );
					// Shared values and session maps from a previously opened workspace are
					// cleared before a new one is chosen.
					this.Session.Remove( "TB_SESSION_MAPS" );

					// Begin and Finish bracket every use of the client in this request.
					client.Begin( this );
					if ( client.IsApplicationLoggedIn )
					{
						// when the current user is logged into the system, get all the workspace names from the database
						// which are accessed by the current user
						WorkspaceInfoGetter pageLogic = (WorkspaceInfoGetter)client.CreateInstance( typeof( WorkspaceInfoGetter ) );
						workspaceList = pageLogic.GetItems();
						pageLogic.Dispose();
					}
					else
					{
						// get all the accessible workspaces with a web layout
						foreach ( Workspace workspace in client.SysConnection.Workspaces )
						{
							// Only workspaces with a non-empty web layout are offered when not
							// logged into the application.
							if ( workspace.WebLayout != "" )
							{
								// store the workspace name into the list
								workspaceList.Add( workspace.Name );
							}
						}
					}
					client.Finish( this );

					// The list is kept in ViewState because on postback the table is rebuilt from
					// it without querying again. The table must exist on every load for the page
					// to show it after a button click.
					this.ViewState[ "list" ] = workspaceList;
				}
			}
			else
			{
				// otherwise, open the corresponding workspace according to url suffix
				Response.Redirect( "Main.aspx?Project=" + project, false );
			}
		}
		else
		{
			// if it is a post back, get the workspace name from the result of last access
			workspaceList = this.ViewState[ "list" ] as ArrayList;
		}

		// construct the select table to show all the available workspaces
		if ( workspaceList != null && workspaceList.Count > 0 )
		{
			// Row indexes give the IDs workspace0, workspace1 and so on, unique within the table.
			for ( int row = 0; row < workspaceList.Count; row++ )
			{
				// construct the ID for each workspace button
				string ID = string.Format( "workspace{0}", row.ToString( CultureInfo.InvariantCulture ) );
				// construct the table row to store the workspace button
				TableRow tableRow = new TableRow();
				TableCell tableCell = new TableCell();
				tableCell.CssClass = "workspace";
				// add the onclick event handler to the workspace button
				tableCell.Attributes.Add( "onclick", "setSelectedId('" + ID + "')" );

				// show the workspace name 
				tableCell.Text = "<a>" + "<img src='Pics/Workspace.gif'/>" + HttpUtility.HtmlEncode( workspaceList[ row ] + "" ) + "</a>";
				// The cell ID must equal the string passed to setSelectedId in onclick, so both
				// are built from the same ID variable.
				tableCell.ID = ID;

				// add the workspace button into the table row, and the table row into the table
				tableRow.Cells.Add( tableCell );
				this.workspaceTable.Rows.Add( tableRow );
			}

			// add a hidden field to store the current selected workspace
			HiddenField selection = new HiddenField();
			selection.ID = "selectedWorkspace";
			// "null" is a text marker, not a null reference. ButtonOpen_Click compares against
			// this exact string.
			selection.Value = "null";
			this.WorkspaceTableHolder.Controls.Add( selection );

			// add the workspace table to the workspace holder
			this.WorkspaceTableHolder.Controls.Add( this.workspaceTable );
		}
	}

	/// <summary>
	/// Handles the Click event of the ButtonHelp control.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
	protected void ButtonHelp_Click( object sender, EventArgs e )
	{
		HelpUtility.ShowWebHelp( this, Resources.Resource.Helpchange_password_form_dialog_box );
	}

	/// <summary>
	/// Handles the Click event of the ButtonOpen control.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
	protected void ButtonOpen_Click( object sender, EventArgs e )
	{
		// get the workspace which is selected by the current user
		string workspace = this.Request.QueryString[ "selectedWorkspace" ];
		// The posted form value replaces the query string value read just above. The string "null"
		// is the hidden field's starting value and means no workspace was picked, so no redirect
		// happens.
		workspace = this.Request.Form[ "selectedWorkspace" ];
		if ( workspace != null && workspace != "null" )
		{
			// redirect the navigation to the corresponding workspace
			Response.Redirect( "Main.aspx?Project=" + workspace, false );
		}
	}

	/// <summary>
	/// Handles the Click event of the ButtonCancel control.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
	protected void ButtonCancel_Click( object sender, EventArgs e )
	{
		// abandon the current session
		this.Session.Abandon();
		// redirect the navigation to the login page in the same window
		Response.Redirect( "Login.aspx", true );
	}
}
