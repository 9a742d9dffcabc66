/*
 * Hosts a plot library browser in a document flyin and connects its toolbar buttons to plot
 * commands. Availability is checked once, on first request, from whether the document connection
 * has a plot data model. Only when it holds does the flyin add its toolbar button and, on
 * InitComplete, build the library control, then its buttons, then its plot connection, in that
 * order. Selecting a tree node enables or disables the PNG preview strip, and the buttons run
 * preview or create-new commands against the library. Temporary variables on the library
 * connection are cleared when the workspace closes, the flyin unloads or it is disposed.
 */
using System;
using System.Drawing;
using Renritor.Config;
using Renritor.Forms;
using Renritor.Forms.Events;
using Renritor.Forms.FlyIns;
using Renritor.Forms.Ui.Web;
using Renritor.Forms.UserControls.CollapsibleGroupBox;
using Renritor.Forms.UserControls.ToolStripWeb;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Plot.Web.Components.PlotLibrary;
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Control=Renritor.Forms.Control;
using Panel=Renritor.Forms.Panel;

namespace Renritor.Plot.Web.Application
{
	/// <summary>
	/// This flyin supports printing a captured view.
	/// </summary>
	public class PlotFlyIn : DocumentFlyIn
	{
		/// <summary>
		/// One shared button sends the browser to the plot library explorer. The same instance goes
		/// on the file toolbar and, in a map viewer, on the map toolbar.
		/// </summary>
		public ToolBarButton showPlotLibraryButton;

		/// <summary>
		/// Stays null until InitComplete finds the flyin available, so page loads and cleanup check
		/// it before use.
		/// </summary>
		private PltPlotLibrary library;
		private CollapsibleGroupBoxWeb advancedPanel;
		private ToolStripButton createNewButton;
		private ToolStrip previewPlotStrip;
		private ToolStripButton previewWithPngButton;

		/// <summary>
		/// Together with available, caches the IsAvailable result so the connection check runs at
		/// most once per flyin.
		/// </summary>
		private bool availabilityChecked;
		private bool available;
		private System.ComponentModel.IContainer components;

		public PlotFlyIn()
		{
			availabilityChecked = false;
			available = false;

			showPlotLibraryButton = new ToolBarButton();
			showPlotLibraryButton.Description = Properties.Resources.ShowPlotLibraryButtonDescription;
			showPlotLibraryButton.PictureFile = "PlotExplorer";
			// Handled in the browser by setting the location of the window three parent levels up,
			// so the explorer replaces that outer page rather than the flyin frame.
			showPlotLibraryButton.Web.OnClickCode = "self.parent.parent.parent.location.href='PlotLibraryExplorer.aspx'";
			showPlotLibraryButton.Text = Properties.Resources.ShowPlotLibraryButtonText;

			InitializeComponent();
			Exclusive = true;
			// Setup is spread over these events: toolbars are filled in InitToolBars, the library
			// is built in InitComplete, and the connection is recreated on each non-postback page
			// load.
			InitToolBars += PlotFlyInWebInitToolBars;
			InitComplete += PlotFlyInInitComplete;
			Disposed += PlotFlyIn_Disposed;
			Web.PageLoading += Web_PageLoading;
		}

		private void PlotFlyIn_Disposed(object sender, EventArgs e)
		{
			// WorkspaceClosing is subscribed in InitComplete. Removing it here and in OnUnload
			// stops a closed flyin from being called, and removing a handler that is not attached
			// does nothing.
			Application.WorkspaceClosing -= Application_WorkspaceClosing;
			CleanTBVariables();
		}

		public override void OnUnload(object sender, EventArgs e)
		{
			Application.WorkspaceClosing -= Application_WorkspaceClosing;
			CleanTBVariables();
		}

		private void Web_PageLoading(object sender, WebPageLoadEventArgs e)
		{
			// Postbacks keep the current connection; only a fresh request, after InitComplete has
			// built the library, creates a new one.
			if (e.Page.IsPostBack || library == null)
			{
				return;
			}
			InitializePlot();
		}

		private void InitializeButtons()
		{
			//Preview
			previewPlotStrip = new ToolStrip();
			previewPlotStrip.Size = new Size(150, 20);
			previewPlotStrip.Location = new Point(6 + 108, 6);
			// Stays disabled until a plot whose maps all have a capture is selected in the tree.
			previewPlotStrip.Enabled = false;
			toolstripPanel.Controls.Add(previewPlotStrip);

			previewWithPngButton = new ToolStripButton();
			previewWithPngButton.Width = 140;
			previewWithPngButton.Text = Properties.Resources.PreviewPlotWithPNGCommandText; 
			previewWithPngButton.Icon = "PreviewPlot.gif";
			previewWithPngButton.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
			previewWithPngButton.ShowBorder = true;
			previewWithPngButton.Splitted = true;
			previewWithPngButton.Clicked += PreviewPlotPngClicked;
			previewPlotStrip.Items.Add(previewWithPngButton);

			//Advanced Panel
			advancedPanel = new CollapsibleGroupBoxWeb();
			advancedPanel.Location = new Point(8, 384);
			advancedPanel.Size = new Size(264, 48);
			advancedPanel.Text = Properties.Resources.AdvancedPanelCaption; 
			advancedPanel.IsCollapsed = false;
			advancedPanel.ExpandIcon = "PlotExpanderExpand.gif";
			advancedPanel.CollapseIcon = "PlotExpanderCollapse.gif";
			Controls.Add(advancedPanel);

			//Create new
			ToolStrip createNewStrip = new ToolStrip();
			createNewStrip.Location = new Point(143, 4);
			createNewStrip.Size = new Size(105, 23);
			advancedPanel.Controls.Add(createNewStrip);

			createNewButton = new ToolStripButton();
			createNewButton.Text = Properties.Resources.CreateNewPlotCommandText;
			createNewButton.ShowBorder = true;
			createNewButton.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
			createNewButton.Icon = "CreateNewPlot.gif";
			createNewButton.Width = 95;
			createNewButton.Clicked += CreateNewButtonClicked;
			createNewStrip.Items.Add(createNewButton);
			advancedPanel.Controls.Add(createNewStrip);
		}

		private void PlotFlyInWebInitToolBars(object sender, ToolBarsEventArgs e)
		{
			// This may be the first IsAvailable call and so run the connection check; when it is
			// false no button is added.
			if (IsAvailable)
			{
				//add button to the file menu.
				e.ToolBars.Item(DocumentToolbarType.File).Buttons.Add(showPlotLibraryButton);

				// The map toolbar gets the same button too, but only under the product tested here
				// and when the web viewer is a map viewer.
				if (ProductInfo.CurrentlyRunning == Product.GeoWeb)
				{
					if (Application.Web.WebViewerType == WebViewerType.Map)
					{
						ToolBar maptb = e.ToolBars.Item(DocumentToolbarType.Map);
						maptb.Buttons.Add(showPlotLibraryButton);
					}
				}
			}
		}

		private void PlotFlyInInitComplete(object sender, EventArgs e)
		{
			// Subscribed before the availability test, so cleanup also runs for an unavailable
			// flyin, where library stays null and CleanTBVariables does nothing.
			Application.WorkspaceClosing += Application_WorkspaceClosing;

			if (!IsAvailable)
			{
				return;
			}

			//insert the library explorer into the plotLibraryPanel. This is already available at this time.
			library = new PltPlotLibrary();
			// CommandExecuted lets the flyin refresh after a plot is created; SelectedNodeSet
			// drives the preview strip's enabled state.
			library.CommandExecuted += LibraryCommandExecuted;
			library.PlotTree.SelectedNodeSet += PlotTreeSelectedNodeSet;
			library.Position = new Point(8, 8);
			plotLibraryPanel.Controls.Add(library);

			// The buttons are created before InitializePlot, since InitializePlot disables
			// createNewButton when the connection is invalid.
			InitializeButtons(); //requires library
			InitializePlot();

		}

		private void Application_WorkspaceClosing(object sender, Forms.Events.CancelEventArgs e)
		{
			CleanTBVariables();
		}

		private void CleanTBVariables()
		{
			if (library != null)
			{
				PlotTBVariableHelper.ClearTbVariable(library.Connection, null);
			}
		}

		/// <summary>
		/// Handles the event when a new Node is selected
		/// </summary>
		void PlotTreeSelectedNodeSet(object sender, EventArgs e)
		{
			// The sender is taken to be the plot tree. A selected plot enables previews only if
			// every map has an Image3D capture. Example: with three maps where the second lacks
			// one, the loop stops after two and the strip is disabled. A plot with no maps leaves
			// captureDefined true and enables it. Any other node, tagged or not, disables it.
			TreeView tree = sender as TreeView;
			TreeNode node = tree.SelectedNode;

			int mapCount = 0;
			PltTreeNodeTag tag = node.Tag as PltTreeNodeTag;
			bool captureDefined = true;
			if (tag != null && tag.NodeItem is IPlot)
			{
				// Checks if all maps are captures defined
				IPlot plot = (tag.NodeItem as IPlot);
				foreach (IPlotMap map in plot.Maps)
				{
					mapCount++;
					if (!map.IsCaptureDefined(CaptureDefinitions.Image3D))
					{
						captureDefined = false;
						break;
					}
				}

				// Enables the Preview buttons only if all maps have a defined capture.
				previewPlotStrip.Enabled = captureDefined;

				return;
			}

			previewPlotStrip.Enabled = false;
		}

		/// <summary>
		/// Opens a PNG preview of the currently selected plot.
		/// </summary>
		void PreviewPlotPngClicked(object sender, EventArgs e)
		{
			// The command reads the plot from the tree's selection when it executes, so it
			// previews whatever is selected at click time.
			IPltCommand command = new PltPreviewCommand(library, Properties.Resources.PreviewPlotWithPNGCommandKey,
						Properties.Resources.PreviewPlotWithPNGCommandText, PreviewType.PNG);
			command.Execute();
		}

		void CreateNewButtonClicked(object sender, EventArgs e)
		{
			// The create command opens a dialog and raises its executed event only after the user
			// confirms, which then reaches LibraryCommandExecuted.
			IPltCommand command = new PltCreateNewPlotCommand(library, Properties.Resources.CreateNewPlotCommandKey,
			                                                  Properties.Resources.CreateNewPlotCommandText);
			command.Execute();
		}

		void LibraryCommandExecuted(object sender, CommandExecutedEventArgs e)
		{
			//see whether this is a CreateNewPlot
			if (e.Command is PltCreateNewPlotCommand)
			{
				// Runs only after the create dialog was confirmed, since that command raises the
				// event itself on OK; its template subclass passes this type check too.
				this.Refresh();
			}
		}

		public override bool IsAvailable
		{
			get
			{
				if (!availabilityChecked)
				{
					availabilityChecked = true;
					// The result is cached even when false, so a connection that gains a plot data
					// model later is not picked up by this flyin.
					available = PlotConnectionFactory.Instance.HasPlotDataModel(Document.Connection);
				}
				return available;
			}
		}

		private void InitializePlot()
		{
			PlotConnectionFactory plotFactory = PlotConnectionFactory.Instance;

			// A null or invalid connection keeps the library's current connection and disables
			// creating plots.
			IPlotConnection tmpConnection = plotFactory.CreateConnection(Application, Document.Connection);
			if (tmpConnection != null && tmpConnection.Valid)
			{
				library.Connection = tmpConnection;
			}
			else
			{
				//only "Show Plots" is available
				createNewButton.Enabled = false;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Creates both panels that InitializeButtons and InitComplete fill later; their layout
		/// comes from the form's resources.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PlotFlyIn));
			this.plotLibraryPanel = new Renritor.Forms.Panel();
			this.toolstripPanel = new Renritor.Forms.Panel();
			//
			// plotLibraryPanel
			//
			resources.ApplyResources(this.plotLibraryPanel, "plotLibraryPanel");
			//
			// toolstripPanel
			//
			resources.ApplyResources(this.toolstripPanel, "toolstripPanel");
			//
			// PlotFlyIn
			//
			this.ContainerName = "previewButton";
			this.Controls.Add(this.plotLibraryPanel);
			this.Controls.Add(this.toolstripPanel);
			resources.ApplyResources(this, "$this");
		}

		private Panel plotLibraryPanel;
		private Panel toolstripPanel;
	}
}
